namespace LorlaVel.POSConnector.Core
{
    /// <summary>
    /// A delegate containing the event detail of a customer's account being fetched.
    /// </summary>
    public delegate void BeforeSelectCustomerEventHandler(object sender, BeforeCustomerChangeEventArgs e);
}
