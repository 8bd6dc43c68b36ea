''' <summary>
''' Reads and writes the Log_Eventi and Log_Accessi tables through two data layers: AccessoDati with
''' SqlClient parameters and AccessoDatiLoc with SQLite parameters. Log_Eventi is read through
''' AccessoDati but inserted, updated and deleted through AccessoDatiLoc. Log_Accessi is read,
''' inserted and updated through AccessoDati and bulk-deleted through AccessoDatiLoc. Each write
''' method wraps its work in a Try that discards any exception, so callers get no sign of failure.
''' Updates locate the row by a key column: DataOra for events, AccessoID for accesses.
''' </summary>
Public Class LogManager
    Public Shared Function GetEventi(Debug As Boolean) As DataSet
        Dim acc As New AccessoDati
        Dim strComm As String = "SELECT * FROM Log_Eventi WHERE isDebug=@isDebug"
        Dim Param() As SqlClient.SqlParameter = {New SqlClient.SqlParameter("@isDebug", Debug)}
        Return acc.LeggiDati(strComm, Param, False, "Log_Eventi")
    End Function
    Public Shared Function GetEvento(dataOra As Date) As DataSet
        Dim Acc As New AccessoDati
        ' DataOra serves as the lookup key; TOP 1 returns a single row even when several rows
        ' share the same timestamp.
        Dim strComm As String = "SELECT TOP 1 * FROM Log_Eventi WHERE DataOra=@DataOra"
        Dim Param() As SqlClient.SqlParameter = {New SqlClient.SqlParameter("@DataOra", dataOra)}
        Return Acc.LeggiDati(strComm, Param, False, "Log_Eventi")
    End Function

    Public Shared Sub InsertEvento(dati As Hashtable)
        Dim strComm As String
        Try
            Dim Tabella As String = "Log_Eventi"
            ' The column list is fixed. Keys outside these six are ignored, and a missing key
            ' gives its parameter a Nothing value.
            strComm = String.Format("INSERT INTO {0} (DataOra,Descrizione,Utente,Tipo,Applicazione,isDebug) VALUES(@DataOra,@Descrizione,@Utente,@Tipo,@Applicazione,@isDebug)", Tabella)

            Dim Acc As New AccessoDatiLoc
            Dim Param() As SQLite.SQLiteParameter
            ReDim Param(5)
            Param(0) = New SQLite.SQLiteParameter("@DataOra", TypeCheck.CNullD(dati("DataOra")))
            Param(1) = New SQLite.SQLiteParameter("@Descrizione", dati("Descrizione"))
            Param(2) = New SQLite.SQLiteParameter("@Utente", dati("Utente"))
            Param(3) = New SQLite.SQLiteParameter("@Tipo", dati("Tipo"))
            Param(4) = New SQLite.SQLiteParameter("@Applicazione", dati("Applicazione"))
            Param(5) = New SQLite.SQLiteParameter("@isDebug", dati("isDebug"))

            Acc.ExecuteNonQuery(strComm, Param)
        Catch ex As Exception
        End Try
    End Sub 'InsertEvento

    Public Shared Function InsertEventoEx(dati As Hashtable)
        Return Nothing
    End Function

    Public Shared Sub UpdateEvento(dati As Hashtable)
        Dim strComm As String
        Try
            Dim Tabella As String = "Log_Eventi"
            Dim campi As String = String.Empty
            Dim acc As New AccessoDatiLoc
            Dim Param() As SQLite.SQLiteParameter = {}
            ' The array grows by one slot for each non-Nothing entry, and each parameter takes the
            ' key itself as its name.
            For Each item As DictionaryEntry In dati
                If Not item.Value Is Nothing Then
                    ReDim Preserve Param(Param.Length)
                    Param(Param.Length - 1) = New SQLite.SQLiteParameter(item.Key.ToString, item.Value)
                    If item.Key.ToString.ToLower <> "datora" Then
                        campi = campi & String.Format("{0}=@{0},", item.Key.ToString)
                    End If
                End If
            Next
            campi = campi.TrimEnd(",")
            ' The WHERE clause binds the DataOra parameter, so dati must carry the DataOra of the
            ' row to change.
            strComm = String.Format("UPDATE {0} SET {1} WHERE {2}=@{2}", Tabella, campi, "DataOra")
            acc.ExecuteNonQuery(strComm, Param)
        Catch ex As Exception
        End Try
    End Sub 'UpdateEvento

    Public Shared Sub DeleteEvento(DataOra As Date)
        Dim strComm As String
        Try
            ' Deletes every row whose DataOra equals the given time.
            strComm = "DELETE FROM Log_Eventi WHERE DataOra=@DataOra"
            Dim acc As New AccessoDatiLoc
            Dim Param() As SQLite.SQLiteParameter = {New SQLite.SQLiteParameter("@DataOra", DataOra)}
            acc.ExecuteNonQuery(strComm, Param)
        Catch ex As Exception
        End Try
    End Sub 'DeleteEvento

    Public Shared Sub DeleteAll()
        Dim strComm As String
        Try
            ' Rows whose Utente equals the fixed marker string are kept. Rows with a NULL Utente
            ' are kept too, because NOT applied to a NULL comparison is not true.
            strComm = "DELETE FROM Log_Eventi WHERE NOT Utente=@Utente"
            Dim acc As New AccessoDatiLoc
            Dim Param() As SQLite.SQLiteParameter = {New SQLite.SQLiteParameter("@Utente", "èé[]abc§#")}
            acc.ExecuteNonQuery(strComm, Param)
        Catch ex As Exception
        End Try
    End Sub 'DeleteAll


    Public Shared Function GetEventi() As DataSet
        Dim acc As New AccessoDati
        Dim strComm As String = "SELECT * FROM Log_Accessi"
        ' The empty parameter array selects the LeggiDati form that takes parameters, with nothing
        ' to bind.
        Dim Param() As SqlClient.SqlParameter = {}
        Return acc.LeggiDati(strComm, Param, False, "Log_Accessi")
    End Function

    Public Shared Sub InsertAccesso(dati As Hashtable)
        Dim strComm As String
        Try
            Dim acc As New AccessoDati
            Dim Tabella As String = "Log_Accessi"
            ' As with InsertEvento, the six columns are fixed and any other keys in dati are
            ' ignored.
            strComm = String.Format("INSERT INTO {0} (AccessoID,UserAgent,UserHostAddress,Utente,DateIn,DateOut) VALUES(@AccessoID,@UserAgent,@UserHostAddress,@Utente,@DateIn,@DateOut)", Tabella)

            Dim Param() As System.Data.SqlClient.SqlParameter
            ReDim Param(5)
            Param(0) = New SqlClient.SqlParameter("@AccessoID", dati("AccessoID"))
            Param(1) = New SqlClient.SqlParameter("@UserAgent", dati("UserAgent"))
            Param(2) = New SqlClient.SqlParameter("@UserHostAddress", dati("UserHostAddress"))
            Param(3) = New SqlClient.SqlParameter("@Utente", dati("Utente"))
            ' DateIn and DateOut go through TypeCheck.CNullD, as DataOra does in InsertEvento.
            Param(4) = New SqlClient.SqlParameter("@DateIn", TypeCheck.CNullD(dati("DateIn")))
            Param(5) = New SqlClient.SqlParameter("@DateOut", TypeCheck.CNullD(dati("DateOut")))

            acc.ExecuteNonQuery(strComm, Param)
        Catch ex As Exception
        End Try
    End Sub 'InsertAccesso

    Public Shared Sub UpdateAccesso(dati As Hashtable)
        Dim strComm As String
        Try
            Dim acc As New AccessoDati
            Dim Tabella As String = "Log_Accessi"
            Dim campi As String = String.Empty
            Dim Param() As SqlClient.SqlParameter = {}
            For Each item As DictionaryEntry In dati
                ' Keys starting with "Last" (case-sensitive) are skipped along with Nothing
                ' values. AccessoID gets a parameter for the WHERE clause but stays out of the SET
                ' list.
                If Not item.Value Is Nothing AndAlso Not item.Key.ToString.StartsWith("Last") Then
                    ReDim Preserve Param(Param.Length)
                    Param(Param.Length - 1) = New System.Data.SqlClient.SqlParameter(item.Key.ToString, item.Value)
                    If item.Key.ToString.ToLower <> "accessoid" Then
                        campi = campi & String.Format("{0}=@{0},", item.Key.ToString)
                    End If
                End If
            Next
            campi = campi.TrimEnd(",")
            strComm = String.Format("UPDATE {0} SET {1} WHERE {2}=@{2}", Tabella, campi, "AccessoID")
            acc.ExecuteNonQuery(strComm, Param)
        Catch ex As Exception
        End Try
    End Sub 'UpdateAccesso

    Public Shared Sub DeleteAllAcc()
        Dim strComm As String
        Try
            ' Same marker rule as DeleteAll, applied to Log_Accessi through AccessoDatiLoc.
            strComm = "DELETE FROM Log_Accessi WHERE NOT Utente=@Utente"
            Dim acc As New AccessoDatiLoc
            Dim Param() As SQLite.SQLiteParameter = {New SQLite.SQLiteParameter("@Utente", "èé[]abc§#")}
            acc.ExecuteNonQuery(strComm, Param)
        Catch ex As Exception
        End Try
    End Sub 'DeleteAllAcc

End Class
