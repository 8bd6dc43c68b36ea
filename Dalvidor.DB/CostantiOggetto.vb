Imports System.Net.Sockets


''' <summary>
''' Every value here is Const, so the compiler copies it into each caller; changing one needs the
''' referencing assemblies rebuilt too.
''' </summary>
Public Class CostantiOggetto
    'Costanti Messaggio
    Public Const cNumInseritori As Integer = 8
    Public Const CNumChiavi As Integer = 24

    ''' <summary>
    ''' -1 marks no response, a value that cannot collide with the non-negative counts and codes
    ''' around it.
    ''' </summary>
    Public Const NessunaRisposta As Integer = -1

    ''' <summary>
    ''' 22 to 28 are consecutive while 98 and 99 sit apart; a new ID must avoid all of them.
    ''' </summary>
    Public Const IDSirena As Integer = 22
    Public Const IDTelecamera As Integer = 23
    'Ricordati gli ID del Database, lo 0 è automatico
    Public Const IDSensore As Integer = 24
    Public Const IDPuntoLuce As Integer = 25
    Public Const IDFinestra As Integer = 26
    Public Const IDPorta As Integer = 27
    Public Const IDTapparella As Integer = 28
    Public Const IDSensoreF As Integer = 98
    Public Const IDSensoreG As Integer = 99

    Public Const AttesaSecondiOFFLine As Integer = 40
    Public Const AttesaSecondiResponseOut As Integer = 10
    Public Const AttesaSecondiResponseProg As Integer = 120
    Public Const AttesaSecondiShowAreaSens As Integer = 4
    ''' <summary>
    ''' Column indexes 1 to 8 are consecutive, so inserting a column in the middle means renumbering
    ''' each one after it.
    ''' </summary>
    Public Const Utente_Col As Integer = 1
    Public Const Codice_Col As Integer = 2
    Public Const Autor_Col As Integer = 3
    Public Const InsRapido_Col As Integer = 4
    Public Const AbilitaEsclusione_Col As Integer = 5
    Public Const DoppioDisinserimento_Col As Integer = 6
    Public Const Temporaneo_col As Integer = 7
    Public Const Telecamere_col As Integer = 8
    Public Const hRiga As Integer = 315

    'Utilizzata nella connessione e disconnessione
    Public Const RichiestaDiLettura As Integer = 82
    Public Const RichiestaDiSyncro As Integer = 87
    Public Const VisualSuccesso As Integer = 1
    '
    Public Const NErrNetMax As Long = 20

    'Connessione Timer
    Public Const SecondiTimeOut As Integer = 6
    'Posizione Informazioni nella Status Bar
    Public Const TopLabelStatusBar As Integer = 570
    Public Const TopLabelStatusBarCaption As Integer = 564
    Public Const LeftTimeStatusBar As Integer = 575
    Public Const WidthTimeStatusBar As Integer = 215
    Public Const TopGSMStatusBar As Integer = 565
    Public Const LeftGSMStatusBar As Integer = 353
    Public Const TopLevelStatusBar As Integer = 571
    Public Const LeftLevelStatusBar As Integer = 496
    Public Const LeftGestoreStatusBar As Integer = 407
    Public Const LeftStatoImpiantoStatusBar As Integer = 88
    Public Const MaxLift As Integer = 4
    Public Const MaxFreeSpace As Decimal = 50000 '50 MygaByte di scorta

    Public Const ColGrigio As Long = 9868950
    Public Const ColSfondo As Long = 11230727
    Public Const cNumZone As Integer = 64
    Public Const cNumAree As Integer = 8
    Public Const cNumSirene As Integer = 5
    Public Const cNumOut As Integer = 22
    Public Const cNumProgParziali As Integer = 9
    Public Const cNumUserCode As Integer = 32
    Public Const cNumOutCommand As Integer = 10
    Public Const cNumTel As Integer = 9
    Public Const DbPassword As String = "<DB_PASSWORD>"
End Class
