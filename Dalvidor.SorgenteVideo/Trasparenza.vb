''' <summary>
''' What WS_EX_TRANSPARENT asks of Windows, done by the control itself where a child window has
''' nothing beneath it (X11 under Mono): before the control paints, its parent and the siblings
''' beneath it paint its area. The control hands in its own InvokePaintBackground and InvokePaint.
''' </summary>
Friend Module Trasparenza
    Friend Sub DisegnaSotto(ByVal c As Control, ByVal e As PaintEventArgs, ByVal sfondo As Action(Of Control, PaintEventArgs), ByVal disegno As Action(Of Control, PaintEventArgs))
        If c.Parent Is Nothing Then Return
        Dim sotto As New List(Of Control) From {c.Parent}
        For i As Integer = c.Parent.Controls.Count - 1 To c.Parent.Controls.GetChildIndex(c) + 1 Step -1
            If c.Parent.Controls(i).Visible AndAlso c.Parent.Controls(i).Bounds.IntersectsWith(c.Bounds) Then sotto.Add(c.Parent.Controls(i))
        Next
        For Each s As Control In sotto
            ' The parent's coordinates start at its client area, a sibling's at its own location in it.
            Dim origine As Point = If(s Is c.Parent, Point.Empty, s.Location)
            Dim stato As Drawing2D.GraphicsState = e.Graphics.Save()
            e.Graphics.TranslateTransform(origine.X - c.Left, origine.Y - c.Top)
            e.Graphics.IntersectClip(New Rectangle(Point.Empty, s.ClientSize))
            Dim pe As New PaintEventArgs(e.Graphics, New Rectangle(e.ClipRectangle.X + c.Left - origine.X, e.ClipRectangle.Y + c.Top - origine.Y, e.ClipRectangle.Width, e.ClipRectangle.Height))
            sfondo(s, pe)
            disegno(s, pe)
            e.Graphics.Restore(stato)
        Next
    End Sub
End Module
