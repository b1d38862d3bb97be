' Fills worksheets in the Excel workbook held by GestisciExcel with ledger rows read through ADO.
' The first sheet is filled from the query in TblInput. If the user agrees, a
' DettaglioMovimentiPatr sheet follows: first a ledger query without contact rows, then a
' per-contact query written below it. Each section puts a project header in rows 1 to 6, takes its
' row 7 titles from the recordset's column names, and writes detail rows from row 9 on. On each
' change of a key field the current group gets a SUM row and a new coloured header row, and every
' total row number is kept in Cella for a final grand-total formula. The routine works on shared
' state (cn, rrcd0, TblInput, sql, NomeContabilità, S_Unione, Stringa_Unione) and returns with
' TblInput and the caller's Stringa overwritten.
Partial Module Per_excel_mastri
    ''' <summary>
    ''' Stringa comes in as the name of the first sheet to fill; being ByRef, it goes back to the
    ''' caller holding the last text assigned to it here. DateArray must reach index 19, and also
    ''' index N_Interim - 1, which the second sheet's reporting period reads. DataInizio and
    ''' DataFine default to midnight of the base date, and the ledger queries add their date
    ''' conditions only when IsNothing.IsNt reports both as set.
    ''' </summary>
    Public Sub Crea_Excel_Selezione _
                (ByRef Stringa As String,
                ByRef N_revisione As Integer,
                ByRef N_Interim As Integer,
                ByRef DateArray() As Date,
                Optional ByRef DataInizio As Date = #12:00:00 AM#,
                Optional ByRef DataFine As Date = #12:00:00 AM#)

        'qui creo l'excel per i mastrini


        'Apro il file excel di Input
        Dim Cella(500) As Integer
        NumeroLivelli = 0
        Dim riga As Short
        Dim c As Short
        Dim F As Short
        Dim N As Short
        Dim Ind As Short
        Dim C_ind As Short
        Dim N_rowcos, rowcos As Short
        Dim PerIlTotale As Short
        ' nCelle is the next free slot in Cella, which stores the sheet row of every subtotal so
        ' the grand total can refer to them. It stops growing at 500, the last index of Cella, so
        ' from then on each new subtotal row is written to slot 500.
        Dim nCelle As Integer
        Dim ii As Integer
        Dim N_col As Integer
        Dim cSpese As Integer
        ' Col_tot_costo holds the row of the last group header or total line. The next SUM formula
        ' starts on the row just below it.
        Dim Col_tot_costo As Integer
        Dim xxx As Double
        Dim Somma_avere As Decimal
        Dim nomeprogetto As String
        Dim appoggio_descr As String
        Dim Tabccd As String
        Dim Cod_conto As String
        Dim ValuteProgetti As String
        Dim app_prog As Double

        C_ind = 0
        c = 0
        Dim Adorc33 As New ADODB.Recordset
        N_col = 0
        N_rowcos = 0
        rowcos = 0
        PerIlTotale = 0
        N_col = 0
        Col_tot_costo = 0
        xxx = 0
        cSpese = 0
        ii = 0

        ' Excel stays visible while the first sheet is written and is hidden again just before the
        ' question about the second sheet.
        GestisciExcel.MyXl.Application.Visible = True

        GestisciExcel.FocusSheet(Stringa)
        ' Selecting every cell lets the two Font blocks below act on the whole sheet through
        ' Selection. The second block repeats the first and adds the 8-point size, which every
        ' cell keeps unless it is later given a header style.
        GestisciExcel.MyXl.Application.Cells.Select()

        GestisciExcel.xlSheet.Range("A1").Activate()

        With GestisciExcel.MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        With GestisciExcel.MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With

        xxx = 0
        c = 0

        Adorc33 = New ADODB.Recordset
        ' From here on a runtime error jumps to the handler at the end of the routine. The label
        ' is set again before the second sheet's recordset is opened.
        On Error GoTo ErroreApertura
        With Adorc33
            .let_ActiveConnection(cn)
            .CursorType = ADODB.CursorTypeEnum.adOpenKeyset
            .LockType = ADODB.LockTypeEnum.adLockPessimistic
            .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            ' TblInput is a shared query string prepared before the call. Its column order matters
            ' because the loop reads fields by position: 1 to 10 go into columns 1 to 10, 2 is the
            ' group key, 0 and 1 feed the group header and 5 feeds the transaction lookup. The
            ' named fields idsede, TassoCambio and Data doc must also be present.
            .Open(TblInput)
        End With

        appoggio_descr = ""
        Tabccd = ""
        Cod_conto = ""
        riga = 0

        ' Apro Rd0 per leggere il nome del progetto attuale
        tblinput1 = "Select * from progetti where id = " & VariabiliComuni.Id_Progetto
        ' rrcd0 is a shared recordset. It is closed again before the second sheet reopens it,
        ' because ADO will not open a Recordset that is already open.
        rrcd0.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' MoveFirst and the field reads below expect a progetti row for Id_Progetto. If there is
        ' none, the error goes to the handler at the end.
        rrcd0.MoveFirst()
        nomeprogetto = CStr(rrcd0.Fields("number").Value)

        If Not IsNothing.IsNt(rrcd0.Fields("titolobreve").Value) Then
            GestisciExcel.MyXl.Application.Cells(1, 2).Value = "Project :"
            GestisciExcel.MyXl.Application.Cells(1, 3).Value = rrcd0.Fields("titolobreve").Value
        End If

        If Not IsNothing.IsNt(rrcd0.Fields("kindofproject").Value) Then
            GestisciExcel.MyXl.Application.Cells(2, 2).Value = "Kind of Project"
            GestisciExcel.MyXl.Application.Cells(2, 3).Value = rrcd0.Fields("kindofproject").Value
        End If


        If Not IsNothing.IsNt(rrcd0.Fields("number").Value) Then
            GestisciExcel.MyXl.Application.Cells(4, 2).Value = "Project Number:"
            GestisciExcel.MyXl.Application.Cells(4, 3).Value = rrcd0.Fields("number").Value
        End If
        ' DateArray(17) and DateArray(18) are written as the start and end of the project
        ' duration.
        GestisciExcel.MyXl.Application.Cells(5, 2).Value = "Project Duration: From" & DateArray(17) & " to " & DateArray(18)
        ' The extension note appears only when DateArray(19) differs from DateArray(18).
        If DateArray(18) <> DateArray(19) Then
            GestisciExcel.MyXl.Application.Cells(5, 6).Value = "Extention to  " & DateArray(19)
        End If
        If TreatForms.IsLd("gestione_budgettabun") Then

        End If

        If TreatForms.IsLd("Gestione_BudgetReportAndSAL") Then
            ' When either budget report form is loaded, the reporting period comes from that
            ' form's DataInizio and DataFine text boxes exactly as typed, not from this routine's
            ' date parameters. If both forms are loaded, the Extra form's text wins because it is
            ' written last.
            GestisciExcel.MyXl.Application.Cells(5, 8).Value = "Reporting period: " & "From " & Gestione_BudgetReportAndSAL.DataInizio.Text & " to " & Gestione_BudgetReportAndSAL.DataFine.Text
        End If
        If TreatForms.IsLd("Gestione_BudgetReportAndSALExtra") Then
            GestisciExcel.MyXl.Application.Cells(5, 8).Value = "Reporting period: " & "From " & Gestione_BudgetReportAndSALExtra.DataInizio.Text & " to " & Gestione_BudgetReportAndSALExtra.DataFine.Text
        End If


        If Not IsNothing.IsNt(N_revisione) Then
            GestisciExcel.MyXl.Application.Cells(6, 2).Value = "Revision of Budget Nr. " & N_revisione
        End If
        ' Closing rrcd0 here lets the same shared recordset be opened again for the second sheet's
        ' header.
        rrcd0.Close()

        ' Creo colonne per data commessa

        ii = 0
        ' Row 7 takes its titles from the recordset's column names for fields 1 to 10, so renaming
        ' an alias in the query renames the sheet column. Field 0 gets no column of its own and
        ' appears only in group header rows. The three loops run c over 1 to 4, then 5, then 6 to
        ' 10, which leaves ii at 10.
        c = 1
        Do
            ii = ii + 1
            GestisciExcel.MyXl.Application.Cells(7, ii).Font.Bold = True
            GestisciExcel.MyXl.Application.Cells(7, ii).Value = Adorc33.Fields(c).Name
            c = c + 1
        Loop While c <= 4
        c = 5
        Do
            ii = ii + 1
            GestisciExcel.MyXl.Application.Cells(7, ii).Font.Bold = True
            GestisciExcel.MyXl.Application.Cells(7, ii).Value = Adorc33.Fields(c).Name
            c = c + 1
        Loop While c <= 5

        c = 6
        Do
            ii = ii + 1
            GestisciExcel.MyXl.Application.Cells(7, ii).Font.Bold = True
            GestisciExcel.MyXl.Application.Cells(7, ii).Value = Adorc33.Fields(c).Name
            c = c + 1
        Loop While c <= 10
        c = 11
        ' Columns 11, 12 and 13 are titled after the data columns as running balance, exchange
        ' rate and date. These match the cells the loop fills after field 10.
        ii = ii + 1
        GestisciExcel.MyXl.Application.Cells(7, ii).Font.Bold = True
        GestisciExcel.MyXl.Application.Cells(7, ii).Value = "Progr. in " & CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", VariabiliComuni.Id_Valuta)


        ii = ii + 1
        GestisciExcel.MyXl.Application.Cells(7, ii).Font.Bold = True
        GestisciExcel.MyXl.Application.Cells(7, ii).Value = "Exchange Rate"

        ii = ii + 1
        GestisciExcel.MyXl.Application.Cells(7, ii).Font.Bold = True
        GestisciExcel.MyXl.Application.Cells(7, ii).Value = "Date"

        ' This overwrites the "Progr. in" title just written to column 11, so only the currency
        ' description stays there.
        GestisciExcel.MyXl.Application.Cells(7, 11).Font.Bold = True
        GestisciExcel.MyXl.Application.Cells(7, 11).Value = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", VariabiliComuni.Id_Valuta)

        ' Row 5 ends up with the duration in column 2, the extension in column 6, the currency in
        ' column 7 and any reporting period in column 8.
        GestisciExcel.MyXl.Application.Cells(5, 7).Font.Bold = True
        GestisciExcel.MyXl.Application.Cells(5, 7).Value = "Currency : " & CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", VariabiliComuni.Id_Valuta)
        ii = 0
        ' riga starts at 8 and is raised at the top of each pass, so the first record's pass works
        ' from row 9. nCelle restarts at the first slot of Cella.
        riga = 8
        nCelle = 0

        ' Each pass writes one detail row. Before that, a change of Fields(2) closes the running
        ' group and opens a new one, so groups only hold together if the query returns equal keys
        ' next to each other.
        While Adorc33.EOF = False
            With Adorc33

                riga = riga + 1


                ' And evaluates both sides. The branch runs for any record after the first whose
                ' Fields(2) differs from the current key. Worked example: header on row 9, records
                ' on rows 10 to 12, and the next record arrives with riga = 13. Then PerIlTotale =
                ' 13 - 8 = 5, and the total goes on row 14 as =SUM(R[-5]C:R[-1]C), which covers
                ' rows 9 to 13.
                If Not IsNothing.IsNt(appoggio_descr) And appoggio_descr <> Adorc33.Fields(2).Value Then
                    PerIlTotale = riga - Col_tot_costo
                    ' The formula text uses relative R1C1 references counted back from the total
                    ' row. The same string is written to columns 9 and 10 so that each one sums
                    ' its own column.
                    Stringa = "=SUM(R[-" & PerIlTotale & "]C:R[-1]C)"
                    riga = riga + 1
                    ' The total's row number is stored for the grand total at the end.
                    ' Cella(nCelle) is written before nCelle is advanced.
                    Cella(nCelle) = riga
                    If nCelle < 500 Then nCelle = nCelle + 1
                    GestisciExcel.MyXl.Application.Cells(riga, 6).Value = "Total"
                    GestisciExcel.MyXl.Application.Cells(riga, 6).Font.Bold = True
                    GestisciExcel.MyXl.Application.Cells(riga, 9).Value = Stringa
                    GestisciExcel.MyXl.Application.Cells(riga, 9).Font.Bold = True
                    GestisciExcel.MyXl.Application.Cells(riga, 10).Value = Stringa
                    GestisciExcel.MyXl.Application.Cells(riga, 10).Font.Bold = True
                    ' The total row becomes the new lower bound, so the next group's SUM starts on
                    ' the row below it. riga then skips a blank row and lands on the new header
                    ' row, two rows under the total.
                    Col_tot_costo = riga
                    riga = riga + 2
                    For N = 1 To 11
                        GestisciExcel.MyXl.Application.Cells(riga, N).Select()
                        GestisciExcel.MyXl.Application.Cells(riga, N).Font.Bold = True
                        With GestisciExcel.MyXl.Application.Selection.Font
                            .Name = "Times New Roman"
                            .Size = 12
                        End With
                        With GestisciExcel.MyXl.Application.Selection.Interior
                            .ColorIndex = 33
                        End With
                    Next
                    GestisciExcel.MyXl.Application.Cells(riga, 1).Select()
                    ' A horizontal page break goes above the header row, so every group after the
                    ' first starts a new printed page.
                    GestisciExcel.MyXl.Application.ActiveWindow.SelectedSheets.HPageBreaks.Add(GestisciExcel.MyXl.Application.ActiveCell)

                    ' The new key is taken before the header is written. The header row carries
                    ' field 1 in column 1 and fields 1 and 0, joined by a space, in column 6.
                    appoggio_descr = Adorc33.Fields(2).Value

                    GestisciExcel.MyXl.Application.Cells(riga, 1).Value = Adorc33.Fields(1).Value
                    GestisciExcel.MyXl.Application.Cells(riga, 1).Font.Bold = True
                    GestisciExcel.MyXl.Application.Cells(riga, 5).Value = "Budget Item"
                    GestisciExcel.MyXl.Application.Cells(riga, 5).Font.Bold = True
                    GestisciExcel.MyXl.Application.Cells(riga, 6).Value = Adorc33.Fields(1).Value & " " & Adorc33.Fields(0).Value
                    GestisciExcel.MyXl.Application.Cells(riga, 6).Font.Bold = True

                    riga = riga + 1
                End If

                ' This runs on the first record, when IsNt still judges the group key empty. The
                ' header is pinned to row 9 with Col_tot_costo = 8, so the first SUM starts at row
                ' 9.
                If IsNothing.IsNt(appoggio_descr) Then
                    Col_tot_costo = 8
                    riga = 9
                    For N = 1 To 11
                        GestisciExcel.MyXl.Application.Cells(riga, N).Select()
                        GestisciExcel.MyXl.Application.Cells(riga, N).Font.Bold = True
                        With GestisciExcel.MyXl.Application.Selection.Font
                            .Name = "Times New Roman"
                            .Size = 12
                        End With
                        With GestisciExcel.MyXl.Application.Selection.Interior
                            .ColorIndex = 33
                        End With
                    Next

                    appoggio_descr = Adorc33.Fields(2).Value

                    GestisciExcel.MyXl.Application.Cells(riga, 1).Value = Adorc33.Fields(1).Value
                    GestisciExcel.MyXl.Application.Cells(riga, 1).Font.Bold = True
                    GestisciExcel.MyXl.Application.Cells(riga, 5).Value = "Budget Item"
                    GestisciExcel.MyXl.Application.Cells(riga, 5).Font.Bold = True
                    GestisciExcel.MyXl.Application.Cells(riga, 6).Value = Adorc33.Fields(1).Value & " " & Adorc33.Fields(0).Value
                    GestisciExcel.MyXl.Application.Cells(riga, 6).Font.Bold = True

                    riga = riga + 1
                End If

                GestisciExcel.MyXl.Application.Cells(riga, 1).Select()

                ' Fields 1 to 5 land in columns 1 to 5. Column 5 gets field 5 followed by the city
                ' of the row's idsede, looked up in elencosedi.
                c = 0
                For F = 1 To 5
                    c = c + 1
                    GestisciExcel.MyXl.Application.Cells(riga, c).Value = Adorc33.Fields(F).Value
                    If F = 5 Then

                        GestisciExcel.MyXl.Application.Cells(riga, c).Value = Adorc33.Fields(F).Value & " " & CaricaValoriControlli.CaricaValore("elencosedi", "città", "Idsede", Adorc33.Fields("idsede").Value)
                        C_ind = C_ind + 1
                    End If
                Next F
                ' Fields 6 to 10 land in columns 6 to 10. Columns 9 and 10 are the two that the
                ' SUM and grand-total formulas add up.
                For F = 6 To 10
                    c = c + 1
                    GestisciExcel.MyXl.Application.Cells(riga, c).Value = Adorc33.Fields(F).Value
                Next F
                c = c + 1
                GestisciExcel.MyXl.Application.Cells(riga, c).Font.Bold = True
                GestisciExcel.MyXl.Application.Cells(riga, c).Interior.ColorIndex = 34
                ' Column 11 is a running balance: the cell above plus column 10 of the same row.
                ' The header row above a group's first record leaves column 11 empty, so the
                ' balance restarts in each group. For column 10 values 100 and -30, column 11
                ' shows 100 and then 70.
                Stringa = "=R[-1]C+RC[-1]"
                GestisciExcel.MyXl.Application.Cells(riga, c).Value = Stringa
                GestisciExcel.MyXl.Application.Cells(riga, c).Font.Bold = True
                GestisciExcel.MyXl.Application.Cells(riga, c).Interior.ColorIndex = 34

                c = c + 1
                ' Column 12 holds the row's exchange rate as read from TassoCambio.
                GestisciExcel.MyXl.Application.Cells(riga, c).Value = Adorc33.Fields("TassoCambio").Value
                GestisciExcel.MyXl.Application.Cells(riga, c).Font.Bold = True

                c = c + 1
                GestisciExcel.MyXl.Application.Cells(riga, c).Select()

                ' The number format is set on the selected cell before the value goes in, so
                ' column 13 shows the date as day/month/year.
                GestisciExcel.MyXl.Application.Selection.NumberFormat = "dd/mm/yyyy"
                GestisciExcel.MyXl.Application.Cells(riga, c).Value = Adorc33.Fields("Data doc").Value

                ' With S_Unione set, column 14 shows the short title of the project that the
                ' transaction reports to. The Partitadoppia lookup's key argument is built as "
                ' idsede=<site> and numerotransazione ", with Fields(5) as the value. The match
                ' therefore names both the row's site and its transaction number.
                If S_Unione Then
                    c = c + 1
                    Dim iddcxd As String
                    iddcxd = " idsede=" & Adorc33.Fields("idsede").Value & " and numerotransazione "
                    app_prog = CaricaValoriControlli.CaricaValore("Partitadoppia", "idprogettorendiconto", iddcxd, Adorc33.Fields(5).Value)
                    GestisciExcel.MyXl.Application.Cells(riga, c).Value = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "ID", app_prog)
                End If
            End With

            Somma_avere = 0

            Adorc33.MoveNext()
        End While

        ' After the loop, riga still points at the last detail row, so this SUM ends on that
        ' record. Example: with records on rows 17 to 20 and Col_tot_costo = 14, PerIlTotale = 6,
        ' and the total on row 21 covers rows 15 to 20.
        PerIlTotale = riga - Col_tot_costo
        Stringa = "=SUM(R[-" & PerIlTotale & "]C:R[-1]C)"
        riga = riga + 1
        Cella(nCelle) = riga
        If nCelle < 500 Then nCelle = nCelle + 1
        GestisciExcel.MyXl.Application.Cells(riga, 6).Value = "Total"
        GestisciExcel.MyXl.Application.Cells(riga, 6).Font.Bold = True
        GestisciExcel.MyXl.Application.Cells(riga, 9).Value = Stringa
        GestisciExcel.MyXl.Application.Cells(riga, 9).Font.Bold = True
        GestisciExcel.MyXl.Application.Cells(riga, 10).Value = Stringa
        GestisciExcel.MyXl.Application.Cells(riga, 10).Font.Bold = True
        ' The grand total row sits two rows under the last subtotal, with one blank row between
        ' them.
        riga = riga + 2

        'calcolo il totale
        PerIlTotale = 2
        Stringa = "="
        ' Index 0 is handled on its own so that the first term has no leading plus sign. If IsNt
        ' judges Cella(0) empty, the loop exits and the text stays "=". For subtotals on rows 14
        ' and 30, the text becomes =I14+I30.
        For Ind = 0 To 0
            If IsNothing.IsNt(Cella(Ind)) Then Exit For

            PerIlTotale = riga - Cella(Ind)
            Stringa = Stringa & "I" & Cella(Ind)
        Next Ind

        ' Every later stored row is appended as "+I" and its row number. The loop reads up to
        ' index nCelle, the slot after the last stored row, which is checked with the same IsNt
        ' test.
        For Ind = 1 To nCelle
            If IsNothing.IsNt(Cella(Ind)) = False Then
                PerIlTotale = riga - Cella(Ind)
                Stringa = Stringa & "+I" & Cella(Ind)
            End If

        Next Ind


        GestisciExcel.MyXl.Application.Cells(riga, 6).Value = "Total"
        GestisciExcel.MyXl.Application.Cells(riga, 6).Font.Bold = True


        GestisciExcel.MyXl.Application.Cells(riga, 9).Value = Stringa
        GestisciExcel.MyXl.Application.Cells(riga, 9).Font.Bold = True

        PerIlTotale = 2
        Stringa = Replace(Stringa, "I", "J", , , CompareMethod.Binary)

        GestisciExcel.MyXl.Application.Cells(riga, 10).Value = Stringa
        GestisciExcel.MyXl.Application.Cells(riga, 10).Font.Bold = True

        ' The grand total row gets fill colour index 41, font colour index 2 and 14-point text
        ' across columns 1 to 11.
        For N_col = 1 To 11
            GestisciExcel.MyXl.Application.Cells(riga, N_col).Interior.ColorIndex = 41
            GestisciExcel.MyXl.Application.Cells(riga, N_col).Font.ColorIndex = 2
            GestisciExcel.MyXl.Application.Cells(riga, N_col).Font.Size = 14
        Next N_col

        Adorc33.Close()
        ' Excel is hidden before the question, so if the user declines, the routine ends with the
        ' workbook not visible.
        GestisciExcel.MyXl.Application.Visible = False

        ' Answering No ends the routine after the first sheet. Any other answer goes on to the
        ' DettaglioMovimentiPatr sheet.
        If MsgBox(S_AskFinanceToo, vbQuestion + vbYesNo) = vbNo Then Exit Sub

        GestisciExcel.MyXl.Application.Visible = True


        'Faccio procedere la tabella. Aggiungo a DettaglioMovimenti patr anche LaDettaglioMovimentiEconomico
        NomeTabella = "DettaglioMovimentiPatr"

        ' Counters and group keys are reset so the second sheet's loop starts from the same state
        ' as the first. Cella is cleared separately once the recordset is open.
        C_ind = 0
        c = 0
        N_col = 0
        N_rowcos = 0
        rowcos = 0
        PerIlTotale = 0
        N_col = 0
        Col_tot_costo = 0
        xxx = 0
        cSpese = 0
        ii = 0
        appoggio_descr = ""
        Tabccd = ""
        Cod_conto = ""
        ValuteProgetti = ""
        riga = 0

        ' sql is a shared string. It joins a detail branch (movements inside the reporting window)
        ' with a summary branch (balances carried from before the window) through UNION. UNION
        ' pairs columns by position, so both branches list 18 columns in the same order, and the
        ' loop's reads of fields 0 to 10 by index depend on that order.
        sql = "Select "
        sql = sql & vbCrLf & " Conti.idprogetto,"
        sql = sql & vbCrLf & " Conti.NomeConto As Conto,"
        sql = sql & vbCrLf & " Conti.ContoReport As [Budget Item],"
        sql = sql & NomeContabilità & ".DataTransazione as [Data Mov],"
        sql = sql & NomeContabilità & ".DataReport as [Data Report],"
        sql = sql & NomeContabilità & ".NumeroTransazione as [N Trans],"
        sql = sql & NomeContabilità & ".Description,"
        sql = sql & NomeContabilità & ".Ref_Nr,"
        sql = sql & vbCrLf & " valute.descrizione as Currency,"
        ' Amount is deposits minus withdrawals, and Converted is DareRendiconto minus
        ' AvereRendiconto. These are fields 9 and 10, so they land in the summed columns 9 and 10.
        sql = sql & NomeContabilità & ".ImportoDepositi- " & NomeContabilità & ".ImportoPrelievi AS Amount,"
        sql = sql & NomeContabilità & ".DareRendiconto- " & NomeContabilità & ".AvereRendiconto AS [Converted],"

        sql = sql & NomeContabilità & ".SezIva,"
        sql = sql & NomeContabilità & ".TipoIva, "
        sql = sql & NomeContabilità & ".NumeroFattura,"
        sql = sql & NomeContabilità & ".NumerofatturaAcquisto, "
        sql = sql & NomeContabilità & ".DataFattura,"
        sql = sql & NomeContabilità & ".idsede,"
        sql = sql & NomeContabilità & ".TassoCambio"

        sql = sql & vbCrLf & " FROM "
        sql = sql & NomeContabilità
        sql = sql & vbCrLf & " INNER JOIN Conti "
        sql = sql & vbCrLf & " ON Conti.IdConto= " & NomeContabilità & ".IDConto"
        sql = sql & vbCrLf & " INNER JOIN valute "
        sql = sql & vbCrLf & " ON valute.Id= " & NomeContabilità & ".IDValuta"
        ' The detail branch leaves out every account whose idmastro is 4.
        sql = sql & vbCrLf & " WHERE not conti.idmastro = 4 "


        ' The window is added only when IsNt judges both dates set. A row qualifies if either its
        ' transaction date or its report date falls between DataInizio and DataFine, ends
        ' included, as BETWEEN works.
        If Not IsNothing.IsNt(DataInizio) And Not IsNothing.IsNt(DataFine) Then

            'vado a prendere i movimenti che hanno movimento o report compreso fra DataInizio e data Fine
            'Per prendere anche quelle commesse che erano cominciate prima della Data di inizio, dovrò fare un'istruzione a parte sotto

            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " ("

            sql = sql & vbCrLf & " " & NomeContabilità & ".datatransazione" & " between " & StringaData(DataInizio)
            sql = sql & vbCrLf & " and" & StringaData(DataFine)
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " Or "

            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & " " & NomeContabilità & ".DataReport" & " between " & StringaData(DataInizio)
            sql = sql & vbCrLf & " and" & StringaData(DataFine)
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " )"

        End If
        sql = sql & vbCrLf & " And"
        sql = sql & vbCrLf & " ("
        ' Rows must report to the current project. With S_Unione on, Stringa_Unione is appended
        ' inside the same parentheses, before they close.
        sql = sql & vbCrLf & " (idprogettorendiconto = " & VariabiliComuni.Id_Progetto
        If S_Unione Then sql = sql & Stringa_Unione
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " )"
        ' The NOT EXISTS test drops a row when any row with the same transaction number and site
        ' is on the opening account or on either closing account. Whole opening and closing
        ' transactions are therefore left out, not only their entries on those accounts.
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  * FROM   " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione =  " & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede =  " & NomeContabilità & ".idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " )))"
        ' The summary branch yields one row per project, account, report account, currency and
        ' site. Each row is dated DataInizio, has N Trans 0 and the description "From previous
        ' period", and sums the same two differences as the detail branch.
        sql = sql & vbCrLf & " UNION Select "
        sql = sql & vbCrLf & " Conti.idprogetto,"

        sql = sql & vbCrLf & " Conti.NomeConto As Conto,"
        sql = sql & vbCrLf & " Conti.ContoReport As [Budget Item],"
        ' StringaData(DataInizio) fills both date columns here even when no date window is applied
        ' below.
        sql = sql & " " & StringaData(DataInizio) & " as [Data Mov],"
        sql = sql & " " & StringaData(DataInizio) & " as [Data Report],"
        sql = sql & vbCrLf & " 0 as [N Trans],"
        sql = sql & vbCrLf & "  'From previous period' as Desription,"
        sql = sql & vbCrLf & "' ' as Ref_Nr,"
        sql = sql & vbCrLf & " valute.descrizione as Currency,"
        sql = sql & vbCrLf & " Sum(" & NomeContabilità & ".ImportoDepositi- " & NomeContabilità & ".ImportoPrelievi) AS Amount,"
        sql = sql & vbCrLf & " Sum(" & NomeContabilità & ".DareRendiconto- " & NomeContabilità & ".AvereRendiconto) AS [Converted],"

        ' Constant columns fill the VAT, invoice and exchange-rate positions so that the column
        ' count and order match the detail branch. The output column names come from the first
        ' branch.
        sql = sql & vbCrLf & "0 as seziva,"
        sql = sql & vbCrLf & "' ' as TipoIva, "
        sql = sql & vbCrLf & "' ' as NumeroFattura,"
        sql = sql & vbCrLf & "' ' as NumerofatturaAcquisto, "
        sql = sql & vbCrLf & "' ' as DataFattura,"
        sql = sql & NomeContabilità & ".idsede,"
        sql = sql & vbCrLf & " 0 as TassoCambio"

        sql = sql & vbCrLf & " FROM "
        sql = sql & NomeContabilità
        sql = sql & vbCrLf & " INNER JOIN Conti "
        sql = sql & vbCrLf & " ON Conti.IdConto= " & NomeContabilità & ".IDConto"
        sql = sql & vbCrLf & " INNER JOIN valute "
        sql = sql & vbCrLf & " ON valute.Id= " & NomeContabilità & ".IDValuta"
        ' Only accounts with idmastro 2 or 3 carry a balance forward.
        sql = sql & vbCrLf & " WHERE  conti.idmastro between 2 and 3 "


        ' A row is carried forward when either of its dates is before DataInizio and neither date
        ' falls inside the window. Example: a transaction dated before the window but reported
        ' inside it is taken by the detail branch through the DataReport test, and the Not clause
        ' keeps it out of the sum, so it is counted once. Without both dates set, this branch has
        ' no date condition.
        If Not IsNothing.IsNt(DataInizio) And Not IsNothing.IsNt(DataFine) Then

            'vado a prendere i mov che hanno movimento o report precedente alla data di inizio

            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & " " & NomeContabilità & ".datatransazione" & " < " & StringaData(DataInizio)
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " Or "

            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & " " & NomeContabilità & ".DataReport" & " < " & StringaData(DataInizio)
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " And Not ( " & NomeContabilità & ".datatransazione between " & StringaData(DataInizio) & " and " & StringaData(DataFine)
            sql = sql & vbCrLf & " Or " & NomeContabilità & ".DataReport between " & StringaData(DataInizio) & " and " & StringaData(DataFine) & " )"

        End If
        sql = sql & vbCrLf & " And"
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " (idprogettorendiconto = " & VariabiliComuni.Id_Progetto
        If S_Unione Then sql = sql & Stringa_Unione
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " )"

        sql = sql & vbCrLf & " And"
        sql = sql & vbCrLf & " not ("
        ' Rows with an Idcontatto above 0 are left out of this carried balance. The per-contact
        ' query further down carries prior balances for those rows, grouped by company.
        sql = sql & vbCrLf & " " & NomeContabilità & ".Idcontatto>0"
        sql = sql & vbCrLf & " )"

        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  * FROM   " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione =  " & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede =  " & NomeContabilità & ".idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " )))"


        'raggruppo


        sql = sql & vbCrLf & " GROUP BY "
        ' The GROUP BY belongs to the summary branch only. Site is part of it, so one account can
        ' produce one carried row per site.
        sql = sql & vbCrLf & " Conti.idprogetto,"
        sql = sql & vbCrLf & " Conti.NomeConto,"
        sql = sql & vbCrLf & " Conti.ContoReport ,"
        sql = sql & vbCrLf & " valute.descrizione,"
        sql = sql & NomeContabilità & ".idsede"


        ' The ORDER BY sorts the whole union. The loop opens a new group on each change of Budget
        ' Item or Currency, so this order (project descending, then report account, then currency)
        ' is what keeps each item's rows together.
        sql = sql & vbCrLf & " ORDER BY"
        sql = sql & vbCrLf & " conti.idprogetto desc, Conti.ContoReport,"
        sql = sql & vbCrLf & " valute.descrizione,"
        sql = sql & NomeContabilità & ".DataReport,"
        sql = sql & NomeContabilità & ".NumeroTransazione,"
        sql = sql & NomeContabilità & ".idsede,"
        sql = sql & NomeContabilità & ".Ref_Nr,"
        sql = sql & NomeContabilità & ".Description"


        GestisciExcel.MyXl.Application.Visible = True


        'Apro il file excel di Input
        Stringa = NomeTabella
        ' Stringa now names the second sheet. Because it is ByRef, the caller's variable changes
        ' too.
        GestisciExcel.FocusSheet(Stringa)
        GestisciExcel.MyXl.Application.Cells.Select()
        GestisciExcel.xlSheet.Range("A1").Activate()

        With GestisciExcel.MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        With GestisciExcel.MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With

        xxx = 0
        c = 0


        sql1 = "Select * from progetti where id = " & VariabiliComuni.Id_Progetto
        rrcd0.Open(sql1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rrcd0.MoveFirst()
        nomeprogetto = CStr(rrcd0.Fields("number").Value)

        ' This sheet puts the project location in row 1, where the first sheet puts the short
        ' title.
        If Not IsNothing.IsNt(rrcd0.Fields("projectlocation").Value) Then
            GestisciExcel.MyXl.Application.Cells(1, 2).Value = "Project Location :"
            GestisciExcel.MyXl.Application.Cells(1, 3).Value = rrcd0.Fields("projectlocation").Value
        End If

        If Not IsNothing.IsNt(rrcd0.Fields("kindofproject").Value) Then
            GestisciExcel.MyXl.Application.Cells(2, 2).Value = "Kind of Project"
            GestisciExcel.MyXl.Application.Cells(2, 3).Value = rrcd0.Fields("kindofproject").Value
        End If


        If Not IsNothing.IsNt(rrcd0.Fields("number").Value) Then
            GestisciExcel.MyXl.Application.Cells(4, 2).Value = "Project Number:"
            GestisciExcel.MyXl.Application.Cells(4, 3).Value = rrcd0.Fields("number").Value
        End If
        GestisciExcel.MyXl.Application.Cells(5, 2).Value = "Project Duration: From" & DateArray(17) & " to " & DateArray(18)
        If DateArray(18) <> DateArray(19) Then
            GestisciExcel.MyXl.Application.Cells(5, 6).Value = "Extention to  " & DateArray(19)
        End If
        ' The default reporting period runs from DateArray(17) to DateArray(N_Interim - 1). Either
        ' loaded report form then overwrites it with its own date boxes.
        GestisciExcel.MyXl.Application.Cells(5, 8).Value = "Reporting period: " & "From " & DateArray(17) & " to " & DateArray(N_Interim - 1)

        If TreatForms.IsLd("gestione_budgettabun") Then

        End If

        If TreatForms.IsLd("Gestione_BudgetReportAndSAL") Then
            GestisciExcel.MyXl.Application.Cells(5, 8).Value = "Reporting period: " & "From " & Gestione_BudgetReportAndSAL.DataInizio.Text & " to " & Gestione_BudgetReportAndSAL.DataFine.Text
        End If
        If TreatForms.IsLd("Gestione_BudgetReportAndSALExtra") Then
            GestisciExcel.MyXl.Application.Cells(5, 8).Value = "Reporting period: " & "From " & Gestione_BudgetReportAndSALExtra.DataInizio.Text & " to " & Gestione_BudgetReportAndSALExtra.DataFine.Text
        End If

        If Not IsNothing.IsNt(N_revisione) Then
            GestisciExcel.MyXl.Application.Cells(6, 2).Value = "Revision of Budget Nr. " & N_revisione
        End If
        rrcd0.Close()


        ' The same Adorc33 variable receives a new Recordset after the first one was closed.
        Adorc33 = New ADODB.Recordset
        On Error GoTo ErroreApertura
        With Adorc33
            .let_ActiveConnection(cn)
            .CursorType = ADODB.CursorTypeEnum.adOpenKeyset
            .LockType = ADODB.LockTypeEnum.adLockPessimistic
            .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            ' The handler is switched to clvv just before the open. Both labels mark the same
            ' handler, so behaviour does not change.
            On Error GoTo clvv
            .Open(sql)
        End With

        ' Creo colonne per data commessa


        ii = 0
        c = 1
        Do
            ii = ii + 1
            GestisciExcel.MyXl.Application.Cells(7, ii).Font.Bold = True
            GestisciExcel.MyXl.Application.Cells(7, ii).Value = Adorc33.Fields(c).Name
            c = c + 1
        Loop While c <= 4
        c = 5
        Do
            ii = ii + 1
            GestisciExcel.MyXl.Application.Cells(7, ii).Font.Bold = True
            GestisciExcel.MyXl.Application.Cells(7, ii).Value = Adorc33.Fields(c).Name
            c = c + 1
        Loop While c <= 5

        c = 6
        Do
            ii = ii + 1
            GestisciExcel.MyXl.Application.Cells(7, ii).Font.Bold = True
            GestisciExcel.MyXl.Application.Cells(7, ii).Value = Adorc33.Fields(c).Name
            c = c + 1
        Loop While c <= 10
        c = 11
        ii = ii + 1
        GestisciExcel.MyXl.Application.Cells(7, ii).Font.Bold = True
        GestisciExcel.MyXl.Application.Cells(7, ii).Value = "Progr. in " & CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", VariabiliComuni.Id_Valuta)


        ii = ii + 1
        GestisciExcel.MyXl.Application.Cells(7, ii).Font.Bold = True
        GestisciExcel.MyXl.Application.Cells(7, ii).Value = "Exchange Rate"

        ii = ii + 1
        GestisciExcel.MyXl.Application.Cells(7, ii).Font.Bold = True
        GestisciExcel.MyXl.Application.Cells(7, ii).Value = "Date"

        GestisciExcel.MyXl.Application.Cells(7, 11).Font.Bold = True
        GestisciExcel.MyXl.Application.Cells(7, 11).Value = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", VariabiliComuni.Id_Valuta)

        GestisciExcel.MyXl.Application.Cells(5, 7).Font.Bold = True
        GestisciExcel.MyXl.Application.Cells(5, 7).Value = "Currency : " & CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", VariabiliComuni.Id_Valuta)
        ii = 0
        riga = 8
        nCelle = 0

        ' Cella is cleared across all 501 slots so that the first sheet's subtotal rows do not
        ' enter the grand total built for this sheet.
        For Ind = 0 To 500
            Cella(Ind) = 0
        Next Ind

        While Adorc33.EOF = False
            With Adorc33

                riga = riga + 1


                ' This is the same group change as on the first sheet, keyed on Fields(2), which
                ' in this query is Conti.ContoReport (Budget Item). The block also records the
                ' currency, so the currency check below does not fire again on the same record.
                If Not IsNothing.IsNt(appoggio_descr) And appoggio_descr <> Adorc33.Fields(2).Value Then
                    PerIlTotale = riga - Col_tot_costo
                    Stringa = "=SUM(R[-" & PerIlTotale & "]C:R[-1]C)"
                    riga = riga + 1
                    Cella(nCelle) = riga
                    If nCelle < 500 Then nCelle = nCelle + 1
                    GestisciExcel.MyXl.Application.Cells(riga, 6).Value = "Total"
                    GestisciExcel.MyXl.Application.Cells(riga, 6).Font.Bold = True
                    GestisciExcel.MyXl.Application.Cells(riga, 9).Value = Stringa
                    GestisciExcel.MyXl.Application.Cells(riga, 9).Font.Bold = True
                    GestisciExcel.MyXl.Application.Cells(riga, 10).Value = Stringa
                    GestisciExcel.MyXl.Application.Cells(riga, 10).Font.Bold = True
                    Col_tot_costo = riga
                    riga = riga + 2
                    For N = 1 To 11
                        GestisciExcel.MyXl.Application.Cells(riga, N).Select()
                        GestisciExcel.MyXl.Application.Cells(riga, N).Font.Bold = True
                        With GestisciExcel.MyXl.Application.Selection.Font
                            .Name = "Times New Roman"
                            .Size = 12
                        End With
                        With GestisciExcel.MyXl.Application.Selection.Interior
                            .ColorIndex = 33
                        End With
                    Next
                    GestisciExcel.MyXl.Application.Cells(riga, 1).Select()
                    GestisciExcel.MyXl.Application.ActiveWindow.SelectedSheets.HPageBreaks.Add(GestisciExcel.MyXl.Application.ActiveCell)

                    appoggio_descr = Adorc33.Fields(2).Value
                    ValuteProgetti = Adorc33.Fields("Currency").Value

                    GestisciExcel.MyXl.Application.Cells(riga, 1).Value = Adorc33.Fields(1).Value
                    GestisciExcel.MyXl.Application.Cells(riga, 1).Font.Bold = True
                    GestisciExcel.MyXl.Application.Cells(riga, 5).Value = "Budget Item"
                    GestisciExcel.MyXl.Application.Cells(riga, 5).Font.Bold = True
                    GestisciExcel.MyXl.Application.Cells(riga, 6).Value = Adorc33.Fields(1).Value & " " & Adorc33.Fields(0).Value
                    GestisciExcel.MyXl.Application.Cells(riga, 6).Font.Bold = True

                    riga = riga + 1
                End If

                If IsNothing.IsNt(appoggio_descr) Then
                    Col_tot_costo = 8
                    riga = 9
                    For N = 1 To 11
                        GestisciExcel.MyXl.Application.Cells(riga, N).Select()
                        GestisciExcel.MyXl.Application.Cells(riga, N).Font.Bold = True
                        With GestisciExcel.MyXl.Application.Selection.Font
                            .Name = "Times New Roman"
                            .Size = 12
                        End With
                        With GestisciExcel.MyXl.Application.Selection.Interior
                            .ColorIndex = 33
                        End With
                    Next

                    appoggio_descr = Adorc33.Fields(2).Value
                    ValuteProgetti = Adorc33.Fields("Currency").Value

                    GestisciExcel.MyXl.Application.Cells(riga, 1).Value = Adorc33.Fields(1).Value
                    GestisciExcel.MyXl.Application.Cells(riga, 1).Font.Bold = True
                    GestisciExcel.MyXl.Application.Cells(riga, 5).Value = "Budget Item"
                    GestisciExcel.MyXl.Application.Cells(riga, 5).Font.Bold = True
                    GestisciExcel.MyXl.Application.Cells(riga, 6).Value = Adorc33.Fields(1).Value & " " & Adorc33.Fields(0).Value
                    GestisciExcel.MyXl.Application.Cells(riga, 6).Font.Bold = True

                    riga = riga + 1
                End If

                ' A currency change inside the same budget item closes the group and opens
                ' another. Example: item A with EUR rows followed by USD rows gives two groups,
                ' each with its own total, header and page break.
                If Not IsNothing.IsNt(ValuteProgetti) And ValuteProgetti <> Adorc33.Fields("Currency").Value Then
                    PerIlTotale = riga - Col_tot_costo
                    Stringa = "=SUM(R[-" & PerIlTotale & "]C:R[-1]C)"
                    riga = riga + 1
                    Cella(nCelle) = riga
                    If nCelle < 500 Then nCelle = nCelle + 1
                    GestisciExcel.MyXl.Application.Cells(riga, 6).Value = "Total"
                    GestisciExcel.MyXl.Application.Cells(riga, 6).Font.Bold = True
                    GestisciExcel.MyXl.Application.Cells(riga, 9).Value = Stringa
                    GestisciExcel.MyXl.Application.Cells(riga, 9).Font.Bold = True
                    GestisciExcel.MyXl.Application.Cells(riga, 10).Value = Stringa
                    GestisciExcel.MyXl.Application.Cells(riga, 10).Font.Bold = True
                    Col_tot_costo = riga
                    riga = riga + 2
                    For N = 1 To 11
                        GestisciExcel.MyXl.Application.Cells(riga, N).Select()
                        GestisciExcel.MyXl.Application.Cells(riga, N).Font.Bold = True
                        With GestisciExcel.MyXl.Application.Selection.Font
                            .Name = "Times New Roman"
                            .Size = 12
                        End With
                        With GestisciExcel.MyXl.Application.Selection.Interior
                            .ColorIndex = 33
                        End With
                    Next
                    GestisciExcel.MyXl.Application.Cells(riga, 1).Select()
                    GestisciExcel.MyXl.Application.ActiveWindow.SelectedSheets.HPageBreaks.Add(GestisciExcel.MyXl.Application.ActiveCell)

                    appoggio_descr = Adorc33.Fields(2).Value
                    ValuteProgetti = Adorc33.Fields("Currency").Value

                    GestisciExcel.MyXl.Application.Cells(riga, 1).Value = Adorc33.Fields(1).Value
                    GestisciExcel.MyXl.Application.Cells(riga, 1).Font.Bold = True
                    GestisciExcel.MyXl.Application.Cells(riga, 5).Value = "Budget Item"
                    GestisciExcel.MyXl.Application.Cells(riga, 5).Font.Bold = True
                    GestisciExcel.MyXl.Application.Cells(riga, 6).Value = Adorc33.Fields(1).Value & " " & Adorc33.Fields(0).Value
                    GestisciExcel.MyXl.Application.Cells(riga, 6).Font.Bold = True

                    riga = riga + 1
                End If

                GestisciExcel.MyXl.Application.Cells(riga, 1).Select()
                GestisciExcel.MyXl.Application.Cells(riga, 1).Select()

                ' The column layout matches the first sheet, and column 5 again joins N Trans with
                ' the site's city.
                c = 0
                For F = 1 To 5
                    c = c + 1
                    GestisciExcel.MyXl.Application.Cells(riga, c).Value = Adorc33.Fields(F).Value
                    If F = 5 Then

                        GestisciExcel.MyXl.Application.Cells(riga, c).Value = Adorc33.Fields(F).Value & " " & CaricaValoriControlli.CaricaValore("elencosedi", "città", "Idsede", Adorc33.Fields("idsede").Value)
                        C_ind = C_ind + 1
                    End If
                Next F
                For F = 6 To 10
                    c = c + 1
                    GestisciExcel.MyXl.Application.Cells(riga, c).Value = Adorc33.Fields(F).Value
                Next F
                c = c + 1
                GestisciExcel.MyXl.Application.Cells(riga, c).Font.Bold = True
                GestisciExcel.MyXl.Application.Cells(riga, c).Interior.ColorIndex = 34
                Stringa = "=R[-1]C+RC[-1]"
                GestisciExcel.MyXl.Application.Cells(riga, c).Value = Stringa
                GestisciExcel.MyXl.Application.Cells(riga, c).Font.Bold = True
                GestisciExcel.MyXl.Application.Cells(riga, c).Interior.ColorIndex = 34

                c = c + 1
                GestisciExcel.MyXl.Application.Cells(riga, c).Value = Adorc33.Fields("TassoCambio").Value
                GestisciExcel.MyXl.Application.Cells(riga, c).Font.Bold = True

                c = c + 1
                GestisciExcel.MyXl.Application.Cells(riga, c).Select()

                GestisciExcel.MyXl.Application.Selection.NumberFormat = "dd/mm/yyyy"
                ' On this sheet column 13 shows DataFattura. Carried-forward rows return a blank
                ' string there.
                GestisciExcel.MyXl.Application.Cells(riga, c).Value = Adorc33.Fields("DataFattura").Value

                If S_Unione Then
                    c = c + 1
                    Dim iddcxd As String
                    iddcxd = " idsede=" & Adorc33.Fields("idsede").Value & " and numerotransazione "
                    app_prog = CaricaValoriControlli.CaricaValore("Partitadoppia", "idprogettorendiconto", iddcxd, Adorc33.Fields(5).Value)
                    GestisciExcel.MyXl.Application.Cells(riga, c).Value = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "ID", app_prog)
                End If
            End With

            Somma_avere = 0

            Adorc33.MoveNext()
        End While

        ' The last group of this part is closed while riga is still on its last detail row. The
        ' third part continues below on the same sheet without resetting riga, Col_tot_costo or
        ' Cella.
        PerIlTotale = riga - Col_tot_costo
        Stringa = "=SUM(R[-" & PerIlTotale & "]C:R[-1]C)"
        riga = riga + 1
        Cella(nCelle) = riga
        If nCelle < 500 Then nCelle = nCelle + 1

        GestisciExcel.MyXl.Application.Cells(riga, 6).Value = "Total"
        GestisciExcel.MyXl.Application.Cells(riga, 6).Font.Bold = True
        GestisciExcel.MyXl.Application.Cells(riga, 9).Value = Stringa
        GestisciExcel.MyXl.Application.Cells(riga, 9).Font.Bold = True
        GestisciExcel.MyXl.Application.Cells(riga, 10).Value = Stringa
        GestisciExcel.MyXl.Application.Cells(riga, 10).Font.Bold = True

        ' Closing Adorc33 lets the same object be opened again on TblInput below.
        Adorc33.Close()

        ' TblInput, the shared string the first sheet was read from, is replaced by a per-contact
        ' query, and it still holds this text after the routine returns. The query's shape mirrors
        ' the previous one, except that Conto is the contact's company name.
        TblInput = "Select "
        TblInput = TblInput & " Conti.idprogetto,"
        TblInput = TblInput & " Contatti.Nomesocietà As Conto,"
        TblInput = TblInput & " Conti.ContoReport As [Budget Item],"
        TblInput = TblInput & " " & NomeContabilità & ".DataTransazione as [Data Mov],"
        TblInput = TblInput & " " & NomeContabilità & ".DataReport as [Data Report],"
        TblInput = TblInput & " " & NomeContabilità & ".NumeroTransazione As [N Trans],"
        TblInput = TblInput & " " & NomeContabilità & ".Description,"
        TblInput = TblInput & " " & NomeContabilità & ".Ref_Nr,"
        TblInput = TblInput & " valute.descrizione as Currency,"
        TblInput = TblInput & " " & NomeContabilità & ".ImportoDepositi- " & NomeContabilità & ".ImportoPrelievi AS Amount,"
        TblInput = TblInput & " " & NomeContabilità & ".DareRendiconto- " & NomeContabilità & ".AvereRendiconto AS [Converted],"
        TblInput = TblInput & " " & NomeContabilità & ".SezIva,"
        TblInput = TblInput & " " & NomeContabilità & ".TipoIva, "
        TblInput = TblInput & " " & NomeContabilità & ".NumeroFattura,"
        TblInput = TblInput & " " & NomeContabilità & ".NumerofatturaAcquisto, "
        TblInput = TblInput & " " & NomeContabilità & ".DataFattura,"
        TblInput = TblInput & " " & NomeContabilità & ".idsede, "
        TblInput = TblInput & NomeContabilità & ".TassoCambio"

        TblInput = TblInput & " FROM "
        TblInput = TblInput & " " & NomeContabilità
        TblInput = TblInput & " INNER JOIN Conti "
        TblInput = TblInput & " ON Conti.IdConto= " & NomeContabilità & ".IDConto"
        ' The LEFT JOIN keeps ledger rows whose idcontatto has no matching contatti row; for those
        ' rows Conto comes back Null.
        TblInput = TblInput & " left join contatti on contatti.idcontatto =  " & NomeContabilità & ".idcontatto"
        TblInput = TblInput & " INNER JOIN valute "
        TblInput = TblInput & " ON valute.Id= " & NomeContabilità & ".IDValuta"
        ' WHERE 1=1 lets every later condition start with And, whether or not the date window is
        ' added.
        TblInput = TblInput & " WHERE 1=1 "

        If Not IsNothing.IsNt(DataInizio) And Not IsNothing.IsNt(DataFine) Then

            'vado a prendere i movimenti che hanno movimento o report compreso fra DataInizio e data Fine
            'Per prendere anche quelle commesse che erano cominciate prima della Data di inizio, dovrò fare un'istruzione a parte sotto
            TblInput = TblInput & " And  ("
            TblInput = TblInput & " ("
            TblInput = TblInput & " " & NomeContabilità & ".datatransazione" & " between "
            ' DataComodo is a shared Date used only to pass each bound to StringaData. The
            ' resulting window is the same as in the previous query.
            DataComodo = DataInizio
            TblInput = TblInput & StringaData(DataComodo)
            DataComodo = DataFine

            TblInput = TblInput & " and" & StringaData(DataComodo)

            TblInput = TblInput & " )"

            TblInput = TblInput & " Or "

            TblInput = TblInput & " ("
            TblInput = TblInput & " " & NomeContabilità & ".DataReport" & " between "
            DataComodo = DataInizio
            TblInput = TblInput & StringaData(DataComodo)
            DataComodo = DataFine

            TblInput = TblInput & " and" & StringaData(DataComodo)
            TblInput = TblInput & " )"

            TblInput = TblInput & " )"

        End If


        TblInput = TblInput & " And"
        TblInput = TblInput & " ("
        TblInput = TblInput & " (idprogettorendiconto = " & VariabiliComuni.Id_Progetto
        If S_Unione Then TblInput = TblInput & Stringa_Unione
        TblInput = TblInput & ")"
        TblInput = TblInput & " )"

        'The second one filters all these lines where the transaction is a movement from a different site, and therefore should be filtered away

        TblInput = TblInput & " And"
        TblInput = TblInput & "  ("
        ' Only rows with an Idcontatto above 0 are kept here, which are the rows the previous
        ' summary branch left out.
        TblInput = TblInput & " " & NomeContabilità & ".Idcontatto>0"
        TblInput = TblInput & " )"


        ' This one I pick the CLOSURE

        TblInput = TblInput & " and (NOT EXISTS"
        ' This is the same exclusion as before: a row is dropped when its transaction, on the same
        ' site, touches the opening account or either closing account. The two closing accounts
        ' are listed in the other order, which does not change the test.
        TblInput = TblInput & " (SELECT  * FROM   " & NomeContabilità & " AS B "
        TblInput = TblInput & "  WHERE"
        TblInput = TblInput & " B.NumeroTransazione =  " & NomeContabilità & ".NumeroTransazione"
        TblInput = TblInput & " and B.idsede =  " & NomeContabilità & ".idsede"
        TblInput = TblInput & " and ("
        TblInput = TblInput & " b.idconto = " & Id_contoApertura()
        TblInput = TblInput & " or"
        TblInput = TblInput & " b.idconto = " & Id_contoChiusuraE()
        TblInput = TblInput & " or"
        TblInput = TblInput & " b.idconto = " & Id_contoChiusuraP()
        TblInput = TblInput & " )))"

        ' The summary branch sums pre-window rows per project, company, report account, currency
        ' and site. Unlike the previous query, it has no idmastro limit.
        TblInput = TblInput & " UNION Select "
        TblInput = TblInput & " Conti.idprogetto,"
        TblInput = TblInput & " Contatti.Nomesocietà As Conto,"
        TblInput = TblInput & " Conti.ContoReport As [Budget Item],"
        TblInput = TblInput & " " & StringaData(DataInizio) & " as [Data Mov],"
        TblInput = TblInput & " " & StringaData(DataInizio) & " as [Data Report],"
        TblInput = TblInput & " 0 as [N Trans],"
        TblInput = TblInput & "  'From previous period' as Desription,"
        TblInput = TblInput & "' ' as Ref_Nr,"
        TblInput = TblInput & " valute.descrizione as Currency,"
        TblInput = TblInput & " Sum(" & NomeContabilità & ".ImportoDepositi- " & NomeContabilità & ".ImportoPrelievi) AS Amount,"
        TblInput = TblInput & " Sum(" & NomeContabilità & ".DareRendiconto- " & NomeContabilità & ".AvereRendiconto) AS [Converted],"
        TblInput = TblInput & "0 as seziva,"
        TblInput = TblInput & "' ' as TipoIva, "
        TblInput = TblInput & "' ' as NumeroFattura,"
        TblInput = TblInput & "' ' as NumerofatturaAcquisto, "
        TblInput = TblInput & "' ' as DataFattura,"
        ' The last column is an unnamed 0 in the TassoCambio position. The union takes that
        ' column's name from the first branch.
        TblInput = TblInput & NomeContabilità & ".idsede, 0"
        TblInput = TblInput & " FROM "
        TblInput = TblInput & " " & NomeContabilità
        TblInput = TblInput & " INNER JOIN Conti "
        TblInput = TblInput & " ON Conti.IdConto= " & NomeContabilità & ".IDConto"
        TblInput = TblInput & " left join contatti on contatti.idcontatto =  " & NomeContabilità & ".idcontatto"
        TblInput = TblInput & " INNER JOIN valute "
        TblInput = TblInput & " ON valute.Id= " & NomeContabilità & ".IDValuta"
        TblInput = TblInput & " WHERE 1=1 "

        If Not IsNothing.IsNt(DataInizio) And Not IsNothing.IsNt(DataFine) Then

            TblInput = TblInput & " And  ("
            TblInput = TblInput & " ("
            TblInput = TblInput & " " & NomeContabilità & ".datatransazione" & " < " & StringaData(DataInizio)
            TblInput = TblInput & " )"

            TblInput = TblInput & " Or "

            TblInput = TblInput & " ("
            TblInput = TblInput & " " & NomeContabilità & ".DataReport" & " < " & StringaData(DataInizio)
            TblInput = TblInput & " )"

            TblInput = TblInput & " )"
            ' The carry rule is the same as before: a date before DataInizio and no date inside
            ' the window.
            TblInput = TblInput & " And Not ( " & NomeContabilità & ".datatransazione between " & StringaData(DataInizio) & " and " & StringaData(DataFine)
            TblInput = TblInput & " Or " & NomeContabilità & ".DataReport between " & StringaData(DataInizio) & " and " & StringaData(DataFine) & " )"

        End If
        TblInput = TblInput & " And"
        TblInput = TblInput & " ("
        TblInput = TblInput & " (idprogettorendiconto = " & VariabiliComuni.Id_Progetto
        If S_Unione Then TblInput = TblInput & Stringa_Unione
        TblInput = TblInput & ")"
        TblInput = TblInput & " )"

        TblInput = TblInput & " And"
        TblInput = TblInput & "  ("
        TblInput = TblInput & " " & NomeContabilità & ".Idcontatto>0"
        TblInput = TblInput & " )"

        ' This one I pick the CLOSURE
        TblInput = TblInput & " and (NOT EXISTS"
        TblInput = TblInput & " (SELECT  * FROM   " & NomeContabilità & " AS B "
        TblInput = TblInput & "  WHERE"
        TblInput = TblInput & " B.NumeroTransazione =  " & NomeContabilità & ".NumeroTransazione"
        TblInput = TblInput & " and B.idsede =  " & NomeContabilità & ".idsede"
        TblInput = TblInput & " and ("
        TblInput = TblInput & " b.idconto = " & Id_contoApertura()
        TblInput = TblInput & " or"
        TblInput = TblInput & " b.idconto = " & Id_contoChiusuraP()
        TblInput = TblInput & " or"
        TblInput = TblInput & " b.idconto = " & Id_contoChiusuraE()
        TblInput = TblInput & " )))"

        'raggruppo
        TblInput = TblInput & " GROUP BY "
        TblInput = TblInput & " Conti.idprogetto,"
        TblInput = TblInput & " Contatti.Nomesocietà,"
        TblInput = TblInput & " Conti.ContoReport ,"
        TblInput = TblInput & " valute.descrizione,"
        TblInput = TblInput & NomeContabilità & ".idsede"

        TblInput = TblInput & " ORDER BY"
        ' Company name comes third in the sort, right after report account, because the loop below
        ' opens a group on each change of Fields(1), the company.
        TblInput = TblInput & " conti.idprogetto desc, Conti.ContoReport,contatti.nomesocietà,"
        TblInput = TblInput & " " & NomeContabilità & ".DataReport,"
        TblInput = TblInput & " " & NomeContabilità & ".NumeroTransazione,"
        TblInput = TblInput & " " & NomeContabilità & ".idsede,"
        TblInput = TblInput & " " & NomeContabilità & ".Description,"

        TblInput = TblInput & " valute.descrizione"
        ' Clearing the key makes the first record take the opening-header branch.
        appoggio_descr = ""
        ' This Open passes the cursor and lock types directly, instead of setting them as
        ' properties first.
        Adorc33.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        While Adorc33.EOF = False

            With Adorc33
                riga = riga + 1

                ' Groups here are keyed on Fields(1), the company name, not on the budget item.
                ' Header rows show the company in column 1, and the company with idprogetto in
                ' column 6.
                If Not IsNothing.IsNt(appoggio_descr) And appoggio_descr <> Adorc33.Fields(1).Value Then


                    ' Because Col_tot_costo is the header row in this part, a change arriving at
                    ' riga = 46 with the header on row 42 gives PerIlTotale = 4. The total goes on
                    ' row 47 and sums rows 43 to 46.
                    PerIlTotale = riga - Col_tot_costo
                    Stringa = "=SUM(R[-" & PerIlTotale & "]C:R[-1]C)"

                    riga = riga + 1
                    Cella(nCelle) = riga
                    If nCelle < 500 Then nCelle = nCelle + 1
                    GestisciExcel.MyXl.Application.Cells(riga, 6).Value = "Total"
                    GestisciExcel.MyXl.Application.Cells(riga, 6).Font.Bold = True
                    GestisciExcel.MyXl.Application.Cells(riga, 9).Value = Stringa
                    GestisciExcel.MyXl.Application.Cells(riga, 9).Font.Bold = True
                    GestisciExcel.MyXl.Application.Cells(riga, 10).Value = Stringa
                    GestisciExcel.MyXl.Application.Cells(riga, 10).Font.Bold = True
                    Col_tot_costo = riga
                    riga = riga + 2

                    For N = 1 To 11
                        GestisciExcel.MyXl.Application.Cells(riga, N).Select()
                        GestisciExcel.MyXl.Application.Cells(riga, N).Font.Bold = True
                        With GestisciExcel.MyXl.Application.Selection.Font
                            .Name = "Times New Roman"
                            .Size = 12
                        End With
                        With GestisciExcel.MyXl.Application.Selection.Interior
                            .ColorIndex = 33
                        End With
                    Next
                    GestisciExcel.MyXl.Application.Cells(riga, 1).Select()
                    GestisciExcel.MyXl.Application.ActiveWindow.SelectedSheets.HPageBreaks.Add(GestisciExcel.MyXl.Application.ActiveCell)

                    appoggio_descr = Adorc33.Fields(1).Value

                    GestisciExcel.MyXl.Application.Cells(riga, 1).Value = Adorc33.Fields(1).Value
                    GestisciExcel.MyXl.Application.Cells(riga, 1).Font.Bold = True
                    GestisciExcel.MyXl.Application.Cells(riga, 5).Value = "Budget Item"
                    GestisciExcel.MyXl.Application.Cells(riga, 5).Font.Bold = True
                    GestisciExcel.MyXl.Application.Cells(riga, 6).Value = Adorc33.Fields(1).Value & " " & Adorc33.Fields(0).Value
                    GestisciExcel.MyXl.Application.Cells(riga, 6).Font.Bold = True

                    riga = riga + 1
                End If

                ' For the first contact record the header goes one row further down, leaving one
                ' blank row under the previous part's last total. With that total on row 40, riga
                ' is 41 on entry, the header lands on row 42 with Col_tot_costo = 42, and the
                ' first record goes on row 43. No page break is added before this first header.
                If IsNothing.IsNt(appoggio_descr) Then
                    Col_tot_costo = riga + 1
                    riga = riga + 1
                    For N = 1 To 11
                        GestisciExcel.MyXl.Application.Cells(riga, N).Select()
                        GestisciExcel.MyXl.Application.Cells(riga, N).Font.Bold = True
                        With GestisciExcel.MyXl.Application.Selection.Font
                            .Name = "Times New Roman"
                            .Size = 12
                        End With
                        With GestisciExcel.MyXl.Application.Selection.Interior
                            .ColorIndex = 33
                        End With
                    Next

                    appoggio_descr = Adorc33.Fields(1).Value

                    GestisciExcel.MyXl.Application.Cells(riga, 1).Value = Adorc33.Fields(1).Value
                    GestisciExcel.MyXl.Application.Cells(riga, 1).Font.Bold = True
                    GestisciExcel.MyXl.Application.Cells(riga, 5).Value = "Budget Item"
                    GestisciExcel.MyXl.Application.Cells(riga, 5).Font.Bold = True
                    GestisciExcel.MyXl.Application.Cells(riga, 6).Value = Adorc33.Fields(1).Value & " " & Adorc33.Fields(0).Value
                    GestisciExcel.MyXl.Application.Cells(riga, 6).Font.Bold = True

                    riga = riga + 1
                End If

                GestisciExcel.MyXl.Application.Cells(riga, 1).Select()

                c = 0
                For F = 1 To 5
                    c = c + 1
                    GestisciExcel.MyXl.Application.Cells(riga, c).Value = Adorc33.Fields(F).Value
                    If F = 5 Then

                        GestisciExcel.MyXl.Application.Cells(riga, c).Value = Adorc33.Fields(F).Value & " " & CaricaValoriControlli.CaricaValore("elencosedi", "città", "Idsede", Adorc33.Fields("idsede").Value)
                        C_ind = C_ind + 1
                    End If
                Next F
                For F = 6 To 10
                    c = c + 1
                    GestisciExcel.MyXl.Application.Cells(riga, c).Value = Adorc33.Fields(F).Value

                Next F
                c = c + 1
                GestisciExcel.MyXl.Application.Cells(riga, c).Font.Bold = True
                GestisciExcel.MyXl.Application.Cells(riga, c).Interior.ColorIndex = 34
                Stringa = "=R[-1]C+RC[-1]"
                GestisciExcel.MyXl.Application.Cells(riga, c).Value = Stringa
                GestisciExcel.MyXl.Application.Cells(riga, c).Font.Bold = True
                GestisciExcel.MyXl.Application.Cells(riga, c).Interior.ColorIndex = 34

                c = c + 1
                GestisciExcel.MyXl.Application.Cells(riga, c).Value = Adorc33.Fields("TassoCambio").Value
                GestisciExcel.MyXl.Application.Cells(riga, c).Font.Bold = True

                c = c + 1
                GestisciExcel.MyXl.Application.Cells(riga, c).Select()

                GestisciExcel.MyXl.Application.Selection.NumberFormat = "dd/mm/yyyy"
                ' Column 13 again takes DataFattura, and the pre-window summary rows of this query
                ' return a blank string there.
                GestisciExcel.MyXl.Application.Cells(riga, c).Value = Adorc33.Fields("DataFattura").Value

                If S_Unione Then
                    c = c + 1
                    Dim iddcxd As String
                    iddcxd = " idsede=" & Adorc33.Fields("idsede").Value & " and numerotransazione "
                    app_prog = CaricaValoriControlli.CaricaValore("Partitadoppia", "idprogettorendiconto", iddcxd, Adorc33.Fields(5).Value)
                    GestisciExcel.MyXl.Application.Cells(riga, c).Value = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "ID", app_prog)
                End If
            End With

            Somma_avere = 0

            Adorc33.MoveNext()
        End While

        ' When the contact query returned no rows, the key is still empty, so no closing total is
        ' written and nothing more enters Cella.
        If Not IsNothing.IsNt(appoggio_descr) Then
        PerIlTotale = riga - Col_tot_costo
        Stringa = "=SUM(R[-" & PerIlTotale & "]C:R[-1]C)"
        riga = riga + 1
        Cella(nCelle) = riga
        If nCelle < 500 Then nCelle = nCelle + 1

        GestisciExcel.MyXl.Application.Cells(riga, 6).Value = "Total"
        GestisciExcel.MyXl.Application.Cells(riga, 6).Font.Bold = True
        GestisciExcel.MyXl.Application.Cells(riga, 9).Value = Stringa
        GestisciExcel.MyXl.Application.Cells(riga, 9).Font.Bold = True
        GestisciExcel.MyXl.Application.Cells(riga, 10).Value = Stringa
        GestisciExcel.MyXl.Application.Cells(riga, 10).Font.Bold = True
        End If
        ' The grand total for the whole sheet is placed two rows under the last total. That is the
        ' contact part's last total, or the ledger part's when no contact rows came back.
        riga = riga + 2
        PerIlTotale = 2
        Stringa = "="
        ' Here the terms are relative R1C1 references counted back from the grand total row, so
        ' one string serves both columns 9 and 10 with no letter replacement. Cella holds the
        ' subtotals of both the ledger part and the contact part. Example: a grand total on row 80
        ' with subtotals on rows 20 and 47 gives =(R[-60]C)+(R[-33]C).
        For Ind = 0 To 0
            If IsNothing.IsNt(Cella(Ind)) Then Exit For

            PerIlTotale = riga - Cella(Ind)
            Stringa = Stringa & "(R[-" & PerIlTotale & "]C)"

        Next Ind

        For Ind = 1 To nCelle
            If IsNothing.IsNt(Cella(Ind)) = False Then

                PerIlTotale = riga - Cella(Ind)
                ' Each further stored subtotal adds a term; PerIlTotale is the distance from the
                ' grand total row to that subtotal.
                Stringa = Stringa & "+(R[-" & PerIlTotale & "]C)"
            End If

        Next Ind
        GestisciExcel.MyXl.Application.Cells(riga, 6).Value = "Total"
        GestisciExcel.MyXl.Application.Cells(riga, 6).Font.Bold = True


        GestisciExcel.MyXl.Application.Cells(riga, 9).Value = Stringa
        GestisciExcel.MyXl.Application.Cells(riga, 9).Font.Bold = True

        GestisciExcel.MyXl.Application.Cells(riga, 10).Value = Stringa
        GestisciExcel.MyXl.Application.Cells(riga, 10).Font.Bold = True

        ' The grand total row is styled as on the first sheet: fill index 41, font colour index 2,
        ' size 14, columns 1 to 11.
        For N_col = 1 To 11
            GestisciExcel.MyXl.Application.Cells(riga, N_col).Interior.ColorIndex = 41
            GestisciExcel.MyXl.Application.Cells(riga, N_col).Font.ColorIndex = 2
            GestisciExcel.MyXl.Application.Cells(riga, N_col).Font.Size = 14
        Next N_col

        Adorc33.Close()

        ' Exit Sub keeps the normal path from running into the error handler below.
        Exit Sub

' Both labels share one handler. It shows the error text and, unless no recordset is open, resumes
' at the statement after the one that failed, so the export goes on with whatever state the
' failure left. Errors before the first On Error are not caught here.
ErroreApertura:
clvv:
        MsgBox(Err.Description)
        If Adorc33.State = ADODB.ObjectStateEnum.adStateClosed And rrcd0.State = ADODB.ObjectStateEnum.adStateClosed Then Exit Sub
        Resume Next
    End Sub
End Module
