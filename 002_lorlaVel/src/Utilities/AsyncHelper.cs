using System;
using System.Threading.Tasks;

namespace lorlaVel.Utilities
{
    /// <summary>
    /// Runs an async call to its end from synchronous code. The call runs on the thread pool, so
    /// a caller on a UI thread does not deadlock on its own context.
    /// </summary>
    public static class AsyncHelper
    {
        public static T RunSync<T>(Func<Task<T>> func)
        {
            return Task.Run(func).GetAwaiter().GetResult();
        }

        public static void RunSync(Func<Task> func)
        {
            Task.Run(func).GetAwaiter().GetResult();
        }
    }
}
