' Stand-in for ClsIRWdt, the driver of the serial IR / watchdog / I-O board that LanterexIRControl
' (Dalvidor.Domotica) drives; the board and its serial protocol are not in the repo and not rebuilt. Only the
' members LanterexIRControl uses: the port, the watchdog, the outputs (their state is kept), IR send
' (each code sent is kept), the camera enable flags, and the board's events, which a caller raises
' with Ingresso (inputs) and Comando (commands).
Namespace Global.EvnoVia
    Public Class ClsIRWdt
        Implements IDisposable

        Public Enum IRTX_TYPE As Byte
            MonitorTV = &H70
            HomeTheater = &H71
            DVD = &H75
        End Enum
        Public Enum IR_TYPE As Byte
            MonitorTV = &H70
            HomeTheater = &H71
            DVD = &H75
        End Enum
        Public Enum IR_TASTO_SELECT As Byte
            Nessuno = 0
        End Enum

        ''' <summary>One IR code as SendCodeIRTX received it.</summary>
        Public Class CodiceIR
            Public Tipo As IRTX_TYPE
            Public Dati As Byte()
            Public Bit As Byte
            Public Ripetizioni As Byte
        End Class

        ''' <summary>Inputs of the board: one group (number 1) of 8. They rest at 1; a pressed input reads 0, the
        ''' value Domotica acts on (it starts timed outputs and toggles lights only on 0).</summary>
        Public Const NumeroIngressi As Integer = 8

        Public Event CommandReceived(ByVal tipo As ClsEvnoVia.TipoCmdRecordia, ByVal cmd As Byte)
        Public Event OnError(ByVal ex As Exception, ByVal owner As String)
        Public Event OnINPUTCommand(ByVal InputN As Byte, ByVal InputLen As Byte, ByVal DataInput() As Byte)
        Public Event OnIRCommand(ByVal DataIR() As Byte, ByVal ir_type As IR_TYPE)
        Public Event OnIRSelectReceived(ByVal cmd As IR_TASTO_SELECT)

        Public Property PortWDT As String = String.Empty
        Public Property TimeoutWDT As Integer
        Public Property EnableCams As Boolean()
        Public ReadOnly Property PortaAperta As Boolean
        ''' <summary>Time of the last watchdog kick (EnableWDT).</summary>
        Public ReadOnly Property UltimoWDT As Date
        Public ReadOnly CodiciIRInviati As New List(Of CodiceIR)

        Private ReadOnly uscite(255) As Boolean
        Private ReadOnly ingressi() As Byte = Enumerable.Repeat(CByte(1), NumeroIngressi).ToArray()

        ''' <summary>Opens the port; the board then reports the state of its inputs.</summary>
        Public Sub OpenPortWDT()
            _PortaAperta = True
            RiportaIngressi()
        End Sub

        Public Sub EnableWDT()
            Aperta()
            _UltimoWDT = Now
        End Sub

        Public Sub ON_OutputWDT(ByVal outN As Byte)
            Aperta()
            uscite(outN) = True
        End Sub

        Public Sub OFF_OutputWDT(ByVal outN As Byte)
            Aperta()
            uscite(outN) = False
        End Sub

        Public ReadOnly Property Uscita(ByVal outN As Byte) As Boolean
            Get
                Return uscite(outN)
            End Get
        End Property

        Public Sub SendCodeIRTX(ByVal irtxType As IRTX_TYPE, ByVal irtxData() As Byte, ByVal cLen As Byte, ByVal blen As Byte, ByVal ingr As Byte)
            Aperta()
            SyncLock CodiciIRInviati
                CodiciIRInviati.Add(New CodiceIR With {.Tipo = irtxType, .Dati = irtxData.Take(cLen).ToArray(), .Bit = blen, .Ripetizioni = ingr})
            End SyncLock
        End Sub

        ''' <summary>Input n (0-based) of the board takes the value stato: the board reports its inputs.</summary>
        Public Sub Ingresso(ByVal n As Integer, ByVal stato As Byte)
            ingressi(n) = stato
            RiportaIngressi()
        End Sub

        ''' <summary>A command reaches the board (as from its keypad or remote).</summary>
        Public Sub Comando(ByVal tipo As ClsEvnoVia.TipoCmdRecordia, ByVal cmd As Byte)
            RaiseEvent CommandReceived(tipo, cmd)
        End Sub

        Private Sub RiportaIngressi()
            If PortaAperta Then RaiseEvent OnINPUTCommand(1, NumeroIngressi, CType(ingressi.Clone(), Byte()))
        End Sub

        Private Sub Aperta()
            If Not PortaAperta Then Throw New InvalidOperationException("Porta " & PortWDT & " chiusa")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            _PortaAperta = False
        End Sub
    End Class
End Namespace
