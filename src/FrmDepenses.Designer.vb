Partial Class FrmDepenses
    Inherits System.Windows.Forms.Form

    ' ── Contrôles ────────────────────────────────────────────────────────────
    Private dtDebut As DateTimePicker
    Private dtFin As DateTimePicker
    Private btnFiltrer As Button
    Private btnNouvelle As Button
    Private btnSupprimer As Button
    Private dgvDepenses As DataGridView
    Private lblTotalVal As Label

End Class
