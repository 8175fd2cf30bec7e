using System.Reflection;
using LorlaVel.POSConnector.Core;

namespace LorlaVel.POSConnector.RMS
{
  /// <summary>
  /// Holds the one loyalty client of the process. Every hook, in 006 and in the VB hooks, reads it
  /// here, so the cart, customer and registration state is shared between them.
  /// </summary>
  public static class CompositeRoot
  {
    private static readonly string AppVersion = "POS Connector for RMS v" + Assembly.GetExecutingAssembly().GetName().Version;
    private static readonly object Sync = new object();
    private static ILoyaltyClient _client;

    /// <summary>
    /// Built on first read, after the connector settings have been initialized (they are
    /// initialized here when no hook has done it yet).
    /// </summary>
    public static ILoyaltyClient Client
    {
      get
      {
        lock (Sync)
        {
          if (_client == null)
          {
            if (ConnectorSettings.Current == null)
              ConnectorSettings.Initialize(AppVersion);
            _client = new LoyaltyClient(ConnectorSettings.Current);
          }
          return _client;
        }
      }
    }
  }
}
