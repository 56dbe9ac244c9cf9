' Stand-in for the log service's SDK (Aliyun.Api.LOG) and its cloud service, which cannot be had
' here; written from LogService's calls alone. PutLogs stores each request's items in the plainest
' local form: one line of JSON per item in <endpoint>\<project>\<logstore>.jsonl, where the
' endpoint names a folder on this machine.
Imports System.Text

Namespace Aliyun.Api.LOG
    Public Class LogClient
        Private ReadOnly _endpoint As String

        Public Property ConnectionTimeout As Integer
        Public Property ReadWriteTimeout As Integer = 10000

        ''' <summary>
        ''' The access key and secret are ignored here, and neither timeout is ever read. The SDK's
        ''' client uses the keys to sign each request and the timeouts to bound its HTTP calls.
        ''' </summary>
        Public Sub New(ByVal endpoint As String, ByVal accessKeyId As String, ByVal accessKeySecret As String)
            _endpoint = endpoint
        End Sub

        Public Function PutLogs(ByVal request As Request.PutLogsRequest) As Response.PutLogsResponse
            Dim folder As String = IO.Path.Combine(_endpoint, request.Project)
            IO.Directory.CreateDirectory(folder)
            Dim lines As New StringBuilder
            For Each item As Data.LogItem In request.LogItems
                lines.Append("{" & Json("project") & ":" & Json(request.Project) & "," & Json("logstore") & ":" & Json(request.Logstore) &
                             "," & Json("topic") & ":" & Json(request.Topic) & "," & Json("time") & ":" & item.Time)
                For Each content As KeyValuePair(Of String, String) In item.Contents
                    lines.Append("," & Json(content.Key) & ":" & Json(content.Value))
                Next
                lines.Append("}" & vbLf)
            Next
            IO.File.AppendAllText(IO.Path.Combine(folder, request.Logstore & ".jsonl"), lines.ToString(), New UTF8Encoding(False))
            Return New Response.PutLogsResponse()
        End Function

        Private Shared Function Json(ByVal text As String) As String
            Dim sb As New StringBuilder("""")
            For Each c As Char In If(text, "")
                Select Case c
                    Case """"c, "\"c
                        sb.Append("\"c).Append(c)
                    Case Is < " "c
                        sb.AppendFormat("\u{0:x4}", AscW(c))
                    Case Else
                        sb.Append(c)
                End Select
            Next
            Return sb.Append(""""c).ToString()
        End Function
    End Class
End Namespace

Namespace Aliyun.Api.LOG.Data
    Public Class LogItem
        Public Property Time As UInteger
        Public ReadOnly Property Contents As New List(Of KeyValuePair(Of String, String))

        Public Sub PushBack(ByVal key As String, ByVal value As String)
            Contents.Add(New KeyValuePair(Of String, String)(key, value))
        End Sub
    End Class
End Namespace

Namespace Aliyun.Api.LOG.Request
    Public Class PutLogsRequest
        Public Property Project As String
        Public Property Topic As String
        Public Property Logstore As String
        Public Property LogItems As List(Of Data.LogItem)
    End Class
End Namespace

Namespace Aliyun.Api.LOG.Response
    Public Class PutLogsResponse
    End Class
End Namespace

Namespace Aliyun.Api.LOG.Common.Utilities
    Public Class DateUtils
        Public Shared ReadOnly Property TimeSpan As UInteger
            Get
                Return CUInt(DateTimeOffset.UtcNow.ToUnixTimeSeconds())
            End Get
        End Property
    End Class
End Namespace
