''' <summary>
''' Keeps the StatoSistema table, whose row holds Quad, Cam, OrdineCam, ciclica and fullscreen
''' values. GetStato makes sure a row exists: if the table reads back empty, it inserts a default
''' row through Insert and reads again. Insert and Update build their SQL from hashtable keys and
''' leave StatoID out of the written columns, and Update selects its row by StatoID. DeleteAll
''' empties a given table by a numeric column and returns any failure as an Exception instead of
''' throwing.
''' </summary>
Public Class StatoSysManager

#Region "GetStato"
    Public Shared Function GetStato() As DataSet
        Dim ADL As New AccessoDati
        Dim sql As String = "SELECT * FROM StatoSistema"
        Dim ds As DataSet = ADL.LeggiDati(sql, False, "StatoSistema")
        ' Only an empty table triggers the default row, while a Nothing DataSet or one with no
        ' tables is returned unchanged.
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 _
                              AndAlso ds.Tables(0).Rows.Count = 0 Then
            Dim ht As New Hashtable
            ht("Quad") = 0
            ht("Cam") = 0
            ht("OrdineCam") = String.Empty
            ht("ciclica") = False
            ht("fullscreen") = False

            Insert(ht)
            ' The second read returns the row as stored, including the StatoID the database
            ' assigned.
            Return ADL.LeggiDati(sql, False, "StatoSistema")
        End If
        Return ds
    End Function
#End Region


    Public Shared Function Insert(ByVal dati As Hashtable) As Integer
        Dim ADL As New AccessoDati
        Dim Tablename As String = "StatoSistema"
        If Not dati Is Nothing AndAlso dati.Count > 0 Then

            Dim sql As String
            Dim listacampi As String
            Dim listavalue As String
            Dim i As Long

            Dim listapar(dati.Count - 1) As System.Data.SqlClient.SqlParameter
            listacampi = String.Empty
            listavalue = String.Empty

            i = 0
            Dim listakey(dati.Count - 1) As String
            dati.Keys.CopyTo(listakey, 0)
            For Each kAdd As String In listakey
                ' StatoID, in any case, is left out of the columns but keeps its parameter, so
                ' listapar has no empty slot.
                If kAdd.ToLower <> "statoid" Then
                    listacampi &= String.Format("{0},", kAdd)
                    listavalue &= String.Format("@{0},", kAdd)
                End If
                listapar(i) = New System.Data.SqlClient.SqlParameter(String.Format("@{0}", kAdd), dati(kAdd))
                i += 1
            Next

            listacampi = listacampi.TrimEnd(",")
            listavalue = listavalue.TrimEnd(",")
            ' SCOPE_IDENTITY in the same batch returns the identity created by this INSERT. CNullI
            ' maps a null result to 0, the same value returned for Nothing or empty input.
            sql = String.Format("INSERT INTO {0} ({1}) VALUES({2}); SELECT SCOPE_IDENTITY() AS valore", Tablename, listacampi, listavalue)
            Return CNullI(ADL.ExecuteScalar(sql, listapar))
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Update di una registrazione
    ''' </summary>
    Public Shared Sub Update(ByVal dati As Hashtable)
        ' Every exception is passed on to the caller.
        Try
            Dim ADL As New AccessoDati
            Dim Tablename As String = "StatoSistema"

            Dim sql As String
            Dim listacampi As String
            Dim pars(-1) As System.Data.SqlClient.SqlParameter
            Dim parsrow As DictionaryEntry

            listacampi = String.Empty

            ' Values that are Nothing are skipped, and dati must contain StatoID because the WHERE
            ' clause matches on it.
            For Each parsrow In dati
                If Not parsrow.Value Is Nothing Then
                    ReDim Preserve pars(pars.Length)
                    pars(pars.Length - 1) = New System.Data.SqlClient.SqlParameter(parsrow.Key.ToString(), parsrow.Value)
                    If parsrow.Key.ToString.ToLower <> "statoid" Then
                        listacampi &= String.Format("{0}=@{0},", parsrow.Key.ToString)
                    End If
                End If
            Next

            listacampi = listacampi.TrimEnd(",")
            sql = String.Format("UPDATE {0} SET {1} WHERE {2}=@{2}", Tablename, listacampi, "StatoID")
            ADL.ExecuteNonQuery(sql, pars)
        Catch ex As Exception
            Throw
        End Try

    End Sub


    Public Shared Function DeleteAll(ByVal Tablename As String, ByVal fid As String) As Exception
        Try
            Dim ADL As New AccessoDati
            ' The table and column names are put into the SQL text as given, so they must be plain
            ' identifiers. The condition ">=0" matches every row whose column value is zero or
            ' more.
            Dim sql As String = String.Format("DELETE FROM {0} WHERE {1}>=0", Tablename, fid)

            Dim pars(-1) As System.Data.SqlClient.SqlParameter
            ADL.ExecuteNonQuery(sql, pars)
        Catch ex As Exception
            ' Failures come back as the returned Exception, and Nothing means the delete ran
            ' without error.
            Return ex
        End Try
        Return Nothing
    End Function


End Class
