' Fills the active Excel sheet with a per-project cost page for the period from Datainizio to
' DataFine, then lists reversed structure-cost recoveries. The company header comes from
' datiazienda. Project cost rows come from tmpbilancio, grouped by account group, and go in
' columns A to E. Each project's A.1 account totals from partitadoppia go beside them in columns G
' to K. A project is closed off (side accounts, sum formulas, income lines and the next project's
' title) only when the ordered cost rows switch to a new project id, and the same steps are
' repeated after the loop for the last project. Riga, sql, Stringa, the rrcd0 to rrcd2 recordsets,
' cn and MyXl are not declared in this sub and serve as shared state.
Imports ADODB
Imports Microsoft.Office.Interop
Partial Module ModuleBilancioAllegati
    'gestisce la pagina Oneri su base istituzionale dell'allegato sembarabile col bilancio
    Public Sub Excel_Oneri_BI(ByRef Datainizio As Date, ByRef DataFine As Date)
        Dim NomeCampo As String = ""
        Dim NomeCampo2 As String = ""
        Dim Nomeconto As String = ""
        ' RigaConti is the next free row of the G to K account block. That block starts each
        ' project at RigaCat and grows independently of Riga, so the two blocks sit side by side.
        Dim RigaConti As Integer
        Dim Col As Integer
        ' Riga is shared state, so it is reset here. The header uses fixed rows 1 to 5, and the
        ' cost section restarts Riga at 8.
        Riga = 0
        ' Excel stays visible while the sheet is filled and is hidden again only at the normal
        ' exit.
        MyXl.Application.Visible = True
        ' Column A rows 1 to 5 get the name, street, postal code with city, and each tax code only
        ' when IsNt does not flag it. If datiazienda is empty nothing is written, but the
        ' recordset is still closed.
        sql = "select * from datiazienda"
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd0.EOF = False Then
            MyXl.Application.Cells(1, 1).Value = rrcd0.Fields("nome").Value
            MyXl.Application.Cells(2, 1).Value = rrcd0.Fields("Via").Value
            MyXl.Application.Cells(3, 1).Value = rrcd0.Fields("cap").Value & " " & rrcd0.Fields("città").Value
            If IsNt(rrcd0.Fields("Codicefiscale").Value) = False Then MyXl.Application.Cells(4, 1).Value = "Codice Fiscale " & rrcd0.Fields("Codicefiscale").Value
            If IsNt(rrcd0.Fields("PartitaIva").Value) = False Then MyXl.Application.Cells(5, 1).Value = "Partita Iva " & rrcd0.Fields("PartitaIva").Value
        End If
        rrcd0.Close()
        ' Returns one row per project and account group, summing ParzialeEuroConto from
        ' tmpbilancio. Ordering by project title first keeps each project's rows together, which
        ' the change-of-project test in the loop relies on.
        sql = " SELECT  "
        sql = sql & vbCrLf & " gruppicoge.BudgetItem,"
        sql = sql & vbCrLf & " gruppicoge.Gruppi, "
        sql = sql & vbCrLf & " gruppicoge.Sottogruppi,"
        sql = sql & vbCrLf & " gruppicoge.dettagli, "
        sql = sql & vbCrLf & " progetti.titolobreve, "
        sql = sql & vbCrLf & " sum(tmpbilancio.ParzialeEuroConto) as ParzialeEuroConto, "
        sql = sql & vbCrLf & " tmpbilancio.idprogettorendiconto, "
        sql = sql & vbCrLf & " gruppicoge.idgruppi"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " progetti  "
        sql = sql & vbCrLf & " left JOIN  tmpbilancio"
        sql = sql & vbCrLf & " ON tmpbilancio.idprogettorendiconto = progetti.Id "
        sql = sql & vbCrLf & " left JOIN gruppicoge "
        sql = sql & vbCrLf & " ON tmpbilancio.idgruppocoge = gruppicoge.Idgruppo "
        sql = sql & vbCrLf & " left JOIN OrdineBilancio "
        sql = sql & vbCrLf & " ON GruppiCoGe.IDMacro = OrdineBilancio.IDMacroContiCoge"
        sql = sql & vbCrLf & " where "
        ' This WHERE tests columns of tmpbilancio and gruppicoge, so rows with no match in those
        ' tables drop out and the LEFT JOINs act as inner joins.
        sql = sql & vbCrLf & " (gruppicoge.Idmacro=4)"
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " tmpbilancio.idprogettorendiconto > 10000001 "
        sql = sql & vbCrLf & " And           "
        sql = sql & vbCrLf & "   ( "
        ' A project is kept when it starts before the end of the period and its IdDateProroga
        ' falls after the start. So any project whose span overlaps the period appears, for
        ' example one that starts before Datainizio and is extended past DataFine.
        sql = sql & vbCrLf & "    (progetti.IdDateStart < " & MinoreStringaData(DataFine) & ")"
        sql = sql & vbCrLf & "   and "
        sql = sql & vbCrLf & "   (progetti.IdDateProroga > " & MaggioreStringaData(Datainizio) & " )"
        sql = sql & vbCrLf & "    )"
        sql = sql & vbCrLf & " group BY "
        sql = sql & vbCrLf & " gruppicoge.BudgetItem,"
        sql = sql & vbCrLf & " gruppicoge.Gruppi, "
        sql = sql & vbCrLf & " gruppicoge.Sottogruppi,"
        sql = sql & vbCrLf & " gruppicoge.dettagli, "
        sql = sql & vbCrLf & " progetti.titolobreve, "
        sql = sql & vbCrLf & " tmpbilancio.idprogettorendiconto, "
        sql = sql & vbCrLf & " gruppicoge.idgruppi"
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " progetti.TitoloBreve,"
        sql = sql & vbCrLf & " gruppicoge.idgruppi,"
        sql = sql & vbCrLf & " gruppicoge.Gruppi, "
        sql = sql & vbCrLf & " gruppicoge.Sottogruppi,"
        sql = sql & vbCrLf & " gruppicoge.dettagli "
        ' Any runtime error from here jumps to L0, which closes the recordsets and passes the
        ' error to the caller, so a failed query or cell write stops the export.
        On Error GoTo L0
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' With no cost rows at all the sub jumps to EL5, so this sheet gets only the header and
        ' column widths before the recovery section runs.
        If rrcd1.EOF Then
            GoTo EL5
        End If
        Dim RigaCat As Integer
        Dim Progetto As Integer
        Dim rs2 As ADODB.Recordset
        ' Example of the starting rows: on the first row Riga becomes 9. If IsNt flags Progetto
        ' there, the title goes on row 9 and the first cost line on row 10. That is the row
        ' RigaCat points to, so the first project's side accounts line up with its costs.
        Riga = 8
        RigaCat = Riga + 2
        While rrcd1.EOF = False
            Riga = Riga + 1
            ' rs2 refers to the same Recordset object as rrcd1, so rs2.Fields reads rrcd1's
            ' current row. The reference is released at the end of each pass.
            rs2 = rrcd1
            ' After each cost row is written, Progetto holds that row's project id. This branch
            ' runs only while IsNt flags Progetto: it prints the current title in bold and takes
            ' the project id before the change test below.
            If IsNt(Progetto) Then
                MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields("titolobreve").Value
                MyXl.Application.Cells(Riga, 1).Font.Bold = True
                Riga = Riga + 1
                Progetto = rs2.Fields("idprogettorendiconto").Value
            End If
            ' Progetto still holds the previous row's id, so a different id means the previous
            ' project has just ended. Everything in this block refers to that ended project until
            ' the new title is printed. When the branch above has just set Progetto from this same
            ' row, the ids match and nothing is closed.
            If IsNt(Progetto) = False And Not Progetto = rs2.Fields("idprogettorendiconto").Value Then
                Riga = Riga + 1
                ' Gathers the ended project's account totals: prelievi minus depositi from
                ' partitadoppia, for groups whose idgruppi starts with A.1 in macro 1. It leaves
                ' out the proventi account and keeps only transactions dated from Datainizio to
                ' DataFine.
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
                sql = sql & vbCrLf & " partitadoppia.idprogettorendiconto = " & Progetto
                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & " partitadoppia.datatransazione between  " & StringaData(Datainizio) & " and " & StringaData(DataFine)
                ' NOT EXISTS drops every line of a transaction (same NumeroTransazione and idsede)
                ' if any line uses the opening or closing accounts or one of the patrimonial
                ' contribution accounts. So such transactions never reach the totals, not even
                ' through their other legs.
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
                ' The account block restarts at RigaCat, the row of the project's first cost line,
                ' and writes IdGruppi, group, subgroup, account name and amount into columns G to
                ' K.
                RigaConti = RigaCat
                rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                While rrcd2.EOF = False
                    MyXl.Application.Cells(RigaConti, 7).Value = rrcd2.Fields("IdGruppi").Value
                    MyXl.Application.Cells(RigaConti, 8).Value = rrcd2.Fields("gruppi").Value
                    MyXl.Application.Cells(RigaConti, 9).Value = rrcd2.Fields("sottogruppi").Value
                    MyXl.Application.Cells(RigaConti, 10).Value = rrcd2.Fields("nomeconto").Value
                    MyXl.Application.Cells(RigaConti, 11).Value = rrcd2.Fields("parzialeeuroConto").Value
                    RigaConti = RigaConti + 1
                    rrcd2.MoveNext()
                End While
                rrcd2.Close()
                ' Riga becomes the lower edge of the taller block. Example: cost lines on rows 10
                ' to 14 leave Riga at 16 after the two increments. Three account lines on rows 10
                ' to 12 give RigaConti 13, so Riga stays 16. Eight account lines would give
                ' RigaConti 18 and move Riga to 18.
                If RigaConti > Riga Then Riga = RigaConti
                ' Example with RigaCat 10 and Riga 16: row 17 gets =sum(E10:E16) in E and
                ' =sum(K10:K16) in K, and row 18 gets =E17+K17 in K. Because these are formulas,
                ' the totals follow later edits to the cells, and blank rows in the range add
                ' nothing.
                Stringa = "=sum(E" & RigaCat & ":E" & Riga & ") "
                MyXl.Application.Cells(Riga + 1, 5).Value = Stringa
                Stringa = "=sum(K" & RigaCat & ":K" & Riga & ") "
                MyXl.Application.Cells(Riga + 1, 11).Value = Stringa
                ' The total label shows the numeric project id, not its title.
                MyXl.Application.Cells(Riga + 1, 2).Value = "Totale  " & Progetto
                Stringa = "=E" & Riga + 1 & "+K" & Riga + 1 & " "
                MyXl.Application.Cells(Riga + 2, 11).Value = Stringa
                For Colonna = 1 To 12
                    MyXl.Application.Cells(Riga + 1, Colonna).Font.Bold = True
                Next Colonna
                For Colonna = 1 To 12
                    MyXl.Application.Cells(Riga + 2, Colonna).Font.Bold = True
                Next Colonna
                ' Rows Riga, Riga+1 and Riga+2 get bold text and fill colour index 36. Each cell
                ' is selected in turn, so the sheet's selection moves as a side effect.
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
                ' Gathers income for the ended project: sums on the two income accounts, grouped
                ' by project title and account name. Unlike the account totals it has no start
                ' date, only datatransazione before the end of the period, so income is cumulative
                ' up to DataFine. Its NOT EXISTS excludes only opening and closing transactions.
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
                sql = sql & vbCrLf & " idprogettorendiconto = " & Progetto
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
                'Carica gli introfiti su base cassa
                rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' Income lines start at Riga+2, the row that already holds the E+K formula in
                ' column K. They fill columns B to E with title, account name, the text Introiti
                ' and the amount. When there is no income, Riga does not move here.
                If rrcd2.EOF = False Then
                    Riga = Riga + 2
                    While rrcd2.EOF = False
                        MyXl.Application.Cells(Riga, 1).Select()
                        For N = 1 To 2
                            ' Fields(1) and Fields(2) are read by position as Dettagli and
                            ' Nomeconto. Reordering the income SELECT changes what lands in
                            ' columns B and C.
                            MyXl.Application.Cells(Riga, N + 1).Value = rrcd2.Fields(N).Value
                        Next N
                        MyXl.Application.Cells(Riga, 4).Value = "Introiti"
                        MyXl.Application.Cells(Riga, 5).Value = rrcd2.Fields("parzialeeuroConto").Value
                        Riga = Riga + 1
                        rrcd2.MoveNext()
                    End While
                End If
                rrcd2.Close()
                ' The new project's title goes four rows below the last income line. rrcd1 is
                ' still on the new project's first row, so its titolobreve is the new title.
                ' Continuing the example with income on rows 18 and 19: Riga is 20, the title
                ' lands on row 24, and the new costs start on row 26, which becomes RigaCat.
                Riga = Riga + 4
                MyXl.Application.Cells(Riga, 1).Select()
                MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields("titolobreve").Value
                MyXl.Application.Cells(Riga, 1).Font.Bold = True
                For Col = 1 To 12
                    MyXl.Application.Cells(Riga, Col).Font.Bold = True
                Next Col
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
                RigaCat = Riga
            End If
            rs2 = Nothing
            MyXl.Application.Cells(Riga, 1).Select()
            ' Every cost row is written in columns A to E at Riga, including a new project's first
            ' row, which lands on the new RigaCat. Progetto then takes this row's id for the next
            ' comparison.
            MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields("IdGruppi").Value
            MyXl.Application.Cells(Riga, 2).Value = rrcd1.Fields("gruppi").Value
            MyXl.Application.Cells(Riga, 3).Value = rrcd1.Fields("sottogruppi").Value
            MyXl.Application.Cells(Riga, 4).Value = rrcd1.Fields("Dettagli").Value
            MyXl.Application.Cells(Riga, 5).Value = rrcd1.Fields("parzialeeuroConto").Value
            Progetto = rrcd1.Fields("idprogettorendiconto").Value
            rrcd1.MoveNext()
        End While
        ' The loop completes a project only when the next one begins, so the last project's
        ' accounts, totals and income are written here, with Progetto still holding its id. Its
        ' account totals use the same filters as those of the other projects.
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
        sql = sql & vbCrLf & " partitadoppia.idprogettorendiconto = " & Progetto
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
        RigaConti = RigaCat
        rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        While rrcd2.EOF = False
            MyXl.Application.Cells(RigaConti, 7).Value = rrcd2.Fields("IdGruppi").Value
            MyXl.Application.Cells(RigaConti, 8).Value = rrcd2.Fields("gruppi").Value
            MyXl.Application.Cells(RigaConti, 9).Value = rrcd2.Fields("sottogruppi").Value
            MyXl.Application.Cells(RigaConti, 10).Value = rrcd2.Fields("nomeconto").Value
            MyXl.Application.Cells(RigaConti, 11).Value = rrcd2.Fields("parzialeeuroConto").Value
            RigaConti = RigaConti + 1
            rrcd2.MoveNext()
        End While
        rrcd2.Close()
        If RigaConti > Riga Then Riga = RigaConti
        Stringa = "=sum(E" & RigaCat & ":E" & Riga & ") "
        MyXl.Application.Cells(Riga + 1, 5).Value = Stringa
        Stringa = "=sum(K" & RigaCat & ":K" & Riga & ") "
        MyXl.Application.Cells(Riga + 1, 11).Value = Stringa
        MyXl.Application.Cells(Riga + 1, 2).Value = "Totale  " & Progetto
        Stringa = "=E" & Riga + 1 & "+K" & Riga + 1 & " "
        MyXl.Application.Cells(Riga + 2, 11).Value = Stringa
        For Colonna = 1 To 12
            MyXl.Application.Cells(Riga + 1, Colonna).Font.Bold = True
        Next Colonna
        For Colonna = 1 To 12
            MyXl.Application.Cells(Riga + 2, Colonna).Font.Bold = True
        Next Colonna
        ' Unlike inside the loop, the row at Riga itself is not coloured here; only the two total
        ' rows are.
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
        sql = sql & vbCrLf & " idprogettorendiconto = " & Progetto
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
        'Carica gli introfiti su base cassa
        rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd2.EOF = False Then
            Riga = Riga + 2
            While rrcd2.EOF = False
                MyXl.Application.Cells(Riga, 1).Select()
                For N = 1 To 2
                    MyXl.Application.Cells(Riga, N + 1).Value = rrcd2.Fields(N).Value
                Next N
                MyXl.Application.Cells(Riga, 4).Value = "Introiti"
                MyXl.Application.Cells(Riga, 5).Value = rrcd2.Fields("parzialeeuroConto").Value
                Riga = Riga + 1
                rrcd2.MoveNext()
            End While
        End If
        rrcd2.Close()
        ' With no income this lands on the grand-total row itself. Otherwise it is the second row
        ' after the last income line.
        Riga = Riga + 2
        For Colonna = 1 To 12
            MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
            MyXl.Application.Cells(Riga, Colonna).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 36
        Next
' EL5 is also the direct target when the cost query returns nothing. Column F is set to width 1 as
' a narrow gap between the cost block (A to E) and the account block (G to K). Later settings win:
' D keeps 40.43 over its AutoFit, C is AutoFit after 23.29, and E ends at 20.43.
EL5:
        MyXl.Application.Columns("B:B").ColumnWidth = 27.14
        MyXl.Application.Columns("C:C").ColumnWidth = 23.29
        MyXl.Application.Columns("C:C").EntireColumn.AutoFit()
        MyXl.Application.Columns("D:D").EntireColumn.AutoFit()
        MyXl.Application.Columns("D:D").ColumnWidth = 40.43
        MyXl.Application.Columns("E:E").ColumnWidth = 23.14
        MyXl.Application.Columns("E:E").ColumnWidth = 20.43
        MyXl.Application.Columns("F:F").ColumnWidth = 1
        MyXl.Application.Columns("G:G").EntireColumn.AutoFit()
        MyXl.Application.Columns("H:H").EntireColumn.AutoFit()
        MyXl.Application.Columns("I:I").EntireColumn.AutoFit()
        MyXl.Application.Columns("J:J").EntireColumn.AutoFit()
        MyXl.Application.Columns("K:K").EntireColumn.AutoFit()
        'IMPOSTAZIONI DEL FOGLO EXCEL
        On Error Resume Next
        rrcd1.Close()
        ' After FocusSheet runs, every write goes through MyXl.Application.Cells and Selection, so
        ' it lands on whichever sheet is then active.
        FocusSheet("RecuperoQuoteStruttura")
        ' Selecting all cells lets both With blocks apply to the whole sheet. The second block
        ' repeats the first and also sets size 8.
        MyXl.Application.Cells.Select()
        xlSheet("A1").Activate()
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        'intestazione
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        ' The company header is rewritten in rows 1 to 5, so the sheet now active carries it too.
        sql = "select * from datiazienda"
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd0.EOF = False Then
            MyXl.Application.Cells(1, 1).Value = rrcd0.Fields("nome").Value
            MyXl.Application.Cells(2, 1).Value = rrcd0.Fields("Via").Value
            MyXl.Application.Cells(3, 1).Value = rrcd0.Fields("cap").Value & " " & rrcd0.Fields("città").Value
            If IsNt(rrcd0.Fields("Codicefiscale").Value) = False Then MyXl.Application.Cells(4, 1).Value = "Codice Fiscale " & rrcd0.Fields("Codicefiscale").Value
            If IsNt(rrcd0.Fields("PartitaIva").Value) = False Then MyXl.Application.Cells(5, 1).Value = "Partita Iva " & rrcd0.Fields("PartitaIva").Value
        End If
        rrcd0.Close()
        'recuper quote struttura costi rendicontati sul progetto e solo rendicontati e non no riconosciuti
        sql = " SELECT"
        ' Recovery rows: tmpbilancio lines of the group returned by IdGruppoLeggiRecupero, summed
        ' per project and account name, with the project title as Dettagli. They are ordered by
        ' title, then by amount descending.
        sql = sql & vbCrLf & " tmpbilancio.idprogettorendiconto, "
        sql = sql & vbCrLf & " progetti.titolobreve as Dettagli, "
        sql = sql & vbCrLf & " Nomeconto, "
        sql = sql & vbCrLf & " sum(tmpbilancio.ParzialeEuroConto) as ParzialeEuroConto "
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " tmpbilancio "
        sql = sql & vbCrLf & " INNER JOIN progetti "
        sql = sql & vbCrLf & " ON tmpbilancio.idprogettorendiconto = progetti.Id "
        sql = sql & vbCrLf & " where tmpbilancio.idgruppocoge=" & IdGruppoLeggiRecupero()
        sql = sql & vbCrLf & " group BY "
        sql = sql & vbCrLf & " tmpbilancio.idprogettorendiconto, "
        sql = sql & vbCrLf & " tmpbilancio.nomeconto, "
        sql = sql & vbCrLf & " progetti.titolobreve "
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " progetti.titolobreve, "
        sql = sql & vbCrLf & " ParzialeEuroConto desc "
        'stampa storno di recupero quote struttura
        On Error Resume Next
        rrcd1.Close()
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' Rows start at 7 (Riga 6 plus one). Each row gets the title in B, the account name in C
        ' and the amount with its sign reversed in D, so a recovery of 150 shows as -150.
        Riga = 6
        If rrcd1.EOF Then
        Else
            NomeCampo = " "
            NomeCampo2 = " "
            Nomeconto = " "
            While rrcd1.EOF = False
                Dim rs As ADODB.Recordset
                ' rs is the same object as rrcd1, so rs.MoveNext advances the loop. Setting rs to
                ' Nothing releases only that reference.
                rs = rrcd1
                Riga = Riga + 1
                MyXl.Application.Cells(Riga, 2).Value = rrcd1.Fields(1).Value
                MyXl.Application.Cells(Riga, 3).Value = rrcd1.Fields(2).Value
                MyXl.Application.Cells(Riga, 4).Value = rrcd1.Fields(3).Value * -1
                rs.MoveNext()
                rs = Nothing
            End While
            Riga = Riga + 2
            ' Example with three lines on rows 7 to 9: Riga ends at 9 and becomes 11, and row 11
            ' gets =sum(D6:D10). Row 6 and the gap row 10 add nothing while they are empty.
            Stringa = "=sum(D6:D" & Riga - 1 & ") "
            MyXl.Application.Cells(Riga, 4).Value = Stringa
            MyXl.Application.Cells(Riga, 2).Value = "Totale  Recupero Quote struttura"
            For Col = 1 To 9
                MyXl.Application.Cells(Riga, Col).Font.Bold = True
            Next Col
            'div recupero quote struttura
            rrcd1.Close()
        End If
        ' Close_rrcd is called on both the normal and the error exit.
        Close_rrcd()
        MyXl.Application.Visible = False
        Exit Sub
L0:
        ' Only errors raised while L0 is the active handler arrive here, that is, between opening
        ' the cost query and EL5. Err.GetException keeps the original exception, Close_rrcd runs,
        ' and that same exception is thrown to the caller. Excel is left visible on this path.
        Dim errore As Exception = Err.GetException()
        Close_rrcd()
        Throw errore
    End Sub
End Module
