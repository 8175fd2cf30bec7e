// Stand-in for the store data RMS Store Operations POS keeps in its database: items, customers, tender
// types, the cashier, reason codes, custom buttons and the saved transactions. This class keeps them in
// memory; Database reads and writes the same through the RMS database stand-in on PostgreSQL.
using System.Collections.Generic;
using System.Linq;

namespace RmsPos
{
    public class Store
    {
        public Cashier Cashier = new Cashier { ID = 1, Number = "1", Name = "Store Manager", FirstName = "Store", LastName = "Manager" };
        public List<Item> Items = new List<Item>();
        public List<Customer> Customers = new List<Customer>();
        public List<TenderDescriptor> TenderTypes = new List<TenderDescriptor>
        {
            new TenderDescriptor { TenderID = 1, Description = "Cash", Code = "CASH" },
            new TenderDescriptor { TenderID = 2, Description = "Loyalty Program", Code = "LOYALTY" },
            new TenderDescriptor { TenderID = 3, Description = "Gift Card", Code = "GIFTCARD" },
        };
        public List<ReasonCode> ReasonCodes = new List<ReasonCode>();
        public List<Button> Buttons = new List<Button>();
        public List<Transaction> Saved = new List<Transaction>();

        public virtual Cashier LoadCashier() => Cashier;

        public virtual List<ReasonCode> LoadReasonCodes() => ReasonCodes;

        /// <summary>The item with the ID, or else with the lookup code; null when there is none.</summary>
        public virtual Item LoadItem(int id, string lookupCode) =>
            Items.FirstOrDefault(i => id != 0 ? i.Id == id : string.Equals(i.ItemLookupCode, lookupCode, System.StringComparison.OrdinalIgnoreCase));

        public virtual Customer LoadCustomer(int id) => Customers.FirstOrDefault(c => c.ID == id);

        /// <summary>The customer with the account number (or the ID typed as a number).</summary>
        public virtual Customer FindCustomer(string accountOrId) =>
            Customers.FirstOrDefault(c => c.AccountNumber == accountOrId || c.ID.ToString() == accountOrId);

        /// <summary>One tender line per tender type of the store, all empty.</summary>
        public virtual List<Tender> LoadTenders() =>
            TenderTypes.Select(d => new Tender { Descriptor = d }).ToList();

        public virtual List<Button> LoadButtons() => Buttons.OrderBy(b => b.SequenceNumber).ToList();

        /// <summary>Saves the finished transaction: gives it its number and each line its PostID.</summary>
        public virtual void Save(Transaction transaction, Cashier cashier)
        {
            Saved.Add(transaction);
            transaction.TransactionNumber = Saved.Count;
            var post = Saved.Sum(t => t.Entries.Count) - transaction.Entries.Count;
            foreach (Entry entry in transaction.Entries)
                entry.PostID = ++post;
        }
    }

    /// <summary>A custom POS button: a ProgId to create, or a web address to open.</summary>
    public class Button
    {
        public int SequenceNumber;
        public string Caption;
        public string Command;
        public int Type;
    }
}
