' Converts the accounting movements of one project, plus any projects joined through
' Stringa_Unione, into a destination currency for a report period, using rate rows from a
' per-machine CambiaDiretto table. Applica_NewTassiReportPer works only through module-level
' state: the connection cn, the shared sql buffer, the table name NomeContabilità and the flags
' DataFat, DataRep and S_Unione. Its statements run in a fixed order: clean rate bases, pick a
' rate for each movement, default missing rates to 1, convert and round debit and credit amounts,
' then derive unit prices. Except for the price step, each statement touches only unlocked
' movements dated in the period and after the project's lock date.
Partial Module NuovaApplCambi


    ''' <summary>
    ''' Does work only when QualeUsoD is 7; with any other value it returns without touching the
    ''' database. C_Progetto selects the project, InizioP and FineP bound the period, IsoC is
    ''' written as the currency code of the movements in scope, and IdDest is the destination
    ''' currency id that rate rows must carry in IdValutaR. IdDest is ByVal, so the default given
    ''' below stays local to this call.
    ''' </summary>
    Public Sub Applica_NewTassiReportPer(C_Progetto As Double, InizioP As String, FineP As String, QualeUsoD As Integer, IsoC As String, ByVal IdDest As Double)
        ' Returns at once when IsNothing.IsNt flags QualeUsoD, and likewise for C_Progetto below,
        ' since every statement filters on the project id.
        If IsNothing.IsNt(QualeUsoD) Then
            Exit Sub
        End If
        If IsNothing.IsNt(C_Progetto) Then
            Exit Sub
        End If
        ' A flagged IdDest falls back to 1001, which then appears in every IdValutaR and IdValuta
        ' test below.
        If IsNothing.IsNt(IdDest) Then
            IdDest = 1001
        End If
        ' NomeContabilità is not declared in this method, so filling it here also changes the
        ' table name seen by any later code that reads it.
        If IsNothing.IsNt(NomeContabilità) Then
            NomeContabilità = "PartitaDoppia"
        End If

        If QualeUsoD = 7 Then 'REPORT PER PROGETTO CALCOLATO CON I CAMBI NELLE DATE DEI MOVIMENTI

            ' From here each failing cn.Execute jumps to ERRORE, which reports and resumes at the
            ' following statement, so later steps still run after one fails.
            On Error GoTo ERRORE

            sql = " SELECT  "
            sql = sql & vbCrLf & "  IdProgetto"
            sql = sql & vbCrLf & "            ,Inizio"
            sql = sql & vbCrLf & "            ,Fine"
            sql = sql & vbCrLf & "            ,IsoValuta"
            sql = sql & vbCrLf & "            ,IsoValutaR"
            sql = sql & vbCrLf & "            ,IdValuta"
            sql = sql & vbCrLf & "            ,IdValutaR"
            sql = sql & vbCrLf & "            ,Tasso"
            sql = sql & vbCrLf & "            ,TassoBase"
            sql = sql & vbCrLf & "            ,Dividi"
            sql = sql & vbCrLf & "FROM CambiaDiretto" & NomePc
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " CIE.inizio between " & StringaData(InizioP) & " and " & StringaData(FineP)
            sql = sql & ") "
            sql = sql & " and (IdProgettoRendiconto =" & C_Progetto
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"


            ' A null or zero TassoBase is set to 1 before any rate is divided by it, so
            ' Tasso/TassoBase and TassoBase/Tasso never divide by null or zero on the base side.
            ' This covers only rate rows of C_Progetto whose dates overlap the period.
            sql = " UPDATE CambiaDiretto" & NomePc & " SET TassoBase =1"
            sql = sql & vbCrLf & " WHERE IdProgetto =" & C_Progetto
            sql = sql & vbCrLf & " AND ("
            sql = sql & vbCrLf & " inizio <= " & StringaData(FineP) & " and fine >= " & StringaData(InizioP)
            sql = sql & vbCrLf & " ) "
            sql = sql & vbCrLf & " AND (TassoBase IS NULL or TassoBase=0)"
            cn.Execute(sql)


            ' First pass: each in-scope movement not already in IdDest gets TassoCambio =
            ' Tasso/TassoBase from the rate row whose Inizio to Fine range contains its date. The
            ' date compared is DataFattura when DataFat is set, otherwise datatransazione or
            ' DataReport depending on DataRep. Example: Tasso 1.1 with TassoBase 1 gives 1.1.
            sql = " UPDATE " & NomeContabilità & ""
            sql = sql & vbCrLf & " Set TassoCambio = "
            sql = sql & vbCrLf & " (Select  Max(Tasso/TassoBase) " & " From CambiaDiretto" & NomePc
            ' The same three-way date choice is repeated in all three subqueries of this statement
            ' and of the next pass; the copies must stay identical so the SET value and the WHERE
            ' tests look at the same rate rows.
            If DataFat Then
                sql = sql & vbCrLf & " where Inizio <= " & NomeContabilità & ".DataFattura"
                sql = sql & vbCrLf & " And Fine >= " & NomeContabilità & ".DataFattura"
            Else
                If DataRep = False Then
                    sql = sql & vbCrLf & " where Inizio <= " & NomeContabilità & ".datatransazione"
                    sql = sql & vbCrLf & " And Fine >= " & NomeContabilità & ".datatransazione"
                Else
                    sql = sql & vbCrLf & " where Inizio <= " & NomeContabilità & ".DataReport"
                    sql = sql & vbCrLf & " And Fine >= " & NomeContabilità & ".DataReport"
                End If
            End If

            ' IdProgetto, IdValuta and IdValutaR tie the rate row to the movement's project, its
            ' source currency and the destination currency; when several rows contain the date,
            ' Max keeps the largest ratio.
            sql = sql & vbCrLf & " AND IdProgetto = " & NomeContabilità & ".IdProgettorendiconto"
            sql = sql & vbCrLf & " AND IdValuta = " & NomeContabilità & ".IdValuta"
            sql = sql & vbCrLf & " AND IdValutaR = " & IdDest
            sql = sql & vbCrLf & " )"
            ' The subquery is repeated in the WHERE so that a movement with no matching rate, or
            ' whose ratio is 0, is left out and keeps the TassoCambio it already held instead of
            ' being set to NULL.
            sql = sql & vbCrLf & " WHERE  NOT"
            sql = sql & vbCrLf & " (Select  Max(Tasso/TassoBase) " & " From CambiaDiretto" & NomePc
            If DataFat Then
                sql = sql & vbCrLf & " where Inizio <= " & NomeContabilità & ".DataFattura"
                sql = sql & vbCrLf & " And Fine >= " & NomeContabilità & ".DataFattura"
            Else
                If DataRep = False Then
                    sql = sql & vbCrLf & " where Inizio <= " & NomeContabilità & ".datatransazione"
                    sql = sql & vbCrLf & " And Fine >= " & NomeContabilità & ".datatransazione"
                Else
                    sql = sql & vbCrLf & " where Inizio <= " & NomeContabilità & ".DataReport"
                    sql = sql & vbCrLf & " And Fine >= " & NomeContabilità & ".DataReport"
                End If
            End If
            sql = sql & vbCrLf & " AND IdProgetto = " & NomeContabilità & ".IdProgettorendiconto"
            sql = sql & vbCrLf & " AND IdValuta = " & NomeContabilità & ".IdValuta"
            sql = sql & vbCrLf & " AND IdValutaR = " & IdDest
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " IS NULL"
            sql = sql & vbCrLf & " AND NOT "
            sql = sql & vbCrLf & " (Select  Max(Tasso/TassoBase) " & " From CambiaDiretto" & NomePc
            If DataFat Then
                sql = sql & vbCrLf & " where Inizio <= " & NomeContabilità & ".DataFattura"
                sql = sql & vbCrLf & " And Fine >= " & NomeContabilità & ".DataFattura"
            Else
                If DataRep = False Then
                    sql = sql & vbCrLf & " where Inizio <= " & NomeContabilità & ".datatransazione"
                    sql = sql & vbCrLf & " And Fine >= " & NomeContabilità & ".datatransazione"
                Else
                    sql = sql & vbCrLf & " where Inizio <= " & NomeContabilità & ".DataReport"
                    sql = sql & vbCrLf & " And Fine >= " & NomeContabilità & ".DataReport"
                End If
            End If
            sql = sql & vbCrLf & " AND IdProgetto = " & NomeContabilità & ".IdProgettorendiconto"
            sql = sql & vbCrLf & " AND IdValuta = " & NomeContabilità & ".IdValuta"
            sql = sql & vbCrLf & " AND IdValutaR = " & IdDest
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " =0"


            ' Stringa_Unione is appended inside these parentheses, so whatever it holds combines
            ' with the project test before the AND conditions that follow.
            sql = sql & vbCrLf & " AND (IdProgettorendiconto = " & C_Progetto
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
            ' Movements already in the destination currency are skipped here and are handled
            ' separately further down.
            sql = sql & vbCrLf & " AND NOT (IdValuta = " & IdDest & ")"

            ' Scope filter reused by the later steps: unlocked rows with a date in the period, and
            ' only after the project's DateReportLocked when one is set. The test is strictly
            ' greater, so a movement dated on the lock date itself is not changed.
            sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL)"
            ' The period and lock tests use DataTransazione unless DataRep selects DataReport;
            ' they never use DataFattura, even when DataFat made the rate lookup above use it.
            If DataRep = False Then
                sql = sql & vbCrLf & " AND DataTransazione between " & StringaData(InizioP) & " AND " & StringaData(FineP)
                sql = sql & vbCrLf & " AND ((DataTransazione > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"
            Else
                sql = sql & vbCrLf & " AND DataReport between " & StringaData(InizioP) & " AND " & StringaData(FineP)
                sql = sql & vbCrLf & " AND ((DataReport > (Select DateReportLocked From Progetti where id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"
            End If
            cn.Execute(sql)


            ' Second pass, which must run after the first: movements matched by at least one rate
            ' row with Dividi 0 or NULL are overwritten with TassoBase/Tasso, so those rows divide
            ' by the rate, while rows matched only by nonzero-Dividi rates keep the first pass's
            ' multiplier. Example: Tasso 1.25, TassoBase 1 gives 1.25 in the first pass, then 0.8
            ' here, so 100 in Importodepositi becomes 80.
            sql = " UPDATE " & NomeContabilità & ""
            sql = sql & vbCrLf & " Set TassoCambio = "
            ' Min picks one value when several rate rows overlap, the inverse of the row that
            ' Max picks in the first pass.
            sql = sql & vbCrLf & " (Select Min(TassoBase/ Tasso)" & " From CambiaDiretto" & NomePc

            If DataFat Then
                sql = sql & vbCrLf & " where Inizio <= " & NomeContabilità & ".DataFattura"
                sql = sql & vbCrLf & " And Fine >= " & NomeContabilità & ".DataFattura"
            Else
                If DataRep = False Then
                    sql = sql & vbCrLf & " where Inizio <= " & NomeContabilità & ".datatransazione"
                    sql = sql & vbCrLf & " And Fine >= " & NomeContabilità & ".datatransazione"
                Else
                    sql = sql & vbCrLf & " where Inizio <= " & NomeContabilità & ".DataReport"
                    sql = sql & vbCrLf & " And Fine >= " & NomeContabilità & ".DataReport"
                End If
            End If
            sql = sql & vbCrLf & " AND IdProgetto = " & NomeContabilità & ".IdProgettorendiconto"
            sql = sql & vbCrLf & " AND IdValuta = " & NomeContabilità & ".IdValuta"
            sql = sql & vbCrLf & " AND IdValutaR = " & IdDest
            ' Only rate rows without Dividi set take part in the inverse; the same filter is
            ' repeated in both WHERE subqueries, so the overwrite happens only where this SET
            ' yields a non-null, non-zero value.
            sql = sql & vbCrLf & " AND (Dividi=0 OR Dividi IS NULL)"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " WHERE  NOT"
            sql = sql & vbCrLf & " (Select Min(TassoBase/Tasso) " & " From CambiaDiretto" & NomePc
            If DataFat Then
                sql = sql & vbCrLf & " where Inizio <= " & NomeContabilità & ".DataFattura"
                sql = sql & vbCrLf & " And Fine >= " & NomeContabilità & ".DataFattura"
            Else
                If DataRep = False Then
                    sql = sql & vbCrLf & " where Inizio <= " & NomeContabilità & ".datatransazione"
                    sql = sql & vbCrLf & " And Fine >= " & NomeContabilità & ".datatransazione"
                Else
                    sql = sql & vbCrLf & " where Inizio <= " & NomeContabilità & ".DataReport"
                    sql = sql & vbCrLf & " And Fine >= " & NomeContabilità & ".DataReport"
                End If
            End If
            sql = sql & vbCrLf & " AND IdProgetto = " & NomeContabilità & ".IdProgettorendiconto"
            sql = sql & vbCrLf & " AND IdValuta = " & NomeContabilità & ".IdValuta"
            sql = sql & vbCrLf & " AND IdValutaR = " & IdDest
            sql = sql & vbCrLf & " AND (Dividi=0 OR Dividi IS NULL)"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " IS NULL"
            sql = sql & vbCrLf & " AND NOT "
            sql = sql & vbCrLf & " (Select Min(TassoBase/Tasso) " & " From CambiaDiretto" & NomePc
            If DataFat Then
                sql = sql & vbCrLf & " where Inizio <= " & NomeContabilità & ".DataFattura"
                sql = sql & vbCrLf & " And Fine >= " & NomeContabilità & ".DataFattura"
            Else
                If DataRep = False Then
                    sql = sql & vbCrLf & " where Inizio <= " & NomeContabilità & ".datatransazione"
                    sql = sql & vbCrLf & " And Fine >= " & NomeContabilità & ".datatransazione"
                Else
                    sql = sql & vbCrLf & " where Inizio <= " & NomeContabilità & ".DataReport"
                    sql = sql & vbCrLf & " And Fine >= " & NomeContabilità & ".DataReport"
                End If
            End If
            sql = sql & vbCrLf & " AND IdProgetto = " & NomeContabilità & ".IdProgettorendiconto"
            sql = sql & vbCrLf & " AND IdValuta = " & NomeContabilità & ".IdValuta"
            sql = sql & vbCrLf & " AND IdValutaR = " & IdDest
            sql = sql & vbCrLf & " AND (Dividi=0 OR Dividi IS NULL)"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " =0"

            sql = sql & vbCrLf & " AND (IdProgettorendiconto = " & C_Progetto
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " AND NOT (IdValuta = " & IdDest & ")"

            sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL)"
            If DataRep = False Then
                sql = sql & vbCrLf & " AND DataTransazione between " & StringaData(InizioP) & " AND " & StringaData(FineP)
                sql = sql & vbCrLf & " AND ((DataTransazione > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"
            Else
                sql = sql & vbCrLf & " AND DataReport between " & StringaData(InizioP) & " AND " & StringaData(FineP)
                sql = sql & vbCrLf & " AND ((DataReport > (Select DateReportLocked From Progetti where id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"
            End If
            cn.Execute(sql)


            ' Any in-scope movement still without a usable rate, including destination-currency
            ' ones, gets 1, so the next two steps copy its amounts unchanged rather than leaving
            ' them untouched.
            sql = " UPDATE " & NomeContabilità & ""
            sql = sql & vbCrLf & " Set   TassoCambio = 1"
            sql = sql & vbCrLf & " WHERE "
            sql = sql & vbCrLf & " (TassoCambio  IS NULL OR TassoCambio =0)"
            sql = sql & vbCrLf & " AND (IdProgettorendiconto = " & C_Progetto
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL)"
            If DataRep = False Then
                sql = sql & vbCrLf & " AND DataTransazione between " & StringaData(InizioP) & " AND " & StringaData(FineP)
                sql = sql & vbCrLf & " AND ((DataTransazione > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"
            Else
                sql = sql & vbCrLf & " AND DataReport between " & StringaData(InizioP) & " AND " & StringaData(FineP)
                sql = sql & vbCrLf & " AND ((DataReport > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"
            End If
            cn.Execute(sql)


            sql = " UPDATE " & NomeContabilità & ""
            ' Debit conversion: Importodepositi times the chosen rate, e.g. 100 × 1.1 = 110. The
            ' guard leaves rows with a null or zero rate as they are rather than zeroing their
            ' amounts.
            sql = sql & vbCrLf & " Set DareRendiconto = Importodepositi * TassoCambio"
            sql = sql & vbCrLf & " WHERE  NOT"
            sql = sql & vbCrLf & " TassoCambio IS NULL"
            sql = sql & vbCrLf & " AND NOT TassoCambio =0"
            sql = sql & vbCrLf & " AND (IdProgettorendiconto = " & C_Progetto
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL)"
            If DataRep = False Then
                sql = sql & vbCrLf & " AND DataTransazione between " & StringaData(InizioP) & " AND " & StringaData(FineP)
                sql = sql & vbCrLf & " AND ((DataTransazione > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"
            Else
                sql = sql & vbCrLf & " AND DataReport between " & StringaData(InizioP) & " AND " & StringaData(FineP)
                sql = sql & vbCrLf & " AND ((DataReport > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"
            End If
            cn.Execute(sql)


            sql = " UPDATE " & NomeContabilità & ""
            ' Credit conversion: ImportoPrelievi times the same rate, scoped exactly like the
            ' debit update.
            sql = sql & vbCrLf & " Set AvereRendiconto = ImportoPrelievi * TassoCambio"
            sql = sql & vbCrLf & " WHERE  NOT"
            sql = sql & vbCrLf & " TassoCambio IS NULL"
            sql = sql & vbCrLf & " AND NOT TassoCambio =0"
            sql = sql & vbCrLf & " AND (IdProgettorendiconto = " & C_Progetto
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL)"
            If DataRep = False Then
                sql = sql & vbCrLf & " AND DataTransazione between " & StringaData(InizioP) & " AND " & StringaData(FineP)
                sql = sql & vbCrLf & " AND ((DataTransazione > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"
            Else
                sql = sql & vbCrLf & " AND DataReport between " & StringaData(InizioP) & " AND " & StringaData(FineP)
                sql = sql & vbCrLf & " AND ((DataReport > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"
            End If
            cn.Execute(sql)


            ' Rounds to two decimals only after both multiplications, so the rate is applied to
            ' unrounded inputs; e.g. 33.333 becomes 33.33. The credit side is rounded the same way
            ' next.
            sql = " UPDATE " & NomeContabilità & " Set DareRendiconto = Round(DareRendiconto,2) "
            sql = sql & vbCrLf & " WHERE (IdProgettorendiconto = " & C_Progetto
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL)"
            If DataRep = False Then
                sql = sql & vbCrLf & " AND DataTransazione between " & StringaData(InizioP) & " AND " & StringaData(FineP)
                sql = sql & vbCrLf & " AND ((DataTransazione > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"
            Else
                sql = sql & vbCrLf & " AND DataReport between " & StringaData(InizioP) & " AND " & StringaData(FineP)
                sql = sql & vbCrLf & " AND ((DataReport > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"
            End If
            cn.Execute(sql)


            sql = " UPDATE " & NomeContabilità & " Set AvereRendiconto = Round(AvereRendiconto,2) "
            sql = sql & vbCrLf & " WHERE (IdProgettorendiconto = " & C_Progetto
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL)"
            If DataRep = False Then
                sql = sql & vbCrLf & " AND DataTransazione between " & StringaData(InizioP) & " AND " & StringaData(FineP)
                sql = sql & vbCrLf & " AND ((DataTransazione > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"
            Else
                sql = sql & vbCrLf & " AND DataReport between " & StringaData(InizioP) & " AND " & StringaData(FineP)
                sql = sql & vbCrLf & " AND ((DataReport > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"
            End If
            cn.Execute(sql)


            ' Stamps every in-scope movement, converted or not, with IsoC as its currency code;
            ' single quotes are doubled so the value stays one SQL string literal. Later steps
            ' match on IdValuta, not IsoValuta, so this does not change which rows they pick.
            sql = " UPDATE " & NomeContabilità & " Set IsoValuta = '" & Replace(IsoC, "'", "''") & "'  "
            sql = sql & vbCrLf & " WHERE (IdProgettorendiconto = " & C_Progetto
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL)"
            If DataRep = False Then
                sql = sql & vbCrLf & " AND DataTransazione between " & StringaData(InizioP) & " AND " & StringaData(FineP)
                sql = sql & vbCrLf & " AND ((DataTransazione > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"
            Else
                sql = sql & vbCrLf & " AND DataReport between " & StringaData(InizioP) & " AND " & StringaData(FineP)
                sql = sql & vbCrLf & " AND ((DataReport > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"
            End If
            cn.Execute(sql)

            ' Movements already in IdDest take their source amounts unchanged with rate 1,
            ' replacing what the earlier steps wrote. The rounding steps ran before this one, so
            ' amounts copied here are not rounded.
            sql = " UPDATE " & NomeContabilità & " Set DareRendiconto = ImportoDepositi, AvereRendiconto= ImportoPrelievi, TassoCambio = 1 "
            sql = sql & vbCrLf & " WHERE (IdProgettorendiconto = " & C_Progetto
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " AND (IdValuta = " & IdDest & " )"
            sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL)"
            If DataRep = False Then
                sql = sql & vbCrLf & " AND DataTransazione between " & StringaData(InizioP) & " AND " & StringaData(FineP)
                sql = sql & vbCrLf & " AND ((DataTransazione > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"
            Else
                sql = sql & vbCrLf & " AND DataReport between " & StringaData(InizioP) & " AND " & StringaData(FineP)
                sql = sql & vbCrLf & " AND ((DataReport > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"
            End If
            cn.Execute(sql)


            sql = " UPDATE " & NomeContabilità & " Set TassoCambio = 1  "
            sql = sql & vbCrLf & " WHERE (IdProgettorendiconto = " & C_Progetto
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " AND (IdValuta = " & IdDest & " )"
            sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL)"
            If DataRep = False Then
                sql = sql & vbCrLf & " AND DataTransazione between " & StringaData(InizioP) & " AND " & StringaData(FineP)
                sql = sql & vbCrLf & " AND ((DataTransazione > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"
            Else
                sql = sql & vbCrLf & " AND DataReport between " & StringaData(InizioP) & " AND " & StringaData(FineP)
                sql = sql & vbCrLf & " AND ((DataReport > (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) )"
                sql = sql & vbCrLf & " OR ( (Select DateReportLocked From Progetti WHere Id = " & NomeContabilità & ".IdProgettorendiconto ) IS NULL ))"
            End If
            cn.Execute(sql)

            ' Unit price is (DareRendiconto + AvereRendiconto) / Quantita, e.g. (110 + 0) / 4 =
            ' 27.5. Unlike the steps above, this update and the next filter only on project, so
            ' locked movements and those outside the period are recomputed too.
            sql = "Update " & NomeContabilità & " Set Prezzo = ((DareRendiconto+AvereRendiconto) / Quantita)"
            sql = sql & vbCrLf & " WHERE (IdProgettorendiconto = " & C_Progetto
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " and not (Quantita = 0 or Quantita is null)"
            cn.Execute(sql)

            ' Rows with zero or missing quantity get a NULL price instead of a division by zero;
            ' the two conditions are complementary, so each row of the project gets its Prezzo
            ' from one of the two updates.
            sql = "Update " & NomeContabilità & " Set Prezzo = NULL"
            sql = sql & vbCrLf & " WHERE (IdProgettorendiconto = " & C_Progetto
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " and (Quantita = 0 or Quantita is null)"
            cn.Execute(sql)

            ' Keeps the normal path from falling into the error handler.
            Exit Sub
ERRORE:
            ' Shows the error and saves the failing statement through SalvaInTxtComando; sql still
            ' holds that text because it is only rebuilt after each Execute. Resume Next then
            ' continues with the statement after the failing cn.Execute.
            MsgBox(Err.Description)
            Call SalvaInTxtComando(sql)
            Resume Next

        End If


    End Sub


End Module
