Imports System.IO

''' <summary>
''' The SQL Server stand-in (stubs/SqlServer, built with the solution) on a free loopback port with a
''' temp data folder (without SQL Browser answers, so it takes no instance name from other runs),
''' with the test database holding a table, procedures and a scalar function; stopped at the end.
''' </summary>
Public Class SqlServerFixture
    Inherits SqlServerStandIn

    Public Const SaPassword As String = "Test#Pwd123"
    Public Const DBName As String = "DBOPTEST"

    Public Sub New()
        MyBase.New("dbop_", SaPassword, DBName, False)
        Try
            CreateDatabase()
        Catch
            Dispose()
            Throw
        End Try
    End Sub

    Private Sub CreateDatabase()
        Using con As New SqlConnection(ConnectionString("master", SaPassword))
            con.Open()
            RunScript(con, String.Format("CREATE DATABASE {0} ON (NAME={0}, FILENAME='{1}') LOG ON (NAME={0}_log, FILENAME='{2}')",
                                   DBName, Path.Combine(DataDir, DBName & ".mdf"), Path.Combine(DataDir, DBName & "_log.ldf")))
        End Using
        Using con As New SqlConnection(ConnectionString(DBName, SaPassword))
            con.Open()
            RunScript(con, "CREATE TABLE ITEM (ID INT NOT NULL PRIMARY KEY, NAME VARCHAR(20) NULL, DOC VARBINARY(MAX) NULL, MODDATE DATETIME NULL)")
            RunScript(con, "CREATE PROCEDURE ADDITEM @ID INT, @NAME VARCHAR(20) AS INSERT INTO ITEM (ID, NAME) VALUES (@ID, @NAME)")
            RunScript(con, "CREATE PROCEDURE GETITEMS @FROMID INT AS SELECT ID, NAME FROM ITEM WHERE ID >= @FROMID ORDER BY ID; SELECT COUNT(*) AS CNT FROM ITEM WHERE ID >= @FROMID")
            RunScript(con, "CREATE PROCEDURE ITEMNAME @ID INT, @NAME VARCHAR(20) OUTPUT, @CNT INT OUTPUT AS BEGIN SELECT @NAME = NAME FROM ITEM WHERE ID = @ID; SET @CNT = @CNT + 1; RETURN 7 END")
            RunScript(con, "CREATE FUNCTION DBO.ITEMPATH (@ID INT, @STATE CHAR(1)) RETURNS VARCHAR(50) AS BEGIN RETURN (SELECT @STATE + '\' + NAME FROM ITEM WHERE ID = @ID) END")
        End Using
    End Sub

    Public Overloads Function ConnectionString(ByVal database As String, ByVal password As String) As String
        Return ConnectionString(database, "sa", password)
    End Function

End Class
