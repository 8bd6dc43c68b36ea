''' <summary>
''' Reads and maintains rows of Server_Configuration through AccessoDatiLoc, which takes SQLite
''' parameters. GetServer and GetServerList return the table's rows as a DataSet. InsertServer and
''' UpdateServer build their column lists from hashtable keys and leave Server_ID out of the written
''' columns, so the database assigns it on insert and it only selects the row on update.
''' InsertServer returns the new rowid, which a caller can pass back as Server_ID to UpdateServer or
''' DeleteServer. Each method creates its own AccessoDatiLoc, so calls share no state.
''' </summary>
Public Class ServerManager

#Region "Gestione Server"

    ''' <summary>
    ''' The integer ID is concatenated into the SQL text, so no parameter array is passed to
    ''' LeggiDati here.
    ''' </summary>
    Public Shared Function GetServer(ByVal Server_ID As Integer) As DataSet
        Dim ADL As New AccessoDatiLoc
        Dim sql As String = "SELECT DISTINCT * " & _
                            "FROM Server_Configuration " & _
                            "WHERE Server_ID=" & Server_ID

        Return ADL.LeggiDati(sql, False, "Server_Configuration")
    End Function

    Public Shared Function GetServerList() As DataSet
        Dim ADL As New AccessoDatiLoc
        Dim sql As String = "SELECT DISTINCT * " & _
                            "FROM Server_Configuration"

        Return ADL.LeggiDati(sql, False, "Server_Configuration")
    End Function

    ''' <summary>
    ''' inserisce una registrazione
    ''' </summary>
    ''' <param name="dati">hastable con i dati da inserire PK_Name, PK_Value, [dati...]</param>
    Public Shared Function InsertServer(ByVal dati As Hashtable) As Integer
        Dim ADL As New AccessoDatiLoc
        Dim Tablename As String = "Server_Configuration"
        If Not dati Is Nothing AndAlso dati.Count > 0 Then

            Dim sql As String
            Dim listacampi As String
            Dim listavalue As String
            Dim i As Long

            Dim listapar(dati.Count - 1) As System.Data.SQLite.SQLiteParameter
            listacampi = String.Empty
            listavalue = String.Empty

            i = 0
            Dim listakey(dati.Count - 1) As String
            dati.Keys.CopyTo(listakey, 0)
            ' Copying the keys into an array fixes one order, so the column list, the value list
            ' and listapar line up position by position.
            For Each kAdd As String In listakey
                ' Server_ID, in any case, is left out of the columns, but its parameter is still
                ' created, so listapar has exactly dati.Count filled slots.
                If kAdd.ToLower <> "server_id" Then
                    listacampi &= String.Format("{0},", kAdd)
                    listavalue &= String.Format("@{0},", kAdd)
                End If
                listapar(i) = New System.Data.SQLite.SQLiteParameter(String.Format("@{0}", kAdd), dati(kAdd))
                i += 1
            Next

            listacampi = listacampi.TrimEnd(",")
            listavalue = listavalue.TrimEnd(",")
            ' last_insert_rowid runs in the same batch, so ExecuteScalar returns the rowid just
            ' assigned. CNullI turns a null or non-numeric result into 0, so 0 signals a failed
            ' read while -1 signals Nothing or empty input.
            sql = String.Format("INSERT INTO {0} ({1}) VALUES({2}); SELECT last_insert_rowid() AS valore", Tablename, listacampi, listavalue)
            Return CNullI(ADL.ExecuteScalar(sql, listapar))
        End If
        Return -1
    End Function

    ''' <summary>
    ''' Update di una registrazione
    ''' </summary>
    Public Shared Function UpdateServer(ByVal dati As Hashtable) As Boolean
        Dim ADL As New AccessoDatiLoc
        Dim Tablename As String = "Server_Configuration"
        If Not dati Is Nothing AndAlso dati.Count > 0 Then
            Dim sql As String
            Dim listacampi As String
            Dim i As Long

            Dim listapar(dati.Count - 1) As System.Data.SQLite.SQLiteParameter
            listacampi = String.Empty

            i = 0
            Dim listakey(dati.Count - 1) As String
            dati.Keys.CopyTo(listakey, 0)
            For Each kAdd As String In listakey
                ' Server_ID is kept out of SET but keeps its parameter, because the WHERE clause
                ' needs it, so dati must contain it.
                If kAdd.ToLower <> "server_id" Then
                    listacampi &= String.Format("{0}=@{0},", kAdd)
                End If
                listapar(i) = New System.Data.SQLite.SQLiteParameter(String.Format("@{0}", kAdd), dati(kAdd))
                i += 1
            Next

            listacampi = listacampi.TrimEnd(",")
            ' Keys Server_ID and Nome, for example, give "UPDATE Server_Configuration SET
            ' Nome=@Nome WHERE Server_ID=@Server_ID".
            sql = String.Format("UPDATE {0} SET {1} WHERE {2}=@{2}", Tablename, listacampi, "Server_ID")

            ' The Boolean comes straight from ExecuteNonQuery, and Nothing or an empty hashtable
            ' gives False without touching the database.
            Return ADL.ExecuteNonQuery(sql, listapar)
        End If
        Return False
    End Function

    Public Shared Sub DeleteServer(ByVal Server_ID As Integer)
        Dim ADL As New AccessoDatiLoc
        Dim pars As System.Data.SQLite.SQLiteParameter()

        Dim sql As String = "DELETE FROM Server_Configuration WHERE Server_ID=@Server_ID"
        ' Here the ID goes in as a parameter, unlike in GetServer.
        pars = New System.Data.SQLite.SQLiteParameter() {New System.Data.SQLite.SQLiteParameter("@Server_ID", Server_ID)}

        ADL.ExecuteNonQuery(sql, pars)
    End Sub


#End Region

End Class
