' Holds process-wide shared state and helpers: drawing colours and per-event brushes, system flags
' and folders, SQL Server port access, file and HTML text helpers, and the signed-in user. Every
' ShowInLog overload ends in the string-based one, which writes to LogManager only when
' Imposta.isDebug is set and falls back to the Windows event log if that fails. One shared User is
' filled from UtentiManager rows by AutenticaUtente, AutenticaUtenteP or VerificaUtente. Each of
' these restarts the one-shot tmrUtente, whose expiry may call ResetUser to clear the user or copy
' it from AccDatiHTTP.
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Timers
Imports System.Windows.Forms
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Text
Imports System.Data

''' <summary>
''' Every member is Shared, so the class is used like a module, and its shared constructor runs
''' before any member is first used.
''' </summary>
Public Class Globali

    Public Shared ColFill As Color = Color.FromArgb(&HFF, 57, 123, 213)
    Public Shared SovraBianco1 As Color = Color.FromArgb(255, 255, 255, 255)
    Public Shared SovraBianco2 As Color = Color.FromArgb(0, 255, 255, 255)
    ''' <summary>
    ''' Indexed by event id and filled by the shared constructor; EventBrush holds one brush per
    ''' colour, in the same order.
    ''' </summary>
    Public Shared EventColor() As Color
    Public Shared EventBrush() As SolidBrush
    Public Shared sfondo As Color = Color.FromArgb(224, 224, 178)

    ''' <summary>
    ''' The timer handler reads this: while it is Nothing, an expired session is always reset.
    ''' </summary>
    Public Shared ServerData As DataRow = Nothing
    ''' <summary>
    ''' When set, ResetUser copies its user, and VerificaUtente uses it to limit which codes are
    ''' accepted.
    ''' </summary>
    Public Shared AccDatiHTTP As IAccDatiHTTP = Nothing

    ''' <summary>
    ''' Flags, so roles combine bitwise. Checks below use (ruolo And ruoli) = ruolo, meaning every
    ''' bit the user holds must be allowed. Example: user 3 (Tecnico+Amministratore) against ruoli 6
    ''' gives 3 And 6 = 2, not 3, so the user is rejected.
    ''' </summary>
    <Flags()>
    Public Enum Ruolo
        Nessuno = 0
        Tecnico = 1
        Amministratore = 2
        Utente = 4
    End Enum
    ''' <summary>
    ''' Declared without As, so the field is typed Object and holds a boxed Integer.
    ''' </summary>
    Public Shared msIpCameraRefresh = 66

    'SISTEMA
    Public Shared isHddFault As Boolean = False
    ''' <summary>
    ''' True only while Chkdsk is waiting on the external process.
    ''' </summary>
    Public Shared inChkdsk As Boolean = False
    Public Shared BackupFolder As String = String.Empty
    Public Shared TempFolder As String = String.Empty
    Public Shared AudioFolder As String = String.Empty
    ''' <summary>
    ''' Zero means unset; the shared constructor turns it into 6. VerificaUtente uses it to trim or
    ''' pad typed codes.
    ''' </summary>
    Public Shared SizeCode As Integer = 0
    Public Shared Codice As String

    Shared Sub New()
        ' Field initializers run before this body, so SizeCode is still 0 here unless something
        ' else has set it.
        If SizeCode = 0 Then SizeCode = 6
        ' One colour per event id (0 recording, 1 motion, 2-3 areas, 4 zones, 5 manual logs).
        EventColor = New Color() {ColFill, Color.LimeGreen, Color.Orange, Color.Red, Color.Yellow, Color.DimGray}
        ' The brushes are GDI objects kept for the life of the process.
        EventBrush = Array.ConvertAll(EventColor, Function(c) New SolidBrush(c))
    End Sub

#Region " Funzioni "

    Public Shared Function GetHexColor(ByVal colorObj As Color) As String
        ' Hex gives no leading zero, so each channel below 16 gets one, always yielding six
        ' digits; alpha is ignored. Example: R=5, G=171, B=0 gives "#05AB00".
        Return "#" + IIf(colorObj.R < &H10, "0", "") + Hex(colorObj.R) + IIf(colorObj.G < &H10, "0", "") + Hex(colorObj.G) + IIf(colorObj.B < &H10, "0", "") + Hex(colorObj.B)
    End Function
    Public Shared Function GetHexMacAddress(ByVal mac() As Byte) As String
        ' Any array other than exactly six bytes, or Nothing, falls through and returns Nothing.
        If mac IsNot Nothing AndAlso mac.Length = 6 Then
            Dim tmplate As String = "{0}:{1}:{2}:{3}:{4}:{5}"
            Dim tmpstr(5) As Object
            ' Each byte is padded to two digits the same way as in GetHexColor, so 10 becomes
            ' "0A".
            tmpstr(0) = IIf(mac(0) < &H10, "0", "") + Hex(mac(0))
            tmpstr(1) = IIf(mac(1) < &H10, "0", "") + Hex(mac(1))
            tmpstr(2) = IIf(mac(2) < &H10, "0", "") + Hex(mac(2))
            tmpstr(3) = IIf(mac(3) < &H10, "0", "") + Hex(mac(3))
            tmpstr(4) = IIf(mac(4) < &H10, "0", "") + Hex(mac(4))
            tmpstr(5) = IIf(mac(5) < &H10, "0", "") + Hex(mac(5))

            Return String.Format(tmplate, tmpstr)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Runs chkdsk hidden on drive D with fix and recover options and blocks the calling thread
    ''' until it exits. Start and end are logged; errors are logged in detail only in debug mode.
    ''' </summary>
    Public Shared Sub Chkdsk()
        Try
            Dim p As New System.Diagnostics.Process()
            p.StartInfo.UseShellExecute = False
            p.StartInfo.CreateNoWindow = True
            p.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            p.StartInfo.FileName = "chkdsk.exe"
            p.StartInfo.WorkingDirectory = "C:\WINDOWS\system32"
            p.StartInfo.Arguments = "d: /F /R"
            ShowInLog("Chkdsk!", "Avvio recupero del disco in corso...", "Sistema", "VerificaSpazioDisco", False)
            ' Set before Start so other code sees the flag during the run; it is cleared after the
            ' Try, so it is reset on failure too.
            inChkdsk = True
            If p.Start() Then
                p.WaitForExit()
            End If
            ShowInLog("Chkdsk!", "Recupero del disco terminato...", "Sistema", "VerificaSpazioDisco", False)
        Catch ex As Exception
            If Imposta.isDebug Then
                ShowInLog("Chkdsk! ERRORE durante il recupero del disco!", ex, "Sistema", "VerificaSpazioDisco")
            Else
                ShowInLog("Chkdsk!", "Si è verificato un errore: recupero del disco annullato...", "Sistema", "VerificaSpazioDisco", False)
            End If
        End Try
        inChkdsk = False
    End Sub

    ''' <summary>
    ''' Builds "Namespace.Type.Method" plus message, source and stack, using the namespace as the
    ''' application name. TargetSite is Nothing for an exception that was never thrown; the Catch
    ''' then logs a simpler text under the default application name.
    ''' </summary>
    Public Shared Sub ShowInLog(ByVal ex As Exception, Optional ByVal utente As String = "Sistema")
        Try
            ShowInLog("Errore", String.Format("{0}.{1}.{2}{3}{4}{5}", ex.TargetSite.ReflectedType.Namespace, ex.TargetSite.ReflectedType.Name, ex.TargetSite.Name, vbCrLf & ex.Message, vbCrLf & ex.Source, vbCrLf & ex.StackTrace), utente, ex.TargetSite.ReflectedType.Namespace, True)
        Catch
            ShowInLog("Errore", ex.Source & ex.Message & vbCrLf & vbCrLf & ex.StackTrace, utente, "Recordia", True)
        End Try
    End Sub

    ''' <summary>
    ''' Always marks the entry as debug; the next overload lets the caller choose.
    ''' </summary>
    Public Shared Sub ShowInLog(ByVal titolo As String, ByVal Errore As Exception, Optional ByVal utente As String = "Sistema", Optional ByVal Applicazione As String = "Recordia")
        ShowInLog("Errore", titolo & ": " & Errore.Message & vbCrLf & Errore.Source & vbCrLf & Errore.StackTrace, utente, Applicazione, True)
    End Sub

    Public Shared Sub ShowInLog(ByVal titolo As String, ByVal Errore As Exception, ByVal IsDebug As Boolean, Optional ByVal utente As String = "Sistema", Optional ByVal Applicazione As String = "Recordia")
        ShowInLog("Errore", titolo & ": " & Errore.Message & vbCrLf & Errore.Source & vbCrLf & Errore.StackTrace, utente, Applicazione, IsDebug)
    End Sub

    ''' <summary>
    ''' The single sink for the other overloads. Nothing is written unless Imposta.isDebug is on,
    ''' and an empty description is dropped. Fields go into a Hashtable whose keys
    ''' LogManager.InsertEvento reads.
    ''' </summary>
    Public Shared Sub ShowInLog(ByVal tipo As String, ByVal descrizione As String, Optional ByVal utente As String = "Sistema", Optional ByVal Applicazione As String = "Recordia", Optional ByVal IsDebug As Boolean = False)
        Try
            If Imposta.isDebug Then
                If String.IsNullOrEmpty(descrizione) Then Exit Sub
                ' ruolo is an Integer used as a Boolean, so any nonzero role counts. A signed-in
                ' user's ShortName replaces the caller's utente.
                If Not String.IsNullOrEmpty(Globali.Utente.Codice) AndAlso Globali.Utente.ruolo AndAlso Not String.IsNullOrEmpty(Globali.Utente.ShortName) Then
                    utente = Globali.Utente.ShortName
                End If
                Dim conf As Hashtable = New Hashtable
                conf.Add("DataOra", Now)
                conf.Add("Descrizione", descrizione)
                conf.Add("Utente", utente)
                conf.Add("Tipo", tipo) 'Server Data Client
                conf.Add("Applicazione", Applicazione)
                conf.Add("isDebug", IsDebug)
                LogManager.InsertEvento(conf)
            End If
        Catch ex As Exception
            ' If the database insert throws, the entry goes to the Windows event log under
            ' Applicazione, and the source is created in the Application log when missing. Errors
            ' here are swallowed, so ShowInLog never throws.
            Try
                If Not EventLog.SourceExists(Applicazione) Then
                    EventLog.CreateEventSource(Applicazione, "Application")
                End If
                EventLog.WriteEntry(Applicazione, Applicazione & ": " & utente & "@" & tipo & ": " & descrizione, EventLogEntryType.Error)
            Catch ex1 As Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Takes the "Data Source" part of AccessoDati.cs and reads the text between the first dot and
    ''' any comma, minus backslashes, as the instance name. Example: "Data Source=.\INST,1433" gives
    ''' "INST". The registry then maps it to its internal name, and TcpDynamicPorts is read from its
    ''' IPAll key.
    ''' </summary>
    Public Shared Function GetSQLServerPort() As Integer
        Dim ReturnPort As Integer = 8081
        Try
            Dim ConStringS() As String = AccessoDati.cs.Split(";")
            For Each g In ConStringS
                If g.ToLower.StartsWith("data source") Then
                    Dim InstanceName As String = g.Split(".")(1).Split(",")(0).Trim("\")
                    'Find instance name
                    Dim RegistryInstanceNames() As String = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Microsoft SQL Server\Instance Names\SQL").GetValueNames
                    For Each n In RegistryInstanceNames
                        If n.ToLower = InstanceName.ToLower Then
                            InstanceName = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Microsoft SQL Server\Instance Names\SQL").GetValue(n)
                        End If
                    Next
                    ' Val returns 0 for an empty or non-numeric value, so that case returns 0
                    ' rather than the 8081 default. Any exception keeps 8081.
                    ReturnPort = Val(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Microsoft SQL Server\" & InstanceName & "\MSSQLServer\SuperSocketNetLib\TCP\IPAll").GetValue("TcpDynamicPorts"))
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
        Return ReturnPort
    End Function

    ''' <summary>
    ''' Out-of-range ports become 8081. The registry key is found the same way as in
    ''' GetSQLServerPort, opened writable, and the port stored as a string; then the firewall port
    ''' is opened. All errors are swallowed, so the caller cannot tell whether it worked.
    ''' </summary>
    Public Shared Sub SetSQLServerPort(ByVal Porta As Integer)
        If Porta <= 0 OrElse Porta > 65535 Then Porta = 8081
        Try
            Dim ConStringS() As String = AccessoDati.cs.Split(";")
            For Each g In ConStringS
                If g.ToLower.StartsWith("data source") Then
                    Dim InstanceName As String = g.Split(".")(1).Split(",")(0).Trim("\")
                    'Find instance name
                    Dim RegistryInstanceNames() As String = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Microsoft SQL Server\Instance Names\SQL").GetValueNames
                    For Each n In RegistryInstanceNames
                        If n.ToLower = InstanceName.ToLower Then
                            InstanceName = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Microsoft SQL Server\Instance Names\SQL").GetValue(n)
                        End If
                    Next
                    Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Microsoft SQL Server\" & InstanceName & "\MSSQLServer\SuperSocketNetLib\TCP\IPAll", True).SetValue("TcpDynamicPorts", Porta.ToString)
                    'Apro la porta sul firewall
                    WindowsFirewall.OpenPort(Porta, "RecordiaSQL", WindowsFirewall.IPProtocol.Tcp, WindowsFirewall.Scope.All)
                    Exit For
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Reads the whole file as ISO-8859-1. A missing or locked file throws to the caller, as in the
    ''' two readers below.
    ''' </summary>
    Public Shared Function CaricaFile(ByVal fpath As String) As String
        Dim temp As String = String.Empty
        Using SR As New StreamReader(fpath, System.Text.Encoding.GetEncoding("iso-8859-1"))
            temp = SR.ReadToEnd
            SR.Close()
        End Using : Return temp
    End Function

    ''' <summary>
    ''' Same as CaricaFile but decodes as UTF-8.
    ''' </summary>
    Public Shared Function CaricaFileUTF8(ByVal fpath As String) As String
        Dim temp As String = String.Empty
        Using SR As New StreamReader(fpath, System.Text.Encoding.UTF8)
            temp = SR.ReadToEnd
            SR.Close()
        End Using : Return temp
    End Function

    ''' <summary>
    ''' Same as CaricaFile but decodes as Windows-1252.
    ''' </summary>
    Public Shared Function CaricaFileWIN12(ByVal fpath As String) As String
        Dim temp As String = String.Empty
        Using SR As New StreamReader(fpath, System.Text.Encoding.GetEncoding("windows-1252"))
            temp = SR.ReadToEnd
            SR.Close()
        End Using : Return temp
    End Function

    Public Shared Function getBodyText(ByVal inputString As String) As String
        ' (?:.|\n) lets the match span lines, and the greedy group runs from the first body tag to
        ' the last closing one. With no match, the input is returned unchanged.
        Dim matchString As String = "<body[^>]*>((?:.|\n)*)<\/body>" 'Pattern for extracting elements.
        Dim MyRegex As New System.Text.RegularExpressions.Regex(matchString, System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Compiled)
        Dim resultString As System.Text.RegularExpressions.Match = MyRegex.Match(inputString)
        If resultString.Success Then
            Return resultString.Groups(1).Value
        End If
        Return inputString
    End Function

    Public Shared Function getElementText(ByVal TagElement As String, ByVal inputString As String) As String
        ' The tag is put into the pattern unescaped and must be followed by a space, so a bare
        ' "<div>" with no attributes does not match. The capture runs greedily to the last closing
        ' tag.
        Dim matchString As String = String.Format("<{0} [^>]*>((?:.|\n)*)<\/{0}>", TagElement) 'Pattern for extracting elements.
        Dim MyRegex As New System.Text.RegularExpressions.Regex(matchString, System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Compiled)
        Dim resultString As System.Text.RegularExpressions.Match = MyRegex.Match(inputString)
        If resultString.Success Then
            Return resultString.Groups(1).Value
        End If
        Return inputString
    End Function
    ''' <summary>
    ''' the formatting options are the same as those used in DateTime.ToString()
    ''' </summary>
    ''' <param name="timeSpan">encapsulation of time interval</param>
    ''' <param name="format">format of the output string</param>
    Public Shared Function TimeSpan2String(ByVal timeSpan As TimeSpan, ByVal format As String) As String
        ' The ticks become a DateTime counted from year 1, so whole days roll into the date part.
        ' Example: 26 hours formatted "HH:mm" gives "02:00". Negative spans throw from the
        ' DateTime constructor.
        Dim dt As DateTime = New DateTime(timeSpan.Ticks)
        Return dt.ToString(format)
    End Function
#End Region

#Region " Utente "
    ''' <summary>
    ''' ruolo holds Ruolo flags as an Integer. TelecamereID holds Integer ids parsed from a
    ''' ";"-separated column.
    ''' </summary>
    Public Class User
        Public ruolo As Integer = Globali.Ruolo.Nessuno
        Public ShortName As String = String.Empty
        Public LongName As String = String.Empty
        Public Codice As String = String.Empty
        Public Telecamere As Long = 0
        Public TelecamereID As New ArrayList
        Public temp As Object = Nothing
        Public id As Integer
    End Class

    ''' <summary>
    ''' The sign-in methods change this one instance in place; only VerificaUtente replaces it, and
    ''' only when it is Nothing.
    ''' </summary>
    Public Shared Utente As New User
    ''' <summary>
    ''' 600000 ms is ten minutes. The sign-in methods set AutoReset False, and Stop then Start
    ''' restarts the countdown. System.Timers raises Elapsed on a thread-pool thread, so ResetUser
    ''' can run alongside UI code.
    ''' </summary>
    Public Shared WithEvents tmrUtente As New System.Timers.Timer(600000)
    Private Shared Sub tmrUtente_Elapsed(sender As Object, e As ElapsedEventArgs) Handles tmrUtente.Elapsed
        ' Other users remain signed in after expiry while ServerData is set; only a role of
        ' exactly Tecnico is reset.
        If ServerData Is Nothing OrElse Utente.ruolo = Ruolo.Tecnico Then ResetUser()
    End Sub
    ''' <summary>
    ''' With a remote user whose role is nonzero, its fields are copied; TelecamereID goes into a
    ''' new list, so the two users never share it. Otherwise code, role, cameras and id are cleared
    ''' but the names are kept; IsAutenticato is still false because Codice is empty.
    ''' </summary>
    Public Shared Sub ResetUser()
        Try
            tmrUtente.Stop()
            If AccDatiHTTP IsNot Nothing AndAlso AccDatiHTTP.Utente IsNot Nothing AndAlso AccDatiHTTP.Utente.ruolo Then
                Utente.Codice = AccDatiHTTP.Utente.Codice
                Utente.ruolo = AccDatiHTTP.Utente.ruolo
                Utente.Telecamere = AccDatiHTTP.Utente.Telecamere
                Utente.TelecamereID = New ArrayList(AccDatiHTTP.Utente.TelecamereID.ToArray)
                Utente.ShortName = AccDatiHTTP.Utente.ShortName
                Utente.LongName = AccDatiHTTP.Utente.LongName
                Utente.id = AccDatiHTTP.Utente.id
            Else
                Utente.Codice = String.Empty
                Utente.ruolo = Globali.Ruolo.Nessuno
                Utente.Telecamere = 0
                Utente.TelecamereID = New ArrayList
                Utente.id = 0
            End If
        Catch ex As Exception
        End Try
    End Sub
    Public Shared Function IsAutenticato() As Boolean
        Try
            ' Needs a code, a nonzero role and a short name all at once.
            Return Not (String.IsNullOrEmpty(Utente.Codice) OrElse Utente.ruolo = Ruolo.Nessuno OrElse String.IsNullOrEmpty(Utente.ShortName))
        Catch ex As Exception
        End Try
        Return False
    End Function
    Public Shared Function IsAuthTech() As Boolean
        Try
            ' (ruolo And Tecnico) <> ruolo rejects any extra bit, so with a nonzero role only
            ' exactly 1 passes. Example: ruolo 3 gives 3 And 1 = 1, not 3, so the result is False.
            Return Not (String.IsNullOrEmpty(Utente.Codice) OrElse (Utente.ruolo And Ruolo.Tecnico) <> Utente.ruolo OrElse Utente.ruolo = Ruolo.Nessuno OrElse String.IsNullOrEmpty(Utente.ShortName))
        Catch ex As Exception
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Returns the remote user's role unless it is exactly Tecnico; a combined role such as 3 is
    ''' still returned.
    ''' </summary>
    Public Shared Function GenericoSuClient() As Ruolo
        Try
            If AccDatiHTTP IsNot Nothing AndAlso AccDatiHTTP.Utente IsNot Nothing AndAlso AccDatiHTTP.Utente.ruolo <> Ruolo.Tecnico Then
                Return AccDatiHTTP.Utente.ruolo
            End If
            Return Ruolo.Nessuno
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Signs in by name. The lookup is skipped when the current ShortName already equals the
    ''' lower-cased name. The comparison uses newUsr.ToLower, so only a lower-case stored ShortName
    ''' can match. ShortName is also copied into Codice.
    ''' </summary>
    Public Shared Function AutenticaUtente(ByVal newUsr As String) As Boolean
        AutenticaUtente = False
        Try
            If String.IsNullOrEmpty(Utente.ShortName) OrElse Not Utente.ShortName = newUsr.ToLower Then
                AutenticaUtente = False
                Using ds As DataSet = UtentiManager.GetUtenteFromName(newUsr)
                    If ds IsNot Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
                        With ds.Tables(0).Rows(0)
                            Utente.ShortName = TypeCheck.CNullS(.Item("ShortName"))
                            Utente.Codice = TypeCheck.CNullS(.Item("ShortName"))
                            Utente.LongName = TypeCheck.CNullS(.Item("LongName"))
                            Utente.ruolo = TypeCheck.CNullI(.Item("n"))
                            Utente.id = TypeCheck.CNullI(.Item("ID_Code"))
                            Utente.Telecamere = TypeCheck.CNullL(.Item("Telecamere"))
                            Utente.TelecamereID.Clear()
                            Try
                                ' A non-numeric id makes CInt throw, which ends the loop and keeps
                                ' only the ids added before it.
                                Dim list() As String = TypeCheck.CNullS(.Item("TelecamereID")).Split(";")
                                For Each str As String In list
                                    If Not String.IsNullOrEmpty(str) Then Utente.TelecamereID.Add(CInt(str))
                                Next
                            Catch ex As Exception
                            End Try
                        End With
                    End If
                End Using
            End If
        Catch ex As Exception
        End Try
        ' If the lookup finds nothing, the previous user stays in place and this returns False
        ' unless that user's name matches.
        AutenticaUtente = (Not String.IsNullOrEmpty(Utente.ShortName)) AndAlso (Utente.ShortName = newUsr.ToLower)

        ' The countdown restarts whenever any code is present, even when this call did not
        ' authenticate.
        If Not String.IsNullOrEmpty(Utente.Codice) Then
            tmrUtente.AutoReset = False
            tmrUtente.Stop()
            tmrUtente.Start()
        End If
    End Function
    ''' <summary>
    ''' Signs in by code, skipping the lookup when the same code is already held. The typed code
    ''' itself becomes Codice.
    ''' </summary>
    Public Shared Function AutenticaUtenteP(ByVal psw As String) As Boolean
        AutenticaUtenteP = False
        Try
            If String.IsNullOrEmpty(Utente.Codice) OrElse Not Utente.Codice = psw Then
                AutenticaUtenteP = False
                Using ds As DataSet = UtentiManager.GetUtente(psw)
                    If ds IsNot Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0 Then
                        With ds.Tables(0).Rows(0)
                            Utente.ShortName = TypeCheck.CNullS(.Item("ShortName"))
                            Utente.Codice = psw
                            Utente.LongName = TypeCheck.CNullS(.Item("LongName"))
                            Utente.ruolo = TypeCheck.CNullI(.Item("n"))
                            Utente.id = TypeCheck.CNullI(.Item("ID_Code"))
                            Utente.Telecamere = TypeCheck.CNullL(.Item("Telecamere"))
                            Utente.TelecamereID.Clear()
                            Try
                                Dim list() As String = TypeCheck.CNullS(.Item("TelecamereID")).Split(";")
                                For Each str As String In list
                                    If Not String.IsNullOrEmpty(str) Then Utente.TelecamereID.Add(CInt(str))
                                Next
                            Catch ex As Exception
                            End Try
                        End With
                    End If
                End Using
            End If
        Catch ex As Exception
        End Try
        AutenticaUtenteP = (Not String.IsNullOrEmpty(Utente.ShortName)) AndAlso (Utente.Codice = psw)

        If Not String.IsNullOrEmpty(Utente.Codice) Then
            tmrUtente.AutoReset = False
            tmrUtente.Stop()
            tmrUtente.Start()
        End If
    End Function

    Public Shared Sub ContinuaUtente()
        Try
            ' With AutoReset False the timer disables itself after firing, so an expired session
            ' is not extended here.
            If Not String.IsNullOrEmpty(Utente.Codice) AndAlso tmrUtente.Enabled Then
                tmrUtente.AutoReset = False
                tmrUtente.Stop()
                tmrUtente.Start()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Prompts on the Tastiera dialog until an accepted code is entered or the dialog is cancelled.
    ''' It is skipped when the current user already fits ruoli, unless forza is set, which always
    ''' prompts and first shows the current user.
    ''' </summary>
    Public Shared Function VerificaUtente(ByVal ruoli As Ruolo, Optional ByVal forza As Boolean = False) As Boolean
        VerificaUtente = False
        If Utente Is Nothing Then Utente = New User
        If String.IsNullOrEmpty(Utente.Codice) OrElse Utente.ruolo = Ruolo.Nessuno OrElse Not ((Utente.ruolo And ruoli) = Utente.ruolo) OrElse forza Then
            Dim cntr As Boolean = True, codice As String
            Dim t As New Tastiera
            If forza Then t.MostraAttuale()
            Do
                cntr = True
                If t.ShowDialog = Windows.Forms.DialogResult.OK AndAlso Not String.IsNullOrEmpty(t.Codice) AndAlso Not t.Codice.Trim = String.Empty Then
                    codice = t.Codice.Trim
                    ' Longer codes keep their rightmost SizeCode characters, and four-digit codes
                    ' are padded when SizeCode is 6. Example: "12345678" gives "345678", and
                    ' "1234" gives "001234".
                    If Len(codice) > SizeCode Then
                        codice = Microsoft.VisualBasic.Right(codice, SizeCode)
                    ElseIf (Len(codice) = 4 And SizeCode = 6) Then
                        codice = "00" & codice
                    End If
                    Try
                        Using ds As DataSet = UtentiManager.GetUtente(codice)
                            If (ds IsNot Nothing) AndAlso (ds.Tables.Count > 0) AndAlso (ds.Tables(0).Rows.Count > 0) Then
                                With ds.Tables(0).Rows(0)
                                    ' While a remote user exists, a code of another user is
                                    ' refused unless that row's role is Tecnico. Continue Do goes
                                    ' to the Loop Until test with cntr False, so the dialog
                                    ' reopens without the error title.
                                    If AccDatiHTTP IsNot Nothing AndAlso AccDatiHTTP.Utente IsNot Nothing AndAlso AccDatiHTTP.Utente.ruolo AndAlso
                                        TypeCheck.CNullI(.Item("n")) <> Ruolo.Tecnico AndAlso
                                        TypeCheck.CNullI(.Item("ID_Code")) <> AccDatiHTTP.Utente.id Then
                                        cntr = False
                                        Continue Do
                                    End If
                                    Utente.ShortName = TypeCheck.CNullS(.Item("ShortName"))
                                    ' Stores the normalised typed code, as AutenticaUtenteP does,
                                    ' while AutenticaUtente above stores ShortName instead.
                                    Utente.Codice = codice
                                    Utente.LongName = TypeCheck.CNullS(.Item("LongName"))
                                    Utente.ruolo = TypeCheck.CNullI(.Item("n"))
                                    Utente.id = TypeCheck.CNullI(.Item("ID_Code"))
                                    Utente.Telecamere = TypeCheck.CNullL(.Item("Telecamere"))
                                    Utente.TelecamereID.Clear()
                                    Try
                                        Dim list() As String = TypeCheck.CNullS(.Item("TelecamereID")).Split(";")
                                        For Each str As String In list
                                            If Not String.IsNullOrEmpty(str) Then Utente.TelecamereID.Add(CInt(str))
                                        Next
                                    Catch ex As Exception
                                    End Try
                                    ' The shared user has already been overwritten here. A role
                                    ' outside ruolo keeps cntr False and reopens the dialog.
                                    cntr = Not (String.IsNullOrEmpty(Utente.Codice) OrElse Utente.ruolo = Ruolo.Nessuno OrElse Not ((Utente.ruolo And ruoli) = Utente.ruolo))
                                End With
                            Else
                                cntr = False
                            End If
                            If Not cntr Then t.ChangeTitle("Codice ERRATO!")
                        End Using
                    Catch ex As Exception
                        ' Clearing the code makes the final check fail. When the throw happens
                        ' before cntr is cleared, the loop ends and the method returns False.
                        Utente.Codice = String.Empty
                        ShowInLog("Dalvidor.DB.Globali.IsVerificato", ex)
                    End Try
                End If
            Loop Until cntr
            t.Dispose()
        End If
        ' Computed from shared state, not from the dialog result, so a cancelled dialog still
        ' returns True if the previous user already fits ruoli.
        VerificaUtente = Not (String.IsNullOrEmpty(Utente.Codice) OrElse Utente.ruolo = Ruolo.Nessuno OrElse Not ((Utente.ruolo And ruoli) = Utente.ruolo))
        If Not String.IsNullOrEmpty(Utente.Codice) Then
            tmrUtente.AutoReset = False
            tmrUtente.Stop()
            tmrUtente.Start()
        End If
    End Function
#End Region

End Class
