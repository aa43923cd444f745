Imports System.Runtime.InteropServices

' Fenêtre principale BrasavanPrint
' Barre titre custom + menu latéral + contenu intégré
Public Class Form1

    ' ── Thème
    Private Structure ThemeColor
        ''' <summary>
        ''' These shared fields serve as the palette. PrimaryColor marks the selected menu button.
        ''' SecondaryColor matches Panel1's background, so an idle button blends into the menu.
        ''' </summary>
        Public Shared PrimaryColor As Color = Color.FromArgb(67, 97, 238)
        Public Shared SecondaryColor As Color = Color.FromArgb(15, 23, 42)
    End Structure

    ''' <summary>
    ''' Holds the highlighted menu button. ActivateButton, DisableButton and both hover handlers
    ''' compare against it, so it only ever holds a side-menu IconButton.
    ''' </summary>
    Private currentBtn As FontAwesome.Sharp.IconButton
    ''' <summary>
    ''' Holds the form currently hosted in PnlContent. AfficherFormulaire replaces it and disposes
    ''' the old one on each navigation.
    ''' </summary>
    Private currentChildForm As Form = Nothing
    ' Garde-fou : empêche deux formulaires de s'afficher simultanément
    Private _affichageEnCours As Boolean = False

#Region "Fonctions"
    ''' <summary>
    ''' Highlights the clicked menu button. The previous button is restored through DisableButton,
    ''' then the sender becomes currentBtn with the primary background and bold text. The cast
    ''' throws if sender is not an IconButton.
    ''' </summary>
    Private Sub ActivateButton(senderBtn As Object)
        ' Garde-fou : ignore un appel sans bouton
        If senderBtn Is Nothing Then Exit Sub

        ' This must run before currentBtn is reassigned, otherwise the old button keeps its
        ' highlight.
        DisableButton()
        currentBtn = DirectCast(senderBtn, FontAwesome.Sharp.IconButton)
        currentBtn.BackColor = ThemeColor.PrimaryColor
        currentBtn.ForeColor = Color.White
        currentBtn.IconColor = Color.White
        currentBtn.Font = New Font("Segoe UI", 11.0F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
    End Sub

    ''' <summary>
    ''' Puts currentBtn back to the idle look shared with the designer and Button_MouseLeave. It
    ''' does nothing before the first selection.
    ''' </summary>
    Private Sub DisableButton()
        If currentBtn IsNot Nothing Then
            currentBtn.BackColor = ThemeColor.SecondaryColor
            currentBtn.ForeColor = Color.FromArgb(148, 163, 184)
            currentBtn.IconColor = Color.FromArgb(148, 163, 184)
            currentBtn.Font = New Font("Segoe UI", 11.0F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        End If
    End Sub

    ''' <summary>
    ''' Swaps the hosted module. The new form is docked into PnlContent and shown, and only then is
    ''' the previous form disposed, so the panel always holds one module. _affichageEnCours brackets
    ''' the swap so that a second call during it is refused.
    ''' </summary>
    Private Sub AfficherFormulaire(ByVal childForm As Form)
        ' Garde-fou : ignore si un affichage est déjà en cours (évite les freezes/crashs)
        If _affichageEnCours Then
            ' The refused form was created by the caller only for this call, so it is disposed
            ' here rather than left alive.
            childForm.Dispose()
            Exit Sub
        End If
        _affichageEnCours = True

        Dim ancienFormulaire As Form = currentChildForm
        ' Clearing the field first means code reading currentChildForm during cleanup never sees
        ' the form that is about to be disposed.
        currentChildForm = Nothing   ' invalidation AVANT le nettoyage

        ' Configuration du nouveau formulaire
        childForm.TopLevel = False
        ' Turning off TopLevel just above is what allows a Form to be added to PnlContent's
        ' Controls. Removing the border and docking with Fill make it look like part of the main
        ' window.
        childForm.FormBorderStyle = FormBorderStyle.None
        childForm.Dock = DockStyle.Fill

        ' Nettoyage de l'ancien formulaire
        If ancienFormulaire IsNot Nothing AndAlso Not ancienFormulaire.IsDisposed Then
            PnlContent.Controls.Remove(ancienFormulaire)
        End If
        ' Clear also removes any other control left in the panel, so only the new module remains
        ' after the Add below.
        PnlContent.Controls.Clear()

        ' Attacher le nouveau
        PnlContent.Controls.Add(childForm)
        PnlContent.Tag = childForm
        currentChildForm = childForm

        ' Garde-fou avant de traiter le nouveau formulaire
        If childForm.IsDisposed Then
            If ancienFormulaire IsNot Nothing AndAlso Not ancienFormulaire.IsDisposed Then ancienFormulaire.Dispose()
            _affichageEnCours = False
            Exit Sub
        End If

        ' A hosted form stays invisible until Show is called. BringToFront puts it above anything
        ' else docked in the panel.
        Try
            childForm.BringToFront()
            childForm.Show()
        Catch
            If ancienFormulaire IsNot Nothing AndAlso Not ancienFormulaire.IsDisposed Then ancienFormulaire.Dispose()
            _affichageEnCours = False
            Throw
        End Try

        ' Reset complet des contraintes internes du form enfant
        childForm.WindowState = FormWindowState.Normal
        ' The child's own designer minimum size or scroll area could otherwise keep it larger than
        ' the panel. Clearing both and setting Bounds to the panel's client area makes it fit
        ' before layout runs.
        childForm.AutoScrollPosition = Point.Empty   ' Mono garde le défilement vers le contrôle focalisé
        childForm.MinimumSize = Size.Empty
        childForm.AutoScrollMinSize = Size.Empty
        childForm.Bounds = PnlContent.ClientRectangle
        PnlContent.PerformLayout()

        ' ── Libération de l'ancien formulaire une fois le nouveau visible
        '    (les erreurs éventuelles sont ignorées).
        If ancienFormulaire IsNot Nothing AndAlso Not ancienFormulaire.IsDisposed Then
            Try
                ' The old form is disposed only after the new one is visible, so the panel is
                ' never empty in between. Any exception from its teardown is swallowed so
                ' navigation still completes.
                ancienFormulaire.Dispose()
            Catch
            End Try
        End If
        ' Releases the guard so the next menu click is accepted.
        _affichageEnCours = False
    End Sub
#End Region

#Region "Menu events"

    ''' <summary>
    ''' Every menu handler follows this pattern: highlight the sender, then host a newly created
    ''' module form. Because a new instance is built on each click and the old one is disposed, a
    ''' module keeps no state between visits.
    ''' </summary>
    Private Sub IconButtonHome_Click(sender As Object, e As EventArgs) Handles IconButtonHome.Click
        ActivateButton(sender)
        AfficherFormulaire(New frmAccueil())
    End Sub

    Private Sub IconButtonSell_Click(sender As Object, e As EventArgs) Handles IconButtonSell.Click
        ActivateButton(sender)
        AfficherFormulaire(New FrmVente())
    End Sub

    Private Sub btnMenuDevis_Click(sender As Object, e As EventArgs) Handles btnMenuDevis.Click
        ActivateButton(sender)
        AfficherFormulaire(New FrmDevis())
    End Sub

    Private Sub btnMenuTravaux_Click(sender As Object, e As EventArgs) Handles btnMenuTravaux.Click
        ActivateButton(sender)
        AfficherFormulaire(New FrmTravaux())
    End Sub

    Private Sub IconButtonClient_Click(sender As Object, e As EventArgs) Handles IconButtonClient.Click
        ActivateButton(sender)
        AfficherFormulaire(New FrmRechercheClient With {.ModeSelection = False})
    End Sub

    Private Sub IconButtonLivraison_Click(sender As Object, e As EventArgs) Handles IconButtonLivraison.Click
        ActivateButton(sender)
        AfficherFormulaire(New MouvementStockForm())
    End Sub

    Private Sub IconButtonRapport_Click(sender As Object, e As EventArgs) Handles IconButtonRapport.Click
        ActivateButton(sender)
        AfficherFormulaire(New frmRequetes())
    End Sub


    Private Sub btnMenuParametres_Click(sender As Object, e As EventArgs) Handles btnMenuParametres.Click
        ActivateButton(sender)
        AfficherFormulaire(New FrmParametresBoutique())
    End Sub

    Private Sub btnMenuStatistiques_Click(sender As Object, e As EventArgs) Handles btnMenuStatistiques.Click
        ActivateButton(sender)
        AfficherFormulaire(New frmGraphiques())


    End Sub

    Private Sub lblUtilisateurConnecte_Click(sender As Object, e As EventArgs) Handles lblUtilisateurConnecte.Click

    End Sub

#End Region

#Region "Form Load"

    ' ── Chargement initial ───────────────────────────────────────────────
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' An empty Size removes the 1920x1032 cap set in the designer, so maximising can fill
        ' larger screens.
        Me.MaximumSize = New Size()

        ' Détection du mode test : /testecran=1920x1080
        Dim taillesTest = LireTailleTestEcran()
        ' A valid /testecran argument forces a fixed window in the normal state. Otherwise the
        ' window is sized from the current screen and maximised.
        If taillesTest <> Size.Empty Then
            _modeTestEcran = True
            Me.MinimumSize = New Size(400, 300)
            Me.WindowState = FormWindowState.Normal
            Me.Size = taillesTest
            Me.CenterToScreen()
            ' Adds back the 40 pixels that LireTailleTestEcran subtracted, so the title shows the
            ' requested size. For example, /testecran=1366x768 gives a 1366x728 window titled
            ' 1366x768.
            Label1.Text = $"BrasavanPrint — TEST {taillesTest.Width}x{taillesTest.Height + 40}"
        Else
            ' Both limits are set before maximising so that the maximised window takes this
            ' screen's working-area bounds.
            AjusterTailleMinimale()
            AjusterZoneMaximisation()
            Me.WindowState = FormWindowState.Maximized
        End If

        ' Ajuster le menu latéral à 18 boutons selon la hauteur réelle du panel
        AjusterMenuLateral()

        ' Home is selected and shown at startup, exactly as a click on it would do.
        ActivateButton(IconButtonHome)
        AfficherFormulaire(New frmAccueil())

        ' Bouton Sauvegarde Cloud : visuellement atténué si la synchronisation n'est pas active
        If Not SyncService.IsSyncEnabled Then
            ' Only the colours change here. Whether the button can be clicked is decided by the
            ' role checks below.
            btnMenuSync.ForeColor = Color.FromArgb(80, 90, 110)
            btnMenuSync.IconColor = Color.FromArgb(80, 90, 110)
        End If

        Try
            ' With no logged-in user, only the placeholder name is shown and no button is
            ' disabled.
            If SessionMananger.CurrentUser IsNot Nothing Then
                ' Affichage nom utilisateur
                lblUtilisateurConnecte.Text = " " & SessionMananger.CurrentUser.Username

                ' ── Contrôle d'accès par rôle ────────────────────────────
                ' "admin"     → accès total
                ' "gerant"    → tout sauf gestion utilisateurs et paramètres
                ' "imprimeur" → modules de gestion, de vente et de crédit grisés
                Dim roleUtilisateur As String = SessionMananger.CurrentUser.Role.ToLower()
                ' ToLower makes the role comparison case-insensitive. For example, "Gerant"
                ' becomes "gerant", giving estGerant True and estAdmin False, so Parametres and
                ' Utilisateurs are greyed while the stock modules stay enabled.
                Dim estAdmin As Boolean = roleUtilisateur = "admin"
                ' estGerant also covers admin, so the gérant-level gates below let admins through
                ' as well. Any role other than the three named gets neither flag and keeps only
                ' the modules that are never gated.
                Dim estGerant As Boolean = roleUtilisateur = "admin" OrElse roleUtilisateur = "gerant"
                Dim estImprimeur As Boolean = roleUtilisateur = "imprimeur"

                ' ── Admin + Gérant ──────────────────────────────────────
                DefinirAccesModule(btnMenuRetours, estGerant)
                DefinirAccesModule(btnMenuApprovisionnements, estGerant)
                DefinirAccesModule(btnMenuFournisseurs, estGerant)
                DefinirAccesModule(btnMenuProduits, estGerant)
                DefinirAccesModule(btnMenuCategories, estGerant)
                DefinirAccesModule(btnMenuDepenses, estGerant)
                DefinirAccesModule(btnMenuStatistiques, estGerant)   ' Gérant voit les stats, pas l'imprimeur
                DefinirAccesModule(btnMenuSync, estGerant)
                If estGerant AndAlso Not SyncService.IsSyncEnabled Then
                    btnMenuSync.ForeColor = Color.FromArgb(80, 90, 110)
                    btnMenuSync.IconColor = Color.FromArgb(80, 90, 110)
                End If
                ' ── Admin uniquement ────────────────────────────────────
                DefinirAccesModule(btnMenuParametres, estAdmin)      ' Gerant n'a PAS accès aux paramètres
                DefinirAccesModule(btnMenuUtilisateurs, estAdmin)

                ' ── Imprimeur : modules de vente et de crédit grisés ──────
                If estImprimeur Then
                    ' These calls come after the role gates and only ever disable, so for an
                    ' imprimeur they add to the restrictions above. Home and btnMenuTravaux are
                    ' never disabled.
                    DefinirAccesModule(IconButtonSell, False)
                    DefinirAccesModule(btnMenuDevis, False)
                    DefinirAccesModule(IconButtonClient, False)
                    DefinirAccesModule(IconButtonLivraison, False)
                    DefinirAccesModule(IconButtonRapport, False)
                    DefinirAccesModule(btnMenuCredits, False)
                End If

                ' Affichage nom de la caisse dans le label utilisateur
                CaisseManager.InitialiserSession(Me)
                Dim nomCaisseInit As String = CaisseManager.NomCaisseCourante()
                ' The register name is appended only when it is non-empty, giving text of the form
                ' " username  ·  register name".
                If nomCaisseInit <> "" Then lblUtilisateurConnecte.Text &= "  ·  " & nomCaisseInit
            Else
                lblUtilisateurConnecte.Text = " Utilisateur"
            End If

        Catch
            ' Any exception in the block above, including one from Role or CaisseManager, ends up
            ' here. The management and administration buttons are forced off even if earlier calls
            ' had enabled them. Sales buttons keep whatever state they already had.
            lblUtilisateurConnecte.Text = " Utilisateur"
            ' Rôle indéterminé : modules de gestion et d'administration grisés
            DefinirAccesModule(btnMenuRetours, False)
            DefinirAccesModule(btnMenuApprovisionnements, False)
            DefinirAccesModule(btnMenuFournisseurs, False)
            DefinirAccesModule(btnMenuProduits, False)
            DefinirAccesModule(btnMenuCategories, False)
            DefinirAccesModule(btnMenuDepenses, False)
            DefinirAccesModule(btnMenuSync, False)
            DefinirAccesModule(btnMenuStatistiques, False)
            DefinirAccesModule(btnMenuParametres, False)
            DefinirAccesModule(btnMenuUtilisateurs, False)
        End Try
    End Sub

#End Region
#Region "Form Box Control"
    ' ──────────────────────────────────────────────────────────────────────
    '  GESTION DU REDIMENSIONNEMENT DES MENUS LATERAUX
    ' ──────────────────────────────────────────────────────────────────────
    Private _modeTestEcran As Boolean = False

    ''' <summary>
    ''' Setting MaximizedBounds to the working area stops the borderless maximised window from
    ''' covering the taskbar on the screen the form is on.
    ''' </summary>
    Private Sub AjusterZoneMaximisation()
        Dim zoneTravail = Screen.FromControl(Me).WorkingArea
        Me.MaximizedBounds = zoneTravail
    End Sub

    ''' <summary>
    ''' The minimum size is 80% of the current screen's working area, with a floor of 1000x600. A
    ''' 1920x1040 area gives 1536x832, and a 1024x728 area gives 1000x600.
    ''' </summary>
    Private Sub AjusterTailleMinimale()
        Dim zone = Screen.FromControl(Me).WorkingArea
        Me.MinimumSize = New Size(
            Math.Max(1000, CInt(zone.Width * 0.8)),
            Math.Max(600, CInt(zone.Height * 0.8)))
    End Sub

    ''' <summary>
    ''' Scans the command line for /testecran=WxH, ignoring case. The first well-formed argument of
    ''' at least 640x480 wins and is returned 40 pixels shorter. Anything else yields Size.Empty,
    ''' which the caller reads as normal mode.
    ''' </summary>
    Private Function LireTailleTestEcran() As Size
        Try
            For Each arg In My.Application.CommandLineArgs
                If arg.StartsWith("/testecran=", StringComparison.OrdinalIgnoreCase) Then
                    ' For example, "/TESTECRAN=1600X900" is lowercased to "1600x900" and split on
                    ' x into 1600 and 900, so the returned size is 1600x860.
                    Dim parts = arg.Substring("/testecran=".Length).ToLower().Split("x"c)
                    Dim w, h As Integer
                    If parts.Length = 2 AndAlso
                       Integer.TryParse(parts(0), w) AndAlso
                       Integer.TryParse(parts(1), h) AndAlso
                       w >= 640 AndAlso h >= 480 Then
                        Return New Size(w, h - 40)
                    End If
                End If
            Next
        Catch
        End Try
        Return Size.Empty
    End Function

    ' Répartit les 18 boutons du menu latéral sous lblUtilisateurConnecte,
    ' avec une hauteur de bouton entre 32 et 48px selon la hauteur de Panel1.
    Private Sub AjusterMenuLateral()
        ' Returns early while the header label or the last menu button does not exist.
        If btnMenuUtilisateurs Is Nothing OrElse lblUtilisateurConnecte Is Nothing Then Return

        ' The order of this array, not the designer Location values, sets the top-to-bottom order
        ' of the menu. A new menu button must be added here or it keeps its designer position.
        Dim boutons As FontAwesome.Sharp.IconButton() = {
            IconButtonHome,       ' Accueil       - après utilisateur
            IconButtonSell,       ' Vendre
            btnMenuDevis,         ' Devis
            btnMenuTravaux,       ' Travaux
            IconButtonClient,     ' Client
            IconButtonLivraison,  ' Mouvements
            IconButtonRapport,    ' Rapport
            btnMenuSync,          ' Sauvegarde Cloud
            btnMenuProduits,      ' Produits
            btnMenuCategories,    ' Catégories
            btnMenuFournisseurs,  ' Fournisseurs
            btnMenuApprovisionnements, ' Appro. Stock
            btnMenuParametres,    ' Paramètres    - Admin uniquement
            btnMenuStatistiques,  ' Statistique   - Admin + Gérant
            btnMenuCredits,       ' Carnet de crédit
            btnMenuRetours,       ' Retours
            btnMenuDepenses,      ' Dépenses
            btnMenuUtilisateurs}  ' Utilisateurs  - Admin uniquement

        ' Y de départ juste sous lblUtilisateurConnecte
        ' On utilise un plancher de 32px pour rester lisible.
        Dim yDepart = lblUtilisateurConnecte.Bottom + 3   ' = 58
        ' yDepart is the header's bottom plus a 3-pixel gap, which is 58 with the designer's
        ' 55-pixel header.
        Dim hauteurDispo = Panel1.ClientSize.Height - yDepart

        ' Nothing is laid out when the panel is no taller than the header.
        If hauteurDispo <= 0 Then Return

        ' Each button gets the available height divided by 18, clamped to 32..48. The designer's
        ' 674-pixel panel gives (674-58)\18 = 34. A 1032-pixel panel gives 54, which is capped at
        ' 48.
        Dim hBtn = Math.Max(32, Math.Min(48, hauteurDispo \ boutons.Length))
        Dim y = yDepart
        For Each b In boutons
            ' Only the Y position and height change; each button keeps its own width.
            b.SetBounds(0, y, b.Width, hBtn)
            y += hBtn
        Next
    End Sub

    ''' <summary>
    ''' Re-spreads the buttons whenever the menu panel's height changes, for example on maximise or
    ''' restore.
    ''' </summary>
    Private Sub Panel1_Resize(sender As Object, e As EventArgs) Handles Panel1.Resize
        AjusterMenuLateral()
    End Sub

    ''' <summary>
    ''' Moving the normal window onto another monitor recomputes the maximised bounds and minimum
    ''' size from that monitor. Test mode is skipped so its fixed 400x300 minimum is kept.
    ''' </summary>
    Private Sub Form1_LocationChanged(sender As Object, e As EventArgs) Handles MyBase.LocationChanged
        If Me.WindowState = FormWindowState.Normal AndAlso Not _modeTestEcran Then
            AjusterZoneMaximisation()
            AjusterTailleMinimale()
        End If
    End Sub

    ''' <summary>
    ''' In the normal state, a 4-pixel padding leaves a strip of the form itself around the docked
    ''' LostPanel1. That strip is where WndProc receives border hit tests. Maximised windows get no
    ''' strip, and assigning only on change avoids a relayout on every resize event.
    ''' </summary>
    Private Sub Form1_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        Dim p As Padding = If(Me.WindowState = FormWindowState.Normal,
                               New Padding(4),
                               New Padding(0))
        If Me.Padding <> p Then Me.Padding = p
    End Sub
#End Region



#Region "Bulle de boutons DOUBLE-CLIC 'without picture'"
    ' ── Bulle de boutons ─────────────────────────────────────────────────
    ' Clic simple sur la barre → déplacement fluide (API Windows système)
    ' Double-clic sur la barre → bascule entre agrandi et fenêtre

    ' Déplacement sans scintillement : délégation au système Windows
    <DllImport("user32.dll")> Private Shared Function ReleaseCapture() As Boolean
    End Function
    ''' <summary>
    ''' This call and the constants below hand the drag to Windows.
    ''' </summary>
    <DllImport("user32.dll")> Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    End Function
    ''' <summary>
    ''' Sending WM_NCLBUTTONDOWN with HTCAPTION makes Windows treat the press as being on a caption,
    ''' so it runs its own window-move loop.
    ''' </summary>
    Private Const WM_NCLBUTTONDOWN As Integer = &HA1
    Private Const HTCAPTION As Integer = 2

    ''' <summary>
    ''' Lets the user drag the borderless window by its custom title bar. Only a single left click
    ''' in the normal state starts a move, so double-clicks reach BarreTitre_DoubleClick and a
    ''' maximised window is never dragged.
    ''' </summary>
    Private Sub BarreTitre_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Panel2.MouseDown, Label1.MouseDown
        If e.Button = System.Windows.Forms.MouseButtons.Left AndAlso e.Clicks = 1 AndAlso Me.WindowState = FormWindowState.Normal Then
            ' Releases the mouse capture held by the pressed control so the system move loop can
            ' take over the mouse.
            ReleaseCapture()
            SendMessage(Me.Handle, WM_NCLBUTTONDOWN, HTCAPTION, 0)
        End If
    End Sub

    Private Sub BarreTitre_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Panel2.DoubleClick, Label1.DoubleClick
        ' Toggles between normal and maximised. The maximised size is limited by the
        ' MaximizedBounds set in AjusterZoneMaximisation.
        Me.WindowState = If(Me.WindowState = FormWindowState.Normal, FormWindowState.Maximized, FormWindowState.Normal)
    End Sub


#End Region

#Region "Resize Borders"
    ' ── Redimensionnement par les bords ─────────────────────────────────
    ' Active le curseur de resize et le redimensionnement aux bords
    ' quand la fenêtre est en mode Normal (pas Maximized).
    ' Détection manuelle des zones de bord dans WndProc.

    Private Const WM_NCHITTEST As Integer = &H84
    ''' <summary>
    ''' These are the standard WM_NCHITTEST result codes. HTCLIENT is what the base handler reports
    ''' for the form's own client area.
    ''' </summary>
    Private Const HTCLIENT As Integer = 1
    Private Const HTLEFT As Integer = 10
    Private Const HTRIGHT As Integer = 11
    Private Const HTTOP As Integer = 12
    Private Const HTTOPLEFT As Integer = 13
    Private Const HTTOPRIGHT As Integer = 14
    Private Const HTBOTTOM As Integer = 15
    Private Const HTBOTTOMLEFT As Integer = 16
    Private Const HTBOTTOMRIGHT As Integer = 17
    ''' <summary>
    ''' The width in pixels, measured inward from each client edge, of the band in which the cursor
    ''' counts as on a border.
    ''' </summary>
    Private Const TAILLE_PRISE As Integer = 8


    ''' <summary>
    ''' The base handler runs first. Only when it reports HTCLIENT for a normal window is the result
    ''' replaced with a border code, so Windows shows the resize cursor and performs the resize
    ''' itself.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        MyBase.WndProc(m)
        If m.Msg = WM_NCHITTEST AndAlso Me.WindowState = FormWindowState.Normal Then
            If m.Result.ToInt32() = HTCLIENT Then
                ' LParam packs the screen coordinates as two 16-bit words, with x in the low word
                ' and y in the high word.
                Dim x As Integer = CInt(m.LParam.ToInt64() And &HFFFF)
                Dim y As Integer = CInt((m.LParam.ToInt64() >> 16) And &HFFFF)
                ' Coordonnées signées (écrans à gauche / au-dessus de l'écran principal)
                If x > &H7FFF Then x -= &H10000
                ' As with x just above, a word above 0x7FFF is a negative position. For example,
                ' 0xFFF6 becomes 65526 - 65536 = -10, a point left of or above the primary screen.
                If y > &H7FFF Then y -= &H10000
                Dim p = Me.PointToClient(New Point(x, y))
                ' With a client width of 800, x from 0 to 8 counts as left and 792 or more counts
                ' as right.
                Dim aGauche = p.X <= TAILLE_PRISE
                Dim aDroite = p.X >= Me.ClientSize.Width - TAILLE_PRISE
                Dim enHaut = p.Y <= TAILLE_PRISE
                Dim enBas = p.Y >= Me.ClientSize.Height - TAILLE_PRISE
                ' Corners are tested before sides because a corner point also passes one side test
                ' and would otherwise return the side code.
                If enHaut AndAlso aGauche Then m.Result = New IntPtr(HTTOPLEFT) : Return
                If enHaut AndAlso aDroite Then m.Result = New IntPtr(HTTOPRIGHT) : Return
                If enBas AndAlso aGauche Then m.Result = New IntPtr(HTBOTTOMLEFT) : Return
                If enBas AndAlso aDroite Then m.Result = New IntPtr(HTBOTTOMRIGHT) : Return
                If aGauche Then m.Result = New IntPtr(HTLEFT) : Return
                If aDroite Then m.Result = New IntPtr(HTRIGHT) : Return
                If enHaut Then m.Result = New IntPtr(HTTOP) : Return
                If enBas Then m.Result = New IntPtr(HTBOTTOM) : Return
            End If
        End If
    End Sub
#End Region

#Region "Méthode de défination des accès individuels aux modules"
    ' ── Controle acces par role ──────────────────────────────────────────
    ' Active ou grise le bouton selon l'accès
    Private Sub DefinirAccesModule(ByVal btn As FontAwesome.Sharp.IconButton, ByVal actif As Boolean)
        ' A disabled button raises no Click, and that is what blocks the module; the colours only
        ' signal the state. Enabling restores the idle colours used in the designer.
        btn.Enabled = actif
        If actif Then
            btn.ForeColor = Color.FromArgb(148, 163, 184)
            btn.IconColor = Color.FromArgb(148, 163, 184)
        Else
            btn.ForeColor = Color.FromArgb(60, 68, 82)   ' texte très atténué
            btn.IconColor = Color.FromArgb(60, 68, 82)   ' icône grisée
        End If
    End Sub

#End Region

    ' ── Sauvegarde Cloud : ouvre l'écran de synchronisation ──────────────
    Private Sub BtnMenuSync_Click(sender As Object, e As EventArgs) Handles btnMenuSync.Click
        ActivateButton(sender)
        AfficherFormulaire(New FrmSync())
    End Sub

    Private Sub BtnMenuProduits_Click(sender As Object, e As EventArgs) Handles btnMenuProduits.Click
        ActivateButton(sender)
        AfficherFormulaire(New Frmproduits())
    End Sub

    Private Sub BtnMenuCategories_Click(sender As Object, e As EventArgs) Handles btnMenuCategories.Click
        ActivateButton(sender)
        AfficherFormulaire(New FrmCategories())
    End Sub

    Private Sub BtnMenuFournisseurs_Click(sender As Object, e As EventArgs) Handles btnMenuFournisseurs.Click
        ActivateButton(sender)
        AfficherFormulaire(New FrmFournisseurs())
    End Sub

    Private Sub BtnMenuCredits_Click(sender As Object, e As EventArgs) Handles btnMenuCredits.Click
        ActivateButton(sender)
        AfficherFormulaire(New FrmCreditClients())
    End Sub

    Private Sub BtnMenuRetours_Click(sender As Object, e As EventArgs) Handles btnMenuRetours.Click
        ActivateButton(sender)
        AfficherFormulaire(New FrmRetours())
    End Sub

    Private Sub BtnMenuDepenses_Click(sender As Object, e As EventArgs) Handles btnMenuDepenses.Click
        ActivateButton(sender)
        AfficherFormulaire(New FrmDepenses())
    End Sub

    Private Sub BtnMenuApprovisionnements_Click(sender As Object, e As EventArgs) Handles btnMenuApprovisionnements.Click
        ActivateButton(sender)
        AfficherFormulaire(New FrmApprovisionnement())
    End Sub

    Private Sub BtnMenuUtilisateurs_Click(sender As Object, e As EventArgs) Handles btnMenuUtilisateurs.Click
        ActivateButton(sender)
        AfficherFormulaire(New FrmUtilisateurs())
    End Sub

    Private Sub Button_MouseEnter(sender As Object, e As EventArgs) _
        Handles IconButtonHome.MouseEnter, IconButtonSell.MouseEnter, IconButtonClient.MouseEnter,
                IconButtonLivraison.MouseEnter, IconButtonRapport.MouseEnter,
              btnMenuParametres.MouseEnter, btnMenuStatistiques.MouseEnter, btnMenuSync.MouseEnter,
              btnMenuProduits.MouseEnter, btnMenuCategories.MouseEnter, btnMenuFournisseurs.MouseEnter,
              btnMenuApprovisionnements.MouseEnter, btnMenuCredits.MouseEnter, btnMenuRetours.MouseEnter,
              btnMenuDevis.MouseEnter, btnMenuTravaux.MouseEnter,
              btnMenuDepenses.MouseEnter, btnMenuUtilisateurs.MouseEnter
        ' Hover colours apply to every menu button except currentBtn, so the selected button keeps
        ' its highlight.
        Dim b As FontAwesome.Sharp.IconButton = DirectCast(sender, FontAwesome.Sharp.IconButton)
        If b IsNot currentBtn Then
            b.BackColor = Color.FromArgb(30, 45, 90)
            b.ForeColor = Color.FromArgb(210, 225, 245)
            b.IconColor = Color.FromArgb(210, 225, 245)
        End If
    End Sub

    Private Sub Button_MouseLeave(sender As Object, e As EventArgs) _
        Handles IconButtonHome.MouseLeave, IconButtonSell.MouseLeave, IconButtonClient.MouseLeave,
                IconButtonLivraison.MouseLeave, IconButtonRapport.MouseLeave,
             btnMenuParametres.MouseLeave, btnMenuStatistiques.MouseLeave, btnMenuSync.MouseLeave,
             btnMenuProduits.MouseLeave, btnMenuCategories.MouseLeave, btnMenuFournisseurs.MouseLeave,
             btnMenuApprovisionnements.MouseLeave, btnMenuCredits.MouseLeave, btnMenuRetours.MouseLeave,
             btnMenuDevis.MouseLeave, btnMenuTravaux.MouseLeave,
             btnMenuDepenses.MouseLeave, btnMenuUtilisateurs.MouseLeave
        Dim b As FontAwesome.Sharp.IconButton = DirectCast(sender, FontAwesome.Sharp.IconButton)
        If b IsNot currentBtn Then
            ' Restores the same idle colours as DisableButton, again skipping the selected button.
            b.BackColor = ThemeColor.SecondaryColor
            b.ForeColor = Color.FromArgb(148, 163, 184)
            b.IconColor = Color.FromArgb(148, 163, 184)
        End If
    End Sub

    Private Sub PnlContent_Paint(sender As Object, e As PaintEventArgs) Handles PnlContent.Paint

    End Sub
End Class
