' Builds an Excel summary of funds per project. It writes a company header from datiazienda, then
' one block of rows per project with its totals for the linked transfer, remittance and loan
' accounts from tmpbilancio, that project's income from partitadoppia with subtotal formulas, and
' a final grand-total row. Excel_Fondi writes straight into the live workbook in
' GestisciExcel.MyXl one cell at a time and moves the row cursor Riga forward as it goes, so every
' row position depends on the writes before it. A block is closed only when the project id changes
' or the rows run out. The recordsets rrcd0, rrcd1 and rrcd2 are opened and closed one after
' another on the connection cn.
Partial Module ModuleBilancioAllegati
    ''' <summary>
    ''' Only DataFine is read: it sets the upper date limit for the income query in each project
    ''' block.
    ''' </summary>
    Public Sub Excel_Fondi(ByRef Datainizio As Date, ByRef DataFine As Date)
        Dim AppFile As String = ""
        Dim AppDir As String = ""
        Dim NomeFile As String = ""
        Dim x As Integer
        Dim rigapartenza As Integer
        Dim i As Integer

        ' Riga is not declared in this procedure, so it is reset here before any row arithmetic
        ' starts.
        Riga = 0
        Dim IdProgetto10 As Integer = 0
        ' Excel stays visible while the sheet is filled and is hidden again at the end of the
        ' procedure.
        GestisciExcel.MyXl.Application.Visible = True
        TblInput = "select * from datiazienda"
        rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, ADODB.CommandTypeEnum.adCmdDefault)
        ' The header uses only the first company record and fills rows 1 to 5 of column A. The tax
        ' code and VAT lines are written only when their fields pass the IsNt check.
        If Not rrcd0.EOF Then
            GestisciExcel.MyXl.Application.Cells(1, 1).Value = rrcd0.Fields("nome").Value
            GestisciExcel.MyXl.Application.Cells(1 + 1, 1).Value = rrcd0.Fields("Via").Value
            GestisciExcel.MyXl.Application.Cells(1 + 2, 1).Value = rrcd0.Fields("cap").Value & " " & rrcd0.Fields("città").Value
            If Not IsNt(rrcd0.Fields("Codicefiscale").Value) Then
                GestisciExcel.MyXl.Application.Cells(1 + 3, 1).Value = "Codice Fiscale " & rrcd0.Fields("Codicefiscale").Value
            End If
            If Not IsNt(rrcd0.Fields("PartitaIva").Value) Then
                GestisciExcel.MyXl.Application.Cells(1 + 4, 1).Value = "Partita Iva " & rrcd0.Fields("PartitaIva").Value
            End If
        End If
        rrcd0.Close()
        ''''''FINE INTESTAZIONE
        sql = " SELECT"
        sql = sql & vbCrLf & " tmpbilancio.idprogettorendiconto, "
        sql = sql & vbCrLf & " progetti.titolobreve, "
        sql = sql & vbCrLf & " gruppicoge.dettagli, "
        sql = sql & vbCrLf & " sum(tmpbilancio.ParzialeEuroConto) as ParzialeEuroConto "
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " tmpbilancio "
        sql = sql & vbCrLf & " INNER JOIN progetti "
        sql = sql & vbCrLf & " ON tmpbilancio.idprogettorendiconto = progetti.Id "
        sql = sql & vbCrLf & " INNER JOIN gruppicoge "
        sql = sql & vbCrLf & " ON tmpbilancio.idgruppocoge = gruppicoge.Idgruppo "
        sql = sql & vbCrLf & " where "

        ' Under either of the two IsLd settings, rows are matched on the account group column
        ' idgruppocoge. Otherwise they are matched on idconto, using the same six Conto_Collegato
        ' values.
        If IsLd("preparabilancioMSC") Then
            sql = sql & vbCrLf & " (tmpbilancio.idgruppocoge = " & Conto_Collegato(F_ContoTransfers) & vbCrLf & " or tmpbilancio.idgruppocoge = " & Conto_Collegato(F_ContoInvii) & vbCrLf & " or tmpbilancio.idgruppocoge = " & Conto_Collegato(F_ContoTransfersDaLoco) & vbCrLf & " or tmpbilancio.idgruppocoge = " & Conto_Collegato(F_ContoPrestitiAProgetti) & vbCrLf & " or tmpbilancio.idgruppocoge = " & Conto_Collegato(F_ContoInviiDaloco) & vbCrLf & " or tmpbilancio.idgruppocoge = " & Conto_Collegato(F_ContoInviiTraloco) & vbCrLf & ")"
        ElseIf IsLd("preparabilancioMSCCertificatori") Then
            sql = sql & vbCrLf & " (tmpbilancio.idgruppocoge = " & Conto_Collegato(F_ContoTransfers) & vbCrLf & " or tmpbilancio.idgruppocoge = " & Conto_Collegato(F_ContoInvii) & vbCrLf & " or tmpbilancio.idgruppocoge = " & Conto_Collegato(F_ContoTransfersDaLoco) & vbCrLf & " or tmpbilancio.idgruppocoge = " & Conto_Collegato(F_ContoPrestitiAProgetti) & vbCrLf & " or tmpbilancio.idgruppocoge = " & Conto_Collegato(F_ContoInviiDaloco) & vbCrLf & " or tmpbilancio.idgruppocoge = " & Conto_Collegato(F_ContoInviiTraloco) & vbCrLf & ")"
        Else
            sql = sql & vbCrLf & " (tmpbilancio.idconto = " & Conto_Collegato(F_ContoTransfers) & vbCrLf & " or tmpbilancio.idconto = " & Conto_Collegato(F_ContoInvii) & vbCrLf & " or tmpbilancio.idconto = " & Conto_Collegato(F_ContoTransfersDaLoco) & vbCrLf & " or tmpbilancio.idconto = " & Conto_Collegato(F_ContoPrestitiAProgetti) & vbCrLf & " or tmpbilancio.idconto = " & Conto_Collegato(F_ContoInviiDaloco) & vbCrLf & " or tmpbilancio.idconto = " & Conto_Collegato(F_ContoInviiTraloco) & vbCrLf & ")"
        End If

        sql = sql & vbCrLf & " and "
        ' Only project ids above 10000001 are reported.
        sql = sql & vbCrLf & " tmpbilancio.idprogettorendiconto > 10000001 "
        sql = sql & vbCrLf & " group BY "
        sql = sql & vbCrLf & " tmpbilancio.idprogettorendiconto, "
        sql = sql & vbCrLf & " progetti.titolobreve, "
        sql = sql & vbCrLf & " gruppicoge.dettagli "
        ' Ordering by title keeps each project's rows together, which the change-of-id block
        ' detection below depends on. Within a project, the largest amounts come first.
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " progetti.titolobreve, "
        sql = sql & vbCrLf & " ParzialeEuroConto desc "

        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, ADODB.CommandTypeEnum.adCmdDefault)

        ' The column headings go on row 7. Columns 1 to 7 are then made bold and given fill index
        ' 36.
        Riga = 7
        GestisciExcel.MyXl.Application.Cells(Riga, 2).Value = "Progetto"
        GestisciExcel.MyXl.Application.Cells(Riga, 3).Value = "Conto"
        GestisciExcel.MyXl.Application.Cells(Riga, 4).Value = "Fondi Ricevuti"
        GestisciExcel.MyXl.Application.Cells(Riga, 5).Value = "Cambi/Prestiti"
        GestisciExcel.MyXl.Application.Cells(Riga, 6).Value = "Introiti"

        For i = 1 To 7
            GestisciExcel.MyXl.Application.Cells(Riga, i).Font.Bold = True
            GestisciExcel.MyXl.Application.Cells(Riga, i).Select()
            GestisciExcel.MyXl.Application.Selection.Interior.ColorIndex = 36
        Next i

        Riga = 8

        ' With no rows the loop is skipped, and the procedure goes straight to the grand-total
        ' row.
        If rrcd1.EOF Then
        Else
            AppFile = " "
            AppDir = " "
            NomeFile = " "

            ' The first data row lands on row 10. rigapartenza (9) marks the top of the first
            ' block's formula ranges.
            Riga = Riga + 1
            rigapartenza = Riga
            Do
                Riga = Riga + 1
                GestisciExcel.MyXl.Application.Cells(Riga, 1).Select()

                With rrcd1
                    ' Closes the previous project's block when the project id changes or the rows
                    ' run out. Everything inside uses IdProgetto10, which still holds the previous
                    ' row's id until it is reassigned further down.
                    If Not IsNt(IdProgetto10) And (.EOF OrElse Not IdProgetto10 = .Fields("idprogettorendiconto").Value) Then
                        ' Worked example: with rigapartenza 9 and data on rows 10 to 11, Riga
                        ' reaches 12 when the id changes, so G13 gets =sum(D9:E12).
                        Riga = Riga + 1
                        Stringa = "=sum(D" & rigapartenza & ":E" & (Riga - 1) & ") "
                        GestisciExcel.MyXl.Application.Cells(Riga, 7).Value = Stringa
                        GestisciExcel.MyXl.Application.Cells(Riga, 2).Value = "Totale  "
                        For i = 1 To 9
                            GestisciExcel.MyXl.Application.Cells(Riga, i).Font.Bold = True
                        Next

                        ' Reads the closing project's income entries on the Id_ContoIntroiti and
                        ' F_AvereIntroitiDonor accounts, grouped by account group name.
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
                        sql = sql & vbCrLf & " idprogettorendiconto = " & IdProgetto10
                        sql = sql & vbCrLf & " and "
                        ' Only transactions strictly before the value built by
                        ' MinoreStringaData(DataFine) are counted.
                        sql = sql & vbCrLf & " datatransazione < " & MinoreStringaData(DataFine)
                        ' Drops any transaction (matched on numerotransazione and idsede) that has
                        ' a line on the opening or either closing account.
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
                        sql = sql & vbCrLf & " partitadoppia.idprogettorendiconto, "
                        sql = sql & vbCrLf & " gruppicoge.dettagli,"
                        sql = sql & vbCrLf & " progetti.titolobreve "
                        sql = sql & vbCrLf & " ORDER BY "
                        sql = sql & vbCrLf & " progetti.titolobreve, "
                        sql = sql & vbCrLf & " ParzialeEuroConto desc "

                        rrcd2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, ADODB.CommandTypeEnum.adCmdDefault)
                        ' Only the first income row is written, in F and G, two rows below the
                        ' subtotal. From here to the end of the procedure, On Error Resume Next
                        ' stays in force.
                        If Not rrcd2.EOF AndAlso Not IsNt(rrcd2.Fields("parzialeeuroConto").Value) Then
                            Riga = Riga + 2
                            On Error Resume Next

                            GestisciExcel.MyXl.Application.Cells(Riga, 2).Value = rrcd2.Fields("Dettagli").Value
                            GestisciExcel.MyXl.Application.Cells(Riga, 3).Value = rrcd2.Fields("Nomeconto").Value
                            GestisciExcel.MyXl.Application.Cells(Riga, 6).Value = rrcd2.Fields("parzialeeuroConto").Value
                            GestisciExcel.MyXl.Application.Cells(Riga, 7).Value = rrcd2.Fields("parzialeeuroConto").Value
                            For i = 1 To 7
                                GestisciExcel.MyXl.Application.Cells(Riga, i).Font.Bold = True
                            Next i
                        End If

                        Riga = Riga + 1
                        ' Continuing the example: with income written on row 15, G16 gets
                        ' =sum(D9:D15) +sum(F9:F15). This adds the funds in D to the income in F
                        ' and leaves out column E.
                        Stringa = "=sum(D" & rigapartenza & ":D" & (Riga - 1) & ") +sum(F" & rigapartenza & ":F" & (Riga - 1) & ") "
                        GestisciExcel.MyXl.Application.Cells(Riga, 7).Value = Stringa
                        GestisciExcel.MyXl.Application.Cells(Riga, 2).Value = "Totale  "
                        For i = 1 To 7
                            GestisciExcel.MyXl.Application.Cells(Riga, i).Font.Bold = True
                            GestisciExcel.MyXl.Application.Cells(Riga, i).Select()
                            GestisciExcel.MyXl.Application.Selection.Interior.ColorIndex = 36
                        Next i

                        ' Column G is filled from the block's first row down to this total row.
                        For x = rigapartenza To Riga
                            GestisciExcel.MyXl.Application.Cells(x, 7).Select()
                            GestisciExcel.MyXl.Application.Selection.Interior.ColorIndex = 36
                        Next

                        rrcd2.Close()

                        ' A blank row separates blocks. The next project's first row is then
                        ' written at the new rigapartenza, for example row 18.
                        Riga = Riga + 2
                        rigapartenza = Riga
                    End If
                End With
                ' The exit comes after the block-closing step, so the last project still gets its
                ' totals before the loop ends.
                If rrcd1.EOF Then Exit Do
                GestisciExcel.MyXl.Application.Cells(Riga, 2).Value = rrcd1.Fields("titolobreve").Value
                GestisciExcel.MyXl.Application.Cells(Riga, 3).Value = rrcd1.Fields("Dettagli").Value
                ' Positive amounts go to Fondi Ricevuti (D). Zero, negative, and values caught by
                ' IsNt go to Cambi/Prestiti (E).
                If Not IsNt(rrcd1.Fields("parzialeeuroConto").Value) AndAlso rrcd1.Fields("parzialeeuroConto").Value > 0 Then
                    GestisciExcel.MyXl.Application.Cells(Riga, 4).Value = rrcd1.Fields("parzialeeuroConto").Value    ' scrivi fondi ricevuti
                Else
                    GestisciExcel.MyXl.Application.Cells(Riga, 5).Value = rrcd1.Fields("parzialeeuroConto").Value   ' ---------- oppure scrivi i cambi
                End If
                ' The id is saved before MoveNext, so the next pass can compare it with the
                ' following row.
                IdProgetto10 = rrcd1.Fields("idprogettorendiconto").Value
                rrcd1.MoveNext()
            Loop
        End If
LeggiProgetto:
        ' Error handling stays lenient here, so closing rrcd1 and the total writes go ahead even
        ' when earlier steps failed.
        On Error Resume Next
        rrcd1.Close()
        ' The grand total sits two blank rows below the last block. Its column sums start at row
        ' 6, which takes in every data, income and heading row; the heading text is ignored by
        ' SUM.
        Riga = Riga + 3
        Stringa = "=sum(D6:D" & Riga - 1 & ") "
        GestisciExcel.MyXl.Application.Cells(Riga, 4).Value = Stringa
        GestisciExcel.MyXl.Application.Cells(Riga, 2).Value = "Totale  "

        Stringa = "=sum(E6:E" & Riga - 1 & ") "
        GestisciExcel.MyXl.Application.Cells(Riga, 5).Value = Stringa
        GestisciExcel.MyXl.Application.Cells(Riga, 2).Value = "Totale  "

        Stringa = "=sum(F6:F" & Riga - 1 & ") "
        GestisciExcel.MyXl.Application.Cells(Riga, 6).Value = Stringa
        GestisciExcel.MyXl.Application.Cells(Riga, 2).Value = "Totale  "

        ' G repeats the block rule, funds plus income, so the Cambi/Prestiti total in E is left
        ' out of it.
        Stringa = "=D" & Riga & "+F" & Riga
        GestisciExcel.MyXl.Application.Cells(Riga, 7).Value = Stringa
        GestisciExcel.MyXl.Application.Cells(Riga, 2).Value = "Totale  "
        For x = 1 To 7
            GestisciExcel.MyXl.Application.Cells(Riga, x).Font.Bold = True
        Next x

        For i = 1 To 7
            GestisciExcel.MyXl.Application.Cells(Riga, i).Select()
            GestisciExcel.MyXl.Application.Selection.Interior.ColorIndex = 36
        Next i

        ' Closes the shared recordsets and hides Excel, leaving the filled workbook in
        ' GestisciExcel.MyXl.
        Close_rrcd()
        GestisciExcel.MyXl.Application.Visible = False
        Exit Sub
        Resume LeggiProgetto
    End Sub
End Module
