Namespace DalraBex.DataUtilities

''' <summary>
''' Guides the install of the Microsoft Access Database Engine. OK means the user has installed
''' it; Cancel means it was not installed.
''' </summary>
Public Class frmMicrosoftACE
	Inherits Form

	''' <summary>
	''' The label docks to Fill, so it takes whatever room the bottom button panel leaves and keeps
	''' the install text centred vertically.
	''' </summary>
	Private ReadOnly lblMessage As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft,
		.Text = "Install the Microsoft Access Database Engine 2010 Redistributable (or newer) that matches this program, 32-bit or 64-bit." & vbCrLf & vbCrLf & "Press OK once the install has finished, or Cancel to go on without it."}
	''' <summary>
	''' Setting DialogResult on each button closes the form with that result when it is shown by
	''' ShowDialog, so no Click handler is needed.
	''' </summary>
	Private ReadOnly btnOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
	Private ReadOnly btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}

	Public Sub New()
		Me.Text = "Microsoft Access Database Engine"
		Me.FormBorderStyle = FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.StartPosition = FormStartPosition.CenterParent
		Me.ClientSize = New Size(420, 150)
		Me.Padding = New Padding(10)
		Me.Font = Properties.AppFont

		Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .AutoSize = True}
		' With RightToLeft flow the first button added sits at the right, so Cancel ends up
		' rightmost and OK to its left.
		buttons.Controls.Add(btnCancel)
		buttons.Controls.Add(btnOK)
		Me.Controls.Add(lblMessage)
		' The panel is added after the label, so it docks first along the bottom and the Fill
		' label then takes the space above it.
		Me.Controls.Add(buttons)
		Me.AcceptButton = btnOK
		Me.CancelButton = btnCancel
	End Sub

End Class

End Namespace
