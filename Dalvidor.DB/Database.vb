' Provides shared helpers that turn loosely typed values, such as database fields, into typed
' values with fixed fallbacks, plus an hourly job that trims four log tables and a thin COM
' binding to the Windows Firewall. TypeCheck has no state; each function inspects the runtime type
' of its argument and either converts it or returns a fixed default. VerDimSQLTable owns a timer
' that must be started with Avvia after construction; each tick runs four batched delete scripts
' through AccessoDati. WindowsFirewall declares the firewall's IDispatch interfaces and uses them
' in OpenPort to create or update a globally open port.
Imports Dalvidor
Imports System.Data.SqlClient
Imports System.Data.SqlDbType
Imports System.Data.SQLite
Imports System.Collections.Generic
Imports System.Linq
Imports System.Threading.Timer
Imports System.Runtime.InteropServices

#Region " SQLite "
Public Class TypeCheck

    ''' <summary>
    ''' Resolves tipo with Type.GetType, so it must be a full type name such as "System.Decimal";
    ''' Select Case True takes the first matching case. For the three floating kinds a string "3,5"
    ''' becomes "3.5" and Val returns the Double 3.5. A name that does not resolve matches no case,
    ''' and Convert.ChangeType then throws.
    ''' </summary>
    Public Shared Function Converti4DB(ByVal valore As Object, ByVal tipo As String) As Object
        Select Case True
            Case Type.GetType(tipo) Is GetType(String)
                Return CNullS(valore)
            Case Type.GetType(tipo) Is GetType(DateTime)
                Return ToDate(valore)
            Case Type.GetType(tipo) Is GetType(Date)
                Return ToDate(valore)
            Case Type.GetType(tipo) Is GetType(Integer), Type.GetType(tipo) Is GetType(System.Int32)
                Return CInt(valore)
            Case Type.GetType(tipo) Is GetType(Short), Type.GetType(tipo) Is GetType(Int16)
                Return CShort(valore)
            Case Type.GetType(tipo) Is GetType(Long)
                Return CLng(valore)
            Case Type.GetType(tipo) Is GetType(Decimal), Type.GetType(tipo) Is GetType(Double), Type.GetType(tipo) Is GetType(Single)
                ' IsNullOrEmptyString is True for any non-string, so only real non-blank strings
                ' have their commas swapped; other values go to Val as they are.
                If Not IsNullOrEmptyString(valore) Then
                    valore = valore.ToString.Replace(",", ".")
                End If

                Return Val(valore)
            Case Else
                Return Convert.ChangeType(valore, Type.GetType(tipo))
        End Select
    End Function

    ''' <summary>
    ''' Returns Object so a non-date can come back as DBNull.Value and be written straight into a
    ''' database parameter.
    ''' </summary>
    Public Shared Function ToDate(ByVal value As Object) As Object

        If IsDate(value) Then
            Return CDate(value)
        Else
            Return DBNull.Value
        End If
    End Function
    ''' <summary>
    ''' Unlike ToDate, a value that is not a date falls back to 1 January 1990 rather than a null.
    ''' </summary>
    Public Shared Function CStrDate(value As String) As Date

        If IsDate(value) Then
            Return CDate(value)
        Else
            Dim dnull As New Date(1990, 1, 1)
            Return dnull
        End If
    End Function
    Public Shared Function IsNull(value As Object) As Boolean
        Return (value Is Nothing OrElse value Is DBNull.Value)
    End Function
    Public Shared Function IsNullOrEmptyString(value As Object) As Boolean
        ' Any value that is not a String counts as empty, so Nothing, numbers and DBNull all give
        ' True, as do blank or whitespace-only strings.
        Return (Not (TypeOf (value) Is String) OrElse value Is Nothing OrElse value.ToString.Trim.Length = 0)
    End Function
    ''' <summary>
    ''' Only the strings "-1" and "1" give True; a string such as "True" gives False, and any other
    ''' type except Boolean gives False.
    ''' </summary>
    Public Shared Function CStrBool(o As Object) As Boolean
        If TypeOf o Is String Then
            Return If(o = "-1" OrElse o = "1", True, False)
        ElseIf TypeOf o Is Boolean Then
            Return CBool(o)
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Non-string input, including DBNull and Nothing, becomes the empty string rather than its
    ''' ToString text.
    ''' </summary>
    Public Shared Function CNullS(o As Object) As String
        If TypeOf o Is String Then
            Return o.ToString
        Else
            Return String.Empty
        End If
    End Function
    Public Shared Function Guid2String(o As Object) As String
        If TypeOf o Is Guid Then
            Return o.ToString
        Else
            Return String.Empty
        End If
    End Function
    ''' <summary>
    ''' Only a boxed Boolean is read; the string "True" and DBNull both give False.
    ''' </summary>
    Public Shared Function CNullB(o As Object) As Boolean
        If TypeOf o Is Boolean Then
            Return CBool(o)
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Non-date input returns 1 January 1970, a different fallback from CStrDate and CNullDT.
    ''' </summary>
    Public Shared Function CNullD(o As Object) As Date
        If TypeOf o Is Date Then
            Return CDate(o)
        Else
            Dim dnull As New Date(1970, 1, 1)
            Return dnull
        End If
    End Function
    ''' <summary>
    ''' Non-DateTime input, including DBNull, returns DateTime.MinValue.
    ''' </summary>
    Public Shared Function CNullDT(o As Object) As DateTime
        If TypeOf o Is DateTime Then
            Return CDate(o)
        Else
            Return System.DateTime.MinValue
        End If
    End Function
    Public Shared Function CNullG(o As Object) As Guid
        If TypeOf o Is Guid Then
            Return o
        Else
            Return Guid.Empty
        End If
    End Function
    ''' <summary>
    ''' IsNumeric also admits numeric strings, so "42" gives 42. CInt rounds halves to even (Decimal
    ''' 7.5 gives 8) and throws OverflowException for a Long outside the Integer range; anything
    ''' else, including DBNull, gives 0.
    ''' </summary>
    Public Shared Function CNullI(o As Object) As Integer
        If TypeOf o Is Integer Then
            Return CInt(o)
        ElseIf IsNumeric(o) OrElse TypeOf o Is Long OrElse TypeOf o Is Byte OrElse TypeOf o Is Decimal OrElse TypeOf o Is UShort OrElse TypeOf o Is UInteger Then
            Return CInt(o)
        Else
            Return 0
        End If
    End Function
    Public Shared Function CNullI16(o As Object) As Short
        If TypeOf o Is Integer Then
            Return CShort(o)
        ElseIf IsNumeric(o) OrElse TypeOf o Is Long OrElse TypeOf o Is Byte OrElse TypeOf o Is Decimal OrElse TypeOf o Is UShort OrElse TypeOf o Is UInteger Then
            Return CInt(o)
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Strings go through Val, which reads only leading digits with a period as decimal point, so
    ''' "12abc" gives 12 and "abc" gives 0.
    ''' </summary>
    Public Shared Function CStrI(o As Object) As Integer
        If TypeOf o Is Integer Then
            Return CInt(o)
        ElseIf TypeOf o Is Long OrElse TypeOf o Is Byte OrElse TypeOf o Is Decimal Then
            Return CInt(o)
        ElseIf TypeOf o Is String Then
            Return CInt(Val(o))
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Strings are read with Val like CStrI, then widened to Long; other types outside the listed
    ''' numeric ones give 0.
    ''' </summary>
    Public Shared Function CStrL(o As Object) As Long
        If TypeOf o Is Long Then
            Return CLng(o)
        ElseIf TypeOf o Is Long OrElse TypeOf o Is Byte OrElse TypeOf o Is Decimal OrElse TypeOf o Is Integer Then
            Return CLng(o)
        ElseIf TypeOf o Is String Then
            Return CLng(Val(o))
        Else
            Return 0L
        End If
    End Function
    ''' <summary>
    ''' Like CNullI but widens to Long; numeric strings are accepted through IsNumeric, and DBNull
    ''' or other values give 0.
    ''' </summary>
    Public Shared Function CNullL(o As Object) As Long
        If TypeOf o Is Long Then
            Return CLng(o)
        ElseIf IsNumeric(o) OrElse TypeOf o Is Long OrElse TypeOf o Is Byte OrElse TypeOf o Is Decimal OrElse TypeOf o Is Integer Then
            Return CLng(o)
        Else
            Return 0L
        End If
    End Function
    ''' <summary>
    ''' Only a boxed Decimal is converted; a Double or numeric string gives 0.
    ''' </summary>
    Public Shared Function CNullDec(o As Object) As Decimal
        If TypeOf o Is Decimal Then
            Return CDec(o)
        Else
            Return 0D
        End If
    End Function
End Class
''' <summary>
''' Keeps four log tables from growing without bound by trimming them on a timer.
''' </summary>
Public Class VerDimSQLTable
    ''' <summary>
    ''' Declared WithEvents so the Handles clause on tCheck_Elapsed binds the Elapsed event.
    ''' </summary>
    WithEvents tCheck As System.Timers.Timer

    ' Require a timer As System.Timers.Timer
    Private Sub tCheck_Elapsed(ByVal sender As System.Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tCheck.Elapsed
        ' With On Error Resume Next, a failure in one table's script does not stop the scripts for
        ' the later tables.
        On Error Resume Next
        Dim ad As New AccessoDati
        Dim nr As Integer
        Dim query As String
        ' Numbers rows newest first by DataOra and deletes those past the 15000th in batches of
        ' 1000, looping until a batch deletes nothing. With 16500 rows, rows 15001 to 16500 go:
        ' 1000, then 500, then 0 ends the loop.
        query = "DECLARE @numberToDelete INT; DECLARE @ROWSTOKEEP INT; " & _
                "SET @ROWSTOKEEP = 15000; " & _
                "SET @numberToDelete =1000; " & _
                "WHILE 1=1 BEGIN WITH ROWSTODELETE AS " & _
                "(SELECT ROW_NUMBER() OVER(ORDER BY DataOra DESC) rn, * " & _
                "FROM Log_Eventi) DELETE TOP (@numberToDelete) FROM ROWSTODELETE WITH(READPAST) WHERE rn>@ROWSTOKEEP; " & _
                "IF @@ROWCOUNT=0 BREAK; END;"
        ad.ExecuteNonQuery(query)

        ' Same trim for Log_Accessi, ordered by DateIn.
        query = "DECLARE @numberToDelete INT; DECLARE @ROWSTOKEEP INT; " & _
              "SET @ROWSTOKEEP = 15000; " & _
              "SET @numberToDelete =1000; " & _
              "WHILE 1=1 BEGIN WITH ROWSTODELETE AS " & _
              "(SELECT ROW_NUMBER() OVER(ORDER BY DateIn DESC) rn, * " & _
              "FROM Log_Accessi) DELETE TOP (@numberToDelete) FROM ROWSTODELETE WITH(READPAST) WHERE rn>@ROWSTOKEEP; " & _
              "IF @@ROWCOUNT=0 BREAK; END;"
        ad.ExecuteNonQuery(query)

        ' Same trim for Log_Eventi_Centrale, ordered by DataOraEv.
        query = "DECLARE @numberToDelete INT; DECLARE @ROWSTOKEEP INT; " & _
                "SET @ROWSTOKEEP = 15000; " & _
                "SET @numberToDelete =1000; " & _
                "WHILE 1=1 BEGIN WITH ROWSTODELETE AS " & _
                "(SELECT ROW_NUMBER() OVER(ORDER BY DataOraEv DESC) rn, * " & _
                "FROM Log_Eventi_Centrale) DELETE TOP (@numberToDelete) FROM ROWSTODELETE WITH(READPAST) WHERE rn>@ROWSTOKEEP; " & _
                "IF @@ROWCOUNT=0 BREAK; END;"

        nr = ad.ExecuteNonQuery(query)

        ' Same trim for Log_Eventi_Altro, ordered by DataOraEv.
        query = "DECLARE @numberToDelete INT; DECLARE @ROWSTOKEEP INT; " & _
                "SET @ROWSTOKEEP = 15000; " & _
                "SET @numberToDelete =1000; " & _
                "WHILE 1=1 BEGIN WITH ROWSTODELETE AS " & _
                "(SELECT ROW_NUMBER() OVER(ORDER BY DataOraEv DESC) rn, * " & _
                "FROM Log_Eventi_Altro) DELETE TOP (@numberToDelete) FROM ROWSTODELETE WITH(READPAST) WHERE rn>@ROWSTOKEEP; IF @@ROWCOUNT=0 BREAK; END;"

        nr = ad.ExecuteNonQuery(query)
        ' Clears the error left by any skipped failure so it does not surface after the handler
        ' returns.
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Interval is 3600000 ms, one hour; the timer stays stopped until Avvia is called.
    ''' </summary>
    Public Sub New()
        tCheck = New System.Timers.Timer(3600000)
    End Sub

    ''' <summary>
    ''' AutoReset keeps the timer firing every hour rather than once; any exception while starting
    ''' is ignored.
    ''' </summary>
    Public Sub Avvia()
        Try
            tCheck.AutoReset = True
            tCheck.Start()
        Catch ex As Exception
        End Try
    End Sub
End Class
#End Region
#Region " Windows Firewall "
Partial Public Class WindowsFirewall

    ''' <summary>
    ''' Profile selector passed to GetProfileByType and returned by CurrentProfileType; values run
    ''' from 0 to 3.
    ''' </summary>
    Public Enum FirewallProfileType
        Domain = 0
        Standard
        Current
        Max
    End Enum

    ''' <summary>
    ''' Values are the IP protocol numbers for TCP and UDP.
    ''' </summary>
    Public Enum IPProtocol
        Tcp = 6
        Udp = 17
    End Enum


    Public Enum IPVersion
        IPv4 = 0
        IPv6 = 1
        IPAny = 2
        IPMax = 3
    End Enum

    Public Enum Scope
        All = 0
        Subnet = 1
        Custom = 2
        Max = 3
    End Enum

    Public Enum ServiceType
        FileAndPrint = 0
        UPnP = 1
        RemoteDesktop = 2
        None = 3
        Max = 4
    End Enum
    ''' <summary>
    ''' Each interface here is an IDispatch binding to the Windows Firewall COM API, identified by
    ''' its interface GUID; calls are dispatched late by member name.
    ''' </summary>
    <ComImportAttribute(), _
    GuidAttribute("B5E64FFA-C2C5-444E-A301-FB5E00018050"), _
    InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch), _
    ComVisibleAttribute(False)> _
    Public Interface INetFwAuthorizedApplication
        Property Name() As String
        Property ProcessImageFileName() As String
        Property IpVersion() As WindowsFirewall.IPVersion
        Property Scope() As WindowsFirewall.Scope
        Property RemoteAddresses() As String
        Property Enabled() As Boolean
    End Interface

    ''' <summary>
    ''' Collection of authorized programs, keyed by image file name for Remove and Item.
    ''' </summary>
    <ComImportAttribute(), _
    GuidAttribute("644EFD52-CCF9-486C-97A2-39F352570B30"), _
    InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch), _
    ComVisibleAttribute(False)> _
    Public Interface INetFwAuthorizedApplications
        Property Count() As Long

        Property _NewEnum() As IEnumerator

        Sub Add(ByVal port As INetFwAuthorizedApplication)

        Sub Remove(ByVal imageFileName As String)

        Function Item(ByVal imageFileName As String) As INetFwAuthorizedApplication

    End Interface
    <ComImportAttribute(), _
    GuidAttribute("A6207B2E-7CDD-426A-951E-5E1CBC5AFEAD"), _
    InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch), _
    ComVisibleAttribute(False)> _
    Public Interface INetFwIcmpSettings
        Property AllowOutboundDestinationUnreachable() As Boolean
        Property AllowRedirect() As Boolean
        Property AllowInboundEchoRequest() As Boolean
        Property AllowOutboundTimeExceeded() As Boolean
        Property AllowOutboundParameterProblem() As Boolean
        Property AllowOutboundSourceQuench() As Boolean
        Property AllowInboundRouterRequest() As Boolean
        Property AllowInboundTimestampRequest() As Boolean
        Property AllowInboundMaskRequest() As Boolean
        Property AllowOutboundPacketTooBig() As Boolean
    End Interface

    <ComImportAttribute(), _
    GuidAttribute("F7898AF5-CAC4-4632-A2EC-DA06E5111AF2"), _
    InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch), _
    ComVisibleAttribute(False)> _
    Public Interface INetFwMgr
        Property LocalPolicy() As INetFwPolicy

        Property CurrentProfileType() As FirewallProfileType

        Sub RestoreDefaults()


        Sub IsPortAllowed(ByVal imageFileName As String, ByVal ipVersion As IPVersion, ByVal portNumber As Long, ByVal localAddress As String, _
                     ByVal ipProtocol As IPProtocol, ByRef allowed As Boolean, ByRef restricted As Boolean)

        Sub IsIcmpTypeAllowed(ByVal ipVersion As IPVersion, ByVal localAddress As String, ByVal type As Byte, ByRef allowed As Boolean, ByRef restricted As Boolean)

    End Interface

    <ComImportAttribute(), _
    GuidAttribute("E0483BA0-47FF-4D9C-A6D6-7741D0B195F7"), _
    InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch), _
    ComVisibleAttribute(False)> _
    Public Interface INetFwOpenPort
        Property Name() As String

        Property IpVersion() As IPVersion

        Property Protocol() As IPProtocol

        Property Port() As Long

        Property Scope() As Scope

        Property RemoteAddresses() As String

        Property Enabled() As Boolean

        Property BuiltIn() As Boolean

    End Interface

    ''' <summary>
    ''' Collection of open ports, keyed by the pair of port number and protocol for Remove and Item.
    ''' </summary>
    <ComImportAttribute(), _
    GuidAttribute("C0E9D7FA-E07E-430A-B19A-090CE82D92E2"), _
    InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch), _
    ComVisibleAttribute(False)> _
    Public Interface INetFwOpenPorts
        Property Count() As Long

        Property _NewEnum() As IEnumerator


        Sub Add(ByVal port As INetFwOpenPort)


        Sub Remove(ByVal portNumber As Long, ByVal ipProtocol As IPProtocol)

        Function Item(ByVal portNumber As Long, ByVal ipProtocol As IPProtocol) As INetFwOpenPort

    End Interface
    <ComImportAttribute(), _
    GuidAttribute("D46D2478-9AC9-4008-9DC7-5563CE5536CC"), _
    InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch), _
    ComVisibleAttribute(False)> _
    Public Interface INetFwPolicy

        Property CurrentProfile() As INetFwProfile

        Function GetProfileByType(ByVal profileType As FirewallProfileType) As INetFwProfile

    End Interface


    ''' <summary>
    ''' One firewall profile; GloballyOpenPorts is the collection OpenPort reads and adds to.
    ''' </summary>
    <ComImportAttribute(), _
      GuidAttribute("174A0DDA-E9F9-449D-993B-21AB667CA456"), _
      InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch), _
      ComVisibleAttribute(False)> _
    Public Interface INetFwProfile
        Property Type() As FirewallProfileType
        Property FirewallEnabled() As Boolean
        Property ExceptionsNotAllowed() As Boolean
        Property NotificationsDisabled() As Boolean
        Property UnicastResponsesToMulticastBroadcastDisabled() As Boolean
        Property RemoteAdminSettings() As INetFwRemoteAdminSettings
        Property IcmpSettings() As INetFwIcmpSettings
        Property GloballyOpenPorts() As INetFwOpenPorts
        Property Services() As INetFwServices
        Property AuthorizedApplications() As INetFwAuthorizedApplications

    End Interface

    <ComImportAttribute(), _
    GuidAttribute("D4BECDDF-6F73-4A83-B832-9C66874CD20E"), _
    InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch), _
    ComVisibleAttribute(False)> _
    Public Interface INetFwRemoteAdminSettings
        Property IpVersion() As IPVersion

        Property Scope() As Scope

        Property RemoteAddresses() As String

        Property Enabled() As Boolean

    End Interface

    <ComImportAttribute(), _
    GuidAttribute("79FD57C8-908E-4A36-9888-D5B3F0A444CF"), _
    InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch), _
    ComVisibleAttribute(False)> _
    Public Interface INetFwService
        Property Name() As String

        Property Type() As ServiceType

        Property Customized() As Boolean

        Property IpVersion() As IPVersion

        Property Scope() As Scope

        Property RemoteAddresses() As String

        Property Enabled() As Boolean

        Property GloballyOpenPorts() As INetFwOpenPorts

    End Interface


    <ComImportAttribute(), _
    GuidAttribute("79649BB4-903E-421B-94C9-79848E79F6EE"), _
    InterfaceTypeAttribute(ComInterfaceType.InterfaceIsIDispatch), _
    ComVisibleAttribute(False)> _
    Public Interface INetFwServices
        Property Count() As Long

        Property _NewEnum() As IEnumerator

        Function Item(ByVal svcType As ServiceType) As INetFwService

    End Interface

    ''' <summary>
    ''' Opens or updates a port in the current firewall profile, matching existing entries by name
    ''' only. Every entry whose Name equals portName is overwritten and enabled, since the loop does
    ''' not stop at the first match; a new entry is added only when none matched.
    ''' </summary>
    Public Shared Sub OpenPort(ByVal portNum As Integer, ByVal portName As String, ByVal protocollo As IPProtocol, ByVal ambito As Scope)
        Dim firewallMgr As INetFwMgr
        Dim firewallProf As INetFwProfile
        Dim porta As INetFwOpenPort
        Dim trovato As Boolean
        Dim enumPorte As IEnumerator
        Try
            ' The NetFwMgr instance is used only through INetFwMgr, and its local policy's current
            ' profile is the one changed.
            firewallMgr = New NetFwMgr
            firewallProf = firewallMgr.LocalPolicy.CurrentProfile

            trovato = False
            ' The _NewEnum enumerator walks the profile's globally open ports one by one.
            enumPorte = firewallProf.GloballyOpenPorts._NewEnum
            While enumPorte.MoveNext()
                porta = CType(enumPorte.Current, INetFwOpenPort)
                If porta.Name = portName Then
                    porta.Protocol = protocollo
                    porta.Port = portNum
                    porta.Scope = ambito
                    porta.Enabled = True
                    trovato = True
                End If
            End While
            If Not trovato Then
                ' The new entry is filled in before Add so it enters the collection already
                ' enabled with the given scope.
                porta = New NetFwOpenPort
                porta.Name = portName
                porta.Protocol = protocollo
                porta.Port = portNum
                porta.Scope = ambito
                porta.Enabled = True

                firewallProf.GloballyOpenPorts.Add(porta)
            End If

        Catch ex As Exception
            ' Any COM or permission failure is logged through ShowInLog and swallowed, so callers
            ' cannot tell from the call whether the port was opened.
            ShowInLog("WindowsFirewall-OpenPort", ex, "Sistema", "Dalvidor.DB")
        End Try
    End Sub


End Class
#End Region
