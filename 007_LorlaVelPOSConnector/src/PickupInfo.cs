/*
 * Plain mutable data holder for one pickup and its items, with no behaviour of its own.
 */
using System;
using System.Collections.Generic;


namespace LorlaVel.POSConnector
{
    public class PickupInfo
    {
        private int _id;
        private string[] _codes;
        private string _title;
        private decimal _total;
        private DateTime _deliveryDate;

        private List<PickupItemInfo> _items;

        public PickupInfo()
        {
            // Items starts as an empty list rather than null, but the setter accepts any list,
            // including null.
            _items = new List<PickupItemInfo>();
            // Codes starts as four null entries. The setter can replace it with an array of any
            // length, or with null.
            _codes = new string[4];
        }

        public List<PickupItemInfo> Items
        {
            get { return _items; }
            set { _items = value; }
        }

        public int Id
        {
            get { return _id; }
            set { _id = value; }
        }

        public string Title
        {
            get { return _title; }
            set { _title = value; }
        }

        public decimal Total
        {
            get { return _total; }
            set { _total = value; }
        }

        public string[] Codes
        {
            get { return _codes; }
            set { _codes = value; }
        }

        public DateTime DeliveryDate
        {
            get { return _deliveryDate; }
            set { _deliveryDate = value; }
        }
    }
}
