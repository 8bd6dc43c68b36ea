''' <summary>
''' Una riga della lista preset di pnlPTZ: il nome del preset (un clic lo richiama, PresetClick) e una
''' casella per dargli o cambiargli il nome, salvata con "Salva" (PresetEvent). Key è il numero del
''' preset, o "NEW" per uno nuovo.
''' </summary>
Public Class pnlPreset
    Inherits UserControl

    Public Event PresetClick(ByVal key As String)
    Public Event PresetEvent(ByVal key As String, ByVal testo As String)

    Public Key As String
    Public Camera_ID As Integer

    Private WithEvents btnVai As New Button With {.Dock = DockStyle.Fill, .FlatStyle = FlatStyle.Flat, .ForeColor = Color.White}
    Private ReadOnly txtNome As New TextBox With {.Dock = DockStyle.Right, .Width = 100}
    Private WithEvents btnSalva As New Button With {.Dock = DockStyle.Right, .Width = 50, .Text = "Salva", .ForeColor = Color.White}

    Public Sub New()
        Height = 24
        Controls.Add(btnVai)
        Controls.Add(txtNome)
        Controls.Add(btnSalva)
    End Sub

    Public Overrides Property Text() As String
        Get
            Return btnVai.Text
        End Get
        Set(ByVal value As String)
            btnVai.Text = value
            txtNome.Text = value
        End Set
    End Property

    Private Sub btnVai_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnVai.Click
        ' A preset not yet saved has nowhere to go.
        If Key <> "NEW" Then RaiseEvent PresetClick(Key)
    End Sub

    Private Sub btnSalva_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSalva.Click
        RaiseEvent PresetEvent(Key, txtNome.Text)
    End Sub
End Class
