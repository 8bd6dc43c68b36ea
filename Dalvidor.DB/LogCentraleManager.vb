''' <summary>
''' Stores and reads event rows split across Log_Eventi_Centrale and Log_Eventi_Altro. Except for
''' GetEventiAllarme, each read loads Log_Eventi_Centrale first and then merges Log_Eventi_Altro
''' under the same table name, so callers see one combined table. A failure on the second read is
''' swallowed and leaves only the first table's rows. Writes and deletes choose the table through
''' the private Tabella helper from the isAltro flag, and rows are identified by the LogIdC Guid.
''' </summary>
Public Class LogCentraleManager
    Public Shared Function GetEventi() As DataSet
        Dim Acc As New AccessoDati
        Dim strComm As String = "SELECT * FROM Log_Eventi_Centrale"
        Dim dtLogs = Acc.LeggiDati(strComm, False, "Log_Eventi_Centrale")
        Try
            strComm = "SELECT * FROM Log_Eventi_Altro"
            ' Both reads are given the table name Log_Eventi_Centrale, so Merge appends the Altro
            ' rows into the same DataTable instead of adding a second table.
            dtLogs.Merge(Acc.LeggiDati(strComm, False, "Log_Eventi_Centrale"))
        Catch ex As Exception
        End Try

        Return dtLogs
    End Function

    Public Shared Function GetEventiLim(giorno As Date) As DataSet
        ' The window is half-open, from giorno up to but not including the same time one day
        ' later. For a giorno at midnight, that covers exactly that calendar day.
        Dim giorno1 As Date = DateAdd(DateInterval.Day, 1, giorno)
        Dim Acc As New AccessoDati
        Dim strComm As String = "SELECT EventoID,ID,Stato,DataOraEv FROM Log_Eventi_Centrale WHERE (DataOraEv>=@DataOraEv AND DataOraEv<@DataOraEv1)"
        Dim Param() As SqlClient.SqlParameter = {New SqlClient.SqlParameter("@DataOraEv", giorno),
                                                 New SqlClient.SqlParameter("@DataOraEv1", giorno1)}
        Dim dtLogs = Acc.LeggiDati(strComm, Param, False, "Log_Eventi_Centrale")
        Try
            strComm = "SELECT EventoID,ID,Stato,DataOraEv FROM Log_Eventi_Altro WHERE (DataOraEv>=@DataOraEv AND DataOraEv<@DataOraEv1)"
            Param = {New SqlClient.SqlParameter("@DataOraEv", giorno),
                     New SqlClient.SqlParameter("@DataOraEv1", giorno1)}
            dtLogs.Merge(Acc.LeggiDati(strComm, Param, False, "Log_Eventi_Centrale"))
        Catch ex As Exception
        End Try

        Return dtLogs
    End Function

    ''' <summary>
    ''' Same half-open window as the one-day overload, but the caller gives both ends.
    ''' </summary>
    Public Shared Function GetEventiLim(BeginTime As Date, EndTime As Date) As DataRowCollection
        Dim Acc As New AccessoDati
        Dim strComm As String = "SELECT EventoID,ID,Stato,DataOraEv FROM Log_Eventi_Centrale WHERE (DataOraEv>=@DataOraEv AND DataOraEv<@DataOraEv1)"
        Dim Param() As SqlClient.SqlParameter = {New SqlClient.SqlParameter("@DataOraEv", BeginTime),
                                                 New SqlClient.SqlParameter("@DataOraEv1", EndTime)}
        Dim dtLogs = Acc.LeggiDati(strComm, Param, False, "Log_Eventi_Centrale")
        Try
            strComm = "SELECT EventoID,ID,Stato,DataOraEv FROM Log_Eventi_Altro WHERE (DataOraEv>=@DataOraEv AND DataOraEv<@DataOraEv1)"
            Param = {New SqlClient.SqlParameter("@DataOraEv", BeginTime),
                     New SqlClient.SqlParameter("@DataOraEv1", EndTime)}
            dtLogs.Merge(Acc.LeggiDati(strComm, Param, False, "Log_Eventi_Centrale"))
        Catch ex As Exception
        End Try

        ' Tables(0) is the merged table. Nothing is returned when LeggiDati gave no dataset or no
        ' table.
        If Not dtLogs Is Nothing AndAlso dtLogs.Tables.Count > 0 Then
            Return dtLogs.Tables(0).Rows
        End If
        Return Nothing
    End Function


    Public Shared Function GetEventiAllarme() As DataSet
        Dim Acc As New AccessoDati
        ' Only Log_Eventi_Centrale is read here, sorted newest first and cut to the latest 15 rows
        ' with EventoID 3 or 4.
        Dim strComm As String = "SELECT TOP 15 EventoID,ID,Stato,DataOraEv FROM Log_Eventi_Centrale WHERE (EventoID=3 OR EventoID=4) ORDER BY DataOraEv DESC"
        Return Acc.LeggiDati(strComm, False, "Log_Eventi_Centrale")
    End Function

    ''' <summary>
    ''' isAltro picks Log_Eventi_Altro (the throttled CambioStato and Motion events of
    ''' clsEventiCentrale), else Log_Eventi_Centrale. Keys with a Nothing value are left out; a row
    ''' without LogIdC gets a new one.
    ''' </summary>
    Public Shared Function Insert(dati As Hashtable, Optional isAltro As Boolean = False)
        If dati Is Nothing OrElse dati.Count = 0 Then Return -1
        ' The generated Guid is written back into the caller's Hashtable, so after the call dati
        ' holds the LogIdC that Update and Delete need.
        If dati("LogIdC") Is Nothing Then dati("LogIdC") = Guid.NewGuid
        Dim campi As String = String.Empty
        Dim valori As String = String.Empty
        Dim Parametri As New List(Of SqlClient.SqlParameter)
        For Each item As DictionaryEntry In dati
            If item.Value IsNot Nothing Then
                campi &= String.Format("{0},", item.Key)
                valori &= String.Format("@{0},", item.Key)
                Parametri.Add(New SqlClient.SqlParameter("@" & item.Key.ToString, item.Value))
            End If
        Next
        ' The result is whatever ExecuteScalar returns; -1 is returned only for null or empty
        ' input.
        Dim strComm As String = String.Format("INSERT INTO {0} ({1}) VALUES({2})", Tabella(isAltro), campi.TrimEnd(","), valori.TrimEnd(","))
        Dim Acc As New AccessoDati
        Return Acc.ExecuteScalar(strComm, Parametri.ToArray)
    End Function

    ''' <summary>
    ''' dati must hold LogIdC; the other keys are written.
    ''' </summary>
    Public Shared Sub Update(dati As Hashtable, Optional isAltro As Boolean = False)
        Dim campi As String = String.Empty
        Dim Parametri As New List(Of SqlClient.SqlParameter)
        For Each item As DictionaryEntry In dati
            If item.Value IsNot Nothing Then
                ' LogIdC is kept out of the SET list but still gets a parameter, which the WHERE
                ' clause binds. The key check ignores case.
                If item.Key.ToString.ToLower <> "logidc" Then campi &= String.Format("{0}=@{0},", item.Key)
                Parametri.Add(New SqlClient.SqlParameter("@" & item.Key.ToString, item.Value))
            End If
        Next
        Dim strComm As String = String.Format("UPDATE {0} SET {1} WHERE LogIdC=@LogIdC", Tabella(isAltro), campi.TrimEnd(","))
        Dim Acc As New AccessoDati
        Acc.ExecuteNonQuery(strComm, Parametri.ToArray)
    End Sub

    ''' <summary>
    ''' Removes every row in the chosen table whose DataOraEv equals the given time exactly, which
    ''' can be more than one row.
    ''' </summary>
    Public Shared Sub Delete(DataOraEv As DateTime, Optional isAltro As Boolean = False)
        Dim Param() As SqlClient.SqlParameter = {New SqlClient.SqlParameter("@DataOraEv", DataOraEv)}
        Dim Acc As New AccessoDati
        Acc.ExecuteNonQuery("DELETE FROM " & Tabella(isAltro) & " WHERE DataOraEv=@DataOraEv", Param)
    End Sub
    Public Shared Sub Delete(LogIdC As Guid, Optional isAltro As Boolean = False)
        Dim Param() As SqlClient.SqlParameter = {New SqlClient.SqlParameter("@LogIdC", LogIdC)}
        Dim Acc As New AccessoDati
        Acc.ExecuteNonQuery("DELETE FROM " & Tabella(isAltro) & " WHERE LogIdC=@LogIdC", Param)
    End Sub

    ''' <summary>
    ''' Clears the whole chosen table with no filter.
    ''' </summary>
    Public Shared Sub DeleteAll(isAltro As Boolean)
        Dim Acc As New AccessoDati
        Acc.ExecuteNonQuery("DELETE FROM " & Tabella(isAltro))
    End Sub

    Private Shared Function Tabella(isAltro As Boolean) As String
        Return If(isAltro, "Log_Eventi_Altro", "Log_Eventi_Centrale")
    End Function
End Class
