' Holds the designer half of a Windows Forms form. The constructor builds the controls through
' InitializeComponent, and Dispose releases the designer's component container. The public fields
' hold the text boxes, radio buttons, check box and button the designer sets up. The private
' fields below the region keep per-form working state: a SqlCommand, a DataTable and numeric and
' string values.
Imports System.Data.SqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PercipientiInserimento_14
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Components are released only when Disposing is True, not when called from the finalizer.
		If Disposing Then
			' The container stays Nothing when the designer placed no components in it.
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' The base form is disposed in both cases, after the container.
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents DataFattura As System.Windows.Forms.TextBox
	Public WithEvents Emolumentolordo As System.Windows.Forms.TextBox
	Public WithEvents NumeroFattura As System.Windows.Forms.TextBox
	Public WithEvents ImpIrpef As System.Windows.Forms.TextBox
	Public WithEvents DataPercipienti As System.Windows.Forms.TextBox
	Public WithEvents Option10 As System.Windows.Forms.RadioButton
	Public WithEvents Option11 As System.Windows.Forms.RadioButton
	Public WithEvents Option12 As System.Windows.Forms.RadioButton
	Public WithEvents Check1 As System.Windows.Forms.CheckBox
	Public WithEvents AliquotaIrpef As System.Windows.Forms.TextBox
	Public WithEvents Eurodepositi As System.Windows.Forms.TextBox
	Public WithEvents Ref_Nr As System.Windows.Forms.TextBox
	Public WithEvents Command3 As System.Windows.Forms.Button
	Public WithEvents TotaleImponibile As System.Windows.Forms.TextBox
	''' <summary>
	''' VB runs field initializers right after MyBase.New, so Elenco already exists when
	''' InitializeComponent runs.
	''' </summary>
	Public WithEvents Elenco As DataTable = New DataTable()
#End Region

    Dim memorizzaId As Integer
    ''' <summary>
    ''' Each form instance gets one SqlCommand, which lasts as long as the form.
    ''' </summary>
    Dim Command As SqlClient.SqlCommand = New SqlCommand()
    Dim StringaExportDataGrid1 As String

    Dim PosStart1 As Double, PosDgv1 As Double
    Dim C_Contatto As Double, C_Conto As Integer, c_conto1 As Integer, Cd_conto As Double, C_spese As Integer, C_Valuta As Integer
    Dim TipoAnagrafica As Double, C_ProgettoRendiconto As Double, C_SedeAmm As Double, C_Donor As Double
    Dim iii As Double
    Dim Cd_descrizione As String, Id_Percipienti_dettaglio As Double
    Dim Errore_Dati As Boolean, collaboratore As String, ArrContoIrpef As Double

    Private WithEvents ShowAllLabel As ToolStripStatusLabel = New ToolStripStatusLabel("Show &All")

End Class
