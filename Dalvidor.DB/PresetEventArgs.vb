Imports System.Data.SqlClient

''' <summary>
''' Carries the preset chosen for a camera. All three values are fixed by the constructor and
''' exposed read-only. The class is marked serializable so it can be serialized along with the
''' event it accompanies.
''' </summary>
<Serializable()> _
Public Class PresetEventArgs
    Inherits EventArgs

    Private _presetid As Integer
    Private _preset As String
    Private _cameraid As Integer

    Public Sub New(ByVal presetid As Integer, ByVal preset As String, ByVal cameraid As Integer)
        _presetid = presetid
        _preset = preset
        _cameraid = cameraid
    End Sub

    ''' <summary>
    ''' Ottiene l'intero che rappresenta l'ID del preset.
    ''' </summary>
    ''' <value>L'ID del preset.</value>
    Public ReadOnly Property PresetID() As Integer
        Get
            Return _presetid
        End Get
    End Property

    ''' <summary>
    ''' Ottiene il preset selezionato.
    ''' </summary>
    ''' <value>Il nome del preset selezionato.</value>
    Public ReadOnly Property Preset() As String
        Get
            Return _preset
        End Get
    End Property

    ''' <summary>
    ''' Ottiene l'ID della camera con il preset selezionato.
    ''' </summary>
    ''' <value>L'ID della camera.</value>
    Public ReadOnly Property CameraID() As Integer
        Get
            Return _cameraid
        End Get
    End Property

End Class
