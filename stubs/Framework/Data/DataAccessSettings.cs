// Stand-in for the maker's database settings (LorlaVel.VSFramework.Data.DataAccessSettings), which
// the repository does not hold. RMS keeps its database on SQL Server; this stand-in's database is
// PostgreSQL, so the connection string built here is Npgsql's. The settings are machine-level
// Settings; the password is stored encrypted and read back as ReadablePassword.
using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;
using LorlaVel.VSFramework.Base.Configuration;
using Npgsql;

namespace LorlaVel.VSFramework.Data
{
    public class DataAccessSettings : Settings
    {
        private static DataAccessSettings _current;
        private static readonly object Sync = new object();

        public DataAccessSettings() : base(Level.Machine)
        {
        }

        /// <summary>Created and loaded on first use; every caller shares it.</summary>
        public static DataAccessSettings Current
        {
            get
            {
                lock (Sync)
                {
                    if (_current == null)
                    {
                        var settings = new DataAccessSettings();
                        settings.Load();
                        _current = settings;
                    }
                    return _current;
                }
            }
        }

        /// <summary>The database server: host name or address, optionally "host,port" or "host:port".</summary>
        public string Server
        {
            get { return (string)GetValue("Server", ""); }
            set { SetValue("Server", value); }
        }

        public string Database
        {
            get { return (string)GetValue("Database", ""); }
            set { SetValue("Database", value); }
        }

        public string UserName
        {
            get { return (string)GetValue("UserName", ""); }
            set { SetValue("UserName", value); }
        }

        /// <summary>The password in plain text; it is stored encrypted.</summary>
        public string ReadablePassword
        {
            get
            {
                string stored = (string)GetValue("Password", "");
                return string.IsNullOrEmpty(stored) ? "" : PasswordCipher.Decrypt(stored);
            }
            set { SetValue("Password", string.IsNullOrEmpty(value) ? "" : PasswordCipher.Encrypt(value)); }
        }

        internal string ConnectionString
        {
            get { return BuildConnectionString(Server, Database, UserName, ReadablePassword, 60); }
        }

        public static string BuildConnectionString(string server, string database, string userName, string password, int timeout)
        {
            var builder = new NpgsqlConnectionStringBuilder
            {
                Database = database,
                Username = userName,
                Password = password,
                Timeout = Math.Min(Math.Max(timeout, 1), 1024),
                CommandTimeout = 60,
                // DataAccess keeps its own transaction; none is joined from System.Transactions.
                Enlist = false
            };
            string host = (server ?? "").Trim();
            int separator = host.LastIndexOfAny(new[] { ',', ':' });
            int port;
            if (separator > 0 && int.TryParse(host.Substring(separator + 1), out port))
            {
                builder.Port = port;
                host = host.Substring(0, separator);
            }
            builder.Host = host;
            return builder.ConnectionString;
        }

        /// <summary>AES with a key derived from a fixed passphrase; the random IV goes before the cipher text.</summary>
        private static class PasswordCipher
        {
            private static readonly byte[] Salt = Encoding.UTF8.GetBytes("LorlaVel.VSFramework.Data");

            private static Aes Create()
            {
                var aes = Aes.Create();
                using (var derive = new Rfc2898DeriveBytes("DataAccessSettings.Password", Salt, 1000))
                    aes.Key = derive.GetBytes(32);
                return aes;
            }

            public static string Encrypt(string plain)
            {
                using (Aes aes = Create())
                using (var output = new MemoryStream())
                {
                    aes.GenerateIV();
                    output.Write(aes.IV, 0, aes.IV.Length);
                    using (var crypto = new CryptoStream(output, aes.CreateEncryptor(), CryptoStreamMode.Write))
                    {
                        byte[] bytes = Encoding.UTF8.GetBytes(plain);
                        crypto.Write(bytes, 0, bytes.Length);
                    }
                    return Convert.ToBase64String(output.ToArray());
                }
            }

            public static string Decrypt(string cipher)
            {
                byte[] data = Convert.FromBase64String(cipher);
                using (Aes aes = Create())
                {
                    byte[] iv = new byte[aes.BlockSize / 8];
                    Array.Copy(data, iv, iv.Length);
                    aes.IV = iv;
                    using (var input = new MemoryStream(data, iv.Length, data.Length - iv.Length))
                    using (var crypto = new CryptoStream(input, aes.CreateDecryptor(), CryptoStreamMode.Read))
                    using (var reader = new StreamReader(crypto, Encoding.UTF8))
                        return reader.ReadToEnd();
                }
            }
        }
    }
}
