' Stand-in for System.Windows.Forms.DataVisualization (Mono ships that assembly with ChartAreas.Add,
' Series.Add, the data points and BeginInit unimplemented): only the types and members that
' EvnoFen's screens use, drawn with GDI+ — column, bar, line and pie charts, titles, legends,
' value labels and the #VALX / #VAL / #PERCENT label keywords.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Namespace System.Windows.Forms.DataVisualization.Charting

    Public Enum SeriesChartType
        Point
        Line
        Spline
        Bar
        Column
        Area
        Pie
        Doughnut
    End Enum

    Public Enum MarkerStyle
        None
        Square
        Circle
        Diamond
        Triangle
        Cross
    End Enum

    Public Enum Docking
        Top
        Right
        Bottom
        Left
    End Enum

    ''' <summary>Collection that repaints its chart whenever an item is added, replaced or removed.</summary>
    Public Class ChartCollection(Of T)
        Inherits Collection(Of T)

        Private ReadOnly _nom As Func(Of T, String)
        Friend Chart As Chart
        Friend Serie As Series

        Friend Sub New(nom As Func(Of T, String))
            _nom = nom
        End Sub

        Default Public Overloads ReadOnly Property Item(name As String) As T
            Get
                ' A name that matches nothing throws InvalidOperationException from First here,
                ' where the library's named collections throw ArgumentException.
                Return Me.First(Function(x) _nom(x) = name)
            End Get
        End Property

        Private Sub Changer(item As T)
            If TypeOf item Is Series Then DirectCast(CObj(item), Series).Chart = Chart
            Dim c = If(Chart, Serie?.Chart)
            c?.Invalidate()
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As T)
            MyBase.InsertItem(index, item)
            Changer(item)
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As T)
            MyBase.SetItem(index, item)
            Changer(item)
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            Changer(Nothing)
        End Sub

        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            Changer(Nothing)
        End Sub
    End Class

    Public Class Title
        Public Property Text As String = ""
        Public Property Docking As Docking = Docking.Top
        Public Property Font As New Font("Segoe UI", 10, FontStyle.Bold)
        Public Property ForeColor As Color = Color.Black

        Public Sub New()
        End Sub

        Public Sub New(text As String)
            Me.Text = text
        End Sub

        Public Sub New(text As String, docking As Docking, font As Font, color As Color)
            Me.Text = text : Me.Docking = docking : Me.Font = font : ForeColor = color
        End Sub
    End Class

    Public Class Legend
        Public Property Name As String = ""
        Public Property Title As String = ""
        Public Property TitleFont As New Font("Segoe UI", 8, FontStyle.Bold)
        Public Property Docking As Docking = Docking.Right

        Public Sub New()
        End Sub

        Public Sub New(name As String)
            Me.Name = name
        End Sub
    End Class

    Public Class LabelStyle
        Public Property Format As String = ""
    End Class

    Public Class Axis
        Public Property Title As String = ""
        Public Property TitleFont As New Font("Segoe UI", 8)
        Public Property Interval As Double
        Public ReadOnly Property LabelStyle As New LabelStyle()
    End Class

    Public Class ChartArea
        Public Property Name As String = ""
        Public Property BackColor As Color = Color.Empty
        Public ReadOnly Property AxisX As New Axis()
        Public ReadOnly Property AxisY As New Axis()

        Public Sub New()
        End Sub

        Public Sub New(name As String)
            Me.Name = name
        End Sub
    End Class

    Public Class DataPoint
        Public Property XValue As Double
        Public Property YValues As Double() = {0}
        Public Property AxisLabel As String = ""
        Public Property Color As Color = Color.Empty
    End Class

    Public Class DataPointCollection
        Inherits ChartCollection(Of DataPoint)

        Friend Sub New(serie As Series)
            MyBase.New(Function(p) p.AxisLabel)
            Me.Serie = serie
        End Sub

        ''' <summary>A text X becomes the point's axis label; a number is its X value.</summary>
        Public Function AddXY(xValue As Object, ParamArray yValue As Object()) As Integer
            Dim p As New DataPoint With {.YValues = yValue.Select(Function(v) If(v Is Nothing OrElse IsDBNull(v), 0.0, Convert.ToDouble(v))).ToArray()}
            If TypeOf xValue Is String Then
                p.AxisLabel = CStr(xValue) : p.XValue = Count + 1
            ElseIf xValue IsNot Nothing AndAlso Not IsDBNull(xValue) Then
                p.XValue = Convert.ToDouble(xValue)
            End If
            Add(p)
            Return Count - 1
        End Function
    End Class

    Public Class Series
        Public Property Name As String = ""
        Public Property ChartType As SeriesChartType = SeriesChartType.Column
        Public Property XValueMember As String = ""
        Public Property YValueMembers As String = ""
        Public Property IsValueShownAsLabel As Boolean
        Public Property LabelFormat As String = ""
        Public Property Label As String = ""
        Public Property LegendText As String = ""
        Public Property IsVisibleInLegend As Boolean = True
        Public Property Color As Color = Color.Empty
        Public Property Font As New Font("Segoe UI", 8)
        Public Property BorderWidth As Integer = 1
        Public Property MarkerStyle As MarkerStyle = MarkerStyle.None
        Public Property MarkerSize As Integer = 5
        Public Property MarkerColor As Color = Color.Empty
        Public ReadOnly Property Points As DataPointCollection
        Friend Chart As Chart

        Public Sub New()
            Points = New DataPointCollection(Me)
        End Sub

        Public Sub New(name As String)
            Me.New()
            Me.Name = name
        End Sub
    End Class

    Public Class Chart
        Inherits Control
        Implements ISupportInitialize

        ''' <summary>
        ''' These colours differ from the library's default BrightPastel palette, so series and
        ''' slices come out in other colours than with the real chart.
        ''' </summary>
        Private Shared ReadOnly Palette As Color() = {
            Color.FromArgb(52, 152, 219), Color.FromArgb(46, 204, 113), Color.FromArgb(155, 89, 182),
            Color.FromArgb(241, 196, 15), Color.FromArgb(230, 126, 34), Color.FromArgb(231, 76, 60),
            Color.FromArgb(26, 188, 156), Color.FromArgb(149, 165, 166)}

        Public ReadOnly Property Series As New ChartCollection(Of Series)(Function(s) s.Name)
        Public ReadOnly Property ChartAreas As New ChartCollection(Of ChartArea)(Function(a) a.Name)
        Public ReadOnly Property Legends As New ChartCollection(Of Legend)(Function(l) l.Name)
        Public ReadOnly Property Titles As New ChartCollection(Of Title)(Function(t) t.Text)
        Public Property DataSource As Object

        Public Sub New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or
                     ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
            BackColor = Color.White
            Series.Chart = Me : ChartAreas.Chart = Me : Legends.Chart = Me : Titles.Chart = Me
        End Sub

        ''' <summary>
        ''' Empty in this stub; the library's Chart holds back layout and repainting between
        ''' BeginInit and EndInit, while this stub repaints after each collection change.
        ''' </summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ''' <summary>Fills each series from DataSource (a DataTable, a DataView or a list) through its X and Y members.</summary>
        Public Sub DataBind()
            Dim lignes As IEnumerable = If(TypeOf DataSource Is DataTable, DirectCast(DataSource, DataTable).DefaultView, TryCast(DataSource, IEnumerable))
            For Each s In Series
                s.Points.Clear()
                If lignes Is Nothing OrElse s.YValueMembers = "" Then Continue For
                For Each r In lignes
                    ' YValueMembers is used as a single member name, so a comma-separated list of
                    ' Y members, which the library splits into several Y values, fails here.
                    s.Points.AddXY(If(s.XValueMember = "", Nothing, Valeur(r, s.XValueMember)), Valeur(r, s.YValueMembers))
                Next
            Next
            Invalidate()
        End Sub

        Private Shared Function Valeur(ligne As Object, membre As String) As Object
            If TypeOf ligne Is DataRowView Then Return DirectCast(ligne, DataRowView)(membre)
            Return TypeDescriptor.GetProperties(ligne)(membre)?.GetValue(ligne)
        End Function

        ' ── Dessin ──────────────────────────────────────────────────────────

        Private Shared Function Libelle(p As DataPoint) As String
            Return If(p.AxisLabel <> "", p.AxisLabel, p.XValue.ToString())
        End Function

        ''' <summary>Replaces the label keywords: #PERCENT{format}, #PERCENT, #VALX, #VALY, #VAL.</summary>
        Friend Shared Function Remplacer(modele As String, s As Series, p As DataPoint) As String
            ' Only #PERCENT (with or without a {format}), #VALX, #VALY and #VAL are replaced;
            ' other library keywords such as #SERIESNAME, #TOTAL or #INDEX stay as literal text.
            Dim total = s.Points.Sum(Function(x) x.YValues(0))
            Dim part = If(total = 0, 0, p.YValues(0) / total)
            Dim texte = Global.System.Text.RegularExpressions.Regex.Replace(modele, "#PERCENT\{(.*?)\}", Function(m) part.ToString(m.Groups(1).Value))
            Return texte.Replace("#PERCENT", part.ToString("P2")).Replace("#VALX", Libelle(p)) _
                        .Replace("#VALY", p.YValues(0).ToString(s.LabelFormat)).Replace("#VAL", p.YValues(0).ToString(s.LabelFormat))
        End Function

        Private Shared Function TexteValeur(s As Series, p As DataPoint) As String
            Return If(s.Label <> "", Remplacer(s.Label, s, p), p.YValues(0).ToString(s.LabelFormat))
        End Function

        Private Function CouleurSerie(s As Series) As Color
            Return If(s.Color.IsEmpty, Palette(Math.Max(0, Series.IndexOf(s)) Mod Palette.Length), s.Color)
        End Function

        Private Shared Function CouleurPoint(s As Series, i As Integer) As Color
            Return If(s.Points(i).Color.IsEmpty, Palette(i Mod Palette.Length), s.Points(i).Color)
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g = e.Graphics
            g.SmoothingMode = SmoothingMode.AntiAlias
            g.Clear(BackColor)
            Dim zone = Rectangle.Inflate(ClientRectangle, -6, -4)

            ' Every title is stacked at the top whatever its Docking, unlike the library, which
            ' places each title on its docked side.
            For Each t In Titles
                Dim h = CInt(g.MeasureString(t.Text, t.Font).Height)
                Using b As New SolidBrush(t.ForeColor)
                    Dim fmt As New StringFormat With {.Alignment = StringAlignment.Center}
                    g.DrawString(t.Text, t.Font, b, New RectangleF(zone.X, zone.Y, zone.Width, h), fmt)
                End Using
                zone = New Rectangle(zone.X, zone.Y + h + 4, zone.Width, zone.Height - h - 4)
            Next

            Dim dessines = Series.Where(Function(s) s.Points.Count > 0).ToList()
            If dessines.Count = 0 OrElse zone.Width < 40 OrElse zone.Height < 30 Then Return

            ' Légende : un élément par point pour un camembert, un par série sinon.
            Dim pie = dessines.FirstOrDefault(Function(s) s.ChartType = SeriesChartType.Pie OrElse s.ChartType = SeriesChartType.Doughnut)
            If Legends.Count > 0 Then
                Dim elements As New List(Of (Texte As String, Couleur As Color))
                If pie IsNot Nothing Then
                    For i = 0 To pie.Points.Count - 1
                        elements.Add((If(pie.LegendText <> "", Remplacer(pie.LegendText, pie, pie.Points(i)), Libelle(pie.Points(i))), CouleurPoint(pie, i)))
                    Next
                Else
                    For Each s In dessines.Where(Function(x) x.IsVisibleInLegend)
                        ' Series entries show Name and ignore LegendText, which the library shows
                        ' instead of the name when it is set.
                        elements.Add((s.Name, CouleurSerie(s)))
                    Next
                End If
                ' Only the first legend is drawn, and its Title and TitleFont are never read here,
                ' while the library draws the legend title.
                zone = DessinerLegende(g, Legends(0), elements, zone)
            End If

            If ChartAreas.Count > 0 AndAlso Not ChartAreas(0).BackColor.IsEmpty Then
                Using b As New SolidBrush(ChartAreas(0).BackColor) : g.FillRectangle(b, zone) : End Using
            End If

            ' Only the first pie-type series is drawn, and a doughnut comes out as a full pie with
            ' no hole, unlike the library's ring.
            If pie IsNot Nothing Then
                DessinerCamembert(g, pie, zone)
            Else
                DessinerAxes(g, dessines, zone)
            End If
        End Sub

        Private Function DessinerLegende(g As Graphics, l As Legend, elements As List(Of (Texte As String, Couleur As Color)), zone As Rectangle) As Rectangle
            If elements.Count = 0 Then Return zone
            Dim h = CInt(Font.GetHeight(g)) + 2
            Dim largeur = CInt(elements.Max(Function(x) g.MeasureString(x.Texte, Font).Width)) + 22
            ' Docking.Left puts the legend on the right side here, unlike the library.
            Dim aDroite = (l.Docking = Docking.Right OrElse l.Docking = Docking.Left)
            Dim x0, y0 As Integer
            If aDroite Then
                largeur = Math.Min(largeur, zone.Width \ 2)
                x0 = zone.Right - largeur : y0 = zone.Y
                zone = New Rectangle(zone.X, zone.Y, zone.Width - largeur - 6, zone.Height)
            Else
                Dim parLigne = Math.Max(1, zone.Width \ Math.Max(1, largeur))
                Dim lignes = CInt(Math.Ceiling(elements.Count / parLigne))
                x0 = zone.X : y0 = zone.Bottom - lignes * h
                zone = New Rectangle(zone.X, zone.Y, zone.Width, zone.Height - lignes * h - 4)
            End If
            ' Texte de la légende dans sa propre couleur (noire), pas dans le ForeColor du graphique
            ' hérité de son conteneur (blanc dans Form1).
            Using b As New SolidBrush(Color.Black)
                For i = 0 To elements.Count - 1
                    Dim x = x0, y = y0 + i * h
                    If Not aDroite Then
                        Dim parLigne = Math.Max(1, (ClientRectangle.Width - 12) \ Math.Max(1, largeur))
                        x = x0 + (i Mod parLigne) * largeur : y = y0 + (i \ parLigne) * h
                    End If
                    Using c As New SolidBrush(elements(i).Couleur) : g.FillRectangle(c, x, y + 3, 12, h - 6) : End Using
                    g.DrawString(elements(i).Texte, Font, b, New RectangleF(x + 16, y, largeur - 16, h))
                Next
            End Using
            Return zone
        End Function

        Private Sub DessinerCamembert(g As Graphics, s As Series, zone As Rectangle)
            Dim total = s.Points.Sum(Function(p) Math.Max(0, p.YValues(0)))
            If total <= 0 Then Return
            Dim d = Math.Min(zone.Width, zone.Height) - 8
            Dim cercle As New Rectangle(zone.X + (zone.Width - d) \ 2, zone.Y + (zone.Height - d) \ 2, d, d)
            Dim angle As Single = -90
            For i = 0 To s.Points.Count - 1
                Dim balayage = CSng(360 * Math.Max(0, s.Points(i).YValues(0)) / total)
                Using b As New SolidBrush(CouleurPoint(s, i)) : g.FillPie(b, cercle, angle, balayage) : End Using
                g.DrawPie(Pens.White, cercle, angle, balayage)
                If s.IsValueShownAsLabel AndAlso balayage > 8 Then
                    Dim milieu = (angle + balayage / 2) * Math.PI / 180
                    Dim texte = TexteValeur(s, s.Points(i))
                    Dim taille = g.MeasureString(texte, s.Font)
                    g.DrawString(texte, s.Font, Brushes.Black,
                                 CSng(cercle.X + d / 2 + Math.Cos(milieu) * d * 0.32 - taille.Width / 2),
                                 CSng(cercle.Y + d / 2 + Math.Sin(milieu) * d * 0.32 - taille.Height / 2))
                End If
                angle += balayage
            Next
        End Sub

        Private Sub DessinerAxes(g As Graphics, dessines As List(Of Series), zone As Rectangle)
            Dim area = If(ChartAreas.Count > 0, ChartAreas(0), New ChartArea())
            Dim horizontal = dessines(0).ChartType = SeriesChartType.Bar
            Dim categories = dessines(0).Points.Select(Function(p) Libelle(p)).ToList()
            ' The value axis always runs from 0 to the largest value with five gridlines and
            ' ignores Interval; negative values get zero length, where the library scales the axis
            ' to include them.
            Dim max = Math.Max(dessines.Max(Function(s) s.Points.Max(Function(p) p.YValues(0))), 0)
            If max = 0 Then max = 1
            Dim hTexte = Font.GetHeight(g)
            ' Only the value axis uses LabelStyle.Format; AxisX.LabelStyle is never read here.
            Dim formatY = area.AxisY.LabelStyle.Format

            ' Marges : libellés de valeurs (ou de catégories pour les barres) à gauche, catégories en bas.
            Dim gauche = If(horizontal,
                            Math.Min(zone.Width \ 3, CInt(categories.Max(Function(c) g.MeasureString(c, Font).Width)) + 6),
                            CInt(g.MeasureString(max.ToString(formatY), Font).Width) + 8)
            If area.AxisY.Title <> "" AndAlso Not horizontal Then gauche += CInt(area.AxisY.TitleFont.GetHeight(g)) + 2
            Dim bas = CInt(hTexte) + 4 + If(area.AxisX.Title <> "", CInt(area.AxisX.TitleFont.GetHeight(g)) + 2, 0)
            Dim trace As New Rectangle(zone.X + gauche, zone.Y + CInt(hTexte), zone.Width - gauche - 8, zone.Height - bas - CInt(hTexte))
            If trace.Width < 10 OrElse trace.Height < 10 Then Return

            ' Quadrillage de la valeur (5 graduations).
            For k = 0 To 4
                Dim v = max * k / 4
                If horizontal Then
                    Dim x = trace.X + CInt(trace.Width * k / 4)
                    g.DrawLine(Pens.Gainsboro, x, trace.Y, x, trace.Bottom)
                    g.DrawString(v.ToString(formatY), Font, Brushes.DimGray, x - g.MeasureString(v.ToString(formatY), Font).Width / 2, trace.Bottom + 2)
                Else
                    Dim y = trace.Bottom - CInt(trace.Height * k / 4)
                    g.DrawLine(Pens.Gainsboro, trace.X, y, trace.Right, y)
                    Dim t = v.ToString(formatY)
                    g.DrawString(t, Font, Brushes.DimGray, trace.X - g.MeasureString(t, Font).Width - 2, y - hTexte / 2)
                End If
            Next
            g.DrawRectangle(Pens.Silver, trace)

            Dim n = Math.Max(1, categories.Count)
            Dim nb = dessines.Count
            Dim pas = If(horizontal, trace.Height, trace.Width) / n
            For i = 0 To categories.Count - 1
                ' Libellé de catégorie : sous l'axe (colonnes, courbes) ou à gauche (barres).
                Dim fmt As New StringFormat With {.Alignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter, .FormatFlags = StringFormatFlags.NoWrap}
                If horizontal Then
                    fmt.Alignment = StringAlignment.Far
                    g.DrawString(categories(i), Font, Brushes.Black, New RectangleF(zone.X, CSng(trace.Y + pas * i), gauche - 4, CSng(pas)), New StringFormat(fmt) With {.LineAlignment = StringAlignment.Center})
                Else
                    g.DrawString(categories(i), Font, Brushes.Black, New RectangleF(CSng(trace.X + pas * i), trace.Bottom + 2, CSng(pas), hTexte), fmt)
                End If
            Next

            For si = 0 To nb - 1
                Dim s = dessines(si)
                Dim couleur = CouleurSerie(s)
                Dim precedent As PointF? = Nothing
                For i = 0 To s.Points.Count - 1
                    Dim v = s.Points(i).YValues(0)
                    Dim longueur = CSng(If(horizontal, trace.Width, trace.Height) * Math.Max(0, v) / max)
                    Dim couleurPt = If(s.Points(i).Color.IsEmpty, couleur, s.Points(i).Color)
                    Dim texte = TexteValeur(s, s.Points(i))
                    Select Case s.ChartType
                        Case SeriesChartType.Bar
                            Dim epaisseur = CSng(pas * 0.7 / nb)
                            Dim r As New RectangleF(trace.X, CSng(trace.Y + pas * i + pas * 0.15 + epaisseur * si), longueur, epaisseur)
                            Using b As New SolidBrush(couleurPt) : g.FillRectangle(b, r) : End Using
                            If s.IsValueShownAsLabel Then g.DrawString(texte, s.Font, Brushes.Black, r.Right + 2, r.Y + (r.Height - s.Font.GetHeight(g)) / 2)
                        ' Spline is drawn with straight segments here, not the library's smoothed
                        ' curve.
                        Case SeriesChartType.Line, SeriesChartType.Spline, SeriesChartType.Point
                            Dim pt As New PointF(CSng(trace.X + pas * i + pas / 2), trace.Bottom - longueur)
                            If precedent.HasValue AndAlso s.ChartType <> SeriesChartType.Point Then
                                Using p As New Pen(couleur, s.BorderWidth) : g.DrawLine(p, precedent.Value, pt) : End Using
                            End If
                            ' Every marker style is drawn as a filled circle here, where the
                            ' library draws squares, diamonds, triangles and crosses as named.
                            If s.MarkerStyle <> MarkerStyle.None OrElse s.ChartType = SeriesChartType.Point Then
                                Using b As New SolidBrush(If(s.MarkerColor.IsEmpty, couleur, s.MarkerColor))
                                    g.FillEllipse(b, pt.X - s.MarkerSize / 2.0F, pt.Y - s.MarkerSize / 2.0F, s.MarkerSize, s.MarkerSize)
                                End Using
                            End If
                            If s.IsValueShownAsLabel Then g.DrawString(texte, s.Font, Brushes.Black, pt.X - g.MeasureString(texte, s.Font).Width / 2, pt.Y - s.Font.GetHeight(g) - 3)
                            precedent = pt
                        ' Area series fall here and are drawn as columns, unlike the library,
                        ' which fills the region under a line.
                        Case Else
                            Dim largeur = CSng(pas * 0.7 / nb)
                            Dim r As New RectangleF(CSng(trace.X + pas * i + pas * 0.15 + largeur * si), trace.Bottom - longueur, largeur, longueur)
                            Using b As New SolidBrush(couleurPt) : g.FillRectangle(b, r) : End Using
                            If s.IsValueShownAsLabel Then g.DrawString(texte, s.Font, Brushes.Black, r.X + (r.Width - g.MeasureString(texte, s.Font).Width) / 2, r.Y - s.Font.GetHeight(g) - 1)
                    End Select
                Next
            Next

            ' Titres des axes.
            If area.AxisX.Title <> "" Then
                g.DrawString(area.AxisX.Title, area.AxisX.TitleFont, Brushes.DimGray,
                             New RectangleF(trace.X, zone.Bottom - area.AxisX.TitleFont.GetHeight(g), trace.Width, area.AxisX.TitleFont.GetHeight(g) + 2),
                             New StringFormat With {.Alignment = StringAlignment.Center})
            End If
            If area.AxisY.Title <> "" AndAlso Not horizontal Then
                Dim etat = g.Save()
                g.TranslateTransform(zone.X, trace.Y + trace.Height / 2.0F)
                g.RotateTransform(-90)
                g.DrawString(area.AxisY.Title, area.AxisY.TitleFont, Brushes.DimGray, -g.MeasureString(area.AxisY.Title, area.AxisY.TitleFont).Width / 2, 0)
                g.Restore(etat)
            End If
        End Sub

    End Class

End Namespace
