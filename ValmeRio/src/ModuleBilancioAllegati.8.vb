' Builds an Excel report of project income for an accounting period, writing directly into the
' open workbook through MyXl. A single method runs the steps in order: the company header, then a
' block for each project with its income, earlier charges, revenue and charge lines and a formula
' total row, then a grand-total row, and last a list of contributions booked in the period. Every
' query drops transactions that also touch the opening or closing accounts, so year-opening and
' year-closing entries never enter the figures. The method shares the connection cn, recordsets
' rrcd0 to rrcd2 and the variables Riga, sql and Stringa with the rest of the module, and
' overwrites them.
Imports ADODB
Partial Module ModuleBilancioAllegati
    ''' <summary>
    ''' Datainizio and DataFine bound the period. Both are passed ByRef, but nothing here assigns to
    ''' them. Riga is the running sheet row; each section starts from where the previous one left
    ''' it.
    ''' </summary>
    Public Sub Excel_Intrioti(ByRef Datainizio As Date, ByRef DataFine As Date)
        Dim ProgettoPred As String = ""
        Dim PrimoInserimento As String
        Dim Totale As String = ""
        Dim RigaIniziale As Integer
        Dim RigaApporti As Integer
        Dim Colonna As Integer
        PrimoInserimento = ""
        Riga = 0
        MyXl.Application.Visible = True
        ' Both error labels lead to one handler, which shows the message and resumes at the next
        ' statement. A failed query or cell write therefore leaves gaps in the sheet instead of
        ' stopping the report.
        On Error GoTo Errore_excel_bilancio
        TblInput = "select * from datiazienda"
        ' Only the first datiazienda record is read, and it fills rows 1 to 5 of column A.
        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            MyXl.Application.Cells(1, 1).Value = rrcd0.Fields("nome").Value
            MyXl.Application.Cells(2, 1).Value = rrcd0.Fields("Via").Value
            MyXl.Application.Cells(3, 1).Value = rrcd0.Fields("cap").Value & " " & rrcd0.Fields("città").Value
            ' The fiscal code and VAT lines are written only when IsNt returns False for the
            ' field. Otherwise rows 4 and 5 stay empty.
            If Not IsNt(rrcd0.Fields("Codicefiscale").Value) Then
                MyXl.Application.Cells(4, 1).Value = "Codice Fiscale " & rrcd0.Fields("Codicefiscale").Value
            End If
            If Not IsNt(rrcd0.Fields("PartitaIva").Value) Then
                MyXl.Application.Cells(5, 1).Value = "Partita Iva " & rrcd0.Fields("PartitaIva").Value
            End If
        End If
        rrcd0.Close()
        ' Row 7 holds the headings. Column C has no heading but receives the account name from the
        ' main query, and column A stays empty.
        MyXl.Application.Cells(7, 2).Value = "Progetto"
        MyXl.Application.Cells(7, 4).Value = "Introiti"
        MyXl.Application.Cells(7, 5).Value = "Oneri Precedenti"
        MyXl.Application.Cells(7, 6).Value = "Proventi"
        MyXl.Application.Cells(7, 7).Value = "Oneri"
        MyXl.Application.Cells(7, 8).Value = "Totale Oneri"
        MyXl.Application.Cells(7, 9).Value = "Rischio"
        Riga = 7
        For Colonna = 1 To 9
            MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
            MyXl.Application.Cells(Riga, Colonna).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37
        Next
        On Error GoTo Errore_intrioti
        ' This query gives one row per project: its income is the sum of withdrawals minus
        ' deposits on the two income accounts. For example, 1000 withdrawn and 200 deposited gives
        ' 800 in column D.
        sql = " SELECT"
        sql = sql & vbCrLf & " partitadoppia.idprogettorendiconto, "
        sql = sql & vbCrLf & " progetti.titolobreve as Dettagli, "
        sql = sql & vbCrLf & " min(gruppicoge.dettagli) as Nomeconto, "
        sql = sql & vbCrLf & " sum(europrelievi-eurodepositi) as ParzialeEuroConto "
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " partitadoppia "
        sql = sql & vbCrLf & " INNER JOIN progetti "
        sql = sql & vbCrLf & " ON partitadoppia.idprogettorendiconto = progetti.Id "
        sql = sql & vbCrLf & " INNER JOIN gruppicoge "
        sql = sql & vbCrLf & " ON partitadoppia.idgruppo = gruppicoge.Idgruppo "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & "( partitadoppia.idconto=" & Funzioni_leggi_conto_fornitori.Id_ContoIntroiti() & " or partitadoppia.idconto=" & Funzioni_leggi_conto_fornitori.F_AvereIntroitiDonor() & ")"
        sql = sql & vbCrLf & " and "
        ' Income is counted up to DataFine with no lower bound, so amounts from before Datainizio
        ' are included.
        sql = sql & vbCrLf & " datatransazione < " & MinoreStringaData(DataFine)
        ' A transaction is identified by numerotransazione together with idsede. If any of its
        ' lines uses the opening account or either closing account, the whole transaction is left
        ' out.
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (B.numerotransazione = partitadoppia.numerotransazione"
        sql = sql & vbCrLf & " and B.idsede = partitadoppia.idsede)"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraE()
        sql = sql & vbCrLf & "))) "
        sql = sql & vbCrLf & " And           "
        sql = sql & vbCrLf & "   ( "
        ' A project is included when its period overlaps the report period: it starts before
        ' DataFine and its extended end falls after Datainizio.
        sql = sql & vbCrLf & "    (progetti.IdDateStart < " & MinoreStringaData(DataFine) & ")"
        sql = sql & vbCrLf & "   and "
        sql = sql & vbCrLf & "   (progetti.IdDateProroga > " & MaggioreStringaData(Datainizio) & " )"
        sql = sql & vbCrLf & "    )"
        ' Rows are grouped per project only. A project with income in several groups still
        ' gives one row, and the whole block below runs once for it.
        sql = sql & vbCrLf & " group BY "
        sql = sql & vbCrLf & " partitadoppia.idprogettorendiconto, "
        sql = sql & vbCrLf & " progetti.titolobreve "
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " progetti.titolobreve, "
        sql = sql & vbCrLf & " ParzialeEuroConto desc "


        ' The loop below reads fields by position: 1 is the title, 2 is Nomeconto and 3 is the
        ' income sum. Reordering the SELECT list would move the values into the wrong columns.
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Riga = 7
        If rrcd1.EOF Then
        Else
            ProgettoPred = " "
            PrimoInserimento = " "
            Totale = " "
            While Not rrcd1.EOF
                With rrcd1

                    Riga = Riga + 1
                    ' RigaIniziale marks the project's first row. Columns D and E sit on this row,
                    ' and the formulas in the total row refer back to it.
                    RigaIniziale = Riga
                    ' N = 1 and 2 copy the project title into column B and Nomeconto into column
                    ' C.
                    For N = 1 To 2
                        MyXl.Application.Cells(Riga, N + 1).Value = rrcd1.Fields(N).Value
                    Next
                    MyXl.Application.Cells(Riga, 4).Value = rrcd1.Fields(3).Value
                    MyXl.Application.Cells(Riga, 1).Select()
                    On Error GoTo Errore_intrioti


                    ' Earlier charges are macro-group 4 amounts booked before Datainizio, with the
                    ' opposite sign: deposits minus withdrawals. With no GROUP BY the query
                    ' returns a single row, so column E receives one value.
                    sql = " SELECT"
                    sql = sql & vbCrLf & " "
                    sql = sql & vbCrLf & " sum(Eurodepositi-europrelievi) as ParzialeEuroConto "
                    sql = sql & vbCrLf & " FROM "
                    sql = sql & vbCrLf & " partitadoppia inner join gruppicoge G on G.idgruppo=partitadoppia.idgruppo"
                    sql = sql & vbCrLf & " where "
                    ' The filter here is on idprogetto, while the main query groups by
                    ' idprogettorendiconto.
                    sql = sql & vbCrLf & " (idprogetto = " & rrcd1.Fields("idprogettorendiconto").Value
                    sql = sql & vbCrLf & "  )"
                    sql = sql & vbCrLf & " and "
                    sql = sql & vbCrLf & " (G.idmacro=4)"
                    sql = sql & vbCrLf & " and "
                    sql = sql & vbCrLf & " datatransazione <" & StringaData(Datainizio)
                    sql = sql & vbCrLf & " and (NOT EXISTS"
                    sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
                    sql = sql & vbCrLf & "  WHERE"
                    sql = sql & vbCrLf & " B.NumeroTransazione = partitadoppia.NumeroTransazione"
                    sql = sql & vbCrLf & " and B.idsede = partitadoppia.idsede"
                    sql = sql & vbCrLf & " and ("
                    sql = sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoApertura()
                    sql = sql & vbCrLf & " or"
                    sql = sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraP()
                    sql = sql & vbCrLf & " or"
                    sql = sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraE()
                    sql = sql & vbCrLf & " )))  "
                    rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If Not rrcd2.EOF Then

                        While Not rrcd2.EOF
                            MyXl.Application.Cells(Riga, 5).Value = rrcd2.Fields("parzialeeuroConto").Value
                            rrcd2.MoveNext()
                        End While
                    End If

                    ' rrcd2 is closed before each reuse, because ADODB raises an error when Open
                    ' is called on a recordset that is already open.
                    rrcd2.Close()
                    ' Revenue lines come from TmpBilancio, macro-group 4 is replaced here by
                    ' macro-group 1. Nothing in this method writes TmpBilancio, so its rows must
                    ' already be in place for the project. Each account gets one line in column F,
                    ' largest first, and each line moves Riga down by one.
                    sql = " SELECT"
                    sql = sql & vbCrLf & " TmpBilancio.nomeconto as Nomeconto, "
                    sql = sql & vbCrLf & " sum(TmpBilancio.ParzialeEuroConto) as ParzialeEuroConto "
                    sql = sql & vbCrLf & " FROM "
                    sql = sql & vbCrLf & " TmpBilancio inner join gruppicoge G on G.idgruppo=tmpbilancio.idgruppocoge"
                    sql = sql & vbCrLf & " where "
                    sql = sql & vbCrLf & " (idprogettorendiconto = " & rrcd1.Fields("idprogettorendiconto").Value
                    sql = sql & vbCrLf & "  )"
                    sql = sql & vbCrLf & " and "
                    sql = sql & vbCrLf & " (G.idmacro=1)"
                    sql = sql & vbCrLf & " group BY "
                    sql = sql & vbCrLf & " TmpBilancio.nomeconto "
                    sql = sql & vbCrLf & " ORDER BY "
                    sql = sql & vbCrLf & " ParzialeEuroConto desc "
                    rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If Not rrcd2.EOF Then

                        While Not rrcd2.EOF
                            MyXl.Application.Cells(Riga, 6).Value = rrcd2.Fields("parzialeeuroConto").Value
                            Riga = Riga + 1
                            MyXl.Application.Cells(Riga, 1).Select()
                            rrcd2.MoveNext()
                        End While
                    End If

                    rrcd2.Close()
                    ' Charge lines go into column G and start on the row after the last revenue
                    ' line, so revenues and charges are stacked rather than placed side by side.
                    sql = " SELECT"
                    sql = sql & vbCrLf & " TmpBilancio.nomeconto as Nomeconto, "
                    sql = sql & vbCrLf & " sum(TmpBilancio.ParzialeEuroConto) as ParzialeEuroConto "
                    sql = sql & vbCrLf & " FROM "
                    sql = sql & vbCrLf & " TmpBilancio inner join gruppicoge G on G.idgruppo=tmpbilancio.idgruppocoge"
                    sql = sql & vbCrLf & " where "
                    sql = sql & vbCrLf & " (idprogettorendiconto = " & rrcd1.Fields("idprogettorendiconto").Value
                    sql = sql & vbCrLf & "  )"
                    sql = sql & vbCrLf & " and "
                    sql = sql & vbCrLf & " (G.idmacro=4)"
                    sql = sql & vbCrLf & " group BY "
                    sql = sql & vbCrLf & " TmpBilancio.nomeconto "
                    sql = sql & vbCrLf & " ORDER BY "
                    sql = sql & vbCrLf & " ParzialeEuroConto desc "
                    rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If Not rrcd2.EOF Then

                        While Not rrcd2.EOF
                            MyXl.Application.Cells(Riga, 7).Value = rrcd2.Fields("parzialeeuroConto").Value
                            Riga = Riga + 1
                            MyXl.Application.Cells(Riga, 1).Select()
                            rrcd2.MoveNext()
                        End While
                    End If
                    ' The total row is the row after the last charge line. Example: with
                    ' RigaIniziale = 8, two revenue lines fill F8:F9 and three charge lines fill
                    ' G10:G12, so row 13 gets H13 = sum(G8:G13). If there are no lines at all, the
                    ' total lands on row 8 itself and overwrites the title in column B.
                    Stringa = "=sum(G" & RigaIniziale & ":G" & Riga & ") "
                    MyXl.Application.Cells(Riga, 8).Value = Stringa
                    MyXl.Application.Cells(Riga, 2).Value = "Totale  " & rrcd1.Fields("Dettagli").Value
                    ' Risk is income minus earlier charges minus total charges. With the numbers
                    ' above this gives I13 = D8 - E8 - H13.
                    Stringa = "=D" & RigaIniziale & "-E" & RigaIniziale & "-H" & Riga & " "
                    MyXl.Application.Cells(Riga, 9).Value = Stringa

                    For Colonna = 1 To 9
                        MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
                    Next
                    For Colonna = 1 To 9
                        MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
                        MyXl.Application.Cells(Riga, Colonna).Select()
                        MyXl.Application.Selection.Interior.ColorIndex = 36
                    Next
                    ' Resetting RigaIniziale here has no effect on the next project, because the
                    ' loop sets it again after advancing Riga.
                    RigaIniziale = Riga
                    rrcd2.Close()
                End With
                rrcd1.MoveNext()
            End While
            ' The grand total goes two rows below the last project total. Example: if the last
            ' total is on row 13, the sums on row 15 cover rows 6 to 14. SUM ignores the heading
            ' text on row 7, but it does include the per-project totals in columns H and I.
            Riga = Riga + 2
            Stringa = "=sum(D6:D" & Riga - 1 & ") "
            MyXl.Application.Cells(Riga, 4).Value = Stringa
            Stringa = "=sum(E6:E" & Riga - 1 & ") "
            MyXl.Application.Cells(Riga, 5).Value = Stringa
            Stringa = "=sum(F6:F" & Riga - 1 & ") "
            MyXl.Application.Cells(Riga, 6).Value = Stringa
            MyXl.Application.Cells(Riga, 2).Value = "Totale  "
            Stringa = "=sum(G6:G" & Riga - 1 & ") "
            MyXl.Application.Cells(Riga, 7).Value = Stringa
            Stringa = "=sum(H6:H" & Riga - 1 & ") "
            MyXl.Application.Cells(Riga, 8).Value = Stringa
            Stringa = "=sum(I6:I" & Riga - 1 & ") "
            MyXl.Application.Cells(Riga, 9).Value = Stringa
            For Colonna = 1 To 9
                MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
            Next
            ' rrcd1 is closed only in this branch. When the main query returns no rows, it is left
            ' as opened.
            rrcd1.Close()
        End If

        Call Close_rrcd()
        ' The contributions section starts two rows down. RigaApporti keeps the row of its heading
        ' so the section total can begin there.
        Riga = Riga + 2
        RigaApporti = Riga
        MyXl.Application.Cells(Riga, 2).Value = "Apporti e incassi nell'esercizio"
        Riga = Riga + 1
        With rrcd1
            ' Contributions are withdrawals minus deposits on the partner, ONG and third-party
            ' contribution accounts, summed by project title and account name. Opening and closing
            ' transactions are excluded here as well.
            sql = "select "
            sql = sql & vbCrLf & " progetti.titolobreve,"
            sql = sql & vbCrLf & " conti.nomeconto,"
            sql = sql & vbCrLf & " sum(europrelievi-eurodepositi) as saldo"
            sql = sql & vbCrLf & " from partitadoppia inner join conti on conti.idconto = partitadoppia.idconto"
            sql = sql & vbCrLf & "  inner join progetti on progetti.id = partitadoppia.idprogettorendiconto"
            sql = sql & vbCrLf & " where "
            ' Unlike the income query, this one is limited to the period itself, and SQL BETWEEN
            ' includes both end dates.
            sql = sql & vbCrLf & " partitadoppia.datatransazione between " & StringaData(Datainizio) & " and " & StringaData(DataFine)
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " partitadoppia.idconto= " & Funzioni_leggi_conto_fornitori.Id_PatrApportoCParte()
            sql = sql & vbCrLf & " or partitadoppia.idconto= " & Funzioni_leggi_conto_fornitori.Id_PatrApportoONG()
            sql = sql & vbCrLf & " or partitadoppia.idconto= " & Funzioni_leggi_conto_fornitori.Id_PatrApportoONG()
            sql = sql & vbCrLf & " or partitadoppia.idconto= " & Funzioni_leggi_conto_fornitori.Id_PatrApportoTerzi()
            sql = sql & vbCrLf & " ) "
            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = partitadoppia.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = partitadoppia.idsede"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoApertura()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraP()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraE()
            sql = sql & vbCrLf & " )))  "
            sql = sql & vbCrLf & " group by titolobreve, nomeconto"
            sql = sql & vbCrLf & " Order by titolobreve, nomeconto"

            ' Each row writes the project in column B, the account in column C and the balance in
            ' column G, so the section total can be taken from column G.
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            While Not .EOF
                MyXl.Application.Cells(Riga, 2).Value = .Fields("titolobreve").Value
                MyXl.Application.Cells(Riga, 3).Value = .Fields("nomeconto").Value
                MyXl.Application.Cells(Riga, 7).Value = .Fields("saldo").Value
                Riga = Riga + 1

                .MoveNext()
            End While
            .Close()
        End With
        ' One empty row is left before the total. Example: with the heading on row 20 and rows 21
        ' to 23 filled, Riga goes to 25 and G25 = sum(G20:G24). The heading text in G20 is ignored
        ' by SUM.
        Riga = Riga + 1
        MyXl.Application.Cells(Riga, 2).Value = "Totale  "
        Stringa = "=sum(G" & RigaApporti & ":G" & Riga - 1 & ") "
        MyXl.Application.Cells(Riga, 7).Value = Stringa
        ' Excel is hidden again at the end. An error path also ends up here, because the handler
        ' resumes at the next statement.
        MyXl.Application.Visible = False
        Exit Sub
Errore_excel_bilancio:
Errore_intrioti:
        ' Err.Description is shown to the user, and Resume Next continues at the statement after
        ' the one that failed.
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
