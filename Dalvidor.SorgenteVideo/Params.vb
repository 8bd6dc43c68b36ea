Imports System.Data

''' <summary>
''' Classe Params per passare parametri come oggetti
''' </summary>
Public Class Params
    Public index As Integer
    ''' <summary>
    ''' Holds a reference to the row, so later changes to that row are seen through this object.
    ''' </summary>
    Public cameraInfo As DataRow
    Public ric As enRichiestaVd
    Public Altro As Object
    Public DeviceID As String
    ''' <summary>
    ''' Costruttore
    ''' </summary>
    ''' <param name="index">Indice relativo nel pool del database di registrazione</param>
    ''' <param name="cameraInfo">Riferimento riga relativa alla videocamera</param>
    ''' <param name="ric">Tipo di richiesta</param>
    ''' <param name="Altro">Parametro generico</param>
    Public Sub New(ByVal index As Integer, ByVal deviceID As String, ByVal cameraInfo As DataRow, Optional ByVal ric As enRichiestaVd = enRichiestaVd.unico, Optional ByVal Altro As Object = Nothing)
        ' The constructor takes deviceID second, between index and cameraInfo. Altro is untyped,
        ' so receivers must cast it.
        Me.index = index
        Me.DeviceID = deviceID
        Me.cameraInfo = cameraInfo
        Me.ric = ric
        Me.Altro = Altro
    End Sub
End Class
