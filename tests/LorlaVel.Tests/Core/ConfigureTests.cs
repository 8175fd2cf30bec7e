using System;
using System.Linq;
using System.Windows.Forms;
using LorlaVel.POSConnector.Core;
using LorlaVel.POSConnector.Core.Configuration;
using lorlaVel.Utilities;
using Xunit;

namespace LorlaVel.Tests.Core
{
    /// <summary>
    /// Job 4: the configuration screen locks the device against the loyalty stand-in, keeps the
    /// settings and enables or disables the connector.
    /// </summary>
    [Collection(LoyaltyServiceFixture.Collection)]
    public class ConfigureTests
    {
        readonly LoyaltyServiceFixture _service;

        public ConfigureTests(LoyaltyServiceFixture service)
        {
            _service = service;
        }

        /// <summary>
        /// Answers the next message box with the given button, as the cashier would, from a timer
        /// that runs inside the message box's own loop.
        /// </summary>
        static Func<bool> AnswerMessageBox(string button)
        {
            // The returned closure captures this flag, which is how the caller's Pump condition
            // learns that the box has been answered.
            var answered = false;
            // A Windows Forms timer ticks on the UI thread through the message queue, so it still
            // fires while a message box's own modal loop is running.
            var timer = new System.Windows.Forms.Timer { Interval = 50 };
            timer.Tick += (s, e) =>
            {
                // The box is found by the runtime type name of its form. A tick that comes before
                // the box is visible just returns, and the timer tries again 50 ms later.
                var box = Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Visible && f.GetType().Name == "MessageBoxForm");
                if (box == null)
                    return;
                // The timer stops before the click, so a later tick cannot press a button on a
                // second box.
                timer.Stop();
                answered = true;
                // Captions can hold "&" mnemonics, so "&Yes" is compared as "Yes". First throws if
                // no button matches.
                box.Controls.OfType<Button>().First(b => b.Text.Replace("&", "") == button).PerformClick();
            };
            timer.Start();
            return () => answered;
        }

        [Fact]
        public void LockingTheDeviceSavesTheEncryptedAccessKeyAndRegisters()
        {
            using var ui = new UiContext();
            var settings = CoreSettings.Fresh();
            settings.OverrideDomainUrl = _service.BaseUrl;
            settings.Save();
            var client = new LoyaltyClient(settings);

            using (var form = new ConfigurationForm(client))
            using (new FormDriver()
                .Then<ConfigurationForm>(f =>
                {
                    FormDriver.Find<TextBox>(f, "domainText").Text = LoyaltyServiceFixture.LoginDomain;
                    FormDriver.Find<TextBox>(f, "keyText").Text = LoyaltyServiceFixture.DeviceKey;
                    FormDriver.Find<Button>(f, "lockDeviceButton").PerformClick();
                }))
            {
                // The timer is armed before Show, so it is already running when the lock
                // confirmation appears.
                var locked = AnswerMessageBox("OK");
                form.Show();
                FormDriver.Pump(() => locked() && client.Online);
            }

            Assert.True(client.EnabledAndOnline);
            // Re-initializing reads the saved settings back from the test folder instead of
            // reusing the object in memory.
            ConnectorSettings.Initialize("reloaded");
            var saved = ConnectorSettings.Current;
            Assert.Equal(LoyaltyServiceFixture.LoginDomain, saved.LoginDomain);
            Assert.Equal(LoyaltyServiceFixture.DeviceKey, saved.DeviceKey);
            Assert.NotEqual("", saved.AccessKey);
            // The saved access key is encrypted, and decrypting it must give back the key the
            // client holds.
            Assert.Equal(client.AccessKey, new EncryptDecrypt().DecryptData(saved.AccessKey));
        }

        [Fact]
        public void DisablingIsKeptInTheSettingsForTheNextClient()
        {
            using var ui = new UiContext();
            // These settings are already locked against the fixture, so the form starts from a
            // device that can be disabled.
            var client = new LoyaltyClient(CoreSettings.Locked(_service));

            using (var form = new ConfigurationForm(client))
            using (new FormDriver()
                .Then<ConfigurationForm>(f => FormDriver.Find<Button>(f, "disableDeviceButton").PerformClick()))
            {
                var answered = AnswerMessageBox("Yes");
                form.Show();
                FormDriver.Pump(() => answered() && !client.Enabled);
            }

            ConnectorSettings.Initialize("reloaded");
            Assert.True(ConnectorSettings.Current.OverrideDisable);
            // A new client built from the reloaded settings must also come up disabled.
            Assert.False(new LoyaltyClient(ConnectorSettings.Current).Enabled);
        }
    }
}
