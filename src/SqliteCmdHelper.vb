''' <summary>
''' Sets the inherited FieldPrefix and FieldSuffix to square brackets and builds a sqlite_master
''' query for a table name, doubling single quotes and treating Nothing as empty.
''' </summary>
Public Class SqliteCmdHelper
    Inherits DbCmdHelper

    Public Sub New()
        MyBase.New()
        FieldSuffix = "]"c
        FieldPrefix = "["c
    End Sub

    Public Overrides Function SearchTableInfo(tableName As String) As String
        Return $"select * from sqlite_master where tbl_name = '{If(tableName, String.Empty).Replace("'", "''")}';"
    End Function
End Class
