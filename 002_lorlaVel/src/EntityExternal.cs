using System;

namespace lorlaVel
{
    /// <summary>
    /// An entity known by its Uid, a numeric id and the id an external system gives it.
    /// </summary>
    public class EntityExternal : IEntityExternal, IEntity
    {
        public Guid Uid { get; set; }
        public int Id { get; set; }
        public string ExternalId { get; set; }
    }
}
