// Stands in for SQL Server Management Objects (SMO), Microsoft.SqlServer.Management.Common:
// the connection the Smo types work through. Scripts are split on GO lines as SMO does and each
// batch is sent over System.Data.SqlClient.
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Text;
using System.Text.RegularExpressions;

namespace Microsoft.SqlServer.Management.Common
{
    public class ConnectionSettings
    {
        /// <summary>Seconds to wait for the connection; 0 waits without limit. Read when it opens.</summary>
        public int ConnectTimeout { get; set; } = 15;
        /// <summary>Seconds each batch may run; 0 means no limit.</summary>
        public int StatementTimeout { get; set; } = 600;
    }

    public class ServerConnection : ConnectionSettings
    {
        private static readonly Regex GoLine = new Regex(@"^\s*GO\s*(--.*)?$", RegexOptions.IgnoreCase);
        private readonly string instance, login, password;
        private SqlConnection connection;

        /// <summary>SQL login to the instance; the connection opens on first use.</summary>
        public ServerConnection(string serverInstance, string userName, string password)
        {
            instance = serverInstance;
            login = userName;
            this.password = password;
        }

        /// <summary>Works on the given connection, opening it when it is closed.</summary>
        public ServerConnection(SqlConnection sqlConnection)
        {
            connection = sqlConnection;
        }

        internal SqlConnection Connection
        {
            get
            {
                if (connection == null)
                {
                    var csb = new SqlConnectionStringBuilder
                    {
                        DataSource = instance,
                        UserID = login,
                        Password = password,
                        ConnectTimeout = ConnectTimeout
                    };
                    connection = new SqlConnection(csb.ConnectionString);
                }
                if (connection.State != ConnectionState.Open) connection.Open();
                return connection;
            }
        }

        internal SqlCommand NewCommand(string sql)
        {
            return new SqlCommand(sql, Connection) { CommandTimeout = StatementTimeout };
        }

        /// <summary>Runs each batch of the script (batches end at GO lines); returns the rows affected.</summary>
        public int ExecuteNonQuery(string sqlCommand)
        {
            int rows = 0;
            foreach (string batch in Batches(sqlCommand))
                using (SqlCommand cmd = NewCommand(batch))
                    rows += Math.Max(cmd.ExecuteNonQuery(), 0);
            return rows;
        }

        public object ExecuteScalar(string sqlCommand)
        {
            using (SqlCommand cmd = NewCommand(sqlCommand))
                return cmd.ExecuteScalar();
        }

        // The transaction is the server's own (BEGIN TRANSACTION text), so every later batch on this
        // connection runs in it until it is committed or rolled back.
        public void BeginTransaction() { ExecuteNonQuery("BEGIN TRANSACTION"); }
        public void CommitTransaction() { ExecuteNonQuery("COMMIT TRANSACTION"); }
        public void RollBackTransaction() { ExecuteNonQuery("ROLLBACK TRANSACTION"); }

        /// <summary>Closes the connection; the next use opens it again.</summary>
        public void Disconnect()
        {
            if (connection != null) connection.Close();
        }

        private static IEnumerable<string> Batches(string script)
        {
            var batch = new StringBuilder();
            foreach (string line in script.Replace("\r\n", "\n").Split('\n'))
            {
                if (GoLine.IsMatch(line))
                {
                    if (batch.ToString().Trim().Length > 0) yield return batch.ToString();
                    batch.Clear();
                }
                else batch.Append(line).Append('\n');
            }
            if (batch.ToString().Trim().Length > 0) yield return batch.ToString();
        }
    }
}
