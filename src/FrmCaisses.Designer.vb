Partial Class FrmCaisses
    Inherits System.Windows.Forms.Form

    Private dgvListe As DataGridView
    Private txtNom, txtDescription As TextBox
    Private chkActif As CheckBox
    Private clbUtilisateurs As CheckedListBox
    Private clbCategories As CheckedListBox
    Private lblInfoCategories As Label
    Private btnNouveau, btnEnregistrer, btnSupprimer, btnFermer As Button
    Private lblStatus As Label

End Class
