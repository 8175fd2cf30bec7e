namespace LorlaVel.LoyaltyEngine
{
    /// <summary>
    /// What a loyalty client needs from its settings to reach the services for one device.
    /// </summary>
    public interface IClientSettings
    {
        string LoginDomain { get; }
        string DeviceKey { get; }
        string AccessKey { get; }
    }
}
