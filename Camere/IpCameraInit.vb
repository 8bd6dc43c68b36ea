' Builds and keeps a shared, keyed set of camera video sources from the camera configuration
' dataset that CamereManager reads. The constructor stores the access mode and calls Configura,
' which runs Avvia: Avvia reads the dataset and starts a background thread running GetCamereIP, or
' starts a one-shot ten-second timer that calls Avvia again if the read fails. GetCamereIP loads
' the provider plug-ins once. In mode -1 it also registers any missing analog channels and rereads
' the data. It then passes each row to GetCameraIP, which picks a source by PRODUCT_ID prefix and
' access mode and stores it in IPCamere under CAMERA_ID. CamereManager change notifications go
' through CamChangeLoc to remove, update or add single cameras, and DisposeS tears down the shared
' collections. IPCamere, IPCamereAnalog, Accesso and the providers are Shared, so every instance
' reads and changes the same state.
Imports Dalvidor.DB
Imports Dalvidor.DB.Globali
Imports Dalvidor.DB.Lingua
Imports Dalvidor.DB.TypeCheck
Imports System.Threading
Imports Dalvidor.SorgenteVideo
Imports System.Timers
Imports System.Windows.Forms
<Serializable()> _
Public Class IpCameraInit
    Implements IDisposable
    ''' <summary>
    ''' Public entry of the dispose pattern; the cleanup itself is in Dispose(disposing), which the
    ''' disposedValue flag lets run once.
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Non modificare questo codice.  Inserire il codice di ripulitura in Dispose(disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#Region "private var"
    ''' <summary>
    ''' Starts True and is set False by GetCamereIP just before it raises CameraListNew; being
    ''' Shared, it reflects the last scan of any instance.
    ''' </summary>
    Public Shared bInInitCam As Boolean = True
    ''' <summary>
    ''' Shared access mode, set by every constructor call. Math.Abs of it picks the branch in
    ''' GetCameraIP: -1 and 1 both give 1 and use the local providers, 2 creates nothing, and any
    ''' other value creates RecordiaHTTP sources. Only -1 runs the analog registration, creates the
    ''' disk-space checker, logs the camera count and lets UpdateCameraIP update existing sources.
    ''' </summary>
    Public Shared Accesso As Integer = -1
    ''' <summary>
    ''' Camera configuration data. Avvia replaces it, the second pass of GetCamereIP replaces it,
    ''' and GetIPCamereRows loads it lazily when it or its CAMERA_CONFIGURATION table is missing.
    ''' </summary>
    Private _ds As DataSet
    Public ReadOnly Property GetIPCamereDataset() As DataSet
        Get

            Return _ds
        End Get
    End Property

    ''' <summary>
    ''' Set by Configura and passed to vpc.Load only when vpc is first created, so a later path has
    ''' no effect on providers already loaded.
    ''' </summary>
    Private Shared binPath As String = Nothing

    ''' <summary>
    ''' True until the first GetCamereIP run completes. While it is True, an empty camera list does
    ''' not raise CameraListNew and always starts the reconnect timer. Once a run has completed, an
    ''' empty list whose table has at least two columns raises the event instead of retrying, so an
    ''' empty configuration is retried only once.
    ''' </summary>
    Private ritentaAvvio As Boolean = True
#End Region
#Region "API Public properties"
    ''' <summary>
    ''' Active sources keyed by CAMERA_ID. GetCameraIP and DisposeS test a lookup of an absent key
    ''' against Nothing to decide whether a camera is loaded.
    ''' </summary>
    Public Shared IPCamere As New SortedListEx
    ''' <summary>
    ''' Cache of analog sources that survives DisposeS(id). A removed analog camera is only sent
    ''' StopCamera and stays here, and GetCameraIP later restarts it with StartCamera instead of
    ''' creating a new source.
    ''' </summary>
    Private Shared IPCamereAnalog As New SortedListEx
    Public ReadOnly Property GetIPCamereRows() As DataRowCollection
        Get
            ' Reloads from the database whenever the dataset or its table is missing, so reading
            ' this property can hit the database.
            If _ds Is Nothing OrElse _ds.Tables("CAMERA_CONFIGURATION") Is Nothing Then
                _ds = CamereManager.GetIPCamereFromNVRdb()
            End If


            If _ds IsNot Nothing AndAlso _ds.Tables("CAMERA_CONFIGURATION") IsNot Nothing Then
                Return _ds.Tables("CAMERA_CONFIGURATION").Rows
            End If
            ' Nothing means the configuration table is still unavailable after the reload attempt.
            Return Nothing

        End Get

    End Property

#End Region
#Region "Variabili shared - vsd"
    ''' <summary>
    ''' Created and loaded once by the first GetCamereIP call; every later scan reuses it.
    ''' </summary>
    Public Shared vpc As VideoProviderCollection = Nothing
    ''' <summary>
    ''' Created only in mode -1 and only once. Its OnDelete handler removes the database record of a
    ''' deleted recording file.
    ''' </summary>
    Public Shared WithEvents vsd As VerificaSpazioDisco = Nothing
#End Region
#Region "API Event - CameraListNew, CameraNew, CamChange"
    ''' <summary>
    ''' Raised by GetCamereIP with the rows it scanned, which can be Nothing or empty after the
    ''' first retry.
    ''' </summary>
    Public Event CameraListNew(ByVal GetIPCamereRows As DataRowCollection)
    ''' <summary>
    ''' Carries IPCamere.Count - 1, read right after a new source was added.
    ''' </summary>
    Public Event CameraNew(ByVal i As Integer)
    ''' <summary>
    ''' Forwards a CamereManager change after CamChangeLoc has applied it locally.
    ''' </summary>
    Public Event CamChange(ByVal e As Hashtable)
#End Region
#Region "API Private Shared Methods - GetCamereIP, GetCameraIP, t_ReconnectDB_Elapsed,"
    ''' <summary>
    ''' Runs on the background thread started by Avvia and depends on _ds having been read first. It
    ''' refills IPCamere from the rows, and in mode -1 it first inserts database rows for analog
    ''' channels that have no configuration yet.
    ''' </summary>
    Public Sub GetCamereIP()
        Dim grigliacrow As DataRowCollection
        Try
            ' Starts from an empty collection so every row goes through GetCameraIP again.
            IPCamere.Clear()

            If vpc Is Nothing Then
                vpc = New VideoProviderCollection
                vpc.Load(binPath)
            End If
            ' Each provider is looked up only while its shared slot is Nothing, so a provider
            ' found once is kept across rescans; a name that vpc does not resolve leaves the slot
            ' Nothing and cameras of that type are skipped.
            If SVGlobali.vp Is Nothing Then SVGlobali.vp = vpc.GetProviderByName("ZalvaRel.ZalvaRelProvider")
            If SVGlobali.va Is Nothing Then SVGlobali.va = vpc.GetProviderByName("AnalogCam.AnalogCamProvider")
            If SVGlobali.vm Is Nothing Then SVGlobali.vm = vpc.GetProviderByName("MJpegCam.MJpegProvider")
            If SVGlobali.vr Is Nothing Then SVGlobali.vr = vpc.GetProviderByName("RtspVideo.RtspVideoProvider")
            If SVGlobali.vs Is Nothing Then SVGlobali.vs = vpc.GetProviderByName("Sony.SonyProvider")
            If SVGlobali.vd Is Nothing Then SVGlobali.vd = vpc.GetProviderByName("Demo.DemoProvider")
            If SVGlobali.vq Is Nothing Then SVGlobali.vq = vpc.GetProviderByName("Dorrira.DorriraProvider")
            'ottieni id analogiche
            If Accesso = -1 Then


                Dim ListaAnaloga As ArrayList = Nothing
                ' Each found analog device gets Crossbar * 4 channel slots, with at least one. A
                ' crossbar of 2 gives analogCam 0 to 7, or eight slots; a crossbar of 0 gives
                ' Math.Max(-1, 0) = 0, or one slot.
                Dim Crossbar As Integer = CStrI(Imposta.Item("crossbar"))

                ' An exception from FoundCameras is ignored and leaves ListaAnaloga Nothing, so
                ' ListCount stays 0 and the whole analog pass is skipped.
                Try
                    If SVGlobali.va IsNot Nothing Then
                        ListaAnaloga = SVGlobali.va.FoundCameras
                    End If
                Catch ex As Exception

                End Try
                Try


                    Dim ListCount As Integer = 0
                    Dim numCams As Integer
                    Dim analogCam As Integer
                    Dim Analogiche As Integer = 0
                    If ListaAnaloga IsNot Nothing AndAlso ListaAnaloga.Count > 0 Then ListCount = ListaAnaloga.Count

                    ''primo giro
                    If _ds IsNot Nothing AndAlso _ds.Tables("CAMERA_CONFIGURATION") IsNot Nothing AndAlso ListCount > 0 Then

                        ' Counts rows already configured as analog, with a case-insensitive
                        ' "analog" prefix on PRODUCT_ID.
                        For Each row As DataRow In _ds.Tables("CAMERA_CONFIGURATION").Rows

                            If (CNullS(row("PRODUCT_ID")).ToLower.StartsWith("analog")) Then
                                Analogiche += 1
                            End If
                        Next


                        ' The existing count is used up slot by slot in device-then-channel order,
                        ' and only slots past it get a new row. With one device, crossbar 1 and
                        ' two analog rows, Analogiche goes 1, 0, -1, -2, so the slots with
                        ' analogCam 2 and 3 are inserted, numbered 1 + 2 * 10 = 21 and 1 + 3 * 10
                        ' = 31.
                        For numCams = 1 To ListCount
                            For analogCam = 0 To Math.Max((Crossbar * 4) - 1, 0)
                                Analogiche -= 1

                                If Analogiche < 0 Then
                                    Dim row2 As Hashtable = New Hashtable
                                    Dim Nome As String
                                    ' The device's HostName is used only when both HostName and
                                    ' Version are non-empty; otherwise the slot is named
                                    ' "Analogica" plus its number.
                                    If ListaAnaloga IsNot Nothing AndAlso ListaAnaloga.Count > numCams - 1 AndAlso Not String.IsNullOrEmpty(CStr(CType(ListaAnaloga.Item(numCams - 1), Hashtable).Item("HostName"))) AndAlso Not String.IsNullOrEmpty(CStr(CType(ListaAnaloga.Item(numCams - 1), Hashtable).Item("Version"))) Then
                                        Nome = CNullS(CType(ListaAnaloga.Item(numCams - 1), Hashtable).Item("HostName"))
                                        ' Keeps at most 13 characters of the host name before
                                        ' appending the slot number, so a 20-character host name
                                        ' becomes its first 13 characters followed by "21".
                                        If Nome.Length > 13 Then
                                            Nome = Nome.Substring(0, 13) & (numCams + (analogCam * 10)).ToString
                                        Else
                                            Nome = Nome & (numCams + (analogCam * 10)).ToString
                                        End If
                                        row2.Add("CAMERA_NAME", Nome)

                                        Nome = CNullS(CType(ListaAnaloga.Item(numCams - 1), Hashtable).Item("Version"))


                                        ' The device Version text is stored in the MAC field,
                                        ' capped at 300 characters.
                                        If Nome.Length > 300 Then
                                            Nome = Nome.Substring(0, 300)
                                        End If
                                        row2.Add("MAC", Nome)
                                    Else
                                        row2.Add("CAMERA_NAME", "Analogica " & (numCams + (analogCam * 10)).ToString)

                                    End If
                                    row2.Add("CAMERA_MODEL", "Analog")
                                    row2.Add("SERVER_IP", String.Empty)
                                    row2.Add("HTTP_PORT", 80)
                                    row2.Add("CHANNEL_NO", 0)
                                    row2.Add("USERNAME", String.Empty)
                                    row2.Add("PASSWORD", String.Empty)
                                    row2.Add("CONTROL_PORT", 0)
                                    row2.Add("STREAMING_PORT", 0)
                                    row2.Add("PRODUCT_ID", "Analog")
                                    row2.Add("RTSP_PORT", 0)
                                    ' TipoConnessione 1 is non-negative, so GetCameraIP keeps this
                                    ' camera in IPCamere once it is read back.
                                    row2.Add("TipoConnessione", 1)
                                    CamereManager.InsertIPCameraOnly(row2)


                                End If
                            Next
                        Next

                        ''secondo giro 

                        Dim dsTMP As DataSet
                        Try
                            ' One retry after 1 second. A second failure is logged by the
                            ' enclosing Catch, and _ds keeps the earlier data.
                            dsTMP = CamereManager.GetIPCamereFromNVRdb()
                        Catch ex As Exception
                            Thread.Sleep(1000)
                            Application.DoEvents()
                            dsTMP = CamereManager.GetIPCamereFromNVRdb()
                        End Try


                        ' The freshly read data replaces _ds only when its first table has at
                        ' least one row, so an empty or failed reread keeps the rows counted
                        ' above.
                        If dsTMP IsNot Nothing AndAlso dsTMP.Tables.Count > 0 AndAlso dsTMP.Tables(0).Rows.Count > 0 Then
                            _ds = dsTMP

                        End If
                    End If


                Catch ex As Exception
                    ' An error in the analog pass is logged, and the scan still goes on to build
                    ' sources from the current rows.
                    ShowInLog("IpCameraInit:GetCamereIP: " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "Camere Service")
                Finally

                End Try

            End If 'check accesso
            ' The disk-space checker is built from the RecDirectory and MinSpaceByte settings.
            If Accesso = -1 AndAlso vsd Is Nothing Then
                vsd = New VerificaSpazioDisco(CStr(Imposta.Item("RecDirectory")), CLng(Imposta.Item("MinSpaceByte")))
            End If
            ' This property reloads _ds if it is missing, so rows can still come back here even
            ' after the analog pass was skipped.
            grigliacrow = GetIPCamereRows
            If grigliacrow IsNot Nothing AndAlso grigliacrow.Count > 0 Then
                ' Rows were found, so the startup retry is no longer needed and CameraListNew will
                ' be raised below.
                ritentaAvvio = False
                ' GetCameraIP skips rows whose CAMERA_ID is negative or already in IPCamere.
                For idx As Integer = 0 To grigliacrow.Count - 1
                    GetCameraIP(grigliacrow(idx))
                Next
                If Accesso = -1 Then ShowInLog("Sistema", "N° telecamere presenti nel sistema: " & CStr(grigliacrow.Count), "Sistema", "Camere Service", False)
            Else


                ' Retries when the data or its table is missing, or during the first run, or when
                ' the table has fewer than two columns. After the first run, an empty table with
                ' two or more columns is accepted as an empty configuration.
                If _ds Is Nothing OrElse
                _ds.Tables.Count = 0 OrElse
                _ds.Tables("CAMERA_CONFIGURATION") Is Nothing OrElse
                Not (_ds.Tables("CAMERA_CONFIGURATION").Columns.Count >= 2 AndAlso Not ritentaAvvio) Then
                    IPCamere.Clear()

                    ShowInLog("Sistema", "Nessuna telecamera presente nel sistema.", "Sistema", "Camere Service", False)
                    ' One-shot: its Elapsed handler calls Avvia, which rereads the data and starts
                    ' a new scan thread.
                    t_ReconnectDB.AutoReset = False
                    t_ReconnectDB.Start()
                End If
            End If
            If Not ritentaAvvio Then
                bInInitCam = False
                RaiseEvent CameraListNew(grigliacrow)
            End If

            ' Reached at the end of every run that does not throw, so only the first run treats an
            ' empty list as a reason to retry.
            ritentaAvvio = False
        Catch ex As Exception
            ShowInLog("HttpCameraListener:GetCamereIP: Si è verificato un errore nella ricerca delle telecamere", ex, "Sistema", "Camere Service")
        End Try
    End Sub
    ''' <summary>
    ''' Creates and registers the source for one configuration row and returns True only when a
    ''' source was stored in IPCamere. It returns False for a Nothing row, a negative or already
    ''' loaded CAMERA_ID, an unknown prefix, a missing provider, access mode 2, or a negative
    ''' TipoConnessione.
    ''' </summary>
    Private Function GetCameraIP(ByVal rw As DataRow) As Boolean

        Dim ret As Boolean = False
        If rw IsNot Nothing AndAlso rw("CAMERA_ID") >= 0 AndAlso IPCamere(rw("CAMERA_ID")) Is Nothing Then
            ' Number of sources before this one, passed to Params as the new source's index; three
            ' loaded cameras give 3.
            Dim idVd As Integer = IPCamere.Count
            If Math.Abs(Accesso) = 1 Then
                ' Product IDs are matched by lowercase prefix, so case does not matter. These four
                ' prefixes go to the provider looked up as ZalvaRel.ZalvaRelProvider.
                If CNullS(rw("PRODUCT_ID")).ToLower.StartsWith("acm") OrElse CNullS(rw("PRODUCT_ID")).ToLower.StartsWith("acd") OrElse CNullS(rw("PRODUCT_ID")).ToLower.StartsWith("tcm") OrElse CNullS(rw("PRODUCT_ID")).ToLower.StartsWith("tcd") Then
                    ' A provider slot left Nothing by GetCamereIP skips the row, and the method
                    ' returns False.
                    If SVGlobali.vp IsNot Nothing AndAlso CInt(rw("CAMERA_ID")) >= 0 Then
                        Dim ipcamsrc As ICameraIP = Nothing
                        ipcamsrc = SVGlobali.vp.CreateVideoSource(New Params(idVd, rw("CAMERA_ID").ToString, rw))

                        If ipcamsrc IsNot Nothing Then
                            IPCamere(rw("CAMERA_ID")) = ipcamsrc
                            ret = True

                            ' Only this branch and the RecordiaHTTP branch subscribe to
                            ' OnImgCallback.
                            AddHandler ipcamsrc.OnLog, AddressOf OnLog
                            AddHandler ipcamsrc.OnError, AddressOf OnError
                            AddHandler ipcamsrc.OnImgCallback, AddressOf OnImgCallback
                        End If


                    End If
                Else
                    If rw("PRODUCT_ID").ToString.ToLower.StartsWith("analog") Then
                        If SVGlobali.va IsNot Nothing AndAlso CInt(rw("CAMERA_ID")) >= 0 Then
                            Dim ipcamanalog As ICameraIP = Nothing
                            ' Reuses a cached analog source and restarts it with StartCamera,
                            ' which undoes the StopCamera sent by DisposeS(id).
                            If IPCamereAnalog.Contains(rw("CAMERA_ID")) Then
                                ipcamanalog = CType(IPCamereAnalog(rw("CAMERA_ID")), ICameraIP)
                                ipcamanalog.Comando("StartCamera")
                            Else
                                ' Analog sources get an empty string in place of the camera ID and
                                ' are requested as enRichiestaVd.Analogica.
                                ipcamanalog = SVGlobali.va.CreateVideoSource(New Params(idVd, String.Empty, rw, enRichiestaVd.Analogica))

                            End If
                            If ipcamanalog IsNot Nothing Then
                                ' With a negative TipoConnessione the source stays in the analog
                                ' cache but not in IPCamere, and the method returns False.
                                If CNullI(rw("TipoConnessione")) >= 0 Then
                                    IPCamere(rw("CAMERA_ID")) = ipcamanalog
                                    ret = True
                                Else
                                    ret = False

                                End If
                                ' Handlers are attached only when the source first enters the
                                ' cache, so restarting a cached source does not subscribe it
                                ' twice.
                                If Not IPCamereAnalog.Contains(rw("CAMERA_ID")) Then
                                    AddHandler ipcamanalog.OnLog, AddressOf OnLog
                                    AddHandler ipcamanalog.OnError, AddressOf OnError
                                    IPCamereAnalog(rw("CAMERA_ID")) = ipcamanalog
                                End If

                            End If


                        End If
                    ElseIf rw("PRODUCT_ID").ToString.ToLower.StartsWith("mjpeg") Then
                        If SVGlobali.vm IsNot Nothing AndAlso CInt(rw("CAMERA_ID")) >= 0 Then

                            Dim ipcamsrc As ICameraIP = Nothing
                            ' The mjpeg, demo and rtsp branches pass an empty string as the second
                            ' Params argument, while the "callalio" and "dorrira" branches pass
                            ' the camera ID.
                            ipcamsrc = SVGlobali.vm.CreateVideoSource(New Params(idVd, String.Empty, rw))

                            If ipcamsrc IsNot Nothing Then
                                IPCamere(rw("CAMERA_ID")) = ipcamsrc
                                ret = True
                                AddHandler ipcamsrc.OnLog, AddressOf OnLog
                                AddHandler ipcamsrc.OnError, AddressOf OnError
                            End If


                        End If
                    ElseIf CNullS(rw("PRODUCT_ID")).ToLower.StartsWith("callalio") Then
                        If SVGlobali.vs IsNot Nothing AndAlso CInt(rw("CAMERA_ID")) >= 0 Then

                            Dim ipcamsrc As ICameraIP = SVGlobali.vs.CreateVideoSource(New Params(idVd, rw("CAMERA_ID").ToString, rw))

                            If ipcamsrc IsNot Nothing Then
                                IPCamere(rw("CAMERA_ID")) = ipcamsrc
                                ret = True
                                AddHandler ipcamsrc.OnLog, AddressOf OnLog
                                AddHandler ipcamsrc.OnError, AddressOf OnError
                            End If


                        End If
                    ElseIf CNullS(rw("PRODUCT_ID")).ToLower.StartsWith("dorrira") Then
                        If SVGlobali.vq IsNot Nothing AndAlso CInt(rw("CAMERA_ID")) >= 0 Then
                            Dim ipcamsrc As ICameraIP = SVGlobali.vq.CreateVideoSource(New Params(idVd, rw("CAMERA_ID").ToString, rw))

                            If ipcamsrc IsNot Nothing Then
                                IPCamere(rw("CAMERA_ID")) = ipcamsrc
                                ret = True
                                AddHandler ipcamsrc.OnLog, AddressOf OnLog
                                AddHandler ipcamsrc.OnError, AddressOf OnError
                            End If


                        End If
                    ElseIf rw("PRODUCT_ID").ToString.ToLower.StartsWith("demo") Then
                        If SVGlobali.vd IsNot Nothing AndAlso CInt(rw("CAMERA_ID")) >= 0 Then
                            Dim ipcamsrc As ICameraIP = SVGlobali.vd.CreateVideoSource(New Params(idVd, String.Empty, rw))
                            If ipcamsrc IsNot Nothing Then
                                IPCamere(rw("CAMERA_ID")) = ipcamsrc
                                ret = True
                                AddHandler ipcamsrc.OnLog, AddressOf OnLog
                                AddHandler ipcamsrc.OnError, AddressOf OnError
                            End If
                        End If

                    ElseIf rw("PRODUCT_ID").ToString.ToLower.StartsWith("rtsp") Then
                        If SVGlobali.vr IsNot Nothing AndAlso CInt(rw("CAMERA_ID")) >= 0 Then
                            Dim ipcamsrc As ICameraIP = SVGlobali.vr.CreateVideoSource(New Params(idVd, String.Empty, rw))
                            If ipcamsrc IsNot Nothing Then
                                IPCamere(rw("CAMERA_ID")) = ipcamsrc
                                ret = True
                                AddHandler ipcamsrc.OnLog, AddressOf OnLog
                                AddHandler ipcamsrc.OnError, AddressOf OnError
                            End If
                        End If


                    End If
                End If
            ElseIf Math.Abs(Accesso) = 2 AndAlso CInt(rw("CAMERA_ID")) >= 0 Then

                ' In mode 2 both branches are empty, so no source is created and the method
                ' returns False for every row.
                If CNullS(rw("PRODUCT_ID")).ToLower.StartsWith("acm") OrElse _
                                CNullS(rw("PRODUCT_ID")).ToLower.StartsWith("acd") OrElse _
                                CNullS(rw("PRODUCT_ID")).ToLower.StartsWith("tcm") OrElse _
                                CNullS(rw("PRODUCT_ID")).ToLower.StartsWith("tcd") OrElse _
                                rw("PRODUCT_ID").ToString.ToLower.StartsWith("analog") OrElse _
                                rw("PRODUCT_ID").ToString.ToLower.StartsWith("mjpeg") OrElse _
                                rw("PRODUCT_ID").ToString.ToLower.StartsWith("rtsp") Then


                Else



                End If

            Else
                ' Other modes need server data, a non-negative ID, a non-negative TipoConnessione
                ' and an authenticated user.
                If ServerData IsNot Nothing AndAlso CInt(rw("CAMERA_ID")) >= 0 AndAlso CNullI(rw("TipoConnessione")) >= 0 AndAlso IsAutenticato() Then
                    ' The user sees the camera when their role is Tecnico, when Telecamere is -1,
                    ' or when the ID is in their TelecamereID list.
                    If Utente.ruolo = Ruolo.Tecnico OrElse Utente.Telecamere = -1 OrElse Utente.TelecamereID.Contains(CType(rw("CAMERA_ID"), Integer)) Then
                        If CNullS(rw("PRODUCT_ID")).ToLower.StartsWith("acm") OrElse CNullS(rw("PRODUCT_ID")).ToLower.StartsWith("acd") OrElse CNullS(rw("PRODUCT_ID")).ToLower.StartsWith("tcm") OrElse CNullS(rw("PRODUCT_ID")).ToLower.StartsWith("tcd") OrElse rw("PRODUCT_ID").ToString.ToLower.StartsWith("analog") OrElse rw("PRODUCT_ID").ToString.ToLower.StartsWith("mjpeg") OrElse rw("PRODUCT_ID").ToString.ToLower.StartsWith("rtsp") OrElse rw("PRODUCT_ID").ToString.ToLower.StartsWith("demo") OrElse rw("PRODUCT_ID").ToString.ToLower.StartsWith("dorrira") OrElse rw("PRODUCT_ID").ToString.ToLower.StartsWith("callalio") Then


                            ' Every accepted prefix gets the same RecordiaHTTP source, whatever
                            ' the camera type.
                            Dim ipcamsrc As ICameraIP = New RecordiaHTTP(idVd, rw)
                            If ipcamsrc IsNot Nothing Then
                                IPCamere(rw("CAMERA_ID")) = ipcamsrc
                                ret = True

                                ' Avvia runs on its own background thread named after the camera
                                ' ID, so this loop does not wait for each camera to start.
                                Dim ipcamThread As New Thread(AddressOf ipcamsrc.Avvia)
                                ipcamThread.Name = "RecordiaHTTP-" & rw("CAMERA_ID").ToString
                                ipcamThread.IsBackground = True
                                ipcamThread.Priority = ThreadPriority.Normal
                                ipcamThread.Start()
                                AddHandler ipcamsrc.OnLog, AddressOf OnLog
                                AddHandler ipcamsrc.OnError, AddressOf OnError
                                AddHandler ipcamsrc.OnImgCallback, AddressOf OnImgCallback
                            Else

                            End If

                        End If

                    End If

                End If

            End If
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Ten-second delay; AutoReset is set False before each Start, so each Start gives exactly one
    ''' Elapsed.
    ''' </summary>
    Private WithEvents t_ReconnectDB As New System.Timers.Timer(10000)
    Private disposedValue As Boolean = False
    ''' <summary>
    ''' Setting the shared Accesso here changes the mode for every instance. Configura then starts
    ''' the scan thread before the CamChange subscription is made.
    ''' </summary>
    Public Sub New(ByVal p As String, Optional ByVal tipoAccesso As Integer = -1)
        Accesso = tipoAccesso
        Configura(p)
        AddHandler CamereManager.CamChange, AddressOf CamChangeLoc
    End Sub
    ''' <summary>
    ''' A DELETE flag removes the source first; UpdateCameraIP is still called with the same table,
    ''' and the change is then forwarded to listeners.
    ''' </summary>
    Public Sub CamChangeLoc(ByVal e As Hashtable)
        If e("DELETE") IsNot Nothing AndAlso CBool(e("DELETE")) Then DisposeS(CNullI(e("CAMERA_ID")))
        UpdateCameraIP(CNullI(e("CAMERA_ID")), e)
        RaiseEvent CamChange(e)
    End Sub

    ''' <summary>
    ''' Rereads the single camera row and does nothing when no row comes back. In mode -1 it updates
    ''' an existing source or creates a missing one; in other modes it only adds a camera when
    ''' AddNEWfromClient is True.
    ''' </summary>
    Public Sub UpdateCameraIP(ByVal camera_id As Integer, ByVal dati As Hashtable)

        Dim dsTMP As DataSet
        Dim rwN As DataRow
        Dim ipcamsrc As ICameraIP
        Try

            dsTMP = CamereManager.GetIPCameraFromNVRdb(camera_id)

            If IPCamere IsNot Nothing AndAlso dsTMP IsNot Nothing AndAlso dsTMP.Tables.Count > 0 AndAlso dsTMP.Tables(0).Rows.Count > 0 Then
                rwN = dsTMP.Tables(0).Rows(0)
                If Accesso = -1 Then
                    ' The mere presence of a DELETE key skips the update, even when its value is
                    ' False.
                    If dati("DELETE") Is Nothing Then
                        ipcamsrc = CType(IPCamere.Item(camera_id), ICameraIP)
                        If ipcamsrc IsNot Nothing Then
                            ' The running source gets the new row, and it restarts only when
                            ' RIAVVIA is True.
                            ipcamsrc.CameraRow = rwN
                            If (Not dati("RIAVVIA") Is Nothing) AndAlso CBool(dati("RIAVVIA")) Then
                                ipcamsrc.Riavvia()

                            End If

                        Else
                            Dim idVd As Integer = IPCamere.Count
                            ' CameraNew is raised only when a source was created and the count
                            ' grew.
                            If GetCameraIP(rwN) AndAlso idVd < IPCamere.Count Then
                                RaiseEvent CameraNew(IPCamere.Count - 1)
                            End If

                        End If
                    End If
                ElseIf dati IsNot Nothing AndAlso dati("AddNEWfromClient") = True Then
                    ' Outside mode -1, only a new camera added from a client is loaded; changes to
                    ' existing sources are not applied.
                    Dim idVd As Integer = IPCamere.Count
                    If GetCameraIP(rwN) AndAlso idVd < IPCamere.Count Then
                        RaiseEvent CameraNew(IPCamere.Count - 1)
                    End If

                End If
            End If


        Catch ex As Exception
            ShowInLog("HttpCameraListener:UpdateCameraIP: " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "Camere Service")
        Finally

        End Try

    End Sub
    ''' <summary>
    ''' Stores the provider path, copies the ForceIPCamere and BackupFolder settings to their
    ''' globals, and starts loading. Each call starts another scan thread.
    ''' </summary>
    Public Sub Configura(ByVal p As String)
        binPath = p

        SVGlobali.ForceIPCamere = CNullS(Imposta.Item("ForceIPCamere"))
        Dalvidor.DB.Globali.BackupFolder = CNullS(Imposta.Item("BackupFolder"))
        Avvia()
    End Sub
    ''' <summary>
    ''' Disposes the old dataset, reads a fresh one with one retry after a second, then scans on a
    ''' below-normal background thread. If the retry also throws, IPCamere is emptied and the
    ''' ten-second timer calls this method again, so retries go on until a read succeeds.
    ''' </summary>
    Private Sub Avvia()
        Try
            If Not _ds Is Nothing Then
                _ds.Dispose()
            End If
            Try
                _ds = CamereManager.GetIPCamereFromNVRdb()

            Catch ex As Exception
                Thread.Sleep(1000)
                Application.DoEvents()
                _ds = CamereManager.GetIPCamereFromNVRdb()

            End Try

            Dim ScanThread As New Thread(AddressOf GetCamereIP)
            ScanThread.Name = "CamereService-IpCameraInit-GetCamereIP"
            ScanThread.IsBackground = True
            ScanThread.Priority = ThreadPriority.BelowNormal
            ScanThread.Start()

        Catch ex As Exception
            IPCamere.Clear()
            t_ReconnectDB.AutoReset = False
            t_ReconnectDB.Start()
        End Try

    End Sub
    ''' <summary>
    ''' Runs on a timer thread, so the new scan is started from there.
    ''' </summary>
    Private Sub t_ReconnectDB_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles t_ReconnectDB.Elapsed

        Avvia()
    End Sub

#End Region
#Region "vsd"

    ''' <summary>
    ''' A recording deleted by the disk-space checker has its database record removed; any error
    ''' doing so is ignored.
    ''' </summary>
    Private Shared Sub vsd_OnDelete(ByVal sender As Object, ByVal e As FileDelEventArgs) Handles vsd.OnDelete
        Try
            CamereManager.DeleteRecording(e.FileName)

        Catch ex As Exception

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Sends disk-checker errors and logs to the same shared handlers the camera sources use.
    ''' </summary>
    Private Shared Sub vsd_OnError(ByVal sender As Object, ByVal e As CamErrorEventArgs) Handles vsd.OnError
        OnError(sender, e)

    End Sub

    Private Shared Sub vsd_OnLog(ByVal sender As Object, ByVal e As CamLogEventArgs) Handles vsd.OnLog
        OnLog(sender, e)
    End Sub
#End Region
#Region "query "

    ''' <summary>
    ''' These handlers have no body; the matching RemoveHandler calls in DisposeS detach them from
    ''' the sources.
    ''' </summary>
    Private Shared Sub OnError(ByVal sender As Object, ByVal e As CamErrorEventArgs)
    End Sub

    Private Shared Sub OnLog(ByVal sender As Object, ByVal e As CamLogEventArgs)
    End Sub

    Private Shared Sub OnImgCallback(ByVal sender As Object, ByVal e As ImgCallbackEventArgs)

    End Sub
#End Region
#Region "IDisposable Support"

    ' IDisposable
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' Cleanup runs once, whatever the value of disposing.
        If Me.disposedValue = False Then
            RemoveHandler CamereManager.CamChange, AddressOf CamChangeLoc
            ' Shared teardown: it disposes the sources of every instance, not only this one.
            DisposeS()
        End If
        Me.disposedValue = True

    End Sub
    ''' <summary>
    ''' Disposes every active source, removing each from the analog cache first so it is not
    ''' disposed twice. It then waits three seconds and clears IPCamere, and finally disposes the
    ''' analog sources that were only cached. Errors are logged.
    ''' </summary>
    Public Shared Sub DisposeS()

        Try
            ShowInLog("Disposes", "DisposeS start...", "Sistema", "Recordia", True)
            If IPCamere IsNot Nothing AndAlso IPCamere.Count > 0 Then
                For Each ipcamsrc As ICameraIP In IPCamere.GetValueList()
                    If ipcamsrc IsNot Nothing Then
                        RemoveHandler ipcamsrc.OnError, AddressOf OnError
                        RemoveHandler ipcamsrc.OnLog, AddressOf OnLog
                        If IPCamereAnalog IsNot Nothing AndAlso IPCamereAnalog.Count > 0 Then
                            ' The cache entry is removed by the source's CameraID.
                            IPCamereAnalog.Remove(ipcamsrc.CameraID)
                        End If
                        ipcamsrc.Dispose()
                    End If

                Next
                Thread.Sleep(3000)
                IPCamere.Clear()
            End If

            ' What is left here are analog sources not in IPCamere, such as those stopped by
            ' DisposeS(id) or kept out because of a negative TipoConnessione.
            If IPCamereAnalog IsNot Nothing AndAlso IPCamereAnalog.Count > 0 Then
                For Each ipcamsrc As ICameraIP In IPCamereAnalog.GetValueList()
                    If ipcamsrc IsNot Nothing Then
                        RemoveHandler ipcamsrc.OnError, AddressOf OnError
                        RemoveHandler ipcamsrc.OnLog, AddressOf OnLog
                        ipcamsrc.Dispose()
                    End If

                Next
                IPCamereAnalog.Clear()
            End If


        Catch ex As Exception
            ShowInLog("IpCameraInit:DisposeS: " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "Camere Service")

        Finally

        End Try

    End Sub
    ''' <summary>
    ''' Removes one camera from IPCamere. A non-analog source is disposed, while an analog one is
    ''' only sent StopCamera and stays cached for GetCameraIP to restart. An absent ID does nothing.
    ''' </summary>
    Public Shared Sub DisposeS(ByVal camera_id As Integer)


        If IPCamere IsNot Nothing AndAlso IPCamere(camera_id) IsNot Nothing Then
            If Not IPCamereAnalog.Contains(camera_id) Then

                RemoveHandler CType(IPCamere(camera_id), ICameraIP).OnError, AddressOf OnError
                RemoveHandler CType(IPCamere(camera_id), ICameraIP).OnLog, AddressOf OnLog
                IPCamere(camera_id).Dispose()
            Else
                CType(IPCamere(camera_id), ICameraIP).Comando("StopCamera")
            End If


            IPCamere.Remove(camera_id)
        End If


    End Sub
#End Region
End Class
