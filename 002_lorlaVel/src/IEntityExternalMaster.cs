/*
 * Extends IEntityExternal with a required read-write 64-bit Revision property.
 */
using System;

namespace lorlaVel
{
    public interface IEntityExternalMaster: IEntityExternal, IEntity
    {
        System.Int64 Revision
        {
            get;
            set;
        }

    }
}
