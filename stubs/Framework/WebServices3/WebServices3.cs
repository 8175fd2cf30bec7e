// Stand-in for the few Microsoft Web Services Enhancements 3.0 types (Microsoft.Web.Services3) that 007's
// SOAP proxies use: the client protocol base with its policy, credential and request context. WSE 3.0 isn't
// served on NuGet; the proxies built on this base (OrderProcessingWse, ReferenceEntityMgmtWse) reach the
// order-processing service through its WCF client, sending the username token's user name as device key.
using System.Collections.Generic;

namespace Microsoft.Web.Services3
{
    using Microsoft.Web.Services3.Design;
    using Microsoft.Web.Services3.Security.Tokens;

    public abstract class WebServicesClientProtocol
    {
        private readonly SoapContext _requestSoapContext = new SoapContext();

        public string Url { get; set; }

        public Design.Policy Policy { get; private set; }

        public SecurityToken ClientCredential { get; private set; }

        public SoapContext RequestSoapContext => _requestSoapContext;

        public void SetPolicy(Design.Policy policy)
        {
            Policy = policy;
        }

        public void SetClientCredential<TSecurityToken>(TSecurityToken token) where TSecurityToken : SecurityToken
        {
            ClientCredential = token;
        }
    }

    public class SoapContext
    {
        public Security.Security Security { get; } = new Security.Security();
    }
}

namespace Microsoft.Web.Services3.Security
{
    public class Security
    {
        public Utility.Timestamp Timestamp { get; } = new Utility.Timestamp();
    }
}

namespace Microsoft.Web.Services3.Security.Utility
{
    public class Timestamp
    {
        public int TtlInSeconds { get; set; } = 300;
    }
}

namespace Microsoft.Web.Services3.Security.Tokens
{
    public enum PasswordOption
    {
        SendNone,
        SendHashed,
        SendPlainText,
    }

    public abstract class SecurityToken
    {
    }

    public class UsernameToken : SecurityToken
    {
        public UsernameToken(string username, string password, PasswordOption passwordOption)
        {
            Username = username;
            Password = password;
            PasswordOption = passwordOption;
        }

        public string Username { get; }
        public string Password { get; }
        public PasswordOption PasswordOption { get; }
    }
}

namespace Microsoft.Web.Services3.Design
{
    public abstract class PolicyAssertion
    {
    }

    /// <summary>Username token sent over a secure transport.</summary>
    public class UsernameOverTransportAssertion : PolicyAssertion
    {
    }

    public class Policy
    {
        public Policy(PolicyAssertion[] assertions)
        {
            Assertions = new List<PolicyAssertion>(assertions);
        }

        public IList<PolicyAssertion> Assertions { get; }
    }
}

namespace Microsoft.Web.Services3.Policy
{
    /// <summary>007's settings import this namespace without using a type from it.</summary>
    public static class PolicyNamespace
    {
    }
}
