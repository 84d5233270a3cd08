''' <summary>
''' Wraps one shared ADO.NET connection to either a Jet database, through a provider factory taken
''' from configuration, or SQL Server, through SqlClient. The provider is chosen in OpenDatabase,
''' which must run before any query method. Each Execute method reopens the connection through
''' GetConnection. For SQL Server the connection is closed again after each fill, scalar and
''' non-query, and a reader closes it when the reader itself is closed; a Jet connection stays open
''' after first use. A writable ExecuteDataSet adds a command builder and an update handler, so rows
''' inserted later through the returned AdoNetRecordset get their identity value written back into
''' the field named by idFieldName.
''' </summary>
Friend Class AdoNetDatabase
    Implements IDisposable

    Private _connection As System.Data.Common.DbConnection
    Private _transaction As System.Data.Common.DbTransaction
    Private _factory As System.Data.Common.DbProviderFactory
    Private _connectionString As String
    ''' <summary>
    ''' Jet keeps the connection's DataSource; SQL Server joins server and database, e.g. data
    ''' source "srv" and database "db" give "srv\db".
    ''' </summary>
    Private _databasePathAndName As String
    ' ReSharper disable once InconsistentNaming
    Private _idFieldName As String
    ' ReSharper disable once InconsistentNaming
    Private _isJetDb As Boolean
    ' ReSharper disable once InconsistentNaming
    Private _disposed As Boolean


    Public Sub Dispose() Implements IDisposable.Dispose
        ' Não altere esse código. Coloque o código de limpeza no método Dispose(ByVal disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' The connection is released whatever the disposing flag is, and only on the first call; the
    ''' transaction field is not touched here.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Verificar se Dispose já foi chamado.
        If Not Me._disposed Then
            ' Se disposing for true, liberar todos os recursos gerenciados
            ' chamados por clientes explicitamente
            If disposing Then
            End If

            If _connection IsNot Nothing Then
                _connection.Dispose()
                _connection = Nothing
            End If

        End If
        Me._disposed = True
    End Sub

    ''' <summary>
    ''' Returns False only when Open leaves the connection closed; errors from the provider lookup
    ''' or from Open propagate to the caller.
    ''' </summary>
    Public Function OpenDatabase(ByVal connectionString As String) As Boolean
        _connectionString = connectionString
        ' Any connection string containing "Jet", in any case, selects the Jet provider (the
        ' JetProviderInvariantName setting, else OleDb), for example
        ' "Provider=Microsoft.Jet.OLEDB.4.0;..."; every other string is treated as SQL Server.
        _isJetDb = (connectionString.IndexOf("Jet", StringComparison.InvariantCultureIgnoreCase) >= 0)

        If _isJetDb Then
            ' When the JetProviderInvariantName setting is absent the lookup gives Nothing and
            ' OleDb is used.
            _factory = System.Data.Common.DbProviderFactories.GetFactory(If(System.Configuration.ConfigurationManager.AppSettings("JetProviderInvariantName"), "System.Data.OleDb"))
        Else
            _factory = System.Data.Common.DbProviderFactories.GetFactory("System.Data.SqlClient")
        End If

        If Not GetConnection() Then
            Return False
        End If

        If _isJetDb Then
            _databasePathAndName = _connection.DataSource
        Else
            _databasePathAndName = _connection.DataSource & "\" & _connection.Database
            ' Closed straight away so that SQL Server connections are open only during individual
            ' calls.
            _connection.Close()
        End If

        Return True
    End Function

    ''' <summary>
    ''' SQL Server gets a concrete SqlConnection because CreateCommand and ExecuteDataSet cast the
    ''' connection to that type.
    ''' </summary>
    Private Function CreateConnection() As System.Data.Common.DbConnection
        If _isJetDb Then
            Dim conn As System.Data.Common.DbConnection = _factory.CreateConnection()
            conn.ConnectionString = _connectionString
            Return conn
        Else
            Return New System.Data.SqlClient.SqlConnection(_connectionString)
        End If
    End Function

    ''' <summary>
    ''' Creates the connection lazily and opens it only when its state is exactly Closed. On any
    ''' exception it closes the connection and rethrows, so the caller sees the original error.
    ''' </summary>
    Private Function GetConnection() As Boolean
        Try

            If _connection Is Nothing Then
                _connection = CreateConnection()
            End If

            If _connection.State = System.Data.ConnectionState.Closed Then
                _connection.Open()

                If _connection.State = System.Data.ConnectionState.Closed Then
                    Return False
                End If
            End If
        Catch
            If _connection IsNot Nothing Then
                _connection.Close()
            End If
            Throw
        End Try
        Return True
    End Function

    Private Function CreateCommand(ByVal commandText As String) As System.Data.Common.DbCommand
        If _isJetDb Then
            Dim cmd As System.Data.Common.DbCommand = _factory.CreateCommand()
            cmd.CommandText = commandText
            cmd.Connection = _connection
            Return cmd
        Else
            Return New System.Data.SqlClient.SqlCommand(commandText, CType(_connection, System.Data.SqlClient.SqlConnection))
        End If
    End Function

    ''' <summary>
    ''' Does nothing if no connection was ever created. Dispose afterwards clears the field, so a
    ''' later Execute call would build a fresh connection.
    ''' </summary>
    Public Sub CloseDatabase()
        If _connection Is Nothing Then Return

        If _connection.State <> ConnectionState.Closed Then _connection.Close()
        _connection.Dispose()

        Dispose()
    End Sub

    ''' <summary>
    ''' A DataSet contributes only its first table. A reader gets no adapter, so its recordset is
    ''' forward-only. Any other object type yields Nothing.
    ''' </summary>
    Public Function CreateIRecordset(ByVal dataObject As Object, Optional ByVal dataAdapter As System.Data.Common.DbDataAdapter = Nothing) As AdoNetRecordset
        If TypeOf dataObject Is System.Data.DataTable Then
            Return New AdoNetRecordset(CType(dataObject, System.Data.DataTable), dataAdapter)
        End If

        If TypeOf dataObject Is System.Data.DataSet Then
            Return New AdoNetRecordset(CType(dataObject, System.Data.DataSet).Tables(0), dataAdapter)
        End If

        If TypeOf dataObject Is System.Data.Common.DbDataReader Then
            Return New AdoNetRecordset(CType(dataObject, System.Data.Common.DbDataReader))
        End If

        Return Nothing
    End Function

    Public Function ExecuteDataSet(ByVal commandText As String, Optional ByVal [readOnly] As Boolean = True, Optional ByVal idFieldName As String = Nothing) As AdoNetRecordset
        If Not GetConnection() Then Return Nothing

        Dim da As System.Data.Common.DbDataAdapter
        Dim cb As System.Data.Common.DbCommandBuilder

        If _isJetDb Then
            da = _factory.CreateDataAdapter()
            da.SelectCommand = CreateCommand(commandText)
        Else
            da = New System.Data.SqlClient.SqlDataAdapter(commandText, CType(_connection, System.Data.SqlClient.SqlConnection))
        End If

        Dim dt As New System.Data.DataTable

        If Not [readOnly] Then
            ' Stored on the instance, so a later writable call also changes the field that
            ' handlers attached by earlier calls will use.
            _idFieldName = idFieldName

            If _isJetDb Then
                cb = _factory.CreateCommandBuilder()
                cb.DataAdapter = da
                ' Other providers write the new identity back themselves.
                If TypeOf da Is System.Data.OleDb.OleDbDataAdapter Then AddHandler CType(da, System.Data.OleDb.OleDbDataAdapter).RowUpdated, AddressOf OnRowUpdated
            Else
                cb = New System.Data.SqlClient.SqlCommandBuilder(CType(da, System.Data.SqlClient.SqlDataAdapter))
                AddHandler CType(da, System.Data.SqlClient.SqlDataAdapter).RowUpdating, AddressOf OnRowUpdating
            End If
        End If

        ' The connection is already open here, so Fill leaves it open; the SQL Server branch below
        ' closes it.
        da.Fill(dt)

        If Not _isJetDb Then _connection.Close()

        Return CreateIRecordset(dt, da)
    End Function

    Private Sub OnRowUpdating(ByVal sender As Object, ByVal e As System.Data.Common.RowUpdatingEventArgs)
        If _idFieldName Is Nothing Then Return
        If e.StatementType = System.Data.StatementType.Insert Then
            ' For example, idFieldName "Id" turns an INSERT into "...; SELECT Id =
            ' Scope_Identity()". FirstReturnedRecord then copies the returned Id column into the
            ' inserted DataRow.
            e.Command.CommandText &= "; SELECT " & _idFieldName & " = Scope_Identity()"

            e.Command.UpdatedRowSource = System.Data.UpdateRowSource.FirstReturnedRecord
        End If
    End Sub

    Private Sub OnRowUpdated(ByVal sender As Object, ByVal e As System.Data.OleDb.OleDbRowUpdatedEventArgs)
        If _idFieldName Is Nothing Then Return
        If e.StatementType = System.Data.StatementType.Insert Then
            Dim cmd As System.Data.Common.DbCommand = CreateCommand("SELECT @@IDENTITY")
            e.Row(_idFieldName) = CType(cmd.ExecuteScalar(), Integer)
            e.Status = System.Data.UpdateStatus.SkipCurrentRow
        End If
    End Sub

    ''' <summary>
    ''' Moves to the first record before returning, so the caller can test EOF and read fields at
    ''' once. For SQL Server, closing the reader also closes the shared connection.
    ''' </summary>
    Public Function ExecuteReader(ByVal commandText As String) As AdoNetRecordset
        If Not GetConnection() Then Return Nothing

        Dim cmd As System.Data.Common.DbCommand = CreateCommand(commandText)
        Dim dr As System.Data.Common.DbDataReader
        Dim cbh As System.Data.CommandBehavior

        If _isJetDb Then
            cbh = System.Data.CommandBehavior.Default
        Else
            cbh = System.Data.CommandBehavior.CloseConnection
        End If

        dr = cmd.ExecuteReader(cbh)
        Dim rec As AdoNetRecordset = CreateIRecordset(dr)
        rec.MoveNext()
        Return rec
    End Function

    ''' <summary>
    ''' Both a DBNull result and Nothing (e.g. no rows) come back as Nothing.
    ''' </summary>
    Public Function ExecuteScalar(ByVal commandText As String) As Object
        If Not GetConnection() Then Return Nothing

        Dim cmd As System.Data.Common.DbCommand = CreateCommand(commandText)
        Dim val As Object = cmd.ExecuteScalar()

        If Not _isJetDb Then _connection.Close()

        If IsDBNull(val) Then
            Return Nothing
        Else
            Return val
        End If
    End Function

    ''' <summary>
    ''' Returns the provider's affected-row count, or 0 when the connection could not be opened.
    ''' </summary>
    Public Function ExecuteNonQuery(ByVal commandText As String) As Integer
        If Not GetConnection() Then Return 0

        Dim cmd As System.Data.Common.DbCommand = CreateCommand(commandText)
        Dim ret As Integer = cmd.ExecuteNonQuery()

        If Not _isJetDb Then _connection.Close()

        Return ret
    End Function

    ''' <summary>
    ''' Needs an open connection. Only one transaction is held, so a second call while one is
    ''' pending does nothing.
    ''' </summary>
    Public Sub BeginTransaction()
        If _transaction Is Nothing Then
            _transaction = _connection.BeginTransaction
        End If
    End Sub

    ''' <summary>
    ''' Cleared after commit so that BeginTransaction can start a new one; does nothing when no
    ''' transaction is pending.
    ''' </summary>
    Public Sub CommitTransaction()
        If _transaction IsNot Nothing Then
            _transaction.Commit()
            _transaction.Dispose()
            _transaction = Nothing
        End If
    End Sub

    Public Sub RollbackTransaction()
        If _transaction IsNot Nothing Then
            _transaction.Rollback()
            _transaction.Dispose()
            _transaction = Nothing
        End If
    End Sub

    Public ReadOnly Property Connection() As System.Data.Common.DbConnection
        Get
            Return _connection
        End Get
    End Property

    Public ReadOnly Property ProviderFactory() As System.Data.Common.DbProviderFactory
        Get
            Return _factory
        End Get
    End Property

    Public ReadOnly Property DatabasePathAndName() As String
        Get
            Return _databasePathAndName
        End Get
    End Property
End Class
