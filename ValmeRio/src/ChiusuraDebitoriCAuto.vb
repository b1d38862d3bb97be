' Declares the designer half of a Windows Forms form. The constructor builds the controls through
' InitializeComponent, and Dispose releases the designer's component container before the base
' form. Beside the controls it holds a DataTable, a SqlCommand and numeric and flag fields as
' instance state.
Imports System.Data.SqlClient
Imports System.Math

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class ChiusuraDebitoriCAuto
    Inherits System.Windows.Forms.Form

    Public Sub New()
        ' The base Form is constructed first, so the window exists before InitializeComponent adds
        ' child controls to it.
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Only an explicit Dispose releases the managed components. A finalizer call passes False
        ' and skips them.
        If Disposing Then
            ' The container can be Nothing when the designer placed no component that needs one.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base form is disposed on every path, whatever the Disposing flag.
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
    Public WithEvents Command24 As System.Windows.Forms.Button
    Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
    Public WithEvents SaldoOng As System.Windows.Forms.TextBox
    Public WithEvents Check1 As System.Windows.Forms.CheckBox
    Public WithEvents saldoProgetti As System.Windows.Forms.TextBox
    Public WithEvents Nr_Record As System.Windows.Forms.TextBox
    ''' <summary>
    ''' The dialogs are declared without WithEvents, so no Handles clause can bind to their events.
    ''' </summary>
    Public CommonDialog1 As System.Windows.Forms.OpenFileDialog
    Public CommonDialog1Save As System.Windows.Forms.SaveFileDialog
    Public CommonDialog1Font As System.Windows.Forms.FontDialog
    Public CommonDialog1Color As System.Windows.Forms.ColorDialog
    Public CommonDialog1Print As System.Windows.Forms.PrintDialog
    ''' <summary>
    ''' The table is created with the form, so it already exists before InitializeComponent runs.
    ''' </summary>
    Public WithEvents righe As New System.Data.DataTable
    Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
    Public WithEvents DcProgettoL As System.Windows.Forms.ComboBox
    Public WithEvents DcSedi As System.Windows.Forms.ComboBox
    Public WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Command2 As System.Windows.Forms.Button

    Private valida As Boolean
    ''' <summary>
    ''' The command is created with no connection or text.
    ''' </summary>
    Dim Command01 As New SqlCommand
    Private PosDgv1 As Integer
    Private PosStart1 As Integer
    Dim StringaExportDataGrid1 As String
    Private DataComodo As DateTime
    Private Risposta As Boolean
    Private C_ProgettoComp As Double
    Private C_Contatto As Double
    Private C_FiltraComp As Double
    Dim iii As Double
    Dim N_riga As Integer

    Private N_TransL1 As Double
    Private N_TransL2 As Double

    Private ImportoD As Double
    Private EuroD As Double

    Private WithEvents ShowAllLabel As New System.Windows.Forms.ToolStripStatusLabel("Show &All")

End Class
