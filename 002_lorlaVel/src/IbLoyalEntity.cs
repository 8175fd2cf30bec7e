/*
 * Unlike IEntity, Uid here is nullable; reference entities add a Code.
 */
using System;

namespace lorlaVel
{
    public interface IbLoyalEntity
    {
        Guid? Uid { get; set; }
    }

    public interface IbLoyalReferenceEntity : IbLoyalEntity
    {
        string Code { get; set; }
    }
}
