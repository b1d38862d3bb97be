' Part of a Windows Forms form: it declares number, flag and date fields that other members of the
' partial class can share, a status-strip label, a constructor that builds the designer controls,
' and disposal of the designer component container.
Imports System.Data.OleDb
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class TransfersProjToOng
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs in Finally so the base form is disposed even if disposing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' None of these fields is assigned here, so each starts at its default: 0 for Double and
    ''' Decimal, False for Boolean, and Date.MinValue for the date.
    ''' </summary>
    Private C_ContoDiffC As Double
    Private C_ProgettoRendiconto As Double
    Private C_contobanca As Double
    Private C_ValutaC As Double
    Private C_sede_1 As Double
    Private C_SedeC As Double
    Private valida As Boolean
    Private C_Transferred As Decimal
    Private C_received As Decimal
    Private ValoreBanca As Decimal
    Private C_bank As Decimal

    Private C_SedeAmm As Double
    Private C_SedeAmm1 As Double

    Private Importo_cambiato As Double
    Private Euro_Cambiato As Double
    Private Parziale_cambiato As Double
    Private Parziale_Euro_Cambiato As Double


    Private rapporto As Double
    Private Parziale As Double
    Private salvataggio_pn As Boolean
    Private DComodo As Date

    Private C_progetto_C As Double
    Private C_progetto_Crendiconto_C As Double
    Private C_SedeCompetenza_C As Double

    Private C_ContoBanca_C As Double
    Private C_ContoSpese_C As Double
    Private CC_Cassaloco_C As Double
    Private CC_Bancaloco_C As Double

    Private xRate_C As Decimal

    Private C_ValutaSC As Double
    Private C_Contatto As Double
    Private C_SedeOrigine As Double
    Private C_SedeDestino As Double

    ''' <summary>
    ''' Created during field initialization, before InitializeComponent runs; WithEvents lets
    ''' Handles clauses bind its events.
    ''' </summary>
    Private WithEvents ShowAllLabel As ToolStripStatusLabel = New ToolStripStatusLabel("Show &All")

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
