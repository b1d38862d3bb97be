' Designer-generated declarations for a Windows Forms form: text boxes, combo boxes, labels, a
' group box, a check box and a tooltip, plus private state such as running totals, numeric codes
' held as Double, and one SQL command object. The constructor calls InitializeComponent so that
' the controls exist before any other code touches them.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class BustePagaHQ
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As ToolTip
    Public WithEvents Nrmov As TextBox
    Public WithEvents BPNDataBusta As TextBox
    Public WithEvents BPNData As TextBox
    Public WithEvents BPNDcProgetto As ComboBox
    Public WithEvents BPNComboSede As ComboBox
    Public WithEvents BPNField As ComboBox
    Public WithEvents BPNLabel29 As Label
    Public WithEvents BPNLabel9 As Label
    Public WithEvents BPNLabel3 As Label
    Public WithEvents BPNLabel2 As Label
    Public WithEvents BPNLabel22 As Label
    Public WithEvents BPNLabel1 As Label
    Public WithEvents BPNFrame1 As GroupBox
    Public WithEvents BPNSaldo As TextBox
    Public WithEvents BPNAvere As TextBox
    Public WithEvents BPNDare As TextBox
    Public WithEvents BPNCheck1 As CheckBox
    ''' <summary>
    ''' Created at declaration, so the table exists even before the constructor runs; WithEvents
    ''' lets handlers attach to its events.
    ''' </summary>
    Public WithEvents Elenco As New DataTable

    Private C_SedeAmm As Double
    ''' <summary>
    ''' One command object per form instance; no text or connection is set here.
    ''' </summary>
    Dim Command02 As SqlClient.SqlCommand = New SqlClient.SqlCommand()
    Private PosDgv1 As Integer
    Private PosStart1 As Integer


    Private StringaExportDGBustaPaga As String
    Private ImportoConVirgola As String
    Private Totale As Double
    Private C_IdentificaSedePerValuta As Double
    Private Totale_e As Decimal
    Private NomeDip As String

    Private C_Conto As Double
    Private C_ContoPr As Double
    Private C_Contatto As Double
    Private C_Creditore As Double
    Private C_TipoAnagrafica As Double
    Private C_ProgettoRendiconto As Double
    Private C_Valuta As Double
    Private C_riga As Double
    Private C_Stato As Double
    Private SalvaValore As String
    ''' <summary>
    ''' Built with its caption at declaration; WithEvents allows a Handles clause for its clicks.
    ''' </summary>
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
