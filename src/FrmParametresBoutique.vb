Imports Microsoft.Data.Sqlite
Imports System.Text
Imports System.IO

''' <summary>
''' Edits the single shop-information row (id 1) and runs the maintenance actions that sit beside
''' it. On load it applies a light colour theme to every control, shows the key-export and register
''' sections only to users whose role is admin, fills the fields from the database and renders a
''' 40-column text preview of a receipt. Text changes in the identity fields re-render that preview.
''' Saving upserts the row, invalidates the cached shop info and closes with OK. The maintenance
''' buttons (demo data, backup, key export, register mode) act at once and do not depend on the
''' save.
''' </summary>
Public Class FrmParametresBoutique

    ''' <summary>
    ''' Order matters: the theme is applied before any field is filled, and the preview is built
    ''' last so it reflects the loaded values even when no TextChanged event fired, as when a box is
    ''' loaded with the text it already held.
    ''' </summary>
    Private Sub FrmParametresBoutique_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        AutoScroll = True
        AppliquerThemeClair(Me)

        ' Section Maintenance — réservée à l'administrateur.
        Dim estAdmin = SessionMananger.CurrentUser IsNot Nothing AndAlso
                       String.Equals(SessionMananger.CurrentUser.Role, "admin", StringComparison.OrdinalIgnoreCase)
        ' The role is compared case-insensitively, so "Admin" also counts; with no logged-in user
        ' estAdmin is False. Only the key and register sections depend on it; the demo-data and
        ' backup sections stay visible to everyone.
        lblCleTitre.Visible = estAdmin
        lblCleInfo.Visible = estAdmin
        btnExporterCle.Visible = estAdmin
        ' Section Maintenance — Gestion des caisses (admin).
        lblCaisseTitre.Visible = estAdmin
        lblCaisseInfo.Visible = estAdmin
        chkMultiCaisse.Visible = estAdmin
        btnGererCaisses.Visible = estAdmin
        If estAdmin Then
            ' The flag is raised around this programmatic Checked assignment so
            ' chkMultiCaisse_CheckedChanged returns at once instead of writing the mode back and
            ' showing a message box.
            _chargementCaisse = True
            chkMultiCaisse.Checked = CaisseManager.ModeMultiCaisse()
            _chargementCaisse = False
            ' The manage button is usable only while multi-register mode is on; for non-admins
            ' this block is skipped and the hidden checkbox stays unchecked.
            btnGererCaisses.Enabled = chkMultiCaisse.Checked
        End If

        ChargerDepuisDB()
        MettreAJourApercu()
    End Sub

    ''' <summary>
    ''' True only while code, not the user, sets chkMultiCaisse.Checked; read only by
    ''' chkMultiCaisse_CheckedChanged.
    ''' </summary>
    Private _chargementCaisse As Boolean = False

    Private Sub chkMultiCaisse_CheckedChanged(sender As Object, e As EventArgs) Handles chkMultiCaisse.CheckedChanged
        If _chargementCaisse Then Return
        Try
            ' The mode is persisted on every tick, without waiting for Enregistrer, so Annuler
            ' does not undo it.
            CaisseManager.DefinirModeMultiCaisse(chkMultiCaisse.Checked)
            btnGererCaisses.Enabled = chkMultiCaisse.Checked
            If chkMultiCaisse.Checked Then
                MessageBox.Show(
                    "Mode multi-caisses activé." & vbCrLf & vbCrLf &
                    "Créez maintenant vos caisses et affectez-y les utilisateurs " &
                    "(bouton « Gérer les caisses… »)." & vbCrLf & vbCrLf &
                    "Les ventes déjà enregistrées restent sans caisse : elles apparaissent " &
                    "dans le filtre « Toutes les caisses » des rapports.",
                    "Multi-caisses", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show(
                    "Mode mono-caisse rétabli." & vbCrLf & vbCrLf &
                    "Les caisses et leurs affectations sont conservées ; elles seront " &
                    "réutilisées telles quelles si vous réactivez le multi-caisses.",
                    "Mono-caisse", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show("Impossible d'enregistrer le mode caisse :" & vbCrLf & ex.Message,
                            "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Resynchro interface sur l'état réel en base.
            _chargementCaisse = True
            ' After a failed write the box may show a state the database lacks, so it is reset
            ' from a fresh read, again under the flag so the reset does not re-enter this handler.
            ' Example: the user ticks, the write throws, ModeMultiCaisse returns False, the box
            ' goes back to unchecked and the manage button is disabled.
            chkMultiCaisse.Checked = CaisseManager.ModeMultiCaisse()
            _chargementCaisse = False
            btnGererCaisses.Enabled = chkMultiCaisse.Checked
        End Try
    End Sub

    Private Sub btnGererCaisses_Click(sender As Object, e As EventArgs) Handles btnGererCaisses.Click
        ' Using disposes the register dialog once it closes; ShowDialog(Me) keeps this form
        ' blocked meanwhile.
        Using frm As New FrmCaisses()
            frm.ShowDialog(Me)
        End Using
    End Sub

    Private Sub FrmParametresBoutique_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' A width of 770 exceeds the 760-pixel client width, so with AutoScroll on the form gets a
        ' horizontal scroll range; a height of 0 sets no vertical minimum.
        AutoScrollMinSize = New Size(770, 0)
    End Sub

    ' =========================================================================
    ' MAINTENANCE — Sauvegarde de la base (chiffrée, dans Mes Documents).
    ' =========================================================================
    Private Sub btnSauvegarder_Click(sender As Object, e As EventArgs) Handles btnSauvegarder.Click
        Try
            Cursor = Cursors.WaitCursor
            ' The button is disabled while the copy runs so a second click cannot start another
            ' backup; Finally re-enables it on success and failure alike.
            btnSauvegarder.Enabled = False
            ' SauvegarderBase returns the path of the file it created, which is shown to the user;
            ' any exception it raises lands in the outer Catch.
            Dim dest = LocalDB.SauvegarderBase()
            Dim rep = MessageBox.Show(
                "✔ Sauvegarde réussie." & vbCrLf & vbCrLf &
                "Fichier créé :" & vbCrLf & dest & vbCrLf & vbCrLf &
                "Conseil : copiez régulièrement le dossier « ZalriVel » de Mes Documents " &
                "sur une clé USB ou un disque externe." & vbCrLf & vbCrLf &
                "Ouvrir le dossier des sauvegardes ?",
                "Sauvegarde de la base", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
            If rep = DialogResult.Yes Then
                Try
                    ' The folder path is wrapped in quotes so a path with spaces reaches
                    ' explorer.exe as one argument. Failures here are swallowed because the backup
                    ' has already succeeded.
                    Process.Start(New ProcessStartInfo("explorer.exe", """" & LocalDB.BackupDir & """") With {.UseShellExecute = True})
                Catch
                End Try
            End If
        Catch ex As Exception
            MessageBox.Show("Échec de la sauvegarde : " & ex.Message, "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor = Cursors.Default
            btnSauvegarder.Enabled = True
        End Try
    End Sub

    ' =========================================================================
    ' MAINTENANCE — Export de la clé de chiffrement (dépannage)
    ' =========================================================================
    Private Sub btnExporterCle_Click(sender As Object, e As EventArgs) Handles btnExporterCle.Click
        ' Garde-fou : réservée à l'administrateur.
        If SessionMananger.CurrentUser Is Nothing OrElse
           Not String.Equals(SessionMananger.CurrentUser.Role, "admin", StringComparison.OrdinalIgnoreCase) Then
            ' The handler repeats the role test from Load on its own, so the export refuses any
            ' non-admin whether or not the button is shown.
            MessageBox.Show("Cette fonction est réservée à l'administrateur.",
                            "Accès refusé", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        ' Avertissement sur la sensibilité du fichier qui va être généré.
        Dim rep = MessageBox.Show(
            "Vous allez exporter la clé de chiffrement de la base de données." & vbCrLf & vbCrLf &
            "⚠ Toute personne possédant ce fichier ET une copie de boutique.db" & vbCrLf &
            "pourra lire l'intégralité de vos données." & vbCrLf & vbCrLf &
            "Conservez-le en lieu sûr (coffre, clé USB dédiée), jamais sur ce PC." & vbCrLf & vbCrLf &
            "Continuer ?",
            "Exporter la clé de chiffrement",
            MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)
        ' Button2 is the default, so pressing Enter in the warning answers No; any answer but Yes
        ' stops here.
        If rep <> DialogResult.Yes Then Return

        Using sfd As New SaveFileDialog()
            sfd.Title = "Enregistrer la clé de chiffrement"
            ' The suggested name joins the machine name and the current date as yyyyMMdd, so
            ' exports from different PCs or days get distinct default names.
            sfd.FileName = $"BrasavanPrint_Cle_Base_{Environment.MachineName}_{Date.Now:yyyyMMdd}.txt"
            sfd.Filter = "Fichier texte (*.txt)|*.txt"
            sfd.DefaultExt = "txt"
            ' Cancelling returns before the key is read, so nothing is fetched unless a
            ' destination was chosen.
            If sfd.ShowDialog(Me) <> DialogResult.OK Then Return

            Try
                Dim cle = DbCrypto.GetOrCreateDbKey(LocalDB.DataDir)
                ' CurrentUser.Username is read without a null test; the role guard at the top of
                ' this handler already required CurrentUser to be set.
                Dim contenu =
                    "════════════════════════════════════════════════════════" & vbCrLf &
                    " BrasavanPrint — Clé de chiffrement de la base de données" & vbCrLf &
                    "════════════════════════════════════════════════════════" & vbCrLf &
                    $"Machine   : {Environment.MachineName}" & vbCrLf &
                    $"Exportée  : {Date.Now:dd/MM/yyyy HH:mm}" & vbCrLf &
                    $"Par       : {SessionMananger.CurrentUser.Username}" & vbCrLf &
                    $"Base      : {LocalDB.DbPath}" & vbCrLf &
                    "────────────────────────────────────────────────────────" & vbCrLf &
                    "CLÉ (passphrase SQLCipher) :" & vbCrLf & vbCrLf &
                    cle & vbCrLf & vbCrLf &
                    "────────────────────────────────────────────────────────" & vbCrLf &
                    "Utilisation en dépannage (DB Browser for SQLCipher) :" & vbCrLf &
                    "  1. Ouvrir boutique.db" & vbCrLf &
                    "  2. Mot de passe : coller la clé ci-dessus" & vbCrLf &
                    "  3. Paramètres de chiffrement : SQLCipher 4 (par défaut)" & vbCrLf &
                    "⚠ CONFIDENTIEL — Ne jamais stocker ce fichier avec la base." & vbCrLf
                ' WriteAllText replaces any existing file at that path; SaveFileDialog asks before
                ' overwriting by default.
                File.WriteAllText(sfd.FileName, contenu, Encoding.UTF8)
                MessageBox.Show("Clé exportée avec succès vers :" & vbCrLf & sfd.FileName &
                                vbCrLf & vbCrLf &
                                "Rangez ce fichier en lieu sûr dès maintenant.",
                                "Export terminé", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                ' A failure either reading the key or writing the file is reported here, and no
                ' success message is shown.
                MessageBox.Show("Échec de l'export de la clé :" & vbCrLf & ex.Message,
                                "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Using
    End Sub

    ' =========================================================================
    ' THEME CLAIR
    ' =========================================================================
    Private Sub AppliquerThemeClair(ctrl As Control)
        ' Matching is on the exact runtime type name, forms aside, so a class derived from, say,
        ' TextBox is not restyled, although its children still are. Panels, including the preview
        ' frame, the vertical separator and the info boxes, take the same background as the form,
        ' replacing their designer colours.
        Select Case If(TypeOf ctrl Is Form, "Form", ctrl.GetType().Name)
            Case "Form", "Panel", "TabPage", "TabControl", "GroupBox"
                ctrl.BackColor = Color.FromArgb(245, 247, 254)
                ctrl.ForeColor = Color.FromArgb(30, 40, 60)
            Case "Label"
                ctrl.ForeColor = Color.FromArgb(30, 40, 60)
            Case "TextBox", "RichTextBox"
                ctrl.BackColor = Color.White
                ctrl.ForeColor = Color.FromArgb(20, 30, 50)
            Case "CheckBox", "RadioButton", "ComboBox"
                ctrl.ForeColor = Color.FromArgb(30, 40, 60)
            ' Buttons are listed with no action so they keep the colours set in the designer.
            Case "Button"
        End Select
        ' Recursion walks the whole control tree, so tab pages not yet selected are themed too.
        For Each child As Control In ctrl.Controls
            AppliquerThemeClair(child)
        Next
    End Sub

    ' =========================================================================
    ' CHARGEMENT depuis la base (table boutique_info)
    ' =========================================================================
    Private Sub ChargerDepuisDB()
        Try
            ' Only row id 1 is read, the same key the save upserts.
            Dim dt = DBConfig.ExecDataTable("SELECT * FROM boutique_info WHERE id = 1 LIMIT 1", Nothing)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                Dim r = dt.Rows(0)
                txtNomBoutique.Text = r("nom_boutique").ToString()
                ' NULL columns become empty text; an empty string stored by an earlier save loads
                ' the same way, so the two are not told apart.
                txtTel1.Text = If(r.IsNull("telephone"), "", r("telephone").ToString())
                txtTel2.Text = If(r.IsNull("telephone2"), "", r("telephone2").ToString())
                txtEmail.Text = If(r.IsNull("email"), "", r("email").ToString())
                txtAdresse.Text = If(r.IsNull("adresse"), "", r("adresse").ToString())
                txtVille.Text = If(r.IsNull("ville"), "", r("ville").ToString())
                txtPays.Text = If(r.IsNull("pays"), "", r("pays").ToString())
                txtRccm.Text = If(r.IsNull("rccm"), "", r("rccm").ToString())
                txtIfu.Text = If(r.IsNull("ifu"), "", r("ifu").ToString())
                txtMsgFin.Text = If(r.IsNull("message_remerciement"), "", r("message_remerciement").ToString())
                txtPiedPage.Text = If(r.IsNull("pied_de_page"), "", r("pied_de_page").ToString())
                ' The box is checked only when the stored text is exactly "1"; NULL, 0 or any
                ' other value leaves it unchecked.
                chkFactureQrCode.Checked = (Not r.IsNull("facture_qrcode_actif") AndAlso r("facture_qrcode_actif").ToString() = "1")
            Else
                ' These defaults appear only when no row exists yet, and reach the database only
                ' if the user then saves.
                txtNomBoutique.Text = "BrasavanPrint"
                txtVille.Text = "Ouagadougou"
                txtPays.Text = "Burkina Faso"
                txtMsgFin.Text = "MERCI DE VOTRE CONFIANCE !"
            End If
        Catch ex As Exception
            ' On a read error the fields keep whatever was already set and Load still goes on to
            ' build the preview.
            MessageBox.Show("Impossible de charger les paramètres :" & vbCrLf & ex.Message,
                            "Erreur base de données", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ' =========================================================================
    ' APERCU (mis a jour en temps reel)
    ' =========================================================================
    Private Sub MettreAJourApercu()
        ' Width of the preview in characters; every centred line is exactly this long.
        Dim largeur As Integer = 40
        Dim ligneSep As String = New String("="c, largeur)
        Dim centre As Func(Of String, String) = Function(s As String) As String
                                                    ' Worked example: "ABC" has length 3, so pad = (40 -
                                                    ' 3) \ 2 = 18; PadLeft(21) adds 18 leading spaces
                                                    ' and PadRight(40) adds 19 trailing ones. Text of 40
                                                    ' or more characters is cut to its first 40; an
                                                    ' empty string becomes 40 spaces.
                                                    If s.Length >= largeur Then Return s.Substring(0, largeur)
                                                    Dim pad = (largeur - s.Length) \ 2
                                                    Return s.PadLeft(s.Length + pad).PadRight(largeur)
                                                End Function

        Dim sb As New StringBuilder()
        sb.AppendLine(ligneSep)
        sb.AppendLine(centre(txtNomBoutique.Text.Trim()))

        ' The phone line appears only when the main number is set; a second number alone is never
        ' shown, and with both it reads "main / second".
        If Not String.IsNullOrWhiteSpace(txtTel1.Text) Then
            Dim telLigne = "Tél : " & txtTel1.Text.Trim()
            If Not String.IsNullOrWhiteSpace(txtTel2.Text) Then
                telLigne &= " / " & txtTel2.Text.Trim()
            End If
            sb.AppendLine(centre(telLigne))
        End If

        Dim ville = txtVille.Text.Trim()
        Dim pays = txtPays.Text.Trim()
        If Not String.IsNullOrWhiteSpace(ville) OrElse Not String.IsNullOrWhiteSpace(pays) Then
            ' Blank parts are dropped before joining, so with one part empty only the other
            ' appears and the dash shows only when both are set.
            Dim localite = String.Join(" — ", {ville, pays}.Where(Function(x) Not String.IsNullOrWhiteSpace(x)))
            sb.AppendLine(centre(localite))
        End If

        sb.AppendLine(ligneSep)
        ' Date and invoice number are sample values for layout only; the invoice number is fixed.
        sb.AppendLine("Date    : " & Date.Now.ToString("dd/MM/yyyy HH:mm"))
        sb.AppendLine("Facture : FACT-000001")
        sb.AppendLine(New String("-"c, largeur))
        sb.AppendLine("  … articles …")
        sb.AppendLine(New String("-"c, largeur))

        Dim msg = txtMsgFin.Text.Trim()
        ' An empty closing message falls back to the same text Load uses when no row exists, so
        ' this line is never blank.
        sb.AppendLine(centre(If(String.IsNullOrWhiteSpace(msg), "MERCI DE VOTRE CONFIANCE !", msg)))

        If Not String.IsNullOrWhiteSpace(txtPiedPage.Text) Then
            sb.AppendLine(centre(txtPiedPage.Text.Trim()))
        End If

        ' Fixed credit line, always printed and not editable from this form.
        sb.AppendLine(centre("Logiciel BrasavanPrint par PrideLix"))
        sb.AppendLine(ligneSep)

        ' RCCM and IFU are left-aligned and placed after the closing rule, each only when filled.
        If Not String.IsNullOrWhiteSpace(txtRccm.Text) Then
            sb.AppendLine("RCCM : " & txtRccm.Text.Trim())
        End If
        If Not String.IsNullOrWhiteSpace(txtIfu.Text) Then
            sb.AppendLine("IFU  : " & txtIfu.Text.Trim())
        End If

        txtApercu.Text = sb.ToString()
    End Sub

    ''' <summary>
    ''' Only these six boxes refresh the preview; edits to the second phone, RCCM or IFU appear the
    ''' next time one of these changes.
    ''' </summary>
    Private Sub ChampIdentite_Changed(sender As Object, e As EventArgs) _
        Handles txtNomBoutique.TextChanged,
                txtTel1.TextChanged,
                txtVille.TextChanged,
                txtPays.TextChanged,
                txtMsgFin.TextChanged,
                txtPiedPage.TextChanged
        MettreAJourApercu()
    End Sub

    ' =========================================================================
    ' ENREGISTREMENT
    ' =========================================================================
    Private Sub btnEnregistrer_Click(sender As Object, e As EventArgs) Handles btnEnregistrer.Click
        ' Only the shop name is required; whitespace alone counts as empty, and the tab is
        ' switched so the focused box is visible.
        If String.IsNullOrWhiteSpace(txtNomBoutique.Text) Then
            MessageBox.Show("Le nom de la boutique est obligatoire.",
                            "Champ requis",
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
            tabControl.SelectedTab = tabIdentite
            txtNomBoutique.Focus()
            Return
        End If

        Try
            ' Upsert on id 1: the first save inserts the row, later saves overwrite every listed
            ' column. Empty boxes are stored as empty strings, not NULL. last_modified is set only
            ' in the update branch, so a first insert does not set it here. The trailing 3 is the
            ' retry argument of ExecNonQueryWithRetry.
            DBConfig.ExecNonQueryWithRetry(
                "INSERT INTO boutique_info " &
                "  (id, nom_boutique, telephone, telephone2, email, adresse, " &
                "   ville, pays, rccm, ifu, message_remerciement, pied_de_page, facture_qrcode_actif) " &
                "VALUES " &
                "  (1, @nom, @tel, @tel2, @email, @adresse, " &
                "   @ville, @pays, @rccm, @ifu, @msg, @pied, @qrcode) " &
                "ON CONFLICT(id) DO UPDATE SET " &
                "  nom_boutique         = excluded.nom_boutique, " &
                "  telephone            = excluded.telephone, " &
                "  telephone2           = excluded.telephone2, " &
                "  email                = excluded.email, " &
                "  adresse              = excluded.adresse, " &
                "  ville                = excluded.ville, " &
                "  pays                 = excluded.pays, " &
                "  rccm                 = excluded.rccm, " &
                "  ifu                  = excluded.ifu, " &
                "  message_remerciement = excluded.message_remerciement, " &
                "  pied_de_page         = excluded.pied_de_page, " &
                "  facture_qrcode_actif = excluded.facture_qrcode_actif, " &
                "  last_modified        = strftime('%Y-%m-%dT%H:%M:%f','now')",
                New SqliteParameter() {
                    DBConfig.P("@nom", txtNomBoutique.Text.Trim()),
                    DBConfig.P("@tel", txtTel1.Text.Trim()),
                    DBConfig.P("@tel2", txtTel2.Text.Trim()),
                    DBConfig.P("@email", txtEmail.Text.Trim()),
                    DBConfig.P("@adresse", txtAdresse.Text.Trim()),
                    DBConfig.P("@ville", txtVille.Text.Trim()),
                    DBConfig.P("@pays", txtPays.Text.Trim()),
                    DBConfig.P("@rccm", txtRccm.Text.Trim()),
                    DBConfig.P("@ifu", txtIfu.Text.Trim()),
                    DBConfig.P("@msg", txtMsgFin.Text.Trim()),
                    DBConfig.P("@pied", txtPiedPage.Text.Trim()),
                    DBConfig.P("@qrcode", If(chkFactureQrCode.Checked, 1, 0))
                },
                3
            )

            ' Runs only after the write succeeded, so cached shop info is dropped and the next
            ' ticket reads the saved values; a failed write leaves the cache untouched.
            BoutiqueInfoModule.Invalider()

            MessageBox.Show(
                "Paramètres enregistrés avec succès." & vbCrLf &
                "Le prochain ticket utilisera ces informations.",
                "Enregistrement réussi",
                MessageBoxButtons.OK, MessageBoxIcon.Information)

            ' Setting DialogResult tells a caller that opened the form with ShowDialog that the
            ' settings were saved; Annuler returns Cancel instead.
            DialogResult = DialogResult.OK
            Close()
        Catch ex As Exception
            MessageBox.Show("Erreur lors de l'enregistrement :" & vbCrLf & ex.Message,
                            "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnAnnuler_Click(sender As Object, e As EventArgs) Handles btnAnnuler.Click
        ' Cancel discards only the unsaved fields; register mode, backups, key exports and demo
        ' imports have already taken effect.
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    ' =========================================================================
    ' MAINTENANCE — Données de test (imprimerie / matériel informatique)
    ' =========================================================================
    Private Sub btnImporterDonneesTest_Click(sender As Object, e As EventArgs) Handles btnImporterDonneesTest.Click
        Dim rep = MessageBox.Show(
            "Cette action va ajouter un jeu de DÉMONSTRATION imprimerie/librairie :" & vbCrLf &
            "catégories, fournisseurs, consommables (rouleaux/paquets)," & vbCrLf &
            "services au m² et à l'unité, et articles." & vbCrLf & vbCrLf &
            "Les données déjà présentes ne seront pas dupliquées." & vbCrLf & vbCrLf &
            "Continuer ?",
            "Importer les données de démonstration",
            MessageBoxButtons.YesNo,
            MessageBoxIcon.Question)

        ' Any answer other than Yes leaves the database untouched.
        If rep <> DialogResult.Yes Then Return

        Try
            Cursor = Cursors.WaitCursor
            btnImporterDonneesTest.Enabled = False
            ' The importer is called with no arguments and writes directly; this form only reports
            ' its outcome.
            SeedDataImporter.ImporterDonneesDemo()
            ' The colour is reset on every success because an earlier failure may have turned the
            ' label red.
            lblImportResultat.ForeColor = Color.FromArgb(30, 130, 76)
            lblImportResultat.Text = "Importation terminée avec succès."
            MessageBox.Show(
                "Le jeu de démonstration imprimerie/librairie a été importé." & vbCrLf &
                "(Pense à supprimer ces exemples avant la mise en production réelle.)",
                "Importation réussie",
                MessageBoxButtons.OK,
                MessageBoxIcon.Information)
        Catch ex As Exception
            lblImportResultat.ForeColor = Color.Red
            lblImportResultat.Text = "Échec de l'importation."
            MessageBox.Show(
                "Erreur lors de l'importation des données de test :" & vbCrLf & ex.Message,
                "Erreur",
                MessageBoxButtons.OK,
                MessageBoxIcon.Error)
        Finally
            Cursor = Cursors.Default
            ' Finally restores the cursor and button on success and failure alike, so the import
            ' can be retried.
            btnImporterDonneesTest.Enabled = True
        End Try
    End Sub

End Class
