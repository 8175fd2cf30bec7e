/*
 * Holds the per-sale state the connector collects while a register transaction is open: customer
 * and order identifiers, header texts, shipping choices, loyalty and gift-card tender data,
 * per-line pricing and a cart token. One shared instance is reached through Current, which creates
 * it on first read. InitializeCurrent replaces that instance with a fresh object, so every value
 * set on the old one is dropped at that point. Gift-card activity is recorded in
 * GiftCardTransactionList and netted per card by CalcGiftCardTransByCard.
 */
using System;
using System.Collections.Generic;

using lorlaVel.Connectors.LoyaltyEngine;
using LorlaVel.VSFramework.OrderProcessing;

namespace LorlaVel.POSConnector.RMS
{
    public class POSTransInfo
    {
        /// <summary>
        /// Stays null until SetChannel is called, and GetChannelOrDefault falls back to the
        /// caller's channel while it is null.
        /// </summary>
        private Channel _channel = null;
        /// <summary>
        /// The shared instance behind Current; InitializeCurrent overwrites it rather than clearing
        /// its fields.
        /// </summary>
        private static POSTransInfo _current = null;

        #region Public Properties
        public bool BlankHeader { get; set; }
        public int RMSCustomerId { get; set; }
        public int OrderId { get; set; }
        public OrderComplianceFlags ComplianceFlags { get; set; }
        public bool IsGift { get; set; }
        public string CustomCode1 { get; set; }
        public string CustomCode2 { get; set; }
        public string CustomCode3 { get; set; }
        public string CustomCode4 { get; set; }
        public string Comment { get; set; }
        public string GiftComment { get; set; }
        public string Instructions { get; set; }
        public bool UpdateBalances { get; set; }
        public string ReceiptEmail { get; set; }
        public DateTime ShipDate { get; set; }
        public string LoyaltyReferenceNumber { get; set; }
        public TransactionReturn TransReturn { get; set; }
        /// <summary>
        /// The loyalty customer the VB hooks loaded for this sale, and the cart token they keep.
        /// </summary>
        public LorlaVel.VSFramework.OrderProcessing.Customer LoadedCustomer { get; set; }
        public string Token { get; set; }
        /// <summary>
        /// Creates an instance with default values on first read if InitializeCurrent has not run,
        /// so callers never get null.
        /// </summary>
        public static POSTransInfo Current
        {
            get
            {
                if (_current == null)
                {
                    _current = new POSTransInfo();
                }
                return _current;
            }
        }
        /// <summary>
        /// Starts a new sale by swapping in a new instance; code holding the previous reference
        /// keeps the old object, which no longer matches Current.
        /// </summary>
        public static void InitializeCurrent(bool blankHeader)
        {
            _current = new POSTransInfo { BlankHeader = blankHeader };
        }

        public static void InitializeCurrent()
        {
            InitializeCurrent(false);
        }

        /// <summary>
        /// Created once per instance and getter-only, so callers can add and remove entries but
        /// cannot replace the dictionary; a new sale gets an empty one through InitializeCurrent.
        /// </summary>
        public IDictionary<string, LinePricing> LinePricing { get; } = new Dictionary<string, LinePricing>();
        #endregion

        #region Constructor
        /// <summary>
        /// Starts with an empty gift-card list so CalcGiftCardTransByCard can iterate without a
        /// null check, and with the Medium package type.
        /// </summary>
        public POSTransInfo()
        {
            GiftCardTransactionList = new List<Core.TenderTransaction>(0);
            PackageType = OrderPackage.PackageType.Medium;
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Returns the channel given to SetChannel, or defaultChannel when none has been set or it
        /// was set to null.
        /// </summary>
        public Channel GetChannelOrDefault(Channel defaultChannel)
        {
            if (_channel == null)
            {
                return defaultChannel;
            }
            return _channel;
        }

        public void SetChannel(Channel channel)
        {
            _channel = channel;
        }

        public void SetToken(string token)
        {
            Token = token;
        }

        #endregion

        #region Internal Properties
        public LorlaVel.VSFramework.OrderProcessing.ShippingPrice ShippingPrice { get; set; }
        public LorlaVel.VSFramework.OrderProcessing.ShippingAddress ShippingAddress { get; set; }
        public LorlaVel.VSFramework.OrderProcessing.Location FulfillmentLocation { get; set; }

        public bool GiftCardTender { get; set; }
        public bool LoyaltyTender { get; set; }
        public decimal LoyaltyTenderAmount { get; set; } = 0;
        public OrderPackage.PackageType PackageType { get; set; }

        public List<Core.TenderTransaction> GiftCardTransactionList { get; set; }
        #endregion

        #region Internal Methods
        /// <summary>
        /// Nets all recorded gift-card actions for one card number: Sale and AddReload add the
        /// amount, Redeem subtracts it, and other actions are ignored. Example: a Sale of 50 and a
        /// Redeem of 20 on the same card give 30, and a card with no entries gives 0.
        /// </summary>
        public decimal CalcGiftCardTransByCard(string cardNumber)
        {
            decimal retVal = 0;
            foreach (Core.TenderTransaction giftCardTransaction in this.GiftCardTransactionList)
            {
                // Card numbers match ignoring case, so "ab12" and "AB12" count as the same card.
                if (String.Compare(giftCardTransaction.Number, cardNumber, StringComparison.InvariantCultureIgnoreCase) == 0)
                {
                    switch (giftCardTransaction.Action)
                    {
                        case Core.TenderActions.Sale:
                        case Core.TenderActions.AddReload:
                            retVal += giftCardTransaction.Amount;
                            break;
                        case Core.TenderActions.Redeem:
                            retVal -= giftCardTransaction.Amount;
                            break;

                    }
                }
            }
            return retVal;
        }
        #endregion


    }
}
