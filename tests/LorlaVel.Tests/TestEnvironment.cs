using System;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace LorlaVel.Tests
{
    /// <summary>
    /// Points Mono's file-backed registry of this test process at a folder of its own, and runs the
    /// program's executables as their users do, with their arguments, capturing what they print.
    /// </summary>
    public static class TestEnvironment
    {
        public const string HooksKey = @"Software\Microsoft\Retail Management System\Store Operations\Hooks";

        static TestEnvironment()
        {
            var registry = Path.Combine(Path.GetTempPath(), "lorlavel-tests-" + Process.GetCurrentProcess().Id, "registry");
            Directory.CreateDirectory(registry);
            Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", registry);
        }

        public static void Init() { }

        public static string Run(Assembly program, params string[] args)
        {
            Init();
            var console = Console.Out;
            var output = new StringWriter();
            Console.SetOut(output);
            try
            {
                program.EntryPoint.Invoke(null, new object[] { args });
            }
            finally
            {
                Console.SetOut(console);
            }
            return output.ToString();
        }
    }
}
