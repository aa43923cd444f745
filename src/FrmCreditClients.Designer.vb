Partial Class FrmCreditClients
    Inherits System.Windows.Forms.Form

    Private splitMain        As SplitContainer
    Private txtRecherche     As TextBox
    Private dgvClients       As DataGridView
    Private dgvFactures      As DataGridView
    Private dgvVersements    As DataGridView
    Private btnVersement     As Button
    Private lblTitre         As Label
    Private lblFactures      As Label
    Private lblVersements    As Label
    Private pnlInfos         As Panel
    Private lblInfoClientVal    As Label
    Private lblInfoEncoursVal   As Label
    Private lblInfoPlafondVal   As Label
    Private lblInfoDispoVal     As Label

End Class
