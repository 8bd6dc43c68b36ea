Imports System.IO
Imports System.Net

''' <summary>
''' The HTTP command channel to the server of Globali.ServerData (a Server_Configuration row:
''' SERVER_IP, HTTP_PORT), whose web server reads commands by their query names on any path. cmd is
''' a query ("bck=1") or a path with its query ("jpeg?camid=1"); each request carries the user's
''' code as psw: the one given, else that of Utente.
''' </summary>
Public Class AccessoDatiHTTP
    Implements IAccDatiHTTP

    Public Property Utente() As User Implements IAccDatiHTTP.Utente

    Private Function Indirizzo(ByVal cmd As String, ByVal psw As String) As String
        If String.IsNullOrEmpty(psw) AndAlso Utente IsNot Nothing Then psw = Utente.Codice
        If Not cmd.Contains("?") Then cmd = "?" & cmd
        Return String.Format("http://{0}:{1}/{2}&psw={3}", CNullS(ServerData("SERVER_IP")), CNullI(ServerData("HTTP_PORT")), cmd.TrimStart("/"c), Uri.EscapeDataString(CNullS(psw)))
    End Function

    Public Function InvioComando(ByVal cmd As String, Optional ByVal psw As String = "") As Boolean Implements IAccDatiHTTP.InvioComando
        Try
            InvioRichiestaDati(cmd, psw).GetResponse().Close()
            Return True
        Catch ex As Exception
            ShowInLog("AccessoDatiHTTP-InvioComando: " & cmd, ex, "Sistema", "Dalvidor.DB")
        End Try
        Return False
    End Function

    Public Function InvioComandoPOST(ByVal link As String, ByVal cmd As String, Optional ByVal psw As String = "") As Boolean Implements IAccDatiHTTP.InvioComandoPOST
        Try
            Dim url As String = Indirizzo(link & "?", psw)
            Using wc As New WebClient
                wc.Headers(HttpRequestHeader.ContentType) = "application/x-www-form-urlencoded"
                wc.UploadString(url, cmd)
            End Using
            Return True
        Catch ex As Exception
            ShowInLog("AccessoDatiHTTP-InvioComandoPOST: " & cmd, ex, "Sistema", "Dalvidor.DB")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' The request, not yet sent: the caller reads its response (a picture, a stream).
    ''' </summary>
    Public Function InvioRichiestaDati(ByVal cmd As String, Optional ByVal psw As String = "") As HttpWebRequest Implements IAccDatiHTTP.InvioRichiestaDati
        Return CType(WebRequest.Create(Indirizzo(cmd, psw)), HttpWebRequest)
    End Function

    ''' <summary>
    ''' The server's answer as text (e.g. cnd=4&amp;info=presetlist), empty on failure.
    ''' </summary>
    Public Function InvioRichiestaValori(ByVal cmd As String, Optional ByVal psw As String = "") As String Implements IAccDatiHTTP.InvioRichiestaValori
        Try
            Using risposta As WebResponse = InvioRichiestaDati(cmd, psw).GetResponse(), sr As New StreamReader(risposta.GetResponseStream)
                Return sr.ReadToEnd
            End Using
        Catch ex As Exception
            ShowInLog("AccessoDatiHTTP-InvioRichiestaValori: " & cmd, ex, "Sistema", "Dalvidor.DB")
        End Try
        Return String.Empty
    End Function

    Public Function UploadFile(ByVal cmd As String, ByVal fpath As String, Optional ByVal psw As String = "", Optional ByVal UA As String = "RecUpdate (Windows)") As Boolean Implements IAccDatiHTTP.UploadFile
        Try
            Using wc As New WebClient
                wc.Headers(HttpRequestHeader.UserAgent) = UA
                wc.UploadFile(Indirizzo(cmd, psw), fpath)
            End Using
            Return True
        Catch ex As Exception
            ShowInLog("AccessoDatiHTTP-UploadFile: " & fpath, ex, "Sistema", "Dalvidor.DB")
        End Try
        Return False
    End Function
End Class
