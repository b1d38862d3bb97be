' Exports a balance sheet to the Excel worksheet held by GestisciExcel.MyXl, in two layouts that
' share the same steps. Each method writes a header row at row Rig and builds a query in the
' shared VariabiliComuni.sql. It passes that query and AR to ExportRsetInXls, then uses
' N_RigheRset to build a range string in the shared ApriDbSede.Stringa. Over that range it applies
' three levels of Excel subtotals. Both methods need MyXl to hold an open Excel instance before
' they are called.
Imports Microsoft.Office.Interop
Imports System.Reflection.Missing
Imports Microsoft.Office.Interop.Excel
Imports VB = Microsoft.VisualBasic
Imports System.Globalization.CultureInfo
Imports System.Globalization.DateTimeFormatInfo
Partial Friend Class Avvia_Bilanci
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Eleven-column layout with currency: Curr, Valuta and the Saldo amount under "Euro".
    ''' </summary>
    Private Sub EsportaBilInXlsCD(ByVal AR As String, ByVal Rig As Integer)

        'Intestazione Tabella
        Dim j As Integer
        ' j advances before each write, so the headers fill columns 1 to 11 in the same order as
        ' the SELECT list below.
        j = 0
        j = j + 1
        GestisciExcel.MyXl.Application.Cells(Rig, j).Value = "Class Cee"
        j = j + 1
        GestisciExcel.MyXl.Application.Cells(Rig, j).Value = "Natura"
        j = j + 1
        GestisciExcel.MyXl.Application.Cells(Rig, j).Value = "Genere Costi"
        j = j + 1
        GestisciExcel.MyXl.Application.Cells(Rig, j).Value = "Conto Cee"
        j = j + 1
        GestisciExcel.MyXl.Application.Cells(Rig, j).Value = "Mastro"
        j = j + 1
        GestisciExcel.MyXl.Application.Cells(Rig, j).Value = "Conto"
        j = j + 1
        GestisciExcel.MyXl.Application.Cells(Rig, j).Value = "Sotto Conto"
        j = j + 1
        GestisciExcel.MyXl.Application.Cells(Rig, j).Value = "Sotto Conto"
        j = j + 1
        GestisciExcel.MyXl.Application.Cells(Rig, j).Value = "Curr"
        j = j + 1
        GestisciExcel.MyXl.Application.Cells(Rig, j).Value = "Valuta"
        j = j + 1
        GestisciExcel.MyXl.Application.Cells(Rig, j).Value = "Euro"

        '*********************************************************************
        VariabiliComuni.sql = " SELECT"
        ' Column positions here are what the Subtotal calls refer to: IdGruppi is 1, Natura 2, CD
        ' 3, Valuta 10 and Saldo 11.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " EB.IdGruppi"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,  EB.Natura"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,  EB.CD"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,  EB.conto"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,  EB.Gruppi"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,  EB.Sottogruppi"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,  EB.ContoReport"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,  EB.Dettagli"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,  valute.Descrizione AS Curr"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,  EB.Valuta"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,  EB.Saldo"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " FROM  "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " EstrazioneBilancioProgettoCompl EB"
        ' With an inner join, a row whose idValuta has no match in Valute is left out of the
        ' export.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " INNER JOIN Valute ON  EB.idValuta =  valute.Id"
        ' Excel starts a new subtotal group wherever the grouping column changes value, so the
        ' groups only add up the intended rows when equal values come out next to each other.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ORDER BY  "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " EB.Ordine"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,  EB.IDMacro"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,  EB.CD"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,  EB.IdGruppi"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,  EB.ContoReport"


        '*************************************************************
        ExportRsetInXls(AR, VariabiliComuni.sql)

        ' The range runs from column A at the header row to column K, ten rows past N_RigheRset.
        ' For example, Rig 3 and N_RigheRset 50 end the range at K60.
        ApriDbSede.Stringa = "A" & Rig & " :K" & N_RigheRset + 10

        GestisciExcel.MyXl.Application.Visible = True
        GestisciExcel.MyXl.Application.Cells(2, 1).select
        Dim Totali As Integer()
        ' Subtotalling is skipped when IsNt reports N_RigheRset as true, and the sheet is then
        ' left with A2 selected.
        If IsNt(N_RigheRset) = False Then

            ' Subtotal acts on the current Selection, so the range must be selected first.
            GestisciExcel.MyXl.Application.Range(ApriDbSede.Stringa).Select()

            ' These are the columns that get summed: 10 (Valuta) and 11 (Saldo/Euro).
            Totali = {10, 11}
            ' Replace:=True clears any subtotals already in the range, so this call must come
            ' first. SummaryBelowData puts each total row under its group.
            GestisciExcel.MyXl.Application.Selection.Subtotal(GroupBy:=2, _
             Function:=XlConsolidationFunction.xlSum, _
             TotalList:=Totali, Replace:=True, PageBreaks:=False, SummaryBelowData:= _
             True)
            ' Replace:=False keeps the Natura totals and adds a level on column 3 (CD) on top of
            ' them.
            GestisciExcel.MyXl.Application.Selection.Subtotal(GroupBy:=3, _
             Function:=XlConsolidationFunction.xlSum, _
             TotalList:=Totali, Replace:=False, PageBreaks:=False, SummaryBelowData:= _
             True)
            ' A third level on column 1 (IdGruppi), again keeping the earlier levels.
            GestisciExcel.MyXl.Application.Selection.Subtotal(GroupBy:=1, _
             Function:=XlConsolidationFunction.xlSum, _
             TotalList:=Totali, Replace:=False, PageBreaks:=False, SummaryBelowData:= _
             True)

        End If


    End Sub


    ''' <summary>
    ''' Ten-column layout read from StampaBilLocale with no currency columns, so only the Saldo
    ''' amount is summed.
    ''' </summary>
    Private Sub EsportaBilComplInXlsCD(ByVal AR As String, ByVal Rig As Integer)

        'Intestazione Tabella
        Dim j As Integer
        ' The headers fill columns 1 to 10, matching the ten SELECT columns: IdGruppoC, IdGruppi,
        ' Natura, CD, conto, Gruppi, Sottogruppi, ContoReport, Dettagli and Saldo.
        j = 0
        j = j + 1
        GestisciExcel.MyXl.Application.Cells(Rig, j).Value = "Class Cee"
        j = j + 1
        GestisciExcel.MyXl.Application.Cells(Rig, j).Value = "Class Cee"
        j = j + 1
        GestisciExcel.MyXl.Application.Cells(Rig, j).Value = "Natura"
        j = j + 1
        GestisciExcel.MyXl.Application.Cells(Rig, j).Value = "Genere Costi"
        j = j + 1
        GestisciExcel.MyXl.Application.Cells(Rig, j).Value = "Conto Cee"
        j = j + 1
        GestisciExcel.MyXl.Application.Cells(Rig, j).Value = "Mastro"
        j = j + 1
        GestisciExcel.MyXl.Application.Cells(Rig, j).Value = "Conto"
        j = j + 1
        GestisciExcel.MyXl.Application.Cells(Rig, j).Value = "Sotto Conto"
        j = j + 1
        GestisciExcel.MyXl.Application.Cells(Rig, j).Value = "Sotto Conto"

        j = j + 1
        GestisciExcel.MyXl.Application.Cells(Rig, j).Value = "Euro"

        '*********************************************************************
        VariabiliComuni.sql = " SELECT"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " EB.IdGruppoC"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,  EB.IdGruppi"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,  EB.Natura"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,  EB.CD"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,  EB.conto"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,  EB.Gruppi"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,  EB.Sottogruppi"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,  EB.ContoReport"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,  EB.Dettagli"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,  EB.Saldo"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " FROM  "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " StampaBilLocale EB"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ORDER BY  "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " EB.Ordine"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,  EB.IDMacro"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,  EB.CD"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,  EB.IdGruppi"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ,  EB.ContoReport"


        '*************************************************************
        ExportRsetInXls(AR, VariabiliComuni.sql)

        ' Ends at column J, 25 rows past N_RigheRset. For example, Rig 3 and N_RigheRset 50 give
        ' A3 to J75.
        ApriDbSede.Stringa = "A" & Rig & " :J" & N_RigheRset + 25

        GestisciExcel.MyXl.Application.Visible = True
        GestisciExcel.MyXl.Application.Cells(2, 1).select
        Dim Totali As Integer()
        If IsNt(N_RigheRset) = False Then

            GestisciExcel.MyXl.Application.Range(ApriDbSede.Stringa).Select()

            ' Only column 10 (Saldo, headed "Euro") is summed.
            Totali = {10}
            ' Every group column is one place to the right of the first method's because of the
            ' extra IdGruppoC column: 3 is Natura, 4 is CD and 2 is IdGruppi. Replace:=True on
            ' this first call clears earlier subtotals.
            GestisciExcel.MyXl.Application.Selection.Subtotal(GroupBy:=3, _
             Function:=XlConsolidationFunction.xlSum, _
             TotalList:=Totali, Replace:=True, PageBreaks:=False, SummaryBelowData:= _
             True)
            GestisciExcel.MyXl.Application.Selection.Subtotal(GroupBy:=4, _
             Function:=XlConsolidationFunction.xlSum, _
             TotalList:=Totali, Replace:=False, PageBreaks:=False, SummaryBelowData:= _
             True)
            ' The last level groups on column 2 (IdGruppi). Replace:=False keeps the Natura and CD
            ' levels already added.
            GestisciExcel.MyXl.Application.Selection.Subtotal(GroupBy:=2, _
             Function:=XlConsolidationFunction.xlSum, _
             TotalList:=Totali, Replace:=False, PageBreaks:=False, SummaryBelowData:= _
             True)

        End If

    End Sub

End Class
