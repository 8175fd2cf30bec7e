namespace LorlaVel.POSConnector.Core
{
    /// <summary>
    /// Undefined is zero, so an unset tender type is never Gift. The second group are the names
    /// the hooks use for the same types.
    /// </summary>
    public enum TenderTransactionType
    {
        Undefined = 0,
        Gift = 1,
        Loyalty = 2,

        None = Undefined,
        GiftCard = Gift,
        LoyaltyCurrency = Loyalty,
        LoyaltyTender = Loyalty,
        LoyaltyInquire = Loyalty
    }
}
