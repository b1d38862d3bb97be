' Builds a trial-balance workbook from the form's date range and the module-level filters, then
' saves it under a name made from the selectors' text. After checking the dates, it opens a
' template from the temp folder and writes heading lines for country, project, branch, period and
' currency. With a project set, it runs its own query and adds nested Excel subtotals. Otherwise
' it delegates to per-branch or consolidated export routines. CheckCD switches every path to a
' variant with one extra column, which shifts the title columns, the query columns and the
' subtotal targets by one.
Imports System.Windows.Forms
Partial Class Avvia_Bilanci
    Inherits System.Windows.Forms.Form

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        Dim Riga As Integer
        Dim A1 As String
        ' If either date is empty, the user gets the incomplete-data message and the handler
        ' returns before Excel is touched.
        If IsNt(DataInizio.Text) Or IsNt(DataFine.Text) Then
            MsgBox(S_NonCompleto())
            DataInizio.Focus()
            Exit Sub
        End If
        If IsNt(DataInizio.Text) Or IsNt(DataFine.Text) Then
            MsgBox(S_NonCompleto())
            DataInizio.Focus()
            Exit Sub
        End If
        ' Text that is not a valid date only moves focus, with no message; the later CDate calls
        ' depend on these two checks passing.
        If IsDate(DataInizio.Text) = False Then
            DataInizio.Focus()
            Exit Sub
        End If
        If IsDate(DataFine.Text) = False Then
            DataFine.Focus()
            Exit Sub
        End If
        Me.Cursor = Cursors.WaitCursor

        '____________________________________________________________________________________
        GetExcel(NomeFolderTemp & "\" & "BilancioMastriDettagliato.xlsx")
        ' Every later write goes through MyXl.Application.Cells and xlSheet, so this sheet must
        ' have focus first.
        FocusSheet("BilancioMastriDettagliato")

        ' Only rows 1 to 4 are bold, but with every filter set the heading block reaches row 5.
        xlSheet.Range("A1:Z4").Select()
        xlSheet.Range("A1:Z4").Font.Bold = True
        A1 = "A2"

        ' Riga tracks the last heading row written. Row 1 holds the country only when one is set;
        ' otherwise row 1 stays blank and the project line lands on row 2.
        Riga = 1

        If IsNt(C_Stato) = False Then
            MyXl.Application.Cells(Riga, 1).Value = "Country " & CaricaValore("stati", "DescStato", "idstato", C_Stato)
        End If

        If IsNt(C_Progetto) = False Then
            Riga = Riga + 1
            MyXl.Application.Cells(Riga, 1).Value = "Project " & CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        End If
        ' A specific branch takes precedence over the coordination office, and both are looked up
        ' in the same elencosedi table.
        If IsNt(C_Sede) = False Then
            Riga = Riga + 1
            MyXl.Application.Cells(Riga, 1).Value = "Branch " & CaricaValore("elencosedi", "città", "idsede", C_Sede)
        Else
            If IsNt(C_Coord) = False Then
                Riga = Riga + 1
                MyXl.Application.Cells(Riga, 1).Value = "Branch " & CaricaValore("elencosedi", "città", "idsede", C_Coord)
            End If
        End If
        Riga = Riga + 1
        ' The period line is always written, so Riga is at least 2 after this.
        MyXl.Application.Cells(Riga, 1).Value = "Between " & DataInizio.Text & " al " & DataFine.Text

        If IsNt(Id_Valuta) = False Then
            Riga = Riga + 1
            MyXl.Application.Cells(Riga, 1).Value = "Currency " & CaricaValore("valute", "descrizione", "id", Id_Valuta)

        End If


        ' Both branches below overwrite this value after moving Riga to the column-title row.
        A1 = "A" & (Riga + 1)
        ' A project filter selects the project extraction with in-sheet subtotals; without one,
        ' the branch and consolidated routines do the export.
        If IsNt(C_Progetto) = False Then
            If CheckCD.CheckState <> CheckState.Checked Then

                'Estrazione per tutti i Mastri con euro

                StampaBilancioCeeProgValute(CDate(DataInizio.Text), CDate(DataFine.Text), C_Progetto, "Euro", True, False)

                'Titoli colonne

                Riga = Riga + 1
                ' Titles go on the row after the heading and data starts one row lower: with a
                ' heading ending on row 4, titles are on row 5 and data starts at A6.
                A1 = "A" & (Riga + 1)
                Dim Colonna As Integer = 0
                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).Value = "Quadro Bil."

                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).Value = "Class Cee"

                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).Value = "Natura"

                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).Value = "Conto Cee"

                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).Value = "Mastro"

                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).Value = "Conto"

                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).Value = "Sotto Conto"

                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).Value = "Sotto Conto"

                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).Value = "Curr"

                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).Value = "Valuta"

                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).Value = "Euro"




                ' The query's 11 columns line up with the 11 titles above (A to K). Sorting by
                ' Ordine, IdMacro and IdGruppi keeps equal values together, which Excel's Subtotal
                ' needs because it inserts a total row wherever a grouping column's value changes.
                ' The inner join leaves out any row whose idValuta has no match in Valute.
                sql = " SELECT"
                sql = sql & vbCrLf & " CASE WHEN EB.Ordine = 1 THEN 'Stato Patrimoniale' ELSE 'P & P' END As Quadro"
                sql = sql & vbCrLf & " , EB.IdGruppi"
                sql = sql & vbCrLf & " ,  EB.Natura"
                sql = sql & vbCrLf & " ,  EB.conto"
                sql = sql & vbCrLf & " ,  EB.Gruppi"
                sql = sql & vbCrLf & " ,  EB.Sottogruppi"
                sql = sql & vbCrLf & " ,  EB.ContoReport"
                sql = sql & vbCrLf & " ,  EB.Dettagli"
                sql = sql & vbCrLf & " ,  valute.Descrizione AS Curr"
                sql = sql & vbCrLf & " ,  EB.Euro"
                sql = sql & vbCrLf & " ,  EB.Saldo"
                sql = sql & vbCrLf & " FROM  "
                sql = sql & vbCrLf & " EstrazioneBilancioProgetto EB"
                sql = sql & vbCrLf & " INNER JOIN Valute ON  EB.idValuta =  valute.Id"
                sql = sql & vbCrLf & " ORDER BY  "
                sql = sql & vbCrLf & " EB.Ordine"
                sql = sql & vbCrLf & " ,  EB.IdMacro"
                sql = sql & vbCrLf & " ,  EB.IdGruppi"
                sql = sql & vbCrLf & " ,  EB.ContoReport"

                ' ExportRsetInXls writes the result set from A1 and leaves its row count in
                ' N_RigheRset, which the range below uses.
                ExportRsetInXls(A1, sql)

                ' The end row is the absolute row N_RigheRset + 15, not an offset from Riga: with
                ' titles on row 5 and 200 rows, the range is "A5 :K215".
                ApriDbSede.Stringa = "A" & Riga & " :K" & N_RigheRset + 15

                MyXl.Application.Visible = True

                MyXl.Application.Cells(2, 1).select()
                ' Subtotals are only applied when a row count came back.
                If IsNt(N_RigheRset) = False Then

                    MyXl.Application.Range(ApriDbSede.Stringa).Select()

                    '*************************************
                    Dim MacroCampi(1) As Integer
                    ' Columns 10 and 11 (J and K) are the two amount columns, EB.Euro and
                    ' EB.Saldo, so they are the ones summed.
                    MacroCampi(0) = 10
                    MacroCampi(1) = 11

                    ' Replace:=True clears any existing subtotals and creates the outer level on
                    ' column 1 (Quadro). The next calls use Replace:=False to nest inner levels on
                    ' Natura (3) and then IdGruppi (2). Changing this order changes the nesting.
                    MyXl.Application.Selection.Subtotal(GroupBy:=1, Function:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=MacroCampi, Replace:=True, PageBreaks:=False, SummaryBelowData:=True)

                    MyXl.Application.Selection.Subtotal(GroupBy:=3, Function:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=MacroCampi, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
                    MyXl.Application.Selection.Subtotal(GroupBy:=2, Function:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=MacroCampi, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)

                End If
            Else

                'Estrazione per tutti i Mastri con euro

                StampaBilancioCeeProgValuteCD(CDate(DataInizio.Text), CDate(DataFine.Text), C_Progetto, "Euro", True, False)

                'Titoli colonne

                Riga = Riga + 1
                ' This variant adds "Genere Costi" from EB.CD as column 4, so the titles run A to
                ' L.
                A1 = "A" & (Riga + 1)
                Dim Colonna As Integer = 0
                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).Value = "Quadro Bil."

                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).Value = "Class Cee"

                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).Value = "Natura"

                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).Value = "Genere Costi"

                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).Value = "Conto Cee"

                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).Value = "Mastro"

                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).Value = "Conto"

                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).Value = "Sotto Conto"

                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).Value = "Sotto Conto"

                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).Value = "Curr"

                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).Value = "Valuta"

                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).Value = "Euro"


                ' Ordine1 and CD are added to the sort so rows stay grouped by CD for the extra
                ' subtotal level below.
                sql = " SELECT"
                sql = sql & vbCrLf & " CASE WHEN EB.Ordine = 1 THEN 'Stato Patrimoniale' ELSE 'P & P' END As Quadro"
                sql = sql & vbCrLf & " , EB.IdGruppi"
                sql = sql & vbCrLf & " ,  EB.Natura"
                sql = sql & vbCrLf & " ,  EB.CD"
                sql = sql & vbCrLf & " ,  EB.conto"
                sql = sql & vbCrLf & " ,  EB.Gruppi"
                sql = sql & vbCrLf & " ,  EB.Sottogruppi"
                sql = sql & vbCrLf & " ,  EB.ContoReport"
                sql = sql & vbCrLf & " ,  EB.Dettagli"
                sql = sql & vbCrLf & " ,  valute.Descrizione AS Curr"
                sql = sql & vbCrLf & " ,  EB.Euro"
                sql = sql & vbCrLf & " ,  EB.Saldo"
                sql = sql & vbCrLf & " FROM  "
                sql = sql & vbCrLf & " EstrazioneBilancioProgetto EB"
                sql = sql & vbCrLf & " INNER JOIN Valute ON  EB.idValuta =  valute.Id"
                sql = sql & vbCrLf & " ORDER BY  "
                sql = sql & vbCrLf & " EB.Ordine"
                sql = sql & vbCrLf & " ,  EB.Ordine1"
                sql = sql & vbCrLf & " ,  EB.CD"
                sql = sql & vbCrLf & " ,  EB.IdGruppi"
                sql = sql & vbCrLf & " ,  EB.ContoReport"

                ExportRsetInXls(A1, sql)

                ' The range ends in column L because of the extra CD column.
                ApriDbSede.Stringa = "A" & Riga & " :L" & N_RigheRset + 15

                MyXl.Application.Visible = True

                MyXl.Application.Cells(2, 1).select()
                If IsNt(N_RigheRset) = False Then

                    MyXl.Application.Range(ApriDbSede.Stringa).Select()

                    '*************************************
                    Dim MacroCampi(1) As Integer
                    ' With the extra column, the amount columns move to 11 and 12 (K and L).
                    MacroCampi(0) = 11
                    MacroCampi(1) = 12

                    ' The nesting runs Quadro, then Natura (3), then CD (4), then IdGruppi (2),
                    ' with only the first call replacing existing subtotals.
                    MyXl.Application.Selection.Subtotal(GroupBy:=1, Function:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=MacroCampi, Replace:=True, PageBreaks:=False, SummaryBelowData:=True)

                    MyXl.Application.Selection.Subtotal(GroupBy:=3, Function:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=MacroCampi, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
                    MyXl.Application.Selection.Subtotal(GroupBy:=4, Function:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=MacroCampi, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
                    MyXl.Application.Selection.Subtotal(GroupBy:=2, Function:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=MacroCampi, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)


                End If
            End If

            Me.Cursor = Cursors.Default
        Else 'Estrazione per Sede

            ' The column titles go on the row after the last heading line, and the data below them.
            Riga = Riga + 1
            ' The routines in this branch receive both A1 and Riga, so the title row and the data
            ' start are set here before they are called.
            A1 = "A" & (Riga + 1)

            ' An empty branch is replaced by 0 before the checks below, so which path follows
            ' depends on how IsNt treats 0.
            If IsNt(C_Sede) = True Then
                C_Sede = 0
            End If

            If CheckCD.CheckState <> CheckState.Checked Then


                If IsNt(C_Sede) = False Then
                    ' This path writes the balance for the chosen branch and then exports it at
                    ' A1.
                    StampaBilancioMSC(CDate(DataInizio.Text), CDate(DataFine.Text), C_Sede, "Euro", 0)

                    EsportaBilInXls(A1, Riga)

                Else

                    ' With an area selected, the same per-branch call runs, passing C_Sede.
                    If IsNt(Id_Area) = False Then
                        '*********************************
                        StampaBilancioMSC(CDate(DataInizio.Text), CDate(DataFine.Text), C_Sede, "Euro", 0)
                        '*********************************
                        EsportaBilInXls(A1, Riga)

                    Else
                        '********************************************************************
                        ' MODIFICA PER CONSOLIDATO SENZA AREA 11/06/2020
                        '=============================================

                        CreaTabellaBilanci()
                        'Carica dati tabella
                        CaricaValoriBilanciNoArea("Euro", DataInizio.Text, DataFine.Text, False, Check3.CheckState, Check7.CheckState, C_Stato, C_Progetto, C_Sede, C_Donor, C_Coord, 0)

                        EsportaBilComplInXls(A1, Riga)

                    End If

                End If


            Else
                ' These CD paths mirror the non-CD ones step by step, with CD-suffixed routines in
                ' their place.
                If IsNt(C_Sede) = False Then

                    StampaBilancioMSCCD(CDate(DataInizio.Text), CDate(DataFine.Text), C_Sede, "Euro", 0)

                    EsportaBilInXlsCD(A1, Riga)

                Else

                    If IsNt(Id_Area) = False Then

                        StampaBilancioMSCCD(CDate(DataInizio.Text), CDate(DataFine.Text), C_Sede, "Euro", 0)

                        EsportaBilInXlsCD(A1, Riga)

                    Else

                        '********************************************************************
                        ' MODIFICA PER CONSOLIDATO SENZA AREA 11/06/2020
                        '=============================================

                        CreaTabellaBilanci()
                        'Carica dati tabella
                        CaricaValoriBilanciNoAreaCD("Euro", DataInizio.Text, DataFine.Text, False, Check3.CheckState, Check7.CheckState, C_Stato, C_Progetto, C_Sede, C_Donor, C_Coord, 0)

                        EsportaBilComplInXlsCD(A1, Riga)


                        '********************************************************************
                    End If

                End If


            End If

        End If

        Me.Cursor = Cursors.Default
        ' Excel is hidden again before saving, even after the project branch made it visible.
        xlBook.Application.Visible = False


        ' The selectors' display texts are joined without separators: country "Italy" and branch
        ' "Rome" give "TBalance_ItalyRome".
        NomeFile = "TBalance_"
        If IsNt(DCStato.Text) = False Then
            NomeFile = NomeFile & DCStato.Text
        End If
        If IsNt(DataSede.Text) = False Then
            NomeFile = NomeFile & DataSede.Text
        End If
        If IsNt(DataProgetto.Text) = False Then
            NomeFile = NomeFile & DataProgetto.Text
        End If
        If IsNt(DcAreaBil.Text) = False Then
            NomeFile = NomeFile & DcAreaBil.Text
        End If

        SalvaXls(NomeFile)

        ' These shared module values are reset to 0 once the file is saved.
        DetField = 0
        ConField = 0
        DetProj = 0
        Me.Cursor = Cursors.Default

    End Sub
End Class
