Namespace DalraBex.DataUtilities

''' <summary>
''' Asks whether to install the Microsoft Access Database Engine (ACE), which reading and
''' writing Excel and Access files needs. Yes or No is the answer.
''' </summary>
Public Class frmMicrosoftACEPrompt
	Inherits Form

	Private ReadOnly lblMessage As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft,
		.Text = "The Microsoft Access Database Engine is not installed on this computer. It is needed to read and write Excel and Access files." & vbCrLf & vbCrLf & "Do you want to install it now?"}
	Private ReadOnly btnYes As New Button With {.Text = "Yes", .DialogResult = DialogResult.Yes}
	Private ReadOnly btnNo As New Button With {.Text = "No", .DialogResult = DialogResult.No}

	Public Sub New()
		Me.Text = Properties.AppName
		Me.FormBorderStyle = FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.StartPosition = FormStartPosition.CenterParent
		Me.ClientSize = New Size(420, 150)
		Me.Padding = New Padding(10)
		Me.Font = Properties.AppFont

		Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .AutoSize = True}
		buttons.Controls.Add(btnNo)
		buttons.Controls.Add(btnYes)
		Me.Controls.Add(lblMessage)
		Me.Controls.Add(buttons)
		Me.AcceptButton = btnYes
		Me.CancelButton = btnNo
	End Sub

End Class

End Namespace
