' Stand-in for the ReaLTaiizor package (not served by the registry): only the controls and
' members that EvnoFen's screens use, built on the standard Windows Forms controls.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Namespace ReaLTaiizor.Controls

    Public Class Panel
        Inherits System.Windows.Forms.Panel

        Public Property EdgeColor As Color = Color.Transparent
        Public Property SmoothingType As SmoothingMode = SmoothingMode.HighQuality

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If EdgeColor.A = 0 Then Return
            Using pen As New Pen(EdgeColor)
                e.Graphics.DrawRectangle(pen, 0, 0, Width - 1, Height - 1)
            End Using
        End Sub
    End Class

    Public Class LostPanel
        Inherits Panel

        Public Property ShowText As Boolean

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If Not ShowText OrElse String.IsNullOrEmpty(Text) Then Return
            TextRenderer.DrawText(e.Graphics, Text, Font, New Point(Padding.Left, Padding.Top), ForeColor)
        End Sub
    End Class

    Public Class ForeverLabel
        Inherits Label
    End Class

    Public Class ForeverTextBox
        Inherits TextBox

        ''' <summary>The box paints its BaseColor; a transparent BackColor leaves it as it is.</summary>
        Public Overrides Property BackColor As Color
            Get
                Return MyBase.BackColor
            End Get
            Set(value As Color)
                If value.A = 255 Then MyBase.BackColor = value
            End Set
        End Property

        Public Property BaseColor As Color
            Get
                Return BackColor
            End Get
            Set(value As Color)
                BackColor = value
            End Set
        End Property
        ''' <summary>
        ''' BorderColor and FocusOnHover are only stored; this stub draws no border and ignores
        ''' hover, unlike the library's box.
        ''' </summary>
        Public Property BorderColor As Color
        Public Property FocusOnHover As Boolean
    End Class

    Public Class ForeverCheckBox
        Inherits CheckBox

        Public Enum _Options
            Style1
            Style2
        End Enum

        Private optionStyle As _Options
        Public Property Options As _Options
            Get
                Return optionStyle
            End Get
            Set(value As _Options)
                optionStyle = value
            End Set
        End Property
        Public Property BaseColor As Color
        Public Property BorderColor As Color
    End Class

    Public Class ForeverButton
        Inherits Button

        Public Property BaseColor As Color
            Get
                Return BackColor
            End Get
            Set(value As Color)
                BackColor = value
            End Set
        End Property
        Public Property TextColor As Color
            Get
                Return ForeColor
            End Get
            Set(value As Color)
                ForeColor = value
            End Set
        End Property
        ''' <summary>
        ''' Rounded is only stored, so the button keeps the rectangular Windows Forms look, whereas
        ''' the library's ForeverButton draws rounded corners.
        ''' </summary>
        Public Property Rounded As Boolean
    End Class

    ''' <summary>Close, maximise and minimise buttons for a borderless form.</summary>
    Public Class ControlBox
        Inherits UserControl

        Private ReadOnly btnMin As New Button() With {.Text = "_", .Dock = DockStyle.Right, .Width = 32, .FlatStyle = FlatStyle.Flat}
        Private ReadOnly btnMax As New Button() With {.Text = "□", .Dock = DockStyle.Right, .Width = 32, .FlatStyle = FlatStyle.Flat}
        Private ReadOnly btnClose As New Button() With {.Text = "×", .Dock = DockStyle.Right, .Width = 32, .FlatStyle = FlatStyle.Flat}

        ''' <summary>
        ''' The hover colours and EnableHoverHighlight are kept but never read, so no hovered button
        ''' gets these colours here, unlike the library's ControlBox.
        ''' </summary>
        Public Property CloseHoverColor As Color
        Public Property MaximizeHoverColor As Color
        Public Property MinimizeHoverColor As Color
        Public Property DefaultLocation As Boolean
        Public Property EnableHoverHighlight As Boolean

        Public Property EnableMaximizeButton As Boolean
            Get
                Return btnMax.Visible
            End Get
            Set(value As Boolean)
                btnMax.Visible = value
            End Set
        End Property

        Public Property EnableMinimizeButton As Boolean
            Get
                Return btnMin.Visible
            End Get
            Set(value As Boolean)
                btnMin.Visible = value
            End Set
        End Property

        Public Sub New()
            For Each b In {btnMin, btnMax, btnClose}
                b.FlatAppearance.BorderSize = 0
                Controls.Add(b)
            Next
            AddHandler btnClose.Click, Sub() FindForm()?.Close()
            AddHandler btnMin.Click, Sub() FindForm().WindowState = FormWindowState.Minimized
            AddHandler btnMax.Click,
                Sub()
                    Dim f = FindForm()
                    f.WindowState = If(f.WindowState = FormWindowState.Maximized, FormWindowState.Normal, FormWindowState.Maximized)
                End Sub
        End Sub
    End Class

End Namespace

Namespace ReaLTaiizor.Theme.Dark
    ''' <summary>The dark theme's base colour, so that the namespace that screens import exists.</summary>
    Public Module DarkTheme
        Public ReadOnly BackColor As Color = Color.FromArgb(32, 41, 50)
    End Module
End Namespace
