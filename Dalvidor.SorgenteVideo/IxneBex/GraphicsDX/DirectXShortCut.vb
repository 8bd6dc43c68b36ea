' Turns on Direct3D lighting and sets fixed-function light slot 0 as a directional light,
' overwriting whatever light slot 0 held before. The direction is normalized before use, and the
' same colour is used for both diffuse and specular.
Imports Microsoft.VisualBasic
Imports System
Imports System.Drawing
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Namespace IxneBex.GraphicsDX

Public Class DirectXShortCut
	Public Shared Sub SetDirectionalLight(ByVal dev As DeviceDX, ByVal light As Vector3, ByVal specularEnable As Boolean, ByVal color As Color)
		dev.device.RenderState.Lighting = True
		dev.device.RenderState.SpecularEnable = specularEnable

		dev.device.Lights(0).Type = LightType.Directional

		Dim lightDirection As Vector3 = light
		' Normalizing here lets callers pass any non-zero vector, for example (0, -5, 0) becomes
		' (0, -1, 0).
		lightDirection.Normalize()
		dev.device.Lights(0).Direction = lightDirection

		dev.device.Lights(0).Diffuse = color
		dev.device.Lights(0).Specular = color
		dev.device.Lights(0).Enabled = True
		' Update commits the changed light settings to the device.
		dev.device.Lights(0).Update()
	End Sub

End Class
End Namespace
