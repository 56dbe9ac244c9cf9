Partial Public Class DataTypes
    ''' <summary>
    ''' C5音乐数据：字节0..5为包头（字节4、5之和为帧长），其后到帧尾为数据。
    ''' </summary>
    Public Class C5_MUSIC
        Public Shared Sub Parsing_C5_MUSIC_DATA(ByVal data As Byte(), ByRef Type_Param As List(Of String))
            Type_Param.Add("C5音乐数据")
            ' The length is the sum of bytes 4 and 5, not a 16-bit value, so 0x10 and 0x02 give
            ' 18. CInt makes the sum an Integer, so bytes of 200 and 100 give 300 rather than
            ' overflowing a Byte.
            Type_Param.Add(String.Format("长度:{0}", CInt(data(5)) + data(4)))
            Type_Param.Add("数据:" & BitConverter.ToString(data.Skip(6).ToArray()).Replace("-", " "))
        End Sub
    End Class

    ''' <summary>
    ''' CS IO场景控制数据：字节0..4为包头（字节4为帧长），其后到帧尾为数据。
    ''' </summary>
    Public Class CS_IO_Type
        Public Sub Parsing_CS_IO_DATA(ByVal data As Byte(), ByRef Type_Param As List(Of String))
            Type_Param.Add("CS IO场景控制数据")
            Type_Param.Add(String.Format("长度:{0}", data(4)))
            Type_Param.Add("数据:" & BitConverter.ToString(data.Skip(5).ToArray()).Replace("-", " "))
        End Sub
    End Class

    ''' <summary>
    ''' T3SA网络数据：AA 55 + 2字节长度（低字节在前）+ "T3SA" 共8字节包头，最后2字节为CRC，中间为数据。
    ''' </summary>
    Public Class NetworkData
        Public Sub Parsing_Network_Data(ByVal data As Byte(), ByRef Type_Param As List(Of String), ByVal state As Boolean)
            If state = True Then
                Type_Param.Add("T3SA网络数据(接收)")
            Else
                Type_Param.Add("T3SA网络数据(发送)")
            End If
            ' The length is stored low byte first, so bytes 2 and 3 holding 34 12 give 0x1234,
            ' which is 4660.
            Type_Param.Add(String.Format("长度:{0}", data(3) * 256 + data(2)))
            ' Drops the 8-byte header and the 2 CRC bytes at the end. A 12-byte frame yields its
            ' bytes 8 and 9, and a frame under 10 bytes gives an empty data text.
            Type_Param.Add("数据:" & BitConverter.ToString(data.Skip(8).Take(data.Length - 10).ToArray()).Replace("-", " "))
        End Sub
    End Class
End Class
