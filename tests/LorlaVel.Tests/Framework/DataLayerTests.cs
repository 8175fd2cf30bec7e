/*
 * Exercises the framework data layer against the database of the shared DatabaseFixture. It covers
 * mapper round trips for buttons, tenders and customers, SaveInternal's narrow column set, and
 * DataAccess transactions and raw statements. The tests depend on seed rows: tender 2, tender code
 * GIFT, customer 1001 and transaction 1. Several tests remove what they add or use fresh keys, so
 * a shared database stays usable across tests.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using LorlaVel.VSFramework.Base.Data;
using LorlaVel.VSFramework.Data;
using LorlaVel.VSFramework.Entities;
using LorlaVel.VSFramework.Mapper;
using Xunit;

namespace LorlaVel.Tests.Framework
{
    /// <summary>
    /// The data layer reads and writes the RMS database stand-in as the connector's code uses it:
    /// POS buttons, tenders, customers linked to lorlaVel, the connector's own columns, and the
    /// connector's SQL Server statements.
    /// </summary>
    [Collection(DatabaseFixture.Collection)]
    public class DataLayerTests
    {
        private readonly DatabaseFixture _db;

        public DataLayerTests(DatabaseFixture db)
        {
            _db = db;
        }

        [Fact]
        public void ButtonRowsAreAddedListedBySequenceAndDeleted()
        {
            var mapper = DBEntityMapper.GetMapper<RMSButton>();
            var before = mapper.GetAll<RMSButton>("SequenceNumber");
            // Last() throws on an empty table, so the seed must hold at least one button; the new
            // ones take the next two sequence numbers.
            int next = before.Last().SequenceNumber + 1;

            // The overload with an explicit ButtonType stores a URL command as an Internet button.
            mapper.Save(RMSButton.CreateRMSButton(next, ButtonType.Internet, "https://director.example/", "lorlaVel Director", "director.gif"));
            // The overload without a type is expected to store the ProgId as an External button.
            mapper.Save(RMSButton.CreateRMSButton(next + 1, "LorlaVel.RMSComHooks.FindCustomerHook", "Find Customer", "find.gif"));

            var after = mapper.GetAll<RMSButton>("SequenceNumber");
            // Ordering by SequenceNumber puts the two new rows after all earlier ones, so skipping
            // the earlier count leaves just them.
            var added = after.Skip(before.Count).ToList();
            Assert.Equal(new[] { "https://director.example/", "LorlaVel.RMSComHooks.FindCustomerHook" }, added.Select(b => b.Command).ToArray());
            Assert.Equal(new[] { ButtonType.Internet, ButtonType.External }, added.Select(b => b.Type).ToArray());
            Assert.Equal("Find Customer", added[1].Caption);

            foreach (var button in added)
                mapper.DeleteEntity(button, false);
            // Comparing the commands before and after shows both rows were removed and nothing
            // else changed.
            Assert.Equal(before.Select(b => b.Command), mapper.GetAll<RMSButton>("SequenceNumber").Select(b => b.Command));
        }

        [Fact]
        public void TenderIsFoundByItsIdAndByItsCode()
        {
            var mapper = DBEntityMapper.GetMapper<RMSTender>();

            // Load takes the numeric id and LoadByBusinessKey takes the tender code.
            Assert.Equal("LOYALTY", ((RMSTender)mapper.Load(2)).Code);
            Assert.Equal("Gift Card", ((RMSTender)mapper.LoadByBusinessKey("GIFT")).Description);
            // An unknown id yields null rather than an exception.
            Assert.Null(mapper.Load(999));
        }

        [Fact]
        public void CustomerIsSavedAndFoundByLocalIdAccountNumberAndLorlaVelId()
        {
            var mapper = DBEntityMapper.GetMapper<RMSCustomer>();
            // The account number is "C-" plus eight hex digits, for example C-1a2b3c4d, so each
            // run saves a new customer.
            var customer = new RMSCustomer { AccountNumber = "C-" + Guid.NewGuid().ToString("N").Substring(0, 8), FirstName = "Ada", LastName = "Byron", LorlaVelId = 4711 };

            mapper.Save(customer);

            // Saving a new entity assigns its LocalId.
            Assert.NotEqual(0, customer.LocalId);
            Assert.Equal(4711, EntityContext<RMSCustomer>.LoadByLocalId(customer.LocalId).LorlaVelId);
            Assert.Equal(customer.LocalId, ((RMSCustomer)mapper.LoadByLorlaVelId(4711)).LocalId);
            Assert.Equal("Byron", ((RMSCustomer)mapper.LoadByBusinessKey(customer.AccountNumber)).LastName);
            // A customer RMS knows but the connector never linked has no lorlaVel id.
            Assert.Equal(0, ((RMSCustomer)mapper.LoadByBusinessKey("1001")).LorlaVelId);

            // Saving again with a new LorlaVelId updates the same row, so the old id finds nothing
            // and the new one finds the same LocalId.
            customer.LorlaVelId = 4712;
            mapper.Save(customer);
            Assert.Null(mapper.LoadByLorlaVelId(4711));
            Assert.Equal(customer.LocalId, ((RMSCustomer)mapper.LoadByLorlaVelId(4712)).LocalId);
        }

        [Fact]
        public void SaveInternalWritesOnlyTheConnectorsColumns()
        {
            var transaction = EntityContext<RMSSalesTransaction>.LoadByLocalId(1);
            var returnUid = Guid.NewGuid();
            transaction.LorlaVelReferenceNumber = "REF-1";
            transaction.ReturnUid = returnUid;
            // Total is changed here only to prove SaveInternal leaves it alone.
            transaction.Total = 999m;

            DBEntityMapper.GetMapper<RMSSalesTransaction>().SaveInternal(transaction);

            var stored = EntityContext<RMSSalesTransaction>.LoadByLocalId(1);
            Assert.Equal("REF-1", stored.LorlaVelReferenceNumber);
            Assert.Equal(returnUid, stored.ReturnUid);
            // The seeded total of 30.5 survives, while the two connector columns were written.
            Assert.Equal(30.5m, stored.Total);
        }

        [Fact]
        public void ConnectorStatementsRunAndOnlyCompletedWorkIsKept()
        {
            using (var da = new DataAccess(DbTransactionScope.Support))
            {
                // Deleting first keeps register 3 to a single row, whatever earlier runs left.
                da.Execute(string.Format("DELETE FROM b_Device WHERE RegisterId = {0}", 3));
                da.Execute(string.Format("INSERT b_Device(LorlaVelId, RegisterId) VALUES({0}, {1})", 42, 3));
                // Complete commits the work of this scope; without it, disposal rolls it back.
                da.Complete();
            }
            using (var da = new DataAccess(DbTransactionScope.Support))
            {
                Assert.Equal(42, da.ExecuteScalar(string.Format("SELECT LorlaVelID FROM b_Device WHERE RegisterId = {0}", 3)));
                da.Execute(string.Format("DELETE FROM b_Device WHERE RegisterId = {0}", 3));
                // Disposed without Complete: the delete is rolled back.
            }
            // Reads through a separate connection from the fixture, outside the data layer, to
            // show the rolled-back delete left the row in place.
            Assert.Equal(42, _db.Scalar("SELECT lorlavelid FROM b_device WHERE registerid = 3"));

            // The value mixes an apostrophe, square brackets and a CDATA section, all of which
            // must come back unchanged.
            const string xml = "<Transaction note=\"it's [bracketed]\"><![CDATA[a]]></Transaction>";
            using (var da = DataConnector.Current.DataAccessFactory.Create())
            {
                // Apostrophes are doubled to fit the value inside a quoted literal.
                da.Execute("INSERT [b_OrderData] ([TransactionNumber], [TransactionXml], [OrderXml], [InfoXml]) VALUES (77, '" + xml.Replace("'", "''") + "','','')");
                da.Complete();
            }
            using (var da = DataConnector.Current.DataAccessFactory.Create())
            {
                // The quoted '77' is compared with the number stored for this transaction.
                Assert.Equal(xml, da.ExecuteScalar("SELECT [TransactionXml] FROM [b_OrderData] WHERE [TransactionNumber] = '77'"));

                const string shipping = "SELECT SUM([Charge]) FROM [Shipping] WHERE TransactionNumber = @TransactionNumber";
                // SUM over no rows gives SQL NULL, which ExecuteScalar returns as DBNull.Value.
                Assert.Equal(DBNull.Value, da.ExecuteScalar(shipping, new SqlParameter("@TransactionNumber", SqlDbType.Int) { Value = 1 }));
                da.Execute("INSERT [Shipping] ([TransactionNumber], [Charge]) VALUES (1, 4.5), (1, 3)");
                // The two inserted charges add up to 4.5 + 3 = 7.5, returned as a decimal.
                Assert.Equal(7.5m, da.ExecuteScalar(shipping, new SqlParameter("@TransactionNumber", SqlDbType.Int) { Value = 1 }));
            }
        }
    }
}
