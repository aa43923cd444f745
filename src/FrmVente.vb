<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class FrmVente
    Inherits System.Windows.Forms.Form

    'Requise par le Concepteur Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents colProduit As DataGridViewTextBoxColumn
    Friend WithEvents colQuantite As DataGridViewTextBoxColumn
    Friend WithEvents colPrix As DataGridViewTextBoxColumn
    Friend WithEvents colRemise As DataGridViewTextBoxColumn
    Friend WithEvents colTotal As DataGridViewTextBoxColumn
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents lblStatus As ToolStripStatusLabel
    Friend WithEvents lblScannerWifi As ToolStripStatusLabel
    Friend WithEvents lblUtilisateur As ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel1 As ToolStripStatusLabel
    Friend WithEvents lblDateHeure As ToolStripStatusLabel
    Friend WithEvents btnAnnuler As Button
    ''' <summary>
    ''' Timer1 is a designer timer. It is separate from the 400 ms name-search debounce timer
    ''' declared below, and the two fire independently.
    ''' </summary>
    Friend WithEvents Timer1 As Timer

    ' ========== VARIABLES ==========
    Private clientActuel As ClientInfo
    ''' <summary>
    ''' The cart is created with New when the form is built, so it is already an empty list before
    ''' the constructor body runs.
    ''' </summary>
    Private panier As New List(Of LignePanier)
    Private utilisateurConnecte As UserInfo
    ''' <summary>
    ''' All money totals are Decimal and start at zero. Decimal works in base ten, so sums, tax and
    ''' change keep exact cent values instead of picking up binary rounding drift.
    ''' </summary>
    Private _totalHT As Decimal = 0
    Private _totalTVA As Decimal = 0
    Private _totalTTC As Decimal = 0
    Private _montantPercu As Decimal = 0
    Private _rendu As Decimal = 0
    ''' <summary>
    ''' Credit state starts in the off position: no credit, no down payment, and a nullable due
    ''' date. Nothing in the due date means no due date has been set.
    ''' </summary>
    Private _estCredit As Boolean = False
    Private _acompteCredit As Decimal = 0
    Private _dateEcheanceCredit As Date? = Nothing
    ''' <summary>
    ''' The down-payment mode defaults to the literal "espèces". Any comparison against it has to
    ''' use this exact spelling, accent included.
    ''' </summary>
    Private _modePaiementAcompte As String = "espèces"
    ' stock maximal du produit affiché (utilisé pour limiter la quantité)
    Private _stockMaximumActuel As Decimal = 0
    ' type du produit courant ("article" ou "service")
    Private _typeProduitActuel As String = "article"
    ' Protection contre les événements de validation en cascade
    Private _ignoreValidationEvents As Boolean = False

    ' Timer debounce pour la recherche par nom de produit (anti-spam)
    Private WithEvents _timerNomProduit As New Timer() With {.Interval = 400}

    ' Scanner WiFi pour le téléphone
    Private _scanner As New ScannerServeur()

    ''' <summary>
    ''' InitializeComponent creates every WithEvents control, so it must run before any code that
    ''' touches them. Field initialisers such as the cart, the debounce timer and the scanner have
    ''' already run by this point.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure MyBase.Dispose always runs, even if disposing the component
        ' container throws. That way the form's own resources are still released.
        Try
            ' When disposing is False, the call comes from the finalizer, and managed components
            ' must not be touched. In that case only the base class cleans up.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
