Imports System.Reflection

''' <summary>
''' Compares two objects member by member: simple values with Equals, lists element by element,
''' and other objects through their public readable properties. Properties marked
''' ComparisonIgnore are skipped. Used to find out whether an item differs from its stored copy.
''' </summary>
Public Class CompareObjects

#Region " Methods "

    ''' <summary>
    ''' True when both objects hold the same values, including when both are Nothing.
    ''' </summary>
    Public Function Compare(ByVal object1 As Object, ByVal object2 As Object) As Boolean
        Return Compare(object1, object2, New HashSet(Of Object)(ReferenceEqualityComparer.Instance))
    End Function

    Private Function Compare(ByVal object1 As Object, ByVal object2 As Object, ByVal visited As HashSet(Of Object)) As Boolean
        If object1 Is Nothing OrElse object2 Is Nothing Then Return object1 Is Nothing AndAlso object2 Is Nothing
        If Object.ReferenceEquals(object1, object2) Then Return True

        Dim type As Type = object1.GetType
        If type IsNot object2.GetType Then Return False

        If type.IsPrimitive OrElse type.IsEnum OrElse TypeOf object1 Is String OrElse TypeOf object1 Is Decimal OrElse
            TypeOf object1 Is DateTime OrElse TypeOf object1 Is Guid OrElse TypeOf object1 Is TimeSpan OrElse Not type.IsClass AndAlso type.GetProperties(BindingFlags.Public Or BindingFlags.Instance).Length = 0 Then
            Return object1.Equals(object2)
        End If

        ' An object already being compared further up counts as equal, so cycles end.
        If Not visited.Add(object1) Then Return True

        If TypeOf object1 Is IEnumerable Then
            Dim list1 As New List(Of Object)(DirectCast(object1, IEnumerable).Cast(Of Object))
            Dim list2 As New List(Of Object)(DirectCast(object2, IEnumerable).Cast(Of Object))
            If list1.Count <> list2.Count Then Return False
            For index As Integer = 0 To list1.Count - 1
                If Not Compare(list1(index), list2(index), visited) Then Return False
            Next
            Return True
        End If

        For Each prop As PropertyInfo In type.GetProperties(BindingFlags.Public Or BindingFlags.Instance)
            If Not prop.CanRead OrElse prop.GetIndexParameters.Length > 0 Then Continue For
            If prop.IsDefined(GetType(ComparisonIgnoreAttribute), True) Then Continue For
            If Not Compare(prop.GetValue(object1, Nothing), prop.GetValue(object2, Nothing), visited) Then Return False
        Next

        Return True
    End Function

#End Region

#Region " Classes "

    Private NotInheritable Class ReferenceEqualityComparer
        Implements IEqualityComparer(Of Object)

        Public Shared ReadOnly Instance As New ReferenceEqualityComparer

        Public Shadows Function Equals(x As Object, y As Object) As Boolean Implements IEqualityComparer(Of Object).Equals
            Return Object.ReferenceEquals(x, y)
        End Function

        Public Shadows Function GetHashCode(obj As Object) As Integer Implements IEqualityComparer(Of Object).GetHashCode
            Return Runtime.CompilerServices.RuntimeHelpers.GetHashCode(obj)
        End Function

    End Class

#End Region

End Class
