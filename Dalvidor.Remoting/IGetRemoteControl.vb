''' <summary>
''' Remote contract whose four events match the handlers of RemoteControlEventsWrapper. It also has
''' commands that take an integer or an untyped object, and state properties, several of which
''' return raw bytes. On a proxy from ClientTerminal.Connect, the first call, such as
''' TestConnection, is where an unreachable server shows up.
''' </summary>
Public Interface IGetRemoteControl
    Event OnPanelNotify As PanelNotifyDelegate
    Event OnUpdate As UpdateDelegate
    Event OnDebug As DebugDelegate
    Event OnLogErr As LogErrDelegate
    Sub TestConnection()
    Sub LeggiProgrammazione(ByVal iParam As Integer)
    Sub CancellaMemoria()
    Sub InvioComandoRemoto(ByVal RemoteCommand As Object)
    Sub InvioComandoRemotoEx(ByVal cr As Object)

    Sub ResetConnessione()
    Sub Restart()

    ReadOnly Property ImpiantoTotale() As Object
    ReadOnly Property Programmazione() As Object
    ReadOnly Property FlussoProgrammazione() As Byte()

    ReadOnly Property Percentuale() As String
    ReadOnly Property ZoneAllarme() As Byte()
    Property GestioneAnomalie() As Boolean

    ReadOnly Property IsOnLine() As Boolean
    Property TelecamereProgrammate() As Byte

    ReadOnly Property Telecamere() As Integer
End Interface
