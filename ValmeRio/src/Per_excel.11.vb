' Builds the balance-sheet attachment worksheet in Excel for a date range. It writes the company's
' details at the top, then walks a grouped and ordered query over the temporary balance table,
' writing one row per detail with opening, increases, decreases and balance. The current row and
' section start rows live in module-level variables (Riga and the RigaInizio markers) rather than
' locals. The section-heading routines are called whenever the nature, group or subgroup of the
' current record differs from the previous one. Excel is shown while the sheet is filled and
' hidden again at the end.
Imports System
Imports ADODB
Imports System.Runtime.InteropServices.Marshal
Imports EXCEL = Microsoft.Office.Interop.Excel
Partial Module Per_excel

    ''' <summary>
    ''' DataInizio and DataFine are only passed on to the nature heading and the footer routine; the
    ''' query itself does not filter by date.
    ''' </summary>
    Public Sub Crea_Excel_AllegatiBilancioBI(ByRef DataInizio As Date, ByRef DataFine As Date)


        Dim Sottogruppo As String = ""
        Dim gruppo As String = ""
        Dim Quadro As String = ""
        Dim Variazione As Double = 0
        Dim VariazioneSottogruppo As Double = 0
        Dim VariazioneGruppo As Double = 0
        Dim VariazioneQuadro As Double = 0

        RigaInizioConto = 0 'memorizza la posizioni su foglio excel di inizio del conto
        RigaInizioQuadro = 0 'memorizza la posizioni su foglio excel di inizio del quadro
        Riga = 0
        i = 0
        N = 0



        ' All later Cells calls go through MyXl.Application, so they write to whichever sheet is
        ' active after this focus call.
        FocusSheet("BilancioAllegati")

        NomeTabExc = "BilancioAllegati"

        'impostazioni comuni a tutti i fogli di lavoro
        'carattere
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = EXCEL.XlUnderlineStyle.xlUnderlineStyleNone
        End With

        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = EXCEL.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        ' fine caratteri comuni a tutti i fogli

        MyXl.Application.Visible = True

        'impostazioni comuni a tutti i fogli aperti


        sql = "select * from datiazienda"
        ' The ADO arguments 3, 3 open a static cursor with optimistic locking.
        rrcd0.Open(sql, cn, 3, 3)
        If Not rrcd0.EOF Then

            ' Rows 1 to 5 hold the company header. They stay empty if datiazienda has no record,
            ' and the fiscal code and VAT lines are skipped individually when IsNt holds for their
            ' value.
            MyXl.Application.Cells(1, 1).Value = rrcd0.Fields("nome").Value
            MyXl.Application.Cells(2, 1).Value = rrcd0.Fields("Via").Value
            MyXl.Application.Cells(3, 1).Value = rrcd0.Fields("cap").Value & " " & rrcd0.Fields("Città").Value
            If Not IsNt(rrcd0.Fields("Codicefiscale").Value) Then MyXl.Application.Cells(4, 1).Value = "Codice Fiscale " & rrcd0.Fields("Codicefiscale").Value
            If Not IsNt(rrcd0.Fields("PartitaIva").Value) Then MyXl.Application.Cells(5, 1).Value = "Partita Iva " & rrcd0.Fields("PartitaIva").Value
        End If
        rrcd0.Close()

        ' The query sums the four amount columns per master, nature, code, group, budget item,
        ' account, subgroup and detail, so each record becomes exactly one detail row on the
        ' sheet.
        sql = " SELECT"
        sql = sql & vbCrLf & " IDMastro, "
        sql = sql & vbCrLf & " OrdineBilancio.Natura, "
        sql = sql & vbCrLf & " idcodice as idgruppi, "
        sql = sql & vbCrLf & " TmpBilancio.gruppi, "
        sql = sql & vbCrLf & " budgetitem, "
        sql = sql & vbCrLf & " conto as Gruppi, "
        sql = sql & vbCrLf & " Sottogruppi, "
        sql = sql & vbCrLf & " Dettagli, "
        sql = sql & vbCrLf & " sum(TmpBilancio.Apertura) as Apertura, "
        sql = sql & vbCrLf & " sum(TmpBilancio.MovDare) as Incrementi, "
        sql = sql & vbCrLf & " sum(TmpBilancio.MovAvere) as Decrementi, "
        sql = sql & vbCrLf & " sum(TmpBilancio.Saldo) as Saldo"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " TmpBilancio inner join  OrdineBilancio ON TmpBilancio.idMacro = OrdineBilancio.IDMacroContiCoge "
        sql = sql & vbCrLf & " group BY "

        sql = sql & vbCrLf & " IDMastro, "
        sql = sql & vbCrLf & " OrdineBilancio.Natura, "
        sql = sql & vbCrLf & " idcodice, "
        sql = sql & vbCrLf & " gruppi, "
        sql = sql & vbCrLf & " budgetitem, "
        sql = sql & vbCrLf & " conto, "
        sql = sql & vbCrLf & " Sottogruppi, "
        sql = sql & vbCrLf & " Dettagli "
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " IDMastro, "
        sql = sql & vbCrLf & " OrdineBilancio.Natura, "
        sql = sql & vbCrLf & " budgetitem , "
        sql = sql & vbCrLf & " idcodice, "
        ' Ordering by master, nature and group keeps records of the same section together, which
        ' the change checks in the loop rely on. Within a group, rows come out highest balance
        ' first.
        sql = sql & vbCrLf & " TmpBilancio.gruppi, saldo desc "


        rrcd1.Open(sql, cn, 3, 3)
        ' Data starts below the five header rows; each heading or record first advances Riga
        ' before writing.
        Riga = 6
        ' With no records nothing more is written and the footer routine is not called.
        If rrcd1.EOF Then

        Else

            Sottogruppo = ""
            gruppo = ""
            Quadro = ""

            Do While Not rrcd1.EOF
                With rrcd1
                    ' Quadro starts empty, so the first record always opens a nature section, as
                    ' does any record whose Natura (field 1) differs from the previous one.
                    If Not (Quadro = rrcd1.Fields(1).Value) Or IsNt(Quadro) Then
                        Call IntestazioneQuadro(DataInizio, DataFine)
                        '  sformatta new mastro

                        Quadro = rrcd1.Fields(1).Value
                        ' The placeholder values are replaced a few lines below with the record's
                        ' own group and subgroup, so the group and subgroup checks that follow do
                        ' not fire again for this record.
                        gruppo = " "
                        Sottogruppo = " "
                        Riga = Riga + 1
                        'Entro per forza alla totalizzazione de sottogruppo

                        MyXl.Application.Cells(Riga, 3).Value = "Apertura"
                        MyXl.Application.Cells(Riga, 4).Value = "Incrementi"
                        MyXl.Application.Cells(Riga, 5).Value = "Decrementi"
                        MyXl.Application.Cells(Riga, 6).Value = "Saldo"


                        Call IntestazioneMastro()
                        gruppo = rrcd1.Fields("gruppi").Value
                        Call IntestazioneConto()
                        Sottogruppo = rrcd1.Fields("sottogruppi").Value

                        RigaInizioMastro = Riga
                        RigaInizioConto = Riga
                        RigaInizioQuadro = Riga

                    End If
                    'sformatta gruppo
                    If Not (gruppo = rrcd1.Fields("gruppi").Value) And Not IsNt(gruppo) Then
                        If Not IsNt(Sottogruppo) Then

                            'entro cmq alla totalizzazione del mastro
                            Call IntestazioneMastro()
                            Sottogruppo = " "

                            Call IntestazioneConto()
                            gruppo = rrcd1.Fields("gruppi").Value
                            Sottogruppo = rrcd1.Fields("sottogruppi").Value

                            RigaInizioMastro = Riga
                            RigaInizioConto = Riga


                        End If
                        Sottogruppo = rrcd1.Fields("sottogruppi").Value

                        gruppo = rrcd1.Fields("gruppi").Value
                        Riga = Riga + 1

                        RigaInizioMastro = Riga
                        RigaInizioConto = Riga

                    End If

                    ' A subgroup change inside the same group only adds an account heading and
                    ' moves the account start row.
                    If Not (Sottogruppo = rrcd1.Fields("sottogruppi").Value) And Not IsNt(Sottogruppo) Then
                        Call IntestazioneConto()
                        Sottogruppo = rrcd1.Fields("sottogruppi").Value

                        RigaInizioConto = Riga

                    End If
                    ' Each record gets its own row, after any headings written for it.
                    Riga = Riga + 1
                    '  imposta i valori della riga

                    If rrcd1.Fields("Idmastro").Value = 2 Or rrcd1.Fields("Idmastro").Value = 4 Then

                        ' Fields 7 to 11 (Dettagli, Apertura, Incrementi, Decrementi, Saldo) map
                        ' to columns 2 to 6, matching the headings placed in columns 3 to 6.
                        For N = 7 To rrcd1.Fields.Count - 1
                            MyXl.Application.Cells(Riga, N - 5).Value = rrcd1.Fields(N).Value
                            ' Only the last field, Saldo, is overwritten with its negation, so a
                            ' balance of 150 appears as -150 in column 6 for masters 2 and 4.
                            If N = rrcd1.Fields.Count - 1 Then
                                'Stampo il saldo al negativo
                                MyXl.Application.Cells(Riga, N - 5).Value = rrcd1.Fields(N).Value * -1


                            End If
                        Next N


                    Else

                        ' For all other masters every value, balance included, is written with its
                        ' sign unchanged.
                        For N = 7 To rrcd1.Fields.Count - 1
                            MyXl.Application.Cells(Riga, N - 5).Value = rrcd1.Fields(N).Value

                        Next N

                    End If


                End With
                rrcd1.MoveNext()
            Loop

            ' The footer is written only when the query returned at least one record.
            Call PiedeAllegatoBilancio(DataInizio, DataFine)


        End If
        Call Close_rrcd()

        MyXl.Application.Visible = False
        Exit Sub


    End Sub

End Module
