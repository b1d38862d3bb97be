' Declares the state of a Windows form: a public tooltip plus class-level fields for a current
' cell, export text, paired grid positions, numeric codes and bank coordinate strings.
Imports System.Data.OleDb
Imports System
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports ValmeRio.ModuloApertura

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PagamentiEmissione3
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip

    ''' <summary>
    ''' Typed as Object, so member access on it is late bound.
    ''' </summary>
    Dim currCell As Object
    Dim NomeCellaAnagr As String
    Dim Dstato As String
    Dim C_ContattoAnagr As Double
    Dim StringaExportDataGrid1 As String
    Dim StringaExportDataGrid2 As String
    Dim StringaExportDataGridCVS As String

    ''' <summary>
    ''' Each Pos field pairs with the Start field of the same suffix, and both begin at zero.
    ''' </summary>
    Dim PosDgv1 As Integer
    Dim PosStart1 As Integer
    Dim PosDgv2 As Integer
    Dim PosStart2 As Integer
    Dim PosDgv3 As Integer
    Dim PosStart3 As Integer
    Dim PosDgvCvs As Integer
    Dim PosStartCvs As Integer

    ''' <summary>
    ''' These Double codes hold zero until assigned.
    ''' </summary>
    Dim C_BancaFiltra As Double
    Dim C_Valuta As Double
    Dim C_Conto As Double
    Dim C_contoF As Double
    Dim C_ContoRF As Double
    Dim C_Pagamento As Double
    Dim C_sede As Double
    Dim C_Stato As Double
    Dim C_tipo_contatto As Double
    Dim C_Id As Double
    Dim C_progR As Double
    Dim C_SedeAmm As Double
    Dim C_sedeCom As Double
    ''' <summary>
    ''' These String fields start as Nothing, not as empty strings.
    ''' </summary>
    Dim MIOAbi As String
    Dim MioCab As String
    Dim MIOCin As String
    Dim CodiceSia As String
    Dim C_Ccorrente As String
    Dim C_Abi As String
    Dim C_Cab As String
    Dim C_Cin As String
    Dim C_numerodistinta As Double
    ''' <summary>
    ''' Defaults to False until set.
    ''' </summary>
    Dim Valida As Boolean
    Dim P As Double
    Dim PP As Double
    Dim SalvaValore As String

End Class
