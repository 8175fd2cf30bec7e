/*
 * Links this machine's register number, read from the point-of-sale registry, to the device id
 * held by another extension's "Device" object, and records the pair in the b_Device table.
 * ValidateOK looks for an unrecognised register or an existing link to a different device. When
 * showReason is true it asks the user before going on. ProcessOK then replaces the table row for
 * the register.
 */
using System;
using System.Windows.Forms;
using System.Reflection;
using Microsoft.Win32;

using LorlaVel.VSFramework.Configuration;
using LorlaVel.VSFramework.Data;
using LorlaVel.VSFramework.Entities;
using LorlaVel.VSFramework.Mapper;
using LorlaVel.POSConnector.Core;

namespace LorlaVel.POSConnector
{
    /// <summary>
    /// Registered as an admin-only page that other extensions can see.
    /// </summary>
    [ExtensionConfigPage("Register", RequireAdmin = true, ExposeToOtherExtensions = true)]
    public class RegisterConfig 
    {
        private IConfiguration _config;

        public RegisterConfig(IConfiguration config)
        {
            _config = config;
        }

        /// <summary>
        /// When showReason is false, returns false wherever a question would otherwise be asked. A
        /// register number of 0 means the registry gave none; answering Yes lets the check
        /// continue, and the later lookup then uses RegisterId 0.
        /// </summary>
        public bool ValidateOK(bool showReason)
        {
            object device = _config.RequestExtensionObject("Device");
            int registerId = this.GetRegisterIdFromRegistry();

            if (registerId == 0) // is the PC recognized as a POS terminal
            {
                if (showReason == false)
                {
                    return false;
                }
                else
                {
                    DialogResult result = MessageBox.Show(_config.GetOwnerWindow(),
                            "This machine was not recognized as an RMS Register.  The lorlaVel Store Connector will not upload transactions for this device.  Do you want to configure this device?",
                            "lorlaVel POS Connector for RMS", MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                    if (result == DialogResult.No)
                    {
                        return false;
                    }
                }
            }

            // The device object's type is not referenced here, so its DeviceId property is read by
            // reflection and unboxed as an int.
            PropertyInfo prop = device.GetType().GetProperty("DeviceId");

            int deviceId = (int)prop.GetValue(device, null);

            if (deviceId != 0)
            {
                using (DataAccess dataAccess = new DataAccess(DbTransactionScope.Support))
                {
                    object oExistingId = dataAccess.ExecuteScalar(string.Format("SELECT LorlaVelID FROM b_Device WHERE RegisterId = {0}", registerId));
                    // There is a conflict only when a row holds an int id different from this
                    // device's. No row, or the same id, passes. For example, stored 12 with device
                    // 15 asks the user, while stored 15 passes.
                    if (oExistingId != null && oExistingId is int && (int)oExistingId != deviceId)
                    {
                        if (!showReason)
                        {
                            return false;
                        }
                        else
                        {
                            DialogResult result = MessageBox.Show(_config.GetOwnerWindow(),
                                string.Format("This register is already associated with lorlaVel device {0}.  Do you want to link this register to a new device?", oExistingId),
                                "lorlaVel POS Connector for RMS", MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                            if (result == DialogResult.No)
                            {
                                return false;
                            }
                        }
                    }
                }
            }

            return true;
        }

        /// <summary>
        /// Does nothing when the machine has no register number. Otherwise any row for the register
        /// is deleted first, leaving at most one link per register. A new row is inserted only for
        /// a non-zero device id, so a zero id leaves the register unlinked.
        /// </summary>
        public bool ProcessOK()
        {
            object device = _config.RequestExtensionObject("Device");
            int registerId = this.GetRegisterIdFromRegistry();

            if (registerId == 0)
                return true;

            PropertyInfo prop = device.GetType().GetProperty("DeviceId");

            int deviceId = (int)prop.GetValue(device, null);

            if (deviceId != 0)
            {
                using (DataAccess dataAccess = new DataAccess((DbTransactionScope.Support)))
                {
                    dataAccess.Execute(string.Format("DELETE FROM b_Device WHERE RegisterId = {0}", registerId));
                    dataAccess.Execute(string.Format("INSERT b_Device(LorlaVelId, RegisterId) VALUES({0}, {1})", deviceId, registerId));
                    // Complete is called only after both the delete and the insert have run.
                    dataAccess.Complete();
                }
            }
            else
            {
                using (DataAccess dataAccess = new DataAccess((DbTransactionScope.Support)))
                {
                    dataAccess.Execute(string.Format("DELETE FROM b_Device WHERE RegisterId = {0}", registerId));
                    dataAccess.Complete();
                }
            }
            return true;
        }

        /// <summary>
        /// Returns 0 when the key or its Number value is missing, or when reading or converting
        /// throws, and logs that exception at Debug level. The key is closed in every case.
        /// </summary>
        private int GetRegisterIdFromRegistry()
        {
            RegistryKey registryKey = null;
            try
            {
                const string regBase = "SOFTWARE\\Microsoft\\Retail Management System\\Store Operations\\POSUser\\Register";
                registryKey = Registry.LocalMachine.OpenSubKey(regBase);
                if (registryKey == null)
                {
                    return 0;
                }

                object regNumber = registryKey.GetValue("Number");

                if (regNumber == null)
                {
                    return 0;
                }

                return Convert.ToInt32(regNumber);
            }
            catch (Exception ex)
            {
                VSFramework.Logging.Logger.LogException(VSFramework.Logging.LogCategory.Debug, ex, "RegisterConfig.GetRegisterIdFromRegistry");
                return 0;
            }
            finally
            {
                if (registryKey != null)
                    registryKey.Close();
            }
        }
    }
}
