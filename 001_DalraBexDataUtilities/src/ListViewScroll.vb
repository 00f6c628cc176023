Namespace DalraBex.DataUtilities
Public Class ListViewScroll
    Inherits System.Windows.Forms.ListView

#Region "Constants"

    'message constants
    Private Const SBM_SETSCROLLINFO As Integer = 233
    Private Const WM_HSCROLL As Integer = 277
    Private Const WM_VSCROLL As Integer = 276
    Private Const WM_MOUSEWHEEL As Integer = 522

#End Region

#Region "Events"

    Public Delegate Sub ScrollEventHandler(sender As Object, e As EventArgs)

    'define an event to indicate that scrolling occured
    Public Event Scroll As ScrollEventHandler

#End Region

#Region "Event Methods"

    Protected Sub OnScroll()
        'raise the scroll event
        RaiseEvent Scroll(Me, EventArgs.Empty)
    End Sub

#End Region

#Region "Overrides"

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' The base handler runs first, so Scroll listeners see the position after it has changed.
        MyBase.WndProc(m)
        'check to see if a message was sent that would impact scrolling
        If m.Msg = WM_HSCROLL Or m.Msg = WM_VSCROLL Or m.Msg = WM_MOUSEWHEEL Or m.Msg = SBM_SETSCROLLINFO Then
            ' Scroll can fire even when the position did not change, so handlers should tolerate
            ' repeats.
            OnScroll()

        End If
    End Sub

#End Region

End Class
End Namespace
