' Declares the fields of a Windows Forms form, along with its constructor and disposal. The fields
' cover its controls, a DataTable, two SQL Server command objects and a group of private numeric
' and string values. Field initializers run first, then the constructor calls InitializeComponent,
' and Dispose releases the components container before the base form cleans up.
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Data.Sql.SqlDataSourceEnumerator
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports System.ComponentModel
Imports Microsoft.VisualBasic.Logging

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class Dettaglio_conti
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' May be Nothing, which is why Dispose checks it before calling Dispose on it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents rcdcount As System.Windows.Forms.TextBox
    Public WithEvents Command100 As System.Windows.Forms.Button
    Public WithEvents Command5 As System.Windows.Forms.Button
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents Nomeconto As System.Windows.Forms.TextBox
    Public WithEvents Command3 As System.Windows.Forms.Button
    Public WithEvents Contoreport As System.Windows.Forms.TextBox
    Public WithEvents Number As System.Windows.Forms.TextBox
    Public WithEvents DCTipoConto As System.Windows.Forms.ComboBox
    Public WithEvents DCConti As System.Windows.Forms.ComboBox
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    ''' <summary>
    ''' Created by its initializer when the form is built, so the table already exists before
    ''' InitializeComponent runs.
    ''' </summary>
    Public WithEvents Elenco As New System.Data.DataTable
    Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Public WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Dt3 As System.Windows.Forms.TextBox
    Friend WithEvents Dt2 As System.Windows.Forms.TextBox
    Friend WithEvents Dt1 As System.Windows.Forms.TextBox
    Friend WithEvents T3 As System.Windows.Forms.TextBox
    Friend WithEvents T2 As System.Windows.Forms.TextBox
    Friend WithEvents T1 As System.Windows.Forms.TextBox
    Friend WithEvents Quant As System.Windows.Forms.TextBox
    Friend WithEvents Price As System.Windows.Forms.TextBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Dt4 As System.Windows.Forms.TextBox
    Friend WithEvents Dt5 As System.Windows.Forms.TextBox
    Friend WithEvents T5 As System.Windows.Forms.TextBox
    Friend WithEvents T4 As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Both commands are created together with the form, with no connection or command text
    ''' assigned in this code.
    ''' </summary>
    Private Command As New System.Data.SqlClient.SqlCommand
    Private Command1 As New System.Data.SqlClient.SqlCommand

    Private PosStart1 As Double
    Private PosDgv1 As Double
    Private StringaExportDataGrid1 As String

    Private PosStart2 As Double
    Private PosDgv2 As Double
    Private StringaExportDataGrid2 As String

    ''' <summary>
    ''' All Double fields here start at 0, IdSedeProgetto starts at 0 as an Integer, and BudgetItem
    ''' and NumeroConto start as Nothing until assigned.
    ''' </summary>
    Private C_livello As Double
    Private C_Riga As Double
    Private Id_temp_conti As Double
    Private C_gruppocoge As Double
    Private C_oneri As Double
    Private C_Sede As Double
    Private IdValuta As Double
    Private IdSedeProgetto As Integer
    Private C_Conto As Double
    Private BudgetItem As String
    Private NumeroConto As String
    Private C_gruppocoge_old As Double
    ''' <summary>
    ''' In the label text, the ampersand marks the letter A as a mnemonic, so it shows underlined
    ''' rather than as a literal character.
    ''' </summary>
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

    ''' <summary>
    ''' The field initializers above have already run when this constructor body starts.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Disposing is True for an explicit Dispose call and False from finalization, so the
    ''' components container is released only in the first case.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then components.Dispose()
        End If
        ' Runs on both paths, so the base form always gets its own cleanup after this class's own.
        MyBase.Dispose(Disposing)
    End Sub

End Class
