' Describes one MySQL column and renders it as a column definition through ToAddColString. That
' method reads the name, type, length and flag properties, and it writes the type as the enum
' member's name.
Imports System.Text

Public Class MysqlDataParam
    ''' <summary>
    ''' 列名
    ''' </summary>
    Public Property ColumnName As String
    ''' <summary>
    ''' 值
    ''' </summary>
    Public Property Value As String
    ''' <summary>
    ''' 列默认值 
    ''' </summary>
    Public Property DefaultValue As String
    ''' <summary>
    ''' 列数据类型
    ''' </summary>
    Public Property DataType As DataTypeEnum
    ''' <summary>
    ''' 列数据类型长度
    ''' </summary>
    Public Property DataTypeLength As Integer
    Public Property IsUnsigned As Boolean
    ''' <summary>
    ''' Defaults to True, so a column that never sets it renders with " Default Null".
    ''' </summary>
    Public Property IsNull As Boolean = True
    Public Property IsAutoIncrement As Boolean
    Public Property IsPrimaryKey As Boolean


    Public Function ToAddColString() As String
        Dim add_str As New StringBuilder
        add_str.Append($"`{ColumnName}`")

        Select Case DataType
            Case DataTypeEnum.Int
                add_str.Append($" {DataType}")
                ' Unsigned and AUTO_INCREMENT are emitted only for Int; for Bigint and every other
                ' type these flags have no effect.
                If IsUnsigned = True Then add_str.Append(" Unsigned")
                If IsAutoIncrement = True Then add_str.Append(" AUTO_INCREMENT")
            Case DataTypeEnum.Char, DataTypeEnum.Varchar
                ' Example: name, Varchar, length 32 and IsNull False give "`name` Varchar(32)  Not
                ' Null", with two spaces because of the trailing space here.
                add_str.Append($" {DataType}({DataTypeLength}) ")
            Case Else
                add_str.Append($" {DataType}")
        End Select
        add_str.Append($"{IIf(IsNull = True, " Default Null", " Not Null")}")
        If IsPrimaryKey = True Then add_str.Append(" PRIMARY KEY")
        Return add_str.ToString
    End Function

    ''' <summary>
    ''' Member names go into the SQL as they stand, and bracketed names escape VB keywords. Tinyint
    ''' is the first member, so it is the default DataType.
    ''' </summary>
    Public Enum DataTypeEnum
        Tinyint
        Smallint
        Mediumint
        Int
        [Integer]
        Bigint
        Float
        [Double]
        [Decimal]

        [Date]
        Time
        Year
        Datetime
        Timestamp

        [Char]
        Varchar
        Tinyblob
        Tinytext
        Blob
        Text
        Mediumblob
        Mediumtext
        Longblob
        Longtext
    End Enum
End Class
