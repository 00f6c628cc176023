' String extension methods: null and whitespace tests, SecureString conversions, lenient parsers
' to Int32, Int64, Decimal, Boolean and DateTime, regex matching, and small text edits such as
' truncation, suffix removal and whitespace stripping. Most parsers come in pairs: one returns a
' caller-given default for null, empty or unparsable text, and the other falls back to zero, False
' or DateTime.MinValue. The Int32 and Int64 pairs handle overflow differently: the Parse-based
' overloads rethrow OverflowException, while the TryParse-based ones return the fallback for
' overflow too. No method keeps state.
Imports System.Runtime.InteropServices
Imports System.Security
Imports System.Text.RegularExpressions

Namespace CompilerExtensions
    Public Module StringExtension

        ''' <summary>
        ''' Because these are extension methods, they can be called on a Nothing string without a
        ''' NullReferenceException.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Function IsNullOrEmpty(ByVal str As String) As Boolean
            Return String.IsNullOrEmpty(str)
        End Function

        <System.Runtime.CompilerServices.Extension()>
        Public Function IsNullOrWhiteSpace(ByVal str As String) As Boolean
            Return String.IsNullOrWhiteSpace(str)
        End Function


        <System.Runtime.CompilerServices.Extension()>
        Public Function IsNotNullOrEmpty(ByVal str As String) As Boolean
            Return Not String.IsNullOrEmpty(str)
        End Function

        <System.Runtime.CompilerServices.Extension()>
        Public Function IsNotNullOrWhiteSpace(ByVal str As String) As Boolean
            Return Not String.IsNullOrWhiteSpace(str)
        End Function

        ''' <summary>
        ''' Shows only the last visibleCharacters characters and replaces the rest with a bullet
        ''' character. Any exception, including a visibleCharacters value that is larger than the
        ''' length or negative, makes the Catch return an empty string.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Function ToMaskedString(ByVal value As SecureString, ByVal visibleCharacters As Integer) As String
            If value Is Nothing Then
                Return String.Empty
            End If

            Try
                '# Get the pointer to the Unicode string (must be freed)
                Dim valuePointer As IntPtr = Marshal.SecureStringToBSTR(value)

                '# Convert Unicode string to a managed value
                Dim actualValue As String = Marshal.PtrToStringBSTR(valuePointer)

                '# Free the Unicode string
                Marshal.ZeroFreeBSTR(valuePointer)

                ' With the text "secret12" and 2, the result is six bullets followed by "12".
                Return New String("●"c, actualValue.Length - visibleCharacters) & actualValue.Substring(actualValue.Length - visibleCharacters, visibleCharacters)

            Catch ex As Exception
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' Returns the whole secret as an ordinary managed string; Nothing or any exception gives
        ''' an empty string.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Function ToPlainTextString(ByVal value As SecureString) As String
            If value Is Nothing Then
                Return String.Empty
            End If

            Try
                '# Get the pointer to the Unicode string (must be freed)
                Dim valuePointer As IntPtr = Marshal.SecureStringToBSTR(value)

                '# Convert Unicode string to a managed value
                Dim actualValue As String = Marshal.PtrToStringBSTR(valuePointer)

                '# Free the Unicode string
                Marshal.ZeroFreeBSTR(valuePointer)

                Return actualValue

            Catch ex As Exception
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' Null, empty or all-whitespace input gives an empty SecureString. Other input is copied
        ''' character by character, keeping any leading or trailing spaces.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Function ToSecureString(ByVal value As String) As SecureString
            Dim result As New SecureString

            If Not String.IsNullOrWhiteSpace(value) Then
                '# Add all characters in the char array to the SecureString. MakeReadOnly should be called when adding all characters is complete
                For Each c As Char In value
                    result.AppendChar(c)
                Next

            End If

            ' MakeReadOnly runs on both paths, so the returned SecureString can no longer be
            ' changed, and AppendChar on it throws.
            result.MakeReadOnly()

            Return result
        End Function


        ''' <summary>
        ''' TryParse makes overflow return defaultValue as well, so "99999999999" gives defaultValue
        ''' here, while the one-argument overload rethrows it.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Function ToInt(ByVal str As String, ByVal defaultValue As Int32) As Int32
            If Not String.IsNullOrEmpty(str) Then
                Dim convertedValue As Int32
                Dim success = Int32.TryParse(str, convertedValue)

                If success Then
                    Return convertedValue
                Else
                    Return defaultValue
                End If

            Else
                Return defaultValue
            End If
        End Function

        ''' <summary>
        ''' Nothing or empty gives 0, malformed text gives 0 through the general Catch, and overflow
        ''' is rethrown. The OverflowException Catch must stay before the general one, because VB
        ''' uses the first Catch that matches.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Function ToInt(ByVal str As String) As Int32
            Try
                If Not String.IsNullOrEmpty(str) Then
                    Return Int32.Parse(str)
                Else
                    Return 0
                End If
            Catch ex As OverflowException
                '# Value too large, leave "unhandled" and fix bad data.
                Throw
            Catch ex As Exception
                Return 0
            End Try
        End Function


        ''' <summary>
        ''' Null, empty or malformed input returns defaultValue, and overflow is rethrown.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Function ToLng(ByVal str As String, ByVal defaultValue As Int64) As Int64
            Try
                If Not String.IsNullOrEmpty(str) Then
                    Return Int64.Parse(str)
                Else
                    Return defaultValue
                End If
            Catch ex As OverflowException
                '# Value too large, leave "unhandled" and fix bad data.
                Throw
            Catch ex As Exception
                Return defaultValue
            End Try
        End Function

        ''' <summary>
        ''' Based on TryParse, so overflow also gives 0 here, unlike ToLng(str, defaultValue).
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Function ToLng(ByVal str As String) As Int64
            If Not String.IsNullOrEmpty(str) Then
                Dim result As Int64
                If Int64.TryParse(str, result) Then
                    Return result
                Else
                    Return 0
                End If
            Else
                Return 0
            End If
        End Function


        ''' <summary>
        ''' Parses with the current thread culture, so the accepted decimal and group separators
        ''' depend on that culture.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Function ToDec(ByVal str As String, ByVal defaultValue As Decimal) As Decimal
            If Not String.IsNullOrEmpty(str) Then
                Dim result As Decimal
                If Decimal.TryParse(str, result) Then
                    Return result
                Else
                    Return defaultValue
                End If
            Else
                Return defaultValue
            End If

        End Function

        <System.Runtime.CompilerServices.Extension()>
        Public Function ToDec(ByVal str As String) As Decimal
            If Not String.IsNullOrEmpty(str) Then
                Dim result As Decimal
                If Decimal.TryParse(str, result) Then
                    Return result
                Else
                    Return 0D
                End If
            Else
                Return 0D
            End If
        End Function


        ''' <summary>
        ''' Boolean.TryParse accepts only "True" or "False" in any letter case, with surrounding
        ''' whitespace allowed, so "1" or "yes" returns defaultValue.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Function ToBool(ByVal str As String, ByVal defaultValue As Boolean) As Boolean
            If Not String.IsNullOrEmpty(str) Then
                Dim result As Boolean
                If Boolean.TryParse(str, result) Then
                    Return result
                Else
                    Return defaultValue
                End If
            Else
                Return defaultValue
            End If
        End Function

        <System.Runtime.CompilerServices.Extension()>
        Public Function ToBool(ByVal str As String) As Boolean
            If Not String.IsNullOrEmpty(str) Then
                Dim result As Boolean
                If Boolean.TryParse(str, result) Then
                    Return result
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Function


        ''' <summary>
        ''' Text without a zone is treated as UTC. Text carrying "Z" or an offset is adjusted to UTC
        ''' before the conversion.
        ''' </summary>
        <Runtime.CompilerServices.Extension()>
        Public Function ToDateTimeAdjusted(str As String, destinationTimeZone As System.TimeZoneInfo) As DateTime
            'Returns DateTime.MinValue when string is null, empty or unconvertible
            If Not String.IsNullOrEmpty(str) Then
                Dim result As DateTime
                If DateTime.TryParse(str, Globalization.CultureInfo.CurrentCulture, Globalization.DateTimeStyles.AssumeUniversal Or Globalization.DateTimeStyles.AdjustToUniversal, result) Then
                    ' AdjustToUniversal gives the UTC Kind that ConvertTimeFromUtc requires, so
                    ' "12:00" with no zone becomes 14:00 in a zone two hours ahead of UTC.
                    Return System.TimeZoneInfo.ConvertTimeFromUtc(result, destinationTimeZone)
                Else
                    Return DateTime.MinValue
                End If
            Else
                Return DateTime.MinValue
            End If
        End Function

        ''' <summary>
        ''' Parses with the current culture and no style flags, so text without a zone gives a
        ''' DateTime of Unspecified Kind.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Function ToDateTime(ByVal str As String, ByVal defaultValue As DateTime) As DateTime
            If Not String.IsNullOrEmpty(str) Then
                Dim result As DateTime
                If DateTime.TryParse(str, result) Then
                    Return result
                Else
                    Return defaultValue
                End If
            Else
                Return defaultValue
            End If
        End Function

        <System.Runtime.CompilerServices.Extension()>
        Public Function ToDateTimeLocalTime(ByVal str As String, ByVal defaultValue As DateTime) As DateTime
            Dim tim As DateTime = str.ToDateTime(defaultValue)
            ' A parse result or default equal to DateTime.MinValue is returned unchanged and is
            ' not shifted by ToLocalTime.
            If tim = DateTime.MinValue Then Return tim
            ' ToLocalTime treats an Unspecified Kind as UTC, so zone-less text is read as UTC and
            ' moved to the machine's local time.
            Return tim.ToLocalTime
        End Function

        ''' <summary>
        ''' Same as the two-argument overload, with DateTime.MinValue as the fallback.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Function ToDateTime(ByVal str As String) As DateTime
            If Not String.IsNullOrEmpty(str) Then
                Dim result As DateTime
                If DateTime.TryParse(str, result) Then
                    Return result
                Else
                    Return DateTime.MinValue
                End If
            Else
                Return DateTime.MinValue
            End If
        End Function

        ''' <summary>
        ''' A regular expression comparison. 
        ''' </summary>
        ''' <param name="regularExpression">If match entirely is True, use .* in front and back of string to cause variable match</param>
        ''' <param name="matchEntirely">Determines if entire string must match the regex.</param>
        ''' <returns>True if expression resolves, False if not</returns>
        <System.Runtime.CompilerServices.Extension()>
        Public Function IsMatch(ByVal value As String, ByVal regularExpression As String, ByVal matchEntirely As Boolean) As Boolean
            ' \A and \z anchor to the whole input, and \z does not allow a trailing newline the
            ' way $ would. The pattern is grouped, so an alternation such as "a|b" stays inside the
            ' anchors.
            Return Regex.IsMatch(value, If(matchEntirely, "\A(?:" & regularExpression & ")\z", regularExpression))

        End Function


        ''' <summary>
        ''' Nothing or empty text becomes "". "abcdef" with 4 gives "abcd", and text within the
        ''' limit is returned as it is.
        ''' </summary>
        <Runtime.CompilerServices.Extension()>
        Public Function Truncate(value As String, maximumCharacters As Int32) As String
            If Not String.IsNullOrEmpty(value) Then
                If value.Length > maximumCharacters Then value = value.Substring(0, maximumCharacters)
                Return value
            Else
                Return ""
            End If
        End Function


        ''' <summary>
        ''' Retrieves the specified string before the end string
        ''' </summary>
        ''' <param name="source">The string being checked</param>
        ''' <param name="value">The string set at the end</param>
        ''' <returns>The string minus the end string</returns>
        <System.Runtime.CompilerServices.Extension()>
        Public Function TrimEnd(ByVal source As String, ByVal value As String) As String
            If Not source.EndsWith(value) Then
                Return source
            End If

            ' Because the text ends with value, its last occurrence is the suffix, so
            ' "report.txt.txt" with ".txt" gives "report.txt".
            Return source.Remove(source.LastIndexOf(value))
        End Function


        ''' <summary>
        ''' The test uses length alone: after whitespace is removed, the length must be a multiple
        ''' of four, so "abcd" passes and "abc" fails.
        ''' </summary>
        <Runtime.CompilerServices.Extension()>
        Public Function IsValidBase64String(value As String) As Boolean
            If String.IsNullOrEmpty(value) Or String.IsNullOrWhiteSpace(value) Then Return False
            value = value.RemoveWhitespace()
            Return ((value.Length Mod 4) = 0)
        End Function


        ''' <summary>
        ''' Copies the non-whitespace characters into a buffer the size of the input, then builds
        ''' the result from the filled part only, in one pass.
        ''' </summary>
        <Runtime.CompilerServices.Extension()>
        Public Function RemoveWhitespace(value As String) As String
            Dim newLength As Int32 = 0, source_Length As Int32 = value.Length
            ' VB array bounds are upper indices, so the buffer holds exactly source_Length
            ' characters, and empty input gives an empty array.
            Dim array As Char() = New Char(source_Length - 1) {}
            For i As Int32 = 0 To source_Length - 1
                If Not Char.IsWhiteSpace(value.Chars(i)) Then
                    array(newLength) = value.Chars(i)
                    newLength += 1
                End If
            Next

            Return New String(array, 0, newLength)
        End Function


        <Runtime.CompilerServices.Extension()>
        Public Function RemoveNamespace(value As String) As String
            If Not String.IsNullOrEmpty(value) Then
                ' Keeps the text after the last dot, so "System.Text.Encoding" gives "Encoding"
                ' and a trailing dot gives "".
                If value.Contains(".") Then value = value.Substring(value.LastIndexOf(".") + 1)
                Return value
            Else
                Return ""
            End If
        End Function

        <Runtime.CompilerServices.Extension()>
        Public Function Contains(ByVal source As String, ByVal value As String, ByVal comparisonMethod As StringComparison) As Boolean
            ' IndexOf returns -1 when value is absent, so any non-negative index means it was
            ' found. An empty value is found at index 0.
            Return source.IndexOf(value, comparisonMethod) >= 0
        End Function

        <Runtime.CompilerServices.Extension()>
        Public Function ToEnum(Of T)(ByVal [string] As String) As T
            ' Enum.Parse is case-sensitive here and also accepts numeric text. An unknown name
            ' throws ArgumentException.
            Return CType([Enum].Parse(GetType(T), [string]), T)
        End Function

        <Runtime.CompilerServices.Extension()>
        Public Function ToEnum(Of T)(ByVal [integer] As Int32) As T
            ' The integer is passed as text, so a number with no named member still converts
            ' without error and gives an unnamed T value.
            Return CType([Enum].Parse(GetType(T), [integer].ToString), T)
        End Function
    End Module

End Namespace
