/*
 * Base contract: every entity has a non-nullable Guid identifier.
 */
using System;

namespace lorlaVel
{
    public interface IEntity
    {
        Guid Uid { get; set; }
    }
}
