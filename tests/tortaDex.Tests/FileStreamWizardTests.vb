Imports System.IO
Imports System.Text
Imports System.Data.SqlClient

''' <summary>
''' The FILESTREAM migration wizard frmUpdateStatus (U02), resumed at UpdateStep 4 (new SQL Server
''' installed): the database attached from its files, upper-casing, the 5.0.0930 scripts, the
''' documents copied into the database through UPDATEFILESTREAM, DBVERSION set. It runs in this process so that the test can
''' press its OK button and read the list frmFileNotTransferred shows.
''' </summary>
Public Class FileStreamWizardTests

    <Fact>
    Public Sub FileThatCannotBeCopiedIsListed()
        Using db As New UpdaterDatabase(withFileStream:=False)
            db.RunTestScript("Old5.1.1416.sql")
            db.RunTestScript("Old5.0.0930.sql")
            db.RunTestScript("Old4.5.0515.sql")
            Dim docs As String = Path.Combine(db.DataDir, "Docs")
            Dim folder As String = Path.Combine(docs, "FL00000001", "FL00000002")
            Directory.CreateDirectory(folder)
            File.WriteAllText(Path.Combine(folder, "FL00000003.txt"), "hello")
            ' Larger than a byte array can hold: GetBytesFromFile fails on it (a sparse file, no disk used).
            Using fs As New FileStream(Path.Combine(folder, "FL00000004.bin"), FileMode.Create)
                fs.SetLength(3L * 1024 * 1024 * 1024)
            End Using
            Directory.CreateDirectory(Path.Combine(docs, "WF"))
            File.WriteAllText(Path.Combine(docs, "WF", "scan.txt"), "scanned")
            Dim key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(UpdaterDatabase.ServerKey)
            key.SetValue("UpdateStep", "4")
            key.Close()
            db.Detach()
            DecryptAsMainDoes()

            Dim listed As DataTable = Nothing
            Dim messages As New List(Of String)
            Dim result As DialogResult
            Dim pressed As Boolean = False
            Dim versionStood As Boolean = False
            Dim until As DateTime = DateTime.Now.AddSeconds(180)
            Using wizard As New tortaDex.frmUpdateStatus, timer As New Timer With {.Interval = 200}
                AddHandler timer.Tick,
                    Sub()
                        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                            If f.GetType().Name = "frmFileNotTransferred" Then
                                listed = CType(CType(f.Controls.Find("gdFiles", True)(0), DevExpress.XtraGrid.GridControl).DataSource, DataTable).Copy()
                                f.DialogResult = DialogResult.OK
                                Return
                            ElseIf f.GetType().Name.Contains("MessageBox") Then
                                messages.Add(f.Text & ": " & String.Join(" ", f.Controls.Cast(Of Control).Select(Function(c) c.Text)))
                                f.DialogResult = DialogResult.OK
                                Return
                            End If
                        Next
                        ' The OK button opens frmFileNotTransferred as a dialog: pressed after this tick, so
                        ' that the timer goes on ticking while it is open. The wizard enables OK just before
                        ' it records the new version and its success, so it is pressed only once the
                        ' version stands, a tick later, as a user would.
                        Dim ok As Button = CType(wizard.Controls.Find("btnOK", True)(0), Button)
                        If DateTime.Now > until Then
                            timer.Stop()
                            wizard.DialogResult = DialogResult.Abort
                        ElseIf Not pressed AndAlso ok.Enabled AndAlso Not versionStood Then
                            versionStood = "5.0.0930".Equals(db.Scalar("SELECT DBVERSION FROM SETTING"))
                        ElseIf Not pressed AndAlso ok.Enabled Then
                            pressed = True
                            wizard.BeginInvoke(New MethodInvoker(AddressOf ok.PerformClick))
                        End If
                    End Sub
                timer.Start()
                result = wizard.ShowDialog()
            End Using

            Dim log As String = UpdaterDatabase.ReadLog()
            Assert.True(result = DialogResult.OK, result.ToString & " " & String.Join("; ", messages) & vbLf & log)
            Assert.Equal("5.0.0930", db.Scalar("SELECT DBVERSION FROM SETTING"))
            Assert.Equal("hello", Encoding.UTF8.GetString(CType(db.Scalar("SELECT DOCUMENT FROM CONTAINER WHERE FILEID = 'FL00000003'"), Byte())))
            Assert.Equal("scanned", Encoding.UTF8.GetString(CType(db.Scalar("SELECT DOCUMENT FROM WATCHFILEFOLDERSTRUCTURE WHERE FFID = 'WF00000001'"), Byte())))
            Assert.True(IsDBNull(db.Scalar("SELECT DOCUMENT FROM CONTAINER WHERE FILEID = 'FL00000004'")))

            ' The file that could not be copied, as frmFileNotTransferred showed it and ERROR.XML keeps it.
            Assert.NotNull(listed)
            Assert.Equal(1, listed.Rows.Count)
            Assert.Equal("FL00000004", listed.Rows(0)("ID"))
            Assert.Equal("big.bin", listed.Rows(0)("NAME"))
            Assert.EndsWith("FL00000004.bin", listed.Rows(0)("PATH").ToString)
            Assert.Equal("Cabinet\Folder\big.bin", listed.Rows(0)("NAMEPATH"))
            Assert.True(File.Exists(Path.Combine(docs, "ERROR.XML")))

            ' Upper-cased names, the 5.0.0930 columns, the DVSBSA login made with the sa password.
            Dim columns As List(Of String) = db.Table("SELECT c.name FROM sys.all_columns c, sys.all_objects t WHERE t.object_id = c.object_id AND t.name = 'FOLDERSTRUCTURE'").Rows.Cast(Of DataRow).Select(Function(r) r(0).ToString).ToList()
            Assert.Contains("NOTES", columns)
            Assert.DoesNotContain("Notes", columns)
            key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(UpdaterDatabase.ServerKey)
            Assert.Equal("6", key.GetValue("UpdateStep").ToString)
            Assert.Equal(Path.Combine(db.DataDir, "DB") & "\DVFStream", key.GetValue("UpdaterDBLocation"))
            Using con As New SqlConnection(db.ConnectionString(UpdaterDatabase.DBName, "DVSBSA", UpdaterDatabase.SaPassword))
                con.Open()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' What main does before it opens the wizard. Apart from the test so that the updater's module, which
    ''' reads the registry when it is first touched, is touched only once the database's values are set.
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Shared Sub DecryptAsMainDoes()
        tortaDex.mainMod.saPwd = tortaDex.mainMod.Decrypt(tortaDex.mainMod.saPwd, "PASSPHRASE_PLACEHOLDER", "SALT_PLACEHOLDER", "MD5", 9, "IV_PLACEHOLDER16", 192)
    End Sub

End Class
