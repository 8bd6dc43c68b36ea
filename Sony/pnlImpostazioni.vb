''' <summary>
''' Settings panel of a Sony camera: the fields of CameraRow that SonyIPCamera connects with, one
''' text box each, and PRODUCT_ID, which sends the row to SonyProvider. DatiIniziali, a camera
''' found by SonySearch (SonyProvider.FoundCameras), fills the fields it has. An edit goes back
''' into the row.
''' </summary>
Public Class pnlImpostazioni
    Inherits Dalvidor.SorgenteVideo.pnlImpostazioniBase

    Public Sub New()
        MyBase.New({"SERVER_IP", "HTTP_PORT", "USERNAME", "PASSWORD", "PRODUCT_ID"}, {"IP", "HPort", "", "", "ProductID"})
    End Sub
End Class
