Partial Class Gestione_BudgetReportAndSALExtra
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	Public WithEvents AltriDebiti As System.Windows.Forms.TextBox
	Public WithEvents RimbRicevuti As System.Windows.Forms.TextBox
	Public WithEvents SpesoItalia As System.Windows.Forms.TextBox
	Public WithEvents SpesoLoco As System.Windows.Forms.TextBox
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents DataRendiconto As System.Windows.Forms.TextBox
	Public WithEvents UltimoReport As System.Windows.Forms.TextBox
	Public WithEvents Frame3 As System.Windows.Forms.GroupBox
	Public WithEvents CommandFin As System.Windows.Forms.Button
	Public WithEvents QuotaPartners0 As System.Windows.Forms.TextBox
	Public WithEvents QuotaOng0 As System.Windows.Forms.TextBox
	Public WithEvents QuotaPartners1 As System.Windows.Forms.TextBox
	Public WithEvents QuotaOng1 As System.Windows.Forms.TextBox
	Public WithEvents PQuotaOng As System.Windows.Forms.TextBox
	Public WithEvents PQuotaPartners As System.Windows.Forms.TextBox
	Public WithEvents Forfait1 As System.Windows.Forms.TextBox
	Public WithEvents Forfait0 As System.Windows.Forms.TextBox
	Public WithEvents PForfait As System.Windows.Forms.TextBox
	Public WithEvents Label34 As System.Windows.Forms.Label
	Public WithEvents Label33 As System.Windows.Forms.Label
	Public WithEvents Label27 As System.Windows.Forms.Label
	Public WithEvents Frame5 As System.Windows.Forms.GroupBox
	Public WithEvents AtDisposal As System.Windows.Forms.TextBox
	Public WithEvents LoanSent As System.Windows.Forms.TextBox
	Public WithEvents LoanRec As System.Windows.Forms.TextBox
	Public WithEvents RimbAOng As System.Windows.Forms.TextBox
	Public WithEvents PercDone As System.Windows.Forms.TextBox
	Public WithEvents s_budgetapproved As System.Windows.Forms.TextBox
	Public WithEvents S_contabilitàElegibile As System.Windows.Forms.TextBox
	Public WithEvents S_Report As System.Windows.Forms.TextBox
	Public WithEvents InizioBK As System.Windows.Forms.TextBox
	Public WithEvents FineBk As System.Windows.Forms.TextBox
	Public WithEvents Colonne As System.Windows.Forms.TextBox
	Public WithEvents Revisions As System.Windows.Forms.TextBox
	Public WithEvents Option51 As System.Windows.Forms.RadioButton
	Public WithEvents Option50 As System.Windows.Forms.RadioButton
	Public WithEvents Check2 As System.Windows.Forms.CheckBox
	Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
	Public WithEvents ForLocoDaHQ As System.Windows.Forms.TextBox
	Public WithEvents OngFornitoriLoco As System.Windows.Forms.TextBox
	Public WithEvents DebitiFornitori As System.Windows.Forms.TextBox
	Public WithEvents SaldoCash As System.Windows.Forms.TextBox
	Public WithEvents FornitoriLoco As System.Windows.Forms.TextBox
	Public WithEvents BankBalance As System.Windows.Forms.TextBox
	Public WithEvents SaldoRicevuti As System.Windows.Forms.TextBox
	Public WithEvents Ricevuto As System.Windows.Forms.TextBox
	Public WithEvents Speso As System.Windows.Forms.TextBox
	Public WithEvents ExpLoco As System.Windows.Forms.TextBox
	Public WithEvents SafeBalance As System.Windows.Forms.TextBox
	Public WithEvents SaldoDisponibile As System.Windows.Forms.TextBox
	Public WithEvents Sent As System.Windows.Forms.TextBox
	Public WithEvents Introiti As System.Windows.Forms.TextBox
	Public WithEvents OngLocoCash As System.Windows.Forms.TextBox
	Public WithEvents s_budgetapproved1 As System.Windows.Forms.TextBox
	Public WithEvents S_contabilità1 As System.Windows.Forms.TextBox
	Public WithEvents Text2 As System.Windows.Forms.TextBox
	Public Elenco As New DataTable
	Public Elenco3 As New DataTable
	Public RiepilogoProgetto As New DataTable
	Public Tassi As New DataTable
	Public Command01 As New SqlClient.SqlCommand
	Public Command03 As New SqlClient.SqlCommand
	Public Command02 As New SqlClient.SqlCommand
	Public DateArray(20) As Date
	Public ShowAllLabel As ToolStripStatusLabel = New ToolStripStatusLabel("Show &All")
#End Region
End Class
