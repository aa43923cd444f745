Imports Microsoft.Data.Sqlite
Imports System.Text
Imports System.Drawing.Printing
Imports System.Drawing.Text

''' <summary>
''' Export groupé des factures en HTML ou PDF.
'''
''' ── Export HTML ──────────────────────────────────────────────────────────────
''' Génère un fichier HTML complet (CSS inline) : une page par facture
''' séparée par page-break-after:always.
''' Double-clic → navigateur → Ctrl+P → enregistrer en PDF.
'''
''' ── Export PDF ───────────────────────────────────────────────────────────────
''' Utilise Microsoft Print to PDF + System.Drawing.Printing.PrintDocument.
''' Imprimante PRÉ-CONFIGURÉE via PrinterSettings.PrintToFile = True.
''' TextRenderingHint.AntiAlias pour un rendu net.
'''
'''   IMPORTANT : imprimante "Microsoft Print to PDF" obligatoire.
'''   Activer : Panneau de config > Programmes > Activer/désactiver fonctionnalités
'''             Windows > Services d'impression > Imprimer vers PDF Microsoft.
'''
''' ── Port PdfExporter (iText/Node.js) → System.Drawing ──────────────────────
''' Les coordonnées PdfExporter (Y du bas) sont converties en Y du haut :
'''   PdfExporter Y → Y_système = loose.Bottom − Y_pdfexporter
''' </summary>
Public Module ExportFactures

    Private Const IMPRIMANTE_PDF As String = "Microsoft Print to PDF"

    Private Class LigneExport
        Public Produit As String, Quantite As Decimal, PrixUnitaire As Decimal
        Public MontantHT As Decimal, TauxTVA As Decimal, MontantTTC As Decimal
    End Class

    Private Class FactureExport
        Public IdFacture As Integer
        Public Numero As String, DateFacture As String, ModePaiement As String
        Public MontantHT As Decimal, MontantTVA As Decimal, MontantTTC As Decimal
        Public Remise As Decimal, EstCredit As Boolean, SoldeDu As Decimal
        Public MontantPercu As Decimal, MontantRendu As Decimal, Reference As String
        Public ClientNom As String, ClientAdresse As String, ClientVillePays As String
        Public ClientTel As String, ClientRccm As String, ClientIfu As String
        Public ReadOnly Lignes As New List(Of LigneExport)
    End Class

    Private _factures As List(Of FactureExport)
    Private _idxFacture, _idxLigne As Integer

    Private ReadOnly culture As Globalization.CultureInfo =
        Globalization.CultureInfo.CreateSpecificCulture("fr-FR")
    Private ReadOnly Marine As Color = Color.FromArgb(30, 30, 80)
    Private ReadOnly FondPale As Color = Color.FromArgb(240, 242, 250)

    ' ─────────────────────────────────────────────────────────────────────────
    Private Function ChargerFactures(numeros As List(Of String)) As List(Of FactureExport)
        ' Loads every requested invoice with its client, latest payment and item lines, and
        ' returns them in a flat list. Numbers with no matching non-deleted invoice are simply
        ' absent, so the list can be shorter than the input. Each batch of numbers yields its own
        ' rows sorted by date, newest first, and batches are appended one after another.
        Dim resultat As New List(Of FactureExport)
        ' Empty or Nothing input returns an empty list without touching the database; both
        ' exporters then report zero invoices.
        If numeros Is Nothing OrElse numeros.Count = 0 Then Return resultat
        ' Numbers are processed in batches of 400 so each statement carries at most 400
        ' parameters. With 950 numbers the batches start at offsets 0, 400 and 800, holding 400,
        ' 400 and 150 numbers.
        For offset As Integer = 0 To numeros.Count - 1 Step 400
            Dim lot   = numeros.Skip(offset).Take(400).ToList()
            Dim phNum As New List(Of String)
            Dim pNum  As New List(Of SqliteParameter)
            For i As Integer = 0 To lot.Count - 1
                ' Placeholders are numbered from zero again in each batch (@n0, @n1, …), so they
                ' only need to be unique within one statement.
                phNum.Add("@n" & i) : pNum.Add(DBConfig.P("@n" & i, lot(i)))
            Next

            ' The three correlated subqueries each pick the non-deleted payment with the highest
            ' id_paiement, so received amount, change and reference all come from the same latest
            ' payment. When no payment exists, the COALESCE defaults give 0, 0 and an empty
            ' string. The LEFT JOIN keeps invoices whose client row is missing, and their client
            ' columns become empty strings.
            Dim tbl = DBConfig.ExecDataTable(
                "SELECT f.id_facture, f.numero_facture, f.date_facture, f.mode_paiement,
                        f.montant_ht, f.montant_tva, f.montant_ttc, COALESCE(f.remise,0) AS remise,
                        COALESCE(f.est_credit,0) AS est_credit, COALESCE(f.solde_du,0) AS solde_du,
                        COALESCE(c.nom,'') AS c_nom, COALESCE(c.prenom,'') AS c_prenom,
                        COALESCE(c.societe,'') AS c_societe, COALESCE(c.adresse,'') AS c_adresse,
                        COALESCE(c.ville,'') AS c_ville, COALESCE(c.pays,'') AS c_pays,
                        COALESCE(c.telephone,'') AS c_tel, COALESCE(c.rccm,'') AS c_rccm,
                        COALESCE(c.ifu,'') AS c_ifu,
                        COALESCE((SELECT p.montant_percu FROM paiements p
                                  WHERE p.id_facture = f.id_facture AND p.is_deleted = 0
                                  ORDER BY p.id_paiement DESC LIMIT 1), 0) AS montant_percu,
                        COALESCE((SELECT p.montant_rendu FROM paiements p
                                  WHERE p.id_facture = f.id_facture AND p.is_deleted = 0
                                  ORDER BY p.id_paiement DESC LIMIT 1), 0) AS montant_rendu,
                        COALESCE((SELECT p.reference FROM paiements p
                                  WHERE p.id_facture = f.id_facture AND p.is_deleted = 0
                                  ORDER BY p.id_paiement DESC LIMIT 1), '') AS reference
                 FROM factures f
                 LEFT JOIN clients c ON c.id_client = f.id_client
                 WHERE f.numero_facture IN (" & String.Join(",", phNum) & ")
                   AND f.is_deleted = 0
                 ORDER BY f.date_facture DESC", pNum)

            ' A batch matching no invoice is skipped before the line query, which would otherwise
            ' be built with an empty IN list.
            If tbl Is Nothing OrElse tbl.Rows.Count = 0 Then Continue For

            ' Maps id_facture to the object just added to the result, so the line query below can
            ' attach each line to its invoice. It covers the current batch only.
            Dim dictF As New Dictionary(Of Integer, FactureExport)
            For Each row As DataRow In tbl.Rows
                ' The company name takes priority over the person's name. For example, an empty
                ' company with nom "Diallo" and an empty prenom gives "Diallo " trimmed to
                ' "Diallo", later uppercased to "DIALLO". If all three are blank, the fixed
                ' "CLIENT DE PASSAGE" label is used.
                Dim societe = row("c_societe").ToString().Trim()
                Dim nomPre  = (row("c_nom").ToString() & " " & row("c_prenom").ToString()).Trim()
                Dim cNom    = If(societe <> "", societe, nomPre)
                If String.IsNullOrWhiteSpace(cNom) Then cNom = "CLIENT DE PASSAGE"
                ' Trimming commas and spaces at both ends removes the separator when one part is
                ' missing. "Paris" with an empty country gives "Paris, " and then "Paris". Two
                ' empty parts give ", " and then "", which hides the line in both exports.
                Dim villePays = (row("c_ville").ToString().Trim() & ", " &
                                 row("c_pays").ToString().Trim()).Trim(","c, " "c)
                Dim f As New FactureExport With {
                    .IdFacture    = Convert.ToInt32(row("id_facture")),
                    .Numero       = row("numero_facture").ToString(),
                    .DateFacture  = row("date_facture").ToString(),
                    .ModePaiement = row("mode_paiement").ToString(),
                    .MontantHT    = Convert.ToDecimal(row("montant_ht")),
                    .MontantTVA   = Convert.ToDecimal(row("montant_tva")),
                    .MontantTTC   = Convert.ToDecimal(row("montant_ttc")),
                    .Remise       = Convert.ToDecimal(row("remise")),
                    .EstCredit    = Convert.ToInt32(row("est_credit")) = 1,
                    .SoldeDu      = Convert.ToDecimal(row("solde_du")),
                    .MontantPercu = Convert.ToDecimal(row("montant_percu")),
                    .MontantRendu = Convert.ToDecimal(row("montant_rendu")),
                    .Reference    = row("reference").ToString().Trim(),
                    .ClientNom    = cNom.ToUpper(culture),
                    .ClientAdresse    = row("c_adresse").ToString().Trim(),
                    .ClientVillePays  = villePays,
                    .ClientTel        = row("c_tel").ToString().Trim(),
                    .ClientRccm       = row("c_rccm").ToString().Trim(),
                    .ClientIfu        = row("c_ifu").ToString().Trim()
                }
                ' The same object goes both into the returned list and into the lookup, so lines
                ' added through dictF show up in the result.
                resultat.Add(f) : dictF(f.IdFacture) = f
            Next

            ' Placeholders for the line query are built from the ids actually found, not from the
            ' requested numbers. There is always at least one, since empty batches were skipped
            ' above.
            Dim phF As New List(Of String), pF As New List(Of SqliteParameter)
            Dim idx As Integer = 0
            For Each fid As Integer In dictF.Keys
                phF.Add("@f" & idx) : pF.Add(DBConfig.P("@f" & idx, fid)) : idx += 1
            Next

            ' The inner join with produits drops any line whose product row is absent. Ordering by
            ' invoice and then id_ligne makes each Lignes list keep entry order, which both
            ' exports print as is.
            Dim tLigs = DBConfig.ExecDataTable(
                "SELECT lf.id_facture, p.nom_produit, lf.quantite, lf.prix_unitaire,
                        lf.montant_ht, lf.taux_tva, lf.montant_ttc
                 FROM lignes_facture lf
                 JOIN produits p ON p.id_produit = lf.id_produit
                 WHERE lf.id_facture IN (" & String.Join(",", phF) & ")
                   AND lf.is_deleted = 0
                 ORDER BY lf.id_facture, lf.id_ligne", pF)

            ' When the line query returns Nothing, the invoices are kept with an empty Lignes list
            ' and print a table header with no rows.
            If tLigs IsNot Nothing Then
                For Each lr As DataRow In tLigs.Rows
                    Dim fid  As Integer      = Convert.ToInt32(lr("id_facture"))
                    Dim fObj As FactureExport = Nothing
                    ' TryGetValue guards against a returned id that is not in this batch's lookup;
                    ' such a row is ignored.
                    If dictF.TryGetValue(fid, fObj) Then
                        fObj.Lignes.Add(New LigneExport With {
                            .Produit      = lr("nom_produit").ToString(),
                            .Quantite     = Convert.ToDecimal(lr("quantite")),
                            .PrixUnitaire = Convert.ToDecimal(lr("prix_unitaire")),
                            .MontantHT    = Convert.ToDecimal(lr("montant_ht")),
                            .TauxTVA      = Convert.ToDecimal(lr("taux_tva")),
                            .MontantTTC   = Convert.ToDecimal(lr("montant_ttc"))
                        })
                    End If
                Next
            End If
        Next
        Return resultat
    End Function

    Private Function Fmt(montant As Decimal) As String
        ' Amounts are rounded to whole units and grouped the French way. For example, 12500.6
        ' becomes "12 501 F", with a space-like group separator.
        Return montant.ToString("N0", culture) & " F"
    End Function

    Private Function Esc(s As String) As String
        ' The ampersand must be replaced first; otherwise the "&" inside the later "&lt;" and
        ' "&gt;" would be escaped again into "&amp;lt;".
        Return s.Replace("&","&amp;").Replace("<","&lt;").Replace(">","&gt;")
    End Function

    Private Function ModeLisible(mode As String) As String
        ' Matching is exact and case-sensitive on the stored values. Any other value, including an
        ' unknown mode, is shown unchanged.
        Select Case mode
            Case "espèces"     : Return "Espèces"
            Case "carte"       : Return "Carte bancaire"
            Case "chèque"      : Return "Chèque"
            Case "virement"    : Return "Virement"
            Case "mobile_money": Return "Mobile Money"
            Case Else          : Return mode
        End Select
    End Function

    ' Retourne date "dd/MM/yyyy" et heure "HH:mm" séparément
    Private Sub DateEtHeure(brute As String, ByRef datePart As String, ByRef heurePart As String)
        ' Accepts both a space and the ISO "T" between date and time. Cutting to 16 characters
        ' keeps "yyyy-MM-dd HH:mm" and drops seconds, fractions and offsets before parsing.
        Dim clean = brute.Replace("T"c, " "c)
        If clean.Length > 16 Then clean = clean.Substring(0, 16)
        Dim dt As Date
        ' Date.TryParse uses the current culture. A date-only value parses as midnight, so the
        ' time returned is "00:00" rather than empty. In the format strings, "/" is replaced by
        ' the current culture's date separator.
        If Date.TryParse(clean, dt) Then
            datePart  = dt.ToString("dd/MM/yyyy")
            heurePart = dt.ToString("HH:mm")
        Else
            ' An unparsable value is shown raw as the date. The empty time makes both exports
            ' leave out the "Heure" row.
            datePart  = brute : heurePart = ""
        End If
    End Sub

    ' ══ EXPORT HTML ═════════════════════════════════════════════════════════
    Public Function ExporterHtml(numeros As List(Of String), chemin As String) As Integer
        ' Returns the number of invoices written. When none are found, the function returns 0 and
        ' no file is created or overwritten.
        Dim factures = ChargerFactures(numeros)
        If factures.Count = 0 Then Return 0
        ' Shop details are read once and shared by every page of the document.
        Dim inf = BoutiqueInfoModule.Charger()
        Dim h As New StringBuilder()

        h.AppendLine("<!DOCTYPE html>")
        h.AppendLine("<html lang=""fr"">")
        h.AppendLine("<head><meta charset=""UTF-8"">")
        h.AppendLine("<title>Factures — " & Esc(inf.NomBoutique) & "</title>")
        h.AppendLine("<style>")
        h.AppendLine("*{box-sizing:border-box;margin:0;padding:0;}")
        h.AppendLine("body{font-family:'Segoe UI',Arial,sans-serif;font-size:12px;background:#dde0ea;padding:24px;}")
        h.AppendLine(".page{background:#fff;max-width:794px;margin:0 auto 24px auto;padding:40px;box-shadow:0 3px 14px rgba(0,0,0,.22);page-break-after:always;}")
        h.AppendLine(".header{background:#1e1e50;color:#fff;padding:18px 20px;display:flex;justify-content:space-between;align-items:center;margin-bottom:20px;}")
        h.AppendLine(".header h1,.header .motfacture{margin:0;font-size:22px;font-weight:700;}")
        h.AppendLine(".two-col{display:flex;justify-content:space-between;gap:20px;margin-bottom:16px;}")
        h.AppendLine(".boutique-info{font-size:11px;color:#555;line-height:1.8;}")
        h.AppendLine(".facture-info{background:#f0f2fa;border:1px solid #1e1e50;padding:10px 14px;font-size:12px;min-width:220px;}")
        h.AppendLine(".facture-info .row{display:flex;justify-content:space-between;padding:3px 0;gap:14px;}")
        h.AppendLine(".facture-info .lbl{font-weight:700;color:#1e1e50;}")
        h.AppendLine(".client-section{margin-bottom:18px;}")
        h.AppendLine(".section-title{background:#f0f2fa;font-weight:700;color:#1e1e50;padding:3px 8px;font-size:11px;display:inline-block;margin-bottom:6px;}")
        h.AppendLine(".client-nom{font-size:14px;font-weight:700;color:#1e1e50;margin-bottom:4px;}")
        h.AppendLine(".client-section p{color:#333;line-height:1.7;}")
        h.AppendLine("table{width:100%;border-collapse:collapse;margin-bottom:18px;font-size:12px;}")
        h.AppendLine("thead tr{background:#1e1e50;color:#fff;}")
        h.AppendLine("thead th{padding:9px 8px;font-size:11px;text-align:right;white-space:nowrap;}")
        h.AppendLine("thead th:first-child{text-align:left;}")
        h.AppendLine("tbody tr:nth-child(even){background:#f8f8fc;}")
        h.AppendLine("tbody td{padding:9px 8px;line-height:1.5;border-bottom:1px solid #e0e0ec;text-align:right;}")
        h.AppendLine("tbody td:first-child{text-align:left;}")
        h.AppendLine(".totaux{display:flex;justify-content:flex-end;margin-bottom:22px;}")
        h.AppendLine(".totaux-table{border-collapse:collapse;min-width:280px;border:1px solid #ccc;}")
        h.AppendLine(".totaux-table td{padding:5px 12px;}")
        h.AppendLine(".totaux-table .lbl{font-weight:700;color:#555;}")
        h.AppendLine(".totaux-table .val{text-align:right;font-variant-numeric:tabular-nums;}")
        h.AppendLine(".total-ttc{background:#f0f2fa;font-size:14px;font-weight:700;color:#1e1e50;border-top:2px solid #1e1e50;}")
        h.AppendLine(".solde-du{color:#b91c1c;font-weight:700;}")
        h.AppendLine(".footer{border-top:2px solid #1e1e50;padding-top:12px;text-align:center;color:#555;font-size:11px;line-height:1.8;}")
        h.AppendLine(".footer .merci{font-size:14px;font-weight:700;color:#1e1e50;margin-bottom:4px;}")
        h.AppendLine("@media print{body{background:none;padding:0;}.page{box-shadow:none;padding:20px;max-width:none;margin:0;}}")
        h.AppendLine("</style></head><body>")

        ' The shop's address block is escaped once here and reused verbatim for every invoice
        ' page. The "Ville — Pays" line is always present, even when both parts are empty.
        Dim entLines As New List(Of String)
        If Not String.IsNullOrEmpty(inf.Adresse) Then entLines.Add(Esc(inf.Adresse))
        entLines.Add(Esc(inf.Ville & " — " & inf.Pays))
        Dim telL = inf.Telephone
        ' The second phone is appended after a slash only when set, e.g. "70 00 00 00 / 60 00 00
        ' 00".
        If Not String.IsNullOrEmpty(inf.Telephone2) Then telL &= " / " & inf.Telephone2
        If Not String.IsNullOrEmpty(telL)   Then entLines.Add("Tél : " & Esc(telL))
        If Not String.IsNullOrEmpty(inf.Email)  Then entLines.Add("Email : " & Esc(inf.Email))
        If Not String.IsNullOrEmpty(inf.Rccm)   Then entLines.Add("RCCM : " & Esc(inf.Rccm))
        If Not String.IsNullOrEmpty(inf.Ifu)    Then entLines.Add("IFU : " & Esc(inf.Ifu))

        ' A blank or whitespace-only footer setting falls back to the built-in footer text; the
        ' PDF path applies the same rule.
        Dim pied As String = If(String.IsNullOrWhiteSpace(inf.PiedDePage),
                                 "Logiciel BrasavanPrint par PrideLix",
                                 inf.PiedDePage)

        ' Each invoice becomes one .page div. The CSS page-break-after on that class makes every
        ' invoice start on a new sheet when the browser prints.
        For Each f As FactureExport In factures
            Dim dPart As String = "", hPart As String = ""
            DateEtHeure(f.DateFacture, dPart, hPart)

            h.AppendLine("<div class=""page"">")

            ' ── En-tête ──────────────────────────────────────────────────
            h.AppendLine("<div class=""header""><h1>" & Esc(inf.NomBoutique) & "</h1><span class=""motfacture"">FACTURE</span></div>")

            ' ── Bloc 2 colonnes : boutique / facture ─────────────────────
            h.AppendLine("<div class=""two-col""><div class=""boutique-info"">")
            ' The entries were escaped when the list was built, so they are appended without
            ' calling Esc again.
            For Each ln In entLines : h.AppendLine("<div>" & ln & "</div>") : Next
            h.AppendLine("</div>")
            h.AppendLine("<div class=""facture-info"">")
            h.AppendLine("<div class=""row""><span class=""lbl"">N° Facture :</span><span>" & Esc(f.Numero) & "</span></div>")
            h.AppendLine("<div class=""row""><span class=""lbl"">Date :</span><span>" & dPart & "</span></div>")
            ' The time row appears only when DateEtHeure could parse the stored date.
            If hPart <> "" Then h.AppendLine("<div class=""row""><span class=""lbl"">Heure :</span><span>" & hPart & "</span></div>")
            h.AppendLine("<div class=""row""><span class=""lbl"">Mode paiement :</span><span>" & Esc(ModeLisible(f.ModePaiement)) & "</span></div>")
            If f.Reference <> "" Then h.AppendLine("<div class=""row""><span class=""lbl"">Référence :</span><span>" & Esc(f.Reference) & "</span></div>")
            h.AppendLine("</div></div>")

            ' ── Client ───────────────────────────────────────────────────
            h.AppendLine("<div class=""client-section"">")
            h.AppendLine("<span class=""section-title"">FACTURÉ À :</span>")
            h.AppendLine("<div class=""client-nom"">" & Esc(f.ClientNom) & "</div>")
            Dim cLines As New List(Of String)
            If f.ClientAdresse    <> "" Then cLines.Add(Esc(f.ClientAdresse))
            If f.ClientVillePays  <> "" Then cLines.Add(Esc(f.ClientVillePays))
            If f.ClientTel        <> "" Then cLines.Add("Tél : " & Esc(f.ClientTel))
            If f.ClientRccm       <> "" Then cLines.Add("RCCM : " & Esc(f.ClientRccm))
            If f.ClientIfu        <> "" Then cLines.Add("IFU : " & Esc(f.ClientIfu))
            If cLines.Count > 0 Then
                ' Client lines are joined with <br> inside a single paragraph; the paragraph is
                ' omitted entirely when every client field is empty.
                h.AppendLine("<p>" & String.Join("<br>" & Environment.NewLine, cLines) & "</p>")
            End If
            h.AppendLine("</div>")

            ' ── Table des lignes ─────────────────────────────────────────
            h.AppendLine("<table><thead><tr>")
            h.AppendLine("<th>DÉSIGNATION</th><th>QTÉ</th><th>P.U. HT</th><th>MONT. HT</th><th>TVA %</th><th>MONT. TTC</th>")
            h.AppendLine("</tr></thead><tbody>")
            For Each ln As LigneExport In f.Lignes
                ' The quantity keeps up to three decimals with the French comma (2.5 gives "2,5",
                ' 3 gives "3"). The VAT rate keeps up to two (18 gives "18 %").
                h.AppendLine("<tr><td>" & Esc(ln.Produit) & "</td>" &
                              "<td>" & ln.Quantite.ToString("0.###", culture) & "</td>" &
                              "<td>" & Fmt(ln.PrixUnitaire) & "</td>" &
                              "<td>" & Fmt(ln.MontantHT) & "</td>" &
                              "<td>" & ln.TauxTVA.ToString("0.##", culture) & " %</td>" &
                              "<td>" & Fmt(ln.MontantTTC) & "</td></tr>")
            Next
            h.AppendLine("</tbody></table>")

            ' ── Totaux ───────────────────────────────────────────────────
            h.AppendLine("<div class=""totaux"">")
            h.AppendLine("<table class=""totaux-table""><tbody>")
            h.AppendLine("<tr><td class=""lbl"">Total HT :</td><td class=""val"">" & Fmt(f.MontantHT) & "</td></tr>")
            h.AppendLine("<tr><td class=""lbl"">TVA :</td><td class=""val"">"      & Fmt(f.MontantTVA) & "</td></tr>")
            ' Totals come from the stored invoice amounts and are not recomputed from the lines.
            ' The discount shows only when positive, with a leading minus sign.
            If f.Remise > 0 Then
                h.AppendLine("<tr><td class=""lbl"">Remise :</td><td class=""val"">-" & Fmt(f.Remise) & "</td></tr>")
            End If
            h.AppendLine("<tr class=""total-ttc""><td class=""lbl"">TOTAL TTC :</td><td class=""val"">" & Fmt(f.MontantTTC) & "</td></tr>")
            If f.MontantPercu > 0 Then
                h.AppendLine("<tr><td class=""lbl"">Montant reçu :</td><td class=""val"">" & Fmt(f.MontantPercu) & "</td></tr>")
            End If
            If f.MontantRendu > 0 Then
                h.AppendLine("<tr><td class=""lbl"">Monnaie rendue :</td><td class=""val"">" & Fmt(f.MontantRendu) & "</td></tr>")
            End If
            ' The outstanding balance shows only for credit invoices with a positive balance; a
            ' credit invoice with zero balance prints no such row.
            If f.EstCredit AndAlso f.SoldeDu > 0 Then
                h.AppendLine("<tr class=""solde-du""><td class=""lbl"">Solde dû :</td><td class=""val"">" &
                              Fmt(f.SoldeDu) & "</td></tr>")
            End If
            h.AppendLine("</tbody></table></div>")

            ' ── Pied de page ─────────────────────────────────────────────
            h.AppendLine("<div class=""footer"">")
            h.AppendLine("<div class=""merci"">" & Esc(inf.MessageRemerciement) & "</div>")
            h.AppendLine("<div>" & Esc(pied) & "</div>")
            h.AppendLine("</div>")

            h.AppendLine("</div>")  ' /page
        Next

        h.AppendLine("</body></html>")
        ' Overwrites any existing file. UTF-8 matches the charset declared in the head, so
        ' accented labels such as "FACTURÉ" and "Référence" display correctly.
        System.IO.File.WriteAllText(chemin, h.ToString(), System.Text.Encoding.UTF8)
        ' The count is that of invoices found in the database, which may be lower than the number
        ' of invoice numbers requested.
        Return factures.Count
    End Function

    ' ══ PDF ══════════════════════════════════════════════════════════════════
    ' Imprimante Microsoft Print to PDF pré-configurée.
    '
    ' ImprimantePdfDisponible() :
    '   Retourne False si "Microsoft Print to PDF" n'est pas installée.
    '   À appeler AVANT ExporterPdf() pour informer l'utilisateur proprement.
    '
    ' Comportement selon le résultat de ImprimantePdfDisponible() :
    '   → True  : appeler directement ExporterPdf(), qui écrit le PDF
    '             sans dialogue dans le fichier indiqué.
    '
    '   → False : l'imprimante n'est pas installée. Options à présenter :
    '
    '     OPTION A (recommandée) — Activer via Windows Features :
    '       Panneau de configuration > Programmes > Activer ou désactiver
    '       des fonctionnalités Windows > cocher "Microsoft Print to PDF"
    '       > Redémarrer. Solution officielle.
    '
    '     OPTION B — Pas d'imprimante disponible : alterner vers l'export HTML
    '       qui fonctionne partout sans imprimante spéciale.
    '       Double-clic ouvre dans le navigateur → Ctrl+P → "Enregistrer en PDF".
    ' ═══════════════════════════════════════════════════════════════════════════

    ' Retourne True si "Microsoft Print to PDF" est installée et accessible
    Public Function ImprimantePdfDisponible() As Boolean
        ' Printer names are compared case-insensitively with the exact name used by ExporterPdf.
        For Each nom As String In PrinterSettings.InstalledPrinters
            If String.Equals(nom, IMPRIMANTE_PDF, StringComparison.OrdinalIgnoreCase) Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Function ExporterPdf(numeros As List(Of String), chemin As String) As Integer
        ' The invoice list and the two cursors are module fields because DessinerPage, called once
        ' per page by PrintDocument, reads and advances them. Only one PDF export can run at a
        ' time.
        _factures = ChargerFactures(numeros)
        If _factures.Count = 0 Then Return 0
        ' Both cursors must start at zero before Print, so the first page draws the first line of
        ' the first invoice.
        _idxFacture = 0 : _idxLigne = 0

        ' ── Imprimante pré-configurée "Microsoft Print to PDF" ────────────
        ' PrinterSettings.PrintToFile = True : la fenêtre Windows est contournée,
        ' l'impression se fait silencieusement dans le fichier indiqué.
        Using pd As New PrintDocument()
            ' Output goes to the named printer with PrintToFile set, so the PDF is written to
            ' chemin instead of asking for a file name.
            pd.PrinterSettings.PrinterName    = IMPRIMANTE_PDF
            pd.PrinterSettings.PrintToFile    = True
            pd.PrinterSettings.PrintFileName  = chemin
            ' Margins are in hundredths of an inch, so 45 is 0.45 inch on each side. All drawing
            ' in DessinerPage stays within the resulting MarginBounds.
            pd.DefaultPageSettings.Margins    = New Margins(45, 45, 45, 45)
            pd.PrintController                = New StandardPrintController()  ' pas de popup
            ' Print runs synchronously and raises PrintPage again for as long as DessinerPage sets
            ' HasMorePages to True. When Print returns, every page has been drawn.
            AddHandler pd.PrintPage, AddressOf DessinerPage
            pd.Print()
        End Using

        ' The count is read before the list is released, since the field is cleared right after.
        Dim n As Integer = _factures.Count
        _factures = Nothing
        Return n
    End Function

    Private Sub DessinerPage(sender As Object, e As PrintPageEventArgs)
        ' Page coordinates use the printer's default unit, hundredths of an inch. All the fixed
        ' heights and offsets below are in that unit.
        Dim g  As Graphics  = e.Graphics
        Dim lb As Rectangle = e.MarginBounds
        g.TextRenderingHint = TextRenderingHint.AntiAlias

        ' Shop details are reloaded on every page, including continuation pages of the same
        ' invoice.
        Dim inf As BoutiqueInfo   = BoutiqueInfoModule.Charger()
        ' _idxFacture selects the invoice for this page. It only advances at the very end of this
        ' method, so continuation pages of a long invoice redraw the header, info block and client
        ' section before resuming the lines.
        Dim f   As FactureExport = _factures(_idxFacture)

        Dim datePart As String = "", heurePart As String = ""
        DateEtHeure(f.DateFacture, datePart, heurePart)

        Using fTitre  As New Font("Segoe UI", 15,  FontStyle.Bold),
              fLabel  As New Font("Segoe UI",  8,  FontStyle.Bold),
              fSection As New Font("Segoe UI",10.5,FontStyle.Bold),
              fNormal  As New Font("Segoe UI", 8.5),
              fHeader As New Font("Segoe UI", 8.5, FontStyle.Bold),
              fPetit  As New Font("Segoe UI",  8),
              fTotal  As New Font("Segoe UI",10.5, FontStyle.Bold)

            Using bH As New SolidBrush(Marine)

              Using bFond As New SolidBrush(FondPale),
                    bGris As New SolidBrush(Color.FromArgb(85,85,85)),
                    pNoir As New Pen(Marine, 1),
                    pMarine2 As New Pen(Marine, 2),
                    pLigne As New Pen(Color.FromArgb(224, 224, 236)),
                    pGrisClair As New Pen(Color.FromArgb(204, 204, 204))

                Using sfD As New StringFormat() With {.Alignment = StringAlignment.Far},
                      sfC As New StringFormat() With {.Alignment = StringAlignment.Center},
                      sfL As New StringFormat() With {.Trimming  = StringTrimming.EllipsisCharacter,
                                                       .FormatFlags = StringFormatFlags.NoWrap}

                    ' ── Utilitaires locaux ──────────────────────────────
                    Dim y As Integer  ' position Y courante (haut de la prochaine zone)

                    ' ─────────────────────────────────────────────────────
                    ' 1. EN-TÊTE (bandeau marine)
                    '    PdfExporter bandeau y_pdf: [loose.Bottom-44, loose.Bottom]
                    '    → en coords système [loose.Top, loose.Top+44]
                    ' ─────────────────────────────────────────────────────
                    y = lb.Top
                    ' Bandeau navy 44 px
                    g.FillRectangle(bH, lb.Left, y, lb.Width, 44)
                    ' Nom boutique (blanc)
                    g.DrawString(inf.NomBoutique, fTitre, Brushes.White,
                                 lb.Left + 12, y + 9)
                    ' "FACTURE" (blanc) aligné à droite
                    g.DrawString("FACTURE", fTitre, Brushes.White,
                                 New RectangleF(lb.Left, y + 9, lb.Width - 12, 30), sfD)
                    ' y now points 12 units below the 44-unit banner, where both info columns
                    ' start.
                    y += 44 + 12   ' 44px bandeau + 12px espace

                    ' ─────────────────────────────────────────────────────
                    ' 2. BLOC INFO : 2 COLONNES (boutique | facture)
                    '    La colonne droite est encadrée (bordure marine + fond pâle)
                    '    PdfExporter facture-info : rect [loose.Right-230, y_pdf-7]
                    ' ─────────────────────────────────────────────────────
                    Dim boutiqueLines As New List(Of String)
                    ' The same shop lines as the HTML export, but without HTML escaping, since
                    ' DrawString renders text literally.
                    If Not String.IsNullOrEmpty(inf.Adresse) Then boutiqueLines.Add(inf.Adresse)
                    boutiqueLines.Add(inf.Ville & " — " & inf.Pays)
                    Dim telLine = inf.Telephone
                    If Not String.IsNullOrEmpty(inf.Telephone2) Then telLine &= " / " & inf.Telephone2
                    If Not String.IsNullOrEmpty(telLine)    Then boutiqueLines.Add("Tél : " & telLine)
                    If Not String.IsNullOrEmpty(inf.Email)  Then boutiqueLines.Add("Email : " & inf.Email)
                    If Not String.IsNullOrEmpty(inf.Rccm)   Then boutiqueLines.Add("RCCM : " & inf.Rccm)
                    If Not String.IsNullOrEmpty(inf.Ifu)    Then boutiqueLines.Add("IFU : " & inf.Ifu)

                    ' Colonne gauche : coordonnées de la boutique
                    Dim yBoutique As Integer = y
                    ' The left column advances its own cursor by 14 per line, so its height can be
                    ' compared with the right box afterwards.
                    For Each ln In boutiqueLines
                        g.DrawString(ln, fPetit, bGris, lb.Left, yBoutique)
                        yBoutique += 14
                    Next

                    Dim factLines As New List(Of Tuple(Of String, String))
                    factLines.Add(Tuple.Create("N° Facture :", f.Numero))
                    factLines.Add(Tuple.Create("Date :", datePart))
                    If heurePart <> "" Then factLines.Add(Tuple.Create("Heure :", heurePart))
                    factLines.Add(Tuple.Create("Mode paiement :", ModeLisible(f.ModePaiement)))
                    If f.Reference <> "" Then factLines.Add(Tuple.Create("Référence :", f.Reference))

                    ' Largeurs colonnes
                    Dim infoW = 230   ' largeur boîte facture-info
                    ' The box is 230 wide, right-aligned to the margin. Each label is drawn at the
                    ' left inside the box, and its value is right-aligned 10 units from the box's
                    ' right edge.
                    Dim hLigne = 18   ' hauteur d'une ligne de la boîte

                    ' Étiquette à gauche, valeur alignée à droite dans la boîte

                    Dim boiteH = factLines.Count * hLigne + 14  ' hauteur estimée boîte droite
                    ' The box height follows the row count. With number, date, time and payment
                    ' mode (4 rows), boiteH = 4 × 18 + 14 = 86.
                    Dim boiteX = lb.Right - infoW
                    g.FillRectangle(bFond, boiteX, y, infoW, boiteH)
                    g.DrawRectangle(pNoir, boiteX, y, infoW, boiteH)
                    Dim fy As Integer = y + 7
                    For Each kv In factLines
                        g.DrawString(kv.Item1, fHeader, bH, boiteX + 10, fy)
                        g.DrawString(kv.Item2, fNormal, Brushes.Black,
                                     New RectangleF(boiteX, fy, infoW - 10, 14), sfD)
                        fy += hLigne
                    Next

                    ' The next section starts below whichever column is taller, plus 14. Six shop
                    ' lines reach y + 84, the 4-row box reaches y + 86, so y becomes y + 100.
                    y = Math.Max(yBoutique, y + boiteH) + 14

                    ' ─────────────────────────────────────────────────────
                    ' 3. SECTION CLIENT
                    '    Fond pâle + "FACTURÉ À :" puis nom gras, adresse...
                    ' ─────────────────────────────────────────────────────
                    Dim secTitre = " FACTURÉ À : "
                    ' The tinted background is sized from the measured title width, so it fits the
                    ' label in this font.
                    Dim szS = g.MeasureString(secTitre, fLabel)
                    g.FillRectangle(bFond, lb.Left, y, szS.Width + 4, 15)
                    g.DrawString(secTitre, fLabel, bH, lb.Left + 2, y + 2)
                    y += 20

                    g.DrawString(f.ClientNom, fSection, bH, lb.Left, y)
                    y += 18

                    Dim cLines As New List(Of String)
                    If f.ClientAdresse   <> "" Then cLines.Add(f.ClientAdresse)
                    If f.ClientVillePays <> "" Then cLines.Add(f.ClientVillePays)
                    If f.ClientTel       <> "" Then cLines.Add("Tél : " & f.ClientTel)
                    If f.ClientRccm      <> "" Then cLines.Add("RCCM : " & f.ClientRccm)
                    If f.ClientIfu       <> "" Then cLines.Add("IFU : " & f.ClientIfu)
                    For Each ln In cLines
                        g.DrawString(ln, fNormal, Brushes.Black, lb.Left, y)
                        y += 14
                    Next
                    y += 8

                    ' ─────────────────────────────────────────────────────
                    ' 4. TABLE DES LIGNES
                    '    En-tête navy, zébrage fond pâle, lignes horizontales
                    '    Largeurs colonnes proportionnelles à PdfExporter :
                    '      ~180/504 pour DÉSIGNATION ; reste réparti
                    ' ─────────────────────────────────────────────────────
                    ' Colonnes fixes (alignées à droite, sauf DÉSIGNATION)
                    Dim wProd = CInt(lb.Width * 0.36)
                    ' Column positions are fractions of the margin width, and every numeric column
                    ' is right-aligned on these x values. For a width of 700, the product column
                    ' is 252 wide, with quantity at Left + 308, unit price at +406, HT amount at
                    ' +504, VAT at +574, and TTC at Right − 8.
                    Dim xQte  = lb.Left + CInt(lb.Width * 0.44)
                    Dim xPU   = lb.Left + CInt(lb.Width * 0.58)
                    Dim xHT   = lb.Left + CInt(lb.Width * 0.72)
                    Dim xTVA  = lb.Left + CInt(lb.Width * 0.82)
                    Dim xTTC  = lb.Right - 8

                    ' Draws text right-aligned in a 200-wide, 15-high box whose right edge is
                    ' bordDroit, so every value in a column ends at the same x.
                    Dim dR As Action(Of String, Integer, Integer, Font, Brush) =
                        Sub(texte As String, bordDroit As Integer,
                            ligneY As Integer, police As Font, brosse As Brush)
                            g.DrawString(texte, police, brosse,
                                         New RectangleF(bordDroit - 200, ligneY, 200, 15), sfD)
                        End Sub

                    ' The header band is 26 high with text offset by 7; data rows are 24 high.
                    Dim hdrH As Integer = 26   ' plus haute comme PdfExporter (36px loose→26px sys)
                    Dim rH   As Integer = 24

                    ' The header is drawn through a lambda that advances the captured y by hdrH,
                    ' so the rows below start directly under it.
                    Dim dHdr As Action =
                        Sub()
                            g.FillRectangle(bH, lb.Left, y, lb.Width, hdrH)
                            g.DrawString("DÉSIGNATION", fHeader, Brushes.White,
                                         lb.Left + 8, y + 7)
                            dR("QTÉ",       xQte,  y + 7, fHeader, Brushes.White)
                            dR("P.U. HT",   xPU,   y + 7, fHeader, Brushes.White)
                            dR("MONT. HT",  xHT,   y + 7, fHeader, Brushes.White)
                            dR("TVA %",     xTVA,  y + 7, fHeader, Brushes.White)
                            dR("MONT. TTC", xTTC,  y + 7, fHeader, Brushes.White)
                            y += hdrH
                        End Sub
                    ' The header is drawn on every page of an invoice, including continuation
                    ' pages.
                    dHdr()

                    ' The lowest 200 units are kept free for the totals box and the footer. A row
                    ' is only drawn if it ends at or above yLim.
                    Dim yLim As Integer = lb.Bottom - 200
                    Dim lCnt As Integer = 0
                    ' The loop resumes at _idxLigne, which keeps its value between pages of the
                    ' same invoice and is reset only when the invoice changes.
                    While _idxLigne < f.Lignes.Count
                        ' When the next row would cross yLim, the page ends here with a
                        ' continuation note. The early Return skips the totals and the footer and
                        ' leaves _idxFacture unchanged, so those two sections appear only on the
                        ' invoice's last page.
                        If y + rH > yLim Then
                            g.DrawString("(suite page suivante…)", fPetit, bGris, lb.Left, y + 4)
                            e.HasMorePages = True : Return
                        End If
                        Dim ln As LigneExport = f.Lignes(_idxLigne)
                        ' Odd rows counted on this page get the pale fill. lCnt restarts at zero
                        ' on each page, so every page's first row is unshaded.
                        If lCnt Mod 2 = 1 Then g.FillRectangle(bFond, lb.Left, y, lb.Width, rH)
                        ' Centres the 15-high text box in the 24-high row: (24 − 15) \ 2 = 4 with
                        ' integer division.
                        Dim yTexte = y + (rH - 15) \ 2
                        ' NoWrap with ellipsis trimming cuts a long product name to the product
                        ' column width instead of letting it spill into the quantity column.
                        g.DrawString(ln.Produit, fNormal, Brushes.Black,
                                     New RectangleF(lb.Left + 8, yTexte, wProd, 15), sfL)
                        dR(ln.Quantite.ToString("0.###", culture), xQte, yTexte, fNormal, Brushes.Black)
                        dR(Fmt(ln.PrixUnitaire),                   xPU,  yTexte, fNormal, Brushes.Black)
                        dR(Fmt(ln.MontantHT),                      xHT,  yTexte, fNormal, Brushes.Black)
                        dR(ln.TauxTVA.ToString("0.##", culture) & " %", xTVA, yTexte, fNormal, Brushes.Black)
                        dR(Fmt(ln.MontantTTC),                     xTTC, yTexte, fNormal, Brushes.Black)
                        y += rH
                        g.DrawLine(pLigne, lb.Left, y, lb.Right, y)
                        ' The line cursor advances only after a row is fully drawn, so a page
                        ' break never skips or repeats a line.
                        _idxLigne += 1 : lCnt += 1
                    End While
                    y += 8

                    ' ─────────────────────────────────────────────────────
                    ' 5. TOTAUX
                    '    PdfExporter : rect x=loose.Right-250, w=250
                    '    Ligne TOTAL TTC : fond pâle, border-top navy 2px, texte navy
                    '    Lignes : 19px sauf TOTAL TTC 24px
                    ' ─────────────────────────────────────────────────────
                    Dim totLines As New List(Of Tuple(Of String, String, Boolean))
                    ' Each entry holds a label, a formatted value and a flag. The flag marks the
                    ' TTC row, which is taller and styled differently; the inclusion rules match
                    ' the HTML export.
                    totLines.Add(Tuple.Create("Total HT :",  Fmt(f.MontantHT),  False))
                    totLines.Add(Tuple.Create("TVA :",       Fmt(f.MontantTVA), False))
                    If f.Remise > 0 Then totLines.Add(Tuple.Create("Remise :", "-" & Fmt(f.Remise), False))
                    totLines.Add(Tuple.Create("TOTAL TTC :", Fmt(f.MontantTTC), True))   ' spécial
                    If f.MontantPercu > 0 Then totLines.Add(Tuple.Create("Montant reçu :",  Fmt(f.MontantPercu), False))
                    If f.MontantRendu > 0 Then totLines.Add(Tuple.Create("Monnaie rendue :",Fmt(f.MontantRendu), False))
                    ' The balance row is kept apart from the list because it is drawn in red and
                    ' is not part of the loop below.
                    Dim hasCred = f.EstCredit AndAlso f.SoldeDu > 0

                    Dim tW = 250
                    Dim tX = lb.Right - tW
                    Dim tRH = 19, tRHTot = 24
                    Dim totH As Integer = 0
                    ' The box height is the sum of the rows plus 8 of padding. HT, TVA, TTC and
                    ' received amount give 19 + 19 + 24 + 19 + 8 = 89, and a credit balance adds
                    ' 19 more.
                    For Each tl In totLines
                        totH += If(tl.Item3, tRHTot, tRH)
                    Next
                    If hasCred Then totH += tRH
                    totH += 8

                    ' The outline is drawn at the total height first and the rows are drawn inside
                    ' it, starting 4 units below its top.
                    g.DrawRectangle(pGrisClair, tX, y, tW, totH)

                    Dim ty As Integer = y + 4
                    For Each tl In totLines
                        ' The TTC row's fill starts one unit inside the border and one unit above
                        ' ty, so the 2-unit rule drawn over it sits on the row's top edge.
                        If tl.Item3 Then
                            ' TOTAL TTC : fond pâle + border top navy 2px + texte navy
                            g.FillRectangle(bFond, tX + 1, ty - 1, tW - 2, tRHTot)
                            g.DrawLine(pMarine2, tX, ty - 1, tX + tW, ty - 1)
                            g.DrawString(tl.Item1, fTotal, bH, tX + 10, ty + 2)
                            g.DrawString(tl.Item2, fTotal, bH,
                                         New RectangleF(tX, ty + 2, tW - 10, 18), sfD)
                            ty += tRHTot
                        Else
                            g.DrawString(tl.Item1, fHeader, bGris, tX + 10, ty)
                            g.DrawString(tl.Item2, fNormal, Brushes.Black,
                                         New RectangleF(tX, ty, tW - 10, 15), sfD)
                            ty += tRH
                        End If
                    Next
                    ' The balance row takes the slot after the last listed row, inside the height
                    ' already reserved for it.
                    If hasCred Then
                        g.DrawString("Solde dû :", fHeader, Brushes.Firebrick, tX + 10, ty)
                        g.DrawString(Fmt(f.SoldeDu), fHeader, Brushes.Firebrick,
                                     New RectangleF(tX, ty, tW - 10, 15), sfD)
                    End If

                    ' ─────────────────────────────────────────────────────
                    ' 6. PIED DE PAGE
                    '    Filet marine puis message + texte centrés
                    ' ─────────────────────────────────────────────────────
                    Dim pied As String = If(String.IsNullOrWhiteSpace(inf.PiedDePage),
                                             "Logiciel BrasavanPrint par PrideLix",
                                             inf.PiedDePage)
                    ' The footer sits at a fixed 44 units above the bottom margin, inside the
                    ' 200-unit reserve kept below yLim, whatever the height of the content above.
                    Dim footTop As Integer = lb.Bottom - 44

                    g.DrawLine(pMarine2, lb.Left, footTop, lb.Right, footTop)
                    g.DrawString(inf.MessageRemerciement, fSection, bH,
                                 New RectangleF(lb.Left, footTop + 8, lb.Width, 18), sfC)
                    g.DrawString(pied, fPetit, bGris,
                                 New RectangleF(lb.Left, footTop + 27, lb.Width, 14), sfC)

                End Using
              End Using
            End Using
        End Using

        ' Reached only once all of an invoice's lines have fit on a page. The next invoice
        ' therefore always starts on a fresh page, beginning at its first line.
        _idxFacture += 1 : _idxLigne = 0
        ' Printing stops after the last invoice has been drawn.
        e.HasMorePages = _idxFacture < _factures.Count
    End Sub

End Module
