Partial Class FrmUtilisateurs
    Inherits System.Windows.Forms.Form

    Private btnNouveau, btnActiver, btnDesactiver As Button
    Private dgvUtilisateurs As DataGridView
End Class
