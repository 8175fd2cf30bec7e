namespace lorlaVel
{
    /// <summary>
    /// One external system's id for an entity.
    /// </summary>
    public class SystemExternalId
    {
        public string SystemCode { get; set; }
        public string ExternalId { get; set; }
    }
}
