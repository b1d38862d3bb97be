' Builds an Excel report of per-project amounts for a date range, then a recovered-share list on a
' second sheet. It reads accounting tables over the ADO connection cn and writes cell by cell
' through MyXl. One outer recordset walks tmpbilancio rows grouped by project and account group.
' Whenever the project changes, the previous project's block is closed with two more queries on
' rrcd2: an A.1% account list in columns G–K, and the project's income rows. The row cursor Riga,
' the block start row i and the previous project id carry state across iterations, so the last
' project's block is closed again after the loop. rrcd0, rrcd1, rrcd2, sql, Riga, Stringa and the
' Excel objects are declared outside this method and reused, so each recordset must be closed
' before it is reopened.
Partial Module ModuleBilancioAllegati
    ''' <summary>
    ''' Datainizio and DataFine bound the report period; they are only read, and are turned into SQL
    ''' date literals by MinoreStringaData, MaggioreStringaData and StringaData before being
    ''' concatenated into the queries.
    ''' </summary>
    Public Sub ExcelOneriMSC(ByRef Datainizio As Date, ByRef DataFine As Date)
        ' id holds the project of the previous outer row, and a change in it is what triggers the
        ' closing of a project block; it starts at the Integer default of 0.
        Dim id As Integer
        Dim IdVecchio As String = ""
        Dim ContoOld As String
        Dim NomeConto As String = ""

        ' i is the first data row of the current project block; both the SUM formulas and the G–K
        ' list start from it.
        Dim i As Integer
        ' z is the next free row of the G–K list written beside the block, and is later also
        ' reused as a column counter.
        Dim z As Integer

        ContoOld = ""
        ' Riga is the shared row cursor for every write below; Excel stays visible while cells are
        ' written and is hidden again only at the normal end of the method.
        Riga = 0
        MyXl.Application.Visible = True

        ' Company details form the header in A1:A5; the tax code and VAT lines are written only
        ' when IsNt returns False for the field, so rows 4 and 5 can stay empty.
        sql = "select * from datiazienda"
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd0.EOF = False Then
            MyXl.Application.Cells(1, 1).Value = rrcd0("nome").Value
            MyXl.Application.Cells(2, 1).Value = rrcd0("Via").Value
            MyXl.Application.Cells(3, 1).Value = rrcd0("cap").Value & " " & rrcd0("città").Value
            If IsNt(rrcd0("Codicefiscale").Value) = False Then
                MyXl.Application.Cells(4, 1).Value = "Codice Fiscale " & rrcd0("Codicefiscale").Value
            End If
            If IsNt(rrcd0("PartitaIva").Value) = False Then
                MyXl.Application.Cells(5, 1).Value = "Partita Iva " & rrcd0("PartitaIva").Value
            End If
        End If
        rrcd0.Close()

        ' Outer query: one row per project and account group of macro 4, summing
        ' tmpbilancio.ParzialeEuroConto. Only projects with id above 10000001 whose period
        ' overlaps the report are kept: IdDateStart before DataFine and IdDateProroga after
        ' Datainizio. Because the WHERE clause tests tmpbilancio and gruppicoge columns, projects
        ' without matching rows drop out despite the left joins.
        sql = " SELECT  "
        sql &= vbCrLf & " gruppicoge.BudgetItem,"
        sql &= vbCrLf & " gruppicoge.Gruppi, "
        sql &= vbCrLf & " gruppicoge.Sottogruppi,"
        sql &= vbCrLf & " gruppicoge.dettagli, "
        sql &= vbCrLf & " progetti.titolobreve, "
        sql &= vbCrLf & " sum(tmpbilancio.ParzialeEuroConto) as ParzialeEuroConto, "
        sql &= vbCrLf & " tmpbilancio.idprogettorendiconto, "
        sql &= vbCrLf & " gruppicoge.idgruppi"

        sql &= vbCrLf & " FROM "
        sql &= vbCrLf & " progetti  "
        sql &= vbCrLf & " left JOIN  tmpbilancio"
        sql &= vbCrLf & " ON tmpbilancio.idprogettorendiconto = progetti.Id "
        sql &= vbCrLf & " left JOIN gruppicoge "
        sql &= vbCrLf & " ON tmpbilancio.idgruppocoge = gruppicoge.Idgruppo "
        sql &= vbCrLf & " left JOIN OrdineBilancio "
        sql &= vbCrLf & " ON GruppiCoGe.IDMacro = OrdineBilancio.IDMacroContiCoge"

        sql &= vbCrLf & " where "
        sql &= vbCrLf & " (gruppicoge.Idmacro=4)"
        sql &= vbCrLf & " and "
        sql &= vbCrLf & " tmpbilancio.idprogettorendiconto > 10000001 "
        sql &= vbCrLf & " And           "
        sql &= vbCrLf & "   ( "
        sql &= vbCrLf & "    (progetti.IdDateStart < " & MinoreStringaData(DataFine) & ")"
        sql &= vbCrLf & "   and "
        sql &= vbCrLf & "   (progetti.IdDateProroga > " & MaggioreStringaData(Datainizio) & " )"
        sql &= vbCrLf & "    )"

        sql &= vbCrLf & " group BY "
        sql &= vbCrLf & " gruppicoge.BudgetItem,"
        sql &= vbCrLf & " gruppicoge.Gruppi, "
        sql &= vbCrLf & " gruppicoge.Sottogruppi,"
        sql &= vbCrLf & " gruppicoge.dettagli, "
        sql &= vbCrLf & " progetti.titolobreve, "
        sql &= vbCrLf & " tmpbilancio.idprogettorendiconto, "
        sql &= vbCrLf & " gruppicoge.idgruppi"

        ' Sorting by TitoloBreve first keeps each project's rows together, which the change-of-id
        ' test in the loop depends on; idgruppi then orders the accounts within a project.
        sql &= vbCrLf & " ORDER BY "
        sql &= vbCrLf & " progetti.TitoloBreve,"
        sql &= vbCrLf & " gruppicoge.idgruppi,"
        sql &= vbCrLf & " gruppicoge.Gruppi, "
        sql &= vbCrLf & " gruppicoge.Sottogruppi,"
        sql &= vbCrLf & " gruppicoge.dettagli "

        ' From here on any runtime error jumps to errorino, which closes the recordsets and passes
        ' the error to the caller, so a failing query or cell write stops the export.
        On Error GoTo errorino
        ' rrcd1 stays open for the whole loop while rrcd2 is opened and closed inside it for each
        ' project block, so the two must stay separate recordsets.
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd1.EOF = True Then

        Else
            ' Riga 8 becomes 9 at the top of the first iteration, where the first project title
            ' goes, and i = 10 is the row of that project's first account line.
            Riga = 8
            i = Riga + 2
            Do Until rrcd1.EOF = True
                ' Every outer row first advances Riga by one; on a project change this becomes the
                ' first of the empty rows under the previous block.
                Riga = Riga + 1
                With rrcd1
                    ' First-row branch: when IsNt treats id as unset, the project title is written
                    ' in bold and id takes this row's project, so the change test below does not
                    ' fire on the same row.
                    If IsNt(id) = True Then
                        MyXl.Application.Cells(Riga, 1).Value = rrcd1("titolobreve").Value
                        MyXl.Application.Cells(Riga, 1).Font.Bold = True
                        Riga = Riga + 1
                        id = .Fields("idprogettorendiconto").Value
                    End If
                    ' Project change: id still holds the previous project, whose block is closed
                    ' here with its G–K list, totals and income rows before the new title is
                    ' written. Riga is advanced again, so with the last account on row R the block
                    ' now reaches R+2.
                    If IsNt(id) = False And Not (id = .Fields("idprogettorendiconto").Value) Then
                        Riga = Riga + 1
                        ' Right-hand list for the previous project: partitadoppia movements in the
                        ' period on groups whose idgruppi starts with A.1 and macro 1, excluding
                        ' the Id_ContoProventi account, summed as withdrawals minus deposits per
                        ' group. The NOT EXISTS clause drops every movement whose transaction,
                        ' matched on numerotransazione and idsede, also touches an opening,
                        ' closing or equity-contribution account, so whole transactions are
                        ' excluded, not single lines.
                        sql = " SELECT"
                        sql &= vbCrLf & " gruppicoge.idgruppi,"
                        sql &= vbCrLf & " gruppicoge.Gruppi, "
                        sql &= vbCrLf & " gruppicoge.Sottogruppi,"
                        sql &= vbCrLf & " gruppicoge.dettagli as Nomeconto, "
                        sql &= vbCrLf & " sum(Europrelievi-eurodepositi) as ParzialeEuroConto "
                        sql &= vbCrLf & " FROM "
                        sql &= vbCrLf & " partitadoppia "
                        sql &= vbCrLf & " INNER JOIN gruppicoge "
                        sql &= vbCrLf & " ON partitadoppia.idgruppo = gruppicoge.Idgruppo "
                        sql &= vbCrLf & " where "
                        sql &= vbCrLf & " ( gruppicoge.idgruppi like " & "'" & "A.1%" & "'" & " )"
                        sql &= vbCrLf & " and "
                        sql &= vbCrLf & " (gruppicoge.Idmacro=1)"
                        sql &= vbCrLf & " and not (partitadoppia.idconto =" & Id_ContoProventi() & " )"
                        sql &= vbCrLf & " and "
                        sql &= vbCrLf & " partitadoppia.idprogettorendiconto = " & id
                        sql &= vbCrLf & " and "
                        sql &= vbCrLf & " partitadoppia.datatransazione between  " & StringaData(Datainizio) & " and " & StringaData(DataFine)

                        sql &= vbCrLf & " and (NOT EXISTS"
                        sql &= vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
                        sql &= vbCrLf & "  WHERE"
                        sql &= vbCrLf & " (B.numerotransazione = partitadoppia.numerotransazione"
                        sql &= vbCrLf & " and B.idsede = partitadoppia.idsede)"
                        sql &= vbCrLf & " and ("

                        sql &= vbCrLf & " b.idconto = " & Id_contoApertura()
                        sql &= vbCrLf & " or"
                        sql &= vbCrLf & " b.idconto = " & Id_contoChiusuraP()
                        sql &= vbCrLf & " or"
                        sql &= vbCrLf & " b.idconto = " & Id_contoChiusuraE()
                        sql &= vbCrLf & " or"
                        sql &= vbCrLf & " b.idconto = " & Id_PatrApportoCParte()
                        sql &= vbCrLf & " or"
                        sql &= vbCrLf & " b.idconto = " & Id_PatrApportoONG()
                        sql &= vbCrLf & " or"
                        sql &= vbCrLf & " b.idconto = " & Id_PatrApportoTerzi()
                        sql &= vbCrLf & " or"
                        sql &= vbCrLf & " b.idconto = " & Id_PatrApportoPrivati()
                        sql &= vbCrLf & " or"
                        sql &= vbCrLf & " b.idconto = " & Id_PatrApportoDonor()

                        sql &= vbCrLf & "))) "
                        sql &= vbCrLf & " group BY "
                        sql &= vbCrLf & " gruppicoge.idgruppi,"
                        sql &= vbCrLf & " gruppicoge.Gruppi, "
                        sql &= vbCrLf & " gruppicoge.Sottogruppi,"
                        sql &= vbCrLf & " gruppicoge.dettagli"
                        sql &= vbCrLf & " ORDER BY "
                        sql &= vbCrLf & " gruppicoge.idgruppi,"
                        sql &= vbCrLf & " gruppicoge.Gruppi, "
                        sql &= vbCrLf & " gruppicoge.Sottogruppi,"
                        sql &= vbCrLf & " gruppicoge.dettagli,"
                        sql &= vbCrLf & " sum(europrelievi-eurodepositi) desc "
                        ' The list starts at i, the first row of the block, so it runs beside the
                        ' left-hand rows in columns G–K.
                        z = i
                        rrcd2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                        Do Until rrcd2.EOF = True
                            MyXl.Application.Cells(z, 7).Value = rrcd2("IdGruppi").Value
                            MyXl.Application.Cells(z, 8).Value = rrcd2("gruppi").Value
                            MyXl.Application.Cells(z, 9).Value = rrcd2("sottogruppi").Value
                            MyXl.Application.Cells(z, 10).Value = rrcd2("nomeconto").Value
                            MyXl.Application.Cells(z, 11).Value = rrcd2("parzialeeuroConto").Value
                            z += 1
                            rrcd2.MoveNext()
                        Loop
                        rrcd2.Close()
                        ' The block ends at whichever is longer, the left rows or the right list.
                        ' Example: left rows 10–12 put Riga at 14 after the two advances; a
                        ' four-row right list fills 10–13 and leaves z at 14, so Riga stays 14.
                        ' Six rows would leave z at 16, and Riga would become 16.
                        If z > Riga Then
                            Riga = z
                        End If
                        ' Totals go one row under the block: column E sums the left amounts and
                        ' column K the right ones over i..Riga, and row Riga+2 holds E minus K.
                        ' With i = 10 and Riga = 14 this gives =sum(E10:E14) in E15, =sum(K10:K14)
                        ' in K15 and =E15-K15 in K16.
                        Stringa = "=sum(E" & i & ":E" & Riga & ") "
                        MyXl.Application.Cells(Riga + 1, 5).Value = Stringa

                        Stringa = "=sum(K" & i & ":K" & Riga & ") "
                        MyXl.Application.Cells(Riga + 1, 11).Value = Stringa

                        ' The total label shows the numeric project id, not its title.
                        MyXl.Application.Cells(Riga + 1, 2).Value = "Totale  " & id


                        Stringa = "=E" & Riga + 1 & "-K" & Riga + 1 & " "
                        MyXl.Application.Cells(Riga + 2, 11).Value = Stringa

                        ' Rows Riga, Riga+1 and Riga+2 end up bold across columns A–L.
                        For Colonna = 1 To 12
                            MyXl.Application.Cells(Riga + 1, Colonna).Font.Bold = True
                        Next Colonna
                        For Colonna = 1 To 12
                            MyXl.Application.Cells(Riga + 2, Colonna).Font.Bold = True
                        Next Colonna

                        ' The fill colour is set through Selection, so each cell is selected
                        ' first; this relies on the sheet being written being the active one.
                        For Colonna = 1 To 12
                            MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
                            MyXl.Application.Cells(Riga, Colonna).Select()
                            MyXl.Application.Selection.Interior.ColorIndex = 36
                        Next Colonna


                        For Colonna = 1 To 12
                            MyXl.Application.Cells(Riga + 1, Colonna).Font.Bold = True
                            MyXl.Application.Cells(Riga + 1, Colonna).Select()
                            MyXl.Application.Selection.Interior.ColorIndex = 36
                        Next Colonna

                        For Colonna = 1 To 12
                            MyXl.Application.Cells(Riga + 2, Colonna).Font.Bold = True
                            MyXl.Application.Cells(Riga + 2, Colonna).Select()
                            MyXl.Application.Selection.Interior.ColorIndex = 36
                        Next Colonna


                        ' Income rows for the previous project come from movements on the
                        ' Id_ContoIntroiti or F_AvereIntroitiDonor accounts dated before DataFine.
                        ' There is no lower date bound, so they include movements before
                        ' Datainizio. Transactions touching the opening or closing accounts are
                        ' dropped, but unlike the right-hand list the equity-contribution accounts
                        ' are not in this exclusion.
                        sql = " SELECT"
                        sql &= vbCrLf & " partitadoppia.idprogettorendiconto, "
                        sql &= vbCrLf & " progetti.titolobreve as Dettagli, "
                        sql &= vbCrLf & " gruppicoge.dettagli as Nomeconto, "
                        sql &= vbCrLf & " sum(europrelievi-eurodepositi) as ParzialeEuroConto "
                        sql &= vbCrLf & " FROM "
                        sql &= vbCrLf & " partitadoppia "
                        sql &= vbCrLf & " INNER JOIN progetti "
                        sql &= vbCrLf & " ON partitadoppia.idprogettorendiconto = progetti.Id "
                        sql &= vbCrLf & " INNER JOIN gruppicoge "
                        sql &= vbCrLf & " ON partitadoppia.idgruppo = gruppicoge.Idgruppo "
                        sql &= vbCrLf & " where "
                        sql &= vbCrLf & "( partitadoppia.idconto=" & Id_ContoIntroiti() & " or partitadoppia.idconto=" & F_AvereIntroitiDonor() & ")"
                        sql &= vbCrLf & " and "
                        sql &= vbCrLf & " idprogettorendiconto = " & id
                        sql &= vbCrLf & " and "
                        sql &= vbCrLf & " datatransazione < " & MinoreStringaData(DataFine)
                        sql &= vbCrLf & " and (NOT EXISTS"
                        sql &= vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
                        sql &= vbCrLf & "  WHERE"
                        sql &= vbCrLf & " (B.NumeroTransazione = Partitadoppia.NumeroTransazione"
                        sql &= vbCrLf & " and B.idsede = Partitadoppia.idsede)"
                        sql &= vbCrLf & " and ("

                        sql &= vbCrLf & " b.idconto = " & Id_contoApertura()
                        sql &= vbCrLf & " or"
                        sql &= vbCrLf & " b.idconto = " & Id_contoChiusuraP()
                        sql &= vbCrLf & " or"
                        sql &= vbCrLf & " b.idconto = " & Id_contoChiusuraE()

                        sql &= vbCrLf & ")))  "

                        sql &= vbCrLf & " group BY "
                        sql &= vbCrLf & " partitadoppia.idprogettorendiconto, "
                        sql &= vbCrLf & " gruppicoge.dettagli,"
                        sql &= vbCrLf & " progetti.titolobreve "
                        sql &= vbCrLf & " ORDER BY "
                        sql &= vbCrLf & " progetti.titolobreve, "
                        sql &= vbCrLf & " ParzialeEuroConto desc "
                        rrcd2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                        If rrcd2.EOF = False Then
                            ' Income rows start at Riga+2, the row holding the E–K difference in
                            ' column K; they use only columns B–E, so that formula survives. They
                            ' are written after the SUM formulas, so they fall outside those
                            ' totals.
                            Riga = Riga + 2
                            Do Until rrcd2.EOF = True
                                MyXl.Application.Cells(Riga, 1).Select()
                                ' Fields 1 and 2 are Dettagli (the project title) and Nomeconto,
                                ' placed in columns B and C; field 0, the project id, is not
                                ' written.
                                For N = 1 To 2
                                    MyXl.Application.Cells(Riga, N + 1).Value = rrcd2(N).Value
                                Next
                                MyXl.Application.Cells(Riga, 4).Value = "Introiti"
                                MyXl.Application.Cells(Riga, 5).Value = rrcd2("parzialeeuroConto").Value
                                Riga = Riga + 1
                                rrcd2.MoveNext()
                            Loop


                        End If
                        rrcd2.Close()

                        ' After four rows of gap, the new project's title from the current outer
                        ' row is written and coloured across A–L, and Riga+2 becomes both the
                        ' write row and the new block start i. Continuing the example with income
                        ' on rows 16–17, Riga is 18, the title lands on 22 and the new block
                        ' starts on 24.
                        Riga = Riga + 4
                        MyXl.Application.Cells(Riga, 1).Select()
                        MyXl.Application.Cells(Riga, 1).Value = rrcd1("titolobreve").Value
                        MyXl.Application.Cells(Riga, 1).Font.Bold = True
                        ' z serves as a column counter here; it is set back to i before the next
                        ' right-hand list.
                        For z = 1 To 12
                            MyXl.Application.Cells(Riga, z).Font.Bold = True
                        Next

                        For Colonna = 1 To 12
                            MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
                            MyXl.Application.Cells(Riga, Colonna).Select()
                            MyXl.Application.Selection.Interior.ColorIndex = 36
                        Next Colonna

                        For Colonna = 1 To 12
                            MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
                            MyXl.Application.Cells(Riga, Colonna).Select()
                            MyXl.Application.Selection.Interior.ColorIndex = 36
                        Next Colonna

                        Riga = Riga + 2
                        i = Riga
                    End If
                End With
                ' Every outer row, including the first row of a new project, writes its group
                ' code, group, subgroup, detail and summed amount into A–E at Riga. id is updated
                ' afterwards, so the next row compares against this row's project.
                MyXl.Application.Cells(Riga, 1).Select()
                MyXl.Application.Cells(Riga, 1).Value = rrcd1("IdGruppi").Value
                MyXl.Application.Cells(Riga, 2).Value = rrcd1("gruppi").Value
                MyXl.Application.Cells(Riga, 3).Value = rrcd1("sottogruppi").Value
                MyXl.Application.Cells(Riga, 4).Value = rrcd1("Dettagli").Value
                MyXl.Application.Cells(Riga, 5).Value = rrcd1("parzialeeuroConto").Value
                id = rrcd1("idprogettorendiconto").Value
                rrcd1.MoveNext()
            Loop

            ' The change test fires only when a later row exists, so the last project's block is
            ' closed here. Only one advance is made, unlike the two in the loop.
            Riga = Riga + 1

            ' For the last project, the right-hand list is read from tmpbilancio, grouped per A.1%
            ' group for that project id. This query has no macro, date, account or transaction
            ' filter, unlike the partitadoppia query in the loop.
            sql = " SELECT"
            sql &= vbCrLf & " gruppicoge.idgruppi,"
            sql &= vbCrLf & " gruppicoge.Gruppi, "
            sql &= vbCrLf & " gruppicoge.Sottogruppi,"
            sql &= vbCrLf & " gruppicoge.dettagli as Nomeconto, "
            sql &= vbCrLf & " sum(tmpbilancio.ParzialeEuroConto) as ParzialeEuroConto "
            sql &= vbCrLf & " FROM "
            sql &= vbCrLf & " tmpbilancio "
            sql &= vbCrLf & " INNER JOIN gruppicoge "
            sql &= vbCrLf & " ON tmpbilancio.idgruppocoge = gruppicoge.Idgruppo "
            sql &= vbCrLf & " where "
            sql &= vbCrLf & " ( gruppicoge.idgruppi like  " & "'" & "A.1%" & "'" & " )"
            sql &= vbCrLf & " and "
            sql &= vbCrLf & " idprogettorendiconto = " & id
            sql &= vbCrLf & " group BY "
            sql &= vbCrLf & " gruppicoge.idgruppi,"
            sql &= vbCrLf & " gruppicoge.Gruppi, "
            sql &= vbCrLf & " gruppicoge.Sottogruppi,"
            sql &= vbCrLf & " gruppicoge.dettagli"
            sql &= vbCrLf & " ORDER BY "
            sql &= vbCrLf & " gruppicoge.idgruppi,"
            sql &= vbCrLf & " gruppicoge.Gruppi, "
            sql &= vbCrLf & " gruppicoge.Sottogruppi,"
            sql &= vbCrLf & " gruppicoge.dettagli,"
            sql &= vbCrLf & " ParzialeEuroConto desc "
            ' z = i places the list beside the last project's rows, as in the loop.
            z = i
            rrcd2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            Do Until rrcd2.EOF = True
                MyXl.Application.Cells(z, 7).Value = rrcd2("IdGruppi").Value
                MyXl.Application.Cells(z, 8).Value = rrcd2("gruppi").Value
                MyXl.Application.Cells(z, 9).Value = rrcd2("sottogruppi").Value
                MyXl.Application.Cells(z, 10).Value = rrcd2("nomeconto").Value
                MyXl.Application.Cells(z, 11).Value = rrcd2("parzialeeuroConto").Value
                z += 1
                rrcd2.MoveNext()
            Loop
            rrcd2.Close()
            If z > Riga Then
                Riga = z
            End If
            ' Same totals layout as in the loop: sums of E and K over i..Riga in row Riga+1, and E
            ' minus K in K of row Riga+2.
            Stringa = "=sum(E" & i & ":E" & Riga & ") "
            MyXl.Application.Cells(Riga + 1, 5).Value = Stringa

            Stringa = "=sum(K" & i & ":K" & Riga & ") "
            MyXl.Application.Cells(Riga + 1, 11).Value = Stringa

            MyXl.Application.Cells(Riga + 1, 2).Value = "Totale  " & id


            Stringa = "=E" & Riga + 1 & "-K" & Riga + 1 & " "
            MyXl.Application.Cells(Riga + 2, 11).Value = Stringa

            For Colonna = 1 To 12
                MyXl.Application.Cells(Riga + 1, Colonna).Font.Bold = True
            Next Colonna
            For Colonna = 1 To 12
                MyXl.Application.Cells(Riga + 2, Colonna).Font.Bold = True
            Next Colonna

            ' Only rows Riga+1 and Riga+2 get the fill here; row Riga is not coloured for the last
            ' block.
            For Colonna = 1 To 12
                MyXl.Application.Cells(Riga + 1, Colonna).Font.Bold = True
                MyXl.Application.Cells(Riga + 1, Colonna).Select()
                MyXl.Application.Selection.Interior.ColorIndex = 36
            Next Colonna


            For Colonna = 1 To 12
                MyXl.Application.Cells(Riga + 2, Colonna).Font.Bold = True
                MyXl.Application.Cells(Riga + 2, Colonna).Select()
                MyXl.Application.Selection.Interior.ColorIndex = 36
            Next Colonna

            ' This is the loop's income query, run for the last project id, with the same
            ' cumulative date bound and transaction exclusion.
            sql = " SELECT"
            sql &= vbCrLf & " partitadoppia.idprogettorendiconto, "
            sql &= vbCrLf & " progetti.titolobreve as Dettagli, "
            sql &= vbCrLf & " gruppicoge.dettagli as Nomeconto, "
            sql &= vbCrLf & " sum(europrelievi-eurodepositi) as ParzialeEuroConto "
            sql &= vbCrLf & " FROM "
            sql &= vbCrLf & " partitadoppia "
            sql &= vbCrLf & " INNER JOIN progetti "
            sql &= vbCrLf & " ON partitadoppia.idprogettorendiconto = progetti.Id "
            sql &= vbCrLf & " INNER JOIN gruppicoge "
            sql &= vbCrLf & " ON partitadoppia.idgruppo = gruppicoge.Idgruppo "


            sql &= vbCrLf & " where "
            sql &= vbCrLf & "( partitadoppia.idconto=" & Id_ContoIntroiti() & " or partitadoppia.idconto=" & F_AvereIntroitiDonor() & ")"

            sql &= vbCrLf & " and "
            sql &= vbCrLf & " idprogettorendiconto = " & id
            sql &= vbCrLf & " and "
            sql &= vbCrLf & " datatransazione < " & MinoreStringaData(DataFine)

            sql &= vbCrLf & " and (NOT EXISTS"
            sql &= vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
            sql &= vbCrLf & "  WHERE"
            sql &= vbCrLf & " (B.NumeroTransazione = Partitadoppia.NumeroTransazione"
            sql &= vbCrLf & " and B.idsede = Partitadoppia.idsede)"
            sql &= vbCrLf & " and ("

            sql &= vbCrLf & " b.idconto = " & Id_contoApertura()
            sql &= vbCrLf & " or"
            sql &= vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql &= vbCrLf & " or"
            sql &= vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql &= vbCrLf & ")))  "

            sql &= vbCrLf & " group BY "
            sql &= vbCrLf & " partitadoppia.idprogettorendiconto, "
            sql &= vbCrLf & " gruppicoge.dettagli,"
            sql &= vbCrLf & " progetti.titolobreve "
            sql &= vbCrLf & " ORDER BY "
            sql &= vbCrLf & " progetti.titolobreve, "
            sql &= vbCrLf & " ParzialeEuroConto desc "
            rrcd2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd2.EOF = False Then
                Riga = Riga + 2
                Do Until rrcd2.EOF = True
                    MyXl.Application.Cells(Riga, 1).Select()
                    For N = 1 To 2
                        MyXl.Application.Cells(Riga, N + 1).Value = rrcd2(N).Value
                    Next
                    MyXl.Application.Cells(Riga, 4).Value = "Introiti"
                    MyXl.Application.Cells(Riga, 5).Value = rrcd2("parzialeeuroConto").Value
                    Riga = Riga + 1
                    rrcd2.MoveNext()
                Loop


            End If
            rrcd2.Close()
            ' A final coloured bar is placed two rows below the row after the last income line.
            Riga = Riga + 2
            For Colonna = 1 To 12
                MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
                MyXl.Application.Cells(Riga, Colonna).Select()
                MyXl.Application.Selection.Interior.ColorIndex = 36
            Next Colonna
        End If

        ' Later settings override earlier ones on the same column: C is autofitted after its fixed
        ' width, D gets 40.43 after its autofit, and E ends at 20.43. F, never written, is
        ' narrowed to 1 between the left and right lists.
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

        ' From here on, errors are skipped rather than sent to errorino, so a failure on the
        ' second sheet leaves cells unwritten without stopping the method. This Resume Next stays
        ' in force until the method ends.
        On Error Resume Next
        rrcd1.Close()
        ' The writes below go through Application.Cells, which addresses the active sheet, so they
        ' land on whichever sheet FocusSheet leaves active for the name RecuperoQuoteStruttura.
        FocusSheet("RecuperoQuoteStruttura")
        ' Selecting all cells and then setting Selection.Font formats the whole sheet; the second
        ' block repeats the first and adds size 8.
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With

        ' The company header is written again, now on the second sheet, with the same rules for
        ' the optional rows 4 and 5.
        sql = "select * from datiazienda"
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd0.EOF = False Then
            MyXl.Application.Cells(1, 1).Value = rrcd0("nome").Value
            MyXl.Application.Cells(2, 1).Value = rrcd0("Via").Value
            MyXl.Application.Cells(3, 1).Value = rrcd0("cap").Value & " " & rrcd0("città").Value
            If IsNt(rrcd0("Codicefiscale").Value) = False Then
                MyXl.Application.Cells(4, 1).Value = "Codice Fiscale " & rrcd0("Codicefiscale").Value
            End If
            If IsNt(rrcd0("PartitaIva").Value) = False Then
                MyXl.Application.Cells(5, 1).Value = "Partita Iva " & rrcd0("PartitaIva").Value
            End If
        End If
        rrcd0.Close()
        ' Recovered-share list: tmpbilancio rows of the group returned by IdGruppoLeggiRecupero,
        ' summed per project and account name, ordered by project title with the largest amount
        ' first.
        sql = " SELECT"
        sql &= vbCrLf & " tmpbilancio.idprogettorendiconto, "
        sql &= vbCrLf & " progetti.titolobreve as Dettagli, "
        sql &= vbCrLf & " Nomeconto, "
        sql &= vbCrLf & " sum(tmpbilancio.ParzialeEuroConto) as ParzialeEuroConto "
        sql &= vbCrLf & " FROM "
        sql &= vbCrLf & " tmpbilancio "
        sql &= vbCrLf & " INNER JOIN progetti "
        sql &= vbCrLf & " ON tmpbilancio.idprogettorendiconto = progetti.Id "
        sql &= vbCrLf & " where tmpbilancio.idgruppocoge=" & IdGruppoLeggiRecupero()

        sql &= vbCrLf & " group BY "
        sql &= vbCrLf & " tmpbilancio.idprogettorendiconto, "
        sql &= vbCrLf & " tmpbilancio.nomeconto, "
        sql &= vbCrLf & " progetti.titolobreve "
        sql &= vbCrLf & " ORDER BY "
        sql &= vbCrLf & " progetti.titolobreve, "
        sql &= vbCrLf & " ParzialeEuroConto desc "
        On Error Resume Next
        ' rrcd1 was already closed above; under Resume Next, an error from closing it again is
        ' skipped.
        rrcd1.Close()
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' Lines start on row 7, since Riga is advanced before each write.
        Riga = 6
        If rrcd1.EOF = True Then

        Else
            IdVecchio = " "
            NomeConto = " "
            ContoOld = " "

            Do Until rrcd1.EOF = True
                With rrcd1
                    Riga = Riga + 1

                    MyXl.Application.Cells(Riga, 2).Value = rrcd1(1).Value
                    MyXl.Application.Cells(Riga, 3).Value = rrcd1(2).Value
                    ' Fields 1–3 are the title, account name and sum; the sum is negated, so the
                    ' sheet shows the opposite sign from tmpbilancio.
                    MyXl.Application.Cells(Riga, 4).Value = rrcd1(3).Value * (-1)
                    .MoveNext()
                End With
            Loop
            ' The total sits two rows below the last line and sums from D6 to the row before it.
            ' Example: three lines on rows 7–9 leave Riga at 9; it becomes 11, and D11 gets
            ' =sum(D6:D10).
            Riga = Riga + 2

            Stringa = "=sum(D6:D" & Riga - 1 & ") "
            MyXl.Application.Cells(Riga, 4).Value = Stringa


            MyXl.Application.Cells(Riga, 2).Value = "Totale  Recupero Quote struttura"

            ' i is reused as a column counter to bold the total row across A–I.
            For i = 1 To 9
                MyXl.Application.Cells(Riga, i).Font.Bold = True

            Next
            rrcd1.Close()

        End If
        ' Close_rrcd runs on both the normal path and the error path.
        Close_rrcd()

        MyXl.Application.Visible = False
        Exit Sub
errorino:
        ' Closes the recordsets and passes the error on to the caller.
        Dim errore As Exception = Err.GetException()
        ' errore is captured before this call, so the error thrown afterwards is the one that
        ' reached errorino.
        Close_rrcd()
        Throw errore

    End Sub


End Module
