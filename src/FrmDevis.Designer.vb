Partial Public Class FrmDevis

    Private dgvDevis As DataGridView
    Private cmbFiltreStatut As ComboBox
    Private btnNouveau As Button
    Private btnModifier As Button
    Private btnImprimer As Button
    Private btnConvertir As Button
    Private btnEnvoye As Button
    Private btnSupprimer As Button
    Private lblNumeroDevis As Label
    Private btnClient As Button
    Private lblClient As Label
    Private dtpValidite As DateTimePicker
    Private txtProduit As TextBox
    Private nudQte As NumericUpDown
    Private btnAjouterLigne As Button
    Private btnRetirerLigne As Button
    Private dgvLignes As DataGridView
    Private txtRemise As TextBox
    Private txtNotes As TextBox
    Private lblTotaux As Label
    Private btnEnregistrer As Button
    Private lblStatus As Label
    Private _split As SplitContainer

End Class
