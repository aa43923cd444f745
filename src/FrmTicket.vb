Imports System.Drawing.Printing
Imports System.IO
Imports System.Text

''' <summary>
''' Fenêtre d'aperçu et d'impression de tickets type "caisse enregistreuse"
''' </summary>
Public Class FrmTicket

#Region "Propriétés publiques"

    ''' <summary>
    ''' The caller sets this before showing the form, and Load reads it through the auto-property
    ''' backing field _texteTicket (VB names are case-insensitive). Hiding it from the designer
    ''' keeps it out of InitializeComponent.
    ''' </summary>
    <ComponentModel.Browsable(False)>
    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
    Property TexteTicket As String = ""

    ''' <summary>
    ''' Used in the header label, status messages, default file name, HTML title and preview title.
    ''' When it is empty, the header keeps its placeholder text and the default file name is plain
    ''' "ticket".
    ''' </summary>
    <ComponentModel.Browsable(False)>
    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
    Property NumeroFacture As String = ""

    <ComponentModel.Browsable(False)>
    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
    Property ClientEmail As String = ""

#End Region

#Region "Variables d'impression"

    ' Timer pour le rafraîchissement des stats
    Private WithEvents timerStats As New Timer()
    ''' <summary>
    ''' The lines of the current print run, filled by PreparerImpression. PrintPage draws from
    ''' _ligneActuelle onward. The array starts empty, so a page rendered before any preparation
    ''' draws nothing.
    ''' </summary>
    Private _lignesImpression() As String = {}
    ''' <summary>
    ''' Index of the next line to draw. It survives between PrintPage calls so each page resumes
    ''' where the last one stopped. Both PreparerImpression and BeginPrint reset it to 0.
    ''' </summary>
    Private _ligneActuelle As Integer = 0
    ''' <summary>
    ''' Recreated on every page by PrintPage and kept in a field so the next page, or closing the
    ''' window, can dispose it.
    ''' </summary>
    Private _fontImpression As Font = Nothing
    ' Taille de police calculée depuis la configuration (sera affectée par le format papier)
    Private _taillePolice As Single = 9.0F
    ' 58 = 58 mm, 80 = 80 mm, 0 = utiliser les marges configurées (A4)
    Private _largeurPapierMM As Integer = 80

#End Region

#Region "Chargement"

    ''' <summary>
    ''' Load runs in a set order. The invoice number and ticket text are copied from the properties
    ''' through their backing fields, then the stats timer starts, then AppliquerParametresPapier
    ''' runs. That last step puts the default 80 mm roll settings on PrintDocument1 (315 x 787,
    ''' margins 12/12/20/20, 8 pt) before the user can print or preview.
    ''' </summary>
    Private Sub FrmTicket_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' 1) Numéro de facture
        If Not String.IsNullOrEmpty(_numeroFacture) Then _
            lblNumeroFacture.Text = _numeroFacture

        ' 2) Contenu du ticket
        txtTicket.Text = _texteTicket


        ' 4) Démarrer le timer de stats (toutes les 100 ms)
        timerStats.Interval = 100
        ' Every 100 ms the timer refreshes the line and character counters, so they follow the box
        ' even without a TextChanged event.
        timerStats.Start()
        ' Called at once so the counters show real values before the first tick.
        MettreAJourStatistiques()

        ' 5) Calculer la taille de police selon le format de papier
        '    et appliquer les marges au document d'impression
        AppliquerParametresPapier()

        ' 6) Focus sur le bouton Imprimer
        btnImprimer.Focus()

        ' 7) Message d'accueil dans la barre de statut
        lblStatus.Text = "Prêt — F1 : Imprimer  |  F2 : Aperçu  |  Ctrl+S : Enregistrer  |  Ctrl+C : Copier"

    End Sub

    ''' <summary>
    ''' Met à jour les compteurs lignes/caractères dans la barre de statut
    ''' </summary>
    Private Sub MettreAJourStatistiques()
        ' Text.Length counts CR and LF separately. For example, "ab" CRLF "cd" reports 2 lines but
        ' 6 characters.
        lblLignes.Text = $"Lignes: {txtTicket.Lines.Length}"
        lblCaracteres.Text = $"Caractères: {txtTicket.Text.Length}"
    End Sub

    Private Sub timerStats_Tick(sender As Object, e As EventArgs) Handles timerStats.Tick
        MettreAJourStatistiques()
    End Sub

    Private Sub FrmTicket_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        timerStats.Stop()
    End Sub

    ''' <summary>
    ''' Gives an immediate update when the preview text changes, instead of waiting for the next
    ''' timer tick.
    ''' </summary>
    Private Sub txtTicket_TextChanged(sender As Object, e As EventArgs) Handles txtTicket.TextChanged
        MettreAJourStatistiques()
    End Sub

#End Region

#Region "Raccourcis clavier"

    ''' <summary>
    ''' This handler sees keys before the focused control because the designer sets KeyPreview. F1
    ''' and F2 set Handled so no control also acts on them. Escape, Ctrl+C and Ctrl+S leave Handled
    ''' unset, so the key still reaches the focused control.
    ''' </summary>
    Private Sub FrmTicket_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                e.Handled = True : btnImprimer.PerformClick()
            Case Keys.F2
                e.Handled = True : btnApercu.PerformClick()
            Case Keys.Escape
                btnFermer.PerformClick()
            ' A plain C or S without Control does nothing here, so typing in txtNotes is not
            ' intercepted.
            Case Keys.C
                If e.Control Then btnCopier.PerformClick()
            Case Keys.S
                If e.Control Then btnEnregistrer.PerformClick()
        End Select
    End Sub

#End Region

#Region "Impression"

    ''' <summary>
    ''' Impression directe : SANS PrintPreviewDialog 
    ''' PrintDialog → affectation imprimante → Print()
    '''
    ''' </summary>
    Private Sub btnImprimer_Click(sender As Object, e As EventArgs) Handles btnImprimer.Click
        ' The dialog starts from the document's printer settings, and the user's choice is copied
        ' back. PreparerImpression has to run before Print because PrintPage reads
        ' _lignesImpression. Print returns only after every PrintPage call has finished, so the
        ' success message follows the whole job.
        Try
            ' Ne pas restreindre les pages
            PrintDialog1.AllowSomePages = False
            ' Page ranges are turned off because PrintPage always starts at the first line and
            ' prints through to the last.
            PrintDialog1.ShowHelp = False

            ' Synchronisé sur les paramètres actuels
            PrintDialog1.PrinterSettings = PrintDocument1.PrinterSettings

            ' Boîte de dialogue standard (imprimante + copies)
            If PrintDialog1.ShowDialog() = DialogResult.OK Then

                ' Appliquer l'imprimante choisie
                PrintDocument1.PrinterSettings = PrintDialog1.PrinterSettings

                ' Initialiser le texte + reset du compteur de page
                PreparerImpression()

                ' Statut en cours
                lblStatus.Text = "Impression en cours…"

                ' Envoyer
                PrintDocument1.Print()

                ' Read after Print so it names the printer picked in the dialog, not the one that
                ' was set before.
                Dim nomImprimante As String = PrintDocument1.PrinterSettings.PrinterName
                lblStatus.Text = $"✓ Ticket {_numeroFacture} envoyé à « {nomImprimante} »"

                ' Confirmation
                MessageBox.Show(
                    "Ticket envoyé à l'imprimante :" & vbCrLf &
                    $"« {nomImprimante} »",
                    "Impression réussie",
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            ' Any exception from the dialog, the preparation or the printing ends up here. It is
            ' reported in the status bar and a message box, and nothing is retried.
            lblStatus.Text = "Erreur d'impression"
            MessageBox.Show("Erreur lors de l'impression :" & vbCrLf & ex.Message,
                            "Erreur d'impression",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region "Aperçu avant impression"

    ''' <summary>
    ''' Aperçu avant impression via PrintPreviewDialog.
    ''' </summary>
    Private Sub btnApercu_Click(sender As Object, e As EventArgs) Handles btnApercu.Click
        ' Re-preparing picks up the current ticket text and notes, so edits to the notes appear in
        ' the preview.
        Try
            PreparerImpression()

            ' Associer le document au dialogue d'aperçu
            PrintPreviewDialog1.Document = PrintDocument1
            PrintPreviewDialog1.WindowState = FormWindowState.Maximized
            PrintPreviewDialog1.Text = $"Aperçu — Ticket {_numeroFacture} — BrasavanPrint"

            lblStatus.Text = "Aperçu avant impression…"
            ' ShowDialog blocks until the preview closes. The preview renders through the same
            ' PrintDocument1 and PrintPage handler, and BeginPrint resets the line index, so a
            ' later real print starts again at the first line.
            ' Sous Mono, l'aperçu laisse son contrôleur sur le document : sans cette remise en place,
            ' l'impression suivante n'atteindrait jamais l'imprimante.
            Dim controleur = PrintDocument1.PrintController
            PrintPreviewDialog1.ShowDialog()
            PrintDocument1.PrintController = controleur
            lblStatus.Text = "Aperçu fermé"

        Catch ex As Exception
            lblStatus.Text = "Erreur aperçu"
            MessageBox.Show("Erreur lors de l'aperçu :" & vbCrLf & ex.Message,
                            "Erreur aperçu", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region "Enregistrement"

    ''' <summary>
    ''' Enregistre le ticket dans un fichier TXT ou HTML (choix possible)
    ''' </summary>
    Private Sub btnEnregistrer_Click(sender As Object, e As EventArgs) Handles btnEnregistrer.Click
        Try
            ' Nom par défaut basé sur le numéro de facture
            Dim nomDefaut As String = "ticket"
            If Not String.IsNullOrEmpty(_numeroFacture) Then
                ' Slash, backslash and colon cannot appear in a Windows file name, so each becomes
                ' a hyphen: "A/12:3" becomes "ticket_A-12-3".
                nomDefaut = "ticket_" & _numeroFacture.Replace("/", "-").Replace("\", "-").Replace(":", "-")
            End If

            SaveFileDialog1.FileName = nomDefaut
            ' This replaces the filter set in the designer, and filter indexes start at 1, so 1
            ' selects .txt.
            SaveFileDialog1.Filter = "Fichier texte (*.txt)|*.txt|Page HTML (*.html)|*.html|Tous les fichiers (*.*)|*.*"
            SaveFileDialog1.FilterIndex = 1   ' TXT par défaut
            SaveFileDialog1.Title = "Enregistrer le ticket — BrasavanPrint"

            If SaveFileDialog1.ShowDialog() = DialogResult.OK Then
                Dim chemin As String = SaveFileDialog1.FileName
                ' The format depends on the extension typed, not on the filter chosen. Both .html
                ' and .htm give HTML; anything else, including a name with no extension, is
                ' written as plain text.
                Dim ext As String = IO.Path.GetExtension(chemin).ToLowerInvariant()

                If ext = ".html" OrElse ext = ".htm" Then
                    EnregistrerHTML(chemin)
                Else
                    EnregistrerTXT(chemin)
                End If

                lblStatus.Text = $"✓ Enregistré : {Path.GetFileName(chemin)}"
                MessageBox.Show("Ticket enregistré avec succès :" & vbCrLf & chemin,
                                "Enregistrement réussi", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            lblStatus.Text = "Erreur enregistrement"
            MessageBox.Show("Erreur lors de l'enregistrement :" & vbCrLf & ex.Message,
                            "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Written as UTF-8 with Encoding.UTF8, which adds a byte-order mark, so the box-drawing
    ''' separator and accented letters keep their characters.
    ''' </summary>
    Private Sub EnregistrerTXT(chemin As String)
        Dim texte As String = ObtenirTexteComplet()
        File.WriteAllText(chemin, texte, System.Text.Encoding.UTF8)
    End Sub


    ''' <summary>
    ''' Builds a self-contained HTML page: inline CSS and one div holding the full ticket text, so
    ''' it opens in a browser with no other files.
    ''' </summary>
    Private Sub EnregistrerHTML(chemin As String)
        Dim contenu As New StringBuilder()
        contenu.AppendLine("<!DOCTYPE html>")
        contenu.AppendLine("<html lang=""fr"">")
        contenu.AppendLine("<head>")
        contenu.AppendLine("  <meta charset=""UTF-8"">")
        ' The invoice number is HTML-encoded so characters such as < or & cannot break the title
        ' element.
        contenu.AppendLine($"  <title>Ticket {System.Net.WebUtility.HtmlEncode(_numeroFacture)} — BrasavanPrint</title>")
        contenu.AppendLine("  <style>")

        contenu.AppendLine("    body { background:#ddd; display:flex; justify-content:center; padding:24px; margin:0; }")

        contenu.AppendLine("    .ticket {")
        contenu.AppendLine("      background:#fff;")
        contenu.AppendLine("      font-family: 'Courier New', Courier, monospace;")
        contenu.AppendLine("      font-size: 12px;")
        contenu.AppendLine("      line-height: 1.4;")
        contenu.AppendLine("      padding: 18px 14px;")
        contenu.AppendLine("      width: 320px;")              ' ≈ largeur d'un ticket 80 mm à l'écran
        contenu.AppendLine("      box-shadow: 0 3px 12px rgba(0,0,0,0.25);")
        contenu.AppendLine("      border-radius: 3px;")
        ' white-space: pre keeps every space and line break of the fixed-width text, so columns
        ' line up as in the preview box.
        contenu.AppendLine("      white-space: pre;")
        contenu.AppendLine("      overflow-x: auto;")
        contenu.AppendLine("    }")

        ' When the page itself is printed from a browser, these rules drop the grey background,
        ' the shadow and the fixed 320px width.
        contenu.AppendLine("    @media print {")
        contenu.AppendLine("      body { background:none; padding:0; }")
        contenu.AppendLine("      .ticket { box-shadow:none; width:auto; }")
        contenu.AppendLine("    }")

        contenu.AppendLine("  </style>")
        contenu.AppendLine("</head>")
        contenu.AppendLine("<body>")
        contenu.AppendLine("<div class=""ticket"">")
        ' The whole ticket is encoded, so < and & in item names show as text instead of being read
        ' as markup.
        contenu.AppendLine(System.Net.WebUtility.HtmlEncode(ObtenirTexteComplet()))
        contenu.AppendLine("</div>")
        contenu.AppendLine("</body></html>")
        File.WriteAllText(chemin, contenu.ToString(), System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' The one text source for printing, preview, saving and copying. It starts with the ticket
    ''' text. If the notes hold any non-whitespace, it adds a line end, a blank line, a separator
    ''' line and the trimmed notes. With notes " Merci " the result ends with CRLF CRLF, the
    ''' separator, CRLF, "Merci" and a final CRLF.
    ''' </summary>
    Private Function ObtenirTexteComplet() As String
        Dim sb As New StringBuilder()
        sb.Append(txtTicket.Text)

        If Not String.IsNullOrWhiteSpace(txtNotes.Text) Then
            sb.AppendLine()
            sb.AppendLine()
            sb.AppendLine("────────────────────────────────────────")
            sb.AppendLine(txtNotes.Text.Trim())
        End If

        Return sb.ToString()
    End Function

#End Region

#Region "Copier dans le presse-papiers"

    Private Sub btnCopier_Click(sender As Object, e As EventArgs) Handles btnCopier.Click
        Try
            Dim texte As String = ObtenirTexteComplet()
            ' Clipboard.SetText throws on an empty string. So when both the ticket and the notes
            ' are empty, the catch below shows a warning instead of copying.
            Clipboard.SetText(texte)

            lblStatus.Text = "✓ Ticket copié dans le presse-papiers"

            ' Petit retour visuel sur le bouton
            btnCopier.BackColor = Color.LightGreen
            ' A one-shot timer: its first Tick stops it and restores the button colour after 600
            ' ms. Each click creates a new timer.
            Dim tc As New Timer()
            tc.Interval = 600
            AddHandler tc.Tick, Sub()
                                    tc.Stop()
                                    btnCopier.BackColor = SystemColors.Control
                                End Sub
            tc.Start()

        Catch ex As Exception
            MessageBox.Show("Impossible de copier : " & ex.Message,
                            "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

#End Region

#Region "Configuration de l'impression et des marges"

    ''' <summary>
    ''' Ouvre d'abord un sélecteur rapide du format de papier (58 mm / 80 mm / A4),
    ''' puis affiche la boîte de dialogue Microsoft Page Setup (marges personnalisées).
    ''' Les marges personnalisées fonctionnent pour les imprimantes bureau (laser, jet d'encre)
    ''' ET pour les imprimantes de caisse quand leur pilote Windows expose le papier configuré
    ''' dans Page Setup. C'est la méthode la plus universelle.
    ''' </summary>
    Private Sub btnConfigurer_Click(sender As Object, e As EventArgs) Handles btnConfigurer.Click
        ' Configuration has two stages. Cancelling the format picker leaves every setting
        ' unchanged. Cancelling Page Setup afterwards keeps the paper format, which has already
        ' been applied.
        Dim formatPapier As String = ChoisirFormatPapier()
        If formatPapier Is Nothing Then Return ' Utilisateur a annulé

        ' Transforme le choix en largeur numérique en mm
        Select Case formatPapier
            Case "58" : _largeurPapierMM = 58
            Case "80" : _largeurPapierMM = 80
            ' "A4" maps to 0, which AppliquerParametresPapier and PrintPage both treat as desktop
            ' paper with configurable margins.
            Case Else : _largeurPapierMM = 0   ' A4 / Letter
        End Select

        ' Appliquer réellement le format sur le document d'impression
        AppliquerParametresPapier()

        ' Ouvre la boîte de dialogue de mise en page (Page Setup)
        PageSetupDialog1.Document = PrintDocument1

        PageSetupDialog1.AllowMargins = True
        PageSetupDialog1.AllowPaper = True
        PageSetupDialog1.AllowPrinter = True
        ' Orientation is locked so the portrait setting forced for roll paper cannot be changed
        ' here.
        PageSetupDialog1.AllowOrientation = False

        ' With Document set, the dialog edits PrintDocument1's page settings directly. On OK, its
        ' choices of printer, paper and margins are what the next print or preview uses.
        If PageSetupDialog1.ShowDialog() = DialogResult.OK Then
            ' ── Le PageSettings a changé (imprimante, format, marges personnalisées) ────
            ' On affiche les marges configurées dans la barre de statut
            Dim etatMarges As String =
                $"H={PageSetupDialog1.PageSettings.Margins.Top / 100.0:N1} cm  " &
                $"B={PageSetupDialog1.PageSettings.Margins.Bottom / 100.0:N1} cm  " &
                $"G={PageSetupDialog1.PageSettings.Margins.Left / 100.0:N1} cm  " &
                $"D={PageSetupDialog1.PageSettings.Margins.Right / 100.0:N1} cm"
            ' _taillePolice is the base size for the format; PrintPage may shrink it further to
            ' fit the width.
            lblStatus.Text = $"✓ Config : papier {formatPapier}mm | police {_taillePolice}pt | marges : {etatMarges}"
        Else
            lblStatus.Text = "Configuration annulée"
        End If
    End Sub

    ''' <summary>
    ''' Affiche un petit dialogue pour choisir le format de papier avant Page Setup
    ''' (plus rapide et plus clair pour l'utilisateur).
    ''' Retourne "58", "80" ou "A4", ou Nothing si annulé.
    ''' </summary>
    Private Function ChoisirFormatPapier() As String
        ' Using disposes the temporary dialog and its child controls once the choice has been
        ' read.
        Using frm As New Form()
            frm.Text = "Format du ticket — BrasavanPrint"
            frm.Size = New Size(440, 295)
            frm.FormBorderStyle = FormBorderStyle.FixedSingle
            frm.StartPosition = FormStartPosition.CenterScreen
            frm.MaximizeBox = False
            frm.MinimizeBox = False

            Dim fontTitre As New Font("Segoe UI", 10, FontStyle.Bold)
            Dim fontNorm As New Font("Segoe UI", 9)
            Dim fontInfo As New Font("Segoe UI", 8, FontStyle.Italic)
            AddHandler frm.Disposed, Sub()
                                         fontTitre.Dispose()
                                         fontNorm.Dispose()
                                         fontInfo.Dispose()
                                     End Sub

            Dim lblTitle As New Label() With {
                .Text = "Sélectionnez le format de votre imprimante de caisse :",
                .Location = New Point(16, 16),
                .AutoSize = True,
                .Font = fontTitre
            }

            Dim rb58 As New RadioButton()
            rb58.Text = "Ticket 58 mm   (caisse compacte — police 7.5 pt)"
            rb58.Location = New Point(28, 56)
            rb58.AutoSize = True
            rb58.Font = fontNorm
            rb58.Checked = (_largeurPapierMM = 58)

            Dim rb80 As New RadioButton()
            rb80.Text = "Ticket 80 mm   (caisse standard — police 9 pt)  ← recommandé"
            rb80.Location = New Point(28, 88)
            rb80.AutoSize = True
            rb80.Font = fontNorm
            rb80.Checked = (_largeurPapierMM = 80 OrElse _largeurPapierMM = 0)

            Dim rbA4 As New RadioButton()
            rbA4.Text = "A4 / Letter        (imprimante bureau ou laser — police 10 pt)"
            rbA4.Location = New Point(28, 120)
            rbA4.AutoSize = True
            rbA4.Font = fontNorm
            rbA4.Checked = (_largeurPapierMM = 0)

            ' When _largeurPapierMM is 0, the rb80 test above also matched. The buttons are not
            ' yet in a shared parent that would uncheck one another, so rb80 is cleared here to
            ' leave only A4 selected.
            If _largeurPapierMM = 0 Then
                rb80.Checked = False
            End If

            Dim lblInfo As New Label() With {
                .Text = "Conseil : pour une imprimante thermique, installez son pilote Windows," & vbCrLf &
                        "puis sélectionnez-la dans la boîte de mise en page qui suivra.",
                .Location = New Point(16, 160),
                .AutoSize = True,
                .Font = fontInfo,
                .ForeColor = Color.DimGray
            }

            ' A button's DialogResult closes the modal form with that result. AcceptButton and
            ' CancelButton map Enter and Esc to the two buttons.
            Dim btnOK As New Button()
            btnOK.Text = "Suivant »"
            btnOK.DialogResult = DialogResult.OK
            btnOK.Location = New Point(235, 218)
            btnOK.Size = New Size(90, 30)

            Dim btnAnnuler As New Button()
            btnAnnuler.Text = "Annuler"
            btnAnnuler.DialogResult = DialogResult.Cancel
            btnAnnuler.Location = New Point(332, 218)
            btnAnnuler.Size = New Size(85, 30)

            frm.AcceptButton = btnOK
            frm.CancelButton = btnAnnuler

            frm.Controls.AddRange(New Control() {lblTitle, rb58, rb80, rbA4, lblInfo, btnOK, btnAnnuler})

            ' 58 is checked first and A4 second, so 80 is returned whenever neither of them is
            ' selected.
            If frm.ShowDialog() = DialogResult.OK Then
                If rb58.Checked Then Return "58"
                If rbA4.Checked Then Return "A4"
                Return "80"
            Else
                Return Nothing  ' Annulé
            End If
        End Using
    End Function

    ''' <summary>
    ''' Applique les paramètres de papier au PageSettings du document d'impression.
    ''' La variable _largeurPapierMM pilote le format :
    '''   - 58 ou 80 : rouleau thermique avec marges fixes 12/20
    '''   - 0 (A4)   : impression bureau avec des marges de 59 (modifiables dans PageSetupDialog)
    ''' </summary>
    Private Sub AppliquerParametresPapier()
        ' DefaultPageSettings is where every page of a print or preview starts, and it is changed
        ' here in place.
        Dim ps = PrintDocument1.DefaultPageSettings

        Select Case _largeurPapierMM
            Case 58
                ' Rouleau 58 mm = 2.274 in = 228 centièmes de pouce
                ' Longueur standard 787 = 10 pouces
                ps.PaperSize = New PaperSize("POS58", 228, 787)
                ' The Margins arguments run left, right, top, bottom, in hundredths of an inch.
                ps.Margins = New Margins(12, 12, 20, 20)
                ps.Landscape = False
                ' Base sizes are 7 pt for 58 mm, 8 pt for 80 mm and 11 pt for A4. PrintPage
                ' reduces them when 40 wide characters do not fit.
                _taillePolice = 7.0F

            Case 80
                ' Rouleau 80 mm = 3.15 in = 315 centièmes
                ps.PaperSize = New PaperSize("POS80", 315, 787)
                ps.Margins = New Margins(12, 12, 20, 20)
                ps.Landscape = False
                _taillePolice = 8.0F

            ' This branch sets A4 paper (8.27 x 11.69 in) and leaves Landscape as it already is;
            ' Page Setup may change the paper afterwards.
            Case Else
                ' 0 ou tout autre valeur → A4
                ps.PaperSize = New PaperSize("A4", 827, 1169)
                ps.Margins = New Margins(59, 59, 59, 59)
                _taillePolice = 11.0F
        End Select
    End Sub


#End Region

#Region "Moteur d'impression (PrintPage)"

    ''' <summary>
    ''' Découpe le texte du ticket en lignes pour l'impression
    ''' </summary>
    Private Sub PreparerImpression()
        Dim texte As String = ObtenirTexteComplet()
        ' CRLF and CR are reduced to LF before splitting, so each element is exactly one printed
        ' line. A trailing line break produces a final empty line.
        _lignesImpression = texte.Replace(vbCr, "").Split({vbLf}, StringSplitOptions.None)
        _ligneActuelle = 0
    End Sub

    ''' <summary>
    ''' Repart de la première ligne à chaque impression (aussi depuis l'aperçu)
    ''' </summary>
    Private Sub PrintDocument1_BeginPrint(sender As Object, e As PrintEventArgs) Handles PrintDocument1.BeginPrint
        ' Runs at the start of every print run, including each preview render, so each run starts
        ' at the first line.
        _ligneActuelle = 0
    End Sub

    ''' <summary>
    ''' Moteur de rendu PrintPage. 
    '''
    ''' - La police part de la taille du format choisi et est réduite (minimum 5.5 pt)
    '''   si 40 caractères ne tiennent pas dans la largeur disponible.
    ''' - En papier A4 (_largeurPapierMM = 0) : le texte est centré entre les marges
    '''   configurées via PageSetupDialog.
    '''
    ''' Les textes longs ne sont pas renvoyés à la ligne.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(sender As Object, e As PrintPageEventArgs) Handles PrintDocument1.PrintPage
        ' Called once per page. It draws lines from _ligneActuelle until the next one would not
        ' fit, then says whether another page follows. Coordinates are in hundredths of an inch.
        Dim g As Graphics = e.Graphics
        ImpressionHelper.AjusterEchelleImpression(sender, e)

        ' Zone imprimable
        ' Thermique : on utilise la pleine largeur physique du papier
        ' A4        : on respecte les marges configurées
        Dim xBase As Single, largeurDispo As Single
        ' On roll paper the edges of the paper set the width, minus 2 on each side. For 80 mm, a
        ' width of 315 gives x = 2 and a usable width of 311. On A4 the margin rectangle is used.
        If _largeurPapierMM > 0 Then
            ' En thermique, on part des bords du papier (PageBounds) avec un retrait de 2
            xBase = e.PageBounds.Left + 2
            largeurDispo = e.PageBounds.Width - 4
        Else
            xBase = e.MarginBounds.Left
            largeurDispo = e.MarginBounds.Width
        End If

        ' Libérer l'ancienne police (évite les fuites mémoire sur gros tickets)
        If _fontImpression IsNot Nothing Then
            ' Releases the previous page's font before a new one is created, so only one print
            ' font exists at a time.
            _fontImpression.Dispose()
            _fontImpression = Nothing
        End If

        ' Créer la police à la taille calculée
        _fontImpression = New Font("Courier New", _taillePolice, FontStyle.Regular, GraphicsUnit.Point)

        ' StringFormat : pas de retour à la ligne automatique.
        ' On utilise GenericTypographic pour un rendu plus net.
        Dim fmtTexte As New StringFormat(StringFormat.GenericTypographic) With {
            .Trimming = StringTrimming.None,
            .FormatFlags = StringFormatFlags.NoWrap
        }

        ' --- Adaptation automatique de la police ---
        ' On mesure la largeur de 40 caractères larges ('W')
        ' On ajuste la taille de police pour que cela rentre dans largeurDispo
        Dim sampleText As String = New String("W"c, 40)
        ' Forty W characters are the reference width because every character of a fixed-width font
        ' is equally wide. Integer.MaxValue as the layout width keeps wrapping out of the
        ' measurement.
        Dim measureW As Single = g.MeasureString(sampleText, _fontImpression, Integer.MaxValue, fmtTexte).Width

        ' The font is scaled by the missing fraction. If 40 W measure 280 on a 224-wide roll at 7
        ' pt, the ratio is 0.8 and the font becomes 5.6 pt. The 5.5 pt floor means a very narrow
        ' width may still be overflowed.
        If measureW > largeurDispo Then
            ' On réduit la police proportionnellement
            Dim ratio As Single = largeurDispo / measureW
            Dim newSize As Single = Math.Max(5.5F, _taillePolice * ratio)
            _fontImpression.Dispose()
            _fontImpression = New Font("Courier New", newSize, FontStyle.Regular, GraphicsUnit.Point)
            ' On remesure pour centrer après réduction
            measureW = g.MeasureString(sampleText, _fontImpression, Integer.MaxValue, fmtTexte).Width
        End If

        ' For A4, the 40-character block is centred inside the margins. With a width of 709 and a
        ' measure of 400, x = 59 + 154.5. If the block is wider than the area, Max keeps it at the
        ' left margin.
        If _largeurPapierMM = 0 Then
            ' Centrer horizontalement dans la zone des marges configurées
            Dim monde As Single = (largeurDispo - measureW) / 2
            xBase = e.MarginBounds.Left + Math.Max(0, monde)
        End If

        ' Lines are spaced 5% beyond the font height. Drawing starts at the top margin on every
        ' format, 20 on rolls.
        Dim lineHeight As Single = _fontImpression.GetHeight(g) * 1.05F
        Dim yPos As Single = e.MarginBounds.Top

        While _ligneActuelle < _lignesImpression.Length
            Dim ligne As String = _lignesImpression(_ligneActuelle)

            g.DrawString(ligne, _fontImpression, Brushes.Black, xBase, yPos, fmtTexte)

            yPos += lineHeight
            _ligneActuelle += 1

            ' The page stops when the next line would pass the bottom margin. HasMorePages is true
            ' only if lines remain, so a ticket that exactly fills a page adds no blank page.
            If yPos + lineHeight > e.MarginBounds.Bottom Then
                e.HasMorePages = (_ligneActuelle < _lignesImpression.Length)
                Return
            End If
        End While

        ' Every line has been drawn, so the run ends on this page.
        e.HasMorePages = False
    End Sub

#End Region

#Region "Fermeture"

    ''' <summary>
    ''' Escape also reaches here through KeyDown. The timer is stopped and the print font disposed
    ''' before the form closes with DialogResult OK, which a caller using ShowDialog receives.
    ''' </summary>
    Private Sub btnFermer_Click(sender As Object, e As EventArgs) Handles btnFermer.Click
        ' Arrêter le timer avant de quitter
        timerStats.Stop()

        ' Libérer la police GDI+ créée pour l'impression
        If _fontImpression IsNot Nothing Then
            _fontImpression.Dispose()
            _fontImpression = Nothing
        End If

        DialogResult = DialogResult.OK
        Close()
    End Sub

#End Region

End Class
