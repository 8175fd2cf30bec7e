namespace LorlaVel.POSConnector.Core
{
    /// <summary>
    /// Undefined is zero, so an unset tender type is never Gift.
    /// </summary>
    public enum TenderTransactionType
    {
        Undefined = 0,
        Gift = 1,
        Loyalty = 2
    }
}
