Imports System.Data.SqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class Avvia_Bilanci
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Public on a member of a Friend class still limits access to this assembly.
    ''' </summary>
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label5 As System.Windows.Forms.Label

    ''' <summary>
    ''' Class-level Dim fields are Private and live as long as the form, so a value set by one
    ''' report run is still there at the next unless it is reset.
    ''' </summary>
    Dim BCurr As Boolean

    Dim StringaExportDataGrid1 As String


    Dim DetField As Boolean
    Dim DetProj As Boolean
    Dim ConField As Boolean

    ''' <summary>
    ''' Identifiers held as Double stay exact only for whole numbers up to 9,007,199,254,740,992, so
    ''' equality tests on them are reliable only within that range.
    ''' </summary>
    Dim C_Progetto As Double
    Dim C_Sede As Double
    Dim C_Coord As Double
    Dim Anno As Integer

    Dim valida As Boolean
    Dim IsoValuta As String
    Dim C_Donor As String

    Dim sSsql As String

    Dim C_Stato As Double
    Dim C_Double As Double

    Dim MemOrdine As Double

    Dim MemIdAreaBil As Double

    Dim memIdPr As Double

    Dim MemIdGruppi As String
    Dim MemIdGroup As String
    Dim MemIdGroupC As String
    Dim MemIdMacro As Double
    Dim MemIdCodice As String
    Dim MemConto As String
    ''' <summary>
    ''' These amount fields are Double, so totals built by repeated addition can differ in the last
    ''' digits from the exact decimal sum: ten additions of 0.1 give 0.9999999999999999.
    ''' </summary>
    Dim ImportoD As Double
    Dim ImportoSottocontoD As Double
    Dim ImportoContoD As Double
    Dim ImportoMastroD As Double
    Dim ImportoA As Double
    Dim ImportoSottocontoA As Double
    Dim ImportoContoA As Double
    Dim ImportoMastroA As Double
    Dim StringaUtile As String
    Dim P As Double
    Dim PP As Double
    Dim Val_Data As String

    Dim TassoCalcolato As Double
    ''' <summary>
    ''' Decimal holds base-10 amounts exactly, so 0.1 + 0.2 gives 0.3 here, while the Double fields
    ''' around it would give 0.30000000000000004.
    ''' </summary>
    Dim Differenza As Decimal
    Dim TempNum As Integer

    Dim tempIdSede As Integer

    Dim NomeFile As String

    ''' <summary>
    ''' Thin borders round and between the cells of row r, columns A to Z (the span of the exports'
    ''' caption rows, A1:Z5), as the budget exports' FormattaRiga draws a row.
    ''' </summary>
    Private Sub FormattaRiga(ByVal r As Double)
        xlSheet.Range("A" & r & ":Z" & r).Select()
        For Each Bordo As Microsoft.Office.Interop.Excel.XlBordersIndex In {Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft, Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop, Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom, Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight, Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideVertical}
            With MyXl.Application.Selection.Borders(Bordo)
                .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
            End With
        Next
    End Sub

    ''' <summary>
    ''' Fills the first Colonne cells of row r with Excel's palette colour Colore.
    ''' </summary>
    Private Sub ColoraRiga(ByVal r As Double, ByVal Colonne As Integer, ByVal Colore As Integer)
        xlSheet.Range("A" & r & ":" & Lettera(Colonne) & r).Interior.ColorIndex = Colore
    End Sub

End Class
