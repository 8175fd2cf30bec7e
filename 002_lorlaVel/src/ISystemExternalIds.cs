/*
 * Contract for objects that hold a collection of SystemExternalId values.
 */
using System.Collections.Generic;

namespace lorlaVel
{
    public interface ISystemExternalIds
    {
        ICollection<SystemExternalId> ExternalIds { get; set; }
    }

}
