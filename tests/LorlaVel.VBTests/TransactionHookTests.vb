Imports lorlaVel.Connectors.LoyaltyEngine
Imports lorlaVel.Connectors.LoyaltyEngine.Entities
Imports LorlaVel.POSConnector.Core
Imports LorlaVel.POSConnector.RMS
Imports LorlaVel.RMSHooks
Imports LorlaVel.Tests
Imports lorlaVel.Utilities
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The hooks RMS calls at the moments of a sale (start, new transaction, tender end, receipt),
''' reached as RMS reaches them: the POS stand-in reads the hook entries HookAdmin writes and
''' creates each by its ProgId.
''' </summary>
<Collection(HookFixture.Collection)>
Public Class TransactionHookTests
    Private ReadOnly _hooks As HookFixture
    Private ReadOnly _output As New IO.StringWriter()

    Public Sub New(hooks As HookFixture)
        _hooks = hooks
        hooks.BeforeEachTest()
    End Sub

    ''' <summary>
    ''' Without a store the POS gets a new RmsPos.Store; tests that need SQL rows pass an
    ''' RmsPos.Database. All POS output goes to _output, where assertions look for each hook's
    ''' "Caption: ProgId.Process -&gt; result" line.
    ''' </summary>
    Private Function NewPos(Optional store As RmsPos.Store = Nothing) As RmsPos.Pos
        Return New RmsPos.Pos(If(store, New RmsPos.Store()), _output)
    End Function

    <Fact>
    Public Sub StartPOSLetsRMSStart()
        Dim pos = NewPos()

        pos.Execute("start")

        ' The POS output is the failure message, so a failed start shows what the hooks printed.
        Assert.True(pos.Started, _output.ToString())
        Assert.Contains("Start POS: LorlaVel.RMSComHooks.StartPOSHook.Process -> True", _output.ToString())
    End Sub

    <Fact>
    Public Sub NewTransactionWithoutDatabaseSettingsAsksForThemAndThenRegistersTheDevice()
        ' With the device unregistered and the server blank, the test expects the start hook to
        ' bring up SqlConfiguration for the settings.
        _hooks.Client.Unregister()
        HookFixture.SetDatabaseSettings(server:="")
        Dim pos = NewPos()

        ' The driver fills the dialog with the fixture's database values and presses OK. Done is
        ' checked inside the Using, before the driver is disposed.
        Using driver = New FormDriver().Then(Of SqlConfiguration)(
            Sub(f)
                FormDriver.Find(Of TextBox)(f, "txtServer").Text = DatabaseFixture.Server
                FormDriver.Find(Of TextBox)(f, "txtDatabase").Text = DatabaseFixture.Database
                FormDriver.Find(Of TextBox)(f, "txtUserName").Text = DatabaseFixture.UserName
                FormDriver.Find(Of TextBox)(f, "txtPassword").Text = DatabaseFixture.Password
                FormDriver.Find(Of Button)(f, "btnOK").PerformClick()
            End Sub)
            pos.Execute("start")
            Assert.True(driver.Done)
        End Using

        ' After OK the hooks stay enabled, the client is online again, and the data connector
        ' carries the server that was typed in.
        Assert.False(RMSHelpers.HooksDisabledForDbVersion)
        Assert.True(_hooks.Client.EnabledAndOnline)
        Assert.Equal(DatabaseFixture.Server, LorlaVel.VSFramework.Base.Data.DataConnector.Current.DataAccessFactory.CurrentSettings.Server)
    End Sub

    <Fact>
    Public Sub CancellingTheDatabaseSettingsDisablesTheHooks()
        HookFixture.SetDatabaseSettings(server:="")
        Dim pos = NewPos()

        ' Cancel on SqlConfiguration is followed by a second form of any type, which is closed as
        ' soon as it shows; the steps run in this order.
        Using driver = New FormDriver().Then(Of SqlConfiguration)(Sub(f) FormDriver.Find(Of Button)(f, "btnCancel").PerformClick()).
                                        Then(Of Form)(Sub(f) f.Close())
            pos.Execute("start")
            Assert.True(driver.Done)
        End Using

        ' Cancelling leaves the hooks disabled.
        Assert.True(RMSHelpers.HooksDisabledForDbVersion)
    End Sub

    <Fact>
    Public Sub TenderEndSendsTheQueuedGiftCardActivation()
        Dim client = _hooks.OnlineClient()
        Dim pos = NewPos()
        pos.Execute("start")
        ' A gift card activation for 25 is queued on the current transaction info, for tenderend
        ' to send.
        POSTransInfo.Current.GiftCardTransactionList.Add(New TenderTransaction(TenderTransactionType.Gift, TenderActions.Activate, "GIFTCARD", "7000000000000001", False, 25D))

        pos.Execute("tenderend")

        ' Charging 10 against the card leaves 25 - 10 = 15, which holds only if the queued
        ' activation reached the payment service.
        Dim charge = AsyncHelper.RunSync(Function() client.PaymentService.GiftCardChargeAsync("7000000000000001", 10D))
        Assert.Equal(15D, charge.CurrentBalance)
    End Sub

    <Fact>
    Public Sub PrintReceiptCommitsTheCartAndFillsThePointsCurrencyAndMessageVariables()
        Dim client = _hooks.OnlineClient()
        ' A database-backed POS is used because the last assertion reads the saved row from the
        ' transaction table.
        Dim pos = NewPos(New RmsPos.Database(_hooks.Db.ConnectionString))
        pos.Execute("start")
        ' Two TEA at 6.5 make 13, the same as the cart line below and the cash paid.
        pos.Execute("item TEA 2")
        ' The loyalty side of the sale as the tender hook leaves it: the customer on the client and
        ' the cart calculated on the service.
        Dim customer = AsyncHelper.RunSync(Function() client.LoyaltyService.CustomerResource.GetAsync(New Guid("c0000000-0000-4000-8000-000000000001")))
        client.SetCurrentCustomer(customer)
        AsyncHelper.RunSync(Function() client.LoyaltyService.CartResource.CalculateAsync(New CalculateCartCommand With {
            .Uid = Guid.NewGuid(),
            .Cart = New Cart With {.Uid = client.CurrentCartUid, .ChannelCode = "STORE", .Customer = customer,
                                   .Lines = New List(Of CartLine) From {New CartLine With {.ExternalKey = "1", .ProductCode = "TEA", .Quantity = 2, .Price = 6.5D}}}}))
        ' This reference number is expected on the saved transaction row after the receipt.
        POSTransInfo.Current.LoyaltyReferenceNumber = "LV-REF-1"
        pos.Execute("pay Cash 13")
        pos.Execute("tenderend")
        ' The number is taken after tenderend and before the receipt, and is used to find the
        ' saved row.
        Dim transactionNumber = pos.Session.Transaction.TransactionNumber

        pos.Execute("receipt")

        Dim after = AsyncHelper.RunSync(Function() client.LoyaltyService.CustomerResource.GetAsync(customer.Uid))
        ' A change in the points shows that the receipt committed the cart on the loyalty service.
        Assert.True(customer.CurrentLoyaltyPoints <> after.CurrentLoyaltyPoints, _output.ToString())
        ' Session variables 1, 2 and 3 hold the points, the currency and the message text.
        Assert.Equal(after.CurrentLoyaltyPoints & " Points", pos.Session(1))
        Assert.EndsWith(" Reward Dollars", CStr(pos.Session(2)))
        Assert.NotNull(pos.Session(3))
        Assert.Equal("LV-REF-1", _hooks.Db.Scalar("SELECT lorlavelreferencenumber FROM ""transaction"" WHERE transactionnumber = " & transactionNumber))
    End Sub

    <Fact>
    Public Sub TheNewTransactionRightAfterAReceiptSkipsItsChecks()
        Dim pos = NewPos()
        pos.Execute("start")
        ' The settings are blanked only after start, so start runs normally.
        HookFixture.SetDatabaseSettings(server:="")

        Using driver = New FormDriver().Then(Of SqlConfiguration)(Sub(f) FormDriver.Find(Of Button)(f, "btnCancel").PerformClick()).
                                        Then(Of Form)(Sub(f) f.Close())
            pos.Execute("receipt")
            ' No form has been seen during the receipt command, even with blank settings.
            Assert.Empty(driver.Seen)

            pos.Execute("new")
            ' Both driver steps, Cancel and then the close, are expected to have run by the end of
            ' the new command.
            Assert.True(driver.Done)
        End Using
    End Sub
End Class
