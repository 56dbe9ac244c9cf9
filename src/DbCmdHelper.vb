''' <summary>
''' Builds the SQL text that the callers run as it is. A name is written as FieldPrefix + name +
''' FieldSuffix, which each dialect's helper sets; values go in as escaped literals.
''' </summary>
Public Class DbCmdHelper
    Protected FieldSuffix As Char
    Protected FieldPrefix As Char

    Private Function QuoteName(name As String) As String
        Return FieldPrefix & name.Replace(FieldSuffix, FieldSuffix & FieldSuffix) & FieldSuffix
    End Function

    ''' <summary>
    ''' Quotes are doubled; MySQL (the dialect quoting names with `) also reads a backslash as an
    ''' escape, so it is doubled there.
    ''' </summary>
    Private Function QuoteValue(value As String) As String
        Dim text As String = If(value, String.Empty).Replace("'", "''")
        If FieldPrefix = "`"c Then text = text.Replace("\", "\\")
        Return "'" & text & "'"
    End Function

    '查询表信息（MySQL 与 SQL Server 都有 information_schema）
    Public Overridable Function SearchTableInfo(tableName As String) As String
        Return $"select * from information_schema.tables where table_name = {QuoteValue(tableName)};"
    End Function

    '添加列，dbName 为空时不加数据库前缀
    Public Function DbAddCol(dbName As String, tableName As String, colName As String, colType As String, isNull As Boolean) As String
        Dim table As String = QuoteName(tableName)
        If Not String.IsNullOrEmpty(dbName) Then table = QuoteName(dbName) & "." & table
        Return $"ALTER TABLE {table} ADD {QuoteName(colName)} {colType} {If(isNull, "NULL", "NOT NULL")};"
    End Function

    '插入一行，字典的键为列名，值为列值
    Public Function Insert(tableName As String, dic As Dictionary(Of String, String)) As String
        Dim cols As String = String.Join(",", dic.Keys.Select(Function(k) QuoteName(k)))
        Dim vals As String = String.Join(",", dic.Values.Select(Function(v) QuoteValue(v)))
        Return $"INSERT INTO {QuoteName(tableName)} ({cols}) VALUES ({vals});"
    End Function
End Class
