' Builds a balance report of sub-account totals for a date range and saves it as an Excel
' workbook. The Command9 click handler checks the date boxes and sets DataComodo, DateStart and
' DateEnd. It then opens a workbook in the temp folder through GestisciExcel and writes a title
' and optional filter labels. Next it builds a grouped SQL query over Partitadoppia postings,
' filtered by date, site or state, and by opening or closing transactions. Finally it exports the
' result from A5, adds three levels of nested subtotals and saves the file under a name built from
' the end date.
Option Strict Off
Option Explicit On
Imports Microsoft.Office.Interop
Imports VB = Microsoft.VisualBasic
Partial Friend Class PreparaMastri_AccesCurr
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Every step runs in one pass, and the workbook calls depend on GetExcel having set MyXl and
	''' xlSheet first.
	''' </summary>
	Private Sub Command9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command9.Click

        ' The query filters on DataInizio1, while the title and DateStart use DataInizio0. Both
        ' start boxes and the end box must therefore be filled, or the handler returns without
        ' doing anything.
        If IsNothing.IsNt(DataInizio1.Text) Or IsNothing.IsNt(DataFine.Text) Then
            Exit Sub
        End If
        If IsNothing.IsNt(DataInizio0.Text) Or IsNothing.IsNt(DataFine.Text) Then
            Exit Sub
        End If

        Carica_Date_Bilancio()
        ' DateSerial rebuilds each date from its year, month and day parts, so any time of day
        ' typed in the box is dropped.
        DataComodo = DateSerial(Year(DataInizio0.Text), Month(DataInizio0.Text), Microsoft.VisualBasic.DateAndTime.Day(DataInizio0.Text))
        DateStart = DateSerial(Year(DataInizio0.Text), Month(DataInizio0.Text), Microsoft.VisualBasic.DateAndTime.Day(DataInizio0.Text))
        DateEnd = DateSerial(Year(DataFine.Text), Month(DataFine.Text), Microsoft.VisualBasic.DateAndTime.Day(DataFine.Text))


        ' The "Bal SubAccounts" sheet is focused and A1 activated while Excel is visible. Excel is
        ' then hidden again for the writes that follow.
        GestisciExcel.GetExcel(VariabiliComuni.NomeFolderTemp & "\Mastri2018Curr.xlsx")
        GestisciExcel.MyXl.Application.Visible = True
        GestisciExcel.FocusSheet("Bal SubAccounts")
        GestisciExcel.MyXl.Application.Cells.Select()
        GestisciExcel.xlSheet.Range("A1").Activate()
        GestisciExcel.MyXl.Application.Visible = False

        ' Row 1 holds the title. Row 3 takes the currency label. Row 2 takes the branch, project
        ' and field labels in columns A, B and E, and each label is written only when its id is
        ' set.
        GestisciExcel.MyXl.Application.Cells(1, 1).Value = "Bookkeeping between " & DataInizio0.Text & " And " & DataFine.Text
        GestisciExcel.MyXl.Application.Cells(1, 1).Font.Bold = True

        If Not IsNothing.IsNt(Id_Progetto) Then
            GestisciExcel.MyXl.Application.Cells(2, 2).Value = "Project  :" & _
                   CaricaValore("Progetti", "Titolobreve", "id", Id_Progetto)
        End If
        If Not IsNothing.IsNt(Id_Sede) Then
            GestisciExcel.MyXl.Application.Cells(2, 1).Value = "Branch  :" & _
                             CaricaValore("elencosedi", "città", "idsede", Id_Sede)
        End If

        If Not IsNothing.IsNt(Id_SedeAmm) Then
            GestisciExcel.MyXl.Application.Cells(2, 5).Value = "Field  :" & _
                      CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)
        End If
        If Not IsNothing.IsNt(C_Valuta) Then
            GestisciExcel.MyXl.Application.Cells(3, 1).Value = "Curr.:" & CaricaValore("Valute", "descrizione", "id", C_Valuta)

        End If


        ' The query groups postings by the account hierarchy, currency, project, funder and sites.
        ' It sums the amounts in the local, currency and report columns.
        sql = " SELECT  "
        sql = sql & vbCrLf & " gruppicoge.Category"
        sql = sql & vbCrLf & ",  gruppicoge.Gruppi "
        ' BLine is the first Mastro_lungo() + Conto_lungo() + 1 characters of BudgetItem, so
        ' lengths of 2 and 3 give Left(BudgetItem, 6). The GROUP BY and ORDER BY repeat the same
        ' expression and must stay in step with it.
        sql = sql & vbCrLf & ",  Left(gruppicoge.BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ")  As BLine"
        sql = sql & vbCrLf & ",  gruppicoge.Sottogruppi"
        sql = sql & vbCrLf & ",  gruppicoge.BudgetItem "
        sql = sql & vbCrLf & ",  gruppicoge.Dettagli "
        sql = sql & vbCrLf & ",  Valute.Descrizione "

        sql = sql & vbCrLf & ",  Sum(P.ImportoDepositi) As DareVal "
        sql = sql & vbCrLf & ",  Sum(P.ImportoPrelievi) as AvereVal"

        sql = sql & vbCrLf & ",  Sum(P.DareBLoco) As DareEuro"
        sql = sql & vbCrLf & ",  Sum(P.AvereBLoco) AS AvereEuro "
        ' Balance is debit minus credit in the local amounts. The HAVING clause drops every group
        ' where it comes to zero.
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
        sql = sql & vbCrLf & " gruppicoge INNER JOIN "

        sql = sql & vbCrLf & " Partitadoppia AS P  ON  gruppicoge.IDGruppo = P.idgruppo "
        sql = sql & vbCrLf & " left JOIN progetti  ON P.idprogettorendiconto = progetti.ID "
        sql = sql & vbCrLf & " left JOIN  finanziatore  F ON progetti.idFinanziatore = F.idFinanziatore "

        sql = sql & vbCrLf & " left JOIN elencosedi ON P.IdSede = elencosedi.IdSede"
        sql = sql & vbCrLf & " left JOIN elencosedi C ON P.IdSedeCompetenza = C.IdSede"
        sql = sql & vbCrLf & " left JOIN elencosedi as B ON P.IdSedeAmm = B.IdSede "
        sql = sql & vbCrLf & " INNER JOIN valute ON P.IDvaluta = valute.id "

        sql = sql & vbCrLf & " INNER JOIN Conti ON P.IDConto =Conti.idConto "
        sql = sql & vbCrLf & " LEFT JOIN Contatti ON P.IDContatto =Contatti.IDContatto "
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " (gruppicoge.idmacro between 1 and 6)   "

        ' Only postings without a positive contact id are kept, and a NULL contact counts as none.
        sql = sql & vbCrLf & "  and  (NOT (P.IdContatto > 0) OR (P.IdContatto is NULL))"
        sql = sql & vbCrLf & "  and  "
        ' StringaData turns each date box into a date literal for the query.
        sql = sql & vbCrLf & " (P.DataTransazione Between " & StringaData(DataInizio1.Text) & " And " & StringaData(DataFine.Text) & ")"

        ' When Escluso is True, only rows with loco = 1 are kept.
        If Escluso = True Then
            sql = sql & vbCrLf & " and (P.loco=1)"
        End If

        ' With a site chosen there are three cases. If Check7 is checked, the site is matched on
        ' the administrative site alone. If Escluso is set, the row matches on the competence site
        ' unless its administrative site is 1, or else on the administrative site. Otherwise the
        ' site is matched on the competence site alone.
        If Not IsNothing.IsNt(Id_Sede) Then
            If Check7.CheckState = 1 Then
                sql = sql & vbCrLf & " and  ("
                sql = sql & vbCrLf & " P.idsedeamm= " & Id_Sede
                sql = sql & vbCrLf & "   )"

            ElseIf Escluso = True Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " (P.idsedecompetenza= " & Id_Sede & " and not p.idsedeamm = 1)"
                sql = sql & vbCrLf & "  Or  ( P.idsedeamm= " & Id_Sede & ")"
                sql = sql & vbCrLf & "   )"
            Else
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " P.idsedecompetenza= " & Id_Sede
                sql = sql & vbCrLf & "   )"
            End If
        Else
            ' With no site but a state, StringheSedi supplies the condition. SediBilAmm is used
            ' only when Check7 is unchecked and Escluso is False; every other case uses
            ' SediBilSoloAmm.
            If Not IsNothing.IsNt(Id_Stato) Then
                If Not Check7.CheckState = 1 And Escluso = False Then
                    If Not IsNothing.IsNt(Id_Stato) Then
                        StringaUtile = StringheSedi.SediBilAmm("P", Id_Stato)
                        sql = sql & vbCrLf & " and "
                        sql = sql & vbCrLf & StringaUtile

                    End If
                Else
                    If Not IsNothing.IsNt(Id_Stato) Then
                        StringaUtile = StringheSedi.SediBilSoloAmm("P", Id_Stato)
                        sql = sql & vbCrLf & " and "
                        sql = sql & vbCrLf & StringaUtile

                    End If
                End If

            End If

        End If

        ' When Check3 is checked, only transactions that post to the opening account at the same
        ' site are kept. When it is unchecked, transactions that touch either closing account at
        ' that site are removed. Inside the subquery, B names Partitadoppia, not the outer
        ' administrative-site alias.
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








        ' Every column in the select list that is not summed must appear here, with BLine repeated
        ' as its full expression.
        sql = sql & vbCrLf & "GROUP BY"
        sql = sql & vbCrLf & " gruppicoge.Category"
        sql = sql & vbCrLf & ",  gruppicoge.Gruppi "
        sql = sql & vbCrLf & ",  Left(gruppicoge.BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ")"
        sql = sql & vbCrLf & ",  gruppicoge.Sottogruppi"
        sql = sql & vbCrLf & ",  gruppicoge.BudgetItem "
        sql = sql & vbCrLf & ",  gruppicoge.Dettagli "
        sql = sql & vbCrLf & ",  Valute.Descrizione "
        sql = sql & vbCrLf & ",  progetti.TitoloBreve"
        sql = sql & vbCrLf & ",  F.Finanziatore"
        sql = sql & vbCrLf & ",  C.Città "
        sql = sql & vbCrLf & ",  B.città "
        sql = sql & vbCrLf & ",  gruppicoge.idgruppi"

        sql = sql & vbCrLf & ",  P.IsoValuta"
        sql = sql & vbCrLf & " HAVING NOT  Sum(DareBLoco-AvereBLoco)=0 "

        sql = sql & vbCrLf & " ORDER BY"
        sql = sql & vbCrLf & " gruppicoge.Category"
        sql = sql & vbCrLf & ",  gruppicoge.Gruppi "

        sql = sql & vbCrLf & ",  gruppicoge.BudgetItem "

        sql = sql & vbCrLf & ",  Left(gruppicoge.BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ")"

        sql = sql & vbCrLf & ",  gruppicoge.Sottogruppi"
        sql = sql & vbCrLf & ",  gruppicoge.Dettagli "
        sql = sql & vbCrLf & ",  Valute.Descrizione "
        sql = sql & vbCrLf & ",  progetti.TitoloBreve"
        sql = sql & vbCrLf & ",  C.Città "
        sql = sql & vbCrLf & ",  B.città "
        sql = sql & vbCrLf & ",  gruppicoge.idgruppi"


        ' The export starts at A5. Stringa spans row 4 to row N_RigheRset + 4, so 20 rows give
        ' A4:P24.
        GestisciExcel.ExportRsetInXls("A5", sql)
        Stringa = "A4:P" & N_RigheRset + 4
        GestisciExcel.MyXl.Application.Visible = True
        GestisciExcel.MyXl.Application.Cells(2, 1).select()

        ' Counting from column A in query order, the three passes subtotal on Category, BLine and
        ' Dettagli. Because Replace is False, the passes nest instead of overwriting one another.
        ' The sums cover DareEuro, AvereEuro, Balance, DareRendiconto and AvereRendiconto, and the
        ' currency-value columns 8 and 9 are left out.
        If Not IsNothing.IsNt(N_RigheRset) Then
            GestisciExcel.MyXl.Application.Range(Stringa).Select()
            Dim ArrayCol() As Integer = {10, 11, 12, 14, 15}
            GestisciExcel.MyXl.Application.Selection.Subtotal(GroupBy:=1, Function:=Excel.XlConsolidationFunction.xlSum, TotalList:=ArrayCol, _
                                    Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
            GestisciExcel.MyXl.Application.Selection.Subtotal(GroupBy:=3, Function:=Excel.XlConsolidationFunction.xlSum, TotalList:=ArrayCol, _
                                    Replace:=False, PageBreaks:=False, SummaryBelowData:=True)


            GestisciExcel.MyXl.Application.Selection.Subtotal(GroupBy:=6, Function:=Excel.XlConsolidationFunction.xlSum, TotalList:=ArrayCol, _
                                    Replace:=False, PageBreaks:=False, SummaryBelowData:=True)

        End If

        GestisciExcel.MyXl.Application.Visible = False
        ' Both branches build the same name. Day and month are zero-padded, so 5 March 2024 gives
        ' Balances05032024.
        If IsNothing.IsNt(NomeFile) Then
            NomeFile = "Balances" & Format(Microsoft.VisualBasic.DateAndTime.Day(DataFine.Text), "00") & Format(Month(DataFine.Text), "00") & Year(DataFine.Text)

        Else
            NomeFile = "Balances" & Format(Microsoft.VisualBasic.DateAndTime.Day(DataFine.Text), "00") & Format(Month(DataFine.Text), "00") & Year(DataFine.Text)
        End If

        ' Saves the workbook under NomeFile through GestisciExcel.
        GestisciExcel.SalvaXls(NomeFile)


    End Sub

End Class
