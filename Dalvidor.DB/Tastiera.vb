Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' Tastierino numerico per l'inserimento del codice utente (Globali.VerificaUtente).
''' OK chiude la finestra con DialogResult.OK e il codice digitato in Codice.
''' </summary>
Public Class Tastiera
    Inherits Form

    ''' <summary>
    ''' Set only by OK; before the first OK it is empty, and later it keeps the last confirmed code.
    ''' </summary>
    Public Codice As String = String.Empty
    Private lblTitolo As New Label
    Private txtCodice As New TextBox

    Public Sub New()
        Text = "Codice utente"
        FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(180, 260)
        lblTitolo.SetBounds(10, 5, 160, 20)
        lblTitolo.Text = "Inserire il codice"
        txtCodice.SetBounds(10, 28, 160, 20)
        txtCodice.UseSystemPasswordChar = True
        Controls.Add(lblTitolo)
        Controls.Add(txtCodice)
        Dim tasti() As String = {"1", "2", "3", "4", "5", "6", "7", "8", "9", "C", "0", "OK"}
        For i As Integer = 0 To tasti.Length - 1
            Dim b As New Button
            ' The "btn" prefix plus caption gives the OK key the name "btnOK", which the
            ' AcceptButton lookup below depends on.
            b.Name = "btn" & tasti(i)
            b.Text = tasti(i)
            b.BackgroundImage = My.Resources.Tasto_Quadrato
            b.BackgroundImageLayout = ImageLayout.Stretch
            ' Three keys per row: index i goes to column i Mod 3 and row i \ 3, so "C" (index 9)
            ' sits at x=10, y=205 and its bottom edge lands at 250, inside the 260-pixel client
            ' height.
            b.SetBounds(10 + (i Mod 3) * 55, 55 + (i \ 3) * 50, 50, 45)
            AddHandler b.Click, AddressOf Tasto_Click
            Controls.Add(b)
        Next
        ' Pressing Enter clicks OK, so typed input is confirmed the same way as with a tap.
        AcceptButton = CType(Controls("btnOK"), Button)
    End Sub

    Private Sub Tasto_Click(ByVal sender As Object, ByVal e As EventArgs)
        Select Case CType(sender, Button).Text
            Case "C"
                txtCodice.Clear()
            Case "OK"
                Codice = txtCodice.Text
                ' Setting DialogResult closes the form when it is shown modally, and the cleared
                ' box means a reused instance opens empty.
                txtCodice.Clear()
                DialogResult = Windows.Forms.DialogResult.OK
            Case Else
                txtCodice.AppendText(CType(sender, Button).Text)
        End Select
    End Sub

    ''' <summary>Mostra nel titolo l'utente attualmente autenticato.</summary>
    Public Sub MostraAttuale()
        ' With no user or an empty name, the title keeps its previous text.
        If Globali.Utente IsNot Nothing AndAlso Not String.IsNullOrEmpty(Globali.Utente.LongName) Then
            ChangeTitle("Utente attuale: " & Globali.Utente.LongName)
        End If
    End Sub

    Public Sub ChangeTitle(ByVal titolo As String)
        lblTitolo.Text = titolo
    End Sub
End Class
