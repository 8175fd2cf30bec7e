using System;
using System.Diagnostics;
using System.IO;
using LorlaVel.VSFramework.Base.Data;
using LorlaVel.VSFramework.Data;
using Npgsql;
using Xunit;

namespace LorlaVel.Tests
{
    /// <summary>
    /// Points the framework's settings store (LORLAVEL_SETTINGS_DIR) at a temporary folder and its
    /// database settings at the RMS database stand-in (rms/rms@127.0.0.1:5432/rms, started by
    /// stubs/RmsDatabase/start-postgres.sh), reloads the stand-in's schema and seed and brings the
    /// connector's own tables up to date, as the Database tab's update does. Use it with
    /// [Collection(DatabaseFixture.Collection)] and take the fixture in the constructor.
    /// </summary>
    public class DatabaseFixture
    {
        public const string Collection = "Database";
        public const string Server = "127.0.0.1";
        public const string Database = "rms";
        public const string UserName = "rms";
        public const string Password = "rms";

        public DatabaseFixture()
        {
            SettingsFolder = Path.Combine(Path.GetTempPath(), "lorlavel-db-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(SettingsFolder);
            Environment.SetEnvironmentVariable("LORLAVEL_SETTINGS_DIR", SettingsFolder);

            var settings = DataConnector.Current.DataAccessFactory.CurrentSettings;
            settings.Server = Server;
            settings.Database = Database;
            settings.UserName = UserName;
            settings.ReadablePassword = Password;
            settings.Save();

            EnsureRunning();
            Reset();
        }

        public string SettingsFolder { get; }

        public string ConnectionString =>
            DataAccessSettings.BuildConnectionString(Server, Database, UserName, Password, 30);

        /// <summary>Reloads schema.sql and seed.sql and runs the connector's database update.</summary>
        public void Reset()
        {
            ResetWithoutUpdate();
            if (!DataConnector.Current.UpdateDatabase(null))
                throw new InvalidOperationException("The connector's database update failed.");
        }

        /// <summary>Reloads schema.sql and seed.sql only: the connector's own tables are missing afterwards.</summary>
        public void ResetWithoutUpdate()
        {
            string folder = FindDatabaseFolder();
            using (var connection = new NpgsqlConnection(ConnectionString))
            {
                connection.Open();
                foreach (var file in new[] { "schema.sql", "seed.sql" })
                {
                    using (var command = new NpgsqlCommand(File.ReadAllText(Path.Combine(folder, file)), connection))
                        command.ExecuteNonQuery();
                }
            }
        }

        /// <summary>Runs one SQL statement on the stand-in and returns its first value.</summary>
        public object Scalar(string sql)
        {
            using (var connection = new NpgsqlConnection(ConnectionString))
            {
                connection.Open();
                using (var command = new NpgsqlCommand(sql, connection))
                    return command.ExecuteScalar();
            }
        }

        /// <summary>Starts the stand-in with its script when it doesn't answer (a run outside .ci/run).</summary>
        private void EnsureRunning()
        {
            try
            {
                Scalar("SELECT 1");
            }
            catch (Exception)
            {
                var start = Process.Start(new ProcessStartInfo("bash",
                    "\"" + Path.Combine(FindDatabaseFolder(), "start-postgres.sh") + "\"") { UseShellExecute = false });
                start.WaitForExit();
            }
        }

        private static string FindDatabaseFolder()
        {
            for (var dir = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory); dir != null; dir = dir.Parent)
            {
                var candidate = Path.Combine(dir.FullName, "stubs", "RmsDatabase");
                if (File.Exists(Path.Combine(candidate, "schema.sql")))
                    return candidate;
            }
            throw new FileNotFoundException("stubs/RmsDatabase/schema.sql not found above " + AppDomain.CurrentDomain.BaseDirectory);
        }
    }

    [CollectionDefinition(DatabaseFixture.Collection)]
    public class DatabaseCollection : ICollectionFixture<DatabaseFixture>
    {
    }
}
