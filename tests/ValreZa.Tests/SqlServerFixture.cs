using System;
using System.Data.SqlClient;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;

[assembly: Xunit.CollectionBehavior(DisableTestParallelization = true)]

namespace ValreZa.Tests
{
    /// <summary>
    /// Starts the SQL Server stand-in (stubs/SqlServer, built with the solution) on a free loopback port with a
    /// temp data folder, makes the DVSB database and the DVSBSA login from 003's schema scripts, and stops the
    /// stand-in at the end.
    /// </summary>
    public class SqlServerFixture : IDisposable
    {
        public const string SaPassword = "Test#Pwd123";
        public const string DvsbPassword = "Ocr#Pwd456";
        public readonly int Port;
        public readonly string DataDir;
        public readonly string Root;
        private readonly Process server;
        private readonly StringBuilder serverLog = new StringBuilder();

        public SqlServerFixture()
        {
            Root = FindRoot();
            DataDir = Path.Combine(Path.GetTempPath(), "ocr_" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(DataDir);
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            Port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();

            string dll = Directory.GetFiles(Path.Combine(Root, "stubs", "SqlServer", "bin"), "SqlServer.dll", SearchOption.AllDirectories)
                .OrderByDescending(File.GetLastWriteTimeUtc).First(); // the newest build (Debug or Release)
            var psi = new ProcessStartInfo("dotnet", string.Format("\"{0}\" --port {1} --data \"{2}\" --sa-password {3} --browser-port 0", dll, Port, DataDir, SaPassword));
            psi.UseShellExecute = false;
            psi.RedirectStandardOutput = true;
            psi.RedirectStandardError = true;
            server = new Process { StartInfo = psi };
            server.OutputDataReceived += KeepLog;
            server.ErrorDataReceived += KeepLog;
            server.Start();
            server.BeginOutputReadLine();
            server.BeginErrorReadLine();
            try
            {
                WaitForPort();
                CreateDatabase();
            }
            catch
            {
                Dispose();
                throw;
            }
        }

        /// <summary>The database as 003's setup makes it: its scripts run in order, split on GO.</summary>
        private void CreateDatabase()
        {
            string scripts = Path.Combine(Root, "003_ServerApplication", "src", "Scripts");
            string create = File.ReadAllText(Path.Combine(scripts, "DVSBDATABASE.sql"))
                .Replace(@"C:\DVSB Data\DB", Path.Combine(DataDir, "DB")).Replace(@"C:\DVSB Data", DataDir);
            Directory.CreateDirectory(Path.Combine(DataDir, "DB"));
            using (var con = new SqlConnection(ConnectionString("master", "sa", SaPassword)))
            {
                con.Open();
                RunScript(con, create);
                RunScript(con, File.ReadAllText(Path.Combine(scripts, "CREATEMELRANEXLOGIN.sql")).Replace("DVSBSA_8uSr@CLd8", DvsbPassword));
            }
            using (var con = new SqlConnection(ConnectionString("DVSB", "sa", SaPassword)))
            {
                con.Open();
                foreach (string name in new[] { "DVSBTABLE.sql", "DVSBFUN.sql", "DVSBPROC.sql" })
                    RunScript(con, File.ReadAllText(Path.Combine(scripts, name)));
            }
        }

        public string ConnectionString(string database, string user, string password)
        {
            return string.Format("Data Source=127.0.0.1,{0};Initial Catalog={1};User ID={2};password={3}", Port, database, user, password);
        }

        /// <summary>What the stand-in wrote, for failure messages.</summary>
        public string Log
        {
            get { lock (serverLog) return serverLog.ToString(); }
        }

        private void KeepLog(object sender, DataReceivedEventArgs e)
        {
            lock (serverLog) serverLog.AppendLine(e.Data);
        }

        private static void RunScript(SqlConnection con, string script)
        {
            foreach (string batch in Regex.Split(script, @"^\s*GO\s*$", RegexOptions.Multiline | RegexOptions.IgnoreCase))
            {
                if (batch.Trim().Length == 0) continue;
                using (var cmd = new SqlCommand(batch, con))
                    cmd.ExecuteNonQuery();
            }
        }

        private void WaitForPort()
        {
            DateTime until = DateTime.Now.AddSeconds(60);
            while (true)
            {
                if (server.HasExited) throw new InvalidOperationException("The SQL Server stand-in exited: " + Log);
                try
                {
                    using (var client = new TcpClient())
                    {
                        client.Connect(IPAddress.Loopback, Port);
                        return;
                    }
                }
                catch (SocketException)
                {
                    if (DateTime.Now > until) throw new TimeoutException("The SQL Server stand-in did not listen: " + Log);
                    Thread.Sleep(200);
                }
            }
        }

        /// <summary>The repository's root, found upwards from the test assembly.</summary>
        private static string FindRoot()
        {
            var dir = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory);
            while (dir != null && !Directory.Exists(Path.Combine(dir.FullName, "stubs", "SqlServer")))
                dir = dir.Parent;
            if (dir == null) throw new DirectoryNotFoundException("repository root (stubs/SqlServer) not found");
            return dir.FullName;
        }

        public void Dispose()
        {
            try
            {
                if (!server.HasExited) server.Kill();
                server.WaitForExit(10000);
            }
            catch (InvalidOperationException) { }
            try { Directory.Delete(DataDir, true); } catch (IOException) { }
        }
    }
}
