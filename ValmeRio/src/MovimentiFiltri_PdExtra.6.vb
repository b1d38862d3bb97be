' Builds SQL text fragments for a movements report from the form's date boxes, its check boxes and
' shared values such as C_DataEsercizio, C_DataBilancio, C_Conto and NomeContabilità.
' F_FiltraDateTot returns a date-range condition that starts with where or and depending on
' whether sqlTemp already contains "where", and it filters on P.datatransazione or P.DataReport
' according to Check2. F_Riporti and F_Apertura each return either an empty string or a single
' summary SELECT over the ledger table, ending in " UNION ", so the caller must append another
' SELECT after it. The two exclude each other: F_Apertura produces text only when DataInizio
' equals C_DataEsercizio, and F_Riporti returns empty in exactly that case.
Partial Friend Class MovimentiFiltri_PdExtra
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' In F_Riporti, picks the joined table and the matching range filter: conti with C.idmastro
    ''' when checked, Gruppicoge with C.idmacro otherwise.
    ''' </summary>
    Public WithEvents Check15 As CheckBox
    ''' <summary>
    ''' When unchecked and C_Badge is not empty by IsNt, F_Riporti adds P.badge to the select list
    ''' and groups by it.
    ''' </summary>
    Public WithEvents CheckBox1 As CheckBox
    ''' <summary>
    ''' When checked, F_Riporti and F_Apertura sum P.DareRendiconto and P.AvereRendiconto; otherwise
    ''' both columns are the constant 0.
    ''' </summary>
    Public WithEvents CheckBox2 As CheckBox

    ''' <summary>
    ''' Returns a condition starting with a line break, or an empty string when no branch matches,
    ''' for example when both dates are set and the start lies on or after C_DataBilancio but before
    ''' C_DataEsercizio without equalling it. Branches are tested in order, so the first match
    ''' decides.
    ''' </summary>
    Private Function F_FiltraDateTot() As String
        F_FiltraDateTot = ""
        Dim DataInizioRip As Date

        ' Start empty, end set: the lower bound comes from F_DataEsercizio() rather than from any
        ' typed date.
        If IsNothing.IsNt(DataInizio.Text) And Not IsNothing.IsNt(DataFine.Text) Then
            ' Because InStr returns 0 when "where" is absent, the fragment opens with where only
            ' if sqlTemp has none yet; otherwise it joins with and.
            If InStr(1, sqlTemp, "where") = 0 Then
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " where "
            Else
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " and "
            End If

            ' Check2 picks the date column compared; every branch below repeats this same choice.
            If Check2.CheckState = CheckState.Checked Then
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.datatransazione "
            Else
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.DataReport "
            End If
            ' Produces " between <F_DataEsercizio> and <DataFine>", each date formatted by
            ' ModuliUniversali.StringaData.
            F_FiltraDateTot = F_FiltraDateTot & vbCrLf & "between " _
                                   & ModuliUniversali.StringaData(Funzioni_datadefinitiva.F_DataEsercizio()) & vbCrLf &
                                   " and " &
                                   ModuliUniversali.StringaData(CDate(DataFine.Text))

        ElseIf IsNothing.IsNt(DataInizio.Text) And IsNothing.IsNt(DataFine.Text) Then
            ' Both dates empty: no upper bound, only a strict lower bound after C_DataBilancio.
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
            F_FiltraDateTot = F_FiltraDateTot & vbCrLf & "> " _
                                   & ModuliUniversali.StringaData(C_DataBilancio)
        ElseIf Not IsNothing.IsNt(DataInizio.Text) And DataInizio.Text = C_DataEsercizio And Not (IsNothing.IsNt(DataFine.Text)) Then
            ' Start equal to C_DataEsercizio with an end date: the range starts at
            ' C_DataEsercizio, so the typed start and the stored value give the same bound.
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
            F_FiltraDateTot = F_FiltraDateTot & vbCrLf & "between " _
                                   & ModuliUniversali.StringaData(C_DataEsercizio) & vbCrLf &
                                   " and " & ModuliUniversali.StringaData(CDate(DataFine.Text))
        ElseIf Not IsNothing.IsNt(DataInizio.Text) And DataInizio.Text = C_DataEsercizio And (IsNothing.IsNt(DataFine.Text)) Then
            ' Start equal to C_DataEsercizio with no end: same open range after C_DataBilancio as
            ' when both dates are empty.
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
            F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " > " _
                                   & ModuliUniversali.StringaData(C_DataBilancio)

        ElseIf Not IsNothing.IsNt(DataInizio.Text) And (CDate(DataInizio.Text) > C_DataEsercizio) And Not IsNothing.IsNt(DataFine.Text) Then
            ' Start after C_DataEsercizio with an end date; the lower bound depends on C_Conto and
            ' C_Fornitore.
            If InStr(1, sqlTemp, "where") = 0 Then
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " where "
            Else
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " and "
            End If
            ' With neither account nor supplier set, the typed start is ignored and the range
            ' begins at C_DataEsercizio.
            If IsNothing.IsNt(C_Conto) And IsNothing.IsNt(C_Fornitore) Then
                If Check2.CheckState = CheckState.Checked Then
                    F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.datatransazione "
                Else
                    F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.DataReport "
                End If
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & "between " _
                                       & ModuliUniversali.StringaData(C_DataEsercizio) & vbCrLf &
                                       " and " & ModuliUniversali.StringaData(CDate(DataFine.Text))
            ElseIf Funzioni_leggi_conto_fornitori.F_Economico(C_Conto) And IsNothing.IsNt(C_Fornitore) Then
                ' An account that F_Economico accepts, with no supplier, is the only case here
                ' that uses the typed start date as the lower bound.
                If Check2.CheckState = CheckState.Checked Then
                    F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.datatransazione "
                Else
                    F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.DataReport "
                End If
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & "between " &
                                       ModuliUniversali.StringaData(CDate(DataInizio.Text)) &
                                       vbCrLf & " and " & ModuliUniversali.StringaData(CDate(DataFine.Text))
            Else
                ' Any other account or supplier combination falls back to the C_DataEsercizio
                ' lower bound.
                If Check2.CheckState = CheckState.Checked Then
                    F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.datatransazione "
                Else
                    F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.DataReport "
                End If
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & "between " _
                                       & ModuliUniversali.StringaData(C_DataEsercizio) & vbCrLf &
                                       " and " & ModuliUniversali.StringaData(CDate(DataFine.Text))
            End If

        ElseIf Not IsNothing.IsNt(DataInizio.Text) And (CDate(DataInizio.Text) < C_DataBilancio) And Not IsNothing.IsNt(DataFine.Text) Then
            ' Start before C_DataBilancio with an end date; instead of C_DataEsercizio, the
            ' fallback lower bound is January 1 of the start date's year.
            If InStr(1, sqlTemp, "where") = 0 Then
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " where "
            Else
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " and "
            End If
            If IsNothing.IsNt(C_Conto) And IsNothing.IsNt(C_Fornitore) Then
                If Check2.CheckState = CheckState.Checked Then
                    F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.datatransazione "
                Else
                    F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.DataReport "
                End If
                ' DateSerial(Year(start), 1, 1) rolls the start back to the first day of its year:
                ' a start in March gives January 1 of that same year.
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & "between " _
                                       & ModuliUniversali.StringaData(DateSerial(Year(CDate(DataInizio.Text)), 1, 1)) &
                                       vbCrLf &
                                       " and " & ModuliUniversali.StringaData(CDate(DataFine.Text))
            ElseIf Funzioni_leggi_conto_fornitori.F_Economico(C_Conto) And IsNothing.IsNt(C_Fornitore) Then
                ' As in the branch above, an F_Economico account with no supplier keeps the exact
                ' typed start.
                If Check2.CheckState = CheckState.Checked Then
                    F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.datatransazione "
                Else
                    F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.DataReport "
                End If
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & "between " &
                                  ModuliUniversali.StringaData(CDate(DataInizio.Text)) & vbCrLf & " and " _
                                  & ModuliUniversali.StringaData(CDate(DataFine.Text))
            Else
                ' Every other combination uses the start of the year again, the same as having no
                ' account and no supplier.
                If Check2.CheckState = CheckState.Checked Then
                    F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.datatransazione "
                Else
                    F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.DataReport "
                End If
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & "between " & ModuliUniversali.StringaData(
                                                DateSerial(Year(CDate(DataInizio.Text)), 1, 1)) &
                                            vbCrLf &
                                            " and " & ModuliUniversali.StringaData(CDate(DataFine.Text))
            End If

        ElseIf Not IsNothing.IsNt(DataInizio.Text) And (CDate(DataInizio.Text) > C_DataBilancio) And IsNothing.IsNt(DataFine.Text) Then
            ' Start after C_DataBilancio with no end date: only a lower bound is written, built
            ' with MaggioreStringaData instead of StringaData.
            If InStr(1, sqlTemp, "where") = 0 Then
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " where "
            Else
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " and "
            End If
            ' Here only C_Conto is tested; C_Fornitore plays no part in the open-ended branches.
            If IsNothing.IsNt(C_Conto) Then
                If Check2.CheckState = CheckState.Checked Then
                    F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.datatransazione "
                Else
                    F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.DataReport "
                End If
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & "> " _
                                       & ModuliUniversali.MaggioreStringaData(
                                               DateSerial(Year(CDate(DataInizio.Text)), 1, 1))
            Else
                ' An F_Economico account keeps the typed start; any other account is widened back
                ' to January 1 of that year.
                If Funzioni_leggi_conto_fornitori.F_Economico(C_Conto) Then
                    If Check2.CheckState = CheckState.Checked Then
                        F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.datatransazione "
                    Else
                        F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.DataReport "
                    End If
                    F_FiltraDateTot = F_FiltraDateTot & vbCrLf & "> " _
                                           & ModuliUniversali.MaggioreStringaData(CDate(DataInizio.Text))
                Else
                    If Check2.CheckState = CheckState.Checked Then
                        F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.datatransazione "
                    Else
                        F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.DataReport "
                    End If
                    F_FiltraDateTot = F_FiltraDateTot & vbCrLf & "> " & ModuliUniversali.MaggioreStringaData(
                                               DateSerial(Year(CDate(DataInizio.Text)), 1, 1))
                End If

            End If

        ElseIf Not IsNothing.IsNt(DataInizio.Text) And (CDate(DataInizio.Text) < C_DataBilancio) And IsNothing.IsNt(DataFine.Text) Then
            ' Start before C_DataBilancio with no end date: the account rules and results are
            ' identical to the branch above.
            If InStr(1, sqlTemp, "where") = 0 Then
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " where "
            Else
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " and "
            End If
            If IsNothing.IsNt(C_Conto) Then
                If Check2.CheckState = CheckState.Checked Then
                    F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.datatransazione "
                Else
                    F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.DataReport "
                End If
                F_FiltraDateTot = F_FiltraDateTot & vbCrLf & "> " & ModuliUniversali.MaggioreStringaData(
                                       DateSerial(Year(CDate(DataInizio.Text)), 1, 1))
            Else
                ' Same split as before: the exact start for an F_Economico account, January 1 of
                ' the start's year otherwise.
                If Funzioni_leggi_conto_fornitori.F_Economico(C_Conto) Then
                    If Check2.CheckState = CheckState.Checked Then
                        F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.datatransazione "
                    Else
                        F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.DataReport "
                    End If
                    F_FiltraDateTot = F_FiltraDateTot & vbCrLf & ">" _
                                           & ModuliUniversali.MaggioreStringaData(CDate(DataInizio.Text))
                Else
                    If Check2.CheckState = CheckState.Checked Then
                        F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.datatransazione "
                    Else
                        F_FiltraDateTot = F_FiltraDateTot & vbCrLf & " P.DataReport "
                    End If
                    F_FiltraDateTot = F_FiltraDateTot & vbCrLf & "> " & ModuliUniversali.MaggioreStringaData(
                                               DateSerial(Year(CDate(DataInizio.Text)), 1, 1))
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Builds a one-row "Riporto dal periodo precedente" SELECT that sums the ledger amounts
    ''' selected by F_Filtra and F_FiltraDateRip, or returns an empty string when no carry-forward
    ''' row is wanted.
    ''' </summary>
    Private Function F_Riporti() As String
        F_Riporti = ""
        ' On the opening date F_Apertura supplies the summary row instead, so returning here
        ' avoids producing two summary rows. DataInizio must hold a valid date here, since CDate
        ' is applied without an emptiness test.
        If CDate(DataInizio.Text) = C_DataEsercizio Then
            Exit Function
        End If
        ' A start of January 1 in the same year as C_DataEsercizio also leaves nothing to carry
        ' forward.
        If Day(CDate(DataInizio.Text)) = 1 And Month(CDate(DataInizio.Text)) = 1 And
           Year(CDate(DataInizio.Text)) = Year(C_DataEsercizio) Then
            Exit Function
        End If

        ' If AvereRendiconto holds text, no carry-forward row is built.
        If Not IsNothing.IsNt(AvereRendiconto.Text) Then
            Exit Function
        End If

        ' The same applies when Text1 holds text.
        If Not IsNothing.IsNt(Text1.Text) Then
            Exit Function
        End If

        Dim DataInizioRip As Date

        DataInizioRip = DateSerial(Year(CDate(DataInizio.Text)), 1, 1)

        ' Every column except the summed amounts is a constant, so without a GROUP BY the query
        ' returns a single aggregate row.
        F_Riporti = "SELECT "
        F_Riporti = F_Riporti & vbCrLf & " 0 as IDTransazione, "
        ' The start date typed by the user, formatted by StringaData, fills both date columns so
        ' the row appears at the start of the report period.
        F_Riporti = F_Riporti & vbCrLf & StringaData(DataInizio.Text) & " AS DataTransazione," &
                    StringaData(DataInizio.Text) & " AS Datareport, "
        F_Riporti = F_Riporti & vbCrLf & " 0 As NumeroTransazione,"
        F_Riporti = F_Riporti & vbCrLf & " '' as Città,"
        F_Riporti = F_Riporti & vbCrLf & " CAST(0 AS BIT) as Spunta , "
        F_Riporti = F_Riporti & vbCrLf & " '' as contoreport, "
        F_Riporti = F_Riporti & vbCrLf & " '' as nomeconto,"
        F_Riporti = F_Riporti & vbCrLf & " '' as Badge,"
        F_Riporti = F_Riporti & vbCrLf & " 'Riporto dal periodo precedente' as Description,"
        F_Riporti = F_Riporti & vbCrLf & " ' ' as Ref_Nr,"
        F_Riporti = F_Riporti & vbCrLf & " '' as Descrizione, "
        ' These four sums are the carried balances, taken over every row that passes the joins and
        ' filters added below.
        F_Riporti = F_Riporti & vbCrLf & " Sum(P.ImportoDepositi) AS ImportoDepositi,"
        F_Riporti = F_Riporti & vbCrLf & " Sum(P.ImportoPrelievi) AS importoprelievi,"
        F_Riporti = F_Riporti & vbCrLf & " Sum(P.EuroDepositi)  AS eurodepositi,"
        F_Riporti = F_Riporti & vbCrLf & " Sum(P.EuroPrelievi)  AS EuroPrelievi,"
        F_Riporti = F_Riporti & vbCrLf & " 0 as Tasso,"
        F_Riporti = F_Riporti & vbCrLf & "  '' as Progetto, "
        F_Riporti = F_Riporti & vbCrLf & "  '' as [Prog Origine], "
        ' The column list keeps the same shape either way; only whether the rendiconto amounts are
        ' summed or zero changes.
        If CheckBox2.CheckState = CheckState.Checked Then
            F_Riporti = F_Riporti & vbCrLf & " ' ' as IsoValuta, "
            F_Riporti = F_Riporti & vbCrLf & " Sum(P.DareRendiconto)  AS DareRendiconto, "
            F_Riporti = F_Riporti & vbCrLf & " Sum(P.AvereRendiconto)  AS AvereRendiconto, "
            F_Riporti = F_Riporti & vbCrLf & " 0 as TassoCambio, "
        Else
            F_Riporti = F_Riporti & vbCrLf & " ' ' as IsoValuta, "
            F_Riporti = F_Riporti & vbCrLf & " 0  AS DareRendiconto, "
            F_Riporti = F_Riporti & vbCrLf & " 0  AS AvereRendiconto, "
            F_Riporti = F_Riporti & vbCrLf & " 0 as TassoCambio, "
        End If
        F_Riporti = F_Riporti & vbCrLf & " '' as Comp,"
        F_Riporti = F_Riporti & vbCrLf & " '' as Amm,"
        F_Riporti = F_Riporti & vbCrLf & " CAST( 0  AS BIT) as Definito, "
        F_Riporti = F_Riporti & vbCrLf & " '' as DataFattura,"
        F_Riporti = F_Riporti & vbCrLf & " '' as tipoiva, "
        F_Riporti = F_Riporti & vbCrLf & " 0 as seziva, "
        F_Riporti = F_Riporti & vbCrLf & " '' as NumeroFatturaAcquisto,"
        ' A non-aggregated P.badge is legal SQL only because the GROUP BY P.badge further down
        ' uses the same condition; change both together, or the query fails.
        If Not (CheckBox1.CheckState = CheckState.Checked) And Not IsNothing.IsNt(C_Badge) Then
            F_Riporti = F_Riporti & vbCrLf & " P.badge,  "
        Else

        End If

        F_Riporti = F_Riporti & vbCrLf & " 0 as idprogettorendiconto,"
        F_Riporti = F_Riporti & vbCrLf & " 0 as IdSede, "
        F_Riporti = F_Riporti & vbCrLf & " 0 as IdSedeCompetenza, "
        F_Riporti = F_Riporti & vbCrLf & " 0 as IdSedeAmm, "
        F_Riporti = F_Riporti & vbCrLf & " 0 as IdGruppo, "
        F_Riporti = F_Riporti & vbCrLf & " 0 as IdConto, "
        F_Riporti = F_Riporti & vbCrLf & " 0 as IdValuta, "
        F_Riporti = F_Riporti & vbCrLf & " 0 as IdContatto "

        F_Riporti = F_Riporti & vbCrLf & " FROM "
        ' NomeContabilità supplies the ledger table name and is inserted directly into the SQL
        ' text.
        F_Riporti = F_Riporti & vbCrLf & " " & NomeContabilità & " AS P "

        ' The joined table supplies the C.idmastro or C.idmacro column that the range filter after
        ' the WHERE refers to.
        If Check15.CheckState = CheckState.Checked Then
            F_Riporti = F_Riporti & vbCrLf & " LEFT JOIN conti AS C ON P.Idconto = C.idconto "
        Else
            F_Riporti = F_Riporti & vbCrLf & " LEFT JOIN Gruppicoge AS C ON P.IdGruppo = C.idGruppo "
        End If

        F_Riporti = F_Riporti & vbCrLf & " LEFT JOIN contatti CC ON P.Idcontatto = CC.idcontatto "

        ' F_Filtra comes before F_FiltraDateRip, and the AND conditions below assume that by this
        ' point the text already holds a WHERE clause.
        F_Riporti = F_Riporti & F_Filtra()
        F_Riporti = F_Riporti & F_FiltraDateRip()

        ' "between 2 and 3 OR > 4" keeps the values 2, 3, 5 and higher and drops 1 and 4 (any
        ' value below 2 is dropped too).
        If Check15.CheckState = CheckState.Checked Then
            F_Riporti = F_Riporti & vbCrLf & " AND " _
                               & "(C.idmastro between  2 and 3 OR C.idmastro > 4)"
        Else
            F_Riporti = F_Riporti & vbCrLf & " AND " _
                               & "(C.idmacro between  2 and 3 OR C.idmacro > 4)"
        End If

        ' When an account is selected, transactions that have any line (matched on
        ' NumeroTransazione and idsede) posted to C_ChiusuraP or C_ChiusuraE are left out of the
        ' carried totals.
        If Not (IsNothing.IsNt(C_Conto)) Then
            F_Riporti = F_Riporti & vbCrLf & " AND "
            F_Riporti = F_Riporti & vbCrLf & " (NOT EXISTS"
            F_Riporti = F_Riporti & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
            F_Riporti = F_Riporti & vbCrLf & "  WHERE"
            F_Riporti = F_Riporti & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
            F_Riporti = F_Riporti & vbCrLf & " and B.idsede = P.idsede)"
            F_Riporti = F_Riporti & vbCrLf & " and ("
            F_Riporti = F_Riporti & vbCrLf & " b.idconto = " & C_ChiusuraP
            F_Riporti = F_Riporti & vbCrLf & " or"
            F_Riporti = F_Riporti & vbCrLf & " b.idconto = " & C_ChiusuraE
            F_Riporti = F_Riporti & ")))  "
        End If

        ' Gives one carry-forward row per badge instead of a single row; this must match the
        ' P.badge column added in the select list.
        If Not (CheckBox1.CheckState = CheckState.Checked) And Not IsNothing.IsNt(C_Badge) Then
            F_Riporti = F_Riporti & vbCrLf & " GROUP BY P.badge  "
        Else

        End If

        ' The trailing UNION means the caller must append another SELECT whose columns line up
        ' with these.
        F_Riporti = F_Riporti & vbCrLf & " UNION "

    End Function

    ''' <summary>
    ''' Builds a one-row "Apertura Periodo Contabile" SELECT that sums the opening entries, but only
    ''' when the start date is exactly C_DataEsercizio; in every other case it returns an empty
    ''' string.
    ''' </summary>
    Private Function F_Apertura() As String
        F_Apertura = ""

        ' An empty start date is tested first, so the CDate below never receives empty text.
        If IsNothing.IsNt(DataInizio.Text) Then
            Exit Function
        End If

        ' This is the exact reverse of F_Riporti's first exit, so at most one of the two returns a
        ' summary row.
        If CDate(DataInizio.Text) <> C_DataEsercizio Then
            Exit Function
        End If

        ' As in F_Riporti, the other columns are constants next to the summed amounts, so the
        ' query yields a single aggregate row.
        F_Apertura = "SELECT "
        F_Apertura = F_Apertura & vbCrLf & " 0 as IDTransazione, "
        F_Apertura = F_Apertura & vbCrLf & StringaData(DataInizio.Text) & " AS DataTransazione," &
                     StringaData(DataInizio.Text) & " AS Datareport, "
        F_Apertura = F_Apertura & vbCrLf & " 0 As NumeroTransazione,"
        F_Apertura = F_Apertura & vbCrLf & " '' as Città,"
        F_Apertura = F_Apertura & vbCrLf & " CAST(0 AS BIT) as Spunta , "
        F_Apertura = F_Apertura & vbCrLf & " '' as contoreport, "
        F_Apertura = F_Apertura & vbCrLf & " '' as nomeconto,"
        F_Apertura = F_Apertura & vbCrLf & " '' as Badge,"
        F_Apertura = F_Apertura & vbCrLf & " 'Apertura Periodo Contabile' as Description,"
        F_Apertura = F_Apertura & vbCrLf & " ' ' as Ref_Nr,"
        F_Apertura = F_Apertura & vbCrLf & " '' as Descrizione, "
        F_Apertura = F_Apertura & vbCrLf & " Sum(P.ImportoDepositi) AS ImportoDepositi,"
        F_Apertura = F_Apertura & vbCrLf & " Sum(P.ImportoPrelievi) AS importoprelievi,"
        F_Apertura = F_Apertura & vbCrLf & " Sum(P.EuroDepositi)  AS eurodepositi,"
        F_Apertura = F_Apertura & vbCrLf & " Sum(P.EuroPrelievi)  AS EuroPrelievi,"
        F_Apertura = F_Apertura & vbCrLf & " 0 as Tasso,"
        ' CheckBox2 controls the rendiconto columns in the same way as in F_Riporti.
        If CheckBox2.CheckState = CheckState.Checked Then
            F_Apertura = F_Apertura & vbCrLf & " ' ' as IsoValuta, "
            F_Apertura = F_Apertura & vbCrLf & " Sum(P.DareRendiconto)  AS DareRendiconto, "
            F_Apertura = F_Apertura & vbCrLf & " Sum(P.AvereRendiconto)  AS AvereRendiconto, "
            F_Apertura = F_Apertura & vbCrLf & " 0 as TassoCambio, "
        Else
            F_Apertura = F_Apertura & vbCrLf & " ' ' as IsoValuta, "
            F_Apertura = F_Apertura & vbCrLf & " 0  AS DareRendiconto, "
            F_Apertura = F_Apertura & vbCrLf & " 0  AS AvereRendiconto, "
            F_Apertura = F_Apertura & vbCrLf & " 0 as TassoCambio, "
        End If
        F_Apertura = F_Apertura & vbCrLf & " CAST( 0  AS BIT) as Definito, "
        F_Apertura = F_Apertura & vbCrLf & " '' as tipoiva, "
        F_Apertura = F_Apertura & vbCrLf & " 0 as seziva, "
        F_Apertura = F_Apertura & vbCrLf & " '' as NumeroFatturaAcquisto,"
        F_Apertura = F_Apertura & vbCrLf & " '' as DataFattura,"
        F_Apertura = F_Apertura & vbCrLf & "  '' as Progetto, "
        F_Apertura = F_Apertura & vbCrLf & " '' as Competenza,"
        F_Apertura = F_Apertura & vbCrLf & " '' as Amm,"
        F_Apertura = F_Apertura & vbCrLf & " 0 as idprogettorendiconto,"
        F_Apertura = F_Apertura & vbCrLf & " 0 as IdSede, "
        F_Apertura = F_Apertura & vbCrLf & " 0 as IdSedeCompetenza, "
        F_Apertura = F_Apertura & vbCrLf & " 0 as IdSedeAmm, "
        F_Apertura = F_Apertura & vbCrLf & " 0 as IdGruppo, "
        F_Apertura = F_Apertura & vbCrLf & " 0 as IdConto, "
        F_Apertura = F_Apertura & vbCrLf & " 0 as IdValuta "

        F_Apertura = F_Apertura & vbCrLf & " FROM "
        F_Apertura = F_Apertura & vbCrLf & " " & NomeContabilità & " AS P "

        ' Only F_Filtra is appended here; the date condition is written below instead of coming
        ' from a date-filter helper.
        F_Apertura = F_Apertura & F_Filtra()

        ' The choice between where and and follows sqlTemp, which holds what F_Filtra appended.
        If Not InStr(1, sqlTemp, "where") = 0 Then
            F_Apertura = F_Apertura & vbCrLf & " and ("
        Else
            F_Apertura = F_Apertura & vbCrLf & " where ("
        End If

        ' Check2 picks the date column, the same way as in F_FiltraDateTot.
        If Check2.CheckState = CheckState.Checked Then
            F_Apertura = F_Apertura & vbCrLf & " P.datatransazione "
        Else
            F_Apertura = F_Apertura & vbCrLf & " P.DataReport "
        End If

        ' Matches rows dated exactly F_DataEsercizio(), not a range.
        F_Apertura = F_Apertura & vbCrLf & " = " & StringaData(F_DataEsercizio())
        F_Apertura = F_Apertura & vbCrLf & " )"
        F_Apertura = F_Apertura & vbCrLf & " AND "
        ' Keeps only transactions that have at least one line, matched on NumeroTransazione and
        ' idsede, on the account returned by Id_contoApertura, so the row sums the opening
        ' transactions.
        F_Apertura = F_Apertura & vbCrLf & " ( EXISTS"
        F_Apertura = F_Apertura & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
        F_Apertura = F_Apertura & vbCrLf & "  WHERE"
        F_Apertura = F_Apertura & vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
        F_Apertura = F_Apertura & vbCrLf & " and B.idsede = P.idsede)"
        F_Apertura = F_Apertura & vbCrLf & " and ("
        F_Apertura = F_Apertura & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoApertura()
        F_Apertura = F_Apertura & ")))  "
        ' As in F_Riporti, the trailing UNION requires the caller to append a SELECT whose columns
        ' line up with this one.
        F_Apertura = F_Apertura & vbCrLf & " UNION "

    End Function

End Class
