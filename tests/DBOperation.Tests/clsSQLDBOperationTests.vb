Imports DBOperation

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each call form of clsSQLDBOperation the parts use, against the SQL Server stand-in. Every test
''' starts from an empty ITEM table.
''' </summary>
Public Class clsSQLDBOperationTests
    Implements IClassFixture(Of SqlServerFixture), IDisposable

    Private ReadOnly fx As SqlServerFixture
    Private ReadOnly objDB As clsSQLDBOperation

    Public Sub New(ByVal fixture As SqlServerFixture)
        fx = fixture
        objDB = New clsSQLDBOperation(fx.ConnectionString(SqlServerFixture.DBName, SqlServerFixture.SaPassword))
        Assert.True(objDB.blnConOpen, If(objDB.sqlException Is Nothing, "", objDB.sqlException.ToString()) & fx.Log)
        objDB.cmdExecuteNonQuery("DELETE FROM ITEM")
    End Sub

    Private Function Count() As Object
        Return objDB.cmdExecuteScalar("SELECT COUNT(*) FROM ITEM", False)
    End Function

    <Fact>
    Public Sub FailedOpenTellsWrongPasswordFromMissingDatabase()
        Dim wrongPwd As New clsSQLDBOperation(fx.ConnectionString(SqlServerFixture.DBName, "wrong"))
        Assert.False(wrongPwd.blnConOpen)
        Assert.True(wrongPwd.blnDBpwd)
        Assert.True(wrongPwd.blnDBused)
        Assert.IsAssignableFrom(Of SqlException)(wrongPwd.sqlException)

        Dim noDB As New clsSQLDBOperation(fx.ConnectionString("NODB", SqlServerFixture.SaPassword))
        Assert.False(noDB.blnConOpen)
        Assert.False(noDB.blnDBpwd)
        Assert.False(noDB.blnDBused)

        objDB.closeConnection()
        Assert.Equal(ConnectionState.Closed, objDB.sqlcon.State)
        objDB.OpenConnection()
        Assert.True(objDB.blnConOpen)
        Assert.Equal(0, Count())
    End Sub

    <Fact>
    Public Sub CommandAfterTheServerEndedTheSessionOpensItAgain()
        ' A session left idle in the pool is ended with this one.
        Call New clsSQLDBOperation(fx.ConnectionString(SqlServerFixture.DBName, SqlServerFixture.SaPassword)).Dispose()
        Using admin As New SqlConnection(fx.ConnectionString("master", SqlServerFixture.SaPassword)), cmd As New SqlCommand("ALTER DATABASE " & SqlServerFixture.DBName & " SET SINGLE_USER WITH ROLLBACK IMMEDIATE ALTER DATABASE " & SqlServerFixture.DBName & " SET MULTI_USER", admin)
            admin.Open()
            cmd.ExecuteNonQuery()
        End Using
        ' SqlClient still reports the connection open: the command that meets the ended session fails.
        Assert.ThrowsAny(Of SqlException)(Function() Count())
        Assert.Equal(0, Count())
    End Sub

    <Fact>
    Public Sub AdHocCommands()
        Dim doc As Byte() = {1, 2, 3, 0, 255}
        Dim modDate As New DateTime(2020, 5, 6, 7, 8, 9)
        objDB.cmdExecuteNonQuery("INSERT INTO ITEM (ID, NAME) VALUES (1, 'one')")
        objDB.cmdExecuteNonQuery("INSERT INTO ITEM (ID, NAME) VALUES (2, NULL)", Nothing, Nothing, Nothing, Nothing)
        ' Names without "@", with their SqlDbTypes and sizes, as 001 and 007 pass them.
        objDB.cmdExecuteNonQuery("UPDATE ITEM SET DOC = @1, MODDATE = @MODDATE WHERE ID = @2",
                                 New ArrayList From {"1", "MODDATE", "2"}, New ArrayList From {doc, modDate, 1},
                                 New ArrayList From {SqlDbType.VarBinary, SqlDbType.DateTime, SqlDbType.Int}, New ArrayList From {doc.Length, 19, 4})

        Assert.Equal("one", objDB.cmdExecuteScalar("SELECT NAME FROM ITEM WHERE ID = 1", False))
        Assert.Equal(-1, objDB.cmdExecuteScalar("SELECT NAME FROM ITEM WHERE ID = 2", False))
        Assert.True(objDB.cmdExecuteScalar("SELECT NAME FROM ITEM WHERE ID = 3") = "-1")
        Assert.Equal(DBNull.Value, objDB.cmdExecuteScalar("SELECT NAME FROM ITEM WHERE ID = 2", True))

        Dim ds As DataSet = objDB.cmdDataset("SELECT ID, NAME, DOC, MODDATE FROM ITEM ORDER BY ID")
        Assert.Equal(2, ds.Tables("Table").Rows.Count)
        Assert.Equal(doc, ds.Tables("Table").Rows(0)("DOC"))
        Assert.Equal(modDate, ds.Tables("Table").Rows(0)("MODDATE"))
        Dim dsWF As DataSet = Nothing
        objDB.cmdDataset("SELECT ID FROM ITEM", dsWF, "WF")
        Assert.Equal(2, dsWF.Tables("WF").Rows.Count)
        Dim dt As DataTable = objDB.cmdDataTable("SELECT ID FROM ITEM WHERE NAME IS NULL")
        Assert.Equal(2, dt.Rows(0)("ID"))
    End Sub

    <Fact>
    Public Sub StoredProceduresShortForms()
        Dim names As New ArrayList From {"ID", "NAME"}
        objDB.storeProcedureNonQuery("ADDITEM", names, New ArrayList From {10, "ten"})
        objDB.storeProcedureNonQuery("ADDITEM", names, New ArrayList From {11, DBNull.Value})
        Dim fromNames As New ArrayList From {"FROMID"}
        Dim fromValues As New ArrayList From {10}

        Dim ds As DataSet = objDB.storeProcedureDataset("GETITEMS", fromNames, fromValues)
        Assert.Equal("ten", ds.Tables("Table").Rows(0)("NAME"))
        Assert.Equal(2, ds.Tables("Table1").Rows(0)("CNT"))
        Dim dsSearch As New DataSet
        objDB.storeProcedureDataset("GETITEMS", dsSearch, fromNames, fromValues)
        Assert.True(dsSearch.Tables.Contains("TABLE1"))
        Dim dsNamed As New DataSet
        objDB.storeProcedureDataset("GETITEMS", dsNamed, fromNames, fromValues, "RECORDS", Nothing)
        Assert.Equal(2, dsNamed.Tables("RECORDS").Rows.Count)

        Dim dt As DataTable = objDB.storeProcedureDataTable("GETITEMS", fromNames, fromValues, Nothing)
        Assert.Equal(DBNull.Value, dt.Rows(1)("NAME"))
        Dim dtFilled As New DataTable
        objDB.storeProcedureDataTable("GETITEMS", dtFilled, fromNames, New ArrayList From {11}, Nothing)
        Assert.Equal(1, dtFilled.Rows.Count)
    End Sub

    <Fact>
    Public Sub StoredProceduresLongForms()
        objDB.cmdExecuteNonQuery("INSERT INTO ITEM (ID, NAME) VALUES (5, 'five')")
        Dim names As New ArrayList From {"ID", "NAME", "CNT"}
        Dim directions As New ArrayList From {1, 2, 3}
        Dim types As New ArrayList From {SqlDbType.Int, SqlDbType.VarChar, SqlDbType.Int}
        Dim sizes As New ArrayList From {4, 20, 4}

        ' Output and input-output values come back in list order; the result is the RETURN value.
        Dim outputs As New ArrayList
        Assert.Equal(7, objDB.storeProcedureNonQuery("ITEMNAME", names, New ArrayList From {5, DBNull.Value, 41}, directions, outputs, types, sizes))
        Assert.Equal(New Object() {"five", 42}, outputs.ToArray())
        outputs = New ArrayList
        Assert.Equal(7, objDB.storeProcedureScalar("ITEMNAME", names, New ArrayList From {5, DBNull.Value, 1}, directions, outputs, types, sizes))
        Assert.Equal("five", outputs(0))

        ' A scalar function called as a procedure answers its value, in both forms the parts use.
        Dim fnNames As New ArrayList From {"ID", "STATE"}
        Dim fnValues As New ArrayList From {5, "N"}
        Assert.Equal("N\five", objDB.storeProcedureScalar("DBO.[ITEMPATH]", fnNames, fnValues, New ArrayList From {1, 1}, New ArrayList, New ArrayList From {SqlDbType.Int, SqlDbType.Char}, New ArrayList From {4, 1}))
        Assert.Equal("N\five", objDB.storeProcedureScalar("DBO.[ITEMPATH]", fnNames, fnValues, Nothing, Nothing, Nothing, Nothing))

        Dim ds As DataSet = objDB.storeProcedureDataset("GETITEMS", New ArrayList From {"FROMID"}, New ArrayList From {5}, "OCR", New ArrayList From {1}, New ArrayList From {SqlDbType.Int}, New ArrayList From {4})
        Assert.Equal("five", ds.Tables("OCR").Rows(0)("NAME"))
        Assert.Equal(1, ds.Tables("OCR1").Rows(0)("CNT"))
    End Sub

    <Fact>
    Public Sub TransactionsRollBackAndCommit()
        Dim names As New ArrayList From {"ID", "NAME"}
        objDB.BeginTran()
        Assert.True(objDB.blnTran)
        objDB.storeProcedureNonQuery("ADDITEM", names, New ArrayList From {20, "a"})
        objDB.cmdExecuteNonQuery("INSERT INTO ITEM (ID, NAME) VALUES (21, 'b')")
        Assert.Equal(2, Count())
        objDB.RollbackTran()
        Assert.False(objDB.blnTran)
        Assert.Equal(0, Count())

        objDB.BeginTran()
        objDB.storeProcedureNonQuery("ADDITEM", names, New ArrayList From {22, "c"})
        objDB.CommitTran()
        ' A failing command inside a transaction, then the rollback the callers do in Catch.
        objDB.BeginTran()
        objDB.storeProcedureNonQuery("ADDITEM", names, New ArrayList From {23, "d"})
        Assert.ThrowsAny(Of SqlException)(Sub() objDB.storeProcedureNonQuery("ADDITEM", names, New ArrayList From {22, "e"}))
        objDB.RollbackTran()

        Dim other As New clsSQLDBOperation(fx.ConnectionString(SqlServerFixture.DBName, SqlServerFixture.SaPassword))
        Assert.Equal("c", other.cmdExecuteScalar("SELECT NAME FROM ITEM WHERE ID = 22", False))
        Assert.Equal(1, other.cmdExecuteScalar("SELECT COUNT(*) FROM ITEM", False))
        other.Dispose()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        objDB.Dispose()
    End Sub

End Class
