' Classifies raw byte frames and hands each recognised one to a type-specific parser. RS485 frames
' are tried as C5_MUSIC first and then as CS_IO. Network frames are checked in a fixed order:
' header, declared length, a fixed ASCII ID, then CRC-16. Both paths fill the caller's Type_Param
' list through the chosen parser. GetLen, GetCRC16CheckSum and ByteToInt convert between integers
' and byte pairs or quads. GetLen and the CRC both write the low byte first, while ByteToInt reads
' the high byte first.
Partial Public Class DataTypes




    Public Shared Sub Parsing_485Data_type(ByVal data_count As Byte(), ByRef Type_Param As List(Of String)) '解析RS485_1，2，3，4的端口数据来源
        Dim scenes_control As New CS_IO_Type
        '04为RS485_1   08为RS485_2   12（0C）为RS485_3   15（0F）为RS485_4
        If Parsing_C5_MUSIC(data_count) = True Then

            C5_MUSIC.Parsing_C5_MUSIC_DATA(data_count, Type_Param)

        ElseIf Parsing_CS_IO(data_count) = True Then
            scenes_control.Parsing_CS_IO_DATA(data_count, Type_Param)
        Else
            '待定或废弃
        End If

    End Sub
    Public Shared Function Parsing_C5_MUSIC(ByVal data_count As Byte()) As Boolean
        Try
            ' A frame is accepted only when LogParsing.GetSumCheckMod over the whole array gives
            ' 0. Any exception, including indexing into an array shorter than 6 bytes, yields
            ' False.
            If LogParsing.GetSumCheckMod(data_count, data_count.Length) = 0 Then
                Dim len_Get As UInt32 = data_count.Count
                ' The total length must equal byte 4 plus byte 5. For example, a 20-byte frame
                ' with byte 4 = 16 and byte 5 = 4 passes.
                If len_Get = data_count(5) + data_count(4) Then
                    Return True
                Else
                    Return False

                End If
            Else
                Return False

            End If

        Catch ex As Exception
            Return False

        End Try
    End Function

    Public Shared Function Parsing_CS_IO(ByVal data_count As Byte()) As Boolean
        Try
            If LogParsing.GetSumCheckMod(data_count, data_count.Length) = 0 Then

                Dim len_Get As UInt32 = data_count.Count
                ' Here only byte 4 carries the length, so a frame's length must be below 256.
                If len_Get = data_count(4) Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Shared Sub Check_Network_Data(ByVal data_content As Byte(), ByRef Type_Param As List(Of String), ByVal state As Boolean)
        '待定或废弃
        Dim data_content_new() As Byte = data_content.Skip(8).ToArray()
        Dim default_Check As Byte() = New Byte() {&HAA, &H55}
        Dim recv_Head As Byte()
        Dim default_CRC As Byte()
        Dim Pack_Length As Integer
        Dim Recv_Len As Integer
        Dim ID_Unit As String
        ' The last two bytes are the received CRC; the CRC is computed over everything before
        ' them.
        Dim len_Get As Integer = data_content_new.Length - 2 '需要计算的数据部分2（CRC长度）以后的部分
        Dim recv_CRC_1 As Byte() = data_content_new.Skip(len_Get).Take(2).ToArray() '获取协议中的CRC校验值
        Dim byte_2 As Byte() = data_content_new.Take(len_Get).ToArray() '获取需要计算的CRC
        default_CRC = GetCRC16CheckSum(byte_2, byte_2.Length)
        recv_Head = data_content_new.Take(2).ToArray() '获取协议中的包头
        ' The declared length is little-endian and counts the whole remainder, CRC included. For
        ' example, byte 2 = 0x20 and byte 3 = 0x00 means 32 bytes.
        Pack_Length = data_content_new(3) * 256 + data_content_new(2)
        Recv_Len = data_content_new.Length
        ID_Unit = System.Text.ASCIIEncoding.ASCII.GetString(data_content_new.Skip(4).Take(4).ToArray())
        ' The checks run from cheapest to costliest. The first failure prints its reason to the
        ' console and stops, so only a frame passing all four reaches NetworkData.
        If recv_Head(0) = default_Check(0) And recv_Head(1) = default_Check(1) Then 'First need check the default header

            If Pack_Length = Recv_Len Then
                If ID_Unit = "T3SA" Then
                    ' GetCRC16CheckSum returns the low byte first, so the received CRC must also
                    ' be stored low byte first.
                    If default_CRC(0) = recv_CRC_1(0) And default_CRC(1) = recv_CRC_1(1) Then
                        Dim NetWork_Data As New NetworkData
                        NetWork_Data.Parsing_Network_Data(data_content_new, Type_Param, state)

                    Else
                        Console.WriteLine("CRC校验失败")
                    End If
                Else
                    Console.WriteLine("固定ID校验失败")
                End If
            Else
                Console.WriteLine("长度校验失败")

            End If
        Else
            Console.WriteLine("包头校验失败")
        End If

    End Sub
    ''' <summary>
    ''' Splits a value into two bytes, low byte first; for example, 300 gives {44, 1}. Values
    ''' outside 0 to 65535 overflow a Byte and throw OverflowException.
    ''' </summary>
    Public Shared Function GetLen(ByVal i As Integer) As Byte()
        Dim dataBuff As Byte() = New Byte(1) {}
        dataBuff(1) = i \ 256
        dataBuff(0) = i Mod 256
        Return dataBuff
    End Function
    Public Shared Function GetCRC16CheckSum(ByVal dataBuff As Byte(), ByVal length As Integer) As Byte()
        ' This is the CRC-16/MODBUS algorithm: start value 0xFFFF, reflected polynomial 0xA001, no
        ' final XOR. The ASCII text 123456789 gives 0x4B37, returned as {0x37, 0x4B}. length must
        ' not exceed dataBuff.Length.
        Dim iChkSum As UInt32 = &HFFFF
        Dim GetArrayToByte As Byte()
        For j As Integer = 0 To length - 1 Step 1
            iChkSum = (iChkSum And &HFFFF) Xor dataBuff(j)
            For i As Integer = 0 To 7
                iChkSum = If((iChkSum And 1) = 0, iChkSum >> 1, (iChkSum >> 1) Xor &HA001UI)
            Next
        Next
        iChkSum = (iChkSum And &HFFFF)
        ' BitConverter uses the machine's byte order, which gives the low byte first on
        ' little-endian machines.
        GetArrayToByte = BitConverter.GetBytes(CUShort(iChkSum))

        Return GetArrayToByte
    End Function
    Public Shared Function ByteToInt(i As Byte()) As Integer
        If i.Count() = 1 Then
            Return i(0)
        ElseIf i.Count() = 2 Then
            Dim byte1 As Integer = i(0)
            Dim byte2 As Integer = i(1)
            ' In VB, And binds tighter than Xor, so this is (high << 8) Xor low and the first byte
            ' is the most significant; for example, {0x01, 0x2C} gives 300.
            Return byte1 << 8 And &HFF00 Xor byte2 And &HFF
        ElseIf i.Count() = 4 Then
            Dim byte1 As Integer = i(0)
            Dim byte2 As Integer = i(1)
            Dim byte3 As Integer = i(2)
            Dim byte4 As Integer = i(3)
            ' The four bytes are read big-endian. A first byte of 0x80 or above produces a
            ' negative Integer.
            Return (byte1 And &HFF) << 24 Xor (byte2 And &HFF) << 16 Xor (byte3 And &HFF) << 8 Xor byte4 And &HFF
        Else
            ' Any length other than 1, 2 or 4, including an empty array, returns 0 rather than
            ' throwing.
            Return 0
        End If
    End Function
End Class
