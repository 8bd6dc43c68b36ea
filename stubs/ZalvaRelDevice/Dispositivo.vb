' Stand-in for a ZalvaRel IP camera as the finder (ZalvaRel ServerSearchV2) sees it on the network.
' It waits for the search request (ASCII "80503736" and a NUL) on UDP port 6005 of its address and
' answers each one with its description: a 268-byte datagram for port 6005 and a 176-byte one for port
' 6006, each the tag "ZALVAREL", the record's length (4 bytes, little-endian) and the record (256 bytes;
' the first 164 of them for 6006). The finder binds both ports on every address of this machine, so the
' answers go to the broadcast address of the device's network, where this stand-in does not listen.
' Arguments: [address, default 127.0.0.1] [broadcast address, default 127.255.255.255] [PRODUCT_ID, default acm4200]
Module Dispositivo
    Sub Main(ByVal args() As String)
        Dim indirizzo As String = If(args.Length > 0, args(0), "127.0.0.1")
        Dim broadcast As String = If(args.Length > 1, args(1), "127.255.255.255")
        Dim prodotto As String = If(args.Length > 2, args(2), "acm4200")

        ' The record, at the offsets of ServerSearchV2.NET_SEARCHSERVER_6005.
        Dim record(255) As Byte
        Scrivi(record, 0, "ZalvaRel-" & prodotto)   ' HostName
        Scrivi(record, 24, prodotto)                 ' ProductID (WanIp at 32 stays empty)
        Scrivi(record, 48, indirizzo)                ' LanIp
        Scrivi(record, 80, "00:0F:7C:00:42:00")      ' Mac
        Scrivi(record, 116, "A1D-500-V5.00.01")      ' Version
        Dim porte() As UShort = {80, 6005, 6006, 6001, 6002, 6003, 5000} ' HTTP, search C2S/S2C, register, control, streaming, multicast
        For p As Integer = 0 To porte.Length - 1
            BitConverter.GetBytes(porte(p)).CopyTo(record, 148 + p * 2)
        Next
        Scrivi(record, 164, prodotto.ToUpper)        ' ModelName
        Scrivi(record, 180, "ZR000042")              ' SerialNumber
        record(204) = 2 : record(205) = 1 : record(206) = 1 ' System Linux, Type server, 1 channel

        Using udp As New UdpClient(New IPEndPoint(IPAddress.Parse(indirizzo), 6005))
            udp.EnableBroadcast = True
            Console.WriteLine("Telecamera {0} in attesa della ricerca su {1}:6005", prodotto, indirizzo)
            Do
                Dim mittente As IPEndPoint = Nothing
                Dim richiesta() As Byte = udp.Receive(mittente)
                If Encoding.ASCII.GetString(richiesta) = "80503736" & Chr(0) Then
                    udp.Send(Risposta(record, 256), 268, New IPEndPoint(IPAddress.Parse(broadcast), 6005))
                    udp.Send(Risposta(record, 164), 176, New IPEndPoint(IPAddress.Parse(broadcast), 6006))
                    Console.WriteLine("Ricerca da {0}: risposto", mittente)
                End If
            Loop
        End Using
    End Sub

    Private Sub Scrivi(ByVal record() As Byte, ByVal posizione As Integer, ByVal testo As String)
        Encoding.ASCII.GetBytes(testo).CopyTo(record, posizione)
    End Sub

    Private Function Risposta(ByVal record() As Byte, ByVal lunghezza As Integer) As Byte()
        Dim pacchetto(11 + lunghezza) As Byte
        Encoding.ASCII.GetBytes("ZALVAREL").CopyTo(pacchetto, 0)
        BitConverter.GetBytes(lunghezza).CopyTo(pacchetto, 8)
        Array.Copy(record, 0, pacchetto, 12, lunghezza)
        Return pacchetto
    End Function
End Module
