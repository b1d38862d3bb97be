' Builds two reporting objects in the database by composing SQL text and running each statement
' through EseguiSqlComm: a per-project table of monthly totals and a view of ledger rows for one
' group. Each routine drops its target first and then recreates it, so a call replaces the
' previous result. EstrazioniOneriProgettiDaAnno creates AnalisiAnni, seeds one row per project,
' and fills each month column with UPDATEs whose date window advances as the loop runs.
' EstraiSottoconto reads the ledger table named by the shared NomeContabilità, setting it to
' Partitadoppia when IsNt(NomeContabilità) is true.
Partial Module StampeBilanci1_14
    ''' <summary>
    ''' Rebuilds AnalisiAnni with one SpesoN column per month starting from January of Anno. For
    ''' example, Anno two years before the current year gives NumeroMesi = 24, so the table gets 25
    ''' columns (Speso1..Speso25). With no year given (0), Anno is the current year.
    ''' </summary>
    Public Sub EstrazioniOneriProgettiDaAnno(Optional ByRef Anno As Integer = 0)
        On Error Resume Next

        On Error GoTo errore_Renamed
        On Error Resume Next
        ' The drop runs under Resume Next, so a missing table on the first run does not stop the
        ' rebuild.
        sql = "Drop table AnalisiAnni "
        EseguiSqlComm(sql)

        Dim DataIn As Date
        Dim DataOut As Date
        Dim NumeroMesi As Integer = 1
        If Anno = 0 Then Anno = Year(Today)
        ' Whole years between Anno and the current year, converted to months. For the current year
        ' this is 0 and only Speso1 is created. For the previous year it is 12, giving
        ' Speso1..Speso13.
        NumeroMesi = Year(Today) - Anno
        NumeroMesi = NumeroMesi * 12
        sql = "CREATE TABLE [AnalisiAnni] ("
        sql = sql & vbCrLf & "  [idAutonumber] int NOT NULL identity(1,1)"
        sql = sql & vbCrLf & " , [idProgetto] int  NULL "
        ' The inclusive bound gives NumeroMesi + 1 columns. The UPDATE loop below uses the same
        ' bounds, so every SpesoN it writes exists.
        For i = 0 To NumeroMesi
            sql = sql & vbCrLf & " , [Speso" & (i + 1) & "] money  NULL "
        Next
        sql = sql & vbCrLf & " )"


        ' From here on, a failing statement shows its message and execution resumes at the next
        ' statement instead of leaving the method.
        On Error GoTo errore_Renamed
        EseguiSqlComm(sql)

        sql = "INSERT INTO AnalisiAnni "
        sql = sql & vbCrLf & "  (Idprogetto)"
        ' GROUP BY leaves one row per project that has ledger rows from Anno through the current
        ' year. Projects without such rows get no row, so they receive no monthly values.
        sql = sql & vbCrLf & "  Select Idprogetto from partitadoppia where Year(datatransazione) between " & Anno & " and " & Year(Today)
        sql = sql & vbCrLf & "  GROUP BY Idprogetto"
        EseguiSqlComm(sql)

        On Error GoTo errore_Renamed
        DataIn = CDate("01/01/" & Anno)
        ' Day 0 of the next month is the last day of DataIn's month, so 1 January gives DataOut =
        ' 31 January.
        DataOut = DateSerial(Year(DataIn), Month(DataIn) + 1, 0)

        For i = 0 To NumeroMesi
            sql = " UPDATE AnalisiAnni set "
            sql = sql & vbCrLf & "  Speso" & (i + 1) & " = "

            ' The correlated subquery sets NULL, not 0, for a project with no rows in that month.
            sql = sql & vbCrLf & "  (select sum (eurodepositi-europrelievi)  as Euro from Partitadoppia P where analisianni.idprogetto = p.idprogetto  "

            sql = sql & vbCrLf & "         and datatransazione between " & StringaData(DataIn) & " and " & StringaData(DataOut)

            ' In a window ending in December, the sum skips every transaction (matched on
            ' numerotransazione and idsede) that has a line on the account from Id_contoChiusuraE
            ' or Id_contoChiusuraP.
            If Month(DataOut) = 12 Then
                sql = sql & vbCrLf & "  and     "
                sql = sql & vbCrLf & "  (NOT EXISTS"
                sql = sql & vbCrLf & "  (SELECT    Z.idconto"
                sql = sql & vbCrLf & "  FROM          " & NomeContabilità & " AS Z"
                sql = sql & vbCrLf & "  WHERE      (Z.numerotransazione = P.numerotransazione AND Z.idsede = P.idsede) AND ("

                sql = sql & vbCrLf & "  Z.idconto = " & Id_contoChiusuraE()
                sql = sql & vbCrLf & "  or"
                sql = sql & vbCrLf & "  Z.idconto = " & Id_contoChiusuraP()

                sql = sql & vbCrLf & "  ))) "

            End If
            sql = sql & vbCrLf & ") "
            EseguiSqlComm(sql)

            ' This second pass only touches project 10000001. It overwrites the value just set
            ' with the sum over accounts whose idmastro is 4, so it must run after the general
            ' update.
            sql = " UPDATE AnalisiAnni set "
            sql = sql & vbCrLf & "  Speso" & (i + 1) & " = "

            sql = sql & vbCrLf & "  (select sum (eurodepositi-europrelievi)  as Euro from Partitadoppia P   "

            sql = sql & vbCrLf & "         INNER JOIN Conti C on P.idconto=c.idconto"
            sql = sql & vbCrLf & "         where  analisianni.idprogetto = p.idprogetto and idmastro = 4  "
            sql = sql & vbCrLf & "         and datatransazione between " & StringaData(DataIn) & " and " & StringaData(DataOut)

            If Month(DataOut) = 12 Then
                sql = sql & vbCrLf & "  and     "
                sql = sql & vbCrLf & "  (NOT EXISTS"
                sql = sql & vbCrLf & "  (SELECT    Z.idconto"
                sql = sql & vbCrLf & "  FROM          " & NomeContabilità & " AS Z"
                sql = sql & vbCrLf & "  WHERE      (Z.numerotransazione = P.numerotransazione AND Z.idsede = P.idsede) AND ("

                sql = sql & vbCrLf & "  Z.idconto = " & Id_contoChiusuraE()
                sql = sql & vbCrLf & "  or"
                sql = sql & vbCrLf & "  Z.idconto = " & Id_contoChiusuraP()

                sql = sql & vbCrLf & "  ))) "

            End If
            ' Other projects keep the values from the first UPDATE.
            sql = sql & vbCrLf & "  ) where idprogetto = 10000001"
            EseguiSqlComm(sql)


            ' DateSerial rolls month 13 into January of the next year. So 1 December of year Y
            ' advances to 1 January of Y+1, and DataOut becomes 31 January.
            DataIn = DateSerial(Year(DataIn), Month(DataIn) + 1, 1)
            DataOut = DateSerial(Year(DataIn), Month(DataIn) + 1, 0)
        Next

        Exit Sub
' Resume Next returns to the statement after the failing one, so the month loop carries on after
' an error is shown.
errore_Renamed:
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Recreates view EstraiSottoconto with the ledger lines of group C_Gruppo dated between
    ''' DataInizio and DataFine inclusive. It adds zero-amount copies of the other lines in the same
    ''' transactions.
    ''' </summary>
    Public Sub EstraiSottoconto(ByRef C_Gruppo As Integer, ByRef DataInizio As Date, ByRef DataFine As Date)
        ' Every error here is ignored, including a failed CREATE VIEW, and none is reported.
        On Error Resume Next
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        sql = "drop view EstraiSottoconto"
        EseguiSqlComm(sql)
        sql = " CREATE VIEW [EstraiSottoconto] AS ("
        sql = sql & vbCrLf & " SELECT TOP 100 PERCENT "
        sql = sql & vbCrLf & "  P.idgruppo, "
        sql = sql & vbCrLf & " 0 as idGruppoCp, "
        sql = sql & vbCrLf & "  P.idcontatto, "
        sql = sql & vbCrLf & "  P.idValuta, "
        sql = sql & vbCrLf & "  P.datatransazione, "
        sql = sql & vbCrLf & "  P.DataFattura, "
        sql = sql & vbCrLf & "  P.NumeroFatturaAcquisto, "
        sql = sql & vbCrLf & "  P.DataReport,"
        sql = sql & vbCrLf & "  P.Description, "
        sql = sql & vbCrLf & "  P.EuroDepositi,"
        sql = sql & vbCrLf & "  P.europrelievi,"
        sql = sql & vbCrLf & "  P.idprogettorendiconto, "
        sql = sql & vbCrLf & "  P.NumeroTransazione, "
        sql = sql & vbCrLf & "  P.idsede,"
        sql = sql & vbCrLf & "  P.IdTransazione"
        sql = sql & vbCrLf & " from "
        sql = sql & vbCrLf & " " & NomeContabilità & " AS P"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " (  P.datatransazione"
        sql = sql & vbCrLf & " between "
        sql = sql & StringaData(DataInizio)
        sql = sql & vbCrLf & " and "
        sql = sql & StringaData(DataFine)
        sql = sql & vbCrLf & ") "
        sql = sql & vbCrLf & " And "
        sql = sql & vbCrLf & " (  P.idgruppo = "
        sql = sql & C_Gruppo
        sql = sql & vbCrLf & " )"
        ' UNION removes duplicate rows across both halves. Columns match by position, so the
        ' second half's idgruppo lands in idGruppoCp and its first column puts 0 in idgruppo.
        sql = sql & vbCrLf & " Union"
        '**** 2
        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & " 0 , "
        sql = sql & vbCrLf & " idgruppo, "
        sql = sql & vbCrLf & " IDContatto,"
        sql = sql & vbCrLf & " IdValuta, "
        sql = sql & vbCrLf & " DataTransazione, "
        sql = sql & vbCrLf & " DataFattura, "
        sql = sql & vbCrLf & " NumeroFatturaAcquisto, "
        sql = sql & vbCrLf & " DataReport, "
        sql = sql & vbCrLf & " Description, "
        ' Zeroing both amounts keeps the lines from other groups out of any totals summed over the
        ' view. IdTransazione is also set to 0.
        sql = sql & vbCrLf & " 0, 0,  "
        sql = sql & vbCrLf & " idprogettorendiconto, "
        sql = sql & vbCrLf & " NumeroTransazione,"
        sql = sql & vbCrLf & " idsede, 0"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " " & NomeContabilità & " AS B"
        sql = sql & vbCrLf & " where "
        '*** Per continuità
        sql = sql & vbCrLf & "   (EXISTS"
        sql = sql & vbCrLf & "       (SELECT     A.idgruppo"
        sql = sql & vbCrLf & "       FROM          "
        sql = sql & vbCrLf & "           " & NomeContabilità & " AS A"
        sql = sql & vbCrLf & "           WHERE     "
        sql = sql & vbCrLf & "           A.NumeroTransazione = B.NumeroTransazione "
        sql = sql & vbCrLf & "           AND A.idsede = B.idsede "
        sql = sql & vbCrLf & " AND  "
        sql = sql & vbCrLf & " A.idgruppo = "
        sql = sql & C_Gruppo
        sql = sql & vbCrLf & " )) "

        ' This drops the group's own lines, which the first half already returns. Because NOT on a
        ' NULL comparison is not true, lines with a NULL idgruppo are dropped too.
        sql = sql & vbCrLf & " AND not "
        sql = sql & vbCrLf & " B.idgruppo = "
        sql = sql & C_Gruppo
        sql = sql & vbCrLf & " and "
        ' The date window is applied to each counterpart line's own datatransazione, not to the
        ' date of the matching line in C_Gruppo.
        sql = sql & vbCrLf & " ( b.datatransazione"
        sql = sql & vbCrLf & " between "
        sql = sql & StringaData(DataInizio)
        sql = sql & vbCrLf & " and "
        sql = sql & StringaData(DataFine)
        sql = sql & vbCrLf & ") "
        sql = sql & vbCrLf & ") "
        EseguiSqlComm(sql)
    End Sub


End Module
