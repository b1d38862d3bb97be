' Builds SQL text for the movements query of this form from the state of its date boxes and check
' boxes. F_FiltraDateTot returns the date condition, and F_Riporti returns a carry-forward SELECT
' that ends in UNION. Both read shared form state: the DataInizio and DataFine text, sqlTemp, and
' the C_ fields for the account, supplier, badge and period bounds. F_FiltraDateTot opens its
' fragment with " where " or " and ", depending on whether sqlTemp already holds "where".
' F_Riporti's text must be followed by another SELECT with the same number and order of columns.
Partial Friend Class MovimentiFiltri_Pd
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Returns a connector, the date column and either a "between" range or a "&gt;" bound. The
    ''' first matching branch of the ElseIf chain wins, so the order of the branches decides which
    ''' lower bound is used. If no branch matches, the result stays empty and no date condition is
    ''' added.
    ''' </summary>
    Private Function F_FiltraDateTot() As String
        F_FiltraDateTot = ""
        Dim DataTemp As Date
        ' Start empty, end filled: the range runs from F_DataEsercizio, not C_DataEsercizio as
        ' used by the later branches, up to the typed end date.
        If IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then
            ' InStr returns 0 when the literal "where" is absent from sqlTemp, so the first
            ' condition opens the clause and any later one is chained with "and". Every branch
            ' repeats this test.
            If InStr(1, sqlTemp, "where") = 0 Then
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " where "
            Else
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " and "
            End If
            ' When Check2 is checked the filter applies to P.datatransazione, otherwise to
            ' P.DataReport. Every branch repeats this same choice.
            If Check2.CheckState = CheckState.Checked Then
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.datatransazione "
            Else
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.DataReport "
            End If
            F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " between " & StringaData(F_DataEsercizio)
            F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " and " & StringaData(CDate(DataFine.Text))
        ElseIf IsNt(DataInizio.Text) And IsNt(DataFine.Text) Then

            ' Both boxes empty: there is no upper bound, only dates after C_DataBilancio.
            If InStr(1, sqlTemp, "where") = 0 Then
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " where "
            Else
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " and "
            End If
            If Check2.CheckState = CheckState.Checked Then
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.datatransazione "
            Else
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.DataReport "
            End If
            F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " > " & StringaData(C_DataBilancio)

        ElseIf Not IsNt(DataInizio.Text) And DataInizio.Text = C_DataEsercizio And Not IsNt(DataFine.Text) Then

            ' Start equal to C_DataEsercizio is caught here, before the ">" and "<" branches
            ' below, so those branches never see that value.
            If InStr(1, sqlTemp, "where") = 0 Then
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " where "
            Else
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " and "
            End If
            If Check2.CheckState = CheckState.Checked Then
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.datatransazione "
            Else
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.DataReport "
            End If
            F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " between " & StringaData(C_DataEsercizio)
            F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " and " & StringaData(CDate(DataFine.Text))
        ElseIf Not IsNt(DataInizio.Text) And DataInizio.Text = C_DataEsercizio And IsNt(DataFine.Text) Then
            ' Same start but no end: this gives the same open-ended "> C_DataBilancio" as when
            ' both boxes are empty.
            If InStr(1, sqlTemp, "where") = 0 Then
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " where "
            Else
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " and "
            End If
            If Check2.CheckState = CheckState.Checked Then
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.datatransazione "
            Else
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.DataReport "
            End If
            F_FiltraDateTot = F_FiltraDateTot & vbCrLf & "  > " & StringaData(C_DataBilancio)

        ElseIf Not IsNt(DataInizio.Text) And DataInizio.Text > C_DataEsercizio And Not IsNt(DataFine.Text) Then
            ' Start later than C_DataEsercizio with an end date: the lower bound depends on the
            ' selected account and supplier.
            If InStr(1, sqlTemp, "where") = 0 Then
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " where "
            Else
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " and "
            End If
            ' With no account and no supplier, the range still starts at C_DataEsercizio, not at
            ' the typed start. The final Else below produces identical SQL.
            If IsNt(C_Conto) And IsNt(C_Fornitore) Then
                If Check2.CheckState = CheckState.Checked Then
                    F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.datatransazione "
                Else
                    F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.DataReport "
                End If
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " between " & StringaData(C_DataEsercizio)
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " and " & StringaData(CDate(DataFine.Text))
            ElseIf F_Economico(C_Conto) And IsNt(C_Fornitore) Then
                If Check2.CheckState = CheckState.Checked Then
                    F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.datatransazione "
                Else
                    F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.DataReport "
                End If
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " between " & StringaData(CDate(DataInizio.Text))
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " and " & StringaData(CDate(DataFine.Text))
            Else
                If Check2.CheckState = CheckState.Checked Then
                    F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.datatransazione "
                Else
                    F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.DataReport "
                End If
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " between " & StringaData(C_DataEsercizio)
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " and " & StringaData(CDate(DataFine.Text))
            End If
        ElseIf Not IsNt(DataInizio.Text) And DataInizio.Text < C_DataBilancio And Not IsNt(DataFine.Text) Then
            ' Reached only when no earlier branch matched. The lower bound snaps back to January 1
            ' of the start's year.
            If InStr(1, sqlTemp, "where") = 0 Then
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " where "
            Else
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " and "
            End If
            If IsNt(C_Conto) And IsNt(C_Fornitore) Then
                If Check2.CheckState = CheckState.Checked Then
                    F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.datatransazione "
                Else
                    F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.DataReport "
                End If
                ' Example: a start in March of year Y gives DateSerial(Y, 1, 1), so the range runs
                ' from January 1 of Y to the typed end.
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " between " & StringaData(DateSerial(Year(DataInizio.Text), 1, 1))
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " and " & StringaData(CDate(DataFine.Text))
            ElseIf F_Economico(C_Conto) And IsNt(C_Fornitore) Then
                If Check2.CheckState = CheckState.Checked Then
                    F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.datatransazione "
                Else
                    F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.DataReport "
                End If
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " between " & StringaData(CDate(DataInizio.Text))
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " and " & StringaData(CDate(DataFine.Text))
            Else
                If Check2.CheckState = CheckState.Checked Then
                    F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.datatransazione "
                Else
                    F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.DataReport "
                End If
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " between " & StringaData(DateSerial(Year(DataInizio.Text), 1, 1))
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " and " & StringaData(CDate(DataFine.Text))
            End If
        ElseIf Not IsNt(DataInizio.Text) And DataInizio.Text > C_DataBilancio And IsNt(DataFine.Text) Then
            ' Start after C_DataBilancio with no end: only C_Conto is tested here, and C_Fornitore
            ' is ignored. The bound is built with MaggioreStringaData instead of StringaData.
            If InStr(1, sqlTemp, "where") = 0 Then
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " where "
            Else
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " and "
            End If
            If IsNt(C_Conto) Then
                If Check2.CheckState = CheckState.Checked Then
                    F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.datatransazione "
                Else
                    F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.DataReport "
                End If
                ' No account: strictly after the MaggioreStringaData value for January 1 of the
                ' start's year.
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " > " & MaggioreStringaData(DateSerial(Year(DataInizio.Text), 1, 1))
            Else
                ' An F_Economico account keeps the typed start as the bound. Any other account
                ' falls back to January 1 of the start's year.
                If F_Economico(C_Conto) Then
                    If Check2.CheckState = CheckState.Checked Then
                        F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.datatransazione "
                    Else
                        F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.DataReport "
                    End If
                    F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " > " & MaggioreStringaData(CDate(DataInizio.Text))
                Else
                    If Check2.CheckState = CheckState.Checked Then
                        F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.datatransazione "
                    Else
                        F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.DataReport "
                    End If
                    F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " > " & MaggioreStringaData(DateSerial(Year(DataInizio.Text), 1, 1))
                End If

            End If
        ElseIf Not IsNt(DataInizio.Text) And DataInizio.Text < C_DataBilancio And IsNt(DataFine.Text) Then
            ' Mirrors the branch above for a start earlier than C_DataBilancio and no end.
            If InStr(1, sqlTemp, "where") = 0 Then
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " where "
            Else
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " and "
            End If
            If IsNt(C_Conto) Then
                If Check2.CheckState = CheckState.Checked Then
                    F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.datatransazione "
                Else
                    F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.DataReport "
                End If
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " > " & MaggioreStringaData(DateSerial(Year(DataInizio.Text), 1, 1))
            Else
                If F_Economico(C_Conto) Then
                    If Check2.CheckState = CheckState.Checked Then
                        F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.datatransazione "
                    Else
                        F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.DataReport "
                    End If
                    F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " >" & MaggioreStringaData(CDate(DataInizio.Text))
                Else
                    If Check2.CheckState = CheckState.Checked Then
                        F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.datatransazione "
                    Else
                        F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.DataReport "
                    End If
                    F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " > " & MaggioreStringaData(DateSerial(Year(DataInizio.Text), 1, 1))
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns a SELECT that sums movement amounts into a single row labelled "Riporto dal periodo
    ''' precedente", or one such row per badge. The text ends with " UNION ", so the caller must
    ''' append a SELECT with the same column count and order. An empty result means no carry-forward
    ''' row.
    ''' </summary>
    Private Function F_Riporti() As String
        F_Riporti = ""

        ' No carry-forward when the period starts exactly at C_DataEsercizio, or on January 1 of
        ' C_DataEsercizio's year.
        If DataInizio.Text = C_DataEsercizio Then Exit Function
        If Day(DataInizio.Text) = 1 And Month(DataInizio.Text) = 1 And Year(DataInizio.Text) = Year(C_DataEsercizio) Then Exit Function

        ' Any text in AvereRendiconto or Text1 also suppresses the row.
        If Not IsNt(AvereRendiconto.Text) Then Exit Function
        If Not IsNt(Text1.Text) Then Exit Function


        Dim DataInizioPeriodoprecedente As Date
        DataInizioPeriodoprecedente = DateSerial(Year(DataInizio.Text), 1, 1)

        Dim Condizione As String
        ' Most columns are constants, so the row fits the column layout of the query it is unioned
        ' with. The CAST to BIT gives Spunta a bit type rather than an integer.
        Condizione = "SELECT "
        Condizione = Condizione & vbCrLf & " 0 as IDTransazione, "
        ' Both date columns carry the period start date.
        Condizione = Condizione & StringaData(DataInizio.Text) & " AS DataTransazione," & StringaData(DataInizio.Text) & " AS Datareport, "
        Condizione = Condizione & vbCrLf & " 0 As NumeroTransazione,"
        Condizione = Condizione & vbCrLf & " '' as Città,"
        Condizione = Condizione & vbCrLf & " CAST(0 AS BIT) as Spunta , "
        Condizione = Condizione & vbCrLf & " '' as contoreport, "
        Condizione = Condizione & vbCrLf & " '' as nomeconto,"
        Condizione = Condizione & vbCrLf & " '' as Badge,"
        Condizione = Condizione & vbCrLf & " 'Riporto dal periodo precedente' as Description,"
        Condizione = Condizione & vbCrLf & " ' ' as Ref_Nr,"
        Condizione = Condizione & vbCrLf & " '' as Descrizione, "
        ' Only the four amount columns are real aggregates over the filtered movements.
        Condizione = Condizione & vbCrLf & " Sum(P.ImportoDepositi) AS ImportoDepositi,"
        Condizione = Condizione & vbCrLf & " Sum(P.ImportoPrelievi) AS importoprelievi,"
        Condizione = Condizione & vbCrLf & " Sum(P.EuroDepositi)  AS eurodepositi,"
        Condizione = Condizione & vbCrLf & " Sum(P.EuroPrelievi)  AS EuroPrelievi,"
        Condizione = Condizione & vbCrLf & " 0 as Tasso,"
        Condizione = Condizione & vbCrLf & "  '' as Progetto, "
        ' CheckBox2 chooses between the summed rendiconto columns and zeros. Both branches emit
        ' the same four columns, so the UNION shape is unchanged.
        If CheckBox2.CheckState = CheckState.Checked Then
            Condizione = Condizione & vbCrLf & " ' ' as IsoValuta, "
            Condizione = Condizione & vbCrLf & " Sum(P.DareRendiconto)  AS DareRendiconto, "
            Condizione = Condizione & vbCrLf & " Sum(P.AvereRendiconto)  AS AvereRendiconto, "
            Condizione = Condizione & vbCrLf & " 0 as TassoCambio, "
        Else
            Condizione = Condizione & vbCrLf & " ' ' as IsoValuta, "
            Condizione = Condizione & vbCrLf & " 0  AS DareRendiconto, "
            Condizione = Condizione & vbCrLf & " 0  AS AvereRendiconto, "
            Condizione = Condizione & vbCrLf & " 0 as TassoCambio, "
        End If
        Condizione = Condizione & vbCrLf & " '' as Comp,"
        Condizione = Condizione & vbCrLf & " '' as Amm,"
        Condizione = Condizione & vbCrLf & " CAST( 0  AS BIT) as Definito, "
        Condizione = Condizione & vbCrLf & " '' as DataFattura,"
        Condizione = Condizione & vbCrLf & " '' as tipoiva, "
        Condizione = Condizione & vbCrLf & " 0 as seziva, "
        Condizione = Condizione & vbCrLf & " '' as NumeroFatturaAcquisto,"
        Condizione = Condizione & vbCrLf & " '' as NrPr,"

        ' P.badge is selected under exactly the same condition as the GROUP BY below. Changing one
        ' without the other leaves a non-aggregated column without grouping.
        If CheckBox1.CheckState <> CheckState.Checked And Not IsNt(C_Badge) Then
            Condizione = Condizione & vbCrLf & " P.badge,  "
        Else
        End If
        Condizione = Condizione & vbCrLf & " 0 as idprogettorendiconto,"
        Condizione = Condizione & vbCrLf & " 0 as IdSede, "
        Condizione = Condizione & vbCrLf & " 0 as IdSedeCompetenza, "
        Condizione = Condizione & vbCrLf & " 0 as IdSedeAmm, "
        Condizione = Condizione & vbCrLf & " 0 as IdGruppo, "
        Condizione = Condizione & vbCrLf & " 0 as IdConto, "
        Condizione = Condizione & vbCrLf & " 0 as IdValuta, "
        Condizione = Condizione & vbCrLf & " 0 as IdContatto "
        ' With CheckPdC checked, two extra columns are added. The SELECT unioned after this one
        ' needs matching columns.
        If CheckPdC.CheckState = CheckState.Checked Then
            Condizione = Condizione & vbCrLf & ",'' as BudgetItem "
            Condizione = Condizione & vbCrLf & ",'' as nomeconto"
        End If
        Condizione = Condizione & vbCrLf & " FROM "
        Condizione = Condizione & vbCrLf & " " & NomeContabilità & " AS P "

        ' Alias C exists only when Check15 is checked. G is joined in every case except Check15
        ' with none of CheckCDir, CheckInDir and CheckOH checked. Both inner branches of the Else
        ' are identical.
        If Check15.CheckState = CheckState.Checked Then
            Condizione = Condizione & vbCrLf & " LEFT JOIN conti AS C ON P.Idconto = C.idconto "
            If CheckCDir.CheckState = CheckState.Checked Or CheckInDir.CheckState = CheckState.Checked Or CheckOH.CheckState = CheckState.Checked Then
                Condizione = Condizione & vbCrLf & " LEFT JOIN Gruppicoge AS G ON P.IdGruppo = G.idGruppo "
            End If
        Else
            If CheckCDir.CheckState = CheckState.Checked Or CheckInDir.CheckState = CheckState.Checked Or CheckOH.CheckState = CheckState.Checked Then

                Condizione = Condizione & vbCrLf & " LEFT JOIN Gruppicoge AS G ON P.IdGruppo = G.idGruppo "
            Else
                Condizione = Condizione & vbCrLf & " LEFT JOIN Gruppicoge AS G ON P.IdGruppo = G.idGruppo "
            End If

        End If
        ' Contacts are always joined, whichever grouping table is used.
        Condizione = Condizione & vbCrLf & " LEFT JOIN contatti CC ON P.Idcontatto = CC.idcontatto "
        ' The " AND" conditions appended after these two fragments are valid SQL only if a WHERE
        ' clause precedes them.
        Condizione = Condizione & F_Filtra()
        Condizione = Condizione & F_FiltraDateRip()

        ' The filter uses C.idmastro only when C has been joined, and G.idmacro otherwise. It
        ' keeps values 2, 3 and anything above 4.
        If Check15.CheckState = CheckState.Checked Then
            Condizione = Condizione & vbCrLf & " AND (C.idmastro between  2 and 3 OR C.idmastro > 4)"
        Else
            Condizione = Condizione & vbCrLf & " AND (G.idmacro between  2 and 3 OR G.idmacro > 4)"
        End If

        ' With an account selected, transactions are dropped if any row with the same
        ' NumeroTransazione and idsede posts to C_ChiusuraP or C_ChiusuraE. The three closing
        ' parentheses close the OR group, the subquery and the NOT EXISTS group.
        If Not IsNt(C_Conto) Then
            Condizione = Condizione & vbCrLf & " AND "
            Condizione = Condizione & vbCrLf & " (NOT EXISTS"
            Condizione = Condizione & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
            Condizione = Condizione & vbCrLf & "  WHERE"
            Condizione = Condizione & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
            Condizione = Condizione & vbCrLf & " and B.idsede = P.idsede)"
            Condizione = Condizione & vbCrLf & " and ("
            Condizione = Condizione & vbCrLf & " b.idconto = " & C_ChiusuraP
            Condizione = Condizione & vbCrLf & " or"
            Condizione = Condizione & vbCrLf & " b.idconto = " & C_ChiusuraE
            Condizione = Condizione & ")))  "
        End If
        ' Grouping by badge yields one carry-forward row per badge instead of one overall total.
        If CheckBox1.CheckState <> CheckState.Checked And Not IsNt(C_Badge) Then
            Condizione = Condizione & vbCrLf & " GROUP BY P.badge  "
        End If


        ' The trailing UNION requires the caller to append the main SELECT directly after this
        ' text.
        Condizione = Condizione & vbCrLf & " UNION "


        F_Riporti = Condizione
    End Function
End Class
