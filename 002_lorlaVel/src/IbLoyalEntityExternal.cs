/*
 * Contract for objects that carry a single external identifier string.
 */
namespace lorlaVel
{
    public interface IbLoyalEntityExternal
    {
        string ExternalId { get; set; }
    }
}
