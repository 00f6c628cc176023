' Stands in for nsoftware.InPay.Icharge (/n software InPay): a card sale goes to no gateway. It is
' declined, unless a test has set ApproveSales, and then approved for the amount asked.
Namespace nsoftware.InPay

    Public Enum IchargeGateways
        gwNoGateway = 0
        gwAuthorizeNet
        gwSquare
        gwIntuitQuickBooks
    End Enum

    Public Class InPayIchargeException
        Inherits Exception

        Public Sub New(code As Integer, message As String)
            MyBase.New(message)
            Me.Code = code
        End Sub

        Public ReadOnly Property Code As Integer
    End Class

    Public Class Icharge

        Private ReadOnly _specialFields As New Dictionary(Of String, String)
        Private ReadOnly _config As New Dictionary(Of String, String)

        ''' <summary>
        ''' Off by default, so every sale is declined. Only a test turns it on.
        ''' </summary>
        Public Shared Property ApproveSales As Boolean

        Public Property RuntimeLicense As String
        Public Property InvoiceNumber As String = String.Empty
        Public Property Gateway As IchargeGateways
        Public Property GatewayURL As String = String.Empty
        Public Property TestMode As Boolean
        Public Property TransactionAmount As String = String.Empty
        Public Property MerchantLogin As String = String.Empty
        Public Property MerchantPassword As String = String.Empty
        Public Property TransactionId As String = String.Empty
        Public Property Card As EPCard
        Public ReadOnly Property Response As New EPResponse

        Public Sub AddSpecialField(name As String, value As String)
            ' Special fields are only stored here and never sent with a sale, unlike InPay, which
            ' adds them to the gateway request.
            _specialFields(name) = value
        End Sub

        ''' <summary>
        ''' "name=value" sets a setting; "name" alone reads it back.
        ''' </summary>
        Public Function Config(configurationString As String) As String
            Dim parts As String() = configurationString.Split(New Char() {"="c}, 2)
            If parts.Length = 2 Then
                _config(parts(0).Trim()) = parts(1)
                Return String.Empty
            End If
            Dim value As String = Nothing
            Return If(_config.TryGetValue(parts(0).Trim(), value), value, String.Empty)
        End Function

        Public Sub Sale()
            If Gateway = IchargeGateways.gwNoGateway Then Throw New InPayIchargeException(101, "No gateway specified.")

            With Response
                .InvoiceNumber = InvoiceNumber
                ' An empty TransactionId becomes ten random hex characters here, while InPay takes
                ' the transaction ID from the gateway's reply.
                .TransactionId = If(String.IsNullOrEmpty(TransactionId), Guid.NewGuid().ToString("N").Substring(0, 10), TransactionId)
                .Approved = ApproveSales
                If ApproveSales Then
                    .Code = "1"
                    .Text = "This transaction has been approved."
                    .ApprovalCode = .TransactionId.Substring(0, 6).ToUpperInvariant()
                    .ApprovedAmount = TransactionAmount
                Else
                    .Code = "2"
                    .Text = "This transaction has been declined."
                    .ApprovalCode = String.Empty
                    .ApprovedAmount = String.Empty
                End If
            End With
        End Sub

    End Class

End Namespace
