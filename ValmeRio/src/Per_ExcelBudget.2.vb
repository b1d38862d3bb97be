' Builds two Excel sheets from database queries, using ADODB recordsets for the reads and Excel
' Interop for the writes. The work runs in a fixed order. RecuperoQuoteStruttura gets its bordered
' grid, then staff rows, then forecast rows appended below them, then the lookup lists.
' RecuperiCaricati then gets the same grid, the recovery rows and the same lists. A single
' recordset, rrcd1, is reopened for every query, so each read has to finish before the next Open.
' Rig and Col hold the write position for the whole procedure, and some sections carry on from
' where the previous one left Rig. Errors are reported through errori up to the end of the
' recovery rows and are ignored silently after that.
Imports Microsoft.Office.Interop.Excel
Imports Excel = Microsoft.Office.Interop.Excel
Imports ADODB

Partial Module Per_ExcelBudget

    ''' <summary>
    ''' Fills RecuperoQuoteStruttura with staff rows for AnnoPrev, or for the year before when
    ''' AnnoPrev has none. It then writes forecast rows and lookup lists there, and fills
    ''' RecuperiCaricati with loaded recovery rows and the same lists. Each filter is added only
    ''' when IsNt returns False for its argument.
    ''' </summary>
    Public Sub EsportaRecuperi(ByRef AnnoPrev As Integer, ByRef C_Progetto As Double, ByRef C_Sede As Double)

        ' From here any runtime error jumps to errori. The later repeats of this statement install
        ' the same handler again, so they do not change how errors are handled.
        On Error GoTo errori

        ' With Excel visible, the user can watch each cell being filled and selected while the
        ' export runs.
        MyXl.Application.Visible = True

        ' The borders and rows below are written through Application.Cells and
        ' Application.Selection, which act on whichever sheet is active in Excel at that moment.
        FocusSheet("RecuperoQuoteStruttura")

        ' Selects every cell of the active sheet; the narrower range selected next replaces this
        ' selection before any border is set.
        MyXl.Application.Cells.Select()

        ' Every cell edge in A7:AD500 gets a thin continuous border and diagonals are removed. The
        ' With blocks below act on Application.Selection, so they depend on this Select.
        xlSheet.Range("A7:AD500").Select()


        ' Setting xlNone on both diagonals clears any diagonal lines already in the range, so only
        ' the straight borders set below remain.
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlDiagonalDown)
            .LineStyle = Excel.Constants.xlNone
        End With

        With MyXl.Application.Selection.Borders(XlBordersIndex.xlDiagonalUp)
            .LineStyle = Excel.Constants.xlNone
        End With

        ' The four edge blocks outline the whole range, and the two inside blocks draw the lines
        ' between neighbouring cells. All six use the same style, colour index, tint and weight.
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

        ' Without the inside vertical and horizontal borders, only the outer rectangle of A7:AD500
        ' would be drawn and the cells inside would have no separating lines.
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

        ' Rig and Col are shared by every step of this procedure; each section sets them before it
        ' writes, and some sections continue from the values an earlier one left.
        Col = 2 : Rig = 1

        ' B1 receives CaricaValore's result for the office id C_Sede.
        MyXl.Application.Cells(Rig, Col).Value() = CaricaValore("elencosedi", "città", "idsede", C_Sede)

        On Error GoTo errori
        ' Each fragment is prefixed with vbCrLf, so the SQL text spans several lines; the breaks
        ' act only as whitespace. Contact, account, office and currency are inner joins, so a
        ' Personale row missing any of them is not returned. The function description comes
        ' through a left join and can be Null.
        sql = "SELECT     "
        sql = sql & vbCrLf & " contatti.Badge, "
        sql = sql & vbCrLf & " contatti.NomeSocietà, "
        sql = sql & vbCrLf & " conti.ContoReport,"
        sql = sql & vbCrLf & " conti.NomeConto, "
        sql = sql & vbCrLf & " elencosedi.Città, "
        sql = sql & vbCrLf & " Personale.Datastart, "
        sql = sql & vbCrLf & " Personale.DataFine, "
        sql = sql & vbCrLf & " Personale.Anno,"
        sql = sql & vbCrLf & " Personale.Importo,"
        sql = sql & vbCrLf & "  Personale.Mese1,"
        sql = sql & vbCrLf & "  Personale.Mese2,"
        sql = sql & vbCrLf & "  Personale.Mese3,"
        sql = sql & vbCrLf & "  Personale.Mese4,"
        sql = sql & vbCrLf & "  Personale.Mese5,"
        sql = sql & vbCrLf & "  Personale.Mese6,"
        sql = sql & vbCrLf & "  Personale.Mese7,"
        sql = sql & vbCrLf & "  Personale.Mese8,"
        sql = sql & vbCrLf & "  Personale.Mese9,"
        sql = sql & vbCrLf & "  Personale.Mese10,"
        sql = sql & vbCrLf & "  Personale.Mese11,"
        sql = sql & vbCrLf & "  Personale.Mese12,"
        sql = sql & vbCrLf & " valute.Descrizione, "
        sql = sql & vbCrLf & " Personale.DurataContratto, "
        sql = sql & vbCrLf & " Personale.Giorni, "
        sql = sql & vbCrLf & " Personale.ImportoNetto, "
        sql = sql & vbCrLf & " Personale.tasso, DescrizioneFunzione"
        sql = sql & vbCrLf & " FROM         Personale "
        sql = sql & vbCrLf & " INNER JOIN"
        sql = sql & vbCrLf & "                       contatti ON Personale.idContatto = contatti.IdContatto "
        sql = sql & vbCrLf & " INNER JOIN"
        sql = sql & vbCrLf & "                       conti ON Personale.idConto = conti.IdConto "
        sql = sql & vbCrLf & " INNER JOIN"
        sql = sql & vbCrLf & "                       elencosedi ON Personale.idsede = elencosedi.IdSede "
        sql = sql & vbCrLf & " INNER JOIN"
        sql = sql & vbCrLf & "                      valute ON Personale.idValuta = valute.Id"
        sql = sql & vbCrLf & " left JOIN"
        sql = sql & vbCrLf & "                       funzione ON Personale.IdFunzione = funzione.IdFunzione"
        sql = sql & vbCrLf & "  where     personale.Idprogetto= 10000001"

        ' The base query already contains "where", so InStr finds it and the year filter is joined
        ' with " and ". The uno label is reached only when the base clause is absent.
        If Not IsNt(AnnoPrev) Then
            ' InStr returns the 1-based position of the first match, or 0 when there is none, so
            ' any non-zero result means the text "where" already occurs somewhere in sql.
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo uno
            End If
            sql = sql & vbCrLf & " and "
uno:
            ' AnnoPrev is an Integer, so for example 2024 appends "personale.anno =2024" after the
            ' " and " added just above.
            sql = sql & vbCrLf & "  personale.anno =" & AnnoPrev
        End If

        ' When C_Sede passes the IsNt test, the office filter is wrapped in parentheses and joined
        ' with " and ", because the where clause is already present at this point.
        If Not IsNt(C_Sede) Then
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo uno1
            End If
            sql = sql & vbCrLf & " and "
uno1:
            sql = sql & vbCrLf & "    ( "
            ' C_Sede is a Double concatenated into the SQL text; a whole value such as 12 gives
            ' "12".
            sql = sql & vbCrLf & "       personale.IdSede = " & C_Sede
            sql = sql & vbCrLf & "    )"
        End If
        If Not IsNt(C_Progetto) Then
            ' This clause begins with "and" without looking for a where, so it relies on the where
            ' clause of the base query. It keeps only staff whose contact has a
            ' ProgettiDettaglioRecuperi row for project C_Progetto.
            sql = sql & vbCrLf & "  and exists (SELECT     IdProgetto FROM   ProgettiDettaglioRecuperi"
            sql = sql & vbCrLf & "  where"
            ' C_Progetto is a Double concatenated as text; a whole value such as 42 gives
            ' "Idprogetto=42" inside the subquery.
            sql = sql & vbCrLf & "  ProgettiDettaglioRecuperi.Idprogetto=" & C_Progetto
            sql = sql & vbCrLf & "  and "
            ' The subquery is correlated on the contact id, so the EXISTS test is evaluated for
            ' each staff row. The IdProgetto it selects only has to exist; its value is not
            ' compared.
            sql = sql & vbCrLf & "  ProgettiDettaglioRecuperi.Idcontatto=personale.idcontatto"
            sql = sql & vbCrLf & " )"
        End If
        ' The sort groups rows by badge, company, account and office, and puts start dates in
        ' ascending order within each group, so one person's contracts appear in date order.
        sql = sql & vbCrLf & " ORDER BY"
        sql = sql & vbCrLf & " contatti.Badge, "
        sql = sql & vbCrLf & " contatti.NomeSocietà, "
        sql = sql & vbCrLf & " conti.ContoReport,"
        sql = sql & vbCrLf & " conti.NomeConto, "
        sql = sql & vbCrLf & " elencosedi.Città, "
        sql = sql & vbCrLf & " Personale.Datastart "

        On Error GoTo errori

        ' Right after Open, EOF is True exactly when the query matched no rows. The test below
        ' relies on that to choose between this result and the previous-year query.
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' With no staff rows for AnnoPrev, the export jumps to saltaup and repeats the query for
        ' AnnoPrev - 1. rrcd1 is closed first because ADODB raises an error when Open is called on
        ' an already open recordset.
        If rrcd1.EOF Then
            rrcd1.Close()
            GoTo saltaup
        End If

        ' Data rows start at row 7, the first row of the bordered grid.
        Rig = 6
        rrD = 0

        ' Each record fills one sheet row. Rig is advanced before any write, so the first record
        ' lands on row 7, and with N records the loop ends with Rig = 6 + N. For example, three
        ' records fill rows 7 to 9 and leave Rig at 9.
        Do While Not rrcd1.EOF

            On Error GoTo errori
            i = 0 : Col = 0

            Rig = Rig + 1
            Col = Col + 1

            ' Moves the active cell to the first cell of the row being written; the values
            ' themselves are set through Cells, not through the selection.
            MyXl.Application.Cells(Rig, Col).Select()

            ' Columns 1 to 6 take, in order, the report account, account name, badge, company,
            ' function description and currency description.
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("ContoReport").Value

            Col = Col + 1

            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("nomeconto").Value

            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("Badge").Value
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("nomesocietà").Value
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("DescrizioneFunzione").Value
            Col = Col + 1
            ' The query selects only valute.Descrizione under that name, so "descrizione" here is
            ' the currency text. It is written again in column 14.
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("descrizione").Value

            ' Column 9 repeats DescrizioneFunzione, already written to column 5.
            Col = 9
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("DescrizioneFunzione").Value

            ' Col jumps straight from 6 to 9 and then to 10, so this loop never writes columns 7
            ' and 8, and whatever the sheet holds there stays.
            Col = 10
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("Città").Value
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("DataStart").Value
            ' Dates are clamped to AnnoPrev: a start of 15/03/2022 with AnnoPrev 2023 shows as
            ' 01/01/2023. The literal is parsed as day/month/year, which needs a culture with that
            ' order. A Null date makes CDate fail and goes to errori. The clamped value is written
            ' as a string.
            If CDate(rrcd1("DataStart").Value) < CDate("01/01/" & AnnoPrev) Then
                MyXl.Application.Cells(Rig, Col).Value() = "01/01/" & AnnoPrev
            End If
            Col = Col + 1

            ' End dates are clamped the same way: with AnnoPrev 2024, an end of 30/06/2025 shows
            ' as 31/12/2024. A date inside the year is written as the recordset value, not as
            ' text.
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("DataFine").Value
            If CDate(rrcd1("DataFine").Value) > CDate("31/12/" & AnnoPrev) Then
                MyXl.Application.Cells(Rig, Col).Value() = "31/12/" & AnnoPrev
            End If
            Col = Col + 1

            ' Column 13 takes the net amount and 14 the currency. Months start at column 15 and
            ' step by two, so Mese1..Mese12 land in columns 15, 17, ..., 37. The columns between
            ' them are left as the sheet has them.
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("ImportoNetto").Value
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("descrizione").Value
            Col = Col + 1

            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("mese1").Value

            ' Two increments per month keep the step at two columns, so month k goes to column 13
            ' + 2k: Mese1 to 15, Mese6 to 25, Mese12 to 37.
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("mese2").Value

            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("mese3").Value

            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("mese4").Value
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("Mese5").Value
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("Mese6").Value
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("Mese7").Value
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("Mese8").Value
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("Mese9").Value
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("Mese10").Value
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("Mese11").Value
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("Mese12").Value
            ' MoveNext is the only step that ends the loop; EOF becomes True after the last record
            ' has been written.
            rrcd1.MoveNext()
        Loop
        Close_rrcd()
        ' Jumping to salta skips the previous-year query, so only one of the two staff queries
        ' ever writes to the sheet in a run.
        GoTo salta
' Same column list, joins and filters as the first staff query, except that the year is AnnoPrev -
' 1.
saltaup:
        ' The columns are listed in a different order from the first query. Every field is read by
        ' name, so the order has no effect on the loop below.
        sql = "SELECT     "
        sql = sql & vbCrLf & " contatti.Badge, "
        sql = sql & vbCrLf & " contatti.NomeSocietà, "
        sql = sql & vbCrLf & " conti.ContoReport,"
        sql = sql & vbCrLf & " conti.NomeConto, "
        sql = sql & vbCrLf & " elencosedi.Città, "
        sql = sql & vbCrLf & " Personale.Datastart, "
        sql = sql & vbCrLf & " Personale.DataFine, "
        sql = sql & vbCrLf & " valute.Descrizione, "
        sql = sql & vbCrLf & " Personale.DurataContratto, "
        sql = sql & vbCrLf & " Personale.Giorni, "
        sql = sql & vbCrLf & " Personale.ImportoNetto, "
        sql = sql & vbCrLf & " Personale.Anno,"
        sql = sql & vbCrLf & " Personale.Importo,"
        sql = sql & vbCrLf & "  Personale.Mese1,"
        sql = sql & vbCrLf & "  Personale.Mese2,"
        sql = sql & vbCrLf & "  Personale.Mese3,"
        sql = sql & vbCrLf & "  Personale.Mese4,"
        sql = sql & vbCrLf & "  Personale.Mese5,"
        sql = sql & vbCrLf & "  Personale.Mese6,"
        sql = sql & vbCrLf & "  Personale.Mese7,"
        sql = sql & vbCrLf & "  Personale.Mese8,"
        sql = sql & vbCrLf & "  Personale.Mese9,"
        sql = sql & vbCrLf & "  Personale.Mese10,"
        sql = sql & vbCrLf & "  Personale.Mese11,"
        sql = sql & vbCrLf & "  Personale.Mese12,"
        sql = sql & vbCrLf & " Personale.tasso, descrizionefunzione"
        sql = sql & vbCrLf & " FROM         Personale "
        sql = sql & vbCrLf & " INNER JOIN"
        sql = sql & vbCrLf & "                       contatti ON Personale.idContatto = contatti.IdContatto "
        sql = sql & vbCrLf & " INNER JOIN"
        sql = sql & vbCrLf & "                       conti ON Personale.idConto = conti.IdConto "
        sql = sql & vbCrLf & " INNER JOIN"
        sql = sql & vbCrLf & "                       elencosedi ON Personale.idsede = elencosedi.IdSede "
        sql = sql & vbCrLf & " INNER JOIN"
        sql = sql & vbCrLf & "                      valute ON Personale.idValuta = valute.Id"
        sql = sql & vbCrLf & " left JOIN"
        sql = sql & vbCrLf & "                       funzione ON Personale.IdFunzione = funzione.IdFunzione"

        ' Only the year filter differs from the first query; the base where and the office and
        ' project filters are appended in the same way.
        sql = sql & vbCrLf & "  where     personale.Idprogetto= 10000001"
        If Not IsNt(AnnoPrev) Then
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo due
            End If
            sql = sql & vbCrLf & " and "
due:
            ' For example, AnnoPrev 2024 reads the 2023 rows.
            sql = sql & vbCrLf & "  personale.anno =" & AnnoPrev - 1
        End If

        If Not IsNt(C_Sede) Then
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo due1
            End If
            sql = sql & vbCrLf & " and "
due1:
            sql = sql & vbCrLf & "    ( "
            sql = sql & vbCrLf & "       personale.IdSede = " & C_Sede
            sql = sql & vbCrLf & "    )"
        End If
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & "  and exists (SELECT     IdProgetto FROM   ProgettiDettaglioRecuperi"
            sql = sql & vbCrLf & "  where"
            sql = sql & vbCrLf & "  ProgettiDettaglioRecuperi.Idprogetto=" & C_Progetto
            sql = sql & vbCrLf & "  and "
            sql = sql & vbCrLf & "  ProgettiDettaglioRecuperi.Idcontatto=personale.idcontatto"
            sql = sql & vbCrLf & " )"
        End If
        sql = sql & vbCrLf & " ORDER BY"
        sql = sql & vbCrLf & " contatti.Badge, "
        sql = sql & vbCrLf & " contatti.NomeSocietà, "
        sql = sql & vbCrLf & " conti.ContoReport,"
        sql = sql & vbCrLf & " conti.NomeConto, "
        sql = sql & vbCrLf & " elencosedi.Città, "
        sql = sql & vbCrLf & "Personale.Datastart "

        ' This path has no EOF check. If AnnoPrev - 1 also has no rows, the loop below does not
        ' run and Rig stays at 6, so the forecast rows start at row 7.
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' The first loop never ran on this path, so the position is set again to start the staff
        ' rows at row 7.
        Rig = 6
        rrD = 0

        Do While Not rrcd1.EOF

            On Error GoTo errori
            i = 0 : Col = 0

            Rig = Rig + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Select()

            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("ContoReport").Value

            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("nomeconto").Value

            Col = Col + 1
            ' Columns 1 to 5 are filled in the same order as in the first loop.
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("Badge").Value
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("nomesocietà").Value
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("DescrizioneFunzione").Value
            ' Unlike the first loop, column 6 gets no currency here; it goes only to column 14.
            Col = 9
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("DescrizioneFunzione").Value

            Col = 10
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("Città").Value
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("DataStart").Value
            ' Clamping uses the year that was queried, AnnoPrev - 1. A 2023 row exported for
            ' AnnoPrev 2024 with start 01/03/2022 shows 01/01/2023.
            If CDate(rrcd1("DataStart").Value) < CDate("01/01/" & (AnnoPrev - 1)) Then
                MyXl.Application.Cells(Rig, Col).Value() = "01/01/" & (AnnoPrev - 1)
            End If
            Col = Col + 1

            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("DataFine").Value
            ' For example, with AnnoPrev 2024 an end of 31/03/2024 shows as 31/12/2023, the last
            ' day of the year that was queried.
            If CDate(rrcd1("DataFine").Value) > CDate("31/12/" & (AnnoPrev - 1)) Then
                MyXl.Application.Cells(Rig, Col).Value() = "31/12/" & (AnnoPrev - 1)
            End If
            Col = Col + 1

            ' As in the first loop, column 13 takes the net amount, column 14 the currency, and
            ' the months follow from column 15.
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("ImportoNetto").Value
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("descrizione").Value
            Col = Col + 1


            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("mese1").Value

            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("mese2").Value

            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("mese3").Value

            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("mese4").Value
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("Mese5").Value
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("Mese6").Value
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("Mese7").Value
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("Mese8").Value
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("Mese9").Value
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("Mese10").Value
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("Mese11").Value
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("Mese12").Value
            rrcd1.MoveNext()
        Loop
        ' After closing, execution falls through to salta, the same point the first path reaches
        ' through its GoTo.
        Close_rrcd()


salta:
        'Mesi
        sql = "SELECT  "
        sql = sql & vbCrLf & " PrevisionaleAnno.ANNO,"
        sql = sql & vbCrLf & " conti.ContoReport, "
        sql = sql & vbCrLf & " conti.NomeConto, "
        sql = sql & vbCrLf & " valute.Descrizione,"
        sql = sql & vbCrLf & " PrevisionaleAnno.Tasso, "
        sql = sql & vbCrLf & " PrevisionaleAnno.Mese1 "
        sql = sql & vbCrLf & " , PrevisionaleAnno.Mese2 "
        sql = sql & vbCrLf & " , PrevisionaleAnno.Mese3 "
        sql = sql & vbCrLf & " , PrevisionaleAnno.Mese4 "
        sql = sql & vbCrLf & " , PrevisionaleAnno.Mese5 "
        sql = sql & vbCrLf & " , PrevisionaleAnno.Mese6 "
        sql = sql & vbCrLf & " , PrevisionaleAnno.Mese7 "
        sql = sql & vbCrLf & " , PrevisionaleAnno.Mese8 "
        sql = sql & vbCrLf & " , PrevisionaleAnno.Mese9 "
        sql = sql & vbCrLf & " , PrevisionaleAnno.Mese10 "
        sql = sql & vbCrLf & " , PrevisionaleAnno.Mese11 "
        sql = sql & vbCrLf & " , PrevisionaleAnno.Mese12, "
        sql = sql & vbCrLf & " PrevisionaleAnno.IdRisorsa, "
        sql = sql & vbCrLf & " PrevisionaleAnno.IdProposta,"
        sql = sql & vbCrLf & " elencosedi.Città"
        sql = sql & vbCrLf & " FROM     elencosedi"
        sql = sql & vbCrLf & " INNER JOIN"
        sql = sql & vbCrLf & "            conti "
        sql = sql & vbCrLf & " INNER JOIN"
        sql = sql & vbCrLf & "            PrevisionaleAnno ON conti.IdConto = PrevisionaleAnno.IdConto "
        sql = sql & vbCrLf & " INNER JOIN"
        ' The trailing ON belongs to the first join. elencosedi joins the nested
        ' conti/PrevisionaleAnno/valute group on idsedecompetenza, while conti links to
        ' PrevisionaleAnno through IdConto.
        sql = sql & vbCrLf & "            valute ON PrevisionaleAnno.IdValuta = valute.Id ON elencosedi.IdSede = PrevisionaleAnno.idsedecompetenza"
        sql = sql & vbCrLf & " where   (PrevisionaleAnno.IdProposta = 10000001)"
        If Not IsNt(AnnoPrev) Then
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo tre
            End If
            sql = sql & vbCrLf & " and "
tre:
            ' For example, AnnoPrev 2024 appends "PrevisionaleAnno.anno = 2024"; the forecast year
            ' is not shifted, even when the staff rows came from AnnoPrev - 1.
            sql = sql & vbCrLf & " PrevisionaleAnno.anno = " & AnnoPrev
        End If
        If Not IsNt(C_Progetto) Then
            ' This clause starts with "and" and relies on the where in the base query. Both this
            ' clause and the base filter restrict IdProposta.
            sql = sql & vbCrLf & "  and (PrevisionaleAnno.IdProposta=" & C_Progetto
            sql = sql & vbCrLf & " )"

        End If

        ' The office filter compares C_Sede with idsedecompetenza, the same column the join uses
        ' to reach elencosedi, not with an IdSede column.
        If Not IsNt(C_Sede) Then
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo tre1
            End If
            sql = sql & vbCrLf & " and "
tre1:
            sql = sql & vbCrLf & "    ( "
            sql = sql & vbCrLf & "     PrevisionaleAnno.idsedecompetenza= " & C_Sede
            sql = sql & vbCrLf & "    )"
        End If

        ' IdRisorsa = 1 is always applied, whatever the parameters.
        If InStr(1, sql, "where") <> 0 Then
        Else
            sql = sql & vbCrLf & " where "
            GoTo tre2
        End If
        sql = sql & vbCrLf & " and "
tre2:
        sql = sql & vbCrLf & " ( PrevisionaleAnno.IdRisorsa = 1) "

        ' The forecast rows are sorted by account and then office, with no person-level ordering,
        ' because no contact data is selected.
        sql = sql & vbCrLf & " ORDER BY"
        sql = sql & vbCrLf & " conti.ContoReport,"
        sql = sql & vbCrLf & " conti.NomeConto, "
        sql = sql & vbCrLf & " elencosedi.Città"

        On Error GoTo errori
        ' The forecast filters follow a different order from the staff queries: year, then
        ' project, then office, then the fixed IdRisorsa condition.
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' Writing continues on the row after the last staff row of the same sheet.
        rrD = 0

        ' For example, with 5 staff rows Rig is 11 on entry, so the first forecast goes to row 12
        ' and each further one goes to the next row.
        Do While Not rrcd1.EOF

            i = 0 : Col = 0

            Rig = Rig + 1
            Col = Col + 1
            ' Columns 1 and 2 take the report account and the account name, which lines the
            ' forecasts up under the staff accounts.
            MyXl.Application.Cells(Rig, Col).Select()
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("ContoReport").Value

            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("nomeconto").Value

            ' Columns 3 to 5 are not written. Column 6 gets the currency description, as in the
            ' staff rows, and column 14 gets it again.
            Col = Col + 1
            Col = Col + 1
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("descrizione").Value
            ' Columns 7 to 9 are skipped. Columns 11 to 13 are never written for forecasts, so
            ' they get no dates and no net amount.
            Col = 10
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("Città").Value


            Col = 14
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("descrizione").Value
            Col = Col + 1


            ' The months use the same columns 15 to 37 as the staff rows, so forecast and staff
            ' monthly values appear in the same columns.
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("mese1").Value

            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("mese2").Value

            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("mese3").Value

            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("mese4").Value
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("Mese5").Value
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("Mese6").Value
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("Mese7").Value
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("Mese8").Value
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("Mese9").Value
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("Mese10").Value
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("Mese11").Value
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("Mese12").Value
            rrcd1.MoveNext()
        Loop
        Close_rrcd()

        ' Lookup lists start at row 8: offices in column 42, currencies in 43, open projects in
        ' 44. CopyFromRecordset writes one row per record with no header. The address is built
        ' from Lettera(Col) followed by the row number.
        With rrcd1
            ' CopyFromRecordset starts at the record that is current after Open, which is the
            ' first one, and writes one row per office from the start cell downward. Close then
            ' leaves rrcd1 ready for the next list.
            .Open("select Città from elencosedi order by città", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Rig = 8
            Col = 42

            Stringa = Lettera(Col)
            Stringa = Stringa & Rig
            ' CopyFromRecordset is called on the range itself, so where it writes does not depend
            ' on this Activate; Activate only moves the active cell.
            MyXl.Application.Range(Stringa).Activate()

            MyXl.Application.Range(Stringa).CopyFromRecordset(rrcd1)

            .Close()

        End With

        With rrcd1
            ' The currency list uses the same start row as the offices, in the next column, sorted
            ' by description.
            .Open("select Descrizione from valute order by descrizione", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Rig = 8
            Col = 43

            Stringa = Lettera(Col)
            Stringa = Stringa & Rig
            MyXl.Application.Range(Stringa).Activate()

            MyXl.Application.Range(Stringa).CopyFromRecordset(rrcd1)

            .Close()

        End With


        With rrcd1
            ' Only projects whose chiuso is not 1 are listed. A Null chiuso makes "not chiuso = 1"
            ' unknown in SQL, so those projects are left out as well.
            .Open("select titolobreve from progetti where not chiuso = 1 order by titolobreve", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Rig = 8
            Col = 44

            Stringa = Lettera(Col)
            Stringa = Stringa & Rig
            MyXl.Application.Range(Stringa).Activate()

            MyXl.Application.Range(Stringa).CopyFromRecordset(rrcd1)

            .Close()

        End With
        ' Fixed list in column 41, rows 8 to 11, next to the database lists.
        Rig = 8
        Col = 41

        MyXl.Application.Cells(Rig, Col).Select()

        ' Rig goes 8, 9, 10 and 11 for the four labels, the rows where the database lists also
        ' begin.
        MyXl.Application.Cells(Rig, Col).Value() = "Cash"
        Rig = Rig + 1
        MyXl.Application.Cells(Rig, Col).Value() = "Partner o Altri"

        Rig = Rig + 1
        MyXl.Application.Cells(Rig, Col).Value() = "Forfait"

        Rig = Rig + 1
        MyXl.Application.Cells(Rig, Col).Value() = "Recuperi"

        ' Puts the active cell back on A1 before the export moves to the second sheet.
        Rig = 1
        Col = 1
        MyXl.Application.Cells(Rig, Col).Select()

        ' The same grid, lookup lists and fixed list are built on RecuperiCaricati.
        FocusSheet("RecuperiCaricati")

        MyXl.Application.Cells.Select()

        ' The selection-based border blocks below again act on the sheet made active just above.
        xlSheet.Range("A7:AD500").Select()


        With MyXl.Application.Selection.Borders(XlBordersIndex.xlDiagonalDown)
            .LineStyle = Excel.Constants.xlNone
        End With

        With MyXl.Application.Selection.Borders(XlBordersIndex.xlDiagonalUp)
            .LineStyle = Excel.Constants.xlNone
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
        ' Recoveries come from ProgettiDettaglioRecuperi through left joins, so a row with no
        ' matching currency, account, contact, office or project still appears, with empty cells.
        ' Only year and office filter this query; C_Progetto is not used.
        sql = "SELECT     "
        sql = sql & vbCrLf & " Cong.ContoReport, "
        sql = sql & vbCrLf & " Cong.NomeConto, "
        sql = sql & vbCrLf & " contatti.Badge, "
        sql = sql & vbCrLf & " contatti.NomeSocietà, "
        sql = sql & vbCrLf & " progetti.TitoloBreve, "
        sql = sql & vbCrLf & " ProgettiDettaglioRecuperi.Descrizione, "
        sql = sql & vbCrLf & " elencosedi.Città, "
        sql = sql & vbCrLf & "  ProgettiDettagliorecuperi.Mese1,"
        sql = sql & vbCrLf & "  ProgettiDettagliorecuperi.Mese2,"
        sql = sql & vbCrLf & "  ProgettiDettagliorecuperi.Mese3,"
        sql = sql & vbCrLf & "  ProgettiDettagliorecuperi.Mese4,"
        sql = sql & vbCrLf & "  ProgettiDettagliorecuperi.Mese5,"
        sql = sql & vbCrLf & "  ProgettiDettagliorecuperi.Mese6,"
        sql = sql & vbCrLf & "  ProgettiDettagliorecuperi.Mese7,"
        sql = sql & vbCrLf & "  ProgettiDettagliorecuperi.Mese8,"
        sql = sql & vbCrLf & "  ProgettiDettagliorecuperi.Mese9,"
        sql = sql & vbCrLf & "  ProgettiDettagliorecuperi.Mese10,"
        sql = sql & vbCrLf & "  ProgettiDettagliorecuperi.Mese11,"
        sql = sql & vbCrLf & "  ProgettiDettagliorecuperi.Mese12,"
        sql = sql & vbCrLf & " ProgettiDettaglioRecuperi.dataInizio, "
        sql = sql & vbCrLf & " ProgettiDettaglioRecuperi.dataFine, "
        sql = sql & vbCrLf & " ProgettiDettaglioRecuperi.ValMensile, "
        sql = sql & vbCrLf & " ProgettiDettaglioRecuperi.EuroMensile, "
        sql = sql & vbCrLf & " ProgettiDettaglioRecuperi.Valore, "
        sql = sql & vbCrLf & " ProgettiDettaglioRecuperi.Euro,"
        sql = sql & vbCrLf & " ProgettiDettaglioRecuperi.Anno,"
        ' VOng comes from IdValutaOrigine and VProg from IdValuta, so each recovery row can carry
        ' two currencies, which are written to two different columns.
        sql = sql & vbCrLf & " VOng.Descrizione AS VOng, "
        sql = sql & vbCrLf & " V_1.Descrizione AS VProg, "
        ' Accounts and currencies are joined twice, so the project-side ones are aliased. The
        ' unaliased names the loop reads ("ContoReport", "NomeConto", "descrizione") are Cong's
        ' account and the recovery's own description.
        sql = sql & vbCrLf & " C.ContoReport AS CRProg, "
        sql = sql & vbCrLf & " C.NomeConto AS NomeContoProg,"
        sql = sql & vbCrLf & " ProgettiDettaglioRecuperi.IdProgetto"
        sql = sql & vbCrLf & " FROM          ProgettiDettaglioRecuperi "
        sql = sql & vbCrLf & " Left JOIN     valute AS VOng ON  ProgettiDettaglioRecuperi.IdValutaOrigine = VOng.Id "
        sql = sql & vbCrLf & " Left JOIN"
        sql = sql & vbCrLf & "                        valute AS V_1 ON  ProgettiDettaglioRecuperi.IdValuta = V_1.Id "
        sql = sql & vbCrLf & " Left JOIN"
        sql = sql & vbCrLf & "                        conti AS Cong ON  ProgettiDettaglioRecuperi.IdContoOng = Cong.IdConto "
        sql = sql & vbCrLf & " Left JOIN"
        sql = sql & vbCrLf & "                        conti AS C ON  ProgettiDettaglioRecuperi.IdContoProgetto = C.IdConto"
        ' LEFT OUTER JOIN means the same as the Left JOIN used for the other tables.
        sql = sql & vbCrLf & " LEFT OUTER JOIN"
        sql = sql & vbCrLf & "                        contatti ON  ProgettiDettaglioRecuperi.idContatto =  contatti.IdContatto "
        sql = sql & vbCrLf & " Left JOIN"
        sql = sql & vbCrLf & "                        elencosedi ON  ProgettiDettaglioRecuperi.IdSede =  elencosedi.IdSede "
        sql = sql & vbCrLf & " Left JOIN"
        sql = sql & vbCrLf & "                        progetti ON  ProgettiDettaglioRecuperi.IdProgetto =  progetti.ID"
        ' This query has no base where, so the first filter that applies adds it and the next one
        ' joins with " and ".
        If Not IsNt(AnnoPrev) Then
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo quattro
            End If
            sql = sql & vbCrLf & " and "
quattro:
            ' With AnnoPrev 2024 and an office of 12, the text ends in "where
            ' ProgettiDettaglioRecuperi.Anno= 2024 and ( ProgettiDettaglioRecuperi.IdSede = 12 )".
            ' If only the office filter applies, that filter adds the where.
            sql = sql & vbCrLf & "  ProgettiDettaglioRecuperi.Anno= " & AnnoPrev
        End If
        If Not IsNt(C_Sede) Then
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo quattro1
            End If
            sql = sql & vbCrLf & " and "
quattro1:
            sql = sql & vbCrLf & "    ( "
            sql = sql & vbCrLf & "       ProgettiDettaglioRecuperi.IdSede = " & C_Sede
            sql = sql & vbCrLf & "    )"
        End If

        ' The sort starts with the origin account and contact, then office, project title, project
        ' account and the two currencies.
        sql = sql & vbCrLf & " ORDER BY"
        sql = sql & vbCrLf & " Cong.ContoReport, "
        sql = sql & vbCrLf & " Cong.NomeConto, "
        sql = sql & vbCrLf & " contatti.Badge, "
        sql = sql & vbCrLf & " contatti.NomeSocietà, "
        sql = sql & vbCrLf & " elencosedi.Città, "
        sql = sql & vbCrLf & " progetti.TitoloBreve, "
        sql = sql & vbCrLf & " C.ContoReport, "
        sql = sql & vbCrLf & " C.NomeConto ,"
        sql = sql & vbCrLf & " VOng.Descrizione, "
        sql = sql & vbCrLf & " V_1.Descrizione "

        On Error GoTo errori

        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' Recovery rows start at row 7 of this sheet, whatever row the first sheet reached.
        Rig = 6
        rrD = 0

        ' One record fills one row, from row 7 downward, with Rig advanced before each row as in
        ' the staff loops.
        Do While Not rrcd1.EOF

            i = 0 : Col = 0

            Rig = Rig + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Select()

            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("ContoReport").Value

            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("nomeconto").Value

            Col = Col + 1
            ' Columns 3 and 4 take badge and company; with the left join to contatti, both can be
            ' Null for a recovery that has no contact.
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("Badge").Value
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("nomesocietà").Value
            ' Column 5 is left empty; columns 6 to 12 follow, and column 13 is skipped before the
            ' project currency.
            Col = Col + 1
            Col = Col + 1
            ' Column 6 takes the origin currency, then columns 7 to 9 take the project title, the
            ' project report account and the recovery description.
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("VOng").Value
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("titolobreve").Value
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("CRProg").Value
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("descrizione").Value
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("Città").Value
            Col = Col + 1
            ' Unlike the staff rows, the start and end dates in columns 11 and 12 are written
            ' without clamping to AnnoPrev.
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("DataInizio").Value
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("DataFine").Value


            Col = 14
            ' Column 14 takes the project-side currency, VProg, so the months from column 15
            ' follow the same layout as on the first sheet.
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("VProg").Value
            Col = Col + 1

            ' Months are written at columns 15, 17, ..., 37, as on RecuperoQuoteStruttura.
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("mese1").Value

            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("mese2").Value

            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("mese3").Value

            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("mese4").Value
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("Mese5").Value
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("Mese6").Value
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("Mese7").Value
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("Mese8").Value
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("Mese9").Value
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("Mese10").Value
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("Mese11").Value
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value() = rrcd1("Mese12").Value
            rrcd1.MoveNext()
        Loop
        ' This is the last query whose errors reach errori; the lists below are read from the same
        ' rrcd1 afterwards.
        Close_rrcd()
        ' From here on, errors are skipped silently instead of reaching errori.
        On Error Resume Next

        ' Rig still holds the last recovery row here, so these four labels go into column 28 from
        ' that row down. With no recovery rows, Rig is 6 and they fill rows 6 to 9.
        Col = 28
        MyXl.Application.Cells(Rig, Col).Select()
        MyXl.Application.Cells(Rig, Col).Value() = "Cash"

        Rig = Rig + 1
        MyXl.Application.Cells(Rig, Col).Value() = "Partner o Altri"

        Rig = Rig + 1
        MyXl.Application.Cells(Rig, Col).Value() = "Forfait"

        Rig = Rig + 1
        MyXl.Application.Cells(Rig, Col).Value() = "Recuperi"

        ' Under Resume Next, a failing Open or copy here produces no message, and the next list is
        ' still attempted.
        With rrcd1
            .Open("select Città from elencosedi order by città", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Rig = 8
            Col = 42

            Stringa = Lettera(Col)
            Stringa = Stringa & Rig
            MyXl.Application.Range(Stringa).Activate()

            MyXl.Application.Range(Stringa).CopyFromRecordset(rrcd1)

            .Close()

        End With

        With rrcd1
            ' The currency list goes to column 43 from row 8, as on the first sheet.
            .Open("select descrizione from valute order by descrizione", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Rig = 8
            Col = 43

            Stringa = Lettera(Col)
            Stringa = Stringa & Rig
            MyXl.Application.Range(Stringa).Activate()

            MyXl.Application.Range(Stringa).CopyFromRecordset(rrcd1)

            .Close()

        End With

        With rrcd1
            ' This uses the same filter and sort as the project list on the first sheet, so both
            ' sheets get the same titles.
            .Open("select TitoloBreve from progetti where not chiuso = 1 order by titolobreve", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Rig = 8
            Col = 44

            Stringa = Lettera(Col)
            Stringa = Stringa & Rig
            MyXl.Application.Range(Stringa).Activate()

            MyXl.Application.Range(Stringa).CopyFromRecordset(rrcd1)

            .Close()

        End With

        ' The same four labels also go to column 41, rows 8 to 11, matching the first sheet's
        ' fixed list.
        Rig = 8
        Col = 41

        MyXl.Application.Cells(Rig, Col).Select()

        MyXl.Application.Cells(Rig, Col).Value() = "Cash"
        Rig = Rig + 1
        MyXl.Application.Cells(Rig, Col).Value() = "Partner o Altri"

        Rig = Rig + 1
        MyXl.Application.Cells(Rig, Col).Value() = "Forfait"

        Rig = Rig + 1
        MyXl.Application.Cells(Rig, Col).Value() = "Recuperi"

        ' The active cell is left on A1 of RecuperiCaricati, the sheet the user sees when the
        ' export ends.
        Rig = 1
        Col = 1
        MyXl.Application.Cells(Rig, Col).Select()

        ' Exit Sub stops normal flow here, so errori runs only when an error jumps to it.
        Exit Sub
' Each error shows its message and resumes at the statement after the one that failed, so the
' export carries on. An error inside a loop can show its message once per record.
errori:
        MsgBox(Err.Description)
        Resume Next

    End Sub


End Module
