using System;
using System.IO;
using LorlaVel.POSConnector.Core;
using lorlaVel.Utilities;

namespace LorlaVel.Tests.Core
{
    /// <summary>
    /// A fresh settings folder for one test, and the connector settings as a locked device would
    /// hold them against the loyalty stand-in.
    /// </summary>
    static class CoreSettings
    {
        public static ConnectorSettings Fresh()
        {
            var dir = Path.Combine(Path.GetTempPath(), "lorlavel-core-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            Environment.SetEnvironmentVariable("LORLAVEL_SETTINGS_DIR", dir);
            ConnectorSettings.Initialize("Core tests");
            return ConnectorSettings.Current;
        }

        public static ConnectorSettings Locked(LoyaltyServiceFixture service)
        {
            var settings = Fresh();
            settings.LoginDomain = LoyaltyServiceFixture.LoginDomain;
            settings.DeviceKey = LoyaltyServiceFixture.DeviceKey;
            settings.AccessKey = new EncryptDecrypt().EncryptData(LoyaltyServiceFixture.AccessKey);
            settings.OverrideDomainUrl = service.BaseUrl;
            settings.OverrideLegacyUrl = "http://127.0.0.1:" + (service.Port + 1);
            settings.Save();
            return settings;
        }
    }
}
