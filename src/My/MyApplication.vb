Imports System.Windows.Forms
Imports System.ComponentModel
Imports Microsoft.VisualBasic.ApplicationServices

Namespace My

    ' ══════════════════════════════════════════════════════════════════════════
    '  MyApplication — Démarrage de BrasavanPrint
    '
    '  Flux de démarrage (dans l'ordre) :
    '    A. Vérification / activation de la licence
    '    B. Initialisation de la base de données locale
    '    C. Écran de connexion
    '
    '  La logique de licence est gérée par la classe LicenseManager.
    '  Ce fichier ne la ré-implémente pas.
    ' ══════════════════════════════════════════════════════════════════════════

    Partial Friend Class MyApplication

        ''' <summary>
        ''' Runs the whole startup sequence as the Startup handler, and any step can set e.Cancel to
        ''' end the application before the main form is created. A first argument of --admin or
        ''' /admin opens only the licence administration dialog. Otherwise a splash screen shows for
        ''' two seconds, then CheckLicense must return True. The local database is prepared, the
        ''' offset is applied, and sync may start. The first administrator account is created if
        ''' none exists, and the login dialog decides whether Form1 opens; each cancel after sync
        ''' has started stops sync first.
        ''' </summary>
        Private Sub MyApplication_Startup(sender As Object,
                                          e As StartupEventArgs) Handles Me.Startup

            ' ── Mode administration ───────────────────────────────────────────
            '
            '  Déclenchement via argument de ligne de commande :
            '    BrasavanPrint.exe --admin
            '    BrasavanPrint.exe /admin
            '
            '  Si --admin est détecté :
            '    1. On affiche FrmAdminLicense
            '    2. On annule le démarrage normal quelle que soit la réponse
            Dim cmdArgs As String() = System.Environment.GetCommandLineArgs()
            ' Index 0 of GetCommandLineArgs is the executable path, so only the first user
            ' argument is tested, and the match ignores case ("/ADMIN" matches too).
            If cmdArgs.Length > 1 AndAlso
               (cmdArgs(1).ToLowerInvariant() = "--admin" OrElse
                cmdArgs(1).ToLowerInvariant() = "/admin") Then
                ' The Using block disposes the dialog, and its DialogResult is not read, so every
                ' outcome ends in the same cancel.
                Using dlgAdminLic As New FrmAdminLicense()
                    dlgAdminLic.ShowDialog()
                End Using
                ' On quitte toujours après avoir traité la demande admin
                e.Cancel = True
                Return
            End If

            ' ── Écran de démarrage ────────────────────────────────────────────
            Dim splash As New FrmSplash()
            ' Any failure while showing the splash is swallowed, so a broken splash never blocks
            ' the licence and database steps.
            Try
                splash.Show()
                splash.Refresh()
                My.Application.DoEvents()
                ' This is a fixed two-second pause on the UI thread; the DoEvents call just before
                ' it lets the splash paint first.
                System.Threading.Thread.Sleep(2000)
            Catch
                ' Si le splash échoue, on continue quand même
            Finally
                ' Close and Dispose have their own Try so that an error while tearing down the
                ' splash is also ignored.
                Try
                    splash.Close()
                    splash.Dispose()
                Catch
                End Try
            End Try

            ' ── A. Licence ────────────────────────────────────────────────────
            If Not CheckLicense() Then
                ' A False from CheckLicense already means the user saw an error or cancelled
                ' activation, so startup ends here without another message.
                e.Cancel = True
                Return
            End If

            ' ── B. Base de données ────────────────────────────────────────────
            '
            '  On lit LocalDB.IsInitialized() AVANT d'appeler Initialize() pour
            '  déterminer si c'est un premier lancement.
            Try
                ' IsInitialized must be read before Initialize runs, since initialising would make
                ' every launch look like a repeat launch.
                Dim isFirstLaunch As Boolean = Not LocalDB.IsInitialized()
                DatabaseInitializer.Initialize(isFirstLaunch)
            Catch dbEx As Exception
                ' Database errors only warn; startup goes on to the offset, sync, user check and
                ' login steps.
                MessageBox.Show(
                    "Erreur lors de l'initialisation de la base de données locale :" & vbCrLf &
                    dbEx.Message & vbCrLf & vbCrLf &
                    "L'application peut continuer, mais certaines données pourraient manquer.",
                    "Avertissement base de données",
                    MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

            ' ── B bis. Application du décalage ────────────────────────────────
            '
            '  Juste après l'initialisation de la base.
            PosteSeed.AppliquerDecalage()

            ' ── B ter. Démarrage de la synchronisation automatique ────────────
            '
            '  Si la synchronisation est activée, elle démarre maintenant
            '  en arrière-plan.
            If SyncService.IsSyncEnabled Then
                ' Sync starts before the user and login checks, which is why both of those cancel
                ' paths call StopAutoSync.
                SyncService.StartAutoSync()
            End If

            ' ── B quater. Vérification de l'existence d'utilisateurs ──────────
            '
            '  Si aucun utilisateur actif n'existe en base, on ouvre Register
            '  en mode création initiale.
            Try
                ' nbUsers stays 0 when the query returns no rows, so an empty or missing result
                ' also opens first-account creation.
                Dim nbUsers As Long = 0
                Dim dtCount = DBConfig.ExecDataTable(
                    "SELECT COUNT(*) AS Nb FROM utilisateurs WHERE is_deleted = 0", Nothing)
                If dtCount IsNot Nothing AndAlso dtCount.Rows.Count > 0 Then
                    ' Convert.ToInt64 accepts whatever numeric type the COUNT column comes back
                    ' as; for example 3 skips registration, 0 opens it.
                    nbUsers = Convert.ToInt64(dtCount.Rows(0)("Nb"))
                End If

                If nbUsers = 0 Then
                    ' Only an OK from the registration dialog lets startup continue to login;
                    ' closing it any other way cancels the launch.
                    Using regInit As New Register() With {.ModeCreationInitiale = True}
                        If regInit.ShowDialog() <> DialogResult.OK Then
                            e.Cancel = True
                            SyncService.StopAutoSync()
                            Return
                        End If
                    End Using
                End If
            Catch ex As Exception
                ' If the count query or the registration dialog throws, the user is warned and
                ' startup still goes on to the login screen.
                MessageBox.Show(
                    "Erreur lors de la vérification des comptes utilisateurs :" & vbCrLf &
                    ex.Message,
                    "Avertissement base de données",
                    MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try

            ' ── C. Écran de connexion ─────────────────────────────────────────
            Using login As New Frmlogin()
                ' On OK, startup completes and the framework creates Form1 as the main form, so
                ' the application runs until that form closes.
                If login.ShowDialog() <> DialogResult.OK Then
                    ' Annule TOUT : démarrage, login ET MainForm.
                    e.Cancel = True
                    ' On arrête la synchronisation automatique avant la fermeture.
                    SyncService.StopAutoSync()
                End If
            End Using
        End Sub


        ' ── Vérification du statut de la licence ──────────────────────────────

        Private Function CheckLicense() As Boolean
            ' Only a status of Valid or GracePeriod, or a successful activation dialog, lets this
            ' function return True.
            Dim info As LicenseInfo = LicenseManager.GetCurrentLicense()

            Select Case info.Status

                'Cas spécial 0 : incohérence de l'horloge système
                Case LicenseStatus.ClockFraud
                    MessageBox.Show(
                        "⚠  Incohérence d'horloge système détectée." & vbCrLf & vbCrLf &
                        "L'horloge de cet ordinateur semble être en retard de plus de 2 jours " &
                        "par rapport à la dernière vérification en ligne." & vbCrLf & vbCrLf &
                        "1. Corrigez la date et l'heure de votre ordinateur." & vbCrLf &
                        "2. Connectez-vous à internet." & vbCrLf &
                        "3. Cliquez sur « Vérifier / réactiver en ligne »." & vbCrLf & vbCrLf &
                        "Si le problème persiste, contactez votre revendeur.",
                        "Sécurité — Vérification d'horloge requise",
                        MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    ' The activation dialog's result is returned directly, so re-checking online
                    ' after fixing the clock lets startup go on in the same run.
                    Return ShowActivationDialog(
                        "Corrigez la date/heure système, connectez-vous à internet" & vbCrLf &
                        "puis cliquez sur « Vérifier / réactiver en ligne ».")

                ' Cas nominal : licence valide ou en période de grâce
                Case LicenseStatus.Valid, LicenseStatus.GracePeriod
                    ' Vérification silencieuse : son résultat ne bloque pas le démarrage.
                    LicenseManager.IsLicenseValid()

                    ' Avertissement si la licence expire bientôt (<= 14 jours)
                    ' N'affecte que les licences périodiques
                    If info.LicenseType = LicenseType.Periodic AndAlso
                       info.DaysRemaining <= 14 AndAlso info.DaysRemaining > 0 Then
                        ' The warning shows only when DaysRemaining is between 1 and 14. For
                        ' example, 14 or 1 warns, while 15 or 0 does not, and other licence types
                        ' never warn here.
                        MessageBox.Show(
                            $"Votre licence expire dans {info.DaysRemaining} jour(s) ({info.ExpiryDate:dd/MM/yyyy}).{vbCrLf}" &
                            "Contactez votre revendeur pour la renouveler.",
                            "Avertissement de licence",
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        ' L'application continue — on informe, on ne bloque pas
                    End If

                    ' A near-expiry warning never changes the result.
                    Return True

                ' Cas 1 : aucune licence présente (premier lancement)
                ' → redirection vers l'activation, pas d'avertissement agressif
                Case LicenseStatus.NotActivated
                    ' A missing licence goes straight to activation, with no error box first.
                    Return ShowActivationDialog(
                        "Aucune licence active. Activez votre copie de BrasavanPrint.")

                ' Cas 2 : licence périodique expirée
                Case LicenseStatus.Expired
                    Dim expMsg As String =
                        $"Votre licence a expiré le {info.ExpiryDate:dd/MM/yyyy}.{vbCrLf}" &
                        "Saisissez une nouvelle clé pour continuer."
                    ' The expiry date is formatted dd/MM/yyyy, the same as in the near-expiry
                    ' warning.
                    Return ShowActivationDialog(expMsg)

                ' Cas 3 : licence révoquée administrativement
                Case LicenseStatus.Revoked
                    MessageBox.Show(
                        "Cette licence a été révoquée." & vbCrLf &
                        "Contactez votre revendeur pour plus d'informations.",
                        "Licence révoquée", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ' Revocation offers no activation dialog, so the only way out is the message
                    ' and a cancelled startup.
                    Return False

                ' Cas 4 : licence liée à une autre machine
                Case LicenseStatus.MachineMismatch
                    MessageBox.Show(
                        "Cette licence est liée à une autre machine." & vbCrLf &
                        "Contactez votre revendeur pour transférer votre licence.",
                        "Machine non autorisée", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ' As with revocation, a licence bound to another machine ends startup without
                    ' offering activation.
                    Return False

                ' Cas 5 : fichier de licence corrompu
                Case LicenseStatus.InvalidKey
                    MessageBox.Show(
                        "Le fichier de licence est corrompu." & vbCrLf &
                        "Réactivez votre copie avec votre clé de licence.",
                        "Licence invalide", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ' Supprimer le fichier corrompu avant d'ouvrir le dialogue
                    LicenseManager.ClearLicense()
                    Return ShowActivationDialog(
                        "Saisissez votre clé de licence pour continuer.")

                ' Any status not listed above falls back to the activation dialog instead of
                ' refusing outright.
                Case Else
                    Return ShowActivationDialog("Activation requise.")
            End Select
        End Function

        ''' <summary>
        ''' Ouvre le dialogue d'activation. Retourne True si activé avec succès.
        ''' </summary>
        Private Function ShowActivationDialog(message As String) As Boolean
            Using frm As New FrmActivation()
                ' Only DialogResult.OK counts as success; closing or cancelling the form falls
                ' through to the warning below.
                If frm.ShowDialog() = DialogResult.OK Then
                    Return True
                End If
            End Using

            ' Activation annulée
            MessageBox.Show(
                "L'application ne peut pas démarrer sans licence valide.",
                "BrasavanPrint", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ' The False here becomes the e.Cancel at the licence step of Startup.
            Return False
        End Function

    End Class

End Namespace
