''' <summary>
''' Provides two see-through labels. TransparentLabel1 relies on WinForms transparent BackColor
''' support with ResizeRedraw, and its background override only calls the base.
''' </summary>
Public Class TransparentLabel1
    Inherits Label
    Sub New()
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Me.BackColor = Color.Transparent

    End Sub
    Protected Overrides Sub OnPaintBackground(ByVal pevent As PaintEventArgs)
        MyBase.OnPaintBackground(pevent)
    End Sub
End Class
''' <summary>
''' Uses the window-style approach instead: WS_EX_TRANSPARENT, the Opaque style, no background
''' paint, and painting routed through Trasparenza.DisegnaSotto.
''' </summary>
Public Class TransparentLabel
    Inherits Label

    Sub New()
        Me.SetStyle(ControlStyles.Opaque, True)
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, False)
    End Sub
    
    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            ' turn on WS_EX_TRANSPARENT
            cp.ExStyle = cp.ExStyle Or &H20
            Return cp
        End Get
    End Property

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Trasparenza.DisegnaSotto(Me, e, AddressOf InvokePaintBackground, AddressOf InvokePaint)
        MyBase.OnPaint(e)
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal pevent As System.Windows.Forms.PaintEventArgs)
    End Sub
End Class
