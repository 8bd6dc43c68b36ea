Imports Dalvidor.DB.Lingua
Imports Dalvidor.SorgenteVideo
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Security.Principal
Imports System.IO
Imports System.IO.MemoryStream
Imports Dalvidor.DB
Imports System.Net
Imports System.Web.HttpUtility
Imports System.Text

Partial Public Class HttpCameraListener

#Region "Variabili"
	''' <summary>
	''' The listener context given to the constructor; every method that reads the query string or
	''' writes the response uses it, so an instance is tied to one HTTP exchange.
	''' </summary>
	Dim context As HttpListenerContext

	''' <summary>
	''' Shared table of per-connection Dati records, keyed by the string ApplicaComando returns. The
	''' streaming methods read ris, quad, cam, camid and chiudi from it on every frame and remove
	''' their own entry when they finish.
	''' </summary>
	Public Shared Connessioni As Hashtable
	''' <summary>
	''' Shared table that holds two kinds of entry: clsSessione objects keyed by session id, and
	''' clsImageCache charts keyed by strings such as camera_day_month_year_layout. Whichever method
	''' touches it first creates it, and CloseAll disposes the sessions and clears it.
	''' </summary>
	Public Shared Sessioni As Hashtable
	Public formData As New Specialized.NameValueCollection
#End Region

	Public Sub New(ByVal context As HttpListenerContext)
		Me.context = context
	End Sub

	''' <summary>
	''' Records what the page wants the session to play. A non-empty rID becomes the recording id,
	''' with play used only when rID is empty, and a numeric cmd is stored as PlayCom for the
	''' streaming loops to carry out and reset. An empty sid does nothing, and any exception is
	''' swallowed.
	''' </summary>
	Public Sub GestioneSessione(ByVal sid As String, ByVal queryString As Collections.Specialized.NameValueCollection)
		Try
			' Created lazily because several entry points can be the first to reach the shared
			' table.
			If Sessioni Is Nothing Then Sessioni = New Hashtable()
			If Not String.IsNullOrEmpty(sid) Then
				Dim sessione As clsSessione
				sessione = CType(Sessioni(sid), clsSessione)
				' A new session gets the shared table in its constructor; whether it adds itself
				' to the table is up to clsSessione.
				If sessione Is Nothing Then
					sessione = New clsSessione(sid, Sessioni)
				End If
				If Not sessione Is Nothing Then
					If Not String.IsNullOrEmpty(queryString("rID")) Then
						sessione.RecID = CNullS(queryString("rID"))
					ElseIf Not String.IsNullOrEmpty(queryString("play")) Then
						sessione.RecID = CNullS(queryString("play"))
					End If
					If Not String.IsNullOrEmpty(queryString("cmd")) Then
						' Non-numeric commands, such as the text commands GenerateJSscript
						' handles, leave PlayCom as it is.
						If IsNumeric(queryString("cmd")) Then
							sessione.PlayCom = CInt(queryString("cmd"))
						End If
					End If
				End If
			End If
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Appends JavaScript to sb according to cmd. The session commands tplayb and recAvInd run only
	''' when sID names an existing session, and that path then returns unless cmd is usemapday.
	''' usemapday is handled afterwards even when sID is missing or no session is found.
	''' </summary>
	Public Sub GenerateJSscript(ByRef sb As StringBuilder, ByVal queryString As Collections.Specialized.NameValueCollection)
		Dim cmd As String
		Dim ris As clsSessione
		Dim sid As String
		Dim ris2 As clsSessione
		Try
			' When cmd is missing, every comparison with a literal below is false, so nothing is
			' appended.
			cmd = queryString("cmd")
			If Not String.IsNullOrEmpty(queryString("sID")) Then
				sid = queryString("sID")
				ris = CType(Sessioni(sid), clsSessione)

				If Not ris Is Nothing Then
					If Not String.IsNullOrEmpty(cmd) Then
						If cmd = "tplayb" Then
							ris2 = CType(Sessioni(sid), clsSessione)
							If (Not ris2 Is Nothing) AndAlso (Not ris2.PlaybackCam Is Nothing) Then
								Dim ct, bt, et As Date
								Dim playb As IPlayback
								' PlayComplete is a one-shot flag. Clearing it here means GoAvanti
								' is scheduled only once per completed playback, 500 ms after this
								' poll.
								If (ris2.PlayComplete) Then
									ris2.PlayComplete = False
									sb.Append("setTimeout('GoAvanti();',500);")
								End If
								playb = ris2.PlaybackCam
								ct = playb.CurrentTime
								bt = playb.BeginTime
								et = playb.EndTime

								' Emits SetCurrTime(current, begin, end, offsetSeconds,
								' lengthSeconds). Each date string is empty unless its year is
								' after 1990 and the play state is above Ferma. For example, begin
								' 10:00:00, current 10:02:30 and end 10:10:00 give offsets 150 and
								' 600.
								sb.Append("SetCurrTime('")
								sb.Append(IIf((ct.Year > 1990) AndAlso (bt.Year > 1990) AndAlso (playb.PlayState.stato > StatoIPlayback.Ferma), ct.ToString("dd/MM/yyyy HH:mm:ss"), String.Empty))
								sb.Append("','")
								sb.Append(IIf((bt.Year > 1990) AndAlso (playb.PlayState.stato > StatoIPlayback.Ferma), bt.ToString("dd/MM/yyyy HH:mm:ss"), String.Empty))
								sb.Append("','")
								sb.Append(IIf((et.Year > 1990) AndAlso (playb.PlayState.stato > StatoIPlayback.Ferma), et.ToString("dd/MM/yyyy HH:mm:ss"), String.Empty))
								sb.Append("',")
								sb.Append(DateDiff(Microsoft.VisualBasic.DateInterval.Second, bt, ct))
								sb.Append(",")
								sb.Append(DateDiff(Microsoft.VisualBasic.DateInterval.Second, bt, et))
								sb.Append(");")

								' The events image is drawn lazily the first time it is missing.
								' chEvPlayb() is emitted only on the poll where DisegnaRisultati
								' actually produced the image; JPEG_ProcessRequest serves that
								' image for img=playev.
								If (ris2.PlaybackCam.EventsRows.img Is Nothing) Then
									ris2.DisegnaRisultati()
									If (ris2.PlaybackCam.EventsRows.img IsNot Nothing) Then
										sb.Append("chEvPlayb();")
									End If
								End If
							End If
						ElseIf cmd.StartsWith("recAvInd") Then
							Dim dt As Date = Nothing
							Dim idcam As Integer
							Try
								' An unparsable time leaves dt at its default value, whose year
								' fails the 1990 check below, so no query is made.
								dt = Date.FromFileTime(CStrL(queryString("time")))
							Catch ex As Exception
							End Try
							idcam = CStrI(queryString("cam"))
							If (dt.Year > 1990) AndAlso (idcam >= 0) Then
								Dim ds As DataSet = Nothing
								If cmd.EndsWith("a") Then
									ds = CamereManager.GetFirstRecCameraAfter(idcam, dt, -1)
								Else
									ds = CamereManager.GetFirstRecCameraBefore(idcam, dt, -1)
								End If
								If (Not ds Is Nothing) AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0) IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
									Dim dr As DataRow = ds.Tables(0).Rows(0)
									Dim dtS As Date = CNullD(dr("STARTTIME"))
									Dim dtE As Date = CNullD(dr("ENDTIME"))
									' Emits the recording id and its start and end as FILETIME
									' numbers, then calls Start(), the same script the hour-chart
									' hot spots use.
									sb.Append("recid='" & dr("RECORDING_ID").ToString & "';stime=" & dtS.ToFileTime.ToString() & ";etime=" & dtE.ToFileTime.ToString() & ";Start();")
								End If
								If ds IsNot Nothing Then
									ds.Dispose()
								End If
							End If
						End If
					End If
					' Only usemapday continues past a session-bound command; everything else ends
					' here.
					If cmd <> "usemapday" Then Exit Sub
				End If
			End If
				' Builds the clickable map for a day or hour chart and caches its bitmap in
				' Sessioni. This branch reads the request's own query string, not the queryString
				' argument. JPEG_ProcessRequest with img=playback later serves the cached bitmap
				' under the same key.
				If cmd = "usemapday" Then

					Dim giorno As Integer
					Dim ora As Integer
					Dim dt As Date
					Dim width As Integer
					Dim risImm As clsImageCache
					Dim sidMap As String
					Dim camId As Integer = CStrI(context.Request.QueryString("cam"))

					dt = CStrDate(HtmlDecode(context.Request.QueryString("recD")))

					ora = CStrI(context.Request.QueryString("H"))

					width = CStrI(context.Request.QueryString("width"))

					If camId >= 0 Then
						sb.Append("chUseMap('")
						' An H of zero or more selects the 60-minute chart of that hour; a
						' negative H selects the 24-hour day chart.
						If ora >= 0 Then
							risImm = DisegnaRisultatiOra(camId, ora, dt.Day, dt.Month, dt.Year, width)
							' Carriage returns and line feeds become spaces and single quotes are
							' escaped, so the map markup fits inside chUseMap's single-quoted
							' argument.
							sb.Append(getElementText("map", risImm.immMap2Str.Replace(Chr(13), " ").Replace(Chr(10), " ").Replace("'", "\'")))
						Else
							risImm = DisegnaRisultatiGiorno(camId, dt.Day, dt.Month, dt.Year, width)
							sb.Append(getElementText("map", risImm.immMap2Str.Replace(Chr(13), " ").Replace(Chr(10), " ").Replace("'", "\'")))
						End If
						sb.Append("');")

						' Requesting a new chart closes any playback the session still has open.
						sidMap = CNullS(context.Request.QueryString("sID"))
						If Not String.IsNullOrEmpty(sidMap) Then
							Dim ses As clsSessione = Sessioni(sidMap)
							If Not ses Is Nothing AndAlso Not ses.PlaybackCam Is Nothing Then
								ses.ChiudiPlayback()
							End If
						End If
					End If
				End If

		Catch ex As Exception
			ShowInLog("HttpCameraListener:GenerateJSscript", ex, "Sistema", "Camere Service")
		End Try
	End Sub

	''' <summary>
	''' Per-instance view of the year's recording summary. CaricaDatiGiorni loads it once and
	''' FiltraMese only refilters it afterwards, so an instance keeps the camera and year it loaded
	''' first.
	''' </summary>
	Private recDays As DataView
	''' <summary>
	''' When the query returns no rows, recDays is left unchanged, which is still Nothing on the
	''' first call.
	''' </summary>
	Private Sub CaricaDatiGiorni(ByVal cam As Integer, ByVal anno As Integer)
		Dim ds As DataSet = CamereManager.GetRecCameraListMin(cam, anno)
		If Not ds Is Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0) IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
			recDays = New DataView
			recDays.Table = ds.Tables(0)
		End If
	End Sub
	''' <summary>
	''' Keeps recordings that start in the month, plus those that start in the previous month and
	''' end in this one. For January the previous month wraps to 12, giving "STARTRECMONTH=1 OR
	''' (STARTRECMONTH=12 AND ENDRECMONTH=1)".
	''' </summary>
	Private Sub FiltraMese(ByVal cam As Integer, ByVal mese As Integer, ByVal anno As Integer)
		If recDays Is Nothing Then
			CaricaDatiGiorni(cam, anno)
		End If
		If recDays IsNot Nothing Then
			Dim giornoPrec As Integer = mese - 1
			If giornoPrec = 0 Then
				giornoPrec = 12
			End If
			recDays.RowFilter = "STARTRECMONTH=" & mese.ToString & _
				" OR (STARTRECMONTH=" & giornoPrec.ToString & " AND ENDRECMONTH=" & mese.ToString & ")"
		End If
	End Sub
	''' <summary>
	''' Returns the month calendar cached in Sessioni under "camera_month_year", passing 60 to
	''' clsImageCache. An existing map is reused after RestartTimer; otherwise the map and bitmap
	''' are built. CreaBitmapRisultatiMese draws only from recDays, so FiltraMese must run first.
	''' </summary>
	Private Function DisegnaRisultatiMese(ByVal cam As Integer, ByVal mese As Integer, ByVal anno As Integer) As clsImageCache
		Dim ris As clsImageCache

		If Sessioni Is Nothing Then Sessioni = New Hashtable()
		ris = CType(Sessioni(cam & "_" & mese & "_" & anno), clsImageCache)
		If ris Is Nothing Then
			ris = New clsImageCache(cam.ToString & "_" & mese.ToString & "_" & anno.ToString, Sessioni, 60)
		End If
		If ris.immMap IsNot Nothing Then
			ris.RestartTimer()
			Return ris
		End If

		' The map is created before drawing because the bitmap builder adds its hot spots to this
		' object.
		ris.immMap = New ImageMap
		ris.imm = CreaBitmapRisultatiMese(ris.immMap, cam, mese, anno)

		' ImageUrl stays blank; the picture itself is kept in ris.imm.
		ris.immMap.ImageUrl = String.Empty
		Return ris
	End Function
	''' <summary>
	''' Draws a calendar with 10 day cells of 32x24 px per row and adds a hot spot to each day that
	''' has a recording. A 31-day month gives a 320x96 bitmap of 4 rows, and day 15 lands at x=128,
	''' y=24.
	''' </summary>
	Private Function CreaBitmapRisultatiMese(ByRef imSel As ImageMap, ByVal cam As Integer, ByVal mese As Integer, ByVal anno As Integer) As Bitmap

		' Without a valid month and year, or before recDays is loaded, the result is a blank
		' 320x240 bitmap with no hot spots.
		If (mese > 0) AndAlso (anno > 1990) AndAlso (recDays IsNot Nothing) Then
			Dim result As Bitmap
			Dim h As Hashtable = New Hashtable
			Dim maxG As Integer
			maxG = DateTime.DaysInMonth(anno, mese)

			If (maxG > 0) Then
				Dim maxR As Integer = 32
				result = New Bitmap(10 * maxR, ((maxG - 1) \ 10 + 1) * 24, PixelFormat.Format24bppRgb)
				Using font2 As New Font("Arial", 16, FontStyle.Bold, GraphicsUnit.Point)
					Using G As Graphics = Graphics.FromImage(result)
						Using sf As New StringFormat()
							sf.Alignment = StringAlignment.Center
							sf.LineAlignment = StringAlignment.Center

							G.SmoothingMode = SmoothingMode.HighQuality
							G.InterpolationMode = InterpolationMode.HighQualityBicubic
							G.PixelOffsetMode = PixelOffsetMode.Default

							For Each drView As DataRowView In recDays
								Dim dtS, dtE As Date
								Dim giornoS, giornoE As Integer

								dtS = New Date(CNullI(drView("STARTRECYEAR")), CNullI(drView("STARTRECMONTH")), CNullI(drView("STARTRECDAY")))
								dtE = New Date(CNullI(drView("ENDRECYEAR")), CNullI(drView("ENDRECMONTH")), CNullI(drView("ENDRECDAY")))

								If (dtS.Year > 1990) AndAlso (dtE.Year > 1990) Then
									giornoS = dtS.Day
									giornoE = dtE.Day
									' A recording that started in another month is marked only on
									' its end day, and one that ends in a later month only on its
									' start day. Otherwise both its start and end days are marked.
									If dtS.Year <> anno OrElse dtS.Month <> mese Then
										giornoS = giornoE
									ElseIf dtE.Year > anno OrElse dtE.Month > mese Then
										giornoE = giornoS
									End If

									' Pass 0 handles the start day and pass 1 the end day, but
									' only when the end day differs. h remembers the days already
									' drawn, so overlapping recordings yield one cell and one hot
									' spot per day.
									For c As Integer = 0 To 1
										If c = 0 OrElse (c = 1 AndAlso giornoS <> giornoE) Then
											If h(IIf(c = 0, giornoS, giornoE)) Is Nothing Then
												Dim arg As Integer = CInt(((IIf(c = 0, giornoS, giornoE) - 1) Mod 10) * maxR)
												Dim top As Integer = CInt(((IIf(c = 0, giornoS, giornoE) - 1) \ 10) * 24)
												G.FillRectangle(Brushes.Azure, arg, top, maxR, 24)
												G.FillRectangle(Brushes.Black, arg, top, 1, 24)
												G.FillRectangle(Brushes.Black, arg + maxR - 1, top, 1, 24)
												G.DrawString(IIf(c = 0, giornoS, giornoE), font2, Brushes.Black, New Rectangle(arg, top + 1, maxR, 24), sf)
												Dim hs As New RectangleHotSpot
												CofRectHS(hs,
													arg,
													top,
													arg + maxR,
													top + 24,
													IIf(c = 0, giornoS, giornoE),
													"javascript:H=-1;VerSelVideo();")
												imSel.HotSpots.Add(hs)
												h(IIf(c = 0, giornoS, giornoE)) = IIf(c = 0, giornoS, giornoE)
											End If
										End If
									Next
								End If
							Next
						End Using
					End Using
				End Using
				Return result
			End If
		End If
		Return New Bitmap(320, 240, PixelFormat.Format24bppRgb)
	End Function

	''' <summary>
	''' Central-log events for the day, reloaded together with recs and narrowed by RowFilter each
	''' time a chart is drawn.
	''' </summary>
	Private evC As DataView
	''' <summary>
	''' Recordings of one camera for one day; the day and hour charts both read from it.
	''' </summary>
	Private recs As DataView
	''' <summary>
	''' Replaces evC with the central log's events for the given day. An invalid date leaves evC as
	''' Nothing, and errors are logged, not thrown.
	''' </summary>
	Private Sub CaricaDatiEv(ByVal giorno As Integer, ByVal mese As Integer, ByVal anno As Integer)
		Try
			If evC IsNot Nothing Then
				evC.Dispose()
				evC = Nothing
			End If

			If (anno > 1990) AndAlso (mese > 0) AndAlso (giorno > 0) Then
				Dim dtL As New Date(anno, mese, giorno)

				Dim ds As DataSet = LogCentraleManager.GetEventiLim(dtL)

				If Not ds Is Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0) IsNot Nothing Then

					evC = New DataView
					evC.Table = ds.Tables(0)
				End If
			End If
		Catch ex As Exception
			ShowInLog("CaricaDatiEv(): " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "Recordia")
		End Try
	End Sub
	''' <summary>
	''' Reloads recs for the camera and day and always refreshes evC too. recs stays Nothing when
	''' the day has no recordings.
	''' </summary>
	Private Sub CaricaDatiRecs(ByVal camid As Integer, ByVal giorno As Integer, ByVal mese As Integer, ByVal anno As Integer)
		If recs IsNot Nothing Then
			recs.Dispose()
			recs = Nothing
		End If

		If (anno > 1990) AndAlso (mese > 0) AndAlso (giorno > 0) Then
			Dim dtL As New Date(anno, mese, giorno)

			Dim ds As DataSet = CamereManager.GetRecCameraListDay(camid, dtL)

			If Not ds Is Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0) IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then

				recs = New DataView
				recs.Table = ds.Tables(0)
			End If
		End If
		CaricaDatiEv(giorno, mese, anno)
	End Sub
	''' <summary>
	''' Returns the cached day chart. Its key ends with a layout flag: 0 for a width below 768 that
	''' is not 0, otherwise 8. For example, camera 3, day 5, month 3 at width 600 gives a key ending
	''' in "_0". JPEG_ProcessRequest rebuilds the same key to serve the bitmap.
	''' </summary>
	Private Function DisegnaRisultatiGiorno(ByVal cam As Integer, ByVal giorno As Integer, ByVal mese As Integer, ByVal anno As Integer, ByVal w As Integer) As clsImageCache
		Dim ris As clsImageCache

		If Sessioni Is Nothing Then Sessioni = New Hashtable()
		ris = CType(Sessioni(cam & "_" & giorno & "_" & mese & "_" & anno & "_" & IIf((w < 768) AndAlso (w <> 0), 0, 8)), clsImageCache)
		If ris Is Nothing Then
			ris = New clsImageCache(cam & "_" & giorno & "_" & mese & "_" & anno & "_" & IIf((w < 768) AndAlso (w <> 0), 0, 8), Sessioni, 60)
		End If

		If ris.immMap IsNot Nothing Then
			ris.RestartTimer()
			Return ris
		End If

		ris.immMap = New ImageMap()

		ris.imm = CreaBitmapRisultatiGiorno(ris.immMap, cam, giorno, mese, anno, w)

		ris.immMap.ImageUrl = String.Empty

		Return ris
	End Function
	''' <summary>
	''' Draws the 24-hour chart in three layers: per-hour recording blocks in one lane per event
	''' type, hour labels, and event markers from the central log. It adds one hot spot per recorded
	''' hour. recs and evC load only while recs is Nothing, so an instance keeps the first day it
	''' loaded.
	''' </summary>
	Private Function CreaBitmapRisultatiGiorno(ByRef imSel As ImageMap, ByVal camid As Integer, ByVal giorno As Integer, ByVal mese As Integer, ByVal anno As Integer, ByVal wi As Integer) As Bitmap
		If recs Is Nothing Then
			CaricaDatiRecs(camid, giorno, mese, anno)
		End If

		If (giorno > 0) AndAlso (mese > 0) AndAlso (anno > 1990) Then
			' y is the row height. The top 4 px hold the axis line, leaving (40-4)\6 = 6 px lanes
			' for six event types below it.
			Dim y As Integer = 40
			Dim h As Hashtable = New Hashtable
			Dim maxOre As Integer = 24
			Dim res As Bitmap
			Dim maxR As Integer = 29

			' Wide layout (width 768 or more, or 0) is one row of 24 hour cells of 29 px plus a
			' margin, 725x44. Narrow layout puts 10 hours in each of 3 rows, 319x124.
			If (wi >= 768) OrElse (wi = 0) Then
				res = New Bitmap(maxOre * maxR + maxR, y + 4, PixelFormat.Format24bppRgb)
			Else
				res = New Bitmap(10 * maxR + maxR, ((maxOre - 1) \ 10 + 1) * y + 4, PixelFormat.Format24bppRgb)
			End If

			Using font2 As New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.Point)
				Using G As Graphics = Graphics.FromImage(res)
					Using sf As New StringFormat()
						Using eBrush As New SolidBrush(ColFill)
							sf.Alignment = StringAlignment.Center
							sf.LineAlignment = StringAlignment.Center

							G.Clear(sfondo)
							G.SmoothingMode = SmoothingMode.HighQuality
							G.InterpolationMode = InterpolationMode.HighQualityBicubic
							G.PixelOffsetMode = PixelOffsetMode.Default

							Dim rOrG As Rectangle
							If (wi >= 768) OrElse (wi = 0) Then
								rOrG = New Rectangle(0, 0, res.Width, res.Height)
								Using g1 As LinearGradientBrush = New LinearGradientBrush(rOrG, _
													   SovraBianco1, _
													   SovraBianco2, _
													   LinearGradientMode.Vertical)
									G.FillRectangle(g1, 0, 0, res.Width, res.Height)
								End Using
							Else
								rOrG = New Rectangle(0, 0, res.Width, y)
								Using g1 As LinearGradientBrush = New LinearGradientBrush(rOrG, _
													   SovraBianco1, _
													   SovraBianco2, _
													   LinearGradientMode.Vertical)
									' In narrow layout each of the three bands gets its own
									' vertical gradient.
									For riga As Integer = 0 To 2
										G.FillRectangle(g1, 0, riga * y, res.Width, y)
									Next
								End Using
							End If

							If Not recs Is Nothing AndAlso recs.Count > 0 Then

								For n As Integer = 0 To 0
									For Each re As DataRowView In recs
										Dim dtS, dtE As Date
										Dim cami, idEv As Integer
										cami = CNullI(re("CAMERA_ID"))
										idEv = CNullI(re("EVENT_ID"))
										dtS = CNullD(re("STARTTIME"))
										dtE = CNullD(re("ENDTIME"))
										If (dtS.Year > 1990) AndAlso (dtE.Year > 1990) Then
											Dim oS, oE, minS, minE As Integer
											oS = dtS.Hour
											oE = dtE.Hour
											minS = dtS.Minute
											minE = dtE.Minute
											' Clipping at hour level: a recording that started on
											' another day is marked only in its end hour, and one
											' that ends after this day only in its start hour.
											If (dtS.Day <> giorno) OrElse (dtS.Month <> mese) Then
												oS = oE
												minS = 0
											ElseIf (dtE.Day > giorno) OrElse (dtE.Month <> mese) Then
												oE = oS
												minE = 60
											End If

											If n = 0 Then
												For c As Integer = 0 To 1
													If c = 0 OrElse (c = 1 AndAlso oS <> oE) Then
														' The "hour idEv" key stops a lane from being filled
														' twice. The plain hour key stops a second hot spot
														' when several event types share an hour.
														If h(IIf(c = 0, oS & " " & idEv, oE & " " & idEv)) Is Nothing Then
															Dim px, py, pyOra As Integer
															If (wi >= 768) OrElse (wi = 0) Then
																' Worked narrow case, hour 14 with event type 2: px
																' = 4*29+14 = 130, pyOra = 40, py = 52, so the 29x6
																' block starts at y=56. In wide layout px = 14*29+14
																' = 420 and py = 12.
																px = CInt(IIf(c = 0, oS, oE) * maxR + (maxR \ 2))
																pyOra = 0
																py = idEv * ((y - 4) \ 6)
															Else
																px = CInt((IIf(c = 0, oS, oE) Mod 10) * maxR + (maxR \ 2))
																pyOra = CInt((IIf(c = 0, oS, oE) \ 10) * y)
																py = pyOra + idEv * ((y - 4) \ 6)
															End If
															' Event types without an entry in EventBrush are
															' filled with eBrush, which uses ColFill.
															If (EventBrush.Length > idEv) Then
																G.FillRectangle(EventBrush(idEv), px, 4 + py, maxR, (y - 4) \ 6)
															Else
																G.FillRectangle(eBrush, px, 4 + py, maxR, (y - 4) \ 6)
															End If
															If h(IIf(c = 0, oS, oE)) Is Nothing Then
																Dim HS As New RectangleHotSpot()
																CofRectHS(HS,
																	px,
																	pyOra,
																	px + maxR,
																	pyOra + y,
																	IIf(c = 0, oS, oE),
																	"javascript:H=" & IIf(c = 0, oS, oE) & ";VerSelVideo();")
																imSel.HotSpots.Add(HS)
															End If
															h(IIf(c = 0, oS & " " & idEv, oE & " " & idEv)) = IIf(c = 0, oS, oE)
															h(IIf(c = 0, oS, oE)) = IIf(c = 0, oS, oE)
														End If
													End If
												Next
											End If
										End If
									Next

								Next

							End If

							' Draws 25 labels, 0 to 24, so the last tick closes hour 23. Each
							' number is printed four times in black at 1 px offsets and once in
							' yellow in the centre, which gives it an outline.
							For eleOra As Integer = 0 To 24
								Dim xx, yy As Integer
								If (wi >= 768) OrElse (wi = 0) Then
									xx = (eleOra * maxR) + (maxR \ 2)
									yy = 0
								Else
									xx = (eleOra Mod 10) * maxR + (maxR \ 2)
									yy = (eleOra \ 10) * y
								End If
								' In narrow layout only ticks 0 to 10 draw vertical lines. Those
								' lines span the full height, so they also mark the same positions
								' in the second and third rows.
								If (eleOra <= 10) OrElse (wi >= 768) Then
									G.FillRectangle(Brushes.Gray, xx, 0, 1, res.Height)
									G.FillRectangle(Brushes.Black, xx, 0, 1, 4)
								End If
								G.DrawString(eleOra, font2, Brushes.Black, New Rectangle(xx - maxR \ 2 - 1, yy + 6, maxR, y - 5), sf)
								G.DrawString(eleOra, font2, Brushes.Black, New Rectangle(xx - maxR \ 2, yy + 5, maxR, y - 5), sf)
								G.DrawString(eleOra, font2, Brushes.Black, New Rectangle(xx - maxR \ 2 + 1, yy + 6, maxR, y - 5), sf)
								G.DrawString(eleOra, font2, Brushes.Black, New Rectangle(xx - maxR \ 2, yy + 7, maxR, y - 5), sf)
								G.DrawString(eleOra, font2, Brushes.Yellow, New Rectangle(xx - maxR \ 2, yy + 6, maxR, y - 5), sf)

								' In narrow layout hours 10 and 20 are also drawn at the right end
								' of the row above (x = 10*29+14 = 304), so each row shows both
								' its first and last hour.
								If (wi < 768) AndAlso (eleOra Mod 10 = 0) AndAlso (eleOra <> 0) Then
									xx = ((eleOra - 1) Mod 10 + 1) * maxR + (maxR \ 2)
									yy = ((eleOra - 1) \ 10) * y
									If (eleOra <= 10) Then
										G.FillRectangle(Brushes.Gray, xx, 0, 1, res.Height)
										G.FillRectangle(Brushes.Black, xx, 0, 1, 4)
									End If
									G.DrawString(eleOra, font2, Brushes.Black, New Rectangle(xx - maxR \ 2 - 1, yy + 6, maxR, y - 5), sf)
									G.DrawString(eleOra, font2, Brushes.Black, New Rectangle(xx - maxR \ 2, yy + 5, maxR, y - 5), sf)
									G.DrawString(eleOra, font2, Brushes.Black, New Rectangle(xx - maxR \ 2 + 1, yy + 6, maxR, y - 5), sf)
									G.DrawString(eleOra, font2, Brushes.Black, New Rectangle(xx - maxR \ 2, yy + 7, maxR, y - 5), sf)
									G.DrawString(eleOra, font2, Brushes.Yellow, New Rectangle(xx - maxR \ 2, yy + 6, maxR, y - 5), sf)
								End If
							Next

							If (wi >= 768) OrElse (wi = 0) Then
								G.FillRectangle(Brushes.Black, maxR \ 2, 3, maxOre * maxR, 1)
							Else
								G.FillRectangle(Brushes.Black, maxR \ 2, 3, 10 * maxR, 1)
							End If

							If evC IsNot Nothing Then
								' Limits events to the chart's day. The dates use invariant
								' formatting inside # delimiters, as DataView filter expressions
								' expect, so the local culture cannot change the literal.
								evC.RowFilter = String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, _
														  "(DataOraEv>=#{0}# AND DataOraEv<#{1}#)", _
														  New Date(anno, mese, giorno, 0, 0, 0), _
														  New Date(anno, mese, giorno, 0, 0, 0).AddDays(1))
								If Not IpCameraInit.IPCamere Is Nothing AndAlso IpCameraInit.IPCamere.Count > 0 AndAlso _
								  evC.Count > 0 Then

									For Each re As DataRowView In evC
										Dim dt As Date
										Dim idEv, evID As Integer

										dt = CNullD(re("DataOraEv"))
										idEv = CNullI(re("EventoID"))
										evID = CNullI(re("ID"))

										Dim camI As ICameraIP = IpCameraInit.IPCamere(camid)
										If Not camI Is Nothing Then
											Dim zAssoc As Long = -1
											Dim aAss As Long = CNullL(camI.CameraRow("AreeAssoc"))
											Dim zonAss As Long = CNullL(camI.CameraRow("ZoneAssoc"))

											' Picks the bitmask that decides visibility. Motion
											' events need none because they are matched by id,
											' alarm and tamper events use AreeAssoc, and every
											' other event uses ZoneAssoc.
											Select Case idEv
												Case Eventi.Motion
													zAssoc = 0
												Case Eventi.Allarme, Eventi.Manomissione
													zAssoc = aAss
												Case Else
													zAssoc = zonAss
											End Select

											Dim visibile As Boolean = False

											If idEv = Eventi.Motion Then
												visibile = (camid = evID)
											Else
												' An event is visible when bit evID of the mask is
												' set. With a mask of 5 (binary 101), ids 0 and 2
												' show and id 1 does not.
												visibile = ((zAssoc And 1L << evID) = (1L << evID))
											End If
											If visibile Then
												Dim px As Integer
												Dim py As Integer
												If (wi >= 768) OrElse (wi = 0) Then
													' Markers sit at the fractional hour. 14:30 in wide
													' layout gives px = Int(14.5*29 + 14.5) = 435; in
													' narrow layout it gives Int(4.5*29 + 14.5) = 145 on
													' the second row.
													px = Int((dt.Hour + dt.Minute / 60) * maxR + maxR / 2)
													py = idEv * ((y - 4) \ 6)
												Else
													px = Int(((dt.Hour + dt.Minute / 60) Mod 10) * maxR + maxR / 2)
													py = Int((dt.Hour + dt.Minute / 60) / 10) * y + idEv * ((y - 4) \ 6)
												End If
												If (EventBrush.Length > idEv) Then
													G.FillRectangle(EventBrush(idEv), px, 4 + py, 8, (y - 4) \ 6)
												Else
													G.FillRectangle(eBrush, px, 4 + py, 8, (y - 4) \ 6)
												End If
												' Manual log entries get a white border so they
												' stand apart from the black-bordered markers.
												If idEv = Eventi.LogManuali Then
													G.DrawRectangle(Pens.White, px, 4 + py, 8, (y - 4) \ 6)
												Else
													G.DrawRectangle(Pens.Black, px, 4 + py, 8, (y - 4) \ 6)
												End If
											End If
										End If
									Next

								End If
							End If

							G.DrawRectangle(Pens.White, 0, 0, res.Width - 1, res.Height - 1)

						End Using
					End Using
				End Using
			End Using
			Return res

		End If
		Return Nothing
	End Function

	''' <summary>
	''' Same cache scheme as the day chart, with the hour placed after the camera:
	''' camera_hour_day_month_year_layout.
	''' </summary>
	Private Function DisegnaRisultatiOra(ByVal cam As Integer, ByVal ora As Integer, ByVal giorno As Integer, ByVal mese As Integer, ByVal anno As Integer, ByVal w As Integer) As clsImageCache
		Dim ris As clsImageCache

		If Sessioni Is Nothing Then Sessioni = New Hashtable()

		ris = CType(Sessioni(cam & "_" & ora & "_" & giorno & "_" & mese & "_" & anno & "_" & IIf((w < 768) AndAlso (w <> 0), 0, 8)), clsImageCache)
		If ris Is Nothing Then
			ris = New clsImageCache(cam & "_" & ora & "_" & giorno & "_" & mese & "_" & anno & "_" & IIf((w < 768) AndAlso (w <> 0), 0, 8), Sessioni, 60)
		End If

		If ris.immMap IsNot Nothing Then
			ris.RestartTimer()
			Return ris
		End If

		ris.immMap = New ImageMap
		ris.imm = CreaBitmapRisultatiOra(ris.immMap, cam, ora, giorno, mese, anno, w)

		ris.immMap.ImageUrl = String.Empty

		Return ris
	End Function
	''' <summary>
	''' Draws the 60-minute chart for one hour. Recording bars and event markers go onto one
	''' continuous strip, which is then copied onto the output, either as one wide row or as six
	''' 10-minute rows, with minute labels and ticks added. Every recording also becomes a hot spot
	''' that starts its playback.
	''' </summary>
	Private Function CreaBitmapRisultatiOra(ByRef imSel As ImageMap, ByVal camid As Integer, ByVal ora As Integer, ByVal giorno As Integer, ByVal mese As Integer, ByVal anno As Integer, ByVal wi As Integer) As Bitmap
		If recs Is Nothing Then
			CaricaDatiRecs(camid, giorno, mese, anno)
		End If

		If (ora >= 0) AndAlso (giorno > 0) AndAlso (mese > 0) AndAlso (anno > 1990) Then
			Dim y As Integer = 40
			Dim maxPer As Integer
			maxPer = 60
			Dim res As Bitmap
			Dim maxR As Integer = 29

			' Wide layout uses 13 px per minute, giving 61*13 = 793 x 44. Narrow layout keeps 29
			' px and puts 10 minutes in each of 6 rows, giving 319x244.
			If (wi >= 768) OrElse (wi = 0) Then
				maxR = 13
				res = New Bitmap(maxPer * maxR + maxR, y + 4, PixelFormat.Format24bppRgb)
			Else
				res = New Bitmap(10 * maxR + maxR, ((maxPer - 1) \ 10 + 1) * y + 4, PixelFormat.Format24bppRgb)
			End If

			Using font2 As New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.Point)
				Using G As Graphics = Graphics.FromImage(res)
					Using sf As New StringFormat()
						' The fallback brush is EventBrush(0), so EventBrush needs at least one
						' entry.
						Dim eBrush As Brush = EventBrush(0)
						sf.Alignment = StringAlignment.Center
						sf.LineAlignment = StringAlignment.Center

						G.Clear(sfondo)
						G.SmoothingMode = SmoothingMode.HighQuality
						G.InterpolationMode = InterpolationMode.HighQualityBicubic
						G.PixelOffsetMode = PixelOffsetMode.Default

						' resScan holds all 60 minutes in one row, 60*maxR wide, so bars and
						' events are placed by minute alone. The split into layout rows happens
						' only when the strip is copied.
						Using resScan As New Bitmap(maxPer * maxR, y, PixelFormat.Format24bppRgb)
							Using setOneMin As Graphics = Graphics.FromImage(resScan)
								setOneMin.Clear(sfondo)
								setOneMin.SmoothingMode = SmoothingMode.HighQuality
								setOneMin.InterpolationMode = InterpolationMode.HighQualityBicubic
								setOneMin.PixelOffsetMode = PixelOffsetMode.Default

								If Not recs Is Nothing AndAlso recs.Count > 0 Then

									For Each re As DataRowView In recs
										Dim dtS, dtE As Date
										Dim idCam, idEv As Integer

										idCam = CNullI(re("CAMERA_ID"))
										dtS = CNullD(re("STARTTIME"))
										dtE = CNullD(re("ENDTIME"))
										idEv = CNullI(re("EVENT_ID"))

										If (dtS.Year > 1990) AndAlso (dtE.Year > 1990) Then
											Dim oS, oE, oP As Integer
											' The previous hour wraps from 0 to 23, so a recording
											' from 23:50 to 0:10 is included in the chart for hour
											' 0.
											oP = ora - 1
											If oP = -1 Then oP = 23
											If (dtS.Hour = ora) OrElse ((dtS.Hour = oP) AndAlso (dtE.Hour = ora)) Then
												oS = dtS.Hour
												oE = dtE.Hour
												Dim minS As Double = dtS.Minute + dtS.Second / 60
												Dim minE As Double = dtE.Minute + dtE.Second / 60
												'dtS >= dataora
												'dtS < dataora + 1 Ora
												If (dtS.Hour <> ora) OrElse (dtS.Day <> giorno) Then
													oS = oE
													minS = 0
												ElseIf (dtE.Hour > ora) OrElse (dtE.Day <> giorno) Then
													oE = oS
													minE = 60
												End If

												' Bars run from minS*maxR to minE*maxR and are at
												' least 4 px wide. In wide layout, 14:05:30 to
												' 14:07:00 gives x 71 to 91.
												Dim sMin As Integer = Int(minS * maxR)
												Dim eMin As Integer = Int(minE * maxR)
												If (eMin - sMin) < 4 Then eMin = sMin + 4
												If (EventBrush.Length > idEv) Then
													setOneMin.FillRectangle(EventBrush(idEv), sMin, 4, eMin - sMin, y - 4)
												Else
													setOneMin.FillRectangle(eBrush, sMin, 4, eMin - sMin, y - 4)
												End If
												Dim HS As New RectangleHotSpot()
												' Wide hot spots are shifted by maxR/2 because the
												' strip is drawn at x = maxR\2 on the output. The
												' tooltip shows the HH:mm:ss range, and the link
												' sets recid, stime and etime, then calls Start().
												If (wi >= 768) OrElse (wi = 0) Then
													Call CofRectHS(HS,
															Int((minS * maxR) + maxR / 2),
															4,
															Math.Ceiling((minE * maxR) + maxR / 2),
															4 + y,
															dtS.ToString("HH:mm:ss") & " - " & dtE.ToString("HH:mm:ss"),
															"javascript:recid='" & re("RECORDING_ID").ToString() & "';stime=" & dtS.ToFileTime.ToString() & ";etime=" & dtE.ToFileTime.ToString() & ";Start();")
													imSel.HotSpots.Add(HS)
												Else
													' In narrow layout, a range that crosses a 10-minute
													' row is split into two hot spots. For minutes 8 to
													' 13, the first covers x 246 to 305 on row 0, ending
													' just before minute 10 (9.99). The second covers x
													' 14 to 102 on row 1, starting just after that row
													' begins.
													Dim maxMin As Double = minE
													'  [x]  = parte intera inferiore

													If Int(minS / 10) <> Int(minE / 10) Then
														maxMin = (minS \ 10 + 1) * 10 - 0.01
													End If

													Call CofRectHS(HS,
														Int((minS Mod 10) * maxR + maxR / 2),
														Int(minS / 10) * y + 5,
														Math.Ceiling((maxMin Mod 10) * maxR + maxR / 2),
														Int(minS / 10) * y + y,
														dtS.ToString("HH:mm:ss") & " - " & dtE.ToString("HH:mm:ss"),
														"javascript:recid='" & re("RECORDING_ID").ToString() & "';stime=" & dtS.ToFileTime.ToString() & ";etime=" & dtE.ToFileTime.ToString() & ";Start();")
													imSel.HotSpots.Add(HS)

													If Int(minS / 10) <> Int(minE / 10) Then
														HS = New RectangleHotSpot

														maxMin = (Int(minE / 10) - 1) * 10 + 0.01
														Call CofRectHS(HS,
														  Int((maxMin Mod 10) * maxR + maxR / 2),
														  Int(minE / 10) * y + 5,
														  Math.Ceiling((minE Mod 10) * maxR + maxR / 2),
														  Int(minE / 10) * y + y,
														  dtS.ToString("HH:mm:ss") & " - " & dtE.ToString("HH:mm:ss"),
														  "javascript:recid='" & re("RECORDING_ID").ToString() & "';stime=" & dtS.ToFileTime.ToString() & ";etime=" & dtE.ToFileTime.ToString() & ";Start();")
														imSel.HotSpots.Add(HS)

													End If
												End If

											End If
										End If
									Next

								End If

								' The gradient is painted over the whole strip after the recording
								' bars, so it lies on top of them; event markers are drawn after
								' it.
								Dim rOrG As New Rectangle(0, 0, resScan.Width, resScan.Height)
								Using g1 As LinearGradientBrush = New LinearGradientBrush(rOrG, _
																	   SovraBianco1, _
																	   SovraBianco2, _
																	   LinearGradientMode.Vertical)
									setOneMin.FillRectangle(g1, 0, 0, resScan.Width, resScan.Height)
								End Using

								If evC IsNot Nothing Then
									' Same visibility rules as the day chart, with the filter
									' narrowed to this single hour.
									evC.RowFilter = String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, _
															  "(DataOraEv>=#{0}# AND DataOraEv<#{1}#)", _
															  New Date(anno, mese, giorno, ora, 0, 0), _
															  New Date(anno, mese, giorno, ora, 0, 0).AddHours(1))
									If Not IpCameraInit.IPCamere Is Nothing AndAlso IpCameraInit.IPCamere.Count > 0 AndAlso _
									  evC.Count > 0 Then

										For Each re As DataRowView In evC
											Dim dt As Date
											Dim idEv, evID As Integer
											dt = CNullD(re("DataOraEv"))
											idEv = CNullI(re("EventoID"))
											evID = CNullI(re("ID"))

											Dim camI As ICameraIP = IpCameraInit.IPCamere(camid)
											If Not camI Is Nothing Then
												Dim zAssoc As Long = -1
												Dim aAss As Long = CNullL(camI.CameraRow("AreeAssoc"))
												Dim zonAss As Long = CNullL(camI.CameraRow("ZoneAssoc"))

												Select Case idEv
													Case Eventi.Motion
														zAssoc = 0
													Case Eventi.Allarme, Eventi.Manomissione
														zAssoc = aAss
													Case Else
														zAssoc = zonAss
												End Select

												Dim visibile As Boolean = False

												If idEv = Eventi.Motion Then
													visibile = (camid = evID)
												Else
													visibile = ((zAssoc And 1L << evID) = (1L << evID))
												End If
												If visibile Then

													Dim py As Integer = idEv * ((y - 4) \ 6)
													' The event x position is minutes plus the seconds
													' fraction, times maxR. No margin is added here
													' because the strip is offset when it is copied.
													Dim px As Integer = Int((dt.Minute + dt.Second / 60) * maxR)
													If (EventBrush.Length > idEv) Then
														setOneMin.FillRectangle(EventBrush(idEv), px, 4 + py, 8, (y - 4) \ 6)
													Else
														setOneMin.FillRectangle(eBrush, px, 4 + py, 8, (y - 4) \ 6)
													End If
													If idEv = Eventi.LogManuali Then
														setOneMin.DrawRectangle(Pens.White, px, 4 + py, 8, (y - 4) \ 6)
													Else
														setOneMin.DrawRectangle(Pens.Black, px, 4 + py, 8, (y - 4) \ 6)
													End If
												End If
											End If
										Next

									End If
								End If
							End Using

							' Wide layout copies the strip once at x = maxR\2. Narrow layout
							' copies six source slices, each 10*maxR wide, with slice i going to
							' row i.
							If (wi >= 768) OrElse (wi = 0) Then
								G.DrawImage(resScan, CInt(Int(maxR / 2)), 0, New Rectangle(0, 0, resScan.Width, resScan.Height), GraphicsUnit.Pixel)
							Else
								For i As Integer = 0 To 5
									G.DrawImage(resScan, CInt(Int(maxR / 2)), i * y, New Rectangle(i * maxR * 10, 0, 10 * maxR, resScan.Height), GraphicsUnit.Pixel)
								Next
							End If
						End Using

						' Wide layout labels 0 to 50 every 130 px, centred on the ticks. In narrow
						' layout each row shows i*10 at its left and (i+1)*10 at its right, so the
						' third row reads 20 to 30.
						For i As Integer = 0 To 5
							Dim xt, yt As Integer
							If (wi >= 768) OrElse (wi = 0) Then
								xt = i * 10 * maxR - CInt(Int(maxR / 2))
								yt = 0
							Else
								xt = -CInt(Int(maxR / 2))
								yt = i * y
							End If
							G.DrawString(i * 10, font2, Brushes.Black, New Rectangle(xt - 1, 6 + yt, 2 * maxR, y), sf)
							G.DrawString(i * 10, font2, Brushes.Black, New Rectangle(xt, 5 + yt, 2 * maxR, y), sf)
							G.DrawString(i * 10, font2, Brushes.Black, New Rectangle(xt + 1, 6 + yt, 2 * maxR, y), sf)
							G.DrawString(i * 10, font2, Brushes.Black, New Rectangle(xt, 7 + yt, 2 * maxR, y), sf)
							G.DrawString(i * 10, font2, Brushes.Yellow, New Rectangle(xt, 6 + yt, 2 * maxR, y), sf)
							If (wi < 768) AndAlso (wi <> 0) Then
								G.DrawString((i + 1) * 10, font2, Brushes.Black, New Rectangle(10 * maxR + xt - 1, 6 + yt, 2 * maxR, y), sf)
								G.DrawString((i + 1) * 10, font2, Brushes.Black, New Rectangle(10 * maxR + xt, 5 + yt, 2 * maxR, y), sf)
								G.DrawString((i + 1) * 10, font2, Brushes.Black, New Rectangle(10 * maxR + xt + 1, 6 + yt, 2 * maxR, y), sf)
								G.DrawString((i + 1) * 10, font2, Brushes.Black, New Rectangle(10 * maxR + xt, 7 + yt, 2 * maxR, y), sf)
								G.DrawString((i + 1) * 10, font2, Brushes.Yellow, New Rectangle(10 * maxR + xt, 6 + yt, 2 * maxR, y), sf)
							End If
						Next

						' Draws ticks every 5 minutes, each spanning the full height: 13 across
						' the wide strip (0 to 60), and positions 0, 5 and 10 in narrow layout.
						For eleMin As Object = 0 To 10 * IIf((wi < 768) AndAlso (wi <> 0), 1, 6) Step 5
							G.FillRectangle(Brushes.Gray, eleMin * maxR + CInt(Int(maxR / 2)), 0, 1, res.Height)
							G.FillRectangle(Brushes.Black, eleMin * maxR + CInt(Int(maxR / 2)), 0, 2, 4)
						Next

						If (wi >= 768) OrElse (wi = 0) Then
							G.FillRectangle(Brushes.Black, maxR \ 2, 3, maxPer * maxR, 1)
						Else
							G.FillRectangle(Brushes.Black, maxR \ 2, 3, 10 * maxR, 1)
						End If

						G.DrawRectangle(Pens.White, 0, 0, res.Width - 1, res.Height - 1)

					End Using
				End Using
			End Using
			Return res

		End If
		Return Nothing
	End Function

	''' <summary>
	''' Turns hs into a navigate link with bounds (xT, yT) to (xB, yB), the given URL and tooltip.
	''' RectangleHotSpot is a class, so ByVal still updates the caller's object.
	''' </summary>
	Private Sub CofRectHS(ByVal hs As RectangleHotSpot, ByVal xT As Integer, ByVal yT As Integer, ByVal xB As Integer, ByVal yB As Integer, ByVal testo As String, ByVal url As String)
		hs.Top = yT
		hs.Left = xT
		hs.Bottom = yB
		hs.Right = xB
		hs.HotSpotMode = HotSpotMode.Navigate
		hs.NavigateUrl = url
		hs.AlternateText = testo
	End Sub
#Region "Wrapper Call Javascript"

#Region "PTZ"
	''' <summary>
	''' True when the camera exists and exposes a PTZ panel.
	''' </summary>
	Public Function isPTZ(ByVal camid As Integer) As Boolean
		Return Not GetPnlPTZ(camid) Is Nothing
	End Function

	''' <summary>
	''' Builds one line per preset that has a numeric key and a name, in the form
	''' PTZ_PRESET_GET='key,name', separated by line feeds. For a camera without PTZ, reading
	''' PresetList fails; the exception is logged and an empty string is returned.
	''' </summary>
	Public Function GetPresetList(ByVal camid As Integer) As String
		Dim result As String = String.Empty
		Try
			Dim ipt As iPTZ = GetPnlPTZ(camid)

			Dim h As SortedList = ipt.PresetList
			Dim de As DictionaryEntry

			If h.Count > 0 Then
				For Each de In h
					If IsNumeric(de.Key) AndAlso Not String.IsNullOrEmpty(de.Value) Then
						result &= String.Format("PTZ_PRESET_GET='{0},{1}'", de.Key, de.Value) & Chr(10)
					End If
				Next
			End If

		Catch ex As Exception
			ShowInLog("HttpCameraListener:GetPresetList", ex, "Sistema", "Camere Service")
		End Try
		Return result
	End Function

	''' <summary>
	''' An empty or missing LCamere falls back to the global camera list. Here cam is a position for
	''' Cam(), while GetPresetListWebByID resolves a camera id through GetPnlPTZ.
	''' </summary>
	Public Function GetPresetListWeb(ByVal cam As Integer, ByVal LCamere As SortedListEx) As String
		Try
			If LCamere Is Nothing OrElse LCamere.Count = 0 Then LCamere = IpCameraInit.IPCamere
			Dim ipt As iPTZ = Nothing

			Dim h As SortedListEx = LCamere
			If Not h Is Nothing AndAlso Not h.Cam(cam) Is Nothing Then
				ipt = CType(h.Cam(cam).GetPnlPTZ, iPTZ)
			End If

			If Not ipt Is Nothing Then
				Return ipt.PresetListWeb
			End If
		Catch ex As Exception
			ShowInLog("HttpCameraListener:GetPresetListWeb", ex, "Sistema", "Camere Service")
		End Try
		Return String.Empty
	End Function

	Public Function GetPresetListWebByID(ByVal camid As Integer) As String
		Try
			Dim ipt As iPTZ = GetPnlPTZ(camid)
			If Not ipt Is Nothing Then
				Return ipt.PresetListWeb
			End If
		Catch ex As Exception
			ShowInLog("HttpCameraListener:GetPresetListWeb", ex, "Sistema", "Camere Service")
		End Try
		Return String.Empty
	End Function
	''' <summary>
	''' Returns Nothing when the camera list or the camera is missing, or after a logged exception.
	''' All PTZ wrappers below rely on that and do nothing for non-PTZ cameras.
	''' </summary>
	Private Function GetPnlPTZ(ByVal camid As Integer) As iPTZ
		Try
			Dim h As SortedListEx = IpCameraInit.IPCamere
			If Not h Is Nothing AndAlso Not h(camid) Is Nothing Then
				Dim ipc As ICameraIP = h(camid)
				Return ipc.GetPnlPTZ
			End If
		Catch ex As Exception
			ShowInLog("HttpCameraListener:GetPnlPTZ", ex, "Sistema", "Camere Service")
		End Try
		Return Nothing
	End Function
	Private Sub MoveHome(ByVal camid As Integer)
		Dim ipt As iPTZ = GetPnlPTZ(camid)
		If Not ipt Is Nothing Then
			ipt.MoveHome()
		End If
	End Sub
	Private Sub PresetGo(ByVal key As String, ByVal camid As Integer)
		Dim ipt As iPTZ = GetPnlPTZ(camid)
		If Not ipt Is Nothing Then
			ipt.PresetGo(key)
		End If
	End Sub
	Private Sub PresetSet(ByVal key As String, ByVal camid As Integer, ByVal nome As String)
		Dim ipt As iPTZ = GetPnlPTZ(camid)
		If Not ipt Is Nothing Then
			ipt.PresetSet(key, nome)
		End If
	End Sub
	Private Sub MovePtz(ByVal camid As Integer, ByVal cmd As iPTZ.PTZ_MOVE_OPERATION, ByVal speedPan As Integer, ByVal speedTilt As Integer)
		Dim ipt As iPTZ = GetPnlPTZ(camid)
		If Not ipt Is Nothing Then
			ipt.MovePTZ(cmd, speedPan, speedTilt)
		End If
	End Sub
	Private Sub Zoom(ByVal camid As Integer, ByVal cmd As iPTZ.PTZ_ZOOM_OPERATION, ByVal speed As Integer)
		Dim ipt As iPTZ = GetPnlPTZ(camid)
		If Not ipt Is Nothing Then
			ipt.Zoom(cmd, speed)
		End If
	End Sub
#End Region

#Region "Video Compositore"
	''' <summary>
	''' Hands the numeric format directly to the camera's Comando.
	''' </summary>
	Private Sub setAnalogVideoFormat(ByVal camid As Integer, ByVal format As Integer)
		Dim h As SortedListEx = IpCameraInit.IPCamere
		If Not h Is Nothing AndAlso Not h(camid) Is Nothing Then
			Dim ipc As ICameraIP = h(camid)
			ipc.Comando(format)
		End If
	End Sub
#End Region

#Region "Telecamere"
	''' <summary>
	''' Builds the parameter table for CamereManager: the camera id, RaiseOnly set to True and the
	''' DELETE flag.
	''' </summary>
	Private Sub DeleteCam(ByVal camid As Integer)
		Dim h As New Hashtable
		h.Add("CAMERA_ID", camid)
		h.Add("RaiseOnly", True)
		h.Item("DELETE") = True
		CamereManager.DeleteIPCamera(h)
	End Sub
	''' <summary>
	''' Same parameter shape as DeleteCam, without the DELETE flag.
	''' </summary>
	Private Sub InsertCam(ByVal camid As Integer)
		Dim h As New Hashtable
		h.Add("CAMERA_ID", camid)
		h.Add("RaiseOnly", True)
		CamereManager.InsertIPCamera(h)
	End Sub

	''' <summary>
	''' RIAVVIA carries the caller's choice to CamereManager.UpdateIPCamera alongside the camera id
	''' and RaiseOnly.
	''' </summary>
	Private Sub ChangeCam(ByVal camid As Integer, ByVal riavvia As Boolean)
		Dim h As New Hashtable
		h.Add("CAMERA_ID", camid)
		h.Add("RIAVVIA", riavvia)
		h.Add("RaiseOnly", True)
		CamereManager.UpdateIPCamera(h)

	End Sub

	''' <summary>
	''' Sends "ResetPresetZona" to the camera; any error is ignored.
	''' </summary>
	Private Sub PresetZ(ByVal camid As Integer)
		Try
			Dim h As SortedListEx = IpCameraInit.IPCamere
			If Not h Is Nothing AndAlso Not h(camid) Is Nothing Then
				Dim ipc As ICameraIP = h(camid)
				ipc.Comando("ResetPresetZona")
			End If
		Catch ex As Exception
		End Try
	End Sub
#End Region

#Region "Registrazione"

	''' <summary>
	''' Toggles recording for the camera at position cam. If the state has the REC or SCANSIONE
	''' flag, recording stops; otherwise it starts. Nothing happens while the RecDirectory setting
	''' is empty.
	''' </summary>
	Private Sub ComandoRec(ByVal cam As Integer, ByVal LCamere As SortedListEx)
		Dim addmod As Boolean

		If LCamere Is Nothing OrElse LCamere.Count = 0 Then LCamere = IpCameraInit.IPCamere

		addmod = Not String.IsNullOrEmpty(CStr(Imposta.Item("RecDirectory")))

		Dim h As SortedListEx = LCamere
		If Not h Is Nothing AndAlso addmod Then
			Dim state As CamStateStruct = h.Cam(cam).camState
			If (state.stato And StatoIcone.REC) = StatoIcone.REC OrElse (state.stato And StatoIcone.SCANSIONE) = StatoIcone.SCANSIONE Then
				h.Cam(cam).StopRec()
			Else
				h.Cam(cam).AvviaRec()
			End If
		End If
	End Sub

	''' <summary>
	''' Same toggle as ComandoRec, with the camera chosen by id through the default indexer.
	''' </summary>
	Private Sub ComandoRecByID(ByVal camid As Integer)
		Dim addmod As Boolean

		addmod = Not String.IsNullOrEmpty(CStr(Imposta.Item("RecDirectory")))

		Dim h As SortedListEx = IpCameraInit.IPCamere
		If Not h Is Nothing AndAlso Not h(camid) Is Nothing AndAlso addmod Then
			Dim state As CamStateStruct = h(camid).camState
			If (state.stato And StatoIcone.REC) = StatoIcone.REC OrElse (state.stato And StatoIcone.SCANSIONE) = StatoIcone.SCANSIONE Then
				h(camid).StopRec()
			Else
				h(camid).AvviaRec()
			End If
		End If
	End Sub

	''' <summary>
	''' Starts recording only when a recording directory is configured.
	''' </summary>
	Private Sub ComandoRecStart(ByVal camid As Integer)
		Dim addmod As Boolean

		addmod = Not String.IsNullOrEmpty(CStr(Imposta.Item("RecDirectory")))

		Dim h As SortedListEx = IpCameraInit.IPCamere
		If Not h Is Nothing AndAlso Not h(camid) Is Nothing AndAlso addmod Then
			h(camid).AvviaRec()
		End If
	End Sub

	''' <summary>
	''' Stopping does not check RecDirectory, so recording can still be stopped after that setting
	''' is cleared.
	''' </summary>
	Private Sub ComandoRecStop(ByVal camid As Integer)
		Dim h As SortedListEx = IpCameraInit.IPCamere
		If Not h Is Nothing AndAlso Not h(camid) Is Nothing Then
			Dim ipc As ICameraIP = h(camid)
			ipc.StopRec()
		End If
	End Sub

	Private Sub ComandoRestartCam(ByVal camid As Integer)
		Dim h As SortedListEx = IpCameraInit.IPCamere
		If Not h Is Nothing AndAlso Not h(camid) Is Nothing Then
			Dim ipc As ICameraIP = h(camid)
			ipc.Riavvia()
		End If
	End Sub

#End Region
#End Region

#Region "Image And Maps Function"
	''' <summary>
	''' Returns only the map markup for a grid of camera tiles. Each hot spot runs
	''' cam=n;chQuad(1);SendSync() for its camera. An empty string is returned once CloseAll has
	''' run.
	''' </summary>
	Public Function ListCamImageMap_ProcessRequest(ByVal link As String, ByVal cami As Integer, ByVal quad As Integer, ByVal _ris As String, ByVal LCamere As SortedListEx) As String
		If Disposed Then Return String.Empty
		If LCamere Is Nothing OrElse LCamere.Count = 0 Then LCamere = IpCameraInit.IPCamere
		Dim r As String
		Dim sb As New StringBuilder
		Dim rig, col As Integer
		Try
			Try
				' Throwing here jumps to the inner catch, which writes a "no cameras found" div.
				If IpCameraInit.bInInitCam OrElse LCamere Is Nothing Then Throw New Exception
				Dim resolution As New Size(320, 240)
				' The size comes from the request's ris value, for example "640x480". Each side
				' must be above 10; otherwise 320x240 is kept.
				If Not String.IsNullOrEmpty(_ris) AndAlso _ris.ToString.ToLower.Contains("x") Then
					Dim res() As String = context.Request.QueryString("ris").ToString.ToLower.Split("x"c)
					If CInt(Val(res(0))) > 10 AndAlso CInt(Val(res(1))) > 10 Then resolution = New Drawing.Size(Val(res(0)), Val(res(1)))
				End If
				If quad <= 0 Then quad = 1
				Dim h As SortedListEx = LCamere
				' For quad 4 at 640x480: rig=2, col=2 and tiles are 320x240. With cami=8, camera
				' 11 has x=3 and gets top 240, left 320.
				Dim s As Drawing.Size = ElemQuadSize(resolution, quad, rig, col)
				Using immap As New ImageMap
					Using w As New StringWriter(sb)
						Using w1 As New HtmlTextWriter(w)
							For cam = cami To cami + quad - 1
								Dim x As Integer
								x = cam - cami
								Try
									' Positions beyond the list or without a camera get no hot
									' spot. An error on one tile is logged and the loop continues.
									If Not h Is Nothing AndAlso h.Count > cam AndAlso Not h.Cam(cam) Is Nothing Then
										Dim rect As New RectangleHotSpot
										rect.Top = (x \ col) * s.Height
										rect.Left = (x Mod col) * s.Width
										rect.Bottom = rect.Top + s.Height
										rect.Right = rect.Left + s.Width
										rect.HotSpotMode = HotSpotMode.Navigate
										rect.NavigateUrl = String.Format("javascript:cam={0};chQuad(1);SendSync();", cam)
										rect.AlternateText = h.Cam(cam).CameraName
										immap.HotSpots.Add(rect)
									End If
								Catch ex As Exception
									ShowInLog("HttpCameraListener:ListCamHtml_ProcessRequest-For cam As Integer", ex, "Sistema", "Camere Service")
								End Try
							Next
							immap.RenderControl(w1)
						End Using
					End Using
				End Using
			Catch ex As Exception
				sb.Append("<div align='center' style='line-heigth:50px;vertical-align:middle;'>Nessuna telecamera trovata!</div>")
			End Try
		Catch ex As Exception
			ShowInLog("HttpCameraListener:ListCamImageMap_ProcessRequest", ex, "Sistema", "Camere Service")
		End Try
		r = sb.ToString
		Try
			' Keeps markup only from "<map " onward. When that tag is absent, as with the fallback
			' div, the result is an empty string.
			Dim pos As Integer = r.IndexOf("<map ")
			If pos > 0 Then
				r = r.Substring(pos)
			Else
				r = String.Empty
			End If
		Catch ex As Exception
		End Try
		Return r
	End Function

	''' <summary>
	''' Builds one icon div per camera position. The selected position gets the nomcamsel class, and
	''' onclick passes the camera id and position to SelCam.
	''' </summary>
	Public Function ListaAllCamFloat(ByVal LCamere As SortedListEx, ByVal cam As Integer) As String
		If LCamere Is Nothing OrElse LCamere.Count = 0 Then LCamere = IpCameraInit.IPCamere
		Dim r As String = String.Empty
		Dim h As SortedListEx
		If Not (IpCameraInit.bInInitCam OrElse LCamere Is Nothing) Then
			h = LCamere
			For n As Integer = 0 To h.Count - 1
				Dim p As ICameraIP = h.Cam(n)
				If Not p Is Nothing Then
					r &= "<div class=""icocamera" & IIf(cam = n, " nomcamsel", String.Empty) & """ onclick=""SelCam(" & p.CameraID & "," & n & ")"" camid=""nomecam" & p.CameraID & """ id=""ic" & n & """ cam=""" & n & """ ><div id=""nomecam" & p.CameraID & """ class=""nomecamera"">" & p.CameraName & "</div></div>"
				End If
			Next
		End If
		If r <> String.Empty Then
			Return r
		End If
		Return "<div>Nessuna telecamera presente.</div>"
	End Function

#End Region

#Region "Streaming Function"
	''' <summary>
	''' Streams JPEG frames as multipart/x-mixed-replace until the connection's chiudi flag is set,
	''' CloseAll runs, or a write fails. Each frame comes from one source: session playback, a
	''' composed multi-camera view, one camera, or an error image. The connection entry is removed
	''' when the loop ends.
	''' </summary>
	Public Sub MJPEG_ProcessRequest(ByVal LCamere As SortedListEx)
		If Disposed Then Exit Sub
		Dim col, rig As Integer
		Try
			If LCamere Is Nothing OrElse LCamere.Count = 0 Then LCamere = IpCameraInit.IPCamere

			context.Response.StatusCode = 200

			Dim ascii As New ASCIIEncoding()

			context.Response.Headers("Cache-Control") = "No-cache"
			context.Response.Headers("Pragma") = "no-cache"
			context.Response.Headers("Expires") = "0"


			' ApplicaComando must leave a Dati entry under the returned key; the initial
			' resolution is read from it.
			Dim nconn As String = ApplicaComando(context.Request.QueryString, True, LCamere)
			Dim resolution As Size = CType(Connessioni(nconn), Dati).ris

			If IpCameraInit.bInInitCam OrElse LCamere Is Nothing Then
				Dim myerrdata As Byte() = Utility.createBMP(resolution, "Nessuna telecamera trovata." & vbCrLf & vbCrLf & DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss"))
				Dim tmphead As Byte()
				Try
					context.Response.ContentType = "multipart/x-mixed-replace; boundary=--recordia"
					' Each part is CRLF, the boundary, the content type, Content-Length, and a
					' blank line, followed by the JPEG bytes.
					tmphead = ascii.GetBytes(String.Concat(vbCrLf, "--recordia", vbCrLf, "Content-Type: image/jpeg", vbCrLf, "Content-Length: ", myerrdata.Length, vbCrLf, vbCrLf))
					context.Response.OutputStream.Write(tmphead, 0, tmphead.Length)
					context.Response.OutputStream.Write(myerrdata, 0, myerrdata.Length)
				Catch ex As Exception
				End Try
				Connessioni.Remove(nconn)
				Exit Sub
			End If
			' maxComp, read from MinJpgCompression, is the lower quality bound and minComp, from
			' MaxJpgCompression, the upper one. Quality starts at their midpoint, for example 30
			' and 80 give 55. A comp of 0 makes frames use the default JPEG encoder.
			Dim maxComp As Integer = CStrI(Imposta.Item("MinJpgCompression"))
			Dim minComp As Integer = CStrI(Imposta.Item("MaxJpgCompression"))
			Dim comp As Integer = (maxComp + minComp) \ 2
			Dim lastFrameDateTime As Date = Now
			Dim cams As Integer = 1
			Dim sw As New Stopwatch()
			Dim plays As String = CNullS(context.Request.QueryString("play"))
			Dim sid As String = CNullS(context.Request.QueryString("sID"))

			Dim chiudi As Boolean = False
			' chiudi is read under the table's SyncRoot lock so the read is serialised with other
			' readers of the flag.
			If Not CType(Connessioni(nconn), Dati) Is Nothing Then
				SyncLock Connessioni.SyncRoot
					chiudi = CType(Connessioni(nconn), Dati).chiudi
				End SyncLock
			End If

			While Not chiudi AndAlso Not Disposed
				If context.Response.ContentType Is Nothing Then context.Response.ContentType = "multipart/x-mixed-replace; boundary=--recordia"

				sw.Reset()
				sw.Start()
				' Re-read on every frame so that changes to the connection's Dati take effect on
				' the next one.
				resolution = CType(Connessioni(nconn), Dati).ris
				Try
					' The playback path needs both play and sID.
					If Not String.IsNullOrEmpty(plays) AndAlso Not String.IsNullOrEmpty(sid) Then
						Dim sessione As clsSessione
						sessione = CType(Sessioni(sid), clsSessione)
						If sessione Is Nothing Then
							sessione = New clsSessione(sid, Sessioni)
						End If
						If sessione.PlaybackCam Is Nothing Then
							sessione.InitPlayback(False)
						End If
						sessione.RestartTimer()
						Dim playb As IPlayback = sessione.PlaybackCam
						' Playback restarts on a background thread when the session's RecID
						' differs from the one this stream shows, or when PlayCom is 8. plays is
						' updated at once, so each change starts only one thread.
						If Not String.IsNullOrEmpty(sessione.RecID) AndAlso (sessione.RecID <> plays OrElse sessione.PlayCom = 8) Then
							sessione.dati = CType(Connessioni(nconn), Dati)
							sessione.PlayCom = 0
							plays = sessione.RecID
							Dim t As New Threading.Thread(AddressOf sessione.AvviaPlayback) With {.Name = "WebServer-Video-AvviaPlayback", .IsBackground = True}
							t.Start()
						Else
							' PlayCom codes: 1 stop, 2 play at normal rate, 3 pause, 4 and 5 pause
							' and step back or forward. 6 and 7 halve or double the rate, and 9
							' stops playback and marks this connection to close.
							If sessione.PlayCom = 1 Then
								'stop
								playb.Stop()
							ElseIf sessione.PlayCom = 9 Then
								playb.Stop()
								CType(Connessioni(nconn), Dati).chiudi = True
							ElseIf sessione.PlayCom = 2 Then
								'play
								playb.SetPlayRate(1)
								playb.Play(String.Empty, New Guid(sessione.RecID), Nothing)
							ElseIf sessione.PlayCom = 3 Then
								'pausa
								playb.Pause()
							ElseIf sessione.PlayCom = 4 Then
								'indietro
								playb.Pause()
								playb.StepIndietro()
							ElseIf sessione.PlayCom = 5 Then
								'avanti
								playb.Pause()
								playb.StepAvanti()
							ElseIf sessione.PlayCom = 6 Then
								'-
								Dim velo As Integer = Math.Round(Math.Log(playb.PlayRate, 2) - 1)
								If velo < -3 Then velo = -3
								playb.SetPlayRate(Math.Pow(2, velo))
							ElseIf sessione.PlayCom = 7 Then
								'+
								Dim velo As Integer = Math.Round(Math.Log(playb.PlayRate, 2) + 1)
								If velo > 3 Then velo = 3
								playb.SetPlayRate(Math.Pow(2, velo))
							ElseIf sessione.PlayCom > 16 AndAlso sessione.PlayCom < 24 Then
								'velocita
								playb.SetPlayRate(Math.Pow(2, sessione.PlayCom - 20))
							ElseIf sessione.PlayCom < 0 Then
								'setTime 
								playb.CurrentTime = playb.BeginTime.AddSeconds(Math.Abs(sessione.PlayCom + 1))
							End If
							' Reset so each command runs only once.
							sessione.PlayCom = 0
						End If

						' Adapts quality to the frame gap. A gap over 0.5 s (under 2 fps) lowers
						' comp by 5, and a gap giving 3 to 10 fps raises it by 5, always inside
						' the bounds. With bounds 30 and 80, a 0.2 s gap moves 55 to 60.
						If comp > 0 Then
							Dim temp As Double = (Now - lastFrameDateTime).TotalSeconds
							If temp <= 0 Then
								temp = 0.01
							End If
							If (1 / temp) < 2 Then
								If comp > maxComp Then
									comp -= 5
								End If
							End If
							If (1 / temp) > 3 And (1 / temp) < 10 Then
								If comp < minComp Then
									comp += 5
								End If
							End If
							If comp < maxComp Then comp = maxComp
							If comp > minComp Then comp = minComp
							lastFrameDateTime = Now
						End If

						Using memstream As MemoryStream = New MemoryStream()

							Using img As Bitmap = playb.LeggiImmagine(resolution)
								If comp > 0 Then
									Dim myEncoderParameter As New EncoderParameter(Imaging.Encoder.Quality, comp)
									Dim myEncoderParameters As New EncoderParameters(1)
									myEncoderParameters.Param(0) = myEncoderParameter
									img.Save(memstream, Utility.JpegCodecInfo, myEncoderParameters)
								Else
									img.Save(memstream, ImageFormat.Jpeg)
								End If
							End Using

							Try
								Dim imagebytes As Byte() = ascii.GetBytes(String.Concat(vbCrLf, "--recordia", vbCrLf, "Content-Type: image/jpeg", vbCrLf, "Content-Length: ", memstream.Length, vbCrLf, vbCrLf))
								context.Response.OutputStream.Write(imagebytes, 0, imagebytes.Length)

								memstream.WriteTo(context.Response.OutputStream)
							Catch ex As Exception
								' A failed write is taken as a client disconnect; the loop ends,
								' and the entry is removed after it.
								Exit While ' a qualche motivo il client si è disconesso
							End Try
						End Using
						' Exit Try skips the camera paths; the flush, close check and pacing below
						' still run.
						Exit Try
					End If
					If CType(Connessioni(nconn), Dati).quad > 1 Then

						Dim c As Integer = CType(Connessioni(nconn), Dati).cam
						Dim h As SortedListEx = LCamere
						cams = CType(Connessioni(nconn), Dati).quad
						If cams = 0 Then cams = 1
						Using m_resBip As New Bitmap(resolution.Width, resolution.Height)
							' ElemQuadSize fills its third argument with rows and its fourth with
							' columns, so here col holds rows and rig holds columns, and x Mod rig
							' is the column. For 4 cameras at 640x480, x=3 lands at (320, 240).
							Dim ris2 As Size = ElemQuadSize(resolution, cams, col, rig)

							If comp > 0 Then
								Dim temp As Double = (Now - lastFrameDateTime).TotalSeconds
								If temp <= 0 Then
									temp = 0.01
								End If
								If (1 / temp) < 2 Then
									If comp > maxComp Then
										comp -= 5
									End If
								End If
								If (1 / temp) > 3 And (1 / temp) < 10 Then
									If comp < minComp Then
										comp += 5
									End If
								End If
								If comp < maxComp Then comp = maxComp
								If comp > minComp Then comp = minComp
								lastFrameDateTime = Now
							End If
							For n As Integer = c To c + cams - 1
								Dim x As Integer = n - c ' contatore posizione nel quadro
								Try
									If Not h Is Nothing AndAlso h.Count > n AndAlso Not h.Cam(n) Is Nothing Then
										Using img As Bitmap = h.Cam(n).LeggiImmagine(ris2)
											Utility.DrawImageGDI(img, m_resBip, New Point((x Mod rig) * ris2.Width, (x \ rig) * ris2.Height), ris2, Nothing, Nothing, 16777215)
										End Using
									Else
										' A missing camera is routed to the catch, which draws a
										' blank tile in its place.
										Throw New Exception()
									End If
								Catch ex As Exception
									Using img As New Bitmap(ris2.Width, ris2.Height, PixelFormat.Format24bppRgb)
										Try
											Utility.DrawImageGDI(img, m_resBip, New Point((x Mod rig) * ris2.Width, (x \ rig) * ris2.Height), ris2, Nothing, Nothing, 16777215)
										Catch ex2 As Exception
										End Try
									End Using
								End Try
								System.Threading.Thread.Sleep(1)
							Next
							Using memstream As MemoryStream = New MemoryStream()

								If comp > 0 Then
									Dim myEncoderParameter As New EncoderParameter(Imaging.Encoder.Quality, comp)
									Dim myEncoderParameters As New EncoderParameters(1)
									myEncoderParameters.Param(0) = myEncoderParameter
									m_resBip.Save(memstream, Utility.JpegCodecInfo, myEncoderParameters)
								Else
									m_resBip.Save(memstream, ImageFormat.Jpeg)
								End If

								Try
									Dim imagebytes As Byte() = ascii.GetBytes(String.Concat(vbCrLf, "--recordia", vbCrLf, "Content-Type: image/jpeg", vbCrLf, "Content-Length: ", memstream.Length, vbCrLf, vbCrLf))
									context.Response.OutputStream.Write(imagebytes, 0, imagebytes.Length)
									memstream.WriteTo(context.Response.OutputStream)
								Catch ex As Exception
									Exit While ' a qualche motivo il client si è disconesso
								End Try
							End Using
						End Using
					Else
						Dim cam As Integer = CType(Connessioni(nconn), Dati).cam
						Dim camid As Integer = CType(Connessioni(nconn), Dati).camid

						Dim h As SortedListEx = LCamere

						' A camid above 0 selects the camera by id; otherwise cam is a position in
						' the list.
						If (camid <= 0 AndAlso Not h Is Nothing AndAlso h.Count > cam AndAlso Not h.Cam(cam) Is Nothing) OrElse _
							(camid > 0 AndAlso Not h(camid) Is Nothing) Then
							If comp > 0 Then
								Dim temp As Double = (Now - lastFrameDateTime).TotalSeconds
								If temp <= 0 Then
									temp = 0.01
								End If
								If (1 / temp) < 2 Then
									If comp > maxComp Then
										comp -= 5
									End If
								End If
								If (1 / temp) > 3 And (1 / temp) < 10 Then
									If comp < minComp Then
										comp += 5
									End If
								End If
								If comp < maxComp Then comp = maxComp
								If comp > minComp Then comp = minComp
								lastFrameDateTime = Now
							End If
							Using memstream As MemoryStream = New MemoryStream()

								Dim ipc As ICameraIP
								If camid > 0 Then
									ipc = h(camid)
								Else
									ipc = h.Cam(cam)
								End If
								Using img As Bitmap = ipc.LeggiImmagine(resolution)
									If comp > 0 Then
										Dim myEncoderParameter As New EncoderParameter(Imaging.Encoder.Quality, comp)
										Dim myEncoderParameters As New EncoderParameters(1)
										myEncoderParameters.Param(0) = myEncoderParameter
										img.Save(memstream, Utility.JpegCodecInfo, myEncoderParameters)
									Else
										img.Save(memstream, ImageFormat.Jpeg)
									End If
								End Using

								Try

									Dim imagebytes As Byte() = ascii.GetBytes(String.Concat(vbCrLf, "--recordia", vbCrLf, "Content-Type: image/jpeg", vbCrLf, "Content-Length: ", memstream.Length, vbCrLf, vbCrLf))
									context.Response.OutputStream.Write(imagebytes, 0, imagebytes.Length)
									memstream.WriteTo(context.Response.OutputStream)
								Catch ex As Exception
									Exit While ' a qualche motivo il client si è disconesso
								End Try
							End Using

						Else
							' The error text depends on whether the camera list is empty.
							Dim myerrdata As Byte() = Utility.createBMP(resolution, (IIf(LCamere.Count = 0, "Nessuna telecamera attiva.", "Telecamera non attiva.") & vbCrLf & vbCrLf & DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss")))
							Try
								Dim tmphead As Byte() = ascii.GetBytes(String.Concat(vbCrLf, "--recordia", vbCrLf, "Content-Type: image/jpeg", vbCrLf, "Content-Length: ", myerrdata.Length, vbCrLf, vbCrLf))
								context.Response.OutputStream.Write(tmphead, 0, tmphead.Length)
								context.Response.OutputStream.Write(myerrdata, 0, myerrdata.Length)
							Catch ex As Exception
								Exit While ' a qualche motivo il client si è disconesso
							End Try
						End If
					End If
				Catch ex As Exception
					' Any other failure is sent to the client as an image frame showing the
					' exception message.
					Dim myerrdata As Byte() = Utility.createBMP(resolution, ex.Message)
					Try
						Dim tmphead As Byte() = ascii.GetBytes(String.Concat(vbCrLf, "--recordia", vbCrLf, "Content-Type: image/jpeg", vbCrLf, "Content-Length: ", myerrdata.Length, vbCrLf, vbCrLf))
						context.Response.OutputStream.Write(tmphead, 0, tmphead.Length)
						context.Response.OutputStream.Write(myerrdata, 0, myerrdata.Length)
					Catch ex2 As Exception
						Exit While ' a qualche motivo il client si è disconesso
					End Try
				End Try

				context.Response.OutputStream.Flush()

				If Not CType(Connessioni(nconn), Dati) Is Nothing Then
					SyncLock Connessioni.SyncRoot
						If CType(Connessioni(nconn), Dati).chiudi Then Exit While
					End SyncLock
				End If
				' Pacing: one camera sleeps 125 ms minus the work time (40 ms of work gives 85
				' ms), aiming at one frame every 125 ms. Composed views sleep a full 125 ms after
				' the work. The sleep never goes below 0.
				Threading.Thread.Sleep(CInt(Math.Max(125 + IIf(cams > 1, sw.ElapsedMilliseconds, 0) - sw.ElapsedMilliseconds, 0)))
				If Not CType(Connessioni(nconn), Dati) Is Nothing Then
					SyncLock Connessioni.SyncRoot
						chiudi = CType(Connessioni(nconn), Dati).chiudi
					End SyncLock
				End If
			End While
			Connessioni.Remove(nconn)
		Catch ex As Exception
			ShowInLog("HttpCameraListener:MJPEG_ProcessRequest", ex, "Sistema", "Camere Service")
		End Try
	End Sub
	''' <summary>
	''' Answers one request with one JPEG body. The branches are img=playback (cached chart),
	''' img=playev (events image), play (a playback frame), a composed multi-camera view, or one
	''' camera. The connection entry is removed at the end.
	''' </summary>
	Public Sub JPEG_ProcessRequest(ByVal LCamere As SortedListEx)
		If Disposed Then Exit Sub
		Dim col, rig As Integer
		Try
			If LCamere Is Nothing OrElse LCamere.Count = 0 Then LCamere = IpCameraInit.IPCamere

			context.Response.StatusCode = 200

			Dim ascii As New ASCIIEncoding()

			context.Response.Headers("Cache-Control") = "No-cache"
			context.Response.Headers("Pragma") = "no-cache"
			context.Response.Headers("Expires") = "0"

			context.Response.ContentType = "image/jpeg"

			Dim nconn As String = ApplicaComando(context.Request.QueryString, True, LCamere)
			Dim resolution As Size = CType(Connessioni(nconn), Dati).ris

			If IpCameraInit.bInInitCam OrElse LCamere Is Nothing Then
				Dim myerrdata As Byte() = Utility.createBMP(resolution, "Nessuna telecamera trovata." & vbCrLf & vbCrLf & DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss"))
				Try
					context.Response.OutputStream.Write(myerrdata, 0, myerrdata.Length)
				Catch ex As Exception
				End Try
				Connessioni.Remove(nconn)
				Exit Sub
			End If
			' Same quality bounds as the stream. Here the gap is measured from the start of this
			' method, so it covers only the time this request has taken.
			Dim maxComp As Integer = CStrI(Imposta.Item("MinJpgCompression"))
			Dim minComp As Integer = CStrI(Imposta.Item("MaxJpgCompression"))
			Dim comp As Integer = (maxComp + minComp) \ 2
			Dim lastFrameDateTime As Date = Now
			Dim cams As Integer = 1

			resolution = CType(Connessioni(nconn), Dati).ris
			Try
				' Serves the chart bitmap cached by usemapday. The key rebuilds
				' DisegnaRisultatiOra's form when H is 0 or more, or DisegnaRisultatiGiorno's when
				' H is negative. If nothing is cached yet, a 320x100 "no recording" image is
				' returned.
				If context.Request.QueryString("img") = "playback" Then
					Dim DT As DateTime
					Dim idcam As Integer = CStrI(context.Request.QueryString("cam"))
					DT = CStrDate(HtmlDecode(context.Request.QueryString("recD")))
					Dim ora As Integer = CStrI(context.Request.QueryString("H"))
					Dim width As Integer = CStrI(context.Request.QueryString("width"))
					If Sessioni Is Nothing Then Sessioni = New Hashtable()
					Dim nImm As String = idcam & IIf(ora >= 0, "_" & ora, String.Empty) & "_" & DT.Day & "_" & DT.Month & "_" & DT.Year & "_" & IIf((width < 768) AndAlso (width <> 0), 0, 8)

					Dim res As clsImageCache = CType(Sessioni(nImm), clsImageCache)
					Dim img As Bitmap = Nothing

					If Not res Is Nothing Then
						If Not res.immMap Is Nothing Then
							res.RestartTimer()
						End If
						If Not res.imm Is Nothing Then
							img = res.imm
						End If
					End If

					If img Is Nothing Then
						Dim s As New Size(320, 100)
						Dim dd As Byte() = Utility.createBMP(s, "Nessuna registrazione trovata!")
						context.Response.OutputStream.Write(dd, 0, dd.Length)
						Exit Try
					End If

					Using memstream As MemoryStream = New MemoryStream()
						img.Save(memstream, ImageFormat.Jpeg)
						' GetBuffer returns the whole internal buffer, including unused
						' zero-filled capacity, so trailing zero bytes are trimmed. A JPEG ends in
						' a nonzero end marker, so the trim stops at the image's last byte.
						Dim buffer As Byte() = memstream.GetBuffer()
						Dim lunghRed As Integer = buffer.Length - 1
						While lunghRed >= 0
							If buffer(lunghRed) <> 0 Then
								Exit While
							End If
							lunghRed -= 1
						End While
						lunghRed += 1
						context.Response.OutputStream.Write(buffer, 0, lunghRed)
					End Using
					Exit Try
				End If
				' Returns the events image of the session's playback, or a blank 320x100 image.
				' The session is created if it does not exist.
				If context.Request.QueryString("img") = "playev" Then
					Dim DT As DateTime
					Dim img As Bitmap
					Dim sid As String = CNullS(context.Request.QueryString("sID"))

					DT = CStrDate(HtmlDecode(context.Request.QueryString("recid")))

					Dim sessione As clsSessione
					sessione = CType(Sessioni(sid), clsSessione)
					If sessione Is Nothing Then
						sessione = New clsSessione(sid, Sessioni)
					End If
					sessione.RestartTimer()

					Dim playb As IPlayback = sessione.PlaybackCam
					If Not playb Is Nothing AndAlso Not playb.EventsRows Is Nothing AndAlso Not playb.EventsRows.img Is Nothing Then
						img = playb.EventsRows.img
						Using memstream As MemoryStream = New MemoryStream()
							img.Save(memstream, ImageFormat.Jpeg)
							Dim buffer As Byte() = memstream.GetBuffer()
							Dim lunghRed As Integer = buffer.Length - 1
							While lunghRed >= 0
								If buffer(lunghRed) <> 0 Then
									Exit While
								End If
								lunghRed -= 1
							End While
							lunghRed += 1
							context.Response.OutputStream.Write(buffer, 0, lunghRed)
						End Using
						Exit Try
					End If
					Dim s As New Size(320, 100)
					Dim dd As Byte() = Utility.createBMP(s, "")
					context.Response.OutputStream.Write(dd, 0, dd.Length)
					Exit Try
				End If

				If Not String.IsNullOrEmpty(context.Request.QueryString("play")) Then

					' A play request without sID drops the connection entry and writes nothing.
					If String.IsNullOrEmpty(context.Request.QueryString("sID")) Then
						Connessioni.Remove(nconn)
						Exit Sub
					End If
					Dim sid As String = CNullS(context.Request.QueryString("sID"))
					Dim recID As String = CNullS(context.Request.QueryString("play"))
					Dim sessione As clsSessione
					sessione = CType(Sessioni(sid), clsSessione)
					If sessione Is Nothing Then sessione = New clsSessione(sid, Sessioni)

					If sessione.PlaybackCam Is Nothing Then
						sessione.InitPlayback(False)
					End If
					sessione.RestartTimer()
					Dim playb As IPlayback = sessione.PlaybackCam
					' A different recording id in the query, or PlayCom 8, starts playback on a
					' background thread. Otherwise the pending PlayCom is carried out with the
					' same codes as the stream, except 9.
					If sessione.RecID <> recID OrElse sessione.PlayCom = 8 Then
						sessione.dati = CType(Connessioni(nconn), Dati)
						sessione.PlayCom = 0
						Dim t As New Threading.Thread(AddressOf sessione.AvviaPlayback) With {.Name = "WebServer-Video-AvviaPlayback", .IsBackground = True}
						t.Start()
					Else
						If sessione.PlayCom = 1 Then
							'stop
							playb.Stop()
						ElseIf sessione.PlayCom = 2 Then
							'play
							playb.SetPlayRate(1)
							playb.Play(String.Empty, New Guid(sessione.RecID), Nothing)
						ElseIf sessione.PlayCom = 3 Then
							'pausa
							playb.Pause()
						ElseIf sessione.PlayCom = 4 Then
							'indietro
							playb.Pause()
							playb.StepIndietro()
						ElseIf sessione.PlayCom = 5 Then
							'avanti
							playb.Pause()
							playb.StepAvanti()
						ElseIf sessione.PlayCom = 6 Then
							'-
							Dim velo As Integer = Math.Round(Math.Log(playb.PlayRate, 2) - 1)
							If velo < -3 Then velo = -3
							playb.SetPlayRate(Math.Pow(2, velo))
						ElseIf sessione.PlayCom = 7 Then
							'+
							Dim velo As Integer = Math.Round(Math.Log(playb.PlayRate, 2) + 1)
							If velo > 3 Then velo = 3
							playb.SetPlayRate(Math.Pow(2, velo))
						ElseIf sessione.PlayCom > 16 AndAlso sessione.PlayCom < 24 Then
							'velocita
							playb.SetPlayRate(Math.Pow(2, sessione.PlayCom - 20))
						ElseIf sessione.PlayCom < 0 Then
							'setTime 
							playb.CurrentTime = playb.BeginTime.AddSeconds(Math.Abs(sessione.PlayCom + 1))
						End If
						sessione.PlayCom = 0
					End If

					If comp > 0 Then
						Dim temp As Double = (Now - lastFrameDateTime).TotalSeconds
						If temp <= 0 Then
							temp = 0.01
						End If
						If (1 / temp) < 2 Then
							If comp > maxComp Then
								comp -= 5
							End If
						End If
						If (1 / temp) > 3 And (1 / temp) < 10 Then
							If comp < minComp Then
								comp += 5
							End If
						End If
						If comp < maxComp Then comp = maxComp
						If comp > minComp Then comp = minComp
						lastFrameDateTime = Now
					End If

					Using memstream As MemoryStream = New MemoryStream()
						Using img As Bitmap = playb.LeggiImmagine(resolution)
							If comp > 0 Then
								Dim myEncoderParameter As New EncoderParameter(Imaging.Encoder.Quality, comp)
								Dim myEncoderParameters As New EncoderParameters(1)
								myEncoderParameters.Param(0) = myEncoderParameter
								img.Save(memstream, Utility.JpegCodecInfo, myEncoderParameters)
							Else
								img.Save(memstream, ImageFormat.Jpeg)
							End If
						End Using

						Try
							memstream.WriteTo(context.Response.OutputStream)
						Catch ex As Exception
							Connessioni.Remove(nconn)
							Exit Sub
						End Try
					End Using

					Exit Try
				End If
				' Composes the multi-camera view in the same way as the stream, with a 3 ms pause
				' between tiles.
				If CType(Connessioni(nconn), Dati).quad > 1 Then

					Dim c As Integer = CType(Connessioni(nconn), Dati).cam
					Dim h As SortedListEx = LCamere
					cams = CType(Connessioni(nconn), Dati).quad
					If cams = 0 Then cams = 1
					Using m_resBip As New Bitmap(resolution.Width, resolution.Height)
						Dim ris2 As Size = ElemQuadSize(resolution, cams, col, rig)

						If comp > 0 Then
							Dim temp As Double = (Now - lastFrameDateTime).TotalSeconds
							If temp <= 0 Then
								temp = 0.01
							End If
							If (1 / temp) < 2 Then
								If comp > maxComp Then
									comp -= 5
								End If
							End If
							If (1 / temp) > 3 And (1 / temp) < 10 Then
								If comp < minComp Then
									comp += 5
								End If
							End If
							If comp < maxComp Then comp = maxComp
							If comp > minComp Then comp = minComp
							lastFrameDateTime = Now
						End If
						For n As Integer = c To c + cams - 1
							Dim x As Integer = n - c ' contatore posizione nel quadro
							Try
								If Not h Is Nothing AndAlso h.Count > n AndAlso Not h.Cam(n) Is Nothing Then
									Using img As Bitmap = h.Cam(n).LeggiImmagine(ris2)
										Utility.DrawImageGDI(img, m_resBip, New Point((x Mod rig) * ris2.Width, (x \ rig) * ris2.Height), ris2, Nothing, Nothing, 16777215)
									End Using
								Else
									Throw New Exception()
								End If
							Catch ex As Exception
								Using img As New Bitmap(ris2.Width, ris2.Height, PixelFormat.Format24bppRgb)
									Try
										Utility.DrawImageGDI(img, m_resBip, New Point((x Mod rig) * ris2.Width, (x \ rig) * ris2.Height), ris2, Nothing, Nothing, 16777215)
									Catch ex2 As Exception
									End Try
								End Using
							End Try
							System.Threading.Thread.Sleep(3)
						Next
						Using memstream As MemoryStream = New MemoryStream()

							If comp > 0 Then
								Dim myEncoderParameter As New EncoderParameter(Imaging.Encoder.Quality, comp)
								Dim myEncoderParameters As New EncoderParameters(1)
								myEncoderParameters.Param(0) = myEncoderParameter
								m_resBip.Save(memstream, Utility.JpegCodecInfo, myEncoderParameters)
							Else
								m_resBip.Save(memstream, ImageFormat.Jpeg)
							End If

							Try
								memstream.WriteTo(context.Response.OutputStream)
							Catch ex As Exception
								Connessioni.Remove(nconn)
								Exit Sub
							End Try
						End Using
					End Using

				Else
					Dim cam As Integer = CType(Connessioni(nconn), Dati).cam
					Dim camid As Integer = CType(Connessioni(nconn), Dati).camid
					Dim h As SortedListEx = LCamere
					If (camid <= 0 AndAlso Not h Is Nothing AndAlso h.Count > cam AndAlso Not h.Cam(cam) Is Nothing) OrElse _
					   (camid > 0 AndAlso Not h(camid) Is Nothing) Then
						If comp > 0 Then
							Dim temp As Double = (Now - lastFrameDateTime).TotalSeconds
							If temp <= 0 Then
								temp = 0.01
							End If
							If (1 / temp) < 2 Then
								If comp > maxComp Then
									comp -= 5
								End If
							End If
							If (1 / temp) > 3 And (1 / temp) < 10 Then
								If comp < minComp Then
									comp += 5
								End If
							End If
							If comp < maxComp Then comp = maxComp
							If comp > minComp Then comp = minComp
							lastFrameDateTime = Now
						End If
						Using memstream As MemoryStream = New MemoryStream()

							Dim ipc As ICameraIP
							If camid > 0 Then
								ipc = h(camid)
							Else
								ipc = h.Cam(cam)
							End If
							Using img As Bitmap = ipc.LeggiImmagine(resolution)
								If comp > 0 Then
									Dim myEncoderParameter As New EncoderParameter(Imaging.Encoder.Quality, comp)
									Dim myEncoderParameters As New EncoderParameters(1)
									myEncoderParameters.Param(0) = myEncoderParameter
									img.Save(memstream, Utility.JpegCodecInfo, myEncoderParameters)
								Else
									img.Save(memstream, ImageFormat.Jpeg)
								End If
							End Using

							Try
								memstream.WriteTo(context.Response.OutputStream)
							Catch ex As Exception
								Connessioni.Remove(nconn)
								Exit Sub
							End Try
						End Using
					Else
						Dim myerrdata As Byte() = Utility.createBMP(resolution, (IIf(LCamere.Count = 0, "Nessuna telecamera attiva.", "Telecamera non attiva.") & vbCrLf & vbCrLf & DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss")))
						Try
							context.Response.OutputStream.Write(myerrdata, 0, myerrdata.Length)
						Catch ex As Exception
							Connessioni.Remove(nconn)
							Exit Sub
						End Try
					End If
				End If
			Catch ex As Exception
				Dim myerrdata As Byte() = Utility.createBMP(resolution, ex.Message)
				Try
					context.Response.OutputStream.Write(myerrdata, 0, myerrdata.Length)
				Catch ex2 As Exception
					Connessioni.Remove(nconn)
					Exit Sub
				End Try
			End Try

			' Flushes the single image and removes the connection entry.
			context.Response.OutputStream.Flush()

			Connessioni.Remove(nconn)
		Catch ex As Exception
			ShowInLog("HttpCameraListener:JPEG_ProcessRequest", ex, "Sistema", "Camere Service")
		End Try
	End Sub
#End Region

#Region "Supports Functions"
	''' <summary>
	''' Rounds a camera count up to the next supported grid: 7 gives 9, 13 gives 16, and 0 or less
	''' gives 1. Counts above 64 match no case, so the function returns the Integer default 0.
	''' </summary>
	Public Shared Function getMaxQuad(ByVal ncam As Integer) As Integer
		Try
			Select Case ncam
				Case Is <= 1
					Return 1
				Case Is <= 4
					Return 4
				Case Is <= 6
					Return 6
				Case Is <= 9
					Return 9
				Case Is <= 12
					Return 12
				Case Is <= 16
					Return 16
				Case Is <= 25
					Return 25
				Case Is <= 36
					Return 36
				Case Is <= 49
					Return 49
				Case Is <= 64
					Return 64
			End Select
		Catch ex As Exception
			ShowInLog("HttpCameraListener:getMaxQuad", ex, "Sistema", "Camere Service")
		End Try
	End Function

	''' <summary>
	''' Sets rows and columns through the ByRef parameters and returns the tile size using integer
	''' division. 12 at 640x480 gives 3 rows by 4 columns of 160x160, and any count from 5 to 9 uses
	''' 3x3. Above 64 the result is an empty Size and rig and col are left unchanged.
	''' </summary>
	Private Function ElemQuadSize(ByVal targetS As Size, ByVal count As Integer, ByRef rig As Integer, ByRef col As Integer) As Size
		Try
			Select Case count
				Case Is <= 1
					rig = 1
					col = 1
					Return targetS
				Case Is <= 2
					rig = 1
					col = 2
					Return New Size(targetS.Width \ 2, targetS.Height)
				Case Is <= 4
					rig = 2
					col = 2
					Return New Size(targetS.Width \ 2, targetS.Height \ 2)
				Case Is <= 9
					rig = 3
					col = 3
					Return New Size(targetS.Width \ 3, targetS.Height \ 3)
				Case Is <= 12
					rig = 3
					col = 4
					Return New Size(targetS.Width \ 4, targetS.Height \ 3)
				Case Is <= 16
					rig = 4
					col = 4
					Return New Size(targetS.Width \ 4, targetS.Height \ 4)
				Case Is <= 25
					rig = 5
					col = 5
					Return New Size(targetS.Width \ 5, targetS.Height \ 5)
				Case Is <= 36
					rig = 6
					col = 6
					Return New Size(targetS.Width \ 6, targetS.Height \ 6)
				Case Is <= 49
					rig = 7
					col = 7
					Return New Size(targetS.Width \ 7, targetS.Height \ 7)
				Case Is <= 64
					rig = 8
					col = 8
					Return New Size(targetS.Width \ 8, targetS.Height \ 8)
			End Select

		Catch ex As Exception
			ShowInLog("HttpCameraListener:ElemQuadSize()", ex, "Sistema", "Camere Service")
		End Try
	End Function
#End Region

	''' <summary>
	''' Sets the shared Disposed flag: streaming loops stop at their next check, and the request
	''' methods return immediately. It then disposes every session in Sessioni and clears the table,
	''' cached charts included. Nothing in this class sets the flag back to False.
	''' </summary>
	Public Shared Sub CloseAll()
		Disposed = True
		If Not Sessioni Is Nothing Then
			Dim ss As clsSessione
			Dim de As IDictionaryEnumerator = Sessioni.GetEnumerator
			While de.MoveNext
				ss = TryCast(de.Value, clsSessione)
				If Not ss Is Nothing Then
					ss.Dispose()
				End If
			End While
			Sessioni.Clear()
		End If
	End Sub

	''' <summary>
	''' Shared across all instances, so CloseAll affects every listener at once.
	''' </summary>
	Private Shared Disposed As Boolean = False
End Class
