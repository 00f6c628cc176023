Imports System.Globalization
Imports System.IO
Imports System.Data.SQLite
Imports System.Data.SqlTypes
Imports System.Security.Cryptography
Imports DalraBex.Framework
Imports DalraBex.Framework.CompilerExtensions
Imports Xunit

''' <summary>
''' The framework, one test per area, through its own classes. Expected values are
''' worked out by hand from the rules in the code.
''' </summary>
Public Class JobTests

    ''' <summary>
    ''' Base 42.50 from the price data; customer adjustment 10% gives 46.75. Accessorials with
    ''' the adjustment: 20% fuel of 46.75 = 9.35 -> 10.29; weight 23 over 10 in steps of 5 at 2 each =
    ''' 6 -> 6.60; write-in 4 x quantity 3 = 12 (never adjusted). Total 46.75 + 28.89 - 2 = 73.64.
    ''' The order's own -10% overrides the customer's 10%. Pay on the 6 of overweight: 60%
    ''' commissionable is 3.60, flat 3.50, 10% is 0.60.
    ''' </summary>
    <Fact>
    Public Sub OrderPriceCalculation()
        Dim zoneA As New Zone With {.ID = Guid.NewGuid}, zoneB As New Zone With {.ID = Guid.NewGuid}
        Dim prices As New PriceSet With {.ID = Guid.NewGuid, .Name = "Same day"}
        Using data As New PriceData()
            data.AddZones(prices.ID, zoneA.ID, zoneB.ID)
            data.AddPrice(prices.ID, zoneA.ID, zoneB.ID, "42.50")
            ' The price set reads its base price for the zone pair from the SQLite data, so 42.50
            ' comes back as stored.
            Assert.Equal(42.5, prices.GetPrice(zoneA, zoneB, PriceSet.DataProviders.SQLite, data.ConnectionString))

            Dim fuel As New AccessorialItem With {.ID = Guid.NewGuid, .Name = "Fuel", .Calculation = AccessorialItem.CalculationTypes.FlatPercentage, .Value = 20}
            ' Weight 23 is 13 over the threshold of 10; 13 in steps of 5 rounds up to 3 steps, and
            ' 3 x 2 gives the 6.
            Dim overweight As New AccessorialItem With {.ID = Guid.NewGuid, .Name = "Overweight", .Calculation = AccessorialItem.CalculationTypes.IncrementalOverageAmount,
                .Input = AccessorialItem.InputField.Weight, .Value = 2, .CalculatedThreshold = 10, .IncrementalStep = 5}
            ' A write-in charge is multiplied by the order's quantity, set to 3 below, giving 4 x
            ' 3 = 12.
            Dim writeIn As New AccessorialItem With {.ID = Guid.NewGuid, .Name = "Stairs", .Type = AccessorialItem.AccessorialTypes.AdHocCharge, .Value = 4, .Multiplier = AccessorialItem.InputField.Quantity}
            ' The customer's 10% applies unless the order sets a percentage of its own; the -2 is
            ' a fixed amount added at the end.
            Dim trip As New Order With {.PriceSet = prices, .Customer = New Customer With {.Adjustment = 10}, .Weight = 23, .Adjustment = -2}
            trip.Pickup.Location = New Destination With {.Zone = zoneA}
            trip.Delivery.Location = New Destination With {.Zone = zoneB}
            trip.Accessorials.AddRange({fuel, overweight, writeIn})
            ' Quantity is set after the charges are added, and the write-in still uses it, so it
            ' is read when costs are worked out.
            trip.Quantity = 3

            ' The customer's 10% on 42.50 adds 4.25, giving 46.75.
            Assert.Equal(46.75, trip.GetBasePrice(Order.BasePriceTypes.ZoneToZone, True, PriceSet.DataProviders.SQLite, data.ConnectionString, False))
            ' Base 46.75 plus adjusted accessorials 28.89 plus the order's own adjustment of -2
            ' gives 73.64.
            Assert.Equal(73.64, trip.GetOrderTotal(Order.BasePriceTypes.ZoneToZone, True, PriceSet.DataProviders.SQLite, data.ConnectionString, False))
            ' With the adjustment each charge but the write-in gains 10%: fuel 9.35 becomes
            ' 10.285, rounded to 10.29; overweight 6 becomes 6.60; with 12 the sum is 28.89.
            Assert.Equal(28.89, trip.GetAccessorialTotal(True, False))
            ' Without the adjustment the same charges sum to 9.35 + 6 + 12 = 27.35; fuel is still
            ' 20% of the adjusted base 46.75.
            Assert.Equal(27.35, trip.GetAccessorialTotal(False, False))
            Dim copy As New Order
            trip.CopyTo(copy)
            ' The copy carries the weight across, so a copied order keeps the inputs its charges
            ' are computed from.
            Assert.Equal(23.0, copy.Weight)
        End Using
        Dim adjusted As New Order With {.Customer = New Customer With {.Adjustment = 10}, .CustomerAdjustmentPercentage = -10D}
        ' The order's -10% replaces the customer's 10%, so on 50 the adjustment is -5, not +5.
        Assert.Equal(-5.0, adjusted.GetCustomerAdjustmentAmount(50))
        ' The modifier holds its own weight 23 and compensation rates, so its pay can be worked
        ' out without an order.
        Dim overweightAlone As New AccessorialItem With {.Calculation = AccessorialItem.CalculationTypes.IncrementalOverageAmount, .Input = AccessorialItem.InputField.Weight,
            .Value = 2, .CalculatedThreshold = 10, .IncrementalStep = 5, .FlatCompensation = 3.5, .Commissionable = 60, .Weight = 23, .PercentCompensation = 10}
        Assert.Equal(3.6, overweightAlone.GetCost(False, True))
        Assert.Equal(3.5D, overweightAlone.GetFlatCompensationCost())
        Assert.Equal(0.6D, overweightAlone.GetPercentCompensationCost())
    End Sub

    ''' <summary>
    ''' "[10,20),5" and "(0,10],2.5" share 10, so the array does not validate; "[0,10)" and
    ''' "[10,20)" do. Tiers price a tiered modifier; a value no tier fits takes Value.
    ''' </summary>
    <Fact>
    Public Sub ModifierTiersAndCircularReferences()
        ' A square bracket makes that end inclusive and a round one exclusive; the number after
        ' the comma is the tier's value.
        Dim overlapping As AccessorialItem.Tier() = AccessorialItem.Tier.ParseArray("[10,20),5|(0,10],2.5")
        Assert.Equal(AccessorialItem.RangeBehavior.InclusiveExclusive, overlapping(0).Behavior)
        Assert.Equal(AccessorialItem.RangeBehavior.ExclusiveInclusive, overlapping(1).Behavior)
        ' 10 is in [10,20) and 20 is not.
        Assert.True(overlapping(0).FitsValue(10) AndAlso Not overlapping(0).FitsValue(20))
        ' (0,10] holds 10 but not 0.
        Assert.True(overlapping(1).FitsValue(10) AndAlso Not overlapping(1).FitsValue(0))
        ' Both tiers hold 10, so they intersect.
        Assert.True(overlapping(0).Intersects(overlapping(1)))
        Assert.False(AccessorialItem.Tier.TryValidateArray(overlapping))
        ' For the same array TryValidateArray reports False where ValidateArray throws
        ' ArgumentException.
        Assert.Throws(Of ArgumentException)(Sub() AccessorialItem.Tier.ValidateArray(overlapping))

        ' Tiers are given high range first; [0,10) and [10,20) meet at 10 without sharing it, so
        ' this array validates.
        Dim item As New AccessorialItem With {.Calculation = AccessorialItem.CalculationTypes.TieredFlatOverageAmount, .Input = AccessorialItem.InputField.Weight, .Value = 1,
            .Tiers = AccessorialItem.Tier.ParseArray("[10,20),5|[0,10),2.5")}
        Assert.True(AccessorialItem.Tier.TryValidateArray(item.Tiers))
        ' The tiers come back as text ordered by lower bound, whatever order they were given in.
        Assert.Equal("[0,10),2.5|[10,20),5", item.ToTiersString())
        item.Weight = 12
        ' Weight 12 falls in [10,20), so the cost is that tier's 5.
        Assert.Equal(5.0, item.GetCost(False))
        item.Weight = 25
        ' Weight 25 is above every tier, so the cost falls back to Value, 1.
        Assert.Equal(1.0, item.GetCost(False))
        ' On a percentage modifier a tier holds a percent, as Value does: 5 % of 200.
        item.Calculation = AccessorialItem.CalculationTypes.TieredFlatOveragePercentage
        item.BasePrice = 200
        item.Weight = 12
        Assert.Equal(10.0, item.GetCost(False))
        Dim clipboard As String = item.Tiers(0).ToClipboardString()
        ' The clipboard form is tab-separated: opening bracket, lower bound, upper bound, closing
        ' bracket, value.
        Assert.Equal("[" & vbTab & "10" & vbTab & "20" & vbTab & ")" & vbTab & "5", clipboard)
        ' Parsing the clipboard text gives a tier equal to the one that produced it.
        Assert.True(item.Tiers(0).Equals(AccessorialItem.Tier.ParseClipboard(clipboard)))

        ' B takes A's price as its base; C takes B's. Linking B or C into A closes a loop.
        Dim a As New AccessorialItem With {.ID = Guid.NewGuid, .Name = "A", .Calculation = AccessorialItem.CalculationTypes.FlatPercentage}
        Dim b As New AccessorialItem With {.ID = Guid.NewGuid, .Name = "B", .Calculation = AccessorialItem.CalculationTypes.FlatPercentage, .BasePriceForFlatPercentage = a.ID.ToString}
        ' C's base list is comma-separated and starts with the empty Guid; the check still follows
        ' the B entry.
        Dim c As New AccessorialItem With {.ID = Guid.NewGuid, .Name = "C", .Calculation = AccessorialItem.CalculationTypes.FlatPercentage, .BasePriceForFlatPercentage = Guid.Empty.ToString & "," & b.ID.ToString}
        Dim check As New PriceSetCircularReference(New List(Of AccessorialItem) From {a, b, c})
        ' Linking B into A closes the loop at once, since B already takes A as its base; the
        ' result names both modifiers of the offending link.
        Dim direct = check.CircularReferenceExists(a.ID, b.ID, b.ID)
        Assert.True(direct.CircularReferenceFound)
        Assert.Same(a, direct.PriceModifier1)
        Assert.Same(b, direct.PriceModifier2)
        ' C reaches A through B, so linking C into A also closes a loop.
        Assert.True(check.CircularReferenceExists(a.ID, c.ID, c.ID).CircularReferenceFound)
        ' A takes no base, so nothing leads from A back to C and linking A into C is allowed.
        Assert.False(check.CircularReferenceExists(c.ID, a.ID, a.ID).CircularReferenceFound)
    End Sub

    ''' <summary>
    ''' Monday-Friday 8:00-17:00, both ends inclusive; due two days out at 9:00 skips the weekend.
    ''' </summary>
    <Fact>
    Public Sub PriceSetAvailabilityAndDueDates()
        Dim weekly As New PriceSetSchedule With {.Availability = PriceSetSchedule.AvailabilityType.Weekly}
        weekly.WeeklyAvailability.Add(New PriceSetSchedule.WeeklyTime With {.StartDay = DayOfWeek.Monday, .EndDay = DayOfWeek.Friday, .StartTime = New TimeSpan(8, 0, 0), .EndTime = New TimeSpan(17, 0, 0)})
        ' Wednesday at 17:00 is inside because the end time is inclusive; one minute later is
        ' outside.
        Assert.True(weekly.IsAvailable(New Date(2024, 1, 3, 17, 0, 0)))
        Assert.False(weekly.IsAvailable(New Date(2024, 1, 3, 17, 1, 0)))
        ' Saturday falls outside the Monday to Friday span at any hour.
        Assert.False(weekly.IsAvailable(New Date(2024, 1, 6, 12, 0, 0)))
        ' 1530 minutes is 25 hours 30 minutes, shown as 1 day, 1 hour and 30 minutes.
        weekly.DueDateOffset.InMinutes = 1530
        Assert.Equal("Weekly: Monday - Friday 8:00 AM to 5:00 PM, Offset due date by 1 day(s), 1 hour(s), 30 minute(s)", weekly.ToString())
        ' Thursday 14:20 plus 1 day 1 hour 30 minutes is Friday 15:50.
        Assert.Equal(New Date(2024, 1, 5, 15, 50, 0), weekly.DueDateOffset.CalculateOffsetDate(New Date(2024, 1, 4, 14, 20, 0)))

        Dim dates As New PriceSetSchedule With {.Availability = PriceSetSchedule.AvailabilityType.SpecificDates}
        dates.SpecificDatesAvailability.Add(New PriceSetSchedule.SpecificDates With {.StartDate = New Date(2024, 12, 24), .EndDate = New Date(2024, 12, 26)})
        Assert.True(dates.IsAvailable(New Date(2024, 12, 25, 10, 0, 0)))
        ' The end date is held at midnight, so 10:00 on that day is already past it, while 10:00
        ' the day before is inside.
        Assert.False(dates.IsAvailable(New Date(2024, 12, 26, 10, 0, 0)))
        Assert.Equal("Between 12/24/2024 and 12/26/2024", dates.ToString())

        ' Thursday 14:20 plus two days is Saturday; without weekends the due date moves to Monday 9:00.
        Dim toTime As New PriceSetSchedule.Offset With {.Type = PriceSetSchedule.Offset.OffsetType.ToSpecificTime, .ByDays = 2, .ByTime = New TimeSpan(9, 0, 0)}
        Assert.Equal(New Date(2024, 1, 8, 9, 0, 0), toTime.CalculateOffsetDate(New Date(2024, 1, 4, 14, 20, 0)))
        toTime.IncludeWeekends = True
        ' With weekends allowed the Saturday stands and only the time is set to 9:00.
        Assert.Equal(New Date(2024, 1, 6, 9, 0, 0), toTime.CalculateOffsetDate(New Date(2024, 1, 4, 14, 20, 0)))
        Assert.Equal("Offset due date to 9:00 AM, 2 day(s) out including weekends", toTime.ToString())
    End Sub

    ''' <summary>
    ''' Every Monday, Wednesday and Friday from Monday 1 January 2024 (the start itself is the
    ''' search start, so it is not returned): 3, 5 and 8 January; a deleted 5 January drops out.
    ''' </summary>
    <Fact>
    Public Sub RecurringSchedules()
        Dim weekly As New Schedule With {.TimeZoneDataString = TimeZoneInfo.Utc.ToSerializedString, .RecurrencePattern = RecurrencePatternType.Weekly, .Frequency = 1,
            .ScheduledDays = DayOfTheWeek.Monday Or DayOfTheWeek.Wednesday Or DayOfTheWeek.Friday, .StartRange = New Date(2024, 1, 1),
            .UsePickupTime = True, .PickupTime = New TimeSpan(13, 5, 0), .UseDueByTime = True, .DueByTime = New TimeSpan(17, 0, 0)}
        Dim start As New Date(2024, 1, 1)
        ' InstanceDate holds the day alone; the pickup time is kept on its own member, as the next
        ' check shows.
        Assert.Equal({New Date(2024, 1, 3), New Date(2024, 1, 5), New Date(2024, 1, 8)}, weekly.NextOccurence(start, 3, True).Select(Function(x) x.InstanceDate))
        ' The second instance, the Friday, carries the pickup time 13:05 on its own date.
        Assert.Equal(New Date(2024, 1, 5, 13, 5, 0), weekly.NextOccurence(start, 3, True)(1).PickupTime)
        Assert.Equal("Occurs every Monday, Wednesday, and Friday effective 1/1/2024 picked up by 1:05 PM and delivered by 5:00 PM", weekly.ToString())

        ' The exception is matched by its original pickup time, the scheduled Friday plus 13:05.
        weekly.ScheduleExceptions.Add(New ScheduleInstance With {.ID = Guid.NewGuid, .InstanceType = ScheduleItemType.Deleted, .OriginalPickupTime = New Date(2024, 1, 5, 13, 5, 0)})
        Assert.True(weekly.IsDeletedInstance(New Date(2024, 1, 5, 13, 5, 0)))
        ' Wednesday at the same time has no exception, so it is not deleted.
        Assert.False(weekly.IsDeletedInstance(New Date(2024, 1, 3, 13, 5, 0)))
        ' Asking for three still yields two: the deleted Friday is dropped without the next
        ' scheduled day taking its place.
        Assert.Equal({New Date(2024, 1, 3), New Date(2024, 1, 8)}, weekly.NextOccurence(start, 3, True).Select(Function(x) x.InstanceDate))

        ' From ten days ago the current cycle ends on the first Monday, Wednesday or Friday from today.
        Dim recent As New Schedule With {.TimeZoneDataString = TimeZoneInfo.Utc.ToSerializedString, .RecurrencePattern = RecurrencePatternType.Weekly, .Frequency = 1,
            .ScheduledDays = DayOfTheWeek.Monday Or DayOfTheWeek.Wednesday Or DayOfTheWeek.Friday, .StartRange = Today.AddDays(-10)}
        ' Starts from today and steps forward a day at a time; today itself counts when it is a
        ' scheduled day.
        Dim expected As Date = Today
        Do While Not {DayOfWeek.Monday, DayOfWeek.Wednesday, DayOfWeek.Friday}.Contains(expected.DayOfWeek)
            expected = expected.AddDays(1)
        Loop
        Assert.Equal(expected, recent.LastDayInCurrentCycle())

        ' The weekend comes back Sunday before Saturday, and the assert depends on that order.
        Assert.Equal({DayOfWeek.Sunday, DayOfWeek.Saturday}, Culture.GetWeekend(New CultureInfo("en-US")))
        Assert.Equal({DayOfWeek.Friday, DayOfWeek.Saturday}, Culture.GetWeekend(New CultureInfo("ar-SA")))
        ' For this culture Saturday is a working day, giving six days.
        Assert.Equal({DayOfWeek.Monday, DayOfWeek.Tuesday, DayOfWeek.Wednesday, DayOfWeek.Thursday, DayOfWeek.Friday, DayOfWeek.Saturday}, Culture.GetWorkweek(New CultureInfo("de-DE")))
        Assert.Equal({DayOfWeek.Monday, DayOfWeek.Tuesday, DayOfWeek.Wednesday, DayOfWeek.Thursday, DayOfWeek.Friday}, Culture.GetWorkweek(CultureInfo.InvariantCulture))
        ' A Saturday counts as weekend and a Friday does not.
        Assert.True(Culture.IsWeekend(New Date(2024, 1, 6)))
        Assert.False(Culture.IsWeekend(New Date(2024, 1, 5)))
    End Sub

    ''' <summary>
    ''' AES and DES round trips, and the method and key recognised from an AES text.
    ''' </summary>
    <Fact>
    Public Sub Encryption()
        ' Encrypting changes the text, and decrypting with the same key restores it.
        Dim aes As String = Crypto.EncryptAES("4111 1111 1111 1111", "<ENCRYPTION_KEY_5>")
        Assert.NotEqual("4111 1111 1111 1111", aes)
        Assert.Equal("4111 1111 1111 1111", Crypto.DecryptAES(aes, "<ENCRYPTION_KEY_5>"))

        ' The DES pair round-trips through Base64 text in the same way.
        Dim des As String = Crypto.EncryptToBase64String("p@ssw0rd", "12345678")
        Assert.Equal("p@ssw0rd", Crypto.DecryptFromBase64String(des, "12345678"))

        ' From the AES text alone the method comes back as AES and the key list holds the single
        ' key used.
        Dim found = Crypto.EncryptionMethodAndKeyFromString(aes)
        Assert.Equal(Crypto.EncryptionMethod.AES, found.Item1)
        Assert.Equal({"<ENCRYPTION_KEY_5>"}, found.Item2)
    End Sub

    ''' <summary>
    ''' Bytes and files through gzip and back.
    ''' </summary>
    <Fact>
    Public Sub Compression()
        Dim zip As New DalraBex.Framework.Compression()
        ' 5000 repeated letters make the input highly repetitive, so the gzip output must come out
        ' shorter.
        Dim data As Byte() = Text.Encoding.UTF8.GetBytes(New String("a"c, 5000) & "courier")
        Dim packed As Byte() = zip.Compress(data)
        Assert.True(packed.Length < data.Length)
        Assert.Equal(data, zip.Decompress(packed))

        Dim source As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid.ToString & ".txt")
        ' The archive and restored names build on the random source name, so runs do not collide.
        Dim gz As String = source & ".gz", restored As String = source & ".out"
        Try
            File.WriteAllBytes(source, data)
            ' Compress given a path reads the file and returns bytes that Decompress turns back
            ' into the same data.
            Assert.Equal(data, zip.Decompress(zip.Compress(source)))
            zip.CompressFile(source, gz)
            zip.DecompressFile(gz, restored)
            Assert.Equal(data, File.ReadAllBytes(restored))
        Finally
            ' File.Delete does not throw for a file that does not exist, so cleanup runs even if a
            ' step failed before creating one.
            For Each f In {source, gz, restored}
                File.Delete(f)
            Next
        End Try
    End Sub

    ''' <summary>
    ''' The first free item number (case-insensitive), and masks padded to four '#'.
    ''' </summary>
    <Fact>
    Public Sub Identifiers()
        ' ABC-1 and ABC-3 are taken, so the first free number is 2.
        Assert.Equal("ABC-2", Item.GenerateTrackingNumber("ABC", New Item With {.TrackingID = "ABC-1"}, New Item With {.TrackingID = "ABC-3"}))
        ' abc-2 counts as ABC-2 because the match ignores case, so 3 is next.
        Assert.Equal("ABC-3", Item.GenerateTrackingNumber("ABC", New Item With {.TrackingID = "ABC-1"}, New Item With {.TrackingID = "abc-2"}))
        ' With no items the numbering starts at 1.
        Assert.Equal("ABC-1", Item.GenerateTrackingNumber("ABC"))

        Dim mask As String = "ABC-#"
        Assert.Equal("ABC-####", Order.GenerateValidMask(mask))
        ' The mask passed in is rewritten as well as returned.
        Assert.Equal("ABC-####", mask)
        Dim longMask As String = New String("X"c, 49)
        ' The 49 characters hold no '#', so four are added and the result is cut to 50 by dropping
        ' three X's: 46 + 4.
        Assert.Equal(New String("X"c, 46) & "####", Order.GenerateValidMask(longMask))
    End Sub

    ''' <summary>
    ''' The message goes by SMTP to the server that app.config names, a listener on this machine.
    ''' </summary>
    <Fact>
    Public Sub MessageSend()
        ' The port comes from the smtp section of app.config, so listener and message agree on it.
        Dim smtp = CType(Configuration.ConfigurationManager.GetSection("system.net/mailSettings/smtp"), Net.Configuration.SmtpSection)
        ' The listener is started before sending, so it is already waiting when the message
        ' arrives.
        Dim received As Task(Of String) = SmtpListener.ReceiveOne(smtp.Network.Port)
        Dim mail As New Message With {.Subject = "Order 1001 delivered"}
        mail.To.Add("customer@example.com")
        mail.Body = "Signed by J. Smith at 10:42."
        Dim sent As Boolean = False
        AddHandler mail.MessageSent, Sub(sender, e) sent = True
        mail.Send()
        ' Waits up to 10 seconds for one received message; a timeout fails the test rather than
        ' hanging it.
        Assert.True(received.Wait(10000))
        ' MessageSent fired, so the send completed from the message's own side too.
        Assert.True(sent)
        Assert.Contains("Subject: Order 1001 delivered", received.Result)
        Assert.Contains("Signed by J. Smith at 10:42.", received.Result)
        Assert.Contains("dispatch@example.com", received.Result)
    End Sub

    ''' <summary>
    ''' Display and storage text of the business objects.
    ''' </summary>
    <Fact>
    Public Sub DisplayAndStorageText()
        Dim nl As String = Environment.NewLine
        Dim stop1 As New Destination With {.CompanyName = "Acme", .ContactName = "Jo Bloggs", .Address1 = "10 Main St", .Address2 = "Suite 5",
            .City = "Springfield", .State = "IL", .PostalCode = "62701", .Country = "USA"}
        ' Each part sits on its own line ending in a newline, and state and postal code are joined
        ' by two spaces.
        Assert.Equal("Acme" & nl & "Jo Bloggs" & nl & "10 Main St" & nl & "Suite 5" & nl & "Springfield, IL  62701" & nl & "USA" & nl, stop1.ToString(True, True))
        Assert.Equal("10 Main St, Suite 5, Springfield, IL, 62701, USA", stop1.GetAddressAsSingleLine())
        Assert.Equal("Acme, 10 Main St, Suite 5, Springfield, IL, 62701, USA", stop1.GetAddressAsSingleLineWithName(True, False))
        ' The geocode form leaves out the company, the contact and the second address line.
        Assert.Equal("10 Main St, Springfield, IL, 62701, USA", stop1.GetAddressForGeocode())
        ' Each entry is start day, end day, start time, end time, with days numbered as DayOfWeek;
        ' entries are joined by '|'.
        stop1.HoursOfAvailability = DestinationHoursOfAvailabilityHelper.Parse("1,5,08:00:00,17:00:00|3,3,10:00:00,14:00:00")
        Assert.Equal("1,5,08:00:00,17:00:00|3,3,10:00:00,14:00:00", stop1.ToAvailabilityString())
        ' Wednesday lies in both entries; the expected 8:00 to 17:00 is the first entry's, not
        ' 10:00 to 14:00.
        Assert.Equal(New TimeSpan(8, 0, 0), stop1.GetAvailabilityStart(DayOfWeek.Wednesday))
        Assert.Equal(New TimeSpan(17, 0, 0), stop1.GetAvailabilityEnd(DayOfWeek.Wednesday))
        ' Sunday is in no entry, so the start is zero.
        Assert.Equal(TimeSpan.Zero, stop1.GetAvailabilityStart(DayOfWeek.Sunday))

        Dim account As New Customer With {.Company = "Acme", .Name = "Jo Bloggs", .Address1 = "1 Elm", .City = "Austin", .State = "TX", .PostalCode = "78701", .Country = "USA"}
        ' The block holds only address lines, joined by carriage return and line feed, without
        ' company or name.
        Assert.Equal("1 Elm" & vbCrLf & "Austin, TX  78701" & vbCrLf & "USA", account.GetAddressBlock())
        Assert.Equal("Acme, Jo Bloggs", account.ToString())

        Assert.Equal("In Transit", Status.GetDisplayText(Status.OrderStatusBase.AssignedInRoute))
        ' A number with no status name comes back as Not Available.
        Assert.Equal("Not Available", Status.GetDisplayText(CType(42, Status.OrderStatusBase)))

        ' Only entries that match a permission make lines; x and 99 make none.
        Assert.Equal({"- Create users: Yes", "- Modify orders: No"}, User.PermissionsToString("-5, 2,x,99"))
        Dim mobile As List(Of String) = User.MobileOptionsToString({"-huo", "-bgps"})
        ' Nine lines come back for two options, one for each mobile setting, whether listed or
        ' not.
        Assert.Equal(9, mobile.Count)
        Assert.Equal("- Allow access to unassigned orders: No", mobile(0))
        Assert.Equal("- Allow access to clock in and clock out: Yes", mobile(1))
        Assert.Equal("- Start location tracking (GPS) on sign in if available: Yes", mobile(4))
        Assert.Equal("- Allow modification of order details: No", mobile(5))

        Dim key As New PartnershipKey()
        ' A key with no permissions set gives empty text.
        Assert.Equal("", key.ToPermissionString())
        key.Permissions(Partner.Permission.SendStatusUpdates) = True
        ' SendStatusUpdates is written as its number, 2.
        Assert.Equal("2", key.ToPermissionString())
        Dim parsed = PartnershipKey.ToPermissionSet("1|SendStatusUpdates|0|9")
        ' Numbers and names are both read; of the four entries two end up in the set.
        Assert.Equal(2, parsed.Count)
        Assert.True(parsed(Partner.Permission.SendOrders) AndAlso parsed(Partner.Permission.SendStatusUpdates))

        Dim id1 As Guid = Guid.NewGuid, id2 As Guid = Guid.NewGuid
        Dim orders As String = Invoice.OrdersToDelimitedString(New List(Of Guid) From {id1, id2})
        Assert.Equal(id1.ToString & "," & id2.ToString, orders)
        ' The empty entry and the entry that is not a Guid are skipped.
        Assert.Equal({id1, id2}, Invoice.OrdersFromDelimitedString(orders & ",,not an id"))
        Dim bill As New Invoice With {.OrderList = New List(Of Order) From {New Order With {.CachedTotalCost = 10.25}, New Order With {.CachedTotalCost = 4.75}}}
        ' The total sums the orders' cached costs: 10.25 + 4.75 = 15.
        Assert.Equal(15D, bill.TotalAmount)

        ' Odometer 50,000: oil is due by mileage (either limit), tyres by mileage only (both limits
        ' needed), brakes by both, wipers by neither.
        Dim van As New Vehicle With {.Odometer = 50000}
        ' Mileage falls due at 45,000 + 5,000 = 50,000, which is reached; the date is not, after
        ' 10 of 90 days; whichever-first makes it due.
        Dim oil As New VehicleMaintenanceHistory With {.Name = "Oil", .MileageLastPerformed = 45000, .MileageInterval = 5000, .DateLastPerformed = Today.AddDays(-10), .DateInterval = 90, .WhicheverComesFirst = True}
        ' The same numbers as oil, but without whichever-first both limits must be reached, and
        ' the date limit is not.
        Dim tyres As New VehicleMaintenanceHistory With {.Name = "Tyres", .MileageLastPerformed = 45000, .MileageInterval = 5000, .DateLastPerformed = Today.AddDays(-10), .DateInterval = 90}
        ' 45,000 is passed and 100 days exceeds 90, so it is due either way.
        Dim brakes As New VehicleMaintenanceHistory With {.Name = "Brakes", .MileageLastPerformed = 40000, .MileageInterval = 5000, .DateLastPerformed = Today.AddDays(-100), .DateInterval = 90}
        ' 49,000 + 5,000 = 54,000 is not reached and no days have passed, so it is not due.
        Dim wipers As New VehicleMaintenanceHistory With {.Name = "Wipers", .MileageLastPerformed = 49000, .MileageInterval = 5000, .DateLastPerformed = Today, .DateInterval = 90, .WhicheverComesFirst = True}
        van.MaintenanceHistory.AddRange({oil, tyres, brakes, wipers})
        ' The due list keeps the order of the maintenance history.
        Assert.Equal({oil, brakes}, van.MaintenanceDue)
    End Sub

    ''' <summary>
    ''' The helper extensions and Utils.
    ''' </summary>
    <Fact>
    Public Sub HelperExtensionsAndUtils()
        ' The argument is the fallback when the text does not parse, as with "x".
        Assert.Equal(12, "12".ToInt(7))
        Assert.Equal(7, "x".ToInt(7))
        Assert.Equal(9L, "abc".ToLng(9))
        ' Empty text also takes the fallback.
        Assert.Equal(9L, "".ToLng(9))
        Assert.Equal(1.5D, "1.5".ToDec())
        ' Surrounding spaces and upper case are accepted.
        Assert.True(" TRUE ".ToBool(False))
        Assert.Equal(New Date(2024, 3, 5), "2024-03-05".ToDateTime())
        Assert.Equal("abc", "abcdef".Truncate(3))
        ' This overload removes the whole trailing string, not a set of characters.
        Assert.Equal("file", "file.txt".TrimEnd(".txt"))
        ' The space is ignored, leaving four Base64 characters; three characters are not a whole
        ' Base64 group.
        Assert.True("ab cd".IsValidBase64String())
        Assert.False("abc".IsValidBase64String())
        Assert.Equal("String", "System.String".RemoveNamespace())
        ' This Contains overload takes a comparison type, so "ELL" matches "Hello".
        Assert.True("Hello".Contains("ELL", StringComparison.OrdinalIgnoreCase))
        Assert.True("abc123".IsMatch("[a-z]+\d+", True))
        ' With True the whole string must match: the trailing '!' fails it, and so does "ab"
        ' against a pattern that matches one letter.
        Assert.False("abc123!".IsMatch("[a-z]+\d+", True))
        Assert.False("ab".IsMatch("a|b", True))
        ' The enum value is found from its name as text.
        Assert.Equal(DayOfWeek.Friday, "Friday".ToEnum(Of DayOfWeek)())
        Assert.Equal("secret12", "secret12".ToSecureString().ToPlainTextString())
        ' All but the last two characters are masked.
        Assert.Equal("●●●●●●12", "secret12".ToSecureString().ToMaskedString(2))

        ' Hours are not rolled into days, so 26 hours 5 minutes reads 26:05.
        Assert.Equal("26:05", New TimeSpan(26, 5, 0).ToHourMinuteString())
        ' A zero hour part is left out, and a single day is written in the singular.
        Assert.Equal("1 day, 5 minutes", New TimeSpan(1, 0, 5, 0).ToDayHourMinuteDisplayString())
        ' 17:59 still counts as afternoon.
        Assert.Equal("Good Afternoon", New Date(2024, 1, 2, 17, 59, 0).ToGreeting())
        ' The default date displays as Unavailable.
        Assert.Equal("Unavailable", New Date().ToDisplayString())
        Assert.Equal("2024-01-02", New Date(2024, 1, 2).ToDisplayString("yyyy-MM-dd"))
        Assert.Equal(DayOfTheWeek.Sunday, DayOfWeek.Sunday.ToDayOfTheWeek())
        Assert.Equal(DayOfTheWeek.Saturday, DayOfWeek.Saturday.ToDayOfTheWeek())

        Assert.Equal(1.25D, CDbl(1.25).ToDecimal())
        ' A double too large for Decimal is clamped to Decimal.MaxValue rather than overflowing.
        Assert.Equal(Decimal.MaxValue, Double.MaxValue.ToDecimal())
        ' A null Boolean takes the fallback; True gives 1.
        Assert.Equal(7, CType(Nothing, Boolean?).ToInt(7))
        Assert.Equal(1, CType(True, Boolean?).ToInt())
        ' The flag decides whether the ends count: 5 is within 1 to 5 only when inclusive.
        Assert.True(CInt(5).Between(1, 5, True))
        Assert.False(CInt(5).Between(1, 5, False))

        Dim hours As New PriceSetSchedule With {.Availability = PriceSetSchedule.AvailabilityType.Weekly}
        hours.WeeklyAvailability.Add(New PriceSetSchedule.WeeklyTime With {.StartDay = DayOfWeek.Monday, .EndDay = DayOfWeek.Friday})
        Dim copy As PriceSetSchedule = hours.DeepClone()
        ' The clone holds new WeeklyTime objects with the same values, not the originals.
        Assert.NotSame(hours.WeeklyAvailability(0), copy.WeeklyAvailability(0))
        Assert.Equal(DayOfWeek.Friday, copy.WeeklyAvailability(0).EndDay)
        Dim account As New Customer
        Dim stop1 As New Destination With {.Address1 = "10 Main St", .City = "Springfield", .ID = Guid.NewGuid}
        ' Same-named properties are copied across types, the ID included.
        stop1.CloneProperties(account)
        Assert.Equal("10 Main St", account.Address1)
        Assert.Equal(stop1.ID, account.ID)

        ' Only the date part is written, so 23:00 does not move it to the next day.
        Assert.Equal("2024-03-05", New Date(2024, 3, 5, 23, 0, 0).ToSQLCompatibleDateString())
        ' The default date becomes DBNull for a SQL parameter.
        Assert.Equal(DBNull.Value, New Date().ToUniversalTimeForSQLParameter())
        ' A date earlier than SqlDateTime.MinValue is raised to it.
        Assert.Equal(SqlDateTime.MinValue.Value, New Date(1700, 1, 1).ToUniversalTimeWithinSQLDateRange())
        Using command As New SQLiteCommand()
            ' A Nothing value is stored as DBNull.
            Assert.Equal(DBNull.Value, command.Parameters.AddWithValueSafe("@Notes", Nothing).Value)
        End Using

        ' Sizes below one kilobyte still show as 1 KB.
        Assert.Equal("1 KB", Utils.FormatFileSize(500))
        ' 1536 bytes, 1.5 KB, shows as a whole 2 KB.
        Assert.Equal("2 KB", Utils.FormatFileSize(1536L))
        ' 1572864 bytes is 1.5 x 1048576 and shows in MB with two decimals.
        Assert.Equal("1.50 MB", Utils.FormatFileSize(1572864L))
        ' The setting is found despite its leading space, and the trailing s is dropped, giving
        ' 30.
        Assert.Equal(30, Utils.ExtractIntegerFromMobileSetting("Delay:", {"-huo", " Delay:30s"}, 5))
        ' With no matching setting the default 5 is returned.
        Assert.Equal(5, Utils.ExtractIntegerFromMobileSetting("Delay:", {"-huo"}, 5))
        ' Text with a non-ASCII letter survives the trip to a stream and back.
        Assert.Equal("héllo", Utils.GenerateStringFromStream(Utils.GenerateStreamFromString("héllo")))
    End Sub

End Class
