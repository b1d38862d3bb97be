' Holds the state of a Windows Forms dialog: a public ToolTip and many private fields. The fields
' are grouped by shared name suffixes such as CCG, CPO, CF, GV, RR and CaONG, and hold table
' names, grid positions, row counters, amounts and export strings. The Imports line lets SqlClient
' types be named without their namespace.
Imports System.Data.SqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    'Requise par le Concepteur Windows Form

    Public ToolTip1 As System.Windows.Forms.ToolTip

	''' <summary>
	''' Declared with Dim at class level, this field and every field below it is Private to the
	''' class. Each starts at its type's default until assigned: False for Boolean, 0 for numbers,
	''' and Nothing for String.
	''' </summary>
	Dim valida As Boolean
	Dim NomeTabellaCCG As String
	Dim NomeTabellaUFC As String
	Dim PosDgvCCG1 As Integer
	Dim PosStartCCG1 As Integer
    Dim PosDgvEvdarex As Integer
    Dim PosStartEvdarex As Integer
    Dim N_rigaCCG As Integer
	Dim N_RigaEvdarex As Integer

	''' <summary>
	''' Amounts are Double, so a sum such as 0.1 + 0.2 gives 0.30000000000000004 rather than an
	''' exact 0.3; only Differenza and PosizioneBarra are Decimal.
	''' </summary>
	Dim EuroCCG As Double
	Dim importoCCG As Double
    Dim StringaExportDataGridCCG As String
    Dim P_CCG As Double
    Dim PP_CCG As Double
    Dim C_rigCCG As Integer
    Dim C_ContoCCG As Double
    Dim C_ContoF As Double
    Dim C_valuta As Double
    Dim C_Progetto1 As Double
    Dim C_valuta1 As Double
    Dim C_Progetto As Double
    Dim C_RigaCCG As Double
    Dim N_RigaGDC As Double
    Dim C_Sede As Double
	Dim SalvaValore As String
	Dim Inizio As Integer
	Dim Fine As Integer
	''' <summary>
	''' Counters declared as Double hold whole numbers exactly only up to 2^53, while the Integer
	''' counters overflow past 2,147,483,647.
	''' </summary>
	Dim nr_recordCCG As Double
    Dim C_tassoOr As Double
    Dim Passi1 As Double
    Dim Passo_attuale1 As Double
    Dim Passi2 As Double
    Dim Passo_attuale2 As Double
    ''' <summary>
    ''' Unassigned DateTime fields equal DateTime.MinValue, so any comparison treats them as earlier
    ''' than every real date.
    ''' </summary>
    Dim DateStart As DateTime
    Dim DateEnd As DateTime
    Dim DataComodo As DateTime
    Dim C_GruppoCee As Double
    Dim C_Mastro As Double
    Dim C_idCodice As String
    Dim iii As Double
	Dim x As Integer
	Dim z As Integer
	Dim y As Integer

    Dim PosDgv1 As Integer
    Dim PosStart1 As Integer
    Dim PosDgv11 As Integer
    Dim PosStart11 As Integer

    Dim StringaExportDataGrid1 As String
    Dim StringaExportDataGridDif2 As String

    Dim C_DataEsercizio As DateTime
    Dim Differenza As Decimal

    Dim NomeTabellaArrDC As String
    Dim NomeTabellaArr As String

    Dim C_Comp As Double
    Dim C_Amm As Double
    Dim N_riga As Integer
    Dim PassiBarra As Double
    Dim PosizioneBarra As Decimal
	Dim SalvaSA As Boolean
	Dim SalvaSC As Boolean
    Dim StringaExportDCDataGrid1 As String

    Dim PosDgv1GV As Integer
    Dim PosStart1GV As Integer
    Dim StringaExportDataGridGV As String

    Dim C_ValutaOr As Double
    Dim C_ValutaDest As Double
    Dim C_ValutaReport As Double
    Dim nr_record As Double
    Dim C_RigaGV As Double
    Dim N_RigaGV As Double
    Dim NomeTabellaGv As String
    Dim C_tassoOrGV As Double
    Dim C_tassoDes As Double

    Dim nr_recordCPO As Double
    Dim N_TransCPO1 As Double
    Dim N_TransCPO2 As Double
    Dim N_rigaCPO As Integer

    Dim PosDgvCPO1 As Integer
    Dim PosStartCPO1 As Integer

    Dim PosStartCF1 As Integer
    Dim PosDgvCF1 As Integer
    Dim N_rigaCF As Double
    Dim nr_recordCF As Double
    Dim ImportoCF As Double
    Dim EuroCF As Double
    Dim ImpReportCF As Double
    Dim InizioCf As Integer
    Dim FineCf As Integer
    Dim StringaExportCPO1 As String
    Dim StringaExportEvdarex As String

	Dim NomeTabellaCPO As String

    Dim PosDRR1RR As Integer
    Dim PosStart1RR As Integer
    Dim StringaExportDataGridRR As String

	Dim NomeTabellaRR As String
	Dim N_RigaRR As Double
	Dim NrRecordCTC As Double
	Dim N_RigaCtc As Double
    Dim PosStartCtc As Double
    Dim PosDgvCtc As Double
	Dim SalvaValoreCPO As String
	Dim NomeCellaCPO As String
	Dim PosDgvDCPO1 As Integer
	Dim PosStartDCPO1 As Integer

	''' <summary>
	''' Like the other groups, this one pairs a table name and a cell name with a grid position, a
	''' start index and a row counter.
	''' </summary>
	Dim NomeTabellaCPr_Cr As String
	Dim NomeCellaCPr_Cr As String
	Dim PosDgvCPr_Cr As Integer
	Dim PosStartCPr_Cr As Integer
	Dim N_rigaCPr_Cr As Double

	Dim NomeTabellaCaONG As String
	Dim NomeCellaCaONG As String
	Dim PosDgvCaONG As Integer
	Dim PosStartCaONG As Integer
	Dim N_rigaCaONG As Double
	''' <summary>
	''' These debit and credit totals are Double, so an equality test after arithmetic can fail
	''' because of rounding error.
	''' </summary>
	Dim C_DebitCaOng As Double
	Dim C_CreditCaOng As Double
	Dim C_CreditOaOng As Double
	Dim NomeTabellaOneriaONG As String
	Dim C_RigaSede As Double
End Class
