// Stand-in for RMS Store Operations POS itself (the host's part only): it reads the hook entries from
// the registry and the custom buttons from the database, creates each hook or button object by its
// ProgId (VB's CreateObject) and calls Process(session) at the moments RMS does, then prints what the
// hooks changed. A person drives it with typed commands (see Help).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Microsoft.Win32;

namespace RmsPos
{
    /// <summary>
    /// Drives a sale from typed commands. Help, hooks, buttons and status work at any time; other
    /// commands only work after start, which reads the registry's hook entries and needs every
    /// StartPOS hook to return true. Call runs each hook entry of a type in subkey-name order and
    /// keeps calling even after one says no. CallObject creates the object by ProgId, invokes
    /// Process with the session, and treats an exception as false. Tenderend refuses while anything
    /// is due, then runs the TenderEnd hooks, books change as AmountOut on the CASH tender and
    /// saves. Receipt runs the PrintReceipt hooks and starts a new transaction.
    /// </summary>
    public class Pos
    {
        public const string HooksKey = @"Software\Microsoft\Retail Management System\Store Operations\Hooks";

        // Hook types RMS calls (as HookAdmin registers them).
        public const int PrintReceipt = 1, TenderHook = 2, InitializeTransaction = 6, StartPOS = 7, TenderEnd = 15;

        public const string Help =
@"start                        start POS: Start POS hooks, then a new transaction
new                          new transaction: InitializeTransaction hooks
item <lookup code> [qty] [price]   ring up an item
customer <account number|ID> attach an RMS customer ('customer -' takes it off)
buttons                      list the custom POS buttons
button <number|caption>      press a custom button
tender                       open the tender screen: Tender hooks
pay <tender> <amount>        enter an amount on a tender (description or ID)
tenderend                    finish tendering: TenderEnd hooks, the transaction is saved
receipt                      print the receipt: PrintReceipt hooks, then a new transaction
status                       show the status panel (the page set in POSUser\Display)
hooks                        list the hook entries
show                         print the transaction
quit";

        readonly TextWriter _out;
        List<HookEntry> _hooks = new List<HookEntry>();

        public Pos(Store store, TextWriter output)
        {
            Store = store;
            _out = output;
            Session = new Session(store);
            // RMS is a windowed program: its thread has Windows Forms' context before any hook runs,
            // so the awaits of the hooks' dialogs come back on it.
            SynchronizationContext.SetSynchronizationContext(new WindowsFormsSynchronizationContext());
            // An RMS install creates the Hooks key; HookInstall writes the entries into it.
            Registry.LocalMachine.CreateSubKey(HooksKey).Close();
        }

        public Store Store { get; }
        public Session Session { get; }
        public bool Started { get; private set; }

        /// <summary>Runs typed commands until "quit" or the end of input.</summary>
        public void Run(TextReader input)
        {
            _out.WriteLine("RMS POS stand-in. Type help for the commands.");
            string line;
            while ((line = input.ReadLine()) != null)
            {
                if (line.Trim().Equals("quit", StringComparison.OrdinalIgnoreCase)) break;
                Execute(line);
            }
        }

        /// <summary>
        /// Carries out one typed command, redraws the status panel and prints the state after it;
        /// then lets Windows Forms handle what is pending, as RMS's message loop does.
        /// </summary>
        public void Execute(string line)
        {
            var words = line.Trim().Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
            if (words.Length == 0) return;
            var command = words[0].ToLowerInvariant();
            var rest = line.Trim().Substring(words[0].Length).Trim();
            _out.WriteLine("> " + line.Trim());
            try
            {
                if (command == "help") { _out.WriteLine(Help); return; }
                if (command == "hooks") { ListHooks(); return; }
                if (command == "buttons") { ListButtons(); return; }
                if (command == "status") { ShowStatus(true); return; }
                if (command == "start") Start();
                else if (!Started) { _out.WriteLine("POS is not started: type start."); return; }
                else if (command == "new") NewTransaction();
                else if (command == "item") AddItem(words);
                else if (command == "customer") SetCustomer(rest);
                else if (command == "button") PressButton(rest);
                else if (command == "tender") Call(TenderHook, "Tender");
                else if (command == "pay") Pay(words);
                else if (command == "tenderend") EndTender();
                else if (command == "receipt") Receipt();
                else if (command != "show") { _out.WriteLine("Unknown command. Type help."); return; }
                // The tender screen covers the status panel: it is redrawn when the sale on the main screen changes.
                if (command != "tender" && command != "pay" && command != "tenderend") ShowStatus(false);
            }
            catch (Exception ex)
            {
                _out.WriteLine("Error: " + ex.Message);
            }
            finally
            {
                Application.DoEvents();
            }
            Print();
        }

        void Start()
        {
            _hooks = ReadHooks();
            _out.WriteLine(_hooks.Count + " hook entries read.");
            if (!Call(StartPOS, "Start POS"))
            {
                _out.WriteLine("A hook stopped RMS from starting.");
                return;
            }
            Started = true;
            _out.WriteLine("POS started, cashier " + Session.Cashier.Number + " " + Session.Cashier.Name + ".");
            NewTransaction();
        }

        void NewTransaction()
        {
            Session.InitializeTransaction();
            Call(InitializeTransaction, "InitializeTransaction");
        }

        void AddItem(string[] words)
        {
            var qty = words.Length > 2 ? decimal.Parse(words[2], CultureInfo.InvariantCulture) : 1m;
            var price = words.Length > 3 ? decimal.Parse(words[3], CultureInfo.InvariantCulture) : 0m;
            if (Session.Transaction.Entries.Add(0, words[1], qty, 0m, true, price, "", "", false) == null)
                _out.WriteLine("Item not found: " + words[1]);
        }

        void SetCustomer(string accountOrId)
        {
            if (accountOrId == "-") { Session.Transaction.ClearCustomer(); return; }
            var customer = Store.FindCustomer(accountOrId);
            if (customer == null) _out.WriteLine("Customer not found: " + accountOrId);
            else Session.Transaction.SetCustomer(customer.ID);
        }

        void ListButtons()
        {
            var buttons = Store.LoadButtons();
            for (var i = 0; i < buttons.Count; i++)
                _out.WriteLine($"{i + 1}. {buttons[i].Caption}: {buttons[i].Command}");
            if (buttons.Count == 0) _out.WriteLine("No custom buttons.");
        }

        void PressButton(string which)
        {
            var buttons = Store.LoadButtons();
            var button = int.TryParse(which, out var n) && n >= 1 && n <= buttons.Count ? buttons[n - 1]
                : buttons.FirstOrDefault(b => string.Equals(b.Caption, which, StringComparison.OrdinalIgnoreCase));
            if (button == null) { _out.WriteLine("No such button: " + which); return; }
            if (button.Command.Contains("://"))
            {
                _out.WriteLine("Opens " + button.Command + " in the browser.");
                return;
            }
            CallObject(button.Command, button.Caption);
        }

        void Pay(string[] words)
        {
            var tender = Session.Transaction.Tenders.FirstOrDefault(t =>
                string.Equals(t.Descriptor.Description, words[1], StringComparison.OrdinalIgnoreCase) || t.Descriptor.TenderID.ToString() == words[1]);
            if (tender == null) { _out.WriteLine("No such tender: " + words[1]); return; }
            tender.AmountIn += decimal.Parse(words[2], CultureInfo.InvariantCulture);
        }

        void EndTender()
        {
            var transaction = Session.Transaction;
            if (transaction.TotalDue > 0)
            {
                _out.WriteLine("Still due: " + Money(transaction.TotalDue) + ". Enter tenders with pay.");
                return;
            }
            Call(TenderEnd, "TenderEnd");
            // Change is given in cash.
            var change = -transaction.TotalDue;
            if (change > 0)
            {
                transaction.Tenders.First(t => t.Descriptor.Code == "CASH").AmountOut += change;
                _out.WriteLine("Change: " + Money(change));
            }
            Store.Save(transaction, Session.Cashier);
            _out.WriteLine("Transaction " + transaction.TransactionNumber + " saved.");
        }

        void Receipt()
        {
            var transaction = Session.Transaction;
            Call(PrintReceipt, "PrintReceipt");
            _out.WriteLine("---- receipt ----");
            Print();
            _out.WriteLine("-----------------");
            NewTransaction();
        }

        /// <summary>Calls every hook entry of the type, in slot order; false when one of them says no.</summary>
        bool Call(int hookType, string moment)
        {
            var ok = true;
            foreach (var hook in _hooks.Where(h => h.HookType == hookType))
                ok &= CallObject(hook.ObjectName, moment);
            return ok;
        }

        /// <summary>Creates the object by its ProgId and calls Process(session) on it.</summary>
        bool CallObject(string progId, string moment)
        {
            try
            {
                var hook = Microsoft.VisualBasic.Interaction.CreateObject(progId);
                var result = hook.GetType().InvokeMember("Process", BindingFlags.InvokeMethod, null, hook, new object[] { Session });
                var ok = Convert.ToBoolean(result);
                _out.WriteLine($"{moment}: {progId}.Process -> {ok}");
                return ok;
            }
            catch (Exception ex)
            {
                var inner = ex is TargetInvocationException && ex.InnerException != null ? ex.InnerException : ex;
                _out.WriteLine($"{moment}: {progId} failed: {inner.GetType().Name}: {inner.Message}");
                return false;
            }
        }

        object _statusWindow;

        /// <summary>
        /// The status panel: RMS shows the page named in POSUser\Display and calls its script, which hands
        /// the values on to the object the page creates, whenever the transaction changes. Without a script
        /// engine here, this does what the page's functions do: SetClientParameter, SetCustomerId, then
        /// Refresh (GetStatusHTML); print shows the page's HTML.
        /// </summary>
        void ShowStatus(bool print)
        {
            string page;
            using (var key = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\Microsoft\Retail Management System\Store Operations\POSUser\Display"))
                page = Convert.ToString(key?.GetValue("TransactionWebStatusFilename") ?? "");
            if (page == "" || !File.Exists(page)) { if (print) _out.WriteLine("No status page installed."); return; }
            if (_statusWindow == null)
            {
                var progId = System.Text.RegularExpressions.Regex.Match(File.ReadAllText(page), "ActiveXObject\\(\"([^\"]+)\"\\)").Groups[1].Value;
                _statusWindow = Microsoft.VisualBasic.Interaction.CreateObject(progId);
            }
            var type = _statusWindow.GetType();
            void Parameter(string name, object value) => type.InvokeMember("SetClientParameter", BindingFlags.InvokeMethod, null, _statusWindow, new[] { name, value });
            Parameter("totalqty", Session.Transaction.Entries.Sum(e => e.Quantity).ToString(CultureInfo.CurrentCulture));
            Parameter("registernumber", RegisterNumber().ToString());
            Parameter("cashiername", Session.Cashier.Name);
            type.InvokeMember("CustomerId", BindingFlags.SetProperty, null, _statusWindow, new object[] { Session.Transaction.Customer.ID });
            var html = type.InvokeMember("GetStatusHTML", BindingFlags.InvokeMethod, null, _statusWindow, null);
            if (print) _out.WriteLine(html);
        }

        static int RegisterNumber()
        {
            using (var key = Registry.LocalMachine.OpenSubKey(@"SOFTWARE\Microsoft\Retail Management System\Store Operations\POSUser\Register"))
                return Convert.ToInt32(key?.GetValue("Number") ?? 0);
        }

        void ListHooks()
        {
            foreach (var h in ReadHooks())
                _out.WriteLine($"{h.Slot} type {h.HookType} {h.ObjectName} ({h.Caption})");
        }

        /// <summary>The hook entries of the registry, in slot order; empty slots (type 0) are skipped.</summary>
        public static List<HookEntry> ReadHooks()
        {
            var hooks = new List<HookEntry>();
            using (var key = Registry.LocalMachine.OpenSubKey(HooksKey))
            {
                if (key == null) return hooks;
                foreach (var name in key.GetSubKeyNames().OrderBy(n => n, StringComparer.Ordinal))
                    using (var slot = key.OpenSubKey(name))
                    {
                        int.TryParse(Convert.ToString(slot.GetValue("HookType", "0")), out var type);
                        var objectName = Convert.ToString(slot.GetValue("ObjectName", ""));
                        if (type != 0 && objectName != "")
                            hooks.Add(new HookEntry { Slot = name, HookType = type, ObjectName = objectName, Caption = Convert.ToString(slot.GetValue("Caption", "")) });
                    }
            }
            return hooks;
        }

        /// <summary>Prints the transaction, its lines, the tenders, the customer and the session variables.</summary>
        public void Print()
        {
            var t = Session.Transaction;
            _out.WriteLine($"Transaction {t.TransactionNumber} type {t.TransactionType}" + (t.ReferenceNumber != "" ? " reference " + t.ReferenceNumber : "") +
                (t.Comment != "" ? " comment " + t.Comment : ""));
            _out.WriteLine("  Customer: " + (t.Customer.ID == 0 ? "none" : t.Customer.ID + " " + t.Customer.AccountNumber));
            foreach (Entry e in t.Entries)
                _out.WriteLine($"  {e.Key} {e.Item.ItemLookupCode} {e.Description} {e.QuantityPurchased.ToString("0.##", CultureInfo.InvariantCulture)} x {Money(e.Price)} = {Money(e.ExtendedPrice)}" +
                    (e.Discount != 0 ? " discount " + Money(e.Discount) : "") + (e.PostID != 0 ? " post " + e.PostID : ""));
            _out.WriteLine($"  Total {Money(t.Total)}  tendered {Money(t.Tendered)}  due {Money(t.TotalDue)}");
            _out.WriteLine("  Tenders: " + string.Join(" | ", t.Tenders.Select(x => x.Descriptor.Description + " " + Money(x.AmountIn) +
                (x.AmountOut != 0 ? " out " + Money(x.AmountOut) : "") + (x.AccountNumber != "" ? " #" + x.AccountNumber : "") + (x.Display ? "" : " (hidden)"))));
            var variables = Session.Variables.ToList();
            if (variables.Count > 0)
                _out.WriteLine("  Variables: " + string.Join(" | ", variables.Select(v => v.Key + "=" + v.Value)));
        }

        static string Money(decimal d) => d.ToString("0.00", CultureInfo.InvariantCulture);
    }

    public class HookEntry
    {
        public string Slot;
        public int HookType;
        public string ObjectName;
        public string Caption;
    }
}
