' Writes two balance-sheet attachments into the Excel sheet behind MyXl, reading through ADODB on
' connection cn. Excel_Fin lists tmpbilancio sums for groups 'C.IV.%' of macro 3 per project.
' Excel_Anticipazioni lists the advances group per project and account. Both make Excel visible,
' put the company header from datiazienda in rows 1 to 5 of column A, write data from row 7 down
' and hide Excel at the end. They share the rrcd0 and rrcd1 recordsets, the Riga row counter and
' the Stringa and sql buffers, so each resets Riga itself and the two cannot overlap.
Imports ADODB

Partial Module ModuleBilancioAllegati

    ''' <summary>
    ''' A change of idprogettorendiconto between consecutive rows closes the previous project with a
    ''' subtotal row, and a grand-total row follows the last project; totals are Excel SUM formulas,
    ''' not computed here.
    ''' </summary>
    Public Sub Excel_Fin(ByRef Datainizio As Date, ByRef DataFine As Date)
        Dim nome As String = ""
        Dim titolobreve As String = ""
        Dim idgruppo As String

        Dim idprogettoR As Integer
        Dim idprogettoP As Integer
        idgruppo = ""
        ' Riga stays 0 until the main query opens, so a failing Open leaves it at 3 after the
        ' later +3, below the >7 test, and no grand total is written.
        Riga = 0
        ' Zero means no project seen yet, so the first record never triggers a subtotal; the >
        ' 10000001 filter keeps real ids away from 0.
        idprogettoP = 0

        MyXl.Application.Visible = True

        TblInput = "select * from datiazienda"
        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            MyXl.Application.Cells(1, 1).Value = rrcd0.Fields("nome").Value
            MyXl.Application.Cells(2, 1).Value = rrcd0.Fields("Via").Value
            MyXl.Application.Cells(3, 1).Value = rrcd0.Fields("cap").Value & " " & rrcd0.Fields("città").Value
            ' Fiscal code and VAT number lines are written only when the field is not null,
            ' leaving rows 4 or 5 empty otherwise.
            If IsNt(rrcd0.Fields("Codicefiscale").Value) = False Then
                MyXl.Application.Cells(4, 1).Value = "Codice Fiscale " & rrcd0.Fields("Codicefiscale").Value
            End If
            If IsNt(rrcd0.Fields("PartitaIva").Value) = False Then
                MyXl.Application.Cells(5, 1).Value = "Partita Iva " & rrcd0.Fields("PartitaIva").Value
            End If

        End If
        rrcd0.Close()

        sql = " SELECT"
        sql = sql & vbCrLf & " tmpbilancio.idprogettorendiconto, "
        sql = sql & vbCrLf & " progetti.titolobreve, "
        sql = sql & vbCrLf & " gruppicoge.dettagli, "
        sql = sql & vbCrLf & " sum(tmpbilancio.ParzialeEuroConto) as ParzialeEuroConto, "
        sql = sql & vbCrLf & " sum(tmpbilancio.annoprecedente) as annoprecedente "
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " progetti  "
        sql = sql & vbCrLf & " left JOIN tmpbilancio "
        sql = sql & vbCrLf & " ON tmpbilancio.idprogettorendiconto = progetti.Id "
        sql = sql & vbCrLf & " INNER JOIN gruppicoge "
        sql = sql & vbCrLf & " ON tmpbilancio.idgruppocoge = gruppicoge.Idgruppo "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " (gruppicoge.idgruppi like 'C.IV.%' and gruppicoge.idmacro=3)"
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " tmpbilancio.idprogettorendiconto > 10000001 "
        sql = sql & vbCrLf & " group BY "
        sql = sql & vbCrLf & " tmpbilancio.idprogettorendiconto, "
        sql = sql & vbCrLf & " progetti.titolobreve, "
        sql = sql & vbCrLf & " gruppicoge.dettagli "
        ' From here any runtime error, including a failing Open, jumps to errore_ and resumes at
        ' fine, so cleanup and grand totals still run on the rows already written.
        On Error GoTo errore_

        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " progetti.titolobreve, "
        sql = sql & vbCrLf & " gruppicoge.dettagli, "
        ' Subtotals compare only neighbouring ids, so each project's rows must be contiguous;
        ' sorting by titolobreve gives that while titles and ids match one to one.
        sql = sql & vbCrLf & " ParzialeEuroConto desc "
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Riga = 6

        ' With no rows Riga is 6 here, becomes 9 at fine, and a grand-total row over the empty
        ' range D6:D8 is still written.
        If rrcd1.EOF Then
            GoTo fine
        Else
            nome = " "
            titolobreve = " "
            idgruppo = " "
            MyXl.Application.Cells(5, 3).Value = "Saldo Attuale"
            MyXl.Application.Cells(5, 4).Value = "Saldo Anno Pr."
            Riga += 1
            ' idprogettoR marks the first row of the current project's block; row 7 stays blank
            ' because the loop increments before writing, so the first record lands on row 8.
            idprogettoR = Riga
            Do While Not rrcd1.EOF
                Riga += 1
                MyXl.Application.Cells(Riga, 1).Select()

                With rrcd1
                    ' Example: project A fills rows 8 and 9; B's first record moves Riga to 10,
                    ' then 11, writes =sum(D7:E10) in F11, and B starts on row 13.
                    If idprogettoP <> 0 And Not idprogettoP = .Fields("idprogettorendiconto").Value Then
                        Riga += 1
                        ' The range spans D and E, so the subtotal adds positive and non-positive
                        ' balances together.
                        Stringa = "=sum(D" & idprogettoR & ":E" & Riga - 1 & ") "
                        MyXl.Application.Cells(Riga, 6).Value = Stringa
                        MyXl.Application.Cells(Riga, 2).Value = "Totale  "
                        For Colonna As Integer = 1 To 6
                            MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
                        Next

                        For Colonna As Integer = 1 To 6
                            MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
                            MyXl.Application.Cells(Riga, Colonna).Select()
                            MyXl.Application.Selection.Interior.ColorIndex = 36
                        Next
                        Riga += 2
                        idprogettoR = Riga
                    End If
                End With

                MyXl.Application.Cells(Riga, 2).Value = rrcd1.Fields("titolobreve").Value

                MyXl.Application.Cells(Riga, 3).Value = rrcd1.Fields("Dettagli").Value


                ' Only positive amounts go to column D; zero, negative or null amounts go to
                ' column E.
                If IsNt(rrcd1.Fields("parzialeeuroConto").Value) = False AndAlso rrcd1.Fields("parzialeeuroConto").Value > 0 Then
                    MyXl.Application.Cells(Riga, 4).Value = rrcd1.Fields("parzialeeuroConto").Value
                Else
                    MyXl.Application.Cells(Riga, 5).Value = rrcd1.Fields("parzialeeuroConto").Value
                End If

                ' Kept for the next record's comparison that decides whether a subtotal row is
                ' needed.
                idprogettoP = rrcd1.Fields("idprogettorendiconto").Value


                rrcd1.MoveNext()
            Loop
            ' Closes the last project, whose subtotal no id change triggers, on the row right
            ' after its last record.
            Riga += 1
            Stringa = "=sum(D" & idprogettoR & ":E" & Riga - 1 & ") "
            MyXl.Application.Cells(Riga, 6).Value = Stringa
            MyXl.Application.Cells(Riga, 2).Value = "Totale  "
            For Colonna As Integer = 1 To 6
                MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
                MyXl.Application.Cells(Riga, Colonna).Select()
                MyXl.Application.Selection.Interior.ColorIndex = 36
            Next
        End If
fine:

        ' If rrcd1 was never opened its Close raises an error, which Resume Next lets pass.
        On Error Resume Next
        rrcd1.Close()


        ' The grand total goes three rows below the last subtotal, e.g. subtotal on row 20 gives
        ' totals on row 23 over rows 6 to 22.
        Riga += 3
        If Riga > 7 Then

            Stringa = "=sum(D6:D" & Riga - 1 & ") "

            MyXl.Application.Cells(Riga, 4).Value = Stringa
            MyXl.Application.Cells(Riga, 2).Value = "Totale  "


            Stringa = "=sum(E6:E" & Riga - 1 & ") "

            MyXl.Application.Cells(Riga, 5).Value = Stringa
            MyXl.Application.Cells(Riga, 2).Value = "Totale  "


            ' Column F holds only subtotal formulas, so its sum is the sum of the project
            ' subtotals.
            Stringa = "=sum(F6:F" & Riga - 1 & ") "

            MyXl.Application.Cells(Riga, 6).Value = Stringa
            MyXl.Application.Cells(Riga, 2).Value = "Totale  "

            For Colonna As Integer = 1 To 6
                MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
            Next

            For Colonna As Integer = 1 To 6
                MyXl.Application.Cells(Riga, Colonna).Select()
                MyXl.Application.Selection.Interior.ColorIndex = 36
            Next
        End If

        Close_rrcd()
        MyXl.Application.Visible = False
        Exit Sub
errore_:
        ' Resume clears the error state before cleanup continues at fine.
        Resume fine
    End Sub

    ''' <summary>
    ''' Writes one row per project and account with a single column-D total; without an error
    ''' handler any failure goes to the caller and leaves Excel visible.
    ''' </summary>
    Public Sub Excel_Anticipazioni(ByRef Datainizio As Date, ByRef DataFine As Date)
        Dim nome As String
        Dim titolobreve As String
        Dim idgruppo As String

        Riga = 0

        idgruppo = ""
        nome = ""
        titolobreve = ""
        MyXl.Application.Visible = True

        TblInput = "select * from datiazienda"
        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            MyXl.Application.Cells(1, 1).Value = rrcd0.Fields("nome").Value
            MyXl.Application.Cells(2, 1).Value = rrcd0.Fields("Via").Value
            MyXl.Application.Cells(3, 1).Value = rrcd0.Fields("cap").Value & " " & rrcd0.Fields("città").Value
            If IsNt(rrcd0.Fields("Codicefiscale").Value) = False Then
                MyXl.Application.Cells(4, 1).Value = "Codice Fiscale " & rrcd0.Fields("Codicefiscale").Value
            End If
            If IsNt(rrcd0.Fields("PartitaIva").Value) = False Then
                MyXl.Application.Cells(5, 1).Value = "Partita Iva " & rrcd0.Fields("PartitaIva").Value
            End If

        End If
        rrcd0.Close()

        sql = " SELECT"
        sql = sql & vbCrLf & " TmpBilancio.idprogettorendiconto, "
        sql = sql & vbCrLf & " progetti.titolobreve as Dettagli, "
        sql = sql & vbCrLf & " TmpBilancio.Nomeconto, "
        sql = sql & vbCrLf & " sum(TmpBilancio.ParzialeEuroConto) as ParzialeEuroConto "
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " TmpBilancio "
        sql = sql & vbCrLf & " INNER JOIN progetti "
        sql = sql & vbCrLf & " ON TmpBilancio.idprogettorendiconto = progetti.Id "
        sql = sql & vbCrLf & " where "
        ' The group id returned by Id_GruppoAnticipazioni is concatenated straight into the SQL
        ' text.
        sql = sql & vbCrLf & "  TmpBilancio.idgruppocoge=" & Funzioni_leggi_conto_fornitori.Id_GruppoAnticipazioni()
        sql = sql & vbCrLf & " group BY "
        sql = sql & vbCrLf & " TmpBilancio.idprogettorendiconto, "
        sql = sql & vbCrLf & " TmpBilancio.nomeconto, "
        sql = sql & vbCrLf & " progetti.titolobreve "
        sql = sql & vbCrLf & " ORDER BY "

        sql = sql & vbCrLf & " progetti.titolobreve, "
        sql = sql & vbCrLf & " ParzialeEuroConto desc "
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Riga = 6

        If rrcd1.EOF Then
        Else
            nome = " "
            titolobreve = " "
            idgruppo = " "
            Do While Not rrcd1.EOF
                With rrcd1
                    Riga += 1
                    For N = 1 To 2
                        ' Field indexes follow the SELECT order: 1 is the project title aliased
                        ' Dettagli, 2 Nomeconto, written to columns B and C; the id in field 0 is
                        ' not written.
                        MyXl.Application.Cells(Riga, N + 1).Value = rrcd1.Fields(N).Value
                    Next

                    ' Field 3 is the summed amount, always placed in column D whatever its sign.
                    MyXl.Application.Cells(Riga, 4).Value = rrcd1.Fields(3).Value

                    .MoveNext()
                End With
            Loop
            ' Leaves one blank row before the total, e.g. last record on row 12 puts =sum(D6:D13)
            ' on row 14.
            Riga += 2
            Stringa = "=sum(D6:D" & Riga - 1 & ") "
            MyXl.Application.Cells(Riga, 4).Value = Stringa

            MyXl.Application.Cells(Riga, 2).Value = "Totale  "

            For Colonna As Integer = 1 To 9
                MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
            Next
            ' rrcd1 is closed here only when the query returned rows.
            rrcd1.Close()
        End If
        Close_rrcd()

        MyXl.Application.Visible = False

    End Sub

End Module
