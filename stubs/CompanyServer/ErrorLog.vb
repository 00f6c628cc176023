' Stands in for the error-log web service "DratelorServices": LogException2 records the entry it is
' sent in the store's ExceptionLog table.
Namespace CompanyServer

    Public Class ErrorLog
        Inherits SoapService

        Public Const Ns As String = "http://dratelor.com/dalrabex/dratelorservices/"

        Public Overrides ReadOnly Property [Namespace] As String
            Get
                Return Ns
            End Get
        End Property

        Public Overrides Sub CreateTables()
            Execute("CREATE TABLE IF NOT EXISTS ExceptionLog (Application TEXT, UserName TEXT, CompanyID TEXT, StackTrace TEXT, ExceptionType TEXT, Source TEXT, TargetSite TEXT, Message TEXT, InnerMessage TEXT, InnerStackTrace TEXT, AdditionalInfo1 TEXT, AdditionalInfo2 TEXT, Attachment BLOB, Logged DATETIME)")
        End Sub

        Public Sub LogException2(application As String, userName As String, companyID As String, stackTrace As String, exceptionType As String, source As String, targetSite As String, message As String, innerMessage As String, innerStackTrace As String, additionalInfo1 As String, additionalInfo2 As String, attachment As Byte())
            Execute("INSERT INTO ExceptionLog (Application, UserName, CompanyID, StackTrace, ExceptionType, Source, TargetSite, Message, InnerMessage, InnerStackTrace, AdditionalInfo1, AdditionalInfo2, Attachment, Logged) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11, @p12, @p13)",
                    application, userName, companyID, stackTrace, exceptionType, source, targetSite, message, innerMessage, innerStackTrace, additionalInfo1, additionalInfo2, attachment, Date.UtcNow)
        End Sub

    End Class

End Namespace
