' Builds an Excel workbook of per-contact ledger balances for a date range when Command12 is
' clicked, using the "Bal Deb-Creditors" sheet of a template. It opens the template from the temp
' folder and writes a header block describing the active filters. It then assembles a grouped SQL
' query over Partitadoppia, whose WHERE clause depends on the branch, the state, Escluso and two
' checkboxes. The result is exported from A5, nested subtotals are added, and the file is saved
' under a name built from the end date. MyXl, xlSheet and the filter values are shared state read
' throughout.
Partial Friend Class PreparaMastri_AccesCurr
    Inherits System.Windows.Forms.Form

    Private Sub Command12_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command12.Click

        ' A missing kind filter is normalised to 0 before the header test further down reads it.
        If IsNt(C_TipoAnagrafe) Then C_TipoAnagrafe = 0

        ' The query's date range uses DataInizio1, while the header and DateStart use DataInizio0,
        ' so both start fields and the end field are checked before any work starts.
        If IsNt(DataInizio1.Text) Or IsNt(DataFine.Text) Then
            Exit Sub
        End If
        ' Jumping to Esci ends the handler just as Exit Sub does, before Excel is touched.
        If IsNt(DataInizio0.Text) Or IsNt(DataFine.Text) Then
            GoTo Esci
        End If

        Carica_Date_Bilancio()
        ' DateSerial rebuilds each date from year, month and day, so any time part typed into the
        ' field is dropped.
        DataComodo = DateSerial(Year(CDate(DataInizio0.Text)), Month(CDate(DataInizio0.Text)), Day(CDate(DataInizio0.Text)))
        DateStart = DateSerial(Year(CDate(DataInizio0.Text)), Month(CDate(DataInizio0.Text)), Day(CDate(DataInizio0.Text)))
        DateEnd = DateSerial(Year(CDate(DataFine.Text)), Month(CDate(DataFine.Text)), Day(CDate(DataFine.Text)))

        ' GetExcel must run first because every later step writes through MyXl and xlSheet.
        GetExcel(NomeFolderTemp + "\Mastri2018Curr.xlsx")
        ' The window is shown only while the sheet is focused and A1 activated, then hidden again
        ' while the header is written.
        MyXl.Application.Visible = True
        FocusSheet("Bal Deb-Creditors")
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        MyXl.Application.Visible = False

        'blocco di riga
        MyXl.Application.Cells(1, 1).Value = "Bookkeeping between " & DataInizio0.Text & " And " & DataFine.Text
        MyXl.Application.Cells(1, 1).Font.Bold = True
        If Not IsNt(Id_Progetto) Then
            ' Each label looks up a readable name for the id filter through CaricaValore, given
            ' the table, value column, key column and id.
            MyXl.Application.Cells(2, 2).Value = "Project  :" & CaricaValore("Progetti", "Titolobreve", "id", Id_Progetto)
        End If
        If Not IsNt(Id_sede) _
        Then
            MyXl.Application.Cells(2, 1).Value = "Branch  :" & CaricaValore("elencosedi", "città", "idsede", Id_sede)
        End If

        If Not IsNt(Id_SedeAmm) Then
            MyXl.Application.Cells(2, 5).Value = "Field  :" & CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)
        End If

        If Not IsNt(C_Valuta) Then
            MyXl.Application.Cells(3, 1).Value = "Curr.:" & CaricaValore("Valute", "descrizione", "id", C_Valuta)
        End If

        If Not IsNt(C_TipoAnagrafe) Then
            MyXl.Application.Cells(3, 3).Value = "Kind:" & CaricaValore("tipoanagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_TipoAnagrafe)
        End If

        'blocco di colonna
        verofalso = False


        sql = " SELECT  "
        sql = sql & vbCrLf + " gruppicoge.Category"
        sql = sql & vbCrLf + ",  gruppicoge.Gruppi "
        ' In VB, + binds tighter than &, so the lengths are summed before concatenation; with 2
        ' and 3 this emits Left(gruppicoge.BudgetItem,6).
        sql = sql & vbCrLf + ",  Left(gruppicoge.BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ")  As BLine"
        sql = sql & vbCrLf + ",  gruppicoge.Sottogruppi"
        sql = sql & vbCrLf + ",  gruppicoge.BudgetItem "
        sql = sql & vbCrLf + ",  Contatti.Badge "
        sql = sql & vbCrLf + ",  contatti.nomesocietà "
        sql = sql & vbCrLf + ",  Valute.Descrizione "
        sql = sql & vbCrLf + ",  Sum(P.ImportoDepositi) As DareVal "
        sql = sql & vbCrLf + ",  Sum(P.ImportoPrelievi) as AvereVal"
        sql = sql & vbCrLf + ",  Sum(P.DareBLoco) As DareEuro"
        sql = sql & vbCrLf + ",  Sum(P.AvereBLoco) AS AvereEuro "
        sql = sql & vbCrLf + ",  Sum(P.DareBLoco-AvereBLoco) As Balance "
        sql = sql & vbCrLf + ",  P.IsoValuta"
        sql = sql & vbCrLf + ",  Sum(P.DareRendiconto) as DareRendiconto"
        sql = sql & vbCrLf + ",  Sum(P.AvereRendiconto) as AvereRendiconto "
        sql = sql & vbCrLf + ",  progetti.TitoloBreve"
        sql = sql & vbCrLf + ",  F.Finanziatore"
        sql = sql & vbCrLf + ",  C.Città "
        sql = sql & vbCrLf + ",  B.città as SedeAmministrativa"
        sql = sql & vbCrLf + ",  gruppicoge.idgruppi"
        sql = sql & vbCrLf + " FROM "
        sql = sql & vbCrLf + " gruppicoge INNER JOIN "
        sql = sql & vbCrLf + " Partitadoppia AS P  ON  gruppicoge.IDGruppo = P.idgruppo "
        sql = sql & vbCrLf + " left JOIN progetti  ON P.idprogettorendiconto = progetti.ID "
        sql = sql & vbCrLf + " left JOIN  finanziatore  F ON progetti.idFinanziatore = F.idFinanziatore "
        sql = sql & vbCrLf + " left JOIN elencosedi ON P.IdSede = elencosedi.IdSede"
        sql = sql & vbCrLf + " left JOIN elencosedi C ON P.IdSedeCompetenza = C.IdSede"
        sql = sql & vbCrLf + " left JOIN elencosedi as B ON P.IdSedeAmm = B.IdSede "
        sql = sql & vbCrLf + " INNER JOIN valute ON P.IDvaluta = valute.id "
        sql = sql & vbCrLf + " INNER JOIN Conti ON P.IDConto =Conti.idConto "
        sql = sql & vbCrLf + " LEFT JOIN Contatti ON P.IDContatto =Contatti.IDContatto "
        sql = sql & vbCrLf + " WHERE "

        ' Only groups with idmacro from 1 to 6 and rows carrying a contact id above zero are
        ' summed.
        sql = sql & vbCrLf + " (gruppicoge.idmacro between 1 and 6)   "
        sql = sql & vbCrLf + "  and  (P.IdContatto > 0)"
        sql = sql & vbCrLf + "  and  "

        sql = sql & vbCrLf + " (P.DataTransazione Between " & StringaData(DataInizio1.Text) & " And " & StringaData(DataFine.Text) & ")"
        ' When Escluso is set, only rows with loco=1 are kept.
        If Escluso Then sql = sql & vbCrLf + " and (P.loco=1)"
        If Not IsNt(Id_sede) Then
            ' With Check7 checked, only the administrative branch is matched. Otherwise, under
            ' Escluso, a row matches on its competence branch when the administrative branch is
            ' not 1, or on its administrative branch; without Escluso only the competence branch
            ' counts.
            If Check7.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf + " and  ("
                sql = sql & vbCrLf + " P.idsedeamm= " & Id_sede
                sql = sql & vbCrLf + "   )"
            Else
                If Escluso Then
                    sql = sql & vbCrLf + " and ("
                    sql = sql & vbCrLf + " (P.idsedecompetenza= " & Id_sede & " and not p.idsedeamm = 1)"
                    sql = sql & vbCrLf + "  Or  ( P.idsedeamm= " & Id_sede & ")"
                    sql = sql & vbCrLf + "   )"
                Else
                    sql = sql & vbCrLf + " and ("
                    sql = sql & vbCrLf + " P.idsedecompetenza= " & Id_sede
                    sql = sql & vbCrLf + "   )"
                End If
            End If
        Else
            ' With no branch but a state, the condition text comes from SediBilAmm when Check7 is
            ' unchecked and Escluso is false, and from SediBilSoloAmm in every other case.
            If Not IsNt(Id_Stato) Then
                If Check7.CheckState = CheckState.Checked = False And Not Escluso = True Then
                    If Not IsNt(Id_Stato) Then
                        StringaUtile = SediBilAmm("P", Id_Stato)
                        sql = sql & vbCrLf + " and "
                        sql = sql & vbCrLf + StringaUtile
                    End If
                Else
                    If Not IsNt(Id_Stato) Then
                        StringaUtile = SediBilSoloAmm("P", Id_Stato)
                        sql = sql & vbCrLf + " and "
                        sql = sql & vbCrLf + StringaUtile
                    End If
                End If
            End If
        End If

        ' The subquery works per transaction number and branch. Check3 keeps only transactions
        ' that contain an opening-account row; otherwise, transactions that contain a row on
        ' either closing account are left out.
        If Check3.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf + " and ( EXISTS"
            sql = sql & vbCrLf + " (SELECT  numerotransazione FROM  Partitadoppia AS B "
            sql = sql & vbCrLf + "  WHERE"
            sql = sql & vbCrLf + " B.NumeroTransazione = P.NumeroTransazione"
            sql = sql & vbCrLf + " and B.idsede = P.idsede"
            sql = sql & vbCrLf + " and ("
            sql = sql & vbCrLf + " b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf + " )))  "
        Else
            sql = sql & vbCrLf + " and (NOT EXISTS"
            sql = sql & vbCrLf + " (SELECT  numerotransazione FROM  Partitadoppia AS B "
            sql = sql & vbCrLf + "  WHERE"
            sql = sql & vbCrLf + " B.NumeroTransazione = P.NumeroTransazione"
            sql = sql & vbCrLf + " and B.idsede = P.idsede"
            sql = sql & vbCrLf + " and ("
            sql = sql & vbCrLf + " b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf + " or"
            sql = sql & vbCrLf + " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf + " )))  "
        End If

        sql = sql & vbCrLf + "GROUP BY"
        sql = sql & vbCrLf + " gruppicoge.Category"
        sql = sql & vbCrLf + ",  gruppicoge.Gruppi "
        ' GROUP BY repeats the same Left expression as the select list, so both calls must give
        ' the same lengths.
        sql = sql & vbCrLf + ",  Left(gruppicoge.BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ")"
        sql = sql & vbCrLf + ",  gruppicoge.Sottogruppi"
        sql = sql & vbCrLf + ",  gruppicoge.BudgetItem "
        sql = sql & vbCrLf + ",  Contatti.Badge "
        sql = sql & vbCrLf + ",  contatti.nomesocietà "
        sql = sql & vbCrLf + ",  Valute.Descrizione "
        sql = sql & vbCrLf + ",  progetti.TitoloBreve"
        sql = sql & vbCrLf + ",  F.Finanziatore"
        sql = sql & vbCrLf + ",  C.Città "
        sql = sql & vbCrLf + ",  B.città "
        sql = sql & vbCrLf + ",  gruppicoge.idgruppi"
        sql = sql & vbCrLf + ",  P.IsoValuta"
        sql = sql & vbCrLf + " ORDER BY"
        sql = sql & vbCrLf + " gruppicoge.Category"
        sql = sql & vbCrLf + ",  gruppicoge.Gruppi "
        sql = sql & vbCrLf + ",  gruppicoge.BudgetItem "
        sql = sql & vbCrLf + ",  gruppicoge.Sottogruppi"
        sql = sql & vbCrLf + ",  contatti.nomesocietà "
        sql = sql & vbCrLf + ",  Contatti.Badge "
        sql = sql & vbCrLf + ",  Valute.Descrizione "
        sql = sql & vbCrLf + ",  progetti.TitoloBreve"
        sql = sql & vbCrLf + ",  C.Città "
        sql = sql & vbCrLf + ",  B.città "
        ' Results are written starting at A5.
        ExportRsetInXls("A5", sql)

        ' The range begins at row 4, one row above the data, because Subtotal treats the first row
        ' of the range as headers; 120 rows give "A4:Q124".
        Stringa = "A4:Q" & N_RigheRset + 4

        MyXl.Application.Visible = True
        MyXl.Application.Cells(2, 1).select()


        If Not IsNt(N_RigheRset) Then

            MyXl.Application.Range(Stringa).Select()
            ' Taking the result columns in select order from A, columns 11 to 13 are DareEuro,
            ' AvereEuro and Balance, and 15 and 16 are the two Rendiconto sums.
            Dim righe1 = New Integer() {11, 12, 13, 15, 16}

            ' Groups are by Gruppi, then Sottogruppi, then company name. Replace:=False keeps the
            ' earlier, outer subtotals, so the three levels nest.
            MyXl.Application.Selection.Subtotal(GroupBy:=2, [Function]:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=righe1, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
            MyXl.Application.Selection.Subtotal(GroupBy:=4, [Function]:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=righe1, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
            MyXl.Application.Selection.Subtotal(GroupBy:=7, [Function]:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=righe1, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
        End If
        MyXl.Application.Visible = False


        If IsNt(NomeFile) Then
            ' Day and month are zero-padded, so day 5 and month 3 give "0503" before the year.
            NomeFile = "BalancesDeb-Creditors" & Format(Day(CDate(DataFine.Text)), "00") & Format(Month(CDate(DataFine.Text)), "00") & Year(CDate(DataFine.Text))
        Else
            ' When NomeFile already holds a value, it is overwritten with the underscore form of
            ' the name.
            NomeFile = "BalancesDeb_Creditors" & Format(Day(CDate(DataFine.Text)), "00") & Format(Month(CDate(DataFine.Text)), "00") & Year(CDate(DataFine.Text))
        End If

        ' SalvaXls runs only on the normal path; both early exits skip it.
        SalvaXls(NomeFile)

Esci:
    End Sub

End Class
