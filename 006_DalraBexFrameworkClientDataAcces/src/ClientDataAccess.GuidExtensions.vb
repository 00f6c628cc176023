Imports System.Runtime.CompilerServices
Imports System.Text
Imports DalraBex.Framework.CompilerExtensions

''' <summary>
''' Comma-joining and hex-literal helpers for Guid lists. The List and array overloads all
''' funnel into the IEnumerable overloads, so formatting rules live in one place.
''' </summary>
Public Module GuidExtensions

    ''' <summary>
    ''' A simple extension method on <see cref="IEnumerable(Of Guid)" /> that
    ''' provides a convenience wrapper of calling the <c>String.Join</c>
    ''' method passing ',' as the <c>separator</c> parameter.
    ''' </summary>
    ''' <param name="guids">Enumerable source.</param>
    ''' <returns>
    ''' The result of calling <c>String.Join(",", guids)</c>
    ''' </returns>
    <Extension>
    Public Function ToGuidString(ByRef guids As List(Of Guid)) As String
        ' The cast selects the IEnumerable overload. Without it, overload resolution would
        ' pick this List overload again and recurse forever.
        Return DirectCast(guids, IEnumerable(Of Guid)).ToGuidString()
    End Function

    ''' <summary>
    ''' A simple extension method on <see cref="IEnumerable(Of Guid)" /> that
    ''' provides a convenience wrapper of calling the <c>String.Join</c>
    ''' method passing ',' as the <c>separator</c> parameter.
    ''' </summary>
    ''' <param name="guids">Enumerable source.</param>
    ''' <returns>
    ''' The result of calling <c>String.Join(",", guids)</c>
    ''' </returns>
    <Extension>
    Public Function ToGuidString(ByRef guids As Guid()) As String
        Return DirectCast(guids, IEnumerable(Of Guid)).ToGuidString()
    End Function

    ''' <summary>
    ''' A simple extension method on <see cref="IEnumerable(Of Guid)" /> that
    ''' provides a convenience wrapper of calling the <c>String.Join</c>
    ''' method passing ',' as the <c>separator</c> parameter.
    ''' </summary>
    ''' <param name="guids">Enumerable source.</param>
    ''' <returns>
    ''' The result of calling <c>String.Join(",", guids)</c>
    ''' </returns>
    <Extension>
    Public Function ToGuidString(ByRef guids As IEnumerable(Of Guid)) As String
        ' Each Guid uses its default dashed 36-character text. An empty sequence yields
        ' String.Empty.
        Return String.Join(",", guids)
    End Function

    ''' <summary>
    ''' A simple extension method that converts a delimited string
    ''' of Guids into a strongly-typed list of Guids.
    ''' </summary>
    ''' <param name="delimitedString">
    ''' Delimited string of tokens to be converted into Guids.
    ''' </param>
    ''' <returns>A strongly-typed list of Guids.</returns>
    ''' <remarks>
    ''' This is effectively a reversal of <see cref="ToGuidString(List(Of Guid))"/>.
    ''' </remarks>
    <Extension>
    Public Function ToGuidList(ByRef delimitedString As String) As List(Of Guid)
        Dim tmp As Guid
        Dim result = New List(Of Guid)

        If delimitedString.IsNotNullOrEmpty() Then
            ' Empty tokens such as ",," are dropped. Tokens that fail to parse are skipped
            ' silently, so the result can be shorter than the token count. Order and
            ' duplicates are kept.
            For Each token In delimitedString.Split({","c}, StringSplitOptions.RemoveEmptyEntries)
                If Not String.IsNullOrEmpty(token) AndAlso Guid.TryParse(token, tmp) Then
                    result.Add(tmp)
                End If
            Next
        End If

        Return result
    End Function

    Public Function ToHexString(ByRef delimitedString As String) As String
        ' Nothing in gives Nothing out. Text with no parseable Guid gives String.Empty,
        ' because the list overload returns that for an empty list.
        Return delimitedString?.ToGuidList()?.ToHexString()
    End Function

    ''' <summary>
    ''' A simple extension method on <see cref="Guid"/> that
    ''' generates a hex string representation of the instance
    ''' with the format from earlier versions of the framework.
    ''' </summary>
    ''' <param name="guid">Target instance.</param>
    ''' <returns>Hex string representation of the instance.</returns>
    <Extension>
    Public Function ToHexString(ByRef guid As Guid) As String
        ' ToByteArray stores the first three fields little-endian, so the hex differs from
        ' ToString order. For example, 00112233-4455-6677-8899-aabbccddeeff gives
        ' X'33221100554477668899aabbccddeeff'.
        Dim bytes = guid.ToByteArray()
        ' 16 bytes become 32 hex digits, plus X and two quotes, for 35 characters.
        Dim len = bytes.Length * 2 + 3
        ' Capacity and maximum capacity are both exact, so appending more than 35 characters
        ' throws.
        Dim result = New StringBuilder(len, len)
        result.Append("X"c).Append("'"c)

        For Each b In bytes
            result.AppendFormat("{0:x2}", b)
        Next

        Return result.Append("'"c).ToString()
    End Function

    ''' <summary>
    ''' A simple extension method on <see cref="IEnumerable(Of Guid)" /> that
    ''' generates a concatenated comma-delimited string of Guids formatted
    ''' in the legacy DalraBex format as hex string token wrapped in single-quotes.
    ''' </summary>
    ''' <param name="guids">Enumerable source.</param>
    ''' <returns>Comma-delimited string of Guids.</returns>
    <Extension>
    Public Function ToHexString(ByRef guids As List(Of Guid)) As String
        Return DirectCast(guids, IEnumerable(Of Guid)).ToHexString()
    End Function

    ''' <summary>
    ''' A simple extension method on <see cref="IEnumerable(Of Guid)" /> that
    ''' generates a concatenated comma-delimited string of Guids formatted
    ''' in the legacy DalraBex format as hex string token wrapped in single-quotes.
    ''' </summary>
    ''' <param name="guids">Enumerable source.</param>
    ''' <returns>Comma-delimited string of Guids.</returns>
    <Extension>
    Public Function ToHexString(ByRef guids As IEnumerable(Of Guid)) As String
        If guids Is Nothing OrElse guids.Count() <= 0 Then
            Return String.Empty
        Else

            ' 36 = # of Guid characters
            ' Removed all dashes (-) in original
            '  & added two single-quotes per Guid
            '  & an extra comma (,) in between each.

            Dim length = (36 * guids.Count()) - 1
            ' The maximum capacity equals the exact length, so any change to the token format
            ' must also change this formula.
            Dim result = New StringBuilder(length, length)

            For i = 0 To guids.Count() - 1
                result.Append(guids(i).ToHexString())

                ' The comma goes only between tokens, never after the last one.
                If i <> guids.Count() - 1 Then
                    result.Append(","c)
                End If
            Next

            Return result.ToString()
        End If
    End Function

End Module
