/*
 * Argument checks that return quietly or throw. Callers pass the parameter's name, for example
 * with nameof, and the exception reports it.
 */
using System;

namespace lorlaVel.Utilities
{
    /// <summary>
    /// Argument checks that throw the framework's argument exceptions.
    /// </summary>
    public static class Guard
    {
        public static void NotNull(object value, string name, string message = null)
        {
            if (value == null)
                throw message == null ? new ArgumentNullException(name) : new ArgumentNullException(name, message);
        }

        public static void NotNullOrWhitespace(string value, string name, string message = null)
        {
            // Null, empty and whitespace-only strings all fail. With no message, name "code" gives
            // "code must have a value."
            if (string.IsNullOrWhiteSpace(value))
                throw new ArgumentException(message ?? name + " must have a value.", name);
        }
    }
}
