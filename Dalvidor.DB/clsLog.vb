' Passes control-panel events to subscribers through shared events and records them through
' LogCentraleManager.Insert. FireCambioStatoCentrale raises CambioStatoCentrale, then
' SalvaCambioStatoCentrale maps the event kind to an EventoID and writes a row. State changes,
' motion events and unmatched kinds are throttled per ID through the shared CambiStati table, to
' at most one row a minute. The EventArgs classes carry read-only values set in their
' constructors.
Imports System.Data.SqlClient

Public Class clsEventiCentrale

    Public Shared Inserimenti(7) As Boolean

    ''' <summary>
    ''' Maps an event ID to the Date of its last throttled row. It is shared, so every instance
    ''' applies the same throttle.
    ''' </summary>
    Public Shared CambiStati As New Hashtable

    Public Shared Event CambioStatoCentrale(ByVal sender As Object, ByVal e As CentraleEventArgs)
    Public Shared Event VerificaInserimentoCentrale(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' The events are Shared, so calling this on any instance reaches every subscriber. A handler's
    ''' exception is logged instead of propagating.
    ''' </summary>
    Public Sub FireVerificaInserimentoCentrale(ByVal sender As Object, ByVal e As EventArgs)
        Try
            RaiseEvent VerificaInserimentoCentrale(sender, e)
        Catch ex As Exception
            ShowInLog("clsEventiCentrale-FireCambioStatoCentrale()", ex, "Sistema", "Dalvidor.DB")
        End Try
    End Sub

    ''' <summary>
    ''' Handlers run before saving. If one throws, the exception is logged and the event is not
    ''' saved.
    ''' </summary>
    Public Sub FireCambioStatoCentrale(ByVal sender As Object, ByVal e As CentraleEventArgs)
        Try
            RaiseEvent CambioStatoCentrale(sender, e)
            SalvaCambioStatoCentrale(e)
        Catch ex As Exception
            ShowInLog("clsEventiCentrale-FireCambioStatoCentrale()", ex, "Sistema", "Dalvidor.DB")
        End Try
    End Sub

    Public Sub SalvaCambioStatoCentrale(ByVal e As CentraleEventArgs)
        Try
            Dim ht As New Hashtable
            Dim trovato As Boolean = True

            ' trovato chooses the path: False writes at once, True goes through the one-minute
            ' throttle. Kinds not listed keep True and get no EventoID.
            Dim evento As EventoCentraleEn = e.Tipo
            Select Case evento
                Case EventoCentraleEn.AllarmeArea
                    ht.Item("EventoID") = 3
                    trovato = False
                Case EventoCentraleEn.AllarmeZona, EventoCentraleEn.TamperZona
                    ht.Item("EventoID") = 4
                    trovato = False
                Case EventoCentraleEn.CambioStato
                    trovato = True
                    ht.Item("EventoID") = 5
                Case EventoCentraleEn.Inserimento
                    trovato = False
                    ht.Item("EventoID") = 2
                Case EventoCentraleEn.Motion
                    trovato = True
                    ht.Item("EventoID") = 1
            End Select

            If Not trovato Then
                ht.Item("ID") = e.ID
                ' CInt of a Boolean gives -1 for True and 0 for False.
                ht.Item("Stato") = CInt(e.Stato)
                ht.Item("DataOraEv") = Now
                ht.Item("Descrizione") = e.Descrizione
                ht.Item("Utente") = String.Empty
                LogCentraleManager.Insert(ht, False)
            Else

                Dim insert As Boolean = True

                ' Keyed only by ID, so different kinds sharing an ID share one timestamp. With ID
                ' 7 logged at 10:00:00, an event at 10:00:40 is dropped (10:01:00 >= 10:00:40),
                ' but one at 10:01:05 is written. Dropped events do not move the timestamp.
                If CambiStati.ContainsKey(e.ID) Then
                    If TypeOf (CambiStati.Item(e.ID)) Is Date Then
                        If CDate(CambiStati.Item(e.ID)).AddMinutes(1) >= Now Then
                            insert = False
                        End If
                    End If
                End If

                If insert Then
                    CambiStati.Item(e.ID) = Now

                    ht.Item("ID") = e.ID
                    ht.Item("Stato") = CInt(e.Stato)
                    ht.Item("DataOraEv") = Now
                    ht.Item("Descrizione") = e.Descrizione
                    ht.Item("Utente") = String.Empty
                    ' The throttled path passes True as Insert's second argument, while the
                    ' immediate path passes False.
                    LogCentraleManager.Insert(ht, True)
                End If
            End If


        Catch ex As Exception
            ShowInLog("clsEventiCentrale-SalvaCambioStatoCentrale()", ex, "Sistema", "Dalvidor.DB")
        End Try
    End Sub

End Class

''' <summary>
''' Carries the panel event's ID, its Boolean state, the kind that selects the EventoID, and a
''' description.
''' </summary>
<Serializable()> _
Public Class CentraleEventArgs
    Inherits EventArgs

    Private _id As Integer
    Private _stato As Boolean
    Private _tipo As EventoCentraleEn
    Private _descrizione As String

    Public Sub New(ByVal id As Integer, ByVal stato As Boolean, ByVal tipo As EventoCentraleEn, ByVal descrizione As String)
        _id = id
        _stato = stato
        _tipo = tipo
        _descrizione = descrizione
    End Sub

    Public ReadOnly Property ID() As Integer
        Get
            Return _id
        End Get
    End Property

    Public ReadOnly Property Stato() As Boolean
        Get
            Return _stato
        End Get
    End Property

    Public ReadOnly Property Tipo() As EventoCentraleEn
        Get
            Return _tipo
        End Get
    End Property

    Public ReadOnly Property Descrizione() As String
        Get
            Return _descrizione
        End Get
    End Property

End Class

''' <summary>
''' Carries a Backup.StatoBackup value, its description and the related exception, as given to the
''' constructor.
''' </summary>
<Serializable()> _
Public Class BackupEventArgs
    Inherits EventArgs

    Private _stato As Backup.StatoBackup
    Private _ex As Exception
    Private _descrizione As String

    Public Sub New(ByVal stato As Backup.StatoBackup, ByVal descrizione As String, ByVal ex As Exception)
        _stato = stato
        _ex = ex
        _descrizione = descrizione
    End Sub

    Public ReadOnly Property Stato() As Backup.StatoBackup
        Get
            Return _stato
        End Get
    End Property

    Public ReadOnly Property ex() As Exception
        Get
            Return _ex
        End Get
    End Property

    Public ReadOnly Property Descrizione() As String
        Get
            Return _descrizione
        End Get
    End Property

End Class

''' <summary>
''' Reports a percentage with an SqlError. Its constructor is Friend, so only this assembly can
''' create it.
''' </summary>
<Serializable()> _
Public NotInheritable Class PercentCompleteEventArgs
    Inherits EventArgs

    Private _percent As Integer
    Private ex As SqlError

    Friend Sub New(ByVal Percent As Integer, ByVal [error] As SqlError)
        ex = [error]
        _percent = Percent
    End Sub

    Public ReadOnly Property Percent() As Integer
        Get
            Return _percent
        End Get
    End Property

    Public ReadOnly Property [Error]() As SqlError
        Get
            Return ex
        End Get
    End Property

End Class
