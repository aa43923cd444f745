Partial Class FrmConsommables
    Inherits Form

    Private dgvListe As DataGridView
    ' -- Consommable
    Private txtNom As TextBox
    ' P2 : dimensions pratiques d'un ROULEAU (la matière) — c'est ce que l'atelier
    ' mesure. On n'entre plus le "conditionnement" abstrait : on donne la laize
    ' (largeur, m) et la longueur (m) d'un rouleau neuf ; la surface d'un rouleau
    ' (laize × longueur) est calculée.
    Private cmbUnite As ComboBox            ' "m²" (matière coupée à la demande) | "unité" (ramette, cartouche...)
    Private nudStock As NumericUpDown       ' stock actuel, dans l'unité de stock
    Private nudStockRouleaux As NumericUpDown ' P1 : stock actuel, en nombre de rouleaux
    Private nudSeuil As NumericUpDown       ' seuil d'alerte "presque fini"
    Private nudSeuilRouleaux As NumericUpDown ' P1 : seuil d'alerte, en nombre de rouleaux
    Private nudChute As NumericUpDown       ' marge supplémentaire (% en plus, ex. 5 %)
    Private nudLaize As NumericUpDown       ' largeur du rouleau (m)
    Private nudLongRouleau As NumericUpDown ' longueur d'un rouleau (m)
    Private nudUnitesParPaquet As NumericUpDown ' P1 : unités dans un paquet (ramette, etc.)
    Private lblInfoRouleau As Label         ' rappel du conditionnement + équivalent stock
    Private lblCaptionCond As Label         ' libellé du bloc conditionnement (adapté à l'unité)
    Private lblCaptionStock As Label        ' libellé du stock actuel (adapté à l'unité)
    Private lblUniteStock As Label          ' unité affichée après le stock (m² / unités)
    Private lblUniteStockPack As Label      ' unité de paquet après le stock (rouleaux / paquets)
    Private lblCaptionSeuil As Label        ' libellé du seuil d'alerte (adapté à l'unité)
    Private lblUniteSeuil As Label          ' unité affichée après le seuil
    Private lblUniteSeuilPack As Label      ' unité de paquet après le seuil
    Private txtNotes As TextBox
    Private chkActif As CheckBox
    ' -- Boutons
    Private btnNouveau As Button
    Private btnEnregistrer As Button
    Private btnReappro As Button  ' réapprovisionnement (entrée de stock)
    Private btnSupprimer As Button
    Private btnFermer As Button
    Private lblStatus As Label

End Class
