' Keeps late-bound references to the main form and the client's list controls, and moves form
' display and list refreshes onto the main form's thread. ShowDialog and ShowForm register the
' form with a ClientSponsor so its remoting lease is renewed while it is on screen. Both methods
' make the main form the owner and first restore it if it is minimized. Thread-abort and
' unloaded-app-domain exceptions are swallowed. RefreshAndSynchronize posts the refreshes without
' waiting and posts the main form's StartSync last.
Option Compare Text
Imports DalraBex.Framework

Namespace DalraBex.DataUtilities
Public Module ExtensionClientFunctions

    ''' <summary>
    ''' These properties are typed as Object, so calls such as BeginInvoke and RefreshList are
    ''' resolved at run time; a control left Nothing is skipped by the null-conditional calls below.
    ''' </summary>
    Public Property BillingControl As Object
    Public Property CustomersControl As Object
    Public Property LocationsControl As Object
    Public Property PriceModifiersControl As Object
    Public Property PriceSetsControl As Object
    Public Property RoutesControl As Object
    Public Property TrackingControl As Object
    Public Property UsersControl As Object
    Public Property VehiclesControl As Object
    Public Property ZonesControl As Object
    ''' <summary>
    ''' MainForm must be a Form with a created handle, or nothing is shown.
    ''' </summary>
    Public Property MainForm As Object

#Region "Dispose Delegated Form"

    ''' <summary>
    ''' Renews the remoting lease of each registered form while it stays registered.
    ''' </summary>
    Private _sponsor As New Runtime.Remoting.Lifetime.ClientSponsor

    ''' <summary>
    ''' Returns DialogResult.None when either form is Nothing, when the main form has no handle, or
    ''' when a remoting, thread-abort or unloaded-app-domain exception occurs.
    ''' </summary>
    Function ShowDialog(form As Form) As DialogResult
        Try
            If MainForm IsNot Nothing AndAlso form IsNot Nothing Then
                Try
                    _sponsor.Register(form)
                    If MainForm.IsHandleCreated Then
                        ' Invoke blocks until the dialog closes, and its Object result is
                        ' converted back to DialogResult.
                        Return MainForm.Invoke(Function()
                                                   Try
                                                       If MainForm.WindowState = FormWindowState.Minimized Then MainForm.WindowState = FormWindowState.Normal
                                                       Return form.ShowDialog(CType(MainForm, Form))
                                                   Catch ex As Runtime.Remoting.RemotingException
                                                       Return DialogResult.None
                                                   End Try
                                               End Function)
                    End If
                Finally
                    ' The modal call has ended here, even if it threw, so the lease no longer
                    ' needs renewing.
                    _sponsor.Unregister(form)
                End Try
            End If
        Catch ex As Threading.ThreadAbortException
            ' Ignore
        Catch ex As AppDomainUnloadedException
            ' Ignore
        End Try
        Return DialogResult.None
    End Function

    ''' <summary>
    ''' Show returns at once, so a form that appears stays registered; the Finally unregisters it only when it was not shown.
    ''' </summary>
    Sub ShowForm(form As Form)
        ' The lambda sets this flag, and because Invoke is synchronous it is final before the
        ' Finally reads it.
        Dim shown As Boolean = False
        Try
            If MainForm IsNot Nothing AndAlso form IsNot Nothing Then
                Try
                    _sponsor.Register(form)
                    If MainForm.IsHandleCreated Then
                        MainForm.Invoke(
                            Sub()
                                Try
                                    If MainForm.WindowState = FormWindowState.Minimized Then MainForm.WindowState = FormWindowState.Normal
                                    form.Show(CType(MainForm, Form))
                                    shown = True
                                Catch ex As Runtime.Remoting.RemotingException
                                    ' Ignore
                                End Try
                            End Sub)
                    End If
                Finally
                    If Not shown Then _sponsor.Unregister(form)
                End Try
            End If
        Catch ex As Threading.ThreadAbortException
            ' Ignore
        Catch ex As AppDomainUnloadedException
            ' Ignore
        End Try
    End Sub

#End Region

    Sub RefreshAndSynchronize()
        ' BeginInvoke posts the call without waiting, and the inner ?. skips the call if the
        ' property was cleared before the delegate runs.
        BillingControl?.BeginInvoke(Sub() BillingControl?.RefreshBillingCycles())
        CustomersControl?.BeginInvoke(Sub() CustomersControl?.RefreshList())
        BillingControl?.BeginInvoke(Sub() BillingControl?.RefreshInvoices())
        LocationsControl?.BeginInvoke(Sub() LocationsControl?.RefreshList())
        BillingControl?.BeginInvoke(Sub() BillingControl?.RefreshPayments())
        PriceModifiersControl?.BeginInvoke(Sub() PriceModifiersControl?.RefreshList())
        PriceSetsControl?.BeginInvoke(Sub() PriceSetsControl?.RefreshList())
        RoutesControl?.BeginInvoke(Sub() RoutesControl?.RefreshList())
        TrackingControl?.BeginInvoke(Sub() TrackingControl?.RefreshRecords(False, False, False))
        BillingControl?.BeginInvoke(Sub() BillingControl?.RefreshUnbilledOrders())
        UsersControl?.BeginInvoke(Sub() UsersControl?.RefreshList())
        VehiclesControl?.BeginInvoke(Sub() VehiclesControl?.RefreshList())
        ZonesControl?.BeginInvoke(Sub() ZonesControl?.RefreshList())
        ' StartSync is posted last, so if it shares a thread with the controls it runs after the
        ' refreshes posted above.
        MainForm?.BeginInvoke(Sub() MainForm?.StartSync())
    End Sub

End Module
End Namespace
