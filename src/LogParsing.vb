Imports System.IO
Imports System.Threading
Imports System.Text
Imports System.Data.Common
Imports MySql.Data.MySqlClient
Public Class LogParsing
    ''' <summary>
    ''' Holds one List(Of LogDataInfoStruct) per parsed file: Parsefile enqueues and
    ''' FileDataToSqlRuning dequeues. It is also the lock object that keeps the worker from ending
    ''' while a new list is being queued.
    ''' </summary>
    Private g_Queue As Queue
    ''' <summary>
    ''' Reference to the current worker. The worker sets it to Nothing itself when it finds the
    ''' queue empty, and that is how StartThread knows it must start another.
    ''' </summary>
    Dim g_FileDataToSql As Thread

    ''' <summary>
    ''' Raised from GetFileInfoList on the parsing thread. It fires once with the file length and
    ''' False before scanning, then with the current byte offset and True at each header, and
    ''' finally with the file length and True.
    ''' </summary>
    Public Event Fileschedule(ispass As Integer, ismax As Boolean)

    Sub New()
        ' Queue.Synchronized makes single Enqueue, Dequeue and Count calls thread-safe. The
        ' check-then-act steps in Parsefile and the worker still need SyncLock on the same object.
        g_Queue = Queue.Synchronized(New Queue)
        IsCreationDbFile() '创建数据文件
    End Sub

#Region "上传log到服务器"
    ''' <summary>
    ''' MySQL connection string used by CreateTable and WriteDataToDB. It is
    ''' a public field, so a caller can replace it before files are parsed.
    ''' </summary>
    Public DbConnString As String = "Server=logdb.example;Port=3307;Database=rculog;Uid=log_user;Pwd=<password>;charset=utf8;"

    ''' <summary>
    ''' Exclusive upper bound for a frame's length field, so an accepted frame holds at most 511
    ''' bytes, header and trailer included. It is Shared, so changing it affects every instance.
    ''' </summary>
    Private Shared Log_Data_Len_Max As Short = 512
    ''' <summary>
    ''' Value of the type byte at offset 7 of a frame, from which Parsing_Data_Content picks a
    ''' sub-parser; members count up from 1.
    ''' </summary>
    Public Enum log_type As Integer
        Launcher = 1         '启动日志文件
        SYS_Record           '系统运行记录等信息
        Device_COMM          '设备日志
        Device_Online        '设备在线状态
        Global_Parameters    '全局参数
        Net_COMM             '网络通讯
        Logic_Record         '逻辑记录
    End Enum
    ''' <summary>
    ''' Sub-type at content byte 0 of a Launcher record.
    ''' </summary>
    Public Enum LLauncher As Integer
        App_Check = 1    '启动后APP校验
        Read_App         '读取APP
        Write_Flash      '写入flash
        Factory_Reset    '出厂化
        Reset_Source     '复位源
    End Enum
    ''' <summary>
    ''' Sub-type at content byte 0 of a SYS_Record record.
    ''' </summary>
    Public Enum LSYS As Integer
        PHY_Change = 1          '网线插拔
        DevInfo_Error           '读取设备表错误
        API_State               '升级状态
        NET_ARGC                '网络初始化
        MQTT_ARGC               '服务器初始化
        NetComm_State           '服务器通信状态
        NET_DafaultARGC         '网络初始化（默认参数）
    End Enum
    ''' <summary>
    ''' Sub-type at content byte 0 of a Device_COMM record.
    ''' </summary>
    Public Enum LCOMM As Integer
        ASK_TO_Reply = 1            '设备轮询回复
        Send_Control                'RCU下发控制
        Control_Reply               'RCU收到控制回复
        Adjust_Baud                 '调整波特率
    End Enum
    ''' <summary>
    ''' Sub-type at content byte 0 of a Net_COMM record.
    ''' </summary>
    Public Enum LNetComm As Integer
        N_Send = 1                  '网络发送
        N_Recv                      '网络接收
    End Enum
    ''' <summary>
    ''' State byte at content offset 2 of a Device_Online record.
    ''' </summary>
    Public Enum LOG_DEV_State As Integer
        Online = 1                 '在线
        Offline                    '离线
    End Enum
    ''' <summary>
    ''' Device type codes as labelled by Obtaining_The_Device_Type. RS485_RGB_Light and C12Dimming
    ''' share the value 18, so a byte of 18 is labelled as C12Dimming there.
    ''' </summary>
    Public Enum PELRETIA_DEVICE_TYPE As Integer
        RS485_Switch = 6         'rs485开关
        RS485_Temp = 7           '温度
        RS485_Card = 10          '插卡
        RS485_IR_SEND = 15       '红外转发
        RS485_RGB_Light = 18     '灯光
        RS485_XiaoBao = 19       '小宝语音
        RS485_Time = 35          '时间同步
        '-------------内部使用----------------
        C12Dimming = 18       'C12调光设备
        C5Music = 21            'c5音乐设备
        C5IO = &HF1          '默认IO编号
        PC_TEST = &HF2        ' 测试工具
    End Enum

    ''' <summary>
    ''' Byte offsets of one frame as File_Data_Parsing_To_Iten reads it. 0xA5 sits at 0 and the
    ''' sequence number at 1, with the length low and high at 2 and 3. The date high and low bytes
    ''' sit at 5 and 6 and the type at 7. A 32-bit little-endian time fills 8 to 11 and content
    ''' starts at 12, with the frame's last byte being 0x5A.
    ''' </summary>
    Public Enum LOG_DATA_FORMAT As Integer    '日志格式
        Hand = &H0
        SN = &H1
        Len = &H2
        Len_8 = &H3
        Check = &H4
        Date_H = &H5
        Date_L = &H6
        Type = &H7
        Time8B = &H8
        Time16B = &H9
        Time24B = &HA
        Time32B = &HB
        Data = &HC
    End Enum

    ''' <summary>
    ''' One decoded frame plus the file-name fields it came from; each becomes one database row
    ''' through InsertDictionary. Log_Len is the frame length minus 12, Log_TimeSpan is the
    ''' milliseconds since the previous record of the same file, and parsing holds the text columns.
    ''' </summary>
    Public Structure LogDataInfoStruct   '日志数据
        Public MAC As String
        ''' <summary>
        ''' False only in a default instance. File_Data_Parsing_To_Iten always sets it True, so
        ''' Get_Data_Time_Difference2 reads False as "no previous record".
        ''' </summary>
        Public Log_Valid As Boolean
        Public Log_SN As UInt16
        Public Log_Len As UInt16
        Public Log_DateTime As Log_DateStruct
        Public Log_TimeSpan As Long
        Public Log_Type As Byte
        Public Log_Content() As Byte
        Public HotelId As String
        Public RoomId As String
        Public CreateDateTime As String
        Public LogFileName As String
        Public parsing As List(Of String)
    End Structure
    ''' <summary>
    ''' Holds the fields as decoded. Year is the 5-bit offset from 2000, and month and day are raw
    ''' 5-bit values that may be 0 or out of calendar range. Hour is reset to 0 when the time field
    ''' passes a whole day.
    ''' </summary>
    Public Structure Log_DateStruct                    '日志记录的时间
        Public year As UInt16
        Public month As Byte
        Public day As Byte
        Public hour As Byte
        Public minute As Byte
        Public second As Byte
        Public milliscond As UInt16
    End Structure
    ''' <summary>
    ''' Parts of a log file name split on underscores (MAC, hotel, room), plus the file's last-write
    ''' time as text and the full name.
    ''' </summary>
    Public Structure fileNameInfoStruct                '日志文件名去除的信息
        Public MAC As String
        Public HotelId As String
        Public RoomId As String
        Public CreateDateTime As String
        Public LogFileName As String
    End Structure
    ''' <summary>
    ''' The 1970 epoch converted to local time. InsertDictionary subtracts it from the local Now to
    ''' get a seconds count for the TimeSpan column.
    ''' </summary>
    Private _1970StartDateTime As DateTime = TimeZone.CurrentTimeZone.ToLocalTime(New DateTime(1970, 1, 1, 0, 0, 0, 0))


    ''' <summary>
    ''' 遍历整个文件列表
    ''' </summary>
    ''' <param name="g_StrPath"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ScanFile(ByVal g_StrPath As String)
        ' Only files directly in the folder are listed, so files already moved into the OK and NG
        ' subfolders are not scanned again. Each file goes through Parsefile in turn on the
        ' caller's thread, and the Boolean result is not looked at.
        For Each strFileName As String In Directory.GetFiles(g_StrPath)
            Parsefile(g_StrPath, g_StrPath + "\" + Path.GetFileName(strFileName))
        Next
    End Function
    ''' <summary>
    ''' Handles one file from check to queue. It returns True only when the file decoded without
    ''' error, its rows were queued and it was moved to OK. A locked file, a .DAT still being
    ''' written, a failed table creation or a decode error all return False, and only decode errors
    ''' also move the file to NG.
    ''' </summary>
    Public Function Parsefile(path As String, strFileName As String) As Boolean

        ' The COM scripting FileSystemObject supplies the File object whose Name, Path and
        ' DateLastModified GetFileNameInfo and GetFileInfoList read.
        Dim fso As New Scripting.FileSystemObject
        Dim ErrMsg As String = ""

        ' A file another process still holds fails the exclusive open in IsFileReady and is left
        ' in place for a later scan.
        If IsFileReady(strFileName) = False Then
            Return False
        End If
        Dim fso_file As FileInfo = New FileInfo(strFileName)
        Dim min As Integer
        ' The whole age in whole minutes, so only a file written within the last minute gives 0.
        min = Fix((Now - fso_file.LastWriteTime).TotalMinutes)
        Dim strExtension As String = fso_file.Extension.ToUpper
        Dim lenght As Long = fso_file.Length
        ' Only a non-empty .DAT file goes on, and any other file in the folder, including an empty
        ' .DAT, is deleted in the Else branch. A .DAT that is too new is only skipped, never
        ' deleted, so it is picked up by a later scan.
        If strExtension = ".DAT" And lenght <> 0 Then
            If min < 1 Then  '文件最后修改时间小于1分钟就跳过
                Return False
            End If
        Else
            If strExtension <> ".DAT" Or lenght = 0 Then  '去除0kb文件
                System.IO.File.Delete(strFileName)
            End If
            Return False
        End If

        Dim datFile As Scripting.File = fso.GetFile(strFileName)
        ' The name needs at least three underscore-separated parts for the MAC, hotel and room
        ' fields to be filled; otherwise the missing fields stay Nothing.
        Dim datFileNameStruct As fileNameInfoStruct = GetFileNameInfo(datFile)


        Dim TableName As String = "TBL_Rcu_Log"

        ' The CREATE TABLE IF NOT EXISTS runs for every file, so the table is made on first use. A
        ' database that cannot be reached stops here and leaves the file in the scan folder for
        ' the next pass.
        If CreateTable(TableName) = True Then
            Dim fileInfolist As New List(Of LogDataInfoStruct)
            Dim flag As Boolean = GetFileInfoList(datFileNameStruct, datFile, fileInfolist, ErrMsg)
            If flag = False Then    '文件解析错误
                ' One bad byte rejects the whole file: none of its records are queued, including
                ' the frames that decoded correctly.
                AddErrorFileToErrorfile(path, strFileName)
                Return False
            End If
            ' The order is: queue the records, move the file to OK, then make sure the worker is
            ' running. The lock keeps the worker from ending between the queueing and the check.
            SyncLock g_Queue
                g_Queue.Enqueue(fileInfolist)
                AddAvailableFileToOkfile(path, strFileName)
                StartThread()
            End SyncLock


        Else
            Return False
        End If

        Return True
    End Function


    ''' <summary>
    ''' When False, a starting worker discards the queued lists instead of writing them. It is read
    ''' once when the worker starts, not inside the loop.
    ''' </summary>
    Public InsertData As Boolean = True

    ''' <summary>
    ''' Keeps a single worker running. An alive thread is left alone; otherwise a fresh Thread is
    ''' made, because a finished Thread object cannot be started again. Parsefile calls it inside
    ''' SyncLock g_Queue, which pairs with the worker's locked empty check.
    ''' </summary>
    Public Sub StartThread()
        If IsNothing(g_FileDataToSql) Then
            g_FileDataToSql = New Thread(AddressOf FileDataToSqlRuning)
        End If
        If g_FileDataToSql.IsAlive Then
            Exit Sub
        End If
        g_FileDataToSql = New Thread(AddressOf FileDataToSqlRuning)
        g_FileDataToSql.Start()
    End Sub

    ''' <summary>
    ''' Worker loop that takes one file's list at a time, writes it with WriteDataToDB and prints
    ''' the elapsed milliseconds. It ends only after seeing an empty queue under the lock, and it
    ''' clears g_FileDataToSql before leaving. A failed write is not retried, and that list has
    ''' already left the queue.
    ''' </summary>
    Public Sub FileDataToSqlRuning()
        Dim logDataInfolist As List(Of LogDataInfoStruct)
        Dim startTime As Date
        startTime = Date.Now

        If InsertData = True Then
            Do
                If g_Queue.Count > 0 Then
                    ' startTime is reset just before the dequeue, so the printed time covers the
                    ' dequeue and the write of that file's records.
                    startTime = Date.Now
                    logDataInfolist = g_Queue.Dequeue()
                    WriteDataToDB(logDataInfolist)
                    Dim passTiem As TimeSpan
                    passTiem = Now - startTime
                    Console.WriteLine("线程入库时间：" & passTiem.TotalMilliseconds)
                Else
                    ' A list queued meanwhile is either seen here or, once the worker is cleared,
                    ' starts a new one.
                    SyncLock g_Queue
                        If g_Queue.Count = 0 Then g_FileDataToSql = Nothing : Exit Do
                    End SyncLock
                End If
            Loop
        Else
            ' With insertion off, everything queued so far is dropped and the thread ends without
            ' clearing g_FileDataToSql. StartThread then finds a thread that is not alive and
            ' replaces it.
            g_Queue.Clear()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Moves a file that failed to decode into &lt;folder&gt;\NG\&lt;text before the first
    ''' underscore&gt;\, creating both levels as needed. A failed move, for example when a file of
    ''' that name is already there, is only logged, and the file stays in the scan folder.
    ''' </summary>
    Private Sub AddErrorFileToErrorfile(g_StrPath As String, strFileName As String)

        Dim fso_Path As String = g_StrPath + "\NG\"

        If Not Directory.Exists(fso_Path) Then
            Directory.CreateDirectory(fso_Path)
        End If
        ' Takes the text after the last backslash, so strFileName must use backslash separators
        ' for the name to come out right.
        Dim fileName As String = strFileName.Substring(strFileName.LastIndexOf("\") + 1)

        ' The first underscore part is the MAC in GetFileNameInfo, so moved files are grouped per
        ' device.
        Dim datattr() As String = fileName.Split("_"c)
        fso_Path = fso_Path + datattr(0) + "\"

        If Not Directory.Exists(fso_Path) Then
            Directory.CreateDirectory(fso_Path)
        End If
        fso_Path = fso_Path + fileName
        Try
            My.Computer.FileSystem.MoveFile(strFileName, fso_Path)
        Catch ex As Exception
            Dim strError As String
            strError = $"文件{strFileName}移动到{vbNewLine}{fso_Path}{vbNewLine} 失败！{vbNewLine} 问题详情{vbNewLine}{ex.Message}"
            AdminLog.ApplicationLog.WriteErrorLog(strError)
        End Try

    End Sub
    ''' <summary>
    ''' Same as AddErrorFileToErrorfile, but the target is the OK folder.
    ''' </summary>
    Private Sub AddAvailableFileToOkfile(g_StrPath As String, strFileName As String)

        Dim fso_Path As String = g_StrPath + "\OK\"
        If Not Directory.Exists(fso_Path) Then

            Directory.CreateDirectory(fso_Path)
        End If
        Dim fileName As String = strFileName.Substring(strFileName.LastIndexOf("\") + 1)

        Dim datattr() As String = fileName.Split("_"c)
        ' As in the NG case, the subfolder is named after the text before the first underscore. A
        ' name without any underscore uses the whole file name as the folder name.
        fso_Path = fso_Path + datattr(0) + "\"

        If Not Directory.Exists(fso_Path) Then
            Directory.CreateDirectory(fso_Path)
        End If
        fso_Path = fso_Path + fileName
        Try
            My.Computer.FileSystem.MoveFile(strFileName, fso_Path)
        Catch ex As Exception
            Dim strError As String
            strError = $"文件{strFileName}移动到{vbNewLine}{fso_Path}{vbNewLine} 失败！{vbNewLine} 问题详情{vbNewLine}{ex.Message}"
            AdminLog.ApplicationLog.WriteErrorLog(strError)
        End Try
    End Sub


    ''' <summary>
    ''' Scans the bytes for 0xA5 headers and decodes each complete frame, linking each record to the
    ''' one before it. It returns False if any byte lies outside a valid frame, or if a length or
    ''' trailer check fails. An exception is logged, ends the scan, and returns False.
    ''' </summary>
    Private Function GetFileInfoList(datFileName As fileNameInfoStruct, datFile As Scripting.File, ByRef fileInfoList As List(Of LogDataInfoStruct), ByRef ErrMsg As String) As Boolean

        ' Starts True and is only ever set to False. The scan still continues to the end after a
        ' stray byte, so the progress events reach the full length.
        Dim flag As Boolean = True
        If IO.File.Exists(datFile.Path) = False Then
            ErrMsg = "文件不存在"
            Return False
        End If
        ' Reads the whole file into memory. Offsets are UInt32, so the index arithmetic below
        ' never goes negative.
        Dim databuff() As Byte = My.Computer.FileSystem.ReadAllBytes(datFile.Path)
        Dim filelen As UInt32 = databuff.Length
        Dim fileindex As UInt32 = 0
        Dim curDataInfo As LogDataInfoStruct
        RaiseEvent Fileschedule(databuff.Length, False)
        Try

            While fileindex < filelen
                ' A header needs the bytes up to the length field inside the file. A 0xA5 in the
                ' last three bytes is therefore treated like any other stray byte.
                If databuff(fileindex) = &HA5 And fileindex + 3 < filelen Then   '获取包头
                    ' The length is little-endian over bytes 2 and 3 and covers the whole frame,
                    ' header and 0x5A trailer included. For example, bytes 34 01 give 0x0134 =
                    ' 308.
                    Dim log_len As UInt16 = databuff(fileindex + 2) Or (CUShort(databuff(fileindex + 3)) << 8)
                    RaiseEvent Fileschedule(fileindex, True)
                    ' A frame is taken only if its length is above 0 and below Log_Data_Len_Max
                    ' and its last byte lies inside the file.
                    If log_len > 0 And log_len < Log_Data_Len_Max And ((fileindex + log_len - 1) < databuff.Length) Then
                        ' For example, a 20-byte frame at offset 100 needs offset 119 to hold
                        ' 0x5A. On success the index jumps past the frame, so bytes inside it are
                        ' never taken as headers. On failure the scan moves one byte forward and
                        ' looks for the next 0xA5.
                        If fileindex + log_len <= filelen AndAlso databuff(fileindex + log_len - 1) = &H5A Then '获取包尾

                            Dim packetData() As Byte
                            ReDim packetData(log_len - 1)
                            Array.Copy(databuff, fileindex, packetData, 0, log_len)
                            fileindex += log_len
                            ' GetSumCheckMod gives 0 only when all bytes of the frame add up to
                            ' 0xFF modulo 256. A frame that fails this is dropped and logged to
                            ' the console but does not clear flag.
                            If (GetSumCheckMod(packetData, log_len) = 0) Then

                                ' The first record is compared against a default struct, whose
                                ' Log_Valid is False, so its time span is 0. Each later record is
                                ' measured against the one added just before it.
                                If fileInfoList.Count = 0 Then
                                    curDataInfo = File_Data_Parsing_To_Iten(datFileName, packetData, Nothing)
                                Else
                                    curDataInfo = File_Data_Parsing_To_Iten(datFileName, packetData, fileInfoList(fileInfoList.Count - 1))
                                End If
                                fileInfoList.Add(curDataInfo)
                            Else
                                Console.WriteLine("Data Check Fail !\r\n")
                            End If
                        Else
                            fileindex += 1
                            Console.WriteLine("Data Len Fail!!! Now Len:" & fileindex)
                            flag = False
                        End If

                    Else
                        fileindex += 1
                        flag = False
                        Console.WriteLine("Data Len Error!!! " & fileindex)
                    End If
                Else
                    fileindex += 1
                    flag = False
                End If
            End While
            RaiseEvent Fileschedule(filelen, True)
        Catch ex As Exception
            ' A frame that passes the checks but is too short for the fixed 12-byte header throws
            ' inside File_Data_Parsing_To_Iten and lands here. The records added before it stay in
            ' fileInfoList, but Parsefile still rejects the file.
            AdminLog.ApplicationLog.WriteErrorLog(ex)
            flag = False
        End Try
        Return flag
    End Function
    ''' <summary>
    ''' 把文件里面读取的数据转换为日志结构体
    ''' </summary>
    ''' <param name="datFileName"></param>
    ''' <param name="databuff"></param>
    ''' <param name="lastdata"></param>
    ''' <returns></returns>
    Public Function File_Data_Parsing_To_Iten(datFileName As fileNameInfoStruct, databuff() As Byte, lastdata As LogDataInfoStruct) As LogDataInfoStruct
        Dim item_Data As LogDataInfoStruct
        Dim datatemp As Integer
        Dim hex1 As Integer
        Dim dataDate As Integer
        item_Data = Nothing
        item_Data.Log_SN = databuff(1)
        item_Data.Log_Type = databuff(7)
        hex1 = databuff(3)
        item_Data.Log_Len = (databuff(2) Or (hex1 << 8)) - 12
        dataDate = databuff(6) And &HFF
        hex1 = databuff(5)
        ' The date is a 16-bit word with byte 5 high and byte 6 low. Bits 10 to 14 hold the years
        ' after 2000, bits 5 to 9 the month and bits 0 to 4 the day, and bit 15 is cut off by the
        ' year mask.
        dataDate = dataDate Or (hex1 << 8)              '日期
        datatemp = databuff(8)                 '时间
        hex1 = databuff(9)
        datatemp = datatemp Or (hex1 << 8)     '继续转换8后16位
        hex1 = databuff(10)
        datatemp = datatemp Or (hex1 << 16)    '继续转换8后16位
        hex1 = databuff(11)
        ' The time of day is milliseconds since midnight, little-endian in bytes 8 to 11. For
        ' example, 45296789 gives hour 12; the remainder 2096789 gives minute 34, and then 56789
        ' gives second 56 and millisecond 789.
        datatemp = datatemp Or (hex1 << 24)  '转换高级8位
        item_Data.Log_DateTime.year = dataDate >> 10 And &H1F             '上位机将RCU时间转换成数值恢复时间
        item_Data.Log_DateTime.month = dataDate >> 5 And &H1F
        item_Data.Log_DateTime.day = dataDate And &H1F
        item_Data.Log_DateTime.hour = datatemp \ (60 * 60 * 1000)
        ' Only the hour is reset for a value of a day or more. Minute, second and millisecond
        ' still come from the remainder of that value.
        If (item_Data.Log_DateTime.hour >= 24) Then
            item_Data.Log_DateTime.hour = 0
        End If
        hex1 = datatemp Mod (60 * 60 * 1000)
        item_Data.Log_DateTime.minute = hex1 \ (60 * 1000)
        hex1 = hex1 Mod (60 * 1000)
        item_Data.Log_DateTime.second = hex1 \ (1000)
        item_Data.Log_DateTime.milliscond = hex1 Mod 1000
        Dim log_content_len As UInt16
        log_content_len = item_Data.Log_Len - 1
        ' A frame shorter than 13 bytes throws here or earlier while reading the header, and the
        ' exception goes up to GetFileInfoList.
        Dim log_content(log_content_len - 1) As Byte
        Array.Copy(databuff, 12, log_content, 0, log_content_len)
        item_Data.Log_Content = log_content
        Dim Type_Param As List(Of String) = New List(Of String)
        Parsing_Data_Content(item_Data.Log_Type, log_content, Type_Param)
        ' InsertDictionary reads exactly indexes 0 to 9, so a non-empty list is padded with
        ' Nothing entries up to ten; three parsed strings get seven Nothings.
        If Type_Param.Count > 0 Then

            Dim count As Integer = 10 - Type_Param.Count
            Dim temp_str(count - 1) As String
            Type_Param.AddRange(temp_str)
        End If
        item_Data.parsing = Type_Param
        ' Resolves to the overload that compares with the single previous record, not the list
        ' overload.
        item_Data.Log_TimeSpan = Get_Data_Time_Difference2(lastdata, item_Data)
        item_Data.Log_Valid = True
        item_Data.HotelId = datFileName.HotelId
        item_Data.RoomId = datFileName.RoomId
        '-------获取日志文件的生成时间-----------
        item_Data.CreateDateTime = datFileName.CreateDateTime
        item_Data.LogFileName = datFileName.LogFileName
        item_Data.MAC = datFileName.MAC
        Return item_Data

    End Function
    ''' <summary>
    ''' 把日志数据转换为日志结构体数据集
    ''' </summary>
    ''' <param name="datFileName"></param>
    ''' <param name="file_data"></param>
    ''' <returns></returns>
    Public Function File_Data_Parsing_To_List(datFileName As fileNameInfoStruct, file_data As List(Of Byte())) As List(Of LogDataInfoStruct)
        Dim file_data_count As Integer = file_data.Count
        Console.WriteLine(String.Format("当前有效数据总包数:{0}", file_data_count))
        Dim item_Data As LogDataInfoStruct
        Dim datatemp As Integer
        Dim hex1 As Integer
        Dim dataDate As Integer

        Dim Item_List As List(Of LogDataInfoStruct) = New List(Of LogDataInfoStruct)
        For i As Integer = 0 To file_data_count - 1
            item_Data = Nothing
            item_Data.Log_SN = file_data.Item(i)(1)
            item_Data.Log_Type = file_data.Item(i)(7)
            hex1 = file_data.Item(i)(3)
            item_Data.Log_Len = (file_data.Item(i)(2) Or (hex1 << 8)) - 12
            If item_Data.Log_Len > Log_Data_Len_Max Then
            End If
            dataDate = file_data.Item(i)(6) And &HFF
            hex1 = file_data.Item(i)(5)
            dataDate = dataDate Or (hex1 << 8)              '日期

            datatemp = file_data.Item(i)(8)                 '时间
            hex1 = CInt(file_data.Item(i)(9))
            datatemp = datatemp Or (hex1 << 8)      '继续转换8后16位

            hex1 = CInt(file_data.Item(i)(10))
            datatemp = datatemp Or (hex1 << 16)    '继续转换8后16位

            hex1 = CInt(file_data.Item(i)(11))
            datatemp = datatemp Or (hex1 << 24)  '转换高级8位
            item_Data.Log_DateTime.year = dataDate >> 10 And &H1F             '上位机将RCU时间转换成数值恢复时间
            item_Data.Log_DateTime.month = dataDate >> 5 And &H1F
            item_Data.Log_DateTime.day = dataDate And &H1F

            item_Data.Log_DateTime.hour = datatemp \ (60 * 60 * 1000)
            If (item_Data.Log_DateTime.hour >= 24) Then
                item_Data.Log_DateTime.hour = 0
            End If
            hex1 = datatemp Mod (60 * 60 * 1000)

            item_Data.Log_DateTime.minute = hex1 \ (60 * 1000)
            hex1 = hex1 Mod (60 * 1000)

            item_Data.Log_DateTime.second = hex1 \ (1000)
            item_Data.Log_DateTime.milliscond = hex1 Mod 1000


            Dim log_content_len As UInt16
            log_content_len = item_Data.Log_Len - 1
            Dim log_content(log_content_len - 1) As Byte
            Array.Copy(file_data.Item(i), 12, log_content, 0, log_content_len)
            item_Data.Log_Content = log_content
            Dim Type_Param As List(Of String) = New List(Of String)
            Parsing_Data_Content(item_Data.Log_Type, log_content, Type_Param)
            Dim StrRawData As String
            If Type_Param.Count > 0 Then

                Dim count As Integer = 10 - Type_Param.Count
                Dim temp_str(count - 1) As String
                Type_Param.AddRange(temp_str)
            End If

            item_Data.parsing = Type_Param
            item_Data.Log_TimeSpan = Get_Data_Time_Difference2(Item_List, item_Data)
            item_Data.Log_Valid = True
            item_Data.HotelId = datFileName.HotelId
            item_Data.RoomId = datFileName.RoomId
            '-------获取日志文件的生成时间-----------
            item_Data.CreateDateTime = datFileName.CreateDateTime
            item_Data.LogFileName = datFileName.LogFileName
            item_Data.MAC = datFileName.MAC

            StrRawData = String.Format("[HotelId:{0}],{1}[RoomId:{2}],{3}[LogFileName:{4}],{5}[Log_SN:{6}],{7}[Log_Len:{8}],{9}[Log_DateTime:{10}],{11}[Log_TimeSpan:{12}],{13}[Log_Type:{14}],{15}[CreateDateTime:{16}],{17}[LogFileName:{18}]", item_Data.HotelId, vbNewLine, item_Data.RoomId, vbNewLine, item_Data.LogFileName, vbNewLine, item_Data.Log_SN, vbNewLine, item_Data.Log_SN, vbNewLine, newtime_h(item_Data).ToString("yyyy-MM-dd HH:mm:ss"), vbNewLine, item_Data.Log_TimeSpan, vbNewLine, Type_Param, vbNewLine, item_Data.CreateDateTime, vbNewLine, item_Data.LogFileName)

            Console.WriteLine(String.Format("解析数据包({0})", i))
            Item_List.Add(item_Data)
        Next
        Return Item_List
    End Function
    ''' <summary>
    ''' 获取该时间的基本数据年月日  时间
    ''' </summary>
    ''' <param name="data"></param>
    ''' <returns></returns>
    Public Function newtime_h(data As LogDataInfoStruct) As DateTime
        Dim log_time As Log_DateStruct
        log_time = Nothing
        log_time.year = data.Log_DateTime.year + 2000
        If data.Log_DateTime.month = 0 Then
            log_time.month = data.Log_DateTime.month + 1
        Else
            log_time.month = data.Log_DateTime.month
        End If
        If data.Log_DateTime.day = 0 Then
            log_time.day = data.Log_DateTime.day + 1
        Else
            log_time.day = data.Log_DateTime.day
        End If
        log_time.hour = data.Log_DateTime.hour
        log_time.minute = data.Log_DateTime.minute
        log_time.second = data.Log_DateTime.second
        log_time.milliscond = data.Log_DateTime.milliscond


        Dim NewDate As DateTime = New DateTime(log_time.year, log_time.month, log_time.day, log_time.hour, log_time.minute, log_time.second)
        Return NewDate
    End Function
    ''' <summary>
    ''' 获取日志数据时间距离上一条数据的时间差
    ''' </summary>
    ''' <param name="data_list"></param>
    ''' <returns></returns>
    Public Function Get_Data_Time_Difference2(data_list As List(Of LogDataInfoStruct), data As LogDataInfoStruct) As Long
        Dim time_difference As Long = 0
        Dim time1 As Log_DateStruct
        time1 = Nothing
        Dim time2 As Log_DateStruct
        time2 = Nothing
        Dim data_list_count As Integer = data_list.Count
        If data_list_count < 1 Then
            '第一条数据的时差为0
            Return time_difference
        End If

        time1.year = data.Log_DateTime.year + 2000
        If data.Log_DateTime.month = 0 Then
            time1.month = data.Log_DateTime.month + 1
        Else
            time1.month = data.Log_DateTime.month
        End If

        If data.Log_DateTime.day = 0 Then
            time1.day = data.Log_DateTime.day + 1
        Else
            time1.day = data.Log_DateTime.day
        End If

        time1.hour = data.Log_DateTime.hour
        time1.minute = data.Log_DateTime.minute
        time1.second = data.Log_DateTime.second
        time1.milliscond = data.Log_DateTime.milliscond

        time2.year = data_list(data_list_count - 1).Log_DateTime.year + 2000
        If data_list(data_list_count - 1).Log_DateTime.month = 0 Then
            time2.month = data_list(data_list_count - 1).Log_DateTime.month + 1
        Else
            time2.month = data_list(data_list_count - 1).Log_DateTime.month
        End If
        If data_list(data_list_count - 1).Log_DateTime.day = 0 Then
            time2.day = data_list(data_list_count - 1).Log_DateTime.day + 1
        Else
            time2.day = data_list(data_list_count - 1).Log_DateTime.day
        End If
        time2.hour = data_list(data_list_count - 1).Log_DateTime.hour
        time2.minute = data_list(data_list_count - 1).Log_DateTime.minute
        time2.second = data_list(data_list_count - 1).Log_DateTime.second
        time2.milliscond = data_list(data_list_count - 1).Log_DateTime.milliscond

        Dim sn As UInt16
        sn = data_list(data_list_count - 1).Log_SN
        Try
            ' A date the DateTime constructor rejects, such as month 13 or day 31 in a 30-day
            ' month, throws inside this Try and leaves the result at 0 rather than failing the
            ' record.
            Dim time1_DateTime As DateTime = New DateTime(time1.year, time1.month, time1.day, time1.hour, time1.minute, time1.second)
            Dim time2_DateTime As DateTime = New DateTime(time2.year, time2.month, time2.day, time2.hour, time2.minute, time2.second)

            ' DateDiff counts whole seconds between the two DateTimes, which are built without
            ' milliseconds. The millisecond fields are added back on the next step, and the result
            ' is negative when the later record's clock is behind.
            time_difference = DateDiff(DateInterval.Second, time2_DateTime, time1_DateTime)
            time_difference = (time_difference * 1000 + time1.milliscond - time2.milliscond)
        Catch ex As Exception

        End Try
        Return time_difference
    End Function
    ''' <summary>
    ''' Same arithmetic as the list overload, but it compares with one previous record. A lastdata
    ''' with Log_Valid False, such as the default passed for a file's first frame, gives 0.
    ''' </summary>
    Public Function Get_Data_Time_Difference2(lastdata As LogDataInfoStruct, data As LogDataInfoStruct) As Long
        Dim time_difference As Long = 0
        Dim time1 As Log_DateStruct
        time1 = Nothing
        Dim time2 As Log_DateStruct
        time2 = Nothing

        If Not lastdata.Log_Valid Then
            Return time_difference
        End If

        time1.year = data.Log_DateTime.year + 2000
        If data.Log_DateTime.month = 0 Then
            time1.month = data.Log_DateTime.month + 1
        Else
            time1.month = data.Log_DateTime.month
        End If

        If data.Log_DateTime.day = 0 Then
            time1.day = data.Log_DateTime.day + 1
        Else
            time1.day = data.Log_DateTime.day
        End If

        time1.hour = data.Log_DateTime.hour
        time1.minute = data.Log_DateTime.minute
        time1.second = data.Log_DateTime.second
        time1.milliscond = data.Log_DateTime.milliscond

        time2.year = lastdata.Log_DateTime.year + 2000
        If lastdata.Log_DateTime.month = 0 Then
            time2.month = lastdata.Log_DateTime.month + 1
        Else
            time2.month = lastdata.Log_DateTime.month
        End If
        If lastdata.Log_DateTime.day = 0 Then
            time2.day = lastdata.Log_DateTime.day + 1
        Else
            time2.day = lastdata.Log_DateTime.day
        End If
        time2.hour = lastdata.Log_DateTime.hour
        time2.minute = lastdata.Log_DateTime.minute
        time2.second = lastdata.Log_DateTime.second
        time2.milliscond = lastdata.Log_DateTime.milliscond
        Try
            Dim time1_DateTime As DateTime = New DateTime(time1.year, time1.month, time1.day, time1.hour, time1.minute, time1.second)
            Dim time2_DateTime As DateTime = New DateTime(time2.year, time2.month, time2.day, time2.hour, time2.minute, time2.second)


            time_difference = DateDiff(DateInterval.Second, time2_DateTime, time1_DateTime)
            time_difference = (time_difference * 1000 + time1.milliscond - time2.milliscond)
        Catch ex As Exception

        End Try
        Return time_difference
    End Function
#Region "log解析"

    Public Class Device_Temp
        Public on_off As Byte
        Public mode As Byte
        Public fan As Byte
        Public valve As Byte
        Public set_temp As Byte
        Public indoor_temp As Byte
    End Class
    '================================start Launcher=========================================
    Public Function Parsing_LogData_Launcher_Content(data_content() As Byte, ByRef Type_Param As List(Of String)) As List(Of String)
        Dim log_data_state As Byte
        log_data_state = data_content(0)
        Try

            Select Case log_data_state
                Case LLauncher.App_Check
                    Type_Param.Add("校验APP")
                    If data_content(1) = 0 Then
                        Type_Param.Add("相同")
                    ElseIf data_content(1) = 1 Then
                        Type_Param.Add("APP版本号不同")
                    ElseIf data_content(1) = 2 Then
                        Type_Param.Add("特征区CRC不同")
                    ElseIf data_content(1) = 3 Then
                        Type_Param.Add("Flash APP地址错误")
                    ElseIf data_content(1) = 4 Then
                        Type_Param.Add("Flash APP数据校验错误")
                    ElseIf data_content(1) = 5 Then
                        Type_Param.Add("Flash APP标志未置位")
                    ElseIf data_content(1) = 6 Then
                        Type_Param.Add("Flash 特征区的CRC校验错误")
                    ElseIf data_content(1) = 7 Then
                        Type_Param.Add("MCU Flash数据校验错误")
                    ElseIf data_content(1) = 8 Then
                        Type_Param.Add("MCU Flash的APP标志未置位")
                    ElseIf data_content(1) = 9 Then
                        Type_Param.Add("MCU Flash特征区的CRC校验错误")
                    Else
                        Type_Param.Add("数据错误")
                    End If
                Case LLauncher.Read_App
                    Type_Param.Add("读取APP")
                    ' Read_App with a status other than 0 or 1 adds only the title, one entry
                    ' fewer than the other cases.
                    If data_content(1) = 0 Then
                        Type_Param.Add("成功")
                    ElseIf data_content(1) = 1 Then
                        Type_Param.Add("失败")
                    End If
                Case LLauncher.Reset_Source
                    Type_Param.Add("复位源")
                    If data_content(1) = &H0 Then
                        Type_Param.Add("软件复位")
                    ElseIf data_content(1) = &H1 Then
                        Type_Param.Add("上电复位")
                    ElseIf data_content(1) = &H2 Then
                        Type_Param.Add("看门狗超时复位")
                    ElseIf data_content(1) = &H3 Then
                        Type_Param.Add("外部手动复位")
                    ElseIf data_content(1) = &H5 Then
                        Type_Param.Add("从下电模式唤醒时的复位")
                    Else
                        ' An unknown reset source prints its code with at least two digits, so 7
                        ' becomes 07.
                        Type_Param.Add($"复位源位置：{data_content(1):00}")
                    End If
                Case Else
                    Type_Param.Add("数据类型错误")
            End Select
        Catch ex As Exception
            ' A one-byte content throws on data_content(1). The error is logged and the entries
            ' added before it stay in the list.
            AdminLog.ApplicationLog.WriteErrorLog(ex)
        End Try

        Return Type_Param
    End Function
    '================================end Launcher=========================================


#End Region
#Region "解析文件信息"

    ''' <summary>
    ''' Splits the file name on underscores into MAC, hotel and room. A name with fewer than three
    ''' parts throws on the missing index; the error is logged and that field and the ones after it
    ''' stay Nothing, so the file is still parsed. CreateDateTime is the file's last-modified time,
    ''' not a value read from the name.
    ''' </summary>
    Private Function GetFileNameInfo(datFile As Scripting.File) As fileNameInfoStruct
        Dim datFileNameStruct As fileNameInfoStruct
        datFileNameStruct = Nothing
        Dim fileName As String
        fileName = datFile.Name
        Dim datAttr() As String
        datAttr = fileName.Split("_"c)
        Try
            datFileNameStruct.MAC = datAttr(0)
            datFileNameStruct.HotelId = datAttr(1)
            datFileNameStruct.RoomId = datAttr(2)
            datFileNameStruct.CreateDateTime = Format(datFile.DateLastModified, "yyyy-MM-dd HH:mm:ss")
            datFileNameStruct.LogFileName = datFile.Name
        Catch ex As Exception
            AdminLog.ApplicationLog.WriteErrorLog(ex)
        End Try
        Return datFileNameStruct
    End Function

#End Region

#Region "log解析"
    ''' <summary>
    ''' 日志数据包数据解析
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Parsing_Data_Content(data_type As Byte, data_content() As Byte, ByRef Type_Param As List(Of String)) As List(Of String)
        Try
            Select Case data_type
                Case log_type.Launcher
                    Type_Param.Add("Launcher信息")
                    Type_Param = Parsing_LogData_Launcher_Content(data_content, Type_Param)
                Case log_type.SYS_Record
                    Type_Param.Add("系统信息")
                    Type_Param = Parsing_LogData_SYS_Record_Content(data_content, Type_Param)
                Case log_type.Device_COMM
                    Type_Param.Add("设备通讯")
                    Type_Param = Parsing_LogData_Device_COMM_Content(data_content, Type_Param)
                Case log_type.Device_Online
                    Type_Param.Add("设备通讯状态")
                    Type_Param = Parsing_LogData_Device_Online_Content(data_content, Type_Param)
                Case log_type.Global_Parameters
                    Type_Param.Add("定期保存设备信息")
                    Type_Param = Parsing_LogData_Global_Parameters_Content(data_content, Type_Param)
                Case log_type.Net_COMM
                    Type_Param.Add("网络处理")
                    Type_Param = Parsing_LogData_Net_COMM_Content(data_content, Type_Param)
                Case log_type.Logic_Record
                    Type_Param.Add("事件处理")
                    Type_Param = Parsing_LogData_Logic_Record_Content(data_content, Type_Param)
                Case Else
                    Type_Param.Add("数据类型错误")
            End Select
        Catch ex As Exception
            AdminLog.ApplicationLog.WriteErrorLog(ex)
        End Try

        Return Type_Param
    End Function

    ''' <summary>
    ''' Only sub-type 1 is known, and its bytes from offset 1 onward are decoded as GBK text. Any
    ''' other sub-type adds nothing, so the row keeps only the title from Parsing_Data_Content.
    ''' </summary>
    Public Function Parsing_LogData_Logic_Record_Content(data_content() As Byte, ByRef Type_Param As List(Of String)) As List(Of String)
        Dim logic_type As Byte = data_content(0)
        Select Case logic_type
            Case Debugtype.log
                Type_Param.Add("调试日志")
                Type_Param.Add(Encoding.GetEncoding("GBK").GetString(data_content, 1, data_content.Length - 1))
        End Select
        Return Type_Param
    End Function

    ''' <summary>
    ''' Byte 1 is the socket number and bytes 2 to 5 the IPv4 address. Bytes 6 and 7 hold the port
    ''' little-endian, and the payload runs from byte 8. For example, bytes 50 1F give port 0x1F50 =
    ''' 8016. A sub-type other than 1 or 2 adds nothing.
    ''' </summary>
    Public Function Parsing_LogData_Net_COMM_Content(data_content() As Byte, ByRef Type_Param As List(Of String)) As List(Of String)
        Dim port As UInt16
        Select Case data_content(0)
            Case LNetComm.N_Recv
                Try
                    Type_Param.Add("网络接收记录")
                    Type_Param.Add(String.Format("套接字序号(1~4):{0}", data_content(1)))
                    Type_Param.Add(String.Format("接收IP:{0}.{1}.{2}.{3}", data_content(2), data_content(3), data_content(4), data_content(5)))
                    port = data_content(7)
                    port <<= 8
                    port = port Or data_content(6)
                    Type_Param.Add(String.Format("接收端口Port:{0}", port))
                    Type_Param.Add("Data:" & BitConverter.ToString(data_content, 8).Replace("-", " "))
                    ' DataTypes.Check_Network_Data gets the whole content plus a flag that is True
                    ' for received data and False for sent data.
                    DataTypes.Check_Network_Data(data_content, Type_Param, True)
                Catch ex As Exception
                    ' A content too short for the fixed fields throws inside the Try. It is
                    ' recorded as one error entry showing the bytes from offset 1 in hex, after
                    ' the entries already added.
                    Type_Param.Add("网络数据解析错误：" & BitConverter.ToString(data_content, 1).Replace("-", " "))
                End Try
            Case LNetComm.N_Send
                Try
                    Type_Param.Add("网络发送记录")
                    Type_Param.Add(String.Format("套接字序号(1~4):{0}", data_content(1)))
                    Type_Param.Add(String.Format("发送IP:{0}.{1}.{2}.{3}", data_content(2), data_content(3), data_content(4), data_content(5)))
                    port = data_content(7)
                    port <<= 8
                    port = port Or data_content(6)
                    Type_Param.Add(String.Format("发送端口Port:{0}", port))
                    Type_Param.Add("Data:" & BitConverter.ToString(data_content, 8).Replace("-", " "))
                    DataTypes.Check_Network_Data(data_content, Type_Param, False)
                Catch ex As Exception
                    Console.WriteLine("网络数据解析错误：长度不够")
                    Type_Param.Add("网络数据解析错误：" & BitConverter.ToString(data_content, 1).Replace("-", " "))
                End Try
        End Select
        Return Type_Param
    End Function

    ''' <summary>
    ''' No decoding is done here: the whole content is appended as a single entry of space-separated
    ''' hex bytes after the title.
    ''' </summary>
    Public Function Parsing_LogData_Global_Parameters_Content(data_content() As Byte, ByRef Type_Param As List(Of String)) As List(Of String)
        Type_Param.Add("所有设备状态定期保存数据解析" & BitConverter.ToString(data_content).Replace("-", " "))
        Return Type_Param
    End Function

    ''' <summary>
    ''' Byte 0 is the sub-type and byte 1 the port. Bytes 2 to 5 hold the baud rate little-endian,
    ''' and bytes 6 onward are the RS485 frame copied into data485. For example, 80 25 00 00 gives
    ''' 0x2580 = 9600. These steps run before the Try, so content under 6 bytes throws to
    ''' Parsing_Data_Content.
    ''' </summary>
    Public Function Parsing_LogData_Device_COMM_Content(data_content() As Byte, ByRef Type_Param As List(Of String)) As List(Of String)
        Dim comm_type As Byte = data_content(0)
        Dim port As Byte = data_content(1)
        Dim baud As UInt32
        Dim data485(data_content.Length - 7) As Byte
        Array.Copy(data_content, 6, data485, 0, data_content.Length - 6)
        baud = data_content(5)
        baud = baud << 8 Or data_content(4)
        baud = baud << 8 Or data_content(3)
        baud = baud << 8 Or data_content(2)
        Try
            Select Case comm_type
                ' Adjust_Baud uses its own layout, with device type at byte 1, address at byte 2
                ' and baud in bytes 3 to 6. The baud and port computed above therefore do not
                ' apply to it.
                Case LCOMM.Adjust_Baud
                    Type_Param.Add("设备切换通讯波特率")
                    baud = data_content(6)
                    baud = baud << 8 Or data_content(5)
                    baud = baud << 8 Or data_content(4)
                    baud = baud << 8 Or data_content(3)
                    Obtaining_The_Device_Type(data_content(1), Type_Param)
                    Type_Param.Add(String.Format(" 设备地址:{0}", data_content(2)))
                    Type_Param.Add(String.Format(" 切换波特率:{0}", baud) & vbCrLf)
                Case LCOMM.ASK_TO_Reply
                    Type_Param.Add("轮询回复数据")
                    Type_Param.Add(String.Format("Port_{0} ", port))
                    Type_Param.Add(String.Format("Baud:{0} ", baud))
                    Type_Param.Add("485通讯数据:" & BitConverter.ToString(data485).Replace("-", " "))
                    ' DataTypes.Parsing_485Data_type appends its own entries for the RS485 bytes
                    ' after the hex dump.
                    DataTypes.Parsing_485Data_type(data485, Type_Param)
                Case LCOMM.Control_Reply
                    Type_Param.Add("RCU接收控制回复数据")
                    Type_Param.Add(String.Format("Port_{0}", port))
                    Type_Param.Add(String.Format("Baud:{0}", baud))
                    Type_Param.Add("485通讯数据:" & BitConverter.ToString(data485).Replace("-", " "))
                    DataTypes.Parsing_485Data_type(data485, Type_Param)
                Case LCOMM.Send_Control
                    Type_Param.Add("RCU下发数据")
                    Type_Param.Add(String.Format("Port_{0}", port))
                    Type_Param.Add(String.Format("Baud:{0}", baud))
                    Type_Param.Add("485通讯数据:" & BitConverter.ToString(data485).Replace("-", " "))
                    DataTypes.Parsing_485Data_type(data485, Type_Param)
                Case Else
                    Type_Param.Add("类型错误:" & BitConverter.ToString(data_content).Replace("-", " "))
            End Select
        Catch ex As Exception
            AdminLog.ApplicationLog.WriteErrorLog(ex)
        End Try
        Return Type_Param
    End Function

    ''' <summary>
    ''' Byte 0 picks the system record kind, and later bytes are read at fixed offsets per kind. A
    ''' record shorter than its layout reaches the Catch, which logs the error and appends a marker
    ''' entry after what was already added.
    ''' </summary>
    Public Function Parsing_LogData_SYS_Record_Content(data_content() As Byte, ByRef Type_Param As List(Of String)) As List(Of String)
        Dim sys_type As Byte = data_content(0)
        Try
            Select Case sys_type
                Case LSYS.PHY_Change
                    Type_Param.Add("网络PHY状态记录")
                    If data_content(1) = 0 Then
                        Type_Param.Add("拔出")
                    ElseIf data_content(1) = 1 Then
                        Type_Param.Add("插入")
                    Else
                        Type_Param.Add(String.Format("PHY状态错误： {0}", data_content(1)))
                    End If
                Case LSYS.DevInfo_Error
                    Type_Param.Add("设备链表读取信息错误记录")
                    Type_Param.Add(String.Format("设备类型：{0}", data_content(1)))
                    Type_Param.Add(String.Format("地址：{0}", data_content(2)))
                    Type_Param.Add("链表信息读取错误")
                Case LSYS.API_State
                    Type_Param.Add("系统升级信息")
                    If data_content(1) = 1 Then
                        Type_Param.Add("串口升级")
                    ElseIf data_content(1) = 2 Then
                        Type_Param.Add("网络升级")
                    Else
                        Type_Param.Add("错误升级类型")
                    End If
                    If data_content(2) = 1 Then
                        Type_Param.Add("写入成功")
                    ElseIf data_content(2) = 2 Then
                        Type_Param.Add("写入失败")
                    ElseIf data_content(2) = 3 Then
                        Type_Param.Add("文件块数错误")
                    ElseIf data_content(2) = 4 Then
                        Type_Param.Add("MD5校验错误")
                    ElseIf data_content(2) = 5 Then
                        Type_Param.Add("CRC校验错误")
                    ElseIf data_content(2) = 6 Then
                        Type_Param.Add("跳转Launcher")
                    Else
                        Type_Param.Add("未知状态")
                    End If
                Case LSYS.NET_ARGC
                    Type_Param.Add("网络初始化：")
                    Type_Param.Add(String.Format("IP : {0}.{1}.{2}.{3}", data_content(1), data_content(2), data_content(3), data_content(4)))
                    ' The MAC is printed as six decimal numbers joined by dots, not as hex pairs.
                    Type_Param.Add(String.Format("MAC : {0}.{1}.{2}.{3}.{4}.{5}", data_content(5), data_content(6), data_content(7), data_content(8), data_content(9), data_content(10)))
                    Type_Param.Add(String.Format("服务器IP : {0}.{1}.{2}.{3}", data_content(11), data_content(12), data_content(13), data_content(14)))
                    Type_Param.Add(String.Format("TFTP服务器IP : {0}.{1}.{2}.{3}", data_content(15), data_content(16), data_content(17), data_content(18)))
                    Type_Param.Add(String.Format("MQTT服务器IP : {0}.{1}.{2}.{3}", data_content(19), data_content(20), data_content(21), data_content(22)))
                Case LSYS.MQTT_ARGC
                    Type_Param.Add("MQTT初始化参数")
                    Type_Param.Add("还没解析")
                Case LSYS.NetComm_State
                    Type_Param.Add("云端通讯状态")
                    If data_content(1) = 0 Then
                        Type_Param.Add("服务器状态：离线")
                    ElseIf data_content(1) = 1 Then
                        Type_Param.Add("本地服务器通信正常")
                    ElseIf data_content(1) = 2 Then
                        Type_Param.Add("云端服务器通信正常")
                    Else
                        Type_Param.Add("云端通讯状态 - 未知状态")
                    End If
                ' Layout here is IP at 1 to 4, gateway 5 to 8, mask 9 to 12 and DNS 13 to 16, then
                ' single flag bytes at 17, 18 and 19. Only the exact values 1, 2 and 1 select the
                ' first text; any other byte picks the second.
                Case LSYS.NET_DafaultARGC
                    Type_Param.Add("网络初始化")
                    Type_Param.Add(String.Format("IP : {0}.{1}.{2}.{3}", data_content(1), data_content(2), data_content(3), data_content(4)))
                    Type_Param.Add(String.Format("网关 : {0}.{1}.{2}.{3}", data_content(5), data_content(6), data_content(7), data_content(8)))
                    Type_Param.Add(String.Format("子网掩码 : {0}.{1}.{2}.{3}", data_content(9), data_content(10), data_content(11), data_content(12)))
                    Type_Param.Add(String.Format("DNS_IP : {0}.{1}.{2}.{3}", data_content(13), data_content(14), data_content(15), data_content(16)))
                    If data_content(17) = 1 Then
                        Type_Param.Add("网络ArgcFlag标志：PC设置参数")
                    Else
                        Type_Param.Add("网络ArgcFlag标志：主机默认参数")
                    End If
                    If data_content(18) = 2 Then
                        Type_Param.Add("DHCP标志：关闭DHCP")
                    Else
                        Type_Param.Add("DHCP标志：启动DHCP")
                    End If
                    If data_content(19) = 1 Then
                        Type_Param.Add("使用本地服务器标志")
                    Else
                        Type_Param.Add("使用云端服务器标志")
                    End If
                Case Else
                    Type_Param.Add(String.Format("系统运行信息 类型错误{0}", sys_type))
            End Select
        Catch ex As Exception
            AdminLog.ApplicationLog.WriteErrorLog(ex)
            Type_Param.Add("数据异常----")
        End Try
        Return Type_Param
    End Function

    ''' <summary>
    ''' Appends one device-type label for a code byte, and a code not listed prints its decimal
    ''' value. Device_COMM and Device_Online both use it, adding to the same list.
    ''' </summary>
    Public Function Obtaining_The_Device_Type(data As Byte, ByRef Type_Param As List(Of String)) As List(Of String)
        Try
            Select Case data
                Case PELRETIA_DEVICE_TYPE.C12Dimming
                    Type_Param.Add("设备类型:C12调光设备")
                Case PELRETIA_DEVICE_TYPE.C5IO
                    Type_Param.Add("设备类型:C5IO设备")
                Case PELRETIA_DEVICE_TYPE.C5Music
                    Type_Param.Add("设备类型:C5Music设备")
                Case PELRETIA_DEVICE_TYPE.PC_TEST
                    Type_Param.Add("设备类型:PELRETIA PC TEST")
                Case PELRETIA_DEVICE_TYPE.RS485_Card
                    Type_Param.Add("设备类型:RS485 插卡取电")
                Case PELRETIA_DEVICE_TYPE.RS485_IR_SEND
                    Type_Param.Add("设备类型:RS485 红外转发")
                Case PELRETIA_DEVICE_TYPE.RS485_Switch
                    Type_Param.Add("设备类型:RS485 开关")
                Case PELRETIA_DEVICE_TYPE.RS485_Temp
                    Type_Param.Add("设备类型:RS485 温控器")
                Case PELRETIA_DEVICE_TYPE.RS485_Time
                    Type_Param.Add("设备类型:时间同步")
                Case PELRETIA_DEVICE_TYPE.RS485_XiaoBao
                    Type_Param.Add("设备类型:RS485 小宝语音")
                Case Else
                    Type_Param.Add(String.Format("未知设备:{0}", data))
            End Select
        Catch ex As Exception
            AdminLog.ApplicationLog.WriteErrorLog(ex)
        End Try
        Return Type_Param
    End Function

    ''' <summary>
    ''' Reads three fixed bytes: type, address and state, where 1 is online and 2 offline. A content
    ''' shorter than 3 bytes throws before the Try and is caught by Parsing_Data_Content.
    ''' </summary>
    Public Function Parsing_LogData_Device_Online_Content(data_content() As Byte, ByRef Type_Param As List(Of String)) As List(Of String)
        Dim dev_type As Byte = data_content(0)
        Dim dev_addr As Byte = data_content(1)
        Dim dev_state As Byte = data_content(2)
        Try
            Type_Param.Add("设备状态改变")
            Type_Param = Obtaining_The_Device_Type(dev_type, Type_Param)
            Type_Param.Add(String.Format("设备地址:{0} ", dev_addr))
            If dev_state = LOG_DEV_State.Offline Then
                Type_Param.Add("设备状态:离线")
            ElseIf dev_state = LOG_DEV_State.Online Then
                Type_Param.Add("设备状态:在线")
            Else
                Type_Param.Add(String.Format("状态错误:{0}", dev_state))
            End If
        Catch ex As Exception
            AdminLog.ApplicationLog.WriteErrorLog(ex)
        End Try
        Return Type_Param
    End Function


#End Region

    ''' <summary>
    ''' Adds datalen bytes modulo 256 and returns 255 minus that sum. Over a whole frame it is 0
    ''' exactly when the low byte of the sum is 0xFF, so bytes summing to 0x1FF also give 0.
    ''' </summary>
    Public Shared Function GetSumCheckMod(dataPacket() As Byte, datalen As Integer) As Byte
        Dim sum As Integer
        Dim result As Byte
        For i As Integer = 0 To datalen - 1
            sum = sum + dataPacket(i)
            sum = sum And &HFF
        Next
        result = 255 - sum
        Return result
    End Function

    ''' <summary>
    ''' Tries to open the file with FileMode.Open and default exclusive sharing, then closes it at
    ''' once. Any failure, such as a writer still holding the file, returns False, and a path that
    ''' does not exist returns True.
    ''' </summary>
    Public Function IsFileReady(filepath As String) As Boolean
        If Not File.Exists(filepath) Then
            Return True
        Else
            Try
                File.Open(filepath, FileMode.Open).Close()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End If
    End Function

    ''' <summary>
    ''' Runs the MySQL CREATE TABLE IF NOT EXISTS from MysqlCreateTablecolumn with the current
    ''' DbConnString. An existing table is left as it is, so its columns are not changed. Any open
    ''' or SQL error is logged and returns False.
    ''' </summary>
    Public Function CreateTable(tadblname As String) As Boolean
        Using db As New DbExecutor(DbExecutor.DbTypeEnum.Mysql, DbConnString)
            Try
                db.Open()
                Dim sql As String = CStr(MysqlCreateTablecolumn(tadblname))
                db.ExecuteNonQuery(sql)
                db.Close()
                Return True
            Catch ex As Exception
                AdminLog.ApplicationLog.WriteErrorLog(String.Format("Create Tableco  Error, {0}", ex.Message))
                db.Close()
                Return False
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Inserts one row per record into TBL_Rcu_Log, with a dictionary that InsertDictionary refills
    ''' each time. Rows go into a transaction that is committed and restarted per batch, and
    ''' committed once more at the end. If an insert fails, the method closes the connection and
    ''' returns False without committing the open batch, while batches already committed stay in the
    ''' table.
    ''' </summary>
    Private Function WriteDataToDB(lstLogData As List(Of LogDataInfoStruct)) As Boolean
        Dim dic As New Dictionary(Of String, String)
        Dim trans As DbTransaction
        Dim count As Integer = 0
        Using db As New DbExecutor(DbExecutor.DbTypeEnum.Mysql, DbConnString)
            Try
                Try
                    db.Open()
                Catch ex As Exception
                    Console.WriteLine(String.Format("Open local db Error, {0}", ex.Message))
                    AdminLog.ApplicationLog.WriteErrorLog(String.Format("Open database Error, {0}", ex.Message))
                    Return False
                End Try
                trans = db.BeginTransaction()
                For Each logData As LogDataInfoStruct In lstLogData
                    dic.Clear()
                    InsertDictionary(dic, logData.MAC, logData, logData.parsing)
                    Dim TableName As String = "TBL_Rcu_Log"
                    Dim sql As String = db.CmdHelper.Insert(TableName, dic)
                    Try
                        db.ExecuteNonQuery(sql)
                    Catch ex As Exception
                        db.Close()
                        AdminLog.ApplicationLog.WriteErrorLog(String.Format("Insert Table error, {0}", ex.Message))
                        Return False
                    End Try
                    count += 1
                    ' count is checked after the increment, so the commit and the one-second pause
                    ' happen on the 501st insert of a batch.
                    If count > 500 Then
                        trans.Commit()
                        trans = db.BeginTransaction()
                        count = 0
                        Thread.Sleep(1000)
                    End If
                Next
                trans.Commit()
                db.Close()
                Return True
            Catch ex As Exception
                Console.WriteLine(String.Format("写库失败:{0}", ex.ToString()))
                AdminLog.ApplicationLog.WriteErrorLog(ex)
                db.Close()
                Return False
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Writes one record into the local SQLite file, in a table named after strMacAdd. The table
    ''' starts with only an ID column, and each key missing from it is added as a varchar sized by
    ''' GetFieldLength from the value's length before the insert. Errors show a message box and
    ''' return False.
    ''' </summary>
    Public Function AddLoadSqlRequestData(strMacAdd As String, logDataInfo As LogDataInfoStruct, parsing_data As List(Of String)) As Object
        Dim dic As New Dictionary(Of String, String)
        InsertDictionary(dic, strMacAdd, logDataInfo, parsing_data)
        Dim connString As String
        Dim builder As New DbConnectionStringBuilder
        builder.Add("Data Source", String.Format("{0}\LocalDB\LogService.db", Application.StartupPath))
        connString = builder.ToString()
        Using db As New DbExecutor(DbExecutor.DbTypeEnum.Sqlite, connString)
            Dim sql As String
            Dim table As DataTable
            Dim fieldLen As Integer
            Dim fieldType As String
            Dim insertSql As String
            Try
                db.Open()
            Catch ex As Exception
                Console.WriteLine(String.Format("Open local db Error, {0}", ex.Message))
                MsgBox(String.Format("Open local db Error, {0}", ex.Message))
                Return False
            End Try
            ' Backticks in the name are doubled so it stays one quoted identifier.
            sql = String.Format("Create Table if Not exists `{0}` ( 'ID' integer COLLATE BINARY NOT NULL PRIMARY KEY AUTOINCREMENT );", strMacAdd.Replace("`", "``"))
            Try
                db.ExecuteNonQuery(sql)
            Catch ex As Exception
                db.Close()
                MsgBox(String.Format("Create Table error,{0}", ex.Message))
                Return False
            End Try
            Try
                ' Only table.Columns is used from this result, to see which keys already have
                ' columns.
                table = db.ExecuteDataTable(String.Format("Select * From `{0}` ", strMacAdd.Replace("`", "``")), True)
            Catch ex As Exception
                MsgBox(String.Format("Select Table error,{0}", ex.Message))
                db.Close()
                Return False
            End Try
            For Each key As String In dic.Keys
                If String.IsNullOrWhiteSpace(key) Then Continue For
                fieldLen = GetFieldLength(dic(key).Length)
                ' The length check runs before the column test, so a value over 2048 characters
                ' throws even when its column already exists.
                If fieldLen = -1 Then Throw New Exception(String.Format("字段[{0}] 超过最大长度2048的限制,无法入库!", key))
                fieldType = String.Format("varchar({0})", fieldLen)
                If table.Columns.Contains(key) Then Continue For
                Try
                    db.ExecuteNonQuery(db.CmdHelper.DbAddCol("", strMacAdd, key, fieldType, True))
                Catch ex As Exception
                    db.Close()
                    MsgBox(String.Format("Add column[{0}] To Table error,{1}", strMacAdd, ex.Message))
                    Return False
                End Try
            Next
            insertSql = db.CmdHelper.Insert(strMacAdd, dic)
            Try
                db.ExecuteNonQuery(insertSql)
            Catch ex As Exception
                db.Close()
                MsgBox(String.Format("Insert Table error,{0}", ex.Message))
                Return False
            End Try
            db.Close()
        End Using
    End Function

    ''' <summary>
    ''' Creates LocalDB\LogService.db next to the executable the first time, with the table
    ''' Insqlite_UserTest. Once the file exists it returns at once without checking its tables. The
    ''' other SQLite methods open the same path.
    ''' </summary>
    Public Sub IsCreationDbFile()
        Dim dbDir As String = String.Format("{0}\LocalDB", Application.StartupPath)
        If File.Exists(dbDir + "\LogService.db") Then Return
        Directory.CreateDirectory(dbDir)
        Dim builder As New DbConnectionStringBuilder
        builder.Add("Data Source", dbDir + "\LogService.db")
        Using db As New DbExecutor(DbExecutor.DbTypeEnum.Sqlite, builder.ToString())
            db.Open()
            db.ExecuteNonQuery(CStr(CreateTablecolumn("Insqlite_UserTest")))
            db.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Fills one row, using keys that are the lowercase column names of MysqlCreateTablecolumn;
    ''' only TimeSpan keeps its case, matching the `TimeSpan` column. Dictionary.Add throws on a
    ''' duplicate key, so dic must start empty, and WriteDataToDB clears it before each call.
    ''' parsing_data needs at least ten entries, and Nothing entries format as empty strings.
    ''' </summary>
    Public Sub InsertDictionary(ByRef dic As Dictionary(Of String, String), strMacAdd As String, logDataInfo As LogDataInfoStruct, parsing_data As List(Of String))
        Dim logDateTime As String = Parsing_DateTime(logDataInfo.Log_DateTime)
        ' The content is stored as hex bytes separated by spaces, such as 01 A5 FF.
        Dim logContent As String = BitConverter.ToString(logDataInfo.Log_Content).Replace("-", " ")
        ' TimeSpan holds the insert time, not the log time: the seconds from the local epoch to
        ' the local Now, rounded half away from zero.
        dic.Add("TimeSpan", CStr(CUInt(Math.Round((DateTime.Now - _1970StartDateTime).TotalSeconds, MidpointRounding.AwayFromZero))))
        dic.Add("MAC".ToLower(), String.Format("{0}", strMacAdd))
        dic.Add("CreateDateTime".ToLower(), String.Format("{0}", logDataInfo.CreateDateTime))
        dic.Add("LogFileName".ToLower(), String.Format("{0}", logDataInfo.LogFileName))
        dic.Add("LogProjectid".ToLower(), String.Format("{0}", logDataInfo.HotelId))
        dic.Add("LogRoomid".ToLower(), String.Format("{0}", logDataInfo.RoomId))
        dic.Add("Log_Valid".ToLower(), String.Format("{0}", logDataInfo.Log_Valid))
        dic.Add("Log_SN".ToLower(), String.Format("{0}", logDataInfo.Log_SN))
        dic.Add("Log_Len".ToLower(), String.Format("{0}", logDataInfo.Log_Len))
        dic.Add("Log_DateTime".ToLower(), String.Format("{0}", logDateTime))
        dic.Add("Log_TimeSpan".ToLower(), String.Format("{0}", logDataInfo.Log_TimeSpan))
        dic.Add("Log_Type".ToLower(), String.Format("{0}", logDataInfo.Log_Type))
        dic.Add("Log_Content".ToLower(), String.Format("{0}", logContent))
        dic.Add("Type_Param_1".ToLower(), String.Format("{0}", parsing_data(0)))
        dic.Add("Type_Param_2".ToLower(), String.Format("{0}", parsing_data(1)))
        dic.Add("Type_Param_3".ToLower(), String.Format("{0}", parsing_data(2)))
        dic.Add("Type_Param_4".ToLower(), String.Format("{0}", parsing_data(3)))
        dic.Add("Type_Param_5".ToLower(), String.Format("{0}", parsing_data(4)))
        dic.Add("Type_Param_6".ToLower(), String.Format("{0}", parsing_data(5)))
        dic.Add("Type_Param_7".ToLower(), String.Format("{0}", parsing_data(6)))
        dic.Add("Type_Param_8".ToLower(), String.Format("{0}", parsing_data(7)))
        dic.Add("Type_Param_9".ToLower(), String.Format("{0}", parsing_data(8)))
        dic.Add("Type_Param_10".ToLower(), String.Format("{0}", parsing_data(9)))
        dic.Add("Remark".ToLower(), " ")
    End Sub

    ''' <summary>
    ''' Returns the MySQL DDL for the log table. Column names match InsertDictionary's keys and
    ''' every value is stored as text. Backticks in the table name are doubled.
    ''' </summary>
    Public Function MysqlCreateTablecolumn(strMacAdd As String) As Object
        Dim sql As String = String.Format("CREATE TABLE IF NOT EXISTS `{0}` (" & vbCrLf &
            "                  `ID` int NOT NULL AUTO_INCREMENT ," & vbCrLf &
            "                  `TimeSpan` varchar(254) DEFAULT NULL," & vbCrLf &
            "                  `mac` varchar(254) DEFAULT NULL," & vbCrLf &
            "                  `createdatetime` varchar(254) DEFAULT NULL," & vbCrLf &
            "                  `logfilename` varchar(254) DEFAULT NULL," & vbCrLf &
            "                  `logprojectid` varchar(254) DEFAULT NULL," & vbCrLf &
            "                  `logroomid` varchar(254) DEFAULT NULL," & vbCrLf &
            "                  `log_valid` varchar(254) DEFAULT NULL," & vbCrLf &
            "                  `log_sn` varchar(254) DEFAULT NULL," & vbCrLf &
            "                  `log_len` varchar(254) DEFAULT NULL," & vbCrLf &
            "                  `log_datetime` varchar(254) DEFAULT NULL," & vbCrLf &
            "                  `log_timespan` varchar(254) DEFAULT NULL," & vbCrLf &
            "                  `log_type` varchar(254) DEFAULT NULL," & vbCrLf &
            "                  `log_content` text DEFAULT NULL," & vbCrLf &
            "                  `type_param_1` text DEFAULT NULL," & vbCrLf &
            "                  `type_param_2` text DEFAULT NULL," & vbCrLf &
            "                  `type_param_3` text DEFAULT NULL," & vbCrLf &
            "                  `type_param_4` text DEFAULT NULL," & vbCrLf &
            "                  `type_param_5` text DEFAULT NULL," & vbCrLf &
            "                  `type_param_6` text DEFAULT NULL," & vbCrLf &
            "                  `type_param_7` text DEFAULT NULL," & vbCrLf &
            "                  `type_param_8` text DEFAULT NULL," & vbCrLf &
            "                  `type_param_9` text DEFAULT NULL," & vbCrLf &
            "                  `type_param_10` text DEFAULT NULL," & vbCrLf &
            "                  `remark` varchar(254) DEFAULT NULL,  " & vbCrLf &
            "                  PRIMARY KEY (`ID`)" & vbCrLf &
            "                ) ", strMacAdd.Replace("`", "``"))
        Return sql
    End Function

    ''' <summary>
    ''' Returns the SQLite DDL with the same column names as the MySQL table. Here DEFAULT 'Null' is
    ''' the text Null, not SQL NULL.
    ''' </summary>
    Public Function CreateTablecolumn(strMacAdd As String) As Object
        Dim sql As String = String.Format("Create Table if Not exists {0} ( [ID] integer COLLATE BINARY NOT NULL PRIMARY KEY AUTOINCREMENT, " & vbCrLf & vbTab &
            "[TimeSpan] varchar(16) COLLATE BINARY DEFAULT 'Null', " & vbCrLf & vbTab &
            "[mac] varchar(8) COLLATE BINARY DEFAULT 'Null', " & vbCrLf & vbTab &
            "[createdatetime] varchar(24) COLLATE BINARY DEFAULT 'Null', " & vbCrLf & vbTab &
            "[logfilename] varchar(40) COLLATE BINARY DEFAULT 'Null', " & vbCrLf & vbTab &
            "[logprojectid] varchar(8) COLLATE BINARY DEFAULT 'Null', " & vbCrLf & vbTab &
            "[logroomid] varchar(8) COLLATE BINARY DEFAULT 'Null', " & vbCrLf & vbTab &
            "[log_valid] varchar(8) COLLATE BINARY DEFAULT 'Null', " & vbCrLf & vbTab &
            "[log_sn] varchar(8) COLLATE BINARY DEFAULT 'Null', " & vbCrLf & vbTab &
            "[log_len] varchar(8) COLLATE BINARY DEFAULT 'Null', " & vbCrLf & vbTab &
            "[log_datetime] varchar(24) COLLATE BINARY DEFAULT 'Null', " & vbCrLf & vbTab &
            "[log_timespan] varchar(8) COLLATE BINARY DEFAULT 'Null', " & vbCrLf & vbTab &
            "[log_type] varchar(8) COLLATE BINARY DEFAULT 'Null', " & vbCrLf & vbTab &
            "[log_content] varchar(40) COLLATE BINARY DEFAULT 'Null', " & vbCrLf & vbTab &
            "[type_param_1] varchar(8) COLLATE BINARY DEFAULT 'Null', " & vbCrLf & vbTab &
            "[type_param_2] varchar(16) COLLATE BINARY DEFAULT 'Null', " & vbCrLf & vbTab &
            "[type_param_3] varchar(8) COLLATE BINARY DEFAULT 'Null', " & vbCrLf & vbTab &
            "[type_param_4] varchar(16) COLLATE BINARY DEFAULT 'Null', " & vbCrLf & vbTab &
            "[type_param_5] varchar(32) COLLATE BINARY DEFAULT 'Null', " & vbCrLf & vbTab &
            "[type_param_6] varchar(8) COLLATE BINARY DEFAULT 'Null', " & vbCrLf & vbTab &
            "[type_param_7] varchar(8) COLLATE BINARY DEFAULT 'Null', " & vbCrLf & vbTab &
            "[type_param_8] varchar(8) COLLATE BINARY DEFAULT 'Null', " & vbCrLf & vbTab &
            "[type_param_9] varchar(8) COLLATE BINARY DEFAULT 'Null', " & vbCrLf & vbTab &
            "[type_param_10] varchar(8) COLLATE BINARY DEFAULT 'Null', " & vbCrLf & vbTab &
            "[remark] varchar(8) COLLATE BINARY DEFAULT 'Null');", strMacAdd)
        Return sql
    End Function

    ''' <summary>
    ''' Rounds a text length up to a multiple of 8 for a varchar size. For example, 0 gives 8, 13
    ''' gives 16 and 16 stays 16, while anything over 2048 gives -1 for the caller to reject.
    ''' </summary>
    Private Shared Function GetFieldLength(len As Integer) As Integer
        If len = 0 Then
            Return 8
        ElseIf len <= 2048 Then
            If len Mod 8 = 0 Then
                Return len
            Else
                Return (len \ 8 + 1) * 8
            End If
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Formats the decoded fields as a timestamp with a literal 20 before the two-digit year and
    ''' three-digit milliseconds. Unlike newtime_h it does no 0-to-1 fix, so a zero month or day
    ''' prints as 00.
    ''' </summary>
    Public Function Parsing_DateTime(data_list As Log_DateStruct) As String
        Dim timeString As String
        timeString = String.Format("20{0:00}-{1:00}-{2:00} {3:00}:{4:00}:{5:00}.{6:000}", data_list.year, data_list.month, data_list.day, data_list.hour, data_list.minute, data_list.second, data_list.milliscond)
        Return timeString
    End Function

    ''' <summary>
    ''' Lists the tables in the local SQLite file in name order, skipping any name that contains
    ''' sqlite_. On failure it shows a message box and returns Nothing.
    ''' </summary>
    Public Function Gettablename() As List(Of String)
        Dim tableNames As New List(Of String)
        Dim builder As New DbConnectionStringBuilder
        builder.Add("Data Source", String.Format("{0}\LocalDB\LogService.db", Application.StartupPath))
        Dim connString As String = builder.ToString()
        Dim sql As String = "SELECT name FROM sqlite_master WHERE type='table' ORDER BY name;"
        Dim table As DataTable
        Using db As New DbExecutor(DbExecutor.DbTypeEnum.Sqlite, connString)
            Try
                db.Open()
                table = db.ExecuteDataTable(sql, True)
                For i As Integer = 0 To table.Rows.Count - 1
                    If table.Rows(i)(0).ToString().Contains("sqlite_") Then
                        Continue For
                    End If
                    tableNames.Add(table.Rows(i)(0).ToString())
                Next
                db.Close()
                Return tableNames
            Catch ex As Exception
                MsgBox(String.Format("Create Tableco  Error, {0}", ex.Message))
                db.Close()
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Drops a table from the local SQLite file, with single quotes in the name doubled so it stays
    ''' one quoted name. It returns False after a message box on failure.
    ''' </summary>
    Public Function DeleteTable(tabname As String) As Boolean
        Dim builder As New DbConnectionStringBuilder
        builder.Add("Data Source", String.Format("{0}\LocalDB\LogService.db", Application.StartupPath))
        Dim connString As String = builder.ToString()
        Dim sql As String = String.Format("DROP TABLE '{0}';", tabname.Replace("'", "''"))
        Using db As New DbExecutor(DbExecutor.DbTypeEnum.Sqlite, connString)
            Try
                db.Open()
                db.ExecuteNonQuery(sql)
                db.Close()
                Return True
            Catch ex As Exception
                MsgBox(String.Format("Create Tableco  Error, {0}", ex.Message))
                db.Close()
                Return False
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns all rows of one local SQLite table, with double quotes in the name doubled. It
    ''' returns Nothing after a message box on failure.
    ''' </summary>
    Public Function QueryDatabase(tabname As String) As DataTable
        Dim builder As New DbConnectionStringBuilder
        builder.Add("Data Source", String.Format("{0}\LocalDB\LogService.db", Application.StartupPath))
        Dim connString As String = builder.ToString()
        Dim table As DataTable
        Using db As New DbExecutor(DbExecutor.DbTypeEnum.Sqlite, connString)
            Try
                db.Open()
                table = db.ExecuteDataTable(String.Format("Select * From ""{0}"" ", tabname.Replace("""", """""")), True)
                db.Close()
                Return table
            Catch ex As Exception
                MsgBox(String.Format("Create Tableco  Error, {0}", ex.Message))
                db.Close()
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Sub-type at content byte 0 of a Logic_Record record.
    ''' </summary>
    Public Enum Debugtype As Integer
        log = &H1         '调试日志
    End Enum


End Class
