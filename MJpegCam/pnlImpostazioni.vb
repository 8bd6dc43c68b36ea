''' <summary>
''' Settings panel of an MJPEG camera (GetPnlSett): shows the connection fields of its
''' CAMERA_CONFIGURATION row (address, HTTP port, user).
''' </summary>
Public Class pnlImpostazioni
    Inherits UserControl

    Private lblDati As New Label With {.Dock = DockStyle.Fill}
    Private _row As DataRow

    Public Sub New()
        Controls.Add(lblDati)
    End Sub

    Public Property CameraRow() As DataRow
        Get
            Return _row
        End Get
        Set(ByVal value As DataRow)
            _row = value
            If value IsNot Nothing Then lblDati.Text = "Indirizzo: " & CNullS(value("SERVER_IP")) & vbCrLf & "Porta HTTP: " & CNullI(value("HTTP_PORT")) & vbCrLf & "Utente: " & CNullS(value("USERNAME"))
        End Set
    End Property
End Class
