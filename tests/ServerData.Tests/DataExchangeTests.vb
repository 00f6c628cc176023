Imports System.Threading
Imports DalraBex.DataUtilities
Imports DataExchange = DalraBex.DataUtilities.DataExchange
Imports DalraBex.Framework
Imports DalraBex.Framework.ClientDataAccess
Imports DalraBex.Framework.CompilerExtensions
Imports Xunit
Imports RecordType = DalraBex.Framework.DataExchange.RecordType
Imports ExchangeResult = DalraBex.Framework.DataExchange.ExchangeResult

''' <summary>
''' Orders, data and status updates go to a partner company through the company server;
''' then the refusals the code turns into a DataExchangeException.
''' </summary>
<Collection(TestDataFile.CollectionName)>
Public Class DataExchangeTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance for each test, so a test may change this account without
    ''' affecting the others; its CompanyID matches the server's Companies row, and its key's bytes
    ''' are copied into the server's Partnerships row.
    ''' </summary>
    Private ReadOnly _partner As New PartnershipAccount With {.ID = Guid.NewGuid, .Name = "Partner Couriers", .CompanyID = "PARTNER1", .UserID = Guid.NewGuid, .AuthorizationKey = "shared secret".ToSecureString, .LastModified = Date.Now}
    ''' <summary>
    ''' The Tracking row inserted in the constructor has this ID and the local tracking number L-1.
    ''' </summary>
    Private ReadOnly _orderID As Guid = Guid.NewGuid
    Private ReadOnly _folder As String
    Private ReadOnly _server As StubServer

    ''' <summary>
    ''' The order of steps matters: the data file must exist before SignIn and the inserts write to
    ''' it, and the server can only be seeded after the account is stored, because its key bytes are
    ''' read from it.
    ''' </summary>
    Public Sub New()
        _folder = TestDataFile.Create()
        SignIn("")
        Partners.UpdateAccount(_partner, True)
        Local("INSERT INTO Tracking (ID, OrderID, ItemDescription) VALUES (@p0, 'L-1', 'Documents')", _orderID)
        ' The partner company knows this company by the key both hold, and lets it send orders and
        ' status updates.
        _server = New StubServer(String.Format(
            "INSERT INTO Companies (CompanyID, Name, NextTrackingNumber) VALUES ('PARTNER1', 'Partner Couriers', 5001);
             INSERT INTO Partnerships (ID, CompanyID, Name, AuthorizationKey, Permissions, IsActive) VALUES ('{0}', 'PARTNER1', 'Us', X'{1}', '1|2', 1);",
            Guid.NewGuid, BitConverter.ToString(Partners.GetAuthorizationKeyBytes(_partner)).Replace("-", "")))
        ' Pointing Properties.WS at the stub server sends every service call in these tests to it.
        Properties.WS = New DalraBexMS.CompanyAdminService(_server.Url)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _server.Dispose()
        ' Pooled connections are cleared first, so none of them still holds the data file when the
        ' folder is deleted.
        Connection.ClearAllPools()
        IO.Directory.Delete(_folder, True)
    End Sub

    ' A stored order goes to the partner, whose new tracking number is stored on it; a status
    ' update for it follows.
    <Fact>
    Public Sub AnOrderAndItsStatusUpdateReachThePartner()
        ' Results come back keyed by record ID.
        Dim results = DataExchange.SendDataToPartner(_partner.UserID, RecordType.Order, _orderID)

        Assert.Equal(ExchangeResult.Success, results(_orderID))
        ' 5001 is the NextTrackingNumber of the partner company on the server, stored locally as
        ' the outgoing shipper's tracking number.
        Assert.Equal("5001", Local("SELECT OutgoingShipperTrackingNumber FROM Tracking WHERE ID = @p0", _orderID))

        ' Updates go back to the partner recorded as the order's sender.
        Local("UPDATE Tracking SET PartnerAccountSenderID = @p0 WHERE ID = @p1", _partner.ID, _orderID)
        ' The update is sent on a worker, so the test waits on this event; if 30 seconds pass
        ' without it, Wait returns False, updated stays Nothing, and the assertions below fail.
        Dim updated As DataExchange.StatusUpdatedEventArgs = Nothing
        Using done As New ManualResetEventSlim()
            Dim handler As DataExchange.StatusUpdatedEventHandler = Sub(sender, e)
                                                                         updated = e
                                                                         done.Set()
                                                                     End Sub
            ' StatusUpdated is a shared event, so the handler is removed afterwards to keep later
            ' tests from calling into this one.
            AddHandler DataExchange.StatusUpdated, handler
            DataExchange.QueueSendOrderUpdateToPartner(_orderID, {New Status With {.Level = Status.OrderStatusBase.Waiting, .Description = "Picked up", .ChangeDate = Date.Now}}, False, False)
            done.Wait(TimeSpan.FromSeconds(30))
            RemoveHandler DataExchange.StatusUpdated, handler
        End Using

        Assert.Null(updated.Error)
        Assert.Equal(ExchangeResult.Success, updated.Result)
    End Sub

    ' A queued order object is sent by the worker: it gets a new shared ID, the receiver and the
    ' partner's tracking number, and DataExchanged carries both numbers.
    <Fact>
    Public Sub AQueuedOrderGetsThePartnersTrackingNumber()
        ' The order is loaded from the local Tracking row; the worker updates this same object,
        ' and the assertions below read it.
        Dim order As Order = New Orders().GetOrder(_orderID)
        Dim exchanged As DataExchange.DataExchangedEventArgs = Nothing
        Using done As New ManualResetEventSlim()
            Dim handler As DataExchange.DataExchangedEventHandler = Sub(sender, e)
                                                                         exchanged = e
                                                                         done.Set()
                                                                     End Sub
            AddHandler DataExchange.DataExchanged, handler
            DataExchange.QueueSendOrderToPartner(_partner.UserID, order)
            done.Wait(TimeSpan.FromSeconds(30))
            RemoveHandler DataExchange.DataExchanged, handler
        End Using

        Assert.Equal("5001", order.OutgoingTrackingNumber)
        Assert.Equal(_partner.ID, order.PartnerAccountReceiverID)
        Assert.NotEqual(Guid.Empty, order.PartnerAccountSharedID)
        ' Tags(0) carries both numbers: the partner's 5001 and the local L-1.
        Assert.Equal({"5001", "L-1"}, {exchanged.Tags(0)("RemoteTrackingNumber"), exchanged.Tags(0)("LocalTrackingNumber")})
    End Sub

    ' The server's refusals stop the send; nothing of it stays in the local file.
    <Theory>
    <InlineData("NOBODY", "shared secret", "not a valid partnership")>
    Public Sub ARefusedSendThrowsAndIsRolledBack(companyID As String, key As String, message As String)
        ' The key is unchanged and only the company ID is one the server does not know, so the
        ' refusal comes from the company ID.
        _partner.CompanyID = companyID
        _partner.AuthorizationKey = key.ToSecureString
        Partners.UpdateAccount(_partner, False)

        Dim refused = Assert.Throws(Of DataExchange.DataExchangeException)(Function() DataExchange.SendDataToPartner(_partner.UserID, RecordType.Order, _orderID))

        Assert.Contains(message, refused.Message)
        Assert.Equal(_orderID, refused.RecordID)
        ' PartnerAccountSharedID is still NULL, so the refused send left nothing on the local row.
        Assert.IsType(Of DBNull)(Local("SELECT PartnerAccountSharedID FROM Tracking WHERE ID = @p0", _orderID))
    End Sub

    <Fact>
    Public Sub AnOrderIsSharedOnlyOnce()
        ' The first send succeeds; only the second send of the same order is refused.
        DataExchange.SendDataToPartner(_partner.UserID, RecordType.Order, _orderID)

        Dim refused = Assert.Throws(Of DataExchange.DataExchangeException)(Function() DataExchange.SendDataToPartner(_partner.UserID, RecordType.Order, _orderID))

        Assert.Contains("already been shared", refused.Message)
    End Sub

    <Fact>
    Public Sub OnlyAPartnersUserSendsAnything()
        ' The signed-in user is not the partner's user, so nothing is sent: the result is empty
        ' and no shared ID is set.
        Assert.Empty(DataExchange.SendDataToPartner(Properties.CurrentUserID, RecordType.Order, _orderID))
        Assert.IsType(Of DBNull)(Local("SELECT PartnerAccountSharedID FROM Tracking WHERE ID = @p0", _orderID))
    End Sub

End Class
