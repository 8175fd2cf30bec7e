// Stand-in for the maker's data-access class (LorlaVel.VSFramework.Data.DataAccess and
// DbTransactionScope), which the repository does not hold. It runs the connector's SQL on the RMS
// database stand-in, PostgreSQL, through Npgsql. The connector's SQL is written for SQL Server, so
// three of its forms are read as SQL Server reads them: [bracketed] names, INSERT without INTO, and
// SqlParameter values. Work is done in one transaction that Complete commits; disposing without
// Complete rolls it back.
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Text;
using System.Text.RegularExpressions;
using Npgsql;

namespace LorlaVel.VSFramework.Data
{
    public enum DbTransactionScope
    {
        Support,
        Required,
        RequiresNew
    }

    public class DataAccess : IDisposable
    {
        private static readonly Regex InsertWithoutInto = new Regex(@"^\s*INSERT\s+(?!INTO\b)", RegexOptions.IgnoreCase);

        private readonly NpgsqlConnection _connection;
        private NpgsqlTransaction _transaction;

        public DataAccess(DbTransactionScope scope) : this(DataAccessSettings.Current.ConnectionString)
        {
        }

        internal DataAccess(string connectionString)
        {
            _connection = new NpgsqlConnection(connectionString);
            _connection.Open();
            _transaction = _connection.BeginTransaction();
        }

        public int Execute(string sql, params SqlParameter[] parameters)
        {
            using (NpgsqlCommand command = CreateCommand(sql, parameters))
                return command.ExecuteNonQuery();
        }

        /// <summary>The first column of the first row; null without a row, DBNull.Value for a NULL.</summary>
        public object ExecuteScalar(string sql, params SqlParameter[] parameters)
        {
            using (NpgsqlCommand command = CreateCommand(sql, parameters))
                return command.ExecuteScalar();
        }

        /// <summary>Commits the work done so far.</summary>
        public void Complete()
        {
            if (_transaction != null)
            {
                _transaction.Commit();
                _transaction = _connection.BeginTransaction();
            }
        }

        public void Dispose()
        {
            try
            {
                if (_transaction != null && !_transaction.IsCompleted)
                    _transaction.Rollback();
            }
            finally
            {
                _transaction?.Dispose();
                _transaction = null;
                _connection.Dispose();
            }
        }

        /// <summary>Rows of a query with named parameters (@name), each as column name to value (DBNull as null).</summary>
        internal List<Dictionary<string, object>> Query(string sql, IDictionary<string, object> parameters)
        {
            var rows = new List<Dictionary<string, object>>();
            using (NpgsqlCommand command = CreateCommand(sql, parameters))
            using (NpgsqlDataReader reader = command.ExecuteReader())
            {
                while (reader.Read())
                {
                    var row = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
                    for (int i = 0; i < reader.FieldCount; i++)
                        row[reader.GetName(i)] = reader.IsDBNull(i) ? null : reader.GetValue(i);
                    rows.Add(row);
                }
            }
            return rows;
        }

        internal object Scalar(string sql, IDictionary<string, object> parameters)
        {
            using (NpgsqlCommand command = CreateCommand(sql, parameters))
                return command.ExecuteScalar();
        }

        internal int NonQuery(string sql, IDictionary<string, object> parameters)
        {
            using (NpgsqlCommand command = CreateCommand(sql, parameters))
                return command.ExecuteNonQuery();
        }

        private NpgsqlCommand CreateCommand(string sql, SqlParameter[] parameters)
        {
            var values = new Dictionary<string, object>();
            if (parameters != null)
                foreach (SqlParameter p in parameters)
                    values[p.ParameterName] = p.Value;
            return CreateCommand(ToPostgres(sql), values);
        }

        private NpgsqlCommand CreateCommand(string sql, IDictionary<string, object> parameters)
        {
            var command = new NpgsqlCommand(sql, _connection, _transaction);
            if (parameters != null)
                foreach (KeyValuePair<string, object> p in parameters)
                    command.Parameters.AddWithValue(p.Key.TrimStart('@'), p.Value ?? DBNull.Value);
            return command;
        }

        /// <summary>
        /// SQL Server's [Name] becomes "name" (PostgreSQL folds unquoted names to lower case, so the
        /// stand-in's tables and columns are lower case) and INSERT gets its INTO.
        /// </summary>
        internal static string ToPostgres(string sql)
        {
            var result = new StringBuilder(sql.Length);
            int i = 0;
            while (i < sql.Length)
            {
                char c = sql[i];
                if (c == '\'')
                {
                    // A string literal is copied as it is; '' inside it is an escaped quote.
                    int end = i + 1;
                    while (end < sql.Length)
                    {
                        if (sql[end] == '\'')
                        {
                            if (end + 1 < sql.Length && sql[end + 1] == '\'')
                            {
                                end += 2;
                                continue;
                            }
                            break;
                        }
                        end++;
                    }
                    end = Math.Min(end, sql.Length - 1);
                    result.Append(sql, i, end - i + 1);
                    i = end + 1;
                }
                else if (c == '[')
                {
                    int end = sql.IndexOf(']', i);
                    if (end < 0)
                        end = sql.Length;
                    result.Append('"').Append(sql.Substring(i + 1, end - i - 1).ToLowerInvariant()).Append('"');
                    i = end + 1;
                }
                else
                {
                    result.Append(c);
                    i++;
                }
            }
            return InsertWithoutInto.Replace(result.ToString(), "INSERT INTO ");
        }
    }
}
