''' <summary>
''' Helper for SQL Server, which quotes identifiers with square brackets.
''' </summary>
Public Class MssqlCmdHelper
    Inherits DbCmdHelper
    Public Sub New()
        FiledSuffix = "]"c
        FiledPrefix = "["c
    End Sub
End Class
