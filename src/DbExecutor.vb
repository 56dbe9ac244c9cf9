' Wraps one MySQL, SQLite or SQL Server connection behind the common DbConnection API. The
' provider is chosen once in the constructor, and the connection string is applied only by Open.
' Every Execute method reuses the single shared command, so its text, parameters and transaction
' carry over from one call to the next. Parameters either come in with a call, which replaces
' whatever the command held, or are attached beforehand with AddDbParameter for the overloads that
' take no collection. Dispose releases the connection, command and adapter.
Imports System.Data.Common

Public Class DbExecutor
    Implements IDisposable
    Private ReadOnly _connectionString As String '链接字符串
    Private ReadOnly _dbType As DbTypeEnum '数据库类型

    Private _connection As DbConnection
    Private _command As DbCommand
    Private _dataAdapter As DbDataAdapter
    Private _transaction As DbTransaction
    ''' <summary>
    ''' Provider-specific helper exposed through CmdHelper; this class itself never calls it.
    ''' </summary>
    Private _commandHelper As DbCmdHelper

    Enum DbTypeEnum
        Mysql
        Sqlite
        Mssql
    End Enum

    Public Sub New(ByVal type As DbTypeEnum, ByVal connectionString As String)
        _dbType = type
        _connectionString = connectionString
        InitByDbType(_dbType)
    End Sub

    Private Sub InitByDbType(ByVal type As DbTypeEnum)
        Select Case type
            Case DbTypeEnum.Mysql
                ' The command and adapter come from the same provider as the connection, so
                ' parameters created here fit the provider that runs them.
                _connection = New MySql.Data.MySqlClient.MySqlConnection
                _command = _connection.CreateCommand()
                _dataAdapter = New MySql.Data.MySqlClient.MySqlDataAdapter() With {
                    .MissingSchemaAction = MissingSchemaAction.AddWithKey
                }
                _commandHelper = New MysqlCmdHelper()
            Case DbTypeEnum.Sqlite
                _connection = New SQLite.SQLiteConnection
                _command = _connection.CreateCommand()
                _dataAdapter = New SQLite.SQLiteDataAdapter() With {
                    .MissingSchemaAction = MissingSchemaAction.AddWithKey
                }
                _commandHelper = New SqliteCmdHelper()
            Case DbTypeEnum.Mssql
                _connection = New SqlClient.SqlConnection
                _command = _connection.CreateCommand()
                _dataAdapter = New SqlClient.SqlDataAdapter() With {
                    .MissingSchemaAction = MissingSchemaAction.AddWithKey
                }
                _commandHelper = New MssqlCmdHelper()
            ' An unlisted value leaves every field Nothing; Open then returns False, and the
            ' Execute methods fail with NullReferenceException.
            Case Else
        End Select
    End Sub

    '数据库类型
    Public ReadOnly Property DatabaseType As DbTypeEnum
        Get
            Return _dbType
        End Get
    End Property

    '数据库连接
    Public ReadOnly Property Connection As DbConnection
        Get
            Return _connection
        End Get
    End Property

    '数据库连接中的Command，请谨慎使用，如果使用不当将导致意想不到的问题
    Public ReadOnly Property Command As DbCommand
        Get
            Return _command
        End Get
    End Property

    '指令生成帮助类
    Public ReadOnly Property CmdHelper As DbCmdHelper
        Get
            Return _commandHelper
        End Get
    End Property

    '打开数据库连接
    Public Function Open() As Boolean
        ' A missing connection or a blank connection string gives False. Errors from the
        ' provider's Open propagate unchanged.
        If _connection Is Nothing Then
            Return False
        End If
        If String.IsNullOrWhiteSpace(_connectionString) Then
            Return False
        End If

        Try
            '数据库连接字符串
            _connection.ConnectionString = _connectionString
            '打开数据库连接
            _connection.Open()
        Catch ex As Exception
            Throw
        End Try
        Return True
    End Function

    '关闭数据库连接
    Public Sub Close()
        If _connection Is Nothing Then
            Return
        End If
        If _connection.State = ConnectionState.Closed Then
            Return
        End If

        _connection.Close()
    End Sub

    '创建一个数据库指令，请谨慎使用
    Public Function CreateCommand() As DbCommand
        ' The returned command is separate from the shared one: it gets no parameters and no
        ' transaction from this class.
        Return _connection.CreateCommand
    End Function

    '执行Sql语句，返回受影响的行数
    Public Function ExecuteNonQuery(ByVal commandText As String) As Integer
        Try
            ' Existing parameters are not cleared, so anything added with AddDbParameter or left
            ' by an earlier parameterized call is still bound.
            _command.CommandText = commandText
            Return _command.ExecuteNonQuery
        Catch ex As Exception
            Throw
        End Try
    End Function

    '执行Sql语句，返回受影响的行数
    Public Function ExecuteNonQuery(ByVal commandText As String, ByVal commandParams As DbParameterCollection) As Integer
        Try
            _command.CommandText = commandText
            ' The command's previous parameters are discarded first, including any attached with
            ' AddDbParameter; only the given collection is used.
            _command.Parameters.Clear()
            For Each param As DbParameter In commandParams
                _command.Parameters.Add(param)
            Next

            Return _command.ExecuteNonQuery
        Catch ex As Exception
            Throw
        End Try
    End Function

    '执行Sql语句，返回DbDataReader
    Public Function ExecuteReader(ByVal commandText As String) As DbDataReader
        Try
            _command.CommandText = commandText
            ' The reader stays open on this connection, and the caller owns it and should dispose
            ' it.
            Return _command.ExecuteReader
        Catch ex As Exception
            Throw
        End Try
    End Function

    '执行Sql语句，返回DbDataReader
    Public Function ExecuteReader(ByVal commandText As String, ByVal commandParams As DbParameterCollection) As DbDataReader
        Try
            _command.CommandText = commandText
            _command.Parameters.Clear()
            For Each param As DbParameter In commandParams
                _command.Parameters.Add(param)
            Next

            Return _command.ExecuteReader
        Catch ex As Exception
            Throw
        End Try
    End Function

    '执行Sql语句，返回第一行第一列的对象
    Public Function ExecuteScalar(ByVal commandText As String) As Object
        Try
            _command.CommandText = commandText
            Return _command.ExecuteScalar
        Catch ex As Exception
            Throw
        End Try
    End Function

    '执行Sql语句，返回第一行第一列的对象
    Public Function ExecuteScalar(ByVal commandText As String, ByVal commandParams As DbParameterCollection) As Object
        Try
            _command.CommandText = commandText
            _command.Parameters.Clear()
            For Each param As DbParameter In commandParams
                _command.Parameters.Add(param)
            Next

            Return _command.ExecuteScalar
        Catch ex As Exception
            Throw
        End Try
    End Function

    '执行Sql语句，返回DataTable
    Public Function ExecuteDataTable(ByVal commandText As String, Optional ByVal withKey As Boolean = True) As DataTable
        Dim t = New DataTable
        Try
            _command.CommandText = commandText
            ' The key setting stays on the shared adapter and also applies to later calls of the
            ' parameterized ExecuteDataTable.
            If withKey Then
                _dataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
            Else
                _dataAdapter.MissingSchemaAction = MissingSchemaAction.Add
            End If
            _dataAdapter.SelectCommand = _command
            ' Fill opens a closed connection and closes it again afterwards. In this overload any
            ' error is swallowed, so the caller gets an empty or partly filled table rather than
            ' an exception.
            _dataAdapter.Fill(t)
        Catch ex As Exception
        End Try
        Return t
    End Function

    '执行Sql语句，返回DataTable
    Public Function ExecuteDataTable(ByVal commandText As String, ByVal commandParams As DbParameterCollection) _
    As DataTable
        Dim t = New DataTable
        Try
            _command.CommandText = commandText
            _command.Parameters.Clear()
            For Each param As DbParameter In commandParams
                _command.Parameters.Add(param)
            Next
            _dataAdapter.SelectCommand = _command
            ' Unlike the overload above, errors here propagate to the caller.
            _dataAdapter.Fill(t)
        Catch ex As Exception
            Throw
        End Try
        Return t
    End Function

    '开始事务
    Public Function BeginTransaction() As DbTransaction
        ' The connection must already be open. The shared command runs in the most recently begun
        ' transaction, and Commit and Rollback act on it.
        _transaction = _connection.BeginTransaction()
        _command.Transaction = _transaction
        Return _transaction
    End Function

    '提交事务
    Public Sub CommitTransaction()
        Try
            ' BeginTransaction must have been called first; otherwise _transaction is Nothing and
            ' this throws NullReferenceException.
            _transaction.Commit()
        Catch ex As Exception
            Throw
        End Try
    End Sub

    '回滚事务
    Public Sub RollbackTransaction()
        Try
            _transaction.Rollback()
        Catch ex As Exception
            Throw
        End Try
    End Sub

    '创建一个DbParameter
    Public Function CreateDbParameter(ByVal type As DbType, ByVal parameterName As String, ByVal value As Object) _
    As DbParameter
        ' The parameter is built by the shared command but is not added to it; pass it in a
        ' collection to a parameterized overload.
        Dim parameter As DbParameter = _command.CreateParameter()
        parameter.DbType = type
        parameter.ParameterName = parameterName
        parameter.Value = value
        Return parameter
    End Function

    Public Function AddDbParameter(ByVal type As DbType, ByVal parameterName As String, ByVal value As Object) _
    As DbParameter
        Dim parameter As DbParameter = _command.CreateParameter()
        parameter.DbType = type
        parameter.ParameterName = parameterName
        parameter.Value = value
        ' Attached to the shared command for the Execute overloads that take no collection. Any
        ' parameterized overload clears it.
        _command.Parameters.Add(parameter)
        Return parameter
    End Function

    '清除DbParameter集合
    Public Sub ClearDbParameter()
        _command.Parameters.Clear()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If _connection IsNot Nothing Then
            If _connection.State = ConnectionState.Open Then
                _connection.Close()
            End If

            ' The connection is closed before it is disposed. Closing it rolls back any
            ' transaction that was begun and never committed.
            _connection.Dispose()
        End If

        If _command IsNot Nothing Then
            _command.Dispose()
        End If

        If _dataAdapter IsNot Nothing Then
            _dataAdapter.Dispose()
        End If

        ' Forces a full garbage collection on every Dispose.
        GC.Collect()
    End Sub
End Class
