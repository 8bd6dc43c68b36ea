' Stand-in for the ColorConstants of Visual Basic PowerPacks' VB6 printing compatibility
' (Microsoft.VisualBasic.PowerPacks, Windows-only, not served), compiled into Dalvidor.SorgenteVideo: only vbWhite,
' the colour (a COLORREF) that RecodingVideo gives its caption.
Namespace Global.Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6
    Public Module ColorConstants
        Public Const vbWhite As Integer = &HFFFFFF
    End Module
End Namespace
