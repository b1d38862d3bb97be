' Declares, as the designer-generated part of a partial Windows Forms class, a form's tooltip,
' file dialog, progress bar, labels and grid, plus private working fields for its logic.
Imports System.Data.SqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class Gestione_PrevisionaleAnno
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' ToolTip1 and the open-file dialog are Public but not WithEvents, so no Handles clause can
    ''' bind to their events.
    ''' </summary>
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public CommonDialog1Open As System.Windows.Forms.OpenFileDialog
    ''' <summary>
    ''' WithEvents lets methods of this class handle these controls' events through Handles clauses.
    ''' </summary>
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Testo27 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents DataGridAtt As System.Windows.Forms.DataGridView

    ''' <summary>
    ''' Class-level Dim fields are Private and hold zero or Nothing until assigned.
    ''' </summary>
    Dim Passo_attuale As Double
    Dim PosDgvt, PosStartt As Integer
    Dim StringaExportDataGridAtt As String
    ''' <summary>
    ''' One As clause covers every name in the list, so all seven of these fields are Double.
    ''' </summary>
    Dim C_Autonumber, C_tipocontributo, C_Sede, C_Valuta, C_periodo, C_Conto, C_ContoRec As Double
    Dim Contatore As Integer
    ''' <summary>
    ''' Both fields here are String, so each is Nothing until assigned.
    ''' </summary>
    Dim ImportoConVirgola, NomeTabellaBudget As String
    Dim TCambio As Double

End Class
