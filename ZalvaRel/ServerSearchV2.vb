' Discovers devices on the local network by sending a short UDP query and collecting their replies
' on two multicast connections, ports 6005 and 6006. Each reply is turned into a
' NET_SEARCHSERVER_V2 record. netSearchServer_V2 drives the whole cycle: it opens both
' connections, then runs Recv6005 and afterwards Recv6006 on a background thread while the query
' is sent, waiting for each thread before moving on. The receive threads fill the byte buffers and
' totals held in the fields, and the main method reads them only after Join. Replies are then
' scanned for an eight-byte ZALVAREL tag and a four-byte length, and BuildStruct marshals each
' accepted payload, prefixed by its port text, into the V2 layout.
Imports System.Net
Imports System.Net.Sockets
Imports System.Runtime.InteropServices
Public Class ServerSearchV2
    Implements System.IDisposable
    ''' <summary>
    ''' Created, connected and disconnected inside each netSearchServer_V2 call; the receive threads
    ''' read through them, and they are set to Nothing once a search ends.
    ''' </summary>
    Dim h6006 As MulticastConnection
    Dim h6005 As MulticastConnection
    ''' <summary>
    ''' Receive buffers are sized per call for 1000 records; each matching total counts the bytes
    ''' kept so far by the receive thread and later limits the scan.
    ''' </summary>
    Private socketbuffer6006() As Byte
    Private nTotal6006 As Integer = 0
    Private socketbuffer6005() As Byte
    Private nTotal6005 As Integer = 0

    ''' <summary>
    ''' Reads port 6005 replies into socketbuffer6005, each read appending at nTotal6005 with room
    ''' for one tagged record (eight-byte tag, four-byte length, payload). Runs until RecvData
    ''' returns zero or less, which is what lets thread.Join in netSearchServer_V2 finish.
    ''' </summary>
    Private Sub Recv6005()
        nTotal6005 = 0
        Dim nRet As Integer = 0
        Do
            nRet = h6005.RecvData(socketbuffer6005, nTotal6005, 12 + Marshal.SizeOf(GetType(NET_SEARCHSERVER_6005)))
            If (nRet > 0) Then
                Dim tmpHeader(7) As Byte
                Array.Copy(socketbuffer6005, 0, tmpHeader, 0, 8)
                Dim sHeader As String = System.Text.Encoding.ASCII.GetString(tmpHeader)
                Array.Clear(tmpHeader, 0, tmpHeader.Length)
                ' When the first eight bytes of the buffer read as the query text, the total is
                ' not advanced, so the next read writes over these bytes.
                Select Case sHeader
                    Case "80503736"
                    Case Else
                        nTotal6005 += nRet
                End Select
            End If
        Loop While (nRet > 0)
    End Sub


    ''' <summary>
    ''' Same loop for port 6006, but every positive read is kept; nothing is filtered here, and the
    ''' parser later skips any bytes without the ZALVAREL tag.
    ''' </summary>
    Private Sub Recv6006()
        nTotal6006 = 0
        Dim nRet As Integer = 0
        Do
            nRet = h6006.RecvData(socketbuffer6006, nTotal6006, 12 + Marshal.SizeOf(GetType(NET_SEARCHSERVER_6006)))
            If (nRet > 0) Then
                nTotal6006 += nRet
            End If

        Loop While nRet > 0
    End Sub

    ''' <summary>
    ''' Returns the number of devices found and sets totalnum to the same count. rBuf is grown with
    ''' ReDim Preserve, 6005 records first and then 6006 ones. Returns 0 if setup throws, and 0 with
    ''' totalnum 0 if the send and receive stage fails.
    ''' </summary>
    Public Function netSearchServer_V2(ByRef rBuf As NET_SEARCHSERVER_V2(), ByRef totalnum As Integer) As Integer
        Try
            Dim nRet As Integer

            h6005 = New MulticastConnection()
            h6006 = New MulticastConnection()
            h6005.Connect(6005, 0)
            h6006.Connect(6006, 0)

            ' ReDim takes an upper bound, so each buffer gets 1000 record sizes plus one byte.
            nRet = 1000 * Marshal.SizeOf(GetType(NET_SEARCHSERVER_6006))
            ReDim socketbuffer6006(nRet)
            nRet = 1000 * Marshal.SizeOf(GetType(NET_SEARCHSERVER_6005))
            ReDim socketbuffer6005(nRet)

            Dim s As New Socket(AddressFamily.InterNetwork, SocketType.Dgram, ProtocolType.Udp)

            Dim lOpt As Boolean = True
            ' Reuse lets this socket share its address with other local sockets, and the Broadcast
            ' option must be set before SendTo may target IPAddress.Broadcast.
            s.ExclusiveAddressUse = False
            s.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, &H1)
            s.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.Broadcast, &H1)

            Dim szBufSend(100) As Byte
            ' The setting ZalvaRelRicercaIP can point the search at one address (this machine in tries).
            Dim myEndPoint As New IPEndPoint(If(String.IsNullOrEmpty(Dalvidor.DB.Imposta.Item("ZalvaRelRicercaIP")), IPAddress.Broadcast, IPAddress.Parse(Dalvidor.DB.Imposta.Item("ZalvaRelRicercaIP"))), 6005)
            ' The query is the ASCII text plus a trailing NUL, nine bytes, replacing the array
            ' allocated above.
            szBufSend = System.Text.Encoding.ASCII.GetBytes("80503736" & Chr(0))
            Dim thread As New Threading.Thread(AddressOf Recv6005)
            Dim ex As Exception
            Dim bErr As Boolean = False
            Try

                thread.IsBackground = True

                ' The receiver starts before the send so that early replies are not missed.
                thread.Start()

                s.SendTo(szBufSend, myEndPoint)


                ' Join blocks until Recv6005 stops receiving; only then are nTotal6005 and its
                ' buffer read here.
                thread.Join()

                '''''''''''''''''''''''''''' 6006 boardcast
                thread = Nothing

                thread = New Threading.Thread(AddressOf Recv6006)
                thread.IsBackground = True

                thread.Start()

                ' The second stage sends the identical query to the same endpoint; only the
                ' connection being read changes, to 6006.
                s.SendTo(szBufSend, myEndPoint)


                thread.Join()
            Catch ex
                ' A failure in either stage skips the parsing below but still disconnects and
                ' returns 0.
                bErr = True
            End Try
            thread = Nothing

            s.Shutdown(SocketShutdown.Both)
            s.Close()

            Dim nPacketSize As Integer = 0
            Dim nDataLen As Integer = 0
            Dim n6005 As Integer = 0
            Dim n6006 As Integer = 0
            If bErr Then

            Else

                Dim i As Integer
                Dim tmphead(7) As Byte
                Dim sHeader As String
                ' Scans byte by byte for the tag, so replies need not start at fixed offsets. A
                ' tag whose length field differs from the 6005 record size is ignored, and the
                ' scan moves on one byte.
                For i = 0 To nTotal6005 - 1
                    Array.Copy(socketbuffer6005, i, tmphead, 0, 8)
                    sHeader = System.Text.Encoding.ASCII.GetString(tmphead)
                    Array.Clear(tmphead, 0, tmphead.Length)
                    If sHeader.ToUpper = "ZALVAREL" Then
                        Array.Copy(socketbuffer6005, i + 8, tmphead, 0, 4)
                        ' The length is little-endian: bytes 10 01 00 00 give 16 + 1*256 = 272.
                        ' Powers of 256 are Double, and the sum is converted back to Integer on
                        ' assignment.
                        nPacketSize = tmphead(3) * (256 ^ 3) + tmphead(2) * (256 ^ 2) + tmphead(1) * (256 ^ 1) + tmphead(0) * (256 ^ 0)
                        Array.Clear(tmphead, 0, tmphead.Length)
                        If nPacketSize = Marshal.SizeOf(GetType(NET_SEARCHSERVER_6005)) Then
                            i += 4 ' Cut the size
                            ' Setting the new element to Nothing gives a default V2 value, whose
                            ' GetType then names the structure for BuildStruct.
                            ReDim Preserve rBuf(n6005)
                            rBuf(n6005) = Nothing
                            nDataLen = 0
                            ' The record is rebuilt as four ASCII port characters followed by the
                            ' payload. They fill szPort, and the payload then lines up with the V2
                            ' fields, because the 6005 layout is the 6006 layout followed by the
                            ' same model, serial and option fields.
                            Dim pBuf(4 + nPacketSize - 1) As Byte
                            Array.Copy(System.Text.Encoding.ASCII.GetBytes("6005"), 0, pBuf, nDataLen, 4)

                            ' i was already moved past the length, so i + 8 points at the payload,
                            ' twelve bytes after the tag.
                            Array.Copy(socketbuffer6005, i + 8, pBuf, nDataLen + 4, nPacketSize)

                            rBuf(n6005) = BuildStruct(pBuf, rBuf(n6005).GetType)
                            Array.Clear(pBuf, 0, pBuf.Length)


                            i += 8
                            ' Together with the earlier +4 and the loop's own +1, i advances 12 +
                            ' nPacketSize from the tag, to the byte after this record.
                            i = i + nPacketSize - 1 'Jump to next block
                            n6005 += 1
                        End If
                    End If
                Next
                ' 6006 replies are scanned the same way but appended after the 6005 records in
                ' rBuf.
                For i = 0 To nTotal6006 - 1
                    Array.Copy(socketbuffer6006, i, tmphead, 0, 8)
                    sHeader = System.Text.Encoding.ASCII.GetString(tmphead)
                    Array.Clear(tmphead, 0, tmphead.Length)
                    If sHeader.ToUpper = "ZALVAREL" Then
                        Array.Copy(socketbuffer6006, i + 8, tmphead, 0, 4)
                        nPacketSize = tmphead(3) * (256 ^ 3) + tmphead(2) * (256 ^ 2) + tmphead(1) * (256 ^ 1) + tmphead(0) * (256 ^ 0)
                        Array.Clear(tmphead, 0, tmphead.Length)
                        If nPacketSize = Marshal.SizeOf(GetType(NET_SEARCHSERVER_6006)) Then
                            ReDim Preserve rBuf(n6005 + n6006)

                            rBuf(n6005 + n6006) = Nothing
                            nDataLen = 0

                            ' The extra 92 zero bytes stand in for the V2 fields beyond the 6006
                            ' layout, so the model, serial and option fields of these records come
                            ' out zero.
                            Dim pBuf(4 + nPacketSize + 92 - 1) As Byte
                            Array.Copy(System.Text.Encoding.ASCII.GetBytes("6006"), 0, pBuf, nDataLen, 4)
                            nDataLen = nDataLen + 4
                            ' Here i is not moved first, so the payload is read directly at i +
                            ' 12.
                            Array.Copy(socketbuffer6006, i + 12, pBuf, nDataLen, nPacketSize)
                            rBuf(n6005 + n6006) = BuildStruct(pBuf, rBuf(n6005 + n6006).GetType)


                            Array.Clear(pBuf, 0, pBuf.Length)
                            pBuf = Nothing
                            ' With the loop step this lands on the first byte after the record.
                            i += 12 + nPacketSize - 1 'Jump to next block
                            n6006 += 1

                        End If
                    End If
                Next


                ' The buffers are emptied and released; the next call reallocates them.
                Array.Clear(socketbuffer6006, 0, socketbuffer6006.Length)
                socketbuffer6006 = Nothing
                Array.Clear(socketbuffer6005, 0, socketbuffer6005.Length)
                socketbuffer6005 = Nothing

            End If
            h6005.Disconnect()
            h6005 = Nothing
            h6006.Disconnect()
            h6006 = Nothing
            totalnum = n6005 + n6006
            Return n6005 + n6006
        Catch ex As Exception
            ' Covers setup failures such as connecting or an unparsable address; totalnum is left
            ' as the caller passed it.
            CloseConnections()
            Return 0

        End Try
    End Function
    ''' <summary>
    ''' Each Disconnect is wrapped separately, so a failure on one connection still lets the other
    ''' be closed, and both fields end as Nothing.
    ''' </summary>
    Private Sub CloseConnections()
        Try
            If h6005 IsNot Nothing Then h6005.Disconnect()
        Catch
        End Try
        h6005 = Nothing
        Try
            If h6006 IsNot Nothing Then h6006.Disconnect()
        Catch
        End Try
        h6006 = Nothing
    End Sub
    ''' <summary>
    ''' Pins the array so the garbage collector cannot move it while PtrToStructure copies from its
    ''' address, then frees the pin. The buffer has to hold at least the marshalled size of MyType.
    ''' </summary>
    Private Function BuildStruct(ByRef Buff() As Byte, ByVal MyType As Type) As Object
        Dim h As GCHandle = GCHandle.Alloc(Buff, GCHandleType.Pinned)
        Dim s As Object = Marshal.PtrToStructure(h.AddrOfPinnedObject(), MyType)
        h.Free()
        Return s
    End Function
    ''' <summary>
    ''' Payload layout of a port 6005 reply: a full 6006 record followed by model name, serial
    ''' number, fifteen one-byte settings and 38 reserved bytes. Only its marshalled size is used
    ''' here, to check lengths and size the receive buffer.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)> _
    Public Structure NET_SEARCHSERVER_6005
        Public info As NET_SEARCHSERVER_6006
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=16)> _
        Public ModelName() As Byte

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=24)> _
        Public SerialNumber() As Byte

        'System:系统类型，1=Windows,2=Linux
        Public System As Byte
        'Type:设备类型，0=未定义，1=Server,2=slave
        Public [Type] As Byte
        'Channel：通道数，0=未定义
        Public Channel As Byte
        '通道分割数，0=未定义,1=四分割,2=九分割,3=十六分割,4=二十五分割,5=三十六分割
        Public Multiplexing As Byte
        '音频传输方式 0:未定义, 1:edge,2:ie
        Public AudioWay As Byte
        '音频方式 0:未定义·1:g711a,2:g711u,3:aacv1,4:aacv2,5:adpcm
        Public AudioType As Byte
        '侦测方式0:未定义,1:AV侦测,2:pixel侦测
        Public MotionType As Byte
        '0:未定义·1:RTSP/UDP,2:RTSPUDP/TCP,3:RTSP/HTTP,4:MMS,5:RTMP,6:ONVIF,7:bypass,8:obs
        Public ProtocolType As Byte
        '0:未定义·1:UDP,2:TCP,3:HTTP
        Public ProtocolMethod As Byte
        '0:未定义·1:PAL,2:NTSC
        Public AnalogVideo As Byte
        '0:未定义·1:HD,2:D1,3:Half D1,4:CIF,5:Q1CIF
        Public Resolution As Byte
        '0:未定义·1:C,2:VBR,3:CBR
        Public Bitrate As Byte
        '0:未定义·1:Full,2:Half,3:Quarter,4:1/5,5:1/6,6:1/8,7:1/10,8:1/12,9:1/16,10:1/30
        Public FrameRateMode As Byte
        'Framerate 录像帧数值 Ex: 1,5,10,15,25,30
        Public FrameRateNum As Byte

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=38)> _
        Public Reserved() As Byte '保留字节
    End Structure

    ''' <summary>
    ''' Result record: a four-byte port text, then fields laid out like a 6006 record and continuing
    ''' with the 6005 extras, so either payload can be marshalled into it after the port prefix.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)> _
    Public Structure NET_SEARCHSERVER_V2

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=4)> _
        Public szPort() As Byte

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=24)> _
        Public szHostName() As Byte

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> _
        Public szProductID() As Byte

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=16)> _
        Public szWanIp() As Byte

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=16)> _
        Public szLanIp() As Byte

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=16)> _
        Public szMultiCastIp() As Byte

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=32)> _
        Public szMac() As Byte

        'Version 1
        Public szVideoType As Byte
        Public szSearchVersion As Byte
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=2)> _
        Public szReserved() As Byte

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=32)> _
        Public szVersion() As Byte

        Public wHPort As UInt16
        Public wSPortC2S As UInt16
        Public wSPortS2C As UInt16
        Public wRPort As UInt16
        Public wCPort As UInt16
        Public wVPort As UInt16
        Public wMPort As UInt16
        Public wReserved As UInt16

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=16)> _
        Public szModelName() As Byte

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=24)> _
        Public szSerialNumber() As Byte

        'System:系统类型，1=Windows,2=Linux
        Public szSystem As Byte
        'Type:设备类型，0=未定义，1=Server,2=slave
        Public szType As Byte
        'Channel：通道数，0=未定义
        Public szChannel As Byte
        '通道分割数，0=未定义,1=四分割,2=九分割,3=十六分割,4=二十五分割,5=三十六分割
        Public szMultiplexing As Byte
        '音频传输方式 0:未定义, 1:edge,2:ie
        Public szAudioWay As Byte
        '音频方式 0:未定义·1:g711a,2:g711u,3:aacv1,4:aacv2,5:adpcm
        Public szAudioType As Byte
        '侦测方式0:未定义,1:AV侦测,2:pixel侦测
        Public szMotionType As Byte
        '0:未定义·1:RTSP/UDP,2:RTSPUDP/TCP,3:RTSP/HTTP,4:MMS,5:RTMP,6:ONVIF,7:bypass,8:obs
        Public szProtocolType As Byte
        '0:未定义·1:UDP,2:TCP,3:HTTP
        Public szProtocolMethod As Byte
        '0:未定义·1:PAL,2:NTSC
        Public szAnalogVideo As Byte
        '0:未定义·1:HD,2:D1,3:Half D1,4:CIF,5:Q1CIF
        Public szResolution As Byte
        '0:未定义·1:C,2:VBR,3:CBR
        Public szBitrate As Byte
        '0:未定义·1:Full,2:Half,3:Quarter,4:1/5,5:1/6,6:1/8,7:1/10,8:1/12,9:1/16,10:1/30
        Public szFrameRateMode As Byte
        'Framerate 录像帧数值 Ex: 1,5,10,15,25,30
        Public szFrameRateNum As Byte
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=38)> _
        Public szNoUsed() As Byte '保留字节

    End Structure
    ''' <summary>
    ''' Payload layout of a port 6006 reply. Its marshalled size checks 6006 lengths, and the layout
    ''' also forms the first part of the 6005 payload.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Auto)> _
    Public Structure NET_SEARCHSERVER_6006
        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=24)> _
        Public szHostName() As Byte

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=8)> _
        Public szProductID() As Byte

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=16)> _
        Public szWanIp() As Byte

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=16)> _
        Public szLanIp() As Byte

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=16)> _
        Public szMultiCastIp() As Byte

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=32)> _
        Public szMa() As Byte

        Public c_Type As Byte '0=ACross, 1=At40, 2=Dvr/Nvr, 3=Standalone, 4=Switch
        Public dummy1 As Byte 'type [0,4]
        Public dummy2 As Byte
        Public dummy3 As Byte

        <MarshalAsAttribute(UnmanagedType.ByValArray, SizeConst:=32)> _
        Public Version() As Byte

        Public wHPort As UInt16
        Public wSPortC2S As UInt16
        Public wSPortS2C As UInt16
        Public wRPort As UInt16
        Public wCPort As UInt16
        Public wVPort As UInt16
        Public wMPort As UInt16
        Public dummy4 As UInt16 'wMPort type    :16; 
    End Structure

    ''' <summary>
    ''' Nothing is released here; the method only records that disposal happened, and the
    ''' connections are closed by netSearchServer_V2 itself.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub
#Region " IDisposable Support "
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
