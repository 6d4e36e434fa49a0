Imports System.Data.SqlClient

Namespace SQLINSTANCES

    ''' <summary>
    ''' Lists the databases of a SQL Server instance (SQLServer) for the user Username/Password,
    ''' as the setup wizard and frmDBChange offer them in their database lookup.
    ''' </summary>
    Public Class SQLInfoEnumerator

        Public Username As String = ""
        Public Password As String = ""
        Public SQLServer As String = ""

        ''' <summary>One row per user database of the instance (column "Database"), ordered by name.</summary>
        Public Function EnumerateSQLServersDatabases() As DataTable
            Dim dt As New DataTable("Databases")
            Using con As New SqlConnection("Data Source=" & SQLServer & ";Initial Catalog=master;User ID=" & Username & ";Password=" & Password)
                Using da As New SqlDataAdapter("SELECT name AS [Database] FROM sys.databases WHERE database_id > 4 ORDER BY name", con)
                    da.Fill(dt)
                End Using
            End Using
            Return dt
        End Function

    End Class

End Namespace
