' Keeps a bitmap and its ImageMap for one session key, stores itself in a shared Hashtable under
' that key, and removes itself after a period of inactivity. Construction registers the object and
' starts a one-shot timer (60 seconds by default, or secTimeout seconds). Callers keep the entry
' alive by calling RestartTimer. When the timer fires, Session_End is raised and Dispose releases
' the bitmap and map and drops the table entry. immMap2Str turns the map into HTML markup for
' output.
Imports System.Text
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.IO
Imports Dalvidor.DB

Public Class clsImageCache
    Implements IDisposable

    Public Event Session_End(sender As Object, ByVal e As EventArgs)
    Public immMap As ImageMap = Nothing
    Public imm As Drawing.Bitmap = Nothing
    Public immID As String = String.Empty
    ''' <summary>
    ''' The interval is in milliseconds; Nuovo sets AutoReset to False, so each Start produces at
    ''' most one Elapsed.
    ''' </summary>
    Private WithEvents close As New Timers.Timer(60000)
    Private Sessioni As Hashtable = Nothing

    ''' <summary>
    ''' Renders immMap to HTML and keeps only the text from the first "&lt;map " onward, so "&lt;img
    ''' .../&gt;&lt;map ...&gt;" becomes "&lt;map ...&gt;". It returns empty if the tag is absent or
    ''' at index 0, and also returns empty if rendering fails, which is logged.
    ''' </summary>
    Public Function immMap2Str() As String
        Dim result As String = String.Empty
        Try
            Dim sb As New StringBuilder
            Using str As New StringWriter(sb)
                Using htmlTw As New HtmlTextWriter(str)
                    Me.immMap.RenderControl(htmlTw)
                End Using
            End Using
            result = sb.ToString
            Try
                Dim pos As Integer = result.IndexOf("<map ")
                If pos > 0 Then
                    result = result.Substring(pos)
                Else
                    result = String.Empty
                End If
            Catch ex2 As Exception
            End Try


        Catch ex As Exception
            Call ShowInLog("HttpCameraListener:clsImageCache:immMap2Str", ex, "Sistema", "Camere Service")
        End Try
        Return result
    End Function

    Public Sub New(ByVal sessionID As String, ByRef sessioni As Hashtable)
        Call Nuovo(sessionID, sessioni)
    End Sub

    Public Sub New(ByVal sessionID As String, ByRef sessioni As Hashtable, secTimeout As Integer)
        ' Seconds are converted to milliseconds, so 30 becomes 30000; this happens before the Try,
        ' so a value Timer.Interval rejects (zero or less) escapes the constructor.
        close.Interval = secTimeout * 1000
        Call Nuovo(sessionID, sessioni)
    End Sub


    Public Sub Nuovo(ByVal sessionID As String, ByRef sessioni As Hashtable)
        Try
            immID = sessionID
            Me.Sessioni = sessioni
            If sessioni IsNot Nothing Then
                ' Replaces whatever entry is already stored under the same key.
                sessioni(sessionID) = Me
            End If
            close.AutoReset = False

            close.Start()
        Catch ex As Exception
            Call Dalvidor.DB.Globali.ShowInLog("HttpCameraListener:clsImageCache:Nuovo", ex, "Sistema", "Camere Service")
        End Try
    End Sub

    ''' <summary>
    ''' Stopping and starting again restarts the countdown from the full interval.
    ''' </summary>
    Public Sub RestartTimer()
        close.Stop()
        close.Start()
    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread; the event is raised before Dispose so handlers can still read
    ''' imm and immMap, and any exception is discarded.
    ''' </summary>
    Private Sub timer_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs) Handles close.Elapsed
        Try

            RaiseEvent Session_End(Me, EventArgs.Empty)
            Me.Dispose()

        Catch ex As Exception

        End Try
    End Sub


    ' Per rilevare chiamate ridondanti
    Private disposedValue As Boolean = False ' Per rilevare chiamate ridondanti

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            Try
                close.Stop()
                If immMap IsNot Nothing Then
                    immMap.Dispose()
                End If
                If imm IsNot Nothing Then
                    imm.Dispose()
                End If
                If Sessioni IsNot Nothing AndAlso Sessioni(immID) Is Me Then
                    ' The entry under immID is removed only while it still refers to this object.
                    Sessioni.Remove(immID)
                End If
            Catch ex As Exception
                Call ShowInLog("HttpCameraListener:clsImageCache:Dispose", ex, "Sistema", "Camere Service")
            End Try
        End If
        ' Set even if cleanup threw, so later calls do nothing.
        Me.disposedValue = True
    End Sub

    ' Questo codice è aggiunto da Visual Basic per implementare in modo corretto il modello Disposable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Non modificare questo codice. Inserire il codice di pulitura in Dispose(disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
