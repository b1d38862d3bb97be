' Declares the designer half of a Windows Forms form. The constructor builds the controls, and
' Dispose releases the designer's component container. The section also declares controls, file,
' font, colour and print dialogs, and an in-memory DataTable. It then adds form-level state: local
' and euro running totals, dates, a reusable SqlCommand, position counters and a recalculation
' flag. The form's other methods can share all of these.
Option Strict Off
Option Explicit On
Imports System.Data.SqlClient
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class Movimenti_contoImport
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    ''' <summary>
    ''' The controls are built only when InitializeComponent runs. Until then every control field
    ''' below is Nothing, so nothing may touch them before this call.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' The components container is released only on an explicit Dispose (Disposing True), not
        ' from the finalizer. The Nothing check covers a form whose designer created no container.
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' The base form is disposed in both cases, so its window handle and child controls are
        ' released even when Disposing is False.
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' ToolTip1 is declared without WithEvents, so no Handles clause can bind to its events.
    ''' </summary>
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
    Public WithEvents SRend As System.Windows.Forms.TextBox
    Public WithEvents Perc As System.Windows.Forms.TextBox
    Public WithEvents Option10 As System.Windows.Forms.RadioButton
    Public WithEvents Option11 As System.Windows.Forms.RadioButton
    Public WithEvents Check2 As System.Windows.Forms.CheckBox
    Public WithEvents Rendiconto As System.Windows.Forms.TextBox
    Public WithEvents Check4 As System.Windows.Forms.CheckBox
    Public WithEvents Check3 As System.Windows.Forms.CheckBox
    Public WithEvents Text1 As System.Windows.Forms.TextBox
    Public WithEvents DataFine As System.Windows.Forms.TextBox
    Public WithEvents DataInizio As System.Windows.Forms.TextBox
    Public WithEvents Check1 As System.Windows.Forms.CheckBox
    Public WithEvents Descrizione As System.Windows.Forms.TextBox
    Public WithEvents Europrelievi As System.Windows.Forms.TextBox
    Public WithEvents Numero As System.Windows.Forms.TextBox
    Public WithEvents figlio As System.Windows.Forms.TextBox
    Public WithEvents S_budget As System.Windows.Forms.TextBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Command18 As System.Windows.Forms.Button
    Public WithEvents s_euro As System.Windows.Forms.TextBox
    Public WithEvents s_locale As System.Windows.Forms.TextBox
    Public WithEvents Idconto As System.Windows.Forms.TextBox
    Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Frame1 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Elenco is created at declaration, so it exists before InitializeComponent runs. WithEvents
    ''' lets methods with Handles clauses receive its row and column events.
    ''' </summary>
    Public WithEvents Elenco As New System.Data.DataTable
    ''' <summary>
    ''' None of the dialogs is WithEvents, so each must be used directly, for example through
    ''' ShowDialog.
    ''' </summary>
    Public CommonDialog1 As System.Windows.Forms.OpenFileDialog
    Public CommonDialog1Save As System.Windows.Forms.SaveFileDialog
    Public CommonDialog1Font As System.Windows.Forms.FontDialog
    Public CommonDialog1Color As System.Windows.Forms.ColorDialog
    Public CommonDialog1Print As System.Windows.Forms.PrintDialog
#End Region

    ''' <summary>
    ''' Euro totals are Double, so repeated additions can carry binary rounding error.
    ''' </summary>
    Dim Saldo_euro As Double
    Dim Ricevuto_euro As Double
    Dim Pagato_euro As Double
    Dim C_Valuta As Double

    ''' <summary>
    ''' A single SqlCommand is created with the form and reused, so its text and parameters persist
    ''' between uses until reset.
    ''' </summary>
    Dim Command01 As New SqlCommand
    Dim PosDgv1 As Integer
    Dim PosStart1 As Integer
    Dim StringaExportDataGrid1 As String
    ''' <summary>
    ''' i is form-level, so a loop over it in one method shares its value with any other method that
    ''' reads it.
    ''' </summary>
    Dim i As Integer
    Dim Pagato_locale As Double
    Dim Ricevuto_locale As Double
    Dim Saldo_locale As Double
    Dim Quota As Double
    Dim C_Conto As Double
    Dim Id_Gruppo_Nuovo As Double

    Dim C_progettorendiconto_old As Double

    ''' <summary>
    ''' Until assigned, both dates hold Date.MinValue (1 January 0001).
    ''' </summary>
    Dim InizioPeriodo As Date
    Dim periodo As Date

    ''' <summary>
    ''' Ricalcolo starts as False.
    ''' </summary>
    Dim Ricalcolo As Boolean

    ''' <summary>
    ''' The label is created together with the form, not inside InitializeComponent.
    ''' </summary>
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

End Class
