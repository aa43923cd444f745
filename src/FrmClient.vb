Imports System.ComponentModel

''' <summary>
''' Creates or edits one row of the clients table. FrmRechercheClient sets ClientId before
''' ShowDialog: 0 opens an empty form for a new client, a value above 0 loads that client. A
''' successful save closes with DialogResult.OK and leaves the saved id in ClientId; Annuler and
''' the close box give Cancel. Validation messages go to lblErreur, so the dialog stays open for
''' correction.
''' </summary>
Public Class FrmClient

    ''' <summary>
    ''' 0 = nouveau client ; > 0 = client à modifier. After an insert it holds the new id, which
    ''' the caller reads back to select the client.
    ''' </summary>
    <Browsable(False)>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property ClientId As Integer = 0

    Private Sub FrmClient_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Defaults for a new client: private person, active, the same default country as the
        ' table.
        cmbType.SelectedIndex = 0
        txtPays.Text = "Burkina Faso"

        If ClientId > 0 Then
            lblTitre.Text = "  Modifier le client"
            ChargerClient()
        End If
    End Sub

    ''' <summary>
    ''' Fills the fields from the stored row. An unknown id leaves the defaults in place.
    ''' </summary>
    Private Sub ChargerClient()
        Try
            Dim dt = DBConfig.ExecDataTable("SELECT * FROM clients WHERE id_client = @id",
                                            {DBConfig.P("@id", ClientId)})
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return

            Dim r = dt.Rows(0)
            Dim txt As Func(Of String, String) = Function(col As String) If(r.IsNull(col), "", r(col).ToString())

            ' A type outside the list (the CHECK also allows '') falls back to "particulier".
            cmbType.SelectedIndex = Math.Max(0, cmbType.Items.IndexOf(txt("type_client")))
            txtNom.Text            = txt("nom")
            txtPrenom.Text         = txt("prenom")
            txtSociete.Text        = txt("societe")
            txtContactSociete.Text = txt("contact_societe")
            txtRccm.Text           = txt("rccm")
            txtIfu.Text            = txt("ifu")
            txtTelephone.Text      = txt("telephone")
            txtTelephone2.Text     = txt("telephone2")
            txtEmail.Text          = txt("email")
            txtVille.Text          = txt("ville")
            txtAdresse.Text        = txt("adresse")
            txtCodePostal.Text     = txt("code_postal")
            txtPays.Text           = If(r.IsNull("pays"), "Burkina Faso", r("pays").ToString())
            nudRemise.Value        = If(r.IsNull("remise_habituelle"), 0D, CDec(r("remise_habituelle")))
            nudPlafond.Value       = If(r.IsNull("plafond_credit"), 0D, CDec(r("plafond_credit")))
            txtNotes.Text          = txt("notes")
            chkActif.Checked       = r.IsNull("est_actif") OrElse CInt(r("est_actif")) <> 0
        Catch ex As Exception
            lblErreur.Text = "Erreur chargement : " & ex.Message
        End Try
    End Sub

    Private Sub btnEnregistrer_Click(sender As Object, e As EventArgs) Handles btnEnregistrer.Click
        lblErreur.Text = ""
        Dim typeClient As String = cmbType.SelectedItem.ToString()

        ' The name is the only required field: the company name for a "société", the surname
        ' otherwise. Whitespace alone counts as empty. Amounts come from NumericUpDown boxes, so
        ' they are always numbers.
        If typeClient = "société" Then
            If String.IsNullOrWhiteSpace(txtSociete.Text) Then
                lblErreur.Text = "Le nom de la société est obligatoire."
                txtSociete.Focus()
                Return
            End If
        ElseIf String.IsNullOrWhiteSpace(txtNom.Text) Then
            lblErreur.Text = "Le nom du client est obligatoire."
            txtNom.Focus()
            Return
        End If

        ' DBConfig.P stores an empty string as NULL, so blank optional fields stay NULL.
        Dim ps = {DBConfig.P("@type", typeClient),
                  DBConfig.P("@nom", txtNom.Text.Trim()),
                  DBConfig.P("@prenom", txtPrenom.Text.Trim()),
                  DBConfig.P("@societe", txtSociete.Text.Trim()),
                  DBConfig.P("@rccm", txtRccm.Text.Trim()),
                  DBConfig.P("@ifu", txtIfu.Text.Trim()),
                  DBConfig.P("@contact", txtContactSociete.Text.Trim()),
                  DBConfig.P("@email", txtEmail.Text.Trim()),
                  DBConfig.P("@tel", txtTelephone.Text.Trim()),
                  DBConfig.P("@tel2", txtTelephone2.Text.Trim()),
                  DBConfig.P("@adr", txtAdresse.Text.Trim()),
                  DBConfig.P("@ville", txtVille.Text.Trim()),
                  DBConfig.P("@cp", txtCodePostal.Text.Trim()),
                  DBConfig.P("@pays", txtPays.Text.Trim()),
                  DBConfig.P("@remise", nudRemise.Value),
                  DBConfig.P("@plafond", nudPlafond.Value),
                  DBConfig.P("@notes", txtNotes.Text.Trim()),
                  DBConfig.P("@actif", If(chkActif.Checked, 1, 0)),
                  DBConfig.P("@id", ClientId)}

        Try
            If ClientId > 0 Then
                ' date_modification and last_modified are stamped with the same clock as the
                ' table defaults.
                DBConfig.ExecNonQueryWithRetry(
                    "UPDATE clients SET type_client = @type, nom = @nom, prenom = @prenom, societe = @societe, " &
                    "  rccm = @rccm, ifu = @ifu, contact_societe = @contact, email = @email, telephone = @tel, " &
                    "  telephone2 = @tel2, adresse = @adr, ville = @ville, code_postal = @cp, pays = @pays, " &
                    "  remise_habituelle = @remise, plafond_credit = @plafond, notes = @notes, est_actif = @actif, " &
                    "  date_modification = strftime('%Y-%m-%dT%H:%M:%f', 'now'), " &
                    "  last_modified = strftime('%Y-%m-%dT%H:%M:%f', 'now') " &
                    "WHERE id_client = @id", ps, 3)
            Else
                ' RETURNING gives the new id on the same connection as the insert; date_creation,
                ' date_modification and last_modified take their defaults.
                ClientId = CInt(LocalDB.ExecScalar(
                    "INSERT INTO clients (type_client, nom, prenom, societe, rccm, ifu, contact_societe, email, " &
                    "  telephone, telephone2, adresse, ville, code_postal, pays, remise_habituelle, plafond_credit, " &
                    "  notes, est_actif) " &
                    "VALUES (@type, @nom, @prenom, @societe, @rccm, @ifu, @contact, @email, @tel, @tel2, @adr, " &
                    "  @ville, @cp, @pays, @remise, @plafond, @notes, @actif) RETURNING id_client", ps))
            End If

            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
            lblErreur.Text = "Erreur enregistrement : " & ex.Message
        End Try
    End Sub

End Class
