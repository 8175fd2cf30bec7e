/*
 * Stores the connector's device key and password, the web-service address choice and the quick-set
 * button list in the framework Settings store. Each value sits under a fixed string key, which
 * must stay the same for existing stored values to be read back. One shared instance is created
 * and loaded on first use of Current. The config tabs change that instance in memory, then Save it
 * on OK or Load it again on Cancel to drop the edits.
 */
using System.Collections.Generic;
using System.IO;
using Microsoft.Win32;
using System.Security.Cryptography;

using LorlaVel.VSFramework;
using LorlaVel.VSFramework.MediaObjects;
using LorlaVel.VSFramework.Reporting;
using LorlaVel.VSFramework.Configuration;
using LorlaVel.VSFramework.Logging;
using LorlaVel.VSFramework.Controls;
using LorlaVel.VSFramework.MediaObjects.Services;


namespace LorlaVel.POSConnector
{
    public class ConnectorSettings : Settings
    {
        private static FileSystemWatcher _watcher;
        private static ConnectorSettings _instance;

        public ConnectorSettings() : base(Level.Machine)
        { }

        public static ConnectorSettings Current
        {
            get
            {
                // Created and loaded only on first access. Later calls return the same object, so
                // unsaved edits are seen by every caller.
                if (_instance == null)
                {
                    _instance = new ConnectorSettings();
                    _instance.Load();
                }

                return _instance;
            }
        }

        public string DeviceKey
        {
            get { return (string)GetValue("DeviceKey", ""); }
            set { SetValue("DeviceKey", value); }
        }

        public string DevicePassword
        {
            get { return (string)GetValue("DevicePassword", ""); }
            set { SetValue("DevicePassword", value); }
        }

        public bool UseDefaultUrl
        {
            get { return (bool)GetValue("UseDefaultUrl", true); }
            set { SetValue("UseDefaultUrl", value); }
        }

        public string CustomUrl
        {
            get { return (string)GetValue("CustomUrl", ""); }
            set { SetValue("CustomUrl", value); }
        }

        public List<string> CustomerQuickSetButtons
        {
            get
            {
                return (List<string>)base.GetValue("CustomerQuickSetButtons", new List<string>());
            }
            set
            {
                base.SetValue("CustomerQuickSetButtons", value);
            }
        }
    }
}
