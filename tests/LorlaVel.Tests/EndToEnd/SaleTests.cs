using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using LorlaVel.POSConnector.Core;
using LorlaVel.POSConnector.RMS;
using LorlaVel.Tests.Rms;
using Xunit;

namespace LorlaVel.Tests.EndToEnd
{
    /// <summary>
    /// The program from its start, as a person runs it: the hooks installed with HookInstall, the RMS
    /// stand-in driven by its typed commands on the RMS database stand-in, the device configured
    /// against the loyalty stand-in on the configuration screen, then a sale with a loyalty customer.
    /// </summary>
    [Collection(Till.Collection)]
    public class SaleTests : IDisposable
    {
        readonly DatabaseFixture _database;
        readonly LoyaltyServiceFixture _service;
        readonly StringWriter _output = new StringWriter();
        readonly RmsPos.Pos _pos;
        readonly TopFormDriver _dialogs = new TopFormDriver();

        readonly Xunit.Abstractions.ITestOutputHelper _log;

        public SaleTests(DatabaseFixture database, LoyaltyServiceFixture service, Xunit.Abstractions.ITestOutputHelper log)
        {
            _log = log;
            _database = database;
            _service = service;
            TestEnvironment.Init();
            _pos = new RmsPos.Pos(new RmsPos.Database(database.ConnectionString), _output);
        }

        /// <summary>What the POS printed and the dialogs closed for nobody, shown when the test fails.</summary>
        public void Dispose()
        {
            _dialogs.Dispose();
            _log.WriteLine(_output.ToString());
            _log.WriteLine("Dialogs: " + _dialogs.Seen + "; closed unexpected: " + string.Join(" | ", _dialogs.Unexpected));
        }

        /// <summary>Types a command into the RMS stand-in and returns what it printed.</summary>
        string Type(string command)
        {
            var before = _output.ToString().Length;
            _pos.Execute(command);
            return _output.ToString().Substring(before);
        }

        /// <summary>The number the POS lists the button of the ProgId under.</summary>
        string Button(string hook) =>
            Type("buttons").Split('\n').First(l => l.Contains("LorlaVel.RMSComHooks." + hook)).Split('.')[0];

        static void Tab(Form form, string page)
        {
            var tabs = FormDriver.Find<TabControl>(form, "configTabControl");
            tabs.SelectedTab = FormDriver.Find<TabPage>(form, page);
        }

        static void Answer(Form box) => Till.Answer(box, box.Controls.OfType<Button>().Any(b => b.Text.Replace("&", "") == "Yes") ? "Yes" : "OK");

        [Fact]
        public void ASaleWithALoyaltyCustomerRunsFromTheInstallToTheReceipt()
        {
            using var ui = new Core.UiContext();
            TestEnvironment.Run(Assembly.Load("HookInstall"), "SET");
            // The administrator's status page: RMS redraws it as the sale changes.
            using (var display = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(@"SOFTWARE\Microsoft\Retail Management System\Store Operations\POSUser\Display"))
                display.SetValue("TransactionWebStatusFilename", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Images", "status.htm"));

            Assert.Contains("InitializeTransaction: LorlaVel.RMSComHooks.InitializeTransactionHook.Process -> True", Type("start"));
            Assert.True(_pos.Started);

            // The configuration screen: the stand-in's address saved, then the device locked on it.
            var locked = ConnectorSettings.Current.AccessKey != "";
            _dialogs.Then("ConfigurationForm", f =>
            {
                Tab(f, "customUrlPage");
                Till.Type(f, "domainUrlText", _service.BaseUrl);
                Till.Click(f, "saveUrlButton");
            }).Then("MessageBoxForm", Answer).Then("ConfigurationForm", f =>
            {
                Tab(f, "devicePage");
                Till.Type(f, "domainText", LoyaltyServiceFixture.LoginDomain);
                Till.Type(f, "keyText", LoyaltyServiceFixture.DeviceKey);
                Till.Click(f, "lockDeviceButton");
            });
            if (locked) _dialogs.Then("MessageBoxForm", Answer);
            _dialogs.Then("MessageBoxForm", Answer).Then("ConfigurationForm", f => f.Close());
            Type("button " + Button("ConfigureHook"));
            Assert.True(_dialogs.Done, _dialogs.Seen);
            Assert.True(CompositeRoot.Client.EnabledAndOnline);
            // Registering put the buttons of the device's profile in the RMS database.
            Assert.Contains("Find Customer: LorlaVel.RMSComHooks.FindCustomerHook", Type("buttons"));

            Type("new");
            Type("customer 1002");
            Type("item TEA 2");
            _dialogs.Then("DiscountForm", f => Till.Click(f, "btnOK"));
            Assert.Contains("Tender: LorlaVel.RMSComHooks.TenderHook.Process -> True", Type("tender"));
            Assert.Equal("1002", CompositeRoot.Client.CurrentCustomer?.Code);

            Type("pay Cash " + _pos.Session.Transaction.TotalDue.ToString(System.Globalization.CultureInfo.InvariantCulture));
            Assert.Contains("saved", Type("tenderend"));
            var number = _pos.Session.Transaction.TransactionNumber;
            var receipt = Type("receipt");

            Assert.Contains("PrintReceipt: LorlaVel.RMSComHooks.PrintReceiptHook.Process -> True", receipt);
            // The cart committed: the customer's points and reward dollars and the receipt message.
            Assert.Matches(@"Variables: .*\d+ Points", receipt);
            Assert.Contains("Points earned: ", receipt);
            // The sale's line is linked to its loyalty cart line in the RMS database.
            using (var connection = new Npgsql.NpgsqlConnection(_database.ConnectionString))
            using (var command = new Npgsql.NpgsqlCommand("SELECT linenumber FROM transactionentry WHERE transactionnumber = @number", connection))
            {
                command.Parameters.AddWithValue("number", number);
                connection.Open();
                Assert.Equal(1, Convert.ToInt32(command.ExecuteScalar()));
            }

            // The next sale for the same customer gets a cart of its own; paid by card and cash,
            // the change is given in cash and the card keeps what was entered on it.
            Type("customer 1002");
            Type("item MUG");
            _dialogs.Then("DiscountForm", f => Till.Click(f, "btnOK"));
            Assert.Contains("Tender: LorlaVel.RMSComHooks.TenderHook.Process -> True", Type("tender"));
            var card = _pos.Session.Transaction.TotalDue - 5m;
            Type("pay 4 " + card.ToString(System.Globalization.CultureInfo.InvariantCulture));
            Type("pay Cash 20");
            Assert.Contains("Cash 20.00 out 15.00", Type("tenderend"));
            number = _pos.Session.Transaction.TransactionNumber;
            Assert.Matches(@"Variables: .*\d+ Points", Type("receipt"));
            using (var connection = new Npgsql.NpgsqlConnection(_database.ConnectionString))
            using (var command = new Npgsql.NpgsqlCommand("SELECT amount FROM tenderentry WHERE transactionnumber = @number AND tenderid = 4", connection))
            {
                command.Parameters.AddWithValue("number", number);
                connection.Open();
                Assert.Equal(card, Convert.ToDecimal(command.ExecuteScalar()));
            }
            Assert.Empty(_dialogs.Unexpected);
        }
    }

    /// <summary>
    /// Acts on the dialog on top, one step each time another one comes up (a message box over the
    /// configuration screen, then the screen again), as the person at the register does. A dialog
    /// left on top for half a minute with no step for it is closed and named in Unexpected.
    /// </summary>
    sealed class TopFormDriver : IDisposable
    {
        readonly Queue<KeyValuePair<string, Action<Form>>> _steps = new Queue<KeyValuePair<string, Action<Form>>>();
        readonly List<Form> _shown = new List<Form>();
        readonly Timer _timer = new Timer { Interval = 100 };
        Form _last;
        string _lastText;
        DateTime _since = DateTime.Now;
        public string Seen = "";
        public readonly List<string> Unexpected = new List<string>();

        public TopFormDriver()
        {
            _timer.Tick += (s, e) => Step();
            _timer.Start();
        }

        /// <summary>Acts on the next dialog on top whose type has this name.</summary>
        public TopFormDriver Then(string dialog, Action<Form> step)
        {
            _steps.Enqueue(new KeyValuePair<string, Action<Form>>(dialog, step));
            return this;
        }

        public bool Done => _steps.Count == 0;

        void Step()
        {
            _shown.RemoveAll(f => f.IsDisposed || !f.Visible);
            _shown.AddRange(Application.OpenForms.Cast<Form>().Where(f => f.Visible && !_shown.Contains(f)));
            var top = _shown.LastOrDefault();
            if (top == null) return;
            if (top == _last && Till.Text(top) == _lastText)
            {
                if (DateTime.Now - _since > TimeSpan.FromSeconds(30))
                {
                    Unexpected.Add(top.GetType().Name + " " + Till.Text(top));
                    _since = DateTime.Now;
                    top.Close();
                }
                return;
            }
            _last = top;
            _lastText = Till.Text(top);
            _since = DateTime.Now;
            if (_steps.Count == 0 || _steps.Peek().Key != top.GetType().Name) return;
            Seen = (Seen + " " + top.GetType().Name).Trim();
            // Posted, not run in the tick: a step that opens a message box must not hold up the timer.
            var step = _steps.Dequeue().Value;
            top.BeginInvoke((Action)(() => step(top)));
        }

        public void Dispose() => _timer.Dispose();
    }
}
