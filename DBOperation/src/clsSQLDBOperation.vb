''' <summary>
''' Data access shared by the parts: one SqlConnection, opened by the constructor, and the
''' commands and stored-procedure calls the parts make on it. Parameter names are passed without
''' "@"; the lists of names, values, directions (1 Input, 2 Output, 3 InputOutput), SqlDbTypes and
''' sizes are parallel by index. Between BeginTran and CommitTran/RollbackTran every command runs in
''' that transaction. Command errors are thrown to the caller; a failed open is recorded instead.
''' </summary>
Public Class clsSQLDBOperation
    Implements IDisposable

    Public sqlcon As SqlConnection
    ''' <summary>The command of the last call (callers dispose it).</summary>
    Public sqlcmd As SqlCommand
    ''' <summary>The exception of the last failed open, Nothing after a good one.</summary>
    Public sqlException As Exception
    ''' <summary>True while a transaction is open (callers also set and clear it).</summary>
    Public blnTran As Boolean

    Private strConnection As String
    Private sqlTran As SqlTransaction
    Private _blnConOpen As Boolean
    Private _blnDBpwd As Boolean
    Private _blnDBused As Boolean = True

    Public Sub New(ByVal connectionString As String)
        strConnection = connectionString
        OpenConnection()
    End Sub

    ''' <summary>The connection is open.</summary>
    Public ReadOnly Property blnConOpen() As Boolean
        Get
            Return _blnConOpen
        End Get
    End Property

    ''' <summary>The last open failed on the login itself (wrong password): error 18456 alone.</summary>
    Public ReadOnly Property blnDBpwd() As Boolean
        Get
            Return _blnDBpwd
        End Get
    End Property

    ''' <summary>False when the last open failed because the database could not be opened (4060).</summary>
    Public ReadOnly Property blnDBused() As Boolean
        Get
            Return _blnDBused
        End Get
    End Property

#Region "Connection"
    Public Sub OpenConnection()
        Dim blnLogin As Boolean = False
        _blnDBpwd = False
        _blnDBused = True
        Try
            If sqlcon Is Nothing OrElse sqlcon.State <> ConnectionState.Open Then
                If sqlcon IsNot Nothing Then sqlcon.Dispose()
                sqlTran = Nothing
                sqlcon = New SqlConnection(strConnection)
                sqlcon.Open()
            End If
            _blnConOpen = True
            sqlException = Nothing
        Catch ex As System.Data.SqlClient.SqlException
            _blnConOpen = False
            sqlException = ex
            For Each er As SqlError In ex.Errors
                If er.Number = 4060 Then _blnDBused = False
                If er.Number = 18456 Then blnLogin = True
            Next
            _blnDBpwd = blnLogin And _blnDBused
        Catch ex As Exception
            _blnConOpen = False
            sqlException = ex
        End Try
    End Sub

    Public Sub closeConnection()
        If sqlcon IsNot Nothing Then sqlcon.Close()
        sqlTran = Nothing
        _blnConOpen = False
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        closeConnection()
        If sqlcon IsNot Nothing Then sqlcon.Dispose()
        If sqlcmd IsNot Nothing Then sqlcmd.Dispose()
    End Sub

    Public Sub MemoryRefresh()
        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.Collect()
    End Sub
#End Region

#Region "Transactions"
    Public Sub BeginTran()
        sqlTran = sqlcon.BeginTransaction()
        blnTran = True
    End Sub

    Public Sub CommitTran()
        If sqlTran IsNot Nothing Then sqlTran.Commit()
        sqlTran = Nothing
        blnTran = False
    End Sub

    ''' <summary>A transaction the server has already ended is just forgotten.</summary>
    Public Sub RollbackTran()
        If sqlTran IsNot Nothing AndAlso sqlTran.Connection IsNot Nothing Then sqlTran.Rollback()
        sqlTran = Nothing
        blnTran = False
    End Sub
#End Region

#Region "Commands"
    Public Function cmdDataset(ByVal cmdText As String) As DataSet
        Dim ds As New DataSet
        Fill(NewCommand(cmdText, CommandType.Text), ds, Nothing)
        Return ds
    End Function

    ''' <summary>Fills ds (made when Nothing) into the table tableName.</summary>
    Public Sub cmdDataset(ByVal cmdText As String, ByRef ds As DataSet, ByVal tableName As String)
        If ds Is Nothing Then ds = New DataSet
        Fill(NewCommand(cmdText, CommandType.Text), ds, tableName)
    End Sub

    Public Function cmdDataTable(ByVal cmdText As String, Optional ByVal arrayParam As ArrayList = Nothing, Optional ByVal arrayValue As ArrayList = Nothing) As DataTable
        Dim dt As New DataTable
        Dim cmd As SqlCommand = NewCommand(cmdText, CommandType.Text)
        AddParameters(cmd, arrayParam, arrayValue, Nothing, Nothing, Nothing)
        Using adp As New SqlDataAdapter(cmd)
            adp.Fill(dt)
        End Using
        Return dt
    End Function

    ''' <summary>
    ''' The first column of the first row. With blnNOTNULL False, no row or NULL gives -1.
    ''' </summary>
    Public Function cmdExecuteScalar(ByVal cmdText As String, Optional ByVal blnNOTNULL As Boolean = False, Optional ByVal arrayParam As ArrayList = Nothing, Optional ByVal arrayValue As ArrayList = Nothing) As Object
        Dim cmd As SqlCommand = NewCommand(cmdText, CommandType.Text)
        AddParameters(cmd, arrayParam, arrayValue, Nothing, Nothing, Nothing)
        Dim result As Object = cmd.ExecuteScalar()
        If Not blnNOTNULL AndAlso (result Is Nothing OrElse result Is DBNull.Value) Then Return -1
        Return result
    End Function

    Public Sub cmdExecuteNonQuery(ByVal cmdText As String, Optional ByVal arrayParam As ArrayList = Nothing, Optional ByVal arrayValue As ArrayList = Nothing, Optional ByVal paramDbType As ArrayList = Nothing, Optional ByVal paramSize As ArrayList = Nothing)
        Dim cmd As SqlCommand = NewCommand(cmdText, CommandType.Text)
        AddParameters(cmd, arrayParam, arrayValue, Nothing, paramDbType, paramSize)
        cmd.ExecuteNonQuery()
    End Sub
#End Region

#Region "Stored procedures"
    Public Sub storeProcedureNonQuery(ByVal proName As String, ByVal parameter As ArrayList, ByVal paraValue As ArrayList)
        Dim cmd As SqlCommand = NewCommand(proName, CommandType.StoredProcedure)
        AddParameters(cmd, parameter, paraValue, Nothing, Nothing, Nothing)
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Output and InputOutput values are appended to OutPutValue in list order; the result is the
    ''' procedure's RETURN value.
    ''' </summary>
    Public Function storeProcedureNonQuery(ByVal proName As String, ByVal parameter As ArrayList, ByVal paraValue As ArrayList, ByVal paramType As ArrayList, ByRef OutPutValue As ArrayList, ByVal paramDbType As ArrayList, ByVal paramSize As ArrayList) As Object
        Dim cmd As SqlCommand = NewCommand(proName, CommandType.StoredProcedure)
        AddParameters(cmd, parameter, paraValue, paramType, paramDbType, paramSize)
        cmd.ExecuteNonQuery()
        ReadOutputs(cmd, paramType, OutPutValue)
        Return cmd.Parameters("@RETURN_VALUE").Value
    End Function

    ''' <summary>
    ''' The first column of the first row the procedure selects or, when it selects nothing (a
    ''' scalar function called as a procedure), its RETURN value.
    ''' </summary>
    Public Function storeProcedureScalar(ByVal proName As String, ByVal parameter As ArrayList, ByVal paraValue As ArrayList, ByVal paramType As ArrayList, ByRef OutPutValue As ArrayList, ByVal paramDbType As ArrayList, ByVal paramSize As ArrayList) As Object
        Dim cmd As SqlCommand = NewCommand(proName, CommandType.StoredProcedure)
        AddParameters(cmd, parameter, paraValue, paramType, paramDbType, paramSize)
        Dim result As Object = cmd.ExecuteScalar()
        ReadOutputs(cmd, paramType, OutPutValue)
        If result Is Nothing Then result = cmd.Parameters("@RETURN_VALUE").Value
        Return result
    End Function

    ''' <summary>Every result set comes back as Table, Table1 ... (or tableName, tableName1 ...).</summary>
    Public Function storeProcedureDataset(ByVal proName As String, ByVal parameter As ArrayList, ByVal paraValue As ArrayList, Optional ByVal tableName As String = Nothing, Optional ByVal paramType As ArrayList = Nothing, Optional ByVal paramDbType As ArrayList = Nothing, Optional ByVal paramSize As ArrayList = Nothing) As DataSet
        Dim ds As New DataSet
        Dim cmd As SqlCommand = NewCommand(proName, CommandType.StoredProcedure)
        AddParameters(cmd, parameter, paraValue, paramType, paramDbType, paramSize)
        Fill(cmd, ds, tableName)
        Return ds
    End Function

    ''' <summary>Fills ds (made when Nothing); paramType is not used, every parameter is an input.</summary>
    Public Sub storeProcedureDataset(ByVal proName As String, ByRef ds As DataSet, ByVal parameter As ArrayList, ByVal paraValue As ArrayList, Optional ByVal tableName As String = Nothing, Optional ByVal paramType As ArrayList = Nothing)
        If ds Is Nothing Then ds = New DataSet
        Dim cmd As SqlCommand = NewCommand(proName, CommandType.StoredProcedure)
        AddParameters(cmd, parameter, paraValue, Nothing, Nothing, Nothing)
        Fill(cmd, ds, tableName)
    End Sub

    ''' <summary>paramType is not used; every parameter is an input.</summary>
    Public Function storeProcedureDataTable(ByVal proName As String, ByVal parameter As ArrayList, ByVal paraValue As ArrayList, Optional ByVal paramType As ArrayList = Nothing) As DataTable
        Dim dt As New DataTable
        storeProcedureDataTable(proName, dt, parameter, paraValue, paramType)
        Return dt
    End Function

    Public Sub storeProcedureDataTable(ByVal proName As String, ByRef dt As DataTable, ByVal parameter As ArrayList, ByVal paraValue As ArrayList, Optional ByVal paramType As ArrayList = Nothing)
        If dt Is Nothing Then dt = New DataTable
        Dim cmd As SqlCommand = NewCommand(proName, CommandType.StoredProcedure)
        AddParameters(cmd, parameter, paraValue, Nothing, Nothing, Nothing)
        Using adp As New SqlDataAdapter(cmd)
            adp.Fill(dt)
        End Using
    End Sub
#End Region

#Region "Helpers"
    ''' <summary>A new command on the connection, in the open transaction, kept in sqlcmd.</summary>
    Private Function NewCommand(ByVal cmdText As String, ByVal cmdType As CommandType) As SqlCommand
        ' A connection no longer open (a command found its session ended) is opened again outside a
        ' transaction; the pool is emptied first, as it would hand back sessions the server ended too.
        If sqlTran Is Nothing AndAlso sqlcon.State <> ConnectionState.Open Then SqlConnection.ClearPool(sqlcon) : OpenConnection()
        sqlcmd = New SqlCommand(cmdText, sqlcon)
        sqlcmd.CommandType = cmdType
        sqlcmd.CommandTimeout = 0
        If sqlTran IsNot Nothing AndAlso sqlTran.Connection IsNot Nothing Then sqlcmd.Transaction = sqlTran
        If cmdType = CommandType.StoredProcedure Then
            sqlcmd.Parameters.Add("@RETURN_VALUE", SqlDbType.Variant).Direction = ParameterDirection.ReturnValue
        End If
        Return sqlcmd
    End Function

    ''' <summary>
    ''' Adds "@" & name for each name. Without types a parameter is typed from its value; Nothing
    ''' is sent as NULL. Without directions every parameter is an input.
    ''' </summary>
    Private Sub AddParameters(ByVal cmd As SqlCommand, ByVal names As ArrayList, ByVal values As ArrayList, ByVal directions As ArrayList, ByVal dbTypes As ArrayList, ByVal sizes As ArrayList)
        If names Is Nothing Then Return
        For ii As Integer = 0 To names.Count - 1
            Dim p As New SqlParameter
            p.ParameterName = "@" & names(ii)
            If dbTypes IsNot Nothing Then p.SqlDbType = CType(CInt(dbTypes(ii)), SqlDbType)
            If dbTypes IsNot Nothing AndAlso sizes IsNot Nothing Then p.Size = CInt(sizes(ii))
            cmd.Parameters.Add(p)
            If directions IsNot Nothing Then p.Direction = CType(CInt(directions(ii)), ParameterDirection)
            If values(ii) Is Nothing Then p.Value = DBNull.Value Else p.Value = values(ii)
        Next
    End Sub

    Private Sub ReadOutputs(ByVal cmd As SqlCommand, ByVal directions As ArrayList, ByRef outputs As ArrayList)
        If directions Is Nothing Then Return
        For ii As Integer = 0 To directions.Count - 1
            If CInt(directions(ii)) = ParameterDirection.Output OrElse CInt(directions(ii)) = ParameterDirection.InputOutput Then
                If outputs Is Nothing Then outputs = New ArrayList
                outputs.Add(cmd.Parameters(ii + 1).Value)
            End If
        Next
    End Sub

    Private Sub Fill(ByVal cmd As SqlCommand, ByVal ds As DataSet, ByVal tableName As String)
        Using adp As New SqlDataAdapter(cmd)
            If String.IsNullOrEmpty(tableName) Then adp.Fill(ds) Else adp.Fill(ds, tableName)
        End Using
    End Sub
#End Region

End Class
