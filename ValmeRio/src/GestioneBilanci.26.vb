' Rebuilds the SQL views and extraction tables behind the balance-sheet annexes, and reads
' per-year totals and exchange rates back from the database. CreaVistaAllegatiBilancio drops and
' re-creates views that split ledger rows into opening movements and ordinary variations. It does
' this both per group and per group and project. It then refills two extraction tables with one
' zero-valued row per ordering entry, group and year. The F_* functions look up single totals in
' those views, so the views must exist first. CambioEuroStato and CambioEuro return a monthly
' exchange rate and fall back to the yearly average when the month gives nothing usable.
Partial Module GestioneBilanci
    ''' <summary>
    ''' Anno defaults to 0 and only limits the rows inserted into the two extraction tables. The
    ''' views are always built over every year.
    ''' </summary>
    Public Sub CreaVistaAllegatiBilancio(Optional ByRef Anno As Integer = 0)
        ' Resume Next lets each DROP fail quietly when its view or table does not exist yet, as on
        ' the first run, and the procedure carries on.
        On Error Resume Next

        Dim SQL As String
        ' Each view is dropped before the CREATE VIEW statements below, because CREATE VIEW fails
        ' when the name is already in use.
        SQL = " drop view AperturePC     "
        EseguiSqlComm(SQL)
        SQL = " drop view VariazioniBilancioPC     "
        EseguiSqlComm(SQL)
        SQL = " drop view AllegatiBilancioPC     "
        EseguiSqlComm(SQL)
        SQL = " drop view ApertureProgPC     "
        EseguiSqlComm(SQL)
        SQL = " drop view VariazioniBilancioProgPC     "
        EseguiSqlComm(SQL)
        SQL = " drop view AllegatiBilancioProgPC     "
        EseguiSqlComm(SQL)
        ' Opening balances: for each year and group, the net of deposits minus withdrawals over
        ' ledger rows that belong to an opening transaction.
        SQL = " create view AperturePC as (SELECT     "
        SQL = SQL & " TOP 100 PERCENT "
        SQL = SQL & " YEAR(A.DataTransazione) AS Anno, "
        SQL = SQL & " A.idgruppo, "
        SQL = SQL & " gruppicoge.dettagli, "
        ' SUM over only null amounts gives NULL, so the CASE turns it into 0. For example,
        ' deposits 100 and 50 with withdrawals 30 give Aperture 120.
        SQL = SQL & " case when SUM(A.EuroDepositi-a.europrelievi)  is null then 0 else  CAST(SUM(A.EuroDepositi-a.europrelievi)  AS decimal(18, 2)) end AS Aperture"
        SQL = SQL & " FROM         "
        SQL = SQL & " partitadoppia  A"
        SQL = SQL & " INNER JOIN gruppicoge ON gruppicoge.idgruppo = A.idgruppo"
        SQL = SQL & " WHERE     "
        ' A row counts as an opening when any leg with the same NumeroTransazione and idsede posts
        ' to the account returned by Id_contoApertura. Every leg of that transaction is then
        ' summed, not only the opening-account leg.
        SQL = SQL & " ( EXISTS"
        SQL = SQL & "                                 (SELECT  * FROM  Partitadoppia AS Z "
        SQL = SQL & "                                 WHERE"
        SQL = SQL & "                                 (Z.NumeroTransazione = a.NumeroTransazione"
        SQL = SQL & "                                 and Z.idsede = a.idsede)"
        SQL = SQL & "                                 and ("
        ' The account id is concatenated into the SQL text, so it is fixed when the view is
        ' created. Later changes to that account need this procedure to run again.
        SQL = SQL & "                                 Z.idconto = " & Id_contoApertura()
        SQL = SQL & "                                 )))  "
        SQL = SQL & " GROUP BY YEAR(A.DataTransazione), A.idgruppo, gruppicoge.dettagli)"
        EseguiSqlComm(SQL)


        ' Ordinary variations: deposits and withdrawals summed separately per year and group,
        ' without netting them.
        SQL = " create view VariazioniBilancioPC as (SELECT     "
        SQL = SQL & " TOP 100 PERCENT "
        SQL = SQL & " YEAR(A.DataTransazione) AS Anno, "
        SQL = SQL & " A.IDgruppo, "
        SQL = SQL & " gruppicoge.dettagli, "
        SQL = SQL & "  CAST(SUM(A.EuroDepositi)  AS decimal(18, 2)) AS Incrementi,"
        SQL = SQL & "  CAST(SUM(A.Europrelievi)  AS decimal(18, 2)) AS Decrementi"
        SQL = SQL & " FROM         "
        SQL = SQL & " partitadoppia A "
        SQL = SQL & " INNER JOIN gruppicoge ON gruppicoge.idgruppo = A.idgruppo"
        SQL = SQL & " WHERE     "
        ' Whole transactions are left out when any of their legs touches the opening account or
        ' either closing account. Opening and closing entries therefore never reach Incrementi or
        ' Decrementi.
        SQL = SQL & " (NOT EXISTS"
        SQL = SQL & "                                 (SELECT  * FROM  Partitadoppia AS Z "
        SQL = SQL & "                                 WHERE"
        SQL = SQL & "                                 (Z.NumeroTransazione = A.NumeroTransazione"
        SQL = SQL & "                                 and Z.idsede = A.idsede)"
        SQL = SQL & "                                 and ("
        SQL = SQL & "                                 Z.idconto = " & Id_contoApertura()
        SQL = SQL & "                                 or"
        SQL = SQL & "                                 Z.idconto = " & Id_contoChiusuraP()
        SQL = SQL & "                                 or"
        SQL = SQL & "                                 Z.idconto = " & Id_contoChiusuraE()
        SQL = SQL & "                                 )))  "
        SQL = SQL & " GROUP BY YEAR(A.DataTransazione), A.idgruppo, gruppicoge.dettagli)"
        EseguiSqlComm(SQL)

        ' ElencoVariazioniBilancioPC drives the rows of this view. The LEFT JOINs keep every year
        ' and group from it, and Aperture, Incrementi or Decrementi stay NULL where the other
        ' views have no matching row. It must be created after AperturePC and
        ' VariazioniBilancioPC, which it reads.
        SQL = " create view AllegatiBilancioPC as (SELECT     "
        SQL = SQL & " ElencoVariazioniBilancioPC.Anno,"
        SQL = SQL & " ElencoVariazioniBilancioPC.IDgruppo, "
        SQL = SQL & " AperturePC.Aperture, "
        SQL = SQL & " VariazioniBilancioPC.Incrementi, "
        SQL = SQL & " VariazioniBilancioPC.Decrementi"
        SQL = SQL & " from "
        SQL = SQL & " ElencoVariazioniBilancioPC "
        SQL = SQL & " left JOIN"
        SQL = SQL & " VariazioniBilancioPC "
        SQL = SQL & " ON VariazioniBilancioPC.IDgruppo = ElencoVariazioniBilancioPC.IDgruppo "
        SQL = SQL & " AND VariazioniBilancioPC.Anno = ElencoVariazioniBilancioPC.Anno "
        SQL = SQL & " left JOIN AperturePC "
        SQL = SQL & " ON ElencoVariazioniBilancioPC.IDgruppo = AperturePC.IDgruppo "
        SQL = SQL & " AND ElencoVariazioniBilancioPC.Anno = AperturePC.Anno "
        SQL = SQL & " )"
        EseguiSqlComm(SQL)

        ' The extraction table is dropped and re-created on each run, so its old rows and identity
        ' numbering are discarded.
        SQL = " drop Table EstrazioneAllegatiBilancioPC  "
        EseguiSqlComm(SQL)


        ' IdAutoNumber numbers rows in insertion order. The amount columns are NOT NULL with
        ' default 0, so they never hold NULL.
        SQL = " create Table EstrazioneAllegatiBilancioPC ("
        SQL = SQL & " IdAutoNumber int not NULL identity(1,1),  "
        SQL = SQL & " Ordine int NULL, "
        SQL = SQL & " Idmacro int NULL, "
        SQL = SQL & " IDgruppo int NULL, "
        SQL = SQL & " anno int NULL, "
        SQL = SQL & " Natura nvarchar(255) NULL, "
        SQL = SQL & " Dettagli nvarchar(255) NULL, "
        SQL = SQL & " Aperture Decimal(18,2) not null default 0,"
        SQL = SQL & " Incrementi  Decimal(18,2) not null default 0,"
        SQL = SQL & " Decrementi  Decimal(18,2) not null default 0"
        SQL = SQL & " )"
        EseguiSqlComm(SQL)


        ' One row is inserted for each distinct combination of ordering entry, natura, macro,
        ' dettagli, group and year. The three amounts are written as literal zeros.
        SQL = " insert into EstrazioneAllegatiBilancioPC ("
        SQL = SQL & " Ordine, "
        SQL = SQL & " Idmacro, "
        SQL = SQL & " IDgruppo, "
        SQL = SQL & " anno, "
        SQL = SQL & " Natura, "
        SQL = SQL & " Dettagli, "
        SQL = SQL & " Aperture,"
        SQL = SQL & " Incrementi,"
        SQL = SQL & " Decrementi"
        SQL = SQL & " )"
        SQL = SQL & " SELECT     "
        SQL = SQL & " TOP 100 PERCENT "
        SQL = SQL & " OrdineBilancio.Ordine,"
        SQL = SQL & " gruppicoge.idmacro,"
        SQL = SQL & " A.IDgruppo, "
        SQL = SQL & " YEAR(A.DataTransazione) AS Anno, "
        SQL = SQL & " OrdineBilancio.natura,"
        SQL = SQL & " gruppicoge.dettagli,"
        SQL = SQL & " 0,0,0"
        SQL = SQL & " FROM         "
        SQL = SQL & " partitadoppia A "
        SQL = SQL & " INNER JOIN gruppicoge ON gruppicoge.idgruppo = A.idgruppo"
        ' The INNER JOIN drops any group whose idmacro has no entry in ordinebilancio. A macro
        ' listed twice there gives two rows per group and year.
        SQL = SQL & " INNER JOIN ordinebilancio ON gruppicoge.idmacro = ordinebilancio.IDMacroContiCoge"
        ' The year filter is added only when IsNt does not flag Anno. Anno is concatenated as a
        ' number, for example 2 gives "YEAR(A.DataTransazione) =2".
        If Not IsNt(Anno) Then
            SQL = SQL & " where YEAR(A.DataTransazione) =" & Anno
        End If
        SQL = SQL & " GROUP BY "
        SQL = SQL & " OrdineBilancio.Ordine,"
        SQL = SQL & " OrdineBilancio.natura,"
        SQL = SQL & " gruppicoge.idmacro,"
        SQL = SQL & " gruppicoge.dettagli,"
        SQL = SQL & " A.IDgruppo, "
        SQL = SQL & " YEAR(A.DataTransazione) "
        ' From here a failed insert jumps to l0, which skips every statement that builds the
        ' project-level views and table.
        On Error GoTo l0
        EseguiSqlComm(SQL)
        ' This turns off Resume Next. From now on an error in a CREATE VIEW or CREATE TABLE goes
        ' back to the caller instead of being ignored.
        On Error GoTo 0

        ' Same opening-balance logic as AperturePC, but each total is also split by
        ' Idprogettorendiconto. One group in one year can give several rows, one per project.
        SQL = " create view ApertureProgPC as (SELECT     "
        SQL = SQL & " TOP 100 PERCENT "
        SQL = SQL & " YEAR(A.DataTransazione) AS Anno, "
        SQL = SQL & " A.idgruppo,A.Idprogettorendiconto,  "
        SQL = SQL & " gruppicoge.dettagli, "
        SQL = SQL & " case when SUM(A.EuroDepositi-a.europrelievi)  is null then 0 else  CAST(SUM(A.EuroDepositi-a.europrelievi)  AS decimal(18, 2)) end AS Aperture"
        SQL = SQL & " FROM         "
        SQL = SQL & " partitadoppia  A"
        SQL = SQL & " INNER JOIN gruppicoge ON gruppicoge.idgruppo = A.idgruppo"
        SQL = SQL & " WHERE     "
        SQL = SQL & " ( EXISTS"
        SQL = SQL & "                                 (SELECT  * FROM  Partitadoppia AS Z "
        SQL = SQL & "                                 WHERE"
        SQL = SQL & "                                 (Z.NumeroTransazione = a.NumeroTransazione"
        SQL = SQL & "                                 and Z.idsede = a.idsede)"
        SQL = SQL & "                                 and ("
        SQL = SQL & "                                 Z.idconto = " & Id_contoApertura()
        SQL = SQL & "                                 )))  "
        ' A NULL Idprogettorendiconto forms its own group. The F_*ProgPc lookups compare it with
        ' "=", so they cannot find that group.
        SQL = SQL & " GROUP BY YEAR(A.DataTransazione), A.Idprogettorendiconto,A.idgruppo, gruppicoge.dettagli)"
        EseguiSqlComm(SQL)

        ' Project version of VariazioniBilancioPC, with the same exclusion of opening and closing
        ' transactions.
        SQL = " create view VariazioniBilancioProgPC as (SELECT     "
        SQL = SQL & " TOP 100 PERCENT "
        SQL = SQL & " YEAR(A.DataTransazione) AS Anno, "
        SQL = SQL & " A.IDgruppo,A.Idprogettorendiconto, "
        SQL = SQL & " gruppicoge.dettagli, "
        SQL = SQL & "  CAST(SUM(A.EuroDepositi)  AS decimal(18, 2)) AS Incrementi,"
        SQL = SQL & "  CAST(SUM(A.Europrelievi)  AS decimal(18, 2)) AS Decrementi"
        SQL = SQL & " FROM         "
        SQL = SQL & " partitadoppia A "
        SQL = SQL & " INNER JOIN gruppicoge ON gruppicoge.idgruppo = A.idgruppo"
        SQL = SQL & " WHERE     "
        SQL = SQL & " (NOT EXISTS"
        SQL = SQL & "                                 (SELECT  * FROM  Partitadoppia AS Z "
        SQL = SQL & "                                 WHERE"
        SQL = SQL & "                                 (Z.NumeroTransazione = A.NumeroTransazione"
        SQL = SQL & "                                 and Z.idsede = A.idsede)"
        SQL = SQL & "                                 and ("
        SQL = SQL & "                                 Z.idconto = " & Id_contoApertura()
        SQL = SQL & "                                 or"
        SQL = SQL & "                                 Z.idconto = " & Id_contoChiusuraP()
        SQL = SQL & "                                 or"
        SQL = SQL & "                                 Z.idconto = " & Id_contoChiusuraE()
        SQL = SQL & "                                 )))  "
        SQL = SQL & " GROUP BY YEAR(A.DataTransazione),A.Idprogettorendiconto, A.idgruppo, gruppicoge.dettagli)"
        EseguiSqlComm(SQL)


        ' This DROP runs with Resume Next off. An error here, for example when the table is
        ' missing, goes back to the caller and stops the procedure.
        SQL = " drop Table EstrazioneAllegatiBilancioProgPC  "
        EseguiSqlComm(SQL)


        ' Same layout as EstrazioneAllegatiBilancioPC, plus the Idprogettorendiconto column.
        SQL = " create Table EstrazioneAllegatiBilancioProgPC ("
        SQL = SQL & " IdAutoNumber int not NULL identity(1,1),  "
        SQL = SQL & " Ordine int NULL, "
        SQL = SQL & " Idmacro int NULL, "
        SQL = SQL & " IDgruppo int NULL, "
        SQL = SQL & " Idprogettorendiconto int NULL, "
        SQL = SQL & " anno int NULL, "
        SQL = SQL & " Natura nvarchar(255) NULL, "
        SQL = SQL & " Dettagli nvarchar(255) NULL, "
        SQL = SQL & " Aperture Decimal(18,2) not null default 0,"
        SQL = SQL & " Incrementi  Decimal(18,2) not null default 0,"
        SQL = SQL & " Decrementi  Decimal(18,2) not null default 0"
        SQL = SQL & " )"
        EseguiSqlComm(SQL)


        ' Like the insert above, but Idprogettorendiconto is part of the GROUP BY, so each project
        ' gets its own zero-valued row.
        SQL = " insert into EstrazioneAllegatiBilancioProgPC ("
        SQL = SQL & " Ordine, "
        SQL = SQL & " Idmacro, "
        SQL = SQL & " IDgruppo, "
        SQL = SQL & " Idprogettorendiconto, "
        SQL = SQL & " anno, "
        SQL = SQL & " Natura, "
        SQL = SQL & " Dettagli, "
        SQL = SQL & " Aperture,"
        SQL = SQL & " Incrementi,"
        SQL = SQL & " Decrementi"
        SQL = SQL & " )"
        SQL = SQL & " SELECT     "
        SQL = SQL & " TOP 100 PERCENT "
        SQL = SQL & " OrdineBilancio.Ordine,"
        SQL = SQL & " gruppicoge.idmacro,"
        SQL = SQL & " A.IDgruppo, "
        SQL = SQL & " A.Idprogettorendiconto, "
        SQL = SQL & " YEAR(A.DataTransazione) AS Anno, "
        SQL = SQL & " OrdineBilancio.natura,"
        SQL = SQL & " gruppicoge.dettagli,"
        SQL = SQL & " 0,0,0"
        SQL = SQL & " FROM         "
        SQL = SQL & " partitadoppia A "
        SQL = SQL & " INNER JOIN gruppicoge ON gruppicoge.idgruppo = A.idgruppo"
        SQL = SQL & " INNER JOIN ordinebilancio ON gruppicoge.idmacro = ordinebilancio.IDMacroContiCoge"
        ' The same Anno test as before, so both extraction tables always cover the same years.
        If Not IsNt(Anno) Then
            SQL = SQL & " where YEAR(A.DataTransazione) =" & Anno
        End If
        SQL = SQL & " GROUP BY "
        SQL = SQL & " OrdineBilancio.Ordine,"
        SQL = SQL & " OrdineBilancio.natura,"
        SQL = SQL & " gruppicoge.idmacro,"
        SQL = SQL & " gruppicoge.dettagli,"
        SQL = SQL & " A.IDgruppo, "
        SQL = SQL & " A.Idprogettorendiconto, "
        SQL = SQL & " YEAR(A.DataTransazione) "
        On Error GoTo l0
        EseguiSqlComm(SQL)
' Both insert error handlers land here. Error handling is reset and the procedure ends.
l0:
        On Error GoTo 0

    End Sub

    ''' <summary>
    ''' Returns the opening total of one group in one year from AperturePC. It returns 0 when an
    ''' argument is flagged by IsNt, when no row matches, or when Aperture is flagged. AperturePC
    ''' must already exist.
    ''' </summary>
    Function F_AperturePc(ByRef IdGruppo As Double, ByRef Anno As Integer) As Double
        F_AperturePc = 0
        If IsNt(IdGruppo) Then Exit Function
        If IsNt(Anno) Then Exit Function
        Dim Rec As New ADODB.Recordset
        ' sqll is not declared in this function, so it is shared state outside it and keeps the
        ' last query text after the call.
        sqll = "select * from AperturePC"
        sqll = sqll & " where anno = " & Anno
        sqll = sqll & " and  IdGruppo = " & IdGruppo
        ' A keyset cursor with pessimistic locking is opened only to read one value.
        Rec.Open(sqll, Cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' Only the first row is read. The view is grouped by year, group and dettagli, so a group
        ' with several dettagli values returns only one of its totals.
        If Not Rec.EOF Then
            If Not IsNt(Rec.Fields("Aperture").Value) Then F_AperturePc = Rec.Fields("Aperture").Value
        End If
        Rec.Close()
        Rec = Nothing
    End Function
    ''' <summary>
    ''' Project version of F_AperturePc. It filters ApertureProgPC by year, group and project, and
    ''' returns 0 on the same conditions plus an IsNt-flagged idprogetto.
    ''' </summary>
    Function F_ApertureProgPc(ByRef IdGruppo As Double, ByRef idprogetto As Double, ByRef Anno As Integer) As Double
        F_ApertureProgPc = 0
        If IsNt(IdGruppo) Then Exit Function
        If IsNt(idprogetto) Then Exit Function
        If IsNt(Anno) Then Exit Function
        Dim Rec As New ADODB.Recordset
        sqll = "select * from ApertureProgPC"
        sqll = sqll & " where anno = " & Anno
        sqll = sqll & " and  IdGruppo = " & IdGruppo
        sqll = sqll & " and  IdProgettoRendiconto = " & idprogetto
        Rec.Open(sqll, Cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rec.EOF Then
            If Not IsNt(Rec.Fields("Aperture").Value) Then F_ApertureProgPc = Rec.Fields("Aperture").Value
        End If
        Rec.Close()
        Rec = Nothing
    End Function


    ''' <summary>
    ''' Reads Incrementi for one year, group and project from VariazioniBilancioProgPC, with the
    ''' same 0 fallbacks as the other lookups.
    ''' </summary>
    Function F_IncrementiProgPc(ByRef IdGruppo As Double, ByRef idprogetto As Double, ByRef Anno As Integer) As Double
        F_IncrementiProgPc = 0
        If IsNt(IdGruppo) Then Exit Function
        If IsNt(idprogetto) Then Exit Function
        If IsNt(Anno) Then Exit Function
        Dim Rec As New ADODB.Recordset
        sqll = "select * from VariazioniBilancioProgPC"
        sqll = sqll & " where anno = " & Anno
        sqll = sqll & " and  IdGruppo = " & IdGruppo
        sqll = sqll & " and  IdProgettoRendiconto = " & idprogetto
        Rec.Open(sqll, Cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rec.EOF Then
            If Not IsNt(Rec.Fields("Incrementi").Value) Then F_IncrementiProgPc = Rec.Fields("Incrementi").Value
        End If
        Rec.Close()
        Rec = Nothing
    End Function
    ''' <summary>
    ''' Reads Incrementi for one year and group from VariazioniBilancioPC. A group with no ordinary
    ''' movements that year returns 0.
    ''' </summary>
    Function F_IncrementiPc(ByRef IdGruppo As Double, ByRef Anno As Integer) As Double
        F_IncrementiPc = 0
        If IsNt(IdGruppo) Then Exit Function
        If IsNt(Anno) Then Exit Function
        Dim Rec As New ADODB.Recordset
        sqll = "select * from VariazioniBilancioPC"
        sqll = sqll & " where anno = " & Anno
        sqll = sqll & " and  IdGruppo = " & IdGruppo
        Rec.Open(sqll, Cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rec.EOF Then
            If Not IsNt(Rec.Fields("Incrementi").Value) Then F_IncrementiPc = Rec.Fields("Incrementi").Value
        End If
        Rec.Close()
        Rec = Nothing
    End Function

    ''' <summary>
    ''' Reads Decrementi for one year, group and project from VariazioniBilancioProgPC.
    ''' </summary>
    Function F_DecrementiProgPc(ByRef IdGruppo As Double, ByRef idprogetto As Double, ByRef Anno As Integer) As Double
        F_DecrementiProgPc = 0
        If IsNt(IdGruppo) Then Exit Function
        If IsNt(idprogetto) Then Exit Function
        If IsNt(Anno) Then Exit Function
        Dim Rec As New ADODB.Recordset
        sqll = "select * from VariazioniBilancioProgPC"
        sqll = sqll & " where anno = " & Anno
        sqll = sqll & " and  IdGruppo = " & IdGruppo
        sqll = sqll & " and  IdProgettoRendiconto = " & idprogetto
        Rec.Open(sqll, Cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rec.EOF Then
            If Not IsNt(Rec.Fields("Decrementi").Value) Then F_DecrementiProgPc = Rec.Fields("Decrementi").Value
        End If
        Rec.Close()
        Rec = Nothing
    End Function

    ''' <summary>
    ''' Reads Decrementi for one year and group from VariazioniBilancioPC.
    ''' </summary>
    Function F_DecrementiPc(ByRef IdGruppo As Double, ByRef Anno As Integer) As Double
        F_DecrementiPc = 0
        If IsNt(IdGruppo) Then Exit Function
        If IsNt(Anno) Then Exit Function
        Dim Rec As New ADODB.Recordset
        sqll = "select * from VariazioniBilancioPC"
        sqll = sqll & " where anno = " & Anno
        sqll = sqll & " and  IdGruppo = " & IdGruppo
        Rec.Open(sqll, Cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rec.EOF Then
            If Not IsNt(Rec.Fields("Decrementi").Value) Then F_DecrementiPc = Rec.Fields("Decrementi").Value
        End If
        Rec.Close()
        Rec = Nothing
    End Function

    ''' <summary>
    ''' Returns the exchange rate of currency id Valuta for a month, taken from Cambistati rows of
    ''' the sede Id_Stato. When that gives nothing usable, it uses the year's average rate.
    ''' </summary>
    Function CambioEuroStato(ByRef Mese As Integer, ByRef Anno As Integer, ByRef Valuta As Double) As Decimal
        Dim rec As New ADODB.Recordset
        ' 1 is the result whenever no rate is found, including when Valuta is 1001.
        CambioEuroStato = 1
        If LCase(Valuta) Like "euro" Then

        ElseIf Valuta = 1001 Then
            Exit Function
        Else
            sql = "SELECT   "
            sql = sql & vbCrLf & " Tasso"
            sql = sql & vbCrLf & " FROM Cambistati where"
            ' idValuta is compared with a quoted literal here. The yearly fallback queries compare
            ' it with an unquoted number.
            sql = sql & vbCrLf & " idValuta  = '" & Valuta & "'"
            sql = sql & vbCrLf & " and cambistati.idsede=" & Id_Stato
            sql = sql & vbCrLf & " and month(inizio) = "
            sql = sql & Mese
            sql = sql & vbCrLf & " and year(inizio) = "
            sql = sql & Anno
            rec.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' No row for the month falls back to the average of every rate in the year. For
            ' example, rates 1.10 and 1.30 give 1.20.
            If rec.EOF Then
                rec.Close()
                sql = "Select "
                sql = sql & vbCrLf & " AVG(Tasso) AS Media"
                sql = sql & vbCrLf & " FROM Cambistati where"
                ' The yearly average filters only by currency and year, not by idsede, so it also
                ' averages rates stored for other sedi.
                sql = sql & vbCrLf & " idValuta  = " & Valuta & ""
                sql = sql & vbCrLf & " and year(Inizio) =  " & Anno
                rec.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If Not rec.EOF And Not rec.BOF Then
                    rec.MoveFirst()
                    If Not IsNt(rec.Fields("media").Value) Then CambioEuroStato = rec.Fields("media").Value
                End If
            Else
                ' A stored rate of exactly 1, or a Tasso flagged by IsNt, is treated as missing
                ' and replaced by the yearly average.
                If IsNt(rec.Fields("Tasso").Value) OrElse rec.Fields("Tasso").Value = 1 Then
                    rec.Close()
                    sql = "Select "
                    sql = sql & vbCrLf & " AVG(Tasso) AS Media"
                    sql = sql & vbCrLf & " FROM Cambistati where"
                    sql = sql & vbCrLf & " idValuta  = " & Valuta & ""
                    sql = sql & vbCrLf & " and year(Inizio) =  " & Anno
                    rec.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    If Not rec.EOF And Not rec.BOF Then
                        rec.MoveFirst()
                        If Not IsNt(rec.Fields("media").Value) Then CambioEuroStato = rec.Fields("media").Value
                    End If
                Else
                    ' The monthly rate comes from the first matching row. Any further rows for the
                    ' same month are ignored.
                    rec.MoveFirst()
                    CambioEuroStato = rec.Fields("Tasso").Value
                End If
            End If
            ' This single Close covers every branch, because rec is open on the monthly or the
            ' yearly query at this point.
            rec.Close()
        End If
    End Function

    ''' <summary>
    ''' Returns the rate of an ISO currency code for a month, read from CambiUIC or CambiInfoEuro.
    ''' If the month has no usable rate, it uses the yearly average, and 1 if that is also missing
    ''' or the code matches "euro" in any case.
    ''' </summary>
    Function CambioEuro(ByRef Mese As Integer, ByRef Anno As Integer, ByRef Valuta As String) As Decimal
        Dim rec As New ADODB.Recordset
        CambioEuro = 1
        If LCase(Valuta) Like "euro" Then

        Else
            sql = "SELECT   "
            sql = sql & vbCrLf & " Tasso"
            sql = sql & vbCrLf & " FROM "
            ' F_UsaUic chooses the source table, and the fallback query below makes the same
            ' choice.
            If F_UsaUic() Then
                sql = sql & vbCrLf & " CambiUIC  "
            Else
                sql = sql & vbCrLf & " CambiInfoEuro  "
            End If
            sql = sql & vbCrLf & " where "
            ' Single quotes in the code are doubled, so the value stays inside the SQL string
            ' literal.
            sql = sql & vbCrLf & " IsoValuta  = '" & Replace(Valuta, "'", "''") & "'"
            sql = sql & vbCrLf & " and month(inizio) = "
            sql = sql & Mese
            sql = sql & vbCrLf & " and year(inizio) = "
            sql = sql & Anno
            rec.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' Unlike CambioEuroStato, a stored rate of 1 is accepted here. Only a missing row or a
            ' Tasso flagged by IsNt leads to the yearly average.
            If rec.EOF OrElse IsNt(rec.Fields("Tasso").Value) Then
                rec.Close()
                sql = "Select "
                sql = sql & vbCrLf & " AVG(Tasso) AS Media"
                sql = sql & vbCrLf & " FROM "
                If F_UsaUic() Then
                    sql = sql & vbCrLf & " CambiUIC  "
                Else
                    sql = sql & vbCrLf & " CambiInfoEuro  "
                End If
                sql = sql & vbCrLf & " where "
                sql = sql & vbCrLf & " IsoValuta  = '" & Replace(Valuta, "'", "''") & "'"
                sql = sql & vbCrLf & " and year(Inizio) =  " & Anno
                rec.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If Not rec.EOF And Not rec.BOF Then
                    rec.MoveFirst()
                    ' AVG ignores NULL rates. When every rate in the year is NULL or the year has
                    ' no rows, Media is NULL and the result stays 1.
                    If Not IsNt(rec.Fields("media").Value) Then CambioEuro = rec.Fields("media").Value
                End If
            Else
                rec.MoveFirst()
                CambioEuro = rec.Fields("Tasso").Value
            End If
            rec.Close()
        End If
    End Function
End Module
