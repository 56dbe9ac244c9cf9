Imports RCU_LogAgent_sqllite.UTSModule

''' <summary>UtsFtp against the FTP server on 127.0.0.1:2121; LogService through the log-service stand-in.</summary>
Public Class FtpLogServiceTests
    ''' <summary>
    ''' Connection settings go through a shared call on the type before the instance is created, so
    ''' every test gets a client for port 2121 with the same account.
    ''' </summary>
    Private Shared Function Client() As UtsFtp
        UtsFtp.InitConnectParams(2121, "rcu", "rcu")
        Return UtsFtp.CreateObject()
    End Function

    <Fact>
    Public Sub J25_UploadDownloadRoundTrip()
        Dim ftp As UtsFtp = Client()
        Dim dir As String = NewFolder(), remote As String = "/" & Path.GetFileName(dir)
        ' 3000 bytes whose values cycle 0 to 250, so a shifted or truncated copy would not compare
        ' equal.
        Dim data As Byte() = Enumerable.Range(0, 3000).Select(Function(i) CByte(i Mod 251)).ToArray()
        File.WriteAllBytes(Path.Combine(dir, "a.bin"), data)
        File.WriteAllText(Path.Combine(dir, "b.txt"), "b")
        ' The remote folders x/y do not exist yet under the fresh folder, and the existence check
        ' below expects the upload to create them.
        ftp.FtpUpload(remote & "/x/y/a.bin", Path.Combine(dir, "a.bin"))
        ftp.FtpUpload(remote & "/b.txt", Path.Combine(dir, "b.txt"))
        Assert.True(ftp.FtpFileExists(remote & "/x/y/a.bin"))
        Assert.False(ftp.FtpFileExists(remote & "/x/y/none.bin"))
        ' The whole chain c/d/e is created in one call, and the following upload into it is
        ' expected to succeed.
        ftp.CreateDir(remote & "/c/d/e", True)
        ftp.FtpUpload(remote & "/c/d/e/b.txt", Path.Combine(dir, "b.txt"))
        Assert.True(ftp.FtpFileExists(remote & "/c/d/e/b.txt"))

        ftp.FtpDownload(remote & "/x/y/a.bin", Path.Combine(dir, "a2.bin"))
        Assert.Equal(data, File.ReadAllBytes(Path.Combine(dir, "a2.bin")))
        ' The dictionary form downloads several files in one call, with the remote path as each
        ' key and the local target as its value.
        ftp.FtpDownload(New Dictionary(Of String, String) From {{remote & "/x/y/a.bin", Path.Combine(dir, "a3.bin")}, {remote & "/b.txt", Path.Combine(dir, "b3.txt")}})
        Assert.Equal(data, File.ReadAllBytes(Path.Combine(dir, "a3.bin")))
        Assert.Equal("b", File.ReadAllText(Path.Combine(dir, "b3.txt")))
    End Sub

    <Fact>
    Public Sub J25_BatchUploadDeletesOnSuccessAndBacksUpOnFailure()
        Dim ftp As UtsFtp = Client()
        ' bak ends with a backslash because the backup file's path is formed by plain
        ' concatenation, as in bak & "up.txt".
        Dim dir As String = NewFolder(), bak As String = NewFolder() & "\"
        Dim local As String = dir & "\up.txt"
        File.WriteAllText(local, "up")
        Dim msg As String = ""
        ' On success, msg receives the success text and the local file is deleted, as the next
        ' asserts check.
        ftp.FtpUpload_UdpLogOnly(New Dictionary(Of String, String) From {{"/" & Path.GetFileName(dir) & "/up.txt", local}}, bak, msg)
        Assert.Equal("FTP上传成功。", msg)
        Assert.False(File.Exists(local))
        Assert.True(ftp.FtpFileExists("/" & Path.GetFileName(dir) & "/up.txt"))

        ' With 40000 bytes, the test expects this second upload to the same remote path to fail
        ' and the local file to be moved whole into bak.
        File.WriteAllText(local, New String("a"c, 40000))
        ftp.FtpUpload_UdpLogOnly(New Dictionary(Of String, String) From {{"/" & Path.GetFileName(dir) & "/up.txt", local}}, bak, msg)
        Assert.Equal("FTP上传失败，文件已经移动到临时文件夹。", msg)
        Assert.False(File.Exists(local))
        Assert.Equal(40000, New FileInfo(bak & "up.txt").Length)
    End Sub

    <Fact>
    Public Sub J25_GetPathFromFileName()
        ' The result keeps everything up to and including the last separator, which is a backslash
        ' by default or "/" when given, and it is empty when the name has no separator.
        Assert.Equal("C:\logs\", Client().GetPathFromFileName("C:\logs\a.txt"))
        Assert.Equal("/var/", Client().GetPathFromFileName("/var/a.txt", "/"))
        Assert.Equal("", Client().GetPathFromFileName("a.txt"))
    End Sub

    <Fact>
    Public Sub J26_LogItemSentThroughBothAddLogsForms()
        Dim endpoint As String = NewFolder()
        Dim svc As New LogService(endpoint, "id", "secret", "rcu", "rculog", "topic1")
        Dim info As New LogParsing.fileNameInfoStruct With {.MAC = "M1", .HotelId = "H1", .RoomId = "R2", .LogFileName = "M1_H1_R2_x.DAT", .CreateDateTime = "2024-03-05 10:00:00"}
        ' One frame with SN 7 and the default time 09:07:02.045 is parsed into a single record,
        ' which feeds the log item below.
        Dim rec As LogParsing.LogDataInfoStruct = New LogParsing().File_Data_Parsing_To_List(info, New List(Of Byte()) From {Frame(1, {1, 0}, 7)})(0)
        Dim items As New List(Of Aliyun.Api.LOG.Data.LogItem) From {svc.AddUdpLogItem("M1", rec, rec.parsing)}
        ' AddLogs is called once in each form, without and with the True flag, so two lines end up
        ' in rcu\rculog.jsonl and only the second is inspected.
        svc.AddLogs(items)
        Assert.NotNull(svc.AddLogs(items, True))
        Dim lines As String() = File.ReadAllLines(Path.Combine(endpoint, "rcu", "rculog.jsonl"))
        Assert.Equal(2, lines.Length)
        Dim keys As String() = Text.RegularExpressions.Regex.Matches(lines(1), """([a-z_0-9]+)"":").Cast(Of Text.RegularExpressions.Match).Select(Function(m) m.Groups(1).Value).ToArray()
        ' The key order is fixed: envelope fields, then the record fields, ten type_param slots
        ' and remark last.
        Assert.Equal({"project", "logstore", "topic", "time", "mac", "createdatetime", "logfilename", "logprojectid", "logroomid", "log_valid", "log_sn", "log_len",
                     "log_datetime", "log_timespan", "log_type", "log_content"}.Concat(Enumerable.Range(1, 10).Select(Function(i) $"type_param_{i}")).Concat({"remark"}), keys)
        For Each pair In {"""topic"":""topic1""", """mac"":""M1""", """logroomid"":""R2""", """log_sn"":""7""", """log_datetime"":""2024-03-05 09:07:02.045""",
                          """log_content"":""01 00""", """type_param_1"":""Launcher信息""", """type_param_3"":""相同""", """type_param_4"":""""", """remark"":"" """}
            Assert.Contains(pair, lines(1))
        Next
    End Sub

    <Fact>
    Public Sub J26_ParsingDateTime()
        Dim d As New LogParsing.Log_DateStruct With {.year = 7, .month = 0, .day = 9, .hour = 23, .minute = 5, .second = 6, .milliscond = 7}
        ' The fields are printed without checks: year 7 becomes 2007, month 0 stays 00 and the
        ' milliseconds are padded to three digits.
        Assert.Equal("2007-00-09 23:05:06.007", New LogService(NewFolder(), "", "", "p", "s", "t").Parsing_DateTime(d))
    End Sub
End Class
