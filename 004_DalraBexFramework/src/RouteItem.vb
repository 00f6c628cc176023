' Extends Order with the fields a route stop needs, and copies its public property values onto any
' other object by reflection. The constructor gives the inherited Pickup a new ItemState. CopyTo
' and Copy run the same loop, and Copy also returns the target it was given.
Imports System.Reflection

Public Class RouteItem
    Inherits Order

#Region "  Construction and private stuff  "

#End Region

#Region "  Public interface  "

    Public Property ID As Guid
    Public Property Schedule As Schedule
    Public Property Archived As Boolean
    Public Property Identifier As Integer

    Public Sub New()
        Pickup = New ItemState()
    End Sub

    Public Sub CopyTo(ByRef target As Object)
        Dim oType As Type = Me.GetType
        Dim tType As Type = target.GetType

        Dim oProperties() As PropertyInfo = oType.GetProperties

        ' GetProperties includes the inherited Order properties. Each one is written only when the
        ' target has a writable property of the same name, and SetValue throws if the value does
        ' not fit that property's type.
        For Each oProperty As PropertyInfo In oProperties
            Dim tProperty As PropertyInfo = tType.GetProperty(oProperty.Name)
            If tProperty Is Nothing = False Then
                If tProperty.CanWrite Then
                    tProperty.SetValue(target, oProperty.GetValue(Me, Nothing), Nothing)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same as CopyTo, but returns the same target object it filled.
    ''' </summary>
    Public Function Copy(target As Object) As Object
        Dim oType As Type = Me.GetType
        Dim tType As Type = target.GetType

        Dim oProperties() As PropertyInfo = oType.GetProperties

        For Each oProperty As PropertyInfo In oProperties
            Dim tProperty As PropertyInfo = tType.GetProperty(oProperty.Name)
            If tProperty Is Nothing = False Then
                If tProperty.CanWrite Then
                    tProperty.SetValue(target, oProperty.GetValue(Me, Nothing), Nothing)
                End If
            End If
        Next

        Return target
    End Function

#End Region

End Class
