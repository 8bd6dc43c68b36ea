' Reads and writes ZoneCam rows, which pair a camera and a zone number with a preset and an
' enabled flag. Update runs an UPDATE keyed on Zona and CAMERA_ID and falls back to Insert when
' ExecuteNonQuery returns False, so it acts as an upsert. dati must therefore hold both Zona and
' CAMERA_ID.
Imports System.Data.SqlClient

Public Class ZoneCamManager

    Public Shared Function GetZoneCam(ByVal cameraID As Integer) As DataSet
        Dim AD As New AccessoDati

        Dim sql As String = "SELECT * FROM ZoneCam WHERE CAMERA_ID=" & cameraID

        Return AD.LeggiDati(sql, False, "ZoneCam")
    End Function

    Public Shared Function GetPresetZoneCam(ByVal cameraID As Integer, ByVal zona As Integer) As Integer
        Dim AD As New AccessoDati

        Dim sql As String = String.Format("SELECT Preset FROM ZoneCam WHERE CAMERA_ID={0} AND Zona={1}", cameraID, zona)

        ' Returns the Preset stored for this camera and zone pair, converted by CNullI.
        Return CNullI(AD.ExecuteScalar(sql))
    End Function

    Public Shared Function Insert(dati As Hashtable)
        Dim ad As New AccessoDati
        Dim NomeTabella As String = "ZoneCam"

        ' Defaults are added to the caller's Hashtable before the SQL is built, so they become
        ' columns too: Preset -1 and Abilitato False.
        If Not dati.Contains("Preset") Then dati("Preset") = -1
        If Not dati.Contains("Abilitato") Then dati("Abilitato") = False

        If Not dati Is Nothing AndAlso dati.Count > 0 Then
            Dim param(dati.Count - 1) As SqlParameter
            Dim campi As String = String.Empty
            Dim valori As String = String.Empty

            Dim index As Long = 0
            Dim keyColl(dati.Count - 1) As String
            dati.Keys.CopyTo(keyColl, 0)
            For Each key As String In keyColl

                ' PR_ID is kept out of the column list but still gets a parameter. A Nothing value
                ' is sent as DBNull.
                If key.ToLower <> "pr_id" Then
                    campi &= String.Format("{0},", key)
                    valori &= String.Format("@{0},", key)
                End If

                param(index) = New SqlParameter(String.Format("@{0}", key), If(dati(key), DBNull.Value))

                index += 1
            Next

            campi = campi.TrimEnd(","c)
            valori = valori.TrimEnd(","c)

            campi = String.Format("INSERT INTO {0} ({1}) VALUES({2})", NomeTabella, campi, valori)
            Return ad.ExecuteScalar(campi, param)
        End If

        Return Nothing

    End Function

    Public Shared Function Update(dati As Hashtable) As Boolean
        Dim ad As New AccessoDati
        Dim result As Boolean = True
        Dim NomeTabella As String = "ZoneCam"
        Try

            Dim campi As String = String.Empty
            Dim param() As SqlParameter = {}
            For Each item As DictionaryEntry In dati
                ' Entries whose value is Nothing are neither set nor bound. param grows by one
                ' slot for each entry that is kept.
                If item.Value IsNot Nothing Then
                    ReDim Preserve param(param.Length)
                    param(param.Length - 1) = New SqlParameter(item.Key.ToString(), item.Value)

                    ' Zona and CAMERA_ID are also written back to themselves, since only PR_ID is
                    ' excluded from the SET list.
                    If item.Key.ToString.ToLower <> "pr_id" Then
                        campi &= String.Format("{0}=@{0},", item.Key.ToString())
                    End If
                End If
            Next

            campi = campi.TrimEnd(","c)

            campi = String.Format("UPDATE {0} SET {1} WHERE ({2}=@{2} AND {3}=@{3})", NomeTabella, campi, "Zona", "CAMERA_ID")
            ' On a False result the same dati goes to Insert, which also adds the Preset and
            ' Abilitato defaults to it.
            If Not ad.ExecuteNonQuery(campi, param) Then
                Dim rc = Insert(dati)
                ' Only an Exception object returned by Insert marks failure here. Anything thrown
                ' is caught and gives False.
                If TypeOf (rc) Is Exception Then result = False
            End If

        Catch ex As Exception
            result = False
        End Try

        Return result

    End Function

End Class
