/*
 * Declares an internal exception type that carries no message or data of its own.
 */
using System;

namespace LorlaVel.POSConnector.Core
{
   internal class NotRegisteredException : Exception
   {
      public NotRegisteredException()
      {
      }
   }
}
