/*
 * Tests that the connector's settings classes save to, and load from, the folder named by the
 * LORLAVEL_SETTINGS_DIR environment variable. Each test first points that variable at a new empty
 * temp folder and saves values through ConnectorSettings, RMSConnectorSettings or
 * ConnectorUserSettings. It then reads them back through new instances or a new Initialize. Moving
 * to another empty folder shows that the values live in the folder, not in the process.
 */
using System;
using System.Collections.Generic;
using System.IO;
using LorlaVel.POSConnector.Core;
using LorlaVel.POSConnector.RMS.Configuration;
using Xunit;

namespace LorlaVel.Tests.Framework
{
    /// <summary>
    /// The connector's settings classes keep their values per level (Global, Machine, CurrentUser)
    /// in the settings folder, and read back what was saved there.
    /// </summary>
    public class SettingsTests
    {
        /// <summary>
        /// Sets the variable for the whole process, so every settings load and save after the call
        /// uses the new folder until the next call.
        /// </summary>
        private static string FreshFolder()
        {
            var dir = Path.Combine(Path.GetTempPath(), "lorlavel-settings-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            Environment.SetEnvironmentVariable("LORLAVEL_SETTINGS_DIR", dir);
            return dir;
        }

        [Fact]
        public void ValuesOfEachLevelAreSavedAndReadBack()
        {
            FreshFolder();
            ConnectorSettings.Initialize("settings test");
            ConnectorSettings.Current.LoginDomain = "demo";
            ConnectorSettings.Current.Save();

            var machine = new RMSConnectorSettings { LoyaltyTenderName = "Points", PointsSessionVariable = 7, VATEnabled = true };
            machine.Save();

            var user = new ConnectorUserSettings { SearchColumnsDisplayed = new List<string> { "City", "Zip" }, SearchMaximumRows = 50 };
            user.Save();

            // Initializing again reads from the folder, so the domain seen here is the one saved
            // above.
            ConnectorSettings.Initialize("settings test");
            Assert.Equal("demo", ConnectorSettings.Current.LoginDomain);

            var machineAgain = new RMSConnectorSettings();
            machineAgain.Load();
            Assert.Equal("Points", machineAgain.LoyaltyTenderName);
            Assert.Equal(7, machineAgain.PointsSessionVariable);
            Assert.True(machineAgain.VATEnabled);

            var userAgain = new ConnectorUserSettings();
            userAgain.Load();
            Assert.Equal(new List<string> { "City", "Zip" }, userAgain.SearchColumnsDisplayed);
            Assert.Equal(50, userAgain.SearchMaximumRows);

            // Another settings folder holds none of it: every value is its default again.
            FreshFolder();
            var elsewhere = new RMSConnectorSettings();
            elsewhere.Load();
            // These are the class defaults, since nothing was saved in the new folder.
            Assert.Equal("Loyalty Program", elsewhere.LoyaltyTenderName);
            Assert.Equal(2, elsewhere.PointsSessionVariable);
        }

        [Fact]
        public void LoadDropsUnsavedChanges()
        {
            FreshFolder();
            var settings = new RMSConnectorSettings { GiftCardTenderName = "Store Card" };
            settings.Save();

            settings.GiftCardTenderName = "Changed but cancelled";
            // Load overwrites the unsaved in-memory value with the one saved before it.
            settings.Load();

            Assert.Equal("Store Card", settings.GiftCardTenderName);
        }
    }
}
