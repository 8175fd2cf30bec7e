// Stand-in for the maker's order-processing data contracts (LorlaVel.VSFramework.OrderProcessing), which the
// repository lacks: written from the callers in 004-007, with the members they use, serialized by WCF's
// DataContractSerializer between OrderProcessingClient and the loyalty services stand-in.
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace LorlaVel.VSFramework.OrderProcessing
{
    internal static class Ns
    {
        public const string Value = "http://lorlavel.com/OrderProcessing";
    }

    [DataContract(Namespace = Ns.Value)]
    public class ProblemReport
    {
        [DataMember] public string Key { get; set; }
        [DataMember] public string Message { get; set; }
        [DataMember] public string ErrorCode { get; set; }
        [DataMember] public string Target { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class ComplianceIssue
    {
        [DataMember] public string Description { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class ComplianceProblemReport : ProblemReport
    {
        [DataMember] public List<ComplianceIssue> Issues { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class Client
    {
        [Flags] public enum Entities { None = 0 }
        [DataMember] public int Id { get; set; }
        [DataMember] public string Name { get; set; }
        [DataMember] public string DefaultCountry { get; set; }
        [DataMember] public CustomerLabels CustomerLabels { get; set; }
    }

    /// <summary>What the client calls its loyalty balances.</summary>
    [DataContract(Namespace = Ns.Value)]
    public class CustomerLabels
    {
        [DataMember] public string LoyaltyPoints { get; set; }
        [DataMember] public string LoyaltyDollars { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class Device
    {
        [DataMember] public int Id { get; set; }
        [DataMember] public string Title { get; set; }
        [DataMember] public int StoreId { get; set; }
        [DataMember] public Store Store { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class DeviceRegistration
    {
        [DataMember] public int DeviceId { get; set; }
        [DataMember] public string RegisterNumber { get; set; }
        [DataMember] public string Version { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class Store
    {
        [Flags] public enum Entities { None = 0, Locations = 1 }
        [DataMember] public int Id { get; set; }
        [DataMember] public string Code { get; set; }
        [DataMember] public string Name { get; set; }
        [DataMember] public int DefaultPickupLocationId { get; set; }
        [DataMember] public int DefaultShippingLocationId { get; set; }
        [DataMember] public List<Location> Locations { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class Location
    {
        [Flags] public enum Entities { None = 0 }
        [DataMember] public int Id { get; set; }
        [DataMember] public int StoreId { get; set; }
        [DataMember] public string Name { get; set; }
        [DataMember] public bool IsPickup { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class Country
    {
        [Flags] public enum Entities { None = 0, Synonyms = 1 }
        [DataMember] public int Id { get; set; }
        [DataMember] public string Code { get; set; }
        [DataMember] public string Name { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class State
    {
        [Flags] public enum Entities { None = 0, Synonyms = 1 }
        [DataMember] public int Id { get; set; }
        [DataMember] public string Code { get; set; }
        [DataMember] public string Name { get; set; }
        [DataMember] public string CountryCode { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class CityAndRegion
    {
        [DataMember] public string City { get; set; }
        [DataMember] public string Region { get; set; }
        [DataMember] public string Country { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public enum CustomerSignupPoints
    {
        [EnumMember] None = 0,
        [EnumMember] POS = 1,
        [EnumMember] Web = 2,
    }

    [DataContract(Namespace = Ns.Value)]
    public class Customer
    {
        [Flags]
        public enum Entities
        {
            None = 0, CustomerAddress = 1, CustomerNote = 2, LoyaltyProgramMembership = 4, SubscriberGroupMembership = 8,
            ClubMembership = 16, EventMembership = 32, PaymentMethod = 64, ShippingAddress = 128
        }

        public enum AgeVerificationMethod
        {
            None = 0, InPerson = 1, Employee = 2, EstablishedCustomer = 3, ExternallyVerified = 4, VerificationOnFile = 5, Other = 6
        }

        [DataMember] public int Id { get; set; }
        [DataMember] public Guid Uid { get; set; }
        [DataMember] public string AccountNumber { get; set; }
        [DataMember] public int AccountType { get; set; }
        [DataMember] public string FirstName { get; set; }
        [DataMember] public string LastName { get; set; }
        [DataMember] public string CompanyName { get; set; }
        [DataMember] public string Address1 { get; set; }
        [DataMember] public string Address2 { get; set; }
        [DataMember] public string City { get; set; }
        [DataMember] public string State { get; set; }
        [DataMember] public string ZipCode { get; set; }
        [DataMember] public string Country { get; set; }
        [DataMember] public string EmailAddress { get; set; }
        [DataMember] public string Phone1 { get; set; }
        [DataMember] public string Phone2 { get; set; }
        [DataMember] public string MobilePhone { get; set; }
        [DataMember] public string LoyaltyCardNumber { get; set; }
        [DataMember] public DateTime? BirthDate { get; set; }
        [DataMember] public bool? IsTaxExempt { get; set; }
        [DataMember] public decimal CreditBalance { get; set; }
        [DataMember] public decimal CreditLimit { get; set; }
        [DataMember] public decimal LoyaltyDollars { get; set; }
        [DataMember] public decimal LoyaltyPoints { get; set; }
        [DataMember] public decimal TotalSales { get; set; }
        [DataMember] public int TotalTransactions { get; set; }
        [DataMember] public DateTime LastPurchase { get; set; }
        [DataMember] public bool? EditAtPOS { get; set; }
        [DataMember] public AgeVerificationMethod AgeVerification { get; set; }
        [DataMember] public string AgeVerifiedBy { get; set; }
        [DataMember] public DateTime? AgeVerificationDate { get; set; }
        [DataMember] public ShippingAddress PrimaryShippingAddress { get; set; }
        [DataMember] public ShippingAddress[] ShippingAddresses { get; set; }
        [DataMember] public PaymentMethod[] PaymentMethods { get; set; }
        [DataMember] public List<CustomerNote> Notes { get; set; }
        [DataMember] public List<ClubMembership> ClubMemberships { get; set; }
        [DataMember] public List<EventMembership> EventMemberships { get; set; }
        [DataMember] public List<SubscriberGroupMembership> GroupMemberships { get; set; }
        [DataMember] public List<LoyaltyProgramMembership> ProgramMemberships { get; set; }

        public string GetFullCustomerName() => ((FirstName ?? "") + " " + (LastName ?? "")).Trim();
    }

    [DataContract(Namespace = Ns.Value)]
    public class QuickSearchCustomer
    {
        [DataMember] public int Id { get; set; }
        [DataMember] public Guid Uid { get; set; }
        [DataMember] public string AccountNumber { get; set; }
        [DataMember] public string FirstName { get; set; }
        [DataMember] public string LastName { get; set; }
        [DataMember] public string EmailAddress { get; set; }
        [DataMember] public string Phone1 { get; set; }
        [DataMember] public string ZipCode { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class SearchRestriction
    {
        [DataMember] public string FirstName { get; set; }
        [DataMember] public string LastName { get; set; }
        [DataMember] public string AccountNumber { get; set; }
        [DataMember] public string EmailAddress { get; set; }
        [DataMember] public string Phone { get; set; }
        [DataMember] public string ZipCode { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class CustomerNote
    {
        [DataMember] public int Id { get; set; }
        [DataMember] public int CustomerId { get; set; }
        [DataMember] public string Title { get; set; }
        [DataMember] public string Message { get; set; }
        [DataMember] public DateTime CreateDate { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class LoyaltyProgram
    {
        [DataMember] public int Id { get; set; }
        [DataMember] public string Name { get; set; }
        [DataMember] public string Status { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class LoyaltyProgramMembership
    {
        [DataMember] public int Id { get; set; }
        [DataMember] public LoyaltyProgram LoyaltyProgram { get; set; }
        [DataMember] public DateTime? Updated { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class LoyaltyBalance
    {
        [DataMember] public int ProgramId { get; set; }
        [DataMember] public decimal Balance { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class Club
    {
        [Flags] public enum Entities { None = 0, CodeDefinitions = 1 }
        [DataMember] public int Id { get; set; }
        [DataMember] public string Name { get; set; }
        [DataMember] public int StoreId { get; set; }
        [DataMember] public CustomCodeDefinition[] CodeDefinitions { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class CustomCodeDefinition
    {
        [DataMember] public int Slot { get; set; }
        [DataMember] public string Label { get; set; }
        [DataMember] public bool Required { get; set; }
        [DataMember] public List<CodeDefinitionItem> Items { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class CodeDefinitionItem
    {
        [DataMember] public string Name { get; set; }
        [DataMember] public int Value { get; set; }
        [DataMember] public bool Default { get; set; }
    }

    /// <summary>A code item as a list entry: shows the item's name.</summary>
    public class CustomCodeItem
    {
        private readonly CodeDefinitionItem _item;

        public CustomCodeItem(CodeDefinitionItem item)
        {
            _item = item;
        }

        public int Value => _item.Value;
        public bool Default => _item.Default;
        public override string ToString() => _item.Name;

        /// <summary>Entries of the same code item are equal, so a list finds an entry made anew for its item.</summary>
        public override bool Equals(object obj) => obj is CustomCodeItem other && other._item == _item;
        public override int GetHashCode() => _item.GetHashCode();
    }

    [DataContract(Namespace = Ns.Value)]
    public enum ClubMembershipStatus
    {
        [EnumMember] Active = 0,
        [EnumMember] Suspended = 1,
        [EnumMember] Closed = 2,
    }

    [DataContract(Namespace = Ns.Value)]
    public class ClubMembership
    {
        [DataMember] public int Id { get; set; }
        [DataMember] public int ClubId { get; set; }
        [DataMember] public Club Club { get; set; }
        [DataMember] public int CustomerId { get; set; }
        [DataMember] public Customer Customer { get; set; }
        [DataMember] public ClubMembershipStatus Status { get; set; }
        [DataMember] public DateTime StartDate { get; set; }
        [DataMember] public DateTime ActiveDate { get; set; }
        [DataMember] public DateTime ExpireDate { get; set; }
        [DataMember] public int Code1 { get; set; }
        [DataMember] public int Code2 { get; set; }
        [DataMember] public int Code3 { get; set; }
        [DataMember] public int Code4 { get; set; }
        [DataMember] public int InventoryLocationId { get; set; }
        [DataMember] public Location InventoryLocation { get; set; }
        [DataMember] public int PaymentMethodId { get; set; }
        [DataMember] public PaymentMethod PaymentMethod { get; set; }
        [DataMember] public string ReferenceNumber { get; set; }
        [DataMember] public int ReferralId { get; set; }
        [DataMember] public Customer Referral { get; set; }
        [DataMember] public int SponsorId { get; set; }
        [DataMember] public Customer Sponsor { get; set; }
        [DataMember] public int ShippingAddressId { get; set; }
        [DataMember] public ShippingAddress ShippingAddress { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class Event
    {
        [Flags] public enum Entities { None = 0 }
        [DataMember] public int Id { get; set; }
        [DataMember] public string Name { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class EventMembership
    {
        [DataMember] public int Id { get; set; }
        [DataMember] public int EventId { get; set; }
        [DataMember] public Event Event { get; set; }
        [DataMember] public int CustomerId { get; set; }
        [DataMember] public DateTime Created { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class SubscriberGroup
    {
        [Flags] public enum Entities { None = 0 }

        [Flags]
        public enum AllowedSignupMethods { None = 0, POS = 1, Web = 2, PurchaseForm = 4 }

        [DataMember] public int Id { get; set; }
        [DataMember] public string Name { get; set; }
        [DataMember] public AllowedSignupMethods SignupAllowed { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class SubscriberGroupMembership
    {
        [Flags] public enum Entities { None = 0, SubscriberGroup = 1 }
        [DataMember] public int Id { get; set; }
        [DataMember] public int CustomerId { get; set; }
        [DataMember] public int SubscriberGroupId { get; set; }
        [DataMember] public SubscriberGroup SubscriberGroup { get; set; }
        [DataMember] public DateTime Created { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class ShippingAddress
    {
        [Flags] public enum Entities { None = 0 }
        [DataMember] public int Id { get; set; }
        [DataMember] public int CustomerId { get; set; }
        [DataMember] public string Title { get; set; }
        [DataMember] public string FirstName { get; set; }
        [DataMember] public string LastName { get; set; }
        [DataMember] public string Company { get; set; }
        [DataMember] public string CompanyName { get; set; }
        [DataMember] public string Address1 { get; set; }
        [DataMember] public string Address2 { get; set; }
        [DataMember] public string City { get; set; }
        [DataMember] public string State { get; set; }
        [DataMember] public string ZipCode { get; set; }
        [DataMember] public string PostalCode { get; set; }
        [DataMember] public string Country { get; set; }
        [DataMember] public string EmailAddress { get; set; }
        [DataMember] public string Phone1 { get; set; }
        [DataMember] public bool IsPrimary { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public enum PaymentTypes
    {
        [EnumMember] None = 0,
        [EnumMember] CreditCard = 1,
        [EnumMember] OnAccount = 2,
    }

    [DataContract(Namespace = Ns.Value)]
    public class PaymentMethod
    {
        [Flags] public enum Entities { None = 0 }
        [DataMember] public int Id { get; set; }
        [DataMember] public int CustomerId { get; set; }
        [DataMember] public PaymentTypes PaymentType { get; set; }
        [DataMember] public string CreditCardName { get; set; }
        [DataMember] public string CreditCardMask { get; set; }
        [DataMember] public string CreditCardType { get; set; }
        [DataMember] public string CreditCardExpiration { get; set; }
        [DataMember] public string BillingAddress1 { get; set; }
        [DataMember] public string BillingAddress2 { get; set; }
        [DataMember] public string BillingCity { get; set; }
        [DataMember] public string BillingState { get; set; }
        [DataMember] public string BillingZipCode { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class AlertNotification
    {
        public enum AlertTypes
        {
            Custom = 0, Birthday = 1, ConnectorIssue = 2, CustomerReminder = 3, ExpiredPayment = 4, MembershipChange = 5,
            NewOrder = 6, ProblemOrder = 7, UpdatedCreditCard = 8, UpdatedShipping = 9, VisitLimit = 10
        }

        [DataMember] public int Id { get; set; }
        [DataMember] public int CustomerId { get; set; }
        [DataMember] public AlertTypes AlertType { get; set; }
        [DataMember] public string NotificationXml { get; set; }
        [DataMember] public DateTime? Acknowledged { get; set; }
        [DataMember] public string AcknowledgedBy { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class Coupon
    {
        [Flags] public enum Entities { None = 0, All = -1 }
        [DataMember] public int Id { get; set; }
        [DataMember] public string Code { get; set; }
        [DataMember] public string Name { get; set; }
        [DataMember] public bool Active { get; set; }
        [DataMember] public DateTime StartDate { get; set; }
        [DataMember] public DateTime EndDate { get; set; }
        [DataMember] public Order.Channels Channels { get; set; }
        [DataMember] public int TimesRedeemed { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class CustomerCoupon
    {
        [DataMember] public int Id { get; set; }
        [DataMember] public int CustomerId { get; set; }
        [DataMember] public Coupon Coupon { get; set; }
        [DataMember] public DateTime? Used { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class DiscountReason
    {
        [DataMember] public string Code { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class DiscountRule
    {
        [Flags] public enum Entities { None = 0, DiscountReason = 1 }
        [DataMember] public int Id { get; set; }
        [DataMember] public string Code { get; set; }
        [DataMember] public string Name { get; set; }
        [DataMember] public string Type { get; set; }
        [DataMember] public string Scope { get; set; }
        [DataMember] public int Priority { get; set; }
        [DataMember] public decimal Amount { get; set; }
        [DataMember] public Order.Channels Channels { get; set; }
        [DataMember] public DiscountReason Reason { get; set; }
        [DataMember] public int TimesRedeemed { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class CustomerDiscounts
    {
        [DataMember] public Customer Customer { get; set; }
        [DataMember] public List<DiscountRule> Discounts { get; set; }
    }

    /// <summary>A program balance as the grid service also gives it (rule uid, code, name), with the legacy service's own fields.</summary>
    public class FrequentBuyerProgramBalance : lorlaVel.Connectors.Grid.FrequentBuyerProgramBalance
    {
        public int Id { get; set; }
        public string Code { get; set; }
        public string Name { get; set; }
        public decimal Quantity { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class FrequentBuyerProductBalance
    {
        [DataMember] public Guid ProductUid { get; set; }
        [DataMember] public string ProductCode { get; set; }
        [DataMember] public string ProductName { get; set; }
        [DataMember] public decimal Quantity { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class QuantityLimit
    {
        [DataMember] public string Code { get; set; }
        [DataMember] public decimal Limit { get; set; }
        [DataMember] public decimal Purchased { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class StoreInventory
    {
        [Flags] public enum Entities { None = 0 }
        [DataMember] public int ProductId { get; set; }
        [DataMember] public decimal Quantity { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public enum OrderStatus
    {
        [EnumMember] Suspended = 0,
        [EnumMember] Confirmed = 1,
        [EnumMember] Processed = 2,
        [EnumMember] Completed = 3,
        [EnumMember] Cancelled = 4,
    }

    [DataContract(Namespace = Ns.Value)]
    public enum PackageStatus
    {
        [EnumMember] Open = 0,
        [EnumMember] Packed = 1,
        [EnumMember] PickedUp = 2,
    }

    [DataContract(Namespace = Ns.Value)]
    public class Order
    {
        [Flags] public enum Entities { None = 0, Lines = 1, Packages = 2, Payments = 4, ShippingAddress = 8 }

        [Flags] public enum Channels { None = 0, POS = 1, Web = 2, DeliveryMethod = 4 }

        /// <summary>The order states under the order's own name (the same values as <see cref="OrderProcessing.OrderStatus"/>).</summary>
        public static class OrderStatus
        {
            public const OrderProcessing.OrderStatus Suspended = OrderProcessing.OrderStatus.Suspended;
            public const OrderProcessing.OrderStatus Confirmed = OrderProcessing.OrderStatus.Confirmed;
            public const OrderProcessing.OrderStatus Processed = OrderProcessing.OrderStatus.Processed;
            public const OrderProcessing.OrderStatus Completed = OrderProcessing.OrderStatus.Completed;
        }

        [DataMember] public int Id { get; set; }
        [DataMember] public int CustomerId { get; set; }
        [DataMember] public string Title { get; set; }
        [DataMember] public string Comment { get; set; }
        [DataMember] public OrderProcessing.OrderStatus Status { get; set; }
        [DataMember] public int ComplianceLevel { get; set; }
        [DataMember] public List<OrderLine> Lines { get; set; }
        [DataMember] public List<OrderPackage> Packages { get; set; }
        [DataMember] public List<OrderPayment> Payments { get; set; }
        [DataMember] public ShippingAddress ShippingAddress { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class OrderLine
    {
        [DataMember] public int Id { get; set; }
        [DataMember] public string LookupCode { get; set; }
        [DataMember] public string Description { get; set; }
        [DataMember] public decimal Price { get; set; }
        [DataMember] public decimal Quantity { get; set; }
        [DataMember] public decimal Discount { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class OrderPayment
    {
        [DataMember] public int Id { get; set; }
        [DataMember] public decimal Amount { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class OrderPackage
    {
        public enum PackageType { NoShipping = 0, Shipping = 1, Pickup = 2, Shipment = 3, Medium = 4, ClosedStore = 5 }

        [DataMember] public int Id { get; set; }
        [DataMember] public PackageType? Type { get; set; }
        [DataMember] public PackageStatus Status { get; set; }
        [DataMember] public bool? PickedUp { get; set; }
        [DataMember] public string PickupComment { get; set; }
        [DataMember] public int LocationId { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class OrderInfo
    {
        [DataMember] public decimal Subtotal { get; set; }
        [DataMember] public decimal Discount { get; set; }
        [DataMember] public decimal Total { get; set; }
    }

    /// <summary>Order amounts worked out on the client.</summary>
    public static class OrderCalcUtility
    {
        public static decimal TotalAmount(Order order)
        {
            decimal total = 0;
            if (order?.Lines != null)
                foreach (var line in order.Lines)
                    total += line.Price * line.Quantity - line.Discount;
            return total;
        }
    }

    [DataContract(Namespace = Ns.Value)]
    public class ShippingCarrier
    {
        [DataMember] public string Name { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class ShippingService
    {
        [DataMember] public string Name { get; set; }
        [DataMember] public ShippingCarrier ShippingCarrier { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class ShippingPrice
    {
        [DataMember] public ShippingService ShippingService { get; set; }
        [DataMember] public decimal ShippingCharge { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class ShippingOptions
    {
        [DataMember] public int LocationId { get; set; }
        [DataMember] public List<ShippingPrice> Prices { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class TaxDetail
    {
        [DataMember] public string TaxCode { get; set; }
        [DataMember] public decimal TaxRate { get; set; }
        [DataMember] public decimal Tax { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class Transaction
    {
        [Flags] public enum Entities { None = 0, TransactionLine = 1, Store = 2, TransactionPayment = 4 }
        [DataMember] public int Id { get; set; }
        [DataMember] public Guid Uid { get; set; }
        [DataMember] public int CustomerId { get; set; }
        [DataMember] public Guid CustomerUid { get; set; }
        [DataMember] public string AccountNumber { get; set; }
        [DataMember] public string ReferenceNumber { get; set; }
        [DataMember] public string ExternalKey { get; set; }
        [DataMember] public string Comment { get; set; }
        [DataMember] public DateTime? Created { get; set; }
        [DataMember] public int StoreId { get; set; }
        [DataMember] public Store Store { get; set; }
        [DataMember] public List<TransactionLine> TransactionLines { get; set; }
        [DataMember] public List<TransactionPayment> TransactionPayments { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class TransactionLine
    {
        [DataMember] public int Id { get; set; }
        [DataMember] public Guid Uid { get; set; }
        [DataMember] public string LookupCode { get; set; }
        [DataMember] public string Description { get; set; }
        [DataMember] public string ExternalKey { get; set; }
        [DataMember] public decimal Price { get; set; }
        [DataMember] public decimal Quantity { get; set; }
        [DataMember] public decimal Discount { get; set; }
        [DataMember] public decimal TransactionDiscount { get; set; }
        [DataMember] public decimal Tax { get; set; }
        [DataMember] public string ReasonCode { get; set; }
        [DataMember] public string ReturnReasonCode { get; set; }
        [DataMember] public string Comment { get; set; }
        [DataMember] public List<TaxDetail> TaxDetails { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class Tender
    {
        [DataMember] public int Id { get; set; }
        [DataMember] public string Code { get; set; }
        [DataMember] public string Title { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class TransactionPayment
    {
        [DataMember] public int TenderId { get; set; }
        [DataMember] public string TenderCode { get; set; }
        [DataMember] public Tender Tender { get; set; }
        [DataMember] public decimal Amount { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class TransactionReturn
    {
        [DataMember] public Guid Uid { get; set; }
        [DataMember] public Customer Customer { get; set; }
        [DataMember] public List<TransactionLine> TransactionLines { get; set; }
        [DataMember] public List<TransactionPayment> TransactionPayments { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class VisitType
    {
        [Flags] public enum Entities { None = 0 }
        [DataMember] public int Id { get; set; }
        [DataMember] public string Code { get; set; }
        [DataMember] public string Description { get; set; }
        [DataMember] public bool Active { get; set; }
    }

    [DataContract(Namespace = Ns.Value)]
    public class VisitTransaction
    {
        [Flags] public enum Entities { None = 0, Store = 1, VisitType = 2 }
        [DataMember] public int Id { get; set; }
        [DataMember] public int CustomerId { get; set; }
        [DataMember] public DateTime? Created { get; set; }
        [DataMember] public Device Device { get; set; }
        [DataMember] public string ExternalId { get; set; }
        [DataMember] public string ExternalUser { get; set; }
        [DataMember] public int Quantity { get; set; }
        [DataMember] public VisitType VisitType { get; set; }
    }
}
