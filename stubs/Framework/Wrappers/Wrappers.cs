// Stand-in for the maker's list-item wrappers (LorlaVel.VSFramework.Base.Wrappers.StoreWrapper and
// LorlaVel.VSFramework.Wrappers.LocationWrapper, PaymentMethodWrapper, ShippingAddressWrapper), which
// the repository does not hold: each holds an order-processing entity for a list or combo box, shows
// its text and counts as equal to a wrapper of the entity with the same id (so SelectedItem finds it).
using System;
using LorlaVel.VSFramework.OrderProcessing;

namespace LorlaVel.VSFramework.Base.Wrappers
{
    public class StoreWrapper
    {
        private readonly Func<Store, string> _toString;

        public StoreWrapper(Store store, Func<Store, string> toString)
        {
            Store = store;
            _toString = toString;
        }

        public Store Store { get; private set; }

        public override string ToString()
        {
            return _toString != null ? _toString(Store) : Store?.Name ?? "";
        }

        public override bool Equals(object obj)
        {
            var other = obj as StoreWrapper;
            return other != null && other.Store != null && Store != null && other.Store.Id == Store.Id;
        }

        public override int GetHashCode()
        {
            return Store == null ? 0 : Store.Id;
        }
    }
}

namespace LorlaVel.VSFramework.Wrappers
{
    public class LocationWrapper
    {
        public LocationWrapper(Location location)
        {
            Location = location;
        }

        public Location Location { get; private set; }

        public override string ToString()
        {
            return Location?.Name ?? "";
        }

        public override bool Equals(object obj)
        {
            var other = obj as LocationWrapper;
            return other != null && other.Location != null && Location != null && other.Location.Id == Location.Id;
        }

        public override int GetHashCode()
        {
            return Location == null ? 0 : Location.Id;
        }
    }

    public class PaymentMethodWrapper
    {
        public PaymentMethodWrapper(PaymentMethod method)
        {
            Method = method;
        }

        public PaymentMethod Method { get; private set; }

        /// <summary>"Visa ************1111 (12/29)" for a card, else the payment type.</summary>
        public override string ToString()
        {
            if (Method == null)
                return "";
            if (Method.PaymentType == PaymentTypes.CreditCard)
                return string.Format("{0} {1} ({2})", Method.CreditCardType, Method.CreditCardMask, Method.CreditCardExpiration);
            return Method.PaymentType.ToString();
        }

        public override bool Equals(object obj)
        {
            var other = obj as PaymentMethodWrapper;
            return other != null && other.Method != null && Method != null && other.Method.Id == Method.Id;
        }

        public override int GetHashCode()
        {
            return Method == null ? 0 : Method.Id;
        }
    }

    public class ShippingAddressWrapper
    {
        public ShippingAddressWrapper(ShippingAddress address)
        {
            Address = address;
        }

        public ShippingAddress Address { get; private set; }

        /// <summary>"First Last, Address1, City, State Zip".</summary>
        public override string ToString()
        {
            if (Address == null)
                return "";
            return string.Format("{0} {1}, {2}, {3}, {4} {5}", Address.FirstName, Address.LastName, Address.Address1,
                Address.City, Address.State, Address.ZipCode).Trim();
        }

        public override bool Equals(object obj)
        {
            var other = obj as ShippingAddressWrapper;
            return other != null && other.Address != null && Address != null && other.Address.Id == Address.Id;
        }

        public override int GetHashCode()
        {
            return Address == null ? 0 : Address.Id;
        }
    }
}
