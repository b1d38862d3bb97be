' Rebuilds the MastriFornitoriAcces view from ledger movements of contacts. Each routine first
' drops the view, carrying on past the error raised when it does not exist yet. It then assembles
' a CREATE VIEW statement in the shared sql variable and runs it on the shared connection cn.
' CaricaFornitori reads the table named by NomeContabilità joined to contatti for the date range
' and optional filters, then adds opening rows or one carry-forward row per contact, depending on
' how DataInizio compares with the exercise start. CaricaFornitoriCurr reshapes
' EstrazioneDettaglioStampa rows into largely the same columns, taking the DareBLoco/AvereBLoco
' amounts and tagging each row with a currency code.
Partial Module StampeBilanci1_14
    Public Sub CaricaFornitori(ByRef DataBilancio As Date, ByRef DataInizio As Date, ByRef DataFine As Date, ByRef C_Progetto As Double, ByRef C_Sede As Integer, ByRef MastroInizio As String, ByRef MastroFine As String, ByRef C_SedeAmm As Double, Optional ByRef Excl As Boolean = False, Optional ByRef C_TipoAnagrafe As Double = 0)
        On Error Resume Next
        sql = "drop view MastriFornitoriAcces"
        EseguiSqlComm(sql)


        sql = ""
        sql = " CREATE VIEW [MastriFornitoriAcces] AS "

        Dim Data1 As Date = DateSerial(Year(DataInizio), Month(DataInizio), Day(DataInizio))

        If DataBilancio > DataInizio Then
            DataBilancio = F_DataInizioContab(DataInizio)
        End If

        ' NomeContabilità is shared state used as the FROM table in every SELECT below, so it gets
        ' a default before any text that names it is built.
        If IsNothing.IsNt(NomeContabilità) Then
            NomeContabilità = "Partitadoppia"
        End If

        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & " contatti.IdTipoAnagrafica,"
        sql = sql & vbCrLf & " contatti.NomeSocietà,"
        sql = sql & vbCrLf & StringaData(DataInizio) & " As DataInizio,"
        sql = sql & vbCrLf & StringaData(DataFine) & " As DataFine,"
        sql = sql & vbCrLf & "  P.IdProgetto, "
        sql = sql & vbCrLf & "  P.IDContatto, "

        ' When currency grouping is off, every row gets the fixed IdValuta 1001, so currencies do
        ' not split the report's groups.
        If RaggruppaValuta = True Then
            sql = sql & vbCrLf & " P.IdValuta,"
        Else
            sql = sql & vbCrLf & " 1001 as IdValuta,"
        End If

        ' The column carries the real value when grouping asks for it or when it is filtered on;
        ' otherwise it is 0, so the view keeps the same column list either way.
        If RaggruppaSede = True Or Not IsNothing.IsNt(C_Sede) Then
            sql = sql & vbCrLf & " P.idsedecompetenza,"
        Else
            sql = sql & vbCrLf & " 0 as idsedecompetenza,"
        End If

        If RaggruppaSedeAmm = True Or Not IsNothing.IsNt(C_SedeAmm) Then
            sql = sql & vbCrLf & " P.idsedeamm,"
        Else
            sql = sql & vbCrLf & " 0 as idsedeamm,"
        End If

        If RaggruppaProgetto = True Or Not IsNothing.IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " P.idprogettorendiconto,"
        Else
            sql = sql & vbCrLf & " 0 as idprogettorendiconto,"
        End If

        sql = sql & vbCrLf & " DataTransazione,"
        sql = sql & vbCrLf & " DataFattura, "
        sql = sql & vbCrLf & " NumeroFatturaAcquisto, "
        sql = sql & vbCrLf & " Description,"
        sql = sql & vbCrLf & " NrPr as Ref_Nr,"

        sql = sql & vbCrLf & "  P.ImportoDepositi,"
        sql = sql & vbCrLf & "  P.ImportoPrelievi,"
        sql = sql & vbCrLf & "  P.EuroDepositi,"
        sql = sql & vbCrLf & "  P.EuroPrelievi,"

        sql = sql & vbCrLf & "  P.NumeroTransazione, "
        sql = sql & vbCrLf & "  P.Idsede,"
        sql = sql & vbCrLf & "  P.IdTransazione"
        ' Being an inner join, ledger rows whose idcontatto has no matching contatti row are left
        ' out of the view.
        sql = sql & vbCrLf & " From " & NomeContabilità & " AS P  INNER  join contatti on contatti.idcontatto =  P.idcontatto"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " ( "
        sql = sql & vbCrLf & "  P.DataTransazione between "
        sql = sql & vbCrLf & StringaData(DataInizio)
        sql = sql & vbCrLf & " And "
        sql = sql & vbCrLf & StringaData(DataFine)
        sql = sql & vbCrLf & " ) "

        ' Each filter is appended only when IsNothing.IsNt reports a value for it; the numbers are
        ' concatenated straight into the text.
        If Not IsNothing.IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " ( P.idprogettorendiconto= " & C_Progetto & ")"
        End If

        If Not IsNothing.IsNt(C_SedeAmm) Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " ( P.idsedeAmm=" & C_SedeAmm & ")"
        End If

        If Not IsNothing.IsNt(C_Sede) Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " ( P.idsedecompetenza=" & C_Sede
            sql = sql & vbCrLf & ") "
        End If

        If Not IsNothing.IsNt(C_TipoAnagrafe) Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " contatti.idtipoanagrafica=" & C_TipoAnagrafe
        End If

        ' The name range applies only when both bounds are given; single quotes are doubled so
        ' names with apostrophes stay inside the SQL literals.
        If Not IsNothing.IsNt(MastroInizio) And Not IsNothing.IsNt(MastroFine) Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " contatti.NomeSocietà between '" & Replace(MastroInizio, "'", "''") & "' And '" & Replace(MastroFine, "'", "''") & "' "
        End If

        ' A whole transaction (same NumeroTransazione and idsede) is dropped if any of its lines
        ' posts to the opening account, and also to either closing account when Excl is set, so
        ' not just the matching line disappears.
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede =  P.idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()

        If Excl = True Then
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        End If

        ' The three parentheses close, in order, the OR list of accounts, the subquery and the NOT
        ' EXISTS group.
        sql = sql & vbCrLf & " )))"

        ' DataBilancio is ByRef, so the caller's variable also ends up holding the exercise start
        ' date.
        DataBilancio = F_DataEsercizio()
        ' If the period starts on the exercise start date, the text from F_StrAperturaMastriDebCr
        ' is appended for the opening figures. If it starts later, a carry-forward row is UNIONed
        ' in instead. If DataInizio falls before the exercise start, neither is added.
        If DataInizio = F_DataEsercizio() Then
            sql = sql & vbCrLf & F_StrAperturaMastriDebCr(DataBilancio, DataInizio, DataFine, C_Progetto, C_Sede, MastroInizio, MastroFine, C_SedeAmm, Excl, C_TipoAnagrafe)
        Else
            If DataBilancio < DataInizio Then
                sql = sql & vbCrLf & " UNION "
                sql = sql & vbCrLf & " SELECT "
                sql = sql & vbCrLf & " contatti.IdTipoAnagrafica,"
                sql = sql & vbCrLf & " contatti.NomeSocietà,"
                sql = sql & vbCrLf & StringaData(DataInizio) & " As DataInizio,"
                sql = sql & vbCrLf & StringaData(DataFine) & " As Datafine,"
                sql = sql & vbCrLf & "  P.IdProgetto, "
                sql = sql & vbCrLf & "  P.IDContatto, "

                If RaggruppaValuta = True Then
                    sql = sql & vbCrLf & "  P.IdValuta,"
                Else
                    sql = sql & vbCrLf & " 1001 as IdValuta,"
                End If

                If RaggruppaSede = True Or Not IsNothing.IsNt(C_Sede) Then
                    sql = sql & vbCrLf & "  P.idsedecompetenza,"
                Else
                    sql = sql & vbCrLf & " 0 as idsedecompetenza,"
                End If

                If RaggruppaSedeAmm = True Or Not IsNothing.IsNt(C_SedeAmm) Then
                    sql = sql & vbCrLf & "  P.idsedeamm,"
                Else
                    sql = sql & vbCrLf & " 0 as idsedeamm,"
                End If

                If RaggruppaProgetto = True Or Not IsNothing.IsNt(C_Progetto) Then
                    sql = sql & vbCrLf & "  P.idprogettorendiconto,"
                Else
                    sql = sql & vbCrLf & " 0 as idprogettorendiconto,"
                End If

                ' The carry-forward row is dated DataInizio, so it sits at the start of the
                ' printed period with a fixed description and blank invoice fields.
                sql = sql & vbCrLf & StringaData(DataInizio) & " AS DataTransazione,"
                sql = sql & vbCrLf & StringaData(DataInizio) & " As DataFattura, "
                sql = sql & vbCrLf & " '' as NumeroFatturaAcquisto, "
                sql = sql & vbCrLf & " 'Riporto dal periodo precedente' as Description,"
                sql = sql & vbCrLf & " ' ' as Ref_Nr,"

                ' Each contact's movements between DataBilancio and the bound from
                ' MaggioreStringaData(DataInizio) are summed into one balance, rounded to two
                ' decimals. Example: depositi 100.005 and 50 sum to 150.005, shown as 150.01 or
                ' 150.00 depending on the server's rounding.
                sql = sql & vbCrLf & " cast(Sum( P.ImportoDepositi)  AS decimal(18, 2)) AS ImportoDepositi,"
                sql = sql & vbCrLf & " cast(Sum( P.ImportoPrelievi)  AS decimal(18, 2)) AS importoprelievi,"
                sql = sql & vbCrLf & " cast(Sum( P.EuroDepositi)  AS decimal(18, 2)) AS eurodepositi,"
                sql = sql & vbCrLf & " cast(Sum( P.EuroPrelievi)  AS decimal(18, 2)) AS EuroPrelievi,"

                ' Zero transaction identifiers keep the column count and order equal to the first
                ' SELECT, which UNION requires.
                sql = sql & vbCrLf & " 0 as NumeroTransazione,"
                sql = sql & vbCrLf & " 0 as idsede,"
                sql = sql & vbCrLf & " 0 as idtransazione"
                sql = sql & vbCrLf & " From " & NomeContabilità & " AS P  INNER  join contatti on contatti.idcontatto =  P.idcontatto"

                sql = sql & vbCrLf & " where "
                sql = sql & vbCrLf & " ( "
                sql = sql & vbCrLf & "  P.DataTransazione between "
                sql = sql & vbCrLf & StringaData(DataBilancio) & " and " & MaggioreStringaData(DataInizio)
                sql = sql & vbCrLf & " ) "

                If Not IsNothing.IsNt(C_Progetto) Then
                    sql = sql & vbCrLf & " And "
                    sql = sql & vbCrLf & " ( P.idprogettorendiconto= " & C_Progetto & ")"
                End If

                If Not IsNothing.IsNt(C_SedeAmm) Then
                    sql = sql & vbCrLf & " And "
                    sql = sql & vbCrLf & " ( P.idsedeAmm=" & C_SedeAmm & ")"
                End If

                If Not IsNothing.IsNt(C_Sede) Then
                    sql = sql & vbCrLf & " And "
                    sql = sql & vbCrLf & " ( P.idsedecompetenza=" & C_Sede
                    sql = sql & vbCrLf & ") "
                End If

                If Not IsNothing.IsNt(C_TipoAnagrafe) Then
                    sql = sql & vbCrLf & " And "
                    sql = sql & vbCrLf & " contatti.idtipoanagrafica=" & C_TipoAnagrafe
                End If

                If Not IsNothing.IsNt(MastroInizio) And Not IsNothing.IsNt(MastroFine) Then
                    sql = sql & vbCrLf & " And "
                    sql = sql & vbCrLf & " contatti.NomeSocietà between '" & Replace(MastroInizio, "'", "''") & "' And '" & Replace(MastroFine, "'", "''") & "' "
                End If

                ' Unlike the first SELECT, opening-account transactions are not excluded here, so
                ' opening amounts count toward the brought-forward balance. Closing entries are
                ' left out only when Excl is set.
                If Excl = True Then
                    sql = sql & vbCrLf & " and (NOT EXISTS"
                    sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
                    sql = sql & vbCrLf & "  WHERE"
                    sql = sql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
                    sql = sql & vbCrLf & " and B.idsede =  P.idsede"
                    sql = sql & vbCrLf & " and ("
                    sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
                    sql = sql & vbCrLf & " or"
                    sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
                    sql = sql & vbCrLf & " )))"
                End If

                ' The GROUP BY must list the same conditional columns that carry real values in
                ' the SELECT above. Constant columns such as 1001 or 0 need no grouping. If the
                ' two lists get out of step, the CREATE VIEW fails.
                sql = sql & vbCrLf & " GROUP BY "
                sql = sql & vbCrLf & " contatti.IdTipoAnagrafica,"
                sql = sql & vbCrLf & " contatti.NomeSocietà,"
                sql = sql & vbCrLf & "  P.idprogetto, "
                If RaggruppaValuta = True Then
                    sql = sql & vbCrLf & "  P.IdValuta,"
                End If

                If RaggruppaSede = True Or Not IsNothing.IsNt(C_Sede) Then
                    sql = sql & vbCrLf & "  P.idsedecompetenza,"
                End If

                If RaggruppaSedeAmm = True Or Not IsNothing.IsNt(C_SedeAmm) Then
                    sql = sql & vbCrLf & "  P.idsedeamm,"
                End If

                If RaggruppaProgetto = True Or Not IsNothing.IsNt(C_Progetto) Then
                    sql = sql & vbCrLf & "  P.idprogettorendiconto,"
                End If

                ' IDContatto closes the list without a comma, which is what lets each conditional
                ' entry above end with one.
                sql = sql & vbCrLf & "  P.IDContatto"
            End If
        End If

        ' From here errors go to L0, so a failing CREATE VIEW shows the server message. Resume
        ' Next then continues at Exit Sub.
        On Error GoTo L0

        cn.Execute(sql)
        Exit Sub
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Builds the same view from EstrazioneDettaglioStampa rather than the ledger table. DareBLoco
    ''' and AvereBLoco become EuroDepositi and EuroPrelievi, and every row is labelled with the Curr
    ''' code. Only DataInizio, DataFine and Curr shape the text; the rows come through unfiltered
    ''' apart from the contact check.
    ''' </summary>
    Public Sub CaricaFornitoriCurr(Curr As String, ByRef DataBilancio As Date, ByRef DataInizio As Date, ByRef DataFine As Date, ByRef C_Progetto As Double, ByRef C_Sede As Integer, ByRef MastroInizio As String, ByRef MastroFine As String, ByRef C_SedeAmm As Double, Optional ByRef Excl As Boolean = False, Optional ByRef C_TipoAnagrafe As Double = 0)
        On Error Resume Next
        sql = "drop view MastriFornitoriAcces"
        EseguiSqlComm(sql)
        sql = " CREATE VIEW [MastriFornitoriAcces] AS "


        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & "  IdTipoAnagrafica,"
        sql = sql & vbCrLf & "  NomeSocietà,"
        ' The period bounds go into every row as constant columns, matching the DataInizio and
        ' DataFine columns that CaricaFornitori produces.
        sql = sql & StringaData(DataInizio) & " As DataInizio,"
        sql = sql & StringaData(DataFine) & " As DataFine,"
        sql = sql & vbCrLf & "   IdProgetto, "
        sql = sql & vbCrLf & "   IDContatto, "

        sql = sql & vbCrLf & "   IdValuta,"
        sql = sql & vbCrLf & "   idsedecompetenza,"
        sql = sql & vbCrLf & "   idsedeamm,"
        sql = sql & vbCrLf & "   idprogettorendiconto,"

        sql = sql & vbCrLf & " DataTransazione,"
        sql = sql & vbCrLf & " DataFattura, "
        sql = sql & vbCrLf & " NumeroFatturaAcquisto, "
        sql = sql & vbCrLf & " Description,"
        sql = sql & vbCrLf & " Ref_Nr,"

        sql = sql & vbCrLf & "   ImportoDepositi,"
        sql = sql & vbCrLf & "   ImportoPrelievi,"
        sql = sql & vbCrLf & " ( " & "  DareBLoco)" & " as EuroDepositi,"
        sql = sql & vbCrLf & " ( " & "  AvereBLoco)" & " as EuroPrelievi,"
        ' Curr becomes a quoted literal with its apostrophes doubled, so every row carries the
        ' same IsoValuta text.
        sql = sql & vbCrLf & " '" & Replace(Curr, "'", "''") & "'" & " " & " as IsoValuta,"
        sql = sql & vbCrLf & "   NumeroTransazione, "
        sql = sql & vbCrLf & "   Idsede,"
        sql = sql & vbCrLf & "   IdTransazione"
        sql = sql & vbCrLf & " From EstrazioneDettaglioStampa"
        ' Rows with a zero or negative idcontatto, meaning no contact, are kept out of the view.
        sql = sql & vbCrLf & " where idcontatto > 0"

        On Error GoTo L0

        cn.Execute(sql)
        Exit Sub
L0:
        MsgBox(Err.Description)
        ' Besides showing the error, the failing statement is passed to SalvaInTxtComando, so the
        ' exact SQL text can be inspected afterwards.
        SalvaInTxtComando(sql)
        Resume Next
    End Sub
End Module
