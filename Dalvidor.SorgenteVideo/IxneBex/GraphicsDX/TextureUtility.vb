Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Namespace IxneBex.GraphicsDX
    Public Class TextureUtility
        'Crea una nuova texture a partire filename (la proprieta usage e' DEFAULT,il formato e'DEFAULT)
        'qualunque texture formata da un file puo essere letta da questa classe
        Public Shared Function CreateTexture2D(ByVal dev As DeviceDX, ByVal filename As String) As Texture
            ' Size, mip levels and format are read from the file. The texture is placed in
            ' Pool.Managed, so it survives a device reset.
            Return TextureLoader.FromFile(dev.device, filename)
        End Function

        'Crea una nuova texture a partire da uno stream dove readB e' il  numero di bytes che verranno letti dallo stream
        'Consente di creare una texture da file zippati 
        Public Shared Function CreateTexture2D(ByVal dev As DeviceDX, ByVal stream As System.IO.Stream, ByVal readB As Integer) As Texture
            ' readB bytes are read starting from the stream's current position.
            Return TextureLoader.FromStream(dev.device, stream, readB)
        End Function

        'utilizzo di color key
        'una color key ci permette di eliminare un determinato color dalla texture che stiamo caricando 
        ' se e' 0 abbiamo spazii colorati in nero 0xffffffff trasparente
        Public Shared Function CreateTexture2D(ByVal dev As DeviceDX, ByVal filename As String, ByVal colorKey As System.Drawing.Color) As Texture
            ' Width and height of 0 take the file's size, 1 means no mip levels, and Filter.None
            ' loads the image without scaling. Pixels equal to colorKey become transparent black.
            ' The key is compared as full ARGB, so an opaque key like Color.Magenta (&HFFFF00FF)
            ' matches opaque pixels.
            Return TextureLoader.FromFile(dev.device, filename, 0, 0, 1, Usage.None, _
            Format.Unknown, Pool.Managed, Filter.None, Filter.None, colorKey.ToArgb)
        End Function


        'Texture Cubiche: Consistono in 6 immagini quadrate per ciascuna faccia del cubo la texture dovra essere vista 
        'dall'esterno con un angolo adeguato
        'qualunque tipo di texture caricata da file puo' essere utilizzata con questo metodo
        Public Shared Function CreateCubeTexture(ByVal dev As DeviceDX, ByVal filename As String) As CubeTexture
            Return TextureLoader.FromCubeFile(dev.device, filename)
        End Function


        'Volume Textures:consistono in volumi tridimensionali e utilizzano le operazioni di interpolazioni per renderizzare una texture
        'permettendo al tempo stesso una certa profondita immagini 3d
        'qualunque texture puo essere letta da file puo' essere utilizzata con questo metodo
        Public Shared Function CreateVolumeTexture(ByVal dev As DeviceDX, ByVal filename As String) As VolumeTexture
            Return TextureLoader.FromVolumeFile(dev.device, filename)
        End Function


        'Indirizzamento dati nelle texture, metodo veloce, per i metodi di "scrittura" su texture
        ' Restituisce i pixel della texture come matrice, in base al formato della texture bisognera utilizzare il tipo adatto
        Public Shared Function LockPixel(Of T As Structure)(ByVal texture As Texture, ByVal rect As System.Drawing.Rectangle) As T(,)
            ' Locks level 0 and returns a Width x Height array. T must have the size of one pixel
            ' in the texture format, for example Integer for X8R8G8B8. Every lock must be followed
            ' by Unlock.
            Return DirectCast(texture.LockRectangle(GetType(T), 0, rect, LockFlags.None, New Integer() {rect.Width, rect.Height}), T(,))
        End Function

        Public Shared Function LockPixel(Of T As Structure)(ByVal texture As CubeTexture, ByVal rect As System.Drawing.Rectangle, ByVal face As CubeMapFace) As T(,)
            ' The old contents of the face are kept while it is locked.
            Return DirectCast(texture.LockRectangle(GetType(T), face, 0, LockFlags.None, New Integer() {rect.Width, rect.Height}), T(,))
        End Function

        'Come detto sopra i lock dei buffer devono essere 'rilasciati'
        Public Shared Sub Unlock(ByVal tex As Texture)
            ' Level 0, the same level LockPixel locks.
            tex.UnlockRectangle(0)
        End Sub

        Public Shared Sub Unlock(ByVal tex As CubeTexture, ByVal face As CubeMapFace)
            tex.UnlockRectangle(face, 0)
        End Sub

        Public Shared Sub Unlock(ByVal tex As VolumeTexture)
            tex.UnlockBox(0)
        End Sub


        'Creazione di una nuova texture a partire da una width e da una height
        Public Shared Function CreateColoredTexture(ByVal dev As Device, ByVal width As Integer, ByVal height As Integer, ByVal color As Integer) As Texture
            ' A single level in Pool.Managed, so the texture survives a device reset.
            Dim newTexture As Texture = New Texture(dev, width, height, 1, Usage.None, Format.X8R8G8B8, Pool.Managed)
            Dim x As Integer, y As Integer
            Dim textureData As Integer(,) = LockPixel(Of Integer)(newTexture, New Rectangle(0, 0, width, height))
            'Con i cicli for colorati la texture
            For x = 0 To width - 1
                For y = 0 To height - 1
                    ' color is a packed ARGB value, for example &HFFFF0000 for red. With X8R8G8B8
                    ' the top byte is ignored.
                    textureData(x, y) = color
                Next y
            Next x
            'viene sbloccata la superficie (unlock di una TEXTURE UNICAMENTE 1)
            Unlock(newTexture)
            Return newTexture

        End Function


    End Class

End Namespace
