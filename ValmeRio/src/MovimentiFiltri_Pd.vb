' Declares the designer half of a Windows Forms window: common dialogs, two check boxes, group
' boxes, a tab control with its pages and a data grid, plus private per-instance state such as
' numeric codes, dates, a SQL command, grid positions and export strings. No methods are declared
' here, so nothing in this part reads or assigns any of the state fields.
Imports System.Data.OleDb
Imports System.Data.SqlTypes
Imports System.Drawing.Printing

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class MovimentiFiltri_Pd
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Public fields are reachable from any code holding the form, unlike the Friend controls
    ''' below, and stay Nothing until something assigns them.
    ''' </summary>
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public CommonDialog1 As System.Windows.Forms.OpenFileDialog
    Public CommonDialog1Save As System.Windows.Forms.SaveFileDialog
    Public CommonDialog1Font As System.Windows.Forms.FontDialog
    Public CommonDialog1Color As System.Windows.Forms.ColorDialog
    Public CommonDialog1Print As System.Windows.Forms.PrintDialog
    ''' <summary>
    ''' WithEvents lets Handles clauses attach event handlers to these controls.
    ''' </summary>
    Friend WithEvents Check16 As CheckBox
    Friend WithEvents Check9 As CheckBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents TabPage4 As TabPage
    Friend WithEvents TabPage5 As TabPage
    Friend WithEvents DataGridAC As DataGridView
    Friend WithEvents TabPage7 As TabPage

    ''' <summary>
    ''' A Dim at class level is Private, and each Double starts at 0 until assigned.
    ''' </summary>
    Dim C_Sez As Double
    Dim C_ChiusuraP As Double
    Dim C_ChiusuraE As Double
    Dim C_Area As Double
    ''' <summary>
    ''' This is a SqlClient command, unlike the OleDb namespace imported at the top; it is Nothing
    ''' until created.
    ''' </summary>
    Dim Command02 As SqlClient.SqlCommand

    Dim PosDgv2 As Integer
    Dim PosStart2 As Integer
    Dim StringaExportDataGrid2 As String

    Dim PosDgv1 As Integer
    Dim PosStart1 As Integer
    ''' <summary>
    ''' Both flags start as False.
    ''' </summary>
    Dim ResGrid As Boolean
    Dim ResGridAICS As Boolean

    Dim SalvaValore As String

    Dim PosDgvAICS As Integer
    Dim PosStartAICS As Integer
    Dim PosStartAC As Integer
    Dim PosDgvAC As Integer

    ''' <summary>
    ''' String fields start as Nothing rather than as an empty string.
    ''' </summary>
    Dim StringaExportDataGrid1 As String

    Dim C_Badge As String
    Dim sqlTemp As String
    ''' <summary>
    ''' Date fields hold the default Date value until assigned.
    ''' </summary>
    Dim C_DataEsercizio As Date
    Dim C_DataBilancio As Date
    Dim C_Progetto As Double
    Dim Pagato_locale As Double
    Dim Ricevuto_locale As Double
    Dim Saldo_locale As Double
    Dim C_Valuta As Double
    Dim C_gruppoMastro As Double
    Dim C_SedeFiltra As Double
    Dim C_Conto As Double
    Dim C_tipo As Double
    Dim C_Sede As Double
    Dim C_SedeAmm As Double
    Dim Pos2 As Double
    Dim C_Fornitore As Double
    Dim C_SedeComp As Double
    Dim C_SedeErr As Double
    Dim C_GruppoCee As Double

    Dim C_Mastro As Double
    Dim C_idCodice As String

End Class
