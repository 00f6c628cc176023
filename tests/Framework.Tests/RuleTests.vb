Imports System.IO
Imports System.Net.Mail
Imports DalraBex.Framework
Imports DalraBex.Framework.CompilerExtensions
Imports Xunit

''' <summary>
''' The rules and error paths the jobs rest on, each branch once.
''' </summary>
Public Class RuleTests

    ''' <summary>
    ''' With selected zones, a zone outside them prices at 0; without them the detail row is read, and
    ''' price text that is not a number is refused.
    ''' </summary>
    <Fact>
    Public Sub ZonePrice_UnselectedZoneIsZero_AndBadPriceTextThrows()
        Dim zoneA As New Zone With {.ID = Guid.NewGuid}, zoneB As New Zone With {.ID = Guid.NewGuid}
        Dim zoned As New PriceSet With {.ID = Guid.NewGuid}, open As New PriceSet With {.ID = Guid.NewGuid}
        Using data As New PriceData()
            data.AddZones(zoned.ID, zoneA.ID)
            data.AddPrice(zoned.ID, zoneA.ID, zoneB.ID, "30")
            data.AddPrice(open.ID, zoneA.ID, zoneB.ID, "abc")
            Assert.Equal(0.0, zoned.GetPrice(zoneA, zoneB, PriceSet.DataProviders.SQLite, data.ConnectionString))
            Dim ex = Assert.Throws(Of Exception)(Function() open.GetPrice(zoneA, zoneB, PriceSet.DataProviders.SQLite, data.ConnectionString))
            Assert.Equal("Invalid price in price set: abc", ex.Message)
        End Using
    End Sub

    ''' <summary>
    ''' No zone price falls back to the price set's distance modifier: 12.3 miles at 1.50 per started
    ''' mile is 13 x 1.50 = 19.50, plus 10% = 21.45. A distance modifier that reads the base price is
    ''' a circular reference.
    ''' </summary>
    <Fact>
    Public Sub DistanceBase_WhenNoZonePrice_AndBasePriceReferenceIsRefused()
        Dim perMile As New AccessorialItem With {.Name = "Per mile", .Type = AccessorialItem.AccessorialTypes.Mileage, .Calculation = AccessorialItem.CalculationTypes.IncrementalOverageAmount,
            .Input = AccessorialItem.InputField.Mileage, .Value = 1.5}
        Dim prices As New PriceSet With {.ID = Guid.NewGuid, .Name = "Distance", .UseDistanceBaseIfZoneDoesNotApply = True, .SelectedModifiers = New List(Of AccessorialItem) From {perMile}}
        Dim trip As New Order With {.PriceSet = prices, .Mileage = 12.3, .Customer = New Customer With {.Adjustment = 10}}
        Using data As New PriceData()
            Assert.Equal(21.45, trip.GetBasePrice(Order.BasePriceTypes.ZoneToZone, True, PriceSet.DataProviders.SQLite, data.ConnectionString, False))
            prices.Commissionable = 50
            Assert.Equal(10.73, trip.GetBasePrice(Order.BasePriceTypes.ZoneToZone, True, PriceSet.DataProviders.SQLite, data.ConnectionString, False, True))
            perMile.Multiplier = AccessorialItem.InputField.BasePrice
            Assert.Throws(Of PriceCalculationException)(Function() trip.GetBasePrice(Order.BasePriceTypes.Mileage, False, PriceSet.DataProviders.SQLite, data.ConnectionString, False))
        End Using
    End Sub

    ''' <summary>
    ''' A flat rate of 100 gets no customer adjustment. The percentage modifier takes the base
    ''' (Guid.Empty) plus the linked 20 (22 after 10%): 10% of 122 = 12.20, 13.42 after 10%.
    ''' Total 100 + 22 + 13.42 = 135.42.
    ''' </summary>
    <Fact>
    Public Sub PercentageOfLinkedModifiers_OnFlatRate()
        Dim waiting As New AccessorialItem With {.ID = Guid.NewGuid, .Name = "Waiting", .Value = 20}
        Dim surcharge As New AccessorialItem With {.ID = Guid.NewGuid, .Name = "Surcharge", .Calculation = AccessorialItem.CalculationTypes.FlatPercentage, .Value = 10,
            .BasePriceForFlatPercentage = Guid.Empty.ToString & "," & waiting.ID.ToString}
        Dim trip As New Order With {.BasePriceType = Order.BasePriceTypes.FlatRate, .BasePrice = 100, .Customer = New Customer With {.Adjustment = 10}}
        trip.Accessorials.AddRange({waiting, surcharge})
        Assert.Equal(135.42, trip.GetOrderTotal(Order.BasePriceTypes.FlatRate, True, PriceSet.DataProviders.SQLite, "", False))
    End Sub

    ''' <summary>
    ''' A group combines its in-range children (5, 8 and 3; the 100 is out of its weight range) and
    ''' takes the customer adjustment once, on the result.
    ''' </summary>
    <Fact>
    Public Sub GroupModifier_CombinesChildrenInRange()
        Dim group As New AccessorialItem With {.IsGroup = True, .Calculation = AccessorialItem.CalculationTypes.GroupSum, .Weight = 25}
        For Each amount In {5, 8, 3}
            group.GroupItems.Add(New AccessorialItem With {.Value = amount})
        Next
        group.GroupItems.Add(New AccessorialItem With {.Value = 100, .Calculation = AccessorialItem.CalculationTypes.FlatOverageAmount, .Input = AccessorialItem.InputField.Weight,
            .ApplicableRangeLower = 10, .ApplicableRangeUpper = 20})
        Assert.Equal(17.6, group.GetCost(False, False, 10))
        group.Calculation = AccessorialItem.CalculationTypes.GroupSmallestValue
        Assert.Equal(3.0, group.GetCost(False))
        group.Calculation = AccessorialItem.CalculationTypes.GroupLargestValue
        Assert.Equal(8.0, group.GetCost(False))
    End Sub

    ''' <summary>
    ''' Tier text that does not parse is refused with FormatException; text without three parts is
    ''' read as an empty tier.
    ''' </summary>
    <Fact>
    Public Sub TierText_ThatDoesNotParse()
        Assert.Throws(Of FormatException)(Function() AccessorialItem.Tier.Parse("[a,20),5"))
        Assert.Throws(Of FormatException)(Function() AccessorialItem.Tier.ParseClipboard("[" & vbTab & "10" & vbTab & "20"))
        Dim tier As New AccessorialItem.Tier()
        Dim ex = Assert.Throws(Of FormatException)(Sub() tier.FormattedStart = "ten")
        Assert.Equal("Start value was malformed.", ex.Message)
        tier.FormattedStart = "(5)"
        Assert.Equal(AccessorialItem.RangeBehavior.BothExclusive, tier.Behavior)
        Assert.Equal("(5,0),0", tier.ToString())
        Assert.True(AccessorialItem.Tier.Parse("10-20").Equals(New AccessorialItem.Tier With {.Behavior = AccessorialItem.RangeBehavior.InclusiveExclusive}))
    End Sub

    ''' <summary>
    ''' Clipboard tiers and polygon points are written with a dot; a comma culture reads them back
    ''' as written.
    ''' </summary>
    <Fact>
    Public Sub NumbersWrittenWithADot_UnderACommaCulture()
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Dim tier As AccessorialItem.Tier = AccessorialItem.Tier.Parse("[0.5,10),2.5")
            Assert.True(tier.Equals(AccessorialItem.Tier.ParseClipboard(tier.ToClipboardString())))
            Assert.Equal({1.5, 2.0}, New Zone With {.PolygonPoints = "1.5,2|3,4"}.PolygonPointsList(0))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    ''' <summary>
    ''' A tier's end bound set from its text keeps the start's kind and takes its own from the bracket.
    ''' </summary>
    <Fact>
    Public Sub TierEndText_KeepsTheStartAndTakesItsBracket()
        Dim tier As AccessorialItem.Tier = AccessorialItem.Tier.Parse("[10,20),5")
        tier.FormattedEnd = tier.FormattedEnd
        Assert.Equal("[10,20),5", tier.ToString())
        tier.FormattedEnd = "[25]"
        Assert.Equal("[10,25],5", tier.ToString())
    End Sub

    ''' <summary>
    ''' Day 31 every month falls on the month's last day in shorter months; "last Friday" picks the
    ''' final Friday of each month.
    ''' </summary>
    <Fact>
    Public Sub MonthlySchedules_ClampDayAndFindLastWeekday()
        Dim start As New Date(2024, 1, 15)
        Dim numeric As New Schedule With {.TimeZoneDataString = TimeZoneInfo.Utc.ToSerializedString, .RecurrencePattern = RecurrencePatternType.NumericMonthly, .NumericDayNumber = 31}
        Assert.Equal({New Date(2024, 1, 31), New Date(2024, 2, 29), New Date(2024, 3, 31)}, numeric.NextOccurence(start, 3, True).Select(Function(x) x.InstanceDate))

        Dim symbolic As New Schedule With {.TimeZoneDataString = TimeZoneInfo.Utc.ToSerializedString, .RecurrencePattern = RecurrencePatternType.SymbolicMonthly,
            .SymbolicDayNumber = DayNumber.Last, .DayOfTheMonth = DayOfTheMonth.Friday, .StartRange = New Date(2024, 1, 1)}
        Assert.Equal({New Date(2024, 1, 26), New Date(2024, 2, 23), New Date(2024, 3, 29)}, symbolic.NextOccurence(start, 3, True).Select(Function(x) x.InstanceDate.Date))
        Assert.Equal("Occurs the last Friday of every 1 month effective 1/1/2024", symbolic.ToString())
    End Sub

    ''' <summary>
    ''' Every second day from 1 January gives 3, 5, 7...; the date range ending 6 January keeps two.
    ''' </summary>
    <Fact>
    Public Sub DailySchedule_StopsAtEndOfRange()
        Dim daily As New Schedule With {.TimeZoneDataString = TimeZoneInfo.Utc.ToSerializedString, .RecurrencePattern = RecurrencePatternType.Daily, .Frequency = 2,
            .StartRange = New Date(2024, 1, 1), .UseDateRange = True, .EndRange = New Date(2024, 1, 6)}
        Assert.Equal({New Date(2024, 1, 3), New Date(2024, 1, 5)}, daily.NextOccurence(New Date(2024, 1, 1), 5, True).Select(Function(x) x.InstanceDate))
        Assert.Equal("Occurs every 2 days effective 1/1/2024 through 1/6/2024 (Expired on 1/6/2024)", daily.ToString())
        ' Asked after the day's pickup time, the following days still come.
        Dim pickedUp As New Schedule With {.TimeZoneDataString = TimeZoneInfo.Utc.ToSerializedString, .RecurrencePattern = RecurrencePatternType.Daily, .Frequency = 1,
            .StartRange = New Date(2024, 1, 1), .UsePickupTime = True, .PickupTime = New TimeSpan(0, 30, 0)}
        Assert.Equal({New Date(2024, 1, 2), New Date(2024, 1, 3)}, pickedUp.NextOccurence(New Date(2024, 1, 1, 15, 0, 0), 2, True).Select(Function(x) x.InstanceDate))
        Assert.EndsWith("picked up by 12:30 AM", pickedUp.ToString())
    End Sub

    ''' <summary>
    ''' Text that is not Base64 decrypts to "" and is recognised as no encryption.
    ''' </summary>
    <Fact>
    Public Sub Decryption_OfTextThatIsNotBase64()
        Assert.Equal("", Crypto.DecryptAES("abc", "key"))
        Assert.Equal("", Crypto.DecryptFromBase64String("abc", "key"))
        Assert.Equal(Crypto.EncryptionMethod.None, Crypto.EncryptionMethodAndKeyFromString("abc").Item1)
        Assert.Equal(Crypto.EncryptionMethod.None, Crypto.EncryptionMethodAndKeyFromString("!!!!").Item1)
    End Sub

    ''' <summary>
    ''' Corrupt bytes decompress to Nothing; a corrupt file throws and leaves the destination behind.
    ''' </summary>
    <Fact>
    Public Sub Decompression_OfCorruptData()
        Dim zip As New DalraBex.Framework.Compression()
        Assert.Null(zip.Decompress({1, 2, 3, 4, 5, 6, 7, 8, 9, 10}))
        Dim source As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString & ".gz")
        Dim destination As String = source & ".out"
        Try
            File.WriteAllText(source, "not gzip at all")
            Assert.ThrowsAny(Of Exception)(Sub() zip.DecompressFile(source, destination))
            Assert.True(File.Exists(destination))
        Finally
            File.Delete(source)
            File.Delete(destination)
        End Try
    End Sub

    ''' <summary>
    ''' An SMS body is cut to 160 characters, and the cut text is what the mail carries; multi-part
    ''' SMS keeps it whole.
    ''' </summary>
    <Fact>
    Public Sub SmsBody_IsCutTo160Characters()
        Dim text As String = New String("x"c, 200)
        Dim sms As New Message With {.Type = Message.MessageType.SMS}
        sms.Body = text
        Assert.Equal(160, sms.Body.Length)
        Assert.Equal(sms.Body, CType(sms, MailMessage).Body)
        Dim multi As New Message With {.Type = Message.MessageType.SMS, .AllowMultiSMS = True}
        multi.Body = text
        Assert.Equal(text, CType(multi, MailMessage).Body)
    End Sub

    ''' <summary>
    ''' Out-of-range numbers are rethrown where no default is given, and enum names match by case.
    ''' </summary>
    <Fact>
    Public Sub Parsing_OverflowAndUnknownEnumName()
        Assert.Throws(Of OverflowException)(Function() "3000000000".ToInt())
        Assert.Equal(7, "3000000000".ToInt(7))
        Assert.Throws(Of ArgumentException)(Function() "friday".ToEnum(Of DayOfWeek)())
        Assert.Equal(New Date(2024, 1, 1, 9, 0, 0), "2024-01-01 14:00".ToDateTimeAdjusted(TimeZoneInfo.CreateCustomTimeZone("UTC-5", New TimeSpan(-5, 0, 0), "UTC-5", "UTC-5")))
        Assert.Equal(New Date(2024, 1, 1, 9, 0, 0), "2024-01-01T14:00:00Z".ToDateTimeAdjusted(TimeZoneInfo.CreateCustomTimeZone("UTC-5", New TimeSpan(-5, 0, 0), "UTC-5", "UTC-5")))
    End Sub

End Class
