' Tests drive the logged-in Form1 to the home screen and check what it shows. Each check reads a
' counter before acting and then compares against that reading, so rows already in the database do
' not change the expected figures. The first test sells, reopens the screen from the menu, then
' follows the licence card and the PNG export through the dialog responder, which records every
' window opened. The second test writes an expense and out-of-stock products straight into SQLite,
' then uses the refresh button to check the net balance and the stock-out count.
Imports System.Globalization
Imports System.IO

''' <summary>
''' Accueil → frmAccueil : chiffres du jour, meilleures ventes, carte de licence, export PNG, actualisation
''' (solde net et alertes de rupture). Sous Mono les quatre graphiques restent vides (voir frmAccueil).
''' </summary>
Public Class AccueilTests

    ''' <summary>
    ''' Drops the " FCFA" suffix and parses the rest in the current culture; NumberStyles.Number
    ''' accepts group separators and a leading minus, which the negative net balance needs.
    ''' </summary>
    Private Shared Function Montant(lbl As Label) As Decimal
        Return Decimal.Parse(lbl.Text.Replace(" FCFA", ""), NumberStyles.Number)
    End Function

    <Fact>
    Public Sub Accueil_ApresUneVente_ChiffresMeilleuresVentesLicenceEtExportPng()
        PreparerBase()
        Dim code = "AC" & ImpressionTests.Jeton()
        CreerProduit(code, 1200, 100)
        Dim png = Path.Combine(ImpressionTests.DossierVide(), "accueil.png")
        ' Prompts mentioning "imprimer" get No and every other prompt gets Yes.
        Using dlg As New DialoguesAuto With {.Reponse = Function(t) If(t.Contains("imprimer"), DialogResult.No, DialogResult.Yes)},
              f As New Form1()
            f.Show()
            Dim avant = ImpressionTests.Ecran(Of frmAccueil)(f)
            ' These readings taken before the sale are the baseline for the assertions that
            ' follow.
            Dim factures = CInt(avant.lblFacturesJour.Text), ventes = Montant(avant.lblVentesJour)
            ' Forty units at 1200 give 48000, the rise expected in the day's sales label.
            ImpressionTests.VendreEtImprimer(f, dlg, code, 40, "Ticket", Sub(w) w.Close())
            Ctl(Of Button)(f, "IconButtonHome").PerformClick()
            Dim acc = ImpressionTests.Ecran(Of frmAccueil)(f)

            ' X at 0 means the screen opened scrolled to its start, not to the refresh button.
            Assert.Equal(0, acc.DisplayRectangle.X)   ' rouvert depuis le menu, il n'est pas défilé vers « Actualiser »
            Assert.Equal(factures + 1, CInt(acc.lblFacturesJour.Text))
            Assert.Equal(ventes + 48000D, Montant(acc.lblVentesJour))
            ' First throws if no card shows this product, so a missing best-seller fails here.
            Dim carte = acc.FlowTopProduits.Controls.Cast(Of Control)().First(Function(c) c.Controls(0).Text = "Produit " & code)
            ' The quantity is formatted with N0 in the current culture, as the card text is.
            Assert.Equal("Quantité: " & (40D).ToString("N0"), carte.Controls(1).Text)

            ' Carte de licence (aucune licence ici) : son bouton ouvre l'activation.
            Dim licence = acc.TableLayoutPanel3.Controls.Cast(Of Control)().Single(Function(c) "LicencePanel".Equals(c.Tag))
            Assert.Equal("LICENCE BrasavanPrint  NON ACTIVEE", Tous(licence).OfType(Of Label)().First().Text)
            ' Records the type of each window in the order it opens, so the assertion below can
            ' check that sequence.
            Dim ouvertes As New List(Of String)
            ImpressionTests.Piloter(dlg, Sub(w)
                                             ouvertes.Add(w.GetType().Name)
                                             ' The activation window is closed untouched; any
                                             ' other window, the export's save dialog here, is
                                             ' completed with the PNG path.
                                             If TypeOf w Is FrmActivation Then w.Close() Else ImpressionTests.Valider(w, png)
                                         End Sub)
            ImpressionTests.Bouton(licence, "Activer / Renouveler").PerformClick()

            acc.btnExport.PerformClick()
            ' The activation window comes first, from the licence button, and the save dialog
            ' second, from the export.
            Assert.Equal({"FrmActivation", "DialogForm"}, ouvertes)
            Assert.Contains("Dashboard exporté avec succès!", dlg.Messages)
            Using img As New Bitmap(png)
                ' The exported image has exactly the size of the screen.
                Assert.Equal(acc.Size, img.Size)
                ' L'image montre les tuiles, pas seulement le fond du formulaire.
                Dim violet = acc.pnlFactures.BackColor.ToArgb()
                ' Samples the image every 4 pixels in both directions and expects the invoice
                ' tile's colour among the samples.
                Assert.Contains(violet, From x In Enumerable.Range(0, img.Width \ 4) From y In Enumerable.Range(0, img.Height \ 4) Select img.GetPixel(x * 4, y * 4).ToArgb())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub Actualiser_SoldeNetDesDepensesEtRupturesHorsCommandeSpeciale()
        PreparerBase()
        Using dlg As New DialoguesAuto, f As New Form1()
            f.Show()
            Dim acc = ImpressionTests.Ecran(Of frmAccueil)(f)
            ' Baselines, so the assertions can ignore earlier data of the day.
            Dim ruptures = CInt(acc.lblRuptureStock.Text)
            Dim caisse = Montant(acc.lblCaisseJour), depenses = Montant(acc.lblDepensesJour)

            ' Une dépense du jour plus forte que la caisse ; trois produits épuisés, dont un seul compte :
            ' l'article ordinaire (pas le service, pas l'article de la catégorie « Commande spéciale »).
            Exec("INSERT INTO depenses (categorie, montant) VALUES ('Loyer', @m)", LocalDB.P("@m", caisse + 5000D))
            Dim jeton = ImpressionTests.Jeton()
            CreerProduit("RU" & jeton, 500, 0)
            Exec("UPDATE produits SET type_produit = 'service' WHERE code_produit = @c", LocalDB.P("@c", "RU" & jeton))
            CreerProduit("RA" & jeton, 500, 0)
            ' OR IGNORE keeps an existing category in place, so repeated runs do not fail on it.
            Exec("INSERT OR IGNORE INTO categories (nom_categorie) VALUES ('Commande spéciale')")
            CreerProduit("RC" & jeton, 500, 0)
            Exec("UPDATE produits SET id_categorie = (SELECT id_categorie FROM categories WHERE nom_categorie = 'Commande spéciale') WHERE code_produit = @c",
                 LocalDB.P("@c", "RC" & jeton))
            acc.btnActualiser.PerformClick()

            ' Example: till 20000 and expenses 3000 give an expense of 25000, expenses of 28000
            ' and a net of 20000 − 28000 = −8000, which is −(3000 + 5000).
            Assert.Equal(depenses + caisse + 5000D, Montant(acc.lblDepensesJour))
            Assert.Equal(-(depenses + 5000D), Montant(acc.lblSoldeNetJour))
            ' A negative net balance turns the tile to this red.
            Assert.Equal(Color.FromArgb(192, 57, 43), acc.pnlSoldeNet.BackColor)
            ' Of the three new products at zero stock, only the ordinary article is counted.
            Assert.Equal(ruptures + 1, CInt(acc.lblRuptureStock.Text))
        End Using
    End Sub

End Class
