''' <summary>
''' Settings panel of a Dorrira camera: the connection fields of CameraRow, one text box each.
''' DatiIniziali, a camera found by DorriraSearch, fills the fields it has and writes them into the
''' row. An edit goes back into the row.
''' </summary>
Public Class pnlImpostazioni
    Inherits Dalvidor.SorgenteVideo.pnlImpostazioniBase

    Public Sub New()
        MyBase.New({"SERVER_IP", "HTTP_PORT", "STREAMING_PORT", "CHANNEL_NO", "USERNAME", "PASSWORD"}, {"IP", "HPort", "VPort", "Channel", "", ""})
    End Sub
End Class
