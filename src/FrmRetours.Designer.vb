Partial Class FrmRetours
    Inherits System.Windows.Forms.Form

    ' ── Contrôles ──────────────────────────────────────────────────────────
    Private lblTitre As Label
    Private splitMain As SplitContainer
    Private lblFacturesTitre As Label
    Private txtRecherche As TextBox
    Private btnRechercher As Button
    Private dgvFactures As DataGridView
    Private lblLignes As Label
    Private dgvLignes As DataGridView
    Private lblMotif As Label
    Private txtMotif As TextBox
    Private lblMode As Label
    Private cmbMode As ComboBox
    Private btnValider As Button
    Private lblInfoFacture As Label

    Private Sub InitializeComponent()
    End Sub

End Class
