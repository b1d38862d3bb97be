' Partial Windows Forms form class: the designer half supplies a tooltip, a grid and two group
' boxes, and this half holds state shared by the form's methods, such as flags, grid positions,
' totals, saved values, a SQL text and an export string.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class I_PD
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' Declared WithEvents so event procedures can bind to the grid through Handles clauses.
    ''' </summary>
    Friend WithEvents BP24_DGBustaPaga As System.Windows.Forms.DataGridView
    Friend WithEvents GroupBox17 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox16 As System.Windows.Forms.GroupBox

    ''' <summary>
    ''' Dim at class level makes these fields Private; Booleans start False, numbers zero and
    ''' Strings Nothing.
    ''' </summary>
    Dim valida As Boolean
    Dim PosDgv1 As Integer
    Dim PosStart1 As Integer
    Dim ImportoConVirgola As String
    Dim Stringa_sql As String
    Dim Totale As Double

    Dim RAPosStart1 As Double
    Dim RAPosDgv1 As Double
    ''' <summary>
    ''' Public, unlike its neighbours, so code outside this form can read or set it.
    ''' </summary>
    Public BP24Redim As Boolean

    ''' <summary>
    ''' Decimal keeps decimal sums exact, unlike the Double Totale.
    ''' </summary>
    Dim Totale_e As Decimal

    Dim Tuttibi As Double
    Dim N_riga As Double
    Dim SalvaValore As String
    Dim RipetiIPD As Boolean
    Dim RipetiAE As Boolean
    Dim RipetiSA As Boolean
    Dim RipetiSCD As Boolean
    Dim RipetiSI As Boolean
    Dim RipetiICP As Boolean
    Dim RipetiBp As Boolean
    Dim RipetiRA As Boolean
    Dim RipetiRAL As Boolean
    Dim RipetiTRP As Boolean

    Dim BP24_Riga As Double
    Dim BP24_SalvaValore As String
    Dim BP24PosDgv1 As Integer
    Dim BP24PosStart1 As Integer
    Dim StringaExportBP24_DGBustaPaga As String
    '
    '***Variabili per indicare se il dgv è stato già caricato***
    '
End Class
