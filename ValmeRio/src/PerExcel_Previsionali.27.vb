' Fills three worksheets of an open Excel workbook for one forecast year: Expat and LocalStaff
' with staff rows read through ADO, and BudgetLines with per-account project budgets. Each sheet
' is chosen with FocusSheet, and then SQL text is built in the shared sql variable. That text is
' filtered on the shared Id_sede and on AnnoPrev, and then handed to ExportRsetInXls together with
' a starting cell. For both staff sheets the shared recordset rrcd1 is opened four times in turn,
' copying city, currency, project and function lists into columns 42 to 45 from row 2, and each
' Open has to follow a Close. Every step runs under one error handler that reports the error and
' carries on with the next statement.
Imports ADODB
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel.Constants

Partial Module PerExcel_Previsionali
    ''' <summary>
    ''' Builds the whole export for one year. The site filter comes from the shared Id_sede and the
    ''' year from AnnoPrev. Rig, Col, sql and ApriDbSede.Stringa are shared scratch values that each
    ''' step overwrites, so no step can rely on what an earlier step left in them.
    ''' </summary>
    Public Sub ExpStaff(ByRef C_Sede As Double, ByRef C_Progetto As Double, ByRef AnnoPrev As Integer, ByRef C_tipo As Double)
        ' Any runtime error from here on jumps to err_Esporta. That handler reports the error and
        ' resumes at the statement after the one that failed.
        On Error GoTo err_Esporta
        ' The Cells and Range calls below go through MyXl.Application, so they act on whichever
        ' sheet is active once FocusSheet has run.
        FocusSheet("Expat")
        MyXl.Application.Visible = True
        ' When IsNt reports Id_sede, Id_sede is set to 0 before the city lookup. The later IsNt
        ' tests on Id_sede see this new value, not the original one.
        If IsNt(Id_sede) Then Id_sede = 0
        Col = 2
        Rig = 1
        ' Row 1, column 2 receives what CaricaValore returns for the elencosedi table, città
        ' column and idsede key Id_sede. It sits above the rows that are exported from A4.
        MyXl.Application.Cells(Rig, Col).Value = CaricaValore("elencosedi", "città", "idsede", Id_sede)
        ' The select list holds contact identity fields, descriptions from the lookup joins, and
        ' the Personale pay, dates, year, cancellation and twelve Mese/Spese pairs.
        sql = " SELECT     "
        sql += ControlChars.NewLine & " contatti.Badge, "
        sql += ControlChars.NewLine & " contatti.nomesocietà, "
        sql += ControlChars.NewLine & " F.DescrizioneFunzione, "
        sql += ControlChars.NewLine & " T.TipoContributo, "
        sql += ControlChars.NewLine & " P.TitoloBreve, "
        sql += ControlChars.NewLine & " C.ContoReport,"
        sql += ControlChars.NewLine & " E.Città, "
        sql += ControlChars.NewLine & " V.Descrizione, "
        sql += ControlChars.NewLine & " Personale.Salario,"
        sql += ControlChars.NewLine & " Personale.Diaria, "
        sql += ControlChars.NewLine & " Personale.Datastart, "
        sql += ControlChars.NewLine & " Personale.DataFine, "
        sql += ControlChars.NewLine & " Personale.DataContratto, "
        sql += ControlChars.NewLine & " Personale.Anno,"
        sql += ControlChars.NewLine & " Personale.Annullamento,"
        sql += ControlChars.NewLine & "  Personale.Mese1,Spese1,"
        sql += ControlChars.NewLine & "  Personale.Mese2,Spese2,"
        sql += ControlChars.NewLine & "  Personale.Mese3,Spese3,"
        sql += ControlChars.NewLine & "  Personale.Mese4,Spese4,"
        sql += ControlChars.NewLine & "  Personale.Mese5,Spese5,"
        sql += ControlChars.NewLine & "  Personale.Mese6,Spese6,"
        sql += ControlChars.NewLine & "  Personale.Mese7,Spese7,"
        sql += ControlChars.NewLine & "  Personale.Mese8,Spese8,"
        sql += ControlChars.NewLine & "  Personale.Mese9,Spese9,"
        sql += ControlChars.NewLine & "  Personale.Mese10,Spese10,"
        sql += ControlChars.NewLine & "  Personale.Mese11,Spese11,"
        sql += ControlChars.NewLine & "  Personale.Mese12,Spese12"
        sql += ControlChars.NewLine & " FROM         contatti "
        ' Every join is LEFT OUTER, so a contact with no Personale row is still returned. Its
        ' Personale-derived columns, and all the lookup columns joined through Personale, come
        ' back null.
        sql += ControlChars.NewLine & "                 LEFT OUTER JOIN    Personale ON Personale.idContatto = contatti.IdContatto "
        sql += ControlChars.NewLine & "                 LEFT OUTER JOIN    funzione AS F ON F.IdFunzione = Personale.IdFunzione"
        sql += ControlChars.NewLine & "                 LEFT OUTER JOIN    progetti AS P ON P.Id = Personale.Idprogetto"
        sql += ControlChars.NewLine & "                 LEFT OUTER JOIN    elencosedi AS E ON e.Idsede = Personale.Idsede"
        sql += ControlChars.NewLine & "                 LEFT OUTER JOIN    tipocontributo AS T ON T.IdTipoContributo = Personale.IdTipoContributo"
        sql += ControlChars.NewLine & "                 LEFT OUTER JOIN    conti AS C ON C.IdConto = Personale.idConto"
        sql += ControlChars.NewLine & "                 LEFT OUTER JOIN    valute AS V ON V.Id = Personale.idValuta"
        sql += ControlChars.NewLine & " "
        ' Only contacts whose IdTipoAnagrafica is 3, 4, 19 or 5 go to Expat, while LocalStaff
        ' below uses 7 alone. The outer parentheses group the ORs so that every AND clause
        ' appended later applies to all four values.
        sql += ControlChars.NewLine & " WHERE (     (contatti.IdTipoAnagrafica = 3) OR"
        sql += ControlChars.NewLine & "                       (contatti.IdTipoAnagrafica = 4) OR"
        sql += ControlChars.NewLine & "                       (contatti.IdTipoAnagrafica = 19) OR"
        sql += ControlChars.NewLine & "                       (contatti.IdTipoAnagrafica = 5))"
        sql += ControlChars.NewLine & " "
        ' A contact matches the site if its own IdSede, its Personale idsede, or a contattisedi
        ' link equals Id_sede. The parentheses built here keep these three alternatives as one
        ' condition next to the type filter.
        If Not IsNt(Id_sede) Then
            sql += ControlChars.NewLine & "  and   ( "
            sql += ControlChars.NewLine & "       ((contatti.IdSede = " & Id_sede & ") OR"
            sql += ControlChars.NewLine & "                       (Personale.idsede = " & Id_sede & "))"
            sql += ControlChars.NewLine & "  or exists (select idcontatto from contattisedi where "
            sql += ControlChars.NewLine & "              idcontatto= contatti.idcontatto and idsede = " & Id_sede & ")"
            sql += ControlChars.NewLine & "         )"
        End If
        ' Keeps Personale rows whose year is AnnoPrev, plus contacts with no Personale row at all.
        ' For example, a contact with rows only for other years is dropped, while a contact with
        ' none stays, with null pay and month columns.
        If Not IsNt(AnnoPrev) Then
            sql += ControlChars.NewLine & " and ((personale.anno =" & AnnoPrev & ")"
            sql += ControlChars.NewLine & "  or not exists (select idcontatto from personale where "
            sql += ControlChars.NewLine & "              idcontatto= contatti.idcontatto )"
            sql += ControlChars.NewLine & ")"
        End If
        ' Grouping on every selected column with no aggregate returns each distinct combination
        ' once, as DISTINCT would. This list has to match the SELECT list, because SQL requires
        ' every non-aggregated selected column to appear in GROUP BY.
        sql += ControlChars.NewLine & " GROUP BY"
        sql += ControlChars.NewLine & " contatti.Badge, "
        sql += ControlChars.NewLine & " contatti.nomesocietà, "
        sql += ControlChars.NewLine & " F.DescrizioneFunzione, "
        sql += ControlChars.NewLine & " T.TipoContributo, "
        sql += ControlChars.NewLine & " P.TitoloBreve, "
        sql += ControlChars.NewLine & " C.ContoReport,"
        sql += ControlChars.NewLine & " E.Città, "
        sql += ControlChars.NewLine & " V.Descrizione, "
        sql += ControlChars.NewLine & " Personale.Salario,"
        sql += ControlChars.NewLine & " Personale.Diaria, "
        sql += ControlChars.NewLine & " Personale.Datastart, "
        sql += ControlChars.NewLine & " Personale.DataFine, "
        sql += ControlChars.NewLine & " Personale.DataContratto, "
        sql += ControlChars.NewLine & " Personale.Anno,"
        sql += ControlChars.NewLine & " Personale.Annullamento,"
        sql += ControlChars.NewLine & "  Personale.Mese1,Spese1,"
        sql += ControlChars.NewLine & "  Personale.Mese2,Spese2,"
        sql += ControlChars.NewLine & "  Personale.Mese3,Spese3,"
        sql += ControlChars.NewLine & "  Personale.Mese4,Spese4,"
        sql += ControlChars.NewLine & "  Personale.Mese5,Spese5,"
        sql += ControlChars.NewLine & "  Personale.Mese6,Spese6,"
        sql += ControlChars.NewLine & "  Personale.Mese7,Spese7,"
        sql += ControlChars.NewLine & "  Personale.Mese8,Spese8,"
        sql += ControlChars.NewLine & "  Personale.Mese9,Spese9,"
        sql += ControlChars.NewLine & "  Personale.Mese10,Spese10,"
        sql += ControlChars.NewLine & "  Personale.Mese11,Spese11,"
        sql += ControlChars.NewLine & "  Personale.Mese12,Spese12"

        ' ExportRsetInXls receives the query with A4 as its starting cell. This query has no ORDER
        ' BY, so the database decides the row order.
        ExportRsetInXls("A4", sql)
        'apre e mette in funzione il recordset

        rrcd1.Open("select città from elencosedi order by città", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' MoveLast followed by MoveFirst leaves the cursor on the first record. CopyFromRecordset
        ' copies from the current record onward, so this positioning sets where the city list
        ' starts.
        rrcd1.MoveLast()
        rrcd1.MoveFirst()

        ' Lettera(Col) with "2" appended gives the address that Range receives, and the sorted
        ' city list goes down from there. The next three lists use columns 43, 44 and 45 in the
        ' same way, each starting at row 2.
        Rig = 2
        Col = 42
        ApriDbSede.Stringa = Lettera(Col)
        ApriDbSede.Stringa = ApriDbSede.Stringa & "2"
        MyXl.Application.Range(ApriDbSede.Stringa).Activate()
        MyXl.Application.Range(ApriDbSede.Stringa).CopyFromRecordset(rrcd1)

        ' rrcd1 is reused for every list, and ADO will not Open a recordset that is already open.
        ' Each Close therefore has to come before the next Open.
        rrcd1.Close()

        ' Currency descriptions, sorted, go into column 43. They match the V.Descrizione values
        ' that the staff query exports.
        rrcd1.Open("select descrizione from valute order by descrizione", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Rig = 2
        Col = 43
        ApriDbSede.Stringa = Lettera(Col)
        ApriDbSede.Stringa = ApriDbSede.Stringa & "2"
        MyXl.Application.Range(ApriDbSede.Stringa).Activate()
        MyXl.Application.Range(ApriDbSede.Stringa).CopyFromRecordset(rrcd1)

        rrcd1.Close()

        ' Project id 10000001 is listed whatever its chiuso and Idsede. Any other project needs
        ' chiuso = 0 and, when the site filter is added, the chosen Idsede. The year condition
        ' after the closing parentheses applies to both cases.
        sql = "SELECT TitoloBreve FROM PROGETTI"
        sql += ControlChars.NewLine & " where "
        sql += ControlChars.NewLine & " (id = 10000001 or (chiuso =0  "
        If Not IsNt(Id_sede) Then
            sql += ControlChars.NewLine & "  and Idsede=" & Id_sede
        End If
        sql += ControlChars.NewLine & " )"
        sql += ControlChars.NewLine & " )"
        ' AnnoPrev = N appends N - 1, so projects whose IdDateProroga falls in year N or later
        ' pass. Without AnnoPrev, the current year minus one is used, which keeps projects running
        ' into this year or later.
        sql += ControlChars.NewLine & "  and year(IdDateProroga) >"
        If IsNt(AnnoPrev) Then
            sql += CStr(Year(Today) - 1)
        Else
            sql += CStr(AnnoPrev - 1)
        End If
        sql += ControlChars.NewLine & " order by titolobreve"

        ' The sorted project titles go into column 44, matching the P.TitoloBreve values in the
        ' staff rows.
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Rig = 2
        Col = 44
        ApriDbSede.Stringa = Lettera(Col)
        ApriDbSede.Stringa = ApriDbSede.Stringa & "2"
        MyXl.Application.Range(ApriDbSede.Stringa).Activate()
        MyXl.Application.Range(ApriDbSede.Stringa).CopyFromRecordset(rrcd1)

        rrcd1.Close()

        ' Function descriptions, sorted, go into column 45, matching F.DescrizioneFunzione in the
        ' staff rows.
        rrcd1.Open("select descrizionefunzione from funzione order by DescrizioneFunzione", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Rig = 2
        Col = 45
        ApriDbSede.Stringa = Lettera(Col)
        ApriDbSede.Stringa = ApriDbSede.Stringa & "2"
        MyXl.Application.Range(ApriDbSede.Stringa).Activate()
        MyXl.Application.Range(ApriDbSede.Stringa).CopyFromRecordset(rrcd1)

        rrcd1.Close()

        ' Leaves B1 selected on Expat before the next sheet is brought forward.
        MyXl.Application.Cells(1, 2).Select()

        ' LocalStaff repeats the Expat steps. The differences are the single contact type and the
        ' added ORDER BY, and its lookup lists use the same columns, 42 to 45.
        FocusSheet("LocalStaff")
        MyXl.Application.Visible = True
        ' Repeats the reset, so the city header and the filters below see the same Id_sede
        ' handling as Expat.
        If IsNt(Id_sede) Then Id_sede = 0
        Col = 2
        Rig = 1
        MyXl.Application.Cells(Rig, Col).Value = CaricaValore("elencosedi", "città", "idsede", Id_sede)
        sql = " SELECT     "
        sql += ControlChars.NewLine & " contatti.Badge, "
        sql += ControlChars.NewLine & " contatti.nomesocietà, "
        sql += ControlChars.NewLine & " F.DescrizioneFunzione, "
        sql += ControlChars.NewLine & " T.TipoContributo, "
        sql += ControlChars.NewLine & " P.TitoloBreve, "
        sql += ControlChars.NewLine & " C.ContoReport,"
        sql += ControlChars.NewLine & " E.Città, "
        sql += ControlChars.NewLine & " V.Descrizione, "
        sql += ControlChars.NewLine & " Personale.Salario,"
        sql += ControlChars.NewLine & " Personale.Diaria, "
        sql += ControlChars.NewLine & " Personale.Datastart, "
        sql += ControlChars.NewLine & " Personale.DataFine, "
        sql += ControlChars.NewLine & " Personale.DataContratto, "
        sql += ControlChars.NewLine & " Personale.Anno,"
        sql += ControlChars.NewLine & " Personale.Annullamento,"
        sql += ControlChars.NewLine & "  Personale.Mese1,Spese1,"
        sql += ControlChars.NewLine & "  Personale.Mese2,Spese2,"
        sql += ControlChars.NewLine & "  Personale.Mese3,Spese3,"
        sql += ControlChars.NewLine & "  Personale.Mese4,Spese4,"
        sql += ControlChars.NewLine & "  Personale.Mese5,Spese5,"
        sql += ControlChars.NewLine & "  Personale.Mese6,Spese6,"
        sql += ControlChars.NewLine & "  Personale.Mese7,Spese7,"
        sql += ControlChars.NewLine & "  Personale.Mese8,Spese8,"
        sql += ControlChars.NewLine & "  Personale.Mese9,Spese9,"
        sql += ControlChars.NewLine & "  Personale.Mese10,Spese10,"
        sql += ControlChars.NewLine & "  Personale.Mese11,Spese11,"
        sql += ControlChars.NewLine & "  Personale.Mese12,Spese12"
        sql += ControlChars.NewLine & " FROM         contatti "
        sql += ControlChars.NewLine & "                 LEFT OUTER JOIN    Personale ON Personale.idContatto = contatti.IdContatto "
        sql += ControlChars.NewLine & "                 LEFT OUTER JOIN    funzione AS F ON F.IdFunzione = Personale.IdFunzione"
        sql += ControlChars.NewLine & "                 LEFT OUTER JOIN    progetti AS P ON P.Id = Personale.Idprogetto"
        sql += ControlChars.NewLine & "                 LEFT OUTER JOIN    elencosedi AS E ON e.Idsede = Personale.Idsede"
        sql += ControlChars.NewLine & "                 LEFT OUTER JOIN    tipocontributo AS T ON T.IdTipoContributo = Personale.IdTipoContributo"
        sql += ControlChars.NewLine & "                 LEFT OUTER JOIN    conti AS C ON C.IdConto = Personale.idConto"
        sql += ControlChars.NewLine & "                 LEFT OUTER JOIN    valute AS V ON V.Id = Personale.idValuta"
        sql += ControlChars.NewLine & " "
        sql += ControlChars.NewLine & " WHERE     "
        ' Only contacts with IdTipoAnagrafica 7 appear on this sheet.
        sql += ControlChars.NewLine & "       (contatti.IdTipoAnagrafica = 7) "
        If Not IsNt(Id_sede) Then
            sql += ControlChars.NewLine & "  and   ( "
            sql += ControlChars.NewLine & "       ((contatti.IdSede = " & Id_sede & ") OR"
            sql += ControlChars.NewLine & "                       (Personale.idsede = " & Id_sede & "))"
            sql += ControlChars.NewLine & "  or exists (select idcontatto from contattisedi where "
            sql += ControlChars.NewLine & "              idcontatto= contatti.idcontatto and contattisedi.idsede = " & Id_sede & ")"
            sql += ControlChars.NewLine & "         )"
        End If
        ' Uses the same year rule as Expat: rows of year AnnoPrev, or contacts without any
        ' Personale row.
        If Not IsNt(AnnoPrev) Then
            sql += ControlChars.NewLine & " and ((personale.anno =" & AnnoPrev & ")"
            sql += ControlChars.NewLine & "  or not exists (select idcontatto from personale where "
            sql += ControlChars.NewLine & "              idcontatto= contatti.idcontatto )"
            sql += ControlChars.NewLine & ")"
        End If
        ' Grouping makes each row distinct. The ORDER BY then sorts by badge, company name and the
        ' six lookup descriptions, and rows that tie on all eight keep the database's order.
        sql += ControlChars.NewLine & " GROUP BY"
        sql += ControlChars.NewLine & " contatti.Badge, "
        sql += ControlChars.NewLine & " contatti.nomesocietà, "
        sql += ControlChars.NewLine & " F.DescrizioneFunzione, "
        sql += ControlChars.NewLine & " T.TipoContributo, "
        sql += ControlChars.NewLine & " P.TitoloBreve, "
        sql += ControlChars.NewLine & " C.ContoReport,"
        sql += ControlChars.NewLine & " E.Città, "
        sql += ControlChars.NewLine & " V.Descrizione, "
        sql += ControlChars.NewLine & " Personale.Salario,"
        sql += ControlChars.NewLine & " Personale.Diaria, "
        sql += ControlChars.NewLine & " Personale.Datastart, "
        sql += ControlChars.NewLine & " Personale.DataFine, "
        sql += ControlChars.NewLine & " Personale.DataContratto, "
        sql += ControlChars.NewLine & " Personale.Anno,"
        sql += ControlChars.NewLine & " Personale.Annullamento,"
        sql += ControlChars.NewLine & "  Personale.Mese1,Spese1,"
        sql += ControlChars.NewLine & "  Personale.Mese2,Spese2,"
        sql += ControlChars.NewLine & "  Personale.Mese3,Spese3,"
        sql += ControlChars.NewLine & "  Personale.Mese4,Spese4,"
        sql += ControlChars.NewLine & "  Personale.Mese5,Spese5,"
        sql += ControlChars.NewLine & "  Personale.Mese6,Spese6,"
        sql += ControlChars.NewLine & "  Personale.Mese7,Spese7,"
        sql += ControlChars.NewLine & "  Personale.Mese8,Spese8,"
        sql += ControlChars.NewLine & "  Personale.Mese9,Spese9,"
        sql += ControlChars.NewLine & "  Personale.Mese10,Spese10,"
        sql += ControlChars.NewLine & "  Personale.Mese11,Spese11,"
        sql += ControlChars.NewLine & "  Personale.Mese12,Spese12"
        sql += ControlChars.NewLine & " ORDER BY"
        sql += ControlChars.NewLine & " contatti.Badge, "
        sql += ControlChars.NewLine & " contatti.nomesocietà, "
        sql += ControlChars.NewLine & " F.DescrizioneFunzione, "
        sql += ControlChars.NewLine & " T.TipoContributo, "
        sql += ControlChars.NewLine & " P.TitoloBreve, "
        sql += ControlChars.NewLine & " C.ContoReport,"
        sql += ControlChars.NewLine & " E.Città, "
        sql += ControlChars.NewLine & " V.Descrizione"

        ' The export starts at A4 under the city header written in row 1, as on Expat.
        ExportRsetInXls("A4", sql)
        'apre e mette in funzione il recordset

        rrcd1.Open("select città from elencosedi order by città", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' There is no MoveLast/MoveFirst here, because a freshly opened ADO recordset already sits
        ' on its first record. Appending Rig, which is 2, gives the same address as the literal
        ' "2" used on Expat.
        Rig = 2
        Col = 42
        ApriDbSede.Stringa = Lettera(Col)
        ApriDbSede.Stringa = ApriDbSede.Stringa & Rig
        MyXl.Application.Range(ApriDbSede.Stringa).Activate()
        MyXl.Application.Range(ApriDbSede.Stringa).CopyFromRecordset(rrcd1)

        rrcd1.Close()

        rrcd1.Open("select descrizione from valute order by descrizione", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Rig = 2
        Col = 43
        ApriDbSede.Stringa = Lettera(Col)
        ApriDbSede.Stringa = ApriDbSede.Stringa & Rig
        MyXl.Application.Range(ApriDbSede.Stringa).Activate()
        MyXl.Application.Range(ApriDbSede.Stringa).CopyFromRecordset(rrcd1)

        rrcd1.Close()

        ' The project list uses the same rule as on Expat: project 10000001 or open projects of
        ' the site, limited by the year of IdDateProroga.
        sql = "SELECT Titolobreve FROM PROGETTI"
        sql += ControlChars.NewLine & " where "
        sql += ControlChars.NewLine & " (id = 10000001 or (chiuso =0  "
        If Not IsNt(Id_sede) Then
            sql += ControlChars.NewLine & "  and Idsede=" & Id_sede
        End If
        sql += ControlChars.NewLine & " )"
        sql += ControlChars.NewLine & " )"
        sql += ControlChars.NewLine & "  and year(IdDateProroga) >"
        If IsNt(AnnoPrev) Then
            sql += CStr(Year(Today) - 1)
        Else
            sql += CStr(AnnoPrev - 1)
        End If
        sql += ControlChars.NewLine & " order by titolobreve"
        ' The titles go into column 44, and rrcd1 is closed afterwards before the function list is
        ' opened.
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        Rig = 2
        Col = 44
        ApriDbSede.Stringa = Lettera(Col)
        ApriDbSede.Stringa = ApriDbSede.Stringa & Rig
        MyXl.Application.Range(ApriDbSede.Stringa).Activate()
        MyXl.Application.Range(ApriDbSede.Stringa).CopyFromRecordset(rrcd1)

        rrcd1.Close()

        rrcd1.Open("select descrizionefunzione from funzione order by DescrizioneFunzione", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Rig = 2
        Col = 45
        ApriDbSede.Stringa = Lettera(Col)
        ApriDbSede.Stringa = ApriDbSede.Stringa & Rig
        MyXl.Application.Range(ApriDbSede.Stringa).Activate()
        MyXl.Application.Range(ApriDbSede.Stringa).CopyFromRecordset(rrcd1)

        rrcd1.Close()

        ' BudgetLines is formatted first and then filled with one row per project account,
        ' starting at A2.
        FocusSheet("BudgetLines")
        ' Selects every cell and sets the interior pattern with zero tint. This resets the whole
        ' sheet's fill before the header row is styled.
        MyXl.Application.Cells.Select()
        With MyXl.Application.Selection.Interior
            .Pattern = xlBoth
            .PatternColorIndex = 0
            .TintAndShade = 0
            .PatternTintAndShade = 0
        End With
        ' Headers go in A1 to I1. The budget query at the end returns eight columns, which line up
        ' in order with headers A to H.
        xlSheet.Range("A1").Select()
        MyXl.Application.ActiveCell.FormulaR1C1 = "Progetto"
        xlSheet.Range("B1").Select()
        MyXl.Application.ActiveCell.FormulaR1C1 = "Conto"
        xlSheet.Range("C1").Select()
        MyXl.Application.ActiveCell.FormulaR1C1 = "Descrizione"
        xlSheet.Range("D1").Select()
        MyXl.Application.ActiveCell.FormulaR1C1 = "Currency"
        xlSheet.Range("E1").Select()
        MyXl.Application.ActiveCell.FormulaR1C1 = "Budget"
        xlSheet.Range("F1").Select()
        MyXl.Application.ActiveCell.FormulaR1C1 = "Months"
        xlSheet.Range("G1").Select()
        MyXl.Application.ActiveCell.FormulaR1C1 = "Start"
        xlSheet.Range("H1").Select()
        MyXl.Application.ActiveCell.FormulaR1C1 = "End"
        xlSheet.Range("I1").Select()
        MyXl.Application.ActiveCell.FormulaR1C1 = "Amount/Month"
        ' The header row gets thin continuous borders on every outer edge and inner line, and its
        ' diagonal lines are cleared.
        xlSheet.Range("A1:I1").Select()
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlDiagonalDown)
            .LineStyle = xlNone
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlDiagonalUp)
            .LineStyle = xlNone
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlEdgeLeft)
            .LineStyle = XlLineStyle.xlContinuous
            .ColorIndex = 0
            .TintAndShade = 0
            .Weight = XlBorderWeight.xlThin
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlEdgeTop)
            .LineStyle = XlLineStyle.xlContinuous
            .ColorIndex = 0
            .TintAndShade = 0
            .Weight = XlBorderWeight.xlThin
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlEdgeBottom)
            .LineStyle = XlLineStyle.xlContinuous
            .ColorIndex = 0
            .TintAndShade = 0
            .Weight = XlBorderWeight.xlThin
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlEdgeRight)
            .LineStyle = XlLineStyle.xlContinuous
            .ColorIndex = 0
            .TintAndShade = 0
            .Weight = XlBorderWeight.xlThin
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlInsideVertical)
            .LineStyle = XlLineStyle.xlContinuous
            .ColorIndex = 0
            .TintAndShade = 0
            .Weight = XlBorderWeight.xlThin
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlInsideHorizontal)
            .LineStyle = XlLineStyle.xlContinuous
            .ColorIndex = 0
            .TintAndShade = 0
            .Weight = XlBorderWeight.xlThin
        End With
        xlSheet.Range("A1:I1").Select()
        ' The header fill uses color value 65535 across A1:I1.
        xlSheet.Range("A1:I1").Interior.Color = 65535
        ' The grid borders cover A2:I1500 only, so data rows past row 1500 get no borders from
        ' this code.
        xlSheet.Range("A2:I1500").Select()

        With MyXl.Application.Selection.Borders(XlBordersIndex.xlDiagonalDown)
            .LineStyle = xlNone
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlDiagonalUp)
            .LineStyle = xlNone
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlEdgeLeft)
            .LineStyle = XlLineStyle.xlContinuous
            .ColorIndex = 0
            .TintAndShade = 0
            .Weight = XlBorderWeight.xlThin
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlEdgeTop)
            .LineStyle = XlLineStyle.xlContinuous
            .ColorIndex = 0
            .TintAndShade = 0
            .Weight = XlBorderWeight.xlThin
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlEdgeBottom)
            .LineStyle = XlLineStyle.xlContinuous
            .ColorIndex = 0
            .TintAndShade = 0
            .Weight = XlBorderWeight.xlThin
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlEdgeRight)
            .LineStyle = XlLineStyle.xlContinuous
            .ColorIndex = 0
            .TintAndShade = 0
            .Weight = XlBorderWeight.xlThin
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlInsideVertical)
            .LineStyle = XlLineStyle.xlContinuous
            .ColorIndex = 0
            .TintAndShade = 0
            .Weight = XlBorderWeight.xlThin
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlInsideHorizontal)
            .LineStyle = XlLineStyle.xlContinuous
            .ColorIndex = 0
            .TintAndShade = 0
            .Weight = XlBorderWeight.xlThin
        End With
        ' Reselects the header, applies the same borders again, and then sets a solid pattern fill
        ' with the same Color 65535 used just above.
        xlSheet.Range("A1:I1").Select()
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlDiagonalDown)
            .LineStyle = xlNone
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlDiagonalUp)
            .LineStyle = xlNone
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlEdgeLeft)
            .LineStyle = XlLineStyle.xlContinuous
            .ColorIndex = 0
            .TintAndShade = 0
            .Weight = XlBorderWeight.xlThin
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlEdgeTop)
            .LineStyle = XlLineStyle.xlContinuous
            .ColorIndex = 0
            .TintAndShade = 0
            .Weight = XlBorderWeight.xlThin
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlEdgeBottom)
            .LineStyle = XlLineStyle.xlContinuous
            .ColorIndex = 0
            .TintAndShade = 0
            .Weight = XlBorderWeight.xlThin
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlEdgeRight)
            .LineStyle = XlLineStyle.xlContinuous
            .ColorIndex = 0
            .TintAndShade = 0
            .Weight = XlBorderWeight.xlThin
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlInsideVertical)
            .LineStyle = XlLineStyle.xlContinuous
            .ColorIndex = 0
            .TintAndShade = 0
            .Weight = XlBorderWeight.xlThin
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlInsideHorizontal)
            .LineStyle = XlLineStyle.xlContinuous
            .ColorIndex = 0
            .TintAndShade = 0
            .Weight = XlBorderWeight.xlThin
        End With
        With MyXl.Application.Selection.Interior
            .Pattern = xlSolid
            .PatternColorIndex = xlAutomatic
            .Color = 65535
            .TintAndShade = 0
            .PatternTintAndShade = 0
        End With

        ' Sets fixed widths for columns A, B and C only, sized for project title, account code and
        ' account name. The other columns keep their current widths.
        MyXl.Application.Columns("A:A").Select()
        MyXl.Application.Selection.ColumnWidth = 27
        MyXl.Application.Columns("B:B").ColumnWidth = 14.43
        MyXl.Application.Columns("C:C").ColumnWidth = 34

        ' Activating C1 only moves the active cell inside the selection. The With block therefore
        ' formats all of A1:I1: centred horizontally, bottom aligned, no wrap, no merge.
        xlSheet.Range("A1:I1").Select()
        xlSheet.Range("C1").Activate()
        With MyXl.Application.Selection
            .HorizontalAlignment = xlCenter
            .VerticalAlignment = xlBottom
            .WrapText = False
            .Orientation = 0
            .AddIndent = False
            .IndentLevel = 0
            .ShrinkToFit = False
            .ReadingOrder = xlContext
            .MergeCells = False
        End With
        ' Returns one row per conti record of each project, with the project's report currency. If
        ' FirstBudget or Revisions is null, the SQL sum returns a null Budget.
        sql = "SELECT "
        sql += ControlChars.NewLine & "  progetti.TitoloBreve"
        sql += ControlChars.NewLine & " , conti.ContoReport"
        sql += ControlChars.NewLine & " , conti.NomeConto"
        sql += ControlChars.NewLine & " , valute.Descrizione"
        sql += ControlChars.NewLine & " , conti.FirstBudget + conti.Revisions AS Budget"
        ' DATEDIFF with m counts the month boundaries crossed, and adding 1 makes the count
        ' inclusive. For example, January to March of the same year gives 2 + 1 = 3, and a start
        ' and end in the same month gives 0 + 1 = 1.
        sql += ControlChars.NewLine & " , DATEDIFF(m, progetti.IdDateStart, progetti.IdDateProroga) + 1 AS Mesi"
        sql += ControlChars.NewLine & " , progetti.IdDateStart"
        sql += ControlChars.NewLine & " , progetti.IdDateProroga"
        ' The INNER JOINs drop projects with no accounts and any project whose IdValutaReport has
        ' no match in valute.
        sql += ControlChars.NewLine & " FROM  progetti INNER JOIN"
        sql += ControlChars.NewLine & "                conti ON progetti.ID = conti.IdProgetto INNER JOIN"
        sql += ControlChars.NewLine & "                valute ON progetti.IdValutaReport = valute.Id"
        ' AND binds tighter than OR, so the condition reads (chiuso = 0 and in the site) or
        ' (idprogetto 10000001 and idmastro 4). Accounts of that second kind are included whatever
        ' their project's chiuso or site.
        sql += ControlChars.NewLine & " where (progetti.chiuso =0  "
        If Not IsNt(Id_sede) Then
            sql += ControlChars.NewLine & "  and progetti.Idsede=" & Id_sede
        End If
        sql += ControlChars.NewLine & " or (idprogetto=10000001 and idmastro=4))"
        ' Accounts whose ContoReport ends in ".0" are left out. The year limit on IdDateProroga
        ' then applies to every row, including the 10000001 accounts.
        sql += ControlChars.NewLine & "  and not contoreport like '%.0'"
        sql += ControlChars.NewLine & "  and year(IdDateProroga) >"
        If IsNt(AnnoPrev) Then
            sql += CStr(Year(Today) - 1)
        Else
            sql += CStr(AnnoPrev - 1)
        End If
        ' Rows are sorted by project title and then account code, and written from A2 directly
        ' under the header row.
        sql += ControlChars.NewLine & " order by titolobreve, contoreport"
        ExportRsetInXls("A2", sql)
        ' Selects B1 on BudgetLines, and Close_rrcd is called before leaving.
        MyXl.Application.Cells(1, 2).Select()
        Close_rrcd()
        ' Exit Sub keeps the normal path from falling into the error handler below.
        Exit Sub
err_Esporta:
        ' Shows Err.Description in a message box. Resume Next then continues after the failing
        ' statement, so one failed query or Excel call does not stop the remaining steps, and the
        ' sheets can end up only partly filled.
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
