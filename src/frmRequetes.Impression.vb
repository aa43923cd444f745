Imports System.Drawing.Printing

Partial Public Class frmRequetes
    Inherits System.Windows.Forms.Form

    ' ── Classe privée : données complètes d'une facture ──────────────────────
    Private Class DonneesFacture
        ''' <summary>
        ''' Holds everything for one invoice: it is filled by ChargerDonneesFacture and handed to
        ''' CreerFormFactureA4 to render the A4 page.
        ''' </summary>
        Public IdFacture As Integer
        Public NumeroFacture As String = ""
        Public DateFacture As Date
        Public Client As New ClientInfo
        Public Lignes As New List(Of LignePanier)
        Public TotalHT As Decimal
        Public TotalTVA As Decimal
        Public TotalTTC As Decimal
        Public Remise As Decimal
        Public EstCredit As Boolean
        Public SoldeDu As Decimal
        ' Acompte déjà versé au moment de la vente (vente créance)
        Public AcompteCredit As Decimal
        Public DateEcheance As Date?
        Public ModePaiement As String = ""
        Public MontantPercu As Decimal
        Public Rendu As Decimal
        Public Reference As String = ""
    End Class

    ' ── Impression du rapport factures d'un client : une page par facture ────
    ' Une facture par page, envoyée à une imprimante sélectionnée. Les factures
    ' sont reprises dans l'ordre du tableau (état du moment, filtre/tri appliqués) :
    ' strictement ce qui est affiché à l'écran.
    Private Sub ImprimerFacturesClient()
        ' Without the Num_Facture column, every Cells("Num_Facture") lookup below would throw, so
        ' a grid from another query type stops here with a hint instead.
        If dgvResultats.Columns("Num_Facture") Is Nothing OrElse dgvResultats.Rows.Count = 0 Then
            MessageBox.Show("Lancez d'abord la recherche pour afficher les factures du client.",
                            "Impression des factures", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        ' Factures à imprimer : numéro de facture unique (un document par numéro)
        Dim numerosFactures As New List(Of String)
        For Each ligneGrille As DataGridViewRow In dgvResultats.Rows
            ' A null cell becomes an empty string, and trimming makes "F001 " and "F001" count as
            ' the same invoice.
            Dim numFacture As String = (If(ligneGrille.Cells("Num_Facture").Value, "")).ToString.Trim
            ' Several grid rows can belong to one invoice; only the first occurrence is kept, in
            ' grid order, so rows F1, F1, "", F2 give the list [F1, F2].
            If numFacture <> "" AndAlso Not numerosFactures.Contains(numFacture) Then
                numerosFactures.Add(numFacture)
            End If
        Next
        ' Every number was blank, so the method returns without any message.
        If numerosFactures.Count = 0 Then Return

        ' Button2 (No) is the default, so pressing Enter cancels the whole batch.
        If MessageBox.Show($"Imprimer les {numerosFactures.Count} facture(s) affichée(s) au format A4 ?" & vbCrLf &
                           "Chaque facture sera envoyée à l'imprimante (une page par facture).",
                           "Impression des factures du client", MessageBoxButtons.YesNo,
                           MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> DialogResult.Yes Then Return

        ' Choix de l'imprimante (une seule fois), réutilisée pour toutes les factures
        Dim parametresImprimante As PrinterSettings
        ' The printer is chosen once; its PrinterSettings are kept after the dialog is disposed
        ' and reused for every invoice.
        Using dlg As New PrintDialog
            If dlg.ShowDialog() <> DialogResult.OK Then Return
            parametresImprimante = dlg.PrinterSettings
        End Using

        ' Shop details are loaded once and shared by all the invoice forms.
        Dim boutique As BoutiqueInfo = BoutiqueInfoModule.Charger()

        Dim imprimees As Integer = 0
        Dim echecs As New List(Of String)
        progressBar.Visible = True
        progressBar.Value = 0
        Try
            For indexFacture As Integer = 0 To numerosFactures.Count - 1
                ' Each invoice has its own Try, so a failure is recorded with its reason and the
                ' loop moves on to the next number.
                Try
                    Dim donneesFact As DonneesFacture = ChargerDonneesFacture(numerosFactures(indexFacture))
                    If donneesFact Is Nothing Then
                        echecs.Add(numerosFactures(indexFacture) & " (introuvable)")
                    Else
                        ' The form is disposed right after its direct print, so only one invoice
                        ' form exists at a time.
                        Using form As FrmFactureA4 = CreerFormFactureA4(donneesFact, boutique, False)
                            form.ImprimerDirect(parametresImprimante)
                        End Using
                        imprimees += 1
                    End If
                Catch ex As Exception
                    echecs.Add(numerosFactures(indexFacture) & " (" & ex.Message & ")")
                End Try

                ' This uses floating division rounded by CInt: with 3 invoices the bar shows 33,
                ' 67, then 100 after the last one.
                progressBar.Value = CInt(((indexFacture + 1) * 100) / numerosFactures.Count)
                ' The loop runs on the UI thread, so pumping messages is what lets the progress
                ' bar repaint between invoices.
                Application.DoEvents()
            Next
        Finally
            ' The bar is hidden even if an exception escapes the loop.
            progressBar.Visible = False
        End Try

        ' Only successful prints are counted; an invoice that was not found or that threw appears
        ' only in the failure list.
        Dim message As String = $"{imprimees} facture(s) envoyée(s) à l'imprimante « {parametresImprimante.PrinterName} »."
        If echecs.Count > 0 Then message &= vbCrLf & vbCrLf & "Échec(s) : " & String.Join(", ", echecs)
        MessageBox.Show(message, "Impression des factures du client",
                        MessageBoxButtons.OK, If(echecs.Count > 0, MessageBoxIcon.Warning, MessageBoxIcon.Information))
    End Sub

    Private Sub btnImprimer_Click(sender As Object, e As EventArgs) Handles btnImprimer.Click
        If dgvResultats.Rows.Count = 0 Then
            MessageBox.Show("Aucune donnée à imprimer.", "Information", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        ' Aperçu avant impression dans une fenêtre maximisée.
        Using doc As New PrintDocument()
            ' Orientation paysage : plus de largeur pour intégrer toutes les
            ' colonnes de la grille sans coupure horizontale.
            doc.DefaultPageSettings.Landscape = True
            ' PrintDocument margins are in hundredths of an inch: 0.35 in at left and right, 0.45
            ' in at top and bottom.
            doc.DefaultPageSettings.Margins = New Printing.Margins(35, 35, 45, 45)
            ' The preview renders every page and may then print again from its toolbar. Resetting
            ' the counters at each BeginPrint makes every run start at row 0 and page 1, instead
            ' of at the end left by the previous run.
            AddHandler doc.BeginPrint, Sub(s, ev)
                                           _printRowIndex = 0
                                           _printPageNum = 0
                                       End Sub
            ' ImprimerPage is called once per page for as long as it sets HasMorePages to True.
            AddHandler doc.PrintPage, AddressOf ImprimerPage
            ' Sous Mono, l'aperçu laisse son contrôleur sur le document et son bouton Imprimer ne
            ' fait rien : ce bouton remet le contrôleur d'impression et imprime ici.
            Dim controleur = doc.PrintController

            Using preview As New PrintPreviewDialog()
                If ImpressionHelper.SousMonoLinux Then
                    AddHandler preview.Controls.OfType(Of ToolBar)().First().ButtonClick,
                        Sub(s, ev)
                            If Not 0.Equals(ev.Button.Tag) Then Return
                            doc.PrintController = controleur
                            doc.Print()
                        End Sub
                End If
                preview.Document = doc
                preview.WindowState = FormWindowState.Maximized
                preview.Text = "Aperçu avant impression — BrasavanPrint"
                Try
                    preview.ShowDialog()
                Catch ex As Exception
                    ' Aucune imprimante installée ou erreur système : l'utilisateur est informé
                    MessageBox.Show("Impossible d'afficher l'aperçu avant impression : " & ex.Message,
                                    "Impression", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End Try
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Draws one report page. The title block appears only on page 1, the column header repeats on
    ''' every page, and rows are drawn from _printRowIndex until the space runs out.
    ''' </summary>
    Private Sub ImprimerPage(sender As Object, e As PrintPageEventArgs)
        Dim gfx As Graphics = e.Graphics
        ImpressionHelper.AjusterEchelleImpression(sender, e)
        Dim margins As RectangleF = e.MarginBounds
        Dim xBase As Single = margins.Left
        Dim yPos As Single = margins.Top
        Dim lineW As Single = margins.Width

        ' The counter is incremented before drawing, so the first page of a run is 1.
        _printPageNum += 1

        ' ── Polices et pinceaux ──────────────────────────────────────────────
        Using fTitre As New Font("Segoe UI", 14, FontStyle.Bold),
              fCorps As New Font("Segoe UI", 8),
              fEntete As New Font("Segoe UI", 8, FontStyle.Bold),
              fCell As New Font("Segoe UI", 7.5),
              fPied As New Font("Segoe UI", 7, FontStyle.Italic),
              bHeader As New SolidBrush(Color.FromArgb(26, 115, 232)),
              bAlt As New SolidBrush(Color.FromArgb(240, 245, 255)),
              stringF As New StringFormat With {.FormatFlags = ImpressionHelper.SansRognage, .Trimming = StringTrimming.EllipsisCharacter}

            ' ── En-tête page 1 ───────────────────────────────────────────────
            If _printPageNum = 1 Then
                gfx.DrawString("BrasavanPrint  —  " & cmbTypeRequete.Text.ToUpper(), fTitre, Brushes.DarkBlue, xBase, yPos)
                yPos += 26
                gfx.DrawString(lblResultCount.Text, fCorps, Brushes.Gray, xBase, yPos)
                ' The date is placed 200 units to the left of the right margin, which roughly
                ' right-aligns it.
                gfx.DrawString("Édité le " & DateTime.Now.ToString("dd/MM/yyyy  HH:mm"), fCorps, Brushes.Gray,
                                xBase + lineW - 200, yPos)
                yPos += 14
                Using penTitre As New Pen(Color.FromArgb(26, 115, 232), 1.5F)
                    gfx.DrawLine(penTitre, xBase, yPos, xBase + lineW, yPos)
                End Using
                yPos += 8
            End If

            Dim colCount As Integer = dgvResultats.Columns.Count
            ' Every column in the collection, visible or not, gets an equal share. For example, a
            ' width of 1000 with 8 columns gives 125 each, with a text box 119 wide, inset by 3.
            Dim colW As Single = lineW / colCount

            ' ── En-tête tableau ──────────────────────────────────────────────
            gfx.FillRectangle(bHeader, xBase, yPos, lineW, 22)
            For j As Integer = 0 To colCount - 1
                gfx.DrawString(dgvResultats.Columns(j).HeaderText,
                                fEntete, Brushes.White,
                                New RectangleF(xBase + j * colW + 3, yPos + 4, colW - 6, 18),
                                stringF)
            Next
            ' That is the 22-unit header band plus a 2-unit gap before the first row.
            yPos += 24

            ' ── Lignes ───────────────────────────────────────────────────────
            Dim rowH As Single = 19
            Dim moreData As Boolean = False

            While _printRowIndex < dgvResultats.Rows.Count
                ' 18 units are kept free above the bottom margin. With the bottom at 805, a row
                ' starting at 770 ends at 789, which is past 787, so it moves to the next page.
                If yPos + rowH > margins.Bottom - 18 Then
                    moreData = True
                    Exit While
                End If

                ' Fond alterné
                If _printRowIndex Mod 2 = 1 Then
                    gfx.FillRectangle(bAlt, xBase, yPos, lineW, rowH)
                End If

                For j As Integer = 0 To colCount - 1
                    ' FormattedValue gives the text as the grid displays it, and an empty cell
                    ' prints as "".
                    Dim val As String = If(dgvResultats.Rows(_printRowIndex).Cells(j).FormattedValue?.ToString(), "")
                    gfx.DrawString(val, fCell, Brushes.Black,
                                    New RectangleF(xBase + j * colW + 3, yPos + 2, colW - 6, rowH - 2),
                                    stringF)
                Next
                ' Ligne discrète sous chaque ligne
                gfx.DrawLine(Pens.LightGray, xBase, yPos + rowH, xBase + lineW, yPos + rowH)
                yPos += rowH
                _printRowIndex += 1
            End While

            ' ── Pied de page ─────────────────────────────────────────────────
            gfx.DrawLine(Pens.Gray, xBase, margins.Bottom, xBase + lineW, margins.Bottom)
            ' The page label is drawn below the bottom margin line, inside the margin area.
            gfx.DrawString($"Page {_printPageNum}  |  BrasavanPrint",
                            fPied, Brushes.Gray,
                            New RectangleF(xBase, margins.Bottom + 4, lineW, 14),
                            stringF)

            ' moreData is True only when the loop stopped for lack of space; once the last row is
            ' drawn, printing ends.
            e.HasMorePages = moreData
        End Using
    End Sub
End Class
