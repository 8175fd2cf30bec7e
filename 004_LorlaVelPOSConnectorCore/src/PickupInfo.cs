/*
 * Holds a pickup record and its line items as plain mutable data with no validation or logic. A
 * pickup carries an id, title, total, delivery date, a code array and a list of items. Each item
 * carries a lookup code, name and ordered and received quantities.
 */
using System;
using System.Collections.Generic;

namespace LorlaVel.POSConnector.Core
{
    public class PickupInfo
    {
        private int _id;
        private string[] _codes;
        private string _title;
        private decimal _total;
        private System.DateTime _deliveryDate;
        private List<PickupItemInfo> _items;

        public PickupInfo()
        {
            _items = new List<PickupItemInfo>();
            // Starts with four null slots, and the setter can swap in an array of any length.
            _codes = new string[4];
        }

        /// <summary>
        /// The getter hands out the live list, so callers add or remove items in place.
        /// </summary>
        public List<PickupItemInfo> Items { get => _items; set => _items = value; }
        public int Id { get => _id; set => _id = value; }
        public string Title { get => _title; set => _title = value; }
        public decimal Total { get => _total; set => _total = value; }
        public string[] Codes { get => _codes; set => _codes = value; }
        public DateTime DeliveryDate { get => _deliveryDate; set => _deliveryDate = value; }
    }
    public class PickupItemInfo
    {
        private int _id;
        private string _lookupCode;
        private string _name;
        private decimal _quantityOrdered;
        /// <summary>
        /// Nothing ties this to QuantityOrdered, so it may be smaller, equal or larger.
        /// </summary>
        private decimal _quantityReceived;

        public int Id { get => _id; set => _id = value; }
        public string LookupCode { get => _lookupCode; set => _lookupCode = value; }
        public string Name { get => _name; set => _name = value; }
        public decimal QuantityOrdered { get => _quantityOrdered; set => _quantityOrdered = value; }
        public decimal QuantityReceived { get => _quantityReceived; set => _quantityReceived = value; }
    }
}
