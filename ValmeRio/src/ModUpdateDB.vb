' Upgrades the database schema and data when the program starts, and records which upgrade steps
' have already been done. UpdateTables first calls SubApertura, which tidies shared tables and
' creates FlagFatto, the table that records finished steps. It then runs a sequence of steps, most
' of them guarded so that each runs once: F_EseguitaSP checks FlagFatto for a step name, and
' F_EseguoSP writes that name as done. A block of fixed data corrections runs only when V_vellalor
' is set. Both routines use On Error Resume Next, so a statement that fails, such as creating a
' table or column that already exists, is skipped and the remaining statements still run.
Partial Module ModUpdateDb
    Public Sub UpdateTables()
        On Error Resume Next


        SubApertura()
        RisolviDataReport()


        Close_rrcd()


        ' Adds the column. Once the column exists this statement fails on every later run, and the
        ' error is skipped.
        sql = " ALTER Table ProgettiTermine ADD TassoBudget" & vbTab & "decimal(18, 4) NULL"
        cn.Execute(sql)

        AggiornaDateTime()


        RiparaCambiUN()

        ' Every guarded step follows this pattern: run it only if its name is not yet flagged done
        ' in FlagFatto. Some steps are flagged before they run, others after. When the flag is set
        ' first, a run interrupted partway through does not repeat the step next time; when it is
        ' set last, the step is repeated.
        If Not F_EseguitaSP("CreaNewTabellaCambi") Then
            Call F_EseguoSP("CreaNewTabellaCambi")
            CreaNewTabellaCambi()
        End If


        If Not F_EseguitaSP("AggDatiAzienda2") Then
            Call F_EseguoSP("AggDatiAzienda2")
            AggDatiAzienda2()
        End If

        ' The flag name is checked with LIKE, not equality, so it can differ from the routine's
        ' name. A new name such as "CreaTabelleAdE1" makes an already flagged routine run once
        ' more.
        If Not F_EseguitaSP("CreaTabelleAdE1") Then
            Call F_EseguoSP("CreaTabelleAdE1")
            CreaTabelleAdE()
        End If

        If Not F_EseguitaSP("CaricaTabelleAdE1") Then
            Call F_EseguoSP("CaricaTabelleAdE1")
            CaricaTabelleAdE()
        End If

        If Not F_EseguitaSP("AltreTabelleFatturaEl") Then
            AltreTabelleFatturaEl()
            Call F_EseguoSP("AltreTabelleFatturaEl")
        End If

        IdSedeGlobal()
        ' The corrections below use fixed ids. Each DELETE removes a group or account only when no
        ' partitadoppia row still refers to it.
        If V_vellalor Then
            cn.Execute("DELETE FROM GruppiCoge where IdGruppo =  1180  and not EXISTS (Select idGruppo from partitadoppia where idGruppo = GruppiCoge.idgruppo)")
            cn.Execute("DELETE FROM GruppiCoge where IdGruppo =  2180  and not EXISTS (Select idGruppo from partitadoppia where idGruppo = GruppiCoge.idgruppo)")
            cn.Execute("DELETE FROM GruppiCoge where IdGruppo =  3180  and not EXISTS (Select idGruppo from partitadoppia where idGruppo = GruppiCoge.idgruppo)")
            cn.Execute("DELETE FROM GruppiCoge where IdGruppo =  4180  and not EXISTS (Select idGruppo from partitadoppia where idGruppo = GruppiCoge.idgruppo)")

            cn.Execute("DELETE FROM Conti where IdConto =  1800000001 and not EXISTS (Select IdConto from partitadoppia where IdConto = Conti.IdConto)")

            cn.Execute("DELETE FROM Conti where IdConto =  10150462 and not EXISTS (Select IdConto from partitadoppia where IdConto = Conti.IdConto)")
            cn.Execute("DELETE FROM Conti where IdConto =  10150463 and not EXISTS (Select IdConto from partitadoppia where IdConto = Conti.IdConto)")

            cn.Execute("DELETE FROM Conti where IdConto =  10150464 and not EXISTS (Select IdConto from partitadoppia where IdConto = Conti.IdConto)")


            sql = "UPDATE Conti Set IdDiff = 0 where IdSedelocale = 118"
            cn.Execute(sql)


            ' The statements are joined with line breaks and sent in one Execute call. If that
            ' call fails, none of the later statements in the batch run, but the next Execute call
            ' still does.
            sql = " Update Partitadoppia SET Badge ='PI0100185' WHERE IdConto =10025816 AND Badge = 'DI0100036'"
            sql = sql & vbCrLf & " Update Partitadoppia SET Badge ='PI0100179' WHERE IdConto =10025816 AND Badge = 'SL6300930'"
            sql = sql & vbCrLf & " Update Partitadoppia SET Badge ='PL0100144' WHERE IdConto =10025816 AND Badge = 'SL7300342'"
            sql = sql & vbCrLf & " Update Partitadoppia SET Badge ='PI0100003' WHERE IdConto =10025816 AND Badge = 'DL7900015'"
            sql = sql & vbCrLf & " Update Partitadoppia SET Badge ='PL0100099' WHERE IdConto =10025816 AND Badge = 'SL10440048'"
            sql = sql & vbCrLf & " Update Partitadoppia SET Badge ='PL0100082' WHERE IdConto =10025816 AND Badge = 'SL17600086'"
            sql = sql & vbCrLf & " Update Partitadoppia SET Badge ='PL0100075' WHERE IdConto =10025816 AND Badge = 'SL17600428'"
            sql = sql & vbCrLf & " Update Partitadoppia SET Badge ='PL0100076' WHERE IdConto =10025816 AND Badge = 'SL17600429'"
            sql = sql & vbCrLf & " Update Partitadoppia SET Badge ='PI0100064' WHERE IdConto =10025816 AND Badge = 'SL17600541'"

            sql = sql & vbCrLf & " Update Partitadoppia SET Badge ='PI0100185' WHERE IdConto =10034331 AND Badge = 'DI0100036'"

            cn.Execute(sql)

            sql = "UPDATE PartitaDoppia set Badge ='PL0100149' WHERE IdConto =10025816 AND Badge ='DI0100005'"
            sql = sql & vbCrLf & "UPDATE PartitaDoppia set Badge ='PL0100149' WHERE IdConto =10025816 AND Badge ='DI0100005'"
            sql = sql & vbCrLf & "UPDATE PartitaDoppia set Badge ='PL0100149' WHERE IdConto =10025816 AND Badge ='SI0100659'"
            sql = sql & vbCrLf & "UPDATE PartitaDoppia set Badge ='PL0100149' WHERE IdConto =10025816 AND Badge ='SL10440301'"


            ' These statements run in this order. Rows are first linked to a contact by Badge, and
            ' that IdContatto is then used to look up IdGruppo and then IdConto. IdConto is
            ' changed last because the two earlier statements select rows by idConto = 10025816.
            ' Rows whose contact lookup gives NULL keep their old group or account.
            sql = sql & vbCrLf & "UPDATE Partitadoppia set IdContatto = (SELECT IdContatto from Contatti where Badge = Partitadoppia.badge) where idConto = 10025816 AND EXISTS (SELECT Badge From Contatti WHERE Badge = Partitadoppia.badge and idTipoAnagrafica between 22 and 23)"
            sql = sql & vbCrLf & "UPDATE Partitadoppia set IdGruppo = (SELECT IdConto1 from Contatti CO Inner Join Tipoanagrafica TA ON Co.IdTipoanagrafica = Ta.IdTipoanagrafica where idContatto = Partitadoppia.IdContatto) where idConto = 10025816  AND EXISTS (SELECT Badge From Contatti WHERE Badge = Partitadoppia.badge and idTipoAnagrafica between 22 and 23) AND NOT (SELECT IdConto1 from Contatti CO Inner Join Tipoanagrafica TA ON Co.IdTipoanagrafica = Ta.IdTipoanagrafica where idContatto = Partitadoppia.IdContatto) IS NULL"
            sql = sql & vbCrLf & "UPDATE Partitadoppia set IdConto = (SELECT IdConto from Contatti CO Inner Join Tipoanagrafica TA ON Co.IdTipoanagrafica = Ta.IdTipoanagrafica where idContatto = Partitadoppia.IdContatto) where idConto = 10025816  AND EXISTS (SELECT Badge From Contatti WHERE Badge = Partitadoppia.badge and idTipoAnagrafica between 22 and 23) AND NOT (SELECT IdConto from Contatti CO Inner Join Tipoanagrafica TA ON Co.IdTipoanagrafica = Ta.IdTipoanagrafica where idContatto = Partitadoppia.IdContatto) IS NULL"
            ' Clears the badge on rows that now point to account 10150540 and have a contact,
            ' because the link is now held by IdContatto.
            sql = sql & vbCrLf & "UPDATE Partitadoppia set Badge = NULL where idContatto > 0  AND EXISTS (SELECT Badge From Contatti WHERE Badge = Partitadoppia.badge and idTipoAnagrafica between 22 and 23) AND IdConto = 10150540 and NOT  Badge IS NULL"

            sql = sql & vbCrLf & "Update Conti Set ContoReport = 'B05.01.0015'  Where IdConto = 10150540"
            ' Must run after ContoReport is set on the line above, so that IdChiave copies the new
            ' value 'B05.01.0015'.
            sql = sql & vbCrLf & "Update Conti Set IdChiave =ContoReport  Where IdConto = 10150540"
            sql = sql & vbCrLf & "Update Conti Set NomeConto ='Crediti vs Partner Locali'  Where IdConto = 10150540"
            sql = sql & vbCrLf & "Update Conti Set Number = 15 Where IdConto = 10150540"
            sql = sql & vbCrLf & "Update GruppiCoge Set BudgetItem = 'B05.01.0015'  Where IdGruppo = 2426001"
            sql = sql & vbCrLf & "Update GruppiCoge Set Dettagli ='Crediti vs Partner Locali'   Where IdGruppo = 2426001"
            sql = sql & vbCrLf & "Update GruppiCoge Set Number1 = 15 Where IdGruppo = 2426001"
            ' Runs after the re-pointing above, so account 10025816 and group 1064001 are deleted
            ' only if no transaction still uses them.
            sql = sql & vbCrLf & "DELETE FROM Conti WHERE IdConto = 10025816 and not EXISTS (Select IdConto from partitadoppia where IdConto = Conti.IdConto)"
            sql = sql & vbCrLf & "DELETE FROM GruppiCoge  Where IdGruppo = 1064001 and not EXISTS (Select idGruppo from partitadoppia where idGruppo = GruppiCoge.idgruppo)"


            cn.Execute(sql)


            sql = " Update macroconticoge SET Natura = 'Patrimonio Passivo' WHERE IdMacro = 2"
            sql = sql & vbCrLf & " Update macroconticoge SET Natura = 'Patrimonio Attivo' WHERE IdMacro = 3"

            sql = sql & vbCrLf & " Update dizionario SET Italiano = 'Patrimonio Passivo' WHERE budgetitem = 2 and  (NomeTabella = N'macroconticoge')"
            sql = sql & vbCrLf & " Update dizionario SET Italiano = 'Patrimonio Attivo' WHERE budgetitem = 3 and  (NomeTabella = N'macroconticoge')"
            cn.Execute(sql)

            RimpiazzaLF()
            RimuoviCredNonUsati()
            SostituisciPL()

            ' Inserts a '0' after the fourth character of 8-character badges whose characters 3
            ' and 4 are 97. For example, 'AB971234' becomes 'AB97' + '0' + '1234' = 'AB9701234'.
            ' The same change is made in every table that stores badges, so that matching between
            ' them keeps working.
            sql = " UPDATE Contatti SET Badge=SUBSTRING(Badge, 1, 4)+'0'+SUBSTRING(Badge, 5, 4)  where len(badge) =8 and SUBSTRING(Badge, 3, 2)=97"
            sql = sql & vbCrLf & " UPDATE ContattiSalva SET Badge=SUBSTRING(Badge, 1, 4)+'0'+SUBSTRING(Badge, 5, 4)  where len(badge) =8 and SUBSTRING(Badge, 3, 2)=97"
            sql = sql & vbCrLf & " UPDATE partitadoppia SET Badge=SUBSTRING(Badge, 1, 4)+'0'+SUBSTRING(Badge, 5, 4)  where len(badge) =8 and SUBSTRING(Badge, 3, 2)=97"
            sql = sql & vbCrLf & " Update ContattiRaggruppaBadge SET BadgeCancella=SUBSTRING(BadgeCancella, 1, 4)+'0'+SUBSTRING(BadgeCancella, 5, 4)  where len(BadgeCancella) =8 and SUBSTRING(BadgeCancella, 3, 2)=97"
            sql = sql & vbCrLf & " Update ContattiRaggruppaBadge SET BadgeNuovo=SUBSTRING(BadgeNuovo, 1, 4)+'0'+SUBSTRING(BadgeNuovo, 5, 4)  where len(BadgeNuovo) =8 and SUBSTRING(BadgeNuovo, 3, 2)=97"
            cn.Execute(sql)


            If Not F_EseguitaSP("AggIntersoidWhat") Then
                Call F_EseguoSP("AggIntersoidWhat")
                AggIntersoidWhat()
            End If

            If Not F_EseguitaSP("RiparaCambiUN") Then
                Call F_EseguoSP("RiparaCambiUN")
                RiparaCambiUN()
            End If

        End If
        ' Runs on every start, with no flag check.
        CreaPD_users()

        If Not F_EseguitaSP("PuliziaBudget") Then
            Call F_EseguoSP("PuliziaBudget")
            PuliziaBudget()
        End If


        If Not F_EseguitaSP("CreaTabellaChiusureFE1") Then
            Call F_EseguoSP("CreaTabellaChiusureFE1")
            CreaTabellaChiusureFE()
        End If


        If Not F_EseguitaSP("AggTabellaCostiDir") Then
            Call F_EseguoSP("AggTabellaCostiDir")
            AggTabellaCostiDir()
        End If

        If Not F_EseguitaSP("CambiaAreeGeografiche") Then
            Call F_EseguoSP("CambiaAreeGeografiche")
            CambiaAreeGeografiche()
        End If

        If Not F_EseguitaSP("CaricaSitgen10") Then
            Call F_EseguoSP("CaricaSitgen10")
            CaricaSitgen10()
        End If

        If Not F_EseguitaSP("CreaBudgetOng12") Then
            Call CreaBudgetOng12()
            Call F_EseguoSP("CreaBudgetOng12")
        End If


        If Not F_EseguitaSP("AggBudgetOng1") Then
            Call F_EseguoSP("AggBudgetOng1")
            AggBudgetOng()
        End If

        If Not F_EseguitaSP("CreaBudgetOng20") Then
            Call CreaBudgetOng20()
            Call F_EseguoSP("CreaBudgetOng20")
        End If


        If Not F_EseguitaSP("Agg_TassoProgetto") Then
            Call Agg_TassoProgetto()
            Call F_EseguoSP("Agg_TassoProgetto")
        End If


        If Not F_EseguitaSP("NewTabI_PD") Then
            Call NewTabI_PD()
            Call F_EseguoSP("NewTabI_PD")
        End If


        If Not F_EseguitaSP("AggStdBusteLoco2024") Then
            Call AggStdBusteLoco2024()
            Call F_EseguoSP("AggStdBusteLoco2024")
        End If


        If Not F_EseguitaSP("AggAnagraficaChiuso") Then
            Call AggAnagraficaChiuso()
            Call F_EseguoSP("AggAnagraficaChiuso")
        End If

        If Not F_EseguitaSP("AddDividiPD2") Then
            Call AddDividiPD()
            Call F_EseguoSP("AddDividiPD2")
        End If

        If Not F_EseguitaSP("AggiornaTabCambi") Then
            Call AggiornaTabCambi()
            Call F_EseguoSP("AggiornaTabCambi")
        End If

        If Not F_EseguitaSP("AggiornaApplicaDataCambio") Then
            Call AggiornaApplicaDataCambio()
            Call F_EseguoSP("AggiornaApplicaDataCambio")
        End If


        If Not F_EseguitaSP("AggiornaPrevaleLocoCambio") Then
            Call AggiornaPrevaleLocoCambio()
            Call F_EseguoSP("AggiornaPrevaleLocoCambio")
        End If

        If Not F_EseguitaSP("AggiornaQuale1") Then
            Call AggiornaQuale1()
            Call F_EseguoSP("AggiornaQuale1")
        End If

        If Not F_EseguitaSP("AggiornaPdExtra1") Then
            Call AggiornaPdExtra1()
            Call F_EseguoSP("AggiornaPdExtra1")
        End If

        If Not F_EseguitaSP("AggiornaTabellaContiSpesoSede") Then
            Call AggiornaTabellaContiSpesoSede()
            Call F_EseguoSP("AggiornaTabellaContiSpesoSede")
        End If

        If Not F_EseguitaSP("CreaTabDataChiusuraBilancio") Then
            Call F_EseguoSP("CreaTabDataChiusuraBilancio")
            CreaTabDataChiusuraBilancio()
        End If


    End Sub


    ''' <summary>
    ''' Runs before any flag check in UpdateTables, because it creates FlagFatto. It also loads the
    ''' balance and financial-year dates used by the partitadoppia fix below.
    ''' </summary>
    Private Sub SubApertura()
        On Error Resume Next

        Id_DataBilancio = F_DataBilancio()
        Id_DataEsercizio = F_DataEsercizio()

        ' Removes spaces from the code columns so that later joins on IdGruppi and IdCodice match.
        ' For example, ' A 1' becomes 'A1'.
        cn.Execute("UPDATE     gruppicoge set IdGruppi = Replace(IdGruppi,' ','')")
        cn.Execute("UPDATE     Conti set IdGruppi = Replace(IdGruppi,' ','')")
        cn.Execute("UPDATE     gruppicogeRiclCee set IdCodice = Replace(IdCodice,' ','')")
        ' Fills in a missing group (0 or NULL) from the row's account, only for transactions dated
        ' after Id_DataBilancio.
        cn.Execute("UPDATE     partitadoppia set IdGruppo = (SELECT IdGruppoCoge from Conti WHERE IdConto=partitadoppia.idConto) Where (idGruppo =0 or IdGruppo IS NULL)  AND DataTransazione > " & StringaData(Id_DataBilancio))

        ' Deletes rows where all four amounts are zero. A row with a NULL amount does not meet the
        ' condition and is kept.
        cn.Execute("delete partitadoppia WHERE  (ImportoDepositi = 0) AND (ImportoPrelievi = 0) AND (EuroDepositi = 0) AND (EuroPrelievi = 0)")
        cn.Execute("delete FROM  stati WHERE (DescStato IS NULL)")
        ' Matches on both code and macro. With no match, IDBilCee becomes NULL. If more than one
        ' row matches, the subquery returns several rows, the statement fails and nothing is
        ' changed.
        cn.Execute("UPDATE  gruppicoge  SET IDBilCee = (Select IdAutonumber FROM  GruppiCogeRiclCee WHERE gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND gruppicoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge)")

        ' Deletes currencies without a description only when no transaction uses them.
        cn.Execute("Delete from valute where Descrizione is null and not exists (Select idvaluta from partitadoppia where idvaluta = valute.id)")

        sql = "DELETE From contititoli WHERE Not Exists (select  IDTitolo from conti   where IDTitolo = contititoli.IDTitolo)"
        cn.Execute(sql)

        AggNumeroDC()

        ' Keeps only rows whose IDMacro is from 1 to 6 and that have an Ordine.
        cn.Execute("DELETE From OrdineBilancio WHERE Not IDMacro  Between 1 AND 6 OR Ordine IS NULL")
        cn.Execute("DELETE FROM dizionario WHERE (NomeTabella = N'OrdineBilancio') AND (budgetitem IS NULL)")
        cn.Execute("DELETE  FROM dizionario WHere budgetitem IS NULL")

        ' Fails once FlagFatto exists, and the error is skipped. SiNo defaults to 0, so a row
        ' added without a value counts as not done.
        sql = "CREATE TABLE [FlagFatto]("
        sql = sql & vbCrLf & "[ID] [int] IDENTITY(1,1) NOT NULL,"
        sql = sql & vbCrLf & "[Descrizione] [nvarchar](255) NULL,"

        sql = sql & vbCrLf & "[SiNo] [Bit] Not NULL default 0 "
        sql = sql & vbCrLf & ")"

        cn.Execute(sql)

        If V_vellalor Then
            sql = "Delete From Stati where IdStato between 319 and 323 AND  (DescStato LIKE N'%Serbia%')"
            cn.Execute(sql)
        End If

        ' Like FlagFatto, creates the table on the first run; on later runs it fails and the error
        ' is skipped.
        sql = "CREATE TABLE [TabellaContiSpesoSede]("
        sql = sql & vbCrLf & " " & vbTab & "[id] [int] IDENTITY(1,1) NOT NULL"
        sql = sql & vbCrLf & " ," & vbTab & "[idConto] [int] NULL"
        sql = sql & vbCrLf & " ," & vbTab & "[Sel] [bit] NULL"
        sql = sql & vbCrLf & " ) "
        cn.Execute(sql)

        ' Where a budgetitem and NomeTabella pair occurs more than once, every copy but the first
        ' (lowest IdAutoNumber) is deleted.
        sql = " DELETE"
        sql = sql & vbCrLf & " FROM   dizionario"
        sql = sql & vbCrLf & " WHERE   ((SELECT        COUNT(budgetitem) AS Expr1"
        sql = sql & vbCrLf & "           FROM   dizionario AS D"
        sql = sql & vbCrLf & "           WHERE (budgetitem = Dizionario.budgetitem) "
        sql = sql & vbCrLf & "           AND (NomeTabella = Dizionario.Nometabella)"
        sql = sql & vbCrLf & "           AND (IdAutoNumber < Dizionario.IdAutoNumber)) > 0)"
        cn.Execute(sql)

        ' Uses the English text wherever the Italian text is blank or NULL and English text
        ' exists.
        sql = "update Dizionario set Italiano = Inglese "
        sql = sql & vbCrLf & " WHERE Inglese > '' "
        sql = sql & vbCrLf & " AND (NOT Italiano > ''  or Italiano IS NULL)"

        cn.Execute(sql)


        sql = "Update Dizionario set Italiano = 'PATRIMONIO ATTIVO' where   Budgetitem =1 and Nometabella = 'OrdineBilancio'"
        cn.Execute(sql)
        sql = "Update Dizionario set Italiano = 'PATRIMONIO PASSIVO' where   Budgetitem =2 AND Nometabella = 'OrdineBilancio'"
        cn.Execute(sql)

    End Sub


    ''' <summary>
    ''' Returns True only when a FlagFatto row matches the name and its SiNo is set. With no match,
    ''' or a blank name, it returns False, so the step runs.
    ''' </summary>
    Function F_EseguitaSP(ByRef Stringa As String) As Boolean
        F_EseguitaSP = False
        If IsNt(Stringa) Then
            Exit Function
        End If
        Dim cm As New ADODB.Recordset
        With cm
            ' Doubling single quotes keeps a name that contains a quote inside the SQL string.
            ' Because LIKE is used, % and _ in a name act as wildcards. If several rows match,
            ' only the first one opened is read.
            .Open("select * from flagfatto where Descrizione like '" & Replace(Stringa, "'", "''") & "'", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF Then
                .Close()
                Exit Function
            End If
            If .Fields("SiNo").Value Then
                F_EseguitaSP = True
            End If
            .Close()
        End With
    End Function

    ''' <summary>
    ''' Marks a step as done. It adds a FlagFatto row if none matches, otherwise it sets SiNo on the
    ''' first matching row. Calling it again for the same name adds no duplicate row.
    ''' </summary>
    Sub F_EseguoSP(ByRef Stringa As String)
        If IsNt(Stringa) Then
            Exit Sub
        End If

        Dim cm As New ADODB.Recordset
        With cm
            .Open("select * from flagfatto where Descrizione like '" & Replace(Stringa, "'", "''") & "'", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF Then
                .AddNew()
                .Fields("descrizione").Value = Stringa
            End If
            .Fields("SiNo").Value = True
            .Update()
            .Close()
        End With
        cm = Nothing
    End Sub

    ''' <summary>
    ''' Deletes every FlagFatto row that matches the name, so F_EseguitaSP returns False and the
    ''' guarded step runs again on the next UpdateTables call.
    ''' </summary>
    Sub F_EliminoEseguoSP(ByRef Stringa As String)
        If IsNt(Stringa) Then
            Exit Sub
        End If
        cn.Execute("Delete from flagfatto where Descrizione like '" & Replace(Stringa, "'", "''") & "'")
    End Sub
End Module
