' Holds an ICameraIP, a DataRowCollection of event rows and a bitmap that starts as Nothing.
Imports System.Drawing
Imports System.Data
Public Class EventiRecs
    Public ipcam As ICameraIP

    Public EventsRows As DataRowCollection

    Public img As Bitmap = Nothing
#Region "New"
    Public Sub New()

    End Sub

#End Region

End Class
