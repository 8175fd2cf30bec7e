using System;

namespace LorlaVel.POSConnector.Core
{
    /// <summary>
    /// A delegate containing the event detail of the configuration settings being changed.
    /// </summary>
    public delegate void ConfigurationChangedEventHandler(object sender, ConfigurationChangedEventArgs e);

    /// <summary>
    /// Tells handlers whether the connector should be online after the change.
    /// </summary>
    public class ConfigurationChangedEventArgs : EventArgs
    {
        public bool ConnectorOnline { get; set; }
    }
}
