Imports System.Text
Imports Microsoft.Data.Sqlite

Partial Public Class frmRequetes
    Inherits System.Windows.Forms.Form

    ' ══════════════════════════════════════════════════════════════════════════
    ' HELPERS UI
    ' ══════════════════════════════════════════════════════════════════════════

    Private Sub ColorerLignesStock()
        ' Only reports that produce an Alerte column are coloured; for any other report the method
        ' does nothing. A null Alerte value becomes an empty string and, like any level other than
        ' the two handled, falls through the Select Case untouched.
        If Not dgvResultats.Columns.Contains("Alerte") Then Return
        For Each row As DataGridViewRow In dgvResultats.Rows
            Dim niveau = If(row.Cells("Alerte").Value?.ToString(), "")
            Select Case niveau
                Case "RUPTURE"
                    ' RUPTURE rows get white text on a solid background. The selection colour is
                    ' set as well, so a selected alert row keeps its own shade instead of the
                    ' grid's default selection colour.
                    row.DefaultCellStyle.BackColor = Color.FromArgb(220, 53, 69)
                    row.DefaultCellStyle.ForeColor = Color.White
                    row.DefaultCellStyle.SelectionBackColor = Color.FromArgb(180, 30, 45)
                ' CRITIQUE uses the same three style properties with its own colours. Nothing here
                ' resets a style, so this method only adds colour and never removes it.
                Case "CRITIQUE"
                    row.DefaultCellStyle.BackColor = Color.FromArgb(255, 140, 0)
                    row.DefaultCellStyle.ForeColor = Color.White
                    row.DefaultCellStyle.SelectionBackColor = Color.FromArgb(200, 100, 0)
            End Select
        Next
    End Sub

    ' ══════════════════════════════════════════════════════════════════════════
    ' EXPORT EXCEL — XML Spreadsheet 2003
    ' ══════════════════════════════════════════════════════════════════════════

    Private Sub btnExporterExcel_Click(sender As Object, e As EventArgs) Handles btnExporterExcel.Click
        ' An empty grid stops before the save dialog opens, so neither exporter ever runs with
        ' zero rows and a file with headers alone is never written.
        If dgvResultats.Rows.Count = 0 Then
            MessageBox.Show("Aucune donnée à exporter", "Information",
                MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        ' The report name from the combo becomes part of the suggested file name: spaces become
        ' underscores, slashes become hyphens and parentheses are dropped. For example, "Ventes
        ' (jour)" becomes "Ventes_(jour)" and then "Ventes_jour".
        Dim nomRequete = cmbTypeRequete.Text.Replace(" ", "_").Replace("/", "-").Replace("(", "").Replace(")", "")
        ' The yyyyMMdd_HHmmss suffix keeps successive exports of the same report from proposing
        ' the same default file name.
        Dim sauvegarder As New SaveFileDialog With {
            .Filter = "Fichier Excel (*.xls)|*.xls|Fichier CSV (*.csv)|*.csv",
            .FilterIndex = 1, .AddExtension = True,
            .FileName = "Rapport_" & nomRequete & "_" & DateTime.Now.ToString("yyyyMMdd_HHmmss")
        }
        If sauvegarder.ShowDialog = DialogResult.OK Then
            Try
                ' FilterIndex is 1-based and reflects the filter picked in the dialog. Index 1
                ' writes the XML spreadsheet and any other choice writes CSV; the extension the
                ' user types is not consulted.
                If sauvegarder.FilterIndex = 1 Then
                    ExporterVersExcel(sauvegarder.FileName)
                Else
                    ExporterVersCSV(sauvegarder.FileName)
                End If
                MessageBox.Show("Export réussi !" & vbCrLf & sauvegarder.FileName,
                    "Export réussi", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                MessageBox.Show("Erreur lors de l'export : " & ex.Message, "Erreur",
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Builds a whole SpreadsheetML 2003 workbook in a StringBuilder and writes it in one call. The
    ''' sheet holds title and info rows, then column headers, one row per grid row and an optional
    ''' total row. Whether a cell is numeric depends on its grid column being right-aligned.
    ''' </summary>
    Private Sub ExporterVersExcel(fileName As String)
        Dim sb As New StringBuilder
        ' nbCols drives MergeAcross on the title and info rows and sizes the two total arrays.
        ' With 3 columns, MergeAcross is 2, so each title cell spans the first three columns.
        Dim nbCols As Integer = dgvResultats.Columns.Count

        sb.AppendLine("<?xml version=""1.0"" encoding=""UTF-8""?>")
        ' The mso-application processing instruction lets Windows and Excel recognise the XML file
        ' as an Excel spreadsheet.
        sb.AppendLine("<?mso-application progid=""Excel.Sheet""?>")
        sb.AppendLine("<Workbook xmlns=""urn:schemas-microsoft-com:office:spreadsheet""")
        sb.AppendLine(" xmlns:ss=""urn:schemas-microsoft-com:office:spreadsheet""")
        sb.AppendLine(" xmlns:x=""urn:schemas-microsoft-com:office:excel"">")

        ' Every Cell below refers to these styles by ID. Each zebra style has a Num twin with the
        ' same background plus a #,##0 format and right alignment, so number cells keep the row
        ' stripe.
        sb.AppendLine("<Styles>")
        sb.AppendLine(" <Style ss:ID=""Default""><Font ss:FontName=""Calibri"" ss:Size=""11""/><Alignment ss:Vertical=""Center""/></Style>")
        sb.AppendLine(" <Style ss:ID=""sTitre""><Font ss:Bold=""1"" ss:Size=""15"" ss:Color=""#1A73E8"" ss:FontName=""Calibri""/></Style>")
        sb.AppendLine(" <Style ss:ID=""sInfo""><Font ss:Italic=""1"" ss:Size=""9"" ss:Color=""#5F6368"" ss:FontName=""Calibri""/></Style>")
        ' ── Entête : fond bleu PLEIN, texte blanc
        sb.AppendLine(" <Style ss:ID=""sHead""><Font ss:Bold=""1"" ss:Color=""#FFFFFF"" ss:Size=""11""/><Interior ss:Color=""#1A73E8"" ss:Pattern=""Solid""/><Alignment ss:Horizontal=""Center"" ss:Vertical=""Center""/><Borders><Border ss:Position=""Bottom"" ss:LineStyle=""Continuous"" ss:Weight=""2"" ss:Color=""#1558B0""/></Borders></Style>")
        ' ── Lignes : fond alterné (zebra)
        sb.AppendLine(" <Style ss:ID=""sPair""><Interior ss:Color=""#EEF2FF"" ss:Pattern=""Solid""/><Borders><Border ss:Position=""Bottom"" ss:LineStyle=""Continuous"" ss:Weight=""1"" ss:Color=""#C8D3F5""/></Borders></Style>")
        sb.AppendLine(" <Style ss:ID=""sImpair""><Interior ss:Color=""#FFFFFF"" ss:Pattern=""Solid""/><Borders><Border ss:Position=""Bottom"" ss:LineStyle=""Continuous"" ss:Weight=""1"" ss:Color=""#D0D7E0""/></Borders></Style>")
        sb.AppendLine(" <Style ss:ID=""sPairNum""><Interior ss:Color=""#EEF2FF"" ss:Pattern=""Solid""/><NumberFormat ss:Format=""#,##0""/><Alignment ss:Horizontal=""Right"" ss:Vertical=""Center""/><Borders><Border ss:Position=""Bottom"" ss:LineStyle=""Continuous"" ss:Weight=""1"" ss:Color=""#C8D3F5""/></Borders></Style>")
        sb.AppendLine(" <Style ss:ID=""sImpairNum""><Interior ss:Color=""#FFFFFF"" ss:Pattern=""Solid""/><NumberFormat ss:Format=""#,##0""/><Alignment ss:Horizontal=""Right"" ss:Vertical=""Center""/><Borders><Border ss:Position=""Bottom"" ss:LineStyle=""Continuous"" ss:Weight=""1"" ss:Color=""#D0D7E0""/></Borders></Style>")
        sb.AppendLine(" <Style ss:ID=""sTotal""><Font ss:Bold=""1"" ss:Color=""#FFFFFF""/><Interior ss:Color=""#1A73E8"" ss:Pattern=""Solid""/><Alignment ss:Horizontal=""Right"" ss:Vertical=""Center""/><NumberFormat ss:Format=""#,##0""/></Style>")
        sb.AppendLine(" <Style ss:ID=""sTotalTxt""><Font ss:Bold=""1"" ss:Color=""#FFFFFF""/><Interior ss:Color=""#1A73E8"" ss:Pattern=""Solid""/></Style>")
        sb.AppendLine("</Styles>")

        ' Excel does not accept worksheet names longer than 31 characters or holding : \ / ? * [ ],
        ' so those characters are replaced, the raw name is cut to that length, then escaped.
        Dim nomOnglet = cmbTypeRequete.Text.Replace("/", "-").Replace("\", "-").Replace(":", "-").Replace("?", "").Replace("*", "").Replace("[", "(").Replace("]", ")")
        If nomOnglet.Length > 31 Then nomOnglet = nomOnglet.Substring(0, 31)
        sb.AppendLine($"<Worksheet ss:Name=""{XmlEscape(nomOnglet)}"">")
        sb.AppendLine("<Table ss:DefaultRowHeight=""18"">")

        ' Titre
        sb.AppendLine($"<Row ss:Height=""28""><Cell ss:StyleID=""sTitre"" ss:MergeAcross=""{nbCols - 1}""><Data ss:Type=""String"">BrasavanPrint  —  {XmlEscape(cmbTypeRequete.Text.ToUpper())}</Data></Cell></Row>")
        sb.AppendLine($"<Row ss:Height=""16""><Cell ss:StyleID=""sInfo""  ss:MergeAcross=""{nbCols - 1}""><Data ss:Type=""String"">Édité le {DateTime.Now:dd/MM/yyyy  HH:mm:ss}</Data></Cell></Row>")
        ' The period row is written only while gbPeriode is visible; otherwise the info block has
        ' one row fewer. Nothing below counts header rows, so the data is unaffected.
        If gbPeriode.Visible Then
            sb.AppendLine($"<Row ss:Height=""16""><Cell ss:StyleID=""sInfo"" ss:MergeAcross=""{nbCols - 1}""><Data ss:Type=""String"">Période : {dtpDateDebut.Value:dd/MM/yyyy} au {dtpDateFin.Value:dd/MM/yyyy}</Data></Cell></Row>")
        End If
        sb.AppendLine($"<Row ss:Height=""16""><Cell ss:StyleID=""sInfo"" ss:MergeAcross=""{nbCols - 1}""><Data ss:Type=""String"">{XmlEscape(lblResultCount.Text)}</Data></Cell></Row>")
        ' An empty 8-point row separates the info block from the column headers.
        sb.AppendLine("<Row ss:Height=""8""/>")

        ' En-têtes
        sb.Append("<Row ss:Height=""24"">")
        ' Headers and the data loop both walk the columns by collection index, so each header
        ' lines up with the values written under it.
        For Each col As DataGridViewColumn In dgvResultats.Columns
            sb.Append($"<Cell ss:StyleID=""sHead""><Data ss:Type=""String"">{XmlEscape(col.HeaderText)}</Data></Cell>")
        Next
        sb.AppendLine("</Row>")

        ' Données + accumulation totaux
        Dim colTotaux(nbCols - 1) As Double
        ' Both arrays hold one slot per column (VB upper bound nbCols - 1). colNumerique turns
        ' True the first time a column yields a parsed number, and it decides whether the total
        ' row exists and which of its cells get sums.
        Dim colNumerique(nbCols - 1) As Boolean
        Dim idx As Integer = 0

        For Each row As DataGridViewRow In dgvResultats.Rows
            ' estPair follows the running idx, so the first data row (idx 0) takes the sPair
            ' stripe, the second takes sImpair, and so on.
            Dim estPair As Boolean = (idx Mod 2 = 0)
            sb.Append("<Row ss:Height=""18"">")
            For j As Integer = 0 To nbCols - 1
                ' A cell is written as a number only when three things hold: its column's
                ' DefaultCellStyle alignment is MiddleRight, its raw Value is neither Nothing nor
                ' DBNull, and that value's text parses with the invariant culture. Every other
                ' cell is written as text taken from the formatted value the grid displays.
                Dim alignDroite = (dgvResultats.Columns(j).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight)
                Dim valeur = row.Cells(j).Value
                Dim textAffiche = If(row.Cells(j).FormattedValue IsNot Nothing, row.Cells(j).FormattedValue.ToString(), "")

                Dim d As Double
                ' For example, a right-aligned Value of 1500 is written as Number 1500 and shown
                ' as 1,500 through the #,##0 format. The same value in a left-aligned column stays
                ' the string the grid shows. NumberStyles.Any also accepts separators and currency
                ' symbols in the raw text.
                If alignDroite AndAlso valeur IsNot Nothing AndAlso valeur IsNot DBNull.Value _
                   AndAlso Double.TryParse(Convert.ToString(valeur, Globalization.CultureInfo.InvariantCulture), Globalization.NumberStyles.Any,
                                           Globalization.CultureInfo.InvariantCulture, d) Then
                    Dim sn = If(estPair, "sPairNum", "sImpairNum")
                    sb.Append($"<Cell ss:StyleID=""{sn}""><Data ss:Type=""Number"">{d.ToString(Globalization.CultureInfo.InvariantCulture)}</Data></Cell>")
                    ' Totals accumulate only parsed values, so text or empty cells in a numeric
                    ' column add nothing. Two rows of 1500 and 2500 give a total cell of 4000.
                    colTotaux(j) += d : colNumerique(j) = True
                Else
                    Dim bg = If(estPair, "sPair", "sImpair")
                    sb.Append($"<Cell ss:StyleID=""{bg}""><Data ss:Type=""String"">{XmlEscape(textAffiche)}</Data></Cell>")
                End If
            Next
            sb.AppendLine("</Row>")
            idx += 1
        Next

        ' Ligne TOTAL
        If colNumerique.Any(Function(v) v) Then
            ' Numeric columns get their sums. The first column gets the TOTAL label when it is not
            ' numeric itself. The other cells stay empty but keep the total style, so the band
            ' spans the full table width.
            sb.Append("<Row ss:Height=""22"">")
            For j As Integer = 0 To nbCols - 1
                If colNumerique(j) Then
                    sb.Append($"<Cell ss:StyleID=""sTotal""><Data ss:Type=""Number"">{colTotaux(j).ToString(Globalization.CultureInfo.InvariantCulture)}</Data></Cell>")
                Else
                    If j = 0 Then
                        sb.Append("<Cell ss:StyleID=""sTotalTxt""><Data ss:Type=""String"">TOTAL</Data></Cell>")
                    Else
                        sb.Append("<Cell ss:StyleID=""sTotalTxt""><Data ss:Type=""String""></Data></Cell>")
                    End If
                End If
            Next
            sb.AppendLine("</Row>")
        End If

        sb.AppendLine("</Table>")
        sb.AppendLine("</Worksheet>")
        sb.AppendLine("</Workbook>")
        ' Encoding.UTF8 writes a byte-order mark ahead of the content, which agrees with the UTF-8
        ' encoding declared in the XML prolog.
        IO.File.WriteAllText(fileName, sb.ToString(), System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' Escapes the five XML special characters; null and empty input both return an empty string.
    ''' The ampersand must be replaced first, otherwise the &amp; inside &amp;lt; and the other
    ''' entities would be escaped again into &amp;amp;lt;.
    ''' </summary>
    Private Function XmlEscape(s As String) As String
        If String.IsNullOrEmpty(s) Then Return ""
        Return s.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("""", "&quot;").Replace("'", "&apos;")
    End Function

    ''' <summary>
    ''' Writes a semicolon-separated file with the header texts, then each row's raw cell Values
    ''' rather than their formatted text. Semicolons inside values become commas so they can't split
    ''' a field, and null cells leave an empty field. A row holding "A;B" and 12 comes out as
    ''' A,B;12.
    ''' </summary>
    Private Sub ExporterVersCSV(fileName As String)
        Dim sb As New StringBuilder
        For i As Integer = 0 To dgvResultats.Columns.Count - 1
            sb.Append(dgvResultats.Columns(i).HeaderText)
            If i < dgvResultats.Columns.Count - 1 Then sb.Append(";")
        Next
        sb.AppendLine()
        For Each row As DataGridViewRow In dgvResultats.Rows
            For i As Integer = 0 To dgvResultats.Columns.Count - 1
                Dim valeur = row.Cells(i).Value
                If valeur IsNot Nothing Then sb.Append(valeur.ToString().Replace(";", ","))
                If i < dgvResultats.Columns.Count - 1 Then sb.Append(";")
            Next
            sb.AppendLine()
        Next
        ' Same UTF-8 with byte-order mark as the spreadsheet export.
        IO.File.WriteAllText(fileName, sb.ToString(), System.Text.Encoding.UTF8)
    End Sub

    ' ══════════════════════════════════════════════════════════════════════════
    ' DOUBLE-CLIC SUR UNE VENTE → RÉIMPRESSION
    ' ══════════════════════════════════════════════════════════════════════════

    Private Sub DgvResultats_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvResultats.CellDoubleClick
        ' Header double-clicks arrive with RowIndex -1 and are ignored. Reports without a
        ' Num_Facture column are also ignored, so a reprint starts only from invoice listings.
        If e.RowIndex < 0 OrElse dgvResultats.Columns("Num_Facture") Is Nothing Then Return
        ' A null cell falls back to an empty string and a DBNull cell's ToString is empty too.
        ' After Trim, a blank invoice number leads to no reprint.
        Dim numFact As String = If(dgvResultats.Rows(e.RowIndex).Cells("Num_Facture").Value, "").ToString().Trim()
        If Not String.IsNullOrEmpty(numFact) Then ReimprimerVente(numFact)
    End Sub

    ' ══════════════════════════════════════════════════════════════════════════
    ' GESTION DES VENTES (Admin / Gérant) — menu clic droit :
    ' Réimprimer / Modifier / Supprimer
    ' ══════════════════════════════════════════════════════════════════════════

    ''' <summary>
    ''' Modification et suppression de vente réservées à l'Admin et au Gérant.
    ''' Un vendeur ne peut que réimprimer.
    ''' </summary>
    Private Function PeutGererVentes() As Boolean
        ' With no logged-in user there are no management rights. The stored role is lowercased
        ' before comparing, so "Admin" and "ADMIN" both match "admin".
        If SessionMananger.CurrentUser Is Nothing Then Return False
        Dim role As String = If(SessionMananger.CurrentUser.Role, "").ToLower()
        Return role = "admin" OrElse role = "gerant"
    End Function

    ''' <summary>
    ''' Construit le menu contextuel du clic droit sur les lignes du rapport.
    ''' À appeler une fois, à la fin de la séquence d'initialisation.
    ''' </summary>
    Private Sub ConfigurerMenuContextuelVentes()
        ' Each handler is a lambda that ignores sender and event args. The action it calls reads
        ' the selected row again itself rather than receiving it from the menu.
        mnuItemReimprimer = New ToolStripMenuItem("🖨  Réimprimer le document")
        AddHandler mnuItemReimprimer.Click, Sub() ReimprimerVente(NumeroFactureSelectionne())

        mnuItemModifier = New ToolStripMenuItem("✏️  Modifier la vente")
        AddHandler mnuItemModifier.Click, Sub() ModifierVenteSelectionnee()

        mnuItemSupprimer = New ToolStripMenuItem("🗑  Supprimer la vente")
        AddHandler mnuItemSupprimer.Click, Sub() SupprimerVenteSelectionnee()

        mnuVentes = New ContextMenuStrip()
        mnuVentes.Items.AddRange(New ToolStripItem() {
            mnuItemReimprimer,
            New ToolStripSeparator(),
            mnuItemModifier,
            mnuItemSupprimer
        })
        ' Opening fires every time the menu is about to appear, so its items are checked against
        ' the current selection and user on each right-click.
        AddHandler mnuVentes.Opening, AddressOf MnuVentes_Opening

        ' Attacher le menu au tableau (sélection de la ligne au clic droit)
        dgvResultats.ContextMenuStrip = mnuVentes
    End Sub

    ''' <summary>
    ''' A right-click does not move the grid's selection by itself, so this handler selects the
    ''' clicked row. The menu that opens from the same click then acts on that row through
    ''' NumeroFactureSelectionne. Right-clicks on headers (RowIndex -1) leave the selection as it
    ''' was.
    ''' </summary>
    Private Sub DgvResultats_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgvResultats.CellMouseDown
        If e.Button = MouseButtons.Right AndAlso e.RowIndex >= 0 Then
            dgvResultats.ClearSelection()
            dgvResultats.Rows(e.RowIndex).Selected = True
        End If
    End Sub

    ''' <summary>
    ''' Cancelling stops the menu from appearing at all when the selection has no invoice number, as
    ''' in reports without Num_Facture. Otherwise only admin and gerant see Modifier and Supprimer,
    ''' while Réimprimer is shown to everyone.
    ''' </summary>
    Private Sub MnuVentes_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs)
        ' Seules les requêtes qui affichent une vente (numéro de facture) ont des actions
        If String.IsNullOrEmpty(NumeroFactureSelectionne()) Then
            e.Cancel = True
            Return
        End If
        Dim gerable As Boolean = PeutGererVentes()
        mnuItemModifier.Visible = gerable
        mnuItemSupprimer.Visible = gerable
    End Sub

    Private Function NumeroFactureSelectionne() As String
        ' Returns an empty string, never Nothing, when there is no Num_Facture column, no selected
        ' row or a blank cell, and callers test it with IsNullOrEmpty. With several rows selected,
        ' only SelectedRows(0) is used.
        If dgvResultats.Columns("Num_Facture") Is Nothing Then Return ""
        If dgvResultats.SelectedRows.Count = 0 Then Return ""
        Return If(dgvResultats.SelectedRows(0).Cells("Num_Facture").Value, "").ToString().Trim()
    End Function

    ''' <summary>
    ''' Vérifie qu'une vente peut être modifiée/supprimée.
    ''' Retourne l'id_facture, ou 0 en cas de blocage (affiche le motif).
    ''' </summary>
    Private Function ValiderVenteGerable(numeroFacture As String, operation As String) As Integer

        ' One query returns the invoice id, its status and the count of its non-deleted returns.
        ' Only invoices with is_deleted = 0 match, so a sale deleted earlier is reported as not
        ' found. Callers read a result of 0 as "stop", so 0 never doubles as a valid id here.
        Dim dt = ExecRapport(
            "SELECT f.id_facture, f.statut, " &
            "       (SELECT COUNT(*) FROM retours_vente r " &
            "         WHERE r.id_facture = f.id_facture AND r.is_deleted = 0) AS nb_retours " &
            "FROM factures f WHERE f.numero_facture = @num AND f.is_deleted = 0",
            DBConfig.P("@num", numeroFacture))

        If dt Is Nothing OrElse dt.Rows.Count = 0 Then
            MessageBox.Show("Facture introuvable ou déjà supprimée : " & numeroFacture, operation,
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return 0
        End If

        Dim row As DataRow = dt.Rows(0)

        ' A cancelled invoice is refused. The text must equal "annulée" exactly, which is the same
        ' status SupprimerVenteSelectionnee writes.
        If row("statut").ToString() = "annulée" Then
            MessageBox.Show("Cette vente est déjà annulée.", operation,
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return 0
        End If

        ' Even one non-deleted return blocks both editing and deleting, and the user is pointed to
        ' the returns module instead.
        If Convert.ToInt32(row("nb_retours")) > 0 Then
            MessageBox.Show("Cette vente a déjà fait l'objet d'un retour." & vbCrLf &
                            "Utilisez le module « Retours / Avoirs » pour la corriger.", operation,
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return 0
        End If

        ' The real id is returned only after all three checks pass.
        Return Convert.ToInt32(row("id_facture"))
    End Function

    Private Sub ModifierVenteSelectionnee()
        ' The role is checked again when the action runs, independently of MnuVentes_Opening
        ' hiding the item.
        If Not PeutGererVentes() Then
            MessageBox.Show("Seuls l'Administrateur et le Gérant peuvent modifier une vente.",
                            "Accès refusé", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        Dim numFact As String = NumeroFactureSelectionne()
        If String.IsNullOrEmpty(numFact) Then Return
        ' Here the validation result only decides pass or fail; the edit form receives the invoice
        ' number, not the id.
        If ValiderVenteGerable(numFact, "Modifier la vente") = 0 Then Return

        ' Using disposes the form whatever the outcome. If ChargementOk is False the dialog is
        ' never shown, and the report is refreshed only when the dialog returns OK.
        Using frm As New FrmModifierVente(numFact)
            If Not frm.ChargementOk Then Return
            If frm.ShowDialog(Me) = DialogResult.OK Then RafraichirApresGestion()
        End Using
    End Sub

    Private Sub SupprimerVenteSelectionnee()
        If Not PeutGererVentes() Then
            MessageBox.Show("Seuls l'Administrateur et le Gérant peuvent supprimer une vente.",
                            "Accès refusé", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        Dim numFact As String = NumeroFactureSelectionne()
        If String.IsNullOrEmpty(numFact) Then Return

        ' Every statement in the transaction targets this id; 0 means a message explaining the
        ' block has already been shown.
        Dim idFacture As Integer = ValiderVenteGerable(numFact, "Supprimer la vente")
        If idFacture = 0 Then Return

        ' No (Button2) is the default button, so pressing Enter cancels. Any answer other than Yes
        ' returns before the database is touched.
        If MessageBox.Show(
            "Supprimer définitivement la vente " & numFact & " ?" & vbCrLf & vbCrLf &
            "• Les articles vendus seront remis en stock." & vbCrLf &
            "• Les paiements et versements associés seront annulés." & vbCrLf &
            "• La vente n'apparaîtra plus dans les rapports.",
            "Supprimer la vente",
            MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) _
            <> DialogResult.Yes Then Return

        ' CurrentUser is known to be non-null here because PeutGererVentes passed. Its id goes
        ' into each stock movement and its name into the note added to the invoice.
        Dim idUser As Integer = SessionMananger.CurrentUser.UserId
        Dim userName As String = SessionMananger.CurrentUser.Username

        Try
            ' All commands below share this connection and transaction, so the lines, stock
            ' movements, payments and invoice change together or not at all.
            Using cnx = LocalDB.OpenConnection()
                Using tx = cnx.BeginTransaction()
                    Try
                        ' 1) articles et prestations de la facture
                        Dim articles As New List(Of Tuple(Of Integer, Integer, Decimal, Boolean))
                        ' The lines are loaded into a list, and the reader is closed before any
                        ' update runs on the same connection. A line counts as a service when its
                        ' product type is set and is not 'article'. A line whose product row is
                        ' missing gets 'article' through the LEFT JOIN and COALESCE and is handled
                        ' as physical stock.
                        Using cmd As New SqliteCommand(
                            "SELECT lf.id_ligne, lf.id_produit, lf.quantite, " &
                            "       CASE WHEN COALESCE(p.type_produit,'article') <> 'article' THEN 1 ELSE 0 END " &
                            "FROM lignes_facture lf " &
                            "LEFT JOIN produits p ON p.id_produit = lf.id_produit " &
                            "WHERE lf.id_facture = @id AND lf.is_deleted = 0", cnx, tx)
                            cmd.Parameters.AddWithValue("@id", idFacture)
                            Using rd = cmd.ExecuteReader()
                                While rd.Read()
                                    ' Each tuple holds (line id, product id, quantity, is
                                    ' service). The quantity is read as a double and converted to
                                    ' Decimal for the stock arithmetic.
                                    articles.Add(Tuple.Create(rd.GetInt32(0), rd.GetInt32(1),
                                                              CDec(rd.GetDouble(2)), rd.GetInt32(3) = 1))
                                End While
                            End Using
                        End Using

                        For Each a In articles
                            Dim isService As Boolean = a.Item4
                            ' sAvant stays 0 when the product has no stock value or no row, so the
                            ' movement is recorded as starting from 0.
                            Dim sAvant As Decimal = 0

                            ' 2) stock : on remet les articles physiques en stock
                            If Not isService Then
                                ' The current stock is read inside the transaction just before its
                                ' movement is inserted. A stock of 8 and a line quantity of 3 give
                                ' an 'entree' movement with quantite_avant 8 and quantite_apres
                                ' 11.
                                Dim stockVal As Object
                                Using cmdS As New SqliteCommand(
                                    "SELECT stock_actuel FROM produits WHERE id_produit = @id",
                                    cnx, tx)
                                    cmdS.Parameters.AddWithValue("@id", a.Item2)
                                    stockVal = cmdS.ExecuteScalar()
                                End Using
                                If stockVal IsNot Nothing AndAlso stockVal IsNot DBNull.Value Then
                                    sAvant = CDec(stockVal)
                                End If

                                Using mvt As New SqliteCommand(
                                    "INSERT INTO mouvements_stock " &
                                    "  (id_produit, type_mouvement, quantite, quantite_avant, " &
                                    "   quantite_apres, id_facture, id_utilisateur, raison) " &
                                    "VALUES (@idp, 'entree', @qte, @avant, @apres, @idf, @idu, @raison)",
                                    cnx, tx)
                                    mvt.Parameters.AddWithValue("@idp", a.Item2)
                                    mvt.Parameters.AddWithValue("@qte", a.Item3)
                                    mvt.Parameters.AddWithValue("@avant", sAvant)
                                    mvt.Parameters.AddWithValue("@apres", sAvant + a.Item3)
                                    mvt.Parameters.AddWithValue("@idf", idFacture)
                                    mvt.Parameters.AddWithValue("@idu", idUser)
                                    mvt.Parameters.AddWithValue("@raison", "Suppression vente — Facture " & numFact)
                                    mvt.ExecuteNonQuery()
                                End Using
                            End If

                            ' 3) suppression logique de la ligne
                            Using cmdL As New SqliteCommand(
                                "UPDATE lignes_facture SET is_deleted = 1, " &
                                "       last_modified = strftime('%Y-%m-%dT%H:%M:%f','now') " &
                                "WHERE id_ligne = @id", cnx, tx)
                                ' Every line, service or article, is soft-deleted by its own id:
                                ' the row stays in the table with is_deleted = 1 and a new
                                ' last_modified timestamp from SQLite's strftime.
                                cmdL.Parameters.AddWithValue("@id", a.Item1)
                                cmdL.ExecuteNonQuery()
                            End Using
                        Next

                        ' 4) paiements et versements annulés
                        Using cmdP As New SqliteCommand(
                            "UPDATE paiements SET is_deleted = 1, " &
                            "       last_modified = strftime('%Y-%m-%dT%H:%M:%f','now') " &
                            "WHERE id_facture = @id", cnx, tx)
                            ' Every payment linked to the invoice is soft-deleted in one
                            ' statement.
                            cmdP.Parameters.AddWithValue("@id", idFacture)
                            cmdP.ExecuteNonQuery()
                        End Using

                        Using cmdV As New SqliteCommand(
                            "UPDATE versements_credit SET is_deleted = 1, " &
                            "       last_modified = strftime('%Y-%m-%dT%H:%M:%f','now') " &
                            "WHERE id_facture = @id", cnx, tx)
                            ' Credit instalments linked to the invoice get the same soft delete.
                            cmdV.Parameters.AddWithValue("@id", idFacture)
                            cmdV.ExecuteNonQuery()
                        End Using

                        ' 5) la facture : annulée + supprimée + solde vidé
                        Using cmdF As New SqliteCommand(
                            "UPDATE factures SET statut = 'annulée', is_deleted = 1, solde_du = 0, " &
                            "       notes = COALESCE(notes,'') || @note, " &
                            "       last_modified = strftime('%Y-%m-%dT%H:%M:%f','now') " &
                            "WHERE id_facture = @id", cnx, tx)
                            ' The note starts with a line break and is appended to the existing
                            ' notes, with null notes treated as empty, so repeated entries stack
                            ' on separate lines. The 'annulée' status set here is the same value
                            ' ValiderVenteGerable refuses.
                            cmdF.Parameters.AddWithValue("@note", vbCrLf & "Supprimée par " & userName &
                                                         " le " & DateTime.Now.ToString("dd/MM/yyyy HH:mm"))
                            cmdF.Parameters.AddWithValue("@id", idFacture)
                            cmdF.ExecuteNonQuery()
                        End Using

                        ' The commit runs only after every step above succeeded.
                        tx.Commit()
                    Catch
                        ' Any failure rolls back everything. An error raised by the rollback
                        ' itself is swallowed, so the original exception is rethrown and shown by
                        ' the outer handler.
                        Try : tx.Rollback() : Catch : End Try
                        Throw
                    End Try
                End Using
            End Using

            ' The success message and the refresh run only after the transaction has committed and
            ' the connection has been disposed.
            MessageBox.Show("Vente " & numFact & " supprimée. Le stock a été restauré.",
                            "Suppression", MessageBoxButtons.OK, MessageBoxIcon.Information)
            RafraichirApresGestion()

        Catch ex As Exception
            MessageBox.Show("Erreur lors de la suppression : " & ex.Message,
                            "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' ══════════════════════════════════════════════════════════════════════════
    ' RAFRAÎCHISSEMENT DU RAPPORT
    ' ══════════════════════════════════════════════════════════════════════════

    Private Sub RafraichirApresGestion()
        ' Reruns the current report by calling the execute button's click handler directly, with
        ' Nothing as sender and an empty EventArgs.
        btnExecuter_Click(Nothing, EventArgs.Empty)
    End Sub

End Class
