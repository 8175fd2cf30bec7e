using lorlaVel.Connectors.LoyaltyEngine;

namespace LorlaVel.POSConnector.RMS
{
  /// <summary>
  /// Outcome of resolving an RMS account to a loyalty customer; Customer is set only when
  /// resolved, Message says why not otherwise.
  /// </summary>
  public class CustomerResolution
  {
    public enum ResolutionStatus
    {
      None = 0,
      Resolved,
      NotFound,
      Cancelled,
      CloseAppOrder,
      Error
    }

    public ResolutionStatus Status { get; set; }
    public Customer Customer { get; set; }
    public string Message { get; set; }
  }
}
