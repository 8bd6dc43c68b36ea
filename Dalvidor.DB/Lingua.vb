' Serves interface strings read once from it.xml in the working directory into a shared DataSet,
' looked up by column name in the first row of its first table. Item returns the caller's default
' whenever there is no value.
Imports System.Data.SQLite
Imports System.Data
Imports System.Xml.Serialization

Public Class Lingua
    Private Shared ds As DataSet
    Public Shared ReadOnly Property Item(ByVal campo As String, Optional predefinito As String = "") As String
        Get
            Try
                ' An unknown column throws here and is caught, so a missing key, an empty value or
                ' an empty table all fall back to predefinito.
                If ds IsNot Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 AndAlso (Not String.IsNullOrEmpty(ds.Tables(0).Rows(0)(campo))) Then
                    Return ds.Tables(0).Rows(0)(campo)
                End If
            Catch ex As Exception

            End Try
            Return predefinito
        End Get
    End Property
    Shared Sub New()
        Try
            If ds Is Nothing OrElse ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then
                If ds IsNot Nothing Then ds.Dispose()
                ds = New DataSet
                ' If the file is missing or unreadable, the error is swallowed and every lookup
                ' returns its default.
                ds.ReadXml("it.xml")
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
