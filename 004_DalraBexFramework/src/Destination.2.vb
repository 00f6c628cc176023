' Holds one delivery address with its contact details and formats it three ways: as a multi-line
' block, as one comma-joined line, and as one line for geocoding. Every string field starts as ""
' rather than Nothing, so the formatters can call Trim and compare against "" without null checks.
' The name-bearing variants put company and contact names in front of the plain address, then call
' the plain formatter to append the rest. Because the formatters read the fields directly, they
' always reflect the latest property assignments. No formatter caches anything.
Option Compare Text

Imports System.Data.SqlServerCe
Imports System.Data.SqlClient

''' <summary>
''' Binary serialization walks the whole object graph, so the Zone held in _Zone must also be
''' serializable for a Destination to serialize.
''' </summary>
<Serializable()> _
Public Class Destination

    Private _ID As Guid

    Public Property ID() As Guid
        Get
            Return _ID
        End Get
        Set(ByVal value As Guid)
            _ID = value
        End Set
    End Property

    ''' <summary>
    ''' The formatters call Trim on this and the other address strings, so a caller who assigns
    ''' Nothing instead of "" makes them throw NullReferenceException.
    ''' </summary>
    Private _ContactName As String = ""

    Public Property ContactName() As String
        Get
            Return _ContactName
        End Get
        Set(ByVal value As String)
            _ContactName = value
        End Set
    End Property

    Private _CompanyName As String = ""

    Public Property CompanyName() As String
        Get
            Return _CompanyName
        End Get
        Set(ByVal value As String)
            _CompanyName = value
        End Set
    End Property

    Private _Address1 As String = ""

    Public Property Address1() As String
        Get
            Return _Address1
        End Get
        Set(ByVal value As String)
            _Address1 = value
        End Set
    End Property

    Private _Address2 As String = ""

    Public Property Address2() As String
        Get
            Return _Address2
        End Get
        Set(ByVal value As String)
            _Address2 = value
        End Set
    End Property

    Private _City As String = ""

    Public Property City() As String
        Get
            Return _City
        End Get
        Set(ByVal value As String)
            _City = value
        End Set
    End Property

    Private _State As String = ""

    Public Property State() As String
        Get
            Return _State
        End Get
        Set(ByVal value As String)
            _State = value
        End Set
    End Property

    Private _PostalCode As String = ""

    Public Property PostalCode() As String
        Get
            Return _PostalCode
        End Get
        Set(ByVal value As String)
            _PostalCode = value
        End Set
    End Property

    Private _Country As String = ""

    Public Property Country() As String
        Get
            Return _Country
        End Get
        Set(ByVal value As String)
            _Country = value
        End Set
    End Property

    Private _Comments As String = ""

    Public Property Comments() As String
        Get
            Return _Comments
        End Get
        Set(ByVal value As String)
            _Comments = value
        End Set
    End Property

    ''' <summary>
    ''' Created eagerly, so a new Destination never hands out a null Zone.
    ''' </summary>
    Private _Zone As New Zone

    Public Property Zone() As Zone
        Get
            Return _Zone
        End Get
        Set(ByVal value As Zone)
            _Zone = value
        End Set
    End Property

    Private _Email As String = ""

    Public Property Email() As String
        Get
            Return _Email
        End Get
        Set(ByVal value As String)
            _Email = value
        End Set
    End Property

    Private _Phone As String = ""

    Public Property Phone() As String
        Get
            Return _Phone
        End Get
        Set(ByVal value As String)
            _Phone = value
        End Set
    End Property

    Private _AddedBy As Guid
    Public Property AddedBy() As Guid
        Get
            Return _AddedBy
        End Get
        Set(ByVal value As Guid)
            _AddedBy = value
        End Set
    End Property

    Private _Category As String = ""

    Public Property Category() As String
        Get
            Return _Category
        End Get
        Set(ByVal value As String)
            _Category = value
        End Set
    End Property

    ''' <summary>
    ''' Kept as one opaque string; nothing in this class splits or parses it.
    ''' </summary>
    Private _LatLong As String = ""

    Public Property LatLong() As String
        Get
            Return _LatLong
        End Get
        Set(ByVal value As String)
            _LatLong = value
        End Set
    End Property

    Private _StopDuration As Integer
    Public Property StopDuration() As Integer
        Get
            Return _StopDuration
        End Get
        Set(ByVal value As Integer)
            _StopDuration = value
        End Set
    End Property

    Private _LastModified As DateTime
    Public Property LastModified() As DateTime
        Get
            Return _LastModified
        End Get
        Set(ByVal value As DateTime)
            _LastModified = value
        End Set
    End Property

    Private _Archived As Boolean = False
    Public Property Archived() As Boolean
        Get
            Return _Archived
        End Get
        Set(ByVal value As Boolean)
            _Archived = value
        End Set
    End Property

    Private _LastModifiedBy As Guid
    Public Property LastModifiedBy() As Guid
        Get
            Return _LastModifiedBy
        End Get
        Set(ByVal value As Guid)
            _LastModifiedBy = value
        End Set
    End Property

    Private _SyncVersion As Long
    Public Property SyncVersion() As Long
        Get
            Return _SyncVersion
        End Get
        Set(ByVal value As Long)
            _SyncVersion = value
        End Set
    End Property

    ''' <summary>
    ''' Address1 always comes first, even when empty. Address2 is added on its own line only when it
    ''' is not exactly "". It is not trimmed, so a value of spaces still adds a line. The city/state
    ''' line has three cases, and the postal code appears only inside one of them.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim addr As String = ""
        addr = _Address1
        If _Address2 <> "" Then
            addr &= vbNewLine & _Address2
        End If
        ' Example: City "Reno", State "NV", PostalCode "89501" gives "Reno, NV  89501". City alone
        ' gives "Reno  89501". State alone gives "NV  89501". With both blank, no branch runs and
        ' the postal code is dropped even if set.
        If _City.Trim() <> "" And _State.Trim() <> "" Then
            addr &= vbNewLine & _City & ", " & _State & "  " & _PostalCode
        ElseIf _City.Trim() <> "" And _State.Trim() = "" Then
            addr &= vbNewLine & _City & "  " & _PostalCode
        ElseIf _City.Trim() = "" And _State.Trim() <> "" Then
            addr &= vbNewLine & _State & "  " & _PostalCode
        End If
        ' Country always goes last, on its own line, when it is not blank.
        If _Country.Trim <> "" Then
            addr &= vbNewLine & _Country
        End If
        Return addr
    End Function

    ''' <summary>
    ''' Company and contact names each get their own line above the address block. A name is added
    ''' only when its flag is set and the value is not "". The block itself comes from the
    ''' parameterless ToString.
    ''' </summary>
    Public Overloads Function ToString(ByVal includeCompanyName As Boolean, ByVal includeContactName As Boolean) As String
        Dim s As String = ""
        If includeCompanyName Then
            If _CompanyName <> "" Then s &= _CompanyName & vbNewLine
        End If
        If includeContactName Then
            If _ContactName <> "" Then s &= _ContactName & vbNewLine
        End If
        s &= Me.ToString()
        Return s
    End Function

    ''' <summary>
    ''' Each non-blank part is followed by ", ", and the final trailing ", " is cut off. Example:
    ''' Address1 "12 Elm St", City "Reno", State "NV" gives "12 Elm St, Reno, NV". Any included part
    ''' adds at least three characters. So the Length &gt; 2 guard is false only when every part is
    ''' blank, and then "" is returned.
    ''' </summary>
    Public Function GetAddressAsSingleLine() As String
        Dim addr As String = ""
        If _Address1.Trim() <> "" Then addr &= _Address1 & ", "
        If _Address2.Trim() <> "" Then addr &= _Address2 & ", "
        If _City.Trim() <> "" Then addr &= _City & ", "
        If _State.Trim() <> "" Then addr &= _State & ", "
        If _PostalCode.Trim() <> "" Then addr &= _PostalCode & ", "
        If _Country.Trim() <> "" Then addr &= _Country & ", "
        If addr.Length > 2 Then
            addr = addr.Substring(0, addr.Length - 2)
        End If
        Return addr
    End Function

    ''' <summary>
    ''' Names are joined with ", " ahead of the single-line address. If every address part is blank,
    ''' the result ends with the ", " that followed the last name, because only
    ''' GetAddressAsSingleLine strips its own separator.
    ''' </summary>
    Public Function GetAddressAsSingleLineWithName(ByVal includeCompanyName As Boolean, ByVal includeContactName As Boolean) As String
        Dim addr As String = ""
        If includeCompanyName = True Then
            If _CompanyName <> "" Then addr &= _CompanyName & ", "
        End If

        If includeContactName Then
            If _ContactName <> "" Then addr &= _ContactName & ", "
        End If

        addr &= GetAddressAsSingleLine()
        Return addr
    End Function

    ''' <summary>
    ''' Same joining and trimming as GetAddressAsSingleLine, but Address2 is left out, so only the
    ''' street line, city, state, postal code and country are sent on.
    ''' </summary>
    Public Function GetAddressForGeocode() As String
        Dim addr As String = ""
        If _Address1.Trim() <> "" Then addr &= _Address1 & ", "
        If _City.Trim() <> "" Then addr &= _City & ", "
        If _State.Trim() <> "" Then addr &= _State & ", "
        If _PostalCode.Trim() <> "" Then addr &= _PostalCode & ", "
        If _Country.Trim() <> "" Then addr &= _Country & ", "
        If addr.Length > 2 Then
            addr = addr.Substring(0, addr.Length - 2)
        End If
        Return addr
    End Function

    Public Event Created(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event Changed(ByVal sender As Object, ByVal e As System.EventArgs)

End Class
