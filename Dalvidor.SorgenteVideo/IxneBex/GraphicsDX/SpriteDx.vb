' Wraps a Direct3D sprite built on a DeviceDX's device, draws textures through it at given
' positions, and disposes the sprite on finalization.
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Namespace IxneBex.GraphicsDX
    Public Class SpriteDx
        Private m_sprite As Sprite

        Public ReadOnly Property Sprite() As Sprite
            Get
                Return m_sprite
            End Get
        End Property
        Public Sub New(ByVal dev As DeviceDX)
            m_sprite = New Sprite(dev.device)
        End Sub

        Public Sub DrawTexture(ByVal tex As Texture, ByVal x As Single, ByVal y As Single, ByVal color As System.Drawing.Color)
            ' A zero center puts the texture's top-left corner at (x, y), and the color is passed
            ' as packed ARGB.
            m_sprite.Draw(tex, New Vector3(0, 0, 0), New Vector3(x, y, 0), color.ToArgb)
        End Sub

        Protected Overrides Sub Finalize()
            m_sprite.Dispose()
        End Sub

    End Class
End Namespace
