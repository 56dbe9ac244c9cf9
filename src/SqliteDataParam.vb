' Describes one SQLite column and renders it as a column definition through ToAddColString,
' writing the type as the enum member's name and the flags as trailing clauses.
Imports System.Text
Public Class SqliteDataParam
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
    Public Property IsNull As Boolean = True
    Public Property IsAutoIncrement As Boolean
    Public Property IsPrimaryKey As Boolean
    Public Property IsUnique As Boolean

    Public Function ToAddColString() As String
        Dim add_str As New StringBuilder
        add_str.Append($"`{ColumnName}`")

        Select Case DataType
            ' Int and Integer take no length, and this class has no unsigned flag, so unsigned
            ' types are chosen through enum members such as Uint.
            Case DataTypeEnum.Int, DataTypeEnum.Integer
                add_str.Append($" {DataType}")
            ' Only these three types carry a length. Varchar is the first enum member and so the
            ' default type, which gives "Varchar(0)" if DataTypeLength is never set.
            Case DataTypeEnum.Varchar, DataTypeEnum.Nchar, DataTypeEnum.Nvarchar
                add_str.Append($" {DataType}({DataTypeLength}) ")
            Case Else
                add_str.Append($" {DataType}")
        End Select
        add_str.Append($"{IIf(IsNull = True, " Default Null", " Not Null")}")
        If IsPrimaryKey = True Then add_str.Append(" PRIMARY KEY")
        ' SQLite takes AUTOINCREMENT only directly after PRIMARY KEY.
        If IsAutoIncrement = True Then add_str.Append(" AUTOINCREMENT")
        ' Example: id, Integer, IsNull False, primary key and auto-increment give "`id` Integer
        ' Not Null PRIMARY KEY AUTOINCREMENT".
        Return add_str.ToString
    End Function

    Public Enum DataTypeEnum
        Varchar
        Nchar
        Blob
        Bit
        Datetime
        [Decimal]
        Real
        UniqueIdentifier
        Int
        [Integer]
        TinyInt
        [Single]
        Nvarchar
        SmallInt
        SmallUint
        Uint
        UnsignedInteger
    End Enum

End Class
