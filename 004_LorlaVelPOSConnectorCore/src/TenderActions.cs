namespace LorlaVel.POSConnector.Core
{
    /// <summary>
    /// Undefined is zero, the default of an uninitialised action. The second group are the names
    /// the hooks use for the same actions.
    /// </summary>
    public enum TenderActions
    {
        Undefined = 0,
        Activate = 1,
        Credit = 2,
        Charge = 3,
        Balance = 4,
        Void = 5,

        None = Undefined,
        Sale = Activate,
        AddReload = Credit,
        Reduce = Credit,
        Redeem = Charge,
        Use = Charge
    }
}
