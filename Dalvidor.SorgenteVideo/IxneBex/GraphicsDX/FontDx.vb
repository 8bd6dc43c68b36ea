Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Namespace IxneBex.GraphicsDX
    Public Class FontDx
        Private m_myFont As Direct3D.Font

        Public ReadOnly Property MyFont() As Direct3D.Font
            Get
                Return m_myFont
            End Get
        End Property

        'Costruisce un font partendo da un font standard, Arial 12 senza bold
        Public Sub New(ByVal dev As DeviceDX)
            ' The size is in points; the System.Drawing.Font is used only to describe the Direct3D
            ' font.
            Using gdiFont As New System.Drawing.Font("arial", 12)
                m_myFont = New Direct3D.Font(dev.device, gdiFont)
            End Using
        End Sub

        'COstruisce un font partendo dal nome e dalla sua dimensione
        Public Sub New(ByVal dev As DeviceDX, ByVal fontName As String, ByVal fontSize As Integer)
            Using gdiFont As New System.Drawing.Font(fontName, fontSize)
                m_myFont = New Direct3D.Font(dev.device, gdiFont)
            End Using
        End Sub

        'Costruisce un font partendo da un font Font esistente
        Public Sub New(ByVal dev As DeviceDX, ByVal font As System.Drawing.Font)
            m_myFont = New Direct3D.Font(dev.device, font)
        End Sub

        'disegna una stringa sullo schermo
        'x e y sono le coordinate dell'angolo superiore sinistro della area di disegno della stringa
        Public Sub DrawString(ByVal text As String, ByVal x As Integer, ByVal y As Integer, ByVal color As System.Drawing.Color)
            ' Passing Nothing as the sprite lets the font draw with its own internal sprite. Call
            ' this inside BeginScene and EndScene.
            m_myFont.DrawText(Nothing, text, x, y, color)
        End Sub

        'disegna una stringa sullo schermo
        'rect e' l'area di disegno della stringa, format la formattazione del testo
        Public Sub DrawString(ByVal text As String, ByVal rect As Rectangle, ByVal format As DrawTextFormat, ByVal color As System.Drawing.Color)
            m_myFont.DrawText(Nothing, text, rect, format, color)
        End Sub

        Protected Overrides Sub Finalize()
            m_myFont.Dispose()
        End Sub

        ''' <summary>
        ''' Releases the font immediately instead of waiting for garbage collection.
        ''' </summary>
        Public Sub Dispose()
            m_myFont.Dispose()
        End Sub
    End Class
End Namespace
