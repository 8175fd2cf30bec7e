/*
 * Extends EntityExternal with the read-write 64-bit Revision that IEntityExternalMaster requires.
 */
using System;

namespace lorlaVel
{
    public class EntityExternalMaster : EntityExternal, IEntityExternalMaster, IEntityExternal, IEntity
    {
        public   System.Int64 Revision
        {
            get;
            set;
        }
    }
}
