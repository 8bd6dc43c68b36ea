' Defines the contracts a video plug-in must meet and discovers plug-ins at run time.
' IVideoProvider is the factory a plug-in assembly exports: it builds live sources (ICameraIP from
' Params) and playback sources (IPlayback from ParamsPB), plus their settings and PTZ panels.
' VideoProviderCollection.Load scans a folder of DLLs and creates every type that implements
' IVideoProvider. It wraps each one in a VideoProvider and sorts the list by provider Name.
' Callers then look providers up by the implementing type's full name.
Imports System.Data
Imports System.Drawing
Imports System.Windows.Forms
Imports System.IO
Imports System.Reflection
Imports Dalvidor.DB.TypeCheck

#Region " Interfaces "
Public Enum enRichiestaVd
    unico = 0
    liveMpeg = 1
    liveJpeg = 2

    rec = 3
    playback = 4
    Analogica = 5
End Enum

''' <summary>
''' Each nonzero member is a distinct power of two, so states combine with Or, e.g. play Or rec = 5;
''' disconnesso is 0, so it cannot be tested with And, only by comparing the whole value to zero.
''' </summary>
<Flags()> _
Public Enum enCamState
    disconnesso = 0
    play = 1
    playS = 2
    rec = 4
    disconnessoS = 8
    recS = 16
    camADD = 32
    camDelete = 64
    camChange = 128
    perso = 256
End Enum

''' <summary>
''' Values 1, 2 and 4 may be combined; disconnesso = 0 means no bit is set.
''' </summary>
<Flags()> _
Public Enum enPlayState
    disconnesso = 0
    [stop] = 1
    play = 2
    pause = 4
End Enum

Public Interface ICameraIP
    Inherits IDisposable

    Event OnError(ByVal sender As Object, ByVal e As CamErrorEventArgs)
    Event OnLog(ByVal sender As Object, ByVal e As CamLogEventArgs)
    Event OnImgCallback(ByVal sender As Object, ByVal e As ImgCallbackEventArgs)
    Event OnChangeState(ByVal sender As Object, ByVal e As CamCambiaStatoEventArgs)

#Region "Main"
    Sub Avvia()
    Sub Riavvia()
    Function LeggiImmagine() As Bitmap
    Function LeggiImmagine(ByVal size As Size) As Bitmap
    Function getFrame(ByRef i As Integer, ByRef serie As Guid) As SVGlobali.VideoFrame
    Function DrawFrame(ByVal g As IntPtr, ByVal dimens As System.Drawing.Size) As Boolean
    Function GetPnlSett() As Control
    Function GetPnlPTZ() As Control

    Function AvviaRec() As Boolean
    Function StopRec()

    Function AvviaLive() As Boolean
    Function StopLive() As Boolean

    Sub ShowPropWindow()
#End Region

#Region "Properties"
    Property camState() As CamStateStruct
    ReadOnly Property CameraName() As String
    ReadOnly Property CameraID() As Integer
    Property CameraRow() As DataRow
    Property TextEnable() As Boolean
    Property Altro() As Object
    ReadOnly Property Index() As Integer
    Property RECORDING_ID() As Guid
    Property ShowOrigSize() As Boolean
    ReadOnly Property Width() As Integer
    ReadOnly Property Height() As Integer
    ReadOnly Property CodecID() As Integer

    ReadOnly Property MAC_IP() As String
#End Region

#Region "Extra"
    ''' <summary>
    ''' La sorgente è inserita in un ciclo di visualizzazione.
    ''' NOTA: L'intero deve essere impostato dalla routine di gestione del ciclo.
    ''' </summary>
    Property inCiclico() As Boolean

    ReadOnly Property Caratteristiche() As CaratteristicheStruct
#End Region

#Region "Eventi Sollevati"
    Sub Comando(ByVal cmd)

#End Region

End Interface

Public Interface IPlayback
    Inherits IDisposable

    Event OnError(ByVal sender As Object, ByVal e As CamErrorEventArgs)
    Event OnLog(ByVal sender As Object, ByVal e As CamLogEventArgs)
    Event OnUpgradeTimes(ByVal sender As Object, ByVal e As EventArgs)
    Event OnFilePlayComplete(ByVal sender As Object)
    Event OnCurrentPos(ByVal sender As Object, ByVal e As CamPlayEventArgs)

    Sub Init()
    Function LeggiImmagine(ByVal size As Size) As Bitmap
    Function getFrame(ByRef i As Integer, ByRef serie As Guid) As SVGlobali.VideoFrame

    Function Play(ByVal fpath As String, ByVal recid As Guid, Optional ByVal testo As String = Nothing) As Boolean
    Function [Stop]()
    Function Pause() As Boolean

    Function StepAvanti() As Boolean
    Function StepIndietro() As Boolean

    Function SetPlayRate(ByVal x As Double) As Boolean

    ReadOnly Property fileRec() As String
    ReadOnly Property PlayState() As PlayStateStruct

    Property Testo() As String
    Property TextEnable() As Boolean
    Property CurrentPosition() As Long
    Property CurrentTime() As Date
    Property DisableIsComplete() As Boolean
    ReadOnly Property PlayRate() As Double
    Property BeginTime() As Date
    ' Il tempo assoluto finale (di riferimento, senza considerare il tempo effeftivamente usato dalla registrazione).
    Property RealEndTime() As Date
    ReadOnly Property EndTime() As Date
    Property EventsRows() As EventiRecs
    Property Altro() As Object
    Property ShowOrigSize() As Boolean
    ReadOnly Property CodecID() As Integer
End Interface

Public Interface IVideoProvider
    ReadOnly Property Name() As String
    ReadOnly Property Description() As String
    Function CreateVideoSource(ByVal pms As Params) As ICameraIP
    Function CreateVideoSource(ByVal pms As ParamsPB) As IPlayback
    Function GetPnlSett(ByVal dati As Hashtable, ByVal rw As DataRow) As Control
    Function GetPnlPTZ(ByVal dati As Hashtable, ByVal rw As DataRow) As Control
    Function FoundCameras() As ArrayList
End Interface
#End Region

#Region "VideoProvider"
''' <summary>
''' Wraps one plug-in instance and forwards to it, so exceptions from the plug-in reach the caller
''' everywhere except GetPnlSett.
''' </summary>
Public Class VideoProvider
    Implements IComparable

    Private sourceDesc As IVideoProvider = Nothing

    Public ReadOnly Property Name() As String
        Get
            Return sourceDesc.Name
        End Get
    End Property
    Public ReadOnly Property Description() As String
        Get
            Return sourceDesc.Description
        End Get
    End Property
    ''' <summary>
    ''' Full type name of the plug-in class, e.g. Namespace.Class; GetProviderByName matches this
    ''' value, not Name.
    ''' </summary>
    Public ReadOnly Property ProviderName() As String
        Get
            Return sourceDesc.GetType.ToString
        End Get
    End Property

    Public Sub New(ByVal sourceDesc As IVideoProvider)
        Me.sourceDesc = sourceDesc
    End Sub

    ''' <summary>
    ''' Orders providers by display Name using culture-sensitive String.CompareTo, and Nothing sorts
    ''' before any provider. An argument that is not a VideoProvider makes CType throw
    ''' InvalidCastException. ArrayList.Sort in Load relies on this.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        If (obj Is Nothing) Then
            Return 1
        End If
        Dim otherProvider As VideoProvider = CType(obj, VideoProvider)
        Return (Name.CompareTo(otherProvider.Name))
    End Function

    ''' <summary>
    ''' Overload resolution on the parameter type picks live (Params gives ICameraIP) or playback
    ''' (ParamsPB gives IPlayback).
    ''' </summary>
    Public Function CreateVideoSource(ByVal pms As Params) As ICameraIP
        Return sourceDesc.CreateVideoSource(pms)
    End Function

    Public Function CreateVideoSource(ByVal pms As ParamsPB) As IPlayback
        Return sourceDesc.CreateVideoSource(pms)
    End Function

    ''' <summary>
    ''' Never returns Nothing: if the plug-in throws or returns Nothing, an empty Panel is returned
    ''' so callers can host it without checks.
    ''' </summary>
    Public Function GetPnlSett(ByVal dati As Hashtable, ByVal rw As DataRow) As Control
        Try
            Dim pnl As Control = sourceDesc.GetPnlSett(dati, rw)
            If Not pnl Is Nothing Then Return pnl
        Catch ex As Exception

        End Try

        Return New Panel
    End Function

    ''' <summary>
    ''' Unlike GetPnlSett, the plug-in's result or exception passes through unchanged, so Nothing is
    ''' possible.
    ''' </summary>
    Public Function GetPnlPTZ(ByVal dati As Hashtable, ByVal rw As DataRow) As Control
        Return sourceDesc.GetPnlPTZ(dati, rw)
    End Function

    Public Function FoundCameras()
        Return sourceDesc.FoundCameras
    End Function

End Class

Public Class VideoProviderCollection
    Inherits CollectionBase

#Region "Main"
    Default Public ReadOnly Property Item(ByVal index As Integer) As VideoProvider
        Get
            Return CType(InnerList(index), VideoProvider)
        End Get
    End Property

    ''' <summary>
    ''' Linear, case-sensitive match on ProviderName; returns Nothing when no provider matches.
    ''' </summary>
    Public Function GetProviderByName(ByVal name As String) As VideoProvider
        For Each p As VideoProvider In InnerList
            If p.ProviderName = name Then Return p
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Only DLLs directly inside the folder are scanned, and a missing folder makes GetFiles throw
    ''' out of Load. Duplicates are not checked, so loading the same folder twice adds each provider
    ''' again. The final Sort orders the whole list by Name.
    ''' </summary>
    Public Sub Load(ByVal path__1 As String)
        Dim dirInfo As New DirectoryInfo(path__1)
        Dim filesDLLInfo As FileInfo() = dirInfo.GetFiles("*.dll")
        Dim fInfo As FileInfo
        For Each fInfo In filesDLLInfo
            LoadAssembly(Path.Combine(path__1, fInfo.Name))
        Next
        Me.InnerList.Sort()
    End Sub

    ''' <summary>
    ''' Failures for one assembly, such as a non-.NET DLL, are swallowed so the folder scan
    ''' continues; providers already added from that assembly stay in the list.
    ''' </summary>
    Private Sub LoadAssembly(ByVal fname As String)
        Dim exportsInterfaceType As Type = GetType(IVideoProvider)
        Dim asm As Assembly = Nothing
        Try
            asm = Assembly.LoadFrom(fname)
            Dim types() As Type
            ' GetTypes throws when some types cannot be loaded. The fallback then tries one
            ' conventional name built from the simple assembly name, e.g. assembly Foo gives
            ' Foo.FooProvider. GetType returns Nothing if that type is absent, and the loop skips
            ' it.
            Try
                types = asm.GetTypes
            Catch ex As Exception
                ReDim types(0)
                types(0) = asm.GetType(asm.FullName.Split(CChar(","))(0) & "." & asm.FullName.Split(CChar(","))(0) & "Provider")
            End Try
            Dim tipo As Type
            For Each tipo In types
                If (tipo Is Nothing) Then Continue For
                ' GetInterfaces includes interfaces inherited from base types, so subclasses of a
                ' provider qualify too.
                Dim ifaces() As Type = tipo.GetInterfaces
                If (Array.IndexOf(ifaces, exportsInterfaceType) <> -1) Then
                    Dim provider As IVideoProvider = Nothing
                    Try
                        ' Needs a public parameterless constructor; types that fail to construct
                        ' (abstract, no such constructor, throwing constructor) are skipped
                        ' silently.
                        provider = CType(Activator.CreateInstance(tipo), IVideoProvider)
                        InnerList.Add(New VideoProvider(provider))
                    Catch ex As Exception

                    End Try
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

#End Region

End Class
#End Region
