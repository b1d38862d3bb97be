' Declares a Windows Forms dialog as a partial class: designer-built controls for an amount, a
' balance, a report date, seat and project choices and an origin contact, plus two DataTables and
' a set of form-level fields. Those fields hold two SQL command and grid-position groups,
' identifiers of an origin entry and of a transitory account, and amounts in euro and local
' currency.
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Data
Imports System.Math
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class M_Partitadoppia_RipartisciPatr
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		' InitializeComponent must run here, before any control field is read, or those fields
		' stay Nothing.
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Only an explicit Dispose call passes True, so a finalizer run leaves the managed
		' components alone.
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' Runs in both cases, so the form's own resources are released even when components is
		' Nothing.
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents Saldo1 As System.Windows.Forms.TextBox
	Public WithEvents Data_report As System.Windows.Forms.TextBox
	Public WithEvents Importo As System.Windows.Forms.TextBox
	Public WithEvents ComboSedeAmm As System.Windows.Forms.ComboBox
	Public WithEvents ComboSede As System.Windows.Forms.ComboBox
	Public WithEvents DcProgetto As System.Windows.Forms.ComboBox
	Public WithEvents Label24 As System.Windows.Forms.Label
	Public WithEvents Label16 As System.Windows.Forms.Label
	Public WithEvents Label15 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label22 As System.Windows.Forms.Label
	Public WithEvents Label13 As System.Windows.Forms.Label
	Public WithEvents frame5 As System.Windows.Forms.GroupBox
	Public WithEvents ContattoOrigine As System.Windows.Forms.TextBox
	''' <summary>
	''' Both tables are created when the field is declared, so they are never Nothing after
	''' construction.
	''' </summary>
	Public WithEvents Elenco As New DataTable
	Public WithEvents Elenco_tmp As New DataTable
#End Region

    Dim C_SedeAmm As Double
    ''' <summary>
    ''' Command01, PosDgv1, PosStart1 and StringaExportDataGrid1 form one group, which the group
    ''' ending in 2 below mirrors field for field.
    ''' </summary>
    Dim Command01 As New SqlCommand
    Dim PosDgv1 As Integer
    Dim PosStart1 As Integer

    Dim StringaExportDataGrid1 As String

    Dim Command02 As New SqlCommand
    Dim PosDgv2 As Integer
    Dim PosStart2 As Integer
    Dim StringaExportDataGrid2 As String

    Dim C_sedeAmmOrigine As Double

    Dim ImportoConVirgola As String
    Dim Visualizzazione As Boolean

    Dim Totale As Double 'Partita di origine
    Dim ImportoDaRipartire As Double 'Importo che decresce per la ripartizione della partita in euro
    Dim Totale_euro As Double 'Partita di origine
    Dim N_Origine As Double


    Dim Stringa_sql As String

    Dim N_riga As Double

    ''' <summary>
    ''' Decimal keeps these amounts exact, unlike the Double totals above.
    ''' </summary>
    Dim SedeDare As Decimal 'In euro
    Dim SedeAvere As Decimal 'in euro
    Dim LocaleDare As Decimal
    Dim C_Donor As Double

    Dim LocaleAvere As Decimal 'in euro
    Dim C_Sede As Double
    Dim C_SedeC As Double
    Dim C_Idmacro As Double
    Dim C_Contatto As Double 'Nuovo 2019
    Dim DataComodo As Date
    Dim C_Valuta As Double
    Dim C_Progetto As Double
    Dim C_ProgettoRendiconto As Double
    Dim C_SedeCompetenzaOrigine As Double

    Dim C_IdGruppoOrigine As Double
    Dim C_IdmacroOrigine As Double
    Dim C_ContoOrigine As Double

    Dim C_contattoOrigine As Double
    Dim C_ValutaOrigine As Double
    Dim C_progettorendicontoOrigine As Double
    Dim C_IdGruppoTransitorio As Double
    Dim C_contoTransitorio As Double

    Dim C_progettoOrigine As Double

    Dim iii As Double

    Dim C_descrizione As String
    Dim Passi As Double

    Dim Absolute_Positione As Decimal
    ''' <summary>
    ''' The ampersand in "Show &amp;All" makes A the label's mnemonic and is not displayed.
    ''' </summary>
    Dim WithEvents ShowAllLabel As New System.Windows.Forms.ToolStripStatusLabel("Show &All")
End Class
