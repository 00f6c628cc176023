#Region "Imports"
Imports System.Runtime.CompilerServices
Imports System.Security
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Globalization
#End Region
Namespace CompilerExtensions
    ''' <summary> A string extensions class.</summary>
    Public Module StringExtension

        ''' <summary>
        ''' Converts a secure string into a masked string that shows only the last characters.
        ''' </summary>
        ''' <param name="value">             The value to extend.</param>
        ''' <param name="visibleCharacters"> The visible characters.</param>
        ''' <returns> The given data converted to a string.</returns>
        <Extension()>
        Public Function ToMaskedString(ByVal value As SecureString, ByVal visibleCharacters As Integer) As String
            Try
                ' A null value, or a visibleCharacters that is negative or longer than the text,
                ' throws inside the Try and yields "". Example: "123456789" with 4 visible gives
                ' "●●●●●6789".
                Dim valuePtr = Marshal.SecureStringToBSTR(value)
                Try
                    Dim valueStr = Marshal.PtrToStringBSTR(valuePtr)
                    Return New String("●"c, valueStr.Length - visibleCharacters) & valueStr.Substring(valueStr.Length - visibleCharacters, visibleCharacters)
                Finally
                    Marshal.ZeroFreeBSTR(valuePtr)
                End Try
            Catch ex As Exception
                Return ""
            End Try

        End Function

        ''' <summary> Converts a secure string into a plaintext string. Sensitive.</summary>
        ''' <remarks> 
        ''' Delivers a non-encrypted string.
        ''' </remarks>
        ''' <param name="value"> The value to convert to plain text.</param>
        ''' <returns> This API supports the product infrastructure and is not intended to be used 
        ''' directly from your code.</returns>
        <Extension()>
        Public Function ToPlainTextString(ByVal value As SecureString) As String
            Try
                ' The result is an ordinary managed string holding the plain text. A null value
                ' yields "" through the catch.
                Dim valuePtr = Marshal.SecureStringToBSTR(value)
                Try
                    Dim valueStr = Marshal.PtrToStringBSTR(valuePtr)
                    Return valueStr
                Finally
                    Marshal.ZeroFreeBSTR(valuePtr)
                End Try
            Catch ex As Exception
                Return ""
            End Try

        End Function

        ''' <summary> Converts a string to a securestring.</summary>
        ''' <remarks> None.</remarks>
        ''' <param name="value"> The value to convert to secure string.</param>
        ''' <returns> A SecureString.</returns>
        <Extension()>
        Public Function ToSecureString(ByVal value As String) As SecureString
            Dim result As New SecureString()
            ' Null and whitespace-only input both give an empty SecureString, so "   " does not
            ' round-trip.
            If Not String.IsNullOrWhiteSpace(value) Then
                For Each letter As Char In value
                    result.AppendChar(letter)
                Next
            End If

            Return result

        End Function

        ''' <summary> Transforms this object into an integer. If there is an overflow error or the string 
        ''' cannot be converted, converts to the default value.</summary>
        ''' <param name="str">           The str.</param>
        ''' <param name="defaultValue">  The value returned if the conversion doesn't work.</param>
        ''' <returns> The given data converted to an Integer.</returns>
        <Extension()>
        Public Function ToInt(ByVal str As String, ByVal defaultValue As Integer) As Integer
            If Not String.IsNullOrEmpty(str) Then
                Dim i As Integer
                ' TryParse uses the current culture. Both "12a" and "3000000000" return
                ' defaultValue.
                If Integer.TryParse(str, i) Then
                    Return i
                Else
                    Return defaultValue
                End If
            Else
                Return defaultValue
            End If

        End Function

        ''' <summary> Transforms this object into an integer or explodes horribly. If there is an overflow 
        ''' error, the function re-throws the exception. If the string cannot be converted for 
        ''' other reasons, it will convert to zero.</summary>
        ''' <param name="str"> The str.</param>
        ''' <returns> The given data converted to an Integer.</returns>
        <Extension()>
        Public Function ToInt(ByVal str As String) As Integer
            Try
                If Not String.IsNullOrEmpty(str) Then
                    ' Only overflow escapes: "3000000000" throws, while "abc" and empty text give
                    ' 0.
                    Return Integer.Parse(str)
                Else
                    Return 0
                End If
            Catch ex As OverflowException
                Throw
            Catch
                Return 0
            End Try
        End Function

        ''' <summary> Transforms this object into a long. If there is an overflow error, the function re-throws the exception. If the string cannot be converted, converts to the default value.</summary>
        ''' <param name="str">           The str.</param>
        ''' <param name="defaultValue">  The value returned if the string cannot be converted into an integer.</param>
        ''' <returns> The given data converted to an Int64.</returns>
        <Extension()>
        Public Function ToLng(ByVal str As String, ByVal defaultValue As Int64) As Long
            Try
                ' Empty, null or malformed text returns defaultValue, and overflow is
                ' rethrown.
                If Not String.IsNullOrEmpty(str) Then
                    Return Int64.Parse(str)
                Else
                    Return defaultValue
                End If
            Catch ex As OverflowException
                Throw
            Catch
                Return defaultValue
            End Try
        End Function

        ''' <summary> Transforms this object into a long. If there is an overflow error or the string cannot be converted, converts to 0 (zero).</summary>
        ''' <param name="str">     The str.</param>
        ''' <returns> The given data converted to an Int64.</returns>
        <Extension()>
        Public Function ToLng(ByVal str As String) As Long
            If Not String.IsNullOrEmpty(str) Then
                Dim i As Long
                ' Every failure, overflow included, gives 0.
                Return If(Long.TryParse(str, i), i, 0L)
            End If
            Return 0L
        End Function

        ''' <summary> Transforms this object into a decimal or returns the default value if it
        ''' cannot be converted.</summary>
        ''' <param name="str">         The str.</param>
        ''' <param name="defaultValue">The default value to return.</param>
        ''' <returns> The given data converted to a Decimal.</returns>
        <Extension()>
        Public Function ToDec(ByVal str As String, ByVal defaultValue As Decimal) As Decimal
            If Not String.IsNullOrEmpty(str) Then
                Dim d As Decimal
                ' Parsing uses the current culture. In a culture where the comma is a group
                ' separator, "1,5" parses as 15.
                Return If(Decimal.TryParse(str, d), d, defaultValue)
            Else
                Return defaultValue
            End If
        End Function

        ''' <summary> Transforms a string into a decimal or returns Decimal.Zero if it cannot be converted.</summary>
        ''' <param name="str"> The str.</param>
        ''' <returns> The given data converted to a Decimal.</returns>
        <Extension()>
        Public Function ToDec(ByVal str As String) As Decimal
            Dim d As Decimal
            If Not String.IsNullOrEmpty(str) Then
                Return If(Decimal.TryParse(str, d), d, Decimal.Zero)
            Else
                ' Nothing for Decimal is zero, so empty text gives the same result as a failed
                ' parse.
                Return Nothing
            End If
        End Function

        ''' <summary> Transforms this object into a Boolean.</summary>
        ''' <param name="str">          The str.</param>
        ''' <param name="defaultValue"> The default value.</param>
        ''' <returns> The given data converted to a Boolean.</returns>
        <Extension()>
        Public Function ToBool(ByVal str As String, ByVal defaultValue As Boolean) As Boolean
            If Not String.IsNullOrEmpty(str) Then
                Dim b As Boolean
                ' Boolean.TryParse accepts only "True" or "False", case-insensitive and with
                ' surrounding whitespace. Input such as "1" or "yes" gives defaultValue.
                Return If(Boolean.TryParse(str, b), b, defaultValue)
            Else
                Return defaultValue
            End If
        End Function

        ''' <summary> Converts a string into a Boolean. If the string cannot be converted, it returns false.</summary>
        ''' <param name="str">          The str.</param>
        ''' <returns> The given data converted to a Boolean.</returns>
        <Extension()>
        Public Function ToBool(ByVal str As String) As Boolean
            If Not String.IsNullOrEmpty(str) Then
                Dim b As Boolean
                Return If(Boolean.TryParse(str, b), b, False)
            Else
                Return False
            End If
        End Function

        ''' <summary> Transforms this object from UTC into a provided timezone date time. </summary>
        ''' <remarks> 
        ''' Want to analyze the time zone of the text string itself prior to deciding
        ''' how to tweak things.
        ''' </remarks>
        ''' <param name="str">                 The str.</param>
        ''' <param name="destinationTimeZone"> The destination time zone.</param>
        ''' <returns> The given data converted to a Date.</returns>
        <Extension()>
        Public Function ToDateTimeAdjusted(ByVal str As String, ByVal destinationTimeZone As TimeZoneInfo) As DateTime
            If Not String.IsNullOrEmpty(str) Then
                Dim d As DateTime
                If DateTime.TryParse(str, CultureInfo.CurrentCulture, DateTimeStyles.AssumeUniversal Or DateTimeStyles.AdjustToUniversal, d) Then
                    ' Text without a zone is treated as UTC. Text carrying an offset or a Z is
                    ' adjusted to UTC before the conversion.
                    ' Empty or unparseable text gives MinValue with no conversion.
                    d = TimeZoneInfo.ConvertTimeFromUtc(d, destinationTimeZone)
                Else
                    d = Date.MinValue
                End If
                Return d
            Else
                Return Date.MinValue
            End If
        End Function

        ''' <summary> Transforms this object from a date/time string to a DateTime struct.</summary>
        ''' <param name="str">          The str.</param>
        ''' <param name="defaultValue"> The default value.</param>
        ''' <returns> The given data converted to a Date.</returns>
        <Extension()>
        Public Function ToDateTime(ByVal str As String, ByVal defaultValue As DateTime) As DateTime
            If Not String.IsNullOrEmpty(str) Then
                Dim d As DateTime
                Return If(DateTime.TryParse(str, d), d, defaultValue)
            Else
                Return defaultValue
            End If
        End Function
        <Extension()>
        Public Function ToDateTimeLocalTime(ByVal str As String, ByVal defaultValue As DateTime) As DateTime
            Dim dt As DateTime = ToDateTime(str, defaultValue)
            ' MinValue passes through unshifted so "no date" stays recognisable. Any other value,
            ' including a non-MinValue default, is shifted. ToLocalTime treats an Unspecified kind
            ' as UTC.
            If dt = DateTime.MinValue Then
                Return dt
            Else
                Return dt.ToLocalTime
            End If
        End Function
        ''' <summary> Transforms this object from a date/time string to a DateTime struct or sets it to DateTime.MinValue.</summary>
        ''' <param name="str"> The str.</param>
        ''' <returns> The given data converted to a Date.</returns>
        <Extension()>
        Public Function ToDateTime(ByVal str As String) As DateTime
            If Not String.IsNullOrEmpty(str) Then
                Dim d As DateTime
                ' Same as the overload with a default, using MinValue as the default.
                Return If(DateTime.TryParse(str, d), d, DateTime.MinValue)
            Else
                Return DateTime.MinValue
            End If
        End Function

        ''' <summary> String matching extension that uses regular expressions.</summary>
        ''' <param name="value">             The value to extend.</param>
        ''' <param name="regularExpression"> The regular expression.</param>
        ''' <param name="matchEntirely">     True to match entirely.</param>
        ''' <returns> True if the string matches</returns>
        <Extension()>
        Public Function IsMatch(ByVal value As String, ByVal regularExpression As String, ByVal matchEntirely As Boolean) As Boolean
            ' \A and \z anchor the whole string, and \z also rejects a trailing newline. The
            ' pattern is grouped, so top-level alternation such as "a|b" stays inside the
            ' anchors. A Nothing value throws.
            Return Regex.IsMatch(value, If(matchEntirely, "\A(?:" & regularExpression & ")\z", regularExpression))
        End Function

        ''' <summary> Returns the left characters of a string or everything if the string is not long enough. If the string is Nothing, returns an empty string.
        ''' Like a double implied IIF here. First IIF makes sure that the string is checked for length before doing a substring.</summary>
        ''' <param name="value">             The string to travel.</param>
        ''' <param name="maximumCharacters"> The maximum Characters.</param>
        ''' <returns> A string.</returns>
        <Extension()>
        Public Function Truncate(ByVal value As String, ByVal maximumCharacters As Integer) As String
            ' Null or empty text gives "". A negative maximumCharacters makes Substring throw.
            If Not String.IsNullOrEmpty(value) Then
                If value.Length > maximumCharacters Then
                    value = value.Substring(0, maximumCharacters)
                End If
            Else
                Return ""
            End If
            Return value
        End Function

        ''' <summary> Removes the namespace qualifier from an Fully Qualify Class Name.</summary>
        ''' <param name="value"> The value to extend.</param>
        ''' <returns> A string.</returns>
        <Extension()>
        Public Function RemoveNamespace(ByVal value As String) As String
            If Not String.IsNullOrEmpty(value) Then
                ' Keeps the text after the last dot, so "A.B.C" gives "C" and "A.B." gives "".
                If value.Contains(".") Then
                    value = value.Substring(value.LastIndexOf(".") + 1)
                End If
            Else
                Return ""
            End If
            Return value
        End Function

        ''' <summary> String search.</summary>
        ''' <param name="source">           Source for the.</param>
        ''' <param name="value">            The value.</param>
        ''' <param name="comparisonMethod"> The comparison method.</param>
        ''' <returns> True if it succeeds, false if it fails.</returns>
        <Extension()>
        Public Function Contains(ByVal source As String, ByVal value As String, ByVal comparisonMethod As StringComparison) As Boolean
            ' A Nothing source throws. An empty value always returns True, because IndexOf of ""
            ' is 0.
            Return source.IndexOf(value, comparisonMethod) >= 0
        End Function

        ''' <summary> Converts a string into an Enum of the specified type.</summary>
        ''' <typeparam name="T"> Type of enum to convert to.</typeparam>
        ''' <param name="string"> String representation to convert.</param>
        ''' <returns> The given data converted to a T.</returns>
        <Extension()>
        Function ToEnum(Of T)(ByVal [string] As String) As T
            ' T must be an enum type. Enum.Parse is case-sensitive, accepts numeric text and
            ' comma-separated flag names, and throws ArgumentException on an unknown name.
            Return DirectCast([Enum].Parse(GetType(T), [string]), T)
        End Function

        ''' <summary> Converts an integer value into its corresponding Enum of the specified type.</summary>
        ''' <typeparam name="T"> Type of enum to convert into.</typeparam>
        ''' <param name="integer"> Integer value to convert.</param>
        ''' <returns> The given data converted to a T.</returns>
        <Extension()> _
        Public Function ToEnum(Of T)([integer] As Integer) As T
            ' Any integer is accepted, even one that is not a defined member, so 99 gives a T
            ' whose value is 99.
            Return DirectCast([Enum].Parse(GetType(T), [integer].ToString()), T)
        End Function
    End Module
End Namespace
