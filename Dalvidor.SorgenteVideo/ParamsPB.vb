Imports Dalvidor.SorgenteVideo.RicercaVideoGenerale

''' <summary>
''' Classe Params per passare parametri come oggetti
''' </summary>
Public Class ParamsPB

    ''' <summary>
    ''' Altro takes any object. Its type is not checked here, so receivers must cast it.
    ''' </summary>
    Public Testo As String
    Public ric As enRichiestaVd
    Public Altro As Object

    ''' <summary>
    ''' Costruttore
    ''' </summary>
    Public Sub New(ByVal testo As String, ByVal ric As enRichiestaVd, ByVal Altro As Object)
        Me.Testo = testo
        Me.ric = ric
        Me.Altro = Altro
    End Sub
End Class
