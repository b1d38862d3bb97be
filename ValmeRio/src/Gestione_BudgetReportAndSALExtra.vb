' Declares the controls and class-level working state of a Windows Forms window split into tabs;
' the fields are shared by every method of this partial class, so values such as totals, progress
' steps and the date range persist between calls until overwritten.
Imports System.Math
Imports System.Data.SqlClient
Imports VB = Microsoft.VisualBasic
Imports System.Management
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class Gestione_BudgetReportAndSALExtra
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' WithEvents lets methods attach to the events of this button and the other WithEvents
    ''' controls through Handles clauses; assigning a new instance moves those handlers to it.
    ''' </summary>
    Friend WithEvents CommandClose As System.Windows.Forms.Button
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Public CommonDialog1 As System.Windows.Forms.OpenFileDialog
    Public CommonDialog1Save As System.Windows.Forms.SaveFileDialog
    Public CommonDialog1Font As System.Windows.Forms.FontDialog
    Public CommonDialog1Color As System.Windows.Forms.ColorDialog
    Public CommonDialog1Print As System.Windows.Forms.PrintDialog
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage

    ''' <summary>
    ''' In VB.NET an As clause applies to every name in its list, so both variables are Integer, and
    ''' a plain Dim at class level makes them private.
    ''' </summary>
    Dim Anno, AnnoF As Integer
    ' riempimento DataGrid1
    Dim PosDgv1, PosStart1 As Integer
    Dim StringaExportDataGrid1, StringaExportDataGrid3 As String
    Dim StringaExportDataGrid2 As String
    Dim i As Integer
    Dim V_budget, V_contabilità, V_contabilitàEl, V_Report As Decimal
    Private N_Start, N_End As Double
    Private Val_Data As String
    Private valida As Boolean
    Private Absolute_Position As Integer
    Private Id_periodo As Integer
    Dim Passo_attuale As Double
    Dim Passi As Double
    Dim Riesegui As Boolean
    ' blocco per eventuale riesecuzione della riclassificazione automatica
    Dim DataInizioR, DataFineR As Date
    Dim C_conto, C_sede, C_TempVal As Double
    Dim C_Revisione As Integer
    Dim N_Interim As Integer
    Dim NomeFile As String
    Dim Nome, NomeTabella As String
    Dim N_revisione, FoglioNr As Integer
End Class
