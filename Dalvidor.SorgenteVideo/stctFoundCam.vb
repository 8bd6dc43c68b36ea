''' <summary>
''' Fixed binary layout for a found camera. With sequential layout each ByValArray field takes
''' exactly its SizeConst bytes inline, so the record is 260 bytes: the leading arrays fill 0-151,
''' the eight UInt16 ports 152-167, szModelName 168, szSerialNumber 184, the fourteen single-byte
''' settings 208-221 and szNoUsed 222-259.
''' </summary>
Public Class stctFoundCam

    ' Note: Field declarations must be padded so that 
    ' the field ends at a multiple-of-four byte offset 
    ' from the start of the structure (or the beginning 
    ' of the field declaration for nested structures). 

    <Runtime.InteropServices.StructLayout( _
        Runtime.InteropServices.LayoutKind.Sequential, _
        CharSet:=Runtime.InteropServices.CharSet.Auto)> _
    Structure ZalvaRel_NET_SEARCHSERVER_V2
        ' Length = 4
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
        Dim szPort As Byte()
        ' Length = 24
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=24)> _
        Dim szHostName As Byte()
        ' Length = 8
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
        Dim szProductID As Byte()
        ' Length = 16
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> _
        Dim szWanIp As Byte()
        ' Length = 16
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> _
        Dim szLanIp As Byte()
        ' Length = 16
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> _
        Dim szMultiCastIp As Byte()
        ' Length = 32
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=32)> _
        Dim szMac As Byte()
        ' Length = 1
        Dim szVideoType As Byte
        ' Length = 1
        Dim szSearchVersion As Byte
        ' Length = 2
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
        Dim szReserved As Byte()
        ' Length = 32
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=32)> _
        Dim szVersion As Byte()
        ' Length = 2
        Dim wHPort As UInt16
        ' Length = 2
        Dim wSPortC2S As UInt16
        ' Length = 2
        Dim wSPortS2C As UInt16
        ' Length = 2
        Dim wRPort As UInt16
        ' Length = 2
        Dim wCPort As UInt16
        ' Length = 2
        Dim wVPort As UInt16
        ' Length = 2
        Dim wMPort As UInt16
        ' Length = 2
        Dim wReserved As UInt16
        ' Length = 16
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)> _
        Dim szModelName As Byte()
        ' Length = 24
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=24)> _
        Dim szSerialNumber As Byte()
        ' Length = 1
        Dim szSystem As Byte
        ' Length = 1
        Dim szType As Byte
        ' Length = 1
        Dim szChannel As Byte
        ' Length = 1
        Dim szMultiplexing As Byte
        ' Length = 1
        Dim szAudioWay As Byte
        ' Length = 1
        Dim szAudioType As Byte
        ' Length = 1
        Dim szMotionType As Byte
        ' Length = 1
        Dim szProtocolType As Byte
        ' Length = 1
        Dim szProtocolMethod As Byte
        ' Length = 1
        Dim szAnalogVideo As Byte
        ' Length = 1
        Dim szResolution As Byte
        ' Length = 1
        Dim szBitrate As Byte
        ' Length = 1
        Dim szFrameRateMode As Byte
        ' Length = 1
        Dim szFrameRateNum As Byte
        ' Length = 38
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=38)> _
        Dim szNoUsed As Byte()
    End Structure 'ZalvaRel_NET_SEARCHSERVER_V2 

End Class
