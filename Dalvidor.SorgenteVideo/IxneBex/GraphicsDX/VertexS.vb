' Vertex layouts for Direct3D. VertexS holds a position, a normal and one texture coordinate.
' BumpVertexS adds a tangent and a binormal for bump mapping. Sequential layout keeps the fields
' in declaration order, so the byte offsets in each element array match the structure in memory.
Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D

Namespace IxneBex.GraphicsDX

<StructLayout(LayoutKind.Sequential)> _
Public Structure VertexS

	Public position As Vector3
	Public normal As Vector3
	Public texture0 As Vector2

	Public Shared ReadOnly Property Format() As VertexFormats
		Get
			' Fixed-function format flags that match the field order of VertexS: position, normal,
			' then one 2D texture set.
			Return VertexFormats.Position Or VertexFormats.Normal Or VertexFormats.Texture1
		End Get
	End Property

	Public Shared ReadOnly Property GetVertexElements() As VertexElement()

		Get
			' Each Float3 takes 12 bytes, so the offsets are 0, 12 and 24, and the Float2 ends at
			' byte 32, which is the vertex stride. VertexDeclarationEnd marks the end of the
			' array.
			Return New VertexElement() { _
				New VertexElement(0, 0, DeclarationType.Float3, DeclarationMethod.Default, DeclarationUsage.Position, 0), _
				New VertexElement(0, 12, DeclarationType.Float3, DeclarationMethod.Default, DeclarationUsage.Normal, 0), _
				New VertexElement(0, 24, DeclarationType.Float2, DeclarationMethod.Default, DeclarationUsage.TextureCoordinate, 0), _
				VertexElement.VertexDeclarationEnd _
				}
		End Get
	End Property

End Structure

<StructLayout(LayoutKind.Sequential)> _
Public Structure BumpVertexS

	Public position As Vector3
	Public normal As Vector3
	Public tangent As Vector3
	Public binormal As Vector3
	Public texture0 As Vector2

	Public Shared ReadOnly Property GetVertexElements() As VertexElement()

		Get
			' The offsets step by 12 bytes for each Float3 (0, 12, 24, 36). The Float2 at 48 ends
			' at byte 56, the BumpVertexS stride.
			Return New VertexElement() { _
				New VertexElement(0, 0, DeclarationType.Float3, DeclarationMethod.Default, DeclarationUsage.Position, 0), _
				New VertexElement(0, 12, DeclarationType.Float3, DeclarationMethod.Default, DeclarationUsage.Normal, 0), _
				New VertexElement(0, 24, DeclarationType.Float3, DeclarationMethod.Default, DeclarationUsage.Tangent, 0), _
				New VertexElement(0, 36, DeclarationType.Float3, DeclarationMethod.Default, DeclarationUsage.BiNormal, 0), _
				New VertexElement(0, 48, DeclarationType.Float2, DeclarationMethod.Default, DeclarationUsage.TextureCoordinate, 0), _
				VertexElement.VertexDeclarationEnd _
				}
		End Get
	End Property

End Structure
End Namespace
