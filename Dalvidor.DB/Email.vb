' Sends notification e-mails using SMTP settings from the first row returned by
' EmailManager.Seleziona(1), which is cached in a shared DataRow. Every check and send loads that
' row through Init. A timer started by the shared constructor calls Reset every 60 seconds to drop
' the cache, so edited settings are picked up within a minute. Event kinds are bit flags matched
' against the OpzEventi column. Sending also requires the Abilitato flag and a non-empty
' SMTP_Addr.
Imports System.Net.Mail
Imports System.Drawing
Imports System.Drawing.Image
Imports System.Drawing.Bitmap
Imports System.IO
Imports System.Timers

Public Class Email
    ''' <summary>
    ''' Cached settings row; Nothing means not loaded yet or cleared by Reset. It is read and
    ''' written under rwLock in Init and Reset.
    ''' </summary>
    Public Shared rw As DataRow
    Private Shared ReadOnly rwLock As New Object

    ''' <summary>
    ''' The interval is 60000 ms. System.Timers.Timer raises Elapsed on a thread-pool thread,
    ''' concurrently with callers of Init, which is why rw is guarded by rwLock.
    ''' </summary>
    Public Shared WithEvents t As New System.Timers.Timer(60000)

    ''' <summary>
    ''' Runs once, before Email is first used, so the refresh timer starts only then. If starting it
    ''' fails, the error is swallowed and the cache is refreshed only by explicit Reset calls.
    ''' </summary>
    Shared Sub New()
        Try

            If t.Enabled = False Then
                t.AutoReset = True
                t.Start()
            End If

        Catch ex As Exception
        End Try
    End Sub

    Private Shared Sub t_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles t.Elapsed
        Reset()
    End Sub

    ''' <summary>
    ''' Disposes the cached row's DataSet, or its table when it belongs to no DataSet. Disposal
    ''' errors are ignored, and rw is cleared in every case, so the next Init queries again.
    ''' </summary>
    Public Shared Sub Reset()
        SyncLock rwLock
            Try
                If Not rw Is Nothing Then
                    If Not rw.Table Is Nothing Then
                        If rw.Table.DataSet Is Nothing Then
                            rw.Table.Dispose()
                        Else
                            rw.Table.DataSet.Dispose()
                        End If
                    End If
                End If
            Catch ex As Exception

            End Try
            rw = Nothing
        End SyncLock
    End Sub

    ''' <summary>
    ''' Loads only while rw is Nothing. If the query returns no rows, rw stays Nothing and every
    ''' call queries again. Returns rw as read under the lock, so a Reset meanwhile cannot clear it
    ''' for the caller.
    ''' </summary>
    Private Shared Function Init() As DataRow
        SyncLock rwLock
            If rw Is Nothing Then
                Dim ds As DataSet = EmailManager.Seleziona(1)
                If ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then rw = ds.Tables(0).Rows(0)
            End If
            Return rw
        End SyncLock
    End Function

    ''' <summary>
    ''' True when the InviaSnap bit is set in OpzEventi and an SMTP host is configured; this check
    ''' ignores Abilitato. Any error is logged and yields False.
    ''' </summary>
    Public Shared Function IsRequireAttach() As Boolean
        Try
            Dim rw As DataRow = Init()
            If Not rw Is Nothing Then
                If (CNullI(rw("OpzEventi")) And EventType.InviaSnap) = EventType.InviaSnap Then
                    If Not String.IsNullOrEmpty(CNullS(rw("SMTP_Addr"))) Then
                        Return True
                    End If
                End If
            End If
        Catch ex As Exception
            ShowInLog("Email-IsRequireAttach", ex, "Sistema", "Dalvidor.DB")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' True when Abilitato is set and an SMTP host is configured, whichever events are selected.
    ''' </summary>
    Public Shared Function IsEmailEnabled() As Boolean
        Try
            Dim rw As DataRow = Init()
            If Not rw Is Nothing Then
                If CNullB(rw("Abilitato")) Then
                    If Not String.IsNullOrEmpty(CNullS(rw("SMTP_Addr"))) Then
                        Return True
                    End If
                End If
            End If
        Catch ex As Exception
            ShowInLog("Email-IsRequireAttach", ex, "Sistema", "Dalvidor.DB")
        End Try
        Return False
    End Function

    Public Shared Function IsEventEnabled(ByVal tipo As EventType) As Boolean
        Try
            Dim rw As DataRow = Init()
            If Not rw Is Nothing Then
                If CNullB(rw("Abilitato")) Then
                    ' Every bit of tipo must be set. With OpzEventi = 20, AllarmeArea (4) gives 20
                    ' And 4 = 4 and passes, while HddFault (32) gives 0 and fails. NonSpecificato
                    ' (0) always passes, because x And 0 = 0.
                    If (CNullI(rw("OpzEventi")) And tipo) = tipo Then
                        If Not String.IsNullOrEmpty(CNullS(rw("SMTP_Addr"))) Then
                            Return True
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ShowInLog("Email-IsRequireAttach", ex, "Sistema", "Dalvidor.DB")
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Expects an array of subject, body and event type as an integer, optionally followed by an
    ''' ArrayList of AttachFile and a recipient list. In debug mode a note is appended to the body.
    ''' A non-array argument or an error returns the default False.
    ''' </summary>
    Public Shared Function SpedisciEmail(ByVal obj As Object) As Boolean
        Try
            If TypeOf (obj) Is System.Array Then
                Dim oggetto As String = CStr(obj(0))
                Dim testo As String = CStr(obj(1))
                Dim tipo As EventType = CInt(obj(2))
                Dim attachs As ArrayList = Nothing
                If CType(obj, System.Array).Length > 3 Then
                    attachs = CType(obj(3), ArrayList)
                End If
                Dim destinatario As String = Nothing
                If CType(obj, System.Array).Length > 4 Then
                    destinatario = CStr(obj(4))
                End If
                If Imposta.isDebug Then testo &= Environment.NewLine & Environment.NewLine & "Modalità Debug abilitata."
                Return SpedisciEmail(oggetto, testo, tipo, attachs, destinatario)
            End If
        Catch ex As Exception
            ShowInLog("Email-SpedisciEmail(ByVal obj As Object)", ex, "Sistema", "Dalvidor.DB")
        End Try
    End Function

    ''' <summary>
    ''' Sends only when Abilitato is set, every bit of tipo is enabled and SMTP_Addr is non-empty;
    ''' otherwise it returns False. An empty destinatario falls back to the Destinatari column.
    ''' </summary>
    Public Shared Function SpedisciEmail(ByVal oggetto As String, ByVal testo As String, ByVal tipo As EventType, Optional ByVal attachs As ArrayList = Nothing, Optional ByVal destinatario As String = Nothing) As Boolean
        Try
            Dim rw As DataRow = Init()
            If Not rw Is Nothing Then
                If CNullB(rw("Abilitato")) Then
                    If (CNullI(rw("OpzEventi")) And tipo) = tipo Then
                        If Not String.IsNullOrEmpty(CNullS(rw("SMTP_Addr"))) Then
                            If String.IsNullOrEmpty(destinatario) Then
                                destinatario = CNullS(rw("Destinatari"))
                            End If

                            If Not String.IsNullOrEmpty(destinatario) Then
                                Dim dest() As String = destinatario.Split(";"c, ","c)
                                Dim smtp As SmtpClient
                                Dim message As MailMessage

                                smtp = New SmtpClient
                                message = New MailMessage
                                message.From = New MailAddress(dest(0))

                                ' Invalid or blank entries, such as the one a trailing separator
                                ' leaves, are skipped silently.
                                For Each d As String In dest
                                    Try
                                        message.To.Add(New MailAddress(d.Trim))
                                    Catch ex As Exception

                                    End Try
                                Next


                                message.Subject = oggetto
                                message.Body = testo

                                Try
                                    ' Items without a stream are skipped. An error stops adding
                                    ' further attachments, but the message is still sent.
                                    If Not attachs Is Nothing AndAlso attachs.Count > 0 Then
                                        For Each att As AttachFile In attachs
                                            If Not att.stream Is Nothing Then
                                                message.Attachments.Add(New Attachment(att.stream, att.Filename, att.Tipo))
                                            End If
                                        Next
                                    End If

                                Catch ex As Exception

                                End Try

                                If Not String.IsNullOrEmpty(CNullS(rw("SMTP_User"))) Then
                                    Dim Credential As New System.Net.NetworkCredential(CNullS(rw("SMTP_User")), CNullS(rw("SMTP_PSW")))
                                    smtp.UseDefaultCredentials = False
                                    smtp.Credentials = Credential
                                End If

                                smtp.EnableSsl = CNullB(rw("SMTP_SSL"))
                                smtp.Host = CNullS(rw("SMTP_Addr"))
                                ' A port of zero or less keeps the SmtpClient default port.
                                If CNullI(rw("SMTP_Port")) > 0 Then smtp.Port = CNullI(rw("SMTP_Port"))
                                Try
                                    smtp.Send(message)
                                    SpedisciEmail = True
                                Catch ex As Exception
                                    ShowInLog("Email-SpedisciEmail", ex, "Sistema", "Dalvidor.DB")
                                    SpedisciEmail = False
                                End Try

                                ' Attachments, message and client are released whether or not Send
                                ' succeeded.
                                For Each att As Attachment In message.Attachments
                                    att.Dispose()
                                Next
                                message.Dispose()
                                smtp.Dispose()


                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ShowInLog("Email-SpedisciEmail", ex, "Sistema", "Dalvidor.DB")
            SpedisciEmail = False
        End Try

        ' Runs on every path through the Try block, including when sending is disabled, so callers
        ' must not reuse the streams or bitmaps they passed in.
        If Not attachs Is Nothing AndAlso attachs.Count > 0 Then
            For Each att As AttachFile In attachs
                Try
                    If Not att.stream Is Nothing Then att.stream.Dispose()
                    If Not att.bmp Is Nothing Then att.bmp.Dispose()
                Catch ex As Exception

                End Try
            Next
        End If

    End Function

    ''' <summary>
    ''' Filename and Tipo become the attachment's name and media type, and stream supplies its data;
    ''' bmp is only disposed after the send.
    ''' </summary>
    Public Class AttachFile
        Public Filename As String
        Public Tipo As String
        Public stream As MemoryStream
        Public bmp As Bitmap
    End Class

    ''' <summary>
    ''' Powers of two, so several kinds can be combined in OpzEventi and tested with And.
    ''' </summary>
    <Flags()> _
   Public Enum EventType
        NonSpecificato = 0
        NetworkLost = 1
        VideoLost = 2
        AllarmeArea = 4
        AllarmeZona = 8
        InviaSnap = 16
        HddFault = 32
    End Enum

End Class
