// Stand-in for the RMS Store Operations POS program (see README): reads typed commands from the console.
using System;

namespace RmsPos
{
    public static class Program
    {
        /// <summary>RmsPos.exe [--db "connection string"]: the RMS database stand-in on PostgreSQL.</summary>
        [STAThread]
        public static void Main(string[] args)
        {
            var connection = "Host=127.0.0.1;Port=5432;Username=rms;Password=rms;Database=rms";
            for (var i = 0; i + 1 < args.Length; i++)
                if (args[i] == "--db") connection = args[i + 1];
            new Pos(new Database(connection), Console.Out).Run(Console.In);
        }
    }
}
