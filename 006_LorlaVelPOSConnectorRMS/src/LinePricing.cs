namespace LorlaVel.POSConnector.RMS
{
  /// <summary>
  /// The pricing kept for one line of the sale in progress (POSTransInfo.LinePricing, by entry
  /// key).
  /// </summary>
  public class LinePricing
  {
  }
}
