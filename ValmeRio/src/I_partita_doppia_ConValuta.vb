' Declares the controls and per-instance state of a Windows Forms form. The controls are buttons,
' text boxes, combo boxes, labels, radio buttons, a check box, a group box, a panel, a
' DataGridView, and a tab control with four pages. Controls are declared WithEvents so that
' methods of the class can bind to their events with Handles clauses. The Dim fields are private
' numeric and text state that every method of the class can read or change. Because the class is
' Friend, its Public members are visible only inside this assembly.
Imports System.Data.OleDb
Imports System.Data.SqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class I_partita_doppia_ConValuta
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Typed as IContainer so that several components can be grouped and disposed together; it
	''' holds Nothing until it is assigned.
	''' </summary>
	Private components As System.ComponentModel.IContainer
	''' <summary>
	''' Public and not WithEvents, so other classes of the assembly can read or replace the tooltip,
	''' but no Handles clause can bind to its events.
	''' </summary>
	Public ToolTip1 As System.Windows.Forms.ToolTip
	''' <summary>
	''' A WithEvents field lets a method declare, for example, Handles Command55.Click. Assigning a
	''' new Button to the field detaches those handlers from the old instance and attaches them to
	''' the new one.
	''' </summary>
	Private WithEvents Command55 As System.Windows.Forms.Button
	Private WithEvents Command59 As System.Windows.Forms.Button
	Private WithEvents Command28 As System.Windows.Forms.Button
	Private WithEvents Command8 As System.Windows.Forms.Button
	Private WithEvents Command30 As System.Windows.Forms.Button
	Private WithEvents Command40 As System.Windows.Forms.Button
	Private WithEvents Command41 As System.Windows.Forms.Button
	Private WithEvents Command7 As System.Windows.Forms.Button
	Private WithEvents Command6 As System.Windows.Forms.Button
	Private WithEvents Command70 As System.Windows.Forms.Button
	Private WithEvents Command27 As System.Windows.Forms.Button
	Private WithEvents Command21 As System.Windows.Forms.Button
	Private WithEvents Command16 As System.Windows.Forms.Button
	Private WithEvents Command42 As System.Windows.Forms.Button
	Private WithEvents Command2 As System.Windows.Forms.Button
	Private WithEvents ComContab11 As System.Windows.Forms.Button
	Private WithEvents ComContab5 As System.Windows.Forms.Button
	Private WithEvents ComContab7 As System.Windows.Forms.Button
	Private WithEvents ComContab14 As System.Windows.Forms.Button
	Private WithEvents ComContab16 As System.Windows.Forms.Button
	Private WithEvents ComboLingua As System.Windows.Forms.ComboBox
	Private WithEvents Nrmov As System.Windows.Forms.TextBox
	Private WithEvents Data_report As System.Windows.Forms.TextBox
	Private WithEvents DcProgetto As System.Windows.Forms.ComboBox
	Private WithEvents ComboSede As System.Windows.Forms.ComboBox
	Private WithEvents ComboSedeAmm As System.Windows.Forms.ComboBox
	Private WithEvents Label29 As System.Windows.Forms.Label
	Private WithEvents Label9 As System.Windows.Forms.Label
	Private WithEvents Label3 As System.Windows.Forms.Label
	Private WithEvents Label2 As System.Windows.Forms.Label
	Private WithEvents Label22 As System.Windows.Forms.Label
	Private WithEvents Label1 As System.Windows.Forms.Label
	Private WithEvents Frame1 As System.Windows.Forms.GroupBox
	Private WithEvents Eurodare As System.Windows.Forms.TextBox
	Private WithEvents Euroavere As System.Windows.Forms.TextBox
	Private WithEvents saldoeuro As System.Windows.Forms.TextBox
	Private WithEvents saldo As System.Windows.Forms.TextBox
	Private WithEvents avere As System.Windows.Forms.TextBox
	Private WithEvents Dare As System.Windows.Forms.TextBox
	Private WithEvents Check1 As System.Windows.Forms.CheckBox
	Private WithEvents S_budget As System.Windows.Forms.TextBox
	Private WithEvents Command1 As System.Windows.Forms.Button
	Private WithEvents Command5 As System.Windows.Forms.Button
	Private WithEvents Command4 As System.Windows.Forms.Button
	Private WithEvents Saldo1 As System.Windows.Forms.TextBox
	Private WithEvents Label28 As System.Windows.Forms.Label
	Private WithEvents Label27 As System.Windows.Forms.Label
	Private WithEvents Label26 As System.Windows.Forms.Label
	Private WithEvents Label8 As System.Windows.Forms.Label
	Private WithEvents Label6 As System.Windows.Forms.Label
	Private WithEvents Label4 As System.Windows.Forms.Label
	Private WithEvents Label20 As System.Windows.Forms.Label
	Private WithEvents Label15 As System.Windows.Forms.Label
	Private WithEvents Label16 As System.Windows.Forms.Label
	Private WithEvents Option10 As System.Windows.Forms.RadioButton
	Private WithEvents Option11 As System.Windows.Forms.RadioButton
	Private WithEvents TabControl1 As System.Windows.Forms.TabControl
	Private WithEvents TabPage1 As System.Windows.Forms.TabPage
	Private WithEvents TabPage2 As System.Windows.Forms.TabPage
	Private WithEvents TabPage3 As System.Windows.Forms.TabPage
	Private WithEvents TabPage4 As System.Windows.Forms.TabPage
	Private WithEvents Button3 As System.Windows.Forms.Button
	Private WithEvents Button4 As System.Windows.Forms.Button
	''' <summary>
	''' Public, unlike most controls here, so classes outside the form can read or set the text
	''' directly; WithEvents still lets this form handle its events.
	''' </summary>
	Public WithEvents Description As System.Windows.Forms.TextBox
	Private WithEvents Button8 As System.Windows.Forms.Button
	Private WithEvents ComBudget14 As System.Windows.Forms.Button
    Private WithEvents NrRes As System.Windows.Forms.TextBox
    Private WithEvents Label17 As System.Windows.Forms.Label
    ''' <summary>
    ''' Public, so other classes of the assembly can reach the grid's rows and cells directly.
    ''' </summary>
    Public WithEvents DataGrid2 As System.Windows.Forms.DataGridView
    Private WithEvents Panel1 As System.Windows.Forms.Panel
    Private WithEvents NrPr As System.Windows.Forms.TextBox
    Private WithEvents Label32 As System.Windows.Forms.Label
    Private WithEvents Quantita As System.Windows.Forms.TextBox
    Private WithEvents Label33 As System.Windows.Forms.Label
    ''' <summary>
    ''' Dim at class level declares Private instance fields, so each open form has its own copy.
    ''' Double and Integer fields start at 0, and String fields start at Nothing, until assigned.
    ''' </summary>
    Dim C_SedeAmm As Double
    Dim PosDgv1 As Integer
    Dim PosStart1 As Integer
    Dim StringaExportDataGrid2 As String
    Dim ImportoConVirgola As String
    Dim Totale As Double
    Dim C_IdentificaSedePerValuta As Double
    ''' <summary>
    ''' Totale_e is Decimal while Totale is Double, so the same sum kept in both can differ. For
    ''' example, 0.1 + 0.2 is exactly 0.3 as a Decimal but 0.30000000000000004 as a Double.
    ''' </summary>
    Dim Totale_e As Decimal
    Dim Stringa_sql As String
    Dim C_descrizione As String
    Dim C_IdGruppo As Double
    Dim C_Conto As Double
    Dim C_Contatto As Double
    Dim C_Progetto As Double
    Dim C_ProgettoRendiconto As Double
    Dim C_Valuta As Double
    ''' <summary>
    ''' Double, like the other numeric fields here, so a whole-number value compared with = keeps
    ''' matching only while it stays within 2^53, beyond which Double can no longer represent every
    ''' integer exactly.
    ''' </summary>
    Dim tuttibi As Double
    Dim N_riga As Double
    Dim SalvaValore As String
    Dim C_ValutaOld As Double
    Dim C_progetto1 As Double
End Class
