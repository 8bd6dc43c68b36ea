''' <summary>
''' Reads and writes rows of the EmailSettings table, building INSERT and UPDATE statements from a
''' Hashtable whose keys are column names and whose values become SqlClient parameters. Update first
''' tries an UPDATE keyed on ID and falls back to Insert when AccessoDati reports failure. On
''' success it triggers a reset, either through Globali.AccDatiHTTP or locally through Email.Reset.
''' The SendServer key is never written as a column; it only picks which reset runs.
''' </summary>
Public Class EmailManager
    Public Shared Function Seleziona(ID As Integer) As DataSet
        Dim Acc As New AccessoDati
        Dim strComm As String = "SELECT DISTINCT * FROM EmailSettings WHERE ID=" & ID
        Return Acc.LeggiDati(strComm, False, "EmailSettings")
    End Function

    Public Shared Function SelezionaTutti() As DataSet
        Dim Acc As New AccessoDati
        Dim strComm As String = "SELECT DISTINCT * FROM EmailSettings"
        Return Acc.LeggiDati(strComm, False, "EmailSettings")
    End Function

    Public Shared Function Insert(dati As Hashtable)
        Dim Acc As New AccessoDati
        Dim Tabella As String = "EmailSettings"
        Dim strComm As String
        ' Null or empty dati skips the database and returns -1. Keys with a Nothing value are left
        ' out, and SendServer is dropped from both lists. Column names and parameter names are
        ' appended in the same pass, so they stay in the same order.
        If Not dati Is Nothing AndAlso dati.Count > 0 Then
            Dim Parametri(dati.Count - 1) As System.Data.SqlClient.SqlParameter
            Dim campi As String = String.Empty
            Dim valori As String = String.Empty
            Dim c As Long = 0
            Dim key(dati.Count - 1) As String
            dati.Keys.CopyTo(key, 0)
            For Each item In key
                If Not dati(item) Is Nothing Then
                    If item.ToUpper = "SENDSERVER" Then
                        Continue For
                    End If
                    campi = campi & String.Format("{0},", item)
                    valori = valori & String.Format("@{0},", item)
                    Parametri(c) = New SqlClient.SqlParameter(String.Format("@{0}", item), dati(item))
                    c += 1
                End If
            Next
            ' Drops the trailing separator left by the loop, so for example "A,B," becomes "A,B".
            campi = campi.TrimEnd(",")
            valori = valori.TrimEnd(",")
            strComm = String.Format("INSERT INTO {0} ({1}) VALUES({2})", Tabella, campi, valori)
            ' The ExecuteScalar result is returned as is; Update treats a returned Exception
            ' object as a failed insert.
            Return Acc.ExecuteScalar(strComm, Parametri)
        Else
            Return -1
        End If
    End Function

    Public Shared Function Update(dati As Hashtable) As Boolean
        Dim ret As Boolean = True

        Dim Acc As New AccessoDati
        Dim Tabella As String = "EmailSettings"
        Dim strComm As String
        If Not dati Is Nothing AndAlso dati.Count > 0 Then
            Dim Parametri(dati.Count - 1) As System.Data.SqlClient.SqlParameter
            Dim campi As String = String.Empty
            Dim c As Long = 0
            Dim key(dati.Count - 1) As String
            dati.Keys.CopyTo(key, 0)
            For Each item In key
                If Not dati(item) Is Nothing Then
                    If item.ToUpper = "SENDSERVER" Then
                        Continue For
                    End If
                    ' ID, when present, also lands in the SET list as ID=@ID, and its parameter is
                    ' the one the WHERE clause binds, so dati must contain ID to match a row.
                    campi = campi & String.Format("{0}=@{0},", item)
                    Parametri(c) = New SqlClient.SqlParameter(String.Format("@{0}", item), dati(item))
                    c += 1
                End If
            Next
            campi = campi.TrimEnd(",")

            strComm = String.Format("UPDATE {0} SET {1} WHERE {2}=@{2}",
                                    Tabella,
                                    campi,
                                    "ID")
            ' A False result sends the same dati to Insert. An Insert result of -1 does not count
            ' as failure; only an Exception does.
            If Acc.ExecuteNonQuery(strComm, Parametri) = False Then
                Dim ris As Object = Insert(dati)
                If TypeOf ris Is Exception Then ret = False
            End If
        End If
        If ret = True Then
            ' A missing SendServer key reads as Nothing, which is not Boolean. So a missing key, a
            ' False value or a Nothing dati all fall through to Email.Reset.
            If Not dati Is Nothing AndAlso TypeOf dati("SendServer") Is Boolean AndAlso dati("SendServer") = True Then
                Globali.AccDatiHTTP.InvioComando("resetEmail=1", "")
            Else
                Email.Reset()
            End If
        End If
        Return ret
    End Function

    Public Shared Sub Delete(ID As Integer)
        Dim Acc As New AccessoDati
        Dim strComm As String = "DELETE FROM EmailSettings WHERE ID=@ID"
        Dim Param() As SqlClient.SqlParameter = {New SqlClient.SqlParameter("@ID", ID)}
        Acc.ExecuteNonQuery(strComm, Param)
    End Sub
End Class
