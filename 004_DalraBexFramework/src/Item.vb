' Text comparison makes the = test in GenerateTrackingNumber case-insensitive, so "p-1" counts as
' taken when "P-1" exists. Item otherwise carries an item's tracking ID, order link, weight,
' dimensions and sync fields. ToString shows only its Description.
Option Compare Text

<Serializable()> _
Public Class Item

    Public Property ID() As Guid

    Public Property TrackingID As String

    Public Property OrderID As Guid

    Public Property Weight As Double

    Public Property WeightMeasurement As Measurements.Weight

    Public Property DimensionalWeight As Double

    Public Property Description As String

    Public Property Comments As String

    Public Property [Height] As Double

    Public Property Width As Double

    Public Property Depth As Double

    Public Property Archived() As Boolean

    Public Property LastModified As DateTime

    Public Property LastModifiedBy As Guid

    Public Property SyncVersion() As Int64

    Public Sub New()
    End Sub

#Region " Methods "
    Public Overrides Function ToString() As String
        Return Me.Description
    End Function

    ''' <summary>
    ''' Tries parent-1, parent-2, and so on, and returns the first number no entry in parentItems
    ''' already uses. With parent "P" and existing "P-1" and "P-3", the result is "P-2". With no
    ''' parent items it is "P-1".
    ''' </summary>
    Public Shared Function GenerateTrackingNumber(parentTrackingNumber As String, ParamArray parentItems As Item()) As String
        Dim itemTrackingNumber As String = ""
        Dim itemNumber As Integer = 0
        Do While String.IsNullOrEmpty(itemTrackingNumber)
            itemNumber += 1
            'Build the tracking number
            Dim tmpTrackingNumber As String = parentTrackingNumber & "-" & itemNumber.ToString()
            'Verify it is unique
            For Each tmpItem In parentItems
                ' A match jumps past the assignment, so itemTrackingNumber stays empty and the
                ' loop tries the next number. The loop ends because parentItems holds only a
                ' finite number of IDs.
                If tmpItem.TrackingID = tmpTrackingNumber Then GoTo nextIteration
            Next
            itemTrackingNumber = tmpTrackingNumber
nextIteration:
        Loop
        Return itemTrackingNumber
    End Function
#End Region

End Class
