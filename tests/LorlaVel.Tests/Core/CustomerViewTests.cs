/*
 * Checks that the customer view, built on a client registered with the shared loyalty service
 * fixture, loads customer 1001's details and lists, and that actions started from its toolbar
 * reach the service. Each test installs a UiContext so the view's awaits resume on the test
 * thread. It then registers the client on a pool thread and queues FormDriver steps for the dialog
 * the view will open, and only then shows the view. FormDriver.Pump keeps the message loop running
 * until a grid or list fills, and Cell reads values by column header, so the checks don't depend
 * on column order.
 */
using System;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using LorlaVel.POSConnector.Core;
using LorlaVel.VSFramework.OrderProcessing;
using Xunit;

namespace LorlaVel.Tests.Core
{
    /// <summary>
    /// Job 6: the customer view shows a customer from the legacy service of the stand-in, and a
    /// note added there reaches the service.
    /// </summary>
    [Collection(LoyaltyServiceFixture.Collection)]
    public class CustomerViewTests
    {
        /// <summary>
        /// Supplies the Port and the settings that each test's client is built from.
        /// </summary>
        readonly LoyaltyServiceFixture _service;

        public CustomerViewTests(LoyaltyServiceFixture service)
        {
            _service = service;
        }

        /// <summary>The first row's cell under the column a person reads by its header.</summary>
        static object Cell(DataGridView grid, string header) =>
            grid.Rows[0].Cells[grid.Columns.Cast<DataGridViewColumn>().Single(c => c.HeaderText == header).Index].Value;

        [Fact]
        public void SignsTheCustomerUpForAClubThroughTheWizard()
        {
            // Installed before any form or client exists, so every await in the view and the
            // wizard resumes on this thread's message loop.
            using var ui = new UiContext();
            var settings = CoreSettings.Locked(_service);
            // The club wizard reaches order processing through the older service's URL.
            settings.UseDefaultUrl = false;
            settings.CustomUrl = "http://127.0.0.1:" + (_service.Port + 1);
            var client = new LoyaltyClient(settings);
            // Task.Run starts the registration without a synchronization context, so its awaits
            // don't post to the test thread that Wait is blocking.
            Task.Run(() => client.RegisterAsync()).Wait();
            // Stays false if the wizard never shows, so the later assert fails.
            bool listShown = false;

            // The step runs only once a ClubSignupWizard is visible; both the view and the driver
            // are disposed at the end of the block.
            using (var view = new CustomerView(client) { AccountNumber = "1001", CashierCode = "1" })
            using (var driver = new FormDriver().Then<LorlaVel.POSConnector.ClubSignupWizard>(f =>
                   {
                       // The club list fits on the page the wizard shows, and Gold Club is chosen.
                       var list = FormDriver.Find<ListBox>(f, "lbClubList");
                       // The list counts as shown only if its bottom edge lies within its parent's
                       // height and Gold Club is already selected. With no selection, ?. yields
                       // null and the test fails without an exception.
                       listShown = list.Parent.Height >= list.Bottom && list.SelectedItem?.ToString() == "Gold Club";
                       // The Next button is found by its caption, including the & mnemonic, among
                       // the buttons of panels directly inside the signupWizard control.
                       var next = f.Controls.Find("signupWizard", false)[0].Controls.OfType<Panel>()
                           .SelectMany(p => p.Controls.OfType<Button>()).Single(b => b.Text == "&Next >");
                       // Clicks Next every 100 ms whenever it is enabled, so the wizard moves
                       // through each page as that page allows.
                       var timer = new System.Windows.Forms.Timer { Interval = 100 };
                       timer.Tick += (s, e) =>
                       {
                           // IsDisposed is checked first so a closed wizard is never touched; the
                           // timer then disposes itself, and no more clicks happen.
                           if (f.IsDisposed || !f.Visible) { timer.Dispose(); return; }
                           if (next.Enabled) next.PerformClick();
                       };
                       timer.Start();
                   }))
            {
                // Show is not modal, so the test keeps running and drives the view through Pump.
                view.Show();
                var clubs = FormDriver.Find<DataGridView>(view, "clubsList");
                // The coupon grid filling marks the end of the view's loading, so the toolbar is
                // used only on a loaded view.
                FormDriver.Pump(() => FormDriver.Find<DataGridView>(view, "couponGrid").Rows.Count > 0);
                ((ToolStrip)FormDriver.Find<Control>(view, "tsMenu")).Items["clubsButton"].PerformClick();
                // The driver's queued step acts on the wizard once it becomes visible.
                FormDriver.Find<Button>(view, "clubSignupButton").PerformClick();
                // A new row in the clubs grid shows that the signup went through and the view
                // reloaded its clubs.
                FormDriver.Pump(() => clubs.Rows.Count > 0);

                // Done means the queued step was taken, so the wizard did appear.
                Assert.True(driver.Done);
                Assert.True(listShown);
                Assert.Equal("Gold Club", Cell(clubs, "Club"));
            }
        }

        /// <summary>
        /// Reads customer 1001 on the view, adds a note through the EditNote dialog, and confirms
        /// the service stored it.
        /// </summary>
        [Fact]
        public void ShowsTheCustomerAndAddsANote()
        {
            using var ui = new UiContext();
            var client = new LoyaltyClient(CoreSettings.Locked(_service));
            Task.Run(() => client.RegisterAsync()).Wait();
            // The 32 hex digits of the "N" format make the note unique per run, so later checks
            // can't match a note left by an earlier run on the same customer.
            var note = "Called about the tasting " + Guid.NewGuid().ToString("N");

            using (var view = new CustomerView(client) { AccountNumber = "1001", CashierCode = "1" })
            using (var driver = new FormDriver().Then<EditNote>(f =>
                   {
                       // The step fills both fields before clicking OK, so the dialog closes with
                       // a complete note.
                       FormDriver.Find<TextBox>(f, "titleText").Text = "Phone";
                       FormDriver.Find<TextBox>(f, "messageText").Text = note;
                       f.OkButton.PerformClick();
                   }))
            {
                view.Show();
                // The coupons are the last of the customer's lists to load.
                var coupons = FormDriver.Find<DataGridView>(view, "couponGrid");
                // Waiting here makes sure every list has loaded before any assertion reads it.
                FormDriver.Pump(() => coupons.Rows.Count > 0);

                // These values must match the fixture's record for account 1001.
                Assert.Equal("1001", FormDriver.Find<Label>(view, "accountNumberValueLabel").Text);
                Assert.Equal("ada@example.com", FormDriver.Find<Label>(view, "emailAddressValueLabel").Text);
                Assert.Equal("12 Main St", FormDriver.Find<Label>(view, "address1ValueLabel").Text);
                Assert.Equal("SAVE10", Cell(coupons, "Code"));
                // The program balance as the Loyalty page shows it under its headers.
                var balances = FormDriver.Find<DataGridView>(view, "programBalanceGrid");
                Assert.Equal("WINE12", Cell(balances, "Code"));
                Assert.Equal("Buy 12 get 1", Cell(balances, "Name"));

                var notes = FormDriver.Find<ListBox>(view, "notesListBox");
                ((ToolStrip)FormDriver.Find<Control>(view, "tsMenu")).Items["notesButton"].PerformClick();
                FormDriver.Find<Button>(view, "addNoteButton").PerformClick();
                // Waits until the list holds at least two entries; the new note is expected at the
                // top, ahead of the ones already there.
                FormDriver.Pump(() => notes.Items.Count > 1);
                Assert.True(driver.Done);
                Assert.Equal(note, ((CustomerNote)notes.Items[0]).Message);
            }

            // Reloads the customer straight from the legacy service with notes included, bypassing
            // the view. Task.Run keeps the awaits off the UiContext that is still installed.
            var saved = Task.Run(() => client.LegacyService.LoadCustomerByAccountNumberAsync("1001", Customer.Entities.CustomerNote, CancellationToken.None)).Result;
            // Title and message are matched together, so the note has to carry both fields as they
            // were typed.
            Assert.Contains(saved.Notes, n => n.Message == note && n.Title == "Phone");
        }
    }
}
