''' <summary>
''' Settings panel of a camera: one text box for each field of CameraRow that the derived panel
''' names, filled from the row or, where DatiIniziali (a camera found by a search) has the field's
''' key, from it. An edit goes back into the row.
''' </summary>
Public MustInherit Class pnlImpostazioniBase
    Inherits UserControl

    Private ReadOnly _campi(), _chiavi() As String
    Private _row As DataRow
    Private _dati As Hashtable

    ''' <param name="campi">The columns of the row, one text box each.</param>
    ''' <param name="chiavi">The key of a found camera for each column.</param>
    Protected Sub New(ByVal campi() As String, ByVal chiavi() As String)
        _campi = campi
        _chiavi = chiavi
        For i As Integer = campi.Length - 1 To 0 Step -1
            Dim riga As New Panel With {.Dock = DockStyle.Top, .Height = 26}
            Dim txt As New TextBox With {.Name = campi(i), .Dock = DockStyle.Fill, .UseSystemPasswordChar = campi(i) = "PASSWORD"}
            AddHandler txt.TextChanged, AddressOf Campo_TextChanged
            riga.Controls.Add(txt)
            riga.Controls.Add(New Label With {.Text = campi(i), .Dock = DockStyle.Left, .Width = 110})
            Controls.Add(riga)
        Next
        Height = 26 * campi.Length
    End Sub

    Public Property CameraRow() As DataRow
        Get
            Return _row
        End Get
        Set(ByVal value As DataRow)
            _row = value
            Mostra()
        End Set
    End Property

    Public Property DatiIniziali() As Hashtable
        Get
            Return _dati
        End Get
        Set(ByVal value As Hashtable)
            _dati = value
            Mostra()
        End Set
    End Property

    Private Sub Mostra()
        For i As Integer = 0 To _campi.Length - 1
            Dim txt As TextBox = CType(Controls.Find(_campi(i), True)(0), TextBox)
            If _dati IsNot Nothing AndAlso _dati(_chiavi(i)) IsNot Nothing Then
                txt.Text = CStr(_dati(_chiavi(i)))
                Scrivi(txt)
            ElseIf _row IsNot Nothing AndAlso _row.Table.Columns.Contains(_campi(i)) Then
                txt.Text = Convert.ToString(_row(_campi(i)))
            End If
        Next
    End Sub

    Private Sub Campo_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        Scrivi(CType(sender, TextBox))
    End Sub

    Private Sub Scrivi(ByVal txt As TextBox)
        If _row Is Nothing OrElse Not _row.Table.Columns.Contains(txt.Name) Then Return
        Try
            _row(txt.Name) = If(txt.Text = "", CObj(DBNull.Value), txt.Text)
        Catch ex As Exception
        End Try
    End Sub
End Class
