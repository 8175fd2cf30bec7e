/*
 * Base for hook implementations: passes the loyalty client and raw RMS session to Guard.NotNull,
 * then gives subclasses the client and a POSSession wrapped around that session.
 */
using LorlaVel.POSConnector.Core;
using LorlaVel.POSConnector.RMS.RMSWrappers;
using lorlaVel.Utilities;

namespace LorlaVel.POSConnector.RMS.HookProcessing
{
    public abstract class BaseHookImpl
    {
        public const string FullConnectorTitle  = "lorlaVel POS Connector for RMS";
        public const string ShortConnectorTitle = "lorlaVel POS Connector";

        protected BaseHookImpl(ILoyaltyClient client, object rmsSession)
        {
            Guard.NotNull(client, "client");
            Guard.NotNull(rmsSession, "rmsSession");

            this.Client = client;
            // The untyped RMS session is wrapped once here, so subclasses work with POSSession.
            this.Session = new POSSession(rmsSession);
        }

        /// <summary>
        /// Both properties are set only in the constructor; subclasses can read them but not
        /// replace them.
        /// </summary>
        protected POSSession       Session { get; private set; }
        protected ILoyaltyClient   Client  { get; private set; }
    }
}
