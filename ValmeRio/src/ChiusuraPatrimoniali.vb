' Declares one half of a partial Windows Forms class: the form's constructor and disposal, its
' control and data-table fields, and the class-level state fields. The constructor must run
' InitializeComponent before any control field is usable. The remaining fields are shared, private
' state for the rest of the class, holding values that persist between event handlers for the
' form's lifetime.
Imports System.Data.SqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class ChiusuraPatrimoniali
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        ' The base Form constructor runs first, then InitializeComponent, so every control field
        ' below stays Nothing until that call returns.
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Managed components are released only on an explicit Dispose (Disposing True), not during
        ' finalization, when they may already be collected.
        If Disposing Then
            ' The components container can be Nothing when the form holds no designer components,
            ' so it is checked before use.
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' The base Dispose runs on both paths, releasing the form's window handle and child
        ' controls.
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
    Public WithEvents Check2 As System.Windows.Forms.CheckBox
    Public WithEvents Command10 As System.Windows.Forms.Button
    Public WithEvents Command9 As System.Windows.Forms.Button
    Public WithEvents Command24 As System.Windows.Forms.Button
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents Command7 As System.Windows.Forms.Button
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Nr_RecordT As System.Windows.Forms.TextBox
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
    ''' The tables righe and Elenco are created by their New clause at field initialization, before
    ''' the constructor body, so they are never Nothing; WithEvents lets handlers bind to their
    ''' events.
    ''' </summary>
    Public WithEvents righe As New System.Data.DataTable
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' The two dialog fields lack WithEvents, so Handles clauses cannot attach to their events.
    ''' </summary>
    Public CommonDialog1 As System.Windows.Forms.OpenFileDialog
    Public CommonDialog1Save As System.Windows.Forms.SaveFileDialog
    Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
    Public WithEvents DataGrid2 As System.Windows.Forms.DataGridView
    Public WithEvents Elenco As New System.Data.DataTable
    Friend WithEvents Label6 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label18 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents Label21 As Label
#End Region

    Dim valida As Boolean

    ''' <summary>
    ''' Each command is created at field initialization and lives as long as the form; the 1 and 2
    ''' groups each pair a command with two integers and a string.
    ''' </summary>
    Dim Command01 As New SqlCommand
    Dim PosDgv1 As Integer
    Dim PosStart1 As Integer
    Dim StringaExportDataGrid1 As String

    Dim Command02 As New SqlCommand
    Dim PosDgv2 As Integer
    Dim PosStart2 As Integer
    Dim StringaExportDataGrid2 As String

    Dim DataComodo As Date

    Dim Risposta As Boolean

    Dim NomeTabella As String

    Dim C_Conto As Double
    Dim C_Progetto As Double
    Dim C_Sede As Double

    Dim iii As Double

    Dim N_TransL1 As Double
    Dim N_TransL2 As Double

    ''' <summary>
    ''' Class-level Dim is also Private, so this field and every Dim field here have the same
    ''' private access.
    ''' </summary>
    Private N_riga As Integer
    Dim PassiBarra As Double
    Dim PosizioneBarra As Decimal

    Dim Euro As Double
    Dim importo As Double

    Dim DValuta As Double
    Dim ImportoD As Double
    Dim EuroD As Double
    Dim C_ProgettoTemp As Double
    Dim SalvaSA As Boolean
    Dim SalvaSC As Boolean
    Dim Inizio As Integer
    Dim Fine As Integer
    Dim Nr_Rec As Double
    Dim y As Integer
    Dim x As Integer

End Class
