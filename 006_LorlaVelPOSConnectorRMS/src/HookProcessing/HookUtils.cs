/*
 * Holds shared string constants: lookup codes for shipping service, sales tax, loyalty tender and
 * gift card tender, plus the long and short connector titles.
 */
namespace LorlaVel.POSConnector.RMS.HookProcessing
{
    public class HookUtils
    {
        public const string ShipServiceLookupCode = "POS.ShippingService";
        public const string SalesTaxLookupCode = "POS.SalesTax";
        public const string LoyaltyTenderLookupCode = "POS.LoyaltyTender";
        public const string GiftCardTenderLookupCode = "POS.GiftCardTender";
        public const string FullConnectorTitle = "lorlaVel POS Connector for RMS";
        public const string ShortConnectorTitle = "lorlaVel POS Connector";
    }
}
