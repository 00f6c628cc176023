''' <summary>
''' A route item is an Order with its own ID, Schedule, archived flag and integer Identifier, and
''' its constructor gives every new item a fresh ItemState as Pickup. CopyTo and Copy use reflection
''' to copy each public property of this object's runtime type onto the same-named writable property
''' of any target object, skipping names the target lacks or cannot set.
''' </summary>
Public Class RouteItem
    Inherits Order

    Public Sub New()
        Me.Pickup = New ItemState()
    End Sub

    Public Property ID() As Guid
        Get
            Return _ID
        End Get
        Set(ByVal value As Guid)
            _ID = value
        End Set
    End Property
    Private _ID As Guid

    Public Property Schedule() As Schedule
        Get
            Return _Schedule
        End Get
        Set(ByVal value As Schedule)
            _Schedule = value
        End Set
    End Property
    Private _Schedule As Schedule

    Private _RouteID As Guid

    Public Property Archived() As Boolean
        Get
            Return _Archived
        End Get
        Set(ByVal value As Boolean)
            _Archived = value
        End Set
    End Property
    Private _Archived As Boolean

    Public Property Identifier() As Integer
        Get
            Return _Identifier
        End Get
        Set(ByVal value As Integer)
            _Identifier = value
        End Set
    End Property
    Private _Identifier As Integer

    ''' <summary>
    ''' ByRef has no effect on the outcome because target is never reassigned; the properties are
    ''' set on the object passed in.
    ''' </summary>
    Public Sub CopyTo(ByRef target As Object)
        Dim targetType As Type = target.GetType()
        Dim selfType As Type = Me.GetType()

        For Each prop In selfType.GetProperties
            Dim targetProp = targetType.GetProperty(prop.Name)
            If targetProp IsNot Nothing Then
                If targetProp.CanWrite Then
                    ' Values are assigned as they are, so reference-type properties end up
                    ' pointing at the same objects on both sides, and a value whose type does not
                    ' fit the target property throws.
                    targetProp.SetValue(target, prop.GetValue(Me, Nothing), Nothing)
                End If
            End If
        Next
    End Sub

    Public Function Copy(ByVal target As Object) As Object
        Dim targetType As Type = target.GetType()
        Dim selfType As Type = Me.GetType()

        For Each prop In selfType.GetProperties
            Dim targetProp = targetType.GetProperty(prop.Name)
            If targetProp IsNot Nothing Then
                If targetProp.CanWrite Then
                    targetProp.SetValue(target, prop.GetValue(Me, Nothing), Nothing)
                End If
            End If
        Next
        ' Returns the same target instance that was passed in, now updated.
        Return target
    End Function
End Class
