' Builds and opens a recordset of account balances summed over a date range, for balance-sheet
' reports. Elabora_Saldi_MastriRep assembles one SQL statement from module-level settings (the
' Raggruppa* flags, ContoInizio/ContoFine, Id_sede, Id_SedeAmm, NomeContabilità) and its own
' arguments. It opens the result into the shared rrcd1 on connection cn. It also writes back to
' NomeContabilità, ContoInizio and ContoFine, so later code sees the defaulted or swapped values.
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.FileIO
Partial Module StampeBilanci1_14
    ''' <summary>
    ''' The result is not returned; callers read it from rrcd1 after the call. DateStart and DateEnd
    ''' bound DataTransazione inclusively, and C_Progetto filters to one project when it is set.
    ''' </summary>
    Public Sub Elabora_Saldi_MastriRep(ByRef DateStart As Date, ByRef DateEnd As Date, ByRef C_Progetto As Double)
        ' The SELECT always yields the same columns in the same order. Each optional grouping adds
        ' either a real column or a literal placeholder ('' or 0) in its slot.
        sql = "SELECT  "
        sql = sql & vbNewLine & " OrdineBilancio.IDMacro, "
        sql = sql & vbNewLine & " OrdineBilancio.Natura, "
        sql = sql & vbNewLine & " GruppiCoGe.idgruppi,"
        sql = sql & vbNewLine & " gruppicoge.Category,"
        sql = sql & vbNewLine & " gruppicoge.Number, "
        sql = sql & vbNewLine & " gruppicoge.Number1, "
        sql = sql & vbNewLine & " gruppicoge.BudgetItem,"
        sql = sql & vbNewLine & " gruppicoge.Gruppi, "

        sql = sql & vbNewLine & " gruppicoge.Sottogruppi,"
        sql = sql & vbNewLine & " gruppicoge.Dettagli, "

        sql = sql & vbNewLine & " contatti.nomesocietà, "

        ' Currency text is selected only when grouping by currency, because only then is
        ' Valute.Descrizione also in GROUP BY.
        If IsNt(RaggruppaValuta) = False Then
            sql = sql & vbNewLine & " Valute.Descrizione, "
        Else
            sql = sql & vbNewLine & "'', "
        End If

        ' With no ledger name set, the Partitadoppia table is used as P. The module variable keeps
        ' this value afterwards.
        If IsNt(NomeContabilità) Then
            NomeContabilità = "Partitadoppia"
        End If

        ' Amounts are summed once per group: original-currency deposits and withdrawals, their
        ' Euro equivalents, and the report's debit/credit columns.
        sql = sql & vbNewLine & " Sum( P.ImportoDepositi) AS [Sum Of ImportoDepositi],"
        sql = sql & vbNewLine & " Sum( P.ImportoPrelievi) AS [Sum Of ImportoPrelievi],"

        sql = sql & vbNewLine & " Sum( P.EuroDepositi) AS [Sum Of EuroDepositi],"
        sql = sql & vbNewLine & " Sum( P.EuroPrelievi) AS [Sum Of EuroPrelievi],"
        sql = sql & vbNewLine & " Sum( P.DareRendiconto) AS [Sum Of DareRendiconto],"
        sql = sql & vbNewLine & " Sum( P.AvereRendiconto) AS [Sum Of AvereRendiconto],"

        sql = sql & vbNewLine & "  P.IsoValuta,"
        ' IsoValuta is always a grouping key, so each row covers one currency code. Averaging the
        ' exchange rate then gives one representative rate per group.
        sql = sql & vbNewLine & " AVG( P.TassoCambio) as TassoCambio,"
        If IsNt(RaggruppaProgetto) = False Then
            sql = sql & vbNewLine & " progetti.TitoloBreve,"
        Else
            sql = sql & vbNewLine & " '', "
        End If

        If IsNt(RaggruppaSede) = False Then
            sql = sql & vbNewLine & " elencosedi.Città ,"
        Else
            sql = sql & vbNewLine & " '', "
        End If

        ' The project and site IDs follow the same rule as their descriptions: the real column
        ' when grouping, otherwise 0.
        If IsNt(RaggruppaProgetto) = False Then
            sql = sql & vbNewLine & "  P.Idprogettorendiconto, "
        Else
            sql = sql & vbNewLine & " 0 , "
        End If

        If IsNt(RaggruppaSede) = False Then
            sql = sql & vbNewLine & "  P.Idsedecompetenza  "
        Else
            sql = sql & vbNewLine & " 0  "
        End If

        ' The administrative-site name is needed whenever that site is filtered on or grouped by.
        ' Both cases add B.città to GROUP BY further down.
        If IsNt(Id_SedeAmm) = False Or IsNt(RaggruppaSedeAmm) = False Then
            sql = sql & vbNewLine & " , B.città as SedeAmministrativa"
        Else
            sql = sql & vbNewLine & " , ' ' as SedeAmministrativa"
        End If

        sql = sql & vbNewLine & " FROM "

        sql = sql & vbNewLine & " gruppicoge "
        ' The ledger table name is concatenated directly into the FROM clause, so NomeContabilità
        ' must be a valid table name.
        sql = sql & vbNewLine & " INNER JOIN " & NomeContabilità & " AS P "

        sql = sql & vbNewLine & " ON gruppicoge.IDGruppo =  P.idgruppo "
        sql = sql & vbNewLine & " left JOIN contatti"
        sql = sql & vbNewLine & " ON contatti.IDcontatto =  P.idcontatto "
        sql = sql & vbNewLine & " left JOIN progetti "
        sql = sql & vbNewLine & " ON  P.idprogettorendiconto = progetti.ID "
        sql = sql & vbNewLine & " left JOIN elencosedi "
        sql = sql & vbNewLine & " ON  P.IdSedeCompetenza = elencosedi.IdSede"
        sql = sql & vbNewLine & " left JOIN valute"
        sql = sql & vbNewLine & " ON  P.IDValuta = valute.id "
        ' This is an inner join, so movements whose account has no OrdineBilancio entry are left
        ' out of the totals.
        sql = sql & vbNewLine & " INNER JOIN OrdineBilancio "
        sql = sql & vbNewLine & " ON GruppiCoGe.IDMacro = OrdineBilancio.IDMacroContiCoge"

        ' elencosedi is joined a second time as B, to resolve the administrative site separately
        ' from the competence site.
        sql = sql & vbNewLine & " left JOIN elencosedi as B ON  P.IdSedeAmm = B.IdSede "

        sql = sql & vbNewLine & " where "
        ' BETWEEN includes both ends of the range. Style 102 asks SQL Server to read the text as
        ' year, month, day.
        sql = sql & vbNewLine & " ( P.DataTransazione BETWEEN CONVERT(DATETIME, '"

        ' Parts are not zero-padded. For example, 5 March 2024 becomes 2024-3-5.
        sql = sql & Year(DateStart) & "-" & Month(DateStart) & "-" & Day(DateStart)
        sql = sql & vbNewLine & " ', 102) AND CONVERT(DATETIME, '"
        sql = sql & Year(DateEnd) & "-" & Month(DateEnd) & "-" & Day(DateEnd)
        sql = sql & vbNewLine & " ', 102))"
        ' The account-range filter applies only when a start account is given. A missing end
        ' account makes the range a single account.
        If IsNt(ContoInizio) = False Then
            If IsNt(ContoFine) Then
                ContoFine = ContoInizio
            End If
            Stringa = ContoInizio
            ' A reversed range is swapped through Stringa. For example, start "05" and end "03"
            ' becomes BETWEEN N'03' AND N'05'.
            If ContoInizio > ContoFine Then
                ContoInizio = ContoFine
                ContoFine = Stringa
            End If

            sql = sql & vbNewLine & " AND "
            sql = sql & vbNewLine & " (gruppicoge.BudgetItem BETWEEN N'"
            ' Single quotes are doubled so the account codes stay inside the N'...' literals.
            sql = sql & Replace(ContoInizio, "'", "''") & "'"
            sql = sql & vbNewLine & " AND N'"
            sql = sql & Replace(ContoFine, "'", "''") & "'"
            sql = sql & vbNewLine & " ) "

        End If

        ' The project filter works independently of RaggruppaProgetto: it narrows the rows even
        ' when they are not grouped by project.
        If IsNt(C_Progetto) = False Then
            sql = sql & vbNewLine & " AND "
            sql = sql & vbNewLine & " ( P.Idprogettorendiconto = "
            sql = sql & C_Progetto
            sql = sql & vbNewLine & ") "
        End If

        ' The competence-site and administrative-site filters are numeric comparisons added
        ' straight into the text.
        If IsNt(Id_sede) = False Then
            sql = sql & vbNewLine & " AND"
            sql = sql & vbNewLine & " ( P.IdSedeCompetenza = "
            sql = sql & Id_sede
            sql = sql & vbNewLine & ")"
        End If

        If IsNt(Id_SedeAmm) = False Then
            sql = sql & vbNewLine & " AND"
            sql = sql & vbNewLine & " ( P.IdSedeamm = "
            sql = sql & Id_SedeAmm
            sql = sql & vbNewLine & ")"
        End If




        ' The GROUP BY keys match the non-aggregated SELECT columns. Optional keys are added under
        ' exactly the same conditions as their SELECT counterparts.
        sql = sql & vbNewLine & " group by "
        sql = sql & vbNewLine & " OrdineBilancio.IDMacro, "
        sql = sql & vbNewLine & " OrdineBilancio.Natura, "
        sql = sql & vbNewLine & " GruppiCoGe.idgruppi,"
        sql = sql & vbNewLine & " gruppicoge.Category,"
        sql = sql & vbNewLine & " gruppicoge.Number, "
        sql = sql & vbNewLine & " gruppicoge.Number1, "
        sql = sql & vbNewLine & " gruppicoge.BudgetItem,"
        sql = sql & vbNewLine & " gruppicoge.Gruppi, "
        sql = sql & vbNewLine & " gruppicoge.Sottogruppi,"
        sql = sql & vbNewLine & " gruppicoge.Dettagli, "
        sql = sql & vbNewLine & "  P.IsoValuta,"
        sql = sql & vbNewLine & " contatti.nomesocietà "

        If IsNt(Id_SedeAmm) = False Or IsNt(RaggruppaSedeAmm) = False Then

            sql = sql & vbNewLine & " , B.città"
        End If
        If IsNt(RaggruppaValuta) = False Then
            sql = sql & vbNewLine & ",  Valute.Descrizione "
        End If
        If IsNt(RaggruppaProgetto) = False Then
            sql = sql & vbNewLine & ", progetti.TitoloBreve"
        End If
        If IsNt(RaggruppaSede) = False Then
            sql = sql & vbNewLine & ", elencosedi.Città"
        End If
        If IsNt(RaggruppaProgetto) = False Then
            sql = sql & vbNewLine & ",  P.Idprogettorendiconto "
        End If
        If IsNt(RaggruppaSede) = False Then
            sql = sql & vbNewLine & ",  P.Idsedecompetenza  "
        End If
        ' Sorting always starts with IDMacro and Natura, then BudgetItem, then any active grouping
        ' keys in the order site, project, currency.
        sql = sql & vbNewLine & " ORDER BY "
        sql = sql & vbNewLine & " OrdineBilancio.IDMacro, "
        sql = sql & vbNewLine & " OrdineBilancio.Natura, "
        ' This branch covers the case with no grouping flags set. It has no GoTo because none of
        ' the checks that follow can match it.
        If IsNt(RaggruppaProgetto) = True And IsNt(RaggruppaSede) = True And IsNt(RaggruppaValuta) = True Then
            sql = sql & vbNewLine & " gruppicoge.BudgetItem"
        End If
        If IsNt(RaggruppaSede) = False And IsNt(RaggruppaProgetto) = True And IsNt(RaggruppaValuta) = True Then
            sql = sql & vbNewLine & " gruppicoge.BudgetItem,  "
            sql = sql & vbNewLine & "  P.Idsedecompetenza"
            ' Each combination of the three flags matches exactly one branch. The GoTo skips the
            ' remaining checks once the ORDER BY is complete.
            GoTo ok
        End If
        If IsNt(RaggruppaSede) = False And IsNt(RaggruppaProgetto) = False And IsNt(RaggruppaValuta) = True Then
            sql = sql & vbNewLine & " gruppicoge.BudgetItem,  "
            sql = sql & vbNewLine & "  P.Idsedecompetenza, "
            sql = sql & vbNewLine & " progetti.TitoloBreve"
            GoTo ok
        End If
        If IsNt(RaggruppaSede) = False And IsNt(RaggruppaProgetto) = False And IsNt(RaggruppaValuta) = False Then
            sql = sql & vbNewLine & " gruppicoge.BudgetItem,"
            sql = sql & vbNewLine & "  P.Idsedecompetenza, "
            sql = sql & vbNewLine & " progetti.TitoloBreve,"
            sql = sql & vbNewLine & " Valute.descrizione"

            GoTo ok
        End If

        If IsNt(RaggruppaSede) = True And IsNt(RaggruppaProgetto) = False And IsNt(RaggruppaValuta) = False Then
            sql = sql & vbNewLine & " gruppicoge.BudgetItem,"
            sql = sql & vbNewLine & " progetti.TitoloBreve,"
            sql = sql & vbNewLine & " Valute.descrizione "
            GoTo ok
        End If
        If IsNt(RaggruppaSede) = False And IsNt(RaggruppaProgetto) = True And IsNt(RaggruppaValuta) = False Then
            sql = sql & vbNewLine & " gruppicoge.BudgetItem,"
            sql = sql & vbNewLine & "  P.Idsedecompetenza, "
            sql = sql & vbNewLine & " Valute.descrizione"
            GoTo ok
        End If

        If IsNt(RaggruppaSede) = True And IsNt(RaggruppaProgetto) = True And IsNt(RaggruppaValuta) = False Then
            sql = sql & vbNewLine & " gruppicoge.BudgetItem,"
            sql = sql & vbNewLine & " Valute.descrizione "
            GoTo ok
        End If

        If IsNt(RaggruppaSede) = True And IsNt(RaggruppaProgetto) = False And IsNt(RaggruppaValuta) = True Then
            sql = sql & vbNewLine & " gruppicoge.BudgetItem,"
            sql = sql & vbNewLine & " progetti.TitoloBreve "
            GoTo ok
        End If

' All branches join here with the statement finished.
ok:
        ' Any error while opening, including opening rrcd1 while it is already open, jumps to L0
        ' instead of propagating.
        On Error GoTo L0
        ' A keyset cursor with pessimistic locking is requested on the shared connection cn.
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Exit Sub
' On failure, Close_rrcd is called and the sub returns without raising an error, so callers must
' check rrcd1 themselves.
L0:
        Close_rrcd()
        Exit Sub
    End Sub
End Module
