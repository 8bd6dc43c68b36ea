' Connects a device's input events to commands stored in the database, switches the device's
' outputs and sends stored remote-control codes through it. Command and output rows are loaded
' into DataSets and searched through sorted DataViews. Each input event is handed to the thread
' pool, which raises OnInput for every matching command and calls ComandaUscita, which queues
' ComImpulsoTh to switch an output on, off or for a timed pulse. A per-output AutoResetEvent in
' semafori lets one job run on an output at a time, while Guid run flags in thUsciteCom let a
' later request or a grouped output stop a running pulse. Each on or off sent by ComImpulsoTh is
' followed by SalvaUscita, which updates both the database and the cached rows that GetStatoUscita
' and the icon helpers read.
Imports System.Threading
Imports Dalvidor.DB

''' <summary>
''' Device event threads, thread-pool workers and Ricommuta threads all use one instance at the same
''' time, so most row lookups lock on the SyncRoot of the Tables collections.
''' </summary>
Public Class Domotica

    'Uso di classe .comando
    'Uso di classe DomoticaManager
    'Telecomando

    Public Class Comando
        ''' <summary>
        ''' Holds one command row's values as they are handed to OnInput. The parameterised
        ''' constructor copies them one to one, and the empty constructor leaves each field at zero
        ''' or Nothing.
        ''' </summary>
        Public codComando As Int32
        Public Descrizione As String
        Public Ingresso As Int32
        Public Uscita As Int32
        Public ambiente As Int32
        Public Tipo As Int32
        Public Gruppo As Int32

        Public Sub New(ByVal codComando As Int32, ByVal Descrizione As String, ByVal Ingresso As Int32, ByVal Uscita As Int32, ByVal ambiente As Int32, ByVal Tipo As Int32, ByVal Gruppo As Int32)
            Me.codComando = codComando
            Me.Descrizione = Descrizione
            Me.Ingresso = Ingresso
            Me.Uscita = Uscita
            Me.ambiente = ambiente
            Me.Tipo = Tipo
            Me.Gruppo = Gruppo
        End Sub

        Public Sub New()
        End Sub
    End Class

    ''' <summary>
    ''' Raised on a thread-pool worker, once for each command bound to the incoming input and before
    ''' that command's output is driven. Exceptions thrown by handlers are swallowed there, so the
    ''' output is still driven.
    ''' </summary>
    Public Event OnInput(ByVal sender As Object, ByVal input As Comando)
    ''' <summary>
    ''' Declared WithEvents, so assigning it in the constructor attaches aIR_OnINPUTCommand through
    ''' its Handles clause. ComImpulsoTh and Telecomando also switch outputs and send codes through
    ''' it.
    ''' </summary>
    Public WithEvents aIR As LanterexIRControl
    ''' <summary>
    ''' Cached result of loading the command table. Only table 0 is read, and several methods reload
    ''' the DataSet when it is Nothing.
    ''' </summary>
    Private comandiDS As Data.DataSet
    Private usciteDS As Data.DataSet

    ''' <summary>
    ''' Command rows sorted by Ingresso, so FindRows takes an input number and returns every command
    ''' bound to that input.
    ''' </summary>
    Private comandiIng As Data.DataView
    ''' <summary>
    ''' The same command rows sorted by codComando. The icon lookup searches them by command number.
    ''' </summary>
    Private comandi As Data.DataView
    ''' <summary>
    ''' Output rows sorted by codUscita. Their Stato column is the in-memory copy of each output's
    ''' state, which SalvaUscita updates.
    ''' </summary>
    Private uscite As Data.DataView

    ''' <summary>
    ''' Maps an output number to its UscitaUtil. Each entry is created the first time ComImpulsoTh
    ''' handles that output and is never removed.
    ''' </summary>
    Private semafori As New Hashtable
    ''' <summary>
    ''' Maps the Guid of each running output job to a run flag. The flag stays True while the job
    ''' may continue, and another job sets it to False to end a timed pulse early. The job removes
    ''' its entry when it finishes.
    ''' </summary>
    Private thUsciteCom As New Hashtable
    ''' <summary>
    ''' Milliseconds to wait after cancelling the grouped output's pulse and before driving the
    ''' requested output.
    ''' </summary>
    Private ritardo As Integer = 1500

    ''' <summary>
    ''' Data is loaded before the device is assigned, so the input handler attached by that
    ''' assignment finds the views already built. InitUscite runs last because the jobs it queues
    ''' need aIR. An exception that escapes stops the remaining steps and is only logged.
    ''' </summary>
    Public Sub New(ByVal air As LanterexIRControl)
        Try
            CaricaComandi()
            CaricaUscite()
            Me.aIR = air
            InitTelecomando()
            InitUscite()
        Catch ex As Exception
            ShowInLog("Domotica-New()", ex, "Sistema", "Domotica")
        End Try
    End Sub

    ''' <summary>
    ''' Disposes the old view and DataSet before fetching fresh rows. If the fetch yields Nothing
    ''' the fields stay Nothing, and callers test for that to try loading again later.
    ''' </summary>
    Private Sub CaricaComandi()
        Try
            If comandiIng IsNot Nothing Then
                comandiIng.Dispose()
                comandiIng = Nothing
            End If
            If comandiDS IsNot Nothing Then
                comandiDS.Dispose()
                comandiDS = Nothing
            End If
            comandiDS = DomoticaManager.GetValues("Comandi")
            If comandiDS IsNot Nothing Then
                ' An empty filter keeps all current rows. The sort column is the key that FindRows
                ' matches against.
                comandiIng = New Data.DataView(comandiDS.Tables(0), String.Empty, "Ingresso", Data.DataViewRowState.CurrentRows)
                comandi = New Data.DataView(comandiDS.Tables(0), String.Empty, "codComando", Data.DataViewRowState.CurrentRows)
            End If
        Catch ex As Exception
            ShowInLog("Domotica-CaricaComandi()", ex, "Sistema", "Domotica")
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the output DataSet and its codUscita view in the same way as the command data. If
    ''' the fetch yields Nothing, usciteDS stays Nothing and later callers reload it when they need
    ''' it.
    ''' </summary>
    Private Sub CaricaUscite()
        Try
            If uscite IsNot Nothing Then
                uscite.Dispose()
                uscite = Nothing
            End If
            If usciteDS IsNot Nothing Then
                usciteDS.Dispose()
                usciteDS = Nothing
            End If
            usciteDS = DomoticaManager.GetValues("Uscite")
            If usciteDS IsNot Nothing Then
                uscite = New Data.DataView(usciteDS.Tables(0), String.Empty, "codUscita", Data.DataViewRowState.CurrentRows)
            End If
        Catch ex As Exception
            ShowInLog("Domotica-CaricaComandi()", ex, "Sistema", "Domotica")
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the device's event thread and only queues the work, so the event returns at once.
    ''' Lookups, sleeps and output switching then happen on a pool worker. Input and stato travel
    ''' packed in an Object array.
    ''' </summary>
    Private Sub aIR_OnINPUTCommand(ByVal input As Integer, ByVal stato As Byte) Handles aIR.OnINPUTCommand
        Try
            ThreadPool.QueueUserWorkItem(AddressOf aIR_OnINPUTCommandTH, New Object() {input, stato})
        Catch ex As Exception
            ShowInLog("Domotica-aIR_OnINPUTCommand()", ex, "Sistema", "Domotica")
        End Try
    End Sub

    ''' <summary>
    ''' Unpacks the array queued by aIR_OnINPUTCommand in the same order, using late binding. It
    ''' reloads either table if it is missing and does nothing unless both DataSets hold a table.
    ''' </summary>
    Private Sub aIR_OnINPUTCommandTH(ByVal obj As Object)
        Try
            Dim input As Integer = obj(0)
            Dim stato As Byte = obj(1)

            Dim com As Comando
            Dim tipo As Integer

            If comandiDS Is Nothing Then CaricaComandi()
            If usciteDS Is Nothing Then CaricaUscite()
            Dim cmds() As Data.DataRowView
            If (comandiDS IsNot Nothing AndAlso comandiDS.Tables.Count > 0 AndAlso comandiDS.Tables(0) IsNot Nothing) AndAlso _
             (usciteDS IsNot Nothing AndAlso usciteDS.Tables.Count > 0 AndAlso usciteDS.Tables(0) IsNot Nothing) Then
                SyncLock comandiDS.Tables.SyncRoot
                    ' FindRows returns an empty array when no command uses this input, and then
                    ' the loop below does nothing.
                    cmds = comandiIng.FindRows(input)
                End SyncLock
                For Each cmd As Data.DataRowView In cmds
                    ' cmdTipo is read once and reused for the event, for the skip test and for the
                    ' monitor test below.
                    tipo = CNullI(cmd("cmdTipo"))
                    '1: Tapparelle apri/stop/chiudi
                    '2: Toggle luce
                    '3: Toggle Cond
                    Try
                        ' For a toggle light (2) with stato 1, no event
                        ' is raised and the output is left alone; it acts only on other stato
                        ' values.
                        If stato <> 1 OrElse tipo <> 2 Then
                            com = New Comando(CNullI(cmd("codComando")), CNullS(cmd("comDescrizione")), CNullI(cmd("Ingresso")), _
                                              CNullI(cmd("Uscita")), CNullI(cmd("Ambiente")), tipo, CNullI(cmd("Gruppo")))
                            ' Handlers get a new Comando for each command. Anything they throw is
                            ' caught by the empty Catch, so the output below is still driven.
                            RaiseEvent OnInput(Me, com)
                        End If
                    Catch ex As Exception

                    End Try
                    If stato = 1 AndAlso tipo = 2 Then
                        Continue For
                    End If
                    ' Uscita is passed on unchanged. ComandaUscita returns False without acting
                    ' when it is negative.
                    Dim codUscita As Integer = CNullI(cmd("Uscita"))

                    'codUscita>=0
                    Call ComandaUscita(codUscita, CNullI(cmd("Gruppo")), stato)


                    ' Only a toggle-light command whose description is <monitor>, in any letter
                    ' case, starts the remote-control sequence. This happens after ComandaUscita
                    ' has been called for its output.
                    If CNullS(cmd("comDescrizione")).ToLower = "<monitor>" AndAlso tipo = 2 Then

                        ' Ricommuta gets its own background thread because it sleeps for about 29
                        ' seconds in total. It runs at BelowNormal priority.
                        Dim thriccommuta As New Thread(AddressOf Ricommuta)
                        thriccommuta.IsBackground = True
                        thriccommuta.Priority = ThreadPriority.BelowNormal
                        ' Under lastLock the current value of last is saved first.
                        ' Telecomando(113, 3) then overwrites it with 3 on the same thread, which
                        ' works because the lock is re-entrant. The saved value is restored and
                        ' passed to Ricommuta. Example: last = 5 gives ncall = 5, last is briefly
                        ' 3 and then 5 again, and Ricommuta later resends button 5 of table 113.
                        SyncLock lastLock
                            Dim ncall As Integer = last

                            Call Telecomando(117, 16)
                            Call Telecomando(113, 3)

                            thriccommuta.Start(ncall)
                            last = ncall
                        End SyncLock

                    End If

                Next
            End If
        Catch ex As Exception
            ShowInLog("Domotica-aIR_OnINPUTCommandTH()", ex, "Sistema", "Domotica")
        End Try
    End Sub

    ''' <summary>
    ''' The last command number from 3 to 6 sent to table 113, starting at 4. Ricommuta resends it
    ''' after the monitor sequence.
    ''' </summary>
    Dim last As Integer = 4
    ''' <summary>
    ''' Guards last between input workers, Ricommuta threads and direct callers of Telecomando.
    ''' </summary>
    Private lastLock As New Object
    ''' <summary>
    ''' The parameter hides the field and carries the value captured before the monitor sequence.
    ''' After 25 s it resends that button of table 113, which also stores it back in the field.
    ''' After 4 s more it sends button 15 of table 117.
    ''' </summary>
    Private Sub Ricommuta(ByVal last As Integer)
        Try
            System.Threading.Thread.Sleep(25000)
            Call Telecomando(113, last)
            System.Threading.Thread.Sleep(4000)
            Call Telecomando(117, 15)
        Catch ex As Exception
            ShowInLog("Domotica-Ricommuta()", ex, "Sistema", "Domotica")
        End Try
    End Sub

    ''' <summary>
    ''' Brings each output into line with its stored state at start-up. Outputs with tipo 0 are
    ''' re-sent their saved state; all others are switched off and saved as off. Jobs are queued
    ''' with asso 0, so no group interlock applies.
    ''' </summary>
    Private Sub InitUscite()
        Try
            For Each ucita As Data.DataRowView In uscite
                Dim stato As Byte
                Dim tipo As Int32

                Dim uscitaID As Int32 = CNullI(ucita("codUscita"))

                SyncLock usciteDS.Tables.SyncRoot
                    stato = CNullI(ucita("Stato"))
                    tipo = CNullI(ucita("Tipo"))
                End SyncLock

                If tipo = 0 Then

                    ' A Stato of 0 maps to -2 (off) and any other value maps to -1 (on), which are
                    ' the codes ComImpulsoTh expects.
                    Call ThreadPool.QueueUserWorkItem(AddressOf ComImpulsoTh, _
                                                       New Object() {uscitaID, IIf(ucita("Stato") = 0, -2, -1), 0})
                Else
                    Call ThreadPool.QueueUserWorkItem(AddressOf ComImpulsoTh, New Object() {uscitaID, -2, 0})
                    ' The state is also saved here straight away, besides by the queued job, so
                    ' the cached state reads off even before the pool worker runs.
                    Call SalvaUscita(uscitaID, 0)

                End If
            Next

        Catch ex As Exception
            ShowInLog("Domotica-InitUscite()", ex, "Sistema", "Domotica")
        End Try
    End Sub

    ''' <summary>
    ''' Maps a remote-control code to its caption. Any code not listed, including 0 and 112, gets
    ''' the last caption. 11300 has its own caption even though Telecomando sends it through table
    ''' 113.
    ''' </summary>
    Public Function GetTelecomandoTitolo(ByVal tipo As Integer) As String
        Try
            Select Case tipo
                Case 117
                    Return "DVD"
                Case 113
                    Return "Home Theater"
                Case 11300
                    Return "Radio AM/FM"
                Case 1000
                    Return "TV"
                Case Else
                    Return "Monitor TV"
            End Select
        Catch ex As Exception
            ShowInLog("Domotica-GetTelecomandoHTM()", ex, "Sistema", "Domotica")
        End Try
        Return String.Empty
    End Function
    ''' <summary>
    ''' Returns the HTML resource for a remote-control code, with the same fallback for unlisted
    ''' codes as GetTelecomandoTitolo. The empty string is returned only after an exception.
    ''' </summary>
    Public Function GetTelecomandoHTM(ByVal tipo As Integer) As String
        Try
            Select Case tipo
                Case 117
                    Return My.Resources.telecomando2
                Case 113
                    Return My.Resources.telecomando3
                Case 1000
                    Return My.Resources.telecomando4
                Case 11300
                    Return My.Resources.telecomando5
                Case Else
                    Return My.Resources.telecomando1
            End Select
        Catch ex As Exception
            ShowInLog("Domotica-GetTelecomandoHTM()", ex, "Sistema", "Domotica")
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' Sends one stored code through the device. A tipo of 0 is treated as 112. The device code
    ''' also sets the repeat count: 117 sends twice, 113 and 11300 three times, 1000 four times, and
    ''' anything else once.
    ''' </summary>
    Public Function Telecomando(ByVal tipo As Integer, ByVal comando As Integer) As Boolean
        Try
            If tipo = 0 Then tipo = 112

            Dim iRepeat As Int32 = 1

            If tipo = 117 Then
                iRepeat = 2
            ElseIf tipo = 113 Then
                iRepeat = 3
            ElseIf tipo = 11300 Then
                ' 11300 has no table of its own. It reuses table 113 with the same repeat count
                ' and from here on behaves exactly like 113, including the update of last below.
                tipo = 113
                iRepeat = 3
            ElseIf tipo = 1000 Then
                iRepeat = 4
            End If

            ' Commands 3 to 6 on table 113 are remembered in last for Ricommuta. For example,
            ' Telecomando(113, 5) sets last to 5, while Telecomando(113, 7) leaves it unchanged.
            If tipo = 113 AndAlso comando > 2 AndAlso comando < 7 Then
                SyncLock lastLock
                    last = comando
                End SyncLock
            End If

            ' A button number with no entry returns Nothing from the inner Hashtable, so nothing
            ' is sent.
            If telecomandi(tipo)(comando) IsNot Nothing Then

                ' Each entry holds two leading bytes followed by the code. An upper bound of
                ' Length - 3 gives Length - 2 elements, so a 6-byte entry yields a 4-byte code
                ' copied from index 2.
                Dim code As Byte() = New Byte(CType(telecomandi(tipo)(comando), Byte()).Length - 3) {}

                Array.Copy(CType(telecomandi(tipo)(comando), Byte()), 2, code, 0, code.Length)

                ' Entry bytes 0 and 1 are passed to SendCodeIRTX as separate arguments, placed
                ' around the code, together with the code's length and the repeat count.
                aIR.SendCodeIRTX(telecomandi(tipo)(comando)(0), code, code.Length, telecomandi(tipo)(comando)(1), iRepeat)

            End If
        Catch ex As Exception
            ShowInLog("Domotica-Telecomando()", ex, "Sistema", "Domotica")
        End Try

    End Function


    ''' <summary>
    ''' Per-output state shared by ComImpulsoTh jobs. The event lets one job in at a time, and
    ''' LastCom names the job currently running.
    ''' </summary>
    Private Class UscitaUtil
        Public Semaforo

        Public LastCom As Guid
        Public Sub New()
            ' Created in the signalled state, so the first WaitOne on a new output succeeds at
            ' once. An AutoResetEvent resets itself when a wait succeeds, so only one job gets in
            ' until Set is called.
            Semaforo = New AutoResetEvent(True)
            ' Guid.Empty means no job is running, and the cancel checks in ComImpulsoTh test for
            ' it.
            LastCom = Guid.Empty
        End Sub

    End Class

    ''' <summary>
    ''' Decides how to drive one output and queues ComImpulsoTh. Returns True whenever the output
    ''' row exists, whether or not a job was queued. Returns False for a negative output number, a
    ''' missing row or an exception.
    ''' </summary>
    Public Function ComandaUscita(ByVal Uscita As Integer, ByVal Gruppo As Integer, ByVal stato As Byte) As Boolean
        Dim funcRet As Boolean
        Try
            Dim Delay As Integer
            Dim drs() As Data.DataRowView

            funcRet = False
            If Uscita >= 0 Then


                ' asso is the other output in the same group, which ComImpulsoTh cancels before
                ' driving this one. A value of 0 means there is none.
                Dim asso As Integer = 0
                'GESTIONE DEI GRUPPI
                If Gruppo > 0 Then
                    ' Scans every command row with the same Gruppo. If several rows belong to
                    ' other outputs, the last one in the view wins. Example: Gruppo 4 with
                    ' commands on outputs 7 and 8, called for output 7, gives asso = 8.
                    Using dvGrp As New Data.DataView(comandiDS.Tables(0), "Gruppo=" & Gruppo, "Gruppo", Data.DataViewRowState.CurrentRows)
                        For Each r As Data.DataRowView In dvGrp
                            If CNullI(r("Uscita")) <> Uscita Then
                                asso = CNullI(r("Uscita"))
                            End If
                        Next
                    End Using
                End If

                SyncLock usciteDS.Tables.SyncRoot
                    drs = uscite.FindRows(Uscita)
                End SyncLock

                If drs.Length > 0 Then
                    Dim iSTATO As Byte
                    Dim iTipo As Integer
                    SyncLock usciteDS.Tables.SyncRoot
                        iSTATO = CNullI(drs(0)("Stato"))
                        iTipo = CNullI(drs(0)("Tipo"))
                        Delay = CNullI(drs(0)("Durata"))
                    End SyncLock

                    ' For tipo 0 the stored Durata is ignored and the job toggles the output. A
                    ' stored Stato of 0 gives -1 (on), and any other value gives -2 (off).
                    If iTipo = 0 Then
                        'uscita pulsante
                        Delay = -2
                        If iSTATO = 0 Then
                            Delay = -1
                        End If
                    End If

                    funcRet = True

                    ' Negative codes are always queued. A positive or zero Durata is queued only
                    ' when stato is 0, so any other stato leaves that output untouched. A queued
                    ' Delay of 0 reaches no branch in ComImpulsoTh and switches nothing.
                    If Delay < 0 OrElse stato = 0 Then
                        'True se lo stato è 0 senza considerare il ritardo passatogli
                        ThreadPool.QueueUserWorkItem(AddressOf ComImpulsoTh, New Object() {Uscita, Delay, asso})
                    End If
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            funcRet = False
            ShowInLog("Domotica-ComandaUscita()", ex, "Sistema", "Domotica")
        End Try
        Return funcRet
    End Function

    ''' <summary>
    ''' A pool-thread job that drives one output. obj holds the output number, durata (-1 for on, -2
    ''' for off, a positive value for a pulse of that many seconds) and the grouped output. All jobs
    ''' for one output share its UscitaUtil, and the cleanup at the end frees it for the next job.
    ''' </summary>
    Private Sub ComImpulsoTh(ByVal obj As Object)
        Try

            If aIR IsNot Nothing Then

                Dim impulso As Integer = obj(0)
                Dim durata As Integer = obj(1)
                Dim asso As Integer = obj(2)

                SyncLock semafori.SyncRoot
                    ' The check and the creation happen under one lock, so two first jobs on the
                    ' same output cannot each create their own UscitaUtil.
                    If semafori(impulso) Is Nothing Then
                        semafori(impulso) = New UscitaUtil
                    End If
                End SyncLock

                Dim wt As Integer = 1000
                If durata > 0 Then
                    wt = 10
                End If

                ' The output's event is tried for wt ms: 10 ms for a timed request, 1000 ms
                ' otherwise. When another job still holds it, a -1 or -2 request is dropped. A
                ' timed request instead cancels the running pulse, so a second press during a
                ' pulse ends it early.
                If CType(semafori(impulso), UscitaUtil).Semaforo.WaitOne(wt) Then

                    ' If the grouped output has a running job, its run flag is cleared so its loop
                    ' ends and it switches off. This job then waits ritardo (1500 ms) before
                    ' acting, giving that job time to switch its output off first.
                    If asso > 0 AndAlso semafori(asso) IsNot Nothing AndAlso CType(semafori(asso), UscitaUtil).LastCom <> Guid.Empty Then
                        SyncLock thUsciteCom.SyncRoot
                            thUsciteCom(CType(semafori(asso), UscitaUtil).LastCom) = False
                        End SyncLock
                        System.Threading.Thread.Sleep(ritardo)
                    End If

                    ' A new Guid identifies this job. Storing it in LastCom lets a later request
                    ' on this output, or on a grouped one, find and clear its flag.
                    Dim com As Guid = Guid.NewGuid

                    SyncLock thUsciteCom.SyncRoot
                        thUsciteCom(com) = True
                    End SyncLock

                    CType(semafori(impulso), UscitaUtil).LastCom = com

                    Try
                        ' -1 and -2 switch the output once and save the new state, with no wait
                        ' afterwards.
                        If durata = -1 Then
                            aIR.ON_OutputWDT(impulso)
                            SalvaUscita(impulso, 1)
                        ElseIf durata = -2 Then
                            aIR.OFF_OutputWDT(impulso)
                            SalvaUscita(impulso, 0)

                        ElseIf durata > 0 Then
                            ' A pulse starts only when there is no grouped output or that output's
                            ' cached state is 0. Otherwise the job goes straight to switching this
                            ' output off.
                            If asso <= 0 OrElse GetStatoUscita(asso) = 0 Then

                                aIR.ON_OutputWDT(impulso)
                                SalvaUscita(impulso, 1)

                                ' Checks the run flag every 100 ms, durata * 10 times, so durata
                                ' counts seconds. A durata of 20 gives 200 checks, about 20 s,
                                ' unless another job clears the flag first.
                                For i As Integer = 1 To durata * 10

                                    System.Threading.Thread.Sleep(100)
                                    If thUsciteCom(com) = False Then Exit For
                                Next

                            End If

                            ' Reached after the pulse ends, is cancelled or is refused, so a timed
                            ' job always finishes with this output off and saved as 0.
                            aIR.OFF_OutputWDT(impulso)
                            SalvaUscita(impulso, 0)

                        End If
                    Catch ex As Exception
                        ShowInLog("Domotica-ComImpulsoTh()", ex, "Sistema", "Domotica")
                    End Try

                    ' This cleanup sits outside the inner Try, so it runs even when a device call
                    ' throws. Skipping Set would leave this output's event unsignalled, and every
                    ' later request would time out.
                    CType(semafori(impulso), UscitaUtil).LastCom = Guid.Empty
                    SyncLock thUsciteCom.SyncRoot
                        thUsciteCom.Remove(com)
                    End SyncLock

                    CType(semafori(impulso), UscitaUtil).Semaforo.Set()

                ElseIf durata > 0 Then

                    ' The cancelled job stops at its next 100 ms check and switches its output
                    ' off. This request itself is not retried.
                    If semafori(impulso) IsNot Nothing AndAlso CType(semafori(impulso), UscitaUtil).LastCom <> Guid.Empty Then
                        SyncLock thUsciteCom.SyncRoot
                            thUsciteCom(CType(semafori(impulso), UscitaUtil).LastCom) = False
                        End SyncLock
                    End If

                End If
            End If
        Catch ex As Exception
            ShowInLog("Domotica-ComImpulsoTh()", ex, "Sistema", "Domotica")
        End Try

    End Sub


    ''' <summary>
    ''' Hands the column values to DomoticaManager.Update for the Uscite table, with codUscita as
    ''' the third argument, and then copies the state into the cached row. ComandaUscita's toggle
    ''' decision and GetStatoUscita read that cached Stato, so without the second step the next
    ''' tipo-0 press would repeat the same action.
    ''' </summary>
    Private Sub SalvaUscita(ByVal out As Int32, ByVal outStato As Byte)
        Try
            Dim hsOut As New Hashtable

            hsOut("codUscita") = out
            hsOut("Stato") = outStato
            DomoticaManager.Update(hsOut, "Uscite", "codUscita")
            If usciteDS Is Nothing Then CaricaUscite()
            If usciteDS IsNot Nothing AndAlso usciteDS.Tables.Count > 0 AndAlso usciteDS.Tables(0) IsNot Nothing Then
                SyncLock usciteDS.Tables.SyncRoot
                    Dim u() As Data.DataRowView = uscite.FindRows(out)
                    If u.Length > 0 Then
                        u(0)("Stato") = outStato
                    End If
                End SyncLock
            End If
        Catch ex As Exception
            ShowInLog("Domotica-SalvaUscita()", ex, "Sistema", "Domotica")
        End Try
    End Sub

    ''' <summary>
    ''' Applies scenario n. Every command whose R_INT{n} column is positive is brought to a target
    ''' state, and then steps specific to the scenario run. Example: n = 2 filters on R_INT2&gt;0.
    ''' </summary>
    Public Sub Scenario(ByVal n As Integer)
        If comandiDS IsNot Nothing AndAlso comandiDS.Tables.Count > 0 AndAlso comandiDS.Tables(0) IsNot Nothing Then
            Using dvcom As New Data.DataView(comandiDS.Tables(0), String.Empty, "codComando", Data.DataViewRowState.CurrentRows)
                Try
                    dvcom.Table = comandiDS.Tables(0)
                    dvcom.RowFilter = String.Format("R_INT{0}>0", n)
                    For Each crwcom As Data.DataRowView In dvcom
                        Dim iStato As Integer
                        Dim iOutput As Int32 = CNullI(crwcom("Uscita"))
                        SyncLock usciteDS.Tables.SyncRoot
                            Dim ruscita() As Data.DataRowView = uscite.FindRows(iOutput)
                            iStato = CNullI(ruscita(0)("Stato"))
                        End SyncLock
                        ' A value of 1 means switch on, so ComandaUscita is called only when the
                        ' output is off. A value of 2 means switch off, so it is called only when
                        ' the output is on. Other values do nothing. With stato 0, ComandaUscita
                        ' queues both toggles and timed pulses, so for tipo-0 outputs this state
                        ' check turns the toggle into a fixed on or off.
                        Select Case CNullI(crwcom(String.Format("R_INT{0}", n)))
                            Case 1
                                If iStato = 0 Then Call ComandaUscita(iOutput, CNullI(crwcom("Gruppo")), 0)
                            Case 2
                                If iStato = 1 Then Call ComandaUscita(iOutput, CNullI(crwcom("Gruppo")), 0)
                        End Select
                        ' Commands are issued 300 ms apart, while the jobs they queue run in
                        ' parallel on the pool.
                        System.Threading.Thread.Sleep(300)
                    Next

                    ' Scenario 1 stops audio and scenario 2 does nothing more. Scenario 3 stops
                    ' and restarts audio with a 500 ms gap, then sends button 3 of table 113,
                    ' which also sets last to 3.
                    Select Case n
                        Case 1
                            'MUSICA
                            If Audio_Manager IsNot Nothing Then
                                Audio_Manager.Stop()

                            End If

                        Case 2
                            'TV
                        Case 3
                            'PARTY TIME!!!!!
                            If Audio_Manager IsNot Nothing Then

                                With Audio_Manager
                                    .Stop()
                                    System.Threading.Thread.Sleep(500)
                                    .Play()
                                End With
                            End If
                            Call Telecomando(113, 3)
                    End Select
                Catch ex As Exception
                    ShowInLog("Domotica-GetStatoUscita()", ex, "Sistema", "Domotica")
                End Try
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Reads the cached Stato, not the database. Returns 0 when the output has no row or the lookup
    ''' throws.
    ''' </summary>
    Public Function GetStatoUscita(ByVal out As Int32) As Byte
        Dim funcRet As Byte = 0
        Try
            SyncLock usciteDS.Tables.SyncRoot
                Dim u() As Data.DataRowView = uscite.FindRows(out)
                If u.Length > 0 Then
                    funcRet = u(0)("Stato")
                End If
            End SyncLock
        Catch ex As Exception
            ShowInLog("Domotica-GetStatoUscita()", ex, "Sistema", "Domotica")
        End Try
        Return funcRet
    End Function
    ''' <summary>
    ''' Sets stato from the cached state of the row's Uscita and picks an icon path by cmdTipo.
    ''' Blinds always get the same icon, and unknown types use the light icons.
    ''' </summary>
    Public Function GetIcoUscita(ByVal rw As Data.DataRow, ByRef stato As Integer) As String
        Dim ico As String = String.Empty
        Try
            stato = CNullI(GetStatoUscita(rw("Uscita")))
            Select Case CNullI(rw("cmdTipo"))
                Case 1 'TAPPARELLA
                    ico = "/img/dom/tapparella96.png"
                Case 2  'LUCE
                    ico = If(stato = 0, "/img/dom/luceOFF.png", "/img/dom/luceON.png")
                Case 3  'CONDIZIONATORE
                    ico = If(stato = 0, "/img/dom/CondizOFF.png", "/img/dom/CondizOn.png")
                Case Else
                    ico = If(stato = 0, "/img/dom/luceOFF.png", "/img/dom/luceON.png")
            End Select
        Catch ex As Exception
            ShowInLog("Domotica-GetIcoUscita()", ex, "Sistema", "Domotica")
        End Try
        Return ico
    End Function
    ''' <summary>
    ''' Looks up the command by codComando and skips rows with a negative Uscita. A non-zero alt
    ''' replaces cmdTipo for the icon choice. If several rows match, the last one sets both the icon
    ''' and stato. With no usable row, stato is left as passed in and an empty string is returned,
    ''' while an exception gives the light-off icon.
    ''' </summary>
    Public Function GetIcoUscita(ByVal cmd As Integer, ByRef stato As Integer, Optional ByVal alt As Integer = 0) As String
        Dim ico As String = String.Empty

        Try
            If comandiDS Is Nothing Then CaricaComandi()
            If usciteDS Is Nothing Then CaricaUscite()

            Dim cmds() As Data.DataRowView
            If (comandiDS IsNot Nothing AndAlso comandiDS.Tables.Count > 0 AndAlso comandiDS.Tables(0) IsNot Nothing) AndAlso _
             (usciteDS IsNot Nothing AndAlso usciteDS.Tables.Count > 0 AndAlso usciteDS.Tables(0) IsNot Nothing) Then
                SyncLock comandiDS.Tables.SyncRoot
                    cmds = comandi.FindRows(cmd)
                End SyncLock
                For Each dwCmd As Data.DataRowView In cmds
                    Dim iUscita As Int32 = CNullI(dwCmd("Uscita"))
                    If iUscita < 0 Then Continue For
                    Dim tipo As Integer = CNullI(dwCmd("cmdTipo"))
                    Dim drs() As Data.DataRowView
                    SyncLock usciteDS.Tables.SyncRoot
                        drs = uscite.FindRows(iUscita)
                        If drs.Length > 0 Then
                            stato = CByte(drs(0)("Stato"))
                        End If
                    End SyncLock

                    If alt <> 0 Then tipo = alt

                    Select Case tipo
                        Case 1
                            'tapparella
                            ico = "/img/dom/tapparella96.png"
                        Case 2
                            'luce
                            ico = If(stato = 0, "/img/dom/luceOFF.png", "/img/dom/luceON.png")
                        Case 3
                            'condizionatore
                            ico = If(stato = 0, "/img/dom/CondizOFF.png", "/img/dom/CondizOn.png")
                        Case 11
                            'luce 3
                            ico = If(stato = 0, "/img/dom/luce3OFF.png", "/img/dom/luce3ON.png")
                        Case 12
                            'luce 3_1
                            ico = If(stato = 0, "/img/dom/luce3OFF1.png", "/img/dom/luce3ON1.png")
                        Case 15
                            ico = If(stato = 0, "/img/dom/Condiz3OFF.png", "/img/dom/Condiz3On.png")
                        Case Else
                            ico = If(stato = 0, "/img/dom/luceOFF.png", "/img/dom/luceON.png")

                    End Select
                Next
            End If


        Catch ex As Exception
            ico = "/img/dom/luceOFF.png"
            ShowInLog("Domotica-GetIcoUscita()", ex, "Sistema", "Domotica")

        End Try

        Return ico
    End Function

    ''' <summary>
    ''' Maps a device code (112, 117, 113 or 1000) to a Hashtable from button number to the byte
    ''' entry that Telecomando sends. InitTelecomando fills it, and the code here only reads it
    ''' afterwards.
    ''' </summary>
    Dim telecomandi As New Hashtable
    ''' <summary>
    ''' Builds the four code tables. hTvd is replaced by a new Hashtable before each one; storing
    ''' the same instance under several keys would make every device code share the last set of
    ''' buttons. Button numbers have gaps, and Telecomando sends nothing for a missing number.
    ''' </summary>
    Private Sub InitTelecomando()
        Dim hTvd As New Hashtable


        hTvd(1) = New Byte() {&H70, &H20, &H7, &H7, &H1A, &HE5}
        hTvd(2) = New Byte() {&H70, &H20, &H7, &H7, &H60, &H9F}
        hTvd(3) = New Byte() {&H70, &H20, &H7, &H7, &H61, &H9E}
        hTvd(4) = New Byte() {&H70, &H20, &H7, &H7, &H65, &H9A}
        hTvd(5) = New Byte() {&H70, &H20, &H7, &H7, &H62, &H9D}
        hTvd(6) = New Byte() {&H70, &H20, &H7, &H7, &H68, &H97}
        hTvd(7) = New Byte() {&H70, &H20, &H7, &H7, &H2D, &HD2}
        hTvd(8) = New Byte() {&H70, &H20, &H7, &H7, &H12, &HED}
        hTvd(9) = New Byte() {&H70, &H20, &H7, &H7, &H10, &HEF}
        hTvd(11) = New Byte() {}
        hTvd(12) = New Byte() {&H70, &H20, &H7, &H7, &H45, &HBA}
        hTvd(13) = New Byte() {&H70, &H20, &H7, &H7, &H48, &HB7}
        hTvd(14) = New Byte() {&H70, &H20, &H7, &H7, &H46, &HB9}
        hTvd(15) = New Byte() {&H70, &H20, &H7, &H7, &H47, &HB8}
        hTvd(16) = New Byte() {&H70, &H20, &H7, &H7, &H4A, &HB5}
        hTvd(17) = New Byte() {&H70, &H20, &H7, &H7, &H49, &HB6}
        hTvd(18) = New Byte() {&H70, &H20, &H7, &H7, &H4, &HFB}
        hTvd(19) = New Byte() {&H70, &H20, &H7, &H7, &H5, &HFA}
        hTvd(20) = New Byte() {&H70, &H20, &H7, &H7, &H6, &HF9}
        hTvd(21) = New Byte() {&H70, &H20, &H7, &H7, &H8, &HF7}
        hTvd(22) = New Byte() {&H70, &H20, &H7, &H7, &H9, &HF6}
        hTvd(23) = New Byte() {&H70, &H20, &H7, &H7, &HA, &HF5}
        hTvd(24) = New Byte() {&H70, &H20, &H7, &H7, &HC, &HF3}
        hTvd(25) = New Byte() {&H70, &H20, &H7, &H7, &HD, &HF2}
        hTvd(26) = New Byte() {&H70, &H20, &H7, &H7, &HE, &HF1}
        hTvd(27) = New Byte() {&H70, &H20, &H7, &H7, &H11, &HEE}
        hTvd(28) = New Byte() {&H70, &H20, &H7, &H7, &H2, &HFD}
        hTvd(29) = New Byte() {&H70, &H20, &H7, &H7, &H58, &HA7}
        hTvd(30) = New Byte() {&H70, &H20, &H7, &H7, &H1, &HFE}
        hTvd(31) = New Byte() {&H70, &H20, &H7, &H7, &H2C, &HD3}
        hTvd(32) = New Byte() {&H70, &H20, &H7, &H7, &H13, &H3C}
        hTvd(33) = New Byte() {&H70, &H20, &H7, &H7, &H7, &HF8}
        hTvd(34) = New Byte() {&H70, &H20, &H7, &H7, &HB, &HF4}
        hTvd(35) = New Byte() {&H70, &H20, &H7, &H7, &HF, &HF0}
        hTvd(36) = New Byte() {&H70, &H20, &H7, &H7, &H4B, &HB4}
        telecomandi(112) = hTvd

        hTvd = New Hashtable

        hTvd(1) = New Byte() {&H75, &H24, &H20, &H0, &H67, &H91, &HE}
        hTvd(2) = New Byte() {&H75, &H24, &H20, &H0, &H87, &H71, &HE}
        hTvd(3) = New Byte() {&H75, &H24, &H20, &H0, &H97, &H61, &HE}
        hTvd(4) = New Byte() {&H75, &H24, &H20, &H0, &HB7, &H41, &HE}
        hTvd(5) = New Byte() {&H75, &H24, &H20, &H0, &HA7, &H51, &HE}
        hTvd(6) = New Byte() {&H75, &H24, &H20, &H0, &HC7, &H31, &HE}
        hTvd(7) = New Byte() {&H75, &H24, &H20, &H0, &HB7, &H47, &HD}
        hTvd(8) = New Byte() {&H70, &H20, &H7, &H7, &H12, &HED}
        hTvd(9) = New Byte() {&H70, &H20, &H7, &H7, &H10, &HEF}
        hTvd(10) = New Byte() {&H75, &H24, &H20, &H0, &HD7, &H20, &HF}
        hTvd(11) = New Byte() {&H75, &H24, &H20, &H0, &H17, &HE1, &HE}
        hTvd(12) = New Byte() {&H75, &H24, &H20, &H0, &H27, &HD1, &HE}
        hTvd(13) = New Byte() {&H75, &H24, &H20, &H0, &H57, &HA1, &HE}
        hTvd(14) = New Byte() {&H75, &H24, &H20, &H0, &H37, &HC1, &HE}
        hTvd(15) = New Byte() {&H75, &H24, &H20, &H0, &H47, &HB1, &HE}
        hTvd(16) = New Byte() {&H75, &H24, &H20, &H0, &H27, &HD3, &HC}
        hTvd(18) = New Byte() {&H75, &H24, &H20, &H0, &H27, &HD0, &HF}
        hTvd(19) = New Byte() {&H75, &H24, &H20, &H0, &H37, &HC0, &HF}
        hTvd(20) = New Byte() {&H75, &H24, &H20, &H0, &H47, &HB0, &HF}
        hTvd(21) = New Byte() {&H75, &H24, &H20, &H0, &H57, &HA0, &HF}
        hTvd(22) = New Byte() {&H75, &H24, &H20, &H0, &H67, &H90, &HF}
        hTvd(23) = New Byte() {&H75, &H24, &H20, &H0, &H77, &H80, &HF}
        hTvd(24) = New Byte() {&H75, &H24, &H20, &H0, &H87, &H70, &HF}
        hTvd(25) = New Byte() {&H75, &H24, &H20, &H0, &H97, &H60, &HF}
        hTvd(26) = New Byte() {&H75, &H24, &H20, &H0, &HA7, &H50, &HF}
        hTvd(27) = New Byte() {&H75, &H24, &H20, &H0, &HB7, &H40, &HF}
        hTvd(28) = New Byte() {&H75, &H24, &H20, &H0, &H7, &HF0, &HF}
        hTvd(29) = New Byte() {&H75, &H24, &H20, &H0, &H77, &H81, &HE}
        hTvd(30) = New Byte() {&H70, &H20, &H7, &H7, &H1, &HFE}
        hTvd(33) = New Byte() {&H70, &H20, &H7, &H7, &H7, &HF8}
        hTvd(34) = New Byte() {&H70, &H20, &H7, &H7, &HB, &HF4}
        hTvd(35) = New Byte() {&H70, &H20, &H7, &H7, &HF, &HF0}
        hTvd(36) = New Byte() {&H75, &H24, &H20, &H0, &HA7, &H53, &HC}
        hTvd(37) = New Byte() {&H75, &H24, &H20, &H0, &HD7, &H21, &HE}
        hTvd(38) = New Byte() {&H75, &H24, &H20, &H0, &H7, &HF2, &HD}
        hTvd(39) = New Byte() {&H75, &H24, &H20, &H0, &H67, &H92, &HD}
        hTvd(40) = New Byte() {&H75, &H24, &H20, &H0, &H57, &HA2, &HD}
        telecomandi(117) = hTvd

        hTvd = New Hashtable

        hTvd(1) = New Byte() {&H71, &H20, &H7A, &H85, &H30, &HCF}
        hTvd(2) = New Byte() {&H71, &H20, &H7E, &H81, &H2A, &HD5}
        hTvd(3) = New Byte() {&H71, &H20, &H7A, &H85, &H47, &H38}
        hTvd(4) = New Byte() {&H71, &H20, &H7A, &H85, &H4A, &H35}
        hTvd(5) = New Byte() {&H71, &H20, &H7A, &H85, &H4D, &H32}
        hTvd(6) = New Byte() {&H71, &H20, &H7A, &H85, &H50, &H2F}
        hTvd(7) = New Byte() {&H71, &H20, &H7A, &H85, &H53, &H2C}
        hTvd(8) = New Byte() {&H71, &H20, &H7A, &H85, &H56, &H29}
        hTvd(9) = New Byte() {&H71, &H20, &H7A, &H85, &H59, &H26}
        hTvd(10) = New Byte() {&H71, &H20, &H7A, &H85, &H5C, &H23}
        hTvd(11) = New Byte() {&H71, &H20, &H7A, &H85, &H5F, &H20}
        hTvd(12) = New Byte() {&H71, &H20, &H7A, &H85, &H65, &H1A}
        hTvd(13) = New Byte() {&H71, &H20, &H7A, &H85, &H68, &H17}
        hTvd(14) = New Byte() {&H71, &H20, &H7A, &H85, &H55, &HAA}
        hTvd(15) = New Byte() {&H71, &H20, &H7A, &H85, &H16, &HE9}
        hTvd(16) = New Byte() {&H71, &H20, &H7F, &H1, &H58, &H27}
        hTvd(17) = New Byte() {&H71, &H20, &H7F, &H1, &H55, &H2A}
        hTvd(18) = New Byte() {&H71, &H20, &H7F, &H1, &H5B, &H24}
        hTvd(19) = New Byte() {&H71, &H20, &H7F, &H1, &H5E, &H21}
        hTvd(20) = New Byte() {&H71, &H20, &H7F, &H1, &H61, &H1E}
        hTvd(21) = New Byte() {&H71, &H20, &H7F, &H1, &H64, &H1B}
        hTvd(22) = New Byte() {&H71, &H20, &H7F, &H1, &H67, &H18}
        hTvd(23) = New Byte() {&H71, &H20, &H7A, &H85, &H0, &H7F}
        hTvd(24) = New Byte() {&H71, &H20, &H7A, &H85, &H88, &H77}
        hTvd(25) = New Byte() {&H71, &H20, &H7A, &H85, &H89, &H76}
        hTvd(26) = New Byte() {&H71, &H20, &H7A, &H85, &H94, &H6B}
        hTvd(27) = New Byte() {&H71, &H20, &H7A, &H85, &H2D, &H72}
        hTvd(28) = New Byte() {&H71, &H20, &H7A, &H85, &H56, &HA9}
        hTvd(29) = New Byte() {&H71, &H20, &H7A, &H85, &H3, &H7C}
        hTvd(30) = New Byte() {&H71, &H20, &H7A, &H85, &H6, &H79}
        hTvd(31) = New Byte() {&H71, &H20, &H7A, &H85, &H9, &H76}
        hTvd(32) = New Byte() {&H71, &H20, &H7A, &H85, &H9D, &H62}
        hTvd(33) = New Byte() {&H71, &H20, &H7A, &H85, &H9C, &H63}
        hTvd(34) = New Byte() {&H71, &H20, &H7A, &H85, &H9F, &H60}
        hTvd(35) = New Byte() {&H71, &H20, &H7A, &H85, &H9E, &H61}
        hTvd(36) = New Byte() {&H71, &H20, &H7A, &H85, &HDE, &H21}
        hTvd(37) = New Byte() {&H71, &H20, &H7A, &H85, &HAA, &H55}
        hTvd(38) = New Byte() {&H71, &H20, &H7A, &H85, &H1A, &HE5}
        hTvd(39) = New Byte() {&H71, &H20, &H7A, &H85, &H1B, &HE4}
        hTvd(40) = New Byte() {&H71, &H20, &H7A, &H85, &H1C, &HE3}
        hTvd(41) = New Byte() {&H71, &H20, &H7A, &H85, &H27, &H58}
        hTvd(42) = New Byte() {&H71, &H20, &H7A, &H85, &H84, &H7B}
        hTvd(43) = New Byte() {&H71, &H20, &H7A, &H85, &H6B, &H14}
        telecomandi(113) = hTvd


        hTvd = New Hashtable

        hTvd(1) = New Byte() {&H70, &H20, &H20, &H0, &H25, &HDA}
        hTvd(2) = New Byte() {&H70, &H20, &H20, &H0, &H10, &HEF}
        hTvd(3) = New Byte() {&H70, &H20, &H20, &H0, &H11, &HEE}
        hTvd(4) = New Byte() {&H70, &H20, &H20, &H0, &H12, &HED}
        hTvd(5) = New Byte() {&H70, &H20, &H20, &H0, &H13, &HEC}
        hTvd(6) = New Byte() {&H70, &H20, &H20, &H0, &H14, &HEB}
        hTvd(7) = New Byte() {&H70, &H20, &H20, &H0, &H15, &HEA}
        hTvd(8) = New Byte() {&H70, &H20, &H20, &H0, &HC, &HF3}
        hTvd(9) = New Byte() {&H70, &H20, &H20, &H0, &HD, &HF2}
        hTvd(10) = New Byte() {&H70, &H20, &H20, &H0, &H3F, &HC0}
        hTvd(11) = New Byte() {&H70, &H20, &H20, &H0, &H41, &HBE}
        hTvd(12) = New Byte() {&H70, &H20, &H20, &H0, &H40, &HBF}
        hTvd(13) = New Byte() {&H70, &H20, &H20, &H0, &H42, &HBD}
        hTvd(14) = New Byte() {&H70, &H20, &H20, &H0, &H33, &HCC}
        hTvd(15) = New Byte() {&H70, &H20, &H20, &H0, &H31, &HCE}
        hTvd(17) = New Byte() {&H70, &H20, &H20, &H0, &H43, &HBC}
        hTvd(18) = New Byte() {&H70, &H20, &H20, &H0, &H0, &HFF}
        hTvd(19) = New Byte() {&H70, &H20, &H20, &H0, &H1, &HFE}
        hTvd(20) = New Byte() {&H70, &H20, &H20, &H0, &H2, &HF3}
        hTvd(21) = New Byte() {&H70, &H20, &H20, &H0, &H3, &HFC}
        hTvd(22) = New Byte() {&H70, &H20, &H20, &H0, &H4, &HFB}
        hTvd(23) = New Byte() {&H70, &H20, &H20, &H0, &H5, &HFA}
        hTvd(24) = New Byte() {&H70, &H20, &H20, &H0, &H6, &HF9}
        hTvd(25) = New Byte() {&H70, &H20, &H20, &H0, &H7, &HF8}
        hTvd(26) = New Byte() {&H70, &H20, &H20, &H0, &H8, &HF7}
        hTvd(27) = New Byte() {&H70, &H20, &H20, &H0, &H9, &HF6}
        hTvd(28) = New Byte() {&H70, &H20, &H20, &H0, &H1E, &HE1}
        hTvd(29) = New Byte() {&H70, &H20, &H20, &H0, &H2C, &HD3}
        hTvd(30) = New Byte() {&H70, &H20, &H7, &H7, &H1, &HFE}
        hTvd(31) = New Byte() {&H70, &H20, &H20, &H0, &H45, &HBA}
        hTvd(33) = New Byte() {&H70, &H20, &H20, &H0, &HA, &HF5}
        hTvd(34) = New Byte() {&H70, &H20, &H20, &H0, &HB, &HF4}
        hTvd(35) = New Byte() {&H70, &H20, &H20, &H0, &H20, &HDF}
        hTvd(40) = New Byte() {&H70, &H20, &H20, &H0, &H46, &HB9}
        hTvd(41) = New Byte() {&H70, &H20, &H20, &H0, &H2B, &HD4}
        hTvd(42) = New Byte() {&H70, &H20, &H20, &H0, &H3E, &HC1}
        hTvd(43) = New Byte() {&H70, &H20, &H20, &H0, &H44, &HBB}
        hTvd(44) = New Byte() {&H70, &H20, &H20, &H0, &H36, &HC9}
        hTvd(45) = New Byte() {&H70, &H20, &H20, &H0, &H21, &HDE}
        hTvd(46) = New Byte() {&H70, &H20, &H20, &H0, &HF, &HF0}
        hTvd(47) = New Byte() {&H70, &H20, &H20, &H0, &H26, &HD9}
        hTvd(48) = New Byte() {&H70, &H20, &H20, &H0, &H22, &HDD}
        hTvd(49) = New Byte() {&H70, &H20, &H20, &H0, &H23, &HDC}
        hTvd(50) = New Byte() {&H70, &H20, &H20, &H0, &H24, &HDB}
        hTvd(51) = New Byte() {&H70, &H20, &H20, &H0, &H34, &HCB}
        telecomandi(1000) = hTvd

    End Sub

End Class
