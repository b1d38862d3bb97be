' Builds and refreshes debt-forecast rows in PrevisionaleDebiti from the postings in
' partitadoppia. Every step is SQL text assembled in the shared sql variable and run on the shared
' connection cn. Update_DebitiPrev first inserts one row per project, year, account and
' administrative site that has a positive net balance. It then fills the twelve monthly Spese
' columns from deposits and turns any that stayed NULL into zero. Finally it spreads each row's
' Precedente balance across Mese1 to Mese12 in calendar order. The order matters: spending must be
' filled and zeroed before the allocation reads it, and each month's allocation reads the months
' before it.
Partial Module UpdatePrevisionali
  ''' <summary>
  ''' Anno steers only the insert phase; every later UPDATE filters on AnnoPrev instead. The project
  ''' scope comes from Id_Progetto, S_Unione and Stringa_UnioneIDProposta, which are read from
  ''' outside the method, so callers must set them before calling.
  ''' </summary>
  Public Sub Update_DebitiPrev(ByVal Anno As Integer)

    ' Errors are routed to the fine label below, so a failing statement never surfaces to the
    ' caller.
    On Error GoTo fine
    ' Picks the source year. When Anno is later than the year of F_DataEsercizio, balances come
    ' from postings of year Anno - 1. Otherwise they come from postings of Anno itself, limited to
    ' transactions that touch the account returned by Id_contoApertura().
    If Anno > Year(F_DataEsercizio) Then
      ' The column list must match the SELECT list position by position. Precedente receives the
      ' net balance, while Mese1 to Mese12 and Successivo start at zero, which the all-zero guards
      ' of the allocation steps rely on.
      sql = "INSERT INTO PrevisionaleDebiti ("
      sql = sql & vbCrLf & "       IdProposta"
      sql = sql & vbCrLf & "       ,DescrizioneAttività"
      sql = sql & vbCrLf & "       ,ANNO"
      sql = sql & vbCrLf & "       ,IdConto"
      sql = sql & vbCrLf & "       ,IdValuta"
      sql = sql & vbCrLf & "       ,Tasso"
      sql = sql & vbCrLf & "       ,idsedecompetenza"
      sql = sql & vbCrLf & "       ,IdRisorsa"
      sql = sql & vbCrLf & "       ,Precedente"
      sql = sql & vbCrLf & "       ,Mese1"
      sql = sql & vbCrLf & "       ,Mese2"
      sql = sql & vbCrLf & "       ,Mese3"
      sql = sql & vbCrLf & "       ,Mese4"
      sql = sql & vbCrLf & "       ,Mese5"
      sql = sql & vbCrLf & "       ,Mese6"
      sql = sql & vbCrLf & "       ,Mese7"
      sql = sql & vbCrLf & "       ,Mese8"
      sql = sql & vbCrLf & "       ,Mese9"
      sql = sql & vbCrLf & "       ,Mese10"
      sql = sql & vbCrLf & "       ,Mese11"
      sql = sql & vbCrLf & "       ,Mese12"
      sql = sql & vbCrLf & "       ,Successivo"
      sql = sql & vbCrLf & " )"
      sql = sql & vbCrLf & " SELECT "
      sql = sql & vbCrLf & " PP.IdProgettoRendiconto"
      ' The description is 'Debiti ' followed by the project's TitoloBreve, so it needs the join
      ' with progetti below.
      sql = sql & vbCrLf & " , 'Debiti ' +TitoloBreve AS Debiti "
      ' ANNO is taken from the posting date, not from Anno. In this branch the stored year is
      ' therefore Anno - 1: with F_DataEsercizio in year N and Anno = N + 1, the rows get ANNO =
      ' N.
      sql = sql & vbCrLf & " , YEAR(PP.DataTransazione) AS Anno "
      sql = sql & vbCrLf & " , conti.IdConto"
      sql = sql & vbCrLf & " , 1001 as IdValuta"
      sql = sql & vbCrLf & " , 1"
      sql = sql & vbCrLf & " , PP.IdSedeAmm"
      sql = sql & vbCrLf & " , 1"
      ' The net balance per group is withdrawals minus deposits. It is stored in Precedente and
      ' becomes the ceiling against which the monthly Mese columns are allocated.
      sql = sql & vbCrLf & " , Sum(EuroPrelievi-EuroDepositi) as debito"
      sql = sql & vbCrLf & " , 0"
      sql = sql & vbCrLf & " , 0"
      sql = sql & vbCrLf & " , 0"
      sql = sql & vbCrLf & " , 0"
      sql = sql & vbCrLf & " , 0"
      sql = sql & vbCrLf & " , 0"
      sql = sql & vbCrLf & " , 0"
      sql = sql & vbCrLf & " , 0"
      sql = sql & vbCrLf & " , 0"
      sql = sql & vbCrLf & " , 0"
      sql = sql & vbCrLf & " , 0"
      sql = sql & vbCrLf & " , 0"
      sql = sql & vbCrLf & " , 0"
      sql = sql & vbCrLf & " FROM  conti INNER JOIN"
      sql = sql & vbCrLf & "                partitadoppia AS PP ON conti.IdConto = PP.IDConto INNER JOIN"
      ' These are inner joins, so a posting whose IdProgettoRendiconto has no row in progetti, or
      ' whose IDConto has no row in conti, contributes nothing.
      sql = sql & vbCrLf & "                progetti ON PP.IdProgettoRendiconto = progetti.ID "
      sql = sql & vbCrLf & " WHERE "
      sql = sql & vbCrLf & " (conti.IdMastro = 2) "
      sql = sql & vbCrLf & " AND "
      sql = sql & vbCrLf & " (conti.IdGruppi like  'D.V%' OR conti.IdGruppi like  'D.VI%' OR conti.IdGruppi like  'D.XI%' ) "
      ' Anno is an Integer concatenated into the text, so the year filter becomes a numeric
      ' literal one below Anno.
      sql = sql & vbCrLf & " AND (YEAR(PP.DataTransazione) = " & Anno - 1 & ") "
      ' An account listed in TabellaContiUtiliTransfersHq never becomes a debt row.
      sql = sql & vbCrLf & " AND (NOT EXISTS"
      sql = sql & vbCrLf & "                    (SELECT IdConto"
      sql = sql & vbCrLf & "                     FROM  TabellaContiUtiliTransfersHq THQ"
      sql = sql & vbCrLf & "                     WHERE (IdConto = conti.IdConto)))"
      ' This guard skips any account that already has a PrevisionaleDebiti row for the posting
      ' year, whatever that row's project or site. Running the method again therefore adds no
      ' second row for that account and year.
      sql = sql & vbCrLf & " AND (NOT EXISTS"
      sql = sql & vbCrLf & "                    (SELECT IdConto"
      sql = sql & vbCrLf & "                     FROM   PrevisionaleDebiti AS P"
      sql = sql & vbCrLf & "                     WHERE (IdConto = conti.IdConto) AND (ANNO = YEAR(PP.DataTransazione))))"
      ' Grouping includes the site, so one project and account can produce several rows, one per
      ' IdSedeAmm. The description expression is repeated here rather than referenced by its
      ' alias.
      sql = sql & vbCrLf & " GROUP BY"
      sql = sql & vbCrLf & " PP.IdProgettoRendiconto"
      sql = sql & vbCrLf & " , 'Debiti ' +TitoloBreve "
      sql = sql & vbCrLf & " , YEAR(PP.DataTransazione) "
      sql = sql & vbCrLf & " , conti.IdConto"
      sql = sql & vbCrLf & " , PP.IdSedeAmm"
      ' Only strictly positive net balances are inserted. For example, 500 withdrawn against 500
      ' deposited nets to 0 and the group is dropped, as is any group where deposits exceed
      ' withdrawals.
      sql = sql & vbCrLf & " HAVING Sum(EuroPrelievi-EuroDepositi)  > 0"
      cn.Execute(sql)
    Else
      ' il 20220613 levato partita apertura
      sql = "INSERT INTO PrevisionaleDebiti ("
      sql = sql & vbCrLf & "       IdProposta"
      sql = sql & vbCrLf & "       ,DescrizioneAttività"
      sql = sql & vbCrLf & "       ,ANNO"
      sql = sql & vbCrLf & "       ,IdConto"
      sql = sql & vbCrLf & "       ,IdValuta"
      sql = sql & vbCrLf & "       ,Tasso"
      sql = sql & vbCrLf & "       ,idsedecompetenza"
      sql = sql & vbCrLf & "       ,IdRisorsa"
      sql = sql & vbCrLf & "       ,Precedente"
      sql = sql & vbCrLf & "       ,Mese1"
      sql = sql & vbCrLf & "       ,Mese2"
      sql = sql & vbCrLf & "       ,Mese3"
      sql = sql & vbCrLf & "       ,Mese4"
      sql = sql & vbCrLf & "       ,Mese5"
      sql = sql & vbCrLf & "       ,Mese6"
      sql = sql & vbCrLf & "       ,Mese7"
      sql = sql & vbCrLf & "       ,Mese8"
      sql = sql & vbCrLf & "       ,Mese9"
      sql = sql & vbCrLf & "       ,Mese10"
      sql = sql & vbCrLf & "       ,Mese11"
      sql = sql & vbCrLf & "       ,Mese12"
      sql = sql & vbCrLf & "       ,Successivo"
      sql = sql & vbCrLf & " )"
      sql = sql & vbCrLf & " SELECT "
      sql = sql & vbCrLf & " PP.IdProgettoRendiconto"
      sql = sql & vbCrLf & " , 'Debiti ' +TitoloBreve AS Debiti "
      sql = sql & vbCrLf & " , YEAR(PP.DataTransazione) AS Anno "
      sql = sql & vbCrLf & " , conti.IdConto"
      sql = sql & vbCrLf & " , 1001 as IdValuta"
      sql = sql & vbCrLf & " , 1"
      sql = sql & vbCrLf & " , PP.IdSedeAmm"
      sql = sql & vbCrLf & " , 1"
      sql = sql & vbCrLf & " , Sum(EuroPrelievi-EuroDepositi) as debito"
      sql = sql & vbCrLf & " , 0"
      sql = sql & vbCrLf & " , 0"
      sql = sql & vbCrLf & " , 0"
      sql = sql & vbCrLf & " , 0"
      sql = sql & vbCrLf & " , 0"
      sql = sql & vbCrLf & " , 0"
      sql = sql & vbCrLf & " , 0"
      sql = sql & vbCrLf & " , 0"
      sql = sql & vbCrLf & " , 0"
      sql = sql & vbCrLf & " , 0"
      sql = sql & vbCrLf & " , 0"
      sql = sql & vbCrLf & " , 0"
      sql = sql & vbCrLf & " , 0"
      sql = sql & vbCrLf & " FROM  conti INNER JOIN"
      sql = sql & vbCrLf & "                partitadoppia AS PP ON conti.IdConto = PP.IDConto INNER JOIN"
      sql = sql & vbCrLf & "                progetti ON PP.IdProgettoRendiconto = progetti.ID "
      sql = sql & vbCrLf & " WHERE "
      sql = sql & vbCrLf & " (conti.IdMastro = 2) "
      sql = sql & vbCrLf & " AND "
      sql = sql & vbCrLf & " (conti.IdGruppi like  'D.V%' OR conti.IdGruppi like  'D.VI%' OR conti.IdGruppi like  'D.XI%' ) "
      ' Here the year filter is Anno, so the stored ANNO equals Anno.
      sql = sql & vbCrLf & " AND (YEAR(PP.DataTransazione) = " & Anno & ") "
      sql = sql & vbCrLf & " AND (NOT EXISTS"
      sql = sql & vbCrLf & "                    (SELECT IdConto"
      sql = sql & vbCrLf & "                     FROM  TabellaContiUtiliTransfersHq THQ"
      sql = sql & vbCrLf & "                     WHERE (IdConto = conti.IdConto)))"
      ' A posting is kept only if its transaction, identified by NumeroTransazione together with
      ' idsede, also has a line on the account returned by Id_contoApertura(). A transaction
      ' without such a line adds nothing to the balance.
      sql = sql & vbCrLf & " AND ( EXISTS"
      sql = sql & vbCrLf & "                    (SELECT IdConto"
      sql = sql & vbCrLf & "                     FROM  Partitadoppia B"
      ' Id_contoApertura() is called while the text is built, and its result is written into the
      ' SQL as a literal.
      sql = sql & vbCrLf & "                     WHERE (IdConto = " & Id_contoApertura() & ")"
      sql = sql & vbCrLf & "                      and numerotransazione = pp.numerotransazione and idsede = pp.idsede))"
      ' The same duplicate guard as the first branch limits each account to one inserted row per
      ' year across reruns.
      sql = sql & vbCrLf & " AND (NOT EXISTS"
      sql = sql & vbCrLf & "                    (SELECT IdConto"
      sql = sql & vbCrLf & "                     FROM   PrevisionaleDebiti AS P"
      sql = sql & vbCrLf & "                     WHERE (IdConto = conti.IdConto) AND (ANNO = YEAR(PP.DataTransazione))))"
      sql = sql & vbCrLf & " GROUP BY"
      sql = sql & vbCrLf & " PP.IdProgettoRendiconto"
      sql = sql & vbCrLf & " , 'Debiti ' +TitoloBreve "
      sql = sql & vbCrLf & " , YEAR(PP.DataTransazione) "
      sql = sql & vbCrLf & " , conti.IdConto"
      sql = sql & vbCrLf & " , PP.IdSedeAmm"
      sql = sql & vbCrLf & " HAVING Sum(EuroPrelievi-EuroDepositi)  > 0"
      cn.Execute(sql)
    End If


    ' Each SpeseN column receives, per row, the deposits posted in month N on the row's account,
    ' site, project and year, through a correlated subquery over partitadoppia. When no postings
    ' match, SUM yields NULL, which the zeroing steps further down replace.
    sql = "UPDATE PrevisionaleDebiti"
    sql = sql & vbCrLf & "    SET Spese1 = (SELECT SUM(EuroDepositi) AS Speso"
    sql = sql & vbCrLf & " FROM  partitadoppia PP"
    ' The row's idsedecompetenza is compared with IdSedeAmm, the same posting column that filled
    ' idsedecompetenza on insert.
    sql = sql & vbCrLf & " WHERE (IDConto = PrevisionaleDebiti.idconto) AND (IdSedeAmm=PrevisionaleDebiti.idsedecompetenza) "
    sql = sql & vbCrLf & " AND IdProgettoRendiconto =PrevisionaleDebiti.idProposta"
    sql = sql & vbCrLf & " AND Year(DataTransazione) =PrevisionaleDebiti.anno"
    sql = sql & vbCrLf & " AND MONTH(DataTransazione) =1"
    ' January alone leaves out deposits whose transaction also carries a line on the account
    ' returned by Id_contoApertura(). Such transactions count toward the balance inserted in the
    ' else branch but not toward January spending.
    sql = sql & vbCrLf & "  AND  (NOT EXISTS"
    sql = sql & vbCrLf & "  (SELECT idconto FROM partitadoppia AS B "
    sql = sql & vbCrLf & "   WHERE"
    sql = sql & vbCrLf & "  (B.NumeroTransazione = PP.NumeroTransazione"
    sql = sql & vbCrLf & "  and B.idsede = PP.idsede)"
    sql = sql & vbCrLf & "  and ("
    sql = sql & vbCrLf & "  b.idconto = " & Id_contoApertura()
    sql = sql & vbCrLf & " )))  "
    ' The parenthesis before WHERE closes the SET subquery. Rows of years other than AnnoPrev keep
    ' their current Spese1.
    sql = sql & vbCrLf & " ) WHERE Anno = " & AnnoPrev
    ' When a project is selected, only that proposal's rows, and its linked proposals when the
    ' union option is on, are updated. With no project, every row of the year is updated.
    If IsNt(Id_Progetto) = False Then
      ' The project condition opens a parenthesis that is closed only after the optional union
      ' text, so Stringa_UnioneIDProposta must be text that completes a valid condition inside
      ' those parentheses.
      sql = sql & vbCrLf & " and (IdProposta=" & Id_Progetto
      If S_Unione = True Then
        sql = sql & vbCrLf & Stringa_UnioneIDProposta
      End If
      sql = sql & vbCrLf & " )"
    End If
    cn.Execute(sql)

    ' February through November use the same subquery without any transaction exclusion, so every
    ' deposit of that month counts.
    sql = "UPDATE PrevisionaleDebiti"
    sql = sql & vbCrLf & "    SET Spese2 = (SELECT Sum(EuroDepositi) AS Speso"
    sql = sql & vbCrLf & " FROM  partitadoppia PP"
    sql = sql & vbCrLf & " WHERE (IDConto = PrevisionaleDebiti.idconto) AND (IdSedeAmm=PrevisionaleDebiti.idsedecompetenza) "
    sql = sql & vbCrLf & " AND Year(DataTransazione) =PrevisionaleDebiti.anno"
    sql = sql & vbCrLf & " AND IdProgettoRendiconto =PrevisionaleDebiti.idProposta"
    sql = sql & vbCrLf & " AND MONTH(DataTransazione) =2"
    ' The AnnoPrev filter is repeated in every monthly statement. Changing the year scope
    ' therefore means editing all twelve Spese statements and the twelve allocation statements.
    sql = sql & vbCrLf & " ) WHERE Anno = " & AnnoPrev
    If IsNt(Id_Progetto) = False Then
      sql = sql & vbCrLf & " and (IdProposta=" & Id_Progetto
      If S_Unione = True Then
        sql = sql & vbCrLf & Stringa_UnioneIDProposta
      End If
      sql = sql & vbCrLf & " )"
    End If
    cn.Execute(sql)

    sql = "UPDATE PrevisionaleDebiti"
    sql = sql & vbCrLf & "    SET Spese3 = (SELECT Sum(EuroDepositi) AS Speso"
    sql = sql & vbCrLf & " FROM  partitadoppia PP"
    sql = sql & vbCrLf & " WHERE (IDConto = PrevisionaleDebiti.idconto) AND (IdSedeAmm=PrevisionaleDebiti.idsedecompetenza) "
    sql = sql & vbCrLf & " AND Year(DataTransazione) =PrevisionaleDebiti.anno"
    sql = sql & vbCrLf & " AND IdProgettoRendiconto =PrevisionaleDebiti.idProposta"
    ' Apart from the target column, only the month number in MONTH(DataTransazione) differs
    ' between these neighbouring statements.
    sql = sql & vbCrLf & " AND MONTH(DataTransazione) =3"
    sql = sql & vbCrLf & " ) WHERE Anno = " & AnnoPrev
    If IsNt(Id_Progetto) = False Then
      sql = sql & vbCrLf & " and (IdProposta=" & Id_Progetto

      If S_Unione = True Then
        sql = sql & vbCrLf & Stringa_UnioneIDProposta
      End If
      sql = sql & vbCrLf & " )"

    End If
    cn.Execute(sql)

    sql = "UPDATE PrevisionaleDebiti"
    sql = sql & vbCrLf & "    SET Spese4 = (SELECT Sum(EuroDepositi) AS Speso"
    sql = sql & vbCrLf & " FROM  partitadoppia PP"
    sql = sql & vbCrLf & " WHERE (IDConto = PrevisionaleDebiti.idconto) AND (IdSedeAmm=PrevisionaleDebiti.idsedecompetenza) "
    sql = sql & vbCrLf & " AND Year(DataTransazione) =PrevisionaleDebiti.anno"
    sql = sql & vbCrLf & " AND IdProgettoRendiconto =PrevisionaleDebiti.idProposta"
    sql = sql & vbCrLf & " AND MONTH(DataTransazione) =4"
    sql = sql & vbCrLf & " ) WHERE Anno = " & AnnoPrev
    If IsNt(Id_Progetto) = False Then
      sql = sql & vbCrLf & " and (IdProposta=" & Id_Progetto
      If S_Unione = True Then
        sql = sql & vbCrLf & Stringa_UnioneIDProposta
      End If
      sql = sql & vbCrLf & " )"

    End If
    cn.Execute(sql)

    sql = "UPDATE PrevisionaleDebiti"
    sql = sql & vbCrLf & "    SET Spese5 = (SELECT Sum(EuroDepositi) AS Speso"
    sql = sql & vbCrLf & " FROM  partitadoppia PP"
    sql = sql & vbCrLf & " WHERE (IDConto = PrevisionaleDebiti.idconto) AND (IdSedeAmm=PrevisionaleDebiti.idsedecompetenza) "
    sql = sql & vbCrLf & " AND Year(DataTransazione) =PrevisionaleDebiti.anno"
    sql = sql & vbCrLf & " AND IdProgettoRendiconto =PrevisionaleDebiti.idProposta"
    sql = sql & vbCrLf & " AND MONTH(DataTransazione) =5"
    ' Month 5 follows the same template as the other months. Its result may still be NULL and
    ' relies on the later zeroing step.
    sql = sql & vbCrLf & " ) WHERE Anno = " & AnnoPrev
    If IsNt(Id_Progetto) = False Then
      sql = sql & vbCrLf & " and (IdProposta=" & Id_Progetto
      If S_Unione = True Then
        sql = sql & vbCrLf & Stringa_UnioneIDProposta
      End If
      sql = sql & vbCrLf & " )"

    End If
    cn.Execute(sql)

    sql = "UPDATE PrevisionaleDebiti"
    sql = sql & vbCrLf & "    SET Spese6 = (SELECT Sum(EuroDepositi) AS Speso"
    sql = sql & vbCrLf & " FROM  partitadoppia PP"
    sql = sql & vbCrLf & " WHERE (IDConto = PrevisionaleDebiti.idconto) AND (IdSedeAmm=PrevisionaleDebiti.idsedecompetenza) "
    sql = sql & vbCrLf & " AND Year(DataTransazione) =PrevisionaleDebiti.anno"
    sql = sql & vbCrLf & " AND IdProgettoRendiconto =PrevisionaleDebiti.idProposta"
    sql = sql & vbCrLf & " AND MONTH(DataTransazione) =6"
    sql = sql & vbCrLf & " ) WHERE Anno = " & AnnoPrev
    If IsNt(Id_Progetto) = False Then
      sql = sql & vbCrLf & " and (IdProposta=" & Id_Progetto
      If S_Unione = True Then
        sql = sql & vbCrLf & Stringa_UnioneIDProposta
      End If
      sql = sql & vbCrLf & " )"

    End If
    cn.Execute(sql)

    sql = "UPDATE PrevisionaleDebiti"
    sql = sql & vbCrLf & "    SET Spese7 = (SELECT Sum(EuroDepositi) AS Speso"
    sql = sql & vbCrLf & " FROM  partitadoppia PP"
    sql = sql & vbCrLf & " WHERE (IDConto = PrevisionaleDebiti.idconto) AND (IdSedeAmm=PrevisionaleDebiti.idsedecompetenza) "
    sql = sql & vbCrLf & " AND Year(DataTransazione) =PrevisionaleDebiti.anno"
    sql = sql & vbCrLf & " AND IdProgettoRendiconto =PrevisionaleDebiti.idProposta"
    sql = sql & vbCrLf & " AND MONTH(DataTransazione) =7"
    sql = sql & vbCrLf & " ) WHERE Anno = " & AnnoPrev
    If IsNt(Id_Progetto) = False Then
      sql = sql & vbCrLf & " and (IdProposta=" & Id_Progetto
      If S_Unione = True Then
        sql = sql & vbCrLf & Stringa_UnioneIDProposta
      End If
      sql = sql & vbCrLf & " )"
    End If
    cn.Execute(sql)

    sql = "UPDATE PrevisionaleDebiti"
    sql = sql & vbCrLf & "    SET Spese8 = (SELECT Sum(EuroDepositi) AS Speso"
    sql = sql & vbCrLf & " FROM  partitadoppia PP"
    sql = sql & vbCrLf & " WHERE (IDConto = PrevisionaleDebiti.idconto) AND (IdSedeAmm=PrevisionaleDebiti.idsedecompetenza) "
    sql = sql & vbCrLf & " AND Year(DataTransazione) =PrevisionaleDebiti.anno"
    sql = sql & vbCrLf & " AND IdProgettoRendiconto =PrevisionaleDebiti.idProposta"
    sql = sql & vbCrLf & " AND MONTH(DataTransazione) =8"
    sql = sql & vbCrLf & " ) WHERE Anno = " & AnnoPrev
    If IsNt(Id_Progetto) = False Then
      sql = sql & vbCrLf & " and (IdProposta=" & Id_Progetto
      If S_Unione = True Then
        sql = sql & vbCrLf & Stringa_UnioneIDProposta
      End If
      sql = sql & vbCrLf & " )"
    End If
    cn.Execute(sql)

    sql = "UPDATE PrevisionaleDebiti"
    sql = sql & vbCrLf & "    SET Spese9 = (SELECT Sum(EuroDepositi) AS Speso"
    sql = sql & vbCrLf & " FROM  partitadoppia PP"
    sql = sql & vbCrLf & " WHERE (IDConto = PrevisionaleDebiti.idconto) AND (IdSedeAmm=PrevisionaleDebiti.idsedecompetenza) "
    sql = sql & vbCrLf & " AND Year(DataTransazione) =PrevisionaleDebiti.anno"
    sql = sql & vbCrLf & " AND IdProgettoRendiconto =PrevisionaleDebiti.idProposta"
    sql = sql & vbCrLf & " AND MONTH(DataTransazione) =9"
    sql = sql & vbCrLf & " ) WHERE Anno = " & AnnoPrev
    If IsNt(Id_Progetto) = False Then
      sql = sql & vbCrLf & " and (IdProposta=" & Id_Progetto
      If S_Unione = True Then
        sql = sql & vbCrLf & Stringa_UnioneIDProposta
      End If
      sql = sql & vbCrLf & " )"
    End If
    cn.Execute(sql)

    sql = "UPDATE PrevisionaleDebiti"
    sql = sql & vbCrLf & "    SET Spese10 = (SELECT Sum(EuroDepositi) AS Speso"
    sql = sql & vbCrLf & " FROM  partitadoppia PP"
    sql = sql & vbCrLf & " WHERE (IDConto = PrevisionaleDebiti.idconto) AND (IdSedeAmm=PrevisionaleDebiti.idsedecompetenza) "
    sql = sql & vbCrLf & " AND Year(DataTransazione) =PrevisionaleDebiti.anno"
    sql = sql & vbCrLf & " AND IdProgettoRendiconto =PrevisionaleDebiti.idProposta"
    sql = sql & vbCrLf & " AND MONTH(DataTransazione) =10"
    sql = sql & vbCrLf & " ) WHERE Anno = " & AnnoPrev
    If IsNt(Id_Progetto) = False Then
      sql = sql & vbCrLf & " and (IdProposta=" & Id_Progetto
      If S_Unione = True Then
        sql = sql & vbCrLf & Stringa_UnioneIDProposta
      End If
      sql = sql & vbCrLf & " )"
    End If
    cn.Execute(sql)

    sql = "UPDATE PrevisionaleDebiti"
    sql = sql & vbCrLf & "    SET Spese11 = (SELECT Sum(EuroDepositi) AS Speso"
    sql = sql & vbCrLf & " FROM  partitadoppia PP"
    sql = sql & vbCrLf & " WHERE (IDConto = PrevisionaleDebiti.idconto) AND (IdSedeAmm=PrevisionaleDebiti.idsedecompetenza) "
    sql = sql & vbCrLf & " AND Year(DataTransazione) =PrevisionaleDebiti.anno"
    sql = sql & vbCrLf & " AND IdProgettoRendiconto =PrevisionaleDebiti.idProposta"
    sql = sql & vbCrLf & " AND MONTH(DataTransazione) =11"
    sql = sql & vbCrLf & " ) WHERE Anno = " & AnnoPrev
    If IsNt(Id_Progetto) = False Then
      sql = sql & vbCrLf & " and (IdProposta=" & Id_Progetto
      If S_Unione = True Then
        sql = sql & vbCrLf & Stringa_UnioneIDProposta
      End If
      sql = sql & vbCrLf & " )"
    End If
    cn.Execute(sql)

    sql = "UPDATE PrevisionaleDebiti"
    ' December leaves out deposits whose transaction also posts to the account returned by
    ' Id_contoChiusuraP(). This mirrors the January exclusion, but with a different account.
    sql = sql & vbCrLf & "    SET Spese12 = (SELECT Sum(EuroDepositi) AS Speso"
    sql = sql & vbCrLf & " FROM  partitadoppia PP"
    sql = sql & vbCrLf & " WHERE (IDConto = PrevisionaleDebiti.idconto) AND (IdSedeAmm=PrevisionaleDebiti.idsedecompetenza) "
    sql = sql & vbCrLf & " AND Year(DataTransazione) =PrevisionaleDebiti.anno"
    sql = sql & vbCrLf & " AND IdProgettoRendiconto =PrevisionaleDebiti.idProposta"
    sql = sql & vbCrLf & " AND MONTH(DataTransazione) =12"
    sql = sql & vbCrLf & "  and  (NOT EXISTS"
    sql = sql & vbCrLf & "  (SELECT idconto FROM partitadoppia AS B "
    sql = sql & vbCrLf & "   WHERE"
    sql = sql & vbCrLf & "  (B.NumeroTransazione = PP.NumeroTransazione"
    sql = sql & vbCrLf & "  and B.idsede = PP.idsede)"
    sql = sql & vbCrLf & "  and ("
    sql = sql & vbCrLf & "  b.idconto = " & Id_contoChiusuraP()
    ' The four closing parentheses end, in order, the account condition, the inner SELECT, the NOT
    ' EXISTS group and the SET subquery.
    sql = sql & vbCrLf & " ))))  "
    sql = sql & vbCrLf & "  WHERE Anno = " & AnnoPrev
    If IsNt(Id_Progetto) = False Then
      sql = sql & vbCrLf & " and (IdProposta=" & Id_Progetto
      If S_Unione = True Then
        sql = sql & vbCrLf & Stringa_UnioneIDProposta
      End If
      sql = sql & vbCrLf & " )"
    End If
    cn.Execute(sql)

    ' Zeroing must run before allocation because the CASE tests below compare Spese with the
    ' remaining balance. With a NULL Spese the test is not true, and the ELSE branch would give
    ' that month the whole remaining balance.
    sql = "UPDATE PrevisionaleDebiti set Spese1=0 where Spese1 is null"
    ' These zeroing statements have no Anno filter, so they clear NULL spending in every year,
    ' limited only by the project condition when one applies.
    If IsNt(Id_Progetto) = False Then
      sql = sql & vbCrLf & " and (IdProposta=" & Id_Progetto
      If S_Unione = True Then
        sql = sql & vbCrLf & Stringa_UnioneIDProposta
      End If
      sql = sql & vbCrLf & " )"
    End If
    cn.Execute(sql)

    sql = "UPDATE PrevisionaleDebiti set Spese2=0 where Spese2 is null"
    If IsNt(Id_Progetto) = False Then
      sql = sql & vbCrLf & " and (IdProposta=" & Id_Progetto
      If S_Unione = True Then
        sql = sql & vbCrLf & Stringa_UnioneIDProposta
      End If
      sql = sql & vbCrLf & " )"
    End If
    cn.Execute(sql)

    sql = "UPDATE PrevisionaleDebiti set Spese3=0 where Spese3 is null"
    If IsNt(Id_Progetto) = False Then
      sql = sql & vbCrLf & " and (IdProposta=" & Id_Progetto
      If S_Unione = True Then
        sql = sql & vbCrLf & Stringa_UnioneIDProposta
      End If
      sql = sql & vbCrLf & " )"
    End If
    cn.Execute(sql)

    ' The same zeroing is repeated for each month through Spese12, each as its own statement.
    sql = "UPDATE PrevisionaleDebiti set Spese4=0 where Spese4 is null"
    If IsNt(Id_Progetto) = False Then
      sql = sql & vbCrLf & " and (IdProposta=" & Id_Progetto
      If S_Unione = True Then
        sql = sql & vbCrLf & Stringa_UnioneIDProposta
      End If
      sql = sql & vbCrLf & " )"
    End If
    cn.Execute(sql)

    sql = "UPDATE PrevisionaleDebiti set Spese5=0 where Spese5 is null"
    If IsNt(Id_Progetto) = False Then
      sql = sql & vbCrLf & " and (IdProposta=" & Id_Progetto
      If S_Unione = True Then
        sql = sql & vbCrLf & Stringa_UnioneIDProposta
      End If
      sql = sql & vbCrLf & " )"
    End If
    cn.Execute(sql)

    sql = "UPDATE PrevisionaleDebiti set Spese6=0 where Spese6 is null"
    If IsNt(Id_Progetto) = False Then
      sql = sql & vbCrLf & " and (IdProposta=" & Id_Progetto
      If S_Unione = True Then
        sql = sql & vbCrLf & Stringa_UnioneIDProposta
      End If
      sql = sql & vbCrLf & " )"
    End If
    cn.Execute(sql)

    sql = "UPDATE PrevisionaleDebiti set Spese7=0 where Spese7 is null"
    If IsNt(Id_Progetto) = False Then
      sql = sql & vbCrLf & " and (IdProposta=" & Id_Progetto
      If S_Unione = True Then
        sql = sql & vbCrLf & Stringa_UnioneIDProposta
      End If
      sql = sql & vbCrLf & " )"
    End If
    cn.Execute(sql)

    sql = "UPDATE PrevisionaleDebiti set Spese8=0 where Spese8 is null"
    If IsNt(Id_Progetto) = False Then
      sql = sql & vbCrLf & " and (IdProposta=" & Id_Progetto
      If S_Unione = True Then
        sql = sql & vbCrLf & Stringa_UnioneIDProposta
      End If
      sql = sql & vbCrLf & " )"
    End If
    cn.Execute(sql)

    sql = "UPDATE PrevisionaleDebiti set Spese9=0 where Spese9 is null"
    If IsNt(Id_Progetto) = False Then
      sql = sql & vbCrLf & " and (IdProposta=" & Id_Progetto
      If S_Unione = True Then
        sql = sql & vbCrLf & Stringa_UnioneIDProposta
      End If
      sql = sql & vbCrLf & " )"
    End If
    cn.Execute(sql)

    sql = "UPDATE PrevisionaleDebiti set Spese10=0 where Spese10 is null"
    If IsNt(Id_Progetto) = False Then
      sql = sql & vbCrLf & " and (IdProposta=" & Id_Progetto
      If S_Unione = True Then
        sql = sql & vbCrLf & Stringa_UnioneIDProposta
      End If
      sql = sql & vbCrLf & " )"
    End If
    cn.Execute(sql)

    sql = "UPDATE PrevisionaleDebiti set Spese11=0 where Spese11 is null"
    If IsNt(Id_Progetto) = False Then
      sql = sql & vbCrLf & " and (IdProposta=" & Id_Progetto
      If S_Unione = True Then
        sql = sql & vbCrLf & Stringa_UnioneIDProposta
      End If
      sql = sql & vbCrLf & " )"
    End If
    cn.Execute(sql)

    sql = "UPDATE PrevisionaleDebiti set Spese12=0 where Spese12 is null"
    If IsNt(Id_Progetto) = False Then
      sql = sql & vbCrLf & " and (IdProposta=" & Id_Progetto
      If S_Unione = True Then
        sql = sql & vbCrLf & Stringa_UnioneIDProposta
      End If
      sql = sql & vbCrLf & " )"
    End If
    cn.Execute(sql)

    ''''''''''''''''''''mese 1
    sql = "UPDATE PrevisionaleDebiti "
    ' Each month takes the smaller of its spending and what is left of Precedente after the
    ' earlier months, so Mese1 to Mese12 together never exceed Precedente. Example: Precedente
    ' 100, Spese1 30, Spese2 50, Spese3 40 gives Mese1 30, Mese2 50 (since 50 <= 70) and Mese3 20
    ' (since 40 > 20). Mese4 then gets 0 for any spending of 0 or more.
    sql = sql & vbCrLf & "  SET Mese1 = Case when Spese1 <= Precedente Then Spese1 ELSE Precedente END"
    sql = sql & vbCrLf & " Where Anno = " & AnnoPrev
    ' A row is allocated only when this month and all later months are still zero, so a row whose
    ' later months already hold amounts keeps them. Freshly inserted rows qualify because they
    ' start with zeros.
    sql = sql & vbCrLf & " AND Mese1+Mese2+Mese3+Mese4+mese5+Mese6+Mese7+mese8+Mese9+Mese10+Mese11+Mese12 = 0"
    If IsNt(Id_Progetto) = False Then
      sql = sql & vbCrLf & " and (IdProposta=" & Id_Progetto
      If S_Unione = True Then
        sql = sql & vbCrLf & Stringa_UnioneIDProposta
      End If
      sql = sql & vbCrLf & " )"
    End If
    cn.Execute(sql)
    ''''''''''''''''''mese 2
    sql = "UPDATE PrevisionaleDebiti  "
    ' This step reads the Mese1 value just written by the previous statement, so the monthly
    ' statements must run in calendar order.
    sql = sql & vbCrLf & "  SET Mese2 = Case when Spese2 <= Precedente -Mese1 Then Spese2 ELSE Precedente -Mese1 END"
    sql = sql & vbCrLf & " Where Anno = " & AnnoPrev
    ' The guard no longer includes Mese1, so a row filled in January still qualifies for February.
    sql = sql & vbCrLf & " AND Mese2+Mese3+Mese4+mese5+Mese6+Mese7+mese8+Mese9+Mese10+Mese11+Mese12 = 0"
    If IsNt(Id_Progetto) = False Then
      sql = sql & vbCrLf & " and (IdProposta=" & Id_Progetto
      If S_Unione = True Then
        sql = sql & vbCrLf & Stringa_UnioneIDProposta
      End If
      sql = sql & vbCrLf & " )"
    End If
    cn.Execute(sql)
    ''''''''''''''''''''''''''''''mese 3
    sql = "UPDATE PrevisionaleDebiti  "
    sql = sql & vbCrLf & "  SET Mese3 = Case when Spese3 <= Precedente -Mese1-Mese2 Then Spese3 ELSE Precedente -Mese1-Mese2 END"
    sql = sql & vbCrLf & " Where Anno = " & AnnoPrev
    ' Each further step drops one more month from the guard and subtracts one more earlier month
    ' from Precedente. The same pattern continues through December.
    sql = sql & vbCrLf & " AND Mese3+Mese4+mese5+Mese6+Mese7+mese8+Mese9+Mese10+Mese11+Mese12 = 0"
    If IsNt(Id_Progetto) = False Then
      sql = sql & vbCrLf & " and (IdProposta=" & Id_Progetto
      If S_Unione = True Then
        sql = sql & vbCrLf & Stringa_UnioneIDProposta
      End If
      sql = sql & vbCrLf & " )"
    End If
    cn.Execute(sql)
    ''''''''''''''''''''''''''mese 4
    sql = "UPDATE PrevisionaleDebiti  "
    sql = sql & vbCrLf & "  SET Mese4 = Case when Spese4 <= Precedente -Mese1-Mese2-Mese3 Then Spese4 ELSE Precedente -Mese1-Mese2-Mese3 END"
    sql = sql & vbCrLf & " Where Anno = " & AnnoPrev
    sql = sql & vbCrLf & " AND Mese4+mese5+Mese6+Mese7+mese8+Mese9+Mese10+Mese11+Mese12 = 0"
    If IsNt(Id_Progetto) = False Then
      sql = sql & vbCrLf & " and (IdProposta=" & Id_Progetto
      If S_Unione = True Then
        sql = sql & vbCrLf & Stringa_UnioneIDProposta
      End If
      sql = sql & vbCrLf & " )"
    End If
    cn.Execute(sql)

    sql = "UPDATE PrevisionaleDebiti  "
    ' With Precedente 100 and Mese1 to Mese4 summing to 100, the remainder is 0. Mese5 becomes 0
    ' when Spese5 is 0 or more.
    sql = sql & vbCrLf & "  SET Mese5 = Case when Spese5 <= Precedente -Mese1-Mese2-Mese3-Mese4 Then Spese5 ELSE Precedente -Mese1-Mese2-Mese3-Mese4 END"
    sql = sql & vbCrLf & " Where Anno = " & AnnoPrev
    sql = sql & vbCrLf & " AND mese5+Mese6+Mese7+mese8+Mese9+Mese10+Mese11+Mese12 = 0"
    If IsNt(Id_Progetto) = False Then
      sql = sql & vbCrLf & " and (IdProposta=" & Id_Progetto
      If S_Unione = True Then
        sql = sql & vbCrLf & Stringa_UnioneIDProposta
      End If
      sql = sql & vbCrLf & " )"
    End If
    cn.Execute(sql)

    sql = "UPDATE PrevisionaleDebiti  "
    sql = sql & vbCrLf & "  SET Mese6 = Case when Spese6 <= Precedente -Mese1-Mese2-Mese3-Mese4 -Mese5 Then Spese6 ELSE Precedente -Mese1-Mese2-Mese3-Mese4-Mese5 END"
    sql = sql & vbCrLf & " Where Anno = " & AnnoPrev
    sql = sql & vbCrLf & " AND Mese6+Mese7+mese8+Mese9+Mese10+Mese11+Mese12 = 0"
    If IsNt(Id_Progetto) = False Then
      sql = sql & vbCrLf & " and (IdProposta=" & Id_Progetto
      If S_Unione = True Then
        sql = sql & vbCrLf & Stringa_UnioneIDProposta
      End If
      sql = sql & vbCrLf & " )"
    End If
    cn.Execute(sql)

    sql = "UPDATE PrevisionaleDebiti  "
    ' From here on the CASE is split across several text lines. The expression keeps the same
    ' shape as in the earlier months.
    sql = sql & vbCrLf & "  SET Mese7 = Case when Spese7 <= Precedente "
    sql = sql & vbCrLf & "  -Mese1-Mese2-Mese3-Mese4 -Mese5- Mese6 "
    sql = sql & vbCrLf & "  Then Spese7 "
    sql = sql & vbCrLf & "  ELSE Precedente -Mese1-Mese2-Mese3-Mese4-Mese5-Mese6 "
    sql = sql & vbCrLf & "  END"
    sql = sql & vbCrLf & " Where Anno = " & AnnoPrev
    sql = sql & vbCrLf & " AND Mese7+mese8+Mese9+Mese10+Mese11+Mese12 = 0"
    If IsNt(Id_Progetto) = False Then
      sql = sql & vbCrLf & " and (IdProposta=" & Id_Progetto
      If S_Unione = True Then
        sql = sql & vbCrLf & Stringa_UnioneIDProposta
      End If
      sql = sql & vbCrLf & " )"
    End If
    cn.Execute(sql)

    sql = "UPDATE PrevisionaleDebiti  "
    sql = sql & vbCrLf & "  SET Mese8 = Case when Spese8 <= Precedente "
    sql = sql & vbCrLf & "  -Mese1-Mese2-Mese3-Mese4 -Mese5- Mese6-Mese7 "
    sql = sql & vbCrLf & "  Then Spese8 "
    sql = sql & vbCrLf & "  ELSE Precedente -Mese1-Mese2-Mese3-Mese4-Mese5-Mese6-Mese7 "
    sql = sql & vbCrLf & "  END"
    sql = sql & vbCrLf & " Where Anno = " & AnnoPrev
    sql = sql & vbCrLf & " AND mese8+Mese9+Mese10+Mese11+Mese12 = 0"
    If IsNt(Id_Progetto) = False Then
      sql = sql & vbCrLf & " and (IdProposta=" & Id_Progetto
      If S_Unione = True Then
        sql = sql & vbCrLf & Stringa_UnioneIDProposta
      End If
      sql = sql & vbCrLf & " )"
    End If
    cn.Execute(sql)

    sql = "UPDATE PrevisionaleDebiti  "
    sql = sql & vbCrLf & "  SET Mese9 = Case when Spese9 <= Precedente "
    sql = sql & vbCrLf & "  -Mese1-Mese2-Mese3-Mese4 -Mese5- Mese6-Mese7 - Mese8"
    sql = sql & vbCrLf & "  Then Spese9 "
    sql = sql & vbCrLf & "  ELSE Precedente -Mese1-Mese2-Mese3-Mese4-Mese5-Mese6-Mese7 -Mese8"
    sql = sql & vbCrLf & "  END"
    sql = sql & vbCrLf & " Where Anno = " & AnnoPrev
    ' By September, nine months are subtracted. With Precedente 100 and Mese1 to Mese8 summing to
    ' 90, Mese9 is the lesser of Spese9 and 10.
    sql = sql & vbCrLf & " AND Mese9+Mese10+Mese11+Mese12 = 0"
    If IsNt(Id_Progetto) = False Then
      sql = sql & vbCrLf & " and (IdProposta=" & Id_Progetto
      If S_Unione = True Then
        sql = sql & vbCrLf & Stringa_UnioneIDProposta
      End If
      sql = sql & vbCrLf & " )"
    End If
    cn.Execute(sql)

    sql = "UPDATE PrevisionaleDebiti  "
    sql = sql & vbCrLf & "  SET Mese10 = Case when Spese10 <= Precedente "
    sql = sql & vbCrLf & "  -Mese1-Mese2-Mese3-Mese4 -Mese5- Mese6-Mese7 - Mese8- Mese9"
    sql = sql & vbCrLf & "  Then Spese10 "
    sql = sql & vbCrLf & "  ELSE Precedente -Mese1-Mese2-Mese3-Mese4-Mese5-Mese6-Mese7 -Mese8- Mese9"
    sql = sql & vbCrLf & "  END"
    sql = sql & vbCrLf & " Where Anno = " & AnnoPrev
    sql = sql & vbCrLf & " AND Mese10+Mese11+Mese12 = 0"
    If IsNt(Id_Progetto) = False Then
      sql = sql & vbCrLf & " and (IdProposta=" & Id_Progetto
      If S_Unione = True Then
        sql = sql & vbCrLf & Stringa_UnioneIDProposta
      End If
      sql = sql & vbCrLf & " )"
    End If
    cn.Execute(sql)

    sql = "UPDATE PrevisionaleDebiti  "
    sql = sql & vbCrLf & "  SET Mese11 = Case when Spese11 <= Precedente "
    sql = sql & vbCrLf & "  -Mese1-Mese2-Mese3-Mese4 -Mese5- Mese6-Mese7 - Mese8- Mese9-Mese10"
    sql = sql & vbCrLf & "  Then Spese11 "
    sql = sql & vbCrLf & "  ELSE Precedente -Mese1-Mese2-Mese3-Mese4-Mese5-Mese6-Mese7 -Mese8- Mese9-Mese10"
    sql = sql & vbCrLf & "  END"
    sql = sql & vbCrLf & " Where Anno = " & AnnoPrev
    ' Only November and December must still be zero for a row to receive its November share.
    sql = sql & vbCrLf & " AND Mese11+Mese12 = 0"
    If IsNt(Id_Progetto) = False Then
      sql = sql & vbCrLf & " and (IdProposta=" & Id_Progetto
      If S_Unione = True Then
        sql = sql & vbCrLf & Stringa_UnioneIDProposta
      End If
      sql = sql & vbCrLf & " )"
    End If
    cn.Execute(sql)

    sql = "UPDATE PrevisionaleDebiti  "
    sql = sql & vbCrLf & "  SET Mese12 = Case when Spese12 <= Precedente "
    sql = sql & vbCrLf & "  -Mese1-Mese2-Mese3-Mese4 -Mese5- Mese6-Mese7 - Mese8- Mese9-Mese10-Mese11"
    sql = sql & vbCrLf & "  Then Spese12 "
    sql = sql & vbCrLf & "  ELSE Precedente -Mese1-Mese2-Mese3-Mese4-Mese5-Mese6-Mese7 -Mese8- Mese9-Mese10-Mese11"
    sql = sql & vbCrLf & "  END"
    sql = sql & vbCrLf & " Where Anno = " & AnnoPrev
    ' December's only condition is that Mese12 itself is zero. It receives whatever part of
    ' Precedente the previous eleven months left, capped by Spese12.
    sql = sql & vbCrLf & " AND Mese12 = 0"
    If IsNt(Id_Progetto) = False Then
      sql = sql & vbCrLf & " and (IdProposta=" & Id_Progetto
      If S_Unione = True Then
        sql = sql & vbCrLf & Stringa_UnioneIDProposta
      End If
      sql = sql & vbCrLf & " )"
    End If
    ' Successivo keeps the zero set on insert, since no step here writes it.
    cn.Execute(sql)
    ' Exit Sub keeps the normal path from falling into the fine label.
    Exit Sub
fine:
    ' Resume Next continues at the statement after the one that raised the error, so the remaining
    ' inserts and updates still run after a failure.
    Resume Next
  End Sub
End Module
