''' <summary>
''' Checks whether the current user holds one or more permission types and reports the outcome
''' through module-wide events. Four public check functions (granted or denied, each with or without
''' events) all pass their types to one private routine. For each requested type, that routine asks
''' a Users object or reads the cached CurrentUserPermissions string, depending on the offline and
''' sync flags. Denied types are turned into readable names through the permission-name table and
''' joined into one message. Non-silent checks raise PermissionDenied with that message or
''' PermissionGranted, while silent checks only return the result.
''' </summary>
Public Module UserPermissions

#Region " Variables "

    ''' <summary>
    ''' Maps each permission type to the sentence-case name used in denial messages; a single denial
    ''' lowercases it after "permission to", so names should read as verb phrases. Lookups use the
    ''' indexer, so a type missing here throws KeyNotFoundException, but only when that type is
    ''' denied.
    ''' </summary>
    Private s_permissionNames As New Dictionary(Of User.PermissionType, String) _
        From {
            {User.PermissionType.ArchiveSettings, "Modify archive settings"},
            {User.PermissionType.CustomersCreate, "Create customers"},
            {User.PermissionType.InvoicesCreate, "Create invoices"},
            {User.PermissionType.LocationsCreate, "Create locations"},
            {User.PermissionType.PriceModifiersCreate, "Create price modifiers"},
            {User.PermissionType.OrdersCreate, "Create orders"},
            {User.PermissionType.PaymentsCreate, "Create payments"},
            {User.PermissionType.PriceSetsCreate, "Create price sets"},
            {User.PermissionType.ReportsCreate, "Create reports"},
            {User.PermissionType.RoutesCreate, "Create routes"},
            {User.PermissionType.UsersCreate, "Create users"},
            {User.PermissionType.TimeClockSessionsCreate, "Create time clock sessions"},
            {User.PermissionType.VehiclesCreate, "Create vehicles"},
            {User.PermissionType.ZonesCreate, "Create zones"},
            {User.PermissionType.CustomersDelete, "Delete customers"},
            {User.PermissionType.InvoicesDelete, "Delete invoices"},
            {User.PermissionType.LocationsDelete, "Delete locations"},
            {User.PermissionType.PriceModifiersDelete, "Delete price modifiers"},
            {User.PermissionType.OrdersDelete, "Delete orders"},
            {User.PermissionType.PaymentsDelete, "Delete payments"},
            {User.PermissionType.PriceSetsDelete, "Delete price sets"},
            {User.PermissionType.ReportsDelete, "Delete reports"},
            {User.PermissionType.RoutesDelete, "Delete routes"},
            {User.PermissionType.UsersDelete, "Delete users"},
            {User.PermissionType.VehiclesDelete, "Delete vehicles"},
            {User.PermissionType.ZonesDelete, "Delete zones"},
            {User.PermissionType.CustomersEdit, "Edit customers"},
            {User.PermissionType.EditCustomerLocationAssignment, "Edit customer location assignments"},
            {User.PermissionType.InvoicesEdit, "Edit invoices"},
            {User.PermissionType.LocationsEdit, "Edit locations"},
            {User.PermissionType.PriceModifiersEdit, "Edit price modifiers"},
            {User.PermissionType.OrdersEdit, "Edit orders"},
            {User.PermissionType.PaymentsEdit, "Edit payments"},
            {User.PermissionType.PriceSetsEdit, "Edit price sets"},
            {User.PermissionType.ReportsEdit, "Edit reports"},
            {User.PermissionType.RoutesEdit, "Edit routes"},
            {User.PermissionType.UsersEdit, "Edit users"},
            {User.PermissionType.VehiclesEdit, "Edit vehicles"},
            {User.PermissionType.ZonesEdit, "Edit zones"},
            {User.PermissionType.ExportData, "Export data"},
            {User.PermissionType.ImportData, "Import data"},
            {User.PermissionType.MsAccess, "Transfer data via Microsoft Access database"},
            {User.PermissionType.MsSqlServer, "Transfer data via Microsoft SQL Server database"},
            {User.PermissionType.GlobalQuickViews, "Modify global quick views"},
            {User.PermissionType.ModifyTimeClockSessions, "Modify time clock sessions"},
            {User.PermissionType.DalraBexAccount, "Access DalraBex account information"},
            {User.PermissionType.ProcessCustomerPayments, "Process customer payments"},
            {User.PermissionType.ReportsPublish, "Publish reports"},
            {User.PermissionType.PurgeDeletedItems, "Purge deleted items"},
            {User.PermissionType.UpdateCustomerCreditCardInfo, "Update customer credit card information"},
            {User.PermissionType.ViewBilling, "View billing"},
            {User.PermissionType.ViewCustomerCreditCardInfo, "View customer credit card information"},
            {User.PermissionType.ViewCustomerPasswords, "View customer passwords"},
            {User.PermissionType.ViewCustomers, "View customers"},
            {User.PermissionType.ViewLocationAccessCode, "View location access code"},
            {User.PermissionType.ViewLocations, "View locations"},
            {User.PermissionType.ViewPrices, "View prices"},
            {User.PermissionType.ViewReports, "View reports"},
            {User.PermissionType.ViewRoutes, "View routes"},
            {User.PermissionType.ViewTracking, "View tracking"},
            {User.PermissionType.ViewUserPasswords, "View user passwords"},
            {User.PermissionType.ViewUsers, "View users"},
            {User.PermissionType.ViewVehicles, "View vehicles"}
        }

#End Region

#Region " Public "

    Property CurrentUserID As Guid

    ''' <summary>
    ''' Comma-separated tokens, each a minus sign followed by the integer value of a granted type.
    ''' While it is empty, every check goes to the Users lookup instead of this string.
    ''' </summary>
    Property CurrentUserPermissions As String = String.Empty

    ''' <summary>
    ''' Together with the three flags below, chooses which source the private check consults for
    ''' each type.
    ''' </summary>
    Property IsOffline As Boolean

    Property IsInitialSync As Boolean

    Property IsRebuilding As Boolean

    Property IsNewDataFile As Boolean

#End Region

#Region " Custom Event Args and Handlers "

    'PermissionGranted
    Public Class PermissionGrantedEventArgs
        Inherits EventArgs

#Region " Properties "

        ''' <summary>
        ''' Holds the whole requested array.
        ''' </summary>
        Property PermissionTypes As User.PermissionType()

#End Region

    End Class
    ''' <summary>
    ''' Raised only by non-silent checks that pass; with no handlers attached, RaiseEvent does
    ''' nothing.
    ''' </summary>
    Public Event PermissionGranted As PermissionGrantedEventHandler
    Public Delegate Sub PermissionGrantedEventHandler(ByVal e As PermissionGrantedEventArgs)

    'PermissionDenied
    Public Class PermissionDeniedEventArgs
        Inherits EventArgs

#Region " Properties "

        ''' <summary>
        ''' Passed through unchanged from the caller so a handler can place its message.
        ''' </summary>
        Property ParentForm As Object

        Property Message As String

        ''' <summary>
        ''' All requested types, including any that were granted; the denied ones appear only by
        ''' name in Message.
        ''' </summary>
        Property PermissionTypes As User.PermissionType()

#End Region

    End Class
    ''' <summary>
    ''' The module builds the denial text but never shows it; presenting it is left to handlers of
    ''' this event.
    ''' </summary>
    Public Event PermissionDenied As PermissionDeniedEventHandler
    Public Delegate Sub PermissionDeniedEventHandler(ByVal e As PermissionDeniedEventArgs)

#End Region

#Region " Functions "

    ''' <summary>
    ''' Returns the field itself, so a change a caller makes to it alters the names in later denial
    ''' messages.
    ''' </summary>
    Public ReadOnly Property PermissionNames As Dictionary(Of User.PermissionType, String)
        Get
            Return s_permissionNames
        End Get
    End Property

    ''' <summary>
    ''' ParamArray lets callers list types directly; the private overload is called with silent
    ''' False, so one of the two events fires.
    ''' </summary>
    Function IsPermissionGranted(ByVal parentForm As Object, ByVal ParamArray permissionTypes As User.PermissionType()) As Boolean
        Return Not IsPermissionDenied(parentForm, permissionTypes, False)
    End Function

    ''' <summary>
    ''' Takes a plain array rather than ParamArray and passes Nothing as the form, since no event is
    ''' raised.
    ''' </summary>
    Function IsPermissionGranted_Silent(ByVal permissionTypes As User.PermissionType()) As Boolean
        Return Not IsPermissionDenied(Nothing, permissionTypes, True)
    End Function

    ''' <summary>
    ''' Resolves to the private three-argument overload because of the extra Boolean.
    ''' </summary>
    Function IsPermissionDenied(ByVal parentForm As Object, ByVal ParamArray permissionTypes As User.PermissionType()) As Boolean
        Return IsPermissionDenied(parentForm, permissionTypes, False)
    End Function

    Function IsPermissionDenied_Silent(ByVal permissionTypes As User.PermissionType()) As Boolean
        Return IsPermissionDenied(Nothing, permissionTypes, True)
    End Function

    ''' <summary>
    ''' Checks every requested type before deciding, so the message names all denials, not just the
    ''' first. An empty array denies nothing, returns False and, when not silent, still raises
    ''' PermissionGranted.
    ''' </summary>
    Private Function IsPermissionDenied(ByVal parentForm As Object, ByVal permissionTypes As User.PermissionType(), ByVal silent As Boolean) As Boolean
        'find permissions denied

        Dim permissionsDenied As New List(Of String)

        ' Not binds tighter than AndAlso and OrElse, so the Users lookup runs in three cases: the
        ' string is empty, the app is offline, or none of IsInitialSync, IsRebuilding and
        ' IsNewDataFile is set. The cached string is read only when it is non-empty, the app is
        ' online, and at least one of those flags is true. For a type with value 12, the string
        ' "-4,-12" grants it; Split does not trim, so the token " -12" would not match.
        For Each permissionType As User.PermissionType In permissionTypes
            'is the CurrentUserPermissions not initialized yet?
            If Not (Not String.IsNullOrEmpty(CurrentUserPermissions) AndAlso Not IsOffline) OrElse (Not IsInitialSync AndAlso Not IsRebuilding AndAlso Not IsNewDataFile) Then
                'check if permission was denied
                If Not New Users().PermissionTypeAllowed(permissionType) Then permissionsDenied.Add(PermissionNames(permissionType))
            Else
                'check if permission was denied
                If Not CurrentUserPermissions.Split(","c).Contains(String.Format("-{0}", CInt(permissionType))) Then permissionsDenied.Add(PermissionNames(permissionType))
            End If
        Next

        'was permission NOT granted?
        If permissionsDenied.Count > 0 Then
            ' Silent checks skip building the message and raising either event.
            If Not silent Then
                'build message
                Dim message As String

                If permissionsDenied.Count = 1 Then
                    ' One denied "Create invoices" gives "You do not have permission to create
                    ' invoices."
                    message = String.Format("You do not have permission to {0}.", permissionsDenied.First.ToLower)
                Else
                    ' The header is followed by a blank line before the list.
                    message = String.Format("You do not have the following permissions needed to perform this task:{0}{1}", ControlChars.NewLine, ControlChars.NewLine)

                    For Each permission As String In permissionsDenied
                        ' Each denied name gets its own line, prefixed by a bullet (U+2022) and a
                        ' space, in request order; the message ends with a trailing newline.
                        message &= String.Format("{0} {1}{2}", ChrW(&H2022), permission, ControlChars.NewLine)
                    Next
                End If

                'display message
                RaiseEvent PermissionDenied(New PermissionDeniedEventArgs With {.ParentForm = parentForm, .Message = message, .PermissionTypes = permissionTypes})
            End If

            ' True means denied; the Granted wrappers invert this.
            Return True
        Else
            'raise event
            If Not silent Then RaiseEvent PermissionGranted(New PermissionGrantedEventArgs With {.PermissionTypes = permissionTypes})

            Return False
        End If
    End Function

#End Region

End Module
