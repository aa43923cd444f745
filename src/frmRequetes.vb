Imports System.Drawing
Imports System.Drawing.Printing
Imports Microsoft.Data.Sqlite

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frmRequetes
    Inherits System.Windows.Forms.Form

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods attach to these controls' events through Handles clauses, and those
    ''' handlers follow the control if a field is given a new one.
    ''' </summary>
    Friend WithEvents pnlHeader As Panel
    Friend WithEvents lblTitre As Label
    Friend WithEvents pnlFiltres As Panel
    Friend WithEvents pnlActions As Panel
    Friend WithEvents pnlStats As Panel
    Friend WithEvents pnlStatus As Panel
    Friend WithEvents dgvResultats As DataGridView
    Friend WithEvents gbTypeRequete As GroupBox
    Friend WithEvents cmbTypeRequete As ComboBox
    Friend WithEvents lblIconeRequete As Label
    Friend WithEvents gbPeriode As GroupBox
    Friend WithEvents lblDateDebut As Label
    Friend WithEvents dtpDateDebut As DateTimePicker
    Friend WithEvents lblDateFin As Label
    Friend WithEvents dtpDateFin As DateTimePicker
    Friend WithEvents gbRecherche As GroupBox
    Friend WithEvents txtRecherche As TextBox
    Friend WithEvents lblIconeRecherche As Label
    Friend WithEvents btnExecuter As Button
    Friend WithEvents btnExporterExcel As Button
    Friend WithEvents btnImprimer As Button
    Friend WithEvents lblTotalFactures As Label
    Friend WithEvents lblStatsFactures As Label
    Friend WithEvents lblTotalHT As Label
    Friend WithEvents lblStatsHT As Label
    Friend WithEvents lblTotalTTC As Label
    Friend WithEvents lblStatsTTC As Label
    Friend WithEvents lblResultCount As Label
    Friend WithEvents progressBar As ProgressBar

#Region "Variables d'instance"
    ''' <summary>
    ''' Both counters start at zero with each new instance of the form.
    ''' </summary>
    Private _printRowIndex As Integer = 0
    Private _printPageNum As Integer = 0

    ''' <summary>
    ''' These are plain Private fields without WithEvents, so their events must be wired with
    ''' AddHandler rather than Handles clauses.
    ''' </summary>
    Private mnuVentes As ContextMenuStrip
    Private mnuItemReimprimer As ToolStripMenuItem
    Private mnuItemModifier As ToolStripMenuItem
    Private mnuItemSupprimer As ToolStripMenuItem
    Private btnExporterFactures As Button
    Private btnImprimerFactures As Button
    Private cmbCaisse As ComboBox
    Private _idCaisseFiltre As Integer = 0   ' 0 = tous les magasins
#End Region

    ''' <summary>
    ''' InitializeComponent must run before any other code touches the controls, because it is what
    ''' creates them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base Form disposal run even if disposing the container throws.
        Try
            ' The container is disposed only on an explicit Dispose call, where disposing is True,
            ' not during finalization, and only if it was ever created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base Form then releases its own resources.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
