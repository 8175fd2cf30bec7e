/*
 * Drives the RMS COM hooks end to end. Each test rings entries on a new RMS session, attaches
 * loyalty customers through the service's cart, then presses a hook by ProgId while a Cashier
 * answers the dialogs the hook opens, in the order they are listed. Results are read back from the
 * session's transaction, its tenders and POSTransInfo.Current. The constructor registers the
 * process's loyalty client and builds the store for each test, and Dispose clears the customer and
 * the sale details so no test sees another's state. The last test instead registers a separate
 * client and checks the button commands written to the RMS database.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using LorlaVel.POSConnector.Core;
using LorlaVel.POSConnector.RMS;
using LorlaVel.POSConnector.RMS.Dialogs;
using LorlaVel.POSConnector.RMS.RMSWrappers;
using LorlaVel.VSFramework.Entities;
using LorlaVel.VSFramework.Mapper;
using lorlaVel.Utilities;
using Xunit;

namespace LorlaVel.Tests.Rms
{
    /// <summary>
    /// The rules the hook jobs rest on: how a calculated cart lands in the RMS transaction, what
    /// the tender refuses, how gift card and loyalty tender amounts are taken, and a cart the
    /// loyalty service won't approve.
    /// </summary>
    [Collection(Till.Collection)]
    public class HookRuleTests : IDisposable
    {
        /// <summary>
        /// Disposed last in Dispose, after the client and the sale have been reset.
        /// </summary>
        readonly LorlaVel.Tests.Core.UiContext _ui = new LorlaVel.Tests.Core.UiContext();
        readonly LoyaltyServiceFixture _service;
        readonly ILoyaltyClient _client;
        readonly RmsPos.Store _store;
        readonly RmsPos.Session _session;

        public HookRuleTests(LoyaltyServiceFixture service, DatabaseFixture database)
        {
            _service = service;
            // Till.Client saves the connection settings, registers the shared client and starts a
            // new cart, so every test begins with no customer.
            _client = Till.Client(service);
            _store = Till.Store();
            // A new session per test over the store; the entries rung on it form the transaction
            // the hooks read and write.
            _session = new RmsPos.Session(_store);
        }

        public void Dispose()
        {
            // The client's customer and POSTransInfo.Current are process-wide, so they are cleared
            // here or they would carry into the next test.
            Till.Reset(_client);
            _ui.Dispose();
        }

        void OnTransaction(string accountNumber)
        {
            // Sets the customer on the RMS transaction as well as on the client: Attach puts the
            // account on the service's cart and the client, and CustomerMapping then writes it
            // through a POSSession over the RMS session.
            var customer = Till.Attach(_service, _client, accountNumber);
            CustomerMapping.SetCustomerToTransaction(new POSSession(_session), _client, customer);
        }

        [Fact]
        public void CalculatedCartGivesEachEntryTheSalePriceDiscountAndReasonAndTheCustomerToTheTransaction()
        {
            var tea = Till.Ring(_session, "TEA", 2m);
            var mug = Till.Ring(_session, "MUG", 1m);
            // The customer is set only on the client and cart; the assertion on the transaction
            // customer below shows the hook copies it over.
            Till.Attach(_service, _client, "1001");

            // The hook's discount dialog is confirmed with OK so the cart is written to the
            // entries.
            using (new Cashier().Then<DiscountForm>(f => Till.Click(f, "btnOK")))
                Assert.False(Till.Press("CalculateDiscountsHook", _session));

            // The mug's sale price is 8.00; tea is 10% off (1.00 a unit). The $2 member discount is
            // shared by value over 26.00: 8/26 of it on the mug, 18/26 on the two teas.
            Assert.Equal(8m, mug.Price);
            // The single mug takes 2 × 8/26 ≈ 0.615 of the member discount, which rounds to 0.62.
            Assert.Equal(0.62m, decimal.Round(mug.Discount, 2));
            // Only the tea's discount carries a reason code; the mug's share of the member
            // discount leaves it null.
            Assert.Null(mug.DiscountReasonCode);
            Assert.Equal(10m, tea.Price);
            // Discount is per unit: the teas' share is 2 × 18/26 ≈ 1.385, about 0.69 a unit, and
            // added to the 1.00 tea discount it gives 1.69.
            Assert.Equal(1.69m, decimal.Round(tea.Discount, 2));
            Assert.Equal("TEA10", tea.DiscountReasonCode.Code);
            Assert.Equal("1001", _session.Transaction.Customer.AccountNumber);
        }

        [Fact]
        public void TenderIsRefusedWhenTheTransactionCustomerIsAnotherLoyaltyCustomer()
        {
            Till.Ring(_session, "MUG", 1m);
            // The transaction gets 1002, then the client's customer is switched to 1001, so the
            // two disagree when the tender runs.
            OnTransaction("1002");
            Till.Attach(_service, _client, "1001");
            string message = null;

            bool result;
            // The refusal arrives as a message box; its text is captured before the box is
            // dismissed.
            using (new Cashier().Then("MessageBoxForm", m =>
            {
                message = Till.Text(m);
                Till.Answer(m, "OK");
            }))
                result = Till.Press("TenderHook", _session);

            Assert.False(result);
            Assert.Contains("different than the selected lorlaVel customer", message);
        }

        [Fact]
        public void GiftCardTenderTakesCardsUpToWhatIsDueAndPutsTheSumOnTheGiftCardTender()
        {
            Till.Ring(_session, "BOOK", 1m);
            // Turns on the gift card path of the tender hook.
            POSTransInfo.Current.GiftCardTender = true;
            var refused = false;

            bool result;
            using (new Cashier()
                .Then<GiftForm>(f =>
                {
                    Till.Type(f, "txtCardNumber", "6000000000000001");
                    // 70 is more than the 60.00 due for the book, so OK raises a message box;
                    // ClickLater clicks after this step ends, letting the next step answer that
                    // box.
                    Till.Type(f, "txtAmount", "70");
                    Till.ClickLater(f, "btnOK");
                })
                .Then("MessageBoxForm", m => { refused = true; Till.Answer(m, "OK"); })
                .Then<GiftForm>(f =>
                {
                    // 35 with More cards checked pays part of the amount and reopens the form for
                    // another card.
                    Till.Type(f, "txtAmount", "35");
                    FormDriver.Find<CheckBox>(f, "chkMoreCards").Checked = true;
                    Till.Click(f, "btnOK");
                })
                .Then<GiftForm>(f =>
                {
                    // The reopened form offers what is left: 60 − 35 = 25.00.
                    Assert.Equal("25.00", FormDriver.Find<TextBox>(f, "txtAmount").Text);
                    Till.Type(f, "txtCardNumber", "6000000000000002");
                    Till.Click(f, "btnOK");
                }))
                result = Till.Press("TenderHook", _session);

            Assert.True(result);
            Assert.True(refused);
            // Both cards end in a single Gift Card tender for 35 + 25 = 60, keyed to the last card
            // entered and not displayed, while each card's charge stays separate in
            // GiftCardTransactionList.
            var gift = _session.Transaction.Tenders.Single(t => t.Descriptor.Description == "Gift Card");
            Assert.Equal(60m, gift.AmountIn);
            Assert.Equal("6000000000000002", gift.AccountNumber);
            Assert.False(gift.Display);
            Assert.Equal(new[] { 35m, 25m }, POSTransInfo.Current.GiftCardTransactionList.Select(t => t.Amount));
            Assert.All(POSTransInfo.Current.GiftCardTransactionList, t => Assert.Equal(TenderActions.Charge, t.Action));
        }

        [Theory]
        [InlineData("GIFTCARDINC")]
        // A device whose top-up code is no longer than its activation code.
        [InlineData("GCTOPUP")]
        public void TenderActivatesTheGiftCardSoldOnTheSaleForItsPrice(string incrementLookupCode)
        {
            // The profile's top-up code; the next test's registration reads the profile again.
            _client.DeviceSettings.GetType().GetProperty(nameof(IDeviceSettings.GiftCardIncrementLookupCode)).SetValue(_client.DeviceSettings, incrementLookupCode);
            // The gift card item the device profile names, as the RMS database holds it.
            var item = (RMSProduct)DBEntityMapper.GetMapper<RMSProduct>().LoadByBusinessKey(_client.DeviceSettings.GiftCardActivateLookupCode);
            // Added to the store under its database ID, so ringing its lookup code finds the gift
            // card item.
            _store.Items.Add(new RmsPos.Item { Id = item.LocalId, ItemLookupCode = item.ItemLookupCode, Description = item.Description, Price = item.Price });
            var giftCard = Till.Ring(_session, item.ItemLookupCode, 1m);

            bool result;
            using (var driver = new Cashier().Then<GiftForm>(f =>
            {
                Till.Type(f, "txtCardNumber", "6000000000000009");
                Till.Click(f, "btnOK");
            }))
            {
                result = Till.Press("TenderHook", _session);
                // Checked inside the using, so the test fails if the hook finishes without the
                // gift form having been shown and answered.
                Assert.True(driver.Done);
            }

            Assert.True(result);
            var activation = POSTransInfo.Current.GiftCardTransactionList.Single();
            Assert.Equal(TenderActions.Activate, activation.Action);
            // The activation amount is the rung card's price; no amount is typed on the form.
            Assert.Equal(giftCard.Price, activation.Amount);
        }

        [Fact]
        public void LoyaltyTenderOffersAtMostTheCustomersBalanceAndPutsTheAmountOnTheLoyaltyTender()
        {
            Till.Ring(_session, "BOOK", 1m);
            OnTransaction("1001");
            // Turns on the loyalty path of the tender hook.
            POSTransInfo.Current.LoyaltyTender = true;
            string offered = null;

            bool result;
            // The discount dialog comes first; then the gift form, reused for the loyalty amount,
            // offers the customer's balance.
            using (new Cashier()
                .Then<DiscountForm>(f => Till.Click(f, "btnOK"))
                .Then<GiftForm>(f =>
                {
                    offered = FormDriver.Find<TextBox>(f, "txtAmount").Text;
                    // 25 is above the 20.00 offered, so OK brings up a message box, answered in
                    // the next step, and the form comes back for 15.
                    Till.Type(f, "txtAmount", "25");
                    Till.ClickLater(f, "btnOK");
                })
                .Then("MessageBoxForm", m => Till.Answer(m, "OK"))
                .Then<GiftForm>(f =>
                {
                    Till.Type(f, "txtAmount", "15");
                    Till.Click(f, "btnOK");
                }))
                result = Till.Press("TenderHook", _session);

            Assert.True(result);
            // Ada has $20 of loyalty currency, less than the $58 due.
            Assert.Equal("20.00", offered);
            var loyalty = _session.Transaction.Tenders.Single(t => t.Descriptor.Description == "Loyalty Program");
            // The 15 lands both on the Loyalty Program tender and in
            // POSTransInfo.Current.LoyaltyTenderAmount.
            Assert.Equal(15m, loyalty.AmountIn);
            Assert.Equal(15m, POSTransInfo.Current.LoyaltyTenderAmount);
        }

        [Fact]
        public void TenderStopsWhenTheServiceRefusesTheCartAndTheCashierDoesNotGoOn()
        {
            Till.Ring(_session, "BOOK", 1m);
            OnTransaction("1002");
            // Grace has 100 points; the coupon in the session's coupon variable costs 500.
            _session[_client.DeviceSettings.CouponCodeSessionVariable] = "POINTS10";
            var alerts = new List<string>();
            string loyalty = null;

            bool result;
            // The first message box is answered Yes, the discount dialog shows the points the
            // coupon would use, and the alert about the shortfall is answered No.
            using (new Cashier()
                .Then("MessageBoxForm", m => Till.Answer(m, "Yes"))
                .Then<DiscountForm>(f =>
                {
                    loyalty = FormDriver.Find<TextBox>(f, "tbLoyalty").Text;
                    Till.Click(f, "btnOK");
                })
                .Then("MessageBoxForm", m => { alerts.Add(Till.Text(m)); Till.Answer(m, "No"); }))
                result = Till.Press("TenderHook", _session);

            // Answering No to the points alert makes Process return false, so no tender is taken.
            Assert.False(result);
            Assert.Contains("Will use 500 Points", loyalty);
            Assert.Contains("the discounts need 500", alerts.Single());
        }

        [Fact]
        public void ACouponAppliedOnTheDiscountsCalculatesTheCartAgainBeforeItIsWritten()
        {
            var book = Till.Ring(_session, "BOOK", 1m);
            string before = null, after = null;

            using (new Cashier()
                .Then<DiscountForm>(f =>
                {
                    before = FormDriver.Find<TextBox>(f, "tbDiscount").Text;
                    // ClickLater, because Apply Coupon opens its own dialog while this step is
                    // still running.
                    Till.ClickLater(f, "btnApplyCoupon");
                })
                .Then<ApplyCoupons>(f =>
                {
                    Till.Type(f, "txtCouponCode", "SAVE5");
                    Till.Click(f, "btnApply");
                })
                .Then<DiscountForm>(f =>
                {
                    // The discount form shown again after the coupon holds the recalculated cart.
                    after = FormDriver.Find<TextBox>(f, "tbDiscount").Text;
                    Till.Click(f, "btnOK");
                }))
                Assert.False(Till.Press("CalculateDiscountsHook", _session));

            Assert.DoesNotContain("$5 off $50", before);
            Assert.Contains("$5 off $50", after);
            // The book's 60 passes the $50 threshold, so the $5 coupon lands on its entry.
            Assert.Equal(5m, book.Discount);
        }

        [Fact]
        public void RegistrationWritesTheButtonsTheDeviceProfileAsksForEachWithItsHandler()
        {
            // A new client instead of the shared one, with ConfigureButtons subscribed before
            // RegisterAsync so that registration writes the buttons.
            var client = new LoyaltyClient(ConnectorSettings.Current);
            client.SubscribeToRegisterNotifications(LorlaVel.POSConnector.POSButtonConfig.ConfigureButtons);

            AsyncHelper.RunSync(() => client.RegisterAsync());

            // Commands are compared without the ProgId prefix and in the order the mapper returns
            // them.
            var commands = DBEntityMapper.GetMapper<RMSButton>().GetAll<RMSButton>().Select(b => b.Command.Replace("LorlaVel.RMSComHooks.", "")).ToList();
            // The seeded profile: the snippet capabilities, card and loyalty tender, calculate cart,
            // transaction options, and Configure, which the profile leaves unset.
            Assert.Equal(new[] { "FindCustomerHook", "CustomerDetailsHook", "ClearCustomerHook", "QuickSignupHook", "QuickEditHook", "RecordVisitHook",
                "ApplyCouponHook", "CalculateDiscountsHook", "LoyaltyTenderHook", "GiftCardTenderHook", "GiftCardBalanceHook", "CreateOrderHook",
                "SalesTransactionOptionsHook", "ConfigureHook" }, commands);
        }
    }
}
