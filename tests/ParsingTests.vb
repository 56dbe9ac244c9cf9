Imports System.Text

''' <summary>The public calls of LogParsing (decoding, local storage) and DataTypes.</summary>
Public Class ParsingTests
    ''' <summary>
    ''' Several tests reuse these bytes; bytes 8 to 19 are the part Check_Network_Data examines, and
    ''' bytes 20 and 21 hold its CRC.
    ''' </summary>
    Private Shared ReadOnly NetContent As Byte() = {1, 1, &HC0, &HA8, 1, &HA, &H50, &H1F, &HAA, &H55, &HE, 0, &H54, &H33, &H53, &H41, 1, 2, 3, 4, &H18, &H4C}

    Private Shared Function Decode(type As Byte, content As Byte()) As List(Of String)
        ' Each call gets a new parser and an empty list, and the returned list holds the decoded
        ' labels in order.
        Return New LogParsing().Parsing_Data_Content(type, content, New List(Of String))
    End Function

    <Fact>
    Public Sub J18_EveryFrameTypeDecodes()
        ' The first content byte picks the sub-type label and the following bytes its details; the
        ' expected lists give the exact strings, trailing spaces included.
        Assert.Equal({"Launcher信息", "复位源", "上电复位"}, Decode(1, {5, 1}))
        Assert.Equal({"系统信息", "网络PHY状态记录", "插入"}, Decode(2, {1, 1}))
        ' Type 3 reads the port from byte 1 and the baud from four bytes low first, so 00 96 00 00
        ' is 0x9600 = 38400 and, in the next case, 80 25 00 00 is 0x2580 = 9600.
        Assert.Equal({"设备通讯", "轮询回复数据", "Port_2 ", "Baud:38400 ", "485通讯数据:01 02 03 04 08 10 20 BD", "CS IO场景控制数据", "长度:8", "数据:10 20 BD"},
                     Decode(3, {1, 2, 0, &H96, 0, 0, 1, 2, 3, 4, 8, &H10, &H20, &HBD}))
        Assert.Equal({"设备通讯", "RCU接收控制回复数据", "Port_1", "Baud:9600", "485通讯数据:C5 00 00 00 0A 01 11 22 33 44 85", "C5音乐数据", "长度:11", "数据:11 22 33 44 85"},
                     Decode(3, {3, 1, &H80, &H25, 0, 0, &HC5, 0, 0, 0, &HA, 1, &H11, &H22, &H33, &H44, &H85}))
        Assert.Equal({"设备通讯状态", "设备状态改变", "设备类型:RS485 开关", "设备地址:3 ", "设备状态:在线"}, Decode(4, {6, 3, 1}))
        Assert.Equal({"定期保存设备信息", "所有设备状态定期保存数据解析01 02 03"}, Decode(5, {1, 2, 3}))
        Assert.Equal({"网络处理", "网络发送记录", "套接字序号(1~4):1", "发送IP:192.168.1.10", "发送端口Port:8016", "Data:AA 55 0E 00 54 33 53 41 01 02 03 04 18 4C",
                      "T3SA网络数据(发送)", "长度:14", "数据:01 02 03 04"}, Decode(6, NetContent))
        ' The bytes after the sub-type byte are decoded as text into the third label.
        Assert.Equal({"事件处理", "调试日志", "调试 ok"}, Decode(7, {1, &HB5, &HF7, &HCA, &HD4, &H20, &H6F, &H6B}))
    End Sub

    ''' <summary>Two frames 10:00:59.900 and 10:01:00.100 (the second longer than 255 bytes).</summary>
    <Fact>
    Public Sub J18_FramesToRecordsWithTimeDifference()
        Dim lp As New LogParsing()
        Dim info As New LogParsing.fileNameInfoStruct With {.MAC = "M1", .HotelId = "H1", .RoomId = "R2", .CreateDateTime = "2024-03-06 08:00:00", .LogFileName = "M1_H1_R2_a.DAT"}
        ' Times are milliseconds since midnight: 36059900 is 10:00:59.900 and 36060100 is
        ' 10:01:00.100. The second frame is 301 + 13 = 314 bytes long, so its length needs the
        ' high byte.
        Dim recs = lp.File_Data_Parsing_To_List(info, New List(Of Byte()) From {
            Frame(1, {1, 0}, 7, 36059900), Frame(7, New Byte() {1}.Concat(Encoding.ASCII.GetBytes(New String("y"c, 300))).ToArray(), 8, 36060100)})
        Assert.Equal({7, 8}, recs.Select(Function(r) CInt(r.Log_SN)))
        Assert.Equal({1, 7}, recs.Select(Function(r) CInt(r.Log_Type)))
        ' Log_Len is the content length plus one, here 2 + 1 and 301 + 1.
        Assert.Equal({3, 302}, recs.Select(Function(r) CInt(r.Log_Len)))
        ' The first record has no predecessor and gets 0, while the second is 10:01:00.100 minus
        ' 10:00:59.900 = 200 ms.
        Assert.Equal({0L, 200L}, recs.Select(Function(r) r.Log_TimeSpan))
        ' Each record carries ten decoding slots, and any slot the decoder does not fill stays
        ' Nothing.
        Assert.Equal({"Launcher信息", "校验APP", "相同", Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing}, recs(0).parsing)
        Assert.Equal({"H1", "R2", "M1", "M1_H1_R2_a.DAT", "2024-03-06 08:00:00"}, {recs(1).HotelId, recs(1).RoomId, recs(1).MAC, recs(1).LogFileName, recs(1).CreateDateTime})
        ' newtime_h takes the date from the frame rather than CreateDateTime, and it drops the
        ' milliseconds.
        Assert.Equal(New Date(2024, 3, 5, 10, 0, 59), lp.newtime_h(recs(0)))
        Assert.Equal(New Date(2024, 3, 5, 10, 1, 0), lp.newtime_h(recs(1)))
        ' An empty previous record yields 0 instead of a difference.
        Assert.Equal(0L, lp.Get_Data_Time_Difference2(New LogParsing.LogDataInfoStruct, recs(1)))
        Assert.Equal(200L, lp.Get_Data_Time_Difference2(recs(0), recs(1)))
    End Sub

    <Fact>
    Public Sub J18_SumCheckAndFileReady()
        Dim lp As New LogParsing()
        ' The check is 255 minus the sum of the first n bytes, wrapped to a byte: 255 - (1+2+3) =
        ' 249, and 0xFF+0xFF+1 = 0x1FF wraps to 0xFF, giving 0.
        Assert.Equal(249, LogParsing.GetSumCheckMod({1, 2, 3, 100}, 3))
        Assert.Equal(0, LogParsing.GetSumCheckMod({&HFF, &HFF, 1}, 3))
        Dim longFrame As Byte() = Frame(7, New Byte(299) {})
        ' A finished frame already holds its check byte, so the check over the whole 313-byte
        ' frame comes out 0.
        Assert.Equal(0, LogParsing.GetSumCheckMod(longFrame, longFrame.Length))
        Dim p As String = Path.Combine(NewFolder(), "a.DAT")
        ' A path that does not exist yet counts as ready, as does a written file, while a file
        ' held open without sharing does not.
        Assert.True(lp.IsFileReady(p))
        File.WriteAllBytes(p, {1})
        Assert.True(lp.IsFileReady(p))
        Using File.Open(p, FileMode.Open, FileAccess.Read, FileShare.None)
            Assert.False(lp.IsFileReady(p))
        End Using
    End Sub

    ''' <summary>The batch is dated back 60 minutes: the age is 1 h 0 min and some seconds.</summary>
    <Fact>
    Public Sub J18_ScanFileSortsAWholeFolder()
        Dim dir As String = NewFolder()
        Dim mac As String = "S" & Guid.NewGuid().ToString("N").Substring(0, 7)
        Dim goodName As String = FormTests.MakeBatch(dir, mac, 60)
        File.WriteAllBytes(Path.Combine(dir, mac & "_H1_R2_young.DAT"), Frame(1, {1, 0}))
        ' ScanFile moves the aged batch files into OK\mac or NG\mac and leaves the file written
        ' just now in the folder.
        Call New LogParsing().ScanFile(dir)
        Assert.Equal({mac & "_H1_R2_young.DAT"}, Directory.GetFiles(dir).Select(Function(p) Path.GetFileName(p)))
        Assert.Equal({goodName}, Directory.GetFiles(Path.Combine(dir, "OK", mac)).Select(Function(p) Path.GetFileName(p)))
        Assert.Equal({mac & "_H1_R2_bad.DAT"}, Directory.GetFiles(Path.Combine(dir, "NG", mac)).Select(Function(p) Path.GetFileName(p)))
    End Sub

    <Fact>
    Public Sub J19_LocalTableStoreListQueryDrop()
        Dim lp As New LogParsing()
        ' "!" sorts before digits and letters, so the table is the first row of the list.
        Dim mac As String = "!" & Guid.NewGuid().ToString("N").Substring(0, 7)
        Dim info As New LogParsing.fileNameInfoStruct With {.MAC = mac, .HotelId = "H1", .RoomId = "R2", .LogFileName = mac & "_H1_R2_a.DAT"}
        ' With content 01 00 the type 2 frame gives the other plug state than Decode(2, {1, 1})
        ' above, because the second byte picks it.
        Dim recs = lp.File_Data_Parsing_To_List(info, New List(Of Byte()) From {Frame(2, {1, 0}, 1), Frame(6, NetContent, 2)})
        ' AddLoadSqlRequestData returns Nothing on success and stores into a local table named
        ' after the MAC.
        Assert.Null(lp.AddLoadSqlRequestData(mac, recs(0), recs(0).parsing))
        Dim dropped As Boolean = False
        Try
            Assert.Null(lp.AddLoadSqlRequestData(mac, recs(1), recs(1).parsing))
            Assert.Equal(mac, lp.Gettablename().First())
            Dim rows As DataTable = lp.QueryDatabase(mac)
            Assert.Equal({"系统信息", "网络处理"}, rows.Rows.Cast(Of DataRow).Select(Function(r) r("type_param_1").ToString()))
            Assert.Equal({"拔出", "数据:01 02 03 04"}, {rows.Rows(0)("type_param_3"), rows.Rows(1)("type_param_9")})
            Assert.Equal({mac, "2", "2024-03-05 09:07:02.045"}, {rows.Rows(1)("mac"), rows.Rows(1)("log_sn"), rows.Rows(1)("log_datetime")})
            dropped = lp.DeleteTable(mac)
            Assert.True(dropped)
            Assert.DoesNotContain(mac, lp.Gettablename())
        Finally
            ' The table is dropped here when an assertion failed before the explicit drop, so no
            ' table is left behind.
            If Not dropped Then lp.DeleteTable(mac)
        End Try
    End Sub

    ''' <summary>The T3SA part of NetContent, then each check broken alone (the CRC set right again).</summary>
    <Fact>
    Public Sub J20_CheckNetworkData()
        Dim got As New List(Of String) From {"x"}
        ' The flag picks which of the two direction labels is written, and type 6 decoding above
        ' produced the other one.
        DataTypes.Check_Network_Data(NetContent, got, True)
        Assert.Equal({"x", "T3SA网络数据(接收)", "长度:14", "数据:01 02 03 04"}, got)
        ' Each pair overwrites one byte. For positions below 20 the CRC over bytes 8 to 19 is
        ' rewritten into bytes 20 and 21, so only the targeted check fails, while position 21
        ' breaks the CRC itself.
        For Each bad In {(8, &HAB), (10, &HF), (15, &H42), (21, &H4D)}
            Dim c As Byte() = NetContent.ToArray()
            c(bad.Item1) = bad.Item2
            If bad.Item1 < 20 Then DataTypes.GetCRC16CheckSum(c.Skip(8).Take(12).ToArray(), 12).CopyTo(c, 20)
            got = New List(Of String) From {"x"}
            ' A failed check appends nothing, so the list keeps only its seeded "x".
            DataTypes.Check_Network_Data(c, got, False)
            Assert.Equal({"x"}, got)
        Next
    End Sub

    <Fact>
    Public Sub J20_CrcLenBytesAnd485Choice()
        ' The CRC comes low byte first: 37 4B is 0x4B37, the well-known CRC-16/MODBUS check value
        ' of "123456789".
        Assert.Equal(New Byte() {&H37, &H4B}, DataTypes.GetCRC16CheckSum(Encoding.ASCII.GetBytes("123456789"), 9))
        ' 300 = 0x012C, returned low byte first as 0x2C = 44, then 0x01.
        Assert.Equal(New Byte() {44, 1}, DataTypes.GetLen(300))
        ' The conversion is big-endian for one, two or four bytes (1*256 + 2 = 258), and a
        ' three-byte input gives 0.
        Assert.Equal({7, 258, &H1020304, 0}, {DataTypes.ByteToInt({7}), DataTypes.ByteToInt({1, 2}), DataTypes.ByteToInt({1, 2, 3, 4}), DataTypes.ByteToInt({1, 2, 3})})
        ' Byte 4 is the length and byte 5 is 0, so both checks pass.
        Dim got As New List(Of String)
        ' The last byte is the sum check: 1+2+3+4+8+0+9 = 27 and 255 - 27 = 228 = 0xE4.
        DataTypes.Parsing_485Data_type({1, 2, 3, 4, 8, 0, 9, &HE4}, got)
        Assert.Equal({"C5音乐数据", "长度:8", "数据:09 E4"}, got)
    End Sub
End Class
