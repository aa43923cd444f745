Imports System.Text
Partial Public Class FrmVente
    Inherits System.Windows.Forms.Form

    ' Variables pour le client actuel

    ''' <summary>
    ''' Sets up the form and then locks it: GererInterface(False) disables the three sale panels,
    ''' and they are unlocked only in the Shown handler once a user has been loaded. The
    ''' cash-register check runs last, after the controls are already initialised and locked.
    ''' </summary>
    Private Sub FrmVente_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.AutoScroll = True
        ' With AutoScroll on, scrollbars appear whenever the client area is smaller than 1050 by
        ' 590 pixels, so the whole layout stays reachable on small screens.
        Me.AutoScrollMinSize = New System.Drawing.Size(1050, 590)

        ' KeyPreview lets the form see key presses before the focused control handles them.
        Me.KeyPreview = True

        ' Initialisation
        InitialiserFormulaire()
        DgvHelper.AppliquerThemeClair(dgvPanier)

        ' Désactiver tout par défaut
        GererInterface(False)

        ' Vérifier la caisse AVANT de permettre la vente
        If Not EvnoFen.CaisseManager.VerifierCaissePourVente(Me) Then Return
    End Sub

    ''' <summary>
    ''' Runs once the window is on screen. The Wi-Fi scanner starts first, whether or not anyone is
    ''' logged in. A session user is then required: if none exists, the login dialog is shown, and
    ''' any result other than OK closes the form. In both paths ChargerUtilisateurConnecte runs
    ''' before NouvelleVente, so the panels and role rights are set before the new sale begins.
    ''' </summary>
    Private Sub FrmVente_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Forcer le recalcul du AutoScroll après que la fenêtre est affichée
        Me.AutoScrollMinSize = New System.Drawing.Size(1050, 590)

        ' Démarrer le scanner WiFi
        DémarrerScannerWiFi()

        ' After a successful login, ChargerUtilisateurConnecte reads SessionMananger.CurrentUser
        ' again. If that is still Nothing, it takes its own fallback branch.
        If SessionMananger.CurrentUser Is Nothing Then
            Dim frm As New Frmlogin()
            If frm.ShowDialog() = DialogResult.OK Then
                ChargerUtilisateurConnecte()
                NouvelleVente()
            Else
                ' Return ends the handler here, so NouvelleVente is never called on a form that is
                ' closing.
                Me.Close()
                Return
            End If
        Else
            ChargerUtilisateurConnecte()
            NouvelleVente()
        End If

    End Sub

    ''' <summary>
    ''' The ScanReçu handler is attached before Démarrer is called, so no scan can arrive without a
    ''' listener. Any exception only writes its message into the status label, and selling continues
    ''' without the scanner.
    ''' </summary>
    Private Sub DémarrerScannerWiFi()
        Try
            AddHandler _scanner.ScanReçu, AddressOf ScannerWiFi_ScanReçu
            _scanner.OuvrirPortPareFeu()
            ' Démarrer reports success as a Boolean. Only then is UrlScanner shown, and the label
            ' colour tells the cashier whether the scanner is usable.
            If _scanner.Démarrer() Then
                lblScannerWifi.Text = $"Scanner WiFi : {_scanner.UrlScanner}  [cliquer pour QR]"
                lblScannerWifi.ForeColor = Color.FromArgb(74, 222, 128)
            Else
                lblScannerWifi.Text = "Scanner WiFi : non disponible"
                lblScannerWifi.ForeColor = Color.FromArgb(251, 191, 36)
            End If
        Catch ex As Exception
            lblScannerWifi.Text = "Scanner WiFi : erreur - " & ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the scanner's thread. Control.Invoke is synchronous, so that thread waits until the
    ''' code has been handled on the UI thread, and scans are processed one at a time in arrival
    ''' order.
    ''' </summary>
    Private Sub ScannerWiFi_ScanReçu(code As String)
        ' Le scan arrive depuis un autre thread
        If Me.InvokeRequired Then
            Me.Invoke(New Action(Sub() TraiterCodeScanné(code)))
            Return
        End If
        TraiterCodeScanné(code)
    End Sub

    ''' <summary>
    ''' Blank or whitespace-only scans are ignored. Any other code is written into the code box and
    ''' goes through exactly the same search as pressing Enter there: exact code first, then partial
    ''' match.
    ''' </summary>
    Private Sub TraiterCodeScanné(code As String)
        code = code.Trim()
        If Not String.IsNullOrEmpty(code) Then
            txtCodeProduit.Text = code
            RechercherProduit()
        End If
    End Sub

    ''' <summary>
    ''' Selecting index 0 of cmbModePaiement raises SelectedIndexChanged, which sets the Mobile
    ''' Money fields' visibility to match the first payment mode.
    ''' </summary>
    Private Sub InitialiserFormulaire()
        cmbTypeClient.SelectedIndex = 0
        cmbModePaiement.SelectedIndex = 0
        Timer1.Start()
        ConfigurerNumericUpDown()
    End Sub

    ''' <summary>
    ''' The check compares the displayed item text exactly and is case-sensitive, so renaming the
    ''' "Mobile Money" item in the list would hide the number field for good.
    ''' </summary>
    Private Sub cmbModePaiement_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbModePaiement.SelectedIndexChanged
        ' Afficher le champ Mobile Money uniquement si elle est sélectionnée
        Dim estMobileMoney = (cmbModePaiement.Text = "Mobile Money")
        txtNumeroMobileMoney.Visible = estMobileMoney
        lblNumeroMobileMoney.Visible = estMobileMoney
        ' Clearing the number whenever another mode is chosen means a number typed earlier never
        ' stays with a cash or other payment.
        If Not estMobileMoney Then txtNumeroMobileMoney.Text = ""
    End Sub

    ''' <summary>
    ''' Minimum is set before Value, so Value = 1 is always inside the range. With three decimals
    ''' the quantity can be fractional, for example 0.250 or 1.5, while the arrow keys still step by
    ''' whole units.
    ''' </summary>
    Private Sub ConfigurerNumericUpDown()
        nudQuantite.Minimum = 1
        nudQuantite.Maximum = 1000000
        nudQuantite.Value = 1
        nudQuantite.DecimalPlaces = 3
        nudQuantite.ThousandsSeparator = False
        nudQuantite.Increment = 1
    End Sub

    ''' <summary>
    ''' Fills utilisateurConnecte and then unlocks the interface. In the fallback branch a user with
    ''' role "User" is created, so GererInterface gives it the non-admin rights: price read-only, no
    ''' remove or cancel. Any exception leaves the interface locked.
    ''' </summary>
    Private Sub ChargerUtilisateurConnecte()
        Try
            ' ÉTAPE 1: Obtenir l'utilisateur depuis SessionMananger
            If SessionMananger.CurrentUser IsNot Nothing Then
                utilisateurConnecte = SessionMananger.CurrentUser
                ' Affichage discret dans StatusStrip si disponible
                If lblUtilisateur IsNot Nothing AndAlso Not lblUtilisateur.IsDisposed Then
                    lblUtilisateur.Text = "Utilisateur: " & utilisateurConnecte.Username & " (" & utilisateurConnecte.Role & ")"
                End If
                GererInterface(True)
            Else
                ' Mode test
                utilisateurConnecte = New UserInfo() With {
                    .UserId = 1,
                    .Username = "Mode Test",
                    .Role = "User"
                }
                If lblUtilisateur IsNot Nothing Then
                    lblUtilisateur.Text = "Utilisateur: " & utilisateurConnecte.Username
                End If
                GererInterface(True)
            End If
        Catch ex As Exception
            MessageBox.Show("Erreur lors du chargement de l'utilisateur: " & ex.Message, "Erreur",
                       MessageBoxButtons.OK, MessageBoxIcon.Error)
            GererInterface(False)
        End Try
    End Sub

    ''' <summary>
    ''' False disables all three panels, whatever the role. True enables them and then applies role
    ''' rights: only a role equal to "admin", ignoring case ("Admin" and "ADMIN" also match), can
    ''' remove items, cancel and edit the price. If utilisateurConnecte is Nothing, the buttons and
    ''' price box keep their current state.
    ''' </summary>
    Private Sub GererInterface(estConnecte As Boolean)
        If Not estConnecte Then
            TableLayoutPanel2.Enabled = False
            TableLayoutPanel4.Enabled = False
            TableLayoutPanel5.Enabled = False
            lblStatus.Text = "VERROUILLÉ - Veuillez vous connecter"
            lblStatus.ForeColor = Drawing.Color.Red
        Else
            TableLayoutPanel2.Enabled = True
            TableLayoutPanel4.Enabled = True
            TableLayoutPanel5.Enabled = True
            lblStatus.Text = "Prêt - Vente autorisée"
            lblStatus.ForeColor = Drawing.Color.White

            If utilisateurConnecte IsNot Nothing Then
                If String.Equals(utilisateurConnecte.Role, "admin", StringComparison.OrdinalIgnoreCase) Then
                    ' Admin: accès complet
                    btnRetirerProduit.Enabled = True
                    btnAnnuler.Enabled = True
                    txtPrixVente.ReadOnly = False
                    txtPrixVente.BackColor = Drawing.Color.White
                Else
                    ' User: prix verrouillé
                    btnRetirerProduit.Enabled = False
                    btnAnnuler.Enabled = False
                    txtPrixVente.ReadOnly = True
                    txtPrixVente.BackColor = Drawing.Color.WhiteSmoke
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' An Id greater than zero means a registered client. The name is built as Nom, a space and
    ''' Prenom, with " (Societe)" appended only when a company is set, giving for example "Nom
    ''' Prenom (Societe)". Otherwise the fields show the unregistered-client text and the address
    ''' and phone are cleared.
    ''' </summary>
    Private Sub AfficherClient()
        If clientActuel.Id > 0 Then
            cmbTypeClient.Text = clientActuel.Type
            txtNomClient.Text = clientActuel.Nom & " " & clientActuel.Prenom
            If Not String.IsNullOrEmpty(clientActuel.Societe) Then
                txtNomClient.Text &= " (" & clientActuel.Societe & ")"
            End If
            txtAdresseClient.Text = clientActuel.Adresse
            txtTelephoneClient.Text = clientActuel.Telephone
        Else
            txtNomClient.Text = "CLIENT NON ENREGISTRÉ"
            txtAdresseClient.Text = ""
            txtTelephoneClient.Text = ""
        End If
    End Sub

#Region "Recherche produit"

    ''' <summary>
    ''' SuppressKeyPress stops the Enter key from going any further, so it causes no beep and
    ''' reaches no other handler.
    ''' </summary>
    Private Sub txtCodeProduit_KeyDown(sender As Object, e As KeyEventArgs) Handles txtCodeProduit.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            RechercherProduit()
        End If
    End Sub

    Private Sub txtNomProduit_KeyDown(sender As Object, e As KeyEventArgs) Handles txtNomProduit.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            ' Stopping the name timer first means this immediate search is not followed by a
            ' second, delayed search on the same text.
            _timerNomProduit.Stop()
            RechercherProduitParNom()   ' Enter = recherche immédiate, pas de délai
        End If
    End Sub

    ''' <summary>
    ''' Runs a two-step search on the code box. The first query looks for an exact code, the second
    ''' for a partial match on code or name. The caisse category filter is appended to both queries
    ''' directly after the last condition, so the filter string must carry its own leading space and
    ''' AND.
    ''' </summary>
    Private Sub RechercherProduit()
        Dim terme = txtCodeProduit.Text.Trim()
        If String.IsNullOrEmpty(terme) Then
            MessageBox.Show("Veuillez entrer un code ou un nom de produit.",
                        "Recherche", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        Dim filtre = EvnoFen.CaisseManager.FiltreCategoriesSql("p")

        Try
            ' Essai 1 — code exact
            Dim dtExact = DBConfig.ExecDataTable("SELECT p.*, c.nom_categorie " &
            "FROM produits p LEFT JOIN categories c ON p.id_categorie = c.id_categorie " &
            "WHERE p.code_produit = @code AND p.is_deleted = 0" & filtre,
            DBConfig.P("@code", terme))

            ' An exact code always wins. For example, typing 12 loads product 12 even when codes
            ' 123 and 512 would also match the partial search.
            If dtExact.Rows.Count > 0 Then
                ChargerProduitDepuisDataRow(dtExact.Rows(0))
                Return
            End If

            ' Essai 2 — recherche floue (LIKE) sur code OU nom
            Dim dt = DBConfig.ExecDataTable("SELECT p.*, c.nom_categorie " &
            "FROM produits p LEFT JOIN categories c ON p.id_categorie = c.id_categorie " &
            "WHERE (p.code_produit LIKE @s OR p.nom_produit LIKE @s)  " &
            " AND p.is_deleted = 0 " & filtre & " " &
            "ORDER BY p.nom_produit",
            DBConfig.P("@s", "%" & terme & "%"))

            Select Case dt.Rows.Count
                Case 0
                    System.Media.SystemSounds.Exclamation.Play()
                    MessageBox.Show(MessageProduitIntrouvable(terme),
                                "Produit introuvable", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    ReinitialiserChampsProduit()

                Case 1
                    ChargerProduitDepuisDataRow(dt.Rows(0))

                Case Else
                    ' Plusieurs produits : on liste et on demande de préciser
                    Dim sb = New StringBuilder()
                    ' At most eight products are listed. With 11 matches, eight lines are shown,
                    ' followed by "… et 3 autres."
                    Dim max = Math.Min(dt.Rows.Count, 8)
                    For i = 0 To max - 1
                        Dim r = dt.Rows(i)
                        sb.AppendLine($"  [{r("code_produit")}]  {r("nom_produit")}  " &
                                  $"(stock: {r("stock_actuel")} {r("unite_mesure")})")
                    Next
                    If dt.Rows.Count > max Then
                        sb.AppendLine($"  … et {dt.Rows.Count - max} autres.")
                    End If
                    MessageBox.Show($"{dt.Rows.Count} produits trouvés pour « {terme} » :" & vbCrLf &
                                sb.ToString() & vbCrLf &
                                "Saisissez un code ou un nom plus précis pour affiner.",
                                "Plusieurs produits trouvés", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' Selecting the text lets the cashier type a more precise term straight over
                    ' the old one.
                    txtCodeProduit.SelectAll()
                    txtCodeProduit.Focus()
            End Select

        Catch ex As Exception
            MessageBox.Show("Erreur lors de la recherche : " & ex.Message,
                        "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Searches by name only. A single match is reloaded by id because this query returns only a
    ''' few columns, while ChargerProduitDepuisDataRow receives the full p.* row from
    ''' ChargerProduitParId. Several matches open the pick list.
    ''' </summary>
    Private Sub RechercherProduitParNom()
        Dim nomRecherche = txtNomProduit.Text.Trim()
        If String.IsNullOrEmpty(nomRecherche) Then
            MessageBox.Show("Veuillez entrer un nom de produit.",
                        "Recherche", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        Try
            ' COALESCE puts '—' in place of a missing category, so the category column of the pick
            ' list is never empty.
            Dim dt = DBConfig.ExecDataTable(
            "SELECT p.id_produit, p.code_produit, p.nom_produit, " &
            "       COALESCE(c.nom_categorie,'—') AS nom_categorie, " &
            "       p.prix_vente, p.stock_actuel, p.unite_mesure " &
            "FROM produits p " &
            "LEFT JOIN categories c ON p.id_categorie = c.id_categorie " &
            "WHERE p.nom_produit LIKE @nom AND p.is_deleted = 0 " &
            EvnoFen.CaisseManager.FiltreCategoriesSql("p") &
            " ORDER BY p.nom_produit",
            DBConfig.P("@nom", "%" & nomRecherche & "%"))

            Select Case dt.Rows.Count
                Case 0
                    System.Media.SystemSounds.Exclamation.Play()
                    MessageBox.Show(MessageProduitIntrouvable(nomRecherche),
                                "Produit introuvable", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    ReinitialiserChampsProduit()

                Case 1
                    ' Résultat unique : charger directement sans popup
                    Dim idUnique = CInt(dt.Rows(0)("id_produit"))
                    ChargerProduitParId(idUnique)

                Case Else
                    ' Plusieurs résultats : dialogue de sélection
                    Dim idChoisi = AfficherDialogueSelectionProduit(dt, nomRecherche)
                    ' The dialog returns 0 when it is cancelled or closed without a selection.
                    ' Focus then goes back to the name box with its text selected.
                    If idChoisi > 0 Then
                        ChargerProduitParId(idChoisi)
                    Else
                        txtNomProduit.SelectAll()
                        txtNomProduit.Focus()
                    End If
            End Select

        Catch ex As Exception
            MessageBox.Show("Erreur lors de la recherche : " & ex.Message,
                        "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a modal pick list and returns the chosen id_produit, or 0. idProduit is captured by
    ''' the selection lambda, which is the only place that sets it, so closing in any other way
    ''' leaves 0.
    ''' </summary>
    Private Function AfficherDialogueSelectionProduit(dt As DataTable, terme As String) As Integer
        Dim idProduit As Integer = 0

        Using dlg As New Form()
            dlg.Text = $"Sélectionner un produit  —  {dt.Rows.Count} résultat(s) pour « {terme} »"
            dlg.Size = New Size(720, 400)
            dlg.MinimumSize = New Size(500, 300)
            dlg.StartPosition = FormStartPosition.CenterParent
            dlg.FormBorderStyle = FormBorderStyle.Sizable
            dlg.MaximizeBox = False
            dlg.BackColor = Color.FromArgb(245, 247, 254)
            dlg.Font = New Drawing.Font("Segoe UI", 9.5F)

            ' Label instruction
            Dim lblInfo As New Label() With {
                .Text = "Double-cliquez sur un produit pour le sélectionner :",
                .Dock = DockStyle.Top,
                .Height = 30,
                .Font = New Font("Segoe UI", 9.5F),
                .ForeColor = Color.FromArgb(50, 70, 130),
                .Padding = New Padding(8, 6, 0, 0)
            }

            ' DataGridView avec les résultats
            Dim dgv As New DataGridView() With {
                .Dock = DockStyle.Fill,
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect,
                .MultiSelect = False,
                .ReadOnly = True,
                .AllowUserToAddRows = False,
                .AllowUserToDeleteRows = False,
                .RowHeadersVisible = False,
                .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill,
                .BackgroundColor = Color.White,
                .BorderStyle = BorderStyle.None,
                .CellBorderStyle = DataGridViewCellBorderStyle.SingleHorizontal,
                .GridColor = Color.FromArgb(215, 224, 245)
            }

            ' Appliquer le thème FA
            DgvHelper.AppliquerThemeClair(dgv)

            ' Colonnes allégées — on n'affiche que les infos utiles pour choisir
            ' (on garde id_produit caché pour charger après)
            Dim dtAffichage As New DataTable()
            ' The grid is bound to a separate display table that holds the id and preformatted
            ' strings. The result table is never changed.
            dtAffichage.Columns.Add("id_produit", GetType(Integer))
            dtAffichage.Columns.Add("Code", GetType(String))
            dtAffichage.Columns.Add("Nom du produit", GetType(String))
            dtAffichage.Columns.Add("Catégorie", GetType(String))
            dtAffichage.Columns.Add("Prix vente", GetType(String))
            dtAffichage.Columns.Add("Stock", GetType(String))

            For Each r As DataRow In dt.Rows
                ' The price uses N0 and so is rounded to whole units with the current culture's
                ' separators; for example 1500 becomes "1 500 FCFA" or "1,500 FCFA". The stock is
                ' the value followed by its unit, such as "3.5 kg".
                dtAffichage.Rows.Add(
                CInt(r("id_produit")),
                r("code_produit").ToString(),
                r("nom_produit").ToString(),
                r("nom_categorie").ToString(),
                CDec(r("prix_vente")).ToString("N0") & " FCFA",
                r("stock_actuel").ToString() & " " & r("unite_mesure").ToString()
            )
            Next

            ' Cacher la colonne id_produit
            AddHandler dgv.DataBindingComplete,
            Sub(s, ev)
                ' Runs after binding. The id column is only hidden, so its value is still there
                ' for the selection step to read.
                If dgv.Columns.Contains("id_produit") Then
                    dgv.Columns("id_produit").Visible = False
                End If
                ' Coloriser la cellule stock : rouge si 0, orange si < 5
                For Each row As DataGridViewRow In dgv.Rows
                    Dim cellStock = row.Cells("Stock")
                    If cellStock Is Nothing OrElse cellStock.Value Is Nothing Then Continue For
                    ' Extraire le chiffre avant le premier espace
                    Dim stockStr = cellStock.Value.ToString().Split(" ")(0)
                    Dim stock As Decimal
                    If Decimal.TryParse(stockStr, stock) Then
                        cellStock.Style.ForeColor = If(stock = 0, Color.Red,
                                                   If(stock < 5, Color.OrangeRed, DgvHelper.BTextDark))
                    End If
                Next
            End Sub

            ' The DataBindingComplete handler is attached before DataSource is set, so it is in
            ' place for the first binding.
            dgv.DataSource = dtAffichage

            ' Panneau boutons
            Dim pnlBas As New Panel() With {.Dock = DockStyle.Bottom, .Height = 45,
                                        .Padding = New Padding(8, 6, 8, 6)}

            Dim btnOk As New Button() With {
            .Text = "✔  Sélectionner", .Dock = DockStyle.Right, .Width = 160,
            .BackColor = Color.FromArgb(67, 97, 238), .ForeColor = Color.White,
            .FlatStyle = FlatStyle.Flat, .Font = New Font("Segoe UI", 9.5F, FontStyle.Bold)
        }
            btnOk.FlatAppearance.BorderSize = 0

            Dim btnAnnuler As New Button() With {
            .Text = "Annuler", .Dock = DockStyle.Right, .Width = 100,
            .BackColor = Color.FromArgb(230, 230, 240), .ForeColor = Color.FromArgb(60, 60, 80),
            .FlatStyle = FlatStyle.Flat, .Font = New Font("Segoe UI", 9.5F)
        }
            btnAnnuler.FlatAppearance.BorderSize = 0

            pnlBas.Controls.AddRange({btnOk, btnAnnuler})

            ' Méthode de sélection locale
            Dim selectionner As Action = Sub()
                                             ' With no selected row nothing happens and the dialog
                                             ' stays open. Otherwise the id is read from the
                                             ' hidden column and the dialog closes with OK.
                                             If dgv.SelectedRows.Count > 0 Then
                                                 idProduit = CInt(dgv.SelectedRows(0).Cells("id_produit").Value)
                                                 dlg.DialogResult = DialogResult.OK
                                                 dlg.Close()
                                             End If
                                         End Sub

            AddHandler dgv.CellDoubleClick, Sub(s, ev)
                                                selectionner()
                                            End Sub
            AddHandler btnOk.Click, Sub(s, ev) selectionner()
            ' Cancel closes without setting idProduit, so the caller receives 0.
            AddHandler btnAnnuler.Click, Sub(s, ev) dlg.Close()

            dlg.Controls.AddRange({pnlBas, dgv, lblInfo})
            ' Passing Me as owner lets CenterParent centre the dialog on the sales form.
            ' ShowDialog blocks until it closes, and Using then disposes the dialog together with
            ' its controls.
            dlg.ShowDialog(Me)
        End Using

        Return idProduit
    End Function

    ''' <summary>
    ''' Loads a product by id, but only while it is not deleted. If no row comes back, nothing is
    ''' loaded and no message is shown.
    ''' </summary>
    Private Sub ChargerProduitParId(idProduit As Integer)
        Try
            Dim dt = DBConfig.ExecDataTable(
            "SELECT p.*, c.nom_categorie " &
            "FROM produits p LEFT JOIN categories c ON p.id_categorie = c.id_categorie " &
            "WHERE p.id_produit = @id AND p.is_deleted = 0",
            DBConfig.P("@id", idProduit))

            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                ChargerProduitDepuisDataRow(dt.Rows(0))
            End If
        Catch ex As Exception
            MessageBox.Show("Erreur : " & ex.Message, "Erreur",
                        MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' ── Message d'erreur riche ────────────────────────────────────

    Private Function MessageProduitIntrouvable(saisie As String) As String
        ' The extra note is added only when FiltreCategoriesSql returns a non-empty filter, that
        ' is, when the current caisse limits the categories it sells. In that case the product may
        ' belong to another caisse.
        Dim msg = $"Aucun produit trouvé pour « {saisie} »."
        Dim filtre = EvnoFen.CaisseManager.FiltreCategoriesSql("p")
        If filtre <> "" Then
            msg &= vbCrLf & vbCrLf &
               $"La caisse « {EvnoFen.CaisseManager.NomCaisseCourante()} » ne vend que certaines " &
               "catégories : ce produit relève peut-être d'une autre caisse."
        End If
        Return msg
    End Function

#End Region


End Class
