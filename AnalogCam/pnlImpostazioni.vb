Imports Dalvidor.DB

''' <summary>
''' Settings panel of an analog camera (GetPnlSett): shows the row's name and the capture device it
''' was found on.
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
            If value IsNot Nothing Then lblDati.Text = "Nome: " & CNullS(value("CAMERA_NAME")) & vbCrLf & "Dispositivo: " & CNullS(value("MAC"))
        End Set
    End Property
End Class
