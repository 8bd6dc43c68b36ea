Imports System.Timers
<Serializable()>
Public Class SchedulerEventArgs
    Inherits System.EventArgs

    Private _tm As System.DateTime

    Sub New(ByVal tm As System.DateTime)
        _tm = tm
    End Sub

    Public ReadOnly Property TM() As System.DateTime
        Get
            Return _tm
        End Get
    End Property

    Public ReadOnly Property H() As Integer
        Get
            Return _tm.Hour
        End Get
    End Property

    ''' <summary>
    ''' Monday is 1 and Sunday is 7, unlike System.DayOfWeek, where Sunday is 0. giornoS is
    ''' compared against this numbering.
    ''' </summary>
    Public ReadOnly Property DayOfWeek() As Integer
        Get
            Try
                Select Case _tm.DayOfWeek
                    Case System.DayOfWeek.Monday
                        Return 1
                    Case System.DayOfWeek.Tuesday
                        Return 2
                    Case System.DayOfWeek.Wednesday
                        Return 3
                    Case System.DayOfWeek.Thursday
                        Return 4
                    Case System.DayOfWeek.Friday
                        Return 5
                    Case System.DayOfWeek.Saturday
                        Return 6
                    Case System.DayOfWeek.Sunday
                        Return 7
                End Select
            Catch ex As Exception
            End Try
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' This is the hour of the week from 0 to 167, for example Wednesday 14:00 gives (3 - 1) *
    ''' 24 + 14 = 62.
    ''' </summary>
    Public ReadOnly Property OraGiornSett() As Integer
        Get
            Try
                Return (Me.DayOfWeek - 1) * 24 + Me.H
            Catch ex As Exception
            End Try
            Return -1
        End Get
    End Property
End Class

Public Class FullScheduler 'sceglie tra tutti membri considerando il giorno della settimana e l'ora attuale
    Implements IDisposable

    Private WithEvents sysTimer As System.Timers.Timer
    Private oldRaised As New DateTime
    ''' <summary>
    ''' 0 fires every day, and 1 to 7 fires only on that weekday from Monday to Sunday.
    ''' </summary>
    Public giornoS As Integer 'giorno scelto nella settimana
    ''' <summary>
    ''' Only the hour and minute are read, and the date part is ignored.
    ''' </summary>
    Public ora As DateTime

    Public Sub New(Optional ByVal ms As Integer = 30000)
        sysTimer = New System.Timers.Timer(ms)
        sysTimer.AutoReset = True
        sysTimer.Start()
    End Sub

#Region "Evento"

    'Dichiariamo l'evento
    Public Event TimeElapsed(ByVal sender As Object, ByVal e As SchedulerEventArgs)

#End Region

#Region "TimeScheduler"

    Private Sub sysTimer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles sysTimer.Elapsed
        ' System.Timers.Timer raises Elapsed on pool threads, so ticks can overlap. The lock
        ' makes the check and the update of oldRaised happen as one step.
        SyncLock obj
            Try
                Dim Now1 As DateTime = Now

                'garantiamo (teoricamente) a questo evento di non essere chiamato mai 2 volte nel medesimo minuto
                Dim now2 As New Date(Now1.Year, Now1.Month, Now1.Day, Now1.Hour, Now1.Minute, 0)
                ' The timer can tick more than once in the same minute. This stops the match
                ' from firing twice in that minute.
                If now2 = oldRaised Then Return

                'ricaviamo la data e ora in cui l evento va sollevato
                Dim ss As New Date(Now1.Year, Now1.Month, Now1.Day, ora.Hour, ora.Minute, 0)

                'se adesso e' la data e ora in cui va sollevato L evento
                If now2 = ss Then
                    'testiamo se e' venuto il giorno da schedulare
                    Dim tms As New SchedulerEventArgs(now2)
                    ' Handlers run while the lock is held, so a slow handler delays every
                    ' later tick.
                    If giornoS = tms.DayOfWeek OrElse giornoS = 0 Then
                        'solleviamo l'evento                   
                        RaiseEvent TimeElapsed(Me, tms)
                    End If
                    ' This is set when the time matches even if the day does not, which still
                    ' blocks repeats within that minute.
                    oldRaised = now2
                End If
            Catch ex As Exception : ShowInLog(Lingua.Item("MsgID4975", "NVR-sysTimer_Elapsed(): ") & Lingua.Item("m5", "Si è verificato un errore"), ex)
            End Try
        End SyncLock
    End Sub

    Private obj As New Object 'utile per gestire le politiche di lock

#End Region

#Region "IDisposable Support"

    ' Per rilevare chiamate ridondanti
    Private disposedValue As Boolean

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' spazio per liberare altri oggetti hostati   
                sysTimer.Dispose()
            End If
            ' spazio per liberare le risorse non gestite condivise         
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region

End Class

Public Class BackupScheduler
    Public Shared WithEvents BackupTimer As FullScheduler = Nothing
    Private Shared _enabled As Boolean = False

    Public Shared Sub Start(ByVal enabled As Boolean, ByVal giornoS As Integer, ByVal ora As Date)
        _enabled = enabled
        If BackupTimer Is Nothing Then BackupTimer = New FullScheduler
        BackupTimer.giornoS = giornoS
        BackupTimer.ora = ora
    End Sub

    ''' <summary>
    ''' This handler is attached only while a FullScheduler is assigned to BackupTimer, and it
    ''' does nothing unless _enabled is True.
    ''' </summary>
    Private Shared Sub BackupTimer_TimeElapsed(ByVal sender As Object, ByVal e As SchedulerEventArgs) Handles BackupTimer.TimeElapsed
        If _enabled Then
            Backup.CreateBackup()
        End If
    End Sub


End Class
