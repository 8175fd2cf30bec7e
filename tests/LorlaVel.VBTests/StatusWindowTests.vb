Imports LorlaVel.POSConnector.RMS
Imports LorlaVel.RMSHooks
Imports lorlaVel.Utilities
Imports Xunit

''' <summary>
''' The customer status panel RMS shows beside the transaction: status.htm hands RMS's values to
''' the status window class and shows the HTML it builds.
''' </summary>
<Collection(HookFixture.Collection)>
Public Class StatusWindowTests
    Private ReadOnly _hooks As HookFixture

    Public Sub New(hooks As HookFixture)
        _hooks = hooks
        ' The tests below set POSTransInfo.Current.RMSCustomerId, so the current info is
        ' initialized here, after the fixture's per-test reset.
        hooks.BeforeEachTest()
        POSTransInfo.InitializeCurrent()
    End Sub

    <Fact>
    Public Sub ShowsTheRegisterValuesAndTheLoyaltyCustomer()
        Dim client = _hooks.OnlineClient()
        Dim ada = AsyncHelper.RunSync(Function() client.LoyaltyService.CustomerResource.GetAsync(New Guid("c0000000-0000-4000-8000-000000000001")))
        client.SetCurrentCustomer(ada)
        ' RMSCustomerId 7 matches the CustomerId given to the window below, so the assertions
        ' expect the loyalty customer to stay on the client.
        POSTransInfo.Current.RMSCustomerId = 7
        Dim window As New GARLAVEXStatusWindowImpl()

        window.SetClientParameter("cashiername", "Pat Cashier")
        window.SetClientParameter("registernumber", "3")
        window.CustomerId = 7
        Dim html = window.GetStatusHTML()

        Assert.Contains("Pat Cashier", html)
        ' The angle brackets make the register number match only as the whole text of an element,
        ' not any "3" elsewhere in the markup.
        Assert.Contains(">3<", html)
        Assert.Contains("Ada", html)
        ' The points are matched the same way, as the full content of one element.
        Assert.Contains(">" & ada.CurrentLoyaltyPoints & "<", html)
        Assert.Contains("Gold Club (Active", html)
        Assert.Contains("Online", html)
    End Sub

    <Fact>
    Public Sub AnotherRMSCustomerDropsTheLoyaltyCustomerAndShowsTheLocalCustomerNotice()
        Dim client = _hooks.OnlineClient()
        client.SetCurrentCustomer(AsyncHelper.RunSync(Function() client.LoyaltyService.CustomerResource.GetAsync(New Guid("c0000000-0000-4000-8000-000000000001"))))
        POSTransInfo.Current.RMSCustomerId = 7
        Dim window As New GARLAVEXStatusWindowImpl()

        ' CustomerId 8 differs from the RMSCustomerId 7 set above, and the assertions expect that
        ' mismatch to clear the client's current customer and bring up the local customer notice.
        window.CustomerId = 8

        Assert.Null(client.CurrentCustomer)
        Assert.Contains("local Microsoft Dynamics RMS customer", window.GetStatusHTML())
    End Sub
End Class
