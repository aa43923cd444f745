Imports Microsoft.Data.Sqlite

''' <summary>
''' Journal of mouvements_stock, hosted in Form1's PnlContent by the "Mouvements" menu. The grid
''' lists the non-deleted movements of the chosen period, optionally narrowed to one product and
''' one type. The bottom panel records the two manual types, 'perte' and 'ajustement': one
''' transaction changes produits.stock_actuel and logs the movement with the logged-in user, the
''' same way FrmApprovisionnement and FrmRetours log theirs (no trigger writes mouvements_stock).
''' </summary>
Public Class MouvementStockForm

    Private Sub MouvementStockForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.AutoScroll = True
        DgvHelper.AppliquerThemeClair(dgvMouvements)
        ' The period defaults to the last 30 days, like the reports screen.
        dtpDebut.Value = DateTime.Today.AddDays(-30)
        dtpFin.Value = DateTime.Today
        cmbTypeFiltre.SelectedIndex = 0
        cmbType.SelectedIndex = 1
        ChargerProduits()
        ChargerMouvements()
    End Sub

    ''' <summary>
    ''' Fills both product combos. Only stocked articles are listed: services have no stock to
    ''' move. The filter combo gets an extra "(Tous les produits)" row with id 0.
    ''' </summary>
    Private Sub ChargerProduits()
        Try
            Dim dt = DBConfig.ExecDataTable(
                "SELECT id_produit, code_produit || ' — ' || nom_produit AS libelle FROM produits " &
                "WHERE is_deleted = 0 AND COALESCE(type_produit, 'article') = 'article' ORDER BY nom_produit", Nothing)
            If dt Is Nothing Then dt = New DataTable()

            cmbProduit.DisplayMember = "libelle"
            cmbProduit.ValueMember = "id_produit"
            cmbProduit.DataSource = dt

            Dim dtFiltre = dt.Copy()
            Dim tous = dtFiltre.NewRow()
            tous("id_produit") = 0
            tous("libelle") = "(Tous les produits)"
            dtFiltre.Rows.InsertAt(tous, 0)
            cmbProduitFiltre.DisplayMember = "libelle"
            cmbProduitFiltre.ValueMember = "id_produit"
            cmbProduitFiltre.DataSource = dtFiltre
        Catch ex As Exception
            lblStatus.Text = "Erreur chargement produits : " & ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Rebinds the grid from the filters. The period compares the date part of date_mouvement,
    ''' like the stock reports, so both bounds are inclusive.
    ''' </summary>
    Private Sub ChargerMouvements()
        Try
            Dim idProduit As Integer = If(cmbProduitFiltre.SelectedValue Is Nothing, 0, CInt(cmbProduitFiltre.SelectedValue))
            Dim typeFiltre As String = If(cmbTypeFiltre.SelectedIndex > 0, cmbTypeFiltre.SelectedItem.ToString(), "")

            Dim sql = "SELECT strftime('%d/%m/%Y %H:%M', m.date_mouvement) AS [Date], " &
                      "       p.code_produit AS Code, p.nom_produit AS Produit, m.type_mouvement AS Type, " &
                      "       m.quantite AS Quantité, m.quantite_avant AS Avant, m.quantite_apres AS Après, " &
                      "       COALESCE(f.numero_facture, '') AS Facture, COALESCE(u.username, '') AS Utilisateur, " &
                      "       COALESCE(m.raison, '') AS Raison " &
                      "FROM mouvements_stock m " &
                      "JOIN produits p ON p.id_produit = m.id_produit " &
                      "LEFT JOIN factures f ON f.id_facture = m.id_facture " &
                      "LEFT JOIN utilisateurs u ON u.user_id = m.id_utilisateur " &
                      "WHERE m.is_deleted = 0 AND date(m.date_mouvement) BETWEEN @debut AND @fin"
            If idProduit > 0 Then sql &= " AND m.id_produit = @idp"
            If typeFiltre <> "" Then sql &= " AND m.type_mouvement = @type"
            sql &= " ORDER BY m.date_mouvement DESC, m.id_mouvement DESC"

            ' Parameters the SQL does not use are ignored by SQLite.
            Dim dt = DBConfig.ExecDataTable(sql, {
                DBConfig.P("@debut", dtpDebut.Value.ToString("yyyy-MM-dd")),
                DBConfig.P("@fin", dtpFin.Value.ToString("yyyy-MM-dd")),
                DBConfig.P("@idp", idProduit),
                DBConfig.P("@type", typeFiltre)})
            If dt Is Nothing Then dt = New DataTable()

            dgvMouvements.DataSource = Nothing
            dgvMouvements.Columns.Clear()
            dgvMouvements.DataSource = dt
            lblStatus.Text = $"{dt.Rows.Count} mouvement(s)"
        Catch ex As Exception
            lblStatus.Text = "Erreur chargement : " & ex.Message
        End Try
    End Sub

    Private Sub btnFiltrer_Click(sender As Object, e As EventArgs) Handles btnFiltrer.Click
        ChargerMouvements()
    End Sub

    ''' <summary>
    ''' A loss removes its (positive) quantity from the stock; an adjustment adds a positive
    ''' quantity or removes a negative one. The quantity is logged as entered, with the stock read
    ''' before the change and the stock after it. Validation messages go to lblStatus.
    ''' </summary>
    Private Sub btnEnregistrer_Click(sender As Object, e As EventArgs) Handles btnEnregistrer.Click
        If cmbProduit.SelectedValue Is Nothing Then
            lblStatus.Text = "Veuillez sélectionner un produit."
            Return
        End If
        Dim typeMvt As String = cmbType.SelectedItem.ToString()
        Dim qte As Decimal = nudQuantite.Value
        If qte = 0 OrElse (typeMvt = "perte" AndAlso qte < 0) Then
            lblStatus.Text = If(typeMvt = "perte", "La quantité perdue doit être supérieure à 0.",
                                "La quantité d'ajustement ne peut pas être 0.")
            nudQuantite.Focus()
            Return
        End If
        If String.IsNullOrWhiteSpace(txtRaison.Text) Then
            lblStatus.Text = "La raison du mouvement est obligatoire."
            txtRaison.Focus()
            Return
        End If

        Dim idProd As Integer = CInt(cmbProduit.SelectedValue)
        Dim variation As Decimal = If(typeMvt = "perte", -qte, qte)

        Try
            Dim stockAvant As Decimal = 0D
            Using conn = LocalDB.OpenConnection()
                ' Disposing the transaction without Commit rolls both writes back.
                Using tx = conn.BeginTransaction()
                    Using cmdS As New SqliteCommand("SELECT stock_actuel FROM produits WHERE id_produit = @id", conn, tx)
                        cmdS.Parameters.AddWithValue("@id", idProd)
                        Dim res = cmdS.ExecuteScalar()
                        If res IsNot Nothing AndAlso res IsNot DBNull.Value Then stockAvant = CDec(res)
                    End Using

                    Using cmdU As New SqliteCommand("UPDATE produits SET stock_actuel = stock_actuel + @var WHERE id_produit = @id", conn, tx)
                        cmdU.Parameters.AddWithValue("@var", variation)
                        cmdU.Parameters.AddWithValue("@id", idProd)
                        cmdU.ExecuteNonQuery()
                    End Using

                    Using cmdM As New SqliteCommand(
                        "INSERT INTO mouvements_stock " &
                        "  (id_produit, type_mouvement, quantite, quantite_avant, quantite_apres, id_utilisateur, raison) " &
                        "VALUES (@idp, @type, @qte, @avant, @apres, @idu, @raison)", conn, tx)
                        cmdM.Parameters.AddWithValue("@idp", idProd)
                        cmdM.Parameters.AddWithValue("@type", typeMvt)
                        cmdM.Parameters.AddWithValue("@qte", qte)
                        cmdM.Parameters.AddWithValue("@avant", stockAvant)
                        cmdM.Parameters.AddWithValue("@apres", stockAvant + variation)
                        cmdM.Parameters.AddWithValue("@idu", SessionMananger.CurrentUser.UserId)
                        cmdM.Parameters.AddWithValue("@raison", txtRaison.Text.Trim())
                        cmdM.ExecuteNonQuery()
                    End Using

                    tx.Commit()
                End Using
            End Using

            nudQuantite.Value = 0
            txtRaison.Text = ""
            ChargerMouvements()
            lblStatus.Text = $"✔  {typeMvt} enregistrée : stock {stockAvant:N2} → {stockAvant + variation:N2}"
        Catch ex As Exception
            lblStatus.Text = "Erreur enregistrement : " & ex.Message
        End Try
    End Sub

End Class
