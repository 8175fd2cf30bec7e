namespace lorlaVel
{
    /// <summary>
    /// One external system's id for an entity.
    /// </summary>
    public class SystemExternalId
    {
    }
}
