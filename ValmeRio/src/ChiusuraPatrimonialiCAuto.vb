' Declares a Windows Forms dialog: its designer-managed controls (buttons, check boxes, text and
' combo boxes, a grid, a progress bar and common dialogs) and the form-level working fields that
' the class's methods share. The constructor runs InitializeComponent, and Dispose releases the
' component container before the base form. With Option Strict Off, implicit narrowing conversions
' and late binding compile in this file, so assignments among the Double, Decimal and Integer
' fields below are checked only at run time.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Math

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class ChiusuraPatrimonialiCAuto
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    ''' <summary>
    ''' InitializeComponent must run before the control fields are used, because they are declared
    ''' without New and stay Nothing until then.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Managed components are released only when Disposing is True; a call with False skips the
        ' container and goes straight to the base cleanup.
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' The base Form cleanup runs last on both paths, after the container has been released.
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Check2 As System.Windows.Forms.CheckBox
    Public WithEvents Command9 As System.Windows.Forms.Button
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents Command3 As System.Windows.Forms.Button
    Public WithEvents Command8 As System.Windows.Forms.Button
    Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
    Public WithEvents Data As System.Windows.Forms.TextBox
    Public WithEvents DataReg As System.Windows.Forms.TextBox
    Public WithEvents Descrizione As System.Windows.Forms.TextBox
    Public WithEvents SaldoOng As System.Windows.Forms.TextBox
    Public WithEvents Check1 As System.Windows.Forms.CheckBox
    Public WithEvents saldoProgetti As System.Windows.Forms.TextBox
    Public WithEvents Nr_Record As System.Windows.Forms.TextBox
    Public CommonDialog1 As System.Windows.Forms.OpenFileDialog
    Public CommonDialog1Save As System.Windows.Forms.SaveFileDialog
    Public CommonDialog1Font As System.Windows.Forms.FontDialog
    Public CommonDialog1Color As System.Windows.Forms.ColorDialog
    Public CommonDialog1Print As System.Windows.Forms.PrintDialog
    ''' <summary>
    ''' Unlike the controls, this DataTable is created by its field initializer when the instance is
    ''' constructed, so it already exists before InitializeComponent runs. WithEvents lets handlers
    ''' in the class bind to its events with Handles.
    ''' </summary>
    Public WithEvents righe As New System.Data.DataTable
    Public WithEvents DcSedi As System.Windows.Forms.ComboBox
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
    Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label
#End Region
    Dim valida As Boolean ' serve a VALIDARE la pressione del tasto "AGGIUNGI"
    Dim Command01 As New SqlClient.SqlCommand
    Dim PosDgv1 As Integer ' *** aggiunto 17/03/2020 ***
    Dim PosStart1 As Integer ' *** aggiunto 17/03/2020 ***
    Dim StringaExportDataGrid1 As String ' *** aggiunto 17/03/2020 ***

    Dim DataComodo As Date
    Dim Risposta As Boolean
    Dim NomeTabella As String
    ''' <summary>
    ''' These Double fields accept values of any numeric type or string without casts under Option
    ''' Strict Off. A value that cannot be converted throws InvalidCastException at run time.
    ''' </summary>
    Dim C_Comp As Double
    Dim C_Valuta As Double
    Dim C_Progetto As Double
    Dim C_Conto As Double
    Dim C_Amm As Double
    Dim C_Sede As Double
    Dim iii As Double
    Dim N_riga As Integer
    Dim N_TransL1 As Double
    Dim N_TransL2 As Double
    Dim PassiBarra As Double
    ''' <summary>
    ''' PosizioneBarra is Decimal while PassiBarra is Double. Storing a Double result here is a
    ''' narrowing conversion, which Option Strict Off performs implicitly.
    ''' </summary>
    Dim PosizioneBarra As Decimal
    Dim Euro As Double
    Dim importo As Double
    Dim DValuta As Double
    Dim ImportoD As Double
    Dim EuroD As Double
    Dim SalvaSA As Boolean
    Dim SalvaSC As Boolean
    Dim Inizio As Integer
    Dim Fine As Integer
    ''' <summary>
    ''' The ampersand makes A the mnemonic character, so the label shows "Show All". Like the table,
    ''' it is created with the form instance.
    ''' </summary>
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")
End Class
