/*
 * Adds IsEmpty to Guid; it is true only for Guid.Empty.
 */
using System;

namespace lorlaVel.Utilities
{
    public static class GuidExtensions
    {
        public static bool IsEmpty(this Guid value)
        {
            return value == Guid.Empty;
        }
    }
}
