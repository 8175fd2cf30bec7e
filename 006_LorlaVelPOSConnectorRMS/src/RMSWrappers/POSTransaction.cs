/*
 * Wraps a late-bound RMS transaction object, reading and writing its members by name through the
 * base class's GetProperty, SetProperty and InvokeMethod helpers. The entry list is copied into
 * wrappers once, when the transaction is constructed. The customer, item taxes and tenders are
 * wrapped lazily on first read and then cached. CreateEntry and RemoveEntry change the RMS
 * collection first and then mirror the change in Entries. SetCustomer and ClearCustomer drop the
 * cached customer so the next read fetches it again.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;

namespace LorlaVel.POSConnector.RMS.RMSWrappers
{
	public class POSTransaction : POSWrapper
	{
		#region Enum TransactionTypes

		public enum TransactionTypes
		{
			Sales = 1,
			WorkOrder = 2,
			Quote = 3,
			BackOrder = 4,
			Layaway = 5,
			Drop = 11,
			Payout = 12,
			NoSale = 13,
			Aborted = 14,
			AccountPayment = 15,
			XReport = 16,
			ZReport = 17,
			ZZReport = 18,
			BlindClose = 19,
			AccountAdjustment = 20,
			FinanceCharge = 21,
			// Names the VB hooks use for the same types.
			Sale = Sales,
			SalesTransaction = Sales,
			Order = WorkOrder,
			Tender = WorkOrder
		}

		#endregion

		#region Enum RecallTypes

		public enum RecallTypes
		{
			None = 0,
			Return = 1,
			Repost = 2,
			Void = 3,
			Order = 4,
			Hold = 5,
			// Names the VB hooks use for the same recall types.
			StoredTransaction = Return,
			VoidOnlyTransaction = Void
		}

		#endregion

		#region Enum PriceLevels 

		public enum PriceLevels
		{
			Default = 0,
			LevelA = 1,
			LevelB = 2,
			LevelC = 3
		}

		#endregion

		private POSCustomer _customer = null;
		private List<POSItemTax> _itemTaxes = null;
		private List<POSTender> _tenders = null;


		/// <summary>
		/// The constructor is private, so this factory is the only way to build a wrapper, and a
		/// null RMS object gives a null wrapper instead of an exception.
		/// </summary>
		public static POSTransaction FromRMSObject(object transaction)
		{
			if (transaction == null) return null;

			return new POSTransaction(transaction);
		}

		private POSTransaction(object transaction)
			: base(transaction)
		{
			// Entries must exist before the loop, because CreateEntry and RemoveEntry later add to
			// and remove from this same list.
			Entries = new List<POSTransactionEntry>();

			object rmsEntries = GetProperty("Entries");

			if (rmsEntries != null)
			{
				foreach (object rmsTransactionEntry in (IEnumerable)rmsEntries)
				{
					POSTransactionEntry entry = POSTransactionEntry.FromRMSObject(rmsTransactionEntry);

					Entries.Add(entry);
				}
			}
		}


		public int TransactionNumber
		{
			// Convert.ToInt32 accepts any boxed numeric type, unlike the direct unboxing casts
			// below, which throw InvalidCastException unless the boxed value is exactly an int or
			// the enum's underlying type.
			get { return Convert.ToInt32(GetProperty("TransactionNumber")); }
		}

        public POSCustomer Customer
        {
            get {
                if (_customer == null)
                {
                    _customer = POSCustomer.FromRMSObject(GetProperty("Customer"));
                }

                return _customer;
            }
        }

        public string CurrentEntryKey
        {
            get { return (string)GetProperty("CurrentEntryKey"); }
        }

        public string ReferenceNumber
        {
            get { return (string)GetProperty("ReferenceNumber"); }
			set { SetProperty("ReferenceNumber", value); }
		}

        public string Comment
        {
            get { return (string)GetProperty("Comment"); }
            set { SetProperty("Comment", value); }
		}

		public TransactionTypes TransactionType
		{
			get { return (TransactionTypes)GetProperty("TransactionType"); }
		}

		public bool ReturnMode
		{
			get { return (bool)GetProperty("ReturnMode"); }
		}

		public RecallTypes RecallType
		{
			get { return (RecallTypes)GetProperty("RecallType"); }
		}

		public int RecallId
		{
			get { return (int)GetProperty("RecallId"); }
		}

		public int WebOrderId
		{
			// Reads the same RMS member as ExchangeId, so both properties always return the same
			// number.
			get { return (int)GetProperty("ExchangeID"); }
		}

		public PriceLevels PriceLevel
		{
			get { return (PriceLevels)GetProperty("PriceLevel"); }
		}

		public decimal TotalDue
		{
			get { return Convert.ToDecimal(GetProperty("TotalDue")); }
		}

		public void SetCustomer(int customerId)
		{
			// A customer id of 0 is treated as a request to detach the customer, not as a lookup.
			if (customerId == 0)
			{
				ClearCustomer();
				return;
			}

			InvokeMethod("SetCustomer", customerId);

			// clear any cached object
			_customer = null;
		}

		public void ClearCustomer()
		{
			InvokeMethod("ClearCustomer");

			// clear any cached object
			_customer = null;
		}

		public List<POSTransactionEntry> Entries { get; private set; }

		public POSTransactionEntry CreateEntry(string lookupCode, decimal quantityPurchased, decimal quantityOnOrder, decimal price)
		{
			object rmsTransactionEntries = GetProperty("Entries");

			// The item id is passed as 0, so the item is identified by lookupCode.
			object rmsEntry = InvokeMethod(rmsTransactionEntries,
				"Add",
				0, // ItemID
				lookupCode, // LookupCode
				quantityPurchased, // QuantityPurchased
				quantityOnOrder, // QuantityOnOrder
				true, // ValidateQuantities
				price, // Price
				"", // SendToKitchenPrinter
				"", // PriceIncludes
				false);// DoNotIncrementQuantity

			// When RMS returns no entry, nothing is added to Entries and the caller gets null.
			if (rmsEntry == null) return null;

			POSTransactionEntry entry = POSTransactionEntry.FromRMSObject(rmsEntry);

			Entries.Add(entry);

			return entry;
		}

		public void RemoveEntry(POSTransactionEntry entry)
		{
			object rmsTransactionEntries = GetProperty("Entries");

			// The RMS entry is removed by the wrapped object it holds, and then the wrapper is
			// removed from Entries by reference; a null entry throws before RMS is called.
			InvokeMethod(rmsTransactionEntries, "Remove", entry.POSObject);

			Entries.Remove(entry);
		}

		public List<POSItemTax> ItemTaxes
		{
			get
			{
				// The list is built once per wrapper; this class never resets it, so later reads
				// return the same list.
				if (_itemTaxes == null)
				{
					_itemTaxes = new List<POSItemTax>();

					object rmsItemTaxes = GetProperty("ItemTaxes");

					if (rmsItemTaxes != null)
					{
						foreach (object rmsItemTax in (IEnumerable)rmsItemTaxes)
						{

							POSItemTax itemTax = POSItemTax.FromRMSObject(rmsItemTax);

							_itemTaxes.Add(itemTax);

						}
					}
				}

				return _itemTaxes;
			}
		}

		public List<POSTender> Tenders
		{
			get
			{
				// Tenders follow the same build-once caching as ItemTaxes.
				if (_tenders == null)
				{
					_tenders = new List<POSTender>();

					object rmsTenders = GetProperty("Tenders");

					if (rmsTenders != null)
					{
						foreach (object rmsTender in (IEnumerable)rmsTenders)
						{

							POSTender tender = POSTender.FromRMSObject(rmsTender);

							_tenders.Add(tender);

						}
					}
				}

				return _tenders;
			}
		}

        public int ExchangeId
        {
            get { return (int)GetProperty("ExchangeID"); }
        }
    }
}
