''' <summary>
''' Raises TimeElapsed at most once per clock hour, during that hour's first minute, by polling a
''' repeating timer started in the constructor. Each tick, under a lock, compares the current hour's
''' start with the last hour raised. Dispose stops and releases the timer.
''' </summary>
Public Class Scheduler
    Implements IDisposable

    Private WithEvents sysTimer As New Timers.Timer
    ''' <summary>
    ''' Holds seconds, so it matches no hour start at first, and the first tick in a zero minute
    ''' raises the event.
    ''' </summary>
    Private oldRaised As Date = Now()
    Event TimeElapsed(ByVal sender As Object, ByVal e As SchedulerEventArgs)
    Private obj As New Object

    Public Sub New(Optional ByVal ms As Integer = 30000)
        sysTimer.AutoReset = True
        sysTimer.Interval = ms
        sysTimer.Start()
    End Sub

    Private Sub sysTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles sysTimer.Elapsed
        SyncLock obj
            Try
                Dim newDate As Date = Now
                Dim refDate As New Date(Now.Year, Now.Month, Now.Day, Now.Hour, 0, 0)
                ' Example: ticks at 14:00:20 and 14:00:30 both give refDate 14:00; the first
                ' raises, and the second finds oldRaised equal and skips.
                If refDate <> oldRaised Then
                    Dim cpdate As New Date(Now.Year, Now.Month, Now.Day, Now.Hour, Now.Minute, 0)
                    ' True only in minute zero. A tick at 14:05 gives cpdate 14:05 and raises
                    ' nothing, so an interval of a minute or more can miss an hour.
                    If refDate = cpdate Then
                        RaiseEvent TimeElapsed(Me, New SchedulerEventArgs(refDate))
                        oldRaised = refDate
                    End If
                End If
            Catch ex As Exception
                ShowInLog("NVR-sysTimer_Elapsed(): " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "Recordia")
            End Try
        End SyncLock
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' Rilevamento chiamate ridondanti

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                sysTimer.Stop()
                sysTimer.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' Visual Basic aggiunge questo codice per implementare in modo corretto il modello Disposable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Non modificare questo codice. Inserire il codice di pulitura in Dispose(ByVal disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
