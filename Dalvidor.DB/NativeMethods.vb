Imports System.Runtime.InteropServices

''' <summary>
''' Riassume i metodi richiamanti dai sistemi nativi Windows
''' </summary>
Public NotInheritable Class NativeMethods
    Public Sub New()
    End Sub

#Region "Public Static Methods"

    ''' <summary>
    ''' Manda il sistema operativo in BEEP con la frequenza e durata assegnata
    ''' </summary>
    ''' <param name="dwFreq">Frequenza (normale 800)</param>
    ''' <param name="dwDuration">Durata (normale 200)</param>
    ''' <returns>Ritorna true se eseguito altrimenti false</returns>
    ''' <remarks>Tutti i sistemi postalizzati ne sono forniti</remarks>
    <DllImport("kernel32.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True, EntryPoint:="Beep")> _
    Public Shared Function Beep(ByVal dwFreq As Integer, ByVal dwDuration As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Imposta un colore specificato per un elemento dello schermo.
    ''' </summary>
    ''' <param name="cElements">
    ''' [in] Specifica il numero di elementi del colore da modificare.
    ''' Questo parametro deve essere maggiore o uguale a 0. Se questo parametro è 0,
    ''' le funzioni non hanno effetti e ritornano un valore diverso da zero se hanno successo.
    ''' Un valore di 0 viene restituito se l'operazione fallisce.
    ''' </param>
    ''' <param name="lpaElements">
    ''' [in] Specifica un puntatore a un array di interi passati con elementi della visualizzazione
    ''' che specificano quale colore modificare.
    ''' </param>
    ''' <param name="lpaRgbValues">
    ''' [in] Specifica un puntatore a un array di codici del colore di RGB variabili che
    ''' cambiano il nuovo colore valido per l'elemento corrispondente specificato in lpaElements.
    ''' </param>
    ''' <remarks>
    ''' La funzione del SetSysColors invia anche il messaggio di WM_SYSCOLORCHANGE
    ''' a tutte le finestre di livello superiore solo per la lettura. Le finestre di cui
    ''' processo non è in primo piano devono gestire questo messaggio e ridisegnare
    ''' loro stesse con i nuovi colori. Per impostazione predefinita, quando
    ''' la finestra tratta di WM_SYSCOLORCHANGE, le invii a
    ''' le per questa ragione. SetSysColors invia anche un messaggio di WM_SETTINGCHANGE
    ''' a tutte le finestre di livello superiore per informarle che un'impostazione di sistema
    ''' è stato modificato.
    ''' </remarks>
    <DllImport("user32.dll", SetLastError:=True)> _
    Public Shared Function SetSysColors(ByVal cElements As Integer, _
                                        ByVal lpaElements As Integer(), _
                                        ByVal lpaRgbValues As Integer()) As Boolean
    End Function

    ''' <summary>
    ''' Values are Windows system colour indices for lpaElements. Numbering jumps from 20 to 27, so
    ''' the enum is not a contiguous range.
    ''' </summary>
    Public Enum SystemColor As Integer
        ScrollBar = 0
        BackGround = 1
        ActiveCaption = 2
        InactiveCaption = 3
        Menu = 4
        Window = 5
        WindowFrame = 6
        MenuText = 7
        WindowText = 8
        CaptionText = 9
        ActiveBorder = 10
        InactiveBorder = 11
        AppWorkspace = 12
        Highlight = 13
        HighlightText = 14
        BtnFace = 15
        BtnShadow = 16
        GrayText = 17
        BtnText = 18
        InactiveCaptionText = 19
        BtnHightList = 20
        SecondActiveCaption = 27
        SecondInactiveCaption = 28
    End Enum

    ''' <summary>
    ''' Bit flags combined with Or for AnimateWindow. AW_HIDE hides the window, AW_ACTIVATE
    ''' activates it, and the HOR/VER values pick the direction.
    ''' </summary>
    Public Enum AnimateWindowFlags As Integer
        AW_HOR_POSITIVE = 1
        AW_HOR_NEGATIVE = 2
        AW_VER_POSITIVE = 4
        AW_VER_NEGATIVE = 8
        AW_CENTER = 16
        AW_HIDE = 65536
        AW_ACTIVATE = 131072
        AW_SLIDE = 262144
        AW_BLEND = 524288
    End Enum

    ''' <summary>
    ''' Aggiunge un'animazione o transizione al quando mostrando o nascondendo una finestra.
    ''' </summary>
    ''' <param name="hwnd">
    ''' [in] Handle della finestra da animare.
    ''' </param>
    ''' <param name="dwTime">
    ''' [in] Tempo dell'animazione, in millisecondi.
    ''' </param>
    ''' <param name="dwFlags">
    ''' [in] Tipo di animazione. Questo parametro è la combinazione di uno o più bit.
    ''' </param>
    <DllImport("user32.dll")> _
    Public Shared Function AnimateWindow(ByVal hwnd As IntPtr, _
                                         ByVal dwTime As Integer, _
                                         ByVal dwFlags As Integer) As Boolean
    End Function
#End Region

#Region "Private API Declaration"

    Private Declare Function GetCurrentProcess Lib "kernel32" () As IntPtr

    Private Declare Function CloseHandle Lib "kernel32" (ByVal hObject As IntPtr) As Integer

    Private Declare Function OpenProcessToken Lib "advapi32.dll" (ByVal ProcessHandle As IntPtr, _
                                                                 ByVal DesiredAccess As Integer, _
                                                                 ByRef TokenHandle As IntPtr) As Integer

    Private Declare Function LookupPrivilegeValue Lib _
            "advapi32.dll" Alias "LookupPrivilegeValueA" _
            (ByVal lpSystemName As String, _
            ByVal lpName As String, _
            ByRef lpLuid As LUID) As Integer

    Private Declare Function AdjustTokenPrivileges Lib _
          "advapi32.dll" (ByVal TokenHandle As IntPtr, _
          ByVal DisableAllPrivileges As Integer, _
          ByRef NewState As TOKEN_PRIVILEGES, _
          ByVal BufferLength As Integer, _
          ByRef PreviousState As TOKEN_PRIVILEGES, _
          ByRef ReturnLength As Integer) As Integer

    Private Declare Function ExitWindowsEx Lib "user32" (ByVal uFlags As Integer, ByVal dwReserved As Integer) As Integer

    ' Chiusura forzata
    Private Const EWX_FORCE As Integer = 4
    ' Spegnimento
    Private Const EWX_SHUTDOWN As Integer = &H1
    ' Sola ripartenza
    Private Const EWX_REBOOT As Integer = 2
    ' Disconnessione
    Private Const EWX_LOGOFF As Integer = 0

    ''' <summary>
    ''' Two sequential Integers, LowPart first, matching the 64-bit Windows LUID layout.
    ''' </summary>
    Public Structure LUID
        Dim LowPart As Integer
        Dim HighPart As Integer
    End Structure

    ''' <summary>
    ''' Holds exactly one privilege entry inline, so PrivilegeCount must stay 1.
    ''' </summary>
    Public Structure TOKEN_PRIVILEGES
        Dim PrivilegeCount As Integer
        Dim Privileges As LUID
        Dim Attributes As Integer
    End Structure

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Riavvia il sistema
    ''' </summary>
    Public Shared Sub Restart()
        ' NT-family systems need SeShutdownPrivilege enabled in the process token before
        ' ExitWindowsEx will shut down or restart; other platforms skip the token steps.
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then
            Dim MyTokPriv As New TOKEN_PRIVILEGES
            Dim hdlProcessHandle As IntPtr
            Dim hdlTokenHandle As IntPtr
            Dim tmpLuid As New LUID
            Dim tkp As New TOKEN_PRIVILEGES
            Dim lBufferNeeded As Integer

            hdlProcessHandle = GetCurrentProcess()
            ' &H20 Or &H8 is TOKEN_ADJUST_PRIVILEGES plus TOKEN_QUERY, the access
            ' AdjustTokenPrivileges needs on the handle.
            OpenProcessToken(hdlProcessHandle, &H20 Or &H8, hdlTokenHandle)
            LookupPrivilegeValue("", "SeShutdownPrivilege", tmpLuid)
            ' A single entry with attribute &H2 (SE_PRIVILEGE_ENABLED) turns SeShutdownPrivilege
            ' on for this process only.
            tkp.PrivilegeCount = 1
            tkp.Privileges = tmpLuid
            tkp.Attributes = &H2
            ' The previous state is written into MyTokPriv, whose own Marshal.SizeOf is passed as
            ' the buffer length.
            AdjustTokenPrivileges(hdlTokenHandle, 0, tkp, Marshal.SizeOf(MyTokPriv), _
                MyTokPriv, lBufferNeeded)
            CloseHandle(hdlTokenHandle)
            ' EWX_FORCE ends other applications without waiting for them, so their unsaved work is
            ' lost.
            ExitWindowsEx(EWX_REBOOT Or EWX_FORCE, &HFFFF)
        Else
            ExitWindowsEx(EWX_SHUTDOWN Or EWX_REBOOT Or EWX_FORCE, &HFFFF)
        End If
    End Sub

    ''' <summary>
    ''' Spegne il sistema
    ''' </summary>
    Public Shared Sub ShutDown()
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then
            Dim MyTokPriv As New TOKEN_PRIVILEGES
            Dim hdlProcessHandle As IntPtr
            Dim hdlTokenHandle As IntPtr
            Dim tmpLuid As New LUID
            Dim tkp As New TOKEN_PRIVILEGES
            Dim lBufferNeeded As Integer

            hdlProcessHandle = GetCurrentProcess()
            OpenProcessToken(hdlProcessHandle, &H20 Or &H8, hdlTokenHandle)
            LookupPrivilegeValue("", "SeShutdownPrivilege", tmpLuid)
            tkp.PrivilegeCount = 1
            tkp.Privileges = tmpLuid
            tkp.Attributes = &H2
            AdjustTokenPrivileges(hdlTokenHandle, 0, tkp, Marshal.SizeOf(MyTokPriv), _
                MyTokPriv, lBufferNeeded)
            CloseHandle(hdlTokenHandle)
            ExitWindowsEx(EWX_SHUTDOWN Or EWX_FORCE, &HFFFF)
        Else
            ExitWindowsEx(EWX_SHUTDOWN Or EWX_FORCE, &HFFFF)
        End If
    End Sub
#End Region

End Class
