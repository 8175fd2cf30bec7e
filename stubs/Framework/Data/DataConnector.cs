// Stand-in for the maker's database connector (LorlaVel.VSFramework.Base.Data.DataConnector), which
// the repository does not hold: it hands out DataAccess objects for the saved database settings,
// validates those settings, checks the version of the connector's own schema in the RMS database and
// brings that schema up to date (the b_ tables and the lorlaVel columns on RMS tables).
using System;
using System.Collections.Generic;
using LorlaVel.VSFramework.Data;
using Npgsql;

namespace LorlaVel.VSFramework.Base.Data
{
    public class DataConnector
    {
        /// <summary>Reports a step of the update; returning false stops it.</summary>
        public delegate bool UpdateProgress(string msg, int progress, int total);

        /// <summary>The schema version this connector needs.</summary>
        private static readonly Version RequiredVersion = new Version(1, 0, 0);

        /// <summary>Each step brings the schema to its version; they run in order, each in its own transaction.</summary>
        private static readonly KeyValuePair<Version, string[]>[] Steps =
        {
            new KeyValuePair<Version, string[]>(new Version(1, 0, 0), new[]
            {
                "CREATE TABLE IF NOT EXISTS b_version (major integer NOT NULL, minor integer NOT NULL, build integer NOT NULL)",
                "CREATE TABLE IF NOT EXISTS b_device (lorlavelid integer NOT NULL, registerid integer NOT NULL)",
                "CREATE TABLE IF NOT EXISTS b_orderdata (transactionnumber integer NOT NULL, transactionxml text, orderxml text, infoxml text)",
                "ALTER TABLE customer ADD COLUMN IF NOT EXISTS lorlavelid integer",
                "ALTER TABLE shipto ADD COLUMN IF NOT EXISTS lorlavelid integer",
                "ALTER TABLE \"transaction\" ADD COLUMN IF NOT EXISTS lorlavelreferencenumber varchar(50)",
                "ALTER TABLE \"transaction\" ADD COLUMN IF NOT EXISTS returnuid uuid",
                "ALTER TABLE \"transaction\" ADD COLUMN IF NOT EXISTS orderid integer",
                "ALTER TABLE transactionentry ADD COLUMN IF NOT EXISTS linenumber integer",
                "ALTER TABLE transactionentry ADD COLUMN IF NOT EXISTS returnuid uuid"
            })
        };

        private static readonly DataConnector Instance = new DataConnector();

        private DataConnector()
        {
            DataAccessFactory = new DataAccessFactory();
        }

        public static DataConnector Current
        {
            get { return Instance; }
        }

        public DataAccessFactory DataAccessFactory { get; private set; }

        /// <summary>True when the settings are filled in and the database answers with them.</summary>
        public bool ValidateSettings()
        {
            DataAccessSettings settings = DataAccessFactory.CurrentSettings;
            if (string.IsNullOrWhiteSpace(settings.Server) || string.IsNullOrWhiteSpace(settings.Database) ||
                string.IsNullOrWhiteSpace(settings.UserName))
                return false;
            try
            {
                using (var connection = new NpgsqlConnection(settings.ConnectionString))
                {
                    connection.Open();
                    return true;
                }
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// Reads the schema version (0.0.0 when the connector's tables are missing) and the required
        /// one; true when the schema is at least the required version.
        /// </summary>
        public bool CheckVersion(out int major, out int minor, out int build, out int reqMajor, out int reqMinor, out int reqBuild)
        {
            reqMajor = RequiredVersion.Major;
            reqMinor = RequiredVersion.Minor;
            reqBuild = RequiredVersion.Build;
            Version current = ReadVersion();
            major = current.Major;
            minor = current.Minor;
            build = current.Build;
            return current >= RequiredVersion;
        }

        /// <summary>Runs every step above the schema's version; false when a step is stopped by the progress callback.</summary>
        public bool UpdateDatabase(UpdateProgress progress)
        {
            Version current = ReadVersion();
            int total = Steps.Length;
            for (int i = 0; i < Steps.Length; i++)
            {
                Version target = Steps[i].Key;
                if (target <= current)
                    continue;
                if (progress != null && !progress(string.Format("Updating database to version {0}", target), i, total))
                    return false;
                using (DataAccess access = DataAccessFactory.Create())
                {
                    foreach (string sql in Steps[i].Value)
                        access.NonQuery(sql, null);
                    access.NonQuery("DELETE FROM b_version", null);
                    access.NonQuery("INSERT INTO b_version (major, minor, build) VALUES (@major, @minor, @build)",
                        new Dictionary<string, object> { { "major", target.Major }, { "minor", target.Minor }, { "build", target.Build } });
                    access.Complete();
                }
                current = target;
            }
            if (progress != null)
                progress("Database is up to date", total, total);
            return current >= RequiredVersion;
        }

        private Version ReadVersion()
        {
            using (DataAccess access = DataAccessFactory.Create())
            {
                if (!(bool)access.Scalar("SELECT to_regclass('b_version') IS NOT NULL", null))
                    return new Version(0, 0, 0);
                List<Dictionary<string, object>> rows = access.Query("SELECT major, minor, build FROM b_version", null);
                if (rows.Count == 0)
                    return new Version(0, 0, 0);
                return new Version((int)rows[0]["major"], (int)rows[0]["minor"], (int)rows[0]["build"]);
            }
        }
    }

    /// <summary>Makes DataAccess objects for the current database settings.</summary>
    public class DataAccessFactory
    {
        public DataAccessSettings CurrentSettings
        {
            get { return DataAccessSettings.Current; }
        }

        public DataAccess Create()
        {
            return new DataAccess(CurrentSettings.ConnectionString);
        }
    }
}
