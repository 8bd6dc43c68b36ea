''' <summary>
''' Classe gestione progrmmazione oraria degli allarmi e quant'altro si vorra'
''' </summary>
Public Class ProgOrarioManager

#Region "GetProgOrario"
    ''' <summary>
    ''' Reads every ProgrOrario row for one camera into a table named "ProgrOrario", with the ID
    ''' concatenated into the SQL as an integer. For any camera other than -1, that camera's
    ''' combination rows are merged into the same DataSet as a second table, "ProgrOrarioCombin".
    ''' For -1 only the first table comes back.
    ''' </summary>
    Public Shared Function GetProgOrario(ByVal cameraID As Integer) As DataSet

        Dim ADL As New AccessoDati
        Dim sql As String = "SELECT * " & _
                            "FROM ProgrOrario " & _
                            "WHERE CAMERA_ID=" & cameraID

        Dim ds As DataSet = ADL.LeggiDati(sql, False, "ProgrOrario")

        If cameraID <> -1 Then
            sql = "SELECT * " & _
                    "FROM ProgrOrarioCombin " & _
                    "WHERE CAMERA_ID=" & cameraID
            ds.Merge(ADL.LeggiDati(sql, False, "ProgrOrarioCombin"))
        End If

        Return ds
    End Function
#End Region
#Region "GetProgOrarioComb"
    ''' <summary>
    ''' Reads the programme row for one camera and one OraGiornSett value, then uses its Tipo column
    ''' to decide whether a combination row is attached.
    ''' </summary>
    Public Shared Function GetProgOrarioComb(ByVal cameraID As Integer, ByVal OraGiornSett As Integer) As DataSet

        Dim ADL As New AccessoDati
        Dim sql As String = String.Format("SELECT * " & _
                                            "FROM ProgrOrario " & _
                                            "WHERE (CAMERA_ID={0} AND OraGiornSett={1})", cameraID, OraGiornSett)

        Dim ds As DataSet = ADL.LeggiDati(sql, False, "ProgrOrario")
        ' Any exception while reading Tipo or merging is caught and dropped, so the caller still
        ' gets the ProgrOrario rows already loaded.
        Try
            If Not ds Is Nothing AndAlso ds.Tables.Count > 0 AndAlso _
                ds.Tables(0).Rows.Count > 0 Then
                ' CNullI turns a null or non-numeric Tipo into 0, so such a row never loads a
                ' combination.
                Dim tipo As Integer = CNullI(ds.Tables(0).Rows(0)("Tipo"))
                ' Tipo 0 or 1 loads nothing more, and a higher Tipo selects combination Tipo - 1.
                ' Tipo 3, for example, reads the ProgrOrarioCombin row with nCombin 2. Only the
                ' first row's Tipo is looked at.
                If tipo > 1 Then
                    sql = String.Format("SELECT * " & _
                      "FROM ProgrOrarioCombin " & _
                      "WHERE (CAMERA_ID={0} AND nCombin={1})", cameraID, tipo - 1)

                    ds.Merge(ADL.LeggiDati(sql, False, "ProgrOrarioCombin"))
                End If
            End If
        Catch ex As Exception
        End Try

        Return ds
    End Function
#End Region

    ''' <summary>
    ''' Builds an INSERT into ProgrOrario with one column and one @-named parameter per hashtable
    ''' key. Nothing or an empty hashtable returns Nothing without any database call.
    ''' </summary>
    Public Shared Function Insert(ByVal dati As Hashtable) As Object
        Dim ADL As New AccessoDati
        Dim Tablename As String = "ProgrOrario"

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
                ' prog_id, in any case, is left out of the columns so the table supplies it, yet
                ' its parameter is still added, so every one of the dati.Count slots in listapar
                ' is filled.
                If kAdd.ToLower <> "prog_id" Then
                    listacampi &= String.Format("{0},", kAdd)
                    listavalue &= String.Format("@{0},", kAdd)
                End If
                listapar(i) = New System.Data.SqlClient.SqlParameter(String.Format("@{0}", kAdd), dati(kAdd))
                i += 1
            Next

            ' Keys CAMERA_ID and Tipo, for example, end up as "CAMERA_ID,Tipo" and
            ' "@CAMERA_ID,@Tipo" once the trailing commas are trimmed.
            listacampi = listacampi.TrimEnd(",")
            listavalue = listavalue.TrimEnd(",")
            sql = String.Format("INSERT INTO {0} ({1}) VALUES({2})", Tablename, listacampi, listavalue)
            ' No SELECT follows the INSERT, so the returned object is whatever ExecuteScalar
            ' yields for the INSERT alone.
            Return ADL.ExecuteScalar(sql, listapar)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Works like Insert, but writes to ProgrOrarioCombin and leaves the pocid key out of the
    ''' columns.
    ''' </summary>
    Public Shared Function InsertComb(ByVal dati As Hashtable) As Object
        Dim ADL As New AccessoDati
        Dim Tablename As String = "ProgrOrarioCombin"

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
                If kAdd.ToLower <> "pocid" Then
                    listacampi &= String.Format("{0},", kAdd)
                    listavalue &= String.Format("@{0},", kAdd)
                End If
                listapar(i) = New System.Data.SqlClient.SqlParameter(String.Format("@{0}", kAdd), dati(kAdd))
                i += 1
            Next

            listacampi = listacampi.TrimEnd(",")
            listavalue = listavalue.TrimEnd(",")
            sql = String.Format("INSERT INTO {0} ({1}) VALUES({2})", Tablename, listacampi, listavalue)
            Return ADL.ExecuteScalar(sql, listapar)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Updates the row matched by OraGiornSett and CAMERA_ID, so dati must contain both. When
    ''' ExecuteNonQuery returns False, the same hashtable is passed to Insert. It returns False only
    ''' if Insert hands back an Exception object or something throws.
    ''' </summary>
    Public Shared Function Update(ByVal dati As Hashtable) As Boolean
        Try
            Dim ADL As New AccessoDati
            Dim Tablename As String = "ProgrOrario"

            Dim sql As String
            Dim listacampi As String
            Dim pars(-1) As System.Data.SqlClient.SqlParameter
            Dim parsrow As DictionaryEntry

            Dim outcome As Object
            listacampi = String.Empty

            For Each parsrow In dati
                If Not parsrow.Value Is Nothing Then
                    ' pars starts empty (upper bound -1) and grows by one slot for each key whose
                    ' value is not Nothing. Keys with Nothing values get neither a parameter nor a
                    ' SET entry.
                    ReDim Preserve pars(pars.Length)
                    pars(pars.Length - 1) = New System.Data.SqlClient.SqlParameter(parsrow.Key.ToString(), parsrow.Value)
                    If parsrow.Key.ToString.ToLower <> "prog_id" Then
                        listacampi &= String.Format("{0}=@{0},", parsrow.Key.ToString)
                    End If
                End If
            Next

            listacampi = listacampi.TrimEnd(",")
            ' Keys CAMERA_ID, OraGiornSett and Tipo, for example, give "UPDATE ProgrOrario SET
            ' CAMERA_ID=@CAMERA_ID,OraGiornSett=@OraGiornSett,Tipo=@Tipo WHERE
            ' (OraGiornSett=@OraGiornSett AND CAMERA_ID=@CAMERA_ID)", so the key columns are also
            ' set to their own values.
            sql = String.Format("UPDATE {0} SET {1} WHERE ({2}=@{2} AND {3}=@{3})", Tablename, listacampi, "OraGiornSett", "CAMERA_ID")
            If Not ADL.ExecuteNonQuery(sql, pars) Then
                outcome = Insert(dati)
                If TypeOf (outcome) Is Exception Then
                    Return False
                End If
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same update-or-insert flow as Update, but it matches on nCombin and CAMERA_ID, leaves pocid
    ''' out of SET and falls back to InsertComb.
    ''' </summary>
    Public Shared Function UpdateComb(ByVal dati As Hashtable) As Boolean
        Try
            Dim ADL As New AccessoDati
            Dim Tablename As String = "ProgrOrarioCombin"

            Dim sql As String
            Dim listacampi As String
            Dim pars(-1) As System.Data.SqlClient.SqlParameter
            Dim parsrow As DictionaryEntry

            Dim outcome As Object
            listacampi = String.Empty

            For Each parsrow In dati
                If Not parsrow.Value Is Nothing Then
                    ReDim Preserve pars(pars.Length)
                    pars(pars.Length - 1) = New System.Data.SqlClient.SqlParameter(parsrow.Key.ToString(), parsrow.Value)
                    If parsrow.Key.ToString.ToLower <> "pocid" Then
                        listacampi &= String.Format("{0}=@{0},", parsrow.Key.ToString)
                    End If
                End If
            Next

            listacampi = listacampi.TrimEnd(",")
            sql = String.Format("UPDATE {0} SET {1} WHERE ({2}=@{2} AND {3}=@{3})", Tablename, listacampi, "nCombin", "CAMERA_ID")
            If Not ADL.ExecuteNonQuery(sql, pars) Then
                outcome = InsertComb(dati)
                If TypeOf (outcome) Is Exception Then
                    Return False
                End If
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
