Imports LorlaVel.POSConnector.RMS
Imports LorlaVel.Tests
Imports lorlaVel.Utilities
Imports System.Windows.Forms
Imports Xunit
Imports Legacy = LorlaVel.VSFramework.OrderProcessing

''' <summary>
''' The POS buttons for orders: shipping and the return of another store's sale, pressed on the
''' POS stand-in, which creates each by its ProgId.
''' </summary>
<Collection(HookFixture.Collection)>
Public Class OrderHookTests
    Private ReadOnly _hooks As HookFixture
    Private ReadOnly _output As New IO.StringWriter()
    Private ReadOnly _store As New RmsPos.Store()

    Public Sub New(hooks As HookFixture)
        _hooks = hooks
        hooks.BeforeEachTest()
        _store.Items.Add(New RmsPos.Item With {.Id = 1, .ItemLookupCode = "MUG", .Description = "Coffee mug", .Price = 12D})
        _store.Customers.Add(New RmsPos.Customer With {.ID = 1, .AccountNumber = "1001"})
        _store.Buttons.Add(New RmsPos.Button With {.SequenceNumber = 1, .Caption = "Shipping", .Command = "LorlaVel.RMSComHooks.ShippingHook"})
        _store.Buttons.Add(New RmsPos.Button With {.SequenceNumber = 2, .Caption = "Return", .Command = "LorlaVel.RMSComHooks.MultiStoreReturnHook"})
    End Sub

    Private Function StartedPos() As RmsPos.Pos
        Dim pos = New RmsPos.Pos(_store, _output)
        pos.Execute("start")
        Return pos
    End Function

    <Fact>
    Public Sub ShippingGoesAheadForALoyaltyCustomerWithItems()
        _hooks.OnlineClient().ClearCustomer()
        Dim pos = StartedPos()
        ' The RMS customer only: the hook finds the loyalty customer by the account number.
        pos.Execute("customer 1001")
        pos.Execute("item MUG")

        pos.Execute("button Shipping")

        Assert.Contains("Shipping: LorlaVel.RMSComHooks.ShippingHook.Process -> True", _output.ToString())
    End Sub

    <Fact>
    Public Sub ShippingWithoutACustomerAsksForOneAndStops()
        _hooks.OnlineClient().ClearCustomer()
        Dim pos = StartedPos()
        pos.Execute("item MUG")

        Using dialogs As New OffThreadDialogs()
            pos.Execute("button Shipping")
            Assert.NotNull(dialogs.Closed)
        End Using

        Assert.Contains("Shipping: LorlaVel.RMSComHooks.ShippingHook.Process -> False", _output.ToString())
    End Sub

    <Fact>
    Public Sub MultiStoreReturnRebuildsAnotherStoresSaleAsAReturn()
        ' The form's awaits run on this test's thread, whichever thread showed the first form.
        Using New LorlaVel.Tests.Core.UiContext()
            MultiStoreReturnAndTender()
        End Using
    End Sub

    Private Sub MultiStoreReturnAndTender()
        Dim client = _hooks.OnlineClient()
        ' A sale at the Harbor store (S002) of customer 1001, as that store's POS submitted it.
        Dim sale = client.LegacyService.SubmitTransactionWithBalances(New Legacy.Transaction With {
            .StoreId = 2, .ExternalKey = "H-7001", .CustomerId = 1,
            .TransactionLines = New List(Of Legacy.TransactionLine) From {
                New Legacy.TransactionLine With {.LookupCode = "MUG", .Description = "Coffee mug", .Price = 12D, .Quantity = 2, .ExternalKey = "1", .Tax = 1.92D,
                    .TaxDetails = New List(Of Legacy.TaxDetail) From {New Legacy.TaxDetail With {.TaxCode = "ST", .TaxRate = 8D}}}}},
            Nothing, False, False, False)
        Assert.NotNull(sale.Value)
        ' The store is the RMS database, with the return button; the client holds another customer.
        Dim pos = New RmsPos.Pos(New RmsPos.Database(_hooks.Db.ConnectionString), _output)
        pos.Execute("start")
        _hooks.Db.Scalar("INSERT INTO custombutton (sequencenumber, command, caption) SELECT 2, 'LorlaVel.RMSComHooks.MultiStoreReturnHook', 'Return' WHERE NOT EXISTS (SELECT 1 FROM custombutton WHERE caption = 'Return')")
        client.SetCurrentCustomer(AsyncHelper.RunSync(Function() client.LoyaltyService.CustomerResource.GetAsync(New Guid("c0000000-0000-4000-8000-000000000002"))))

        Using driver = New FormDriver().Then(Of MultiStoreReturn)(
            Sub(f)
                Dim grid = FormDriver.Find(Of DataGridView)(f, "gridEntries")
                AddHandler grid.RowsAdded, Sub() f.BeginInvoke(New MethodInvoker(Sub() FormDriver.Find(Of Button)(f, "createReturnButton").PerformClick()))
                FormDriver.Find(Of TextBox)(f, "storeCodeText").Text = "S002"
                FormDriver.Find(Of TextBox)(f, "transactionText").Text = "H-7001"
                FormDriver.Find(Of Button)(f, "getTransactionButton").PerformClick()
            End Sub)
            pos.Execute("button Return")
            Assert.True(driver.Done)
        End Using

        Assert.Contains("Return: LorlaVel.RMSComHooks.MultiStoreReturnHook.Process -> True", _output.ToString())
        Dim entries = pos.Session.Transaction.Entries.Cast(Of RmsPos.Entry)().ToList()
        Dim entry = entries.Single(Function(e) e.Item.ItemLookupCode = "MUG")
        Assert.Equal(-2D, entry.QuantityPurchased)
        ' The 8% tax on the two mugs goes back on one sales tax line.
        Dim tax = entries.Single(Function(e) e.Item.ItemLookupCode = "SALESTAX")
        Assert.Equal(-1D, tax.QuantityPurchased)
        Assert.Equal(1.92D, tax.Price)
        Assert.Equal(sale.Value.Uid, POSTransInfo.Current.TransReturn.Uid)
        ' The return's customer reaches the client, so the tender takes the return.
        Assert.Equal("1001", client.CurrentCustomer.Code)
        Using driver = New FormDriver().Then(Of Dialogs.DiscountForm)(Sub(f) FormDriver.Find(Of Button)(f, "btnOK").PerformClick())
            pos.Execute("tender")
        End Using
        Assert.Contains("Tender: LorlaVel.RMSComHooks.TenderHook.Process -> True", _output.ToString())
        ' The mugs go back at the price they were sold at, whatever sale price runs now.
        Assert.Equal(12D, entry.Price)
    End Sub
End Class
