''' <summary>
''' Struttura contenente le caratteristiche tecniche della videocamera
''' </summary>
Public Structure CaratteristicheStruct
    ''' <summary>
    ''' Codice identificativo del prodotto
    ''' </summary>
    Public ProdottoID As String

    Public isQuad As Boolean
    Public nch As Integer
    ''' <summary>
    ''' Leaves isQuad False and nch 0, the same values as a default structure.
    ''' </summary>
    Public Sub New(ByVal prodottoID As String)
        Me.ProdottoID = prodottoID
        Me.isQuad = False
        Me.nch = 0
    End Sub
    Public Sub New(ByVal prodottoID As String, ByVal isQuad As Boolean, ByVal nch As Integer)
        Me.ProdottoID = prodottoID
        Me.isQuad = isQuad
        Me.nch = nch
    End Sub
End Structure
