' Shared data-access helpers for the building tables. Each call creates its own AccessoDati and
' runs one SQL statement through it. Read methods build a SELECT, sometimes joining Comandi with
' Uscite or Ambienti with Comandi, and return the DataSet from LeggiDati named after the main
' table. Write methods take a Hashtable of column name to value and turn each non-null entry,
' except SendServer, into a SqlParameter named after its key. Update tries an UPDATE first and,
' when ExecuteNonQuery reports False, falls back to Insert with the same data.
Imports System.Data.SqlClient
Imports Dalvidor.DB

Public Class DomoticaManager
    Public Shared Function GetValues(ByVal Tablename As String) As DataSet
        Dim accIngressi As AccessoDati
        accIngressi = New AccessoDati()


        ' The table name goes straight into the SQL text, so it must be an existing table; it also
        ' names the DataTable in the returned DataSet.
        Return accIngressi.LeggiDati(String.Format("SELECT DISTINCT * FROM {0}", Tablename), False, Tablename)
    End Function

    Public Shared Function GetAmbienteEcom(ByVal amb As Integer) As DataSet
        Dim accAmbiente As AccessoDati
        accAmbiente = New AccessoDati()

        ' The LEFT OUTER JOIN keeps the environment row even when it has no commands; otherwise
        ' there is one row per command of that environment.
        Return accAmbiente.LeggiDati(String.Format("SELECT Ambienti.*, Comandi.* FROM Ambienti LEFT OUTER JOIN Comandi ON Ambienti.codAmbiente = Comandi.Ambiente WHERE codAmbiente={0}", amb), False, "Ambienti")
    End Function

    Public Shared Function GetComandiFromTipo(ByVal cmdTipo As Integer) As DataSet
        Dim accComandi As AccessoDati
        accComandi = New AccessoDati()

        Return accComandi.LeggiDati(String.Format("SELECT * FROM Comandi WHERE cmdTipo={0}", cmdTipo), False, "Comandi")
    End Function

    Public Shared Function GetUscitaFromDesc(ByVal desc As String) As DataSet
        Dim accUscite As AccessoDati
        accUscite = New AccessoDati()

        Dim pars() As SqlParameter
        ReDim pars(0)
        pars(0) = New SqlParameter("@outDescrizione", desc)

        ' The description is bound as @outDescrizione rather than formatted into the text, so
        ' quotes in it need no escaping.
        Return accUscite.LeggiDati("SELECT * FROM Uscite WHERE outDescrizione=@outDescrizione", pars, False, "Uscite")
    End Function

    Public Shared Function GetComandiEx() As DataSet
        Dim accComandi As AccessoDati
        accComandi = New AccessoDati()

        Return accComandi.LeggiDati("SELECT  Comandi.*, Uscite.* FROM Comandi LEFT OUTER JOIN Uscite ON Comandi.Uscita = Uscite.codUscita", False, "Comandi")
    End Function

    Public Shared Function GetValue(ByVal id As Integer, ByVal fid As String, ByVal Tablename As String) As DataSet
        Dim accIngresso As AccessoDati
        accIngresso = New AccessoDati()

        ' For example, GetValue(3, "codIngresso", "Ingressi") runs SELECT DISTINCT * FROM Ingressi
        ' WHERE codIngresso=3.
        Return accIngresso.LeggiDati(String.Format("SELECT DISTINCT * FROM {0} WHERE {1}={2}", Tablename, fid, id), False, Tablename)
    End Function

    Public Shared Function GetComandoEx(ByVal id As Integer) As DataSet
        Dim accComando As AccessoDati
        accComando = New AccessoDati()

        Return accComando.LeggiDati(String.Format("SELECT  Comandi.*, Uscite.* FROM Comandi LEFT OUTER JOIN Uscite ON Comandi.Uscita = Uscite.codUscita WHERE codComando={0}", id), False, "Comandi")
    End Function

    Public Shared Function Insert(ByVal dati As Hashtable, ByVal Tablename As String, ByVal fid As String) As Object
        Dim accIngresso As AccessoDati
        accIngresso = New AccessoDati()

        ' Returns the identity from SCOPE_IDENTITY converted by TypeCheck.CNullI, or -1 when dati
        ' is Nothing or empty, or when the scalar is Nothing or an Exception.
        If Not dati Is Nothing AndAlso dati.Count > 0 Then
            Dim paramsArr(dati.Count - 1) As SqlParameter
            Dim campiVal As String = String.Empty
            Dim valuesVal As String = String.Empty
            Dim i As Long = 0
            Dim keysArr(dati.Count - 1) As String
            dati.Keys.CopyTo(keysArr, 0)

            For Each key As String In keysArr
                If Not dati.Item(key) Is Nothing AndAlso key.ToUpper <> "SENDSERVER" Then
                    ' Only the key is lowercased, so fid matches only when passed in lowercase.
                    ' The key column is left out so the database assigns it, except for Ingressi
                    ' and Uscite, where the caller supplies it.
                    If key.ToLower <> fid OrElse Tablename.ToLower = "ingressi" OrElse Tablename.ToLower = "uscite" Then
                        campiVal &= String.Format("{0},", key)
                        valuesVal &= String.Format("@{0},", key)
                    End If
                    ' A parameter is still made for the key column. Because i advances only for
                    ' kept entries, parameters fill paramsArr from the front.
                    paramsArr(i) = New SqlParameter(String.Format("@{0}", key), dati.Item(key))
                    i = i + 1
                End If
            Next

            campiVal = campiVal.TrimEnd(",")
            valuesVal = valuesVal.TrimEnd(",")

            ' For example, dati {codComando:5, Descrizione:"Luce"}, table Comandi and fid
            ' "codcomando" give INSERT INTO Comandi (Descrizione) VALUES(@Descrizione). Columns
            ' and placeholders come from the same loop, so they stay aligned in whatever order the
            ' Hashtable yields its keys.
            Dim sql As String = String.Format("INSERT INTO {0} ({1}) VALUES({2}); SELECT SCOPE_IDENTITY() AS valore", Tablename, campiVal, valuesVal)
            Dim ris As Object = accIngresso.ExecuteScalar(sql, paramsArr)
            If Not ris Is Nothing AndAlso Not TypeOf ris Is Exception Then
                Return TypeCheck.CNullI(ris)
            End If
        End If

        Return -1
    End Function

    Public Shared Function Update(ByVal dati As Hashtable, ByVal Tablename As String, ByVal fid As String) As Boolean
        Dim result As Boolean = True
        Dim accIngresso As AccessoDati
        accIngresso = New AccessoDati()

        If Not dati Is Nothing AndAlso dati.Count > 0 Then
            Dim paramsArr(dati.Count - 1) As SqlParameter
            Dim campiVal As String = String.Empty
            Dim i As Long = 0
            Dim keysArr(dati.Count - 1) As String
            dati.Keys.CopyTo(keysArr, 0)

            For Each key As String In keysArr
                If Not dati.Item(key) Is Nothing AndAlso key.ToUpper <> "SENDSERVER" Then
                    ' The fid key stays out of SET, but its parameter is still added because the
                    ' WHERE clause reads it, so dati must hold the key under the name fid.
                    If key.ToLower <> fid Then
                        campiVal &= String.Format("{0}=@{0},", key)
                    End If
                    paramsArr(i) = New SqlParameter(String.Format("@{0}", key), dati.Item(key))
                    i = i + 1
                End If
            Next

            campiVal = campiVal.TrimEnd(",")

            Dim sql As String = String.Format("UPDATE {0} SET {1} WHERE {2}=@{2}", Tablename, campiVal, fid)

            ' When ExecuteNonQuery returns False, the same data is inserted instead, and result
            ' becomes False only if Insert gives -1. With dati Nothing or empty nothing runs and
            ' True is returned.
            If Not accIngresso.ExecuteNonQuery(sql, paramsArr) Then
                If Insert(dati, Tablename, fid) = -1 Then
                    result = False
                End If
            End If
        End If

        If result AndAlso dati IsNot Nothing Then
            If TypeOf dati.Item("SendServer") Is Boolean AndAlso dati.Item("SendServer") = True Then
            End If
        End If

        Return result
    End Function

    Public Shared Sub Delete(ByVal ID As Integer, ByVal Tablename As String, ByVal fid As String)
        Dim accDati As AccessoDati
        accDati = New AccessoDati()

        ' Removes the rows whose fid column equals ID; fid names both the column and its
        ' parameter.
        Dim sql As String = String.Format("DELETE FROM {0} WHERE {1}=@{1}", Tablename, fid)
        Dim params() As SqlParameter
        ReDim params(0)
        params(0) = New SqlParameter("@" & fid, ID)
        accDati.ExecuteNonQuery(sql, params)
    End Sub
End Class
