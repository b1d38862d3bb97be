' Builds SQL text fragments that each begin with UNION and add opening-balance rows to a larger
' ledger query. One fragment totals by account group, one by account for a single currency, and
' one by contact. Every fragment reads the ledger table named by NomeContabilità. It keeps only
' postings dated exactly DataBilancio that belong to a transaction with a line on the account from
' Id_contoApertura(), then sums their amounts. Optional project, site, administrative-site and
' from–to filters are added only when set, and all three functions write into the shared Ssql and
' return its final text, which must fit a caller query with matching column positions.
Partial Module StampeBilanci1_14
    ''' <summary>
    ''' Returns a 23-column UNION branch with one opening-balance row per account group, project and
    ''' contact, and per currency, site or project where those are grouped. Amounts are given both
    ''' in the original currency and in euro. The ByRef arguments are only read.
    ''' </summary>
    Private Function F_StrAperturaMastri(ByRef DataBilancio As Date, ByRef DataInizio As Date,
                                         ByRef DataFine As Date, ByRef C_Progetto As Double, ByRef C_Sede As Integer, ByRef MastroInizio As String, ByRef MastroFine As String, ByRef C_SedeAmm As Double,
                                         Optional ByRef SiNo As Boolean = False) As String

        ' The result starts empty and is replaced with the finished text at the end. Ssql is the
        ' module's shared buffer, so any text already in it is lost by this call.
        F_StrAperturaMastri = ""

        ' Column order must match the outer query, because UNION pairs columns by position, not by
        ' alias.
        Ssql = " UNION SELECT  "
        Ssql = Ssql & vbCrLf & " gruppicoge.idgruppo,"
        Ssql = Ssql & vbCrLf & " gruppicoge.budgetitem,"
        Ssql = Ssql & vbCrLf & " gruppicoge.Dettagli,"
        Ssql = Ssql & vbCrLf & " gruppicoge.IDMacro,"


        ' DataInizio and DataFine are emitted as constants from StringaData, so every row carries
        ' the report period rather than a ledger date.
        Ssql = Ssql & StringaData(DataInizio) & " As DataInizio,"
        Ssql = Ssql & StringaData(DataFine) & " As Datafine,"
        Ssql = Ssql & vbCrLf & "  P.IdProgetto, "
        Ssql = Ssql & vbCrLf & "  P.IDContatto, "
        ' With RaggruppaValuta off, every row reports the literal currency id 1001 and the GROUP
        ' BY omits P.IdValuta, so amounts in all currencies merge into one row.
        If RaggruppaValuta = True Then
            Ssql = Ssql & vbCrLf & "  P.IdValuta,"
        Else
            Ssql = Ssql & vbCrLf & "  1001 as IdValuta,"
        End If
        ' A site or project column is selected only when its filter is set, and 0 is emitted
        ' otherwise. The GROUP BY below adds the same column whenever the filter is set, so a
        ' selected column is always grouped.
        If Not IsNothing.IsNt(C_Sede) Then
            Ssql = Ssql & vbCrLf & "   P.idsedecompetenza,"
        Else
            Ssql = Ssql & vbCrLf & "  0 as idsedecompetenza,"
        End If

        If Not IsNothing.IsNt(C_SedeAmm) Then
            Ssql = Ssql & vbCrLf & "   P.idsedeamm,"
        Else
            Ssql = Ssql & vbCrLf & "  0 as idsedeamm,"
        End If
        If Not IsNothing.IsNt(C_Progetto) Then
            Ssql = Ssql & vbCrLf & "   P.idprogettorendiconto,"
        Else
            Ssql = Ssql & vbCrLf & "  0 as idprogettorendiconto,"
        End If


        ' The opening row uses DataInizio as both transaction and invoice date, even though the
        ' postings are read on DataBilancio.
        Ssql = Ssql & StringaData(DataInizio) & " AS DataTransazione,"
        Ssql = Ssql & StringaData(DataInizio) & " As DataFattura, "
        Ssql = Ssql & vbCrLf & " '' as NumeroFatturaAcquisto, "
        ' Only the client language code IT gives the Italian label; any other code falls back to
        ' English.
        Select Case ModuleTraduzioni.Id_LinguaClient
            Case "IT"
                Ssql = Ssql & vbCrLf & " 'Bilancio di apertura' "
            Case Else
                Ssql = Ssql & vbCrLf & " 'Opening Balance' "
        End Select


        Ssql = Ssql & vbCrLf & "                    as Description,"
        Ssql = Ssql & vbCrLf & " ' ' as Ref_Nr,"
        ' Casting to decimal(18, 2) rounds each total to two decimals; deposits of 10.005 and
        ' 5.001 sum to 15.006 and come out as 15.01.
        Ssql = Ssql & vbCrLf & " cast( Sum( P.ImportoDepositi)  AS decimal(18, 2)) AS ImportoDepositi,"
        Ssql = Ssql & vbCrLf & " cast( Sum( P.ImportoPrelievi)  AS decimal(18, 2)) AS importoprelievi,"
        Ssql = Ssql & vbCrLf & " cast( Sum( P.EuroDepositi)  AS decimal(18, 2)) AS eurodepositi,"
        Ssql = Ssql & vbCrLf & " cast( Sum( P.EuroPrelievi)  AS decimal(18, 2)) AS EuroPrelievi,"
        ' Min picks one transaction number per group as a reference. IdTransazione is fixed at 0
        ' because the row sums many lines.
        Ssql = Ssql & vbCrLf & " Min(NumeroTransazione) as NumeroTransazione, 0 as IdTransazione"
        Ssql = Ssql & vbCrLf & " From " & NomeContabilità & " AS P  INNER  join gruppicoge on gruppicoge.idgruppo =  P.idgruppo"


        Ssql = Ssql & vbCrLf & " WHERE"

        ' Equality, not a range: only postings dated exactly DataBilancio count as the opening
        ' entry.
        Ssql = Ssql & vbCrLf & " ( P.DataTransazione = " & StringaData(DataBilancio) & ")"
        ' The correlated EXISTS keeps a line only when some line with the same transaction number
        ' and site posts to the account from Id_contoApertura(). As a result, every line of such a
        ' transaction passes, not just the line on that account.
        Ssql = Ssql & vbCrLf & " and ( EXISTS"
        Ssql = Ssql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        Ssql = Ssql & vbCrLf & "  WHERE"
        Ssql = Ssql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
        Ssql = Ssql & vbCrLf & " and B.idsede =  P.idsede"
        Ssql = Ssql & vbCrLf & " and ("
        Ssql = Ssql & vbCrLf & " b.idconto = " & Id_contoApertura()
        Ssql = Ssql & vbCrLf & " )))"

        ' SiNo narrows the rows to groups whose IDMacro is 4. Its default of False leaves all
        ' groups in.
        If SiNo = True Then
            Ssql = Ssql & vbCrLf & " And gruppicoge.idmacro = 4"
        End If

        ' Numeric filters are concatenated directly; for example, C_Progetto 12 adds (
        ' P.idprogettorendiconto= 12).
        If Not IsNothing.IsNt(C_Progetto) Then
            Ssql = Ssql & vbCrLf & " And "
            Ssql = Ssql & vbCrLf & " ( P.idprogettorendiconto= " & C_Progetto & ")"
        End If
        If Not IsNothing.IsNt(C_Sede) Then
            Ssql = Ssql & vbCrLf & " And "
            Ssql = Ssql & vbCrLf & " ( P.idsedecompetenza=" & C_Sede & vbCrLf & ") "
        End If

        If Not IsNothing.IsNt(C_SedeAmm) Then
            Ssql = Ssql & vbCrLf & " And "
            Ssql = Ssql & vbCrLf & " ( P.idsedeAmm=" & C_SedeAmm & ")"
        End If
        ' The range applies only when both bounds are set, and quotes in the bounds are doubled.
        ' BETWEEN is inclusive and compares text, so with bounds 100 and 200 a budget item 1500
        ' also falls inside.
        If IsNothing.IsNt(MastroInizio) = False And IsNothing.IsNt(MastroFine) = False Then
            Ssql = Ssql & vbCrLf & " And "
            Ssql = Ssql & vbCrLf & " gruppicoge.budgetitem between '" & Replace(MastroInizio, "'", "''") & "' And '" & Replace(MastroFine, "'", "''") & "' "
        End If

        ' IDMacro closes the list without a comma, so each optional column above can end with one.
        Ssql = Ssql & vbCrLf & " GROUP BY "
        Ssql = Ssql & vbCrLf & " gruppicoge.idgruppo,"
        Ssql = Ssql & vbCrLf & " gruppicoge.budgetitem,"
        Ssql = Ssql & vbCrLf & " gruppicoge.Dettagli,"
        Ssql = Ssql & vbCrLf & "  P.idprogetto, "
        Ssql = Ssql & vbCrLf & "  P.IDContatto,"

        If RaggruppaValuta = True Then
            Ssql = Ssql & vbCrLf & "  P.IdValuta,"
        End If

        ' Sites and project are grouped when their Raggruppa flag is on or when the matching
        ' filter is set.
        If RaggruppaSede = True Or Not IsNothing.IsNt(C_Sede) Then
            Ssql = Ssql & vbCrLf & "  P.idsedecompetenza,"
        End If
        If RaggruppaSedeAmm = True Or Not IsNothing.IsNt(C_SedeAmm) Then
            Ssql = Ssql & vbCrLf & "  P.idsedeamm,"
        End If

        If RaggruppaProgetto = True Or Not IsNothing.IsNt(C_Progetto) Then
            Ssql = Ssql & vbCrLf & "  P.idprogettorendiconto,"
        End If
        Ssql = Ssql & vbCrLf & " gruppicoge.IDMacro"


        F_StrAperturaMastri = Ssql

    End Function
    ''' <summary>
    ''' Returns a 28-column UNION branch for one currency text, Curr. It gives one row per account
    ''' group, account, project, contact, currency, transaction date, invoice date and description.
    ''' Each row carries the deposit, withdrawal, DareBLoco and AvereBLoco totals and the mean
    ''' TassoBil.
    ''' </summary>
    Private Function F_StrAperturaMastriCur(ByVal Curr As String, ByRef DataBilancio As Date,
                                            ByRef DataInizio As Date, ByRef DataFine As Date,
                                            ByRef C_Progetto As Double, ByRef C_Sede As Integer,
                                            ByRef MastroInizio As String,
                                            ByRef MastroFine As String,
                                            ByRef C_SedeAmm As Double, Optional ByRef SiNo As Boolean = False) As String

        F_StrAperturaMastriCur = ""

        Ssql = " UNION SELECT  "
        Ssql = Ssql & vbCrLf & " gruppicoge.idgruppo,"
        Ssql = Ssql & vbCrLf & " gruppicoge.budgetitem,"
        Ssql = Ssql & vbCrLf & " gruppicoge.Dettagli,"
        Ssql = Ssql & vbCrLf & " gruppicoge.IDMacro,"
        ' Unlike F_StrAperturaMastri, P.IDConto is selected and grouped, so each account within a
        ' group gets its own row.
        Ssql = Ssql & vbCrLf & "  P.IDConto,"
        Ssql = Ssql & StringaData(DataInizio) & " As DataInizio,"
        Ssql = Ssql & StringaData(DataFine) & " As DataFine,"
        Ssql = Ssql & vbCrLf & "  P.IdProgetto, "
        Ssql = Ssql & vbCrLf & "  P.IDContatto, "
        Ssql = Ssql & vbCrLf & "  P.IdValuta,"
        ' Three unnamed literal zeros are emitted, so this branch neither selects nor groups any
        ' site or project column.
        Ssql = Ssql & vbCrLf & " 0,"
        Ssql = Ssql & vbCrLf & " 0,"
        Ssql = Ssql & vbCrLf & " 0,"
        ' The real DataTransazione, DataFattura and Description are kept and grouped, so postings
        ' to one account with different descriptions stay on separate rows.
        Ssql = Ssql & vbCrLf & " DataTransazione,"
        Ssql = Ssql & vbCrLf & " DataFattura, "
        Ssql = Ssql & vbCrLf & " '', "
        Ssql = Ssql & vbCrLf & " Description,"
        Ssql = Ssql & vbCrLf & " '',"

        Ssql = Ssql & vbCrLf & "  Sum( P.ImportoDepositi)"
        Ssql = Ssql & vbCrLf & ",  Sum( P.ImportoPrelievi)"

        Ssql = Ssql & vbCrLf & ",  Sum( P.DareBLoco)"

        Ssql = Ssql & vbCrLf & ",  Sum( P.AvereBLoco) "
        ' IsoValuta is the Curr argument with single quotes doubled, repeated on every row
        ' whatever P.IdValuta holds.
        Ssql = Ssql & vbCrLf & ", '" & Replace(Curr, "'", "''") & "'  as IsoValuta,"
        ' AVG gives the mean TassoBil of the grouped lines.
        Ssql = Ssql & vbCrLf & " AVG( P.TassoBil),"
        Ssql = Ssql & vbCrLf & " Min( P.NumeroTransazione), "
        Ssql = Ssql & vbCrLf & " 0"

        Ssql = Ssql & vbCrLf & " From " & NomeContabilità & " AS P  INNER  join gruppicoge on gruppicoge.idgruppo =  P.idgruppo"

        Ssql = Ssql & vbCrLf & " WHERE"
        Ssql = Ssql & vbCrLf & " ( P.DataTransazione = " & StringaData(DataBilancio) & ")"

        If SiNo = True Then
            Ssql = Ssql & vbCrLf & " And gruppicoge.idmacro = 4"
        End If

        If Not IsNothing.IsNt(C_Progetto) Then
            Ssql = Ssql & vbCrLf & " And "
            Ssql = Ssql & vbCrLf & " ( P.idprogettorendiconto= " & C_Progetto & ")"
        End If

        If Not IsNothing.IsNt(C_SedeAmm) Then
            Ssql = Ssql & vbCrLf & " And "
            Ssql = Ssql & vbCrLf & " ( P.idsedeAmm=" & C_SedeAmm & ")"
        End If

        ' With Escluso on and a site given, a line matches when its competence site is C_Sede and
        ' its administrative site is not 1, or when its administrative site is C_Sede. For C_Sede
        ' 3 this reads (P.idsedecompetenza= 3 and not p.idsedeamm = 1) Or ( P.idsedeamm= 3).
        If Not IsNothing.IsNt(C_Sede) And Escluso = True Then
            Ssql = Ssql & vbCrLf & " and ("

            Ssql = Ssql & vbCrLf & " (P.idsedecompetenza= " & C_Sede & " and not p.idsedeamm = 1)"
            Ssql = Ssql & vbCrLf & "  Or  ( P.idsedeamm= " & C_Sede & ")"
            Ssql = Ssql & vbCrLf & "   )"

        Else ' qui originale
            ' Otherwise a given site matches on either column; for C_Sede 3 this reads
            ' (P.IdSedeCompetenza = 3 OR P.idsedeamm= 3).
            If Not IsNothing.IsNt(C_Sede) Then
                Ssql = Ssql & vbCrLf & " AND"

                Ssql = Ssql & vbCrLf & " (P.IdSedeCompetenza = " & C_Sede & " OR  P.idsedeamm= " & C_Sede & "   )"
            End If
        End If

        ' As in F_StrAperturaMastri, only lines of transactions that touch the account from
        ' Id_contoApertura() are kept.
        Ssql = Ssql & vbCrLf & " and ( EXISTS"
        Ssql = Ssql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        Ssql = Ssql & vbCrLf & "  WHERE"
        Ssql = Ssql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
        Ssql = Ssql & vbCrLf & " and B.idsede =  P.idsede"
        Ssql = Ssql & vbCrLf & " and ("
        Ssql = Ssql & vbCrLf & " b.idconto = " & Id_contoApertura()
        Ssql = Ssql & vbCrLf & " )))"

        Ssql = Ssql & vbCrLf & " AND "
        Ssql = Ssql & vbCrLf & " ( EXISTS"
        Ssql = Ssql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
        Ssql = Ssql & vbCrLf & "  WHERE"
        Ssql = Ssql & vbCrLf & " (B.NumeroTransazione =  P.NumeroTransazione"
        Ssql = Ssql & vbCrLf & " and B.idsede =  P.idsede)"
        Ssql = Ssql & vbCrLf & " and ("
        Ssql = Ssql & vbCrLf & " b.idconto = " & Id_contoApertura()
        Ssql = Ssql & vbCrLf & ")))  "

        ' The budgetitem range is applied only when both bounds are set.
        If IsNothing.IsNt(MastroInizio) = False And IsNothing.IsNt(MastroFine) = False Then
            Ssql = Ssql & vbCrLf & " And "
            Ssql = Ssql & vbCrLf & " gruppicoge.budgetitem between '" & Replace(MastroInizio, "'", "''") & "' And '" & Replace(MastroFine, "'", "''") & "' "
        End If

        ' No column in this GROUP BY depends on a filter or a Raggruppa flag. The list ends with
        ' Description and no trailing comma.
        Ssql = Ssql & vbCrLf & " GROUP BY "
        Ssql = Ssql & vbCrLf & " gruppicoge.idgruppo,"
        Ssql = Ssql & vbCrLf & " gruppicoge.budgetitem,"
        Ssql = Ssql & vbCrLf & " gruppicoge.Dettagli,"
        Ssql = Ssql & vbCrLf & " gruppicoge.IDMacro,"
        Ssql = Ssql & vbCrLf & "  P.IDConto,"
        Ssql = Ssql & vbCrLf & "  P.IdProgetto, "
        Ssql = Ssql & vbCrLf & "  P.IDContatto, "
        Ssql = Ssql & vbCrLf & "  P.IdValuta,"
        Ssql = Ssql & vbCrLf & " DataTransazione,"
        Ssql = Ssql & vbCrLf & " DataFattura, "
        Ssql = Ssql & vbCrLf & " Description"


        F_StrAperturaMastriCur = Ssql

    End Function

    ''' <summary>
    ''' Returns a 23-column UNION branch that totals opening postings per contact rather than per
    ''' account group, labelled with the contact's IdTipoAnagrafica and NomeSocietà. All rows carry
    ''' the currency text Curr. C_TipoAnagrafe limits the contacts to one type when it is set.
    ''' </summary>
    Private Function F_StrAperturaMastriDebCrCurr(ByVal Curr As String, ByRef DataBilancio As Date,
                                                  ByRef DataInizio As Date, ByRef DataFine As Date,
                                                  ByRef C_Progetto As Double, ByRef C_Sede As Integer,
                                                  ByRef MastroInizio As String,
                                                  ByRef MastroFine As String,
                                                  ByRef C_SedeAmm As Double,
                                                  Optional ByRef SiNo As Boolean = False, Optional ByRef C_TipoAnagrafe As Double = Nothing) As String

        F_StrAperturaMastriDebCrCurr = ""

        Ssql = ""


        ' A leading line break separates UNION from whatever text the caller places before this
        ' branch.
        Ssql = vbCrLf & " UNION "
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & " contatti.IdTipoAnagrafica,"
        Ssql = Ssql & vbCrLf & " contatti.NomeSocietà,"

        Ssql = Ssql & vbCrLf & StringaData(DataInizio) & " As DataInizio,"
        Ssql = Ssql & vbCrLf & StringaData(DataFine) & " As Datafine,"
        Ssql = Ssql & vbCrLf & "  P.IdProgetto, "
        Ssql = Ssql & vbCrLf & "  P.IDContatto, "
        Ssql = Ssql & vbCrLf & "  P.IdValuta,"
        ' Each site and project column is real only when its filter is set, and the closing GROUP
        ' BY adds it under the same test. No Raggruppa flag is consulted here.
        If Not IsNothing.IsNt(C_Sede) Then
            Ssql = Ssql & vbCrLf & "  P.idsedecompetenza,"
        Else
            Ssql = Ssql & vbCrLf & " 0 as idsedecompetenza,"
        End If

        If Not IsNothing.IsNt(C_SedeAmm) Then
            Ssql = Ssql & vbCrLf & "  P.idsedeamm,"
        Else
            Ssql = Ssql & vbCrLf & " 0 as idsedeamm,"
        End If
        If Not IsNothing.IsNt(C_Progetto) Then
            Ssql = Ssql & vbCrLf & "  P.idprogettorendiconto,"
        Else
            Ssql = Ssql & vbCrLf & " 0 as idprogettorendiconto,"
        End If

        Ssql = Ssql & vbCrLf & StringaData(DataInizio) & " AS DataTransazione,"
        Ssql = Ssql & vbCrLf & StringaData(DataInizio) & " As DataFattura, "
        Ssql = Ssql & vbCrLf & " '' as NumeroFatturaAcquisto, "
        ' The label is always English, whatever the client language is.
        Ssql = Ssql & vbCrLf & " 'Opening period ' as Description,"
        Ssql = Ssql & vbCrLf & " ' ' as Ref_Nr"
        ' Unlike F_StrAperturaMastri, these sums are not cast to decimal(18, 2).
        Ssql = Ssql & vbCrLf & ",  Sum( P.ImportoDepositi) AS ID"
        Ssql = Ssql & vbCrLf & ",  Sum( P.ImportoPrelievi) AS IP"
        Ssql = Ssql & vbCrLf & ",  Sum( P.DareBLoco) AS DL"
        Ssql = Ssql & vbCrLf & ",  Sum( P.AvereBLoco) AS AL"
        Ssql = Ssql & vbCrLf & ", '" & Replace(Curr, "'", "''") & "'  as IsoValuta,"
        Ssql = Ssql & vbCrLf & " Min(NumeroTransazione)  as NumeroTransazione,"
        ' idsede and idtransazione are fixed at 0, because a row sums lines that can come from
        ' several transactions.
        Ssql = Ssql & vbCrLf & " 0 as idsede,"
        Ssql = Ssql & vbCrLf & " 0 as idtransazione"

        ' The inner join drops ledger lines whose idcontatto has no match in contatti, so postings
        ' without a contact never reach this branch.
        Ssql = Ssql & vbCrLf & " From " & NomeContabilità & " AS P  INNER  join contatti on contatti.idcontatto =  P.idcontatto"
        Ssql = Ssql & vbCrLf & " WHERE"
        Ssql = Ssql & vbCrLf & " ( P.DataTransazione = " & StringaData(DataBilancio) & ")"


        Ssql = Ssql & vbCrLf & " and ( EXISTS"
        Ssql = Ssql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        Ssql = Ssql & vbCrLf & "  WHERE"
        Ssql = Ssql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
        Ssql = Ssql & vbCrLf & " and B.idsede =  P.idsede"
        Ssql = Ssql & vbCrLf & " and ("
        Ssql = Ssql & vbCrLf & " b.idconto = " & Id_contoApertura()
        Ssql = Ssql & vbCrLf & " )))"

        If Not IsNothing.IsNt(C_Progetto) Then
            Ssql = Ssql & vbCrLf & " And "
            Ssql = Ssql & vbCrLf & " ( P.idprogettorendiconto= " & C_Progetto & ")"
        End If

        If Not IsNothing.IsNt(C_SedeAmm) Then
            Ssql = Ssql & vbCrLf & " And "
            Ssql = Ssql & vbCrLf & " ( P.idsedeAmm=" & C_SedeAmm & ")"
        End If

        ' Site filtering takes the same two forms as in F_StrAperturaMastriCur, chosen by Escluso.
        If Not IsNothing.IsNt(C_Sede) And Escluso = True Then
            Ssql = Ssql & vbCrLf & " and ("

            Ssql = Ssql & vbCrLf & " (P.idsedecompetenza= " & C_Sede & " and not p.idsedeamm = 1)"
            Ssql = Ssql & vbCrLf & "  Or  ( P.idsedeamm= " & C_Sede & ")"
            Ssql = Ssql & vbCrLf & "   )"

        Else ' qui originale
            If Not IsNothing.IsNt(C_Sede) Then
                Ssql = Ssql & vbCrLf & " AND"

                Ssql = Ssql & vbCrLf & " (P.IdSedeCompetenza = " & C_Sede & " OR  P.idsedeamm= " & C_Sede & "   )"
            End If
        End If

        ' C_TipoAnagrafe defaults to Nothing, which for a Double is 0. The filter is added only
        ' when IsNothing.IsNt reports the value as set.
        If Not IsNothing.IsNt(C_TipoAnagrafe) Then
            Ssql = Ssql & vbCrLf & " And "
            Ssql = Ssql & vbCrLf & " contatti.idtipoanagrafica=" & C_TipoAnagrafe
        End If
        ' Here the bounds compare contact names rather than budget items, inclusively and in text
        ' order. With bounds A and C, Beta and C are included, but Carlo sorts after C and is left
        ' out.
        If IsNothing.IsNt(MastroInizio) = False And IsNothing.IsNt(MastroFine) = False Then
            Ssql = Ssql & vbCrLf & " And "
            Ssql = Ssql & vbCrLf & " contatti.NomeSocietà between '" & Replace(MastroInizio, "'", "''") & "' And '" & Replace(MastroFine, "'", "''") & "' "
        End If


        ' IdValuta ends the fixed list, and each optional column is added with a leading comma, so
        ' the list stays valid whichever filters are set.
        Ssql = Ssql & vbCrLf & " GROUP BY "
        Ssql = Ssql & vbCrLf & " contatti.IdTipoAnagrafica,"
        Ssql = Ssql & vbCrLf & " contatti.NomeSocietà,"
        Ssql = Ssql & vbCrLf & "  P.IdProgetto, "
        Ssql = Ssql & vbCrLf & "  P.IDContatto, "
        Ssql = Ssql & vbCrLf & "  P.IdValuta"

        If Not IsNothing.IsNt(C_Sede) Then
            Ssql = Ssql & vbCrLf & ",  P.idsedecompetenza"
        End If

        If Not IsNothing.IsNt(C_SedeAmm) Then
            Ssql = Ssql & vbCrLf & ",  P.idsedeamm"
        End If
        If Not IsNothing.IsNt(C_Progetto) Then
            Ssql = Ssql & vbCrLf & ",  P.idprogettorendiconto"
        End If


        ' The complete branch text is returned and also stays in Ssql.
        F_StrAperturaMastriDebCrCurr = Ssql


    End Function

End Module
