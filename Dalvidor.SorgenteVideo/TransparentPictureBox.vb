''' <summary>
''' A PictureBox made see-through by WS_EX_TRANSPARENT, the Opaque style and an empty
''' OnPaintBackground, with painting routed through Trasparenza.DisegnaSotto before the base
''' OnPaint.
''' </summary>
Public Class TransparentPictureBox
    Inherits PictureBox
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
