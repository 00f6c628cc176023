Namespace DalraBex.DataUtilities

''' <summary>
''' A small window that tells the user what is going on while a slow call runs, with a marquee
''' progress bar that can be hidden.
''' </summary>
Public Class frmGeneralProgress
	Inherits Form

	Private ReadOnly lblDisplayText As New Label With {.Dock = DockStyle.Top, .Height = 40, .TextAlign = ContentAlignment.MiddleCenter}
	Private ReadOnly pbProgress As New ProgressBar With {.Dock = DockStyle.Top, .Height = 20, .Style = ProgressBarStyle.Marquee}

	Public Sub New()
		Me.FormBorderStyle = FormBorderStyle.FixedDialog
		Me.ControlBox = False
		Me.ShowInTaskbar = False
		Me.ClientSize = New Size(320, 72)
		Me.Padding = New Padding(8)
		Me.Font = Properties.AppFont
		' Docked controls stack from the last added, so the text sits above the bar.
		Me.Controls.Add(pbProgress)
		Me.Controls.Add(lblDisplayText)
	End Sub

	Public Property DisplayText As String
		Get
			Return lblDisplayText.Text
		End Get
		Set(value As String)
			lblDisplayText.Text = value
		End Set
	End Property

	Public Property ShowProgressBar As Boolean
		Get
			Return pbProgress.Visible
		End Get
		Set(value As Boolean)
			pbProgress.Visible = value
		End Set
	End Property

End Class

End Namespace
