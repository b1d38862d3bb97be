' Designer half of a Windows Forms form that declares its controls: text boxes, buttons, combo
' boxes, a DataGridView, a tooltip, a file-open dialog and an event-bound DataTable. It also holds
' the numeric, string and SQL-command fields that the rest of the partial class shares. The
' constructor builds the controls through InitializeComponent, and Dispose releases the component
' container before the base form.
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class Movimenti_conto_1_14
	Inherits System.Windows.Forms.Form

	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents s_locale As System.Windows.Forms.TextBox
	Public WithEvents s_euro As System.Windows.Forms.TextBox
	Public WithEvents Command18 As System.Windows.Forms.Button
	Public WithEvents S_budget As System.Windows.Forms.TextBox
	Public WithEvents Command8 As System.Windows.Forms.Button
	Public CommonDialog1Open As System.Windows.Forms.OpenFileDialog
	''' <summary>
	''' The table is created when the form instance is initialised, before InitializeComponent runs,
	''' so it is never Nothing when the form's code reaches it.
	''' </summary>
	Public WithEvents Elenco As New System.Data.DataTable
	Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label11 As System.Windows.Forms.Label
	Public WithEvents Label12 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label17 As System.Windows.Forms.Label
	Public WithEvents DataCombo8 As System.Windows.Forms.ComboBox
	Public WithEvents DCValute As System.Windows.Forms.ComboBox
	Public WithEvents DataCombo7 As System.Windows.Forms.ComboBox
	Public WithEvents DataCombo6 As System.Windows.Forms.ComboBox

	Private Saldo_euro As Double
	Dim Ricevuto_euro As Double
	Dim Pagato_euro As Double
	Dim C_Valuta As Double
	Dim StringaCs As String
	Dim StringaExportDataGrid2 As String
	Dim StringaExportDataGrid1 As String
	''' <summary>
	''' Both commands are created once per form instance and reused for every query, not built anew
	''' for each call.
	''' </summary>
	Dim Command As New SqlClient.SqlCommand
	Dim CommandDL As New SqlClient.SqlCommand
	Dim PosStart1 As Double
	Dim PosDgv1 As Double
    Dim Pagato_locale, Ricevuto_locale As Double
    ''' <summary>
    ''' Having no As clause, this field is typed Object rather than Double like its neighbours.
    ''' </summary>
    Dim Saldo_locale
    Dim C_Badge As Double
    Dim S_Badge As String
    Dim Id_Conto_Nuovo As Double
	Dim Id_Gruppo_Nuovo As Double
	Dim Id_Contatto_Nuovo As Double
	Dim C_ProgettoCompetenza As Double
	Dim C_Progetto As Double
	Dim C_progettorendiconto_old As Double
	Dim C_SedeCompetenza_Nuova As Double
	Dim C_SedeAmm_Nuova As Double
	Dim sqlS As String
	Dim P As Double
	Dim PP As Double

    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

	<System.Diagnostics.DebuggerNonUserCode()> _
	Public Sub New()
		InitializeComponent()
	End Sub

	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Disposing is True only on an explicit Dispose call, so the container is released then
		' and not from the finalizer.
		If Disposing Then
			If Not components Is Nothing Then components.Dispose()
		End If
		MyBase.Dispose(Disposing)
	End Sub

End Class
