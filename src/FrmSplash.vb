''' <summary>
''' Shows a borderless 520×340 splash window, centred and kept on top, clipped to rounded corners
''' when it loads. OnPaint redraws everything on each paint: a diagonal gradient between the two
''' shared colours, an accent line, the logo, then centred text. A running vertical offset stacks
''' the product name and tagline below the logo. The top colour is also the back colour, so areas
''' not yet painted match the gradient's start.
''' </summary>
Public Class FrmSplash
    Inherits Form

    Private ReadOnly _couleurHaut As Color = Color.FromArgb(12, 22, 74)
    Private ReadOnly _couleurBas As Color = Color.FromArgb(30, 52, 140)
    Private ReadOnly _accent As Color = Color.FromArgb(90, 130, 245)

    Public Sub New()
        FormBorderStyle = FormBorderStyle.None
        StartPosition = FormStartPosition.CenterScreen
        Size = New Size(520, 340)
        ShowInTaskbar = False
        TopMost = True
        DoubleBuffered = True
        BackColor = _couleurHaut
    End Sub

    Private Sub FrmSplash_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Clips the window to a rounded path with a 22-pixel radius, using the size the
            ' constructor set. Any exception is swallowed, so the window then stays rectangular.
            Using gp = CheminArrondi(New Rectangle(0, 0, Width, Height), 22)
                Region = New Region(gp)
            End Using
        Catch
        End Try
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g = e.Graphics
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        g.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit

        Dim r As New Rectangle(0, 0, Width, Height)
        Using br As New Drawing2D.LinearGradientBrush(r, _couleurHaut, _couleurBas, 55.0F)
            g.FillRectangle(br, r)
        End Using

        ' Liseré décoratif
        Using p As New Pen(_accent, 3.0F)
            g.DrawLine(p, 40, Height - 58, Width - 40, Height - 58)
        End Using

        ' Logo
        Dim logo = AppAssets.Logo
        ' This start position is used only when there is no logo.
        Dim yTexte As Integer = 40
        If logo IsNot Nothing Then
            Dim cadreMax As Integer = 150
            ' Scales the logo to fit a 150-pixel square and keeps its aspect ratio, enlarging
            ' small logos too. A 300×100 logo gives min(0.5, 1.5) = 0.5, so it is drawn at 150×50,
            ' and the text starts at 34 + 50 + 6 = 90.
            Dim ratio = Math.Min(cadreMax / logo.Width, cadreMax / logo.Height)
            Dim w As Integer = CInt(logo.Width * ratio)
            Dim h As Integer = CInt(logo.Height * ratio)
            Dim x As Integer = (Width - w) \ 2
            g.DrawImage(logo, x, 34, w, h)
            yTexte = 34 + h + 6
        End If

        Using ft As New Font("Segoe UI", 30.0F, FontStyle.Bold)
            Using brT As New SolidBrush(Color.White)
                Dim sz = g.MeasureString("BrasavanPrint", ft)
                g.DrawString("BrasavanPrint", ft, brT, (Width - sz.Width) / 2.0F, yTexte)
                ' Moves down by the title's measured height so the tagline starts below it.
                yTexte += CInt(sz.Height)
            End Using
        End Using
        Using fs As New Font("Segoe UI", 11.0F)
            Using brS As New SolidBrush(Color.FromArgb(190, 205, 240))
                Dim sz = g.MeasureString("Gestion imprimerie & librairie", fs)
                g.DrawString("Gestion imprimerie & librairie", fs, brS, (Width - sz.Width) / 2.0F, yTexte + 2)
            End Using
        End Using
        Using fc As New Font("Segoe UI", 8.5F)
            Using brC As New SolidBrush(Color.FromArgb(150, 170, 215))
                Dim copy = "© 2026 PrideLix BF  —  Chargement…"
                Dim sz = g.MeasureString(copy, fc)
                g.DrawString(copy, fc, brC, (Width - sz.Width) / 2.0F, Height - 44)
            End Using
        End Using
    End Sub

    Private Shared Function CheminArrondi(r As Rectangle, rayon As Integer) As Drawing2D.GraphicsPath
        Dim gp As New Drawing2D.GraphicsPath()
        ' The diameter is the size of each corner's bounding square. The four quarter arcs run
        ' clockwise from the top-left corner, and CloseFigure joins them with the straight edges.
        Dim d = rayon * 2
        gp.AddArc(r.X, r.Y, d, d, 180.0F, 90.0F)
        gp.AddArc(r.Right - d, r.Y, d, d, 270.0F, 90.0F)
        gp.AddArc(r.Right - d, r.Bottom - d, d, d, 0.0F, 90.0F)
        gp.AddArc(r.X, r.Bottom - d, d, d, 90.0F, 90.0F)
        gp.CloseFigure()
        Return gp
    End Function

End Class
