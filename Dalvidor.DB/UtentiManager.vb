' Reads and writes user rows in the Codici table through AccessoDati. It looks users up by code or
' ShortName, and it inserts, updates and deletes them. The shared flag isCodeCrypt decides whether
' Codice is stored encoded, and CheckSchemaUtenti and GetUtentiListEx set it from the column's
' width. Every read passes its DataSet through DecodificaCodici so callers get plain codes back.
' InsertUtente, UpdateUtente and CreaUtente encode the code before writing, and the insert and
' update SQL is built from the Hashtable keys, which must be column names.
Imports System.Data.SqlClient

Public Class UtentiManager
    ''' <summary>
    ''' Starts True and is shared by every caller, so writes are encoded until a schema check runs
    ''' and sets it.
    ''' </summary>
    Public Shared isCodeCrypt As Boolean = True

#Region "CHECK SCHEMA"

    Public Shared Function CheckSchemaUtenti() As DataSet
        Dim AD As New AccessoDati

        'Verifica la struttura della tabella
        Dim dsSchema As DataSet = AD.LeggiSchema("Codici")

        ' A Codice column wider than 100 characters is taken to mean codes are stored encoded. For
        ' example, MaxLength 256 gives True and 20 gives False.
        isCodeCrypt = dsSchema IsNot Nothing AndAlso dsSchema.Tables.Count > 0 AndAlso dsSchema.Tables(0).Columns("Codice").MaxLength > 100

        Return dsSchema
    End Function

#End Region

#Region "SELECT"
    Public Shared Function GetUtentiList() As DataSet
        Return GetUtentiListEx(True)
    End Function

    Public Shared Function GetUtentiListAll() As DataSet
        Return GetUtentiListEx(False)
    End Function

    Public Shared Function GetUtentiListEx(abilitato As Boolean) As DataSet

        Dim AD As New AccessoDati

        ' The argument only decides whether the filter is present. When it is present it always
        ' matches abilitato=True, and when it is absent the bound @abilitato parameter is simply
        ' not referenced.
        Dim sql As String = CStr("SELECT * FROM Codici" & IIf(abilitato, " WHERE abilitato=@abilitato", String.Empty))

        Dim param() As SqlParameter = {New SqlParameter("@abilitato", True)}

        'Verifica la struttura della tabella
        Dim dsSchema As DataSet = AD.LeggiDati(sql, param, True, "Codici")

        ' When the read returns no rows, two default users (an administrator and a technician) are
        ' seeded and the table is read again. In enabled-only mode this also happens when only
        ' disabled rows exist.
        If dsSchema IsNot Nothing AndAlso dsSchema.Tables.Count > 0 AndAlso dsSchema.Tables(0).Rows.Count = 0 Then
            CreaUtente("Master", "Master", "123456", True, -1, String.Empty, Globali.Ruolo.Amministratore, True)
            CreaUtente("Tecnico", "Tecnico", "000000", True, 0, String.Empty, Globali.Ruolo.Tecnico, True)
            param = {New SqlParameter("@abilitato", True)}
            dsSchema = AD.LeggiDati(sql, param, True, "Codici")
        End If

        ' The seeding above encoded codes using the flag's earlier value, because the flag is only
        ' refreshed here, after the seed.
        isCodeCrypt = dsSchema IsNot Nothing AndAlso dsSchema.Tables.Count > 0 AndAlso dsSchema.Tables(0).Columns("Codice").MaxLength > 100

        DecodificaCodici(dsSchema)

        Return dsSchema
    End Function

    Public Shared Function GetUtente(codice As String) As DataSet
        ' Matching both the plain and the encoded form finds the user whichever way the column is
        ' stored.
        Dim codiceC = Utility.Crypto.encode(codice)

        Dim AD As New AccessoDati

        Dim sql As String = "SELECT * FROM Codici WHERE abilitato=@abilitato AND (Codice=@Codice OR Codice=@CodiceC)"

        Dim param() As SqlParameter = _
        {
            New SqlParameter("@Codice", codice),
            New SqlParameter("@CodiceC", codiceC),
            New SqlParameter("@abilitato", True)
        }

        Dim ds = AD.LeggiDati(sql, param, False, "Codici")

        DecodificaCodici(ds)

        Return ds
    End Function


    ''' <summary>
    ''' Rewrites Codice in place in the first table only, and only when isCodeCrypt is set. An
    ''' exception stops the loop silently, leaving the remaining rows undecoded.
    ''' </summary>
    Public Shared Sub DecodificaCodici(ds As DataSet)
        Try
            If isCodeCrypt AndAlso ds IsNot Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
                For Each row As DataRow In ds.Tables(0).Rows
                    row("Codice") = Utility.Crypto.decodeNE(CNullS(row("Codice")))
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Only enabled users are returned. GetUtenteFromNameFromAll below drops that filter.
    ''' </summary>
    Public Shared Function GetUtenteFromName(ShortName As String) As DataSet
        Dim AD As New AccessoDati

        Dim sql As String = "SELECT * FROM Codici WHERE abilitato=@abilitato AND ShortName=@ShortName"

        Dim param() As SqlParameter = {New SqlParameter("@ShortName", ShortName), New SqlParameter("@abilitato", True)}

        Dim ds = AD.LeggiDati(sql, param, False, "Codici")

        DecodificaCodici(ds)

        Return ds
    End Function

    Public Shared Function GetUtenteFromNameFromAll(ShortName As String) As DataSet
        Dim AD As New AccessoDati

        Dim sql As String = "SELECT * FROM Codici WHERE ShortName=@ShortName"

        Dim param() As SqlParameter = {New SqlParameter("@ShortName", ShortName)}

        Dim ds = AD.LeggiDati(sql, param, False, "Codici")

        DecodificaCodici(ds)

        Return ds
    End Function

    ''' <summary>
    ''' Same lookup as GetUtente, but disabled users are included.
    ''' </summary>
    Public Shared Function GetUtenteFromAll(codice As String) As DataSet
        Dim codiceC = Utility.Crypto.encode(codice)

        Dim AD As New AccessoDati

        Dim sql As String = "SELECT * FROM Codici WHERE (Codice=@Codice OR Codice=@CodiceC)"

        Dim param() As SqlParameter = {New SqlParameter("@Codice", codice), New SqlParameter("@CodiceC", codiceC)}

        Dim ds = AD.LeggiDati(sql, param, False, "Codici")

        DecodificaCodici(ds)


        Return ds
    End Function

    ''' <summary>
    ''' Used to seed default users. It calls InsertUtente1 directly, so the code is encoded here and
    ''' only once. TelecamereID is stored only when Telecamere is above zero. Any error is
    ''' swallowed.
    ''' </summary>
    Private Shared Sub CreaUtente(ShortName As String, LongName As String, Codice As Object, Antifurto As Boolean, Telecamere As Long, TelecamereID As String, n As Byte, abilitato As Boolean)
        Dim dati As New Hashtable
        Try
            dati("ShortName") = ShortName
            dati("LongName") = LongName
            If isCodeCrypt Then
                dati("Codice") = Utility.Crypto.encode(Codice)
            Else
                dati("Codice") = Codice
            End If
            dati("Antifurto") = Antifurto
            dati("Telecamere") = Telecamere
            If Telecamere > 0 Then dati("TelecamereID") = TelecamereID
            dati("n") = n
            dati("abilitato") = abilitato

            InsertUtente1(dati)
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region "INSERT"
    Public Shared Function InsertUtente(dati As Hashtable) As Integer
        ' The caller's Hashtable is changed in place. An empty or missing code is written as is.
        ' Any failure in the insert gives -1.
        If isCodeCrypt AndAlso dati.ContainsKey("Codice") AndAlso Not String.IsNullOrEmpty(CStr(dati("Codice"))) Then
            dati("Codice") = Utility.Crypto.encode(dati("Codice"))
        End If

        Try
            Return InsertUtente1(dati)
        Catch ex As Exception

        End Try

        Return -1
    End Function

    Private Shared Function InsertUtente1(dati As Hashtable) As Integer
        Dim ad As New AccessoDati
        Dim NomeTabella As String = "Codici"

        If Not dati Is Nothing AndAlso dati.Count > 0 Then

            ' A missing or Nothing Antifurto is written as True.
            If dati("Antifurto") Is Nothing Then dati("Antifurto") = True

            Dim param(dati.Count - 1) As SqlParameter
            Dim campi As String = String.Empty
            Dim valori As String = String.Empty

            Dim index As Long = 0
            Dim keyColl(dati.Count - 1) As String
            dati.Keys.CopyTo(keyColl, 0)
            For Each key As String In keyColl

                ' ID_Code is left out of the column list but still gets a parameter, so param
                ' holds exactly one entry per key.
                If key.ToLower <> "id_code" Then
                    campi &= String.Format("{0},", key)
                    valori &= String.Format("@{0},", key)
                End If

                param(index) = New SqlParameter(String.Format("@{0}", key), dati(key))

                index += 1
            Next

            campi = campi.TrimEnd(","c)
            valori = valori.TrimEnd(","c)

            ' SCOPE_IDENTITY returns the identity created by this INSERT, which is returned as the
            ' new row's id.
            campi = String.Format("INSERT INTO {0} ({1}) VALUES({2}); SELECT SCOPE_IDENTITY() AS valore", NomeTabella, campi, valori)
            Return CNullI(ad.ExecuteScalar(campi, param))
        End If

        Return -1

    End Function

#End Region

#Region "UPDATE"

    Public Shared Function UpdateUtente(dati As Hashtable) As Boolean
        ' Encodes the same way as InsertUtente, again modifying the caller's Hashtable. Any
        ' exception gives False.
        If isCodeCrypt AndAlso dati.ContainsKey("Codice") AndAlso Not String.IsNullOrEmpty(CStr(dati("Codice"))) Then
            dati("Codice") = Utility.Crypto.encode(dati("Codice"))
        End If

        Try
            Return UpdateUtente1(dati)
        Catch ex As Exception

        End Try

        Return False
    End Function

    Private Shared Function UpdateUtente1(dati As Hashtable) As Boolean
        Dim ad As New AccessoDati
        Dim NomeTabella As String = "Codici"

        If Not dati Is Nothing AndAlso dati.Count > 0 Then
            Dim param(dati.Count - 1) As SqlParameter
            Dim campi As String = String.Empty
            Dim index As Long = 0
            Dim keyColl(dati.Count - 1) As String
            dati.Keys.CopyTo(keyColl, 0)
            For Each key As String In keyColl

                ' Every key except ID_Code becomes a SET clause. dati must contain ID_Code for the
                ' WHERE below. For example, {ID_Code:5, LongName:"X"} gives "UPDATE Codici SET
                ' LongName=@LongName WHERE ID_Code=@ID_Code".
                If key.ToLower <> "id_code" Then
                    campi &= String.Format("{0}=@{0},", key)
                End If

                param(index) = New SqlParameter(String.Format("@{0}", key), dati(key))

                index += 1
            Next

            campi = campi.TrimEnd(","c)

            campi = String.Format("UPDATE {0} SET {1} WHERE {2}=@{2}", NomeTabella, campi, "ID_Code")
            ' Whatever ExecuteNonQuery returns is passed straight back as the update's Boolean
            ' result.
            Return ad.ExecuteNonQuery(campi, param)
        End If

        Return False
    End Function


#End Region

#Region "DELETE"

    ''' <summary>
    ''' Removes the row whose ID_Code equals ID, with no check that it exists.
    ''' </summary>
    Public Shared Sub DeleteUtente(ID As Integer)
        Dim AD As New AccessoDati

        Dim sql As String = "DELETE FROM Codici WHERE ID_Code=@ID"

        Dim param() As SqlParameter = {New SqlParameter("@ID", ID)}

        AD.ExecuteNonQuery(sql, param)
    End Sub

#End Region


End Class
