Imports Microsoft.Data.Sqlite

''' <summary>
''' Gestion du stock des consommables (bâche, vinyle, encre...) pour les services
''' d'imprimerie. Le stock est global et partagé entre tous les produits qui les
''' consomment (voir ProduitConsommables). P1 : consommables unitaires m²
''' (rouleaux de bâche/vinyle). P2 : saisie harmonisée, tooltips pédagogiques.
''' La matière se saisit simplement (laize + longueur du rouleau) : on travaille
''' en m² de matière coupée, jamais en "rouleaux" abstraits.
''' </summary>
Public Class FrmConsommables

    ''' <summary>
    ''' French culture used for every number shown to the user, so decimals use a comma: a roll
    ''' surface of 160 renders as "160,00" with N2 and a stock of 2.5 rolls as "2,5" with N1.
    ''' </summary>
    Private ReadOnly culture As Globalization.CultureInfo =
        Globalization.CultureInfo.CreateSpecificCulture("fr-FR")
    ''' <summary>
    ''' Zero means the panel holds a new, unsaved consumable; a positive value is the row being
    ''' edited. It decides UPDATE versus INSERT on save, and it gates restocking and deletion.
    ''' </summary>
    Private _idConsommable As Integer = 0
    ' P2 : tooltips pédagogiques.
    Private ReadOnly _tips As New ToolTip With {.AutoPopDelay = 15000, .InitialDelay = 350, .ReshowDelay = 100}
    ' P1 : garde de synchro (évite la boucle entre stock m² ↔ stock rouleaux).
    Private _guardSync As Boolean = False

    ''' <summary>
    ''' Builds the whole layout in code: grid on the left, an edit panel on the right stacked top to
    ''' bottom with a running y offset, buttons at the bottom and a banner on top. It only wires
    ''' handlers; the first sync of labels and visibility happens on Load.
    ''' </summary>
    Public Sub New()
        Me.Text = "Consommables (bâche, vinyle, encre…) — BrasavanPrint"
        Me.ClientSize = New Size(940, 700)
        Me.MinimumSize = New Size(780, 560)
        Me.StartPosition = FormStartPosition.CenterParent
        Me.BackColor = Color.FromArgb(245, 247, 254)
        Me.Font = New Drawing.Font("Segoe UI", 9.0F)
        ' Needed so F2 and F3 reach the form's KeyDown handler while focus is inside a text box or
        ' numeric field.
        Me.KeyPreview = True

        ' ---- Grille (gauche) ----
        dgvListe = New DataGridView With {
            .Dock = DockStyle.Fill,
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect,
            .MultiSelect = False, .ReadOnly = True,
            .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
            .RowHeadersVisible = False,
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill,
            .BackgroundColor = Color.White, .BorderStyle = BorderStyle.None
        }
        DgvHelper.AppliquerThemeClair(dgvListe)
        ' Selecting a row loads that consumable into the right panel, replacing whatever is being
        ' edited there.
        AddHandler dgvListe.SelectionChanged, AddressOf DgvListe_SelectionChanged

        ' ---- Panneau droit (formulaire) ----
        Dim panelRight As New Panel With {
            .Dock = DockStyle.Right, .Width = 330, .Padding = New Padding(12),
            .BackColor = Color.White, .AutoScroll = True
        }
        ' Vertical cursor for the right panel; every row of controls adds its own height to it, so
        ' inserting a field means bumping y after it.
        Dim y As Integer = 12
        ' The lambda captures the local y, not a copy, so each caption lands at the current cursor
        ' and pushes it down 20 pixels for the control that follows.
        Dim cap As Action(Of String) = Sub(texte)
                                           panelRight.Controls.Add(New Label With {
                                                .Text = texte, .Location = New Point(12, y),
                                                .AutoSize = True, .Font = New Drawing.Font("Segoe UI", 8.5F, FontStyle.Bold),
                                                .ForeColor = Color.FromArgb(44, 62, 128)})
                                           y += 20
                                       End Sub

        panelRight.Controls.Add(New Label With {
            .Text = "Consommable", .Location = New Point(12, y),
            .AutoSize = True, .Font = New Drawing.Font("Segoe UI", 11.0F, FontStyle.Bold),
            .ForeColor = Color.FromArgb(30, 30, 80)})
        y += 34

        cap("Nom (ex. Rouleau bâche 3,20 m) :")
        txtNom = New TextBox With {.Location = New Point(12, y), .Size = New Size(294, 24)}
        panelRight.Controls.Add(txtNom) : y += 34

        ' --- Unité de stock + rouleau (la matière) ---
        cap("Unité de stock :")
        ' DropDownList keeps the unit limited to the two items, so the unit text is either "m²" or
        ' "unité" whenever the user picks it.
        cmbUnite = New ComboBox With {.Location = New Point(12, y), .Size = New Size(294, 24),
                                      .DropDownStyle = ComboBoxStyle.DropDownList}
        ' Order matters: index 0 is "m²", which BtnNouveau_Click relies on to reset the form to
        ' roll mode.
        cmbUnite.Items.AddRange(New Object() {"m²", "unité"})
        cmbUnite.SelectedIndex = 0
        ' Added after SelectedIndex is set, so the initial selection does not run MajChampsRouleau
        ' before the other controls exist.
        AddHandler cmbUnite.SelectedIndexChanged, AddressOf MajChampsRouleau
        panelRight.Controls.Add(cmbUnite) : y += 34

        ' --- Conditionnement du CONSOMMABLE ---
        ' Un rouleau (bâche/vinyle) = laize × longueur (surface en m²).
        ' Une unité (ramette, paquet...) = X unités / paquet (le stock se saisit en paquets).
        lblCaptionCond = New Label With {
            .Text = "Rouleau — laize (largeur, m)  ×  longueur (m) :",
            .Location = New Point(12, y), .AutoSize = True,
            .Font = New Drawing.Font("Segoe UI", 8.5F, FontStyle.Bold),
            .ForeColor = Color.FromArgb(44, 62, 128)}
        panelRight.Controls.Add(lblCaptionCond) : y += 20

        ' Champ rouleau : LAIZE (largeur) — visible si unité = m².
        nudLaize = New NumericUpDown With {
            .Location = New Point(12, y), .Size = New Size(141, 24),
            .DecimalPlaces = 2, .Maximum = 100, .Increment = 0.1D}
        ' Champ rouleau : LONGUEUR — visible si unité = m².
        nudLongRouleau = New NumericUpDown With {
            .Location = New Point(165, y), .Size = New Size(141, 24),
            .DecimalPlaces = 2, .Maximum = 10000, .Increment = 1, .ThousandsSeparator = True}
        ' Champ paquet : unités par paquet — visible si unité = unité (consommable à la pièce).
        ' La laize et la longueur occupent la même ligne, donc ce champ les remplace.
        nudUnitesParPaquet = New NumericUpDown With {
            .Location = New Point(12, y), .Size = New Size(141, 24),
            .DecimalPlaces = 0, .Maximum = 1000000, .Increment = 1, .ThousandsSeparator = True,
            .Visible = False}
        ' Any change to the roll or pack dimensions re-runs the conversion, so the roll counts and
        ' the info line follow the new surface at once.
        AddHandler nudLaize.ValueChanged, AddressOf MajChampsRouleau
        AddHandler nudLongRouleau.ValueChanged, AddressOf MajChampsRouleau
        AddHandler nudUnitesParPaquet.ValueChanged, AddressOf MajChampsRouleau
        panelRight.Controls.Add(nudLaize)
        panelRight.Controls.Add(nudLongRouleau)
        ' The pack field sits at the same position as the laize field; only one group is visible
        ' at a time, so a single 30-pixel row serves both.
        panelRight.Controls.Add(nudUnitesParPaquet) : y += 30

        ' Rappel auto : surface d'un rouleau + équivalent du stock en rouleaux.
        lblInfoRouleau = New Label With {
            .Location = New Point(12, y), .Size = New Size(300, 18),
            .Font = New Drawing.Font("Segoe UI", 8.0F, FontStyle.Italic),
            .ForeColor = Color.FromArgb(90, 110, 150)}
        panelRight.Controls.Add(lblInfoRouleau) : y += 24

        ' --- Stock : P1 → double saisie (en m²  OU en rouleaux), synchronisés ---
        lblCaptionStock = New Label With {
            .Text = "Stock actuel  (en m² OU en rouleaux) :",
            .Location = New Point(12, y), .AutoSize = True,
            .Font = New Drawing.Font("Segoe UI", 8.5F, FontStyle.Bold),
            .ForeColor = Color.FromArgb(44, 62, 128)}
        panelRight.Controls.Add(lblCaptionStock) : y += 20
        ' Three decimals here against two on the roll count, so a stock entered in m² keeps more
        ' precision than its roll equivalent.
        nudStock = New NumericUpDown With {
            .Location = New Point(12, y), .Size = New Size(96, 24),
            .DecimalPlaces = 3, .Maximum = 1000000, .ThousandsSeparator = True}
        ' Étiquette d'unité CÔTE À CÔTE avec le champ (Location.X = 12 + 96 + 4).
        lblUniteStock = Ajout(panelRight, "m²", 112, y)
        ' Starts disabled because laize and length are 0 at construction; MajChampsRouleau enables
        ' it once the pack size is above zero.
        nudStockRouleaux = New NumericUpDown With {
            .Location = New Point(156, y), .Size = New Size(74, 24),
            .DecimalPlaces = 2, .Maximum = 100000, .Increment = 1,
            .Enabled = False}   ' grisé tant que la laize/le rouleau n'est pas renseigné
        lblUniteStockPack = Ajout(panelRight, "rouleaux", 234, y)   ' 156 + 74 + 4
        ' Editing the m² stock only refreshes the roll count through MajChampsRouleau, while
        ' editing the roll count goes through OnStockRouleauxChanged, which writes back the m²
        ' value.
        AddHandler nudStock.ValueChanged, AddressOf MajChampsRouleau
        AddHandler nudStockRouleaux.ValueChanged, AddressOf OnStockRouleauxChanged
        panelRight.Controls.Add(nudStock) : panelRight.Controls.Add(nudStockRouleaux) : y += 34

        ' --- Seuil d'alerte : double saisie aussi (m² OU rouleaux) ---
        lblCaptionSeuil = New Label With {
            .Text = "Seuil d'alerte  (préviens-moi quand il reste ≤) :",
            .Location = New Point(12, y), .AutoSize = True,
            .Font = New Drawing.Font("Segoe UI", 8.5F, FontStyle.Bold),
            .ForeColor = Color.FromArgb(44, 62, 128)}
        panelRight.Controls.Add(lblCaptionSeuil) : y += 20
        nudSeuil = New NumericUpDown With {
            .Location = New Point(12, y), .Size = New Size(96, 24),
            .DecimalPlaces = 3, .Maximum = 1000000, .ThousandsSeparator = True}
        ' Étiquette d'unité côte à côte pour le seuil.
        lblUniteSeuil = Ajout(panelRight, "m²", 112, y)
        ' Half-roll steps for the threshold, for example an alert at 0.5 roll; with a 160 m² roll
        ' that becomes 80 m² in nudSeuil.
        nudSeuilRouleaux = New NumericUpDown With {
            .Location = New Point(156, y), .Size = New Size(74, 24),
            .DecimalPlaces = 2, .Maximum = 100000, .Increment = 0.5D,
            .Enabled = False}
        lblUniteSeuilPack = Ajout(panelRight, "rouleaux", 234, y)   ' 156 + 74 + 4
        AddHandler nudSeuil.ValueChanged, AddressOf MajChampsRouleau
        AddHandler nudSeuilRouleaux.ValueChanged, AddressOf OnSeuilRouleauxChanged
        panelRight.Controls.Add(nudSeuil) : panelRight.Controls.Add(nudSeuilRouleaux) : y += 34

        cap("Marge de coupe (% en plus, ex. 3-5%) :")
        nudChute = New NumericUpDown With {
            .Location = New Point(12, y), .Size = New Size(294, 24),
            .DecimalPlaces = 1, .Maximum = 100}
        panelRight.Controls.Add(nudChute) : y += 34
        cap("Notes :")
        txtNotes = New TextBox With {.Location = New Point(12, y), .Size = New Size(294, 48), .Multiline = True}
        panelRight.Controls.Add(txtNotes) : y += 58

        ' Checked by default so a newly created consumable is saved as active unless the user
        ' unticks it.
        chkActif = New CheckBox With {.Text = "Actif", .Location = New Point(12, y), .AutoSize = True, .Checked = True}
        panelRight.Controls.Add(chkActif) : y += 34

        ' ---- Boutons (HMI : action primaire Enregistrer visible, Réappro en ligne 2) ----
        btnEnregistrer = New Button With {
            .Text = "💾  Enregistrer (F2)", .Location = New Point(12, y),
            .Size = New Size(146, 34), .BackColor = Color.FromArgb(67, 97, 238),
            .ForeColor = Color.White, .FlatStyle = FlatStyle.Flat}
        btnEnregistrer.FlatAppearance.BorderSize = 0

        btnReappro = New Button With {
            .Text = "➕  Réappro.", .Location = New Point(164, y),
            .Size = New Size(142, 34), .BackColor = Color.FromArgb(40, 130, 76),
            .ForeColor = Color.White, .FlatStyle = FlatStyle.Flat}
        btnReappro.FlatAppearance.BorderSize = 0
        y += 42

        btnNouveau = New Button With {
            .Text = "Nouveau (F3)", .Location = New Point(12, y),
            .Size = New Size(146, 32), .FlatStyle = FlatStyle.Flat}
        ' Préfixe 🗑 dans le libellé (cohérence HMI : icône + texte).
        btnSupprimer = New Button With {
            .Text = "🗑  Supprimer", .Location = New Point(164, y),
            .Size = New Size(142, 32), .ForeColor = Color.Firebrick,
            .FlatStyle = FlatStyle.Flat,
            .Enabled = False}
        y += 40

        panelRight.Controls.AddRange(New Control() {btnEnregistrer, btnReappro, btnNouveau, btnSupprimer})
        AddHandler btnEnregistrer.Click, AddressOf BtnEnregistrer_Click
        AddHandler btnReappro.Click, AddressOf BtnReappro_Click
        AddHandler btnNouveau.Click, AddressOf BtnNouveau_Click
        AddHandler btnSupprimer.Click, AddressOf BtnSupprimer_Click

        ' ---- Boutons bas ----
        Dim panelBottom As New Panel With {.Dock = DockStyle.Bottom, .Height = 44, .Padding = New Padding(8, 6, 8, 6)}
        ' DialogResult Cancel together with CancelButton at the end of the constructor lets Escape
        ' trigger this button; the click handler closes the form explicitly.
        btnFermer = New Button With {
            .Text = "Fermer  (Échap)", .Dock = DockStyle.Right, .Width = 130,
            .FlatStyle = FlatStyle.Flat, .DialogResult = DialogResult.Cancel}
        Dim btnRapport As New Button With {
            .Text = "📊  Rapport de consommation", .Dock = DockStyle.Right, .Width = 210,
            .FlatStyle = FlatStyle.Flat}
        AddHandler btnRapport.Click, AddressOf BtnRapport_Click
        lblStatus = New Label With {.Text = "", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft,
                                    .ForeColor = Color.FromArgb(40, 130, 76)}
        panelBottom.Controls.AddRange(New Control() {btnFermer, btnRapport, lblStatus})
        ' Closing from the handler means the button works whether the form is shown modally or
        ' not.
        AddHandler btnFermer.Click, Sub(s, e) Me.Close()

        ' ---- Bandeau ----
        Dim panelTop As New Panel With {.Dock = DockStyle.Top, .Height = 46, .BackColor = Color.FromArgb(10, 20, 80)}
        panelTop.Controls.Add(New Label With {
            .Text = "  🧻  Consommables — stock matière première (services imprimerie)",
            .Dock = DockStyle.Fill, .ForeColor = Color.White,
            .Font = New Drawing.Font("Segoe UI", 11.0F, FontStyle.Bold),
            .TextAlign = ContentAlignment.MiddleLeft})

        ' ---- Tooltips pédagogiques (P2) : on décrit CE QUE SIGNIFIE chaque donnée ----
        _tips.SetToolTip(txtNom,
            "Nom de la matière première telle que tu l'achètes." & vbCrLf &
            "Ex. « Rouleau bâche 3,20 m », « Vinyle 1,52 m », « Encre cyan ».")
        _tips.SetToolTip(cmbUnite,
            "m²  : matière vendue à la surface (bâche, vinyle) → gérée en rouleaux." & vbCrLf &
            "unité : matière comptée à la pièce (ramette, cartouche d'encre…).")
        _tips.SetToolTip(nudLaize,
            "Laize = LARGEUR du rouleau, en mètres (ex. 3,20)." & vbCrLf &
            "Sert à calculer la matière réellement consommée à chaque impression.")
        _tips.SetToolTip(nudLongRouleau,
            "Longueur d'UN rouleau neuf, en mètres (ex. 50)." & vbCrLf &
            "Laize × longueur = surface d'un rouleau (ex. 3,20 × 50 = 160 m²).")
        _tips.SetToolTip(nudUnitesParPaquet,
            "Nombre d'unités dans UN paquet (ex. ramette A4 = 500 feuilles)." & vbCrLf &
            "Permet de saisir le stock et le seuil en paquets.")
        _tips.SetToolTip(nudStock,
            "Stock actuel dans l'unité choisie (m² pour un rouleau, unités pour une ramette/cartouche…)." & vbCrLf &
            "Pour un rouleau : se remplit tout seul si tu saisis le nombre de rouleaux à droite.")
        _tips.SetToolTip(nudStockRouleaux,
            "Stock actuel en NOMBRE DE ROULEAUX." & vbCrLf &
            "Tape ici le nombre de rouleaux que tu as : les m² se calculent automatiquement." & vbCrLf &
            "(actif seulement si laize et longueur sont renseignées)")
        _tips.SetToolTip(nudSeuil,
            "Seuil d'alerte dans l'unité choisie (m² ou unités). L'alerte « presque fini »" & vbCrLf &
            "se déclenche quand le stock descend à ce niveau ou en dessous." & vbCrLf &
            "Ex. ramette A4 : mets 100 pour être prévenu à 100 feuilles restantes.")
        _tips.SetToolTip(nudSeuilRouleaux,
            "Seuil d'alerte en NOMBRE DE ROULEAUX." & vbCrLf &
            "Ex. mets 1 pour être prévenu quand il reste 1 rouleau. Converti en m² automatiquement.")
        _tips.SetToolTip(nudChute,
            "Petit % de matière perdue EN PLUS de la bande de laize (marges de coupe," & vbCrLf &
            "manipulation). Ex. 3 à 5 %. Laisse 0 si tu ne veux pas de marge.")
        _tips.SetToolTip(txtNotes, "Remarques libres (fournisseur, référence, couleur…).")
        _tips.SetToolTip(chkActif, "Décoche pour masquer ce consommable sans le supprimer.")
        _tips.SetToolTip(btnReappro,
            "Ajoute du stock quand tu reçois de la matière (en rouleaux ou en m²/unités).")
        _tips.SetToolTip(lblInfoRouleau,
            "Rappel : surface d'un rouleau et équivalent du stock en rouleaux.")

        ' Docking follows reverse z-order, so panelTop, added last, takes the full width first,
        ' then panelBottom, then panelRight, and dgvListe fills what is left.
        Me.Controls.AddRange(New Control() {dgvListe, panelRight, panelBottom, panelTop})
        Me.CancelButton = btnFermer

    End Sub

    ''' <summary>Ajoute un petit libellé d'unité côte à côte avec un champ numérique
    ''' (alignement sur la ligne du champ). Renvoie le Label créé pour pouvoir le
    ''' modifier dynamiquement (m² → rouleaux, unités…).</summary>
    Private Function Ajout(panel As Panel, texte As String, x As Integer, y As Integer) As Label
        ' The label sits 4 pixels lower than the field's top so its text lines up with the numeric
        ' field's baseline on the same row.
        Dim lbl As New Label With {
            .Text = texte, .Location = New Point(x, y + 4), .AutoSize = True,
            .Font = New Drawing.Font("Segoe UI", 8.0F),
            .ForeColor = Color.FromArgb(90, 100, 120)}
        panel.Controls.Add(lbl)
        Return lbl
    End Function

    ''' <summary>
    ''' First call with all controls built: sets the roll or pack captions and visibility for the
    ''' default unit, then fills the grid.
    ''' </summary>
    Private Sub FrmConsommables_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        MajChampsRouleau(Nothing, EventArgs.Empty)   ' affiche la ligne rouleau/paquet selon l'unité
        ChargerListe()
    End Sub

    ''' <summary>Raccourcis clavier : F2 enregistre, F3 nouveau (Échap= fermer).</summary>
    Private Sub FrmConsommables_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        ' F2 and F3 call the button handlers directly, so they follow the same validation and
        ' guards as a mouse click.
        Select Case e.KeyCode
            Case Keys.F2 : BtnEnregistrer_Click(Nothing, EventArgs.Empty)
            Case Keys.F3 : BtnNouveau_Click(Nothing, EventArgs.Empty)
        End Select
    End Sub


    ' ---- Champs rouleau / paquet : affichage + calculs + synchro (P1) ----

    ' Indique si l'unité courante est la matière coupée au m² (rouleaux) ou la pièce (paquets).
    Private Function EstM2() As Boolean
        ' Any unit text other than exactly "m²" is treated as a piece count, which switches the
        ' form to the packs-per-pack mode.
        Return cmbUnite.Text = "m²"
    End Function

    ' Conditionnement courant pour la double saisie :
    '   • rouleau (m²) → surface d'un rouleau = laize × longueur ;
    '   • paquet (unités) → unités par paquet.
    ' Retourne 0 tant que la dimension nécessaire n'est pas renseignée (sync désactivée).
    Private Function Conditionnement() As Decimal
        ' Example: laize 3.20 × length 50 gives 160 m² per roll; if either field is 0 the product
        ' is 0, which disables the dual entry.
        If EstM2() Then Return nudLaize.Value * nudLongRouleau.Value
        Return nudUnitesParPaquet.Value
    End Function

    ' Libellés courts (pluriel) pour la double saisie.
    Private Function MotCondPluriel() As String
        Return If(EstM2(), "rouleaux", "paquets")
    End Function

    ' Borne une valeur dans la plage d'un NumericUpDown (évite une exception
    ' quand on change de champ avec une valeur de conversion hors plage).
    Private Shared Function ClampNud(val As Decimal, nud As NumericUpDown) As Decimal
        ' A NumericUpDown throws when Value is set outside Minimum to Maximum. With a 0.1 m² roll
        ' (laize 0.1 × length 1) and 20,000 m² in stock, the 200,000 rolls computed are cut to the
        ' roll field's 100,000.
        Return Math.Max(nud.Minimum, Math.Min(val, nud.Maximum))
    End Function

    ' Adapte tout le formulaire selon l'unité de stock : conditionnement du consommable
    ' (laize+longueur pour un rouleau m², unités/paquet pour une ramette), libellés du
    ' stock et du seuil (m² / rouleaux / unités / paquets), activation de la double
    ' saisie et rafraîchissement de la zone info. Appelé au chargement, à chaque choix
    ' d'unité et à chaque saisie.
    Private Sub MajChampsRouleau(sender As Object, e As EventArgs)
        ' Garde : les contrôles ne sont pas encore tous créés pendant la construction
        ' du formulaire — on sort immédiatement dans ce cas.
        If nudStock Is Nothing OrElse lblInfoRouleau Is Nothing OrElse nudStockRouleaux Is Nothing Then Return
        Dim m2 As Boolean = EstM2()
        Dim cond As Decimal = Conditionnement()
        ' The dual entry in rolls or packs is allowed only when the pack size is positive, which
        ' also keeps the divisions below away from zero.
        Dim doubleOk As Boolean = cond > 0

        ' Conditionnement du consommable : rouleau (m²) = laize + longueur ; unité = unités/paquet.
        lblCaptionCond.Text = If(m2,
            "Rouleau — laize (largeur, m)  ×  longueur (m) :",
            "Paquet — nombre d'unités par paquet (ex. ramette A4 = 500) :")
        ' Swaps the laize and length pair for the pack field, both placed on the same row.
        nudLaize.Visible = m2
        nudLongRouleau.Visible = m2
        nudUnitesParPaquet.Visible = Not m2

        ' Libellés d'unité (m² ou unités — pièce / paquet) et de double-saisie
        ' (rouleaux ou paquets).
        Dim uSimple As String = If(m2, "m²", "unités")
        Dim uPluriel As String = MotCondPluriel()
        If lblUniteStock IsNot Nothing Then lblUniteStock.Text = uSimple
        If lblUniteSeuil IsNot Nothing Then lblUniteSeuil.Text = uSimple
        If lblUniteStockPack IsNot Nothing Then lblUniteStockPack.Text = uPluriel
        If lblUniteSeuilPack IsNot Nothing Then lblUniteSeuilPack.Text = uPluriel
        If lblCaptionStock IsNot Nothing Then _
            lblCaptionStock.Text = $"Stock actuel  (en {uSimple} OU en {uPluriel}) :"
        If lblCaptionSeuil IsNot Nothing Then _
            lblCaptionSeuil.Text = $"Seuil d'alerte  (en {uSimple} ou {uPluriel}, quand il reste ≤) :"

        ' --- Double saisie : ne s'active que si la dimension permet la conversion ---
        nudStockRouleaux.Enabled = doubleOk
        nudSeuilRouleaux.Enabled = doubleOk
        ' The guard stops a loop: writing nudStockRouleaux here would otherwise fire
        ' OnStockRouleauxChanged, which writes nudStock, which calls back into this method.
        If Not _guardSync Then
            _guardSync = True
            If doubleOk Then
                ' Example: a 400 m² stock with 160 m² rolls shows 2.5 rolls; a 40 m² threshold
                ' shows 0.25 roll.
                nudStockRouleaux.Value = ClampNud(nudStock.Value / cond, nudStockRouleaux)
                nudSeuilRouleaux.Value = ClampNud(nudSeuil.Value / cond, nudSeuilRouleaux)
            Else
                ' With no usable pack size, both roll fields are zeroed so they show no stale
                ' conversion from a previous item or unit.
                nudStockRouleaux.Value = 0 : nudSeuilRouleaux.Value = 0
            End If
            _guardSync = False
        End If

        ' Example in m²: "1 rouleau = 160,00 m² · stock ≈ 2,5 rouleau(x)". In packs with 500 units
        ' and 1,250 in stock: "1 paquet = 500 unités · stock ≈ 2,5 paquet(s)".
        If doubleOk Then
            If m2 Then
                lblInfoRouleau.Text = $"1 rouleau = {cond.ToString("N2", culture)} m²   ·   " &
                            $"stock ≈ {(nudStock.Value / cond).ToString("N1", culture)} rouleau(x)"
            Else
                lblInfoRouleau.Text = $"1 paquet = {cond.ToString("N0", culture)} unités   ·   " &
                            $"stock ≈ {(nudStock.Value / cond).ToString("N1", culture)} paquet(s)"
            End If
        ElseIf m2 Then
            lblInfoRouleau.Text = "Renseigne laize et longueur pour compter en rouleaux."
        Else
            lblInfoRouleau.Text = "Renseigne les unités par paquet pour compter en paquets."
        End If
    End Sub

    ' L'utilisateur saisit un nombre de rouleaux → on remonte le stock en m².
    Private Sub OnStockRouleauxChanged(sender As Object, e As EventArgs)
        ' A non-zero guard means the change came from MajChampsRouleau's own sync, not from the
        ' user, so it must not be written back.
        If _guardSync Then Return
        Dim cond As Decimal = Conditionnement()  ' surface d'un rouleau
        If cond <= 0 Then Return
        _guardSync = True
        ' Example: 3 rolls of 160 m² set the stock to 480 m². Setting nudStock fires
        ' MajChampsRouleau, but its sync block is skipped while the guard is on.
        nudStock.Value = ClampNud(nudStockRouleaux.Value * cond, nudStock)
        _guardSync = False
        ' With the guard released, this re-derives the roll count from the stored m² and refreshes
        ' the info line. The write back to nudStockRouleaux happens under the guard, so this
        ' handler returns early.
        MajChampsRouleau(Nothing, EventArgs.Empty)
    End Sub

    ' L'utilisateur saisit un seuil en nombre de rouleaux → on le passe en m².
    Private Sub OnSeuilRouleauxChanged(sender As Object, e As EventArgs)
        If _guardSync Then Return
        Dim cond As Decimal = Conditionnement()  ' surface d'un rouleau
        If cond <= 0 Then Return
        _guardSync = True
        ' Example: a threshold of 1 roll with 160 m² rolls stores 160 in nudSeuil; its
        ' ValueChanged refreshes the labels while the guard blocks a second conversion.
        nudSeuil.Value = ClampNud(nudSeuilRouleaux.Value * cond, nudSeuil)
        _guardSync = False
    End Sub

    ' ---- Charger la liste ----
    ' Colonne d'alerte "presque fini" : affiche un marqueur ⚠ + surligne la ligne en
    ' rouge quand le stock actuel est descendu au seuil d'alerte (seuil_alerte > 0).
    ' P1 : on affiche le conditionnement (contenu du rouleau, ex. "3,20 × 50 m"), le
    ' stock converti en nombre de rouleaux (colonne ≈ Cond.), en plus du stock brut.
    Private Sub ChargerListe()
        Try
            ' The SQL computes the display columns. Conditionnement and the approximate count use
            ' roll dimensions when both are positive, otherwise units per pack, otherwise a dash.
            ' Example: 400 m² on 3.20 × 50 gives '3.20 × 50 m' and '2.5 rlx'. Alerte is set only
            ' when seuil_alerte is above 0 and the stock is at or below it, so a stock of 5 with a
            ' threshold of 5 alerts, and a zero threshold never does. Soft-deleted rows are
            ' excluded.
            Dim dt As DataTable = DBConfig.ExecDataTable(
                "SELECT id_consommable, nom AS Nom, unite AS Unité, " &
                "       stock_actuel AS Stock, seuil_alerte AS Seuil, " &
                "       CASE WHEN largeur_rouleau > 0 AND longueur_rouleau > 0 " &
                "            THEN printf('%.2f × %.0f m', largeur_rouleau, longueur_rouleau) " &
                "            WHEN unites_par_paquet > 0 " &
                "            THEN printf('%.0f u/paquet', unites_par_paquet) " &
                "            ELSE '—' END AS Conditionnement, " &
                "       CASE WHEN largeur_rouleau > 0 AND longueur_rouleau > 0 " &
                "            THEN printf('%.1f rlx', stock_actuel / (largeur_rouleau * longueur_rouleau)) " &
                "            WHEN unites_par_paquet > 0 " &
                "            THEN printf('%.1f pq', stock_actuel / unites_par_paquet) " &
                "            ELSE '—' END AS [≈ Cond.], " &
                "       CASE WHEN seuil_alerte > 0 AND stock_actuel <= seuil_alerte " &
                "            THEN '⚠ PRESQUE FINI' ELSE '' END AS Alerte, " &
                "       CASE WHEN actif = 1 THEN 'Oui' ELSE 'Non' END AS Actif " &
                "FROM consommables WHERE is_deleted = 0 ORDER BY nom", Nothing)
            dgvListe.DataSource = dt
            ' The id column stays in the bound table, only hidden, because
            ' DgvListe_SelectionChanged reads it to load the selected row.
            If dgvListe.Columns.Contains("id_consommable") Then dgvListe.Columns("id_consommable").Visible = False
            ' Surligner les lignes en état d'alerte "presque fini".
            For Each r As DataGridViewRow In dgvListe.Rows
                ' A null cell gives Nothing, and VB compares Nothing equal to "", so only rows
                ' whose SQL Alerte text is non-empty get the red styling.
                If r.Cells("Alerte").Value?.ToString() <> "" Then
                    r.DefaultCellStyle.BackColor = Color.FromArgb(255, 235, 230)
                    r.DefaultCellStyle.ForeColor = Color.FromArgb(150, 40, 30)
                End If
            Next
        Catch ex As Exception
            ' Load errors are shown in the status bar rather than a dialog, and the grid keeps its
            ' previous content.
            lblStatus.Text = "Erreur chargement : " & ex.Message
            lblStatus.ForeColor = Color.Firebrick
        End Try
    End Sub

    Private Sub DgvListe_SelectionChanged(sender As Object, e As EventArgs)
        ' Returns early when no row is selected, for example on an empty list, so the right panel
        ' keeps its contents.
        If dgvListe.SelectedRows.Count = 0 Then Return
        Dim cell = dgvListe.SelectedRows(0).Cells("id_consommable")
        ' Skips rows without an id, so only real consumables are loaded.
        If cell.Value IsNot Nothing AndAlso cell.Value IsNot DBNull.Value Then
            ChargerConsommable(CInt(cell.Value))
        End If
    End Sub

    Private Sub ChargerConsommable(id As Integer)
        Try
            Dim dt As DataTable = DBConfig.ExecDataTable(
                "SELECT * FROM consommables WHERE id_consommable = @id",
                {DBConfig.P("@id", id)})
            ' If the id no longer matches a row, nothing changes, including _idConsommable, so the
            ' panel keeps the previous item.
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return
            Dim r As DataRow = dt.Rows(0)

            ' Set before the fields so a later save updates this row instead of inserting a copy.
            _idConsommable = id
            txtNom.Text = r("nom").ToString()
            ' Unité de stock (m² = rouleau, unité = pièce/paquet) et dimensions du
            ' conditionnement (laize + longueur pour un rouleau, unités/paquet sinon).
            cmbUnite.Text = If(r.IsNull("unite"), "m²", r("unite").ToString())
            ' Each stored number is capped at its control's Maximum before assignment, since an
            ' out-of-range Value throws; the stock is also raised to at least the control's
            ' Minimum.
            nudStock.Value = Math.Max(nudStock.Minimum, Math.Min(CDec(r("stock_actuel")), nudStock.Maximum))
            nudSeuil.Value = Math.Min(CDec(r("seuil_alerte")), nudSeuil.Maximum)
            nudChute.Value = Math.Min(CDec(r("chute_pourcent")), nudChute.Maximum)
            ' Champs rouleau / paquet : populés s'ils existent (sinon 0).
            If dt.Columns.Contains("largeur_rouleau") AndAlso Not r.IsNull("largeur_rouleau") Then
                nudLaize.Value = Math.Min(CDec(r("largeur_rouleau")), nudLaize.Maximum)
            Else
                nudLaize.Value = 0
            End If
            If dt.Columns.Contains("longueur_rouleau") AndAlso Not r.IsNull("longueur_rouleau") Then
                nudLongRouleau.Value = Math.Min(CDec(r("longueur_rouleau")), nudLongRouleau.Maximum)
            Else
                nudLongRouleau.Value = 0
            End If
            If dt.Columns.Contains("unites_par_paquet") AndAlso Not r.IsNull("unites_par_paquet") Then
                nudUnitesParPaquet.Value = Math.Min(CDec(r("unites_par_paquet")), nudUnitesParPaquet.Maximum)
            Else
                nudUnitesParPaquet.Value = 0
            End If
            txtNotes.Text = If(r.IsNull("notes"), "", r("notes").ToString())
            chkActif.Checked = CInt(r("actif")) = 1
            ' Final resync once every dimension is loaded, so the roll counts and the info line
            ' match the stored stock and threshold.
            MajChampsRouleau(Nothing, EventArgs.Empty)   ' recalcule la double saisie
            ' Deletion is possible only once a saved row is loaded; it is disabled again for a new
            ' entry.
            btnSupprimer.Enabled = True
            ' Remet la couleur normale après une erreur éventuelle.
            lblStatus.ForeColor = Color.FromArgb(40, 130, 76)
            lblStatus.Text = "Consommable sélectionné : " & txtNom.Text
        Catch ex As Exception
            lblStatus.Text = "Erreur : " & ex.Message
            lblStatus.ForeColor = Color.Firebrick
        End Try
    End Sub

    ''' <summary>
    ''' Returns the panel to a new, unsaved consumable in roll mode with all quantities at 0; each
    ''' Value change fires MajChampsRouleau, and the last call settles the labels with the dual
    ''' entry disabled.
    ''' </summary>
    Private Sub BtnNouveau_Click(sender As Object, e As EventArgs)
        _idConsommable = 0
        txtNom.Text = ""
        ' Packaging du consommable réinitialisé au défaut (m²) ; on remet le formulaire
        ' à l'état "pas de conditionnement" — MajChampsRouleau adapte l'affichage.
        cmbUnite.SelectedIndex = 0
        nudStock.Value = 0 : nudSeuil.Value = 0
        nudChute.Value = 0
        nudLaize.Value = 0 : nudLongRouleau.Value = 0
        nudUnitesParPaquet.Value = 0
        txtNotes.Text = ""
        chkActif.Checked = True
        MajChampsRouleau(Nothing, EventArgs.Empty)   ' remet laize×longueur (grisé si 0)
        btnSupprimer.Enabled = False
        lblStatus.ForeColor = Color.FromArgb(40, 130, 76)
        lblStatus.Text = "Prêt à saisir un nouveau consommable"
        txtNom.Focus()
    End Sub

    Private Sub BtnEnregistrer_Click(sender As Object, e As EventArgs)
        ' The name is the only required field; other numbers may stay at 0.
        If String.IsNullOrWhiteSpace(txtNom.Text) Then
            MessageBox.Show("Le nom du consommable est obligatoire.",
                            "Validation", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            txtNom.Focus()
            Return
        End If
        Try
            ' Blank notes are stored as NULL; ChargerConsommable turns NULL back into an empty
            ' text box.
            Dim notesVal As Object = If(String.IsNullOrWhiteSpace(txtNotes.Text),
                                         CType(DBNull.Value, Object), CType(txtNotes.Text.Trim(), Object))
            ' Dimensions du conditionnement selon l'unité de stock : la laize et la
            ' longueur ne valent que pour un rouleau (m²) ; unites_par_paquet que pour
            ' une unité. On normalise le champ non utilisé à 0.
            Dim eSurface As Boolean = (cmbUnite.Text = "m²")
            Dim dLargeur As Decimal = If(eSurface, nudLaize.Value, 0D)
            Dim dLongueur As Decimal = If(eSurface, nudLongRouleau.Value, 0D)
            Dim dUpack As Decimal = If(eSurface, 0D, nudUnitesParPaquet.Value)

            ' A positive id updates the loaded row in place; zero inserts a new one. Both write
            ' the same set of columns from the panel.
            If _idConsommable > 0 Then
                DBConfig.ExecNonQueryWithRetry(
                    "UPDATE consommables SET nom = @nom, unite = @unite, " &
                    "  stock_actuel = @stock, seuil_alerte = @seuil, " &
                    "  chute_pourcent = @chute, largeur_rouleau = @laize, " &
                    "  longueur_rouleau = @long, unites_par_paquet = @paquet, " &
                    "  notes = @notes, actif = @actif WHERE id_consommable = @id",
                    {DBConfig.P("@id", _idConsommable),
                     DBConfig.P("@nom", txtNom.Text.Trim()),
                     DBConfig.P("@unite", cmbUnite.Text),
                     DBConfig.P("@stock", nudStock.Value),
                     DBConfig.P("@seuil", nudSeuil.Value),
                     DBConfig.P("@chute", nudChute.Value),
                     DBConfig.P("@laize", dLargeur),
                     DBConfig.P("@long", dLongueur),
                     DBConfig.P("@paquet", dUpack),
                     DBConfig.P("@notes", notesVal),
                     DBConfig.P("@actif", If(chkActif.Checked, 1, 0))}, 3)
                lblStatus.Text = "✔  Consommable modifié : " & txtNom.Text
            Else
                DBConfig.ExecNonQueryWithRetry(
                    "INSERT INTO consommables (nom, unite, stock_actuel, seuil_alerte, chute_pourcent, " &
                    "  largeur_rouleau, longueur_rouleau, unites_par_paquet, notes, actif) " &
                    "VALUES (@nom, @unite, @stock, @seuil, @chute, @laize, @long, @paquet, @notes, @actif)",
                    {DBConfig.P("@nom", txtNom.Text.Trim()),
                     DBConfig.P("@unite", cmbUnite.Text),
                     DBConfig.P("@stock", nudStock.Value),
                     DBConfig.P("@seuil", nudSeuil.Value),
                     DBConfig.P("@chute", nudChute.Value),
                     DBConfig.P("@laize", dLargeur),
                     DBConfig.P("@long", dLongueur),
                     DBConfig.P("@paquet", dUpack),
                     DBConfig.P("@notes", notesVal),
                     DBConfig.P("@actif", If(chkActif.Checked, 1, 0))}, 3)
                ' Reads the new row's id back so later saves update it and restocking works on it.
                ' If nothing comes back, the id stays 0 and the next save inserts again.
                Dim idVal As Object = LocalDB.ExecScalar("SELECT last_insert_rowid()", Nothing)
                If idVal IsNot Nothing AndAlso idVal IsNot DBNull.Value Then _idConsommable = CInt(idVal)
                btnSupprimer.Enabled = True
                lblStatus.Text = "✔  Consommable ajouté : " & txtNom.Text
            End If
            ' Remet la couleur normale après une erreur éventuelle.
            lblStatus.ForeColor = Color.FromArgb(40, 130, 76)
            ' Reloads the grid so the new values, the conversion and the alert highlight show at
            ' once.
            Dim idEnregistre = _idConsommable, statut = lblStatus.Text
            ChargerListe()
            ' Rebinding the grid selects its first row and loads that consumable; the saved one is
            ' loaded back so that the next save or restock applies to it.
            ChargerConsommable(idEnregistre) : lblStatus.Text = statut
        Catch ex As Exception
            MessageBox.Show("Erreur enregistrement : " & ex.Message, "Erreur",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' Réapprovisionnement : entrée de stock sur la matière première. L'unité de saisie
    ' est le PAQUET (rouleau de bâche ou paquet de consommable à la pièce) : on saisit
    ' le nombre de paquets reçus, la quantité convertie est calculée automatiquement.
    Private Sub BtnReappro_Click(sender As Object, e As EventArgs)
        ' Restocking writes against a stored id, so an unsaved or cleared panel is refused.
        If _idConsommable <= 0 Then
            MessageBox.Show("Sélectionnez d'abord un consommable.",
                            "Réapprovisionnement", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        ' Conditionnement : surface d'un rouleau (m²) ou unités par paquet.
        Dim cond As Decimal = Conditionnement()
        Dim doubleOk As Boolean = cond > 0
        Dim motPack As String = If(EstM2(), "rouleau", "paquet")
        Dim uSimple As String = If(EstM2(), "m²", "unités")

        ' --- Saisie du nombre de paquets reçus ---
        Dim qtite, qtePacks As Decimal
        Using f As New Form()
            f.Text = "Réapprovisionner — " & txtNom.Text
            f.ClientSize = New Size(360, 160)
            f.FormBorderStyle = FormBorderStyle.FixedDialog
            f.StartPosition = FormStartPosition.CenterParent
            f.MaximizeBox = False : f.MinimizeBox = False
            ' With a pack size the user enters a number of rolls or packs, otherwise a raw
            ' quantity in the stock unit.
            Dim lblC As New Label With {.Text = If(doubleOk, $"Nombre de {motPack}s à ajouter :",
                                                   $"Quantité à ajouter ({uSimple}) :"),
                                        .Location = New Point(16, 16), .AutoSize = True}
            ' Two decimals when counting rolls or packs, three for a raw quantity, matching the
            ' precision of nudStock.
            Dim nud As New NumericUpDown With {.Location = New Point(16, 42), .Size = New Size(328, 24),
                                                .DecimalPlaces = If(doubleOk, 2, 3), .Maximum = 1000000,
                                                .ThousandsSeparator = True, .Increment = 1}
            ' Conversion EN DIRECT sous la saisie (double saisie rouleaux ↔ m²).
            Dim lblConv As New Label With {.Location = New Point(16, 72), .Size = New Size(328, 18),
                                           .Font = New Drawing.Font("Segoe UI", 8.0F, FontStyle.Italic),
                                           .ForeColor = Color.FromArgb(90, 110, 150)}
            If doubleOk Then
                Dim fmtCond As String = If(EstM2(), "N2", "N0")
                ' Live preview of the conversion, run once right away so the label is filled
                ' before the first change. Example: 2 rolls of 160 m² show "= 320,00 m² (1 rouleau
                ' = 160,00 m²)".
                Dim maj As EventHandler = Sub(s2, e2)
                                              lblConv.Text = $"= {(nud.Value * cond).ToString("N2", culture)} {uSimple}  " &
                                                              $"(1 {motPack} = {cond.ToString(fmtCond, culture)} {uSimple})"
                                          End Sub
                AddHandler nud.ValueChanged, maj
                maj(Nothing, EventArgs.Empty)
            End If
            Dim ok As New Button With {.Text = "Ajouter au stock", .Location = New Point(140, 112),
                                       .Size = New Size(130, 32), .DialogResult = DialogResult.OK}
            Dim ko As New Button With {.Text = "Annuler", .Location = New Point(276, 112),
                                       .Size = New Size(68, 32), .DialogResult = DialogResult.Cancel}
            f.Controls.AddRange(New Control() {lblC, nud, lblConv, ok, ko})
            f.AcceptButton = ok : f.CancelButton = ko
            ' Leaving inside Using still disposes the dialog; cancel writes nothing.
            If f.ShowDialog(Me) <> DialogResult.OK Then Return
            qtePacks = nud.Value
            ' Surface totale ajoutée dans l'unité de stock : avec le conditionnement,
            ' on convertit le nombre de paquets saisi en m² ; sinon on ajoute directement.
            qtite = If(doubleOk, nud.Value * cond, nud.Value)
        End Using
        ' A zero entry writes neither the stock update nor a movement row.
        If qtite <= 0 Then Return

        Try
            ' On lit le stock avant l'entrée (pour tracer l'avant/après).
            Dim stockAvant As Decimal = 0D
            ' The stock before the entry is read separately; stock_apres in the history is this
            ' value plus the quantity, while the stock itself is raised in SQL from its stored
            ' value.
            Dim stockLu As Object = LocalDB.ExecScalar(
                "SELECT COALESCE(stock_actuel, 0) FROM consommables WHERE id_consommable = @id",
                {LocalDB.P("@id", _idConsommable)})
            If stockLu IsNot Nothing AndAlso stockLu IsNot DBNull.Value Then
                stockAvant = Convert.ToDecimal(stockLu)
            End If

            ' 1) Ajouter la quantité au stock.
            DBConfig.ExecNonQueryWithRetry(
                "UPDATE consommables SET stock_actuel = stock_actuel + @qte " &
                "WHERE id_consommable = @id",
                {DBConfig.P("@qte", qtite),
                 DBConfig.P("@id", _idConsommable)}, 3)

            ' 2) Tracer l'entrée dans l'historique des mouvements.
            Dim uBase As Object = DBNull.Value
            ' Without a logged-in session, the movement is recorded with a NULL user.
            If SessionMananger.CurrentUser IsNot Nothing Then uBase = SessionMananger.CurrentUser.UserId
            ' Logs an 'entree' movement, which the consumption report sums as Entrées. The reason
            ' text keeps the pack count, for example "Réappro. 2,00 rouleau(s)".
            DBConfig.ExecNonQueryWithRetry(
                "INSERT INTO mouvements_consommable " &
                "(id_consommable, type_mouvement, quantite, stock_avant, stock_apres, id_utilisateur, raison) " &
                "VALUES (@idc, 'entree', @qte, @avant, @apres, @idu, @raison)",
                {DBConfig.P("@idc", _idConsommable),
                 DBConfig.P("@qte", qtite),
                 DBConfig.P("@avant", stockAvant),
                 DBConfig.P("@apres", stockAvant + qtite),
                 DBConfig.P("@idu", uBase),
                 DBConfig.P("@raison", If(doubleOk,
                                      $"Réappro. {qtePacks.ToString("N2", culture)} {motPack}(s)",
                                      "Réapprovisionnement"))}, 3)
            lblStatus.ForeColor = Color.FromArgb(40, 130, 76)
            ' The status shows both the pack count and the converted quantity when a pack size
            ' exists, otherwise only the raw quantity in the unit.
            If doubleOk Then
                lblStatus.Text = $"✔  +{qtePacks.ToString("N2", culture)} {motPack}(s) " &
                                 $"({qtite.ToString("N2", culture)} {uSimple}) ajoutés au stock"
            Else
                lblStatus.Text = $"✔  +{qtite.ToString("N3", culture)} {cmbUnite.Text} ajoutés au stock"
            End If
            Dim idReappro As Integer = _idConsommable
            ChargerListe()
            ' Reloading the consumable refreshes the stock field, and replaces any unsaved edits
            ' in the panel with the stored values.
            ChargerConsommable(idReappro)   ' rafraîchit le champ stock affiché
        Catch ex As Exception
            MessageBox.Show("Erreur réapprovisionnement : " & ex.Message, "Erreur",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub BtnSupprimer_Click(sender As Object, e As EventArgs)
        ' Nothing to delete for an unsaved entry.
        If _idConsommable <= 0 Then Return
        ' The second button ("No") is the default, so pressing Enter on the prompt does not
        ' delete.
        If MessageBox.Show("Supprimer le consommable « " & txtNom.Text & " » ?" & vbCrLf &
                           "Les produits liés ne le décompteront plus.",
                           "Confirmation", MessageBoxButtons.YesNo,
                           MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then Return
        Try
            ' Soft delete: the row stays in the table and is also deactivated. The list and the
            ' report both filter on is_deleted = 0, so it disappears from both.
            DBConfig.ExecNonQueryWithRetry(
                "UPDATE consommables SET is_deleted = 1, actif = 0 WHERE id_consommable = @id",
                {DBConfig.P("@id", _idConsommable)}, 3)
            lblStatus.ForeColor = Color.FromArgb(40, 130, 76)
            lblStatus.Text = "✔  Consommable supprimé."
            ' Clears the panel and resets the id to 0, so the deleted row cannot be updated again
            ' by a later save.
            BtnNouveau_Click(Nothing, EventArgs.Empty)
            ChargerListe()
        Catch ex As Exception
            MessageBox.Show("Erreur suppression : " & ex.Message, "Erreur",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Rapport de consommation : mouvements de stock (entrées / sorties) par
    ''' consommable sur la période, avec le stock actuel et l'équivalent en rouleaux.
    ''' Fenêtre modale.
    ''' </summary>
    Private Sub BtnRapport_Click(sender As Object, e As EventArgs)
        ' Builds a modal report window in code: date filters on top, a totals label at the bottom,
        ' and a grid that a shared loader fills on open and on each click.
        Using f As New Form()
            f.Text = "Rapport de consommation des consommables — BrasavanPrint"
            f.Size = New Size(860, 560)
            f.MinimumSize = New Drawing.Size(680, 420)
            f.StartPosition = FormStartPosition.CenterParent
            f.BackColor = Color.FromArgb(245, 247, 254)
            f.Font = New Drawing.Font("Segoe UI", 9.5F)

            Dim pnlFiltre As New Panel With {.Dock = DockStyle.Top, .Height = 46,
                                             .Padding = New Padding(8, 8, 8, 6)}
            Dim lblDu As New Label With {.Text = "Du :", .Location = New Point(8, 12), .AutoSize = True}
            ' The period defaults to the first day of the current month through today.
            Dim dtpDu As New DateTimePicker With {.Location = New Point(44, 8), .Size = New Size(130, 24),
                                                  .Format = DateTimePickerFormat.Short,
                                                  .Value = New Date(Date.Today.Year, Date.Today.Month, 1)}
            Dim lblAu As New Label With {.Text = "au :", .Location = New Point(188, 12), .AutoSize = True}
            Dim dtpAu As New DateTimePicker With {.Location = New Point(224, 8), .Size = New Size(130, 24),
                                                  .Format = DateTimePickerFormat.Short,
                                                  .Value = Date.Today}
            Dim btnRun As New Button With {.Text = "🔄 Afficher", .Location = New Point(368, 7),
                                           .Size = New Size(110, 28), .BackColor = Color.FromArgb(67, 97, 238),
                                           .ForeColor = Color.White, .FlatStyle = FlatStyle.Flat}
            btnRun.FlatAppearance.BorderSize = 0
            pnlFiltre.Controls.AddRange(New Control() {lblDu, dtpDu, lblAu, dtpAu, btnRun})

            Dim dgv As New DataGridView With {
                .Dock = DockStyle.Fill, .SelectionMode = DataGridViewSelectionMode.FullRowSelect,
                .MultiSelect = False, .ReadOnly = True, .AllowUserToAddRows = False,
                .AllowUserToDeleteRows = False, .RowHeadersVisible = False,
                .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill,
                .BackgroundColor = Color.White, .BorderStyle = BorderStyle.None}
            DgvHelper.AppliquerThemeClair(dgv)
            Dim lblTotal As New Label With {.Dock = DockStyle.Bottom, .Height = 30,
                                            .TextAlign = ContentAlignment.MiddleLeft,
                                            .Padding = New Padding(10, 0, 0, 0),
                                            .Font = New Drawing.Font("Segoe UI", 9.5F, FontStyle.Bold),
                                            .ForeColor = Color.FromArgb(30, 30, 80)}

            ' The loader reads the pickers each time it runs, so clicking the button reruns the
            ' query for the newly chosen dates.
            Dim localLoad As Action = Sub()
                                          Try
                                              ' Consommation par consommable sur la période : entrées / sorties,
                                              ' stock restant et sa conversion EN ROULEAUX.
                                              Dim dtR As DataTable = DBConfig.ExecDataTable(
                                                  "SELECT c.nom AS Consommable, c.unite AS Unité, " &
                                                  "  COALESCE(SUM(CASE WHEN m.type_mouvement='entree' THEN m.quantite ELSE 0 END),0) AS Entrées, " &
                                                  "  COALESCE(SUM(CASE WHEN m.type_mouvement='sortie' THEN m.quantite ELSE 0 END),0) AS Sorties, " &
                                                  "  c.stock_actuel AS [Stock actuel], " &
                                                  "  CASE WHEN c.largeur_rouleau > 0 AND c.longueur_rouleau > 0 " &
                                                  "       THEN printf('%.1f', c.stock_actuel / (c.largeur_rouleau * c.longueur_rouleau)) " &
                                                  "       ELSE '—' END AS [≈ Rouleaux] " &
                                                  "FROM consommables c LEFT JOIN mouvements_consommable m " &
                                                  "  ON m.id_consommable = c.id_consommable AND m.is_deleted = 0 " &
                                                  "  AND date(m.date_mouvement) BETWEEN @du AND @au " &
                                                  "WHERE c.is_deleted = 0 GROUP BY c.id_consommable, c.nom, c.unite, " &
                                                  "c.stock_actuel, c.largeur_rouleau, c.longueur_rouleau " &
                                                  "ORDER BY Sorties DESC, c.nom",
                                                  {DBConfig.P("@du", dtpDu.Value.ToString("yyyy-MM-dd")),
                                                   DBConfig.P("@au", dtpAu.Value.ToString("yyyy-MM-dd"))})
                                              dgv.DataSource = dtR
                                              ' Adds up the Sorties column of every row as plain
                                              ' numbers, each in its own row's stock unit.
                                              Dim totalRouleaux As Decimal = 0
                                              If dtR IsNot Nothing Then
                                                  For Each r As DataRow In dtR.Rows
                                                      totalRouleaux += Convert.ToDecimal(r("Sorties"))
                                                  Next
                                              End If
                                              ' Dates use dd/MM/yyyy in the summary; the count is
                                              ' the number of consumables listed, including those
                                              ' with no movement in the period.
                                              lblTotal.Text = $"Période du {dtpDu.Value:dd/MM/yyyy} au {dtpAu.Value:dd/MM/yyyy}  —  " &
                                                              $"{If(dtR Is Nothing, 0, dtR.Rows.Count)} consommable(s)  ·  " &
                                                              $"total sorties : {totalRouleaux.ToString("N2", culture)}"
                                          Catch ex As Exception
                                              MessageBox.Show("Erreur rapport : " & ex.Message, "Erreur",
                                                              MessageBoxButtons.OK, MessageBoxIcon.Error)
                                          End Try
                                      End Sub
            ' The same loader serves the button, so errors surface the same way on opening and on
            ' refresh.
            AddHandler btnRun.Click, Sub(s2, e2) localLoad()

            ' Added in reverse docking order: pnlFiltre docks to the top first, lblTotal to the
            ' bottom, and the grid fills the space between.
            f.Controls.Add(dgv) : f.Controls.Add(lblTotal) : f.Controls.Add(pnlFiltre)
            ' Runs once before the window opens, so the current month's figures are already shown.
            localLoad()
            f.ShowDialog(Me)
        End Using
    End Sub

End Class
