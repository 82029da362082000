' Stand-in for VbPowerPack.BlendPanel (the PowerPack can't be had here), compiled into RSSBuild.
' Only what RSSBuild uses: a Panel whose background is a vertical blend from white at the top
' to its BackColor at the bottom.
Namespace VbPowerPack

    Public Class BlendPanel
        Inherits System.Windows.Forms.Panel

        Public Sub New()
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
        End Sub

        Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
            If ClientRectangle.Width = 0 OrElse ClientRectangle.Height = 0 Then Return
            Using brush As New Drawing2D.LinearGradientBrush(ClientRectangle, Color.White, BackColor, Drawing2D.LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(brush, ClientRectangle)
            End Using
        End Sub

    End Class

End Namespace
