// Stand-in for RMS Store Operations POS's own database access: the store's items, customers, tenders,
// cashier, reason codes and custom buttons read from the RMS database stand-in on PostgreSQL
// (stubs/RmsDatabase/schema.sql), and each finished transaction written there, as RMS writes it.
using System;
using System.Collections.Generic;
using System.Data;
using Npgsql;

namespace RmsPos
{
    public class Database : Store
    {
        readonly string _connectionString;

        public Database(string connectionString)
        {
            _connectionString = connectionString;
        }

        /// <summary>The cashier who logs on: the first of the cashier table.</summary>
        public override Cashier LoadCashier()
        {
            foreach (var r in Query("SELECT id, number, name FROM cashier ORDER BY id LIMIT 1"))
                return new Cashier { ID = (int)r[0], Number = (string)r[1], Name = (string)r[2], FirstName = "", LastName = "" };
            return Cashier;
        }

        public override List<ReasonCode> LoadReasonCodes()
        {
            var codes = new List<ReasonCode>();
            foreach (var r in Query("SELECT id, code, description, type FROM reasoncode ORDER BY id"))
                codes.Add(new ReasonCode { ID = (int)r[0], Code = (string)r[1], Description = (string)r[2], ReasonCodeType = (int)r[3], Key = r[0].ToString() });
            return codes;
        }

        public override Item LoadItem(int id, string lookupCode)
        {
            foreach (var r in Query("SELECT id, itemlookupcode, description, price, taxable FROM item WHERE " +
                (id != 0 ? "id = @p" : "lower(itemlookupcode) = lower(@p)"), id != 0 ? (object)id : lookupCode))
                return new Item { Id = (int)r[0], ItemLookupCode = (string)r[1], Description = (string)r[2], Price = (decimal)r[3], PriceA = (decimal)r[3], Taxable = (bool)r[4] };
            return null;
        }

        public override Customer LoadCustomer(int id) => ReadCustomer("id = @p", id);

        public override Customer FindCustomer(string accountOrId) =>
            ReadCustomer("accountnumber = @p", accountOrId) ?? (int.TryParse(accountOrId, out var id) ? LoadCustomer(id) : null);

        Customer ReadCustomer(string where, object value)
        {
            foreach (var r in Query("SELECT id, accountnumber FROM customer WHERE " + where, value))
                return new Customer { ID = (int)r[0], AccountNumber = (string)r[1] };
            return null;
        }

        public override List<Tender> LoadTenders()
        {
            var tenders = new List<Tender>();
            foreach (var r in Query("SELECT id, description, code FROM tender ORDER BY id"))
                tenders.Add(new Tender { Descriptor = new TenderDescriptor { TenderID = (int)r[0], Description = (string)r[1], Code = (string)r[2], Key = r[0].ToString() } });
            return tenders;
        }

        public override List<Button> LoadButtons()
        {
            var buttons = new List<Button>();
            foreach (var r in Query("SELECT sequencenumber, caption, command, type FROM custombutton ORDER BY sequencenumber, id"))
                buttons.Add(new Button { SequenceNumber = (int)r[0], Caption = (string)r[1], Command = (string)r[2], Type = (int)r[3] });
            return buttons;
        }

        /// <summary>Writes the transaction, its lines and its tenders; the rows give its number and the PostIDs.</summary>
        public override void Save(Transaction transaction, Cashier cashier)
        {
            using (var connection = new NpgsqlConnection(_connectionString))
            {
                connection.Open();
                using (var tx = connection.BeginTransaction())
                {
                    transaction.TransactionNumber = (int)Scalar(connection,
                        "INSERT INTO \"transaction\" (customerid, cashierid, total, recallid, recalltype, comment, referencenumber) " +
                        "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6) RETURNING transactionnumber",
                        transaction.Customer.ID, cashier.ID, transaction.Total, transaction.RecallId, transaction.RecallType, transaction.Comment, transaction.ReferenceNumber);
                    foreach (Entry e in transaction.Entries)
                        e.PostID = (int)Scalar(connection,
                            "INSERT INTO transactionentry (transactionnumber, itemid, price, fullprice, quantity, comment) VALUES (@p0, @p1, @p2, @p3, @p4, @p5) RETURNING id",
                            transaction.TransactionNumber, e.Item.Id, e.Price - e.Discount, e.FullPrice, e.Quantity, e.Comment);
                    foreach (var t in transaction.Tenders)
                        if (t.AmountIn - t.AmountOut != 0)
                            Scalar(connection, "INSERT INTO tenderentry (transactionnumber, tenderid, description, amount) VALUES (@p0, @p1, @p2, @p3) RETURNING id",
                                transaction.TransactionNumber, t.Descriptor.TenderID, t.Descriptor.Description, t.AmountIn - t.AmountOut);
                    tx.Commit();
                }
            }
        }

        static object Scalar(NpgsqlConnection connection, string sql, params object[] values)
        {
            using (var command = new NpgsqlCommand(sql, connection))
            {
                for (var i = 0; i < values.Length; i++)
                    command.Parameters.AddWithValue("p" + i, values[i] ?? DBNull.Value);
                return command.ExecuteScalar();
            }
        }

        List<object[]> Query(string sql, object value = null)
        {
            var rows = new List<object[]>();
            using (var connection = new NpgsqlConnection(_connectionString))
            using (var command = new NpgsqlCommand(sql, connection))
            {
                if (value != null) command.Parameters.AddWithValue("p", value);
                connection.Open();
                using (var reader = command.ExecuteReader())
                    while (reader.Read())
                    {
                        var row = new object[reader.FieldCount];
                        reader.GetValues(row);
                        rows.Add(row);
                    }
            }
            return rows;
        }
    }
}
