''' <summary>
''' Pairs a text string with an integer colour value.
''' </summary>
Public Structure strTesto
    Public testo As String
    Public colore As Integer
    Public Sub New(ByVal txt As String, ByVal color As Integer)
        testo = txt
        colore = color
    End Sub
End Structure
