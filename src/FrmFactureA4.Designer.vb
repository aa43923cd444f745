Partial Class FrmFactureA4
    Inherits System.Windows.Forms.Form

    Private lblTitre    As System.Windows.Forms.Label
    Private btnApercu   As System.Windows.Forms.Button
    Private btnImprimer As System.Windows.Forms.Button
    Private btnEnregistrer As System.Windows.Forms.Button
    Private btnFermer   As System.Windows.Forms.Button
    Private lblStatus   As System.Windows.Forms.Label
End Class
