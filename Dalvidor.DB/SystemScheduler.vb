''' <summary>
''' Shares one scheduler polling every 10 seconds and re-raises its hourly event as a shared event;
''' Start recreates the scheduler only when it is Nothing.
''' </summary>
Public Class SystemScheduler
    Public Shared WithEvents SystemTimer As New Scheduler(10000)
    Public Shared Sub [Start]()
        If SystemTimer Is Nothing Then SystemTimer = New Scheduler(10000)
    End Sub
    Public Shared Event TimeElapsed(ByVal sender As Object, ByVal e As SchedulerEventArgs)
    Private Shared Sub SystemTimer_TimeElapsed(ByVal sender As Object, ByVal e As SchedulerEventArgs) Handles SystemTimer.TimeElapsed
        RaiseEvent TimeElapsed(sender, e)
    End Sub

End Class
