Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Drawing.Text
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports QRCoder

''' <summary>
''' Dialog that renders one sale as an A4 invoice, quote or delivery note. The caller fills the
''' public properties before showing the form or calling ImprimerDirect, and every render reads them
''' afresh. Preview and print both go through pdFacture: its PrintPage handler draws the
''' invoice/quote layout itself or hands off to DessinerBordereau. The two HTML exports rebuild the
''' same layouts as standalone pages. Wherever both flags are tested, the delivery-note flag takes
''' priority over the quote flag.
''' </summary>
Public Class FrmFactureA4
    Inherits Form

    ' ── Champs REQUIS ────────────────────────────────────────────────────────

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property InfosBoutique As New BoutiqueInfo()

    ''' <summary>
    ''' Source of the client block. A null value or an Id of 0 or less makes every layout print
    ''' "CLIENT DE PASSAGE", and the client IFU is then left out of the QR payload.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property InfosClient As New ClientInfo()

    ''' <summary>
    ''' Item lines, drawn in list order. Each line's HT, TVA and TTC amounts are printed as stored,
    ''' since nothing here recalculates them.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property LignesPanier As New List(Of LignePanier)()

    ''' <summary>
    ''' Totals are printed exactly as given and are never derived from LignesPanier, so the caller
    ''' must keep them consistent with the lines.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property TotalHT As Decimal = 0D

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property TotalTVA As Decimal = 0D

    ''' <summary>
    ''' TotalTTC also feeds the credit deposit row (TotalTTC − SoldeDu) and the TTC field of the QR
    ''' payload.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property TotalTTC As Decimal = 0D

    ''' <summary>
    ''' Printed as its own totals row only when strictly positive, so a zero or negative discount is
    ''' hidden.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Remise As Decimal = 0D

    ''' <summary>
    ''' Compared with the exact string "Espèces" to decide whether the received and change rows
    ''' appear, so any other spelling or casing hides them. A blank value prints "—" in the info
    ''' box.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property ModePaiement As String = ""

    ''' <summary>
    ''' Optional. It adds a "Référence" row to the info box only when it is not blank.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Reference As String = ""

    ''' <summary>
    ''' Used in the window title, the info box, the suggested file name and the QR payload.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property NumeroFacture As String = "FACTURE"

    ' ── Champs OPTIONNELS ────────────────────────────────────────────────────
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property MontantPercu As Decimal = 0D

    ''' <summary>
    ''' Printed as given beside MontantPercu; it is not computed from it.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Rendu As Decimal = 0D

    ' ── Champs CRÉDIT ────────────────────────────────────────────────────────
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property EstCredit As Boolean = False

    ''' <summary>
    ''' Remaining amount on a credit sale. The deposit row is derived from it: TotalTTC 50 000 with
    ''' SoldeDu 20 000 prints "Acompte versé : 30 000 F".
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property SoldeDu As Decimal = 0D

    ''' <summary>
    ''' When this has no value, the due-date row is simply left out of the credit rows.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property DateEcheance As Date? = Nothing

    ' ── Champs BORDEREAU (Phase C) ───────────────────────────────────────────
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property ModeBordereau As Boolean = False

    ' ── Champs DEVIS ─────────────────────────────────────────────────────────
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property ModeDevis As Boolean = False

    ''' <summary>
    ''' Validity date for quotes. Nothing prints "—" in the info box and a generic price-revision
    ''' note in the footer instead of a dated one.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property DateValidite As Date? = Nothing

    '' Libellé du document en cours (Facture | Bordereau | Devis), utilisé dans tous les titres/dialogs
    Private ReadOnly Property LibelleDoc As String
        Get
            ' Reads the auto-property backing fields. The delivery-note test comes first, so with
            ' both flags set the document is labelled a delivery note.
            If _modeBordereau Then Return "Bordereau"
            If _modeDevis Then Return "Devis"
            Return "Facture"
        End Get
    End Property

    '' Mot principal affiché à droite de l’en-tête de la page A4
    '' (change selon le mode actif)
    Private ReadOnly Property MotDocument As String
        Get
            ' Only the invoice/quote layouts use this word; the delivery-note header draws its own
            ' title.
            If _modeDevis Then Return "DEVIS"
            Return "FACTURE"
        End Get
    End Property

    ' ── PrintDocument ────────────────────────────────────────────────────────
    Private WithEvents pdFacture As New PrintDocument()

    ''' <summary>
    ''' Builds the small control window in code: three action buttons, a close button and a status
    ''' line, each wired to its click handler.
    ''' </summary>
    Public Sub New()
        Me.Text = "Facture A4 — BrasavanPrint"
        Me.Size = New Size(560, 200)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterParent
        Me.MaximizeBox = False : Me.MinimizeBox = False
        ' KeyPreview lets the form's KeyDown see F1, F2, Escape and Ctrl+S before the focused
        ' button consumes them.
        Me.KeyPreview = True

        lblTitre = New Label With {.Text = "Facture A4", .Font = New Font("Segoe UI", 13, FontStyle.Bold), .Location = New Point(16, 16), .AutoSize = True}
        btnApercu = New Button With {.Text = "Aperçu  (F2)", .Size = New Size(120, 36), .Location = New Point(16, 68), .Font = New Font("Segoe UI", 9)}
        btnImprimer = New Button With {.Text = "Imprimer  (F1)", .Size = New Size(130, 36), .Location = New Point(148, 68), .Font = New Font("Segoe UI", 9)}
        btnEnregistrer = New Button With {.Text = "Enregistrer HTML", .Size = New Size(140, 36), .Location = New Point(290, 68), .Font = New Font("Segoe UI", 9)}
        ' DialogResult.Cancel combined with CancelButton lets Escape or this button close the
        ' dialog, even when it is shown modally.
        btnFermer = New Button With {.Text = "Fermer", .Size = New Size(80, 36), .Location = New Point(460, 68), .Font = New Font("Segoe UI", 9), .DialogResult = DialogResult.Cancel}
        lblStatus = New Label With {.Text = "Prêt — F1 : Imprimer  |  F2 : Aperçu  |  Ctrl+S : Enregistrer HTML", .Location = New Point(10, 130), .Size = New Size(530, 22), .Font = New Font("Segoe UI", 8), .ForeColor = Color.DimGray}

        Me.Controls.AddRange({lblTitre, btnApercu, btnImprimer, btnEnregistrer, btnFermer, lblStatus})
        Me.CancelButton = btnFermer
        AddHandler btnImprimer.Click, AddressOf BtnImprimer_Click
        AddHandler btnApercu.Click, AddressOf BtnApercu_Click
        AddHandler btnEnregistrer.Click, AddressOf BtnEnregistrer_Click
        AddHandler btnFermer.Click, AddressOf BtnFermer_Click
    End Sub

    ''' <summary>
    ''' Runs when the form is shown, so the mode flags and NumeroFacture must be set before
    ''' ShowDialog for the captions to match the document.
    ''' </summary>
    Private Sub FrmFactureA4_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        '' Adapte titre et caption selon le mode actif
        Dim libelle As String = If(_modeBordereau, "Bordereau de livraison",
                                If(_modeDevis, "Devis A4", "Facture A4"))
        lblTitre.Text = libelle & "  —  " & NumeroFacture
        Me.Text = libelle & " — " & NumeroFacture & " — BrasavanPrint"

        ' Fixe explicitement le format A4 portrait
        Dim ps As New PageSettings()
        ' 827 × 1169 hundredths of an inch is 8.27 × 11.69 in, i.e. A4. With 79 on each side, the
        ' MarginBounds used by the drawing code are 669 wide and 1011 tall.
        ps.PaperSize = New PaperSize("A4", 827, 1169)   ' en centièmes de pouce
        ps.Margins = New Margins(79, 79, 79, 79)            ' ≈ 20 mm
        ps.Landscape = False
        ' Assigning DefaultPageSettings here makes both preview and print use A4 portrait,
        ' whatever the printer's default paper is.
        pdFacture.DefaultPageSettings = ps

        ' Initial focus on the preview button means pressing Enter opens the preview.
        btnApercu.Focus()
    End Sub

    ''' <summary>
    ''' Shortcuts call the click handlers directly, passing Nothing as sender; the handlers never
    ''' read it.
    ''' </summary>
    Private Sub FrmFactureA4_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            ' Handled = True stops F1 or F2 from also reaching the focused control.
            Case Keys.F1 : e.Handled = True : BtnImprimer_Click(Nothing, e)
            Case Keys.F2 : e.Handled = True : BtnApercu_Click(Nothing, e)
            Case Keys.Escape : BtnFermer_Click(Nothing, e)
            ' A plain S without Ctrl falls through and does nothing.
            Case Keys.S : If e.Control Then BtnEnregistrer_Click(Nothing, e)
        End Select
    End Sub

    ' ============================================================
    ' APERÇU
    ' ============================================================
    Private Sub BtnApercu_Click(sender As Object, e As EventArgs)
        Try
            ' The preview dialog renders by raising pdFacture.PrintPage. It therefore shows
            ' exactly what Print would produce at that moment, including the current date and
            ' time.
            Dim pv As New PrintPreviewDialog With {
                .Document = pdFacture,
                .WindowState = FormWindowState.Maximized,
                .Text = "Aperçu — " & NumeroFacture & " — BrasavanPrint"
            }
            lblStatus.Text = "Aperçu avant impression…"
            ' Modal call, so the status line changes to "closed" only after the preview window is
            ' dismissed.
            ' Sous Mono, l'aperçu laisse son contrôleur sur le document : sans cette remise en place,
            ' l'impression suivante n'atteindrait jamais l'imprimante.
            Dim controleur = pdFacture.PrintController
            pv.ShowDialog()
            pdFacture.PrintController = controleur
            lblStatus.Text = "Aperçu fermé"
        Catch ex As Exception
            ' Any exception thrown while rendering, for example from a null shop name, is reported
            ' here rather than propagated.
            MessageBox.Show("Erreur aperçu : " & ex.Message, "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' ============================================================
    ' IMPRESSION
    ' ============================================================
    Private Sub BtnImprimer_Click(sender As Object, e As EventArgs)
        Try
            ' PrintDialog writes the chosen printer into pdFacture.PrinterSettings. That is why
            ' the name read afterwards is the one the user picked.
            Dim pd As New PrintDialog With {.Document = pdFacture}
            If pd.ShowDialog() = DialogResult.OK Then
                ' Print raises PrintPage once. Every layout sets HasMorePages to False, so exactly
                ' one A4 page is produced.
                pdFacture.Print()
                Dim nom = pdFacture.PrinterSettings.PrinterName
                lblStatus.Text = "✓ " & LibelleDoc & " " & NumeroFacture & " envoyé à « " & nom & " »"
                MessageBox.Show(LibelleDoc & " envoyé à l'imprimante :" & vbCrLf &
                                "« " & nom & " »", "Impression réussie",
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show("Erreur impression : " & ex.Message, "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Prints without any dialog, for callers that never show this form. The A4 setup is repeated
    ''' here because FrmFactureA4_Load, which normally applies it, only runs when the form is
    ''' displayed.
    ''' </summary>
    Public Sub ImprimerDirect(printerSettings As PrinterSettings)
        ' Fixe explicitement le format A4
        Dim ps As New PageSettings()
        ps.PaperSize = New PaperSize("A4", 827, 1169)
        ps.Margins = New Margins(79, 79, 79, 79)
        ps.Landscape = False
        pdFacture.DefaultPageSettings = ps

        ' Applique l'imprimante choisie
        If printerSettings IsNot Nothing Then
            pdFacture.PrinterSettings = printerSettings
        End If

        ' Exceptions are not caught here, so printer and drawing failures reach the caller.
        pdFacture.Print()
    End Sub

    ' ============================================================
    ' ENREGISTRER HTML
    ' ============================================================
    Private Sub BtnEnregistrer_Click(sender As Object, e As EventArgs)
        Try
            ' Nom de fichier nettoyé des caractères interdits
            Dim prefixe As String
            ' The prefix follows the same priority as LibelleDoc: delivery note first, then quote,
            ' then invoice.
            If _modeBordereau Then
                prefixe = "bordereau_"
            ElseIf _modeDevis Then
                prefixe = "devis_"
            Else
                prefixe = "facture_"
            End If
            ' Slash, backslash and colon become dashes, so "FA/12:3" suggests "facture_FA-12-3".
            ' Other characters are kept as they are.
            Dim nomFichier As String = prefixe & NumeroFacture.Replace("/", "-").Replace("\", "-").Replace(":", "-")

            Dim dlg As New SaveFileDialog With {
                .FileName = nomFichier,
                .Filter = "Page HTML (*.html)|*.html|Tous les fichiers (*.*)|*.*",
                .FilterIndex = 1,
                .Title = "Enregistrer le " & LibelleDoc.ToLower & " — BrasavanPrint"
            }

            ' Cancelling returns silently: no file is written and the status line is unchanged.
            If dlg.ShowDialog() <> DialogResult.OK Then Return

            ' Delivery notes get their own page without prices. Invoices and quotes share
            ' EnregistrerHTML, which switches its labels on the quote flag.
            If _modeBordereau Then
                EnregistrerHTMLBordereau(dlg.FileName)
            Else
                EnregistrerHTML(dlg.FileName)
            End If
            lblStatus.Text = "✓ Enregistré : " & System.IO.Path.GetFileName(dlg.FileName)

            MessageBox.Show(LibelleDoc & " enregistré avec succès :" & vbCrLf & dlg.FileName,
                            "Enregistrement réussi", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            ' Write errors such as a locked file or a denied folder end up in this message box,
            ' and the status line keeps its previous text.
            MessageBox.Show("Erreur : " & ex.Message, "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub BtnFermer_Click(sender As Object, e As EventArgs)
        Me.Close()
    End Sub

    ' ============================================================
    ' DESSIN DE LA FACTURE
    ' ============================================================
    Private Sub pdFacture_PrintPage(sender As Object, e As PrintPageEventArgs) Handles pdFacture.PrintPage
        ImpressionHelper.AjusterEchelleImpression(sender, e)
        ' The delivery-note layout is drawn entirely by DessinerBordereau. Everything below this
        ' point is the invoice/quote layout.
        If _modeBordereau Then
            DessinerBordereau(e)
            Return
        End If
        Dim g As Graphics = e.Graphics
        ' Coordinates are in the Graphics page units inside MarginBounds. y is a running cursor
        ' that each block advances, so the next block starts below it.
        Dim ml As Single = e.MarginBounds.Left, mr As Single = e.MarginBounds.Right
        Dim w As Single = e.MarginBounds.Width, y As Single = e.MarginBounds.Top
        Dim info = InfosBoutique
        Dim cli = InfosClient

        ' Polices
        Dim fTitre = New Font("Segoe UI", 20, FontStyle.Bold)
        ' Fonts, brushes and pens are created on every PrintPage call and disposed at the end of
        ' this method, so each preview or print gets fresh objects.
        Dim fBoutique = New Font("Segoe UI", 11, FontStyle.Bold)
        Dim fHeader = New Font("Segoe UI", 9, FontStyle.Bold)
        Dim fNorm = New Font("Segoe UI", 9)
        Dim fPetit = New Font("Segoe UI", 8)
        Dim fTotal = New Font("Segoe UI", 12, FontStyle.Bold)

        ' Couleurs
        Dim bleuFon = Color.FromArgb(30, 30, 80)
        Dim bleuBrush = New SolidBrush(bleuFon)
        Dim blanBrush = New SolidBrush(Color.White)
        Dim noirBrush = New SolidBrush(Color.Black)
        Dim grisBrush = New SolidBrush(Color.DimGray)
        Dim hdrBrush = New SolidBrush(bleuFon)
        Dim bgHdl = New SolidBrush(Color.FromArgb(240, 242, 250))
        Dim bgSuiv = New SolidBrush(Color.FromArgb(248, 248, 252))
        Dim pen = New Pen(Color.FromArgb(180, 180, 200), 0.5F)
        Dim bleuPen = New Pen(bleuFon, 1.0F)

        ' ── EN-TÊTE : nom boutique à gauche + mot doc à droite ───────────
        Dim hE = 78.0F
        ' The header band is 78 units tall. Both texts are centred vertically in it with yNom = y
        ' + (78 − title font height) / 2.
        g.FillRectangle(hdrBrush, ml, y, w, hE)
        ' NomBoutique must not be null: ToUpper on Nothing throws, and preview and print report
        ' that in a message box.
        Dim sNom = info.NomBoutique.ToUpper()
        Dim sNomW = g.MeasureString(sNom, fTitre).Width
        Dim sTypeW = g.MeasureString(MotDocument, fTitre).Width
        Dim yNom = y + (hE - fTitre.GetHeight(g)) / 2
        g.DrawString(sNom, fTitre, blanBrush, ml + 10, yNom)
        ' Right-aligned by hand: the measured width plus a 10-unit inset is subtracted from the
        ' right margin.
        g.DrawString(MotDocument, fTitre, blanBrush, mr - sTypeW - 10, yNom)
        y += hE + 14.0F

        ' ── INFOS BOUTIQUE (texte gauche) ───────────────────────────
        Dim yInfoBoutique = y
        Dim lignesB As New List(Of String)
        If Not String.IsNullOrWhiteSpace(info.Adresse) Then lignesB.Add(info.Adresse)
        ' Only non-blank parts are kept. Ville "X" with a blank Pays gives "X"; two blanks give
        ' "", which skips the line.
        Dim villePays = String.Join(" — ", {info.Ville, info.Pays}.Where(Function(s) Not String.IsNullOrWhiteSpace(s)))
        If villePays <> "" Then lignesB.Add(villePays)
        Dim tel = info.Telephone
        ' The second number is appended after " / " only when it is present.
        If Not String.IsNullOrWhiteSpace(info.Telephone2) Then tel &= " / " & info.Telephone2
        If Not String.IsNullOrWhiteSpace(tel) Then lignesB.Add("Tél : " & tel)
        If Not String.IsNullOrWhiteSpace(info.Email) Then lignesB.Add("Email : " & info.Email)
        If Not String.IsNullOrWhiteSpace(info.Rccm) Then lignesB.Add("RCCM : " & info.Rccm)
        If Not String.IsNullOrWhiteSpace(info.Ifu) Then lignesB.Add("IFU : " & info.Ifu)
        ' Shop lines go in the left column in the small font, each advancing yInfoBoutique by the
        ' font height plus 2.
        For Each l In lignesB
            g.DrawString(l, fPetit, grisBrush, ml, yInfoBoutique)
            yInfoBoutique += fPetit.GetHeight(g) + 2
        Next

        ' ── INFOS FACTURE (bloc droit encadré) ─────────────────────
        Dim colDroiteW = w * 0.42F
        Dim colDroiteX = mr - colDroiteW
        Dim ligneH = fNorm.GetHeight(g) + 6
        ' Date and time are read from the clock at draw time, not from the sale, so a reprint
        ' shows when it was printed.
        Dim infoLignes As New List(Of (String, String)) From {
            (If(_modeDevis, "N° Devis :", "N° Facture :"), NumeroFacture),
            ("Date :", Date.Now.ToString("dd/MM/yyyy")),
            ("Heure :", Date.Now.ToString("HH:mm"))
        }
        ' Quotes show validity where invoices show the payment method, so both keep four rows
        ' before the optional reference.
        If _modeDevis Then
            infoLignes.Add(("Validité :", If(_dateValidite Is Nothing, "—", _dateValidite.Value.ToString("dd/MM/yyyy"))))
        Else
            infoLignes.Add(("Mode paiement :", If(String.IsNullOrWhiteSpace(ModePaiement), "—", ModePaiement)))
        End If
        If Not String.IsNullOrWhiteSpace(Reference) Then
            infoLignes.Add(("Référence :", Reference))
        End If
        ' Box height is rows × row height + 6, leaving a 3-unit inset above and below. With
        ' 20-unit rows, four rows give 86.
        Dim infoH = ligneH * infoLignes.Count + 6
        g.FillRectangle(bgHdl, colDroiteX, y, colDroiteW, infoH)
        g.DrawRectangle(bleuPen, colDroiteX, y, colDroiteW, infoH)
        Dim yInfo = y + 3
        Dim fmtInfoLabel = New StringFormat() With {.FormatFlags = ImpressionHelper.SansRognage, .Alignment = StringAlignment.Near, .LineAlignment = StringAlignment.Center}
        Dim fmtInfoValeur = New StringFormat() With {.FormatFlags = ImpressionHelper.SansRognage, .Alignment = StringAlignment.Far, .LineAlignment = StringAlignment.Center}
        For Each il In infoLignes
            ' Label and value share one rectangle, one aligned near and the other far. The label
            ' therefore sits at the left edge and the value at the right on the same line.
            Dim rLbl = New RectangleF(colDroiteX + 4, yInfo, colDroiteW - 8, ligneH)
            Dim rVal = New RectangleF(colDroiteX + 4, yInfo, colDroiteW - 8, ligneH)
            g.DrawString(il.Item1, fHeader, bleuBrush, rLbl, fmtInfoLabel)
            g.DrawString(il.Item2, fNorm, noirBrush, rVal, fmtInfoValeur)
            yInfo += ligneH
        Next
        ' The next block starts 16 units below whichever column, shop details or info box, ends
        ' lower.
        y = Math.Max(yInfoBoutique, yInfo) + 16

        ' ── ENCADRÉ FACTURÉ À / CLIENT DE PASSAGE ───────────────────
        Dim colGauche = w * 0.5F
        ' Shaded strip, half the width, behind the section heading.
        g.FillRectangle(bgHdl, ml, y, colGauche, fHeader.GetHeight(g) + 4)
        Dim sLabelFact = If(_modeDevis, "DEVIS POUR :", "FACTURÉ À :")
        g.DrawString(sLabelFact, fHeader, bleuBrush, ml + 6, y + 2)
        y += fHeader.GetHeight(g) + 8
        ' A client with Id > 0 is printed in full. Otherwise only the walk-in label is drawn.
        If cli IsNot Nothing AndAlso cli.Id > 0 Then
            g.DrawString(cli.LibelleClient.ToUpper(), fBoutique, bleuBrush, ml, y)
            y += fBoutique.GetHeight(g) + 3
            ' The company name is printed only when Type is "particulier" in any casing and
            ' Societe is not blank.
            If cli.Type.ToLowerInvariant() = "particulier" AndAlso Not String.IsNullOrWhiteSpace(cli.Societe) Then
                g.DrawString(cli.Societe, fNorm, noirBrush, ml, y)
                y += fNorm.GetHeight(g) + 2
            End If
            Dim villePaysClient = String.Join(", ", {cli.Ville, cli.Pays}.Where(Function(s) Not String.IsNullOrWhiteSpace(s)))
            ' Blank entries become "" and are skipped below, so the address block has no empty
            ' gaps.
            For Each l In {If(String.IsNullOrWhiteSpace(cli.Adresse), "", cli.Adresse),
                           villePaysClient,
                           If(String.IsNullOrWhiteSpace(cli.Telephone), "", "Tél : " & cli.Telephone),
                           If(String.IsNullOrWhiteSpace(cli.Rccm), "", "RCCM : " & cli.Rccm),
                           If(String.IsNullOrWhiteSpace(cli.Ifu), "", "IFU : " & cli.Ifu)}
                If Not String.IsNullOrWhiteSpace(l) Then
                    g.DrawString(l, fNorm, noirBrush, ml, y)
                    y += fNorm.GetHeight(g) + 2
                End If
            Next
        Else
            g.DrawString("CLIENT DE PASSAGE", fBoutique, bleuBrush, ml, y)
            y += fBoutique.GetHeight(g) + 2
        End If
        y += 14

        ' ── EN-TÊTES COLONNES ────────────────────────────────────────
        Dim ratios = {0.38F, 0.08F, 0.14F, 0.14F, 0.1F, 0.16F}
        ' Column widths are fractions of w that sum to 1. xC holds each left edge as a running
        ' sum: with w = 669 the edges are 0, 254.2, 307.7, 401.4, 495.1 and 562.0 from the left
        ' margin.
        Dim xC As Single() = New Single(5) {}
        xC(0) = ml
        For i = 1 To 5 : xC(i) = xC(i - 1) + ratios(i - 1) * w : Next
        Dim cW As Single() = New Single(5) {}
        For i = 0 To 5 : cW(i) = ratios(i) * w : Next

        Dim entetes = {"DÉSIGNATION", "QTÉ", "P.U. HT", "MONT. HT", "TVA %", "MONT. TTC"}
        Dim hE2 = fHeader.GetHeight(g) + 10
        g.FillRectangle(hdrBrush, ml, y, w, hE2)
        For i = 0 To 5
            ' The first column is left-aligned and the numeric ones right-aligned. Each cell is
            ' inset by 4 units on each side (width − 8).
            Dim aln = If(i = 0, StringAlignment.Near, StringAlignment.Far)
            Dim r = New RectangleF(xC(i) + 4, y, cW(i) - 8, hE2)
            Dim fmt = New StringFormat() With {.FormatFlags = ImpressionHelper.SansRognage, .Alignment = aln, .LineAlignment = StringAlignment.Center}
            g.DrawString(entetes(i), fHeader, blanBrush, r, fmt)
        Next
        y += hE2

        ' ── LIGNES PRODUITS ──────────────────────────────────────────
        Dim hLigneMin = fNorm.GetHeight(g) + 9
        ' rowIdx only drives the zebra striping below. The minimum row height is one text line
        ' plus 9 units.
        Dim rowIdx = 0
        For Each lip In LignesPanier
            Dim desc = lip.NomProduit
            ' 📦 NC (commande spéciale) : marqueur ajouté à la désignation (P2.A)
            If lip.EstCommandeSpeciale Then desc &= "  (Sur commande)"

            ' Hauteur dynamique pour le nom du produit (peut s'étendre sur plusieurs lignes)
            Dim tailleDesc = g.MeasureString(desc, fNorm, CInt(cW(0) - 8))
            ' Measuring against the designation column width (cW(0) − 8) gives the wrapped height.
            ' A long product name therefore makes the whole row taller rather than being cut.
            Dim hLigne = Math.Max(hLigneMin, tailleDesc.Height + 9)

            ' Odd indices (the second, fourth, … rows) get the light background, and a thin
            ' separator is drawn along the top of every row.
            If rowIdx Mod 2 = 1 Then g.FillRectangle(bgSuiv, ml, y, w, hLigne)
            g.DrawLine(pen, ml, y, mr, y)
            ' All amounts use N0, so decimals are rounded to whole numbers with the current
            ' culture's group separator, followed by " F".
            Dim vals() As String = {
                desc,
                lip.Quantite.ToString("N0"),
                lip.PrixUnitaire.ToString("N0") & " F",
                lip.MontantHT.ToString("N0") & " F",
                lip.TauxTVA.ToString("N0") & " %",
                lip.MontantTTC.ToString("N0") & " F"
            }
            For i = 0 To 5
                Dim aln = If(i = 0, StringAlignment.Near, StringAlignment.Far)
                Dim r = New RectangleF(xC(i) + 4, y, cW(i) - 8, hLigne)
                Dim fmt = New StringFormat() With {.FormatFlags = ImpressionHelper.SansRognage, .Alignment = aln, .LineAlignment = StringAlignment.Center}
                ' The TTC column is drawn in the bold header font and blue so it stands out from
                ' the other amounts.
                Dim fnt = If(i = 5, fHeader, fNorm)
                g.DrawString(vals(i), fnt, If(i = 5, bleuBrush, noirBrush), r, fmt)
            Next
            y += hLigne
            rowIdx += 1
        Next
        ' A darker rule closes the table under the last row. With an empty LignesPanier it sits
        ' directly under the header.
        g.DrawLine(bleuPen, ml, y, mr, y)
        y += 12

        ' ── TOTAUX ───────────────────────────────────────────────────
        Dim cTotW = w * 0.36F
        ' Totals occupy the right 36% of the width. Labels take 55% of that block and values the
        ' remaining 45%.
        Dim cTotX = mr - cTotW
        Dim hTot = fNorm.GetHeight(g) + 6

        ' ── Construction de la liste des lignes avec séparateurs explicites ──
        ' Chaque entrée : (libellé, valeur, estHighlight)
        Dim lignes As New List(Of (String, String, Boolean))
        ' Each tuple is (label, value, highlighted). Highlighted rows get the large font, a framed
        ' shaded background and extra spacing.
        lignes.Add(("Total HT :", TotalHT.ToString("N0") & " F", False))
        lignes.Add(("TVA :", TotalTVA.ToString("N0") & " F", False))
        If Remise > 0 Then lignes.Add(("Remise :", Remise.ToString("N0") & " F", False))
        lignes.Add(("TOTAL TTC :", TotalTTC.ToString("N0") & " F", True))   ' ← ligne highlight
        ' Cash rows need both the exact "Espèces" mode and a positive amount received.
        If ModePaiement = "Espèces" AndAlso MontantPercu > 0 Then
            lignes.Add(("Montant reçu :", MontantPercu.ToString("N0") & " F", False))
            lignes.Add(("Monnaie rendue :", Rendu.ToString("N0") & " F", False))
        End If
        ' ── Lignes CRÉDIT ────────────────────────────────────────────────
        If EstCredit Then
            ' The deposit is derived, not stored: TotalTTC 50 000 with SoldeDu 20 000 prints 30
            ' 000.
            lignes.Add(("Acompte versé :", (TotalTTC - SoldeDu).ToString("N0") & " F", False))
            lignes.Add(("SOLDE DÛ :", SoldeDu.ToString("N0") & " F", True))
            If DateEcheance.HasValue Then
                lignes.Add(("Échéance :", DateEcheance.Value.ToString("dd/MM/yyyy"), False))
            End If
        End If

        ' ── QR code facture (P1.4) — sauvegarde yTotaux pour alignement ─
        Dim yTotaux = y

        ' ── Dessin des lignes de totaux (bloc droit) ─────────────────────
        For Each lt In lignes
            ' yTotaux, saved just above, is the top of the totals block. The QR code is aligned on
            ' it after this loop.
            Dim estHl = lt.Item3
            Dim fLbl = If(estHl, fTotal, fHeader)
            Dim fVal = If(estHl, fTotal, fNorm)
            Dim brLbl As Brush = If(estHl, bleuBrush, grisBrush)
            Dim brVal As Brush = If(estHl, bleuBrush, noirBrush)
            Dim hL = fLbl.GetHeight(g) + 8
            ' The highlight box extends 4 units further left than the text. Its text starts 2
            ' units lower inside it, and the row then advances by its height plus 6 instead of 2.
            If estHl Then
                g.FillRectangle(bgHdl, cTotX - 4, y, cTotW + 4, hL)
                g.DrawRectangle(bleuPen, cTotX - 4, y, cTotW + 4, hL)
                y += 2
            End If
            Dim rLbl = New RectangleF(cTotX, y, cTotW * 0.55F, hL)
            Dim rVal = New RectangleF(cTotX + cTotW * 0.55F, y, cTotW * 0.45F, hL)
            Dim fmtVal = New StringFormat() With {.FormatFlags = ImpressionHelper.SansRognage, .Alignment = StringAlignment.Far, .LineAlignment = StringAlignment.Center}
            Dim fmtLbl = New StringFormat() With {.FormatFlags = ImpressionHelper.SansRognage, .LineAlignment = StringAlignment.Center}
            g.DrawString(lt.Item1, fLbl, brLbl, rLbl, fmtLbl)
            g.DrawString(lt.Item2, fVal, brVal, rVal, fmtVal)
            y += hL + If(estHl, 6, 2)
        Next

        ' The QR code appears only on invoices, and only when the shop enables it; quotes never
        ' get one.
        If info.FactureQrCodeActif AndAlso Not _modeDevis Then
            ' The bitmap is generated at 4 pixels per module and scaled into an 80 × 80 square at
            ' the left margin. It sits level with the first totals row while the totals fill the
            ' right side.
            Using qr = GenererQrFacture(info, cli, 4)
                g.DrawImage(qr, ml, yTotaux, 80, 80)
            End Using
            ' The cursor moves below whichever ends lower, the totals or the QR square, so the
            ' footer overlaps neither.
            y = Math.Max(y, yTotaux + 80)
        End If

        y += 18

        g.DrawLine(bleuPen, ml, y, mr, y) : y += 8

        ' ── BANDEAU VALIDITE DEVIS (P0.U7) ──────────────────────────
        If _modeDevis Then
            ' With a validity date the note names it; without one a generic revision warning is
            ' printed.
            Dim sValiditeBas = If(_dateValidite Is Nothing,
                "Ce devis n'est pas une facture — les prix sont susceptibles d'être révisés.",
                "Devis valable jusqu'au " & _dateValidite.Value.ToString("dd/MM/yyyy") &
                " — au-delà, les prix sont susceptibles d'être révisés.")
            Dim fValide As Font = fPetit
            Dim sizeValide = g.MeasureString(sValiditeBas, fValide)
            ' Centred by hand: left edge = ml + (w − text width) / 2. The footer lines below use
            ' the same rule.
            g.DrawString(sValiditeBas, fValide, grisBrush,
                         ml + (w - sizeValide.Width) / 2, y)
            y += sizeValide.Height + 6
        End If
        ' ── PIED DE PAGE THERMIQUE REPRODUIT DANS LE BAS DE LA FACTURE ───
        ' Merci centré
        Dim sMerci = If(Not String.IsNullOrWhiteSpace(info.MessageRemerciement), info.MessageRemerciement, "MERCI DE VOTRE CONFIANCE !")
        ' The shop's own thank-you message replaces the default one when it is not blank.
        Dim sMW As SizeF = g.MeasureString(sMerci, fBoutique)
        g.DrawString(sMerci, fBoutique, bleuBrush, ml + (w - sMW.Width) / 2, y)
        y += sMW.Height + 4

        ' Pied de page custom centré (conditions / coup de téléphone)
        If Not String.IsNullOrWhiteSpace(info.PiedDePage) Then
            Dim sPdp As SizeF = g.MeasureString(info.PiedDePage, fPetit)
            g.DrawString(info.PiedDePage, fPetit, grisBrush,
                         ml + (w - sPdp.Width) / 2, y)
            y += sPdp.Height + 4
        End If

        ' Mention logiciel centrée
        Dim sLog As Single = g.MeasureString("Logiciel BrasavanPrint par PrideLix", fPetit).Width
        g.DrawString("Logiciel BrasavanPrint par PrideLix", fPetit, grisBrush,
                     ml + (w - sLog) / 2, y)

        ' Releases the GDI objects created for this render.
        fTitre.Dispose() : fBoutique.Dispose() : fHeader.Dispose()
        fNorm.Dispose() : fPetit.Dispose() : fTotal.Dispose()
        bleuBrush.Dispose() : blanBrush.Dispose() : noirBrush.Dispose()
        grisBrush.Dispose() : hdrBrush.Dispose() : bgHdl.Dispose() : bgSuiv.Dispose()
        pen.Dispose() : bleuPen.Dispose()
        ' The whole document is laid out on one page; HasMorePages is always False here.
        e.HasMorePages = False
    End Sub

    ' ============================================================
    ' EXPORT HTML
    ' ============================================================
    Private Sub EnregistrerHTML(chemin As String)

        ' HTML counterpart of the invoice/quote print layout, built section by section with CSS
        ' instead of GDI drawing. Caller-supplied text passes through He before it is inserted.
        Dim info = InfosBoutique
        Dim cli = InfosClient

        Dim sb As New StringBuilder()
        ' The page is built as one string and written in a single call at the end, so nothing is
        ' written if any step throws.
        sb.AppendLine("<!DOCTYPE html>")
        sb.AppendLine("<html lang=""fr"">")
        sb.AppendLine("<head><meta charset=""UTF-8"">")
        ' Only NumeroFacture needs encoding here; LibelleDoc is one of three fixed words.
        sb.AppendLine($"<title>{LibelleDoc} {WebUtility.HtmlEncode(NumeroFacture)} — BrasavanPrint</title>")
        sb.AppendLine("<style>")
        sb.AppendLine("*{box-sizing:border-box;margin:0;padding:0;}")
        sb.AppendLine("body{font-family:'Segoe UI',Arial,sans-serif;font-size:12px;background:#dde0ea;padding:24px;}")
        ' 794 px is the A4 width at 96 px per inch (8.27 in × 96).
        sb.AppendLine(".page{background:#fff;max-width:794px;margin:0 auto;padding:40px;box-shadow:0 3px 14px rgba(0,0,0,.22);}")
        sb.AppendLine(".header{background:#1e1e50;color:#fff;padding:18px 20px;display:flex;justify-content:space-between;align-items:center;margin-bottom:20px;}")
        sb.AppendLine(".header h1,.header .motfacture{margin:0;font-size:22px;font-weight:700;}")
        sb.AppendLine(".two-col{display:flex;justify-content:space-between;gap:20px;margin-bottom:16px;}")
        sb.AppendLine(".boutique-info{font-size:11px;color:#555;line-height:1.8;}")
        sb.AppendLine(".facture-info{background:#f0f2fa;border:1px solid #1e1e50;padding:10px 14px;font-size:12px;min-width:220px;}")
        sb.AppendLine(".facture-info .row{display:flex;justify-content:space-between;padding:3px 0;}")
        sb.AppendLine(".facture-info .lbl{font-weight:700;color:#1e1e50;}")
        sb.AppendLine(".client-section{margin-bottom:18px;}")
        sb.AppendLine(".section-title{background:#f0f2fa;font-weight:700;color:#1e1e50;padding:3px 8px;font-size:11px;display:inline-block;margin-bottom:6px;}")
        sb.AppendLine(".client-nom{font-size:14px;font-weight:700;color:#1e1e50;margin-bottom:4px;}")
        sb.AppendLine(".client-section p{color:#333;line-height:1.7;}")
        sb.AppendLine("table{width:100%;border-collapse:collapse;margin-bottom:18px;font-size:12px;}")
        sb.AppendLine("thead tr{background:#1e1e50;color:#fff;}")
        sb.AppendLine("thead th{padding:8px 8px;font-size:11px;text-align:right;white-space:nowrap;}")
        sb.AppendLine("thead th:first-child{text-align:left;}")
        sb.AppendLine("tbody tr:nth-child(even){background:#f8f8fc;}")
        sb.AppendLine("tbody td{padding:7px 8px;border-bottom:1px solid #e0e0ec;text-align:right;}")
        sb.AppendLine("tbody td:first-child{text-align:left;}")
        sb.AppendLine(".totaux{display:flex;justify-content:flex-end;margin-bottom:22px;}")
        sb.AppendLine(".totaux-table{border-collapse:collapse;min-width:280px;border:1px solid #ccc;}")
        sb.AppendLine(".totaux-table td{padding:5px 12px;}")
        sb.AppendLine(".totaux-table .lbl{font-weight:700;color:#555;}")
        sb.AppendLine(".totaux-table .val{text-align:right;font-variant-numeric:tabular-nums;}")
        sb.AppendLine(".total-ttc{background:#f0f2fa;font-size:14px;font-weight:700;color:#1e1e50;border-top:2px solid #1e1e50;}")
        sb.AppendLine(".footer{border-top:2px solid #1e1e50;padding-top:12px;text-align:center;color:#555;font-size:11px;line-height:1.8;}")
        sb.AppendLine(".footer .merci{font-size:14px;font-weight:700;color:#1e1e50;margin-bottom:4px;}")
        ' When printed from a browser, the grey backdrop, shadow and width cap are dropped so only
        ' the page content prints.
        sb.AppendLine("@media print{body{background:none;padding:0;}.page{box-shadow:none;padding:20px;max-width:none;}}")
        sb.AppendLine("</style></head><body><div class=""page"">")

        ' En-tête : nom boutique + mot doc
        sb.AppendLine($"<div class=""header""><h1>{He(info.NomBoutique.ToUpper())}</h1><span class=""motfacture"">{MotDocument}</span></div>")

        ' Deux colonnes : info boutique | info facture
        sb.AppendLine("<div class=""two-col""><div class=""boutique-info"">")
        ' Shop details follow the same skip-if-blank rules as the printed version.
        If Not String.IsNullOrWhiteSpace(info.Adresse) Then sb.AppendLine($"<div>{He(info.Adresse)}</div>")
        Dim vp = JoinNonEmpty(" — ", info.Ville, info.Pays)
        If vp <> "" Then sb.AppendLine($"<div>{He(vp)}</div>")
        ' Same phone rule as the print layout: the second number is joined with " / " only when it
        ' is present.
        Dim tel = If(Not String.IsNullOrWhiteSpace(info.Telephone2), info.Telephone & " / " & info.Telephone2, info.Telephone)
        If Not String.IsNullOrWhiteSpace(tel) Then sb.AppendLine($"<div>Tél : {He(tel)}</div>")
        If Not String.IsNullOrWhiteSpace(info.Email) Then sb.AppendLine($"<div>Email : {He(info.Email)}</div>")
        If Not String.IsNullOrWhiteSpace(info.Rccm) Then sb.AppendLine($"<div>RCCM : {He(info.Rccm)}</div>")
        If Not String.IsNullOrWhiteSpace(info.Ifu) Then sb.AppendLine($"<div>IFU : {He(info.Ifu)}</div>")
        sb.AppendLine("</div>")

        sb.AppendLine("<div class=""facture-info"">")
        sb.AppendLine($"<div class=""row""><span class=""lbl"">{If(_modeDevis, "N° Devis :", "N° Facture :")}</span><span>{He(NumeroFacture)}</span></div>")
        ' Date and time come from the clock at export time, as in the printed version.
        sb.AppendLine($"<div class=""row""><span class=""lbl"">Date :</span><span>{Date.Now:dd/MM/yyyy}</span></div>")
        sb.AppendLine($"<div class=""row""><span class=""lbl"">Heure :</span><span>{Date.Now:HH:mm}</span></div>")
        If _modeDevis Then
            sb.AppendLine($"<div class=""row""><span class=""lbl"">Validité :</span><span>{If(_dateValidite Is Nothing, "—", _dateValidite.Value.ToString("dd/MM/yyyy"))}</span></div>")
        Else
            sb.AppendLine($"<div class=""row""><span class=""lbl"">Mode paiement :</span><span>{He(If(String.IsNullOrWhiteSpace(ModePaiement), "—", ModePaiement))}</span></div>")
        End If
        If Not String.IsNullOrWhiteSpace(Reference) Then
            sb.AppendLine($"<div class=""row""><span class=""lbl"">Référence :</span><span>{He(Reference)}</span></div>")
        End If
        sb.AppendLine("</div></div>")

        ' Section client
        sb.AppendLine("<div class=""client-section"">")
        sb.AppendLine($"<span class=""section-title"">{If(_modeDevis, "DEVIS POUR :", "FACTURÉ À :")}</span>")
        ' Same registered-client rule as the print layout: Id > 0 prints the details, anything
        ' else the walk-in label.
        If cli IsNot Nothing AndAlso cli.Id > 0 Then
            sb.AppendLine($"<div class=""client-nom"">{He(cli.LibelleClient.ToUpper())}</div>")
            sb.AppendLine("<p>")
            If cli.Type.ToLowerInvariant() = "particulier" AndAlso Not String.IsNullOrWhiteSpace(cli.Societe) Then
                sb.AppendLine($"{He(cli.Societe)}<br>")
            End If
            If Not String.IsNullOrWhiteSpace(cli.Adresse) Then sb.AppendLine($"{He(cli.Adresse)}<br>")
            Dim vpCli = JoinNonEmpty(", ", cli.Ville, cli.Pays)
            If vpCli <> "" Then sb.AppendLine($"{He(vpCli)}<br>")
            If Not String.IsNullOrWhiteSpace(cli.Telephone) Then sb.AppendLine($"Tél : {He(cli.Telephone)}<br>")
            If Not String.IsNullOrWhiteSpace(cli.Rccm) Then sb.AppendLine($"RCCM : {He(cli.Rccm)}<br>")
            If Not String.IsNullOrWhiteSpace(cli.Ifu) Then sb.AppendLine($"IFU : {He(cli.Ifu)}<br>")
            sb.AppendLine("</p>")
        Else
            sb.AppendLine("<div class=""client-nom"">CLIENT DE PASSAGE</div>")
        End If
        sb.AppendLine("</div>")

        ' Entêtes tableau
        sb.AppendLine("<table><thead><tr>")
        For Each h In {"DÉSIGNATION", "QTÉ", "P.U. HT", "MONT. HT", "TVA %", "MONT. TTC"}
            sb.AppendLine($"<th>{h}</th>")
        Next
        sb.AppendLine("</tr></thead><tbody>")

        For Each lip In LignesPanier
            ' The product name is encoded first and the marker appended afterwards. The marker's
            ' span stays markup while characters in the name itself are escaped.
            Dim nom = He(lip.NomProduit)
            ' 📦 NC (commande spéciale) : marqueur ajouté à la désignation (P2.A)
            If lip.EstCommandeSpeciale Then nom &= " <span style=""color:#7a1e1e;font-weight:700;"">(Sur commande)</span>"
            ' Cells use the same N0 formats as the printed table. The CSS right-aligns every
            ' column except the first.
            sb.AppendLine("<tr>" &
                $"<td>{nom}</td>" &
                $"<td>{lip.Quantite:N0}</td>" &
                $"<td>{lip.PrixUnitaire:N0} F</td>" &
                $"<td>{lip.MontantHT:N0} F</td>" &
                $"<td>{lip.TauxTVA:N0} %</td>" &
                $"<td>{lip.MontantTTC:N0} F</td>" &
                "</tr>")
        Next
        sb.AppendLine("</tbody></table>")

        ' Totaux
        sb.AppendLine("<div class=""totaux"">")

        ' ── QR code facture (P1.4) ───────────────────────────────────────
        If info.FactureQrCodeActif AndAlso Not _modeDevis Then
            ' Uses 6 pixels per module, more than for print, since the image is embedded and shown
            ' at 90 × 90 px. Inside the right-justified flex row it sits to the left of the totals
            ' table.
            Using qr = GenererQrFacture(info, cli, 6)
                Using ms As New System.IO.MemoryStream()
                    qr.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
                    ' Base64 in a data URI keeps the exported page self-contained, with no
                    ' separate image file.
                    Dim b64 = Convert.ToBase64String(ms.ToArray())
                    sb.AppendLine("<div style=""margin-right:24px;"">")
                    sb.AppendLine($"<img src=""data:image/png;base64,{b64}"" style=""width:90px;height:90px;"" alt=""QR code de vérification"">")
                    sb.AppendLine("</div>")
                End Using
            End Using
        End If

        sb.AppendLine("<table class=""totaux-table""><tbody>")
        ' Rows follow the print order and conditions: discount only when positive, cash rows only
        ' for "Espèces" with a positive amount, credit rows only when EstCredit.
        sb.AppendLine($"<tr><td class=""lbl"">Total HT :</td><td class=""val"">{TotalHT:N0} F</td></tr>")
        sb.AppendLine($"<tr><td class=""lbl"">TVA :</td><td class=""val"">{TotalTVA:N0} F</td></tr>")
        If Remise > 0 Then sb.AppendLine($"<tr><td class=""lbl"">Remise :</td><td class=""val"">{Remise:N0} F</td></tr>")
        sb.AppendLine($"<tr class=""total-ttc""><td class=""lbl"">TOTAL TTC :</td><td class=""val"">{TotalTTC:N0} F</td></tr>")
        If ModePaiement = "Espèces" AndAlso MontantPercu > 0 Then
            sb.AppendLine($"<tr><td class=""lbl"">Montant reçu :</td><td class=""val"">{MontantPercu:N0} F</td></tr>")
            sb.AppendLine($"<tr><td class=""lbl"">Monnaie rendue :</td><td class=""val"">{Rendu:N0} F</td></tr>")
        End If
        If EstCredit Then
            ' Same derived deposit as in print. The SOLDE DÛ row reuses the total-ttc style to
            ' highlight it.
            sb.AppendLine($"<tr><td class=""lbl"">Acompte versé :</td><td class=""val"">{TotalTTC - SoldeDu:N0} F</td></tr>")
            sb.AppendLine($"<tr class=""total-ttc""><td class=""lbl"">SOLDE DÛ :</td><td class=""val"">{SoldeDu:N0} F</td></tr>")
            If DateEcheance.HasValue Then
                sb.AppendLine($"<tr><td class=""lbl"">Échéance :</td><td class=""val"">{DateEcheance.Value:dd/MM/yyyy}</td></tr>")
            End If
        End If
        sb.AppendLine("</tbody></table></div>")

        ' Messages
        Dim merci = If(Not String.IsNullOrWhiteSpace(info.MessageRemerciement), info.MessageRemerciement, "MERCI DE VOTRE CONFIANCE !")

        sb.AppendLine("<div class=""footer"">")
        ' The quote note comes first in the footer, above the thank-you line.
        If _modeDevis Then
            Dim sValiditeHtml = If(_dateValidite Is Nothing,
                "Ce devis n'est pas une facture — les prix sont susceptibles d'être révisés.",
                "Devis valable jusqu'au " & _dateValidite.Value.ToString("dd/MM/yyyy") &
                " — au-delà, les prix sont susceptibles d'être révisés.")
            sb.AppendLine($"<div>{He(sValiditeHtml)}</div>")
        End If
        sb.AppendLine($"<div class=""merci"">{He(merci)}</div>")
        If Not String.IsNullOrWhiteSpace(info.PiedDePage) Then
            sb.AppendLine($"<div>{He(info.PiedDePage)}</div>")
        End If
        sb.AppendLine("<div>Logiciel BrasavanPrint par PrideLix</div>")
        sb.AppendLine("</div>")
        sb.AppendLine("</div></body></html>")

        ' Overwrites any existing file at chemin. Encoding.UTF8 writes a byte-order mark, matching
        ' the meta charset.
        IO.File.WriteAllText(chemin, sb.ToString(), Encoding.UTF8)
    End Sub

    ' ============================================================
    '  BORDEREAU DE LIVRAISON — A4
    ' ============================================================
    Private Sub DessinerBordereau(e As PrintPageEventArgs)
        ' Delivery-note layout, reached from pdFacture_PrintPage when the delivery-note flag is
        ' set. It keeps the invoice's header, shop and client blocks but uses a table without
        ' prices, then a quantity recap and two signature boxes.
        Dim g As Graphics = e.Graphics
        Dim ml As Single = e.MarginBounds.Left, mr As Single = e.MarginBounds.Right
        Dim w As Single = e.MarginBounds.Width, y As Single = e.MarginBounds.Top
        Dim info = InfosBoutique
        Dim cli = InfosClient

        ' Polices
        Dim fTitre = New Font("Segoe UI", 20, FontStyle.Bold)
        Dim fBoutique = New Font("Segoe UI", 11, FontStyle.Bold)
        Dim fHeader = New Font("Segoe UI", 9, FontStyle.Bold)
        Dim fNorm = New Font("Segoe UI", 9)
        Dim fPetit = New Font("Segoe UI", 8)

        ' Couleurs
        Dim bleuFon = Color.FromArgb(30, 30, 80)
        Dim bleuBrush = New SolidBrush(bleuFon)
        Dim blanBrush = New SolidBrush(Color.White)
        Dim noirBrush = New SolidBrush(Color.Black)
        Dim grisBrush = New SolidBrush(Color.DimGray)
        Dim hdrBrush = New SolidBrush(bleuFon)
        Dim bgHdl = New SolidBrush(Color.FromArgb(240, 242, 250))
        Dim bgSuiv = New SolidBrush(Color.FromArgb(248, 248, 252))
        Dim pen = New Pen(Color.FromArgb(180, 180, 200), 0.5F)
        Dim bleuPen = New Pen(bleuFon, 1.0F)

        ' ── EN-TÊTE : nom boutique à gauche + titre à droite ─────────────
        Dim hE = 78.0F
        g.FillRectangle(hdrBrush, ml, y, w, hE)
        Dim sNom = info.NomBoutique.ToUpper()
        Dim sTitre2 = "BORDEREAU DE LIVRAISON"
        ' The long title uses a smaller 14-pt font; it is disposed with the others at the end.
        Dim fTitreDoc = New Font("Segoe UI", 14, FontStyle.Bold)
        Dim sTitreW = g.MeasureString(sTitre2, fTitreDoc)
        Dim yNom = y + (hE - fTitre.GetHeight(g)) / 2
        ' Each text is centred vertically with its own font height, so the shop name and the title
        ' start at different heights.
        Dim yTitre = y + (hE - fTitreDoc.GetHeight(g)) / 2
        g.DrawString(sNom, fTitre, blanBrush, ml + 10, yNom)
        g.DrawString(sTitre2, fTitreDoc, blanBrush, mr - sTitreW.Width - 10, yTitre)
        y += hE + 14.0F

        ' ── INFOS BOUTIQUE (gauche) ──────────────────────────────────────
        Dim yInfoBoutique = y
        Dim lignesB As New List(Of String)
        If Not String.IsNullOrWhiteSpace(info.Adresse) Then lignesB.Add(info.Adresse)
        Dim villePays = String.Join(" — ", {info.Ville, info.Pays}.Where(Function(s) Not String.IsNullOrWhiteSpace(s)))
        If villePays <> "" Then lignesB.Add(villePays)
        Dim tel = info.Telephone
        If Not String.IsNullOrWhiteSpace(info.Telephone2) Then tel &= " / " & info.Telephone2
        If Not String.IsNullOrWhiteSpace(tel) Then lignesB.Add("Tél : " & tel)
        If Not String.IsNullOrWhiteSpace(info.Email) Then lignesB.Add("Email : " & info.Email)
        If Not String.IsNullOrWhiteSpace(info.Rccm) Then lignesB.Add("RCCM : " & info.Rccm)
        If Not String.IsNullOrWhiteSpace(info.Ifu) Then lignesB.Add("IFU : " & info.Ifu)
        For Each l In lignesB
            g.DrawString(l, fPetit, grisBrush, ml, yInfoBoutique)
            yInfoBoutique += fPetit.GetHeight(g) + 2
        Next

        ' ── INFOS DOCUMENT (bloc droit encadré) ──────────────────────────
        Dim colDroiteW = w * 0.42F
        Dim colDroiteX = mr - colDroiteW
        Dim ligneH = fNorm.GetHeight(g) + 6
        Dim infoLignes As New List(Of (String, String)) From {
            ("N° Bordereau :", NumeroFacture),
            ("Date :", Date.Now.ToString("dd/MM/yyyy")),
            ("Heure :", Date.Now.ToString("HH:mm"))
        }
        ' Without a reference the box has three rows, one fewer than the invoice's minimum.
        If Not String.IsNullOrWhiteSpace(Reference) Then infoLignes.Add(("Référence :", Reference))
        Dim infoH = ligneH * infoLignes.Count + 6
        g.FillRectangle(bgHdl, colDroiteX, y, colDroiteW, infoH)
        g.DrawRectangle(bleuPen, colDroiteX, y, colDroiteW, infoH)
        Dim yInfo = y + 3
        Dim fmtInfoLabel = New StringFormat() With {.FormatFlags = ImpressionHelper.SansRognage, .Alignment = StringAlignment.Near, .LineAlignment = StringAlignment.Center}
        Dim fmtInfoValeur = New StringFormat() With {.FormatFlags = ImpressionHelper.SansRognage, .Alignment = StringAlignment.Far, .LineAlignment = StringAlignment.Center}
        For Each il In infoLignes
            Dim rLbl = New RectangleF(colDroiteX + 4, yInfo, colDroiteW - 8, ligneH)
            Dim rVal = New RectangleF(colDroiteX + 4, yInfo, colDroiteW - 8, ligneH)
            g.DrawString(il.Item1, fHeader, bleuBrush, rLbl, fmtInfoLabel)
            g.DrawString(il.Item2, fNorm, noirBrush, rVal, fmtInfoValeur)
            yInfo += ligneH
        Next
        y = Math.Max(yInfoBoutique, yInfo) + 16

        ' ── ENCADRÉ LIVRÉ À / CLIENT DE PASSAGE ─────────────────────────
        Dim colGauche = w * 0.5F
        g.FillRectangle(bgHdl, ml, y, colGauche, fHeader.GetHeight(g) + 4)
        g.DrawString("LIVRÉ À :", fHeader, bleuBrush, ml + 6, y + 2)
        y += fHeader.GetHeight(g) + 8
        ' The client block here prints name, company, address, city/country and phone, without the
        ' RCCM and IFU lines the invoice shows.
        If cli IsNot Nothing AndAlso cli.Id > 0 Then
            g.DrawString(cli.LibelleClient.ToUpper(), fBoutique, bleuBrush, ml, y)
            y += fBoutique.GetHeight(g) + 3
            If cli.Type.ToLowerInvariant() = "particulier" AndAlso Not String.IsNullOrWhiteSpace(cli.Societe) Then
                g.DrawString(cli.Societe, fNorm, noirBrush, ml, y)
                y += fNorm.GetHeight(g) + 2
            End If
            Dim villePaysClient = String.Join(", ", {cli.Ville, cli.Pays}.Where(Function(s) Not String.IsNullOrWhiteSpace(s)))
            For Each l In {If(String.IsNullOrWhiteSpace(cli.Adresse), "", cli.Adresse),
                           villePaysClient,
                           If(String.IsNullOrWhiteSpace(cli.Telephone), "", "Tél : " & cli.Telephone)}
                If Not String.IsNullOrWhiteSpace(l) Then
                    g.DrawString(l, fNorm, noirBrush, ml, y)
                    y += fNorm.GetHeight(g) + 2
                End If
            Next
        Else
            g.DrawString("CLIENT DE PASSAGE", fBoutique, bleuBrush, ml, y)
            y += fBoutique.GetHeight(g) + 2
        End If
        y += 14

        ' ── TABLEAU : RÉF. | DÉSIGNATION | QTÉ LIVRÉE ───────────────────
        ' Ratios : 18% / 62% / 20% = 100%
        Dim ratios = {0.18F, 0.62F, 0.2F}
        ' Edges are running sums of the ratios: with w = 669 the columns start 0, 120.4 and 535.2
        ' units from the left margin.
        Dim xC As Single() = New Single(2) {}
        xC(0) = ml
        For i = 1 To 2 : xC(i) = xC(i - 1) + ratios(i - 1) * w : Next
        Dim cW As Single() = New Single(2) {}
        For i = 0 To 2 : cW(i) = ratios(i) * w : Next

        Dim entetes = {"RÉF.", "DÉSIGNATION", "QTÉ LIVRÉE"}
        Dim hE2 = fHeader.GetHeight(g) + 10
        g.FillRectangle(hdrBrush, ml, y, w, hE2)
        For i = 0 To 2
            ' Only the quantity column is right-aligned; reference and designation are
            ' left-aligned.
            Dim aln = If(i = 2, StringAlignment.Far, StringAlignment.Near)
            Dim r = New RectangleF(xC(i) + 4, y, cW(i) - 8, hE2)
            Dim fmt = New StringFormat() With {.FormatFlags = ImpressionHelper.SansRognage, .Alignment = aln, .LineAlignment = StringAlignment.Center}
            g.DrawString(entetes(i), fHeader, blanBrush, r, fmt)
        Next
        y += hE2

        ' ── LIGNES PRODUITS (sans prix, sans TVA) ────────────────────────
        Dim hLigneMin = fNorm.GetHeight(g) + 9
        Dim rowIdx = 0
        For Each lip In LignesPanier
            Dim desc = lip.NomProduit
            ' 📦 NC (commande spéciale) : marqueur ajouté à la désignation (P2.A)
            If lip.EstCommandeSpeciale Then desc &= "  (Sur commande)"
            ' Wrapping is measured in the designation column, which is column 1 here rather than
            ' column 0 as in the invoice.
            Dim tailleDesc = g.MeasureString(desc, fNorm, CInt(cW(1) - 8))
            Dim hLigne = Math.Max(hLigneMin, tailleDesc.Height + 9)
            If rowIdx Mod 2 = 1 Then g.FillRectangle(bgSuiv, ml, y, w, hLigne)
            g.DrawLine(pen, ml, y, mr, y)
            Dim vals = {lip.CodeProduit, desc, lip.Quantite.ToString("N0")}
            For i = 0 To 2
                Dim aln = If(i = 2, StringAlignment.Far, StringAlignment.Near)
                Dim r = New RectangleF(xC(i) + 4, y, cW(i) - 8, hLigne)
                Dim fmt = New StringFormat() With {.FormatFlags = ImpressionHelper.SansRognage, .Alignment = aln, .LineAlignment = StringAlignment.Center}
                g.DrawString(vals(i), fNorm, noirBrush, r, fmt)
            Next
            y += hLigne
            rowIdx += 1
        Next
        g.DrawLine(bleuPen, ml, y, mr, y)
        y += 6

        ' ── RECAP : nombre de lignes et quantité totale ──────────────────
        Dim nbLignes = LignesPanier.Count
        ' The recap counts lines, not units. Quantities 2, 3 and 5 print "Nombre d'articles : 3"
        ' and "Quantité totale : 10"; an empty list prints 0 and 0.
        Dim qteTotale = LignesPanier.Sum(Function(l) l.Quantite)
        g.DrawString("Nombre d'articles : " & nbLignes.ToString("N0") &
                     "      Quantité totale : " & qteTotale.ToString("N0"),
                     fHeader, bleuBrush, ml, y)
        y += fHeader.GetHeight(g) + 24

        ' ── CASES DE SIGNATURE ────────────────────────────────────────────
        Dim largeurBoite = (w - 30) / 2.0F    ' deux cases espacées de 30 px
        ' The two boxes share the width minus a 30-unit gap. With w = 669 each is 319.5 wide and
        ' 70 tall, and the client box starts at ml + 349.5.
        Dim hauteurBoite = 70.0F
        Dim xLivreur = ml
        Dim xClient = ml + largeurBoite + 30

        ' Libellés au-dessus des cases
        g.DrawString("Le livreur", fHeader, bleuBrush, xLivreur, y)
        g.DrawString("Le client (nom, date et signature)", fHeader, bleuBrush, xClient, y)
        ' The boxes start just below their labels, one header-font line plus 4 units down.
        Dim yBoite = y + fHeader.GetHeight(g) + 4

        ' Cadres (cases à signer, vides)
        g.DrawRectangle(pen, xLivreur, yBoite, largeurBoite, hauteurBoite)
        g.DrawRectangle(pen, xClient, yBoite, largeurBoite, hauteurBoite)

        ' The footer rule sits 18 units below the boxes.
        y = yBoite + hauteurBoite + 18

        ' ── FOOTER ────────────────────────────────────────────────────────
        g.DrawLine(bleuPen, ml, y, mr, y) : y += 8
        Dim sLog As Single = g.MeasureString("Logiciel BrasavanPrint par PrideLix", fPetit).Width
        g.DrawString("Logiciel BrasavanPrint par PrideLix", fPetit, grisBrush,
                     ml + (w - sLog) / 2, y)

        fTitre.Dispose() : fTitreDoc.Dispose() : fBoutique.Dispose()
        fHeader.Dispose() : fNorm.Dispose() : fPetit.Dispose()
        bleuBrush.Dispose() : blanBrush.Dispose() : noirBrush.Dispose()
        grisBrush.Dispose() : hdrBrush.Dispose() : bgHdl.Dispose() : bgSuiv.Dispose()
        pen.Dispose() : bleuPen.Dispose()
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' HTML counterpart of DessinerBordereau, built and written the same way as EnregistrerHTML.
    ''' Its footer also carries PiedDePage when that is set.
    ''' </summary>
    Private Sub EnregistrerHTMLBordereau(chemin As String)
        Dim info = InfosBoutique
        Dim cli = InfosClient

        Dim sb As New StringBuilder()
        sb.AppendLine("<!DOCTYPE html>")
        sb.AppendLine("<html lang=""fr"">")
        sb.AppendLine("<head><meta charset=""UTF-8"">")
        sb.AppendLine($"<title>Bordereau de livraison {WebUtility.HtmlEncode(NumeroFacture)} — BrasavanPrint</title>")
        sb.AppendLine("<style>")
        sb.AppendLine("*{box-sizing:border-box;margin:0;padding:0;}")
        sb.AppendLine("body{font-family:'Segoe UI',Arial,sans-serif;font-size:12px;background:#dde0ea;padding:24px;}")
        sb.AppendLine(".page{background:#fff;max-width:794px;margin:0 auto;padding:40px;box-shadow:0 3px 14px rgba(0,0,0,.22);}")
        sb.AppendLine(".header{background:#1e1e50;color:#fff;padding:18px 20px;display:flex;justify-content:space-between;align-items:center;margin-bottom:20px;}")
        sb.AppendLine(".header h1{margin:0;font-size:22px;font-weight:700;}")
        sb.AppendLine(".header .motdoc{margin:0;font-size:16px;font-weight:700;text-align:right;}")
        sb.AppendLine(".two-col{display:flex;justify-content:space-between;gap:20px;margin-bottom:16px;}")
        sb.AppendLine(".boutique-info{font-size:11px;color:#555;line-height:1.8;}")
        sb.AppendLine(".doc-info{background:#f0f2fa;border:1px solid #1e1e50;padding:10px 14px;font-size:12px;min-width:220px;}")
        sb.AppendLine(".doc-info .row{display:flex;justify-content:space-between;padding:3px 0;}")
        sb.AppendLine(".doc-info .lbl{font-weight:700;color:#1e1e50;}")
        sb.AppendLine(".client-section{margin-bottom:18px;}")
        sb.AppendLine(".section-title{background:#f0f2fa;font-weight:700;color:#1e1e50;padding:3px 8px;font-size:11px;display:inline-block;margin-bottom:6px;}")
        sb.AppendLine(".client-nom{font-size:14px;font-weight:700;color:#1e1e50;margin-bottom:4px;}")
        sb.AppendLine(".client-section p{color:#333;line-height:1.7;}")
        sb.AppendLine("table{width:100%;border-collapse:collapse;margin-bottom:12px;font-size:12px;}")
        sb.AppendLine("thead tr{background:#1e1e50;color:#fff;}")
        sb.AppendLine("thead th{padding:8px 8px;font-size:11px;text-align:left;white-space:nowrap;}")
        sb.AppendLine("thead th:last-child{text-align:right;}")
        sb.AppendLine("tbody tr:nth-child(even){background:#f8f8fc;}")
        sb.AppendLine("tbody td{padding:7px 8px;border-bottom:1px solid #e0e0ec;text-align:left;}")
        sb.AppendLine("tbody td:last-child{text-align:right;}")
        sb.AppendLine(".recap{font-weight:700;color:#1e1e50;margin-bottom:28px;}")
        sb.AppendLine(".signatures{display:flex;gap:30px;margin-bottom:24px;}")
        sb.AppendLine(".sig{flex:1;}")
        sb.AppendLine(".sig .lbl{font-weight:700;color:#1e1e50;font-size:11px;margin-bottom:4px;}")
        sb.AppendLine(".sig .box{border:1px solid #b4b4c8;height:80px;}")
        sb.AppendLine(".footer{border-top:2px solid #1e1e50;padding-top:12px;text-align:center;color:#555;font-size:11px;line-height:1.8;}")
        sb.AppendLine("@media print{body{background:none;padding:0;}.page{box-shadow:none;padding:20px;max-width:none;}}")
        sb.AppendLine("</style></head><body><div class=""page"">")

        ' En-tête : nom boutique + titre doc
        sb.AppendLine($"<div class=""header""><h1>{He(info.NomBoutique.ToUpper())}</h1><span class=""motdoc"">BORDEREAU<br>DE LIVRAISON</span></div>")

        ' Deux colonnes : info boutique | info document
        sb.AppendLine("<div class=""two-col""><div class=""boutique-info"">")
        If Not String.IsNullOrWhiteSpace(info.Adresse) Then sb.AppendLine($"<div>{He(info.Adresse)}</div>")
        Dim vp = JoinNonEmpty(" — ", info.Ville, info.Pays)
        If vp <> "" Then sb.AppendLine($"<div>{He(vp)}</div>")
        Dim tel = If(Not String.IsNullOrWhiteSpace(info.Telephone2), info.Telephone & " / " & info.Telephone2, info.Telephone)
        If Not String.IsNullOrWhiteSpace(tel) Then sb.AppendLine($"<div>Tél : {He(tel)}</div>")
        If Not String.IsNullOrWhiteSpace(info.Email) Then sb.AppendLine($"<div>Email : {He(info.Email)}</div>")
        If Not String.IsNullOrWhiteSpace(info.Rccm) Then sb.AppendLine($"<div>RCCM : {He(info.Rccm)}</div>")
        If Not String.IsNullOrWhiteSpace(info.Ifu) Then sb.AppendLine($"<div>IFU : {He(info.Ifu)}</div>")
        sb.AppendLine("</div>")

        sb.AppendLine("<div class=""doc-info"">")
        sb.AppendLine($"<div class=""row""><span class=""lbl"">N° Bordereau :</span><span>{He(NumeroFacture)}</span></div>")
        sb.AppendLine($"<div class=""row""><span class=""lbl"">Date :</span><span>{Date.Now:dd/MM/yyyy}</span></div>")
        sb.AppendLine($"<div class=""row""><span class=""lbl"">Heure :</span><span>{Date.Now:HH:mm}</span></div>")
        If Not String.IsNullOrWhiteSpace(Reference) Then
            sb.AppendLine($"<div class=""row""><span class=""lbl"">Référence :</span><span>{He(Reference)}</span></div>")
        End If
        sb.AppendLine("</div></div>")

        ' Section "Livré à"
        sb.AppendLine("<div class=""client-section"">")
        sb.AppendLine("<span class=""section-title"">LIVRÉ À :</span>")
        If cli IsNot Nothing AndAlso cli.Id > 0 Then
            sb.AppendLine($"<div class=""client-nom"">{He(cli.LibelleClient.ToUpper())}</div>")
            sb.AppendLine("<p>")
            If cli.Type.ToLowerInvariant() = "particulier" AndAlso Not String.IsNullOrWhiteSpace(cli.Societe) Then
                sb.AppendLine($"{He(cli.Societe)}<br>")
            End If
            If Not String.IsNullOrWhiteSpace(cli.Adresse) Then sb.AppendLine($"{He(cli.Adresse)}<br>")
            Dim vpCli = JoinNonEmpty(", ", cli.Ville, cli.Pays)
            If vpCli <> "" Then sb.AppendLine($"{He(vpCli)}<br>")
            If Not String.IsNullOrWhiteSpace(cli.Telephone) Then sb.AppendLine($"Tél : {He(cli.Telephone)}<br>")
            sb.AppendLine("</p>")
        Else
            sb.AppendLine("<div class=""client-nom"">CLIENT DE PASSAGE</div>")
        End If
        sb.AppendLine("</div>")

        ' Tableau : RÉF. | DÉSIGNATION | QTÉ LIVRÉE
        sb.AppendLine("<table><thead><tr>")
        For Each h In {"RÉF.", "DÉSIGNATION", "QTÉ LIVRÉE"}
            sb.AppendLine($"<th>{h}</th>")
        Next
        sb.AppendLine("</tr></thead><tbody>")

        For Each lip In LignesPanier
            Dim nom = He(lip.NomProduit)
            ' 📦 NC (commande spéciale) : marqueur ajouté à la désignation (P2.A)
            If lip.EstCommandeSpeciale Then nom &= " <span style=""color:#7a1e1e;font-weight:700;"">(Sur commande)</span>"
            ' Both the product code and the name are HTML-encoded, and the quantity uses N0 as in
            ' the printed table.
            sb.AppendLine("<tr>" &
                $"<td>{He(lip.CodeProduit)}</td>" &
                $"<td>{nom}</td>" &
                $"<td>{lip.Quantite:N0}</td>" &
                "</tr>")
        Next
        sb.AppendLine("</tbody></table>")

        ' Récap
        Dim nbLignes = LignesPanier.Count
        Dim qteTotale = LignesPanier.Sum(Function(l) l.Quantite)
        ' The non-breaking spaces keep the gap between the two figures, which plain spaces would
        ' collapse in HTML.
        sb.AppendLine($"<div class=""recap"">Nombre d'articles : {nbLignes:N0} &nbsp;&nbsp;&nbsp; Quantité totale : {qteTotale:N0}</div>")

        ' Cases de signature
        sb.AppendLine("<div class=""signatures"">")
        sb.AppendLine("<div class=""sig""><div class=""lbl"">Le livreur</div><div class=""box""></div></div>")
        sb.AppendLine("<div class=""sig""><div class=""lbl"">Le client (nom, date et signature)</div><div class=""box""></div></div>")
        sb.AppendLine("</div>")

        ' Footer
        sb.AppendLine("<div class=""footer"">")
        If Not String.IsNullOrWhiteSpace(info.PiedDePage) Then
            sb.AppendLine($"<div>{He(info.PiedDePage)}</div>")
        End If
        sb.AppendLine("<div>Logiciel BrasavanPrint par PrideLix</div>")
        sb.AppendLine("</div>")
        sb.AppendLine("</div></body></html>")

        IO.File.WriteAllText(chemin, sb.ToString(), Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' HTML-encodes text placed in the page, so characters such as &lt; and &amp; in shop or client
    ''' data display literally instead of being read as markup.
    ''' </summary>
    Private Shared Function He(s As String) As String
        Return System.Net.WebUtility.HtmlEncode(s)
    End Function

    ''' <summary>
    ''' Joins only the non-blank parts: ("X", "") gives "X" and two blanks give "", which callers
    ''' test to skip the line.
    ''' </summary>
    Private Shared Function JoinNonEmpty(sep As String, ParamArray parts As String()) As String
        Return String.Join(sep, parts.Where(Function(s) Not String.IsNullOrWhiteSpace(s)))
    End Function

    ' ── Pont QR code facture (P1.4) ──────────────────────────────────────

    ''' <summary>Nettoie une valeur IFU (retire le préfixe « IFU : » s'il est inclus).</summary>
    Private Shared Function NettoyerIfu(valeur As String) As String
        If String.IsNullOrWhiteSpace(valeur) Then Return ""
        ' Trims the value, then strips a leading "IFU" label with optional spaces and colon in any
        ' casing, so "IFU : 123" and "ifu123" both become "123".
        Return Regex.Replace(valeur.Trim(), "^IFU\s*:?\s*", "", RegexOptions.IgnoreCase)
    End Function

    ''' <summary>
    ''' Construit le payload textuel du QR code facture :
    ''' « FACTURE-CERT|N°:... |DATE:...|IFU-E:...|IFU-C:...|TTC:... ».
    ''' </summary>
    Private Function ContenuQrFacture(b As BoutiqueInfo, c As ClientInfo) As String
        ' The payload is built as pipe-separated fields in a fixed order. The client IFU field is
        ' present only for a registered client with a non-blank IFU, so fields cannot be read by
        ' position.
        Dim sb As New System.Text.StringBuilder()
        sb.Append("FACTURE-CERT")
        sb.Append("|N°:").Append(NumeroFacture)
        ' The timestamp is read separately from the date drawn on the page, at QR generation time,
        ' in a sortable year-first form.
        sb.Append("|DATE:").Append(Date.Now.ToString("yyyy-MM-dd'T'HH:mm:ss"))

        Dim ifuE = NettoyerIfu(b.Ifu)
        ' A missing shop IFU is written as "—", so the IFU-E field is always present.
        sb.Append("|IFU-E:").Append(If(String.IsNullOrWhiteSpace(ifuE), "—", ifuE))

        If c IsNot Nothing AndAlso c.Id > 0 Then
            Dim ifuC = NettoyerIfu(c.Ifu)
            If Not String.IsNullOrWhiteSpace(ifuC) Then
                sb.Append("|IFU-C:").Append(ifuC)
            End If
        End If

        ' The "0" format rounds to a whole number without group separators, so 15000.6 becomes
        ' "15001".
        sb.Append("|TTC:").Append(TotalTTC.ToString("0"))
        Return sb.ToString()
    End Function

    ''' <summary>Génère le bitmap QR code pour la facture.</summary>
    Private Function GenererQrFacture(b As BoutiqueInfo, c As ClientInfo, pixelsParModule As Integer) As System.Drawing.Bitmap
        ' A new QR code is generated on every call at error-correction level Q, which still reads
        ' with roughly a quarter of the symbol damaged.
        Dim generator As New QRCodeGenerator()
        Dim data = generator.CreateQrCode(ContenuQrFacture(b, c), QRCodeGenerator.ECCLevel.Q)
        ' GetGraphic draws each module as pixelsParModule pixels and adds quiet zones, so the
        ' bitmap grows with the payload length. Callers scale it to a fixed square and dispose it.
        Dim codeQr As New QRCode(data)
        ' Couleurs sobres : anthracite sur blanc (cohérent avec l'en-tête de facture)
        Return codeQr.GetGraphic(pixelsParModule,
                                 System.Drawing.Color.FromArgb(20, 30, 60),
                                 System.Drawing.Color.White,
                                 drawQuietZones:=True)
    End Function
End Class
