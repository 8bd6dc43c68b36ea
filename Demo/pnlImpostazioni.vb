''' <summary>
''' Settings panel of the Demo camera (GetPnlSett). The Demo camera has no connection settings, so
''' the panel shows only the camera of its row.
''' </summary>
Public Class pnlImpostazioni
    Inherits UserControl

    Private _row As DataRow
    Private lblNome As New Label With {.AutoSize = True, .Location = New Point(8, 8)}

    Public Sub New()
        Controls.Add(lblNome)
    End Sub

    Public Property CameraRow() As DataRow
        Get
            Return _row
        End Get
        Set(ByVal value As DataRow)
            _row = value
            If value IsNot Nothing Then lblNome.Text = "Demo Camera: " & Dalvidor.DB.TypeCheck.CNullS(value("CAMERA_NAME"))
        End Set
    End Property
End Class
