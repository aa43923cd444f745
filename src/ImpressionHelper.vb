Imports System.Text

''' <summary>
''' Tickets are built as fixed-width plain text. Every line is aligned by padding to 40 columns,
''' which lays out correctly only in a monospaced font.
''' </summary>
Public Module ImpressionHelper

    ''' <summary>
    ''' Génère le texte d'un ticket thermique (format 80mm = ~40 colonnes en Courier 10).
    ''' </summary>
    Public Function GenererTicketTexte(
            b As BoutiqueInfo,
            dateFacture As DateTime,
            numeroFacture As String,
            client As ClientInfo,
            lignes As List(Of LignePanier),
            totalHT As Decimal,
            totalTVA As Decimal,
            totalTTC As Decimal,
            modePaiement As String,
            montantPercu As Decimal,
            rendu As Decimal,
            estCredit As Boolean,
            acompteCredit As Decimal,
            dateEcheance As Date?,
            Optional remiseGlobale As Decimal = 0D,
            Optional reference As String = ""
        ) As String

        Dim sb As New StringBuilder()
        Dim W As Integer = 40
        Dim SEP As String = New String("-"c, W)
        Dim DSEP As String = New String("="c, W)

        ' Fonction de centrage
        Dim C = Function(s As String) As String
                    ' Strings longer than W are cut to exactly W characters. Shorter ones get half
                    ' the free space (rounded down) on the left and the rest on the right. Example
                    ' "ABC": pad = 18, so 18 spaces, ABC, then 19 spaces, 40 in all.
                    If s.Length >= W Then Return s.Substring(0, W)
                    Dim pad = (W - s.Length) \ 2
                    Return s.PadLeft(s.Length + pad).PadRight(W)
                End Function

        ' En-tête boutique
        sb.AppendLine(DSEP)
        sb.AppendLine(C(b.NomBoutique))
        ' The second phone number is printed only when the first one is present.
        If Not String.IsNullOrWhiteSpace(b.Telephone) Then
            Dim telLine = "Tél : " & b.Telephone
            If Not String.IsNullOrWhiteSpace(b.Telephone2) Then telLine &= " / " & b.Telephone2
            sb.AppendLine(C(telLine))
        End If
        If Not String.IsNullOrWhiteSpace(b.LigneAdresse) Then sb.AppendLine(C(b.LigneAdresse))
        If Not String.IsNullOrWhiteSpace(b.Email) Then sb.AppendLine(C(b.Email))
        sb.AppendLine(DSEP)

        ' Date / Facture / Client
        sb.AppendLine("Date    : " & dateFacture.ToString("dd/MM/yyyy HH:mm"))
        sb.AppendLine("Facture : " & numeroFacture)
        ' A missing client, or one whose Id is 0 or less, is printed as a walk-in customer.
        Dim nomClient As String = If(client IsNot Nothing AndAlso client.Id > 0,
            (client.Nom & " " & client.Prenom).Trim().ToUpper(),
            "CLIENT DE PASSAGE")
        ' Names over 30 characters are cut to 27 and "..." is added; the 30 leaves room for the
        ' 10-character "Client  : " label.
        If nomClient.Length > W - 10 Then nomClient = nomClient.Substring(0, W - 13) & "..."
        sb.AppendLine("Client  : " & nomClient)
        sb.AppendLine(SEP)

        ' En-tête colonnes produit
        sb.AppendLine("PRODUIT".PadRight(17) & "QTE".PadRight(5) & "P.U.".PadRight(8) & "TOTAL".PadLeft(10))
        sb.AppendLine(SEP)

        ' Lignes produits
        For Each l In lignes
            Dim nom = l.NomProduit
            If l.EstCommandeSpeciale Then nom &= " (CMD)"
            ' Column widths 17/5/8/10 add up to W. Names over 17 characters become 14 characters
            ' plus "..." to fill exactly 17. " (CMD)" is appended before the cut, so it can be
            ' lost on long names.
            If nom.Length > 17 Then nom = nom.Substring(0, 14) & "..."
            ' N0 rounds to whole numbers and uses the current culture's group separator. Quantity
            ' and price wider than their columns are not cut, so the columns to their right shift.
            Dim qte As String = l.Quantite.ToString("N0")
            Dim pu As String = l.PrixUnitaire.ToString("N0")
            Dim tot As String = l.MontantTTC.ToString("N0")
            sb.Append(nom.PadRight(17))
            sb.Append(qte.PadRight(5))
            sb.Append(pu.PadRight(8))
            sb.AppendLine(tot.PadLeft(10))
        Next
        sb.AppendLine(SEP)

        ' Totaux
        Dim sHT As String = totalHT.ToString("N0")
        Dim sTVA As String = totalTVA.ToString("N0")
        Dim sTTC As String = totalTTC.ToString("N0")

        ' The label is padded to W minus the amount length minus 4, the 4 being " :  ", so the
        ' amount ends at column 40 and " F" follows. Example: "12 500" (6 characters) pads "TOTAL
        ' HT" to 30. A label longer than that width is left as is.
        sb.AppendLine("TOTAL HT".PadRight(W - sHT.Length - 4) & " :  " & sHT & " F")
        sb.AppendLine("TVA".PadRight(W - sTVA.Length - 4) & " :  " & sTVA & " F")
        ' Remises commerciales : globale + somme des remises par ligne
        Dim remiseTotale As Decimal = remiseGlobale
        ' The discount shown is the global discount plus each line's Remise. It is only printed;
        ' no total is adjusted here.
        For Each l In lignes : remiseTotale += l.Remise : Next
        If remiseTotale > 0 Then
            Dim sRem As String = remiseTotale.ToString("N0")
            sb.AppendLine("REMISE".PadRight(W - sRem.Length - 4) & " :  " & sRem & " F")
        End If
        sb.AppendLine(SEP)
        sb.AppendLine("TOTAL TTC".PadRight(W - sTTC.Length - 4) & " :  " & sTTC & " F")
        sb.AppendLine(SEP)

        ' Paiement
        sb.AppendLine("MODE    : " & modePaiement.ToUpper())
        If Not String.IsNullOrWhiteSpace(reference) Then
            sb.AppendLine("REF     : " & reference)
        End If
        ' The comparison with "Espèces" is exact and case-sensitive. The amount received and the
        ' change are printed only for cash with a positive amount received.
        If modePaiement = "Espèces" AndAlso montantPercu > 0 Then
            Dim sRec As String = montantPercu.ToString("N0")
            Dim sRen As String = rendu.ToString("N0")
            sb.AppendLine("RECU".PadRight(W - sRec.Length - 4) & " :  " & sRec & " F")
            sb.AppendLine("RENDU".PadRight(W - sRen.Length - 4) & " :  " & sRen & " F")
        End If

        If estCredit Then
            ' Math.Max keeps the balance from going negative: a total of 50 000 with a 20 000
            ' deposit leaves 30 000, and a deposit above the total leaves 0.
            Dim solde As Decimal = Math.Max(0D, totalTTC - acompteCredit)
            Dim sAcc As String = acompteCredit.ToString("N0")
            Dim sSolde As String = solde.ToString("N0")
            sb.AppendLine(SEP)
            sb.AppendLine(C("** VENTE À CRÉDIT **"))
            sb.AppendLine("ACOMPTE".PadRight(W - sAcc.Length - 4) & " :  " & sAcc & " F")
            sb.AppendLine("SOLDE DU".PadRight(W - sSolde.Length - 4) & " :  " & sSolde & " F")
            If dateEcheance.HasValue Then
                sb.AppendLine("ECHEANCE : " & dateEcheance.Value.ToString("dd/MM/yyyy"))
            End If
        End If

        sb.AppendLine(DSEP)
        ' A blank thank-you message falls back to the default text.
        Dim mercit As String = If(String.IsNullOrWhiteSpace(b.MessageRemerciement),
            "MERCI DE VOTRE CONFIANCE !", b.MessageRemerciement)
        sb.AppendLine(C(mercit))
        If Not String.IsNullOrWhiteSpace(b.PiedDePage) Then
            sb.AppendLine(C(b.PiedDePage))
        End If
        sb.AppendLine(C("Logiciel BrasavanPrint par PrideLix"))
        sb.AppendLine(DSEP)

        ' Identifiants fiscaux
        If Not String.IsNullOrWhiteSpace(b.Rccm) Then sb.AppendLine("RCCM : " & b.Rccm)
        ' The tax identifiers come after the closing separator, left-aligned and not centred.
        If Not String.IsNullOrWhiteSpace(b.Ifu) Then sb.AppendLine("IFU  : " & b.Ifu)

        Return sb.ToString()
    End Function

    Public ReadOnly SousMonoLinux As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing AndAlso Environment.OSVersion.Platform = PlatformID.Unix

    ''' <summary>
    ''' Sous Mono (Linux), libgdiplus place le texte d'une impression réelle à un point (1/72 po) par unité
    ''' au lieu de 1/100 po, alors que les traits suivent l'unité Display : le texte sortirait agrandi de
    ''' 100/72 et rogné à droite. En unité Point, texte et traits comptent un point par unité, et l'échelle
    ''' 0,72 ramène l'unité au 1/100 po attendu. À appeler en tête de chaque PrintPage ; l'aperçu est déjà juste.
    ''' </summary>
    Public Sub AjusterEchelleImpression(sender As Object, e As Printing.PrintPageEventArgs)
        Dim doc = TryCast(sender, Printing.PrintDocument)
        If SousMonoLinux AndAlso doc IsNot Nothing AndAlso Not doc.PrintController.IsPreview Then
            e.Graphics.PageUnit = GraphicsUnit.Point
            e.Graphics.ScaleTransform(0.72F, 0.72F)
        End If
    End Sub

    ''' <summary>
    ''' Sous Mono (Linux), un texte placé dans un rectangle n'arrive pas sur la page imprimée (libgdiplus
    ''' le rogne contre les bornes vides du Graphics d'impression) : les StringFormat d'impression prennent
    ''' ces drapeaux (NoClip là, aucun ailleurs).
    ''' </summary>
    Public ReadOnly SansRognage As StringFormatFlags = If(SousMonoLinux, StringFormatFlags.NoClip, Nothing)

    ''' <summary>Affiche le ticket dans une fenêtre dédiée.</summary>
    Public Sub AfficherTicket(texteTicket As String, numeroFacture As String)
        ' ShowDialog blocks until the window closes, then Using disposes the form.
        Using f As New FrmTicket()
            f.TexteTicket = texteTicket
            f.NumeroFacture = numeroFacture
            f.ShowDialog()
        End Using
    End Sub

End Module
