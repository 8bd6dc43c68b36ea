' Wraps a Direct3D effect file and a render-to-texture target. EffectDX loads the effect and
' selects technique 0 straight away, so it can be drawn without further setup. Its other members
' pass calls through to the effect. Drawing follows the effect's order: Begin, then BeginPass and
' EndPass for each pass, then End. Values set inside a pass must be committed with UpdateParameter
' before drawing. RenderToTexture keeps a render-target texture, surface level 0 of that texture
' and a RenderToSurface helper. Begin and End bracket the drawing into that surface. Reset
' disposes all three, and Restore creates them again on a device.
Imports Microsoft.VisualBasic
Imports System
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Imports Dalvidor.SorgenteVideo.IxneBex.GraphicsDX

Namespace IxneBex.GraphicsDX

Public Class EffectDX

#Region "data"

	''' <summary>
	''' The loaded effect, shared by every method of the class.
	''' </summary>
	Private myEffect As Effect
	''' <summary>
	''' Handle of the technique that was last applied to the effect.
	''' </summary>
	Private technique As EffectHandle

#End Region

#Region "properties"

	Public ReadOnly Property Effect() As Effect
		Get
			Return myEffect
                End Get
	End Property
#End Region

#Region "constructor"

	''' <summary>
	''' Compile messages come back in [error]. When they are not empty, the constructor returns
	''' before choosing a technique, so technique stays Nothing.
	''' </summary>
	Public Sub New(ByVal dev As DeviceDX, ByVal pathFile As String, ByRef [error] As String)
        myEffect = Effect.FromFile(dev.device, pathFile, Nothing, Nothing, "", _
        ShaderFlags.None, Nothing, [error])
        If [error] <> "" Then
            Return
        End If
        technique = myEffect.GetTechnique(0)
        myEffect.Technique = technique
    End Sub

    ''' <summary>
    ''' This overload has no error output, so a failed load surfaces only as whatever exception
    ''' Effect.FromFile raises.
    ''' </summary>
    Public Sub New(ByVal dev As DeviceDX, ByVal pathFile As String)
        myEffect = Effect.FromFile(dev.device, pathFile, Nothing, "", ShaderFlags.None, _
        Nothing)
        technique = myEffect.GetTechnique(0)
        myEffect.Technique = technique
	End Sub

#End Region

#Region "method"

	''' <summary>
	''' Sends values that were set during an active pass to the device. Without this call, those
	''' values only take effect at the next BeginPass.
	''' </summary>
	Public Sub UpdateParameter()
		myEffect.CommitChanges()
	End Sub

	''' <summary>
	''' Uses a Nothing parent, so the lookup covers top-level parameters, by name or by index.
	''' </summary>
	Public Function GetHandle(ByVal name As String) As EffectHandle
        Return myEffect.GetParameter(Nothing, name)
    End Function
    Public Function GetHandle(ByVal index As Integer) As EffectHandle
        Return myEffect.GetParameter(Nothing, index)
    End Function

	''' <summary>
	''' Looks up a top-level parameter by its semantic annotation rather than by its name.
	''' </summary>
	Public Function GetHandleBySemantic(ByVal name As String) As EffectHandle
		Return myEffect.GetParameterBySemantic(Nothing, name)
	End Function

	Public Function GetDescription() As EffectDescription
		Return myEffect.Description
	End Function

	Public Function GetParameterDescription(ByVal handle As EffectHandle) As ParameterDescription
		Return myEffect.GetParameterDescription(handle)
	End Function

    ''' <summary>
    ''' Keeps the field and the effect pointing at the same technique, so later reads of technique
    ''' match what is being drawn.
    ''' </summary>
    Public Sub SetTechnique(ByVal technique As EffectHandle)
        Me.technique = technique
        myEffect.Technique = technique
    End Sub

    ''' <summary>
    ''' Resolves the name to a handle and then reuses the handle overload.
    ''' </summary>
    Public Sub SetTechnique(ByVal name As String)
        technique = myEffect.GetTechnique(name)
        SetTechnique(technique)
    End Sub

    Public Function GetTechnique(ByVal name As String) As EffectHandle
        Return myEffect.GetTechnique(name)
    End Function
    Public Function GetTechnique(ByVal index As Integer) As EffectHandle
        Return myEffect.GetTechnique(index)
    End Function
    ''' <summary>
    ''' Begin(0) uses the default flags, so the effect saves and restores device state around the
    ''' technique.
    ''' </summary>
    Public Sub Begin()
        myEffect.Begin(0)
    End Sub
    Public Sub [End]()
        myEffect.[End]()
    End Sub
    ''' <summary>
    ''' i must be below the pass count of the current technique.
    ''' </summary>
    Public Sub BeginPass(ByVal i As Integer)
        myEffect.BeginPass(i)
    End Sub
    Public Sub EndPass()
        myEffect.EndPass()
    End Sub
    Public Sub SetValue(ByVal handle As EffectHandle, ByVal value As BaseTexture)
        myEffect.SetValue(handle, value)
    End Sub
    Public Sub SetValue(ByVal handle As EffectHandle, ByVal value As Boolean)
        myEffect.SetValue(handle, value)
    End Sub
    Public Sub SetValue(ByVal handle As EffectHandle, ByVal value As Integer)
        myEffect.SetValue(handle, value)
    End Sub
    Public Sub SetValue(ByVal handle As EffectHandle, ByVal value As Single)
        myEffect.SetValue(handle, value)
    End Sub
    Public Sub SetValue(ByVal handle As EffectHandle, ByVal value As Boolean())
        myEffect.SetValue(handle, value)
    End Sub
    Public Sub SetValue(ByVal handle As EffectHandle, ByVal value As Integer())
        myEffect.SetValue(handle, value)
    End Sub
    Public Sub SetValue(ByVal handle As EffectHandle, ByVal value As Single())
        myEffect.SetValue(handle, value)
    End Sub
    Public Sub SetValue(ByVal handle As EffectHandle, ByVal value As Vector4)
        myEffect.SetValue(handle, value)
    End Sub
    Public Sub SetValue(ByVal handle As EffectHandle, ByVal value As Vector4())
        myEffect.SetValue(handle, value)
    End Sub

#End Region

End Class

''' <summary>
''' Pairs a render-target texture with a RenderToSurface, so a scene drawn between Begin and End
''' ends up in Target and can then be used as a texture.
''' </summary>
Public Class RenderToTexture

#Region "data"

    ''' <summary>
    ''' Lives in Pool.Default, which is why it must be released in Reset and built again in Restore.
    ''' </summary>
    Private m_target As Texture
    Private surface As Surface
    Private m_renderToSurf As RenderToSurface
    ''' <summary>
    ''' Gives the size used by Begin and by Restore.
    ''' </summary>
    Private viewport As Viewport
    Private targetFormat As Format
    Private useDepth As Boolean
    Private depthFormat As DepthFormat

#End Region

#Region "properties"

    Public ReadOnly Property Target() As Texture
        Get
            Return m_target
                End Get
    End Property
    Public ReadOnly Property RenderToSurf() As RenderToSurface
        Get
            Return m_renderToSurf
                End Get
    End Property

#End Region

#Region "private method"

    ''' <summary>
    ''' The texture has a single mip level, so surface level 0 is the whole render target. The
    ''' RenderToSurface must use the same size and format as that texture.
    ''' </summary>
    Private Sub CreateSurfaces(ByVal dev As DeviceDX, ByVal width As Integer, ByVal height As Integer, ByVal format As Format, ByVal useDepth As Boolean, ByVal depthFormat As DepthFormat)
        m_target = New Texture(dev.device, width, height, 1, Usage.RenderTarget, format, Pool.Default)
        surface = m_target.GetSurfaceLevel(0)
        m_renderToSurf = New RenderToSurface(dev.device, width, height, format, useDepth, depthFormat)
    End Sub

#End Region

#Region "method"

    ''' <summary>
    ''' Draw calls made after this go into the texture surface instead of the back buffer.
    ''' </summary>
    Public Sub Begin()
        m_renderToSurf.BeginScene(surface, viewport)
    End Sub

    Public Sub [End]()
        ' Filter.None means no filtering is applied when the scene is finished.
        m_renderToSurf.EndScene(Filter.None)
    End Sub

    ''' <summary>
    ''' Releases the surface first, then the helper, then the texture. After this, Begin must not be
    ''' called until Restore has run.
    ''' </summary>
    Public Sub Reset()
        surface.Dispose()
        m_renderToSurf.Dispose()
        m_target.Dispose()
    End Sub

    ''' <summary>
    ''' Rebuilds the surfaces from the stored viewport size, target format and depth settings.
    ''' </summary>
    Public Sub Restore(ByVal dev As DeviceDX)
        CreateSurfaces(dev, viewport.Width, viewport.Height, targetFormat, useDepth, depthFormat)
    End Sub

#End Region

End Class
End Namespace
