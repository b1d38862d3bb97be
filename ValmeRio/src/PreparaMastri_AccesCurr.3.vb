' Exports the double-entry lines of a date range to an Excel workbook as ledger sheets, one
' command handler doing the whole run. It first builds a per-computer SQL view that joins each
' entry to its group, project, funder, sites, currency and account, filtered by date, site and
' opening or closing entries. It then calls ContaRigheExp and replaces the view with the query
' from F_StrMastriXlsCurr. When Nr exceeds 60000, rows go to numbered copies of the SubAccounts
' sheet, split at BudgetItem boundaries; otherwise they go to one sheet. Sheets get nested
' subtotals, the workbook is saved as Ledgers_DDMMYYYY, and the view is dropped.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Friend Class PreparaMastri_AccesCurr
	Inherits System.Windows.Forms.Form
	
	Private Sub Command24_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command24.Click
		' Only the two dates that bound the query are checked; without both no SQL filter can be
		' built.
		If IsNothing.IsNt(DataInizio1.Text) Or IsNothing.IsNt(DataFine.Text) Then Exit Sub
        Carica_Date_Bilancio()
        ' DateSerial rebuilds true Date values from the text boxes into shared variables.
        DataComodo = DateSerial(Year(DataInizio0.Text), Month(DataInizio0.Text), Microsoft.VisualBasic.DateAndTime.Day(DataInizio0.Text))
        DateStart = DateSerial(Year(DataInizio1.Text), Month(DataInizio1.Text), Microsoft.VisualBasic.DateAndTime.Day(DataInizio1.Text))
        DateEnd = DateSerial(Year(DataFine.Text), Month(DataFine.Text), Microsoft.VisualBasic.DateAndTime.Day(DataFine.Text))
        'Gestisce l'apertura 
        GetExcel(NomeFolderTemp & "\" & "Mastri2018Curr.xlsx")
		' The workbook comes from a template in the temp folder, and the header goes into A1 of
		' SubAccounts before any data sheet is copied from it, so copies carry the title.
		MyXl.Application.Visible = True
        FocusSheet("SubAccounts")
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        MyXl.Application.Cells(1, 1).Font.Bold = True
        MyXl.Application.Cells(1, 1).Value = "Bookkeeping between " & DataInizio1.Text & " And " & DataFine.Text

        ' Each optional filter is echoed in rows 2 and 3, and its label is looked up with
        ' CaricaValore by id in the given table.
        If Not IsNothing.IsNt(Id_Progetto) Then
            MyXl.Application.Cells(2, 2).Value = "Project  :" & CaricaValore("Progetti", "Titolobreve", "id", Id_Progetto)
        End If
        If Not IsNothing.IsNt(Id_sede) Then
            MyXl.Application.Cells(2, 1).Value = "Branch  :" & CaricaValore("elencosedi", "città", "idsede", Id_sede)
        End If

        If Not IsNothing.IsNt(Id_SedeAmm) Then
            MyXl.Application.Cells(2, 5).Value = "Field  :" & CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)
        End If
        If Not IsNothing.IsNt(C_Valuta) Then
            MyXl.Application.Cells(3, 1).Value = "Curr.:" & CaricaValore("Valute", "descrizione", "id", C_Valuta)
        End If

        'almeno cancello o non esco 
        On Error Resume Next
        ' The view may not exist yet, so the drop runs with errors ignored; dropping first lets
        ' the CREATE below succeed even after an interrupted run.
        sql = "Drop view EstraiMastri" & NomePc
        cn.Execute(sql)
        On Error GoTo Errore
        ' The view name ends with NomePc, so each computer works on its own view of the same
        ' database.
        sql = "CREATE view EstraiMastri" & NomePc & " AS ("
        sql = sql & vbCrLf & " SELECT  "
        sql = sql & vbCrLf & " gruppicoge.Category"
        sql = sql & vbCrLf & ",  gruppicoge.Gruppi "
        ' BLine keeps only a leading part of BudgetItem; for example if Mastro_Lungo returns 2 and
        ' Conto_lungo returns 3, it keeps the first 6 characters.
        sql = sql & vbCrLf & ",  Left(gruppicoge.BudgetItem," & Mastro_Lungo() + Conto_lungo() + 1 & ")  As BLine"
        sql = sql & vbCrLf & ",  gruppicoge.Sottogruppi"
        sql = sql & vbCrLf & ",  gruppicoge.BudgetItem "
        sql = sql & vbCrLf & ",  gruppicoge.Dettagli "
        sql = sql & vbCrLf & ",  P.DataTransazione "
        sql = sql & vbCrLf & ",  P.DataFattura"
        sql = sql & vbCrLf & ",  P.DataReport "
        ' The number is cast to a fixed eight characters, so the site city that follows starts at
        ' the same position on every row.
        sql = sql & vbCrLf & ",  Cast(P.NumeroTransazione AS Char(8)) +' ' + elencosedi.Città As NumeroTransazione"

        sql = sql & vbCrLf & ",  P.Description "
        sql = sql & vbCrLf & ",  P.Ref_Nr "
        sql = sql & vbCrLf & ",  Valute.Descrizione "
        sql = sql & vbCrLf & ",  P.ImportoDepositi"
        sql = sql & vbCrLf & ",  P.ImportoPrelievi"
        sql = sql & vbCrLf & ",  P.DareBLoco"
        sql = sql & vbCrLf & ",  P.AvereBLoco "
        ' Net amount of the line, e.g. debit 100 and credit 30 give 70.
        sql = sql & vbCrLf & ",  (P.DareBLoco-P.AvereBLoco) As AmountEuro "

        sql = sql & vbCrLf & ",  P.IsoValuta"
        sql = sql & vbCrLf & ",  P.DareRendiconto"
        sql = sql & vbCrLf & ",  P.AvereRendiconto "
        sql = sql & vbCrLf & ",  progetti.TitoloBreve"
        sql = sql & vbCrLf & ",  F.Finanziatore"
        sql = sql & vbCrLf & ",  Conti.ContoReport"
        sql = sql & vbCrLf & ",  Conti.NomeConto "
        sql = sql & vbCrLf & ",  P.Badge "
        sql = sql & vbCrLf & ",  C.Città "
        sql = sql & vbCrLf & ",  B.città as SedeAmministrativa"
        sql = sql & vbCrLf & ",  gruppicoge.idgruppi"
        sql = sql & vbCrLf & ",  P.idTransazione"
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
        ' Both BETWEEN ranges are inclusive: macro groups 1 to 6 and both end dates are kept.
        sql = sql & vbCrLf & " (gruppicoge.idmacro between 1 and 6)   "
        sql = sql & vbCrLf & "  and  "
        sql = sql & vbCrLf & " (P.DataTransazione Between " & StringaData(DataInizio1.Text) & " And " & StringaData(DataFine.Text) & ")"

        ' Escluso adds a loco=1 condition and also changes the site rule below.
        If Escluso = True Then sql = sql & vbCrLf & " and (P.loco=1)"

        ' With a site chosen: Check7 keeps lines whose administrative site is that site; otherwise
        ' with Escluso a line qualifies by competence site unless administered by site 1, or by
        ' administrative site; otherwise only the competence site counts.
        If Not IsNothing.IsNt(Id_sede) Then
            If Check7.CheckState = System.Windows.Forms.CheckState.Checked Then
                sql = sql & vbCrLf & " and  ("
                sql = sql & vbCrLf & " P.idsedeamm= " & Id_sede
                sql = sql & vbCrLf & "   )"
            ElseIf Escluso = True Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " (P.idsedecompetenza= " & Id_sede & " and not p.idsedeamm = 1)"
                sql = sql & vbCrLf & "  Or  ( P.idsedeamm= " & Id_sede & ")"
                sql = sql & vbCrLf & "   )"
            Else
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " P.idsedecompetenza= " & Id_sede
                sql = sql & vbCrLf & "   )"
            End If
        Else
            ' With no site but a value in Id_Stato, the condition text comes from SediBilAmm when
            ' neither Check7 nor Escluso is set, otherwise from SediBilSoloAmm, and is ANDed in as
            ' returned.
            If Not IsNothing.IsNt(Id_Stato) Then
                If Check7.CheckState <> System.Windows.Forms.CheckState.Checked And Escluso <> True Then
                    If Not IsNothing.IsNt(Id_Stato) Then
                        StringaUtile = SediBilAmm("P", Id_Stato)
                        sql = sql & vbCrLf & " and "
                        sql = sql & vbCrLf & StringaUtile
                    End If
                Else
                    If Not IsNothing.IsNt(Id_Stato) Then
                        StringaUtile = SediBilSoloAmm("P", Id_Stato)
                        sql = sql & vbCrLf & " and "
                        sql = sql & vbCrLf & StringaUtile
                    End If
                End If
            End If
        End If

        ' A transaction is identified by number plus site. Check3 keeps only transactions that
        ' also have a line on the opening account; otherwise transactions with a line on either
        ' closing account are left out.
        If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then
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

        ' Closes the parenthesis opened after AS in the CREATE VIEW.
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)

        MastroIn = ""
        MastroFin = ""
        MastroInNext = ""
        ' FoglioNr numbers the split sheets from 1, and the empty MastroIn tells the loop that the
        ' first chunk has not been taken yet.
        FoglioNr = 1
        'qui devo avere un Susaccounts1 nel file 
        Nr = ContaRigheExp()
        'almeno cancello o non esco 
        On Error Resume Next
        sql = "Drop view EstraiMastri" & NomePc
        cn.Execute(sql)
        On Error GoTo Errore
        sql = "CREATE view EstraiMastri" & NomePc & " AS ("
        ' The view used for export is rebuilt from F_StrMastriXlsCurr, so its columns are those of
        ' that query, not of the one above.
        sql = sql & F_StrMastriXlsCurr()
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)

        Dim col() As Integer
        ' Nr is not assigned in the loop body. Each pass writes one sheet, and the jump to
        ' FineEsportazione ends the run once MastroFin equals MastroEnd.
        Do While Nr > 60000
            ' First chunk: MastroIn is the lowest BudgetItem and MastroInNext the one on the
            ' 60000th row. MastroFin becomes the last item before MastroInNext, so an item
            ' crossing the limit moves whole to the next sheet.
            If IsNothing.IsNt(MastroIn) Then
                sql = "select TOP (60000) BudgetItem from "
                sql = sql & vbCrLf & " EstraiMastri" & NomePc
                sql = sql & vbCrLf & " ORDER BY"
                sql = sql & vbCrLf & "   BudgetItem"
                With rrcd10
                    ' A keyset cursor allows MoveLast and a usable RecordCount on the result.
                    .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    If .EOF = False Then
                        MastroIn = .Fields("BudgetItem").Value
                        .MoveLast()
                        MastroInNext = .Fields("BudgetItem").Value
                    End If
                    .Close()
                End With
                sql = "select TOP (60000) BudgetItem from"
                sql = sql & vbCrLf & "  EstraiMastri" & NomePc
                sql = sql & vbCrLf & " where "
                ' Doubling single quotes keeps a BudgetItem containing a quote valid as an SQL
                ' literal; the same is done for every bound below.
                sql = sql & vbCrLf & " BudgetItem < '" & Replace(MastroInNext, "'", "''") & "'"
                sql = sql & vbCrLf & " ORDER BY"
                sql = sql & vbCrLf & "   BudgetItem"
                With rrcd10
                    .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    If .EOF = False Then
                        .MoveLast()
                        MastroFin = .Fields("BudgetItem").Value
                    End If
                    .Close()
                End With
            Else
                ' Later chunks start right after the previous MastroFin and take the next 60000
                ' rows in BudgetItem order.
                sql = "select TOP (60000) BudgetItem from "
                sql = sql & vbCrLf & "  EstraiMastri" & NomePc
                sql = sql & vbCrLf & " where "
                sql = sql & vbCrLf & " BudgetItem > '" & Replace(MastroFin, "'", "''") & "'"
                sql = sql & vbCrLf & " ORDER BY"
                sql = sql & vbCrLf & "  BudgetItem"
                With rrcd10
                    .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    If .EOF = False Then
                        MastroIn = .Fields("BudgetItem").Value
                        .MoveLast()
                        MastroInNext = .Fields("BudgetItem").Value
                        ' Fewer than 60000 remaining rows means they all fit on this sheet, so
                        ' MastroFin is set to MastroEnd to mark the last chunk.
                        If .RecordCount < 60000 Then
                            MastroFin = MastroEnd
                        End If
                    End If

                    .Close()
                End With
                ' Not the last chunk: as for the first, the upper bound is the last item before
                ' the one on the 60000th row.
                If MastroFin = MastroEnd = False Then
                    sql = "select  BudgetItem from "
                    sql = sql & vbCrLf & "  EstraiMastri" & NomePc
                    sql = sql & vbCrLf & " where "
                    sql = sql & vbCrLf & " BudgetItem < '" & Replace(MastroInNext, "'", "''") & "'"
                    sql = sql & vbCrLf & " ORDER BY"
                    sql = sql & vbCrLf & "   BudgetItem"
                    With rrcd10
                        .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                        If .EOF = False Then
                            .MoveLast()
                            MastroFin = .Fields("BudgetItem").Value
                        Else
                        End If
                        .Close()
                    End With
                End If
            End If
            MyXl.Application.Sheets("SubAccounts").Select()
            ' SubAccounts is copied after sheet 4+FoglioNr-1, so the copy becomes sheet
            ' 4+FoglioNr; with FoglioNr 1 that is sheet 5, renamed "SubAccounts 1".
            MyXl.Application.Sheets("SubAccounts").Copy(After:=MyXl.Application.Sheets(4 + FoglioNr - 1))

            MyXl.Application.Sheets(5).Select()
            Stringa = "SubAccounts " & FoglioNr
            MyXl.Application.Sheets(4 + FoglioNr).Name = Stringa

            FocusSheet(Stringa)
            sql = "select  * from "
            sql = sql & vbCrLf & "  EstraiMastri" & NomePc
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " BudgetItem between '" & Replace(MastroIn, "'", "''") & "'"
            ' If a single BudgetItem fills all 60000 rows, nothing lies below MastroInNext and
            ' MastroFin stays empty or lower. Raising it to MastroIn puts that whole item on one
            ' sheet.
            If MastroFin < MastroIn Then MastroFin = MastroIn
            sql = sql & vbCrLf & " AND '" & Replace(MastroFin, "'", "''") & "'"

            sql = sql & vbCrLf & " ORDER BY"
            sql = sql & vbCrLf & " Category"
            sql = sql & vbCrLf & ",  BudgetItem"
            sql = sql & vbCrLf & ",  DataTransazione "
            sql = sql & vbCrLf & ",  NumeroTransazione"

            ' Data starts at A5 with the header row at A4, so the range to subtotal is A4:AJ(N+4);
            ' 100 rows give A4:AJ104.
            ExportRsetInXls("A5", sql)
            Stringa = "A4:AJ" & N_RigheRset + 4
            MyXl.Application.Visible = True
            MyXl.Application.Cells(2, 1).select()
            ' With no exported rows nothing is selected or subtotalled.
            If IsNothing.IsNt(N_RigheRset) Then
            Else
                MyXl.Application.Range(Stringa).Select()
                ' Lists the range columns that get summed, counted from 1.
                ReDim col(7)
                col(0) = 14
                col(1) = 15
                col(2) = 16
                col(3) = 17
                col(4) = 18
                col(5) = 20
                col(6) = 21
                col(7) = 22
                ' When the sheet holds one BudgetItem only, the two outer grouping levels are
                ' skipped and just the innermost, on column 6, is added.
                If MastroFin = MastroIn = False Then
                    ' Replace is False, so each later call nests inside the earlier ones: groups
                    ' on column 1, then 3, then 6, with sums below each group.
                    MyXl.Application.Selection.Subtotal(1, Excel.XlConsolidationFunction.xlSum, col, False, False, True)
                    MyXl.Application.Selection.Subtotal(3, Excel.XlConsolidationFunction.xlSum, col, False, False, True)
                End If

                MyXl.Application.Selection.Subtotal(6, Excel.XlConsolidationFunction.xlSum, col, False, False, True)
            End If
            FoglioNr += 1
            ' A non-empty MastroIn sends the next pass to the Else branch, which continues after
            ' MastroFin.
            MastroIn = MastroInNext
            If MastroEnd = MastroFin Then
                GoTo FineEsportazione
            End If
        Loop

        ' Single-sheet export of the whole view into the sheet focused last, with the same
        ' ordering as the chunks.
        sql = "select * from EstraiMastri" & NomePc
        sql = sql & vbCrLf & " ORDER BY"
        sql = sql & vbCrLf & " Category"
        sql = sql & vbCrLf & ",  BudgetItem"
        sql = sql & vbCrLf & ",  DataTransazione "
        sql = sql & vbCrLf & ",  NumeroTransazione"

        ExportRsetInXls("A5", sql)
        Stringa = "A4:AJ" & N_RigheRset + 4
        MyXl.Application.Visible = True
        MyXl.Application.Cells(2, 1).select()
        If IsNothing.IsNt(N_RigheRset) Then
        Else
            MyXl.Application.Range(Stringa).Select()
            ' This sheet also sums columns 24 and 25, which the split sheets do not.
            ReDim col(9)
            col(0) = 14
            col(1) = 15
            col(2) = 16
            col(3) = 17
            col(4) = 18
            col(5) = 20
            col(6) = 21
            col(7) = 22
            col(8) = 24
            col(9) = 25

            MyXl.Application.Selection.Subtotal(1, Excel.XlConsolidationFunction.xlSum, col, False, False, True)
            MyXl.Application.Selection.Subtotal(3, Excel.XlConsolidationFunction.xlSum, col, False, False, True)

            MyXl.Application.Selection.Subtotal(6, Excel.XlConsolidationFunction.xlSum, col, False, False, True)
        End If
' Reached by falling through after the single-sheet export or by the jump from the loop.
FineEsportazione:
        MyXl.Application.Visible = False
        ' This drop still runs under the error handler, so a failure here shows its message and
        ' skips saving.
        sql = "Drop view EstraiMastri" & NomePc
        cn.Execute(sql)
        'salva
        MyXl.Application.Visible = False
        ' Day and month are padded to two digits each, so day 1 month 12 and day 11 month 2
        ' give different names.
        NomeFile = "Ledgers_" & Format(Day(DataFine.Text), "00") & Format(Month(DataFine.Text), "00") & Year(DataFine.Text)
        ' SalvaXls writes the workbook under the name built above.
        SalvaXls(NomeFile)
        'usciva
        On Error Resume Next
        ' The view was normally dropped at FineEsportazione already; this repeat ignores errors so
        ' the resulting failure does not reach the handler.
        sql = "Drop view EstraiMastri" & NomePc
        cn.Execute(sql)
        Exit Sub
' After the message the export stops; the view is dropped again at the start of the next run.
Errore: 
        MsgBox(Err.Description)
        Exit Sub
	End Sub

End Class
