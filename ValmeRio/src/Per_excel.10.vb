' Fills Excel worksheets from ADODB queries: one routine writes a supplier-balance report with a
' filter header and nested subtotals, the other lays out the balance-sheet attachments as sections
' by nature, group and subgroup. Both work through state shared across the module: the Excel
' application MyXl, the sheet chosen by FocusSheet, the sql string, the recordsets and the row
' counter Riga. FocusSheet therefore has to run before any cell is written. The subtotal range
' reads N_RigheRset only after ExportRsetInXls has run, and the helpers that write the section
' headings and the footer work on the same shared row position.
Imports ADODB
Imports Microsoft.Office.Interop.Excel
Imports System.Math

Partial Module Per_excel

    'Versione in dismissione. usata solo per le stampe di controllo degli ID
    Private Sub Estrai_fornitori(ByRef DataInizio As Date, ByRef DataFine As Date, Optional ByRef Excl As Boolean = False)
        If IsNt(DataInizio) Or IsNt(DataFine) Then Exit Sub
        verofalso = True

        ' Three of the grouping flags are cleared here, so the optional third subtotal level
        ' further down can only be triggered by RaggruppaSedeAmm, which keeps whatever value the
        ' caller gave it.
        RaggruppaProgetto = False
        RaggruppaSede = False
        RaggruppaValuta = False


        Dim DataInizioAnno, DataFineAnno As Date
        TblInput = ""
        ' Rebuilding each date from its year, month and day copies it without any time part.
        DataInizioAnno = DateSerial(Year(DataInizio), Month(DataInizio), Day(DataInizio))
        DataFineAnno = DateSerial(Year(DataFine), Month(DataFine), Day(DataFine))
        TblInput = ""
        ' Excel is shown while the sheet is focused, all cells are selected and A1 is made active,
        ' and it is hidden again before the header text is written.
        MyXl.Application.Visible = True
        FocusSheet("saldFornitori")
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        MyXl.Application.Visible = False
        MyXl.Application.Cells(1, 1).Value = "Bookkeeping between " & DataInizio & " And " & DataFine
        MyXl.Application.Cells(1, 1).Font.Bold = True
        ' Each filter label is written only when its id is set, and CaricaValore looks up the
        ' display text by table, field and key.
        If Not IsNt(Id_Progetto) Then
            MyXl.Application.Cells(2, 2).Value = "Project  :" & CaricaValore("Progetti", "Titolobreve", "id", Id_Progetto)
        End If
        If Not IsNt(Id_sede) Then
            MyXl.Application.Cells(2, 3).Value = "Branch  :" & CaricaValore("elencosedi", "città", "idsede", Id_sede)
        End If
        If Not IsNt(Id_SedeAmm) Then
            MyXl.Application.Cells(2, 5).Value = "Field  :" & CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)
        End If

        If Not IsNt(Id_Valuta) Then
            MyXl.Application.Cells(3, 1).Value = "Curr.:" & CaricaValore("Valute", "descrizione", "id", Id_Valuta)
        End If
        verofalso = False

        ' The query gets the start date and the two rebuilt dates, and the export writes the
        ' result from A5 downward.
        sql = F_StrSaldiDebXls(DataInizio, DataInizioAnno, DataFineAnno, False, 0)

        ExportRsetInXls("A5", sql)
        ' The range starts at row 4, one above the export anchor, so Subtotal takes row 4 as its
        ' header row and the data as rows 5 to N+4. With 10 rows it is "A4:U14".
        Stringa = "A4:U" & (N_RigheRset + 4)
        MyXl.Application.Visible = True
        MyXl.Application.Cells(2, 1).select
        ' Subtotals run only when a row count is present. Each call groups on a column of the
        ' selection and sums columns 9 to 13 and 15 to 17, leaving out 14. Replace is False, so
        ' the second call nests inside the first. There are no page breaks, and the totals go
        ' below each group.
        If Not IsNt(N_RigheRset) Then
            MyXl.Application.Range(Stringa).Select()

            MyXl.Application.Selection.Subtotal(1, XlConsolidationFunction.xlSum, {9, 10, 11, 12, 13, 15, 16, 17}, False, False, True)
            MyXl.Application.Selection.Subtotal(3, XlConsolidationFunction.xlSum, {9, 10, 11, 12, 13, 15, 16, 17}, False, False, True)

            If (RaggruppaProgetto Or RaggruppaSede Or RaggruppaValuta Or RaggruppaSedeAmm) Then
                MyXl.Application.Selection.Subtotal(6, XlConsolidationFunction.xlSum, {9, 10, 11, 12, 13, 15, 16, 17}, False, False, True)
            End If
        End If
        MyXl.Application.Visible = False
    End Sub


    ''' <summary>
    ''' Builds the balance-sheet attachments on the BilancioAllegati sheet: company data in rows 1
    ''' to 5, then one row for each record of QueryBilancioCee, with headings wherever the nature,
    ''' group or subgroup changes, and a footer at the end.
    ''' </summary>
    Public Sub Crea_Excel_AllegatiBilancio(ByRef DataInizio As Date, ByRef DataFine As Date)
        Dim test As String = ""
        Dim GruppoMsg As String
        Dim SottoGruppoMsg As String = ""
        Dim MastroMsg As String = ""

        Dim Tot_dare_Attivo As Double = 0
        Dim Tot_avere_Attivo As Double = 0
        Dim Tot_dare_Passivo As Double = 0
        Dim Tot_avere_Passivo As Double = 0

        RigaInizioConto = 0
        RigaInizioQuadro = 0
        Riga = 0
        i = 0
        N = 0

        FocusSheet("BilancioAllegati")
        NomeTabExc = "BilancioAllegati"
        ' All cells are selected so that both font blocks apply to the whole sheet; the second
        ' block repeats the first and also sets size 8.
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = XlUnderlineStyle.xlUnderlineStyleNone
        End With
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = XlUnderlineStyle.xlUnderlineStyleNone
        End With
        ' From here on, any error shows its description and Resume Next carries on with the
        ' statement after the one that failed, so a failed step is skipped rather than ending the
        ' report.
        On Error GoTo Errori

        MyXl.Application.Visible = True
        'Prima prendo le info sul soggetto giuridico
        sql = "select * from datiazienda"
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' Only the first company record is used, and the tax code and VAT rows are written only
        ' when those fields have a value.
        If rrcd0.EOF = False Then

            MyXl.Application.Cells(1, 1).Value = rrcd0.Fields("nome").Value
            MyXl.Application.Cells(2, 1).Value = rrcd0.Fields("Via").Value
            MyXl.Application.Cells(3, 1).Value = rrcd0.Fields("cap").Value & " " & rrcd0.Fields("Città").Value

            If Not IsNt(rrcd0.Fields("Codicefiscale").Value) Then
                MyXl.Application.Cells(4, 1).Value = "Codice Fiscale " & rrcd0.Fields("Codicefiscale").Value
            End If
            If Not IsNt(rrcd0.Fields("PartitaIva").Value) Then
                MyXl.Application.Cells(5, 1).Value = "Partita Iva " & rrcd0.Fields("PartitaIva").Value
            End If
        End If ''prese le info sul soggetto giuridico

        'Poi faccio il conto economico
        rrcd0.Close()
        ' PreparaQueryBilancioCee runs before the query is opened by its name. Setting Riga to 6
        ' puts the first section below the company block.
        PreparaQueryBilancioCee()
        sql = "QueryBilancioCee"
        Riga = 6
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF = True Then
        Else
            GruppoMsg = ""
            SottoGruppoMsg = ""
            MastroMsg = ""
            test = ""

            Do While rrcd1.EOF = False
                With rrcd1
                    ' Break on nature: the IsNt test lets the first record open a section while
                    ' MastroMsg is still cleared. A new section writes its title, then a row of
                    ' column headings that line up with the detail columns below (column 7 stays
                    ' empty), then the ledger and account headings, and records the section's
                    ' start rows.
                    If (Not MastroMsg = rrcd1.Fields("Natura").Value) Or IsNt(MastroMsg) Then
                        IntestazioneQuadro(DataInizio, DataFine)
                        MastroMsg = rrcd1.Fields("Natura").Value
                        GruppoMsg = " "
                        test = " "
                        Riga = Riga + 1
                        MyXl.Application.Cells(Riga, 3).Value = "Apertura"
                        MyXl.Application.Cells(Riga, 4).Value = "Incrementi"
                        MyXl.Application.Cells(Riga, 5).Value = "Decrementi"
                        MyXl.Application.Cells(Riga, 6).Value = "Saldo"
                        MyXl.Application.Cells(Riga, 8).Value = "Es.Prec."
                        IntestazioneMastro()

                        GruppoMsg = rrcd1.Fields("gruppi").Value
                        IntestazioneConto()

                        test = rrcd1.Fields("sottogruppi").Value

                        RigaInizioMastro = Riga
                        RigaInizioConto = Riga
                        RigaInizioQuadro = Riga

                    End If
                    ' The nature block already stores the current group, so this block fires only
                    ' when the group changes within the same nature. It writes an account heading
                    ' when a subgroup is held, then leaves one blank row and moves the start rows
                    ' to it.
                    If (Not GruppoMsg = rrcd1.Fields("gruppi").Value) And Not IsNt(GruppoMsg) Then

                        If Not IsNt(test) Then

                            test = " "
                            IntestazioneConto()

                            GruppoMsg = rrcd1.Fields("gruppi").Value
                            test = rrcd1.Fields("sottogruppi").Value
                            RigaInizioMastro = Riga
                            RigaInizioConto = Riga
                        End If
                        test = rrcd1.Fields("sottogruppi").Value
                        GruppoMsg = rrcd1.Fields("gruppi").Value
                        Riga = Riga + 1
                        RigaInizioMastro = Riga
                        RigaInizioConto = Riga
                    End If

                    ' A change of subgroup within the same group writes a new account heading and
                    ' moves only RigaInizioConto, so the group start row stays where it was.
                    If (Not test = rrcd1.Fields("sottogruppi").Value) And Not IsNt(test) Then

                        IntestazioneConto()

                        test = rrcd1.Fields("sottogruppi").Value
                        RigaInizioConto = Riga
                    End If
                    ' Each record fills one row: item, details, opening, increments from dare,
                    ' decrements from avere and balance in columns 1 to 6, the previous year in
                    ' column 8 and the short title in column 9.
                    Riga = Riga + 1
                    MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields("BudgetItem").Value
                    MyXl.Application.Cells(Riga, 2).Value = rrcd1.Fields("dettagli").Value
                    MyXl.Application.Cells(Riga, 3).Value = rrcd1.Fields("Apertura").Value
                    MyXl.Application.Cells(Riga, 4).Value = rrcd1.Fields("dare").Value
                    MyXl.Application.Cells(Riga, 5).Value = rrcd1.Fields("avere").Value
                    MyXl.Application.Cells(Riga, 6).Value = rrcd1.Fields("saldo").Value

                    MyXl.Application.Cells(Riga, 8).Value = rrcd1.Fields("AnnoPrecedente").Value
                    MyXl.Application.Cells(Riga, 9).Value = rrcd1.Fields("titolobreve").Value


                End With
                rrcd1.MoveNext()
            Loop


            ' Row heights are fitted only after all rows are written, and then the footer is
            ' added; both steps are skipped when the query returns no records.
            MyXl.Application.Cells.Select()
            MyXl.Application.Cells.EntireRow.AutoFit()

            PiedeAllegatoBilancio(DataInizio, DataFine)

        End If   ' end della gestione del conto economico


        Close_rrcd()

        MyXl.Application.Visible = False
        ' Normal flow, with or without records, leaves here so that it never falls into the error
        ' handler below.
        Exit Sub

Errori:

        MsgBox(Err.Description)
        Resume Next
    End Sub


End Module
