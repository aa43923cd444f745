Imports System.Drawing.Drawing2D

''' <summary>
''' Keeps a borderless window in step with the shared SyncService: on load it subscribes to the
''' service's start, completion, failure and status events, refreshes the licence, then fills the
''' header, status line, history grid and auto-sync box. The events may be raised off the UI thread,
''' so every handler goes through InvokeUI before touching a control, and each writes to the
''' colour-coded journal through AjouterLog. The four action handlers share one guard order: they
''' return when the licence lacks sync and refuse when the service reports a sync already running.
''' Subscriptions made in Load are removed in FormClosed.
''' </summary>
Public Class FrmSync

    ' ══════════════════════════════════════════════════════════════════════════
    ' INITIALISATION
    ' ══════════════════════════════════════════════════════════════════════════

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub FrmSync_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        AutoScroll = True
        ' A minimum width of 850 with a height of 0 gives a horizontal scrollbar only when the
        ' client area becomes narrower than 850 pixels, and sets no vertical minimum.
        AutoScrollMinSize = New Size(850, 0)
    End Sub
    Private _lastPushed As Integer = 0
    Private _lastPulled As Integer = 0
    Private Async Sub FrmSync_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Queued with BeginInvoke so the theme is applied after this handler's current message
        ' finishes, not in the middle of Load.
        Me.BeginInvoke(New Action(Sub() DgvHelper.AppliquerThemeClair(dgvHistorique)))

        ' S'abonner aux événements de sync
        AddHandler SyncService.SyncStarted, AddressOf OnSyncStarted
        ' Handlers are attached before the first Await, so sync events that arrive while the
        ' licence refresh is pending are already shown in the journal.
        AddHandler SyncService.SyncCompleted, AddressOf OnSyncCompleted
        AddHandler SyncService.SyncFailed, AddressOf OnSyncFailed
        AddHandler SyncService.SyncStatusChanged, AddressOf OnSyncStatusChanged
        ' Rafraîchir le statut licence depuis le cloud BEFORE checking sync availability
        Await LicenseManager.RefreshLicenseFromServer()
        ' Informations serveur (visible par le propriétaire)
        AfficherInfoCloud()

        ' Vérifier si le service sync est inclus dans la licence
        ConfigurerSelonLicence()

        ' Afficher le dernier sync connu
        MettreAJourDernierSync()

        ' Historique
        InitialiserColonnesHistorique()
        ' ChargerHistorique adds six values per row, so the columns must be created first and in
        ' this order.
        ChargerHistorique()

        ' Statut connexion
        VerifierConnexion()

        ' Sync auto actif ?
        chkAutoSync.Checked = SyncService.IsRunning

        ' VerifierConnexion is not awaited, so this line can be logged before the connection
        ' result appears.
        AjouterLog("Panneau de synchronisation ouvert.", Color.FromArgb(100, 130, 170))
    End Sub

    ''' <summary>
    ''' Without these removals the service would keep references to the closed form and go on
    ''' calling its handlers.
    ''' </summary>
    Private Sub FrmSync_FormClosed(sender As Object, e As EventArgs) Handles MyBase.FormClosed, MyBase.Disposed
        ' Form1 remplace l'écran par Dispose, sans Close : Disposed désabonne aussi dans ce cas.
        RemoveHandler SyncService.SyncStarted, AddressOf OnSyncStarted
        RemoveHandler SyncService.SyncCompleted, AddressOf OnSyncCompleted
        RemoveHandler SyncService.SyncFailed, AddressOf OnSyncFailed
        RemoveHandler SyncService.SyncStatusChanged, AddressOf OnSyncStatusChanged
    End Sub

    ''' <summary>
    ''' Indique si un serveur de sauvegarde cloud est configuré dans la licence.
    ''' </summary>
    Private Sub AfficherInfoCloud()
        Try
            Dim license = LicenseManager.GetCurrentLicense()
            ' Only the presence of a non-blank host is checked and reported; the host value itself
            ' is never displayed.
            If license IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(license.CloudHost) Then
                lblCloudInfo.Text = "Sauvegarde cloud : configurée"
                lblCloudInfo.ForeColor = Color.FromArgb(99, 179, 237)
            Else
                lblCloudInfo.Text = "Serveur cloud : non configuré dans votre licence"
                lblCloudInfo.ForeColor = Color.FromArgb(180, 130, 0)
            End If
        Catch
            ' Any exception while reading the licence ends up here, so the label always shows one
            ' of three states.
            lblCloudInfo.Text = "Serveur cloud : lecture licence impossible"
            lblCloudInfo.ForeColor = Color.FromArgb(180, 60, 60)
        End Try
    End Sub

    ''' <summary>
    ''' Verrouille l'interface si le service de sauvegarde cloud
    ''' n'est pas inclus dans la licence active.
    ''' </summary>
    Private Sub ConfigurerSelonLicence()
        ' Only btnSyncNow and chkAutoSync are disabled; the push-all and reimport buttons stay
        ' clickable and rely on their own IsSyncEnabled checks.
        If Not SyncService.IsSyncEnabled Then
            btnSyncNow.Enabled = False
            chkAutoSync.Enabled = False
            btnSyncNow.Text = "⊘  Synchronisation non disponible"
            btnSyncNow.BackColor = Color.FromArgb(40, 45, 60)
            lblStatutConnexion.Text = "Service de sauvegarde non activé"
            lblStatutConnexion.ForeColor = Color.FromArgb(120, 100, 60)
            SetStatutDot(Color.FromArgb(180, 130, 0))
            AjouterLog("Service de sauvegarde cloud non inclus dans votre licence.", Color.FromArgb(180, 130, 0))
            AjouterLog("Contactez votre revendeur pour activer la sauvegarde en ligne.", Color.FromArgb(120, 100, 60))
        End If
    End Sub

    ' ══════════════════════════════════════════════════════════════════════════
    ' HISTORIQUE
    ' ══════════════════════════════════════════════════════════════════════════

    Private Sub InitialiserColonnesHistorique()
        ' Clearing first means a second call rebuilds the columns instead of adding six more.
        dgvHistorique.Columns.Clear()

        ' In Fill mode the widths are shared by weight: 30+15+15+12+14+30 = 116, so the date
        ' column gets 30/116, about 26% of the grid width.
        dgvHistorique.Columns.Add(New DataGridViewTextBoxColumn() With {
            .Name = "colDate", .HeaderText = "Date / Heure", .FillWeight = 30
        })
        dgvHistorique.Columns.Add(New DataGridViewTextBoxColumn() With {
            .Name = "colPush", .HeaderText = "↑ Envoyés", .FillWeight = 15,
            .DefaultCellStyle = New DataGridViewCellStyle() With {
                .ForeColor = Color.FromArgb(99, 179, 237),
                .Alignment = DataGridViewContentAlignment.MiddleCenter
            }
        })
        dgvHistorique.Columns.Add(New DataGridViewTextBoxColumn() With {
            .Name = "colPull", .HeaderText = "↓ Reçus", .FillWeight = 15,
            .DefaultCellStyle = New DataGridViewCellStyle() With {
                .ForeColor = Color.FromArgb(104, 211, 145),
                .Alignment = DataGridViewContentAlignment.MiddleCenter
            }
        })
        dgvHistorique.Columns.Add(New DataGridViewTextBoxColumn() With {
            .Name = "colTotal", .HeaderText = "Total", .FillWeight = 12,
            .DefaultCellStyle = New DataGridViewCellStyle() With {
                .ForeColor = Color.FromArgb(214, 158, 46),
                .Alignment = DataGridViewContentAlignment.MiddleCenter
            }
        })
        dgvHistorique.Columns.Add(New DataGridViewTextBoxColumn() With {
            .Name = "colStatut", .HeaderText = "Statut", .FillWeight = 14
        })
        dgvHistorique.Columns.Add(New DataGridViewTextBoxColumn() With {
            .Name = "colMsg", .HeaderText = "Détail / Erreur", .FillWeight = 30
        })
    End Sub

    Private Sub ChargerHistorique()
        Try
            ' Rows are cleared before reading, so a failure further down leaves only the rows
            ' added before the exception.
            dgvHistorique.Rows.Clear()

            Dim dt = SyncService.GetSyncHistory(20)
            For Each row As DataRow In dt.Rows
                Dim dateStr As String = ""
                Try
                    ' The stored value is read as UTC and converted to local time; if it cannot be
                    ' parsed, the raw text is shown instead.
                    Dim dt2 = DateTime.Parse(row("date_utc").ToString()).ToLocalTime()
                    dateStr = dt2.ToString("dd/MM/yyyy HH:mm:ss")
                Catch
                    dateStr = row("date_utc").ToString()
                End Try

                Dim pushed = row("pushed").ToString()
                Dim pulled = row("pulled").ToString()
                Dim total = row("total").ToString()
                Dim statut = row("statut").ToString()
                ' A database null in the message column becomes an empty string rather than the
                ' text of DBNull.
                Dim msg = If(row("message") Is DBNull.Value, "", row("message").ToString())

                Dim idx = dgvHistorique.Rows.Add(dateStr, pushed, pulled, total, statut, msg)

                ' The comparison is exact and case-sensitive, so only a status of exactly "erreur"
                ' turns the row red.
                If statut = "erreur" Then
                    dgvHistorique.Rows(idx).DefaultCellStyle.ForeColor = Color.FromArgb(252, 100, 100)
                End If
            Next

            If dgvHistorique.Rows.Count = 0 Then
                ' A placeholder row is added when nothing was loaded, so an empty grid never looks
                ' like a display problem.
                dgvHistorique.Rows.Add("—", "—", "—", "—", "Aucune sync effectuée", "")
            End If

        Catch ex As Exception
            ' Silencieux
        End Try
    End Sub

    ' ══════════════════════════════════════════════════════════════════════════
    ' ÉVÉNEMENTS DE SYNC
    ' ══════════════════════════════════════════════════════════════════════════

    Private Sub OnSyncStarted()
        ' Only the button's look changes here; re-enabling it is left to OnSyncCompleted and
        ' OnSyncFailed.
        InvokeUI(Sub()
                     btnSyncNow.Enabled = False
                     btnSyncNow.Text = "⟳  Synchronisation en cours..."
                     btnSyncNow.BackColor = Color.FromArgb(40, 60, 120)
                     AjouterLog("━━━ Début de la synchronisation ━━━", Color.FromArgb(67, 97, 238))
                 End Sub)
    End Sub

    Private Sub OnSyncCompleted(totalPushed As Integer, totalPulled As Integer)
        ' Written on the calling thread before the UI update is queued.
        _lastPushed = totalPushed
        _lastPulled = totalPulled
        InvokeUI(Sub()
                     ' The button is re-enabled from the licence state rather than set to True, so
                     ' an unlicensed session stays locked after a sync ends.
                     btnSyncNow.Enabled = SyncService.IsSyncEnabled
                     btnSyncNow.Text = "⟳  Synchroniser maintenant"
                     btnSyncNow.BackColor = Color.FromArgb(67, 97, 238)

                     lblPushVal.Text = totalPushed.ToString()
                     lblPullVal.Text = totalPulled.ToString()
                     ' The tile shows the sum of both directions, e.g. 12 pushed and 5 pulled
                     ' display 17.
                     lblTotalVal.Text = (totalPushed + totalPulled).ToString()

                     MettreAJourDernierSync()
                     ' The history is reloaded so that the entry for the sync that just finished
                     ' appears.
                     ChargerHistorique()
                     AjouterLog($"━━━ Sync terminée — ↑{totalPushed} envoyés, ↓{totalPulled} reçus ━━━", Color.FromArgb(104, 211, 145))
                 End Sub)
    End Sub

    Private Sub OnSyncFailed(errorMessage As String)
        InvokeUI(Sub()
                     btnSyncNow.Enabled = SyncService.IsSyncEnabled
                     btnSyncNow.Text = "⟳  Synchroniser maintenant"
                     btnSyncNow.BackColor = Color.FromArgb(67, 97, 238)

                     ' The counters are left unchanged on failure, and the history is reloaded so
                     ' an error entry can appear in red.
                     ChargerHistorique()
                     AjouterLog($"✗ ERREUR : {errorMessage}", Color.FromArgb(252, 100, 100))
                 End Sub)
    End Sub

    Private Sub OnSyncStatusChanged(message As String)
        InvokeUI(Sub() AjouterLog(message, Color.FromArgb(180, 200, 230)))
    End Sub

    ' ══════════════════════════════════════════════════════════════════════════
    ' CONNEXION & STATUT
    ' ══════════════════════════════════════════════════════════════════════════

    Private Async Sub VerifierConnexion()
        ' Awaited here, so the label keeps its initial "Vérification..." text until the check
        ' returns.
        Dim connected = Await SyncService.CanReachSyncApiAsync(4)
        InvokeUI(Sub()
                     ' The continuation of an Async Sub started on the UI thread normally resumes
                     ' there, in which case InvokeUI simply runs the lambda directly.
                     If connected Then
                         lblStatutConnexion.Text = "Connecté au serveur cloud"
                         lblStatutConnexion.ForeColor = Color.FromArgb(104, 211, 145)
                         SetStatutDot(Color.FromArgb(72, 199, 116))
                     Else
                         ' Une erreur de vérification réseau n'invalide pas une licence active.
                         ' On affiche simplement que la connexion cloud n'est pas disponible.
                         If SyncService.IsSyncEnabled Then
                             ' When sync is not licensed this branch does nothing, so the "service
                             ' not activated" text set by ConfigurerSelonLicence stays in place.
                             lblStatutConnexion.Text = "Serveur cloud hors ligne"
                             lblStatutConnexion.ForeColor = Color.FromArgb(252, 129, 74)
                             SetStatutDot(Color.FromArgb(220, 80, 60))
                             AjouterLog("Impossible de joindre le serveur cloud. Vérifiez votre connexion.", Color.FromArgb(220, 80, 60))
                         End If
                     End If
                 End Sub)
    End Sub

    ' ══════════════════════════════════════════════════════════════════════════
    ' BOUTONS
    ' ══════════════════════════════════════════════════════════════════════════

    Private Sub chkAutoSync_CheckedChanged(sender As Object, e As EventArgs) Handles chkAutoSync.CheckedChanged
        ' Also covers the case where the box changes state programmatically while sync is
        ' unlicensed: nothing is started, stopped or logged.
        If Not SyncService.IsSyncEnabled Then Return
        ' In Load, assigning Checked from SyncService.IsRunning raises this event only when the
        ' value actually changes, so the service is then started or stopped to match, with a log
        ' line; when it already matches, nothing fires.
        If chkAutoSync.Checked Then
            SyncService.StartAutoSync()
            AjouterLog("Synchronisation automatique activée.", Color.FromArgb(104, 211, 145))
        Else
            SyncService.StopAutoSync()
            AjouterLog("Synchronisation automatique désactivée.", Color.FromArgb(214, 158, 46))
        End If
    End Sub

    Private Sub btnEffacerLog_Click(sender As Object, e As EventArgs) Handles btnEffacerLog.Click
        txtLog.Clear()
    End Sub

    ' ══════════════════════════════════════════════════════════════════════════
    ' JOURNAL
    ' ══════════════════════════════════════════════════════════════════════════

    Private Sub AjouterLog(message As String, couleur As Color)
        ' Guards against late service callbacks that arrive after the log box has been disposed.
        If txtLog.IsDisposed Then Return
        Dim ts = DateTime.Now.ToString("HH:mm:ss")
        ' Putting a zero-length selection at the end makes SelectionColor apply to the appended
        ' text and not to text the user may have selected.
        txtLog.SelectionStart = txtLog.TextLength
        txtLog.SelectionLength = 0
        ' The timestamp is always written in a dim colour, and the message follows in the caller's
        ' colour on the same line.
        txtLog.SelectionColor = Color.FromArgb(60, 80, 120)
        txtLog.AppendText($"[{ts}] ")
        txtLog.SelectionColor = couleur
        txtLog.AppendText(message & vbCrLf)
        ' Keeps the newest entry visible by scrolling to the caret, which now sits at the end.
        txtLog.ScrollToCaret()
    End Sub

    ' ══════════════════════════════════════════════════════════════════════════
    ' UTILITAIRES UI
    ' ══════════════════════════════════════════════════════════════════════════

    Private Sub SetStatutDot(couleur As Color)
        ' The 16×16 bitmap matches picStatut's size, and the 14-pixel circle drawn at (1,1) leaves
        ' a one-pixel margin for anti-aliasing.
        Dim bmp As New Bitmap(16, 16)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.SmoothingMode = SmoothingMode.AntiAlias
            g.Clear(Color.Transparent)
            Using br As New SolidBrush(couleur)
                g.FillEllipse(br, 1, 1, 14, 14)
            End Using
        End Using
        ' Each call replaces the image with a freshly drawn one.
        Dim ancienne = picStatut.Image
        picStatut.Image = bmp
        If ancienne IsNot Nothing Then ancienne.Dispose()
    End Sub

    Private Sub MettreAJourDernierSync()
        Dim lastISO = SyncService.GetLastSyncDate()
        ' The code treats this exact string as "never synced", so any other value is parsed as a
        ' timestamp.
        If lastISO = "1970-01-01T00:00:00" Then
            lblDernierSync.Text = "Dernier sync : jamais effectué"
            Return
        End If
        Try
            Dim dt = DateTime.Parse(lastISO)
            ' The parsed value is subtracted from the current UTC time, so it is handled as a UTC
            ' timestamp.
            Dim ago = DateTime.UtcNow - dt
            Dim agoStr As String
            If ago.TotalMinutes < 2 Then
                agoStr = "il y a quelques secondes"
            ElseIf ago.TotalHours < 1 Then
                ' CType rounds to the nearest integer, so 59.6 minutes is shown as "il y a 60
                ' min".
                agoStr = $"il y a {CType(ago.TotalMinutes, Integer)} min"
            ElseIf ago.TotalDays < 1 Then
                ' Hours are also rounded: 1 h 40 min is 1.67 hours and is shown as "il y a 2 h".
                agoStr = $"il y a {CType(ago.TotalHours, Integer)} h"
            Else
                ' From one day old onward, the absolute local date and time is shown instead of a
                ' relative age.
                agoStr = dt.ToLocalTime().ToString("dd/MM/yyyy HH:mm")
            End If
            lblDernierSync.Text = $"Dernier sync : {agoStr}"
        Catch
            ' An unparseable value is shown raw rather than hiding the label.
            lblDernierSync.Text = $"Dernier sync : {lastISO}"
        End Try
    End Sub

    Private Sub InvokeUI(action As System.Action)
        ' BeginInvoke queues the work and returns at once, so the service thread never waits for
        ' the UI to redraw.
        If InvokeRequired Then BeginInvoke(action) Else action()
    End Sub

    Private Async Sub btnSyncNow_Click(sender As Object, e As EventArgs) Handles btnSyncNow.Click
        If Not SyncService.IsSyncEnabled Then Return
        ' This check is made before the call, so two quick clicks are stopped only if the service
        ' already reports IsSyncing.
        If SyncService.IsSyncing Then
            AjouterLog("Une synchronisation est déjà en cours...", Color.FromArgb(214, 158, 46))
            Return
        End If
        Await SyncService.SyncAsync()
    End Sub

    ''' <summary>
    ''' Pousse toutes les données locales vers le cloud, sans filtre de date,
    ''' y compris les données historiques. Remet d'abord les marqueurs de sync à
    ''' zéro afin que le push renvoie tout — utile pour
    ''' alimenter un cloud vide ou fraîchement réinitialisé.
    ''' </summary>
    Private Async Sub btnForcePushAll_Click(sender As Object, e As EventArgs) Handles btnForcePushAll.Click
        If Not SyncService.IsSyncEnabled Then Return
        If SyncService.IsSyncing Then
            AjouterLog("Une synchronisation est déjà en cours...", Color.FromArgb(214, 158, 46))
            Return
        End If

        ' Button2 is the default, so pressing Enter answers No rather than starting the full push.
        Dim response = MessageBox.Show(
            "⚠  Resynchronisation complète vers le cloud" & vbCrLf & vbCrLf &
            "Cette opération va pousser TOUTES les données locales vers MySQL," & vbCrLf &
            "y compris les données historiques (factures, paiements, produits...)." & vbCrLf & vbCrLf &
            "À utiliser quand la base distante a été vidée ou réinitialisée." & vbCrLf & vbCrLf &
            "Continuer ?",
            "Resync complet", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)

        If response <> DialogResult.Yes Then Return

        btnForcePushAll.Enabled = False
        ' btnSyncNow is not re-enabled here; only the SyncCompleted and SyncFailed handlers set it
        ' again.
        btnSyncNow.Enabled = False
        AjouterLog("━━━ Réinitialisation des marqueurs de sync... ━━━", Color.FromArgb(150, 240, 190))

        ' Must come before SyncAsync: the reset markers are what make this ordinary sync send all
        ' local data instead of only recent changes.
        SyncService.ResetSyncTimestamps()

        AjouterLog("Marqueurs réinitialisés — envoi de TOUTES les données en cours...", Color.FromArgb(150, 240, 190))
        Await SyncService.SyncAsync()

        btnForcePushAll.Enabled = True
    End Sub

    ''' <summary>
    ''' Supprime toutes les données locales et les remplace intégralement par
    ''' les données du cloud MySQL. ATTENTION : les modifications locales non
    ''' synchronisées seront perdues.
    ''' </summary>
    Private Async Sub btnResetFromMySQL_Click(sender As Object, e As EventArgs) Handles btnResetFromMySQL.Click
        If Not SyncService.IsSyncEnabled Then
            AjouterLog("Licence sans service de sauvegarde cloud — réimportation impossible.", Color.FromArgb(252, 100, 100))
            Return
        End If
        If SyncService.IsSyncing Then
            AjouterLog("Une synchronisation est déjà en cours...", Color.FromArgb(214, 158, 46))
            Return
        End If

        ' ── Garde-fou : ne jamais écraser des données locales non synchronisées ──
        Dim pendingCount = SyncService.CountUnsyncedLocalChanges()
        If pendingCount > 0 Then
            Dim pending = MessageBox.Show(
                $"⚠  {pendingCount} enregistrement(s) local(aux) n'ont PAS encore été" & vbCrLf &
                "synchronisés vers le cloud (ventes, comptes, produits...)." & vbCrLf & vbCrLf &
                "Si vous réimportez maintenant, ces enregistrements risquent" & vbCrLf &
                "d'être ÉCRASÉS par les versions du cloud et définitivement perdus." & vbCrLf & vbCrLf &
                "Recommandé : lancer d'abord une synchronisation pour" & vbCrLf &
                "sauvegarder ces données dans le cloud." & vbCrLf & vbCrLf &
                "• OUI  → synchroniser d'abord (recommandé), puis relancez la réimportation" & vbCrLf &
                "• NON  → continuer la réimportation SANS synchroniser (risque de perte)" & vbCrLf &
                "• ANNULER → ne rien faire",
                "Données locales non synchronisées",
                MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)

            ' Yes leads to a plain sync and then returns without importing, so the user must click
            ' the button again to reimport; No falls through to the final confirmation.
            If pending = DialogResult.Cancel Then Return
            If pending = DialogResult.Yes Then
                AjouterLog($"Garde-fou : {pendingCount} enregistrement(s) non synchronisé(s) — synchronisation préalable...", Color.FromArgb(214, 158, 46))
                ' This is a normal sync, so its start and end also reach the button and counters
                ' through the service events.
                Await SyncService.SyncAsync()
                AjouterLog("Synchronisation préalable terminée. Relancez la réimportation si nécessaire.", Color.FromArgb(104, 211, 145))
                MettreAJourDernierSync()
                ChargerHistorique()
                Return
            End If
            ' pending = No → l'utilisateur accepte explicitement de ne pas synchroniser
        End If

        ' ── Confirmation simple de la réimportation ──
        Dim response = MessageBox.Show(
            "⚠  ATTENTION — Réimportation complète depuis MySQL" & vbCrLf & vbCrLf &
            "Cette opération va remplacer TOUTES les données locales" & vbCrLf &
            "par celles présentes sur le serveur MySQL." & vbCrLf & vbCrLf &
            "Toutes les modifications locales non synchronisées seront PERDUES." & vbCrLf & vbCrLf &
            "Continuer ?",
            "Réimportation depuis MySQL", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2)

        ' As with the push-all dialog, Button2 makes No the default answer.
        If response <> DialogResult.Yes Then Return

        ' Only this button is disabled during the pull; the Finally block re-enables it even if
        ' the import throws.
        btnResetFromMySQL.Enabled = False
        AjouterLog("Réimportation complète depuis le cloud en cours...", Color.FromArgb(252, 129, 74))

        Try
            Dim imported = Await SyncService.PullAllFromCloudAsync()
            ' A count of zero is reported as an empty cloud for this licence, with a hint to push
            ' from the main machine first, rather than as a success.
            If imported = 0 Then
                AjouterLog("⚠  Réimportation terminée mais AUCUNE donnée reçue : la base cloud est vide pour cette licence.", Color.FromArgb(214, 158, 46))
                AjouterLog("→ Sur la machine principale de la boutique, lancez d'abord « Tout renvoyer vers le cloud », puis réessayez ici.", Color.FromArgb(214, 158, 46))
            Else
                AjouterLog($"✓ Réimportation terminée — {imported} enregistrement(s) importé(s).", Color.FromArgb(104, 211, 145))
            End If
            ' The last-sync label and the history are refreshed after the import as well, so they
            ' show the state once it has finished.
            MettreAJourDernierSync()
            ChargerHistorique()
        Catch ex As Exception
            AjouterLog("✗ Erreur lors de la réimportation : " & ex.Message, Color.FromArgb(252, 100, 100))
        Finally
            btnResetFromMySQL.Enabled = True
        End Try
    End Sub

End Class
