''' <summary>
''' Settings panel of a Sony camera: the fields of CameraRow that SonyIPCamera connects with, one
''' text box each, and PRODUCT_ID, which sends the row to SonyProvider. DatiIniziali, a camera
''' found by SonySearch, fills the fields it has. An edit goes back into the row.
''' </summary>
Public Class pnlImpostazioni
    Inherits UserControl

    Private Shared ReadOnly Campi() As String = {"SERVER_IP", "HTTP_PORT", "USERNAME", "PASSWORD", "PRODUCT_ID"}
    ''' <summary>
    ''' The key of a found camera (SonyProvider.FoundCameras) for each field of Campi.
    ''' </summary>
    Private Shared ReadOnly Chiavi() As String = {"IP", "HPort", "", "", "ProductID"}
    Private _row As DataRow
    Private _dati As Hashtable

    Public Sub New()
        For i As Integer = Campi.Length - 1 To 0 Step -1
            Dim riga As New Panel With {.Dock = DockStyle.Top, .Height = 26}
            Dim txt As New TextBox With {.Name = Campi(i), .Dock = DockStyle.Fill, .UseSystemPasswordChar = Campi(i) = "PASSWORD"}
            AddHandler txt.TextChanged, AddressOf Campo_TextChanged
            riga.Controls.Add(txt)
            riga.Controls.Add(New Label With {.Text = Campi(i), .Dock = DockStyle.Left, .Width = 110})
            Controls.Add(riga)
        Next
        Height = 26 * Campi.Length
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
        For i As Integer = 0 To Campi.Length - 1
            Dim txt As Control = Controls.Find(Campi(i), True)(0)
            If _dati IsNot Nothing AndAlso _dati(Chiavi(i)) IsNot Nothing Then
                txt.Text = CStr(_dati(Chiavi(i)))
            ElseIf _row IsNot Nothing AndAlso _row.Table.Columns.Contains(Campi(i)) Then
                txt.Text = Dalvidor.DB.TypeCheck.CNullS(_row(Campi(i)))
            End If
        Next
    End Sub

    Private Sub Campo_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim txt As TextBox = CType(sender, TextBox)
        If _row Is Nothing OrElse Not _row.Table.Columns.Contains(txt.Name) Then Return
        Try
            _row(txt.Name) = If(txt.Text = "", CObj(DBNull.Value), txt.Text)
        Catch ex As Exception
        End Try
    End Sub
End Class
