' Fills the open Excel application in MyXl with a project cost report for the period Datainizio to
' DataFine. Rows 1 to 5 hold the company details from datiazienda, followed by three sections:
' projects still open, projects whose IdDateProroga falls in the period, and projects that ended
' earlier but still have ledger movements dated in the period. Each section runs one query on
' rrcd1 for its project list, then fills one row per project from one or two queries on rrcd2
' against partitadoppia, together with F_OneriPrima and F_SpesoSinoAnno. The module-level Riga
' counter carries the next free sheet row from one section to the next, so the sections must run
' in this order. Close_rrcd releases the shared recordsets between sections, and any trapped error
' closes them and is raised again to the caller.
Partial Module ModuleBilancioAllegati


    ''' <summary>
    ''' Both dates are taken ByRef but only read. The year of DataFine is the one passed to
    ''' F_OneriPrima and F_SpesoSinoAnno, so a period that crosses a year boundary is costed by the
    ''' year it ends in.
    ''' </summary>
    Public Sub Excel_Progetti(ByRef Datainizio As Date, ByRef DataFine As Date)
        Dim Prenotazione As String = ""
        Dim Progetto As String = ""
        Dim TitoloProgetto As String = ""
        Dim RigaTotale As Integer
        Dim DataLimite As Date
        ' Riga is module-level, not declared here, and is reset to 0 so each run writes from the
        ' top of the sheet. The first "If Riga < 6" check relies on this starting value when the
        ' open-projects section writes nothing.
        Riga = 0

        ' Excel is shown while the sheet is built and hidden again only on the normal exit. The
        ' Errore path does not touch Visible.
        MyXl.Application.Visible = True


        sql = "select * from datiazienda"
        ' rrcd0 serves only this company lookup and is closed straight after. Only the first
        ' datiazienda row is read.
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, ADODB.CommandTypeEnum.adCmdUnspecified)

        ' When datiazienda has no row, rows 1 to 5 stay empty and the report starts below them
        ' anyway.
        If rrcd0.EOF = False Then
            MyXl.Application.Cells(1, 1).Value = rrcd0.Fields("nome").Value
            MyXl.Application.Cells(2, 1).Value = rrcd0.Fields("Via").Value
            ' Postal code and city share row 3, joined by a single space.
            MyXl.Application.Cells(3, 1).Value = rrcd0.Fields("cap").Value & " " & rrcd0.Fields("città").Value
            ' The tax code and VAT rows are written only when IsNt returns False for the field, so
            ' row 4 or row 5 can stay blank.
            If IsNt(rrcd0.Fields("Codicefiscale").Value) = False Then
                MyXl.Application.Cells(4, 1).Value = "Codice Fiscale " & rrcd0.Fields("Codicefiscale").Value
            End If
            If IsNt(rrcd0.Fields("PartitaIva").Value) = False Then
                MyXl.Application.Cells(5, 1).Value = "Partita Iva " & rrcd0.Fields("PartitaIva").Value

            End If

        End If
        rrcd0.Close()


        MyXl.Application.Columns("A:K").EntireColumn.AutoFit

        MyXl.Application.Columns("B:B").Select
        MyXl.Application.Columns("B:B").NumberFormat = "#,##0.00"
        MyXl.Application.Columns("C:C").Select
        MyXl.Application.Columns("C:C").NumberFormat = "#,##0.00"
        MyXl.Application.Columns("D:D").Select
        MyXl.Application.Columns("D:D").NumberFormat = "#,##0.00"

        MyXl.Application.Columns("E:E").Select
        MyXl.Application.Columns("E:E").NumberFormat = "#,##0.00"
        MyXl.Application.Columns("F:F").Select
        MyXl.Application.Columns("F:F").NumberFormat = "m/d/yyyy"

        MyXl.Application.Columns("G:G").Select
        MyXl.Application.Columns("G:G").NumberFormat = "#,##0.00"
        MyXl.Application.Columns("H:H").Select
        MyXl.Application.Columns("H:H").NumberFormat = "#,##0.00"

        MyXl.Application.Columns("I:I").Select
        MyXl.Application.Columns("I:I").NumberFormat = "#,##0.00"


        ' Builds the open-projects list: IDs above 10000001 whose IdDatestart is before the bound
        ' MinoreStringaData builds from DataFine and whose IdDateProroga is after the bound
        ' MaggioreStringaData builds from Datainizio. The NOT clause also drops projects whose
        ' IdDateProroga is before the DataFine bound.
        sql = " SELECT  "
        sql = sql & vbCrLf & " progetti.titolobreve, "
        ' The project ID is returned as idprogettorendiconto, and every per-row lookup below reads
        ' it under that alias.
        sql = sql & vbCrLf & " progetti.id as idprogettorendiconto, "
        sql = sql & vbCrLf & " progettitermine.UltimoReport,"
        sql = sql & vbCrLf & " progettitermine.DataRendiconto,"
        sql = sql & vbCrLf & " progetti.quotaong,"
        sql = sql & vbCrLf & " progetti.QuotaTerzi,"
        sql = sql & vbCrLf & " progetti.IdDatestart ,"
        sql = sql & vbCrLf & " progetti.IdDateProroga "
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " progetti "
        ' The inner join keeps only projects with at least one partitadoppia row, but repeats a
        ' project once per such row. The GROUP BY on every selected column folds those repeats
        ' back into one line per project.
        sql = sql & vbCrLf & " INNER JOIN partitadoppia P  on p.idprogetto =progetti.id"
        sql = sql & vbCrLf & " left JOIN"
        sql = sql & vbCrLf & " progettitermine ON progetti.ID = progettitermine.ID"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " (progetti.id > 10000001 )"
        sql = sql & vbCrLf & " and "
        ' The dates are spliced into the SQL text as strings produced by the helper functions, not
        ' passed as query parameters.
        sql = sql & vbCrLf & " (progetti.IdDatestart < " & MinoreStringaData(DataFine) & vbCrLf & "   and progetti.IdDateProroga > " & MaggioreStringaData(Datainizio) & ")"
        sql = sql & vbCrLf & " and not(" & vbCrLf & " progetti.IdDateProroga < " & MinoreStringaData(DataFine) & ")"

        sql = sql & vbCrLf & " group BY "
        sql = sql & vbCrLf & " progetti.titolobreve, "
        sql = sql & vbCrLf & " progetti.id , "
        sql = sql & vbCrLf & " progettitermine.UltimoReport,"
        sql = sql & vbCrLf & " progettitermine.DataRendiconto,"
        sql = sql & vbCrLf & " progetti.quotaong,"
        sql = sql & vbCrLf & " progetti.QuotaTerzi,"
        sql = sql & vbCrLf & " progetti.IdDatestart ,"
        sql = sql & vbCrLf & " progetti.IdDateProroga "


        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " progetti.TitoloBreve"


        ' Errors raised before this line are not trapped and go back to the caller. From here on
        ' any error jumps to Errore, which closes the recordsets and raises the error again, so
        ' a failed query or cell write reaches the caller.
        On Error GoTo Errore

        ' rrcd1 is reopened by each section, and an ADO recordset cannot be opened while it is
        ' still open. That is why the Close_rrcd calls between sections are needed.
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, ADODB.CommandTypeEnum.adCmdUnspecified)


        ' Title, headers and totals of this section are written only when at least one open
        ' project is found. Otherwise Riga is left at 0.
        If rrcd1.EOF = False Then
            ' Row 7 takes the section title and row 8 the column headers, leaving row 6 blank
            ' under the company block.
            Riga = 7
            MyXl.Application.Cells(Riga, 1).Select
            MyXl.Application.Cells(Riga, 2).Value = "Progetti Aperti"


            ' Bolds columns A to O of the title row, wider than the twelve columns that are
            ' filled.
            For i = 1 To 15
                MyXl.Application.Cells(Riga, i).Font.Bold = True
            Next
            Riga = 8
            MyXl.Application.Cells(Riga, 1).Select
            MyXl.Application.Cells(Riga, 2).Value = "Oneri Es. Prec."
            MyXl.Application.Cells(Riga, 3).Value = "Oneri rendicontabili Es.in Corso"
            MyXl.Application.Cells(Riga, 4).Value = "Oneri Non Rend. "
            MyXl.Application.Cells(Riga, 5).Value = "Totale prog."
            MyXl.Application.Cells(Riga, 6).Value = "Data Report"
            MyXl.Application.Cells(Riga, 7).Value = "Importo Report"
            MyXl.Application.Cells(Riga, 8).Value = "Quote Ong"
            MyXl.Application.Cells(Riga, 9).Value = "Quote Terzi"
            ' Column J has no header. It is only shaded in each project row.
            MyXl.Application.Cells(Riga, 11).Value = "Data Inizio"
            MyXl.Application.Cells(Riga, 12).Value = "Data Fine"

            For i = 1 To 15
                MyXl.Application.Cells(Riga, i).Font.Bold = True
            Next


            ' These two increments plus the one at the top of the loop put the first project on
            ' row 11, leaving rows 9 and 10 blank. This section's totals use a fixed start at row
            ' 8 and do not read RigaTotale.
            Riga = Riga + 1
            Riga = Riga + 1
            RigaTotale = Riga + 1


            ' Riga is advanced before anything is written, so after the loop it points at the last
            ' project row.
            Do Until rrcd1.EOF
                Riga = Riga + 1
                With rrcd1

                    MyXl.Application.Cells(Riga, 1).Select
                    MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields("titolobreve").Value

                    MyXl.Application.Cells(Riga, 1).Font.Bold = True
                    MyXl.Application.Cells(Riga, 1).Select
                    ' Column B is F_OneriPrima for this project and the year of DataFine.
                    MyXl.Application.Cells(Riga, 2).Value = F_OneriPrima(.Fields("idprogettorendiconto").Value, Year(DataFine))


                    ' The column D query sums Eurodepositi minus europrelievi over this project's
                    ' partitadoppia rows whose Datatransazione is inside the period. A row counts
                    ' if it is posted on the account given by Id_ContoOneriNonRendicontabili, or
                    ' if its Datareport lies outside the project's IdDatestart to IdDateProroga
                    ' span. Both alternatives sit in one outer pair of brackets, so the NOT EXISTS
                    ' clause below applies to each of them.
                    sql = "Select "
                    sql = sql & vbCrLf & " sum(Eurodepositi-europrelievi) As Rendicontato"
                    sql = sql & vbCrLf & " FROM "
                    sql = sql & vbCrLf & " partitadoppia inner join progetti on progetti.id=partitadoppia.idprogetto"
                    sql = sql & vbCrLf & " where "
                    sql = sql & vbCrLf & "   (( "
                    sql = sql & vbCrLf & "       ( "
                    sql = sql & vbCrLf & "           partitadoppia.idconto=" & Id_ContoOneriNonRendicontabili()
                    sql = sql & vbCrLf & "           and"
                    sql = sql & vbCrLf & "           (partitadoppia.Datatransazione between"
                    sql = sql & StringaData(Datainizio)
                    sql = sql & vbCrLf & "                   and"
                    sql = sql & StringaData(DataFine) & ")"
                    sql = sql & vbCrLf & "           and "
                    sql = sql & vbCrLf & "           (idprogettorendiconto=" & .Fields("idprogettorendiconto").Value & ")"
                    sql = sql & vbCrLf & "        )"
                    sql = sql & vbCrLf & "   )"

                    sql = sql & vbCrLf & " or     ("
                    sql = sql & vbCrLf & "           ( "
                    sql = sql & vbCrLf & "               partitadoppia.Datareport not between "
                    sql = sql & vbCrLf & "               progetti.iddatestart and progetti.iddateproroga"
                    sql = sql & vbCrLf & "           )"
                    sql = sql & vbCrLf & "           and"
                    sql = sql & vbCrLf & "           ("
                    sql = sql & vbCrLf & "              partitadoppia.Datatransazione between"
                    sql = sql & StringaData(Datainizio)
                    sql = sql & vbCrLf & "                   and"
                    sql = sql & StringaData(DataFine)
                    sql = sql & vbCrLf & "           )"
                    sql = sql & vbCrLf & "           and "
                    sql = sql & vbCrLf & "           (idprogettorendiconto=" & .Fields("idprogettorendiconto").Value & ")"
                    sql = sql & vbCrLf & "        )"
                    sql = sql & vbCrLf & "   ) "


                    ' Drops every ledger line whose transaction, matched on numerotransazione
                    ' together with idsede, also has a line on the account from Id_contoApertura,
                    ' Id_contoChiusuraP or Id_contoChiusuraE. This keeps opening and closing
                    ' entries out of the sum.
                    sql = sql & vbCrLf & " and (NOT EXISTS"
                    sql = sql & vbCrLf & " (SELECT  idtransazione FROM  partitadoppia AS B "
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

                    rrcd2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, ADODB.CommandTypeEnum.adCmdUnspecified)


                    ' A SUM with no GROUP BY returns one row even when nothing matches, so this
                    ' branch normally writes that single row's value. MoveLast stays on that same
                    ' row.
                    If rrcd2.EOF = False Then
                        rrcd2.MoveLast()
                        MyXl.Application.Cells(Riga, 4).Value = rrcd2.Fields("Rendicontato").Value
                    Else
                        MyXl.Application.Cells(Riga, 4).Value = 0
                    End If
                    rrcd2.Close()
                    Stringa = "=D" & CStr(Riga) & "-B" & CStr(Riga)
                    Stringa = "=E" & CStr(Riga) & "-B" & CStr(Riga) & "-D" & CStr(Riga)
                    ' Column C gets the formula built just above: E minus B minus D of the same
                    ' row. For E = 1000, B = 300 and D = 50, Excel shows 650, and it recalculates
                    ' when E is written on the next line.
                    MyXl.Application.Cells(Riga, 3).Value = Stringa
                    ' Column E is the project total from F_SpesoSinoAnno for the year of DataFine.
                    MyXl.Application.Cells(Riga, 5).Value = F_SpesoSinoAnno(.Fields("idprogettorendiconto").Value, Year(DataFine))
                    ' DataRendiconto and UltimoReport come from the left-joined progettitermine,
                    ' so they are empty for a project with no row there. An empty DataRendiconto
                    ' also leaves QuotaOng in column H.
                    MyXl.Application.Cells(Riga, 6).Value = .Fields("DataRendiconto").Value
                    MyXl.Application.Cells(Riga, 7).Value = .Fields("UltimoReport").Value
                    ' The QuotaOng written here survives only when DataRendiconto is empty;
                    ' otherwise column H is overwritten below.
                    MyXl.Application.Cells(Riga, 8).Value = .Fields("QuotaOng").Value
                    MyXl.Application.Cells(Riga, 9).Value = .Fields("QuotaTerzi").Value
                    MyXl.Application.Cells(Riga, 11).Value = .Fields("iddatestart").Value
                    MyXl.Application.Cells(Riga, 12).Value = .Fields("IdDateProroga").Value
                    ' Shades columns F to J of this row with palette ColorIndex 36, selecting each
                    ' cell in turn, so the active selection moves along with it.
                    For N = 6 To 10
                        MyXl.Application.Cells(Riga, N).Select


                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 36

                        End With
                    Next


                    ' When the project has a DataRendiconto, column H is replaced with the sum of
                    ' Eurodepositi minus europrelievi over all of the project's partitadoppia rows
                    ' whose DataReport is before the cut-off. There is no lower date bound, so the
                    ' figure is cumulative from the first movement.
                    If IsNt(.Fields("DataRendiconto").Value) = False Then
                        sql = "Select "
                        sql = sql & vbCrLf & " sum(Eurodepositi-europrelievi) As Rendicontato"
                        sql = sql & vbCrLf & " FROM "
                        sql = sql & vbCrLf & " partitadoppia"
                        sql = sql & vbCrLf & " where "
                        sql = sql & vbCrLf & "  idprogetto=" & .Fields("idprogettorendiconto").Value
                        sql = sql & vbCrLf & " and"
                        sql = sql & vbCrLf & " (partitadoppia.DataReport <"
                        ' DateSerial rolls an out-of-range day into the next month, so day 31 of
                        ' month 12 becomes day 1 of month 1 of the next year. Using "<" against
                        ' that day keeps every DataReport that falls on the DataFine day,
                        ' including ones with a time part.
                        DataLimite = DateSerial(Year(DataFine), Month(DataFine), Day(DataFine) + 1)
                        sql = sql & StringaData(DataLimite)
                        sql = sql & vbCrLf & " )"
                        rrcd2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, ADODB.CommandTypeEnum.adCmdUnspecified)


                        If rrcd2.EOF = False Then
                            MyXl.Application.Cells(Riga, 8).Value = rrcd2.Fields("Rendicontato").Value
                        End If
                        rrcd2.Close()
                    End If

                End With
                ' MoveNext must remain the last step of the loop body; without it the Do Until
                ' rrcd1.EOF loop would never end.
                rrcd1.MoveNext()
            Loop

            ' Sizing and formats are applied again now that data rows exist. K and L, the start
            ' and end dates, get their date format only here.
            MyXl.Application.Columns("A:K").EntireColumn.AutoFit

            MyXl.Application.Columns("B:B").Select
            MyXl.Application.Columns("B:B").NumberFormat = "#,##0.00"
            MyXl.Application.Columns("C:C").Select
            MyXl.Application.Columns("C:C").NumberFormat = "#,##0.00"
            MyXl.Application.Columns("D:D").Select
            MyXl.Application.Columns("D:D").NumberFormat = "#,##0.00"

            MyXl.Application.Columns("E:E").Select
            MyXl.Application.Columns("E:E").NumberFormat = "#,##0.00"
            MyXl.Application.Columns("F:F").Select

            MyXl.Application.Columns("F:F").NumberFormat = "m/d/yyyy"

            MyXl.Application.Columns("K:K").NumberFormat = "m/d/yyyy"
            MyXl.Application.Columns("L:L").NumberFormat = "m/d/yyyy"

            MyXl.Application.Columns("G:G").Select

            MyXl.Application.Columns("G:G").NumberFormat = "#,##0.00"
            MyXl.Application.Columns("H:H").Select
            MyXl.Application.Columns("H:H").NumberFormat = "#,##0.00"
            MyXl.Application.Columns("I:I").Select
            MyXl.Application.Columns("I:I").NumberFormat = "#,##0.00"


            Riga = Riga + 2
            MyXl.Application.Cells(Riga, 1).Value = "Totali"
            Stringa = "=sum(B8:B" & CStr(Riga - 1) & ") "
            MyXl.Application.Cells(Riga, 2).Value = Stringa
            Stringa = "=sum(C8:C" & CStr(Riga - 1) & ") "
            MyXl.Application.Cells(Riga, 3).Value = Stringa
            Stringa = "=sum(D8:D" & CStr(Riga - 1) & ") "
            MyXl.Application.Cells(Riga, 4).Value = Stringa
            Stringa = "=sum(E8:E" & CStr(Riga - 1) & ") "
            MyXl.Application.Cells(Riga, 5).Value = Stringa
            Stringa = "=sum(G8:G" & CStr(Riga - 1) & ") "
            MyXl.Application.Cells(Riga, 7).Value = Stringa
            Stringa = "=sum(H8:H" & CStr(Riga - 1) & ") "
            MyXl.Application.Cells(Riga, 8).Value = Stringa


            ' Bolds columns A to L of the totals row.
            For i = 1 To 12
                MyXl.Application.Cells(Riga, i).Font.Bold = True
            Next


        End If


        ' Releases rrcd1 so it can be reopened for the next section's list.
        Close_rrcd()


        ' Starts three rows after the last row written. If the first section wrote nothing, Riga
        ' is still 0 and is lifted to 6 so this section begins below the company block.
        Riga = Riga + 3
        If Riga < 6 Then Riga = 6
        MyXl.Application.Cells(Riga, 1).Select
        MyXl.Application.Cells(Riga, 2).Value = "Progetti chiusi nell'anno"


        For i = 1 To 15
            MyXl.Application.Cells(Riga, i).Font.Bold = True
        Next


        ' Headers go two rows under the title, with one blank row between. Unlike the
        ' open-projects section, these are written even when the query below returns no projects.
        Riga = Riga + 2
        MyXl.Application.Cells(Riga, 1).Select
        MyXl.Application.Cells(Riga, 2).Value = "Oneri Es. Prec."
        MyXl.Application.Cells(Riga, 3).Value = "Oneri rendicontabili Es.in Corso"
        MyXl.Application.Cells(Riga, 4).Value = "Oneri Non Rend. "
        MyXl.Application.Cells(Riga, 5).Value = "Totale prog."
        MyXl.Application.Cells(Riga, 6).Value = "Data Report"
        MyXl.Application.Cells(Riga, 7).Value = "Importo Report"
        MyXl.Application.Cells(Riga, 8).Value = "Quote Ong"

        MyXl.Application.Cells(Riga, 9).Value = "Quote Terzi"
        MyXl.Application.Cells(Riga, 11).Value = "Data Inizio"
        MyXl.Application.Cells(Riga, 12).Value = "Data Fine"


        For i = 1 To 15
            MyXl.Application.Cells(Riga, i).Font.Bold = True
        Next

        ' RigaTotale is the header row plus one, which is exactly where the first project of this
        ' section lands.
        RigaTotale = Riga + 1

        ' Builds the list of projects closed in the period: IDs above 10000001 whose IdDateProroga
        ' is between Datainizio and DataFine. There is no partitadoppia join, so a project appears
        ' here even with no ledger movements.
        sql = " SELECT  "
        sql = sql & vbCrLf & " progetti.titolobreve, "
        sql = sql & vbCrLf & " progetti.id as idprogettorendiconto, "
        sql = sql & vbCrLf & " progettitermine.UltimoReport,"
        sql = sql & vbCrLf & " progettitermine.DataRendiconto,"
        sql = sql & vbCrLf & " progetti.quotaong,"
        sql = sql & vbCrLf & " progetti.QuotaTerzi,"
        sql = sql & vbCrLf & " progetti.IdDatestart ,"
        sql = sql & vbCrLf & " progetti.IdDateProroga "
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " progetti "
        sql = sql & vbCrLf & " left JOIN"
        sql = sql & vbCrLf & " progettitermine ON progetti.ID = progettitermine.ID"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " progetti.ID > 10000001 "
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " progetti.IdDateProroga between " & StringaData(Datainizio) & " and " & StringaData(DataFine)

        sql = sql & vbCrLf & " group BY "
        sql = sql & vbCrLf & " progetti.titolobreve, "
        sql = sql & vbCrLf & " progetti.id , "
        sql = sql & vbCrLf & " progettitermine.UltimoReport,"
        sql = sql & vbCrLf & " progettitermine.DataRendiconto,"
        sql = sql & vbCrLf & " progetti.quotaong,"
        sql = sql & vbCrLf & " progetti.QuotaTerzi,"
        sql = sql & vbCrLf & " progetti.IdDatestart ,"
        sql = sql & vbCrLf & " progetti.IdDateProroga "


        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " progetti.TitoloBreve"

        On Error GoTo Errore


        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, ADODB.CommandTypeEnum.adCmdUnspecified)


        If rrcd1.EOF = False Then
            Do Until rrcd1.EOF
                Riga = Riga + 1
                With rrcd1
                    MyXl.Application.Cells(Riga, 1).Select
                    MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields("titolobreve").Value

                    MyXl.Application.Cells(Riga, 1).Font.Bold = True
                    MyXl.Application.Cells(Riga, 1).Select
                    MyXl.Application.Cells(Riga, 2).Value = F_OneriPrima(.Fields("idprogettorendiconto").Value, Year(DataFine))


                    ' Same column D query as for open projects, built for this project's ID.
                    sql = "Select "
                    sql = sql & vbCrLf & " sum(Eurodepositi-europrelievi) As Rendicontato"
                    sql = sql & vbCrLf & " FROM "
                    sql = sql & vbCrLf & " partitadoppia inner join progetti on progetti.id=partitadoppia.idprogetto"
                    sql = sql & vbCrLf & " where "
                    sql = sql & vbCrLf & "   (( "
                    sql = sql & vbCrLf & "       ( "
                    sql = sql & vbCrLf & "           partitadoppia.idconto=" & Id_ContoOneriNonRendicontabili()
                    sql = sql & vbCrLf & "           and"
                    sql = sql & vbCrLf & "           (partitadoppia.Datatransazione between"
                    sql = sql & StringaData(Datainizio)
                    sql = sql & vbCrLf & "                   and"
                    sql = sql & StringaData(DataFine) & ")"
                    sql = sql & vbCrLf & "           and "
                    sql = sql & vbCrLf & "           (idprogettorendiconto=" & .Fields("idprogettorendiconto").Value & ")"
                    sql = sql & vbCrLf & "        )"
                    sql = sql & vbCrLf & "   )"

                    sql = sql & vbCrLf & " or     ("
                    sql = sql & vbCrLf & "           ( "
                    sql = sql & vbCrLf & "               partitadoppia.Datareport not between "
                    sql = sql & vbCrLf & "               progetti.iddatestart and progetti.iddateproroga"
                    sql = sql & vbCrLf & "           )"
                    sql = sql & vbCrLf & "           and"
                    sql = sql & vbCrLf & "           ("
                    sql = sql & vbCrLf & "              partitadoppia.Datatransazione between"
                    sql = sql & StringaData(Datainizio)
                    sql = sql & vbCrLf & "                   and"
                    sql = sql & StringaData(DataFine)
                    sql = sql & vbCrLf & "           )"
                    sql = sql & vbCrLf & "           and "
                    sql = sql & vbCrLf & "           (idprogettorendiconto=" & .Fields("idprogettorendiconto").Value & ")"
                    sql = sql & vbCrLf & "        )"
                    sql = sql & vbCrLf & "   ) "


                    sql = sql & vbCrLf & " and (NOT EXISTS"
                    sql = sql & vbCrLf & " (SELECT  idtransazione FROM  partitadoppia AS B "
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

                    rrcd2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, ADODB.CommandTypeEnum.adCmdUnspecified)


                    If rrcd2.EOF = False Then
                        MyXl.Application.Cells(Riga, 4).Value = rrcd2.Fields("Rendicontato").Value
                    Else
                        MyXl.Application.Cells(Riga, 4).Value = 0
                    End If
                    rrcd2.Close()
                    Stringa = "=D" & CStr(Riga) & "-B" & CStr(Riga)
                    Stringa = "=E" & CStr(Riga) & "-B" & CStr(Riga) & "-D" & CStr(Riga)
                    MyXl.Application.Cells(Riga, 3).Value = Stringa
                    MyXl.Application.Cells(Riga, 5).Value = F_SpesoSinoAnno(.Fields("idprogettorendiconto").Value, Year(DataFine))
                    MyXl.Application.Cells(Riga, 6).Value = .Fields("DataRendiconto").Value
                    MyXl.Application.Cells(Riga, 7).Value = .Fields("UltimoReport").Value
                    MyXl.Application.Cells(Riga, 8).Value = .Fields("QuotaOng").Value
                    MyXl.Application.Cells(Riga, 9).Value = .Fields("QuotaTerzi").Value
                    MyXl.Application.Cells(Riga, 11).Value = .Fields("iddatestart").Value
                    MyXl.Application.Cells(Riga, 12).Value = .Fields("IdDateProroga").Value
                    For N = 6 To 10
                        MyXl.Application.Cells(Riga, N).Select


                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 36

                        End With
                    Next


                    If IsNt(.Fields("DataRendiconto").Value) = False Then
                        sql = "Select "
                        sql = sql & vbCrLf & " sum(Eurodepositi-europrelievi) As Rendicontato"
                        sql = sql & vbCrLf & " FROM "
                        sql = sql & vbCrLf & " partitadoppia"
                        sql = sql & vbCrLf & " where "
                        sql = sql & vbCrLf & "  idprogetto=" & .Fields("idprogettorendiconto").Value
                        sql = sql & vbCrLf & " and"
                        sql = sql & vbCrLf & " (partitadoppia.Datareport <"
                        ' Unlike the other two sections, the column H cut-off here is the day
                        ' after the project's own DataRendiconto, not after DataFine. Reports
                        ' dated after the rendiconto are therefore excluded. The IsNt check just
                        ' above has already ruled out an empty DataRendiconto.
                        DataLimite = DateSerial(Year(.Fields("DataRendiconto").Value), Month(.Fields("DataRendiconto").Value), Day(.Fields("DataRendiconto").Value) + 1)
                        sql = sql & StringaData(DataLimite)
                        sql = sql & vbCrLf & " )"
                        rrcd2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, ADODB.CommandTypeEnum.adCmdUnspecified)


                        If rrcd2.EOF = False Then
                            MyXl.Application.Cells(Riga, 8).Value = rrcd2.Fields("Rendicontato").Value
                        End If
                        rrcd2.Close()
                    End If

                End With
                rrcd1.MoveNext()
            Loop

            ' RigaTotale equals Riga only when exactly one project was written, so a totals row
            ' appears only for two or more projects. With no projects at all this block is never
            ' reached.
            If RigaTotale <> Riga Then


                ' Totals go two rows below the last project and sum from RigaTotale. Projects on
                ' rows 20 to 22, for example, give totals on row 24 with =sum(B20:B23).
                Riga = Riga + 2
                MyXl.Application.Cells(Riga, 1).Value = "Totali"
                Stringa = "=sum(B" & CStr(RigaTotale) & ":B" & CStr(Riga - 1) & ")"
                MyXl.Application.Cells(Riga, 2).Value = Stringa
                Stringa = "=sum(C" & CStr(RigaTotale) & ":C" & CStr(Riga - 1) & ") "
                MyXl.Application.Cells(Riga, 3).Value = Stringa
                Stringa = "=sum(D" & CStr(RigaTotale) & ":D" & CStr(Riga - 1) & ") "
                MyXl.Application.Cells(Riga, 4).Value = Stringa
                Stringa = "=sum(E" & CStr(RigaTotale) & ":E" & CStr(Riga - 1) & ") "
                MyXl.Application.Cells(Riga, 5).Value = Stringa
                Stringa = "=sum(G" & CStr(RigaTotale) & ":G" & CStr(Riga - 1) & ") "
                MyXl.Application.Cells(Riga, 7).Value = Stringa
                Stringa = "=sum(H" & CStr(RigaTotale) & ":H" & CStr(Riga - 1) & ") "
                MyXl.Application.Cells(Riga, 8).Value = Stringa

                For i = 1 To 12
                    MyXl.Application.Cells(Riga, i).Font.Bold = True
                Next
            End If

        End If


        ' Releases rrcd1 before the third section reopens it.
        Close_rrcd()

        Riga = Riga + 3
        If Riga < 6 Then Riga = 6
        MyXl.Application.Cells(Riga, 1).Select
        ' Like the second section, this title and its headers are written whatever the query below
        ' returns.
        MyXl.Application.Cells(Riga, 2).Value = "Progetti chiusi Es. Precedenti"


        For i = 1 To 15
            MyXl.Application.Cells(Riga, i).Font.Bold = True
        Next


        Riga = Riga + 2
        MyXl.Application.Cells(Riga, 1).Select
        MyXl.Application.Cells(Riga, 2).Value = "Oneri Es. Prec."
        MyXl.Application.Cells(Riga, 3).Value = "Oneri rendicontabili Es.in Corso"
        MyXl.Application.Cells(Riga, 4).Value = "Oneri Non Rend. "
        MyXl.Application.Cells(Riga, 5).Value = "Totale prog."
        MyXl.Application.Cells(Riga, 6).Value = "Data Report"
        MyXl.Application.Cells(Riga, 7).Value = "Importo Report"
        MyXl.Application.Cells(Riga, 8).Value = "Quote Ong"

        MyXl.Application.Cells(Riga, 9).Value = "Quote Terzi"
        MyXl.Application.Cells(Riga, 11).Value = "Data Inizio"
        MyXl.Application.Cells(Riga, 12).Value = "Data Fine"


        For i = 1 To 15
            MyXl.Application.Cells(Riga, i).Font.Bold = True
        Next


        ' Builds the list of projects that ended before the period: IDs above 10000001 whose
        ' IdDateProroga is before the bound MinoreStringaData builds from Datainizio, and which
        ' have at least one partitadoppia row with datatransazione inside the period. As in the
        ' first query, the join plus GROUP BY yields one line per project.
        sql = " SELECT  "
        sql = sql & vbCrLf & " progetti.titolobreve, "
        sql = sql & vbCrLf & " progetti.id as idprogettorendiconto, "
        sql = sql & vbCrLf & " progettitermine.UltimoReport,"
        sql = sql & vbCrLf & " progettitermine.DataRendiconto,"
        sql = sql & vbCrLf & " progetti.quotaong,"
        sql = sql & vbCrLf & " progetti.QuotaTerzi,"
        sql = sql & vbCrLf & " progetti.IdDatestart ,"
        sql = sql & vbCrLf & " progetti.IdDateProroga "
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " progetti "
        sql = sql & vbCrLf & " INNER JOIN partitadoppia P  on p.idprogetto =progetti.id"
        sql = sql & vbCrLf & " left JOIN"
        sql = sql & vbCrLf & " progettitermine ON progetti.ID = progettitermine.ID"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " progetti.id > 10000001 "
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " progetti.IdDateProroga < " & MinoreStringaData(Datainizio)
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " p.datatransazione between " & StringaData(Datainizio) & " and " & StringaData(DataFine)


        sql = sql & vbCrLf & " group BY "
        sql = sql & vbCrLf & " progetti.titolobreve, "
        sql = sql & vbCrLf & " progetti.id , "
        sql = sql & vbCrLf & " progettitermine.UltimoReport,"
        sql = sql & vbCrLf & " progettitermine.DataRendiconto,"
        sql = sql & vbCrLf & " progetti.quotaong,"
        sql = sql & vbCrLf & " progetti.QuotaTerzi,"

        sql = sql & vbCrLf & " progetti.IdDatestart ,"
        sql = sql & vbCrLf & " progetti.IdDateProroga "


        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " progetti.TitoloBreve"


        On Error GoTo Errore


        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, ADODB.CommandTypeEnum.adCmdUnspecified)


        If rrcd1.EOF = False Then
            ' RigaTotale and this extra increment leave one blank row after the headers. That
            ' blank row falls inside the totals range, where SUM skips it.
            RigaTotale = Riga + 1
            Riga = Riga + 1
            Do Until rrcd1.EOF
                Riga = Riga + 1
                With rrcd1
                    MyXl.Application.Cells(Riga, 1).Select
                    MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields("titolobreve").Value

                    MyXl.Application.Cells(Riga, 1).Font.Bold = True
                    MyXl.Application.Cells(Riga, 1).Select
                    ' Column B is written as the text "0,00" rather than computed with
                    ' F_OneriPrima as in the other two sections.
                    MyXl.Application.Cells(Riga, 2).Value = "0,00"


                    sql = "Select "
                    sql = sql & vbCrLf & " sum(Eurodepositi-europrelievi) As Rendicontato"
                    sql = sql & vbCrLf & " FROM "
                    sql = sql & vbCrLf & " partitadoppia inner join progetti on progetti.id=partitadoppia.idprogetto"
                    sql = sql & vbCrLf & " where "
                    sql = sql & vbCrLf & "   (( "
                    sql = sql & vbCrLf & "       ( "
                    sql = sql & vbCrLf & "           partitadoppia.idconto=" & Id_ContoOneriNonRendicontabili()
                    sql = sql & vbCrLf & "           and"
                    sql = sql & vbCrLf & "           (partitadoppia.Datatransazione between"
                    sql = sql & StringaData(Datainizio)
                    sql = sql & vbCrLf & "                   and"
                    sql = sql & StringaData(DataFine) & ")"
                    sql = sql & vbCrLf & "           and "
                    sql = sql & vbCrLf & "           (idprogettorendiconto=" & .Fields("idprogettorendiconto").Value & ")"
                    sql = sql & vbCrLf & "        )"
                    sql = sql & vbCrLf & "   )"

                    sql = sql & vbCrLf & " or     ("
                    sql = sql & vbCrLf & "           ( "
                    sql = sql & vbCrLf & "               partitadoppia.Datareport not between "
                    sql = sql & vbCrLf & "               progetti.iddatestart and progetti.iddateproroga"
                    sql = sql & vbCrLf & "           )"
                    sql = sql & vbCrLf & "           and"
                    sql = sql & vbCrLf & "           ("
                    sql = sql & vbCrLf & "              partitadoppia.Datatransazione between"
                    sql = sql & StringaData(Datainizio)
                    sql = sql & vbCrLf & "                   and"
                    sql = sql & StringaData(DataFine)
                    sql = sql & vbCrLf & "           )"
                    sql = sql & vbCrLf & "           and "
                    sql = sql & vbCrLf & "           (idprogettorendiconto=" & .Fields("idprogettorendiconto").Value & ")"
                    sql = sql & vbCrLf & "        )"
                    sql = sql & vbCrLf & "   ) "


                    sql = sql & vbCrLf & " and (NOT EXISTS"
                    sql = sql & vbCrLf & " (SELECT  idtransazione FROM  partitadoppia AS B "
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

                    rrcd2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, ADODB.CommandTypeEnum.adCmdUnspecified)


                    If rrcd2.EOF = False Then
                        MyXl.Application.Cells(Riga, 4).Value = rrcd2.Fields("Rendicontato").Value
                    Else
                        MyXl.Application.Cells(Riga, 4).Value = 0
                    End If
                    rrcd2.Close()
                    Stringa = "=D" & CStr(Riga) & "-B" & CStr(Riga)
                    Stringa = "=E" & CStr(Riga) & "-B" & CStr(Riga) & "-D" & CStr(Riga)
                    MyXl.Application.Cells(Riga, 3).Value = Stringa
                    MyXl.Application.Cells(Riga, 5).Value = F_SpesoSinoAnno(.Fields("idprogettorendiconto").Value, Year(DataFine))
                    MyXl.Application.Cells(Riga, 6).Value = .Fields("DataRendiconto").Value
                    MyXl.Application.Cells(Riga, 7).Value = .Fields("UltimoReport").Value
                    MyXl.Application.Cells(Riga, 8).Value = .Fields("QuotaOng").Value
                    MyXl.Application.Cells(Riga, 9).Value = .Fields("QuotaTerzi").Value
                    MyXl.Application.Cells(Riga, 11).Value = .Fields("iddatestart").Value
                    MyXl.Application.Cells(Riga, 12).Value = .Fields("IdDateProroga").Value
                    For N = 6 To 10
                        MyXl.Application.Cells(Riga, N).Select


                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 36

                        End With
                    Next


                    If IsNt(.Fields("DataRendiconto").Value) = False Then
                        sql = "Select "
                        sql = sql & vbCrLf & " sum(Eurodepositi-europrelievi) As Rendicontato"
                        sql = sql & vbCrLf & " FROM "
                        sql = sql & vbCrLf & " partitadoppia"
                        sql = sql & vbCrLf & " where "
                        sql = sql & vbCrLf & "  idprogetto=" & .Fields("idprogettorendiconto").Value
                        sql = sql & vbCrLf & " and"
                        sql = sql & vbCrLf & " (partitadoppia.DataReport <"
                        ' As in the open-projects section, the column H cut-off here is the day
                        ' after DataFine.
                        DataLimite = DateSerial(Year(DataFine), Month(DataFine), Day(DataFine) + 1)
                        sql = sql & StringaData(DataLimite)
                        sql = sql & vbCrLf & " )"
                        rrcd2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, ADODB.CommandTypeEnum.adCmdUnspecified)


                        If rrcd2.EOF = False Then
                            MyXl.Application.Cells(Riga, 8).Value = rrcd2.Fields("Rendicontato").Value
                        End If
                        rrcd2.Close()
                    End If

                End With
                rrcd1.MoveNext()
            Loop

            ' Unlike the second section, totals are written for any non-empty result, a single
            ' project included.
            Riga = Riga + 2
            MyXl.Application.Cells(Riga, 1).Value = "Totali"
            Stringa = "=sum(B" & CStr(RigaTotale) & ":B" & CStr(Riga - 1) & ")"
            MyXl.Application.Cells(Riga, 2).Value = Stringa
            Stringa = "=sum(C" & CStr(RigaTotale) & ":C" & CStr(Riga - 1) & ") "
            MyXl.Application.Cells(Riga, 3).Value = Stringa
            Stringa = "=sum(D" & CStr(RigaTotale) & ":D" & CStr(Riga - 1) & ") "
            MyXl.Application.Cells(Riga, 4).Value = Stringa
            Stringa = "=sum(E" & CStr(RigaTotale) & ":E" & CStr(Riga - 1) & ") "
            MyXl.Application.Cells(Riga, 5).Value = Stringa
            Stringa = "=sum(G" & CStr(RigaTotale) & ":G" & CStr(Riga - 1) & ") "
            MyXl.Application.Cells(Riga, 7).Value = Stringa
            Stringa = "=sum(H" & CStr(RigaTotale) & ":H" & CStr(Riga - 1) & ") "
            MyXl.Application.Cells(Riga, 8).Value = Stringa

            For i = 1 To 12
                MyXl.Application.Cells(Riga, i).Font.Bold = True
            Next

            ' Sizing and formats run here only when this section has rows. The date format on K
            ' and L comes only from the first section's block.
            MyXl.Application.Columns("A:K").EntireColumn.AutoFit

            MyXl.Application.Columns("B:B").Select
            MyXl.Application.Columns("B:B").NumberFormat = "#,##0.00"
            MyXl.Application.Columns("C:C").Select
            MyXl.Application.Columns("C:C").NumberFormat = "#,##0.00"
            MyXl.Application.Columns("D:D").Select
            MyXl.Application.Columns("D:D").NumberFormat = "#,##0.00"

            MyXl.Application.Columns("E:E").Select
            MyXl.Application.Columns("E:E").NumberFormat = "#,##0.00"
            MyXl.Application.Columns("F:F").Select
            MyXl.Application.Columns("F:F").NumberFormat = "m/d/yyyy"

            MyXl.Application.Columns("G:G").Select
            MyXl.Application.Columns("G:G").NumberFormat = "#,##0.00"
            MyXl.Application.Columns("H:H").Select
            MyXl.Application.Columns("H:H").NumberFormat = "#,##0.00"
            MyXl.Application.Columns("I:I").Select
            MyXl.Application.Columns("I:I").NumberFormat = "#,##0.00"

            ' From here to the end, errors are skipped instead of going to Errore. Failures in
            ' this Close, in Close_rrcd or in hiding Excel therefore do not reach the caller.
            On Error Resume Next
            rrcd1.Close()
        End If

        ' Runs on every normal path, including when the third query returns no projects.
        Close_rrcd()


        MyXl.Application.Visible = False
        ' Exit Sub keeps the normal path from falling through into the Errore handler.
        Exit Sub
' Each trapped error closes the recordsets and is raised again, so the caller sees the failure
' instead of a sheet with blank or stale cells.
Errore:
        ' Number, source and description are copied before Close_rrcd runs, so the re-raised error
        ' carries the original values even if the cleanup changes Err.
        Dim NumeroErrore As Integer = Err.Number
        Dim OrigineErrore As String = Err.Source
        Dim DescrizioneErrore As String = Err.Description
        Close_rrcd()
        Err.Raise(NumeroErrore, OrigineErrore, DescrizioneErrore)

    End Sub
End Module
