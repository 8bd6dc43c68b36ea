''' <summary>
''' Reads and writes camera configuration rows and recording log rows through AccessoDati, passing
''' each query the name of the table it reads so the returned DataSet is labelled after it. Camera
''' insert, update and delete take a Hashtable of column values mixed with control keys (RaiseOnly,
''' SendServer, AddNEW, DELETE, RIAVVIA, SenzaRaise) that steer what happens rather than being
''' stored. After a successful write they may send a command through Globali.AccDatiHTTP and then
''' raise the shared CamChange event with the same Hashtable, including any values the method added
''' to it. Recording queries filter by camera, day, year or neighbouring time. A camera id of -1
''' widens some of them to all cameras. A year above 1990 screens out the 1970-01-01 values that
''' InsertRecording writes for missing times.
''' </summary>
Public Class CamereManager
    ''' <summary>
    ''' Raised after a successful camera insert, update or delete, or on a RaiseOnly request.
    ''' Handlers receive the caller's Hashtable itself, so keys set here, such as CAMERA_ID and
    ''' AddNEW, are visible to them.
    ''' </summary>
    Public Shared Event CamChange(e As Hashtable)

    Public Shared Function GetIPCamereFromNVRdb() As DataSet
        Dim acc As New AccessoDati
        Return acc.LeggiDati("SELECT * FROM CAMERA_CONFIGURATION", False, "CAMERA_CONFIGURATION")
    End Function

    Public Shared Function GetIPCameraFromNVRdb(cameraID As Integer) As DataSet
        Dim acc As New AccessoDati
        Return acc.LeggiDati("SELECT * FROM CAMERA_CONFIGURATION WHERE CAMERA_ID=" & cameraID, False, "CAMERA_CONFIGURATION")
    End Function
    ''' <summary>
    ''' Returns only the id, camera, start time and file location of every recording of the camera
    ''' that started at or before datat. Rows are not limited to a single day.
    ''' </summary>
    Public Shared Function GetDelRecs(cameraID As Integer, datat As DateTime) As DataSet
        Dim acc As New AccessoDati
        Return acc.LeggiDati("SELECT RECORDING_ID,CAMERA_ID,STARTTIME,FILELOCATION FROM LOG_RECORDING WHERE CAMERA_ID=@CAMERA_ID AND STARTTIME<=@STARTTIME", New System.Data.SqlClient.SqlParameter() {
          New System.Data.SqlClient.SqlParameter("@CAMERA_ID", cameraID),
          New System.Data.SqlClient.SqlParameter("@STARTTIME", datat)
      }, False, "LOG_RECORDING")
    End Function

    ''' <summary>
    ''' Lists the distinct years in which recordings started, newest first. The year filter drops
    ''' rows still holding the 1970 placeholder start.
    ''' </summary>
    Public Shared Function GetYearRecCamere() As DataSet
        Dim acc As New AccessoDati
        Dim ds As DataSet
        ds = acc.LeggiDati("SELECT DISTINCT YEAR(STARTTIME) AS STARTRECYEAR FROM LOG_RECORDING WHERE YEAR(STARTTIME)>1990 ORDER BY STARTRECYEAR DESC", False, "LOG_RECORDING")
        ' When nothing comes back, a one-row result holding the current year is built instead, so
        ' callers always get at least one year. A null DataSet, a missing table and a table
        ' without columns are each filled in.
        If ds Is Nothing OrElse ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then
            If ds Is Nothing Then
                ds = New DataSet
            End If
            If ds.Tables.Count = 0 Then
                ds.Tables.Add("LOG_RECORDING")
            End If
            If ds.Tables(0).Columns.Count = 0 Then
                With ds.Tables(0)
                    .Columns.Add("STARTRECYEAR", GetType(Integer), String.Empty)
                End With
            End If
            ds.Tables(0).Rows.Add(New Object() {Now.Year})
        End If
        Return ds
    End Function

    ''' <summary>
    ''' Returns recordings touching the day that starts at giorno. That covers rows starting within
    ''' [giorno, giorno+1 day) and rows that started in the previous 24 hours and end inside that
    ''' window. With giorno at midnight on the 10th, a recording from 23:50 on the 9th to 00:20 on
    ''' the 10th is included. One that started two days earlier is not, even if it overlaps.
    ''' </summary>
    Public Shared Function GetRecCameraListDay(CAMERA_ID As Integer, giorno As DateTime) As DataSet
        Dim acc As New AccessoDati
        Dim day_0 As DateTime
        Dim day_1 As DateTime
        day_0 = DateAdd(DateInterval.Day, -1, giorno)
        day_1 = DateAdd(DateInterval.Day, 1, giorno)
        Dim query As String = "SELECT DISTINCT * FROM LOG_RECORDING WHERE CAMERA_ID=@CAMERA_ID AND ((STARTTIME>=@STARTTIME AND STARTTIME<@STARTTIME1) OR (STARTTIME>=@STARTTIME_1 AND STARTTIME<@STARTTIME AND ENDTIME>=@STARTTIME AND ENDTIME<@STARTTIME1))"
        ' Camera id -1 drops the camera condition so all cameras are listed. The @CAMERA_ID
        ' parameter is still supplied but unused.
        If CAMERA_ID = -1 Then
            query = "SELECT DISTINCT * FROM LOG_RECORDING WHERE ((STARTTIME>=@STARTTIME AND STARTTIME<@STARTTIME1) OR (STARTTIME>=@STARTTIME_1 AND STARTTIME<@STARTTIME AND ENDTIME>=@STARTTIME AND ENDTIME<@STARTTIME1))"
        End If
        Return acc.LeggiDati(query, New System.Data.SqlClient.SqlParameter() {
          New System.Data.SqlClient.SqlParameter("@CAMERA_ID", CAMERA_ID),
          New System.Data.SqlClient.SqlParameter("@STARTTIME", giorno),
          New System.Data.SqlClient.SqlParameter("@STARTTIME_1", day_0),
          New System.Data.SqlClient.SqlParameter("@STARTTIME1", day_1)
      }, False, "LOG_RECORDING")
    End Function
    ''' <summary>
    ''' Same day window as GetRecCameraListDay for one camera, with two extra columns per row.
    ''' REC_ID_P is the latest recording of the camera starting between giorno-1 day and this row's
    ''' start. REC_ID_S is the earliest-ending recording whose end falls after this row's end and no
    ''' later than giorno+1 day. Either is NULL when no such neighbour exists. This variant has no
    ''' -1 branch, so it always filters by camera.
    ''' </summary>
    Public Shared Function GetRecCameraListDayEx(CAMERA_ID As Integer, giorno As DateTime) As DataSet
        Dim acc As New AccessoDati
        Dim day_0 As DateTime
        Dim day_1 As DateTime
        day_0 = DateAdd(DateInterval.Day, -1, giorno)
        day_1 = DateAdd(DateInterval.Day, 1, giorno)
        Dim query As String = "SELECT DISTINCT *,(SELECT TOP 1 RECORDING_ID FROM LOG_RECORDING AS LOG_RECORDING_1 " &
            "WHERE CAMERA_ID = @CAMERA_ID AND STARTTIME>=@STARTTIME_1 AND STARTTIME < LOG_RECORDING.STARTTIME ORDER BY STARTTIME DESC) AS REC_ID_P, " &
            "(SELECT TOP 1 RECORDING_ID FROM LOG_RECORDING AS LOG_RECORDING_2 " &
            "WHERE CAMERA_ID = @CAMERA_ID AND ENDTIME > LOG_RECORDING.ENDTIME AND ENDTIME<=@STARTTIME1 ORDER BY ENDTIME) AS REC_ID_S " &
            "FROM LOG_RECORDING WHERE CAMERA_ID=@CAMERA_ID AND ((STARTTIME>=@STARTTIME AND STARTTIME<@STARTTIME1) OR (STARTTIME>=@STARTTIME_1 AND STARTTIME<@STARTTIME AND ENDTIME>=@STARTTIME AND ENDTIME<@STARTTIME1))"

        Return acc.LeggiDati(query, New System.Data.SqlClient.SqlParameter() {
          New System.Data.SqlClient.SqlParameter("@CAMERA_ID", CAMERA_ID),
          New System.Data.SqlClient.SqlParameter("@STARTTIME", giorno),
          New System.Data.SqlClient.SqlParameter("@STARTTIME_1", day_0),
          New System.Data.SqlClient.SqlParameter("@STARTTIME1", day_1)
      }, False, "LOG_RECORDING")
    End Function
    ''' <summary>
    ''' Lists every recording of a camera, or of all cameras when the id is -1. Requiring both years
    ''' above 1990 skips rows whose start or end still holds the 1970 placeholder.
    ''' </summary>
    Public Shared Function GetRecCameraList(CAMERA_ID As Integer) As DataSet
        Dim query As String = "SELECT DISTINCT * FROM LOG_RECORDING WHERE CAMERA_ID=" & CAMERA_ID & " AND YEAR(STARTTIME)>1990 AND YEAR(ENDTIME)>1990"
        If CAMERA_ID = -1 Then
            query = "SELECT DISTINCT * FROM LOG_RECORDING WHERE YEAR(STARTTIME)>1990 AND YEAR(ENDTIME)>1990"
        End If
        Dim acc As New AccessoDati
        Return acc.LeggiDati(query, False, "LOG_RECORDING")
    End Function

    ''' <summary>
    ''' Picks the most recently started recording with a real start time and a positive length. Rows
    ''' whose ENDTIME is not after STARTTIME are skipped.
    ''' </summary>
    Public Shared Function GetLastRec(CAMERA_ID As Integer) As DataSet
        Dim acc As New AccessoDati
        Return acc.LeggiDati("SELECT TOP 1 * FROM LOG_RECORDING WHERE CAMERA_ID=" & CAMERA_ID & " AND YEAR(STARTTIME)>1990 AND STARTTIME<ENDTIME ORDER BY STARTTIME DESC", False, "LOG_RECORDING")
    End Function
    ''' <summary>
    ''' Like GetLastRec, but limited to rows with EVENT_ID 3 or 4, and the end time must also be
    ''' past 1990.
    ''' </summary>
    Public Shared Function GetLastRecEventOnly(CAMERA_ID As Integer) As DataSet
        Dim acc As New AccessoDati
        Return acc.LeggiDati("SELECT TOP 1 * FROM LOG_RECORDING WHERE CAMERA_ID=" & CAMERA_ID & " AND YEAR(STARTTIME)>1990 AND YEAR(ENDTIME)>1990 AND STARTTIME<ENDTIME AND (EVENT_ID=3 OR EVENT_ID=4) ORDER BY STARTTIME DESC", False, "LOG_RECORDING")
    End Function
    ''' <summary>
    ''' Prefers the latest recording with EVENT_ID 3 or 4. It falls back to the latest recording of
    ''' any kind when that query returns null, no table or no rows.
    ''' </summary>
    Public Shared Function GetLastRecEvent(CAMERA_ID As Integer) As DataSet
        Dim ds As DataSet = GetLastRecEventOnly(CAMERA_ID)
        If ds Is Nothing OrElse ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then
            Return GetLastRec(CAMERA_ID)
        Else
            Return ds
        End If
    End Function

    ''' <summary>
    ''' Finds recordings of the camera that cover the instant Data, with 5 seconds of tolerance on
    ''' each side. A row matches if it starts no later than Data+5s and ends no earlier than
    ''' Data-5s. For Data = 12:00:00, a recording from 12:00:03 to 12:10:00 matches, as does one
    ''' ending at 11:59:57.
    ''' </summary>
    Public Shared Function GetRecCamera(CAMERA_ID As Integer, Data As DateTime) As DataSet
        Dim acc As New AccessoDati
        Dim ds As DataSet = acc.LeggiDati("SELECT DISTINCT * FROM LOG_RECORDING WHERE CAMERA_ID=@CAMERA_ID AND STARTTIME<=@STARTTIME AND ENDTIME>=@ENDTIME AND STARTTIME<ENDTIME", New System.Data.SqlClient.SqlParameter() {
          New System.Data.SqlClient.SqlParameter("@CAMERA_ID", CAMERA_ID),
          New System.Data.SqlClient.SqlParameter("@STARTTIME", Data.AddSeconds(5)),
          New System.Data.SqlClient.SqlParameter("@ENDTIME", Data.AddSeconds(-5))
      }, False, "LOG_RECORDING")
        Return ds
    End Function
    ''' <summary>
    ''' Returns the camera's recordings that start strictly after startDate and have a positive
    ''' length.
    ''' </summary>
    Public Shared Function GetRecCameraList(CAMERA_ID As Integer, startDate As DateTime) As DataSet
        Dim acc As New AccessoDati
        Dim dt As DataSet = acc.LeggiDati("SELECT DISTINCT * FROM LOG_RECORDING WHERE CAMERA_ID=@CAMERA_ID AND STARTTIME>@STARTTIME AND STARTTIME<ENDTIME", New System.Data.SqlClient.SqlParameter() {
        New System.Data.SqlClient.SqlParameter("@CAMERA_ID", CAMERA_ID),
          New System.Data.SqlClient.SqlParameter("@STARTTIME", startDate)
      }, False, "LOG_RECORDING")
        Return dt
    End Function

    ''' <summary>
    ''' Returns recordings of the camera for year anno, with day and month of start and end added as
    ''' columns. Rows starting in anno count, as do rows that started in anno-1 and ended in anno,
    ''' so a recording running from 31 December into 1 January is listed under the later year.
    ''' </summary>
    Public Shared Function GetRecCameraList(CAMERA_ID As Integer, anno As Integer) As DataSet
        Dim acc As New AccessoDati
        Return acc.LeggiDati("SELECT DISTINCT *, Day(STARTTIME) AS STARTRECDAY, Day(ENDTIME) AS ENDRECDAY, Month(STARTTIME) AS STARTRECMONTH, Month(ENDTIME) AS ENDRECMONTH FROM LOG_RECORDING WHERE CAMERA_ID=@CAMERA_ID AND (YEAR(STARTTIME)=@RECYEAR OR (YEAR(STARTTIME)=(@RECYEAR-1) AND YEAR(ENDTIME)=@RECYEAR))", New System.Data.SqlClient.SqlParameter() {
          New System.Data.SqlClient.SqlParameter("@CAMERA_ID", CAMERA_ID),
          New System.Data.SqlClient.SqlParameter("@RECYEAR", anno)
      }, False, "LOG_RECORDING")
    End Function
    ''' <summary>
    ''' Uses the same year rule as the overload above, but returns only the distinct
    ''' day/month/year/camera/event combinations. Many recordings on one day for one camera and
    ''' event collapse into a single row.
    ''' </summary>
    Public Shared Function GetRecCameraListMin(CAMERA_ID As Integer, anno As Integer) As DataSet
        Dim acc As New AccessoDati
        Dim SQL As String = "SELECT DISTINCT Day(STARTTIME) AS STARTRECDAY,Day(ENDTIME) AS ENDRECDAY,Month(STARTTIME) AS STARTRECMONTH,Month(ENDTIME) AS ENDRECMONTH,Year(STARTTIME) AS STARTRECYEAR,Year(ENDTIME) AS ENDRECYEAR,CAMERA_ID,EVENT_ID FROM LOG_RECORDING WHERE CAMERA_ID=@CAMERA_ID AND (YEAR(STARTTIME)=@RECYEAR OR (YEAR(STARTTIME)=(@RECYEAR-1) AND YEAR(ENDTIME)=@RECYEAR))"
        ' A negative camera id removes the camera condition by text replacement, so the result
        ' spans all cameras. The replaced text must match the query string exactly for this to
        ' take effect.
        If CAMERA_ID < 0 Then
            SQL = SQL.Replace("CAMERA_ID=@CAMERA_ID AND ", String.Empty)
        End If
        Dim dt As DataSet = acc.LeggiDati(SQL, New System.Data.SqlClient.SqlParameter() {
          New System.Data.SqlClient.SqlParameter("@CAMERA_ID", CAMERA_ID),
          New System.Data.SqlClient.SqlParameter("@RECYEAR", anno)
      }, False, "LOG_RECORDING")
        Return dt
    End Function

    ''' <summary>
    ''' Returns the recording of the camera whose end comes first after startDate, ordered by
    ''' ENDTIME ascending. EVENT_ID -1 strips the event condition so any event qualifies.
    ''' </summary>
    Public Shared Function GetFirstRecCameraAfter(CAMERA_ID As Integer, startDate As DateTime, EVENT_ID As Integer) As DataSet
        Dim acc As New AccessoDati
        Dim query As String = "SELECT TOP 1 * FROM LOG_RECORDING WHERE EVENT_ID=@EVENT_ID AND CAMERA_ID=@CAMERA_ID AND ENDTIME>@ENDTIME ORDER BY ENDTIME ASC"
        If EVENT_ID = -1 Then
            query = query.Replace("EVENT_ID=@EVENT_ID AND ", String.Empty)
        End If
        Return acc.LeggiDati(query, New System.Data.SqlClient.SqlParameter() {
          New System.Data.SqlClient.SqlParameter("@CAMERA_ID", CAMERA_ID),
          New System.Data.SqlClient.SqlParameter("@ENDTIME", startDate),
          New System.Data.SqlClient.SqlParameter("@EVENT_ID", EVENT_ID)
          }, False, "LOG_RECORDING")
    End Function
    ''' <summary>
    ''' Mirror of GetFirstRecCameraAfter: returns the latest recording of the camera that starts
    ''' before startDate. EVENT_ID -1 again means any event.
    ''' </summary>
    Public Shared Function GetFirstRecCameraBefore(CAMERA_ID As Integer, startDate As DateTime, EVENT_ID As Integer) As DataSet
        Dim acc As New AccessoDati
        Dim query As String = "SELECT TOP 1 * FROM LOG_RECORDING WHERE EVENT_ID=@EVENT_ID AND CAMERA_ID=@CAMERA_ID AND STARTTIME<@STARTTIME ORDER BY STARTTIME DESC"
        If EVENT_ID = -1 Then
            query = query.Replace("EVENT_ID=@EVENT_ID AND ", String.Empty)
        End If
        Return acc.LeggiDati(query, New System.Data.SqlClient.SqlParameter() {
          New System.Data.SqlClient.SqlParameter("@CAMERA_ID", CAMERA_ID),
          New System.Data.SqlClient.SqlParameter("@STARTTIME", startDate),
          New System.Data.SqlClient.SqlParameter("@EVENT_ID", EVENT_ID)
          }, False, "LOG_RECORDING")
    End Function
    ''' <summary>
    ''' Combines the nearest recording starting before startDate and the nearest one ending after
    ''' endDate into one DataSet.
    ''' </summary>
    Public Shared Function GetFirstRecCameraBeforeAfter(CAMERA_ID As Integer, startDate As DateTime, endDate As DateTime) As DataSet
        Dim acc As New AccessoDati
        Dim query As String = "SELECT TOP 1 * FROM LOG_RECORDING WHERE CAMERA_ID=@CAMERA_ID AND STARTTIME<@STARTTIME ORDER BY STARTTIME DESC"
        Dim ds As DataSet = acc.LeggiDati(query, New System.Data.SqlClient.SqlParameter() {
          New System.Data.SqlClient.SqlParameter("@CAMERA_ID", CAMERA_ID),
          New System.Data.SqlClient.SqlParameter("@STARTTIME", startDate)
          }, False, "LOG_RECORDING")
        query = "SELECT TOP 1 * FROM LOG_RECORDING WHERE CAMERA_ID=@CAMERA_ID AND ENDTIME>@ENDTIME ORDER BY ENDTIME ASC;"
        ' The second result is loaded under the name LOG_RECORDING1. DataSet.Merge matches tables
        ' by name, so this keeps the following recording in its own table instead of mixing it
        ' with the preceding one.
        ds.Merge(acc.LeggiDati(query, New System.Data.SqlClient.SqlParameter() {
          New System.Data.SqlClient.SqlParameter("@CAMERA_ID", CAMERA_ID),
          New System.Data.SqlClient.SqlParameter("@ENDTIME", endDate)
          }, False, "LOG_RECORDING1"))
        Return ds
    End Function
    ''' <summary>
    ''' Lists the distinct years in which recordings were deleted, newest first. Rows still holding
    ''' the 1970 placeholder deletion date are excluded by the year filter.
    ''' </summary>
    Public Shared Function GetYearDeleteRecCamere() As DataSet
        Dim acc As New AccessoDati
        Return acc.LeggiDati("SELECT DISTINCT YEAR(DELETEDDATETIME) AS DELETEDYEAR FROM LOG_RECORDING WHERE YEAR(DELETEDDATETIME)>1990 ORDER BY DELETEDYEAR DESC", False, "LOG_RECORDING")
    End Function
    Public Shared Function GetRecording(RECORDING_ID As Guid) As DataSet
        Dim acc As New AccessoDati
        Return acc.LeggiDati("SELECT TOP 1 * FROM LOG_RECORDING WHERE RECORDING_ID=@RECORDING_ID", New System.Data.SqlClient.SqlParameter() {
          New System.Data.SqlClient.SqlParameter("@RECORDING_ID", RECORDING_ID)
          }, False, "LOG_RECORDING")
    End Function
    ''' <summary>
    ''' The left outer join still returns the recording when its camera has no configuration row,
    ''' with the camera columns then NULL.
    ''' </summary>
    Public Shared Function GetRecordingEx(RECORDING_ID As Guid) As DataSet
        Dim acc As New AccessoDati
        Return acc.LeggiDati("SELECT TOP 1 LOG_RECORDING.*, CAMERA_CONFIGURATION.* FROM LOG_RECORDING LEFT OUTER JOIN CAMERA_CONFIGURATION ON LOG_RECORDING.CAMERA_ID = CAMERA_CONFIGURATION.CAMERA_ID WHERE RECORDING_ID=@RECORDING_ID", New System.Data.SqlClient.SqlParameter() {
          New System.Data.SqlClient.SqlParameter("@RECORDING_ID", RECORDING_ID)
          }, False, "LOG_RECORDING")
    End Function
    ''' <summary>
    ''' With RaiseOnly set to True, nothing is written: the flag is removed, the existing CAMERA_ID
    ''' is returned and the event is raised so listeners can react. Otherwise the row is inserted,
    ''' the new id is written back into dati, and a notification is sent when SendServer is a
    ''' Boolean True and the insert succeeded. Returns the new id, or -1 on failure.
    ''' </summary>
    Public Shared Function InsertIPCamera(dati As Hashtable) As Integer
        Dim ris As Integer = -1
        If dati("RaiseOnly") IsNot Nothing AndAlso dati("RaiseOnly") = True Then
            dati.Remove("RaiseOnly")
            ris = CInt(dati("CAMERA_ID"))
        ElseIf dati IsNot Nothing AndAlso dati.Count > 0 Then
            ris = InsertIPCameraOnly(dati)
            dati("CAMERA_ID") = ris
            ' Any error while sending the notification is ignored, so the insert result is still
            ' returned and the event still fires.
            Try
                'Manda notifica
                If TypeOf dati("SendServer") Is Boolean AndAlso dati("SendServer") = True AndAlso
                    ris >= 0 Then
                    Globali.AccDatiHTTP.InvioComando(String.Format("insertCam=1&camid={0}", dati("CAMERA_ID")), "")
                End If
            Catch ex As Exception

            End Try
        End If
        ' AddNEW is set before raising so CamChange handlers can tell an insert from an update.
        ' InsertIPCameraOnly and UpdateIPCamera exclude this key, so the same Hashtable can be
        ' passed to them later.
        dati("AddNEW") = True
        If ris >= 0 Then
            RaiseEvent CamChange(dati)
        End If
        Return ris
    End Function

    ''' <summary>
    ''' Builds and runs an INSERT into CAMERA_CONFIGURATION from the Hashtable, then reads the
    ''' generated id back with SCOPE_IDENTITY() in the same batch. Returns -1 when dati is empty,
    ''' when the call returns Nothing or an Exception object, or when anything throws.
    ''' </summary>
    Public Shared Function InsertIPCameraOnly(dati As Hashtable) As Integer
        Dim ris As Integer = -1
        Try
            Dim acc As New AccessoDati
            Dim table As String = "CAMERA_CONFIGURATION"
            If dati IsNot Nothing AndAlso dati.Count > 0 Then
                ' Defaults are applied only to keys that are absent or Nothing. They are written
                ' into the caller's Hashtable, so the caller and later CamChange handlers see
                ' them.
                If dati("Zona_ID") Is Nothing Then
                    dati("Zona_ID") = -1
                End If
                If dati("ZoneAssoc") Is Nothing Then
                    dati("ZoneAssoc") = 0
                End If
                If dati("AreeAssoc") Is Nothing Then
                    dati("AreeAssoc") = 0
                End If
                If dati("DurataRec") Is Nothing Then
                    dati("DurataRec") = 30
                End If
                If dati("inCiclico") Is Nothing Then
                    dati("inCiclico") = True
                End If
                Dim dbParametri(dati.Count - 1) As System.Data.SqlClient.SqlParameter
                Dim campi As String = String.Empty
                Dim segnaposti As String = String.Empty
                Dim i As Long = 0
                Dim chiave(dati.Count - 1) As String
                ' Keys are copied into an array first, and each surviving key yields one column
                ' name, one @key placeholder and one parameter, kept in the same order.
                dati.Keys.CopyTo(chiave, 0)
                For Each c As String In chiave
                    ' Null values and the control keys RIAVVIA, SENDSERVER and ADDNEW, matched in
                    ' any letter case, never reach the SQL.
                    If dati(c) IsNot Nothing AndAlso Not c.ToUpper = "RIAVVIA" AndAlso Not c.ToUpper = "SENDSERVER" AndAlso Not c.ToUpper = "ADDNEW" Then
                        ' CAMERA_ID is left out of the column list so the database supplies the
                        ' new id. The key still gets a parameter, which the INSERT does not
                        ' reference.
                        If Not c.ToUpper = "CAMERA_ID" Then
                            campi &= String.Format("{0},", c)
                            segnaposti &= String.Format("@{0},", c)
                        End If
                        ' UShort values are converted so the parameter is created from a signed
                        ' Integer rather than an unsigned type.
                        If TypeOf dati(c) Is UShort Then
                            dbParametri(i) = New System.Data.SqlClient.SqlParameter(String.Format("@{0}", c), CInt(dati(c)))
                        Else
                            dbParametri(i) = New System.Data.SqlClient.SqlParameter(String.Format("@{0}", c), dati(c))
                        End If
                        i += 1
                    End If
                Next
                ' Removes the trailing comma left by the loop, so a single column "Nome," becomes
                ' "Nome".
                campi = campi.TrimEnd(","c)
                segnaposti = segnaposti.TrimEnd(","c)
                Dim query As String = String.Format("INSERT INTO {0} ({1}) VALUES({2}); SELECT SCOPE_IDENTITY() AS valore", table, campi, segnaposti)
                Dim valore As Object = acc.ExecuteScalar(query, dbParametri)
                If valore Is Nothing OrElse TypeOf valore Is Exception Then
                    ris = -1
                Else
                    ris = TypeCheck.CNullI(valore)
                End If
            End If
        Catch ex As Exception

        End Try
        Return ris
    End Function
    Public Shared Function UpdateIPCamera(dati As Hashtable) As Boolean
        Dim ris As Boolean = False
        If dati("RaiseOnly") IsNot Nothing AndAlso dati("RaiseOnly") = True Then
            ris = True
        Else
            Dim acc As New AccessoDati
            Dim table As String = "CAMERA_CONFIGURATION"
            Dim campi As String = String.Empty
            Dim dbParametri(-1) As System.Data.SqlClient.SqlParameter
            For Each scheda As DictionaryEntry In dati
                If scheda.Value IsNot Nothing AndAlso Not scheda.Key.ToString.ToUpper = "RIAVVIA" AndAlso
                    Not scheda.Key.ToUpper = "ADDNEW" AndAlso Not scheda.Key.ToString.ToUpper = "DELETE" AndAlso Not scheda.Key.ToString.ToUpper = "SENDSERVER" AndAlso
                    Not scheda.Key.ToString.ToUpper = "SENZARAISE" Then
                    ' The parameter array starts empty and grows by one slot per accepted entry,
                    ' so its length always equals the number of entries kept.
                    ReDim Preserve dbParametri(dbParametri.Length)
                    dbParametri(dbParametri.Length - 1) = New System.Data.SqlClient.SqlParameter(scheda.Key.ToString, scheda.Value)
                    If Not "CAMERA_ID" = scheda.Key.ToString.ToUpper Then
                        campi &= String.Format("{0}=@{0},", scheda.Key.ToString)
                    End If
                End If
            Next
            campi = campi.TrimEnd(","c)
            Dim query As String = String.Format("UPDATE {0} SET {1} WHERE {2}=@{2}", table, campi, "CAMERA_ID")
            ris = acc.ExecuteNonQuery(query, dbParametri)
            Try
                'Manda notifica
                If TypeOf dati("SendServer") Is Boolean AndAlso dati("SendServer") = True Then
                    If ris Then
                        If dati.Item("DELETE") IsNot Nothing AndAlso dati.Item("DELETE") = True Then
                            Globali.AccDatiHTTP.InvioComando(String.Format("deleteCam=1&camid={0}", dati.Item("CAMERA_ID")), "")
                        ElseIf dati.Item("AddNEW") IsNot Nothing AndAlso dati.Item("AddNEW") = True Then
                            Globali.AccDatiHTTP.InvioComando(String.Format("insertCam=1&camid={0}", dati.Item("CAMERA_ID")), "")
                        Else
                            Globali.AccDatiHTTP.InvioComando(String.Format("changeCam={0}&camid={1}", CInt(dati.Item("RIAVVIA")), dati.Item("CAMERA_ID")), "")
                        End If
                    End If
                End If
            Catch ex As Exception

            End Try
        End If
        If ris Then
            ' Any Boolean SenzaRaise, whether True or False, suppresses the event. Only its
            ' absence, or a non-Boolean value, lets CamChange fire.
            If Not TypeOf dati("SenzaRaise") Is Boolean Then
                RaiseEvent CamChange(dati)
            End If
        End If
        Return ris
    End Function
    ''' <summary>
    ''' Deletes the camera row by CAMERA_ID unless RaiseOnly is True, which counts as success
    ''' without touching the database. Errors from the delete leave the result False.
    ''' </summary>
    Public Shared Function DeleteIPCamera(dati As [Hashtable]) As Boolean
        Dim ris As Boolean = False
        If dati("RaiseOnly") IsNot Nothing AndAlso dati("RaiseOnly") = True Then
            ris = True
        Else
            Try
                Dim acc As New AccessoDati
                Dim query As String = "DELETE FROM CAMERA_CONFIGURATION WHERE CAMERA_ID=@CAMERA_ID"
                Dim dbParametri() As System.Data.SqlClient.SqlParameter = {
              New System.Data.SqlClient.SqlParameter("@CAMERA_ID", dati("CAMERA_ID"))
          }
                ris = acc.ExecuteNonQuery(query, dbParametri)
            Catch ex As Exception

            End Try
        End If
        ' This block sits outside the RaiseOnly branch, so a RaiseOnly call with SendServer True
        ' still sends deleteCam.
        Try
            'Manda notifica
            If TypeOf dati("SendServer") Is Boolean AndAlso dati("SendServer") = True Then
                If ris Then
                    Globali.AccDatiHTTP.InvioComando(String.Format("deleteCam=1&camid={0}", dati.Item("CAMERA_ID")), "")
                End If
            End If
        Catch ex As Exception

        End Try
        If ris Then
            RaiseEvent CamChange(dati)
        End If
        Return ris
    End Function

    ''' <summary>
    ''' Inserts a recording log row from the Hashtable, using every key as a column. Missing
    ''' STARTTIME, ENDTIME, CREATEDATETIME and DELETEDDATETIME get 1970-01-01. The year-above-1990
    ''' filters in this class exclude that value.
    ''' </summary>
    Public Shared Sub InsertRecording(dati As Hashtable)
        Dim acc As New AccessoDati
        Dim table As String = "LOG_RECORDING"
        If Not dati.Contains("STARTTIME") Then
            dati("STARTTIME") = New DateTime(1970, 1, 1)
        End If
        If Not dati.Contains("ENDTIME") Then
            dati("ENDTIME") = New DateTime(1970, 1, 1)
        End If
        If Not dati.Contains("CREATEDATETIME") Then
            dati("CREATEDATETIME") = New DateTime(1970, 1, 1)
        End If
        If Not dati.Contains("DELETEDDATETIME") Then
            dati("DELETEDDATETIME") = New DateTime(1970, 1, 1)
        End If
        If dati IsNot Nothing AndAlso dati.Count > 0 Then
            Dim dbParametri(dati.Count - 1) As System.Data.SqlClient.SqlParameter
            Dim campi As String = String.Empty
            Dim segnaposti As String = String.Empty
            Dim i As Long = 0
            Dim chiave(dati.Count - 1) As String
            dati.Keys.CopyTo(chiave, 0)
            ' Unlike the camera insert, no key is skipped here, so every entry, including null
            ' values, becomes a column and a parameter.
            For Each c As String In chiave
                campi &= String.Format("{0},", c)
                segnaposti &= String.Format("@{0},", c)
                dbParametri(i) = New System.Data.SqlClient.SqlParameter(String.Format("@{0}", c), dati(c))
                i += 1
            Next
            campi = campi.TrimEnd(","c)
            segnaposti = segnaposti.TrimEnd(","c)
            Dim query As String = String.Format("INSERT INTO {0} ({1}) VALUES({2})", table, campi, segnaposti)
            acc.ExecuteNonQuery(query, dbParametri)
        End If
    End Sub
    Public Shared Sub UpdateRecording(dati As Hashtable)
        Dim acc As New AccessoDati
        Dim table As String = "LOG_RECORDING"
        Dim campi As String = String.Empty
        Dim dbParametri(-1) As System.Data.SqlClient.SqlParameter
        If dati IsNot Nothing AndAlso dati.Count > 0 Then
            For Each scheda As DictionaryEntry In dati
                If scheda.Value IsNot Nothing Then
                    ReDim Preserve dbParametri(dbParametri.Length)
                    dbParametri(dbParametri.Length - 1) = New System.Data.SqlClient.SqlParameter(scheda.Key.ToString, scheda.Value)
                    If Not "RECORDING_ID" = scheda.Key.ToString.ToUpper Then
                        campi &= String.Format("{0}=@{0},", scheda.Key.ToString)
                    End If
                End If
            Next
            campi = campi.TrimEnd(","c)
            Dim query As String = String.Format("UPDATE {0} SET {1} WHERE {2}=@{2}", table, campi, "RECORDING_ID")
            acc.ExecuteNonQuery(query, dbParametri)
        End If
    End Sub
    Public Shared Sub DeleteRecording(RECORDING_ID As Guid)
        Dim acc As New AccessoDati
        Dim query As String = "DELETE FROM LOG_RECORDING WHERE RECORDING_ID=@RECORDING_ID"
        Dim dbParametri() As System.Data.SqlClient.SqlParameter = {
          New System.Data.SqlClient.SqlParameter("@RECORDING_ID", RECORDING_ID)
      }
        acc.ExecuteNonQuery(query, dbParametri)
    End Sub
    ''' <summary>
    ''' Removes every log row whose FILELOCATION equals the given path, which may be more than one
    ''' row.
    ''' </summary>
    Public Shared Sub DeleteRecording(FILELOCATION As String)
        Dim acc As New AccessoDati
        Dim query As String = "DELETE FROM LOG_RECORDING WHERE FILELOCATION=@FILELOCATION"
        Dim dbParametri() As System.Data.SqlClient.SqlParameter = {
          New System.Data.SqlClient.SqlParameter("@FILELOCATION", FILELOCATION)
      }
        acc.ExecuteNonQuery(query, dbParametri)
    End Sub
    ''' <summary>
    ''' Only rows with a camera id of zero or above are deleted. Rows with a negative CAMERA_ID
    ''' stay.
    ''' </summary>
    Public Shared Sub DeleteAllRecording()
        Dim acc As New AccessoDati
        Dim query As String = "DELETE FROM LOG_RECORDING WHERE CAMERA_ID>-1"
        acc.ExecuteNonQuery(query)
    End Sub
End Class
