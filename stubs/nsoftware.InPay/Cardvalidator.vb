' Stands in for nsoftware.InPay.Cardvalidator (/n software InPay): checks a card number by its
' characters, length and Luhn check digit, and its expiry date against today.
Namespace nsoftware.InPay

    Public Class InPayCardvalidatorException
        Inherits Exception

        Public Sub New(code As Integer, message As String)
            MyBase.New(message)
            Me.Code = code
        End Sub

        Public ReadOnly Property Code As Integer
    End Class

    Public Class Cardvalidator

        ''' <summary>
        ''' RuntimeLicense is kept but never read in this stub, whereas the /n software components
        ''' check the runtime license key they are given when deployed.
        ''' </summary>
        Public Property RuntimeLicense As String
        Public Property CardNumber As String = String.Empty
        Public Property CardExpMonth As Integer
        Public Property CardExpYear As Integer

        Public Sub ValidateCard()
            Dim number As String = If(CardNumber, String.Empty).Replace(" ", "").Replace("-", "")
            If number.Any(Function(c) Not Char.IsDigit(c)) Then
                Throw New InPayCardvalidatorException(703, "Card number contains invalid characters.")
            End If
            If number.Length < 12 OrElse number.Length > 19 OrElse Not LuhnCheck(number) Then
                Throw New InPayCardvalidatorException(504, "Card number failed the check digit test.")
            End If

            Dim year As Integer = If(CardExpYear < 100, 2000 + CardExpYear, CardExpYear)
            If CardExpMonth < 1 OrElse CardExpMonth > 12 OrElse year < 1 OrElse year > 9998 Then
                Throw New InPayCardvalidatorException(505, "Invalid expiration date.")
            End If
            ' A card is good through the last day of its expiry month.
            If New Date(year, CardExpMonth, 1).AddMonths(1) <= Date.Today Then
                Throw New InPayCardvalidatorException(506, "Card has expired.")
            End If
        End Sub

        Private Shared Function LuhnCheck(number As String) As Boolean
            Dim sum As Integer = 0
            Dim doubleIt As Boolean = False
            For i As Integer = number.Length - 1 To 0 Step -1
                Dim digit As Integer = AscW(number(i)) - AscW("0"c)
                If doubleIt Then
                    digit *= 2
                    If digit > 9 Then digit -= 9
                End If
                sum += digit
                doubleIt = Not doubleIt
            Next
            Return sum Mod 10 = 0
        End Function

    End Class

End Namespace
