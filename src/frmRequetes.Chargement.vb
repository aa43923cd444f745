Imports Microsoft.Data.Sqlite

Partial Public Class frmRequetes
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a SQLite expression, not a value: the column text is pasted into strftime calls, so a
    ''' value whose month part is '03' yields 'Mars' plus a space and its four-digit year. A NULL or
    ''' unparseable value falls to ELSE '', but concatenating with strftime's NULL year makes the
    ''' whole expression NULL.
    ''' </summary>
    Private Shared Function MoisFr(col As String) As String
        Return "CAST(CASE strftime('%m'," & col & ") " &
               "WHEN '01' THEN 'Janvier'   WHEN '02' THEN 'Février'   WHEN '03' THEN 'Mars' " &
               "WHEN '04' THEN 'Avril'     WHEN '05' THEN 'Mai'       WHEN '06' THEN 'Juin' " &
               "WHEN '07' THEN 'Juillet'   WHEN '08' THEN 'Août'      WHEN '09' THEN 'Septembre' " &
               "WHEN '10' THEN 'Octobre'   WHEN '11' THEN 'Novembre'  WHEN '12' THEN 'Décembre' " &
               "ELSE '' END || ' ' || strftime('%Y'," & col & ") AS TEXT)"
    End Function

    Private Sub frmRequetes_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' With a minimum scroll size of 1100×700, a window made smaller than the filter and grid
        ' layout shows scrollbars instead of clipping controls.
        Me.AutoScroll = True
        Me.AutoScrollMinSize = New Size(1100, 700)
        ' Setting SelectedIndex to 0 inside fires cmbTypeRequete_SelectedIndexChanged before the
        ' invoice buttons exist, which is why that handler checks both for Nothing.
        ConfigurerComboBox()
        ConfigurerDatePickers()
        ConfigurerMenuContextuelVentes()
        ConfigurerBoutonFacturesClient()
        ConfigurerBoutonExportFactures()
        ' Le groupe de recherche occupe le même emplacement que la période.
        gbRecherche.Location = gbPeriode.Location
        ' Runs after the fixed groups are placed, so the optional cash register group is added
        ' last and brought to the front of pnlFiltres.
        ConfigurerFiltreCaisse()
        RepartirStatistiques()
        ' BeginInvoke posts this work to the message queue, so theming and the first statistics
        ' refresh run after Load has returned.
        Me.BeginInvoke(Sub()
                           DgvHelper.AppliquerThemeClair(dgvResultats)
                           MettreAJourStatistiques()
                       End Sub)
    End Sub

    ''' <summary>
    ''' Places the three statistics columns at 5%, 38% and 70% of the panel width, each value label
    ''' aligned under its caption; with a width of 1000 they sit at 50, 380 and 700.
    ''' </summary>
    Private Sub RepartirStatistiques()
        Dim w As Integer = pnlStats.ClientSize.Width
        ' A zero width occurs before layout or when minimized and would stack every label at the
        ' left edge, so positions are left as they are.
        If w > 0 Then
            lblStatsFactures.Left = CInt(w * 0.05) : lblTotalFactures.Left = lblStatsFactures.Left
            lblStatsHT.Left = CInt(w * 0.38) : lblTotalHT.Left = lblStatsHT.Left
            lblStatsTTC.Left = CInt(w * 0.7) : lblTotalTTC.Left = lblStatsTTC.Left
        End If
    End Sub

    Private Sub PnlStats_Resize(sender As Object, e As EventArgs) Handles pnlStats.Resize
        RepartirStatistiques()
    End Sub

    ''' <summary>
    ''' The order of these items is the index contract used by cmbTypeRequete_SelectedIndexChanged,
    ''' btnExecuter_Click and txtRecherche_TextChanged; inserting or moving an entry shifts every
    ''' hard-coded index in those three places.
    ''' </summary>
    Private Sub ConfigurerComboBox()
        cmbTypeRequete.Items.Clear()
        cmbTypeRequete.Items.Add("Ventes du Jour")
        cmbTypeRequete.Items.Add("Ventes de la Semaine")
        cmbTypeRequete.Items.Add("Ventes du Mois")
        cmbTypeRequete.Items.Add("Ventes de l'Année")
        cmbTypeRequete.Items.Add("Toutes les Ventes")
        cmbTypeRequete.Items.Add("Ventes par Jour")
        cmbTypeRequete.Items.Add("Ventes par Semaine")
        cmbTypeRequete.Items.Add("Ventes par Mois")
        cmbTypeRequete.Items.Add("Ventes par Année")
        cmbTypeRequete.Items.Add("Meilleures Ventes (Top 20)")
        cmbTypeRequete.Items.Add("Stock Disponible d'un Produit")
        cmbTypeRequete.Items.Add("Rechercher un Produit")
        cmbTypeRequete.Items.Add("Différence Entrées/Sorties Stock")
        cmbTypeRequete.Items.Add("Top 10 Clients")
        cmbTypeRequete.Items.Add("Stock Critique / Rupture")
        cmbTypeRequete.Items.Add("Rapport TVA Mensuel")
        cmbTypeRequete.Items.Add("État des Produits (Stock & CA)")
        cmbTypeRequete.Items.Add("Factures d'un Client")
        cmbTypeRequete.SelectedIndex = 0
    End Sub

    Private Sub ConfigurerDatePickers()
        ' Default period is the thirty days before today through today.
        dtpDateDebut.Value = DateTime.Today.AddDays(-30)
        dtpDateFin.Value = DateTime.Today
    End Sub

    Private Sub cmbTypeRequete_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbTypeRequete.SelectedIndexChanged
        Dim idx As Integer = cmbTypeRequete.SelectedIndex
        ' Indices : 5..9 & 12,13,15,16 = période / 10,11,17 = recherche
        Dim avecPeriode As Boolean = (idx = 5 OrElse idx = 6 OrElse idx = 7 OrElse idx = 8 OrElse idx = 9 OrElse
                                  idx = 12 OrElse idx = 13 OrElse idx = 15 OrElse idx = 16)
        Dim avecRecherche As Boolean = (idx = 10 OrElse idx = 11 OrElse idx = 17)
        ' Le groupe de filtre et le groupe de recherche occupent le même emplacement
        gbPeriode.Visible = avecPeriode
        gbRecherche.Visible = avecRecherche
        If avecRecherche Then
            If idx = 10 Then
                gbRecherche.Text = " 🔎 Recherche de produit "
                txtRecherche.AccessibleDescription = " Code ou nom du produit..."
            ElseIf idx = 17 Then
                gbRecherche.Text = " 🔎 Recherche client "
                txtRecherche.AccessibleDescription = " Nom, prénom, société ou téléphone..."
            Else
                gbRecherche.Text = " 🔎 Recherche "
                txtRecherche.AccessibleDescription = " Mot-clé..."
            End If
        End If
        ' Le bouton imprimer n'est visible que pour les factures d'un client
        If btnImprimerFactures IsNot Nothing Then btnImprimerFactures.Visible = (idx = 17)
        ' L'export Excel global est masqué dans cette vue (l'export est par facture)
        If btnExporterFactures IsNot Nothing Then btnExporterFactures.Visible = False
        ' Cohérence de l'état du bouton
        btnExecuter.Enabled = If(avecRecherche, Not String.IsNullOrWhiteSpace(txtRecherche.Text), True)
        MettreAJourStatistiques()
    End Sub

    ''' <summary>
    ''' Work runs synchronously on the UI thread; the progress bar only jumps from 0 to 100 and is
    ''' hidden again in Finally, whether the report succeeds or throws.
    ''' </summary>
    Private Sub btnExecuter_Click(sender As Object, e As EventArgs) Handles btnExecuter.Click
        Try
            progressBar.Visible = True
            progressBar.Value = 0

            Select Case cmbTypeRequete.SelectedIndex
                Case 0 : AfficherVentesDuJour()
                Case 1 : AfficherVentesDeLaSemaine()
                Case 2 : AfficherVentesDuMois()
                Case 3 : AfficherVentesDeLAnnee()
                Case 4 : AfficherToutesLesVentes()
                Case 5 : AfficherVentesParJour()
                Case 6 : AfficherVentesParSemaine()
                Case 7 : AfficherVentesParMois()
                Case 8 : AfficherVentesParAnnee()
                Case 9 : AfficherMeilleuresVentes()
                Case 10 : AfficherStockProduit()
                Case 11 : RechercherProduit()
                Case 12 : AfficherDifferenceStock()
                Case 13 : AfficherTopClients()
                Case 14 : AfficherStockCritique()
                Case 15 : AfficherTVAMensuelle()
                Case 16 : AfficherEtatProduits()
                ' An index outside 0 to 17 runs no report, but the statistics refresh and export
                ' check still run against the current grid.
                Case 17 : AfficherFacturesClient()
            End Select

            progressBar.Value = 100
            MettreAJourStatistiques()
            ' L'export Excel aplati n'a de sens que pour une liste de ventes
            If btnExporterFactures IsNot Nothing Then
                ' The Num_Facture column serves as the marker of an invoice list, so export
                ' appears only for reports that return that column and at least one row.
                btnExporterFactures.Visible = (dgvResultats.Columns("Num_Facture") IsNot Nothing AndAlso
                                               dgvResultats.Rows.Count > 0)
            End If

        Catch ex As Exception
            MessageBox.Show("Erreur : " & ex.Message, "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            progressBar.Visible = False
        End Try
    End Sub

    Private Sub txtRecherche_TextChanged(sender As Object, e As EventArgs) Handles txtRecherche.TextChanged
        Dim i As Integer = cmbTypeRequete.SelectedIndex
        ' Must list the same indices as avecRecherche; other reports never have their button state
        ' changed by typing.
        If i = 10 OrElse i = 11 OrElse i = 17 Then
            btnExecuter.Enabled = Not String.IsNullOrWhiteSpace(txtRecherche.Text)
        End If
    End Sub

    Private Sub txtRecherche_KeyDown(sender As Object, e As KeyEventArgs) Handles txtRecherche.KeyDown
        ' Enter runs the report only when the button is enabled, so an empty search is never
        ' executed from the keyboard.
        If e.KeyCode = Keys.Enter AndAlso btnExecuter.Enabled Then
            ' SuppressKeyPress stops the Enter key from reaching the TextBox, avoiding the system
            ' beep on a single-line box.
            e.Handled = True : e.SuppressKeyPress = True
            btnExecuter_Click(btnExecuter, EventArgs.Empty)
        End If
    End Sub

    ' ================================================================
    '  FILTRE PAR CAISSE (mode multi-caisse uniquement)
    '  _idCaisseFiltre = 0 -> toutes les caisses autorisees
    ' ================================================================

    ''' <summary>Cree le filtre caisse (multi-caisse uniquement), sans jamais faire echouer le chargement.</summary>
    Private Sub ConfigurerFiltreCaisse()
        ' Any failure while building the filter leaves no combo and a zero filter, so the form
        ' still loads and reports run without a register condition.
        Try
            ConstruireFiltreCaisse()
        Catch
            cmbCaisse = Nothing
            _idCaisseFiltre = 0
        End Try
    End Sub

    Private Sub ConstruireFiltreCaisse()
        ' Outside multi-register mode no group is created, leaving cmbCaisse as Nothing.
        If Not CaisseManager.ModeMultiCaisse() Then Return

        Dim gbCaisse As New GroupBox() With {
            .Text = " 🗄 Caisse ",
            .BackColor = Color.White,
            .Font = New Font("Segoe UI", 10, FontStyle.Bold),
            .ForeColor = Color.FromArgb(26, 115, 232),
            .Location = New Point(725, 15),
            .Size = New Size(240, 100),
            .TabStop = False}

        cmbCaisse = New ComboBox() With {
            .BackColor = Color.White,
            .DropDownStyle = ComboBoxStyle.DropDownList,
            .FlatStyle = FlatStyle.Flat,
            .Font = New Font("Segoe UI", 10, FontStyle.Regular),
            .Location = New Point(45, 45),
            .Size = New Size(180, 25)}

        ' Pictogramme emoji comme les autres filtres du formulaire
        Dim lblIconeCaisse As New Label() With {
            .AutoSize = True,
            .Font = New Font("Segoe UI", 16, FontStyle.Regular),
            .ForeColor = Color.FromArgb(26, 115, 232),
            .Location = New Point(15, 42),
            .Text = "🗄"}

        ' Combo : 0 = toutes les caisses, sinon une caisse precise
        Dim dt As New DataTable()
        dt.Columns.Add("id_caisse", GetType(Integer))
        dt.Columns.Add("nom_caisse", GetType(String))
        ' Row 0 is the "all registers" choice, matching the meaning of a zero _idCaisseFiltre.
        dt.Rows.Add(0, "Toutes les caisses")

        ' If the authorised register list cannot be read, the combo keeps only the "all" row.
        Try
            Dim table = CaisseManager.CaissesAutorisees()
            If table IsNot Nothing Then
                For Each r As DataRow In table.Rows
                    dt.Rows.Add(CInt(r("id_caisse")), r("nom_caisse").ToString())
                Next
            End If
        Catch
            ' table caisse absente -> simple filtre "toutes les caisses"
        End Try

        gbCaisse.Controls.Add(cmbCaisse)
        gbCaisse.Controls.Add(lblIconeCaisse)
        pnlFiltres.Controls.Add(gbCaisse)
        gbCaisse.BringToFront()

        cmbCaisse.DisplayMember = "nom_caisse"
        cmbCaisse.ValueMember = "id_caisse"
        ' DataSource is bound after DisplayMember and ValueMember are set, so SelectedValue
        ' returns the id_caisse integer rather than a row object.
        cmbCaisse.DataSource = dt
        If cmbCaisse.Items.Count > 0 Then cmbCaisse.SelectedIndex = 0
        _idCaisseFiltre = 0

        ' Le filtre prend effet immediatement, sans attendre l'execution
        AddHandler cmbCaisse.SelectedIndexChanged, Sub(s, e)
                                                       ' A value that is not numeric leaves the previous
                                                       ' filter in place.
                                                       If cmbCaisse.SelectedValue IsNot Nothing AndAlso IsNumeric(cmbCaisse.SelectedValue) Then
                                                           _idCaisseFiltre = CInt(cmbCaisse.SelectedValue)
                                                       End If
                                                   End Sub
    End Sub

    ''' <summary>Ajoute la condition caisse aux SQL de ventes validees (mode multi-caisse).</summary>
    Private Function AppliquerFiltreCaisse(sql As String) As String
        ' Only SQL containing this exact literal, written with the alias f, is filtered; stock and
        ' product reports without it pass through unchanged.
        If String.IsNullOrEmpty(sql) OrElse Not sql.Contains("WHERE f.statut IN ('validée','payée')") Then Return sql

        ' The alias "f" must match the table alias used in the status condition above.
        Dim filtre = CaisseManager.FiltreCaisseSql("f", _idCaisseFiltre)
        ' An empty fragment means no register restriction applies, so the SQL is returned as is.
        If filtre = "" Then Return sql

        ' The fragment is appended directly after the closing parenthesis, so it carries its own
        ' connective; Replace changes every occurrence, filtering each matching clause in a
        ' multi-part query.
        Return sql.Replace("WHERE f.statut IN ('validée','payée')",
                           "WHERE f.statut IN ('validée','payée')" & filtre)
    End Function

    ''' <summary>Point d'entree unique des requetes du module (applique le filtre caisse).</summary>
    Private Function ExecRapport(sql As String, ParamArray parametres As Microsoft.Data.Sqlite.SqliteParameter()) As DataTable
        ' Parameters pass through untouched; the register condition is added as SQL text, not as a
        ' parameter, before the query runs.
        Return DBConfig.ExecDataTable(AppliquerFiltreCaisse(sql), parametres)
    End Function

End Class
