Imports Dalvidor.SorgenteVideo
Imports Dalvidor.DB
Imports System.Collections.Specialized
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading
Imports System.Web

''' <summary>
''' What a JPEG or MJPEG connection shows: the size of the picture, the camera (list index or
''' CAMERA_ID), how many cameras in the mosaic, and whether a running stream must close.
''' </summary>
Public Class Dati
	Public ris As New Size(320, 240)
	Public cam As Integer = 0
	Public camid As Integer = 0
	Public quad As Integer = 1
	Public chiudi As Boolean = False
End Class

''' <summary>
''' The web server: an HttpListener on HttpIP:HttpPort (settings.xml), one thread a request.
''' Paths: /jpeg, /mjpeg, /lista, /mappa, /js, /preset. Commands go by their query names on any
''' path (as IAccDatiHTTP sends them, e.g. "insertCam=1&amp;camid=5"), also in a POST body.
''' </summary>
Partial Public Class HttpCameraListener

	Private Shared server As HttpListener = Nothing

	''' <summary>
	''' Starts listening once; later calls do nothing. porta 0 takes HttpPort from the settings.
	''' </summary>
	Public Shared Sub AvviaServer(Optional ByVal porta As Integer = 0)
		SyncLock GetType(HttpCameraListener)
			If server IsNot Nothing Then Exit Sub
			If porta = 0 Then porta = CStrI(Imposta.Item("HttpPort"))
			If Connessioni Is Nothing Then Connessioni = Hashtable.Synchronized(New Hashtable)
			Dim prefisso As String = String.Format("http://{0}:{1}/", CNullS(Imposta.Item("HttpIP")), porta)
			Dim s As New HttpListener
			s.Prefixes.Add(prefisso)
			s.Start()
			server = s
			Dim th As New Thread(AddressOf Ascolta) With {.Name = "WebServer", .IsBackground = True}
			th.Start()
			ShowInLog("Sistema", "Web server in ascolto su " & prefisso, "Sistema", "Camere Service", False)
		End SyncLock
	End Sub

	Private Shared Sub Ascolta()
		While server.IsListening
			Try
				Dim richiesta As New HttpCameraListener(server.GetContext())
				Dim th As New Thread(AddressOf richiesta.ProcessRequest) With {.Name = "WebServer-Richiesta", .IsBackground = True}
				th.Start()
			Catch ex As Exception
			End Try
		End While
	End Sub

	''' <summary>
	''' Answers one request and closes its response.
	''' </summary>
	Public Sub ProcessRequest()
		Try
			Dim qs As New NameValueCollection(context.Request.QueryString)
			If context.Request.HasEntityBody Then
				Using sr As New StreamReader(context.Request.InputStream, context.Request.ContentEncoding)
					formData = HttpUtility.ParseQueryString(sr.ReadToEnd())
				End Using
				qs.Add(formData)
			End If
			Dim camid As Integer = CStrI(qs("camid"))
			If Not String.IsNullOrEmpty(qs("sID")) Then GestioneSessione(qs("sID"), qs)

			If qs("cnd") = "4" AndAlso qs("info") = "presetlist" Then
				Rispondi(GetPresetList(camid), "text/plain")
			ElseIf qs("insertCam") IsNot Nothing Then
				InsertCam(camid)
			ElseIf qs("deleteCam") IsNot Nothing Then
				DeleteCam(camid)
			ElseIf qs("changeCam") IsNot Nothing Then
				ChangeCam(camid, CStrI(qs("changeCam")) <> 0)
			ElseIf qs("moveptz") IsNot Nothing Then
				Dim ipt As iPTZ = GetPnlPTZ(camid)
				If ipt IsNot Nothing Then MovePtz(camid, CStrI(qs("moveptz")), ipt.SpeedPan, ipt.SpeedTilt)
			ElseIf qs("moveh") IsNot Nothing Then
				MoveHome(camid)
			ElseIf qs("presetgo") IsNot Nothing Then
				PresetGo(qs("presetgo"), camid)
			ElseIf qs("presetset") IsNot Nothing Then
				PresetSet(qs("presetset"), camid, qs("pnome"))
			ElseIf qs("zoomptz") IsNot Nothing Then
				Dim ipt As iPTZ = GetPnlPTZ(camid)
				If ipt IsNot Nothing Then Zoom(camid, CStrI(qs("zoomptz")), ipt.SpeedZoom)
			ElseIf qs("recCam") IsNot Nothing Then
				If camid > 0 Then ComandoRecByID(camid) Else ComandoRec(CStrI(qs("cam")), Nothing)
			ElseIf qs("startRec") IsNot Nothing Then
				ComandoRecStart(camid)
			ElseIf qs("stopRec") IsNot Nothing Then
				ComandoRecStop(camid)
			ElseIf qs("restartCam") IsNot Nothing Then
				ComandoRestartCam(camid)
			ElseIf qs("presetZ") IsNot Nothing Then
				PresetZ(camid)
			ElseIf qs("videoFormat") IsNot Nothing Then
				setAnalogVideoFormat(camid, CStrI(qs("videoFormat")))
			ElseIf qs("bck") IsNot Nothing Then
				Backup.CreateBackupTh()
			ElseIf qs("resetEmail") IsNot Nothing Then
				Email.Reset()
			Else
				Select Case context.Request.Url.AbsolutePath.ToLower
					Case "/jpeg"
						JPEG_ProcessRequest(Nothing)
					Case "/mjpeg"
						MJPEG_ProcessRequest(Nothing)
					Case "/lista"
						Rispondi(ListaAllCamFloat(Nothing, CStrI(qs("cam"))), "text/html")
					Case "/mappa"
						Rispondi(ListCamImageMap_ProcessRequest(context.Request.Url.AbsolutePath, CStrI(qs("cam")), CStrI(qs("quad")), qs("ris"), Nothing), "text/html")
					Case "/js"
						Dim sb As New StringBuilder
						GenerateJSscript(sb, qs)
						Rispondi(sb.ToString, "text/javascript")
					Case "/preset"
						Rispondi(If(camid > 0, GetPresetListWebByID(camid), GetPresetListWeb(CStrI(qs("cam")), Nothing)), "text/html")
					Case Else
						' A running connection's key changes what it shows (cmd=9 closes it).
						If qs("nconn") Is Nothing Then context.Response.StatusCode = 404 Else ApplicaComando(qs, False, Nothing)
				End Select
			End If
		Catch ex As Exception
			ShowInLog("HttpCameraListener:ProcessRequest", ex, "Sistema", "Camere Service")
			context.Response.StatusCode = 500
		Finally
			Try
				context.Response.Close()
			Catch ex As Exception
			End Try
		End Try
	End Sub

	Private Sub Rispondi(ByVal testo As String, ByVal tipo As String)
		Dim b As Byte() = Encoding.UTF8.GetBytes(testo)
		context.Response.ContentType = tipo & "; charset=utf-8"
		context.Response.OutputStream.Write(b, 0, b.Length)
	End Sub

	''' <summary>
	''' With flag a new connection is stored under the key nconn of the request (a new key if none
	''' is given); without it the connection already under that key is changed. Reads ris (WxH), cam,
	''' camid and quad; cmd=9 closes the connection. Returns the key.
	''' </summary>
	Public Function ApplicaComando(ByVal qs As NameValueCollection, ByVal flag As Boolean, ByVal LCamere As SortedListEx) As String
		Dim nconn As String = CNullS(qs("nconn"))
		SyncLock Connessioni.SyncRoot
			If flag Then
				If String.IsNullOrEmpty(nconn) Then nconn = Guid.NewGuid.ToString("N")
				Connessioni(nconn) = New Dati
			End If
			Dim d As Dati = CType(Connessioni(nconn), Dati)
			If d IsNot Nothing Then
				Dim res() As String = CNullS(qs("ris")).ToLower.Split("x"c)
				If res.Length = 2 AndAlso Val(res(0)) > 10 AndAlso Val(res(1)) > 10 Then d.ris = New Size(Val(res(0)), Val(res(1)))
				If IsNumeric(qs("cam")) Then d.cam = CInt(qs("cam"))
				If IsNumeric(qs("camid")) Then d.camid = CInt(qs("camid"))
				If IsNumeric(qs("quad")) Then d.quad = CInt(qs("quad"))
				If qs("cmd") = "9" Then d.chiudi = True
			End If
		End SyncLock
		Return nconn
	End Function
End Class
