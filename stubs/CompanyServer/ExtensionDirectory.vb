' Stands in for the extension directory web service "Extensions" (licence service for extensions).
' Activation is never granted here: ActivateExtension answers False, ExtensionPermissions answers
' "code,False" for each product code and DeactivateExtension changes nothing. LogInstallAndActivation
' records what it is sent in the store's ExtensionInstallLog table.
Namespace CompanyServer

    Public Class ExtensionDirectory
        Inherits SoapService

        Public Const Ns As String = "http://dratelor.com/dalrabex/extensiondirectory/"

        Public Overrides ReadOnly Property [Namespace] As String
            Get
                Return Ns
            End Get
        End Property

        Public Overrides Sub CreateTables()
            Execute("CREATE TABLE IF NOT EXISTS ExtensionInstallLog (CompanyID TEXT, UserName TEXT, ExtensionProductCode GUID, ExtensionName TEXT, ExtensionVersion TEXT, VendorName TEXT, AccountID GUID, ClientID GUID, ComputerName TEXT, Logged DATETIME)")
        End Sub

        Public Function ActivateExtension(key As String, accountID As Guid, clientID As Guid, productCode As Guid) As Boolean
            Return False
        End Function

        Public Sub DeactivateExtension(key As String, accountID As Guid, clientID As Guid, productCode As Guid)
        End Sub

        Public Function ExtensionPermissions(key As String, productCodes As String(), accountID As Guid, userID As Guid, clientID As Guid) As String()
            Return If(productCodes, {}).Select(Function(code) code & "," & False.ToString()).ToArray()
        End Function

        Public Sub LogInstallAndActivation(apiKey As String, companyID As String, userName As String, extensionProductCode As Guid, extensionName As String, extensionVersion As String, vendorName As String, accountID As Guid, clientID As Guid, computerName As String)
            Execute("INSERT INTO ExtensionInstallLog (CompanyID, UserName, ExtensionProductCode, ExtensionName, ExtensionVersion, VendorName, AccountID, ClientID, ComputerName, Logged) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9)",
                    companyID, userName, extensionProductCode, extensionName, extensionVersion, vendorName, accountID, clientID, computerName, Date.UtcNow)
        End Sub

    End Class

End Namespace
