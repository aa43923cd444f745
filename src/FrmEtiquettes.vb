Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports QRCoder

''' <summary>
''' Lists the active products loaded from the database in a grid, filters them by code or name, and
''' renders a label bitmap for the selected row as either a QR code or a Code 128 Set B barcode
''' drawn bar by bar. A row selection and both type radio buttons all lead to GenererPreview, which
''' keeps the one current bitmap in _bmpPreview. Saving and printing only read that bitmap. The
''' save-all button instead re-renders every loaded row into new bitmaps that it disposes itself.
''' The selected code and name fields must be set before GenererPreview runs, because it reads them
''' and not the grid.
''' </summary>
Public Class FrmEtiquettes

    ''' <summary>
    ''' Holds every loaded row. Search filtering only changes its DefaultView, so the save-all loop
    ''' still sees all rows.
    ''' </summary>
    Private _produits As New DataTable
    ''' <summary>
    ''' The form owns this bitmap: the PictureBox shows this same object, and it is disposed when
    ''' replaced or when the form closes.
    ''' </summary>
    Private _bmpPreview As Bitmap = Nothing
    ''' <summary>
    ''' Trimmed code of the selected row. While it is blank, preview generation and the radio
    ''' handler do nothing.
    ''' </summary>
    Private _codeProduitSelectionne As String = ""
    Private _nomProduitSelectionne As String = ""

    Private Sub FrmEtiquettes_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ChargerProduits()
    End Sub

    Private Sub ChargerProduits()
        Try
            ' Only rows with actif = 1 and is_deleted = 0 are loaded, ordered by name. A Nothing
            ' result is swapped for an empty table so later handlers never get a null _produits.
            _produits = DBConfig.ExecDataTable(
                "SELECT code_produit, nom_produit, stock_actuel, prix_vente FROM produits WHERE actif = 1 AND is_deleted = 0 ORDER BY nom_produit", Nothing)
            If _produits Is Nothing Then _produits = New DataTable

            ' DataGridView
            dgvProduits.DataSource = Nothing
            ' Clearing DataSource first makes the grid rebuild its columns from the new table, so
            ' the column renames below find columns named after the query's fields.
            dgvProduits.DataSource = _produits
            dgvProduits.Columns("code_produit").HeaderText = "Code"
            dgvProduits.Columns("nom_produit").HeaderText = "Nom du produit"
            dgvProduits.Columns("stock_actuel").HeaderText = "Stock"
            dgvProduits.Columns("prix_vente").HeaderText = "Prix"
            dgvProduits.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            ' This count is set only here, so it shows the full loaded total even while a search
            ' filter hides rows.
            lblCompteur.Text = $"{_produits.Rows.Count} produit(s)"
        Catch ex As Exception
            MessageBox.Show("Erreur chargement produits : " & ex.Message, "Erreur",
                MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' ===== SÉLECTION D'UN PRODUIT =====
    Private Sub dgvProduits_SelectionChanged(sender As Object, e As EventArgs) Handles dgvProduits.SelectionChanged
        ' SelectionChanged can fire with no row selected, for example while the DataSource is
        ' reset, so the handler ignores that case.
        If dgvProduits.SelectedRows.Count = 0 Then Return
        Dim row = dgvProduits.SelectedRows(0)
        ' A DBNull cell gives an empty string and a Nothing value stays Nothing. GenererPreview
        ' treats both as blank.
        _codeProduitSelectionne = row.Cells("code_produit").Value?.ToString().Trim()
        _nomProduitSelectionne = row.Cells("nom_produit").Value?.ToString().Trim()
        lblProduitSelectionne.Text = _nomProduitSelectionne
        GenererPreview()
    End Sub

    Private Sub GenererPreview()
        ' With a blank code it returns before disposing anything, so the previous bitmap and
        ' button states stay as they were.
        If String.IsNullOrWhiteSpace(_codeProduitSelectionne) Then Return
        ' The old bitmap is disposed before a new one is made. The PictureBox lets go of it first,
        ' as a warning below lets the preview repaint.
        picPreview.Image = Nothing
        _bmpPreview?.Dispose() : _bmpPreview = Nothing

        If rbQRCode.Checked Then
            _bmpPreview = GenererEtiquetteQR(_codeProduitSelectionne, _nomProduitSelectionne)
        Else
            _bmpPreview = GenererEtiquetteCode128(_codeProduitSelectionne, _nomProduitSelectionne)
        End If

        ' If the barcode encoder rejected the code, _bmpPreview is Nothing here and the preview is
        ' blanked. The save and print handlers then return early.
        picPreview.Image = _bmpPreview
        picPreview.SizeMode = PictureBoxSizeMode.Zoom
        btnEnregistrer.Enabled = True
        btnImprimer.Enabled = True
    End Sub

    ' ===== ÉTIQUETTE QR CODE =====
    Private Function GenererEtiquetteQR(code As String, nom As String) As Bitmap
        ' The label is 400 x 460 px: a 48 px header, a 300 px QR square starting at y = 56, the
        ' name band at 362–406, the code at 408–438 and a rule at y = 442.
        Dim largeur = 400
        Dim hauteur = 460

        Dim bmp As New Bitmap(largeur, hauteur, PixelFormat.Format32bppArgb)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            g.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
            g.Clear(Color.White)

            ' Bordure
            Using pen As New Pen(Color.FromArgb(20, 30, 60), 3)
                g.DrawRectangle(pen, 2, 2, largeur - 4, hauteur - 4)
            End Using

            ' En-tête bleu foncé
            Dim rectHeader = New Rectangle(3, 3, largeur - 6, 48)
            Using brushHeader As New SolidBrush(Color.FromArgb(20, 30, 60))
                g.FillRectangle(brushHeader, rectHeader)
            End Using
            Using fntHeader As New Font("Segoe UI", 14, FontStyle.Bold)
                g.DrawString("BrasavanPrint", fntHeader, Brushes.White, rectHeader,
                    New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center})
            End Using

            ' Générer le QR code
            Dim qrGen As New QRCodeGenerator()
            ' ECC level Q lets the symbol survive some damage, at the cost of more modules than
            ' the lower levels.
            Dim qrData = qrGen.CreateQrCode(code, QRCodeGenerator.ECCLevel.Q)
            Dim qrCode As New QRCode(qrData)
            ' 9 px per module with quiet zones drawn. The result is then scaled into a fixed 300
            ' px square, so longer codes with more modules become denser, not larger.
            Dim qrBmp = qrCode.GetGraphic(9, Color.FromArgb(20, 30, 60), Color.White, True)

            ' Centrer le QR code
            Dim qrCenterX = (largeur - 300) \ 2
            ' The x offset (400 − 300) \ 2 = 50 centres the 300 px square horizontally.
            g.DrawImage(qrBmp, qrCenterX, 56, 300, 300)
            qrBmp.Dispose()

            ' Nom produit
            Using fntNom As New Font("Segoe UI", 10, FontStyle.Bold)
                ' The name is word-wrapped and centred inside a 380 x 44 box. Text that does not
                ' fit is clipped by the rectangle.
                Dim rectNom = New RectangleF(10, 362, largeur - 20, 44)
                Dim sf = New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                g.DrawString(nom, fntNom, New SolidBrush(Color.FromArgb(20, 30, 60)), rectNom, sf)
            End Using

            ' Code (texte)
            Using fntCode As New Font("Courier New", 13, FontStyle.Bold)
                Dim rectCode = New RectangleF(10, 408, largeur - 20, 30)
                Dim sf = New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                g.DrawString(code, fntCode, New SolidBrush(Color.FromArgb(67, 97, 238)), rectCode, sf)
            End Using

            ' Ligne déco
            Using penLine As New Pen(Color.FromArgb(67, 97, 238), 2)
                g.DrawLine(penLine, 20, 442, largeur - 20, 442)
            End Using
        End Using
        Return bmp
    End Function

    ' ===== ÉTIQUETTE CODE128 -BARRES VERTICALES =====
    Private Function GenererEtiquetteCode128(code As String, nom As String) As Bitmap
        ' Encoder le code en segments binaires manuellement (Code 128 Set B)
        Dim barres = EncoderCode128(code)
        ' A code with a character outside ASCII 32–126 yields Nothing. The user is warned, and
        ' callers must handle a Nothing bitmap, which the save-all loop counts as an error.
        If barres Is Nothing Then
            MessageBox.Show("Le code contient des caractères non supportés par Code128.",
                "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return Nothing
        End If

        ' Layout is 400 x 300 px: a 38 px header, the name at 46–80, bars at 84–204, the code text
        ' at 212–240 and an instruction line at 248–272.
        Dim largeurImage = 400
        Dim hauteurImage = 300

        Dim bmp As New Bitmap(largeurImage, hauteurImage, PixelFormat.Format32bppArgb)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
            g.Clear(Color.White)

            ' Bordure
            Using pen As New Pen(Color.FromArgb(20, 30, 60), 3)
                g.DrawRectangle(pen, 2, 2, largeurImage - 4, hauteurImage - 4)
            End Using

            ' En-tête
            Dim rectHeader = New Rectangle(3, 3, largeurImage - 6, 38)
            Using brushHeader As New SolidBrush(Color.FromArgb(20, 30, 60))
                g.FillRectangle(brushHeader, rectHeader)
            End Using
            Using fntHeader As New Font("Segoe UI", 11, FontStyle.Bold)
                g.DrawString("BrasavanPrint", fntHeader, Brushes.White, rectHeader,
                    New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center})
            End Using

            ' Nom produit
            Using fntNom As New Font("Segoe UI", 9, FontStyle.Bold)
                Dim rectNom = New RectangleF(10, 46, largeurImage - 20, 34)
                Dim sf = New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                g.DrawString(nom, fntNom, New SolidBrush(Color.FromArgb(20, 30, 60)), rectNom, sf)
            End Using

            ' Barres verticales
            Dim hBarres As Integer = 120
            Dim yBarres As Integer = 84
            ' The bars span 400 − 60 = 340 px starting at x = 30. For a 55-entry pattern list each
            ' entry is 340 / 55 ≈ 6.18 px wide.
            Dim largeurZone As Double = largeurImage - 60
            Dim largeurBarre = largeurZone / barres.Count
            Dim xPos As Double = 30

            For Each estNoir As Boolean In barres
                ' Each left edge is rounded from the running Double position, so rounding error
                ' does not build up across the row. Every entry is at least 1 px wide.
                Dim rectBarre = New Rectangle(CInt(xPos), yBarres, Math.Max(1, CInt(largeurBarre)), hBarres)
                ' White entries are skipped, not painted, because the background is already
                ' cleared to white.
                If estNoir Then
                    g.FillRectangle(Brushes.Black, rectBarre)
                End If
                xPos += largeurBarre
            Next

            ' Code en texte
            Using fntCode As New Font("Courier New", 12, FontStyle.Bold)
                Dim rectCode = New RectangleF(10, hauteurImage - 88, largeurImage - 20, 28)
                Dim sf = New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                g.DrawString(code, fntCode, New SolidBrush(Color.FromArgb(20, 30, 60)), rectCode, sf)
            End Using

            ' Instructions
            Using fntInfo As New Font("Segoe UI", 7.5F)
                Dim rectInfo = New RectangleF(10, hauteurImage - 52, largeurImage - 20, 24)
                Dim sf2 = New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                g.DrawString("Scanner avec lecteur code-barres ou téléphone", fntInfo, Brushes.Gray, rectInfo, sf2)
            End Using
        End Using
        Return bmp
    End Function

    ' ===== ENCODEUR CODE128 SIMPLIFIÉ SET B =====
    ' Supporte les caractères ASCII 32-126 (chiffres, lettres majuscules/minuscules, symboles courants)
    Private Function EncoderCode128(texte As String) As List(Of Boolean)
        ' Patterns Code128 (valeurs 0 à 106) - largeurs des barres et des espaces
        Dim patterns As Integer(,) = New Integer(,) {
            {2,1,2,2,2,2}, {2,2,2,1,2,2}, {2,2,2,2,2,1}, {1,2,1,2,2,3}, {1,2,1,3,2,2},
            {1,3,1,2,2,2}, {1,2,2,2,1,3}, {1,2,2,3,1,2}, {1,3,2,2,1,2}, {2,2,1,2,1,3},
            {2,2,1,3,1,2}, {2,3,1,2,1,2}, {1,1,2,2,3,2}, {1,2,2,1,3,2}, {1,2,2,2,3,1},
            {1,1,3,2,2,2}, {1,2,3,1,2,2}, {1,2,3,2,2,1}, {2,2,3,2,1,1}, {2,2,1,1,3,2},
            {2,2,1,2,3,1}, {2,1,3,2,1,2}, {2,2,3,1,1,2}, {3,1,2,1,3,1}, {3,1,1,2,2,2},
            {3,2,1,1,2,2}, {3,2,1,2,2,1}, {3,1,2,2,1,2}, {3,2,2,1,1,2}, {3,2,2,2,1,1},
            {2,1,2,1,2,3}, {2,1,2,3,2,1}, {2,3,2,1,2,1}, {1,1,1,3,2,3}, {1,3,1,1,2,3},
            {1,3,1,3,2,1}, {1,1,2,3,1,3}, {1,3,2,1,1,3}, {1,3,2,3,1,1}, {2,1,1,3,1,3},
            {2,3,1,1,1,3}, {2,3,1,3,1,1}, {1,1,2,1,3,3}, {1,1,2,3,3,1}, {1,3,2,1,3,1},
            {1,1,3,1,2,3}, {1,1,3,3,2,1}, {1,3,3,1,2,1}, {3,1,3,1,2,1}, {2,1,1,3,3,1},
            {2,3,1,1,3,1}, {2,1,3,1,1,3}, {2,1,3,3,1,1}, {2,1,3,1,3,1}, {3,1,1,1,2,3},
            {3,1,1,3,2,1}, {3,3,1,1,2,1}, {3,1,2,1,1,3}, {3,1,2,3,1,1}, {3,3,2,1,1,1},
            {3,1,4,1,1,1}, {2,2,1,4,1,1}, {4,3,1,1,1,1}, {1,1,1,2,2,4}, {1,1,1,4,2,2},
            {1,2,1,1,2,4}, {1,2,1,4,2,1}, {1,4,1,1,2,2}, {1,4,1,2,2,1}, {1,1,2,2,1,4},
            {1,1,2,4,1,2}, {1,2,2,1,1,4}, {1,2,2,4,1,1}, {1,4,2,1,1,2}, {1,4,2,2,1,1},
            {2,4,1,2,1,1}, {2,2,1,1,1,4}, {4,1,3,1,1,1}, {2,4,1,1,1,2}, {1,3,4,1,1,1},
            {1,1,1,2,4,2}, {1,2,1,1,4,2}, {1,2,1,2,4,1}, {1,1,4,2,1,2}, {1,2,4,1,1,2},
            {1,2,4,2,1,1}, {4,1,1,2,1,2}, {4,2,1,1,1,2}, {4,2,1,2,1,1}, {2,1,2,1,4,1},
            {2,1,4,1,2,1}, {4,1,2,1,2,1}, {1,1,1,1,4,3}, {1,1,1,3,4,1}, {1,3,1,1,4,1},
            {1,1,4,1,1,3}, {1,1,4,3,1,1}, {4,1,1,1,1,3}, {4,1,1,3,1,1}, {1,1,3,1,4,1},
            {1,1,4,1,3,1}, {3,1,1,1,4,1}, {4,1,1,1,3,1}, {2,1,1,4,1,2}, {2,1,1,2,1,4},
            {2,1,1,2,3,2}, {2,3,3,1,1,1}
        }

        ' The symbol list is Start B (104), one value per character, the check value and Stop
        ' (106). Each value indexes a row of six alternating bar/space widths in the table.
        Dim symbols As New List(Of Integer)
        symbols.Add(104) ' Start Code B

        ' The checksum starts with the start value at weight 1. Each character adds its value
        ' times its 1-based position, e.g. "AB": 104 + 33·1 + 34·2 = 205, and 205 Mod 103 = 102.
        Dim checksum = 104
        For i = 0 To texte.Length - 1
            Dim c = Asc(texte(i))
            ' Asc uses the system code page, so characters outside 32–126 in that page abort the
            ' whole encoding and return Nothing instead of being skipped.
            If c < 32 OrElse c > 126 Then Return Nothing
            ' In Set B the symbol value is the character code minus 32, e.g. "A" (65) → 33.
            Dim v = c - 32
            symbols.Add(v)
            checksum += v * (i + 1)
        Next

        symbols.Add(checksum Mod 103) ' Check character
        symbols.Add(106) ' Stop

        ' Convertir en pixels : true = noir, false = blanc
        Dim result As New List(Of Boolean)
        ' The colour starts on a bar and flips after every width. Each row has six widths, so
        ' every symbol again begins with a bar.
        Dim estNoir As Boolean = True
        For Each sym In symbols
            For j = 0 To 5
                Dim largeur = patterns(sym, j)
                For k = 1 To largeur
                    result.Add(estNoir)
                Next
                estNoir = Not estNoir
            Next
        Next
        ' Le Stop (2331112) a sept largeurs : sa dernière barre, large de 2, termine le code.
        result.Add(True) : result.Add(True)

        Return result
    End Function

    ' ===== BOUTONS =====
    Private Sub rbQRCode_CheckedChanged(sender As Object, e As EventArgs) Handles rbQRCode.CheckedChanged, rbCode128.CheckedChanged
        ' This handles both buttons. One switch fires CheckedChanged on each of them, so the
        ' preview is regenerated twice.
        If Not String.IsNullOrWhiteSpace(_codeProduitSelectionne) Then GenererPreview()
    End Sub

    Private Sub btnEnregistrer_Click(sender As Object, e As EventArgs) Handles btnEnregistrer.Click
        If _bmpPreview Is Nothing Then Return
        Using sfd As New SaveFileDialog()
            sfd.Title = "Enregistrer l'étiquette"
            sfd.Filter = "Image PNG (*.png)|*.png"
            ' Slashes are replaced so the code cannot be read as a folder separator in the
            ' suggested name.
            sfd.FileName = $"Etiquette_{_codeProduitSelectionne}".Replace("/", "-").Replace("\", "-")
            If sfd.ShowDialog() = DialogResult.OK Then
                Try
                    _bmpPreview.Save(sfd.FileName, ImageFormat.Png)
                    MessageBox.Show($"Étiquette enregistrée :{vbCrLf}{sfd.FileName}" &
                        $"{vbCrLf}{vbCrLf}Imprimez ce fichier et collez-le sur le produit.",
                        "Sauvegarde OK", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Catch ex As Exception
                    MessageBox.Show("Erreur : " & ex.Message, "Erreur",
                        MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        End Using
    End Sub

    Private Sub btnEnregistrerTous_Click(sender As Object, e As EventArgs) Handles btnEnregistrerTous.Click
        Using fbd As New FolderBrowserDialog()
            fbd.Description = "Choisir le dossier où enregistrer toutes les étiquettes"
            If fbd.ShowDialog() <> DialogResult.OK Then Return

            Dim dossier As String = fbd.SelectedPath
            ' The type is read once for the file prefix, but the label type is read again for each
            ' row in the loop.
            Dim prefixeType As String = If(rbQRCode.Checked, "QR", "Code128")
            Dim compteur As Integer = 0
            Dim erreurs As Integer = 0

            ' This iterates the underlying rows, not the filtered view, so every loaded product is
            ' exported whatever the search box holds.
            For Each row As DataRow In _produits.Rows
                Dim code As String = row("code_produit").ToString().Trim()
                Dim nom As String = row("nom_produit").ToString().Trim()
                Try
                    ' A code the barcode encoder rejects shows its warning box for each such
                    ' product during the batch.
                    Dim bmp As Bitmap = If(rbQRCode.Checked,
                        GenererEtiquetteQR(code, nom),
                        GenererEtiquetteCode128(code, nom))
                    If bmp IsNot Nothing Then
                        ' Only "/" is replaced here. Two rows whose codes give the same name write
                        ' the same path, and the later save replaces the earlier file.
                        Dim chemin As String = IO.Path.Combine(dossier, $"Etiquette_{prefixeType}_{code.Replace("/", "-")}.png")
                        bmp.Save(chemin, ImageFormat.Png)
                        bmp.Dispose()
                        compteur += 1
                    Else
                        erreurs += 1
                    End If
                Catch
                    ' Any exception, such as a write failure, only increments the error count and
                    ' the loop continues with the next row.
                    erreurs += 1
                End Try
            Next

            Dim msg As String = $"{compteur} étiquette(s) générée(s) dans :{vbCrLf}{dossier}"
            If erreurs > 0 Then msg &= $"{vbCrLf}({erreurs} erreur(s))"
            MessageBox.Show(msg, "Génération terminée", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Using
    End Sub

    Private Sub btnImprimer_Click(sender As Object, e As EventArgs) Handles btnImprimer.Click
        If _bmpPreview Is Nothing Then Return
        Dim pd As New PrintDocument()
        ' The lambda reads _bmpPreview when the page prints, not when the handler is attached.
        AddHandler pd.PrintPage, Sub(s, args)
            ' With the default page units of hundredths of an inch, this puts the label about 2 x
            ' 2.3 inches at the top-left margin.
            args.Graphics.DrawImage(_bmpPreview, 10, 10, 200, 230)
        End Sub
        If (New PrintDialog() With {.Document = pd}).ShowDialog() = DialogResult.OK Then pd.Print()
    End Sub

    Private Sub btnFermer_Click(sender As Object, e As EventArgs) Handles btnFermer.Click
        Me.Close()
    End Sub

    ' ===== RECHERCHE =====
    Private Sub txtRecherche_TextChanged(sender As Object, e As EventArgs) Handles txtRecherche.TextChanged
        Dim recherche As String = txtRecherche.Text.Trim()
        If String.IsNullOrEmpty(recherche) Then
            ' An empty filter string removes filtering, so the grid shows every loaded row again.
            _produits.DefaultView.RowFilter = ""
            Return
        End If
        Dim motif As String = EchapperFiltre(recherche)
        ' The pattern is wrapped in % on both sides, so it matches the text anywhere in either
        ' column, e.g. "vis" matches "Tournevis".
        _produits.DefaultView.RowFilter = $"code_produit LIKE '%{motif}%' OR nom_produit LIKE '%{motif}%'"
    End Sub

    ' Échappe les apostrophes et les caractères spéciaux du LIKE d'un filtre DataView
    Private Shared Function EchapperFiltre(valeur As String) As String
        ' LIKE wildcard and bracket characters are wrapped in brackets to be matched literally,
        ' and quotes are doubled, e.g. 50%' → 50[%]''.
        Dim sb As New System.Text.StringBuilder()
        For Each ch As Char In valeur
            Select Case ch
                Case "["c, "]"c, "*"c, "%"c
                    sb.Append("["c).Append(ch).Append("]"c)
                Case "'"c
                    sb.Append("''")
                Case Else
                    sb.Append(ch)
            End Select
        Next
        Return sb.ToString()
    End Function

    Private Sub FrmEtiquettes_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' Releases the last preview bitmap. Earlier ones were already disposed by GenererPreview
        ' when they were replaced.
        _bmpPreview?.Dispose()
    End Sub
End Class
