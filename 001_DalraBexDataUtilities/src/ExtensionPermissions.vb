Imports DalraBex.Framework
Imports DalraBex.Framework.ClientDataAccess
Imports DalraBex.Framework.CompilerExtensions

Namespace DalraBex.DataUtilities

  Public Module ExtensionPermissions

#Region "Fields"

    ''' <summary>
    ''' Key used to encrypt and decrypt the locally stored activations cache.
    ''' </summary>
    Private ReadOnly s_encryptionKey As String = "<encryption-key>"
    ''' <summary>
    ''' The remaining three keys are passed as the first argument of the matching directory service
    ''' calls.
    ''' </summary>
    Private ReadOnly s_extensionPermissionsKey As String = "<extension-permissions-key>"
    Private ReadOnly s_activateExtensionKey As String = "<activate-extension-key>"
    Private ReadOnly s_deactivateExtensionKey As String = "<deactivate-extension-key>"

#End Region

#Region "Methods - Public"

    ''' <summary>
    ''' Tries the server up to three times, records the result in the local cache on success, and on
    ''' final failure answers from the cache and sets cacheConsulted; cacheConsulted is left as
    ''' passed when the server answers.
    ''' </summary>
    Public Function ActivateExtension(ByVal productCode As Guid, ByRef cacheConsulted As Boolean) As Boolean

      Dim activated As Boolean
      Dim tempCursor As Cursor = Cursor.Current
      Try
        Using Access As New DalraBexExtensionDirectory.Extensions
          Access.Credentials = Properties.CustomerDirectoryCredentials
          ' The first attempt gets a short 10-second timeout so a quick answer doesn't show the
          ' progress window.
          Access.Timeout = 10000
          Using prog As New frmGeneralProgress With {.StartPosition = FormStartPosition.CenterScreen, .Text = "DalraBex Extension Activation", .DisplayText = "Connecting to server... Please wait.", .ShowProgressBar = False}
            For x As Integer = 1 To 3
              Try
                activated = Access.ActivateExtension(s_activateExtensionKey, Properties.CurrentCompanyAccountID, New Guid(DalraBexMS.CompanyAdminService.ClientID), productCode)
                AddToActivationsCache(productCode, activated)
                Exit For
              Catch ex As Exception
                ' Only after the first failure is the progress window shown and the timeout raised
                ' to 30 seconds; later failures add one second each, giving 10, 30 and 31 seconds.
                If (x = 1) Then
                  Access.Timeout = 30000
                  prog.Show()
                  prog.Refresh()
                  Application.DoEvents()
                  Cursor.Current = Cursors.WaitCursor
                Else
                  Access.Timeout += 1000
                End If
                ' The 3-second pause also runs after the third failure, just before the exception
                ' is rethrown.
                Threading.Thread.Sleep(3000)
                If (x = 3) Then
                  Throw ex
                End If
              End Try
            Next

          End Using
        End Using
      Catch ex As Exception
        ' Reached when all three attempts fail or setup throws; the extension counts as activated
        ' only if the cache holds its code with True.
        cacheConsulted = True
        Dim activations As Dictionary(Of Guid, Boolean) = GetActivationsFromCache()
        Return (activations.ContainsKey(productCode) AndAlso activations.Item(productCode))
      Finally
        ' Restores the cursor saved on entry, since a failed first attempt switches to the wait
        ' cursor.
        Cursor.Current = tempCursor
      End Try

      Return activated

    End Function

    ''' <summary>
    ''' Uses the same three-attempt retry as ActivateExtension but starts at 30 seconds; any
    ''' failure, including the rethrown third one, lands in the empty Catch, so the caller gets no
    ''' signal and the cache is not changed.
    ''' </summary>
    Public Sub DeactivateExtension(ByVal productCode As Guid)

      Dim tempCursor As Cursor = Cursor.Current
      Try
        Using Access As New DalraBexExtensionDirectory.Extensions
          Access.Credentials = Properties.CustomerDirectoryCredentials
          Access.Timeout = 30000
          Using prog As New frmGeneralProgress With {.StartPosition = FormStartPosition.CenterScreen, .Text = "DalraBex Extension Activation", .DisplayText = "Connecting to server... Please wait.", .ShowProgressBar = False}
            For x As Integer = 1 To 3
              Try
                Access.DeactivateExtension(s_deactivateExtensionKey, Properties.CurrentCompanyAccountID, New Guid(DalraBexMS.CompanyAdminService.ClientID), productCode)
                Exit For
              Catch ex As Exception
                If (x = 1) Then
                  Access.Timeout = 30000
                  prog.Show()
                  prog.Refresh()
                  Application.DoEvents()
                  Cursor.Current = Cursors.WaitCursor
                Else
                  Access.Timeout += 1000
                End If
                Threading.Thread.Sleep(3000)
                If (x = 3) Then
                  Throw ex
                End If
              End Try
            Next

          End Using
        End Using
      Catch ex As Exception
      Finally
        Cursor.Current = tempCursor
      End Try

    End Sub

#End Region

#Region "Methods - Private"

    Private Sub AddToActivationsCache(ByVal productCode As Guid, ByVal activated As Boolean)

      ' Starts from the current cached map, which is empty if the cache is missing, unreadable or
      ' past its 14-day expiry, and sets or adds this code.
      Dim activations As Dictionary(Of Guid, Boolean) = GetActivationsFromCache()
      If activations.ContainsKey(productCode) Then
        activations(productCode) = activated
      Else
        activations.Add(productCode, activated)
      End If

      ' The stored cache is read again so both expiry stamps can be kept as they are; recording
      ' one activation doesn't extend either expiry.
      Dim cacheContents As String = Crypto.DecryptFromBase64String(LocalSettings.LoadSetting("ExtensionActivationsCache", String.Empty), s_encryptionKey)
      If cacheContents.IsNotNullOrEmpty Then
        Dim parts As String() = cacheContents.Split("|"c)
        ' If the stored value decrypts to something without exactly three parts, nothing is saved.
        If parts.Count = 3 Then
          Dim updatedContents As String = Crypto.EncryptToBase64String(String.Join("|", parts(0), parts(1), Newtonsoft.Json.JsonConvert.SerializeObject(activations)), s_encryptionKey)
          LocalSettings.SaveSetting("ExtensionActivationsCache", updatedContents)
        End If
      Else
        ' With no stored cache a new one is written with fresh 6-hour and 14-day expiries.
        UpdateActivationsCache(activations)
      End If

    End Sub

    Public Function GetActivatedExtensions(ByVal productCodes As List(Of Guid), Optional ByVal forceServerActivation As Boolean = False) As List(Of Guid)
      Dim activations As Dictionary(Of Guid, Boolean)
      ' A forced check asks the server and, if that fails, falls back to the cache without another
      ' refresh attempt; otherwise the cache is used and may refresh from the server once its
      ' 6-hour stamp has passed.
      If forceServerActivation Then
        Try
          activations = GetActivationsFromServer(productCodes)
        Catch ex As Exception
          activations = GetActivationsFromCache(productCodes)
        End Try
      Else
        activations = GetActivationsFromCache(productCodes, True)
      End If
      ' Only codes whose value is True are returned.
      Return (From item As KeyValuePair(Of Guid, Boolean) In activations Where item.Value Select item.Key).ToList()
    End Function

    Private Function GetActivationsFromServer(ByVal productCodes As List(Of Guid)) As Dictionary(Of Guid, Boolean)

      Dim permissions As String() = Nothing
      Dim activations As New Dictionary(Of Guid, Boolean)

      ' Nothing yields an empty map without contacting the server or touching the cache.
      If productCodes Is Nothing Then
        Return activations
      End If

      Using Access As New DalraBexExtensionDirectory.Extensions
        Access.Credentials = Properties.CustomerDirectoryCredentials
        Access.Timeout = 30000
        ' Up to three attempts, each failure waiting 3 seconds and adding one second to the
        ' timeout; the third failure is rethrown to the caller.
        For x As Integer = 1 To 3
          Try
            permissions = Access.ExtensionPermissions(s_extensionPermissionsKey, (From code As Guid In productCodes Select codeText = code.ToString).ToArray, Properties.CurrentCompanyAccountID, Properties.CurrentUserID, New Guid(DalraBexMS.CompanyAdminService.ClientID))
            Exit For
          Catch ex As Exception
            Threading.Thread.Sleep(3000)
            Access.Timeout += 1000
            If (x = 3) Then
              Throw ex
            End If
          End Try
        Next
      End Using

      If permissions IsNot Nothing Then
        Dim permission As String()
        Dim productCode As Guid
        Dim activated As Boolean
        For Each item As String In permissions
          permission = item.Split(","c)
          ' Each entry is expected as "guid,boolean"; malformed entries are skipped, while a
          ' repeated code would make Add throw.
          If permission.Count = 2 AndAlso Guid.TryParse(permission(0), productCode) AndAlso Boolean.TryParse(permission(1), activated) Then
            activations.Add(productCode, activated)
          End If
        Next
        ' The whole cache is replaced, so only codes from this response remain and both expiries
        ' restart.
        UpdateActivationsCache(activations)
      End If

      Return activations

    End Function

    Private Sub UpdateActivationsCache(ByVal extensionActivations As Dictionary(Of Guid, Boolean))
      Dim delimiter As String = "|"
      ' Readers split on "|" and require exactly three parts, which holds because JSON of Guid
      ' keys and Boolean values contains no "|".
      Dim cacheContent As String() = New String(2) {}
      cacheContent(0) = (Date.UtcNow.AddHours(6)).ToString 'Activations expire after 6 hours
      cacheContent(1) = (Date.UtcNow.AddDays(14)).ToString 'Cache expires after 14 days - if something goes wrong, the user needs to activate online
      cacheContent(2) = Newtonsoft.Json.JsonConvert.SerializeObject(extensionActivations)
      Dim activationsCache As String = Crypto.EncryptToBase64String(String.Join(delimiter, cacheContent), s_encryptionKey)
      LocalSettings.SaveSetting("ExtensionActivationsCache", activationsCache)
    End Sub

    Private Function GetActivationsFromCache(Optional ByVal productCodes As List(Of Guid) = Nothing, Optional ByVal allowCacheRefresh As Boolean = False) As Dictionary(Of Guid, Boolean)

      Dim activations As Dictionary(Of Guid, Boolean) = Nothing
      ' Returns an empty map when the value is missing, has the wrong part count, has unparsable
      ' timestamps or is past the 14-day cache expiry.
      Dim cacheContents As String = Crypto.DecryptFromBase64String(LocalSettings.LoadSetting("ExtensionActivationsCache", String.Empty), s_encryptionKey)
      If cacheContents.IsNotNullOrEmpty Then
        Dim cacheContent As String() = cacheContents.Split("|"c)
        If cacheContent.Count = 3 Then
          Dim activationsExpiration As Date
          Dim cacheExpiration As Date
          ' Timestamps are written with ToString and read with TryParse, both under the current
          ' culture, and are compared with UtcNow.
          If Date.TryParse(cacheContent(0), activationsExpiration) AndAlso Date.TryParse(cacheContent(1), cacheExpiration) Then
            ' A server refresh happens only when the caller allows it, supplies codes and the
            ' 6-hour activations stamp has passed; a successful refresh also rewrites the cache.
            If allowCacheRefresh AndAlso productCodes IsNot Nothing AndAlso activationsExpiration < Date.UtcNow Then
              Try
                activations = GetActivationsFromServer(productCodes)
              Catch ex As Exception
                ' If the refresh fails, stored activations are still used while the 14-day cache
                ' window is open.
                If Date.UtcNow < cacheExpiration Then
                  activations = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of Guid, Boolean))(cacheContent(2))
                End If
              End Try
            Else
              If Date.UtcNow < cacheExpiration Then
                activations = Newtonsoft.Json.JsonConvert.DeserializeObject(Of Dictionary(Of Guid, Boolean))(cacheContent(2))
              End If
            End If
          End If
        End If
      End If
      ' Callers always get a dictionary, never Nothing.
      Return If(activations, New Dictionary(Of Guid, Boolean))

    End Function

#End Region

  End Module

End Namespace
