namespace LorlaVel.POSConnector.Core
{
    /// <summary>
    /// A delegate containing the event detail of the configuration settings being changed.
    /// </summary>
    public delegate void ConfigurationChangedEventHandler(object sender, ConfigurationChangedEventArgs e);
}
