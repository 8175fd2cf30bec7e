/*
 * Command-line entry point that accepts a single SET or CLEAR argument and drives a HookAdmin,
 * which reports through Console.WriteLine, to either reinstall or remove hooks.
 */
using System;
using LorlaVel.RMSHooks;

namespace HookInstall
{
    class Program
    {
        static void Main(string[] args)
        {
            // Matching ignores case through ToUpper, so "set" passes; zero or several arguments
            // print usage and exit.
            if (args.Length != 1 || ((args[0].ToUpper() != "SET") && (args[0].ToUpper() != "CLEAR")))
            {
                Console.WriteLine("Usage: HookInstall [SET | CLEAR]");
                return;
            }

            HookAdmin hookAdmin = new HookAdmin(Console.WriteLine);

            if (args[0].ToUpper() == "SET")
            {
                // SET calls ClearHooks before SetHooks, repeating CLEAR's step first.
                hookAdmin.ClearHooks();
                hookAdmin.SetHooks();
            }
            else if (args[0].ToUpper() == "CLEAR")
            {
                hookAdmin.ClearHooks();
            }
        }
    }
}
