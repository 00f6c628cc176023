Imports System.Windows.Forms
Imports DalraBex.DataUtilities
Imports DalraBex.DataUtilities.DateTimes
Imports Xunit

''' <summary>
''' Helpers: date ranges, data set compression, the scrolling list view and the C#-only
''' classes. (Microsoft.ACE.CheckIfExists is not run: Mono's OleDbConnection throws
''' NotImplementedException when it is made.)
''' </summary>
Public Class HelperTests

    ''' <summary>
    ''' Subclass that reaches ListViewScroll's protected WndProc, so a window message can be fed to
    ''' it directly.
    ''' </summary>
    Private Class ScrollProbe
        Inherits ListViewScroll

        Public Sub Send(msg As Integer)
            ' Reading Handle makes the control create its window; both message parameters are
            ' zero.
            Dim m As Message = Message.Create(Handle, msg, IntPtr.Zero, IntPtr.Zero)
            WndProc(m)
        End Sub
    End Class

    <Fact>
    Public Sub HelpersWork()
        Dim startDate, endDate As Date
        DateTimeRanges.LastMonth(startDate, endDate)
        Dim firstOfThisMonth As New Date(Now.Year, Now.Month, 1)
        Assert.Equal(firstOfThisMonth.AddMonths(-1), startDate)
        ' LastMonth ends one tick before the first of this month: called in March, it gives
        ' February 1 through the last tick of February's final day.
        Assert.Equal(firstOfThisMonth.AddTicks(-1), endDate)

        Dim ds As New DataSet("Sample")
        ds.Tables.Add("Orders").Columns.Add("Tracking", GetType(String))
        ds.Tables(0).Rows.Add("TRK-1")
        Dim restored As DataSet = DataSetCompression.DecompressDataSet(DataSetCompression.CompressDataSet(ds))
        Assert.Equal("TRK-1", restored.Tables("Orders").Rows(0)("Tracking"))
        ' Compressed data of a type outside a data set is not built.
        Using packed As New IO.MemoryStream
            ' The inner Using must close the DeflateStream before ToArray so its final block is
            ' flushed; ToArray still works after the MemoryStream is closed along with it.
            Using deflate As New IO.Compression.DeflateStream(packed, IO.Compression.CompressionMode.Compress)
                Call New Runtime.Serialization.Formatters.Binary.BinaryFormatter().Serialize(deflate, New Uri("http://localhost/"))
            End Using
            Assert.Throws(Of Runtime.Serialization.SerializationException)(Function() DataSetCompression.DecompressDataSet(packed.ToArray))
        End Using

        Using list As New ScrollProbe
            Dim scrolled As Integer = 0
            ' Counts Scroll events so the assert can show that only the first message raised one.
            AddHandler list.Scroll, Sub(sender, e) scrolled += 1
            list.Send(277) ' WM_HSCROLL
            list.Send(0)   ' WM_NULL is no scroll
            Assert.Equal(1, scrolled)
        End Using
    End Sub

    <Fact>
    Public Sub ThisQuarterRunsFromItsFirstDayToItsLastMoment()
        Dim startDate, endDate As Date
        DateTimeRanges.DateRangeFromSelection(DateTimeRanges.DateRangeSelection.ThisQuarter, startDate, endDate)
        ' The month minus (month - 1) Mod 3 gives the quarter's first month: for August, 8 - (7
        ' Mod 3) = 7, so July 1.
        Dim firstOfThisQuarter As New Date(Now.Year, Now.Month - (Now.Month - 1) Mod 3, 1)
        Assert.Equal(firstOfThisQuarter, startDate)
        Assert.Equal(firstOfThisQuarter.AddMonths(3).AddTicks(-1), endDate)
    End Sub

    <Fact>
    Public Sub CSharpHelpersWork()
        Dim ds As New DataSet
        ds.Tables.Add("Orders").Columns.Add("Created", GetType(Date))
        DataSetDateTimeMode.SetDateTimeMode(ds, DataSetDateTime.Utc)
        Assert.Equal(DataSetDateTime.Utc, ds.Tables(0).Columns("Created").DateTimeMode)

        Assert.Equal("Bill of Lading", ReportDisplayNames.GetDisplayName("DalraBex.Reports.RPTBOL"))
        ' A report with no listed display name comes back, as this case shows, without its
        ' namespace and its rpt prefix.
        Assert.Equal("DailyLog", ReportDisplayNames.GetDisplayName("DalraBex.Reports.rptDailyLog"))
    End Sub

End Class
