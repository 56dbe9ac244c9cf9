' Wraps one Aliyun Log Service client tied to a fixed project, logstore and topic, and turns
' parsed device log records into log items for it. The constructor stores the three target names
' and builds the LogClient. Both AddLogs overloads copy those same names into each PutLogsRequest,
' so one instance always writes to one destination. AddUdpLogItem builds a LogItem from a MAC
' address, a parsed record and its ten decoded parameters, calling Parsing_DateTime for the
' record's own timestamp. Callers gather such items into a list and pass it to AddLogs.
Imports Aliyun.Api.LOG
Imports Aliyun.Api.LOG.Data
Imports Aliyun.Api.LOG.Request
Imports Aliyun.Api.LOG.Response
Public Class LogService
    ''' <summary>
    ''' 项目名
    ''' </summary>
    Dim _Project As String
    ''' <summary>
    ''' 日志库
    ''' </summary>
    Dim _Logstore As String
    ''' <summary>
    ''' 主题
    ''' </summary>
    Dim _Topic As String
    ''' <summary>
    ''' 客户端接口核心类
    ''' </summary>
    Private _Client As LogClient

    Sub New(ByVal endpoint As String, ByVal accessKeyId As String, ByVal accessKeySecret As String, ByVal project As String, ByVal logstore As String, ByVal topic As String)
        _Project = project
        _Logstore = logstore
        _Topic = topic
        _Client = New LogClient(endpoint, accessKeyId, accessKeySecret)
        ' Both timeouts end up at 10000, because ConnectionTimeout is assigned from
        ' ReadWriteTimeout; changing this one value changes both.
        _Client.ReadWriteTimeout = 10000
        _Client.ConnectionTimeout = _Client.ReadWriteTimeout
    End Sub
    Public Sub AddLogs(ByVal logItem As List(Of Aliyun.Api.LOG.Data.LogItem))
        Dim request As New PutLogsRequest
        request.Project = _Project
        request.Topic = _Topic
        request.Logstore = _Logstore
        request.LogItems = logItem
        ' The response is discarded here; use the two-argument overload when the caller needs the
        ' result.
        _Client.PutLogs(request)
    End Sub
    Public Function AddLogs(ByVal logItem As List(Of Aliyun.Api.LOG.Data.LogItem), ByVal flag As Boolean) As PutLogsResponse
        Dim request As New PutLogsRequest
        Dim response As PutLogsResponse
        request.Project = _Project
        request.Topic = _Topic
        request.Logstore = _Logstore
        request.LogItems = logItem
        response = _Client.PutLogs(request)
        ' Blocks the calling thread for 500 ms after each send, so back-to-back calls through this
        ' overload are spaced at least that far apart.
        System.Threading.Thread.Sleep(500)
        Return response
    End Function


    ''' <summary>
    ''' Builds a full timestamp from a record whose year holds only two digits: with numeric fields
    ''' year 24, month 3, day 5, 7:08:09 and 12 ms it gives "2024-03-05 07:08:09.012".
    ''' </summary>
    Public Function Parsing_DateTime(ByVal data_list As LogParsing.Log_DateStruct) As String
        Dim dt_time As String = String.Format("20{0:00}-{1:00}-{2:00} {3:00}:{4:00}:{5:00}.{6:000}", data_list.year, data_list.month, data_list.day, data_list.hour, data_list.minute, data_list.second, data_list.milliscond)
        Return dt_time
    End Function

    Public Function AddUdpLogItem(ByVal strMacAdd As String, ByVal logDataInfo As LogParsing.LogDataInfoStruct, ByVal parsing_data As List(Of String))
        Dim log_datetime As String = Parsing_DateTime(logDataInfo.Log_DateTime)
        ' Hex dump of the raw content bytes, separated by spaces: bytes 0x0A and 0xFF become "0A
        ' FF".
        Dim log_Content As String = System.BitConverter.ToString(logDataInfo.Log_Content).Replace("-", " ")
        Dim content As New Aliyun.Api.LOG.Data.LogItem()
        content.Time = Aliyun.Api.LOG.Common.Utilities.DateUtils.TimeSpan

        ' Keys are lowercased before they are added, so this one is stored as "mac" and "Log_SN"
        ' as "log_sn".
        content.PushBack("MAC".ToLower, String.Format("{0}", strMacAdd))
        content.PushBack("CreateDateTime".ToLower, String.Format("{0}", logDataInfo.CreateDateTime))
        content.PushBack("LogFileName".ToLower, String.Format("{0}", logDataInfo.LogFileName))
        content.PushBack("LogProjectid".ToLower, String.Format("{0}", logDataInfo.HotelId))
        content.PushBack("LogRoomid".ToLower, String.Format("{0}", logDataInfo.RoomId))
        content.PushBack("Log_Valid".ToLower, String.Format("{0}", logDataInfo.Log_Valid))

        content.PushBack("Log_SN".ToLower, String.Format("{0}", logDataInfo.Log_SN))
        content.PushBack("Log_Len".ToLower, String.Format("{0}", logDataInfo.Log_Len))
        content.PushBack("Log_DateTime".ToLower, String.Format("{0}", log_datetime))
        content.PushBack("Log_TimeSpan".ToLower, String.Format("{0}", logDataInfo.Log_TimeSpan))
        content.PushBack("Log_Type".ToLower, String.Format("{0}", logDataInfo.Log_Type))

        content.PushBack("Log_Content".ToLower, String.Format("{0}", log_Content))
        ' parsing_data must hold at least ten entries; with fewer, the List indexer throws
        ' ArgumentOutOfRangeException and no item is returned.
        content.PushBack("Type_Param_1".ToLower, String.Format("{0}", parsing_data(0)))
        content.PushBack("Type_Param_2".ToLower, String.Format("{0}", parsing_data(1)))
        content.PushBack("Type_Param_3".ToLower, String.Format("{0}", parsing_data(2)))
        content.PushBack("Type_Param_4".ToLower, String.Format("{0}", parsing_data(3)))

        content.PushBack("Type_Param_5".ToLower, String.Format("{0}", parsing_data(4)))
        content.PushBack("Type_Param_6".ToLower, String.Format("{0}", parsing_data(5)))
        content.PushBack("Type_Param_7".ToLower, String.Format("{0}", parsing_data(6)))
        content.PushBack("Type_Param_8".ToLower, String.Format("{0}", parsing_data(7)))
        content.PushBack("Type_Param_9".ToLower, String.Format("{0}", parsing_data(8)))
        content.PushBack("Type_Param_10".ToLower, String.Format("{0}", parsing_data(9)))
        content.PushBack("Remark".ToLower, " ")
        Return content
    End Function

End Class
