using System;

namespace lorlaVel
{
    /// <summary>
    /// The SDK's own failure; the message is a composite format filled from the arguments.
    /// </summary>
    public class lorlaVelException : Exception
    {
        public lorlaVelException(string format, params object[] args)
            : base(args == null || args.Length == 0 ? format : string.Format(format, args))
        {
        }
    }
}
