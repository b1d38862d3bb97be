' Rebuilds the previous-year column of TmpBilancio from BilancioRiassuntoDettagliato. It first
' zeroes AnnoPrecedente and then sums ParzialeEuroConto per combination of group, contact, site,
' project, currency, account and area. Zero totals and the opening and closing accounts are left
' out. For each group it finds the matching TmpBilancio row, or creates one filled from gruppicoge
' when the group's macro is below 5, and adds the amount with a sign chosen by macro. The grouped
' rows are read through rrcd10 and the target rows through rrcd3, both released by Close_rrcd at
' the single exit label. When the PreparabilancioMSC form is loaded, its progress bar advances
' once per grouped row.
Partial Module StampeBilanci1_14

    Private Sub Carica_AnnoPrecedente()
        ' With Resume Next, a failure in the reset or in building the query does not stop the
        ' load.
        On Error Resume Next

        ' Zeroing first matters because the loop only adds onto this column, so rows that receive
        ' no group end at 0 instead of keeping old values.
        cn.Execute("update tmpbilancio set AnnoPrecedente=0")

        If IsLd("preparabilancioMSC") Then
            PreparabilancioMSC.ProgressBar1.Visible = True
        End If

        ' Dare is the net sum for the group, not only debit amounts, and can be negative.
        sql = " SELECT  "
        sql = sql & vbCrLf & " BilancioRiassuntoDettagliato.IdGruppoCoge, "
        sql = sql & vbCrLf & " BilancioRiassuntoDettagliato.IDContatto, "
        sql = sql & vbCrLf & " BilancioRiassuntoDettagliato.IDsedecompetenza, "
        sql = sql & vbCrLf & " BilancioRiassuntoDettagliato.IDprogettorendiconto, "
        sql = sql & vbCrLf & " BilancioRiassuntoDettagliato.IdValuta, "
        sql = sql & vbCrLf & " BilancioRiassuntoDettagliato.idconto, "
        sql = sql & vbCrLf & " BilancioRiassuntoDettagliato.IdAreaBil,"
        sql = sql & vbCrLf & " SUM(BilancioRiassuntoDettagliato.ParzialeEuroConto) AS Dare"


        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " BilancioRiassuntoDettagliato  "
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " BilancioRiassuntoDettagliato.IdGruppoCoge, "
        sql = sql & vbCrLf & " BilancioRiassuntoDettagliato.IDContatto, "
        sql = sql & vbCrLf & " BilancioRiassuntoDettagliato.IDsedecompetenza, "
        sql = sql & vbCrLf & " BilancioRiassuntoDettagliato.IDprogettorendiconto, "
        sql = sql & vbCrLf & " BilancioRiassuntoDettagliato.IdValuta, "
        sql = sql & vbCrLf & " BilancioRiassuntoDettagliato.idconto, "
        sql = sql & vbCrLf & " BilancioRiassuntoDettagliato.IdAreaBil"
        ' Groups that net to zero are dropped, so balanced combinations never create TmpBilancio
        ' rows.
        sql = sql & vbCrLf & " having SUM(BilancioRiassuntoDettagliato.ParzialeEuroConto) <>0"

        'EscludoContoApertura
        sql = sql & vbCrLf & " and not ("
        ' The opening and both closing account ids are written straight into the text of the
        ' query.
        sql = sql & vbCrLf & " idconto = " & Funzioni_leggi_conto_fornitori.Id_contoApertura
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraP
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraE
        sql = sql & vbCrLf & " )  "

        Err().Clear()
        ' A keyset cursor is used so that RecordCount is known after MoveLast.
        rrcd10.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Err().Number <> 0 Then
            MsgBox(Err().Description)
            GoTo Uscita_da_CaricaDare
        End If

        ' An empty result goes to the shared cleanup through Fine_Carica_AnnoPrecedente.
        If rrcd10.EOF Then
            Call Close_rrcd() : GoTo Fine_Carica_AnnoPrecedente
        End If

        ' MoveLast before reading RecordCount makes the count complete, and MoveFirst below
        ' rewinds before the loop.
        rrcd10.MoveLast()

        Passo_attuale = 0
        Passi = rrcd10.RecordCount

        If IsLd("preparabilancioMSC") Then

            ' Passi becomes the bar increment per row, for example Maximum 100 with 4 rows gives
            ' 25 and a single row gives 50.
            If Passi = 1 Then
                Passi = PreparabilancioMSC.ProgressBar1.Maximum / 2
            Else
                Passi = PreparabilancioMSC.ProgressBar1.Maximum / Passi
            End If

        End If

        rrcd10.MoveFirst()
        If IsLd("preparabilancioMSC") Then
            PreparabilancioMSC.ProgressBar1.Value = 0
        End If
        Passo_attuale = 0

        While rrcd10.EOF = False


            ' Looks up the existing TmpBilancio row that carries the same keys as the current
            ' group.
            sql = "select * from "
            sql = sql & vbCrLf & " TmpBilancio"
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " idgruppocoge = " & rrcd10.Fields("IdGruppoCoge").Value

            sql = sql & vbCrLf & " and idsedecompetenza = " & rrcd10.Fields("IdSedeCompetenza").Value

            sql = sql & vbCrLf & " and IdValuta = " & rrcd10.Fields("IdValuta").Value

            sql = sql & vbCrLf & " and Idconto = " & rrcd10.Fields("idconto").Value

            ' The area and contact filters are added only when the group value is not null, so a
            ' null key matches any value in that column.
            If IsNt(rrcd10.Fields("IdAreaBil").Value) = False Then
                sql = sql & vbCrLf & " and Idareabil = " & rrcd10.Fields("IdAreaBil").Value
            End If


            sql = sql & vbCrLf & " and Idsedecompetenza = " & rrcd10.Fields("IdSedeCompetenza").Value
            sql = sql & vbCrLf & " and IdValuta = " & rrcd10.Fields("IdValuta").Value

            sql = sql & vbCrLf & " and idprogettorendiconto = " & rrcd10.Fields("idprogettorendiconto").Value
            If IsNt(rrcd10.Fields("idContatto").Value) = False Then
                sql = sql & vbCrLf & " and  idcontatto = " & rrcd10.Fields("idContatto").Value
            End If


            ' From here an error shows its message and carries on with the next statement, so one
            ' bad row does not stop the loop. Earlier errors are ignored silently, except a failure
            ' to open the grouped query, which is shown before leaving.
            On Error GoTo Errore_Carica_AnnoPrecedente
            ' Rows with a null Dare write nothing but still advance the progress bar.
            If IsNt(rrcd10.Fields("dare").Value) = False Then
                rrcd3.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                If rrcd3.EOF Then

                    ' A new row is added only when the group's idmacro from gruppicoge is below 5,
                    ' and otherwise the group's amount is dropped.
                    If CaricaValore("gruppicoge", "idmacro", "idgruppo", rrcd10.Fields("IdGruppoCoge").Value) < 5 Then
                        rrcd3.AddNew()
                        rrcd3.Fields("IdGruppoCoge").Value = rrcd10.Fields("IdGruppoCoge").Value
                        rrcd3.Fields("IdSedeCompetenza").Value = rrcd10.Fields("IdSedeCompetenza").Value
                        rrcd3.Fields("IdValuta").Value = rrcd10.Fields("IdValuta").Value
                        rrcd3.Fields("idprogettorendiconto").Value = rrcd10.Fields("idprogettorendiconto").Value
                        If IsNt(rrcd10.Fields("idContatto").Value) = False Then
                            rrcd3.Fields("idContatto").Value = rrcd10.Fields("idContatto").Value
                        Else
                            ' A null contact is stored as 0 on the new row.
                            rrcd3.Fields("idContatto").Value = 0
                        End If

                        'PER ASSOCIARE IL MASTRO
                        rrcd3.Fields("Idmastro").Value = CaricaValore("gruppicoge", "idmacro", "idgruppo", rrcd10.Fields("IdGruppoCoge").Value)
                        rrcd3.Fields("IdGruppoCoge").Value = rrcd10.Fields("IdGruppoCoge").Value
                        rrcd3.Fields("idconto").Value = rrcd10.Fields("idconto").Value
                        rrcd3.Fields("IdAreaBil").Value = rrcd10.Fields("IdAreaBil").Value
                        rrcd3.Fields("IdValuta").Value = rrcd10.Fields("IdValuta").Value
                        rrcd3.Fields("idprogettorendiconto").Value = rrcd10.Fields("idprogettorendiconto").Value
                        rrcd3.Fields("IdSedeCompetenza").Value = rrcd10.Fields("IdSedeCompetenza").Value
                        rrcd3.Fields("IdMacro").Value = CaricaValore("gruppicoge", "idmacro", "idgruppo", rrcd10.Fields("IdGruppoCoge").Value)
                        rrcd3.Fields("gruppi").Value = CaricaValore("gruppicoge", "gruppi", "idgruppo", rrcd10.Fields("IdGruppoCoge").Value)
                        rrcd3.Fields("IdCodice").Value = CaricaValore("gruppicoge", "idmacro", "idgruppo", rrcd10.Fields("IdGruppoCoge").Value)
                        rrcd3.Fields("sottogruppi").Value = CaricaValore("gruppicoge", "Sottogruppi", "idgruppo", rrcd10.Fields("IdGruppoCoge").Value)
                        rrcd3.Fields("dettagli").Value = CaricaValore("gruppicoge", "Dettagli", "idgruppo", rrcd10.Fields("IdGruppoCoge").Value)
                        rrcd3.Fields("Natura").Value = CaricaValore("ordinebilancio", "natura", "IDMacroContiCoge", rrcd3.Fields("IdCodice").Value)
                        rrcd3.Fields("BudgetItem").Value = CaricaValore("gruppicoge", "BudgetItem", "idgruppo", rrcd10.Fields("IdGruppoCoge").Value)
                        rrcd3.Fields("conto").Value = F_ContoBilancio(rrcd3.Fields("IdMacro").Value, rrcd3.Fields("IdCodice").Value)
                        ' Macros 1 and 2 store the sum negated and 3 and 4 store it unchanged, so
                        ' Dare 150 with macro 1 gives -150. Any other macro leaves the column
                        ' unset.
                        Select Case rrcd3.Fields("IdMacro").Value
                            Case 1
                                rrcd3.Fields("AnnoPrecedente").Value = rrcd10.Fields("dare").Value * -1
                            Case 2
                                rrcd3.Fields("AnnoPrecedente").Value = rrcd10.Fields("dare").Value * -1
                            Case 3
                                rrcd3.Fields("AnnoPrecedente").Value = rrcd10.Fields("dare").Value
                            Case 4
                                rrcd3.Fields("AnnoPrecedente").Value = rrcd10.Fields("dare").Value
                        End Select
                        Cn_rcd1Update(rrcd3)
                    End If

                Else
                    ' On an existing row the amount is added with the same sign rule, so several
                    ' groups that match one row add up, for example -150 plus Dare 50 under macro
                    ' 1 gives -200.
                    Select Case rrcd3.Fields("IdMacro").Value
                        Case 1
                            rrcd3.Fields("AnnoPrecedente").Value = rrcd3.Fields("AnnoPrecedente").Value + (rrcd10.Fields("dare").Value * -1)
                        Case 2
                            rrcd3.Fields("AnnoPrecedente").Value = rrcd3.Fields("AnnoPrecedente").Value + (rrcd10.Fields("dare").Value * -1)
                        Case 3
                            rrcd3.Fields("AnnoPrecedente").Value = rrcd3.Fields("AnnoPrecedente").Value + rrcd10.Fields("dare").Value
                        Case 4
                            rrcd3.Fields("AnnoPrecedente").Value = rrcd3.Fields("AnnoPrecedente").Value + rrcd10.Fields("dare").Value
                    End Select

                    Cn_rcd1Update(rrcd3)

                End If


                ' Closing here lets rrcd3 be reopened with the next row's query.
                rrcd3.Close()
            End If
            Passo_attuale = Passo_attuale + Passi
            If IsLd("preparabilancioMSC") Then
                ' Going past Maximum wraps the bar back to 0 instead of setting an out-of-range
                ' value.
                If Passo_attuale > PreparabilancioMSC.ProgressBar1.Maximum Then
                    Passo_attuale = 0
                End If
                PreparabilancioMSC.ProgressBar1.Value = Passo_attuale
            End If

            rrcd10.MoveNext()

        End While

' The shared exit for a normal end, an empty result and a failed open resets the bar and closes
' the recordsets.
Uscita_da_CaricaDare:

        If IsLd("preparabilancioMSC") Then
            PreparabilancioMSC.ProgressBar1.Value = 0
        End If
        Call Close_rrcd()

        Exit Sub
Fine_Carica_AnnoPrecedente:
        ' Resets the error handler before jumping to the shared exit.
        On Error GoTo Uscita_da_CaricaDare
        GoTo Uscita_da_CaricaDare
Errore_Carica_AnnoPrecedente:
        MsgBox(Err().Description)
        ' Resume Next continues after the failing statement, so an error on one row still lets the
        ' loop reach MoveNext and carry on.
        Resume Next


    End Sub

End Module
