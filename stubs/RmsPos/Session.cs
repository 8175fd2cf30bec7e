// Stand-in for the RMS Store Operations POS session object (QSRules) that RMS hands to every hook's
// Process(session): the members the connector reaches by name (late binding, Type.InvokeMember), with
// the names, casing and types RMS exposes. The state lives here between hook calls, as in RMS.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;

namespace RmsPos
{
    /// <summary>The live POS session: transaction, cashier, session variables, reason codes.</summary>
    public class Session
    {
        readonly object[] _variables = new object[10];

        /// <summary>A session on the given store (in memory when none is given), with a new transaction.</summary>
        public Session(Store store = null)
        {
            Store = store ?? new Store();
            Cashier = Store.LoadCashier();
            ReasonCodes = Store.LoadReasonCodes();
            Transaction = new Transaction(Store);
        }

        internal Store Store;

        public Transaction Transaction { get; set; }
        public Cashier Cashier { get; set; }
        public Configuration Configuration { get; } = new Configuration();
        public List<ReasonCode> ReasonCodes { get; }

        /// <summary>Session variables 1-9 (printed on the receipt).</summary>
        [IndexerName("Variable")]
        public object this[int slot]
        {
            get { return _variables[slot]; }
            set { _variables[slot] = value; }
        }

        /// <summary>Starts a new, empty transaction; 0 is success.</summary>
        public int InitializeTransaction()
        {
            Transaction = new Transaction(Store);
            return 0;
        }

        internal IEnumerable<KeyValuePair<int, object>> Variables =>
            Enumerable.Range(1, 9).Where(i => _variables[i] != null).Select(i => new KeyValuePair<int, object>(i, _variables[i]));
    }

    public class Configuration
    {
        public int AccountDefaultID { get; set; }
    }

    /// <summary>The open transaction.</summary>
    public class Transaction
    {
        readonly Store _store;

        public Transaction(Store store)
        {
            _store = store;
            Entries = new EntryCollection(store);
            Tenders = store.LoadTenders();
        }

        public EntryCollection Entries { get; }
        public List<Tender> Tenders { get; }
        public List<ItemTax> ItemTaxes { get; } = new List<ItemTax>();
        public Customer Customer { get; set; } = new Customer();
        public int TransactionNumber { get; set; }
        public int TransactionType { get; set; } = 1;
        public int RecallType { get; set; }
        public int RecallId { get; set; }
        public bool ReturnMode { get; set; }
        public int ExchangeID { get; set; }
        public int PriceLevel { get; set; }
        public string ReferenceNumber { get; set; } = "";
        public string Comment { get; set; } = "";
        public string CurrentEntryKey => Entries.Count == 0 ? "" : Entries[Entries.Count].Key;

        internal decimal Total => Entries.Sum(e => e.ExtendedPrice);
        internal decimal Tendered => Tenders.Sum(t => t.AmountIn - t.AmountOut);

        /// <summary>What is still owed: the lines less the tenders entered.</summary>
        public decimal TotalDue => Total - Tendered;

        public void SetCustomer(int id)
        {
            Customer = _store.LoadCustomer(id) ?? new Customer();
        }

        public void ClearCustomer()
        {
            Customer = new Customer();
        }
    }

    /// <summary>The transaction's lines: enumerable, 1-based Item(i), Add and Remove.</summary>
    public class EntryCollection : IEnumerable
    {
        readonly List<Entry> _entries = new List<Entry>();
        readonly Store _store;
        int _nextKey;

        internal EntryCollection(Store store)
        {
            _store = store;
        }

        public int Count => _entries.Count;

        public Entry this[int index] => _entries[index - 1];

        /// <summary>Rings up an item by ID or lookup code; Nothing when the item is unknown.</summary>
        public Entry Add(int itemID, string lookupCode, decimal quantityPurchased, decimal quantityOnOrder, bool validateQuantities,
            decimal price, string sendToKitchenPrinter, string priceIncludes, bool doNotIncrementQuantity)
        {
            var item = _store.LoadItem(itemID, lookupCode);
            if (item == null) return null;
            var entry = new Entry(item, (++_nextKey).ToString(), quantityPurchased, quantityOnOrder, price == 0 ? item.Price : price);
            _entries.Add(entry);
            return entry;
        }

        public void Remove(object entry)
        {
            _entries.Remove((Entry)entry);
        }

        public IEnumerator GetEnumerator() => _entries.GetEnumerator();

        internal decimal Sum(Func<Entry, decimal> f) => _entries.Sum(f);
    }

    public class Entry
    {
        internal Entry(Item item, string key, decimal quantityPurchased, decimal quantityOnOrder, decimal price)
        {
            Item = item;
            Key = key;
            QuantityPurchased = quantityPurchased;
            QuantityOnOrder = quantityOnOrder;
            Price = price;
            FullPrice = item.Price;
            Taxable = item.Taxable;
            Description = item.Description;
        }

        public int PostID { get; set; }
        public string Key { get; }
        public Item Item { get; }
        public string Description { get; set; }
        public string Comment { get; set; } = "";
        public decimal QuantityPurchased { get; private set; }
        public decimal QuantityOnOrder { get; private set; }
        public decimal QuantityRTD { get; set; }
        public decimal Quantity => QuantityPurchased + QuantityOnOrder;
        public decimal Price { get; private set; }
        public decimal FullPrice { get; }
        public decimal Discount { get; private set; }
        public decimal CostOfGoods { get; set; }
        public decimal ExtendedPrice => (Price - Discount) * Quantity;
        public int PriceSource { get; set; } = 1;
        public bool Taxable { get; private set; }
        public ItemTax ItemTax { get; private set; }
        public SalesRep SalesRep { get; private set; } = new SalesRep();
        public Entry TagBehindEntry { get; set; }
        public ReasonCode DiscountReasonCode { get; set; }
        public ReasonCode ReturnReasonCode { get; set; }
        public ReasonCode TaxChangeReasonCode { get; set; }

        public int SetQuantityPurchased(double quantity) { QuantityPurchased = (decimal)quantity; return 0; }
        public void SetQuantityOnOrder(double quantity) { QuantityOnOrder = (decimal)quantity; }
        public void SetPrice(double price) { Price = (decimal)price; }
        public void SetDiscount(double discount) { Discount = (decimal)discount; }
        public void SetExtendedPrice(double extendedPrice) { Price = (Quantity == 0 ? 0 : (decimal)extendedPrice / Quantity) + Discount; }
        public int SetTaxable(bool taxable) { Taxable = taxable; return 0; }
        public void SetItemTax(object itemTax) { ItemTax = (ItemTax)itemTax; }
        public void ClearSalesRep() { SalesRep = new SalesRep(); }
        public void LoadSalesRep(int id, string number) { SalesRep = new SalesRep { ID = id, Number = number }; }
    }

    public class Item
    {
        public int Id { get; set; }
        public string ItemLookupCode { get; set; }
        public string Description { get; set; }
        public decimal Price { get; set; }
        public decimal PriceA { get; set; }
        public decimal PriceB { get; set; }
        public decimal PriceC { get; set; }
        public decimal SalePrice { get; set; }
        public double Weight { get; set; }
        public int TaxId { get; set; }
        public bool Taxable { get; set; }
        public bool PriceMustBeEntered { get; set; }
        public bool NotDiscountable { get; set; }
    }

    /// <summary>A tender type of the store, as it stands in the transaction's tender list.</summary>
    public class Tender
    {
        public TenderDescriptor Descriptor { get; set; }
        public decimal AmountIn { get; set; }
        public decimal AmountOut { get; set; }
        public bool Display { get; set; } = true;
        public string AccountNumber { get; set; } = "";

        public void Reset()
        {
            AmountIn = 0;
            AmountOut = 0;
            AccountNumber = "";
        }
    }

    public class TenderDescriptor
    {
        public int TenderID { get; set; }
        public string Description { get; set; }
        public string Key { get; set; }
        internal string Code;
    }

    public class Cashier
    {
        public HashSet<int> DeniedPrivileges = new HashSet<int>();

        public int ID { get; set; }
        public string Number { get; set; }
        public string Name { get; set; }
        public string FirstName { get; set; }
        public string LastName { get; set; }

        [IndexerName("HasPrivilege")]
        public bool this[int privilege] => !DeniedPrivileges.Contains(privilege);
    }

    /// <summary>The transaction's customer; ID 0 when none is attached.</summary>
    public class Customer
    {
        public int ID { get; set; }
        public string AccountNumber { get; set; } = "";
        internal string Name = "";
        internal int ShipToID;

        public void LoadShipToAddress(int id) { ShipToID = id; }
    }

    public class ReasonCode
    {
        public int ID { get; set; }
        public string Code { get; set; }
        public string Description { get; set; }
        public string Key { get; set; }
        public int ReasonCodeType { get; set; }
    }

    public class SalesRep
    {
        public int ID { get; set; }
        public string Number { get; set; } = "";
        public string Name { get; set; } = "";
    }

    public class ItemTax
    {
        public int ID { get; set; }
        public string Key { get; set; }
        public string Code { get; set; }
        public string Description { get; set; }
    }
}
