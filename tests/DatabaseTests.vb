Imports System.Data.Common

''' <summary>DbExecutor and the CmdHelper SQL on MariaDB and SQLite; the column clauses of the DataParams.</summary>
Public Class DatabaseTests
    Private Shared Function Count(db As DbExecutor, t As String) As Long
        ' CLng puts the count into one type, so it compares with 1L and 2L on both providers.
        Return CLng(db.ExecuteScalar($"select count(*) from {t}"))
    End Function

    ''' <summary>
    ''' The same steps run on both providers. Each run makes its own table, named "t" plus 8 hex
    ''' digits.
    ''' </summary>
    Private Shared Sub Exercise(db As DbExecutor, dbName As String)
        Dim t As String = "t" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Assert.True(db.Open())
        db.ExecuteNonQuery($"create table {t} (ID int, name varchar(64))")
        db.ExecuteNonQuery(db.CmdHelper.DbAddCol(dbName, t, "extra", "varchar(16)", True))
        Dim odd As String = "O'Brien \ x"
        Assert.Equal(1, db.ExecuteNonQuery(db.CmdHelper.Insert(t, New Dictionary(Of String, String) From {{"ID", "1"}, {"name", odd}, {"extra", "e"}})))

        ' No collection is passed below, so the test expects a parameter added this way to be used
        ' by the next command. ClearDbParameter then removes it.
        db.AddDbParameter(DbType.Int32, "@id", 1)
        Assert.Equal(odd, db.ExecuteScalar($"select name from {t} where ID = @id"))
        db.ClearDbParameter()
        ' A collection from a fresh command, passed to the call explicitly.
        Dim ps As DbParameterCollection = db.CreateCommand().Parameters
        ps.Add(db.CreateDbParameter(DbType.String, "@n", odd))
        Assert.Equal("e", db.ExecuteDataTable($"select * from {t} where name = @n", ps).Rows(0)("extra"))
        ' Using closes the reader before the next command. A MySQL connection allows only one open
        ' reader at a time.
        Using r As DbDataReader = db.ExecuteReader($"select ID from {t}")
            Assert.True(r.Read())
        End Using
        Assert.Equal(1, db.ExecuteDataTable(db.CmdHelper.SearchTableInfo(t)).Rows.Count)

        ' The row inserted inside a rolled-back transaction must not count; the committed one at
        ' 585 must.
        db.BeginTransaction()
        db.ExecuteNonQuery($"insert into {t} (ID) values (2)")
        db.RollbackTransaction()
        Assert.Equal(1L, Count(db, t))
        db.BeginTransaction()
        db.ExecuteNonQuery($"insert into {t} (ID) values (3)")
        db.CommitTransaction()
        Assert.Equal(2L, Count(db, t))
        ps = db.CreateCommand().Parameters
        ps.Add(db.CreateDbParameter(DbType.Int32, "@id", 3))
        Assert.Equal(1, db.ExecuteNonQuery($"delete from {t} where ID = @id", ps))
        ' A missing table must give an empty DataTable rather than an exception.
        Assert.Equal(0, db.ExecuteDataTable("select * from no_such_table").Rows.Count)
        db.Close()
        Assert.Equal(ConnectionState.Closed, db.Connection.State)
    End Sub

    <Fact>
    Public Sub J21_MysqlThroughDbExecutorAndCmdHelper()
        Using db As New DbExecutor(DbExecutor.DbTypeEnum.Mysql, New LogParsing().DbConnString)
            Exercise(db, "rculog")
        End Using
        ' A blank connection string must make Open return False.
        Assert.False(New DbExecutor(DbExecutor.DbTypeEnum.Mysql, " ").Open())
    End Sub

    <Fact>
    Public Sub J21_SqliteThroughDbExecutorAndCmdHelper()
        Using db As New DbExecutor(DbExecutor.DbTypeEnum.Sqlite, "Data Source=" & Path.Combine(NewFolder(), "t.db"))
            Exercise(db, "")
        End Using
    End Sub

    <Fact>
    Public Sub J22_ColumnClauses()
        Dim m As New MysqlDataParam With {.ColumnName = "id", .DataType = MysqlDataParam.DataTypeEnum.Int, .IsUnsigned = True, .IsAutoIncrement = True, .IsNull = False, .IsPrimaryKey = True}
        ' Unsigned, AUTO_INCREMENT, Not Null and PRIMARY KEY come in this order.
        Assert.Equal("`id` Int Unsigned AUTO_INCREMENT Not Null PRIMARY KEY", m.ToAddColString())
        m = New MysqlDataParam With {.ColumnName = "name", .DataType = MysqlDataParam.DataTypeEnum.Varchar, .DataTypeLength = 32}
        ' Two spaces come before "Default Null" when no other clause is set.
        Assert.Equal("`name` Varchar(32)  Default Null", m.ToAddColString())
        m = New MysqlDataParam With {.ColumnName = "n", .DataType = MysqlDataParam.DataTypeEnum.Bigint, .IsUnsigned = True, .IsAutoIncrement = True}
        ' With IsPrimaryKey and IsNull left unset, Unsigned and AUTO_INCREMENT do not appear.
        Assert.Equal("`n` Bigint Default Null", m.ToAddColString())
        Dim s As New SqliteDataParam With {.ColumnName = "id", .DataType = SqliteDataParam.DataTypeEnum.Integer, .IsAutoIncrement = True, .IsNull = False, .IsPrimaryKey = True}
        ' In SQLite, AUTOINCREMENT comes after PRIMARY KEY.
        Assert.Equal("`id` Integer Not Null PRIMARY KEY AUTOINCREMENT", s.ToAddColString())
        Using db As New DbExecutor(DbExecutor.DbTypeEnum.Sqlite, "Data Source=:memory:")
            db.Open()
            ' Creating a table from the clause in an in-memory database checks that SQLite accepts
            ' it. SQLite takes AUTOINCREMENT only on an INTEGER PRIMARY KEY.
            db.ExecuteNonQuery($"create table t ({s.ToAddColString()})")
        End Using
        s = New SqliteDataParam With {.ColumnName = "name", .DataType = SqliteDataParam.DataTypeEnum.Nvarchar, .DataTypeLength = 50}
        Assert.Equal("`name` Nvarchar(50)  Default Null", s.ToAddColString())
        s = New SqliteDataParam With {.ColumnName = "b", .DataType = SqliteDataParam.DataTypeEnum.Blob, .DataTypeLength = 9}
        ' Blob ignores DataTypeLength.
        Assert.Equal("`b` Blob Default Null", s.ToAddColString())
    End Sub
End Class
