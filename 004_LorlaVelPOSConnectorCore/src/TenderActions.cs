namespace LorlaVel.POSConnector.Core
{
    /// <summary>
    /// Undefined is zero, the default of an uninitialised action.
    /// </summary>
    public enum TenderActions
    {
        Undefined = 0,
        Activate = 1,
        Credit = 2,
        Charge = 3,
        Balance = 4,
        Void = 5
    }
}
