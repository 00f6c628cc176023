' Describes a zone by ID, name and a comma-separated ZipCodes string, with creation, modification,
' archive and sync fields. PostalCodeList turns ZipCodes into a list on every read: each piece is
' trimmed, blanks are dropped and duplicates are kept out. Option Compare Text makes the <> test
' there case-insensitive, but List.Contains still compares exactly.
Option Compare Text
Imports System.Data.SqlServerCe

<Serializable()> _
Public Class Zone

    Public Sub New()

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

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property
    Private _Name As String

    Public Property ZipCodes() As String
        Get
            Return _ZipCodes
        End Get
        Set(ByVal value As String)
            _ZipCodes = value
        End Set
    End Property
    Private _ZipCodes As String


    Public Property LastModified() As DateTime
        Get
            Return _LastModified
        End Get
        Set(ByVal value As DateTime)
            _LastModified = value
        End Set
    End Property
    Private _LastModified As DateTime

    Public Property Created() As DateTime
        Get
            Return _Created
        End Get
        Set(ByVal value As DateTime)
            _Created = value
        End Set
    End Property
    Private _Created As Date

    Public Property Archived() As Boolean
        Get
            Return _Archived
        End Get
        Set(ByVal value As Boolean)
            _Archived = value
        End Set
    End Property
    Private _Archived As Boolean

    ''' <summary>
    ''' Builds a new list on each read, so changing the returned list does not change ZipCodes.
    ''' Example: " A1, b2,,A1 , a1" yields A1, b2 and a1, because Contains treats a1 and A1 as
    ''' different.
    ''' </summary>
    Public ReadOnly Property PostalCodeList() As List(Of String)
        Get
            Dim res As New List(Of String)
            ' A Nothing ZipCodes gives an empty list instead of an exception from Split.
            If _ZipCodes Is Nothing Then
                Return res
            End If

            Dim PostalCodes() As String = _ZipCodes.Split(","c)
            For Each PostalCode As String In PostalCodes

                If PostalCode.Trim <> "" And Not res.Contains(PostalCode.Trim) Then
                    res.Add(PostalCode.Trim)
                End If
            Next

            Return res
        End Get
    End Property

    Public Property LastModifiedBy() As Guid
        Get
            Return _LastModifiedBy
        End Get
        Set(ByVal value As Guid)
            _LastModifiedBy = value
        End Set
    End Property
    Private _LastModifiedBy As Guid

    Public Property SyncVersion() As Long
        Get
            Return _SyncVersion
        End Get
        Set(ByVal value As Long)
            _SyncVersion = value
        End Set
    End Property
    Private _SyncVersion As Long

End Class
