' Designer-generated partial form declaring a tooltip, common dialogs, check boxes, group boxes
' and a six-page tab control, plus private per-instance fields that hold numeric values, dates and
' strings for as long as the form exists.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
 Partial Class MovimentiFiltri_PdExtra
    Inherits System.Windows.Forms.Form

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' These Public fields can be reached by any code holding the form; without WithEvents, their
    ''' events cannot be bound through Handles clauses.
    ''' </summary>
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public CommonDialog1 As System.Windows.Forms.OpenFileDialog
    Public CommonDialog1Save As System.Windows.Forms.SaveFileDialog
    Public CommonDialog1Font As System.Windows.Forms.FontDialog
    Public CommonDialog1Color As System.Windows.Forms.ColorDialog
    Public CommonDialog1Print As System.Windows.Forms.PrintDialog
    ''' <summary>
    ''' WithEvents lets this class bind event handlers with Handles clauses, and Friend limits
    ''' access to the same assembly.
    ''' </summary>
    Friend WithEvents Check4 As System.Windows.Forms.CheckBox
    Friend WithEvents Check3 As System.Windows.Forms.CheckBox
    Friend WithEvents Check1 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage

	''' <summary>
	''' Class-level Dim declares Private fields, so each one starts at its type's default value.
	''' </summary>
	Dim C_ChiusuraP As Double
	Dim C_ChiusuraE As Double
	''' <summary>
	''' One As clause types every name in the list, so both are Integer.
	''' </summary>
	Dim PosDgv2, PosStart2 As Integer
	Dim StringaExportDataGrid2 As String
    Dim sqlTemp As String
    Dim C_Progetto As Double
	Dim Pagato_locale, Ricevuto_locale As Double
	Dim Saldo_locale As Double
	Dim C_Valuta As Double
	Dim C_SedeFiltra As Double
	Dim C_tipo, C_Sede, C_SedeAmm As Double
	Dim Pos2 As Double
	Dim C_Fornitore As Double
	Dim C_DataBilancio As DateTime
	Dim C_DataEsercizio As DateTime
End Class
