/*
 * Declares a Register configuration page, numbered 2 and exposed to other extensions, that keeps
 * only the IConfiguration it is given and builds no controls.
 */
using LorlaVel.POSConnector.Core;

namespace LorlaVel.POSConnector.RMS.Configuration
{
    [ExtensionConfigPage("Register", RequireAdmin = true, ExposeToOtherExtensions = true, PageNumber = 2)]
    public class RegisterConfig
    {
        private IConfiguration _config;
        
        public RegisterConfig(IConfiguration config)
        {
            _config = config;
        }
    }
}
