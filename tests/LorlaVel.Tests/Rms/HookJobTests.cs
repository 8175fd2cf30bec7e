using System;
using System.Linq;
using System.Windows.Forms;
using LorlaVel.POSConnector.Core;
using LorlaVel.POSConnector.Core.Configuration;
using LorlaVel.POSConnector.RMS;
using LorlaVel.POSConnector.RMS.Dialogs;
using lorlaVel.Utilities;
using Xunit;

namespace LorlaVel.Tests.Rms
{
    /// <summary>
    /// One test per job that ends in the 006 handlers: RMS creates the handler's object by its
    /// ProgId and calls Process(session) with the RMS stand-in's session, against the loyalty
    /// stand-in; the dialogs are driven as the cashier would.
    /// </summary>
    [Collection(Till.Collection)]
    public class HookJobTests : IDisposable
    {
        readonly LorlaVel.Tests.Core.UiContext _ui = new LorlaVel.Tests.Core.UiContext();
        readonly LoyaltyServiceFixture _service;
        readonly ILoyaltyClient _client;
        readonly RmsPos.Session _session;

        public HookJobTests(LoyaltyServiceFixture service, DatabaseFixture database)
        {
            _service = service;
            _client = Till.Client(service);
            _session = new RmsPos.Session(Till.Store());
        }

        public void Dispose()
        {
            // Runs after every test, passed or failed, resetting the client through Till before
            // the UI context is disposed.
            Till.Reset(_client);
            _ui.Dispose();
        }

        [Fact]
        public void ConfigureOpensTheConfigurationScreenAndCancelReturnsFalse()
        {
            bool result;
            // The Cashier is created before Press, so its timer, polling every 50 ms, can close
            // the form while Press waits on it; Done inside the using shows the queued step found
            // its form.
            using (var driver = new Cashier().Then<ConfigurationForm>(f => f.Close()))
            {
                result = Till.Press("ConfigureHook", _session);
                Assert.True(driver.Done);
            }

            // Closing the configuration form counts as cancel, so the hook returns false.
            Assert.False(result);
        }

        [Fact]
        public void FindCustomerPutsThePageCustomerAndTheCalculatedPricesOnTheTransaction()
        {
            var tea = Till.Ring(_session, "TEA", 2m);
            string url = null;

            bool result;
            // While the URL form is open, the step records its URL and posts a customer with code
            // 1001 as page data for the current cart. Closing the form then lets the hook take
            // that customer onto the client and the transaction.
            using (new Cashier().Then<URLForm>(f =>
            {
                url = f.Url;
                Till.Page(_service, _client.CurrentCartUid, "Customer", "{\"Code\":\"1001\"}");
                f.Close();
            }))
                result = Till.Press("FindCustomerHook", _session);

            Assert.False(result);
            Assert.Contains("/POS/FindCustomer?", url);
            Assert.Equal("1001", _client.CurrentCustomer.Code);
            Assert.Equal("1001", _session.Transaction.Customer.AccountNumber);
            // 10% off tea is 1.00 a unit; the $2 member discount is 1.00 a unit over two.
            Assert.Equal(10m, tea.Price);
            Assert.Equal(2m, tea.Discount);
        }

        [Fact]
        public void CustomerDetailsWritesTheCartCustomerIntoTheTransaction()
        {
            Till.Ring(_session, "MUG", 1m);
            Till.Attach(_service, _client, "1002");

            bool result;
            using (var driver = new Cashier().Then<URLForm>(f => f.Close()))
            {
                result = Till.Press("CustomerDetailsHook", _session);
                Assert.True(driver.Done);
            }

            Assert.False(result);
            Assert.Equal("1002", _session.Transaction.Customer.AccountNumber);
        }

        [Fact]
        public void ClearCustomerAfterYesTakesTheCustomerOffCartClientAndTransaction()
        {
            Till.Ring(_session, "MUG", 1m);
            Till.Attach(_service, _client, "1001");
            // The customer is also written into the transaction, so the hook has a customer to
            // take off the cart, the client and the transaction.
            CustomerMapping.SetCustomerToTransaction(new LorlaVel.POSConnector.RMS.RMSWrappers.POSSession(_session), _client, _client.CurrentCustomer);
            // Read before the hook runs, so the cart check afterwards looks at the cart that held
            // the customer.
            var cartUid = _client.CurrentCartUid;

            bool result;
            // The message box is matched by its type name as a string; Till.Answer picks Yes, and
            // the hook then returns true.
            using (new Cashier().Then("MessageBoxForm", m => Till.Answer(m, "Yes")))
                result = Till.Press("ClearCustomerHook", _session);

            Assert.True(result);
            Assert.Null(_client.CurrentCustomer);
            Assert.Equal(0, _session.Transaction.Customer.ID);
            Assert.Null(AsyncHelper.RunSync(() => _client.LoyaltyService.CartResource.GetAsync(cartUid)).Cart.Customer);
        }

        [Fact]
        public void RecordVisitOpensTheVisitPageForTheCustomerAndWritesTheCartBack()
        {
            Till.Ring(_session, "TEA", 1m);
            Till.Attach(_service, _client, "1002");
            string url = null;

            bool result;
            using (new Cashier().Then<URLForm>(f => { url = f.Url; f.Close(); }))
                result = Till.Press("RecordVisitHook", _session);

            Assert.False(result);
            Assert.Contains("/POS/RecordVisit?", url);
            Assert.Contains("CashierCode=1&", url);
            Assert.Equal("1002", _session.Transaction.Customer.AccountNumber);
        }

        [Fact]
        public void ApplyCouponPutsThePageCouponsDiscountOnTheEntries()
        {
            var book = Till.Ring(_session, "BOOK", 1m);

            bool result;
            using (new Cashier().Then<URLForm>(f =>
            {
                // The coupons page data is a JSON string holding one code.
                Till.Page(_service, _client.CurrentCartUid, "Coupons", "\"SAVE5\"");
                f.Close();
            }))
                result = Till.Press("ApplyCouponHook", _session);

            Assert.False(result);
            // The price stays 60 and the coupon's effect shows as a Discount of 5 on the entry.
            Assert.Equal(60m, book.Price);
            Assert.Equal(5m, book.Discount);
        }

        [Fact]
        public void LoyaltyTenderTogglesTheLoyaltyTenderOfTheSale()
        {
            Till.Ring(_session, "MUG", 1m);
            Till.Attach(_service, _client, "1001");

            Assert.True(Till.Press("LoyaltyTenderHook", _session));
            Assert.True(POSTransInfo.Current.LoyaltyTender);
            // A second press turns the tender off again; the hook returns true both times.
            Assert.True(Till.Press("LoyaltyTenderHook", _session));
            Assert.False(POSTransInfo.Current.LoyaltyTender);
        }

        [Fact]
        public void GiftCardTenderTogglesTheGiftCardTenderOfTheSale()
        {
            // No item or customer is needed to set the gift card tender.
            Assert.True(Till.Press("GiftCardTenderHook", _session));
            Assert.True(POSTransInfo.Current.GiftCardTender);
        }

        [Fact]
        public void GiftCardBalanceOpensTheBalancePage()
        {
            string url = null;

            bool result;
            using (new Cashier().Then<URLForm>(f => { url = f.Url; f.Close(); }))
                result = Till.Press("GiftCardBalanceHook", _session);

            // Closing the balance page returns true, as CreateOrder does, while closing the find,
            // details, visit, coupon and inventory pages returns false.
            Assert.True(result);
            Assert.Contains("/POS/GiftCardBalance?SessionKey=", url);
            Assert.Contains("CartUID=" + _client.CurrentCartUid, url);
        }

        [Fact]
        public void CheckInventoryOpensTheInventoryPageAndClosingReturnsFalse()
        {
            string url = null;

            bool result;
            using (new Cashier().Then<URLForm>(f => { url = f.Url; f.Close(); }))
                result = Till.Press("CheckInventoryHook", _session);

            Assert.False(result);
            Assert.Contains("/POS/CheckInventory?", url);
            Assert.Contains("IsManager=Yes", url);
        }

        [Fact]
        public void CreateOrderKeepsTheShipmentThePageSetUpAndWritesTheCartBack()
        {
            Till.Ring(_session, "MUG", 2m);
            Till.Attach(_service, _client, "1002");

            bool result;
            using (new Cashier().Then<URLForm>(f =>
            {
                // Posts a shipment with a recipient and a ship service to the current cart while
                // the page is open; the hook keeps it on the cart and returns true.
                Till.Page(_service, _client.CurrentCartUid, "Shipments", "{\"Recipient\":{\"FirstName\":\"Grace\",\"LastName\":\"Hopper\"},\"ShipServiceCode\":\"GROUND\"}");
                f.Close();
            }))
                result = Till.Press("CreateOrderHook", _session);

            Assert.True(result);
            Assert.Equal("1002", _session.Transaction.Customer.AccountNumber);
            var cart = AsyncHelper.RunSync(() => _client.LoyaltyService.CartResource.GetAsync(_client.CurrentCartUid));
            Assert.Equal("Hopper", cart.Cart.Shipments.Single().Recipient.LastName);
            Assert.Equal(8m, _session.Transaction.Entries[1].Price);
        }

        [Fact]
        public void SalesTransactionOptionsKeepsTheOptionsOfTheSale()
        {
            using (new Cashier().Then<SalesTransactionOptions>(f =>
            {
                // Controls are found by name and filled in as the cashier would before OK.
                FormDriver.Find<CheckBox>(f, "chkIsGift").Checked = true;
                Till.Type(f, "txtGiftComment", "Happy birthday");
                Till.Type(f, "txtComment", "Wrap it");
                Till.Click(f, "btnOK");
            }))
                Assert.True(Till.Press("SalesTransactionOptionsHook", _session));

            Assert.True(POSTransInfo.Current.IsGift);
            Assert.Equal("Happy birthday", POSTransInfo.Current.GiftComment);
            // The gift flag and gift comment land on POSTransInfo.Current, and the plain comment
            // lands on the transaction.
            Assert.Equal("Wrap it", _session.Transaction.Comment);
        }

        [Fact]
        public void CalculateDiscountsShowsTheDiscountsAndOkWritesThemIntoTheEntries()
        {
            var tea = Till.Ring(_session, "TEA", 2m);
            string shown = null;

            bool result;
            using (new Cashier().Then<DiscountForm>(f =>
            {
                // The discount text is read before OK closes the form.
                shown = FormDriver.Find<TextBox>(f, "tbDiscount").Text;
                Till.Click(f, "btnOK");
            }))
                result = Till.Press("CalculateDiscountsHook", _session);

            Assert.False(result);
            Assert.Contains("10% off tea", shown);
            // No customer is attached here, so only the tea discount of 1.00 a unit applies,
            // against 2 in the find-customer test where the member discount is added.
            Assert.Equal(1m, tea.Discount);
        }

        [Fact]
        public void TenderCalculatesApprovesAndLetsTheSaleThrough()
        {
            var tea = Till.Ring(_session, "TEA", 2m);

            bool result;
            // Tender shows the discount form on the way; OK lets the sale go on, so the hook
            // returns true.
            using (new Cashier().Then<DiscountForm>(f => Till.Click(f, "btnOK")))
                result = Till.Press("TenderHook", _session);

            Assert.True(result);
            Assert.Equal(1m, tea.Discount);
            // Two teas at 10, less 1.00 a unit, leaves 18 due.
            Assert.Equal(18m, _session.Transaction.TotalDue);
        }
    }
}
