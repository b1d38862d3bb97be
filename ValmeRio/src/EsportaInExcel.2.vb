' Builds pieces of SQL text for an export query over the ledger table named by NomeContabilità,
' driven by the DataInizio and DataFine boxes, the Check2 box and the selected C_Conto or
' C_Fornitore. F_FiltraDateTot returns a date condition that opens with where or and, depending on
' whether F_Filtra has already produced a where clause. F_Riporti returns either an empty string
' or a one-row carry-forward SELECT ending in UNION, so whatever follows it must be a SELECT with
' the same column list. Both consult F_DataEsercizio and F_Economico, so the same start date and
' account decide which period each piece covers.
Partial Class EsportaInExcel
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the keyword plus one date condition, with bounds chosen from which date boxes are
    ''' filled, how DataInizio compares with F_DataEsercizio or F_DataBilancio, and whether the
    ''' selected account passes F_Economico.
    ''' </summary>
    Private Function F_FiltraDateTot()
        Dim Stringa As String = ""
        F_FiltraDateTot = ""
        ' InStr gives the position of the match or zero, and a nonzero position counts as True, so
        ' the condition joins an existing where clause with and instead of opening a second where.
        If InStr(1, F_Filtra(), "where") Then
            Stringa = Stringa + vbCrLf + " and "
        Else
            Stringa = Stringa + vbCrLf + " where "
        End If

        ' In every branch below, the column is P.datatransazione when Check2 is checked and
        ' P.DataReport otherwise; only the bounds differ between branches.
        If IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then
            If Check2.CheckState = CheckState.Checked Then
                Stringa = Stringa + vbCrLf + " P.datatransazione "
            Else
                Stringa = Stringa + vbCrLf + " P.DataReport "
            End If
            ' With no start but an end, the range always opens at F_DataEsercizio, whatever
            ' account is selected.
            Stringa = Stringa + vbCrLf + " between " + StringaData(F_DataEsercizio)
            Stringa = Stringa + vbCrLf + " and " + StringaData(CDate(DataFine.Text))
        Else
            If (IsNt(DataInizio.Text) And IsNt(DataFine.Text)) Then
                If Check2.CheckState = CheckState.Checked Then
                    Stringa = Stringa + vbCrLf + " P.datatransazione "
                Else
                    Stringa = Stringa + vbCrLf + " P.DataReport "
                End If
                ' With both boxes empty, the condition is open-ended: everything strictly after
                ' F_DataBilancio.
                Stringa = Stringa + vbCrLf + " > " + StringaData(F_DataBilancio)
            Else
                ' This branch is reached only when IsNt is false for DataInizio, because both
                ' empty-start cases are handled above. The non-short-circuit And therefore only
                ' converts non-empty text, though CDate still throws if that text is not a date.
                If Not IsNt(DataInizio.Text) And CDate(DataInizio.Text) = F_DataEsercizio() And Not IsNt(DataFine.Text) Then
                    If Check2.CheckState = CheckState.Checked Then
                        Stringa = Stringa + vbCrLf + " P.datatransazione "
                    Else
                        Stringa = Stringa + vbCrLf + " P.DataReport "
                    End If
                    Stringa = Stringa + vbCrLf + " between " + StringaData(F_DataEsercizio)
                    Stringa = Stringa + vbCrLf + " and " + StringaData(CDate(DataFine.Text))
                ElseIf Not IsNt(DataInizio.Text) And CDate(DataInizio.Text) = F_DataEsercizio() And IsNt(DataFine.Text) Then
                    If Check2.CheckState = CheckState.Checked Then
                        Stringa = Stringa + vbCrLf + " P.datatransazione "
                    Else
                        Stringa = Stringa + vbCrLf + " P.DataReport "
                    End If
                    Stringa = Stringa + vbCrLf + "  > " + StringaData(F_DataBilancio)
                    'data inizio maggiore di esercizio 
                ElseIf Not IsNt(DataInizio.Text) And CDate(DataInizio.Text) > F_DataEsercizio() And Not IsNt(DataFine.Text) Then
                    ' When the start is after F_DataEsercizio and an end is given, only an
                    ' F_Economico account keeps the typed start. With no account or supplier, or
                    ' with a non-F_Economico account, the range is widened back to
                    ' F_DataEsercizio.
                    If IsNt(C_Conto) And IsNt(C_Fornitore) Then
                        If Check2.CheckState = CheckState.Checked Then
                            Stringa = Stringa + vbCrLf + " P.datatransazione "
                        Else
                            Stringa = Stringa + vbCrLf + " P.DataReport "
                        End If
                        Stringa = Stringa + vbCrLf + " between " + StringaData(F_DataEsercizio)
                        Stringa = Stringa + vbCrLf + " and " + StringaData(CDate(DataFine.Text))

                    Else
                        ' F_Economico receives C_Conto as it stands, even when only C_Fornitore is
                        ' set.
                        If F_Economico(C_Conto) Then
                            If Check2.CheckState = CheckState.Checked Then
                                Stringa = Stringa + vbCrLf + " P.datatransazione "
                            Else
                                Stringa = Stringa + vbCrLf + " P.DataReport "
                            End If
                            Stringa = Stringa + vbCrLf + " between " + StringaData(CDate(DataInizio.Text))
                            Stringa = Stringa + vbCrLf + " and " + StringaData(CDate(DataFine.Text))
                        Else
                            If Check2.CheckState = CheckState.Checked Then
                                Stringa = Stringa + vbCrLf + " P.datatransazione "
                            Else
                                Stringa = Stringa + vbCrLf + " P.DataReport "
                            End If
                            Stringa = Stringa + vbCrLf + " between " + StringaData(F_DataEsercizio)
                            Stringa = Stringa + vbCrLf + " and " + StringaData(CDate(DataFine.Text))
                        End If
                    End If
                Else
                    'data inizio minore di esercizio e data fine non nulla
                    If Not IsNt(DataInizio.Text) And CDate(DataInizio.Text) < F_DataEsercizio() And Not IsNt(DataFine.Text) Then
                        ' When the start is before F_DataEsercizio, an F_Economico account keeps
                        ' the chosen start. Every other case opens at 1 January of the start's
                        ' year.
                        If IsNt(C_Conto) And IsNt(C_Fornitore) Then
                            If Check2.CheckState = CheckState.Checked Then
                                Stringa = Stringa + vbCrLf + " P.datatransazione "
                            Else
                                Stringa = Stringa + vbCrLf + " P.DataReport "
                            End If
                            ' The range opens on 1 January of the start's year. For example, a
                            ' start in mid-March becomes 1 January of that same year, with the
                            ' typed end kept as the upper bound.
                            Stringa = Stringa + vbCrLf + " between " + StringaData(DateSerial(Year(CDate(DataInizio.Text)), 1, 1))
                            Stringa = Stringa + vbCrLf + " and " + StringaData(CDate(DataFine.Text))

                        Else
                            If F_Economico(C_Conto) Then
                                If Check2.CheckState = CheckState.Checked Then
                                    Stringa = Stringa + vbCrLf + " P.datatransazione "
                                Else
                                    Stringa = Stringa + vbCrLf + " P.DataReport "
                                End If
                                Stringa = Stringa + vbCrLf + " between " + StringaData(CDate(DataInizio.Text))
                                Stringa = Stringa + vbCrLf + " and " + StringaData(CDate(DataFine.Text))
                            Else
                                If Check2.CheckState = CheckState.Checked Then
                                    Stringa = Stringa + vbCrLf + " P.datatransazione "
                                Else
                                    Stringa = Stringa + vbCrLf + " P.DataReport "
                                End If
                                Stringa = Stringa + vbCrLf + " between " + StringaData(DateSerial(Year(CDate(DataInizio.Text)), 1, 1))
                                Stringa = Stringa + vbCrLf + " and " + StringaData(CDate(DataFine.Text))
                            End If
                        End If

                    Else
                        'data inizio maggiore di esercizio 
                        If Not IsNt(DataInizio.Text) And CDate(DataInizio.Text) > F_DataBilancio() And IsNt(Me.DataFine.Text) Then
                            ' With no end date, only C_Conto is tested here and not C_Fornitore. A
                            ' supplier-only selection therefore always counts from 1 January of
                            ' the start's year.
                            If IsNt(C_Conto) Then
                                If Check2.CheckState = CheckState.Checked Then
                                    Stringa = Stringa + vbCrLf + " P.datatransazione "
                                Else
                                    Stringa = Stringa + vbCrLf + " P.DataReport "
                                End If
                                ' The lower bound goes through MaggioreStringaData rather than
                                ' StringaData, which is the formatting used for every strict
                                ' greater-than bound in this branch and the next.
                                Stringa = Stringa + vbCrLf + " > " + MaggioreStringaData(DateSerial(Year(CDate(DataInizio.Text)), 1, 1))
                            Else
                                If F_Economico(C_Conto) Then
                                    If Check2.CheckState = CheckState.Checked Then
                                        Stringa = Stringa + vbCrLf + " P.datatransazione "
                                    Else
                                        Stringa = Stringa + vbCrLf + " P.DataReport "
                                    End If
                                    Stringa = Stringa + vbCrLf + " > " + MaggioreStringaData(CDate(DataInizio.Text))
                                Else
                                    If Check2.CheckState = CheckState.Checked Then
                                        Stringa = Stringa + vbCrLf + " P.datatransazione "
                                    Else
                                        Stringa = Stringa + vbCrLf + " P.DataReport "
                                    End If
                                    Stringa = Stringa + vbCrLf + " > " + MaggioreStringaData(DateSerial(Year(CDate(DataInizio.Text)), 1, 1))
                                End If
                            End If
                        Else
                            'data inizio Minore di esercizio 
                            If Not IsNt(DataInizio.Text) And CDate(DataInizio.Text) <= F_DataBilancio() And IsNt(Me.DataFine.Text) Then
                                If IsNt(C_Conto) Then
                                    If Check2.CheckState = CheckState.Checked Then
                                        Stringa = Stringa + vbCrLf + " P.datatransazione "
                                    Else
                                        Stringa = Stringa + vbCrLf + " P.DataReport "
                                    End If
                                    Stringa = Stringa + vbCrLf + " > " + MaggioreStringaData(DateSerial(Year(CDate(DataInizio.Text)), 1, 1))
                                Else
                                    If F_Economico(C_Conto) Then
                                        If Check2.CheckState = CheckState.Checked Then
                                            Stringa = Stringa + vbCrLf + " P.datatransazione "
                                        Else
                                            Stringa = Stringa + vbCrLf + " P.DataReport "
                                        End If
                                        Stringa = Stringa + vbCrLf + " >" + MaggioreStringaData(CDate(DataInizio.Text))
                                    Else
                                        If Check2.CheckState = CheckState.Checked Then
                                            Stringa = Stringa + vbCrLf + " P.datatransazione "
                                        Else
                                            Stringa = Stringa + vbCrLf + " P.DataReport "
                                        End If
                                        Stringa = Stringa + vbCrLf + " > " + MaggioreStringaData(DateSerial(Year(CDate(DataInizio.Text)), 1, 1))
                                    End If
                                End If
                            End If

                        End If
                    End If
                End If

            End If
        End If
        ' Every path appends exactly one column and one comparison, so the result always begins
        ' with the keyword chosen at the top.
        Return Stringa
    End Function

    ''' <summary>
    ''' Returns an empty string unless a carry-forward row is needed, and otherwise a SELECT that
    ''' totals earlier movements into one opening row followed by UNION.
    ''' </summary>
    Private Function F_Riporti() As String
        Dim Stringa As String = ""
        F_Riporti = ""
        ' With no account, group or supplier selected, there is nothing to carry forward.
        If IsNt(C_Conto) And IsNt(Id_gruppoMastro) And IsNt(C_Fornitore) Then Exit Function
        If IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then Exit Function
        ' AndAlso keeps CDate from running on an empty start. A start equal to F_DataEsercizio
        ' needs no carry-forward.
        If Not IsNt(DataInizio.Text) AndAlso CDate(DataInizio.Text) = F_DataEsercizio() Then Exit Function
        If IsNt(DataInizio.Text) Then Exit Function
        ' Start cannot be empty here because of the previous line, so CDate is safe to evaluate. A
        ' start on 1 January needs no carry-forward.
        If Day(CDate(DataInizio.Text)) = 1 And Month(CDate(DataInizio.Text)) = 1 Then Exit Function
        ' Only accounts for which F_Economico is true get a carry-forward row.
        If Not F_Economico(C_Conto) Then Exit Function
        ' The column list uses constants and empty strings so that its count and order line up
        ' with the SELECT joined after UNION. Both dates are set to the typed start, so the row is
        ' dated at the beginning of the requested range.
        Stringa = "SELECT "
        Stringa = Stringa + vbCrLf + "0 as IDTransazione, "
        Stringa = Stringa + vbCrLf + StringaData(CDate(DataInizio.Text)) + " AS DataTransazione,"
        Stringa = Stringa + vbCrLf + StringaData(CDate(DataInizio.Text)) + " AS Datareport, "
        Stringa = Stringa + vbCrLf + "0 As NumeroTransazione,"
        Stringa = Stringa + vbCrLf + "'' as Città,"
        ' The CAST makes the column a BIT rather than an integer, which keeps its type compatible
        ' with the matching column of the other SELECT.
        Stringa = Stringa + vbCrLf + "CAST(0 AS BIT) as Spunta , "

        Stringa = Stringa + vbCrLf + "'' as contoreport, "
        Stringa = Stringa + vbCrLf + "'' as nomeconto,"
        Stringa = Stringa + vbCrLf + "'' as Badge,"
        Stringa = Stringa + vbCrLf + "'Riporto dal periodo precedente' as Description,"
        Stringa = Stringa + vbCrLf + "' ' as Ref_Nr,"

        Stringa = Stringa + vbCrLf + "'' as Descrizione, "
        ' With aggregates and constants but no GROUP BY, SQL returns exactly one row even when
        ' nothing matches; the sums are then NULL.
        Stringa = Stringa + vbCrLf + "Sum(P.ImportoDepositi) AS ImportoDepositi,"
        Stringa = Stringa + vbCrLf + "Sum(P.ImportoPrelievi) AS importoprelievi,"
        Stringa = Stringa + vbCrLf + "Sum(P.EuroDepositi)  AS eurodepositi,"
        Stringa = Stringa + vbCrLf + "Sum(P.EuroPrelievi)  AS EuroPrelievi,"
        Stringa = Stringa + vbCrLf + "0 as Tasso,"
        Stringa = Stringa + vbCrLf + "' ' as IsoValuta, "
        Stringa = Stringa + vbCrLf + "Sum(P.DareRendiconto)  AS DareRendiconto, "
        Stringa = Stringa + vbCrLf + "Sum(P.AvereRendiconto)  AS AvereRendiconto, "

        Stringa = Stringa + vbCrLf + "0 as TassoCambio, "
        Stringa = Stringa + vbCrLf + "'' as tipoiva, "
        Stringa = Stringa + vbCrLf + "0 as seziva, "
        Stringa = Stringa + vbCrLf + "'' as NumeroFatturaAcquisto,"
        Stringa = Stringa + vbCrLf + "'' as DataFattura,"
        Stringa = Stringa + vbCrLf + " '' as Progetto, "
        Stringa = Stringa + vbCrLf + "'' as Competenza,"
        Stringa = Stringa + vbCrLf + "'' as Amm,"
        Stringa = Stringa + vbCrLf + "0 as idprogettorendiconto,"
        Stringa = Stringa + vbCrLf + "0 as IdSede, "
        Stringa = Stringa + vbCrLf + "0 as IdSedeCompetenza, "
        Stringa = Stringa + vbCrLf + "0 as IdSedeAmm, "
        Stringa = Stringa + vbCrLf + "0 as IdGruppo, "
        Stringa = Stringa + vbCrLf + "0 as IdConto, "
        Stringa = Stringa + vbCrLf + "0 as IdValuta "
        Stringa = Stringa + vbCrLf + "FROM "
        Stringa = Stringa + vbCrLf + NomeContabilità + " AS P "
        ' F_Filtra supplies the where clause for the selection, and F_FiltraDateRip adds its own
        ' date limits. The and appended further down depends on a where already being present.
        Stringa = Stringa & F_Filtra()
        Stringa = Stringa & F_FiltraDateRip()

        If Not IsNt(C_Conto) Then
            If F_Economico(C_Conto) Then
                Stringa = Stringa + vbCrLf + " AND "
                Stringa = Stringa + vbCrLf + " (NOT EXISTS"
                Stringa = Stringa + vbCrLf + " (SELECT idconto FROM  " + NomeContabilità + " AS B "
                Stringa = Stringa + vbCrLf + " " + " WHERE"
                ' A row is excluded when any row with the same NumeroTransazione and idsede is
                ' posted to either closing account. This keeps closing entries out of the carried
                ' total.
                Stringa = Stringa + vbCrLf + " (B.NumeroTransazione = P.NumeroTransazione"
                Stringa = Stringa + vbCrLf + " and B.idsede = P.idsede)"
                Stringa = Stringa + vbCrLf + " and ("
                Stringa = Stringa & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
                Stringa = Stringa + vbCrLf + " or"
                Stringa = Stringa & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
                Stringa = Stringa + ")))  "
            End If
        End If
        ' Rows with a NULL in either DareRendiconto or AvereRendiconto are left out before
        ' summing.
        Stringa = Stringa + vbCrLf + " and not Darerendiconto is null and not avererendiconto is null "
        ' Plain UNION also removes duplicate rows across the two SELECTs. The text ends here, so
        ' the caller must append a SELECT with the same columns.
        Stringa = Stringa + vbCrLf + " UNION "
        Return Stringa
    End Function

End Class
