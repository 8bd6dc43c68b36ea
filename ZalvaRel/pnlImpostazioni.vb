Imports Dalvidor.DB

''' <summary>
''' Impostazioni di una telecamera ZalvaRel: i campi di connessione della riga (CameraRow), che le
''' modifiche aggiornano. DatiIniziali, i dati di una telecamera trovata dalla ricerca (FoundCameras),
''' prevale sulla riga nei campi che porta.
''' </summary>
Public Class pnlImpostazioni
    Inherits UserControl

    ' Column of the row, and key of the search data that fills it.
    Private Shared ReadOnly campi(,) As String = {{"CAMERA_NAME", "HostName"}, {"PRODUCT_ID", "ProductID"}, {"SERVER_IP", "IP"}, {"HTTP_PORT", "HPort"}, {"CONTROL_PORT", "CPort"}, {"STREAMING_PORT", "VPort"}, {"RTSP_PORT", Nothing}, {"CHANNEL_NO", "Channel"}, {"USERNAME", Nothing}, {"PASSWORD", Nothing}}
    ''' <summary>
    ''' One TextBox per column of campi, keyed by column name; each box's Tag holds that same name,
    ''' which is how Casella_TextChanged finds the column to write.
    ''' </summary>
    Private ReadOnly caselle As New Dictionary(Of String, TextBox)
    Private _cameraRow As DataRow
    Private _datiIniziali As Hashtable

    Public Sub New()
        Dim tabella As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .AutoScroll = True}
        ' Each row of campi adds a label and its box; with two columns the table puts them side by
        ' side, one field to a line.
        For i As Integer = 0 To campi.GetUpperBound(0)
            Dim casella As New TextBox With {.Tag = campi(i, 0), .Width = 200}
            AddHandler casella.TextChanged, AddressOf Casella_TextChanged
            caselle(campi(i, 0)) = casella
            tabella.Controls.Add(New Label With {.Text = campi(i, 0), .AutoSize = True})
            tabella.Controls.Add(casella)
        Next
        Controls.Add(tabella)
    End Sub

    Public Property CameraRow() As DataRow
        Get
            Return _cameraRow
        End Get
        Set(ByVal value As DataRow)
            _cameraRow = value
            Riempi()
        End Set
    End Property

    Public Property DatiIniziali() As Hashtable
        Get
            Return _datiIniziali
        End Get
        Set(ByVal value As Hashtable)
            _datiIniziali = value
            Riempi()
        End Set
    End Property

    ''' <summary>
    ''' For each field the search value wins when DatiIniziali has a non-Nothing entry under its
    ''' key; otherwise the row's column is shown, and with neither the box keeps its text. Fields
    ''' with no key, such as RTSP_PORT, always come from the row. Setting Text raises TextChanged,
    ''' so the values shown here are written back into the row.
    ''' </summary>
    Private Sub Riempi()
        For i As Integer = 0 To campi.GetUpperBound(0)
            If _datiIniziali IsNot Nothing AndAlso campi(i, 1) IsNot Nothing AndAlso _datiIniziali(campi(i, 1)) IsNot Nothing Then
                caselle(campi(i, 0)).Text = CStr(_datiIniziali(campi(i, 1)))
            ElseIf _cameraRow IsNot Nothing Then
                caselle(campi(i, 0)).Text = Convert.ToString(_cameraRow(campi(i, 0)))
            End If
        Next
    End Sub

    Private Sub Casella_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim colonna As String = CStr(CType(sender, TextBox).Tag)
        If _cameraRow Is Nothing Then Return
        ' String columns take the text as typed; other columns change only when the text is
        ' numeric, so "554" stores 554 and "55a" leaves the old value.
        If _cameraRow.Table.Columns(colonna).DataType Is GetType(String) Then
            _cameraRow(colonna) = CType(sender, TextBox).Text
        ElseIf IsNumeric(CType(sender, TextBox).Text) Then
            _cameraRow(colonna) = CInt(CType(sender, TextBox).Text)
        End If
    End Sub
End Class
