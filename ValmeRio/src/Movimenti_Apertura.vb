' Declares a Windows Forms window's designer-held controls (a tooltip, three buttons, and open and
' save file dialogs) plus private numeric, string, date and SQL-command fields kept as form-level
' state.
Imports System.Data.OleDb
Imports System.Data.SqlClient

Imports prirenoFunzioni.PrirenoConnessioni
Imports prirenoFunzioni.PrirenoMessaggi
Imports prirenoFunzioni.PrirenoDataGrid

Imports KeyRest

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class Movimenti_Apertura
    Inherits System.Windows.Forms.Form

#Region "Codice generato da Progettazione Windows Form"

    'Richiesto da Progettazione Windows Form.
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' WithEvents lets methods attach to these buttons' events through Handles clauses.
    ''' </summary>
    Friend WithEvents Command7 As System.Windows.Forms.Button
    Friend WithEvents Command18 As System.Windows.Forms.Button
    Friend WithEvents Command8 As System.Windows.Forms.Button
    Public CommonDialog1 As System.Windows.Forms.OpenFileDialog
    Public CommonDialog1Save As System.Windows.Forms.SaveFileDialog

#End Region

    Dim Saldo_euro As Double
    Dim Saldo_Sel As Double
    ''' <summary>
    ''' Stays Nothing until assigned, so any use before then throws NullReferenceException.
    ''' </summary>
    Dim Command01 As SqlCommand
    Dim PosDgv1 As Int32
    Dim PosStart1 As Int32
    Dim PosStartS As Int32
    Dim PosDgvS As Int32
    Dim PosStartr As Int32
    Dim PosDgvr As Int32

    Dim StringaExportDataGrid1 As String
    ''' <summary>
    ''' Unlike the other balances this is Int32, so a Double assigned to it is rounded half to even
    ''' (2.5 becomes 2).
    ''' </summary>
    Dim Saldo_locale As Int32
    Dim i As Int32


    Dim C_Valuta As Double
    Dim C_SedeAmm As Double
    Dim C_Conto As Double
    Dim C_Contatto As Double
    Dim C_progetto As Double
    Dim C_SedeComp As Double
    Dim C_ContoR As Double
    Dim C_ContattoR As Double
    Dim C_progettoR As Double
    ''' <summary>
    ''' Defaults to Nothing, not an empty string.
    ''' </summary>
    Dim C_Badge As String
    ''' <summary>
    ''' Defaults to Date.MinValue until set.
    ''' </summary>
    Dim Datac As Date

End Class
