''' <summary>
''' Sets DbCmdHelper's field prefix to [ and field suffix to ] for SQL Server.
''' </summary>
Public Class MssqlCmdHelper
    Inherits DbCmdHelper
    Public Sub New()
        FieldSuffix = "]"c
        FieldPrefix = "["c
    End Sub
End Class
