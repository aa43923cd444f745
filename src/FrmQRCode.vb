Partial Public Class FrmQRCode
    Inherits System.Windows.Forms.Form

    ' ─── Propriétés publiques ────────────────────────────────────────────────
    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property CodeProduit As String = ""

    ''' <summary>
    ''' Hidden keeps the designer from writing these properties into InitializeComponent. The caller
    ''' must set both before the form loads, because Load reads them once.
    ''' </summary>
    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)>
    Public Property NomProduit As String = ""

    ' ─── Chargement ─────────────────────────────────────────────────────────
    Private Sub FrmQRCode_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The labels show the raw values, but only the trimmed code is encoded. For example, "
        ' AB12 " is displayed with its spaces and encoded as "AB12".
        lblNomProduit.Text = NomProduit
        lblCodeValue.Text = CodeProduit

        ' A code made only of spaces counts as missing. Return stops GenerateAndDisplay from
        ' running, so picQRCode.Image stays Nothing.
        If String.IsNullOrWhiteSpace(CodeProduit) Then
            MessageBox.Show("Aucun code produit fourni.", "QR Code", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.Close()
            Return
        End If

        GenerateAndDisplay()
    End Sub

    ' ─── Génération ──────────────────────────────────────────────────────────
    Private Sub GenerateAndDisplay()
        Try
            Dim codeEncode As String = CodeProduit.Trim()

            Dim generator As New QRCoder.QRCodeGenerator()
            ' ECC level Q recovers about a quarter of damaged modules. The two False arguments
            ' leave UTF-8 off, and -1 lets the library pick the smallest version that fits the
            ' text.
            Dim qrData As QRCoder.QRCodeData = generator.CreateQrCode(
                codeEncode,
                QRCoder.QRCodeGenerator.ECCLevel.Q,   ' Correction d'erreurs élevée
                False, False,
                QRCoder.QRCodeGenerator.EciMode.Default,
                -1)

            ' At 10 pixels per module, a version 1 code has 21 modules plus a 4-module quiet zone
            ' on each side. That gives 29 modules, or a 290-pixel square, which Zoom scales to fit
            ' the 340-pixel box.
            Dim qrCode As New QRCoder.QRCode(qrData)

            ' Bitmap haute résolution (pixelsPerModule = 10)
            Dim bmp As Bitmap = qrCode.GetGraphic(
                pixelsPerModule:=10,
                darkColor:=Color.FromArgb(20, 30, 60),
                lightColor:=Color.White,
                drawQuietZones:=True)

            picQRCode.Image = bmp
            picQRCode.SizeMode = PictureBoxSizeMode.Zoom

        Catch ex As Exception
            ' After a failure the picture stays empty, so the save button does nothing.
            MessageBox.Show("Erreur lors de la génération du QR code : " & ex.Message,
                            "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' ─── Enregistrer l'image ─────────────────────────────────────────────────
    Private Sub btnSauvegarder_Click(sender As Object, e As EventArgs) Handles btnSauvegarder.Click
        ' Nothing to save when the code was missing or generation failed.
        If picQRCode.Image Is Nothing Then Return

        Using dlg As New SaveFileDialog()
            dlg.Title = "Enregistrer le QR Code"
            dlg.Filter = "Image PNG (*.png)|*.png|Image JPG (*.jpg)|*.jpg"
            ' Slashes become dashes so the code is not read as folders: "A/B\C" becomes
            ' "QR_A-B-C". The dialog adds the chosen filter's extension.
            dlg.FileName = "QR_" & CodeProduit.Replace("/", "-").Replace("\", "-")

            If dlg.ShowDialog() = DialogResult.OK Then
                Try
                    Dim format As Imaging.ImageFormat = Imaging.ImageFormat.Png
                    ' Only a ".jpg" ending selects JPEG; any other name, ".jpeg" included, is
                    ' written as PNG.
                    If dlg.FileName.EndsWith(".jpg", StringComparison.OrdinalIgnoreCase) Then
                        format = Imaging.ImageFormat.Jpeg
                    End If
                    picQRCode.Image.Save(dlg.FileName, format)
                    MessageBox.Show("QR Code enregistré avec succès !" & vbCrLf & dlg.FileName,
                                    "Sauvegarde", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Catch ex As Exception
                    MessageBox.Show("Erreur lors de la sauvegarde : " & ex.Message,
                                    "Erreur", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If
        End Using
    End Sub

    ' ─── Fermer ──────────────────────────────────────────────────────────────
    Private Sub btnFermer_Click(sender As Object, e As EventArgs) Handles btnFermer.Click
        Me.Close()
    End Sub

    Private Sub FrmQRCode_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' The null check covers closing before any image was made. The bitmap is released here
        ' because the form owns it.
        picQRCode.Image?.Dispose()
    End Sub

End Class
