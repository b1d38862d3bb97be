' Clicking the button builds a debtor and creditor balance report in Excel. It checks the date
' fields and opens a template workbook. It writes header labels for each filter that is set, then
' builds an SQL aggregate query over double-entry rows, grouped by account group, contact,
' currency, project and branch. The query depends on shared state (Id_sede, Id_Stato, Escluso and
' two check boxes). The result is exported from cell A5, and its row count in N_RigheRset sizes
' the range for three nested subtotal passes before the workbook is saved under a name built from
' the end date.
Imports Microsoft.Office.Interop
Imports VB = Microsoft.VisualBasic

Partial Friend Class PreparaMastri_AccesCurr
    Inherits System.Windows.Forms.Form

    Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click

        verofalso = True
        ' A missing kind becomes 0 here, before the same value is tested again when the header
        ' label is chosen.
        If IsNt(C_TipoAnagrafe) Then
            C_TipoAnagrafe = 0
        End If
        ' The click does nothing unless both start dates and the end date are filled in, and this
        ' check runs before Excel is opened.
        If IsNt(DataInizio1.Text) Or IsNt(DataFine.Text) Then
            Exit Sub
        End If
        If IsNt(DataInizio0.Text) Or IsNt(DataFine.Text) Then
            Exit Sub
        End If

        Carica_Date_Bilancio()
        ' The header and DateStart use DataInizio0, while the transaction date filter below uses
        ' DataInizio1, so the two fields may describe different periods.
        DataComodo = DateSerial(Year(DataInizio0.Text), Month(DataInizio0.Text), VB.Day(DataInizio0.Text))
        DateStart = DateSerial(Year(DataInizio0.Text), Month(DataInizio0.Text), VB.Day(DataInizio0.Text))
        DateEnd = DateSerial(Year(DataFine.Text), Month(DataFine.Text), VB.Day(DataFine.Text))


        ' All cells are selected and A1 is activated while Excel is visible; it is then hidden
        ' while cells are written.
        GetExcel(NomeFolderTemp & "\Mastri2018Curr.xlsx")
        MyXl.Application.Visible = True
        FocusSheet("Bal Deb-Creditors")
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        MyXl.Application.Visible = False
        MyXl.Application.Cells(1, 1).Value = "Bookkeeping between " & DataInizio0.Text & " And " & DataFine.Text
        MyXl.Application.Cells(1, 1).Font.Bold = True

        If Not (IsNt(Id_Progetto)) Then
            ' Each label is looked up with CaricaValore by table, column, key column and id, and
            ' is written only for filters that are set; otherwise the cell is left as the template
            ' has it.
            MyXl.Application.Cells(2, 2).Value = "Project  :" & CaricaValore("Progetti", "Titolobreve", "id", Id_Progetto)
        End If
        If Not (IsNt(Id_sede)) Then
            MyXl.Application.Cells(2, 1).Value = "Branch  :" & CaricaValore("elencosedi", "città", "idsede", Id_sede)
        End If
        If Not (IsNt(Id_SedeAmm)) Then
            MyXl.Application.Cells(2, 5).Value = "Field  :" & CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)
        End If
        If Not (IsNt(C_Valuta)) Then
            MyXl.Application.Cells(3, 1).Value = "Curr.:" & CaricaValore("Valute", "descrizione", "id", C_Valuta)
        End If
        If Not (IsNt(C_TipoAnagrafe)) Then
            MyXl.Application.Cells(3, 3).Value = "Kind:" & CaricaValore("tipoanagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_TipoAnagrafe)
        End If

        verofalso = True

        ' BLine keeps the leftmost Mastro_lungo() + Conto_lungo() + 1 characters of BudgetItem. If
        ' those return 2 and 3, BLine is the first 6 characters. Balance is local debit minus
        ' local credit.
        sql = " SELECT  "
        sql = sql & vbCrLf & " gruppicoge.Category"
        sql = sql & vbCrLf & ",  gruppicoge.Gruppi "
        sql = sql & vbCrLf & ",  Left(gruppicoge.BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ")  As BLine"
        sql = sql & vbCrLf & ",  gruppicoge.Sottogruppi"
        sql = sql & vbCrLf & ",  gruppicoge.BudgetItem "
        sql = sql & vbCrLf & ",  Contatti.Badge "
        sql = sql & vbCrLf & ",  contatti.nomesocietà "
        sql = sql & vbCrLf & ",  Valute.Descrizione "
        sql = sql & vbCrLf & ",  Sum(P.ImportoDepositi) As DareVal "
        sql = sql & vbCrLf & ",  Sum(P.ImportoPrelievi) as AvereVal"
        sql = sql & vbCrLf & ",  Sum(P.DareBLoco) As DareEuro"
        sql = sql & vbCrLf & ",  Sum(P.AvereBLoco) AS AvereEuro "
        sql = sql & vbCrLf & ",  Sum(P.DareBLoco-AvereBLoco) As Balance "
        sql = sql & vbCrLf & ",  P.IsoValuta"
        sql = sql & vbCrLf & ",  Sum(P.DareRendiconto) as DareRendiconto"
        sql = sql & vbCrLf & ",  Sum(P.AvereRendiconto) as AvereRendiconto "
        sql = sql & vbCrLf & ",  progetti.TitoloBreve"
        sql = sql & vbCrLf & ",  F.Finanziatore"
        sql = sql & vbCrLf & ",  C.Città "
        sql = sql & vbCrLf & ",  B.città as SedeAmministrativa"
        sql = sql & vbCrLf & ",  gruppicoge.idgruppi"

        sql = sql & vbCrLf & " FROM "
        ' elencosedi is joined three times: without an alias for P.IdSede, as C for the competence
        ' branch and as B for the administrative branch. The inner joins on valute and Conti drop
        ' rows with no currency or account.
        sql = sql & vbCrLf & " gruppicoge INNER JOIN "
        sql = sql & vbCrLf & " Partitadoppia AS P " & _
                    " ON  gruppicoge.IDGruppo = P.idgruppo "
        sql = sql & vbCrLf & " left JOIN progetti " & _
                    " ON P.idprogettorendiconto = progetti.ID "
        sql = sql & vbCrLf & " left JOIN  finanziatore  F " & _
                    "ON progetti.idFinanziatore = F.idFinanziatore "
        sql = sql & vbCrLf & " left JOIN elencosedi " & _
                    "ON P.IdSede = elencosedi.IdSede"

        sql = sql & vbCrLf & " left JOIN elencosedi C " & _
                    "ON P.IdSedeCompetenza = C.IdSede"
        sql = sql & vbCrLf & " left JOIN elencosedi as B " & _
                    "ON P.IdSedeAmm = B.IdSede "

        sql = sql & vbCrLf & " INNER JOIN valute ON P.IDvaluta = valute.id "
        sql = sql & vbCrLf & " INNER JOIN Conti ON P.IDConto =Conti.idConto "
        sql = sql & vbCrLf & " LEFT JOIN Contatti ON P.IDContatto =Contatti.IDContatto "


        sql = sql & vbCrLf & " WHERE "
        ' Only macro groups 1 to 6 and rows with a contact id above zero are counted. BETWEEN
        ' includes both dates, which StringaData formats.
        sql = sql & vbCrLf & " (gruppicoge.idmacro between 1 and 6)   "
        ' prima di toglicere va verificato se non ci sono stranezze
        sql = sql & vbCrLf & "  and  (P.IdContatto > 0)"
        sql = sql & vbCrLf & "  and  "
        sql = sql & vbCrLf & " (P.DataTransazione Between " & _
        StringaData(DataInizio1.Text) & " And " & StringaData(DataFine.Text) & ")"


        ' When Escluso is set, only rows with loco = 1 are kept.
        If Escluso = True Then
            sql = sql & vbCrLf & " and (P.loco=1)"
        End If

        ' With a branch chosen and Check7 ticked, only its administrative rows are kept.
        ' Otherwise, with Escluso, rows whose competence branch matches are kept unless they are
        ' administered by branch 1, plus any rows administered by it. With neither, competence
        ' branch alone decides.
        If Not (IsNt(Id_sede)) Then
            If Check7.CheckState = 1 Then
                sql = sql & vbCrLf & " and  ("
                sql = sql & vbCrLf & " P.idsedeamm= " & Id_sede
                sql = sql & vbCrLf & "   )"
            Else
                If Escluso Then
                    sql = sql & vbCrLf & " and ("
                    sql = sql & vbCrLf & " (P.idsedecompetenza= " & Id_sede & " and not p.idsedeamm = 1)"
                    sql = sql & vbCrLf & "  Or  ( P.idsedeamm= " & Id_sede & ")"
                    sql = sql & vbCrLf & "   )"

                Else
                    sql = sql & vbCrLf & " and ("
                    sql = sql & vbCrLf & " P.idsedecompetenza= " & Id_sede
                    sql = sql & vbCrLf & "   )"
                End If
            End If
        Else
            If Not (IsNt(Id_Stato)) Then
                ' With no branch chosen, a country filter is added instead. SediBilAmm is used
                ' only when Check7 is unticked and Escluso is off; otherwise SediBilSoloAmm is
                ' used.
                If Check7.CheckState <> 1 And Escluso = False Then
                    If Not (IsNt(Id_Stato)) Then
                        StringaUtile = SediBilAmm("P", Id_Stato)
                        sql = sql & vbCrLf & " and "
                        sql = sql & vbCrLf & StringaUtile
                    End If
                Else
                    If Not (IsNt(Id_Stato)) Then
                        StringaUtile = SediBilSoloAmm("P", Id_Stato)
                        sql = sql & vbCrLf & " and "
                        sql = sql & vbCrLf & StringaUtile
                    End If

                End If
            End If
        End If


        ' When Check3 is ticked, a transaction is kept only if the same transaction number in the
        ' same branch has an opening-account row. When unticked, any transaction with a
        ' closing-account row of either kind is dropped.
        If Check3.CheckState = 1 Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  Partitadoppia AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = P.idsede"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & " )))  "
        Else
            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  Partitadoppia AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = P.idsede"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " )))  "
        End If


        ' The Left expression must repeat the same length as in the SELECT so that BLine groups
        ' match. HAVING removes groups whose local balance nets to zero.
        sql = sql & vbCrLf & "GROUP BY"
        sql = sql & vbCrLf & " gruppicoge.Category"
        sql = sql & vbCrLf & ",  gruppicoge.Gruppi "
        sql = sql & vbCrLf & ",  Left(gruppicoge.BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ")"
        sql = sql & vbCrLf & ",  gruppicoge.Sottogruppi"
        sql = sql & vbCrLf & ",  gruppicoge.BudgetItem "
        sql = sql & vbCrLf & ",  Contatti.Badge "
        sql = sql & vbCrLf & ",  contatti.nomesocietà "
        sql = sql & vbCrLf & ",  Valute.Descrizione "
        sql = sql & vbCrLf & ",  progetti.TitoloBreve"
        sql = sql & vbCrLf & ",  F.Finanziatore"
        sql = sql & vbCrLf & ",  C.Città "
        sql = sql & vbCrLf & ",  B.città "
        sql = sql & vbCrLf & ",  gruppicoge.idgruppi"
        sql = sql & vbCrLf & ",  P.IsoValuta"
        sql = sql & vbCrLf & " HAVING (Sum(P.DareBLoco-AvereBLoco)<>0) "
        sql = sql & vbCrLf & " ORDER BY"
        sql = sql & vbCrLf & " gruppicoge.Category"
        sql = sql & vbCrLf & ",  gruppicoge.Gruppi "
        sql = sql & vbCrLf & ",  gruppicoge.BudgetItem "
        sql = sql & vbCrLf & ",  gruppicoge.Sottogruppi"
        sql = sql & vbCrLf & ",  contatti.nomesocietà "
        sql = sql & vbCrLf & ",  Contatti.Badge "
        sql = sql & vbCrLf & ",  Valute.Descrizione "
        sql = sql & vbCrLf & ",  progetti.TitoloBreve"
        sql = sql & vbCrLf & ",  C.Città "
        sql = sql & vbCrLf & ",  B.città "
        ' The subtotal range starts at row 4, one row above the data, and ends at row N_RigheRset
        ' + 4; with 20 rows it is A4:Q24.
        ExportRsetInXls("A5", sql)
        Stringa = "A4:Q" & N_RigheRset + 4
        MyXl.Application.Visible = True

        MyXl.Application.Cells(2, 1).select()

        If Not (IsNt(N_RigheRset)) Then
            MyXl.Application.Range(Stringa).Select()
            ' If columns are written in SELECT order, 11 to 13 are local debit, credit and
            ' balance, and 15 and 16 are the report debit and credit.
            Dim Colonne() As Integer = {11, 12, 13, 15, 16}
            With MyXl.Application.Selection
                ' Outer subtotals group on column 2 (Gruppi). Replace:=False keeps earlier totals,
                ' so each later pass nests inside the one before, and the outer grouping must run
                ' first.
                .Subtotal(GroupBy:=2, Function:=Excel.XlConsolidationFunction.xlSum, _
                  TotalList:=Colonne, Replace:=False, PageBreaks:=False, _
                  SummaryBelowData:=True)
            End With
            With MyXl.Application.Selection
                ' The middle pass groups on column 4, the subgroup.
                .Subtotal(GroupBy:=4, Function:=Excel.XlConsolidationFunction.xlSum, _
                   TotalList:=Colonne,
                   Replace:=False, PageBreaks:=False, _
                   SummaryBelowData:=True)
            End With
            With MyXl.Application.Selection
                ' The innermost pass groups on column 7, the contact's company name.
                .Subtotal(GroupBy:=7, Function:=Excel.XlConsolidationFunction.xlSum, _
           TotalList:=Colonne,
           Replace:=False, PageBreaks:=False, _
           SummaryBelowData:=True)
            End With

        End If

        ' Excel is hidden again before the workbook is saved.
        MyXl.Application.Visible = False

        ' NomeFile is a form field, so the first export from this form uses a hyphen and later
        ' ones an underscore. Day and month are zero-padded: day 5 of month 3 gives "0503"
        ' before the year.
        If IsNt(NomeFile) Then
            NomeFile = "BalancesDeb-Creditors" & Day(DataFine.Text).ToString("00") & Month(DataFine.Text).ToString("00") & Year(DataFine.Text)
        Else
            NomeFile = "BalancesDeb_Creditors" & Day(DataFine.Text).ToString("00") & Month(DataFine.Text).ToString("00") & Year(DataFine.Text)
        End If
        ' SalvaXls saves the workbook under the name built above.
        SalvaXls(NomeFile)

    End Sub

End Class
