' Drives the quote screen hosted by Form1, opened through a menu click and driven by clicks on its
' buttons after a grid row is selected. Dialogs built in code are reached by type and text prefix.
' Stored totals and statuses are checked after each action. Conversion and print dialogs are
' answered by handlers given to dlg.Fenetre before the click, and the printed PDF is read back as
' text. Several helpers are shared with other test classes.
Imports System.Reflection

''' <summary>Devis → FrmDevis, ouvert depuis le menu de Form1 : créer, modifier, envoyer, imprimer, convertir, supprimer.</summary>
Public Class DevisTests

    ''' <summary>Form1 as after login: clicks the menu button and returns the screen hosted in PnlContent.</summary>
    Friend Shared Function Ecran(Of T As Form)(main As Form1, bouton As Button) As T
        ' PerformClick only raises Click on a button that can be selected, which needs the form
        ' shown.
        main.Show()
        bouton.PerformClick()
        Application.DoEvents()
        ' The hosted screen is read from the panel's Tag rather than from its Controls.
        Return DirectCast(main.PnlContent.Tag, T)
    End Function

    ''' <summary>The first control of that type whose text starts so, at any depth (dialogs built in code name none).</summary>
    Friend Shared Function Trouver(Of T As Control)(parent As Control, Optional debut As String = "") As T
        ' Depth-first: a control is tested before its children, so the outermost match in Controls
        ' order wins. With the default empty prefix any control of type T matches, and Nothing
        ' comes back when none does.
        For Each c As Control In parent.Controls
            If TypeOf c Is T AndAlso c.Text.StartsWith(debut) Then Return DirectCast(c, T)
            Dim r = Trouver(Of T)(c, debut)
            If r IsNot Nothing Then Return r
        Next
        Return Nothing
    End Function

    ''' <summary>Selects the grid row whose column holds that value, as a click on it does.</summary>
    Friend Shared Sub Selectionner(dgv As DataGridView, colonne As String, valeur As Object)
        ' Values are compared as text, so an Integer id matches whatever numeric type the cell
        ' holds; First throws when no row matches.
        Dim ligne = dgv.Rows.Cast(Of DataGridViewRow)().First(Function(r) r.Cells(colonne).Value.ToString() = valeur.ToString())
        ' Making a visible cell current selects its row; a hidden column's cell can't be made
        ' current.
        dgv.CurrentCell = ligne.Cells.Cast(Of DataGridViewCell)().First(Function(c) c.Visible)
    End Sub

    ''' <summary>An article at 18 % VAT; returns its code.</summary>
    Friend Shared Function ProduitTva(prix As Decimal, stock As Decimal) As String
        Dim code = "DV-" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim id = CreerProduit(code, prix, stock)
        Exec("UPDATE produits SET taux_tva = 18 WHERE id_produit = @p", LocalDB.P("@p", id))
        Return code
    End Function

    ''' <summary>Types the product, the quantity and the discount, then saves; returns the new quote's id.</summary>
    Private Shared Function Saisir(frm As FrmDevis, code As String, qte As Decimal, remise As String) As Integer
        Champ(Of TextBox)(frm, "txtProduit").Text = code
        Champ(Of NumericUpDown)(frm, "nudQte").Value = qte
        Champ(Of Button)(frm, "btnAjouterLigne").PerformClick()
        Champ(Of TextBox)(frm, "txtRemise").Text = remise
        Champ(Of Button)(frm, "btnEnregistrer").PerformClick()
        ' The highest id is taken as the quote just saved.
        Return CInt(Scalar("SELECT MAX(id_devis) FROM devis"))
    End Function

    Private Shared Function Devis(id As Integer) As DataRow
        Return LocalDB.ExecDataTable("SELECT * FROM devis WHERE id_devis = @id", LocalDB.P("@id", id)).Rows(0)
    End Function

    ' 2 × 1 500 à 18 % = 3 540 TTC, moins 40 de remise ; puis une ligne de plus, l'envoi et l'impression.
    <Fact>
    Public Sub Devis_CreeModifieEnvoyeEtImprime()
        PreparerBase()
        Dim code = ProduitTva(1500, 10)
        Using dlg As New DialoguesAuto, main As New Form1()
            Dim frm = Ecran(Of FrmDevis)(main, main.btnMenuDevis)
            Dim id = Saisir(frm, code, 2, "40")
            Dim d = Devis(id)
            ' 2 × 1 500 = 3 000 HT; 18 % gives 540, so 3 540 TTC, less the 40 discount, leaves 3
            ' 500.
            Assert.Equal({3000D, 540D, 3500D, 40D}, {CDec(d("montant_ht")), CDec(d("montant_tva")), CDec(d("montant_ttc")), CDec(d("remise"))})
            Assert.Equal("brouillon", d("statut"))

            Dim dgv = Champ(Of DataGridView)(frm, "dgvDevis")
            Selectionner(dgv, "id_devis", id)
            Champ(Of Button)(frm, "btnModifier").PerformClick()
            Champ(Of TextBox)(frm, "txtProduit").Text = code
            Champ(Of Button)(frm, "btnAjouterLigne").PerformClick()
            Champ(Of Button)(frm, "btnEnregistrer").PerformClick()
            ' The added line has quantity 1: 1 500 + 270 VAT = 1 770, and 3 500 + 1 770 = 5 270
            ' with the discount kept.
            Assert.Equal(5270D, CDec(Devis(id)("montant_ttc")))
            ' The active lines hold quantity 2 from the first save and 1 from the edit, which
            ' SQLite renders as reals.
            Assert.Equal("2.0/1.0", CStr(Scalar("SELECT group_concat(quantite, '/') FROM lignes_devis WHERE id_devis = @id AND is_deleted = 0", LocalDB.P("@id", id))))

            Selectionner(dgv, "id_devis", id)
            Champ(Of Button)(frm, "btnEnvoye").PerformClick()
            Assert.Equal("envoyé", Devis(id)("statut"))

            ' Taken before printing; PdfImprime accepts a file written up to one second earlier.
            Dim avant = Now
            ' The preview window has its Imprimer button clicked and then closes; any other window
            ' gets its OK button clicked.
            dlg.Fenetre = Sub(f)
                              If TypeOf f Is FrmFactureA4 Then
                                  f.BeginInvoke(Sub()
                                                    Trouver(Of Button)(f, "Imprimer").PerformClick()
                                                    f.Close()
                                                End Sub)
                              Else
                                  f.BeginInvoke(Sub() Trouver(Of Button)(f, "OK").PerformClick())
                              End If
                          End Sub
            Selectionner(dgv, "id_devis", id)
            Champ(Of Button)(frm, "btnImprimer").PerformClick()
            ' Mono's printing graphics drop the text laid out in rectangles (number, lines,
            ' totals); the text drawn at a point reaches the PDF.
            Assert.Contains("DEVIS POUR", PdfImprime(avant))
            Assert.Contains(dlg.Messages, Function(m) m.StartsWith("Devis envoyé à l'imprimante"))
        End Using
    End Sub

    ' Conversion au comptant : facture payée du montant net, stock sorti ; une seconde conversion
    ' est refusée ; la suppression du devis laisse la facture.
    <Fact>
    Public Sub Conversion_CreeLaFacturePayee_PuisSuppressionDuDevis()
        PreparerBase()
        Dim code = ProduitTva(1000, 5)
        Using dlg As New DialoguesAuto, main As New Form1()
            Dim frm = Ecran(Of FrmDevis)(main, main.btnMenuDevis)
            Dim id = Saisir(frm, code, 3, "40")
            ' The conversion dialog is answered by clicking its invoice-creation button.
            dlg.Fenetre = Sub(f) f.BeginInvoke(Sub() Trouver(Of Button)(f, "✔  Créer la facture").PerformClick())
            Dim dgv = Champ(Of DataGridView)(frm, "dgvDevis")
            Selectionner(dgv, "id_devis", id)
            Champ(Of Button)(frm, "btnConvertir").PerformClick()

            Dim d = Devis(id)
            Assert.Equal("accepté", d("statut"))
            Dim fac = LocalDB.ExecDataTable("SELECT f.*, (SELECT SUM(montant) FROM paiements WHERE id_facture = f.id_facture) AS paye FROM factures f WHERE id_facture = @id",
                                          LocalDB.P("@id", d("id_facture"))).Rows(0)
            ' 3 × 1 000 = 3 000, plus 540 VAT gives 3 540, less 40 gives 3 500, paid in full.
            Assert.Equal({3500D, 40D, 3500D}, {CDec(fac("montant_ttc")), CDec(fac("remise")), CDec(fac("paye"))})
            Assert.Equal("payée", fac("statut"))
            ' Stock of 5 less the 3 converted units.
            Assert.Equal(2D, CDec(Scalar("SELECT stock_actuel FROM produits WHERE code_produit = @c", LocalDB.P("@c", code))))

            Selectionner(dgv, "id_devis", id)
            Champ(Of Button)(frm, "btnConvertir").PerformClick()
            ' A second attempt on the same quote must be refused with a message.
            Assert.Contains("Ce devis a déjà été converti en facture.", dlg.Messages)

            Selectionner(dgv, "id_devis", id)
            Champ(Of Button)(frm, "btnSupprimer").PerformClick()
            Assert.Equal(1L, CLng(Devis(id)("is_deleted")))
            ' The quote is only flagged as deleted, and its invoice remains active.
            Assert.Equal(0L, CLng(Scalar("SELECT is_deleted FROM factures WHERE id_facture = @id", LocalDB.P("@id", d("id_facture")))))
        End Using
    End Sub

    <Fact>
    Public Sub Conversion_RefuseeSiLeStockNeSuffitPlus()
        PreparerBase()
        Dim code = ProduitTva(1000, 5)
        Using dlg As New DialoguesAuto, main As New Form1()
            Dim frm = Ecran(Of FrmDevis)(main, main.btnMenuDevis)
            Dim id = Saisir(frm, code, 3, "0")
            ' Stock drops below the quote's 3 units after the quote is saved, so only the
            ' conversion meets the shortage.
            Exec("UPDATE produits SET stock_actuel = 2 WHERE code_produit = @c", LocalDB.P("@c", code))
            Selectionner(Champ(Of DataGridView)(frm, "dgvDevis"), "id_devis", id)
            Champ(Of Button)(frm, "btnConvertir").PerformClick()
            Assert.Contains(dlg.Messages, Function(m) m.StartsWith("Stock insuffisant"))
            ' No invoice is linked when the conversion fails.
            Assert.True(Devis(id).IsNull("id_facture"))
        End Using
    End Sub

    ''' <summary>The text of the newest PDF that the printer stand-in wrote since that moment (waits for it).</summary>
    Friend Shared Function PdfImprime(depuis As Date) As String
        ' Polls the PDF folder under the user profile every 200 ms for up to 20 seconds, taking
        ' the most recently written file from one second before depuis onward.
        Dim dossier = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
        Dim fin = Now.AddSeconds(20)
        Do While Now < fin
            Dim pdf = If(IO.Directory.Exists(dossier), IO.Directory.GetFiles(dossier, "*.pdf").OrderByDescending(Function(p) IO.File.GetLastWriteTime(p)).
                                                       FirstOrDefault(Function(p) IO.File.GetLastWriteTime(p) >= depuis.AddSeconds(-1)), Nothing)
            If pdf IsNot Nothing Then
                ' Gives the writer time to finish the file before it is read.
                Threading.Thread.Sleep(500)
                ' pdftotext with - as its output writes the text to standard output, which is read
                ' in full here.
                Using p = Process.Start(New ProcessStartInfo("pdftotext", $"""{pdf}"" -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
                    Return p.StandardOutput.ReadToEnd()
                End Using
            End If
            Threading.Thread.Sleep(200)
        Loop
        ' Empty when no PDF appeared in time.
        Return ""
    End Function

End Class
