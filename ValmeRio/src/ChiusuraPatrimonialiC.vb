' Declares the controls, data tables and private working fields of a Windows Forms window, along
' with the constructor and disposal that bracket its lifetime. The constructor runs
' InitializeComponent, which must happen before any control field declared without New is used,
' because those fields start out as Nothing. Dispose releases the components container only when
' Disposing is True, then always hands off to the base form. The SQL commands, grid positions,
' export strings and amount fields are per-instance state shared by the members of this partial
' class.
Imports System
Imports System.Data.SqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class ChiusuraPatrimonialiC
  Inherits System.Windows.Forms.Form
#Region "Codice generato da Progettazione Windows Form "

  <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
    ' The language requires the base form to be constructed first, before InitializeComponent adds
    ' the child controls.
    MyBase.New()
    InitializeComponent()
  End Sub

  'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
  <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
    ' When Disposing is False the call comes from finalization, so managed components are left
    ' alone and only the base cleanup runs.
    If Disposing Then
      ' components can be Nothing when no component was registered in the container, and this
      ' check avoids a NullReferenceException.
      If Not components Is Nothing Then
        components.Dispose()
      End If
    End If
    ' Base disposal runs in both branches, so the form's own handle and controls are released
    ' either way.
    MyBase.Dispose(Disposing)
  End Sub

  'Richiesto da Progettazione Windows Form
  Private components As System.ComponentModel.IContainer

  Public ToolTip1 As System.Windows.Forms.ToolTip
  Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
  Public WithEvents Check2 As System.Windows.Forms.CheckBox
  Public WithEvents Command24 As System.Windows.Forms.Button
  Public WithEvents Command7 As System.Windows.Forms.Button
  Public WithEvents Command2 As System.Windows.Forms.Button
  Public WithEvents Command1 As System.Windows.Forms.Button
  Public WithEvents Nr_Record As System.Windows.Forms.TextBox
  Public WithEvents saldoProgetti As System.Windows.Forms.TextBox
  Public WithEvents Check1 As System.Windows.Forms.CheckBox
  Public WithEvents Command8 As System.Windows.Forms.Button
  Public WithEvents Command6 As System.Windows.Forms.Button
  Public WithEvents Command5 As System.Windows.Forms.Button
  Public WithEvents Command3 As System.Windows.Forms.Button
  Public WithEvents SaldoOng As System.Windows.Forms.TextBox
  Public WithEvents Descrizione As System.Windows.Forms.TextBox
  Public WithEvents DataReg As System.Windows.Forms.TextBox
  Public WithEvents Command4 As System.Windows.Forms.Button
  Public WithEvents Data As System.Windows.Forms.TextBox
  ''' <summary>
  ''' righe and Elenco are created at declaration, so they exist even before InitializeComponent
  ''' runs, unlike the control fields declared without New.
  ''' </summary>
  Public WithEvents righe As New System.Data.DataTable
  Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
  Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
  ''' <summary>
  ''' The dialog fields are declared without WithEvents, so no Handles clause can bind to their
  ''' events.
  ''' </summary>
  Public CommonDialog1 As System.Windows.Forms.OpenFileDialog
  Public CommonDialog1Save As System.Windows.Forms.SaveFileDialog
  Public CommonDialog1Font As System.Windows.Forms.FontDialog
  Public CommonDialog1Color As System.Windows.Forms.ColorDialog
  Public CommonDialog1Print As System.Windows.Forms.PrintDialog
  Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
  Public WithEvents DataGrid2 As System.Windows.Forms.DataGridView
  Public WithEvents Elenco As New System.Data.DataTable
  Public WithEvents DcProgettoL As System.Windows.Forms.ComboBox
#End Region

  Private valida As Boolean
  Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

  ''' <summary>
  ''' Each command is created with the form instance and lives as long as the form does.
  ''' </summary>
  Private Command01 As New SqlClient.SqlCommand
  Private PosDgv1 As Integer
  Private PosStart1 As Integer
  Private StringaExportDataGrid1 As String
  Private Command02 As New SqlClient.SqlCommand
  Private PosDgv2 As Integer
  Private PosStart2 As Integer
  Private StringaExportDataGrid2 As String
  Private DataComodo As Date
  Private Risposta As Boolean
  Private NomeTabella As String
  Private C_Progetto As Double
  Private C_Contatto As Double
  Private N_TransL1 As Double
  Private N_TransL2 As Double
  Private iii As Double
  Private N_riga As Integer
  Private C_Sede As Double
  Private PassiBarra As Double
  Private C_ProgettoTemp As Double
  Private PosizioneBarra As Decimal
  Private importo As Double
  Private Euro As Double
  Private ImportoD As Double
  Private EuroD As Double
  Private SalvaSA As Boolean
  Private SalvaSC As Boolean

  Private Inizio As Integer
  Private Fine As Integer

End Class
