' Declares a Windows Forms dialog: its text boxes, buttons, option buttons, check box, combo box
' and group box, a DataTable, and private working fields that include an SQL command object. The
' constructor builds the base form before InitializeComponent runs. Dispose releases the
' components container only on explicit disposal, then passes control to the base form.
Imports VB = Microsoft.VisualBasic
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class PercipientiCorrezione_14
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		' Disposing is False when the call comes from the finalizer, and other managed objects may
		' already be finalized then, so the container is touched only on an explicit Dispose call.
		If Disposing Then
			' The field starts as Nothing, and this check avoids a NullReferenceException if it
			' was never assigned.
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		' The base call runs in both cases, so the form's own resources are released even on the
		' finalizer path.
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents NettoInPercipienti As System.Windows.Forms.TextBox
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents NumeroTransazione As System.Windows.Forms.TextBox
	Public WithEvents Label28 As System.Windows.Forms.Label
	Public WithEvents Label35 As System.Windows.Forms.Label
	Public WithEvents Frame3 As System.Windows.Forms.GroupBox
	Public WithEvents Combo1 As System.Windows.Forms.ComboBox
	Public WithEvents DataReport As System.Windows.Forms.TextBox
	Public WithEvents Command7 As System.Windows.Forms.Button
	Public WithEvents Option12 As System.Windows.Forms.RadioButton
	Public WithEvents Option11 As System.Windows.Forms.RadioButton
	Public WithEvents Option10 As System.Windows.Forms.RadioButton
	Public WithEvents Check1 As System.Windows.Forms.CheckBox
	Public WithEvents AliquotaIrpef As System.Windows.Forms.TextBox
	Public WithEvents Ref_Nr As System.Windows.Forms.TextBox
	Public WithEvents TotaleImponibile As System.Windows.Forms.TextBox
	Friend WithEvents Command3 As System.Windows.Forms.Button
    Public WithEvents Elenco As DataTable = New DataTable 'Elenco X la Griglia provvisori

#End Region

    Dim I_progetto As Double
    ''' <summary>
    ''' Created once with each form instance, before the constructor body runs.
    ''' </summary>
    Dim Command01 As New SqlClient.SqlCommand

    Dim PosDgv1 As Integer
    Dim PosStart1 As Integer
    Dim StringaExportDataGrid1 As String

    Dim C_Contatto As Double
    Dim C_Conto As Integer
    Dim c_conto1 As Integer
    Dim C_Donazione As Integer
    Dim C_donazione1 As Integer
    Dim Cd_conto As Double
    Dim C_IdGruppoC As Double
    Dim C_spese As Integer
    Dim C_Valuta As Double
    Dim TipoAnagrafica As Double
    Dim C_ProgettoRendiconto As Double
    Dim C_ProgettoRendicontoOld As Double
    Dim TitoloOld As String
    Dim C_SedeAmm As Double
    Dim Cd_descrizione As String
    Dim Id_Percipienti_dettaglio As Double
    Dim Stringa As String
    Dim ImportoConVirgola As String
    Dim TempProgetto As Integer
    Dim TipoCollaboratore As Double
    Dim Errore_Dati As Boolean

    Dim collaboratore As String
    Dim Descrizione_Percipienti As String

    Dim C_Donor As Double

    Dim ArrContoIrpef As Double
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

End Class
