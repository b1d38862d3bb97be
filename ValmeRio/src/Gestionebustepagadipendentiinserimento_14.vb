' Declares the designer-generated parts of a Windows Forms form along with form-level fields that
' the class shares as state; none of them is given a value here.
Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class Gestionebustepagadipendentiinserimento_14
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' WithEvents lets handler methods bind to this button's events through Handles clauses.
    ''' </summary>
    Friend WithEvents Command3 As System.Windows.Forms.Button
#End Region
    Dim memorizzaId As Integer
	''' <summary>
	''' No command object is created here, so Command stays Nothing until something assigns it.
	''' </summary>
	Dim Command As SqlClient.SqlCommand
	Dim StringaExportDataGrid1 As String
	Dim PosStart1 As Double
	Dim PosDgv1 As Double
	Dim C_Contatto As Double
	Dim C_Conto As Double
    Dim c_conto1 As Double
    Dim Cd_conto As Double
    Dim C_spese As Integer
    Dim C_Valuta As Integer
    Dim C_InailE As Double
	Dim C_Inail As Double
	Dim C_InpsE As Double
	Dim C_Inps As Double
	Dim TipoAnagrafica As Double
	Dim C_ProgettoRendiconto As Double
    Dim C_SedeAmm As Double
    Dim C_Donor As Double

	Dim iii As Double
	Dim Cd_descrizione As String
	Dim Id_busta_dettaglio As Double

	''' <summary>
	''' Starts as False, the Boolean default.
	''' </summary>
	Dim Errore_Dati As Boolean
    Dim collaboratore As String
    Dim Descrizione_Busta As String
    ''' <summary>
    ''' These are eight separate Double fields, each starting at 0, rather than one array.
    ''' </summary>
    Dim ArrContoIrpef0 As Double
    Dim ArrContoIrpef1 As Double
    Dim ArrContoIrpef2 As Double
    Dim ArrContoIrpef3 As Double
    Dim ArrContoIrpef4 As Double
    Dim ArrContoIrpef5 As Double
    Dim ArrContoIrpef6 As Double
    Dim ArrContoIrpef7 As Double
End Class
