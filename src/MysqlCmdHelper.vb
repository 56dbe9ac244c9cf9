''' <summary>
''' Sets both the inherited FieldPrefix and FieldSuffix to the backtick, MySQL's identifier quote
''' character.
''' </summary>
Public Class MysqlCmdHelper
    Inherits DbCmdHelper

    Public Sub New()
        MyBase.New()
        FieldSuffix = "`"c
        FieldPrefix = "`"c
    End Sub
End Class
