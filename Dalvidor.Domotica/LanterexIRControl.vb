' Wraps a serial IR and watchdog board (ClsIRWdt) for the rest of the program. Avvia opens the
' port and starts a ten-second timer that keeps re-enabling the hardware watchdog, while the
' public send methods push commands to the board. All outgoing calls go through the shared aIR
' reference and are serialised by one shared AutoResetEvent, so only one command is on the port at
' a time. Board events are passed on unchanged, except input reports, which are compared with the
' previous snapshot so that only changed inputs are published. Dispose stops the timer before
' closing the board.
Imports EvnoVia
Imports Dalvidor.DB
Imports System.Threading
Public Class LanterexIRControl
    Implements IDisposable

    ''' <summary>
    ''' Shared handle used by every send path and by the timer; it points at the most recently
    ''' started board, not at the board of a particular instance.
    ''' </summary>
    Public Shared aIR As ClsIRWdt = Nothing

    Private WithEvents lanterexIR As ClsIRWdt
    ''' <summary>
    ''' Created signalled, so it works as a lock: WaitOne takes it and Set releases it. Each caller
    ''' waits at most one second and silently skips its command if it cannot get the lock.
    ''' </summary>
    Shared sem As New AutoResetEvent(True)

    Public Shared WithEvents WatchdogTMR As System.Timers.Timer

    ''' <summary>
    ''' True while watchdog refreshes keep failing, so a run of failures logs only its first error;
    ''' a successful refresh clears it.
    ''' </summary>
    Private Shared WatchDogHinErr As Boolean = False
    Public Event CommandReceived(ByVal tipo As ClsEvnoVia.TipoCmdRecordia, ByVal cmd As Object)
    Public Event OnIRCommand(ByVal DataIR() As Byte, ByVal ir_type As ClsIRWdt.IR_TYPE)
    Public Event OnIRSelectReceived(ByVal cmd As ClsIRWdt.IR_TASTO_SELECT)
    Public Event OnINPUTCommand(ByVal input As Integer, ByVal stato As Byte)
    Public Event OnError(ByVal ex As Exception, ByVal owner As String)

    Public Shared Event OnSendEnableTelecamere()

    ''' <summary>
    ''' Last byte array seen for each input group, keyed by the group number reported by the board.
    ''' </summary>
    Dim ingressiOld As New Hashtable

    Public Sub New()
        Avvia()
    End Sub

    ''' <summary>
    ''' Can be called again to restart. Any previous board is disposed, and the code waits two
    ''' seconds before a new one opens the port; errors during that teardown are ignored.
    ''' </summary>
    Public Sub Avvia()
        ' Clears the shared dispose flag so the watchdog timer resumes refreshing after a restart.
        disposedValue = False
        If lanterexIR IsNot Nothing Then
            Try
                lanterexIR.Dispose()
                Thread.Sleep(2000)
                lanterexIR = Nothing
            Catch ex As Exception

            End Try
        End If
        Try
            lanterexIR = New ClsIRWdt
            aIR = lanterexIR
            ' Falls back to COM3 when the WinSerialPortName setting is empty or missing.
            If String.IsNullOrEmpty(CNullS(Imposta.Item("WinSerialPortName"))) Then
                lanterexIR.PortWDT = "COM3"
            Else
                lanterexIR.PortWDT = CNullS(Imposta.Item("WinSerialPortName"))
            End If
            lanterexIR.OpenPortWDT()
            ' The watchdog is armed unless the program runs in debug mode with DisableWD equal to
            ' 1.
            If Not Imposta.isDebug OrElse CStrI(Imposta.Item("DisableWD")) <> 1 Then
                lanterexIR.TimeoutWDT = 119
                ' An earlier timer from a previous start is disposed so it stops firing before the
                ' new one starts.
                If WatchdogTMR IsNot Nothing Then WatchdogTMR.Dispose()
                WatchdogTMR = New System.Timers.Timer(10000)
                WatchdogTMR.AutoReset = True
                WatchdogTMR.Start()
                ShowInLog("Watchdog", String.Format("Avvio Watchdog Hardware in corso... (porta {0})", aIR.PortWDT), "Sistema", "Recordia", False)
            End If
        Catch ex As Exception
            ' Clears the shared handle only if it still refers to the board that failed, leaving
            ' no board rather than a half-opened one.
            If aIR Is lanterexIR Then aIR = Nothing
            lanterexIR = Nothing
            ShowInLog("NVR-LanterexIRControl-Avvia(): " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "Recordia")
        End Try
    End Sub
    ''' <summary>
    ''' Shared, so it can be called without an instance. OnSendEnableTelecamere is raised whenever a
    ''' board exists, even when the lock was not obtained within a second and the camera flags were
    ''' not sent.
    ''' </summary>
    Public Shared Sub sendEnableTelecamere(ByVal enableCams() As Boolean)

        Try
            If aIR IsNot Nothing Then

                If sem.WaitOne(1000) Then
                    Try
                        aIR.EnableCams = enableCams
                        ' The lock is held 100 ms after the command, which spaces consecutive
                        ' commands on the port; every send path and the timer do the same.
                        Thread.Sleep(100)
                    Catch ex As Exception
                        ShowInLog("NVR-LanterexIRControl-sendEnableTelecamere(): " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "Recordia")
                    End Try
                    sem.Set()
                End If


                RaiseEvent OnSendEnableTelecamere()

            End If
        Catch ex As Exception
            ShowInLog("NVR-LanterexIRControl-sendEnableTelecamere(): " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "Recordia")
        End Try
    End Sub

    ''' <summary>
    ''' Switches one output on through the shared board; nothing happens, and nothing is logged, if
    ''' no board is open or the lock stays busy for a second.
    ''' </summary>
    Public Sub ON_OutputWDT(ByVal outN As Byte)
        Try
            If aIR IsNot Nothing Then

                If sem.WaitOne(1000) Then
                    Try
                        aIR.ON_OutputWDT(outN)
                        Thread.Sleep(100)
                    Catch ex As Exception
                        ShowInLog("NVR-LanterexIRControl-ON_OutputWDT(): " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "Recordia")
                    End Try
                    sem.Set()
                End If


            End If
        Catch ex As Exception
            ShowInLog("NVR-LanterexIRControl-ON_OutputWDT(): " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "Recordia")
        End Try
    End Sub
    Public Sub OFF_OutputWDT(ByVal outN As Byte)
        Try
            If aIR IsNot Nothing Then

                If sem.WaitOne(1000) Then
                    Try
                        aIR.OFF_OutputWDT(outN)
                        Thread.Sleep(100)
                    Catch ex As Exception
                        ShowInLog("NVR-LanterexIRControl-OFF_OutputWDT(): " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "Recordia")
                    End Try
                    sem.Set()
                End If


            End If
        Catch ex As Exception
            ShowInLog("NVR-LanterexIRControl-OFF_OutputWDT(): " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "Recordia")
        End Try
    End Sub


    ''' <summary>
    ''' Runs every ten seconds on a thread-pool thread; each tick re-enables the hardware watchdog
    ''' so it does not expire. Nothing is sent once Dispose has set disposedValue.
    ''' </summary>
    Private Shared Sub WatchdogTMR_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles WatchdogTMR.Elapsed
        Try
            If aIR IsNot Nothing AndAlso Not disposedValue Then
                If sem.WaitOne(1000) Then
                    Try
                        aIR.EnableWDT()
                        WatchDogHinErr = False
                        Thread.Sleep(100)
                    Catch ex As Exception
                        If Not WatchDogHinErr Then
                            ShowInLog("NVR-LanterexIRControl-WatchdogTMR_Elapsed(): " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "Recordia")
                        End If
                        WatchDogHinErr = True
                    End Try
                    sem.Set()
                End If
            End If
        Catch ex As Exception
            If Not WatchDogHinErr Then
                ShowInLog("NVR-LanterexIRControl-WatchdogTMR_Elapsed(): " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "Recordia")
            End If
            WatchDogHinErr = True
        End Try
    End Sub

    ''' <summary>
    ''' Board events are re-raised to this class's subscribers. An exception thrown by a subscriber
    ''' is caught and logged here instead of reaching the board's code, as in the other forwarding
    ''' handlers.
    ''' </summary>
    Private Sub lanterexIR_CommandReceived(ByVal tipo As ClsEvnoVia.TipoCmdRecordia, ByVal cmd As Byte) Handles lanterexIR.CommandReceived
        Try
            RaiseEvent CommandReceived(tipo, cmd)
        Catch ex As Exception
            ShowInLog("NVR-LanterexIRControl-lanterexIR_CommandReceived(): " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "Recordia")
        End Try
    End Sub
    Private Sub lanterexIR_OnError(ByVal ex As System.Exception, ByVal owner As String) Handles lanterexIR.OnError
        Try
            RaiseEvent OnError(ex, owner)
            If owner = "sp_OnComm" Then
            End If
        Catch ex2 As Exception
            ShowInLog("NVR-LanterexIRControl-lanterexIR_OnError(): " & Lingua.Item("m5", "Si è verificato un errore"), ex2, "Sistema", "Recordia")
        End Try
    End Sub
    Private Sub lanterexIR_OnINPUTCommand(ByVal InputN As Byte, ByVal InputLen As Byte, ByVal DataInput() As Byte) Handles lanterexIR.OnINPUTCommand
        Try
            ' The first report for a group only stores a snapshot. Events start from the second
            ' report, and only for bytes that changed.
            If ingressiOld(InputN) IsNot Nothing Then
                For i = 0 To DataInput.Length - 1
                    If ingressiOld(InputN)(i) <> DataInput(i) Then
                        ' The published input number is the byte index plus the group offset. For
                        ' example, group 2 with 8-byte reports and byte 3 changed gives 3 + (2 -
                        ' 1) * 8 = 11.
                        RaiseEvent OnINPUTCommand(i + ((InputN - 1) * DataInput.Length), DataInput(i))
                    End If
                Next
            End If
            ' A copy is stored so later changes to the board's array cannot alter the snapshot.
            ingressiOld(InputN) = DataInput.Clone
        Catch ex As Exception
            ShowInLog("NVR-LanterexIRControl-lanterexIR_OnINPUTCommand(): " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "Recordia")
        End Try
    End Sub
    Private Sub lanterexIR_OnIRCommand(ByVal DataIR() As Byte, ByVal ir_type As ClsIRWdt.IR_TYPE) Handles lanterexIR.OnIRCommand
        Try
            RaiseEvent OnIRCommand(DataIR, ir_type)
        Catch ex As Exception
            ShowInLog("NVR-LanterexIRControl-lanterexIR_OnIRCommand(): " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "Recordia")
        End Try

    End Sub
    Private Sub lanterexIR_OnIRSelectReceived(ByVal cmd As ClsIRWdt.IR_TASTO_SELECT) Handles lanterexIR.OnIRSelectReceived
        Try
            RaiseEvent OnIRSelectReceived(cmd)
        Catch ex As Exception
            ShowInLog("NVR-LanterexIRControl-lanterexIR_OnIRSelectReceived(): " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "Recordia")
        End Try

    End Sub
    ''' <summary>
    ''' Passes the IR transmit request straight to the board under the same one-second lock; the
    ''' lengths and ingr are not checked here.
    ''' </summary>
    Public Sub SendCodeIRTX(ByVal irtxType As ClsIRWdt.IRTX_TYPE, ByVal irtxData() As Byte, ByVal cLen As Byte, ByVal blen As Byte, ByVal ingr As Byte)
        Try
            If aIR IsNot Nothing Then
                If sem.WaitOne(1000) Then
                    Try
                        aIR.SendCodeIRTX(irtxType, irtxData, cLen, blen, ingr)
                        Thread.Sleep(100)
                    Catch ex As Exception
                        ShowInLog("NVR-LanterexIRControl-SendCodeIRTX(): " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "Recordia")
                    End Try
                    sem.Set()
                End If
            End If
        Catch ex As Exception
            ShowInLog("NVR-LanterexIRControl-SendCodeIRTX(): " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "Recordia")
        End Try
    End Sub

    ''' <summary>
    ''' Closes only this instance's board; the watchdog timer keeps running unless Dispose is used.
    ''' </summary>
    Public Sub Chiudi()

        Try
            If lanterexIR IsNot Nothing Then
                lanterexIR.Dispose()
                lanterexIR = Nothing
            End If
        Catch ex As Exception
            ShowInLog("NVR-LanterexIRControl-Chiudi(): " & Lingua.Item("m5", "Si è verificato un errore"), ex, "Sistema", "Recordia")
        End Try

    End Sub

#Region " IDisposable Support "
    ' Rilevamento chiamate ridondanti
    Private Shared disposedValue As Boolean = False

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Runs the teardown if it has not yet run or a board is still open. The shared flag is set
        ' first so later timer ticks send nothing; because it is shared, this stops refreshes for
        ' every instance. The timer is then disposed and, after a 100 ms pause, the board is
        ' closed.
        If Not Me.disposedValue OrElse lanterexIR IsNot Nothing Then
            disposedValue = True
            If WatchdogTMR IsNot Nothing Then WatchdogTMR.Dispose()
            Thread.Sleep(100)

            Chiudi()
        End If
        Me.disposedValue = True
    End Sub

    ' Questo codice è aggiunto da Visual Basic per implementare in modo corretto il modello Disposable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Non modificare questo codice. Inserire il codice di pulitura in Dispose(ByVal disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
