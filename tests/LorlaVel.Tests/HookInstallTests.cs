/*
 * Runs the HookInstall program against a Hooks registry key under LocalMachine that first holds
 * one other vendor's hook, then reads the key back. Each hook is a numbered subkey (000, 001, …),
 * and the key's Count value holds how many there are. The tests check that SET appends the
 * connector's hooks after the existing ones without duplicating them. They also check that CLEAR
 * removes them and moves the remaining hooks up to close the gaps, and that any other argument
 * prints the usage.
 */
using System.Linq;
using System.Reflection;
using Microsoft.Win32;
using Xunit;

namespace LorlaVel.Tests
{
    public class HookInstallTests
    {
        /// <summary>
        /// Loaded by name once for the class; TestEnvironment.Run executes it with one argument and
        /// returns the text it printed.
        /// </summary>
        static readonly Assembly HookInstall = Assembly.Load("HookInstall");

        static RegistryKey CreateHooksKeyWithOtherVendor()
        {
            TestEnvironment.Init();
            // Deleting the whole tree first (false: no error when it is absent) keeps hooks left
            // by an earlier run out of the test.
            Registry.LocalMachine.DeleteSubKeyTree(TestEnvironment.HooksKey, false);
            var hooks = Registry.LocalMachine.CreateSubKey(TestEnvironment.HooksKey);
            WriteHook(hooks, "000", "Other.Vendor.Hook", "3");
            hooks.SetValue("Count", "1");
            return hooks;
        }

        static void WriteHook(RegistryKey hooks, string slot, string objectName, string hookType)
        {
            var hook = hooks.CreateSubKey(slot);
            // Caption, Description and Parameter all get the object name; only ObjectName and
            // HookType are read back by the tests.
            foreach (var name in new[] { "Caption", "Description", "Parameter" })
                hook.SetValue(name, objectName);
            hook.SetValue("ObjectName", objectName);
            hook.SetValue("HookType", hookType);
        }

        // HookInstall closes the Hooks key when it ends, and Mono's registry then drops every handle
        // this process holds on that key, so the test opens it again after each run.
        static RegistryKey RunHookInstall(string argument)
        {
            TestEnvironment.Run(HookInstall, argument);
            return Registry.LocalMachine.OpenSubKey(TestEnvironment.HooksKey);
        }

        /// <summary>
        /// Slot names sort as 000, 001, …, so the array follows slot order; a slot without
        /// ObjectName yields an empty string.
        /// </summary>
        static string[] ObjectNames(RegistryKey hooks) =>
            hooks.GetSubKeyNames().OrderBy(n => n).Select(n => (string)hooks.OpenSubKey(n).GetValue("ObjectName", "")).ToArray();

        [Fact]
        public void SetWritesTheCoreHooksAfterOtherVendorsAndClearRemovesThem()
        {
            var hooks = CreateHooksKeyWithOtherVendor();

            RunHookInstall("SET");
            // The second run, with a lower-case argument, must leave Count at 6 (the other vendor
            // plus five connector hooks), so the argument's case does not matter and SET adds no
            // duplicates.
            hooks = RunHookInstall("set");

            var names = ObjectNames(hooks);
            Assert.Equal("6", hooks.GetValue("Count"));
            Assert.Equal(new[] { "Other.Vendor.Hook", "LorlaVel.RMSComHooks.StartPOSHook", "LorlaVel.RMSComHooks.InitializeTransactionHook",
                "LorlaVel.RMSComHooks.TenderHook", "LorlaVel.RMSComHooks.PrintReceiptHook", "LorlaVel.RMSComHooks.TenderEndHook" }, names.Take(6));
            Assert.Equal("7", hooks.OpenSubKey("001").GetValue("HookType"));

            hooks = RunHookInstall("CLEAR");

            Assert.Equal("1", hooks.GetValue("Count"));
            Assert.Equal("Other.Vendor.Hook", ObjectNames(hooks)[0]);
            Assert.DoesNotContain(ObjectNames(hooks), n => n.StartsWith("LorlaVel."));
        }

        [Fact]
        public void ClearClosesTheGapLeftByOurHooks()
        {
            var hooks = CreateHooksKeyWithOtherVendor();
            // Overwrites slot 000 so the connector's hook comes first and the other vendor's sits
            // in 001. CLEAR must then shift that hook back to 000 with its HookType and leave 001
            // without an ObjectName.
            WriteHook(hooks, "000", "LorlaVel.RMSComHooks.TenderHook", "2");
            WriteHook(hooks, "001", "Other.Vendor.Hook", "3");
            hooks.SetValue("Count", "2");

            hooks = RunHookInstall("CLEAR");

            Assert.Equal("1", hooks.GetValue("Count"));
            Assert.Equal("Other.Vendor.Hook", hooks.OpenSubKey("000").GetValue("ObjectName"));
            Assert.Equal("3", hooks.OpenSubKey("000").GetValue("HookType"));
            Assert.Equal("", hooks.OpenSubKey("001").GetValue("ObjectName"));
        }

        [Fact]
        public void AnyOtherArgumentPrintsTheUsage()
        {
            Assert.Contains("Usage: HookInstall [SET | CLEAR]", TestEnvironment.Run(HookInstall, "INSTALL"));
        }
    }
}
