/*
 * Entity that also carries an integer Id and an external identifier.
 */
namespace lorlaVel
{
    public interface IEntityExternal : IEntity
    {
        int Id { get; set; }
        string ExternalId { get; set; }
    }
}
