using LorlaVel.POSConnector.Core;
using LorlaVel.VSFramework.Base.Configuration;

namespace LorlaVel.POSConnector.RMS.Configuration
{
    /// <summary>
    /// Connector settings stored at machine level.
    /// </summary>
    public class RMSConnectorSettings : Settings
    {
        private static RMSConnectorSettings _instance;
        
        public RMSConnectorSettings() : base(Settings.Level.Machine)
        {
        }

        /// <summary>
        /// Lazily created singleton that is loaded once on first access. Creation is not locked, so
        /// concurrent first calls may each build and load an instance.
        /// </summary>
        public static RMSConnectorSettings Current
        {
            get
            {
                if (_instance != null) return _instance;
                _instance = new RMSConnectorSettings();
                _instance.Load();
                return _instance;
            }
        }
    }
}
