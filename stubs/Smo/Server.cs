// Stands in for SQL Server Management Objects (SMO), Microsoft.SqlServer.Management.Smo: the
// server, its databases, killing sessions and attaching files, each sent as the equivalent T-SQL
// through the server's ServerConnection.
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Data.SqlClient;
using System.Linq;
using Microsoft.SqlServer.Management.Common;

namespace Microsoft.SqlServer.Management.Smo
{
    public enum AttachOptions { None = 0, RebuildLog = 4 }

    public enum RecoveryModel { Full = 1, BulkLogged = 2, Simple = 3 }

    public class Server
    {
        public Server(ServerConnection serverConnection)
        {
            ConnectionContext = serverConnection;
            Databases = new DatabaseCollection(this);
        }

        public ServerConnection ConnectionContext { get; }
        public DatabaseCollection Databases { get; }

        /// <summary>Ends every other session whose current database is this one.</summary>
        public void KillAllProcesses(string databaseName)
        {
            var spids = new List<int>();
            using (SqlCommand cmd = ConnectionContext.NewCommand("SELECT SPID FROM MASTER..SYSPROCESSES WHERE DBID = DB_ID(@DBNAME) AND SPID <> @@SPID"))
            {
                cmd.Parameters.AddWithValue("@DBNAME", databaseName);
                using (SqlDataReader rd = cmd.ExecuteReader())
                    while (rd.Read()) spids.Add(System.Convert.ToInt32(rd[0]));
            }
            // KILL takes no variable; the ids are integers read from the server.
            foreach (int spid in spids)
                ConnectionContext.ExecuteNonQuery("KILL " + spid);
        }

        /// <summary>Ends the database's sessions (rolling their work back) and drops it.</summary>
        public void KillDatabase(string database)
        {
            // ALTER/DROP DATABASE take no variables, so the name is quoted here.
            ConnectionContext.ExecuteNonQuery("ALTER DATABASE " + Bracket(database) + " SET SINGLE_USER WITH ROLLBACK IMMEDIATE DROP DATABASE " + Bracket(database));
        }

        /// <summary>CREATE DATABASE ... FOR ATTACH (or ATTACH_REBUILD_LOG) on the given files.</summary>
        public void AttachDatabase(string name, StringCollection files, AttachOptions attachOptions)
        {
            // CREATE DATABASE takes no variables, so the name and paths are quoted here.
            string fileList = string.Join(", ", files.Cast<string>().Select(f => "(FILENAME = N'" + f.Replace("'", "''") + "')"));
            ConnectionContext.ExecuteNonQuery("CREATE DATABASE " + Bracket(name) + " ON " + fileList +
                (attachOptions == AttachOptions.RebuildLog ? " FOR ATTACH_REBUILD_LOG" : " FOR ATTACH"));
        }

        internal static string Bracket(string name)
        {
            return "[" + name.Replace("]", "]]") + "]";
        }

        internal object Scalar(string sql, string databaseName)
        {
            using (SqlCommand cmd = ConnectionContext.NewCommand(sql))
            {
                cmd.Parameters.AddWithValue("@DBNAME", databaseName);
                return cmd.ExecuteScalar();
            }
        }
    }

    public class DatabaseCollection
    {
        private readonly Server server;

        internal DatabaseCollection(Server server) { this.server = server; }

        /// <summary>The database of that name, or null when the server has none.</summary>
        public Database this[string name]
        {
            get
            {
                object count = server.Scalar("SELECT COUNT(*) FROM SYS.DATABASES WHERE [NAME] = @DBNAME", name);
                return System.Convert.ToInt32(count) > 0 ? new Database(server, name) : null;
            }
        }
    }

    public class Database
    {
        internal Database(Server server, string name)
        {
            Name = name;
            DatabaseOptions = new DatabaseOptions(server, name);
        }

        public string Name { get; }
        public DatabaseOptions DatabaseOptions { get; }
    }

    public class DatabaseOptions
    {
        private readonly Server server;
        private readonly string name;

        internal DatabaseOptions(Server server, string name)
        {
            this.server = server;
            this.name = name;
        }

        /// <summary>sys.databases.recovery_model (1 full, 2 bulk-logged, 3 simple).</summary>
        public RecoveryModel RecoveryModel
        {
            get { return (RecoveryModel)System.Convert.ToInt32(server.Scalar("SELECT RECOVERY_MODEL FROM SYS.DATABASES WHERE [NAME] = @DBNAME", name)); }
        }
    }
}
