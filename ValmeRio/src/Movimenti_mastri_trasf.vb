' Declares the controls and form-level working state of a Windows Forms window that works with SQL
' Server data, a grid, date text boxes and amount fields. The constructor runs InitializeComponent
' to build the controls, and Dispose releases the component container when disposing explicitly.
' All fields below the designer region are shared by every method of the form, so values left by
' one call remain visible to the next.
Imports System.Data.SqlClient
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class Movimenti_mastri_trasf
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	''' <summary>
	''' Every WithEvents control field stays Nothing until InitializeComponent runs, so nothing may
	''' touch the controls before that call returns.
	''' </summary>
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is True only on an explicit Dispose call; when it is False the call comes from
        ' finalization, and other managed objects such as the container must not be touched.
        If Disposing Then
            ' The container can be Nothing when no component on the form needed one, hence the
            ' check before disposing it.
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' The base class disposal runs in both cases, so the form's own handle is released
        ' whatever the value of Disposing.
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
	''' <summary>
	''' Declared without WithEvents, so no Handles clause can bind to this tooltip's events.
	''' </summary>
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents Command6 As System.Windows.Forms.Button
    Public WithEvents DataInizio As System.Windows.Forms.TextBox
    Public WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Public WithEvents FromDonor As System.Windows.Forms.TextBox
    Public WithEvents Sent As System.Windows.Forms.TextBox
    Public WithEvents Disposal As System.Windows.Forms.TextBox
    Public WithEvents ToHq As System.Windows.Forms.TextBox
    Public WithEvents ToBranch As System.Windows.Forms.TextBox
	Public WithEvents Command5 As System.Windows.Forms.Button
	Public WithEvents Text1 As System.Windows.Forms.TextBox
	Public WithEvents Command7 As System.Windows.Forms.Button
	Public WithEvents RadioButton3 As System.Windows.Forms.RadioButton
	Public WithEvents RadioButton2 As System.Windows.Forms.RadioButton
	Public WithEvents RadioButton1 As System.Windows.Forms.RadioButton
	Public WithEvents Europrelievi As System.Windows.Forms.TextBox
	Public WithEvents Command3 As System.Windows.Forms.Button
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents DataFine As System.Windows.Forms.TextBox
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Command18 As System.Windows.Forms.Button
	Public WithEvents s_euro As System.Windows.Forms.TextBox
	Public WithEvents s_locale As System.Windows.Forms.TextBox
	Public WithEvents DataCombo1 As System.Windows.Forms.ComboBox
	Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
	Public WithEvents DataSedeAmm As System.Windows.Forms.ComboBox
	Public WithEvents DCValute As System.Windows.Forms.ComboBox
	Public WithEvents Label15 As System.Windows.Forms.Label
	Public WithEvents Label14 As System.Windows.Forms.Label
	Public WithEvents Label13 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label10 As System.Windows.Forms.Label
	Public WithEvents Label12 As System.Windows.Forms.Label
	Public WithEvents Label11 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	''' <summary>
	''' Like ToolTip1, this dialog lacks WithEvents, so it is used only by direct calls such as
	''' ShowDialog.
	''' </summary>
	Public CommonDialog1Open As System.Windows.Forms.OpenFileDialog
	Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
	Public WithEvents Label21 As System.Windows.Forms.Label
	Public WithEvents Button3 As System.Windows.Forms.Button
	Public WithEvents Command40 As System.Windows.Forms.Button
	Public WithEvents Command16 As System.Windows.Forms.Button
	Public WithEvents Command70 As System.Windows.Forms.Button
	Public WithEvents Command21 As System.Windows.Forms.Button
	Public WithEvents Command28 As System.Windows.Forms.Button
	Public WithEvents Button1 As System.Windows.Forms.Button
	Public WithEvents Button2 As System.Windows.Forms.Button
	Public WithEvents Command42 As System.Windows.Forms.Button
	Public WithEvents Command41 As System.Windows.Forms.Button
	Public WithEvents Button4 As System.Windows.Forms.Button
	Public WithEvents RadioButton8 As System.Windows.Forms.RadioButton
	Public WithEvents RadioButton7 As System.Windows.Forms.RadioButton
	Public WithEvents Button5 As System.Windows.Forms.Button
	Public WithEvents RadioButton4 As System.Windows.Forms.RadioButton
	Public WithEvents TextBox4 As System.Windows.Forms.TextBox
	Public WithEvents CheckT As System.Windows.Forms.Label
	Public WithEvents F_tohq As System.Windows.Forms.TextBox
	Public WithEvents Label17 As System.Windows.Forms.Label
	Public WithEvents F_Available As System.Windows.Forms.TextBox
	Public WithEvents Label16 As System.Windows.Forms.Label
	Public WithEvents F_allocated As System.Windows.Forms.TextBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents PrestitiTraPr As System.Windows.Forms.TextBox
	Public WithEvents Label18 As System.Windows.Forms.Label
	Public WithEvents RadioButton6 As System.Windows.Forms.RadioButton
	Public WithEvents Button6 As System.Windows.Forms.Button
#End Region
	''' <summary>
	''' These three euro amounts mirror Saldo_locale, Ricevuto_locale and Pagato_locale below, one
	''' set per currency.
	''' </summary>
	Dim Saldo_euro As Double
	Dim Ricevuto_euro As Double
	Dim Pagato_euro As Double
	Dim StringaExportDataGrid1 As String
    ''' <summary>
    ''' A single command object is created with the form and reused, and its CommandText and
    ''' Parameters collection persist between uses, so each use must reset them before executing.
    ''' </summary>
    Dim Command As New SqlCommand
	Dim PosStart1 As Double
	Dim PosDgv1 As Double
	Dim C_Sede As Double
	Dim Saldo_locale As Double
	Dim Ricevuto_locale As Double
	Dim Pagato_locale As Double
	Dim C_Valuta As Double
	Dim C_SedeAmm As Double
	Dim C_Progetto As Double
	Dim Val_Data As String
	Dim Valore As Long
	Dim valida As Boolean
	''' <summary>
	''' These dynamic arrays are Nothing until a ReDim sizes them, and indexing one before that
	''' throws a NullReferenceException.
	''' </summary>
	Dim ArrComp() As Double
	Dim ArrField() As Double
	Dim ArrValuta() As Double
	''' <summary>
	''' Short holds only -32768 to 32767, so a position beyond that range raises an overflow error
	''' on assignment.
	''' </summary>
	Dim PosL As Short
	Dim Rig As Double
	Dim Col As Integer
	''' <summary>
	''' Decimal keeps these debit and credit amounts exact in base ten, unlike the Double balance
	''' fields, and mixing the two converts the value to Double.
	''' </summary>
	Dim ImportoDare As Decimal
	Dim ImportoAvere As Decimal
    ''' <summary>
    ''' The table is created with the form and declared WithEvents, so handlers can bind to its row
    ''' and column events.
    ''' </summary>
    Public WithEvents Elenco As New DataTable
    ''' <summary>
    ''' The ampersand in the text marks A as the mnemonic letter of this status label.
    ''' </summary>
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")
End Class
