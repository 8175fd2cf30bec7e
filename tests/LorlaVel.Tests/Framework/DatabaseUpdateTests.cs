/*
 * Checks the database connector against the test database shared through DatabaseFixture. Settings
 * validation must pass only with the fixture's server and password. An update run on a database
 * reset without its tables must move the reported version from 0.0.0 to the required one. Both
 * tests change shared state (the connection settings or the schema) and restore it in a finally
 * block, so the collection's other tests still find a working, updated database.
 */
using System.Collections.Generic;
using LorlaVel.VSFramework.Base.Data;
using Xunit;

namespace LorlaVel.Tests.Framework
{
    /// <summary>
    /// The database settings are validated against the database, and the connector's update brings
    /// an RMS database without its tables to the version the connector requires.
    /// </summary>
    [Collection(DatabaseFixture.Collection)]
    public class DatabaseUpdateTests
    {
        private readonly DatabaseFixture _db;

        public DatabaseUpdateTests(DatabaseFixture db)
        {
            _db = db;
        }

        [Fact]
        public void SettingsAreValidOnlyWhenFilledInAndTheDatabaseAnswers()
        {
            // The settings object is the live one the connector uses, so each change below takes
            // effect on the next ValidateSettings call.
            var settings = DataConnector.Current.DataAccessFactory.CurrentSettings;
            try
            {
                Assert.True(DataConnector.Current.ValidateSettings());

                settings.ReadablePassword = "wrong";
                Assert.False(DataConnector.Current.ValidateSettings());

                // The password is put back before the server is blanked, so this last false comes
                // from the empty server alone.
                settings.ReadablePassword = DatabaseFixture.Password;
                settings.Server = "";
                Assert.False(DataConnector.Current.ValidateSettings());
            }
            finally
            {
                // Runs even when an assertion fails, because later tests in the collection connect
                // through these same settings.
                settings.Server = DatabaseFixture.Server;
                settings.ReadablePassword = DatabaseFixture.Password;
            }
        }

        [Fact]
        public void UpdateBringsTheSchemaToTheRequiredVersion()
        {
            try
            {
                _db.ResetWithoutUpdate();
                int major, minor, build, reqMajor, reqMinor, reqBuild;
                Assert.False(DataConnector.Current.CheckVersion(out major, out minor, out build, out reqMajor, out reqMinor, out reqBuild));
                Assert.Equal(new[] { 0, 0, 0 }, new[] { major, minor, build });

                // The progress window stops the update when it answers false.
                Assert.False(DataConnector.Current.UpdateDatabase((msg, progress, total) => false));
                // An update cancelled by its callback leaves the version check still failing.
                Assert.False(DataConnector.Current.CheckVersion(out major, out minor, out build, out reqMajor, out reqMinor, out reqBuild));

                var reported = new List<string>();
                // This callback keeps every message and answers true, so the update runs to its
                // end and reports at least one step.
                Assert.True(DataConnector.Current.UpdateDatabase((msg, progress, total) => { reported.Add(msg); return true; }));
                Assert.NotEmpty(reported);
                Assert.True(DataConnector.Current.CheckVersion(out major, out minor, out build, out reqMajor, out reqMinor, out reqBuild));
                Assert.Equal(new[] { reqMajor, reqMinor, reqBuild }, new[] { major, minor, build });
                // The new schema's b_orderdata table exists and holds no rows.
                Assert.Equal(0L, _db.Scalar("SELECT count(*) FROM b_orderdata"));

                // A second update finds nothing to do and keeps the data.
                Assert.True(DataConnector.Current.UpdateDatabase(null));
            }
            finally
            {
                // Leaves the database as the fixture normally provides it, whether this test
                // passed or stopped halfway through the update.
                _db.Reset();
            }
        }
    }
}
