// Stands in for SQL Server Management Objects (SMO), Microsoft.SqlServer.Management.Smo: Backup
// and Restore to and from disk files, sent as BACKUP DATABASE / RESTORE DATABASE / RESTORE
// VERIFYONLY with the names and paths as parameters.
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;

namespace Microsoft.SqlServer.Management.Smo
{
    public enum BackupActionType { Database = 0 }

    public enum DeviceType { File = 2 }

    public class BackupDeviceItem
    {
        public BackupDeviceItem() { }

        public BackupDeviceItem(string name, DeviceType deviceType)
        {
            Name = name;
            DeviceType = deviceType;
        }

        public string Name { get; set; }
        public DeviceType DeviceType { get; set; }
    }

    public class BackupDeviceList : List<BackupDeviceItem> { }

    public class RelocateFile
    {
        public RelocateFile(string logicalFileName, string physicalFileName)
        {
            LogicalFileName = logicalFileName;
            PhysicalFileName = physicalFileName;
        }

        public string LogicalFileName { get; set; }
        public string PhysicalFileName { get; set; }
    }

    public abstract class BackupRestoreBase
    {
        public string Database { get; set; }
        public BackupDeviceList Devices { get; } = new BackupDeviceList();

        /// <summary>A command with @DB and the devices as "DISK = @D0, DISK = @D1 ...".</summary>
        internal SqlCommand NewCommand(Server srv, string format)
        {
            SqlCommand cmd = srv.ConnectionContext.NewCommand("");
            if (format.Contains("@DB")) cmd.Parameters.AddWithValue("@DB", Database ?? "");
            for (int i = 0; i < Devices.Count; i++)
                cmd.Parameters.AddWithValue("@D" + i, Devices[i].Name);
            cmd.CommandText = string.Format(format, string.Join(", ", Devices.Select((d, i) => "DISK = @D" + i)));
            return cmd;
        }
    }

    public class Backup : BackupRestoreBase
    {
        public BackupActionType Action { get; set; } = BackupActionType.Database;
        /// <summary>True gives a differential backup against the last full one.</summary>
        public bool Incremental { get; set; }

        public void SqlBackup(Server srv)
        {
            using (SqlCommand cmd = NewCommand(srv, "BACKUP DATABASE @DB TO {0}" + (Incremental ? " WITH DIFFERENTIAL" : "")))
                cmd.ExecuteNonQuery();
        }
    }

    public class Restore : BackupRestoreBase
    {
        public List<RelocateFile> RelocateFiles { get; } = new List<RelocateFile>();
        public bool NoRecovery { get; set; }
        public bool ReplaceDatabase { get; set; }
        public bool ContinueAfterError { get; set; }

        public void SqlRestore(Server srv)
        {
            using (SqlCommand cmd = NewCommand(srv, "RESTORE DATABASE @DB FROM {0} WITH "))
            {
                var options = new List<string>();
                for (int i = 0; i < RelocateFiles.Count; i++)
                {
                    cmd.Parameters.AddWithValue("@L" + i, RelocateFiles[i].LogicalFileName);
                    cmd.Parameters.AddWithValue("@P" + i, RelocateFiles[i].PhysicalFileName);
                    options.Add("MOVE @L" + i + " TO @P" + i);
                }
                if (ReplaceDatabase) options.Add("REPLACE");
                if (ContinueAfterError) options.Add("CONTINUE_AFTER_ERROR");
                options.Add(NoRecovery ? "NORECOVERY" : "RECOVERY");
                cmd.CommandText += string.Join(", ", options);
                cmd.ExecuteNonQuery();
            }
        }

        /// <summary>RESTORE VERIFYONLY; False with the server's error text when the backup does not check out.</summary>
        public bool SqlVerify(Server srv, out string errorMessage)
        {
            errorMessage = "";
            try
            {
                using (SqlCommand cmd = NewCommand(srv, "RESTORE VERIFYONLY FROM {0}"))
                    cmd.ExecuteNonQuery();
                return true;
            }
            catch (SqlException ex)
            {
                errorMessage = ex.Message;
                return false;
            }
        }
    }
}
