' Upgrades the database schema and its data in place. Each routine builds statements in the shared
' sql string and runs them on the shared connection cn. Most routines use On Error Resume Next, so
' a failing statement, such as adding a column that already exists, is skipped and the rest still
' run, which lets them run again on an upgraded database. Agg_TassoProgetto and RisolviDataReport
' instead jump to a handler that passes the failing sql to SalvaInTxtComando and resumes at the
' next statement. Within each routine the data fixes come after the schema changes they depend on.
Partial Module ModUpdateDb
    Public Sub AggDatiAzienda2()
        ' Each ALTER fails alone when its column already exists, and execution carries on with the
        ' next one, so the routine can run on any earlier shape of datiazienda.
        On Error Resume Next
        sql = " ALTER TABLE Stati ADD"
        sql &= " Code char(2) NULL "
        cn.Execute(sql)
        sql = " ALTER TABLE datiazienda ADD"
        sql &= " Provincia nvarchar (2) NULL "
        cn.Execute(sql)
        sql = " ALTER TABLE datiazienda ADD"
        sql &= "  NumeroREA nvarchar (20)  NULL"
        cn.Execute(sql)
        sql = " ALTER TABLE datiazienda ADD"
        sql &= "   Codice_FattEl nvarchar (7)  NULL"
        cn.Execute(sql)
        sql = " ALTER TABLE datiazienda ADD"
        sql &= "   CodiceINPS nvarchar (20)  NULL"
        cn.Execute(sql)
        sql = " ALTER TABLE datiazienda ADD"
        sql &= "   CodiceINAIL nvarchar (20)  NULL"
        cn.Execute(sql)

        sql = " ALTER TABLE datiazienda ADD"
        sql &= "   CapitaleSociale Decimal(18,2)  NULL"
        cn.Execute(sql)
        sql = " ALTER TABLE datiazienda ADD"
        ' SQL Server fills existing rows with the default when a NOT NULL column with a default is
        ' added, so this column starts with no NULLs.
        sql &= "   SocioUnico Bit not null default'0'"
        cn.Execute(sql)
        sql = " ALTER TABLE datiazienda ADD"
        sql &= "   IdPaese Char(2) NULL"
        cn.Execute(sql)
        sql = " ALTER TABLE datiazienda ADD"
        sql &= "   PEC nvarchar (255)  NULL"
        cn.Execute(sql)

        sql = " ALTER TABLE datiazienda ADD"
        sql &= "   RegimeFiscale nvarchar (4)  NULL"
        cn.Execute(sql)
        sql = " ALTER TABLE datiazienda ADD"
        sql &= "   RegimeFisco nvarchar (100) NULL"
        cn.Execute(sql)

        sql = " ALTER TABLE datiazienda ADD"
        sql &= "   StatoLiquidazione nvarchar (2) NOT NULL Default 'LN'"
        cn.Execute(sql)

        sql = " ALTER TABLE datiazienda ADD"
        sql &= "   AttivitaIG Nvarchar(Max) NULL "
        cn.Execute(sql)

        sql = " ALTER TABLE datiazienda ADD"
        sql &= "   SezioneRU Nvarchar(Max) NULL"
        cn.Execute(sql)

        sql = " ALTER TABLE datiazienda ADD"
        sql &= "   Sedi Nvarchar(Max) NULL"
        cn.Execute(sql)

        sql = " ALTER TABLE datiazienda ADD"
        sql &= "   Attivita Nvarchar(Max) NULL"
        cn.Execute(sql)

        sql = " ALTER TABLE datiazienda ADD"
        sql &= "   OrganoGoverno nvarchar (100) NOT NULL Default 'LN'"
        cn.Execute(sql)

        sql = " ALTER TABLE datiazienda ADD"
        sql &= "   RappresentanteLegale nvarchar (100) NULL "
        cn.Execute(sql)

        sql = " ALTER TABLE datiazienda ADD"
        sql &= "   CFRappresentanteLegale nvarchar(16) NULL "
        cn.Execute(sql)

        ' These backfills change rows only when a column already existed and still holds NULLs;
        ' after a fresh add they match nothing.
        sql = " UPDATE datiazienda SET SocioUnico =0 WHERE SocioUnico IS NULL"
        cn.Execute(sql)
        sql = " UPDATE datiazienda SET StatoLiquidazione = 'LN' WHERE StatoLiquidazione IS NULL"
        cn.Execute(sql)
        sql = " UPDATE datiazienda SET  OrganoGoverno= 'LN' WHERE OrganoGoverno IS NULL"
        cn.Execute(sql)

    End Sub

    Sub Agg_TassoProgetto()
        ' Any failure logs the statement text and resumes after it, so a failed step does not stop
        ' the later ones.
        On Error GoTo L0
        ' Retypes TassoBudget to Decimal(18,4) without losing values: copy to a temp column, drop,
        ' re-add, copy back. The copy must come before the drop, or the values are lost.
        sql = "ALTER TABLE ProgettiTermine add TassoBudgetTemp Decimal(18,4) NULL"
        cn.Execute(sql)
        sql = "UPDATE ProgettiTermine Set TassoBudgetTemp = TassoBudget"
        cn.Execute(sql)
        sql = "ALTER TABLE ProgettiTermine DROP COLUMN   TassoBudget"
        cn.Execute(sql)
        sql = "ALTER TABLE ProgettiTermine add TassoBudget Decimal(18,4) NULL"
        cn.Execute(sql)
        sql = "UPDATE ProgettiTermine Set TassoBudget = TassoBudgetTemp"
        cn.Execute(sql)
        sql = "ALTER TABLE ProgettiTermine DROP COLUMN  TassoBudgetTemp"
        cn.Execute(sql)
        ' Projects whose report currency id is 1001 get a rate of 1, overwriting whatever was
        ' copied back.
        sql = "Update progettitermine Set TassoBudget = 1"
        sql &= vbCrLf & " WHERE (SELECT idvalutaReport FROM Progetti Where  Progetti.Id=progettitermine.Id)  = 1001 "
        cn.Execute(sql)
        sql &= vbCrLf & "Update progettitermine Set TassoBudget = 1"
        sql &= vbCrLf & "WHERE (SELECT idvalutaReport FROM Progetti Where  Progetti.Id=progettitermine.Id) = 1001"

        cn.Execute(sql)
        ' Looks up the rate in CambiInfoEuro for the ISO code held in Valute.Descrizione of the
        ' project's report currency, taking the latest Inizio not after the project's IdDateStart.
        ' For example, with rates starting on day 1 and day 40 and a project starting on day 30,
        ' the day-1 rate is used.
        sql = "Update progettitermine Set TassoBudget = ( Select Tasso From CambiInfoEuro  CI"
        sql &= vbCrLf & "                            WHERE IsoValuta = (SELECT Descrizione from Valute V "
        sql &= vbCrLf & "                            Where id = (SELECT idvalutaReport FROM Progetti Where  Progetti.Id=progettitermine.Id) "
        sql &= vbCrLf & "                            And   Inizio =  "
        sql &= vbCrLf & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "       (SELECT Max(inizio) FROM CambiInfoEuro as CI1 Where  Inizio  <=  (SELECT IdDateStart FROM Progetti Where  Progetti.Id=progettitermine.Id) AND CI1.IsoValuta = CI.IsoValuta )"
        sql &= vbCrLf & "   ) )"
        ' Only non-1001 projects whose rate is missing or at most 1 are updated, so rates already
        ' above 1 are kept.
        sql &= vbCrLf & " WHERE Not (SELECT idvalutaReport FROM Progetti Where  Progetti.Id=progettitermine.Id)  = 1001 "
        sql &= vbCrLf & " AND  (TassoBudget<=1 OR TassoBudget IS NULL)"
        ' Skips rows where the lookup finds no rate, so a missing exchange rate never overwrites
        ' TassoBudget with NULL.
        sql &= vbCrLf & " And NOT ( Select Tasso From CambiInfoEuro  CI"
        sql &= vbCrLf & "                            WHERE IsoValuta = (SELECT Descrizione from Valute V "
        sql &= vbCrLf & "                            Where id = (SELECT idvalutaReport FROM Progetti Where  Progetti.Id=progettitermine.Id) "
        sql &= vbCrLf & "                            And   Inizio =  "
        sql &= vbCrLf & vbTab & "(SELECT Max(inizio) FROM CambiInfoEuro as CI1 Where  Inizio  <=  (SELECT IdDateStart FROM Progetti Where  Progetti.Id=progettitermine.Id) AND CI1.IsoValuta = CI.IsoValuta )"
        sql &= vbCrLf & "   ) ) IS NULL"
        cn.Execute(sql)
        ' Stops the normal path from falling into the error handler below.
        Exit Sub
L0:
        SalvaInTxtComando(sql)
        Resume Next

    End Sub
    Private Sub RisolviDataReport()
        On Error Resume Next
        ' The table name carries NomePc, so each machine works in its own scratch table; dropping
        ' first clears leftovers from an interrupted run.
        cn.Execute("DROP TABLE TempErroriDateReport" & NomePc)
        On Error GoTo L0
        sql = "CREATE TABLE TempErroriDateReport" & NomePc & " ("
        sql &= vbCrLf & " ID  int IDENTITY(1, 1) Not NULL "
        sql &= vbCrLf & ", IdProgetto Int NULL "
        sql &= vbCrLf & ", IdPeriodo Int NULL "
        sql &= vbCrLf & ", DataReport Datetime null "
        sql &= vbCrLf & ", IdDateProroga Datetime null "
        sql &= vbCrLf & ")"
        cn.Execute(sql)
        sql = "INSERT INTO TempErroriDateReport" & NomePc & " ("
        sql &= vbCrLf & " IdProgetto  "
        sql &= vbCrLf & ", IdPeriodo  "
        sql &= vbCrLf & ", DataReport "
        sql &= vbCrLf & ", IdDateProroga  "
        sql &= vbCrLf & ")  "
        ' Collects projects whose latest 'Report' date not after IdDateProroga differs from
        ' IdDateProroga. For example, with IdDateProroga on day 100 and report dates on days 60
        ' and 90, a row is stored with DataReport at day 90.
        sql &= vbCrLf & "Select "
        sql &= vbCrLf & " ID"
        sql &= vbCrLf & ", 0"
        sql &= vbCrLf & ", (Select  MAX(IdData) As Expr1"
        sql &= vbCrLf & "         FROM   datereport"
        sql &= vbCrLf & "         WHERE  (ID = progetti.ID) "
        sql &= vbCrLf & "         And (KindOfReport ='Report')"
        sql &= vbCrLf & "         AND (IdData <= progetti.IdDateProroga)"
        sql &= vbCrLf & ") AS Fine"
        sql &= vbCrLf & " , IdDateProroga"
        sql &= vbCrLf & " FROM   progetti"
        ' If there is no such report date, or IdDateProroga is NULL, the comparison is unknown and
        ' NOT keeps it unknown, so the project is left out.
        sql &= vbCrLf & " WHERE  (NOT"
        sql &= vbCrLf & "         ((SELECT  MAX(IdData) AS Expr1"
        sql &= vbCrLf & "          FROM   datereport AS datereport_1"
        sql &= vbCrLf & "          WHERE  (ID = progetti.ID) "
        sql &= vbCrLf & "          AND (KindOfReport ='Report')"
        sql &= vbCrLf & "          AND (IdData <= progetti.IdDateProroga)) = IdDateProroga))"
        sql &= vbCrLf & " ORDER BY TitoloBreve"
        cn.Execute(sql)

        ' Replaces the placeholder 0 with the lowest Periodo of the report row found at
        ' DataReport, identifying which datereport row to move.
        sql = "UPDATE TempErroriDateReport" & NomePc & " SET IdPeriodo = (SELECT Min(Periodo) From DateReport "
        sql &= vbCrLf & "          WHERE  (ID = TempErroriDateReport" & NomePc & ".IdProgetto) "
        sql &= vbCrLf & "          AND (KindOfReport ='Report')"
        sql &= vbCrLf & "          AND (IdData = TempErroriDateReport" & NomePc & ".DataReport))"
        cn.Execute(sql)

        ' Moves that report row's date to IdDateProroga. KindOfReport is not a column of the
        ' scratch table, so in these subqueries it refers to the outer datereport row.
        sql = "UPDATE datereport SET IdData = (SELECT IdDateProroga From TempErroriDateReport" & NomePc & ""
        sql &= vbCrLf & "          WHERE  (IdProgetto = datereport.ID) "
        sql &= vbCrLf & "          AND (KindOfReport ='Report')"
        sql &= vbCrLf & "          AND (IdPeriodo = datereport.Periodo))"
        ' Limits the update to rows with a matching scratch entry; without it, every other row
        ' would have its IdData set to NULL by the empty subquery.
        sql &= vbCrLf & " WHERE NOT (SELECT DataReport From TempErroriDateReport" & NomePc & ""
        sql &= vbCrLf & "          WHERE  (IdProgetto = datereport.ID) "
        sql &= vbCrLf & "          AND (KindOfReport ='Report')"
        sql &= vbCrLf & "          AND (IdPeriodo = datereport.Periodo)) IS NULL"
        cn.Execute(sql)

        ' The cleanup drop must not fail the routine, so errors are ignored from here on.
        On Error Resume Next
        cn.Execute("DROP TABLE TempErroriDateReport" & NomePc)
        Exit Sub
L0:
        ' Shows the error to the user and logs the failing statement, then continues at the next
        ' statement.
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub
    Private Sub NewTabI_PD()
        On Error Resume Next
        ' Adds TabPage13 for form I_PD only when it is missing, copying the other language
        ' captions from the TabPage10 row and setting only the IT caption. If TabPage10 has no
        ' row, nothing is inserted.
        sql = "IF NOT EXISTS( SELECT TabName"
        sql &= vbCrLf & "From AbilitaTabs"
        sql &= vbCrLf & " Where (TabName = N'TabPage13')"
        sql &= vbCrLf & " AND (Nform = N'I_PD'))"
        sql &= vbCrLf & " INSERT INTO AbilitaTabs (Id, Nform, TabName, IT, EN, ES, FR, PO, HQ, Loco)"
        sql &= vbCrLf & " SELECT 15,Nform, 'TabPage13', 'Buste Std 2024', EN, ES, FR, PO, HQ, Loco"
        sql &= vbCrLf & " From AbilitaTabs AT"
        sql &= vbCrLf & " Where (TabName = N'TabPage10')"
        sql &= vbCrLf & " AND (Nform = N'I_PD')"
        cn.Execute(sql)
    End Sub

    Private Sub AggStdBusteLoco2024()
        On Error Resume Next
        ' Fails silently when the table already exists, so the insert below still runs on later
        ' calls.
        sql = " CREATE TABLE BustePagaStd2024 ("
        sql &= vbCrLf & " Id int  IDENTITY(1, 1) NOT NULL"
        sql &= vbCrLf & " ,  IdHq Int Null"
        sql &= vbCrLf & " ,  IdTipoAnagrafica Int Null"
        sql &= vbCrLf & " ,  IdContoD Int Null"
        sql &= vbCrLf & " ,  IdGruppoD Int Null"
        sql &= vbCrLf & " ,  IdContoA Int Null"
        sql &= vbCrLf & " ,  Description Nvarchar(60) Null"
        sql &= vbCrLf & " ,  QuotaOng Bit Not Null Default 0"
        sql &= vbCrLf & " ,  IdStato Int Null"
        sql &= vbCrLf & " )"
        cn.Execute(sql)
        ' Copies each local charge with a nonzero IdStato as type-7 rows, with its IdConto as
        ' IdContoA and the other ids and QuotaOng set to 0.
        sql = " INSERT INTO BustePagaStd2024"
        sql &= vbCrLf & "            ( IdHq "
        sql &= vbCrLf & "            , IdContoD "
        sql &= vbCrLf & "            , IdGruppoD "
        sql &= vbCrLf & "            , IdContoA "
        sql &= vbCrLf & "            , Description "
        sql &= vbCrLf & "            , QuotaOng "
        sql &= vbCrLf & "            , IdStato "
        sql &= vbCrLf & "            , IdTipoAnagrafica )"
        sql &= vbCrLf & "      SELECT"
        sql &= vbCrLf & "             0"
        sql &= vbCrLf & "            , 0"
        sql &= vbCrLf & "            , 0"
        sql &= vbCrLf & "            , Blc.IdConto "
        sql &= vbCrLf & "            , BLC.descrizione"
        sql &= vbCrLf & "            , 0"
        sql &= vbCrLf & "            , idStato"
        sql &= vbCrLf & "            , 7"
        sql &= vbCrLf & " from  BustePagaLocoLocalCharges BLC"
        ' Skips charges already present for the same account and state, so repeated runs do not
        ' add duplicates of earlier copies.
        sql &= vbCrLf & " WHERE NOT EXISTS (SELECT IdConto From BustePagaStd2024"
        sql &= vbCrLf & "                      WHERE IdTipoAnagrafica = 7"
        sql &= vbCrLf & "                      AND IdContoA = BLC.IdConto"
        sql &= vbCrLf & "                      AND IdStato = BLC.IdStato)"
        sql &= vbCrLf & " AND Not IdStato = 0"
        sql &= vbCrLf & " order by IdStato"

        cn.Execute(sql)
    End Sub
    Private Sub AggAnagraficaChiuso()
        On Error Resume Next
        ' Adding a NOT NULL column with a default fills existing contacts with 0; the UPDATE
        ' covers a Chiuso column that already exists and still holds NULLs.
        cn.Execute("ALTER TABLE Contatti add Chiuso Bit NOT Null Default 0")
        cn.Execute("UPDATE Contatti SET Chiuso =0 WHERE Chiuso IS Null")
    End Sub

End Module
