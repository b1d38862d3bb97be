' Cleans up rounding residue in the accounting table named by NomeContabilità, optionally limited
' to one project through idprogettorendiconto. It first writes 0.01 into rendiconto and euro
' columns that are zero while the matching original amount is positive, and rounds the euro and
' original amounts to two decimals. It then sums euro deposits minus withdrawals for each
' NumeroTransazione and idsede pair, and moves any nonzero remainder onto that group's largest
' deposit or withdrawal row, updating a form's progress bar as it goes. Last, euro-currency rows
' get their euro amounts copied into DareRendiconto and AvereRendiconto. All SQL runs on the
' module-level connection cn, and the SQL text is held in the module-level sql; rounding must
' precede the group sums and balancing must precede the final copy.
Partial Module GestionecambiProgetto

    Public Sub ControllaArrotondamentoOld(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef C_Progetto As Double _
        , ByRef Option5 As Boolean)
        'si cerca di eliminare il problema del pareggiamento forzato dell'arrotondamento
        'sovrapponendosi uno importi tra l'altro

        Dim rs As ADODB.Recordset
        Dim NumeroTransazione As Integer, Idsede As Integer, differenza As Decimal
        Dim DataState As String
        ' A missing table name falls back to "Partitadoppia", so every statement below always has
        ' a table to target.
        If IsNothing.IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"


        ' Concatenated as is into the grouping query's DataTransazione filter, so it must already
        ' be in SQL date literal form.
        DataState = DataStartElaborazioneCambi()
        rs = New ADODB.Recordset

        ' From here on, a failing statement raises its error to the caller.
        On Error GoTo 0


        ' A row with a positive deposit but no rendiconto amount on either side gets a 0.01
        ' placeholder on the Dare side. The Avere check keeps rows that already carry a
        ' withdrawal-side value untouched.
        sql = " Update " & NomeContabilità & "  set DareRendiconto = .01 where (DareRendiconto = 0 and importodepositi > 0 and not AvereRendiconto > 0) "
        If Not IsNothing.IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( idprogettorendiconto = " & CStr(C_Progetto)
            ' Stringa_Unione is appended inside the same parentheses as the project test, so it
            ' widens or narrows that single condition rather than the whole WHERE clause.
            If S_Unione Then sql = sql & Stringa_Unione
            sql = sql & vbCrLf & ")"
        End If

        cn.Execute(sql)

        ' Mirror of the previous update for withdrawals. Because each update tests that the other
        ' side is not positive, a row receives at most one of the two placeholders.
        sql = " Update " & NomeContabilità & "  set AvereRendiconto = .01 where (AvereRendiconto = 0 and importoPrelievi > 0 and not DareRendiconto > 0) "
        If Not IsNothing.IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( idprogettorendiconto = " & CStr(C_Progetto)
            If S_Unione Then sql = sql & Stringa_Unione
            sql = sql & vbCrLf & ")"
        End If

        cn.Execute(sql)


        ' Same placeholder rule for the euro columns, but only for transactions dated after
        ' F_DataBilancio.
        sql = " Update " & NomeContabilità & "  set Eurodepositi = .01 where (eurodepositi = 0 and importodepositi > 0 and not EuroPrelievi > 0) "
        sql = sql & vbCrLf & " and"
        sql = sql & vbCrLf & " ( datatransazione "
        sql = sql & vbCrLf & " > " & StringaData(F_DataBilancio)
        sql = sql & vbCrLf & ") "

        If Not IsNothing.IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( idprogettorendiconto = " & CStr(C_Progetto)
            If S_Unione Then sql = sql & Stringa_Unione
            sql = sql & vbCrLf & ")"
        End If
        cn.Execute(sql)


        sql = " Update " & NomeContabilità & "  set EuroPrelievi = .01 where (euroPrelievi = 0 and importoPrelievi > 0 and not EuroDepositi > 0) "
        sql = sql & vbCrLf & " and"
        sql = sql & vbCrLf & " ( datatransazione "
        sql = sql & vbCrLf & " > " & StringaData(F_DataBilancio)
        sql = sql & vbCrLf & ") "

        If Not IsNothing.IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( idprogettorendiconto = " & CStr(C_Progetto)
            If S_Unione Then sql = sql & Stringa_Unione
            sql = sql & vbCrLf & ")"
        End If
        cn.Execute(sql)
        If Not IsNothing.IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and   ( idprogettorendiconto = " & CStr(C_Progetto)
            If S_Unione Then sql = sql & Stringa_Unione
            sql = sql & vbCrLf & ")"
        End If

        ' Rounding to two decimals for rows after Id_DataBilancio happens before the grouping
        ' query, so the differences found below are measured on the stored cent values. Sub-cent
        ' noise therefore never shows up as an imbalance.
        sql = "update " & NomeContabilità & " Set Eurodepositi = Round(Eurodepositi, 2) where dataTransazione > " &
            StringaData(Id_DataBilancio)

        If Not IsNothing.IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and   ( idprogettorendiconto = " & CStr(C_Progetto)
            If S_Unione Then sql = sql & Stringa_Unione
            sql = sql & vbCrLf & ")"
        End If
        cn.Execute(sql)

        sql = "update " & NomeContabilità & " Set EuroPrelievi = Round(EuroPrelievi, 2) where dataTransazione > " &
            StringaData(Id_DataBilancio)

        If Not IsNothing.IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and   ( idprogettorendiconto = " & CStr(C_Progetto)
            If S_Unione Then sql = sql & Stringa_Unione
            sql = sql & vbCrLf & ")"
        End If
        cn.Execute(sql)


        sql = "update " & NomeContabilità & " Set Importodepositi = Round(Importodepositi, 2) where dataTransazione > " &
            StringaData(Id_DataBilancio)

        If Not IsNothing.IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and   ( idprogettorendiconto = " & CStr(C_Progetto)
            If S_Unione Then sql = sql & Stringa_Unione
            sql = sql & vbCrLf & ")"
        End If
        cn.Execute(sql)

        sql = "update " & NomeContabilità & " Set ImportoPrelievi = Round(ImportoPrelievi, 2) where dataTransazione > " &
            StringaData(Id_DataBilancio)

        If Not IsNothing.IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and   ( idprogettorendiconto = " & CStr(C_Progetto)
            If S_Unione Then sql = sql & Stringa_Unione
            sql = sql & vbCrLf & ")"
        End If
        cn.Execute(sql)

        ' Selects each transaction and site group whose euro deposits and withdrawals do not net
        ' to zero. The date range uses DataReport when Option5 is True and datatransazione
        ' otherwise, and rows must also fall after DataState.
        sql = "SELECT "
        sql = sql & vbCrLf & " sum(eurodepositi-europrelievi) as differenza,"
        sql = sql & vbCrLf & " NumeroTransazione,"
        sql = sql & vbCrLf & " idsede"
        sql = sql & vbCrLf & " FROM " & NomeContabilità & " "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " ( "
        If Option5 = True Then
            sql = sql & vbCrLf & "DataReport "
        Else
            sql = sql & vbCrLf & "datatransazione "
        End If

        sql = sql & vbCrLf & " between " & StringaData(DataInizio)
        sql = sql & vbCrLf & " AND " & StringaData(DataFine)
        sql = sql & vbCrLf & ") and ("
        sql = sql & vbCrLf & " DataTransazione "
        sql = sql & vbCrLf & " > " & DataState
        sql = sql & vbCrLf & " ) "

        If Not IsNothing.IsNt(C_Progetto) Then

            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( idprogettorendiconto = " & CStr(C_Progetto)
            If S_Unione Then sql = sql & Stringa_Unione
            sql = sql & vbCrLf & ")"
        End If
        sql = sql & vbCrLf & " group BY "
        sql = sql & vbCrLf & " NumeroTransazione,"
        sql = sql & vbCrLf & " idsede"
        sql = sql & vbCrLf & " having"
        sql = sql & vbCrLf & " sum(eurodepositi-europrelievi) > 0 "
        sql = sql & vbCrLf & " or "
        sql = sql & vbCrLf & " sum(eurodepositi-europrelievi) < 0 "


        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " NumeroTransazione,"
        sql = sql & vbCrLf & " idsede"


        ' A keyset cursor is opened so that RecordCount returns a real count after MoveLast.
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)



        ' P is the progress step per group on a 0 to 10000 scale. For example, 400 groups give P =
        ' 25. With no groups, P stays 0 and the loop never runs.
        P = 0
        PP = 0
        If Not rs.EOF Then
            rs.MoveLast()
            P = rs.RecordCount

            P = Math.Round(10000 / P, 6)
            rs.MoveFirst()
        End If
        ' Only the first loaded form in this chain gets its bar shown. The two budget forms also
        ' show a second bar, which this routine never advances.
        If TreatForms.IsLd("Gestione_BudgetReportAndSAL") Then
            Gestione_BudgetReportAndSAL.ProgressBar1.Visible = True
            Gestione_BudgetReportAndSAL.ProgressBar2.Visible = True
        ElseIf TreatForms.IsLd("Gestione_BudgetReportAndSALExtra") Then
            Gestione_BudgetReportAndSALExtra.ProgressBar1.Visible = True
            Gestione_BudgetReportAndSALExtra.ProgressBar2.Visible = True
        ElseIf TreatForms.IsLd("Cambi_Applica") Then
            Cambi_applica.ProgressBar1.Visible = True
        ElseIf TreatForms.IsLd("CambiReportApplica") Then
            CambiReportApplica.ProgressBar1.Visible = True
        ElseIf TreatForms.IsLd("Cambi_ApplicaInforEuro") Then
            Cambi_ApplicaInforEuro.ProgressBar1.Visible = True
        ElseIf TreatForms.IsLd("Cambi_ApplicaInforEuroFree") Then
            Cambi_ApplicaInforEuroFree.ProgressBar1.Visible = True
        ElseIf TreatForms.IsLd("Cambi_ApplicaUIC") Then
            Cambi_ApplicaUic.ProgressBar1.Visible = True
        ElseIf TreatForms.IsLd("Cambi_ApplicaUICFree") Then
            Cambi_ApplicaUICFree.ProgressBar1.Visible = True
        ElseIf TreatForms.IsLd("CambiApplicaInforEuroSedi") Then
            CambiApplicaInforEuroSedi.ProgressBar1.Visible = True
        ElseIf TreatForms.IsLd("CambiApplicaInforEuroStati") Then
            CambiApplicaInforEuroStati.ProgressBar1.Visible = True
        ElseIf TreatForms.IsLd("CambiApplicaUICSedi") Then
            CambiApplicaUicSedi.ProgressBar1.Visible = True
        ElseIf TreatForms.IsLd("CambiApplicaUICStati") Then
            CambiApplicaUicStati.ProgressBar1.Visible = True
        End If

        differenza = 0
        If rs.EOF Then

        Else

            Do While Not rs.EOF
                NumeroTransazione = rs.Fields("numerotransazione").Value
                Idsede = rs.Fields("idsede").Value
                ' A negative differenza means withdrawals exceed deposits in the group; a positive
                ' one means deposits exceed withdrawals.
                differenza = rs.Fields("Differenza").Value

                If Not IsNothing.IsNt(differenza) Then

                    ' Example: a differenza of -0.01 adds 0.01 to the group's largest positive
                    ' eurodepositi row, which brings the group sum to zero. If the group has no
                    ' positive deposit row, nothing changes and the group stays unbalanced.
                    If differenza < 0 Then
                        sql = "select idtransazione, "
                        sql = sql & vbCrLf & " eurodepositi"
                        sql = sql & vbCrLf & " from " & NomeContabilità
                        sql = sql & vbCrLf & " where "
                        sql = sql & vbCrLf & " NumeroTransazione = " & CStr(NumeroTransazione)
                        sql = sql & vbCrLf & " and idsede = " & CStr(Idsede)
                        sql = sql & vbCrLf & " and eurodepositi > 0 and not eurodepositi is null "
                        sql = sql & vbCrLf & " order by eurodepositi desc"
                        rrcd13.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                        If Not rrcd13.EOF Then

                            rrcd13.MoveFirst()


                            rrcd13.Fields("eurodepositi").Value =
                                rrcd13.Fields("eurodepositi").Value + differenza * -1

                            ' The edited record is handed to Cn_rrcd1Update while rrcd13 is still
                            ' positioned on the changed row.
                            Cn_rrcd1Update(rrcd13)

                        End If

                    Else
                        ' Example: a differenza of 0.02 adds 0.02 to the group's largest
                        ' europrelievi row, so the deposits minus withdrawals sum drops to zero.
                        ' This branch accepts any nonzero withdrawal, not only positive ones.
                        sql = "select idtransazione, "
                        sql = sql & vbCrLf & " EuroPrelievi"
                        sql = sql & vbCrLf & " from " & NomeContabilità
                        sql = sql & vbCrLf & " where "
                        sql = sql & vbCrLf & " NumeroTransazione = " & CStr(NumeroTransazione)
                        sql = sql & vbCrLf & " and idsede = " & CStr(Idsede)
                        sql = sql & vbCrLf & " and europrelievi <> 0 and not europrelievi is null"
                        sql = sql & vbCrLf & " order by europrelievi desc "
                        rrcd13.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


                        If Not rrcd13.EOF Then

                            rrcd13.MoveFirst()

                            rrcd13.Fields("europrelievi").Value = rrcd13.Fields("europrelievi").Value + differenza

                            Cn_rrcd1Update(rrcd13)
                        End If
                    End If



                    ' rrcd13 is opened in both branches, so it is always open at this point.
                    ' Closing it here lets it be reopened for the next group.
                    rrcd13.Close()
                End If
                ' Errors from setting the progress value are ignored until On Error GoTo 0 below,
                ' so a bad bar value cannot stop the balancing.
                On Error Resume Next
                PP = PP + P
                ' Rounding P can push the running total past the bar's top. For example, 7 groups
                ' give P = 1428.571429, and seven steps reach 10000.000003, so PP restarts at P.
                If PP > 10000 Then PP = P
                If TreatForms.IsLd("Gestione_BudgetReportAndSAL") Then
                    Gestione_BudgetReportAndSAL.ProgressBar1.Value = PP
                ElseIf TreatForms.IsLd("Gestione_BudgetReportAndSALExtra") Then
                    Gestione_BudgetReportAndSALExtra.ProgressBar1.Value = PP
                ElseIf TreatForms.IsLd("Cambi_Applica") Then
                    Cambi_applica.ProgressBar1.Value = PP
                ElseIf TreatForms.IsLd("CambiReportApplica") Then
                    CambiReportApplica.ProgressBar1.Value = PP
                ElseIf TreatForms.IsLd("Cambi_ApplicaInforEuro") Then
                    Cambi_ApplicaInforEuro.ProgressBar1.Value = PP
                ElseIf TreatForms.IsLd("Cambi_ApplicaInforEuroFree") Then
                    Cambi_ApplicaInforEuroFree.ProgressBar1.Value = PP
                ElseIf TreatForms.IsLd("Cambi_ApplicaUIC") Then
                    Cambi_ApplicaUic.ProgressBar1.Value = PP
                ElseIf TreatForms.IsLd("Cambi_ApplicaUICFree") Then
                    Cambi_ApplicaUICFree.ProgressBar1.Value = PP
                ElseIf TreatForms.IsLd("CambiApplicaInforEuroSedi") Then
                    CambiApplicaInforEuroSedi.ProgressBar1.Value = PP
                ElseIf TreatForms.IsLd("CambiApplicaInforEuroStati") Then
                    CambiApplicaInforEuroStati.ProgressBar1.Value = PP
                ElseIf TreatForms.IsLd("CambiApplicaUICSedi") Then
                    CambiApplicaUicSedi.ProgressBar1.Value = PP
                ElseIf TreatForms.IsLd("CambiApplicaUICStati") Then
                    CambiApplicaUicStati.ProgressBar1.Value = PP
                End If
                On Error GoTo 0


                rs.MoveNext()

            Loop

        End If
        rs.Close()

        ' This runs after balancing, so euro rows copy their final, balanced euro amounts into the
        ' rendiconto columns. Without wildcards, LIKE 'euro' matches only that exact value, and
        ' the comparison follows the database collation. The copy has no date filter.
        sql = " Update " & NomeContabilità & "  set AvereRendiconto = EuroPrelievi where Isovaluta like 'euro' and not AvereRendiconto = EuroPrelievi "
        If Not IsNothing.IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( idprogettorendiconto = " & CStr(C_Progetto)
            If S_Unione Then sql = sql & Stringa_Unione
            sql = sql & vbCrLf & ")"
        End If

        cn.Execute(sql)


        ' Same copy for the deposit side, so the placeholders and balanced values above propagate
        ' to DareRendiconto for euro rows.
        sql = " Update " & NomeContabilità & "  set DareRendiconto = EuroDepositi where Isovaluta like 'euro' and not DareRendiconto = EuroDepositi "
        If Not IsNothing.IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( idprogettorendiconto = " & CStr(C_Progetto)
            If S_Unione Then sql = sql & Stringa_Unione
            sql = sql & vbCrLf & ")"
        End If

        cn.Execute(sql)

    End Sub
End Module
