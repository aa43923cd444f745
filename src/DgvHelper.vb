Imports System.Drawing
Imports System.Windows.Forms

Public Module DgvHelper

    ''' <summary>Texte sombre du thème clair.</summary>
    Public ReadOnly BTextDark As Color = Color.FromArgb(30, 40, 60)

    ''' <summary>
    ''' Applique un style propre à un DataGridView (look "thème clair").
    ''' </summary>
    Public Sub AppliquerThemeClair(dgv As DataGridView)
        If dgv Is Nothing Then Exit Sub

        ' Texte global
        dgv.DefaultCellStyle.ForeColor = Color.FromArgb(30, 40, 60)

        ' Couleur de base des lignes
        dgv.DefaultCellStyle.BackColor = Color.White

        ' Lignes alternées
        dgv.AlternatingRowsDefaultCellStyle.ForeColor = Color.FromArgb(30, 40, 60)
        dgv.AlternatingRowsDefaultCellStyle.BackColor = Color.FromArgb(246, 248, 255)

        ' ====== Sélection ======
        ' Texte lisible quand une cellule est sélectionnée
        dgv.DefaultCellStyle.SelectionForeColor = Color.White

        ' Couleur de sélection : un bleu adouci, assorti au thème
        dgv.DefaultCellStyle.SelectionBackColor = Color.FromArgb(100, 130, 250)
    End Sub

End Module
