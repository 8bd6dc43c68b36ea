''' <summary>
''' Test window whose CamereService field starts the camera servers when the form is built; the
''' button shows the image read from the camera numbered in NumericUpDown1, and closing disposes the
''' service.
''' </summary>
Public Class Form1

    Dim cs As New CamereService
    Private Sub btnLeggiImmagine_Click(sender As Object, e As EventArgs) Handles btnLeggiImmagine.Click
        Try
            ' If anything fails, the previous image stays on screen.
            Dim nuovaImmagine As Image = IpCameraInit.IPCamere(Convert.ToInt32(NumericUpDown1.Value)).LeggiImmagine()
            Dim vecchiaImmagine As Image = PictureBox1.Image
            PictureBox1.Image = nuovaImmagine
            ' The identity check keeps a returned same instance, now displayed, from being
            ' disposed.
            If vecchiaImmagine IsNot Nothing AndAlso vecchiaImmagine IsNot nuovaImmagine Then vecchiaImmagine.Dispose()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Form1_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        cs.Dispose()
    End Sub
End Class
