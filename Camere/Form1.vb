Public Class Form1

    Dim cs As New CamereService
    Private Sub btnLeggiImmagine_Click(sender As Object, e As EventArgs) Handles btnLeggiImmagine.Click
        Try
            ' If anything fails, the previous image stays on screen.
            PictureBox1.Image = IpCameraInit.IPCamere(Convert.ToInt32(NumericUpDown1.Value)).LeggiImmagine()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        cs.Dispose()
    End Sub
End Class
