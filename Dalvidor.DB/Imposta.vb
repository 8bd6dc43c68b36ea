' Holds application settings read once from an XML file into a shared DataSet, served by column
' name from the first row of its first table. The shared constructor runs before any member is
' used: it loads settings.xml from the working directory if it exists, otherwise the copy under
' the common application data folder. It seeds the writable RecDirectory from the file. Every read
' swallows errors and yields Nothing or False instead of throwing.
Imports System.Data.SQLite
Imports System.Data
Imports System.IO
Imports System.Xml.Serialization

Public Class Imposta
    Private Shared ds As DataSet
    Private Shared _recDirectory As String
    Public Shared Property RecDirectory() As String
        Get
            Return _recDirectory
        End Get
        Set(ByVal value As String)
            _recDirectory = value
        End Set
    End Property
    Public Shared ReadOnly Property Item(ByVal campo As String) As Object
        Get
            Try
                ' The name is matched case-insensitively, so "RECDIRECTORY" also returns the
                ' property's current value, even when no file was loaded.
                If campo.ToLower = "recdirectory" Then Return _recDirectory
                ' A column that isn't in the table throws here, and the Catch turns that into
                ' Nothing.
                If ds IsNot Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
                    Return ds.Tables(0).Rows(0)(campo)
                End If
            Catch ex As Exception

            End Try
            Return Nothing
        End Get
    End Property
    Public Shared ReadOnly Property isDebug() As Boolean
        Get
            Try
                ' Debug mode holds only when the RegDebug value compares equal to 1; a failed
                ' comparison falls through to False.
                Return Imposta.Item("RegDebug") = 1
            Catch ex As Exception

            End Try
            Return False
        End Get
    End Property
    Shared Sub New()
        Try
            If ds Is Nothing OrElse ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then
                If ds IsNot Nothing Then ds.Dispose()
                ds = New DataSet
                ' The working-directory file wins. If neither file exists, ds stays empty and Item
                ' returns Nothing for every name except RecDirectory.
                If File.Exists("settings.xml") Then
                    ds.ReadXml("settings.xml")
                ElseIf File.Exists(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "RecordiaClient\settings.xml")) Then
                    ds.ReadXml(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "RecordiaClient\settings.xml"))
                End If
                ' Item("RecDirectory") answers from the property, so it starts from the file's value.
                If ds.Tables.Count > 0 AndAlso ds.Tables(0).Columns.Contains("RecDirectory") Then _recDirectory = CStr(ds.Tables(0).Rows(0)("RecDirectory"))
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
