' Declares the contract for an HTTP data-access object that sends commands and data requests,
' uploads files, and carries a User, plus an enumeration of event kinds.
Imports System.Net

Public Interface IAccDatiHTTP
    Function InvioComando(ByVal cmd As String, Optional ByVal psw As String = "") As Boolean
    Function InvioComandoPOST(ByVal link As String, ByVal cmd As String, Optional ByVal psw As String = "") As Boolean
    Function InvioRichiestaDati(ByVal cmd As String, Optional ByVal psw As String = "") As HttpWebRequest
    Function InvioRichiestaValori(ByVal cmd As String, Optional ByVal psw As String = "") As String
    Function UploadFile(ByVal cmd As String, ByVal fpath As String, Optional ByVal psw As String = "", Optional ByVal UA As String = "RecUpdate (Windows)") As Boolean
    Property Utente() As User
End Interface

''' <summary>
''' Values 0 to 5 follow in order; Motion is fixed at 100, apart from them.
''' </summary>
Public Enum EventoCentraleEn As Integer
    none
    Inserimento
    CambioStato
    AllarmeZona
    AllarmeArea
    TamperZona
    Motion = 100
End Enum
