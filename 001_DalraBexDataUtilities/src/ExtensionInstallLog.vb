Imports DalraBex.Framework.CompilerExtensions

Namespace DalraBex.DataUtilities
''' <summary>
''' Records extension installations with the extension directory service without making the caller
''' wait for the service.
''' </summary>
Public Class ExtensionInstallLog

	''' <summary>
	''' Copies the arguments into a LogData and returns at once; the service call runs later on a
	''' thread-pool thread, so the caller never sees its result or errors.
	''' </summary>
	Public Sub LogInstallAsync(companyID As String, _
														 userName As String, _
														 extensionProductCode As Guid, _
														 extensionName As String, _
														 extensionVersion As String, _
														 vendorName As String, _
														 accountID As Guid, _
														 clientID As Guid, _
														 computerName As String)

		Dim data As New LogData

		With data
			.CompanyID = companyID
			.UserName = userName
			.ExtensionProductCode = extensionProductCode
			.ExtensionName = extensionName
			.ExtensionVersion = extensionVersion
			.VendorName = vendorName
			.AccountID = accountID
			.ClientID = clientID
			.ComputerName = computerName
		End With

		' The LogData becomes the work item's state and is passed to LogInstall on the pool
		' thread.
		Threading.ThreadPool.QueueUserWorkItem(AddressOf LogInstall, data)
	End Sub

	Private Sub LogInstall(data As LogData)
		' Any exception from creating or calling the service is caught and dropped, so a failed
		' log never reaches the caller or ends the pool thread.
		Try
			Using extensions As New DalraBexExtensionDirectory.Extensions()
				extensions.Credentials = Properties.CustomerDirectoryCredentials
				' Text fields pass through Truncate with a limit of 50, or 200 for the extension
				' name; the computer name and the Guids are sent as given.
				extensions.LogInstallAndActivation("YOUR-EXTENSION-DIRECTORY-API-KEY", data.CompanyID.Truncate(50), data.UserName.Truncate(50), data.ExtensionProductCode, data.ExtensionName.Truncate(200), data.ExtensionVersion.Truncate(50), data.VendorName.Truncate(50), data.AccountID, data.ClientID, data.ComputerName)
			End Using
		Catch ex As Exception

		End Try
	End Sub

	''' <summary>
	''' Carries the install details from the caller's thread to the pool thread.
	''' </summary>
	Public Class LogData
		Public Property CompanyID As String
		Public Property UserName As String
		Public Property ExtensionProductCode As Guid
		Public Property ExtensionName As String
		Public Property ExtensionVersion As String
		Public Property VendorName As String
		Public Property AccountID As Guid
		Public Property ClientID As Guid
		Public Property ComputerName As String
	End Class
End Class
End Namespace
