' Builds an Excel report of per-project charges and receipts for a date range on the active sheet
' of MyXl, reading through ADODB recordsets on cn. One procedure writes the company header, then
' walks an aggregated query of account totals per project into columns A to E. Each time the
' project id changes, it closes the previous project's block with a second query of that project's
' A.1 accounts in columns G to K, SUM formulas, a difference cell and a third query listing the
' project's receipts. After the loop the last project is closed the same way. Riga, UltimaRiga and
' RigaConti carry the sheet row positions between these steps.
Imports ADODB
Partial Module ModuleBilancioAllegati


    ''' <summary>
    ''' Both dates bound the charge queries inclusively through BETWEEN; DataFine alone bounds the
    ''' receipts query. Riga, sql, Stringa, Colonna, N and the recordsets rrcd0, rrcd1 and rrcd2 are
    ''' declared outside this procedure, so this code shares them with the rest of the module.
    ''' </summary>
    Public Sub Excel_Oneri_BIProgetto(ByRef Datainizio As Date, ByRef DataFine As Date)

        Dim Messaggio, Progetto As String
        Dim ConStp As String = ""

        ' Holds the idprogetto of the row last written, starting at 0. A change in this value
        ' between consecutive rows is what triggers the closing block of a project.
        Dim Progettoprec As Integer
        ' UltimaRiga is the first data row of the current project block, where both the column E
        ' and column K sums start. RigaConti is the next free row of the side list in columns G to
        ' K, which starts at UltimaRiga.
        Dim UltimaRiga, RigaConti, IndiceColonna As Integer

        Messaggio = ""
        Progetto = ""
        ' Riga is shared outside this procedure, so it is reset here before any row arithmetic
        ' depends on it.
        Riga = 0
        ' The Excel window stays visible while the sheet is filled and is hidden again only at the
        ' very end.
        MyXl.Application.Visible = True
        MyXl.ActiveSheet.NAME = "OneriRendProgetti"

        ' Blanks E23 and F23 on the sheet before writing, so values from an earlier run in those
        ' cells do not stay in the new report.
        MyXl.Application.Cells(23, 5).Value = ""
        MyXl.Application.Cells(23, 6).Value = ""

        ' The company record fills rows 1 to 5 of column A. The tax code and VAT lines are written
        ' only when IsNt does not flag the field.
        sql = "select * from datiazienda"
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
        If Not rrcd0.EOF Then
            MyXl.Application.Cells(1, 1).Value = rrcd0.Fields("nome").Value
            MyXl.Application.Cells(2, 1).Value = rrcd0.Fields("Via").Value
            MyXl.Application.Cells(3, 1).Value = rrcd0.Fields("cap").Value & " " & rrcd0.Fields("città").Value
            If Not IsNt(rrcd0.Fields("Codicefiscale").Value) Then
                MyXl.Application.Cells(4, 1).Value = "Codice Fiscale " & rrcd0.Fields("Codicefiscale").Value
            End If
            If Not IsNt(rrcd0.Fields("PartitaIva").Value) Then
                MyXl.Application.Cells(5, 1).Value = "Partita Iva " & rrcd0.Fields("PartitaIva").Value
            End If
        End If

        ' rrcd0 must be closed here because the recordset objects are reused for every later
        ' query.
        rrcd0.Close()

        ' The main query sums Eurodepositi minus europrelievi per project and account, so a row
        ' with deposits of 100 and withdrawals of 30 adds 70 to column E. The side queries below
        ' use the opposite sign.
        sql = " SELECT  "
        sql = sql & vbCrLf & " gruppicoge.BudgetItem,"
        sql = sql & vbCrLf & " gruppicoge.Gruppi, "
        sql = sql & vbCrLf & " gruppicoge.Sottogruppi,"
        sql = sql & vbCrLf & " gruppicoge.dettagli, "
        sql = sql & vbCrLf & " progetti.titolobreve, "
        sql = sql & vbCrLf & " sum(partitadoppia.Eurodepositi - partitadoppia.europrelievi) as ParzialeEuroConto, "
        sql = sql & vbCrLf & " partitadoppia.idprogetto, "
        sql = sql & vbCrLf & " gruppicoge.idgruppi"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " partitadoppia "
        sql = sql & vbCrLf & " INNER JOIN progetti "
        sql = sql & vbCrLf & " ON partitadoppia.idprogetto = progetti.Id "
        sql = sql & vbCrLf & " INNER JOIN gruppicoge "
        sql = sql & vbCrLf & " ON partitadoppia.Idgruppo = gruppicoge.Idgruppo "
        sql = sql & vbCrLf & " INNER JOIN OrdineBilancio "
        sql = sql & vbCrLf & " ON GruppiCoGe.IDMacro = OrdineBilancio.IDMacroContiCoge"
        sql = sql & vbCrLf & " where "
        ' Only rows whose idprogetto is greater than this threshold are reported.
        sql = sql & vbCrLf & " partitadoppia.idprogetto > 10000001 "
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " (partitadoppia.datatransazione between " & StringaData(Datainizio)
        sql = sql & vbCrLf & " and " & StringaData(DataFine) & " )"
        ' Drops every posting whose transaction, identified by numerotransazione together with
        ' idsede, also touches the opening or either closing account. Any entry of such a
        ' transaction is excluded, not only the entry on those accounts.
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (B.numerotransazione = partitadoppia.numerotransazione"
        sql = sql & vbCrLf & " and B.idsede = partitadoppia.idsede)"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & "))) "
        sql = sql & vbCrLf & " group BY "
        sql = sql & vbCrLf & " gruppicoge.BudgetItem,"
        sql = sql & vbCrLf & " gruppicoge.Gruppi, "
        sql = sql & vbCrLf & " gruppicoge.Sottogruppi,"
        sql = sql & vbCrLf & " gruppicoge.dettagli, "
        sql = sql & vbCrLf & " progetti.titolobreve, "
        sql = sql & vbCrLf & " partitadoppia.idprogetto, "
        sql = sql & vbCrLf & " gruppicoge.idgruppi"
        ' The loop finds project boundaries by comparing idprogetto between consecutive rows, so
        ' each project's rows have to arrive together. Sorting by title first, then by account
        ' code, puts them in that order.
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " progetti.TitoloBreve,"
        sql = sql & vbCrLf & " gruppicoge.idgruppi,"
        sql = sql & vbCrLf & " gruppicoge.Gruppi, "
        sql = sql & vbCrLf & " gruppicoge.Sottogruppi,"
        sql = sql & vbCrLf & " gruppicoge.dettagli "
        ' From here on, any runtime error shows its description in a message box and execution
        ' resumes at the next statement. A failing query therefore does not stop the rest of the
        ' sheet from being written.
        On Error GoTo Errore
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
        ' With no rows, nothing beyond the company header is written, and the code goes straight
        ' to the column widths.
        If rrcd1.EOF Then
        Else
            ' When the title branch runs for the first row, Riga goes 8 to 9 for the title and
            ' then to 10 for the first account. That is why UltimaRiga starts at Riga + 2, which
            ' is 10.
            Riga = 8
            UltimaRiga = Riga + 2
            ' Each pass first moves Riga down one row. It may then close the previous project's
            ' block, and finally writes the current row in columns A to E.
            Do While rrcd1.EOF = False
                Riga = Riga + 1
                With rrcd1
                    ' On the first record the project title is written in bold and Riga moves past
                    ' it. Later project titles are written inside the change block below instead.
                    If IsNt(Progettoprec) Then
                        MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields("titolobreve").Value
                        MyXl.Application.Cells(Riga, 1).Font.Bold = True
                        Riga = Riga + 1

                    End If
                    ' Runs only when a previous project exists and the current row belongs to a
                    ' different project. It finishes the block of Progettoprec before the current
                    ' row is placed.
                    If (IsNt(Progettoprec) = False) And (Not (Progettoprec = .Fields("idprogetto").Value)) Then
                        Riga = Riga + 1
                        ' The side query takes the A.1 accounts with Idmacro 1 of the finished
                        ' project. It excludes the Id_ContoProventi account and every transaction
                        ' touching the opening, closing or any of the five Patr apporto accounts.
                        sql = " SELECT"
                        sql = sql & vbCrLf & " gruppicoge.idgruppi,"
                        sql = sql & vbCrLf & " gruppicoge.Gruppi, "
                        sql = sql & vbCrLf & " gruppicoge.Sottogruppi,"
                        sql = sql & vbCrLf & " gruppicoge.dettagli as Nomeconto, "
                        ' The sum is withdrawals minus deposits, so amounts spent show as positive
                        ' in column K. With withdrawals of 40 and deposits of 0, K gets 40.
                        sql = sql & vbCrLf & " sum(Europrelievi-eurodepositi) as ParzialeEuroConto "
                        sql = sql & vbCrLf & " FROM "
                        sql = sql & vbCrLf & " partitadoppia "
                        sql = sql & vbCrLf & " INNER JOIN gruppicoge "
                        sql = sql & vbCrLf & " ON partitadoppia.idgruppo = gruppicoge.Idgruppo "
                        sql = sql & vbCrLf & " where "
                        sql = sql & vbCrLf & " ( gruppicoge.idgruppi like 'A.1%' )"
                        sql = sql & vbCrLf & " and "
                        sql = sql & vbCrLf & " (gruppicoge.Idmacro=1)"
                        sql = sql & vbCrLf & " and not (partitadoppia.idconto =" & Id_ContoProventi() & " )"
                        sql = sql & vbCrLf & " and "
                        ' The side queries select by idprogettorendiconto, while the main query
                        ' grouped by idprogetto. Progettoprec holds an idprogetto value that is
                        ' matched against that other column here.
                        sql = sql & vbCrLf & " partitadoppia.idprogettorendiconto = " & Progettoprec
                        sql = sql & vbCrLf & " and "
                        sql = sql & vbCrLf & " partitadoppia.datatransazione between  " & StringaData(Datainizio) & " and " & StringaData(DataFine)
                        sql = sql & vbCrLf & " and (NOT EXISTS"
                        sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
                        sql = sql & vbCrLf & "  WHERE"
                        sql = sql & vbCrLf & " (B.numerotransazione = partitadoppia.numerotransazione"
                        sql = sql & vbCrLf & " and B.idsede = partitadoppia.idsede)"
                        sql = sql & vbCrLf & " and ("
                        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
                        sql = sql & vbCrLf & " or"
                        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
                        sql = sql & vbCrLf & " or"
                        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
                        sql = sql & vbCrLf & " or"
                        sql = sql & vbCrLf & " b.idconto = " & Id_PatrApportoCParte()
                        sql = sql & vbCrLf & " or"
                        sql = sql & vbCrLf & " b.idconto = " & Id_PatrApportoONG()
                        sql = sql & vbCrLf & " or"
                        sql = sql & vbCrLf & " b.idconto = " & Id_PatrApportoTerzi()
                        sql = sql & vbCrLf & " or"
                        sql = sql & vbCrLf & " b.idconto = " & Id_PatrApportoPrivati()
                        sql = sql & vbCrLf & " or"
                        sql = sql & vbCrLf & " b.idconto = " & Id_PatrApportoDonor()
                        sql = sql & vbCrLf & "))) "
                        sql = sql & vbCrLf & " group BY "
                        sql = sql & vbCrLf & " gruppicoge.idgruppi,"
                        sql = sql & vbCrLf & " gruppicoge.Gruppi, "
                        sql = sql & vbCrLf & " gruppicoge.Sottogruppi,"
                        sql = sql & vbCrLf & " gruppicoge.dettagli"

                        sql = sql & vbCrLf & " ORDER BY "
                        sql = sql & vbCrLf & " gruppicoge.idgruppi,"
                        sql = sql & vbCrLf & " gruppicoge.Gruppi, "
                        sql = sql & vbCrLf & " gruppicoge.Sottogruppi,"
                        sql = sql & vbCrLf & " gruppicoge.dettagli,"
                        sql = sql & vbCrLf & " sum(europrelievi-eurodepositi) desc "

                        ' The side list starts at the block's first data row, so it sits beside
                        ' the charge rows in columns G to K rather than below them.
                        RigaConti = UltimaRiga
                        rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)

                        Do While rrcd2.EOF = False
                            MyXl.Application.Cells(RigaConti, 7).Value = rrcd2.Fields("IdGruppi").Value
                            MyXl.Application.Cells(RigaConti, 8).Value = rrcd2.Fields("gruppi").Value
                            MyXl.Application.Cells(RigaConti, 9).Value = rrcd2.Fields("sottogruppi").Value
                            MyXl.Application.Cells(RigaConti, 10).Value = rrcd2.Fields("nomeconto").Value
                            MyXl.Application.Cells(RigaConti, 11).Value = rrcd2.Fields("parzialeeuroConto").Value
                            RigaConti = RigaConti + 1
                            rrcd2.MoveNext()
                        Loop
                        rrcd2.Close()
                        ' The totals must go below whichever list is longer. With charges ending
                        ' at row 14 and the side list reaching row 17, Riga becomes 17 and the
                        ' totals land on row 18.
                        If RigaConti > Riga Then
                            Riga = RigaConti
                        End If
                        ' The sums cover UltimaRiga to Riga in columns E and K and are written one
                        ' row below that range. For UltimaRiga 10 and Riga 17, E18 gets
                        ' =sum(E10:E17).
                        Stringa = "=sum(E" & CStr(UltimaRiga) & ":E" & CStr(Riga) & ") "
                        MyXl.Application.Cells(Riga + 1, 5).Value = Stringa
                        Stringa = "=sum(K" & CStr(UltimaRiga) & ":K" & CStr(Riga) & ") "
                        MyXl.Application.Cells(Riga + 1, 11).Value = Stringa
                        ' The label shows the numeric project id from Progettoprec, not its title.
                        MyXl.Application.Cells(Riga + 1, 2).Value = "Totale  " & Progettoprec
                        ' The difference cell sits in column K one row below the totals. For a
                        ' total row of 18, K19 gets =E18-K18.
                        Stringa = "=E" & CStr(Riga + 1) & "-K" & CStr(Riga + 1) & " "
                        MyXl.Application.Cells(Riga + 2, 11).Value = Stringa

                        ' Rows Riga + 1 and Riga + 2 are made bold across columns 1 to 12. Only
                        ' columns 1 to 11 are then filled with colour index 36, one selected cell
                        ' at a time.
                        For Colonna = 1 To 12
                            MyXl.Application.Cells(Riga + 1, Colonna).Font.Bold = True
                        Next
                        For Colonna = 1 To 12
                            MyXl.Application.Cells(Riga + 2, Colonna).Font.Bold = True
                        Next
                        For Colonna = 1 To 11
                            MyXl.Application.Cells(Riga + 1, Colonna).Font.Bold = True
                            MyXl.Application.Cells(Riga + 1, Colonna).Select
                            MyXl.Application.Selection.Interior.ColorIndex = 36
                        Next
                        For Colonna = 1 To 11
                            MyXl.Application.Cells(Riga + 2, Colonna).Font.Bold = True
                            MyXl.Application.Cells(Riga + 2, Colonna).Select
                            MyXl.Application.Selection.Interior.ColorIndex = 36
                        Next
                        ' The receipts query takes postings on the Id_ContoIntroiti or
                        ' F_AvereIntroitiDonor accounts for the finished project. It has no lower
                        ' date bound, so it totals everything before the value MinoreStringaData
                        ' builds from DataFine, grouped per account and sorted by amount, largest
                        ' first.
                        sql = " SELECT"
                        sql = sql & vbCrLf & " partitadoppia.idprogettorendiconto, "
                        sql = sql & vbCrLf & " progetti.titolobreve as Dettagli, "
                        sql = sql & vbCrLf & " gruppicoge.dettagli as Nomeconto, "
                        sql = sql & vbCrLf & " sum(europrelievi-eurodepositi) as ParzialeEuroConto "
                        sql = sql & vbCrLf & " FROM "
                        sql = sql & vbCrLf & " partitadoppia "
                        sql = sql & vbCrLf & " INNER JOIN progetti "
                        sql = sql & vbCrLf & " ON partitadoppia.idprogettorendiconto = progetti.Id "
                        sql = sql & vbCrLf & " INNER JOIN gruppicoge "
                        sql = sql & vbCrLf & " ON partitadoppia.idgruppo = gruppicoge.Idgruppo "
                        sql = sql & vbCrLf & " where "
                        sql = sql & vbCrLf & "( partitadoppia.idconto=" & Id_ContoIntroiti() & " or partitadoppia.idconto=" & F_AvereIntroitiDonor() & ")"
                        sql = sql & vbCrLf & " and "
                        sql = sql & vbCrLf & " idprogettorendiconto = " & Progettoprec
                        sql = sql & vbCrLf & " and "
                        sql = sql & vbCrLf & " datatransazione < " & MinoreStringaData(DataFine)
                        sql = sql & vbCrLf & " and (NOT EXISTS"
                        sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
                        sql = sql & vbCrLf & "  WHERE"
                        sql = sql & vbCrLf & " (B.NumeroTransazione = Partitadoppia.NumeroTransazione"
                        sql = sql & vbCrLf & " and B.idsede = Partitadoppia.idsede)"
                        sql = sql & vbCrLf & " and ("
                        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
                        sql = sql & vbCrLf & " or"
                        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
                        sql = sql & vbCrLf & " or"
                        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
                        sql = sql & vbCrLf & ")))  "
                        sql = sql & vbCrLf & " group BY "
                        sql = sql & vbCrLf & " partitadoppia.idprogettorendiconto, "
                        sql = sql & vbCrLf & " gruppicoge.dettagli,"
                        sql = sql & vbCrLf & " progetti.titolobreve "
                        sql = sql & vbCrLf & " ORDER BY "
                        sql = sql & vbCrLf & " progetti.titolobreve, "
                        sql = sql & vbCrLf & " ParzialeEuroConto desc "
                        rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
                        If rrcd2.EOF = False Then
                            ' Receipt rows start at the difference row (old Riga + 2), filling
                            ' columns B to E there while K already holds the difference formula.
                            ' They fall below the summed range, so they are not part of the E
                            ' total.
                            Riga = Riga + 2
                            Do While rrcd2.EOF = False
                                MyXl.Application.Cells(Riga, 1).Select
                                ' Fields(1) and Fields(2) are the project title and the account
                                ' name, because position 0 of this query is idprogettorendiconto.
                                ' Reordering the SELECT list would shift these columns.
                                For N = 1 To 2
                                    MyXl.Application.Cells(Riga, N + 1).Value = rrcd2.Fields(N).Value
                                Next
                                MyXl.Application.Cells(Riga, 4).Value = "Introiti"
                                MyXl.Application.Cells(Riga, 5).Value = rrcd2.Fields("parzialeeuroConto").Value
                                Riga = Riga + 1
                                rrcd2.MoveNext()
                            Loop
                        End If
                        rrcd2.Close()
                        ' Leaves a gap after the receipts, then writes the title of the new
                        ' project. The title comes from the current rrcd1 row, which already
                        ' belongs to the next project.
                        Riga = Riga + 4
                        MyXl.Application.Cells(Riga, 1).select
                        MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields("titolobreve").Value
                        MyXl.Application.Cells(Riga, 1).Font.Bold = True
                        For IndiceColonna = 1 To 12
                            MyXl.Application.Cells(Riga, IndiceColonna).Font.Bold = True
                        Next
                        For Colonna = 1 To 11
                            MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
                            MyXl.Application.Cells(Riga, Colonna).Select
                            MyXl.Application.Selection.Interior.ColorIndex = 36
                        Next

                        ' The new project's first account row goes two rows below its title, and
                        ' that row becomes the start of its sum range.
                        Riga = Riga + 2

                        UltimaRiga = Riga
                    End If
                    ' The current aggregated row is written after any block change, so the first
                    ' row of a new project lands at the fresh UltimaRiga.
                    MyXl.Application.Cells(Riga, 1).Select
                    MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields("IdGruppi").Value
                    MyXl.Application.Cells(Riga, 2).Value = rrcd1.Fields("gruppi").Value
                    MyXl.Application.Cells(Riga, 3).Value = rrcd1.Fields("sottogruppi").Value
                    MyXl.Application.Cells(Riga, 4).Value = rrcd1.Fields("Dettagli").Value
                    MyXl.Application.Cells(Riga, 5).Value = rrcd1.Fields("parzialeeuroConto").Value

                    ' Updated only after the row is written, so the comparison on the next pass
                    ' sees this row's project.
                    Progettoprec = rrcd1.Fields("idprogetto").Value
                End With
                rrcd1.MoveNext()
            Loop
            ' After the loop the last project has had no closing block yet. This repeats the side
            ' list, totals, difference and receipts for it, with the same queries and row rules as
            ' above.
            Riga = Riga + 1
            sql = " SELECT"
            sql = sql & vbCrLf & " gruppicoge.idgruppi,"
            sql = sql & vbCrLf & " gruppicoge.Gruppi, "
            sql = sql & vbCrLf & " gruppicoge.Sottogruppi,"
            sql = sql & vbCrLf & " gruppicoge.dettagli as Nomeconto, "
            sql = sql & vbCrLf & " sum(Europrelievi-eurodepositi) as ParzialeEuroConto "
            sql = sql & vbCrLf & " FROM "
            sql = sql & vbCrLf & " partitadoppia "
            sql = sql & vbCrLf & " INNER JOIN gruppicoge "
            sql = sql & vbCrLf & " ON partitadoppia.idgruppo = gruppicoge.Idgruppo "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " ( gruppicoge.idgruppi like 'A.1%' )"
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " (gruppicoge.Idmacro=1)"
            sql = sql & vbCrLf & " and not (partitadoppia.idconto =" & Id_ContoProventi() & " )"
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " partitadoppia.idprogettorendiconto = " & Progettoprec
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " partitadoppia.datatransazione between  " & StringaData(Datainizio) & " and " & StringaData(DataFine)
            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " (B.numerotransazione = partitadoppia.numerotransazione"
            sql = sql & vbCrLf & " and B.idsede = partitadoppia.idsede)"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_PatrApportoCParte()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_PatrApportoONG()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_PatrApportoTerzi()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_PatrApportoPrivati()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_PatrApportoDonor()
            sql = sql & vbCrLf & "))) "
            sql = sql & vbCrLf & " group BY "
            sql = sql & vbCrLf & " gruppicoge.idgruppi,"
            sql = sql & vbCrLf & " gruppicoge.Gruppi, "
            sql = sql & vbCrLf & " gruppicoge.Sottogruppi,"
            sql = sql & vbCrLf & " gruppicoge.dettagli"
            sql = sql & vbCrLf & " ORDER BY "
            sql = sql & vbCrLf & " gruppicoge.idgruppi,"
            sql = sql & vbCrLf & " gruppicoge.Gruppi, "
            sql = sql & vbCrLf & " gruppicoge.Sottogruppi,"
            sql = sql & vbCrLf & " gruppicoge.dettagli,"
            sql = sql & vbCrLf & " sum(europrelievi-eurodepositi) desc "
            ' The side list of the last project again starts at its own first data row, which was
            ' set when its title was written.
            RigaConti = UltimaRiga

            rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
            Do While rrcd2.EOF = False
                MyXl.Application.Cells(RigaConti, 7).Value = rrcd2.Fields("IdGruppi").Value
                MyXl.Application.Cells(RigaConti, 8).Value = rrcd2.Fields("gruppi").Value
                MyXl.Application.Cells(RigaConti, 9).Value = rrcd2.Fields("sottogruppi").Value
                MyXl.Application.Cells(RigaConti, 10).Value = rrcd2.Fields("nomeconto").Value
                MyXl.Application.Cells(RigaConti, 11).Value = rrcd2.Fields("parzialeeuroConto").Value
                RigaConti = RigaConti + 1
                rrcd2.MoveNext()
            Loop
            rrcd2.Close()
            ' As in the loop, the totals are placed below the longer of the charge list and the
            ' side list.
            If RigaConti > Riga Then
                Riga = RigaConti

            End If
            ' The formulas reuse UltimaRiga of the last block, so they total only that project's
            ' rows.
            Stringa = "=sum(E" & CStr(UltimaRiga) & ":E" & CStr(Riga) & ") "
            MyXl.Application.Cells(Riga + 1, 5).Value = Stringa
            Stringa = "=sum(K" & CStr(UltimaRiga) & ":K" & CStr(Riga) & ") "
            MyXl.Application.Cells(Riga + 1, 11).Value = Stringa
            MyXl.Application.Cells(Riga + 1, 2).Value = "Totale  " & Progettoprec
            Stringa = "=E" & CStr(Riga + 1) & "-K" & CStr(Riga + 1) & " "
            MyXl.Application.Cells(Riga + 2, 11).Value = Stringa
            For Colonna = 1 To 12
                MyXl.Application.Cells(Riga + 1, Colonna).Font.Bold = True
            Next
            For Colonna = 1 To 12
                MyXl.Application.Cells(Riga + 2, Colonna).Font.Bold = True
            Next

            For Colonna = 1 To 11
                MyXl.Application.Cells(Riga + 1, Colonna).Font.Bold = True
                MyXl.Application.Cells(Riga + 1, Colonna).Select
                MyXl.Application.Selection.Interior.ColorIndex = 36
            Next
            For Colonna = 1 To 11
                MyXl.Application.Cells(Riga + 2, Colonna).Font.Bold = True
                MyXl.Application.Cells(Riga + 2, Colonna).Select
                MyXl.Application.Selection.Interior.ColorIndex = 36
            Next


            ' The last project's receipts are read with the same rules as in the loop: two
            ' accounts, no lower date bound, largest amounts first.
            sql = " SELECT"
            sql = sql & vbCrLf & " partitadoppia.idprogettorendiconto, "
            sql = sql & vbCrLf & " progetti.titolobreve as Dettagli, "
            sql = sql & vbCrLf & " gruppicoge.dettagli as Nomeconto, "
            sql = sql & vbCrLf & " sum(europrelievi-eurodepositi) as ParzialeEuroConto "
            sql = sql & vbCrLf & " FROM "
            sql = sql & vbCrLf & " partitadoppia "
            sql = sql & vbCrLf & " INNER JOIN progetti "
            sql = sql & vbCrLf & " ON partitadoppia.idprogettorendiconto = progetti.Id "
            sql = sql & vbCrLf & " INNER JOIN gruppicoge "
            sql = sql & vbCrLf & " ON partitadoppia.idgruppo = gruppicoge.Idgruppo "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " ( partitadoppia.idconto=" & Id_ContoIntroiti() & " or partitadoppia.idconto=" & F_AvereIntroitiDonor() & ")"
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " idprogettorendiconto = " & Progettoprec
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " datatransazione < " & MinoreStringaData(DataFine)
            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " (B.NumeroTransazione = Partitadoppia.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = Partitadoppia.idsede)"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & ")))  "
            sql = sql & vbCrLf & " group BY "
            sql = sql & vbCrLf & " partitadoppia.idprogettorendiconto, "
            sql = sql & vbCrLf & " gruppicoge.dettagli,"
            sql = sql & vbCrLf & " progetti.titolobreve "
            sql = sql & vbCrLf & " ORDER BY "
            sql = sql & vbCrLf & " progetti.titolobreve, "
            sql = sql & vbCrLf & " ParzialeEuroConto desc "
            rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
            ' When receipts exist, Riga ends one row past the last receipt. Without any receipts
            ' it stays on the last data row, so the highlight below falls on a different row in
            ' the two cases.
            If rrcd2.EOF = False Then
                Riga = Riga + 2
                Do While rrcd2.EOF = False
                    MyXl.Application.Cells(Riga, 1).Select
                    For N = 1 To 2
                        MyXl.Application.Cells(Riga, N + 1).Value = rrcd2.Fields(N).Value
                    Next
                    MyXl.Application.Cells(Riga, 4).Value = "Introiti"
                    MyXl.Application.Cells(Riga, 5).Value = rrcd2.Fields("parzialeeuroConto").Value
                    Riga = Riga + 1
                    rrcd2.MoveNext()
                Loop
            End If
            rrcd2.Close()
            ' The final row is bolded and coloured across columns 1 to 11 with the same colour
            ' index as the total rows.
            For Colonna = 1 To 11
                MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
                MyXl.Application.Cells(Riga, Colonna).Select
                MyXl.Application.Selection.Interior.ColorIndex = 36
            Next
        End If
        ' Widths are set after filling, so the AutoFit calls size G to K to the side lists. For C,
        ' D and E, the explicit width written last is the one that stays.
        MyXl.Application.Columns("B:B").ColumnWidth = 27.14
        MyXl.Application.Columns("C:C").ColumnWidth = 23.29
        MyXl.Application.Columns("C:C").EntireColumn.AutoFit
        MyXl.Application.Columns("D:D").EntireColumn.AutoFit
        MyXl.Application.Columns("D:D").ColumnWidth = 40.43
        MyXl.Application.Columns("E:E").ColumnWidth = 23.14
        MyXl.Application.Columns("E:E").ColumnWidth = 20.43
        MyXl.Application.Columns("F:F").ColumnWidth = 1

        MyXl.Application.Columns("G:G").EntireColumn.AutoFit
        MyXl.Application.Columns("H:H").EntireColumn.AutoFit
        MyXl.Application.Columns("I:I").EntireColumn.AutoFit
        MyXl.Application.Columns("J:J").EntireColumn.AutoFit
        MyXl.Application.Columns("K:K").EntireColumn.AutoFit
        ' Errors during cleanup are ignored, so closing a recordset that is not open does not show
        ' a message. Close_rrcd is then called to close the shared recordsets.
        On Error Resume Next
        rrcd1.Close()
        Close_rrcd()

        ' The workbook is hidden again when the report is finished.
        MyXl.Application.Visible = False
        Exit Sub
' The error handler shows Err.Description and resumes at the statement after the one that failed.
' Under the handler set earlier, a bad query or cell write does not stop the loop.
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Module
