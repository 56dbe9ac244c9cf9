' Stand-in for the Scripting runtime's FileSystemObject and File (a Windows COM library that is
' not to be had here), written from LogParsing's calls: GetFile and File's Path, Name and
' DateLastModified, each read from the real file.
Namespace Scripting
    Public Class FileSystemObject
        Public Function GetFile(ByVal filePath As String) As File
            If Not IO.File.Exists(filePath) Then Throw New IO.FileNotFoundException("File not found", filePath)
            Return New File(New IO.FileInfo(filePath))
        End Function
    End Class

    Public Class File
        Private ReadOnly _info As IO.FileInfo

        Friend Sub New(ByVal info As IO.FileInfo)
            _info = info
        End Sub

        Public ReadOnly Property Path As String
            Get
                Return _info.FullName
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return _info.Name
            End Get
        End Property

        Public ReadOnly Property DateLastModified As Date
            Get
                _info.Refresh()
                Return _info.LastWriteTime
            End Get
        End Property
    End Class
End Namespace
