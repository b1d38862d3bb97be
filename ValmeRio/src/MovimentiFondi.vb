' Holds the form's state: two public designer components, private Double totals, Integer position
' pairs and String buffers numbered one to four, and Decimal amounts. Until other code of the
' class sets them, numbers start at zero, strings at Nothing and the Date at its minimum value.
Imports System.Data.SqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class MovimentiFondi
    Inherits System.Windows.Forms.Form

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' These are public, so code outside the form can reach them directly, unlike every other field
    ''' here.
    ''' </summary>
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public CommonDialog1 As System.Windows.Forms.OpenFileDialog

    Private Saldo_euro As Double
    Private Ricevuto_euro As Double
    Private Pagato_euro As Double
    ''' <summary>
    ''' As a class-level counter, its value is shared by every method of the form that uses it.
    ''' </summary>
    Private i As Integer

    Private PosDgv1 As Integer
    Private PosStart1 As Integer
    Private StringaExportDataGridCBL As String
    Private C_Con As Double
    Private StringaCs2 As String
    Private StringaExportDataGrid2 As String
    Private StringaCs3 As String
    Private StringaExportDataGrid3 As String
    Private StringaCs4 As String
    Private StringaExportDataGrid4 As String
    Private PosDgv2 As Integer
    Private PosStart2 As Integer
    Private PosDgv3 As Integer
    Private PosStart3 As Integer
    Private PosDgv4 As Integer
    Private PosStart4 As Integer
    Private Pagato_Report As Double
    Private Ricevuto_Report As Double
    Private Saldo_Report As Double
    Private C_SedeComp As Double
    Private C_Progetto As Double
    Private Saldo_locale As Double
    Private Ricevuto_locale As Double
    Private Pagato_locale As Double
    Private C_Valuta As Double
    Private C_SedeAmm As Double
    ''' <summary>
    ''' Dim at class level declares a private field.
    ''' </summary>
    Dim Val_Data As String
    Dim DataComodo As Date
    Dim largoInizio As Double
    Dim largo As Double
    Dim AltoInizio As Double
    Dim Alto As Double
    Dim Valore As Integer
    Dim PosL As Integer
    Dim PosL1 As Integer
    ''' <summary>
    ''' Unlike the Double totals above, Decimal holds base-ten amounts exactly.
    ''' </summary>
    Dim ImportoDare As Decimal
    Dim ImportoAvere As Decimal

End Class
