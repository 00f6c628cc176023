Namespace DalraBex.DataUtilities

''' <summary>
''' Shows Square's hosted checkout page for the user to pay there. Done closes with OK, Cancel
''' (or closing the window) with Cancel.
''' </summary>
Public Class frmSquareCheckout
	Inherits Form

	Private ReadOnly wbCheckout As New WebBrowser With {.Dock = DockStyle.Fill}
	Private ReadOnly btnDone As New Button With {.Text = "Done", .DialogResult = DialogResult.OK}
	Private ReadOnly btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}

	Public Sub New(url As String)
		Me.Text = "Square Checkout"
		Me.ClientSize = New Size(800, 600)
		Me.StartPosition = FormStartPosition.CenterParent
		Me.Font = Properties.AppFont

		Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .AutoSize = True}
		buttons.Controls.Add(btnCancel)
		buttons.Controls.Add(btnDone)
		Me.Controls.Add(wbCheckout)
		Me.Controls.Add(buttons)
		Me.AcceptButton = btnDone
		Me.CancelButton = btnCancel

		If Not String.IsNullOrEmpty(url) Then wbCheckout.Navigate(url)
	End Sub

End Class

End Namespace
