' Rebuilds a family of SQL Server views that total ledger movements per year and per project,
' which other report code can then query. Each view is first dropped and then recreated from SQL
' text built at run time. The ledger table name, the account and group ids returned by helper
' functions, and the optional year cutoff are all written into the view definition as literals.
' Most views skip every transaction that touches the closing or opening accounts and report one
' signed amount cast to two decimals. Errors never stop the run: a failing drop or create is
' skipped and the next statement runs.
Partial Module StampeBilanci1_14

    ''' <summary>
    ''' Anno, when IsNt reports it as set, limits each year-grouped view to transactions up to and
    ''' including that year. The cutoff is stored in the view text, so the views keep it until this
    ''' routine runs again. The budget-commitment view ignores Anno entirely.
    ''' </summary>
    Public Sub EstrazioniParzialiProgetti(Optional ByRef Anno As Integer = 0)


        ' The drops run under Resume Next because DROP VIEW raises an error when the view does not
        ' exist yet, as on a first run; the error is ignored and the next drop proceeds.
        On Error Resume Next
        ' Falls back to the ledger table Partitadoppia; every view below reads from whatever table
        ' name NomeContabilità holds at this point.
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"




        ' Crea_sp.Sp_Mae is called once before any view is touched, and any error it raises is
        ' also ignored under Resume Next.
        Crea_sp.Sp_Mae()

        ' Only this view carries the NomePc suffix, so each machine name gets its own copy, while
        ' every other view has one shared name that each run replaces.
        Ssql = "drop view EstrazioneBudgetImpegnato" & NomePc
        EseguiSqlComm(Ssql)
        Ssql = "drop view EstrazioneBudgetRealizzato"
        EseguiSqlComm(Ssql)
        Ssql = "drop view EstrazioneImponibileForfait"
        EseguiSqlComm(Ssql)
        Ssql = "drop view EstrazionePagatoLoco"
        EseguiSqlComm(Ssql)
        Ssql = "drop view EstrazioneFornitoriPagatoLoco"
        EseguiSqlComm(Ssql)
        Ssql = "drop view EstrazionePagatoSede"
        EseguiSqlComm(Ssql)
        Ssql = "drop view EstrazioneIntroiti"
        EseguiSqlComm(Ssql)
        Ssql = "drop view EstrazioneIntroitiLoco"
        EseguiSqlComm(Ssql)
        Ssql = "drop view EstrazioneFondiInviati"
        EseguiSqlComm(Ssql)
        Ssql = "drop view EstrazioneFondiRicevuti"
        EseguiSqlComm(Ssql)
        Ssql = "drop view EstrazioneApportoOng"
        EseguiSqlComm(Ssql)
        Ssql = "drop view EstrazioneApportoTerzi"
        EseguiSqlComm(Ssql)
        Ssql = "drop view EstrazioneFondoApportoOng"
        EseguiSqlComm(Ssql)
        Ssql = "drop view EstrazioneFondoApportoTerzi"
        EseguiSqlComm(Ssql)

        ' From here an error jumps to L0, which resumes at the statement after the failing one. A
        ' CREATE VIEW that fails, for example because its drop failed and the view still exists,
        ' leaves the previous definition in place and the routine moves on.
        On Error GoTo L0

        ' Totals the budget and commitment columns by ID from the source named
        ' EstazioneRiepilogoProgetti plus NomePc. That source must already exist under the same
        ' suffix, or this create fails and is skipped.
        Ssql = " CREATE VIEW [EstrazioneBudgetImpegnato" & NomePc & "] AS ("
        Ssql &= vbCrLf & " SELECT     "
        Ssql &= vbCrLf & " ID"
        Ssql &= vbCrLf & ", sum (BudgetRicavi) AS BudgetRicavi"
        Ssql &= vbCrLf & ", sum(ImpegnoRicaviTotale) AS ImpegnoRicaviTotale"
        Ssql &= vbCrLf & ", Sum(ImponibileRicavi) AS ImponibileRicavi"
        Ssql &= vbCrLf & ", Sum (BudgetRicaviOttenuti) as BudgetRicaviOttenuti"
        Ssql &= vbCrLf & ", Sum(BudgetDefOneri) As BudgetDefOneri"
        Ssql &= vbCrLf & ", Sum(ImpegnoOneriTotale) AS ImpegnoOneriTotale"
        Ssql &= vbCrLf & ", sum(ImponibileOneri) AS ImponibileOneri"
        Ssql &= vbCrLf & ", sum(BudgetOneriRegistrati) As BudgetOneriRegistrati"
        Ssql &= vbCrLf & " From EstazioneRiepilogoProgetti" & NomePc
        Ssql &= vbCrLf & " GROUP BY "
        Ssql &= vbCrLf & " ID"
        Ssql &= vbCrLf & ")"
        EseguiSqlComm(Ssql)


        ' Net realised amount per year and project, computed as deposits minus withdrawals, so a
        ' line with 100 deposited and 30 withdrawn contributes 70.
        Ssql = " CREATE VIEW [EstrazioneBudgetRealizzato] AS ("
        Ssql &= vbCrLf & " SELECT "
        Ssql &= vbCrLf & " YEAR(DataTransazione) AS Anno, "
        Ssql &= vbCrLf & " IdProgetto, "
        ' The sum is cast to decimal(18,2), so the figure is kept to two decimal places, as in the
        ' other views.
        Ssql &= vbCrLf & " CAST(SUM(M.EuroDepositi-M.EuroPrelievi)  AS decimal(18, 2)) "
        Ssql &= vbCrLf & " AS BudgetRealizzato"
        Ssql &= vbCrLf & " FROM         " & NomeContabilità & " M"
        Ssql &= vbCrLf & " where     "
        ' Excludes whole transactions, matched on numerotransazione and idsede together, that have
        ' any line on the accounts returned by Id_contoChiusuraE, Id_contoChiusuraP or
        ' Id_contoApertura. The three ids are evaluated now and written into the view as literal
        ' numbers, so later changes to them need a rebuild.
        Ssql &= vbCrLf & " (NOT EXISTS"
        Ssql &= vbCrLf & " (SELECT    Z.idconto"
        Ssql &= vbCrLf & " FROM          " & NomeContabilità & " AS Z"
        Ssql &= vbCrLf & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede) AND ("
        Ssql &= vbCrLf & " Z.idconto = " & Id_contoChiusuraE()
        Ssql &= vbCrLf & " or"
        Ssql &= vbCrLf & " Z.idconto = " & Id_contoChiusuraP()
        Ssql &= vbCrLf & " or"
        Ssql &= vbCrLf & " Z.idconto = " & Id_contoApertura()
        Ssql &= vbCrLf & " ))) "
        ' Anno + 1 is computed in VB and written as a literal. The SQL therefore compares against
        ' the number one above the chosen year, which keeps that year and every earlier one.
        If IsNt(Anno) = False Then
            Ssql &= vbCrLf & " and Year(M.datatransazione) < " & (Anno + 1)
        End If
        Ssql &= vbCrLf & " GROUP BY YEAR(DataTransazione), IdProgetto"
        ' Drops a group whose sum is null, which happens only when every difference in it is null,
        ' since SUM ignores nulls.
        Ssql &= vbCrLf & " having not SUM(M.EuroDepositi-M.EuroPrelievi) is null "
        Ssql &= vbCrLf & ")"
        EseguiSqlComm(Ssql)

        ' Same net movement as the realised view, but it leaves out lines posted to any account
        ' listed in ContiForfait and pairs the result with the project's total forfait quota.
        Ssql = " CREATE VIEW [EstrazioneImponibileForfait] AS ("
        Ssql &= vbCrLf & " SELECT "
        Ssql &= vbCrLf & " YEAR(DataTransazione) AS Anno, "
        Ssql &= vbCrLf & " IdProgetto, "
        Ssql &= vbCrLf & " CAST(SUM(M.EuroDepositi-M.EuroPrelievi)  AS decimal(18, 2)) "
        Ssql &= vbCrLf & " AS ImponibileForfait,"
        ' QuotaForfait sums quotaforfait over the forfait accounts whose conti row belongs to the
        ' same project. The subquery has no year filter, so every year row of a project shows the
        ' same total. The CASE turns a project with no forfait accounts into 0 instead of null.
        Ssql &= vbCrLf & " Case WHEN"
        Ssql &= vbCrLf & " (SELECT     SUM(quotaforfait)"
        Ssql &= vbCrLf & "   FROM          contiforfait INNER JOIN"
        Ssql &= vbCrLf & "                          conti ON conti.idconto = contiforfait.idconto"
        Ssql &= vbCrLf & "   WHERE      conti.idprogetto = M.idprogetto) IS NULL THEN 0 ELSE"
        Ssql &= vbCrLf & " (SELECT     SUM(quotaforfait)"
        Ssql &= vbCrLf & "   FROM          contiforfait INNER JOIN"
        Ssql &= vbCrLf & "                          conti ON conti.idconto = contiforfait.idconto"
        Ssql &= vbCrLf & "   WHERE      conti.idprogetto = M.idprogetto) END AS QuotaForfait"
        Ssql &= vbCrLf & " FROM         " & NomeContabilità & " M"
        Ssql &= vbCrLf & " WHERE     (NOT EXISTS"
        Ssql &= vbCrLf & " (SELECT    C.idconto"
        Ssql &= vbCrLf & " FROM          ContiForfait AS C"
        Ssql &= vbCrLf & " WHERE      c.idconto = M.idconto))"
        ' Here the year cutoff sits between the two NOT EXISTS filters. Because every clause is
        ' joined by AND, its position does not change which rows are kept.
        If IsNt(Anno) = False Then
            Ssql &= vbCrLf & " AND Year(M.datatransazione) < " & (Anno + 1)
        End If
        Ssql &= vbCrLf & " and     "
        Ssql &= vbCrLf & " (NOT EXISTS"
        Ssql &= vbCrLf & " (SELECT    Z.idconto"
        Ssql &= vbCrLf & " FROM          " & NomeContabilità & " AS Z"
        Ssql &= vbCrLf & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede) AND ("
        Ssql &= vbCrLf & " Z.idconto = " & Id_contoChiusuraE()
        Ssql &= vbCrLf & " or"
        Ssql &= vbCrLf & " Z.idconto = " & Id_contoChiusuraP()
        Ssql &= vbCrLf & " or"
        Ssql &= vbCrLf & " Z.idconto = " & Id_contoApertura()
        Ssql &= vbCrLf & " ))) "
        Ssql &= vbCrLf & " GROUP BY YEAR(DataTransazione), IdProgetto"
        Ssql &= vbCrLf & " having not SUM(M.EuroDepositi-M.EuroPrelievi) is null "
        Ssql &= vbCrLf & ")"
        EseguiSqlComm(Ssql)

        ' Locally paid amount per year and project. FROM and WHERE come from StringaLocoTutti, and
        ' the year filter after it starts with AND, so that string must end inside an open WHERE
        ' condition.
        Ssql = " CREATE VIEW [EstrazionePagatoLoco] AS ("
        Ssql &= vbCrLf & " SELECT "
        Ssql &= vbCrLf & " YEAR(DataTransazione) AS Anno, "
        Ssql &= vbCrLf & " IdProgetto , "
        ' There is no HAVING here; the CASE reports 0 for a group whose sum is null instead of
        ' dropping that group.
        Ssql &= vbCrLf & " CASE WHEN "
        Ssql &= vbCrLf & "   SUM(EuroDepositi-EuroPrelievi) "
        Ssql &= vbCrLf & " IS NULL THEN 0 ELSE "
        Ssql &= vbCrLf & "   CAST(SUM(EuroDepositi-EuroPrelievi)  AS decimal(18, 2)) "
        Ssql &= vbCrLf & " END AS PagatoLoco"
        Ssql &= StringaLocoTutti()
        If IsNt(Anno) = False Then Ssql &= vbCrLf & " AND  Year(datatransazione) < " & (Anno + 1)
        Ssql &= vbCrLf & " GROUP BY YEAR(DataTransazione), IdProgetto"
        Ssql &= vbCrLf & ")"
        EseguiSqlComm(Ssql)

        ' Same amount taken from StringaFornitoriLocoTutti and grouped on IdProgettorendiconto. It
        ' is exposed as IdProgetto and PagatoLoco, the same column names as EstrazionePagatoLoco.
        Ssql = " CREATE VIEW [EstrazioneFornitoriPagatoLoco] AS ("
        Ssql &= vbCrLf & " SELECT "
        Ssql &= vbCrLf & " YEAR(DataTransazione) AS Anno, "
        Ssql &= vbCrLf & " IdProgettorendiconto as IdProgetto, "
        Ssql &= vbCrLf & " CASE WHEN "
        Ssql &= vbCrLf & "   SUM(EuroDepositi-EuroPrelievi) "
        Ssql &= vbCrLf & " IS NULL THEN 0 ELSE "
        Ssql &= vbCrLf & "   CAST(SUM(EuroDepositi-EuroPrelievi)  AS decimal(18, 2)) "
        Ssql &= vbCrLf & " END AS PagatoLoco"
        Ssql &= StringaFornitoriLocoTutti()
        If IsNt(Anno) = False Then Ssql &= vbCrLf & " AND  Year(datatransazione) < " & (Anno + 1)
        Ssql &= vbCrLf & " GROUP BY YEAR(DataTransazione), IdProgettorendiconto"
        Ssql &= vbCrLf & ")"
        On Error GoTo L0
        EseguiSqlComm(Ssql)


        ' Amount taken from StringaSedeTutti and grouped on IdProgettorendiconto, exposed as
        ' idProgetto. It uses the same null-to-0 CASE and has the same need for the string to end
        ' in an open WHERE.
        Ssql = " CREATE VIEW [EstrazionePagatoSede] AS ("
        Ssql &= vbCrLf & " SELECT "
        Ssql &= vbCrLf & " YEAR(DataTransazione) AS Anno, "
        Ssql &= vbCrLf & " IdProgettorendiconto as idProgetto, "
        Ssql &= vbCrLf & " CASE WHEN "
        Ssql &= vbCrLf & "   SUM(EuroDepositi-EuroPrelievi) "
        Ssql &= vbCrLf & " IS NULL THEN 0 ELSE "
        Ssql &= vbCrLf & "   CAST(SUM(EuroDepositi-EuroPrelievi)  AS decimal(18, 2)) "
        Ssql &= vbCrLf & " END AS PagatoSede"
        Ssql &= StringaSedeTutti()
        If IsNt(Anno) = False Then Ssql &= vbCrLf & " AND  Year(datatransazione) < " & (Anno + 1)
        Ssql &= vbCrLf & " GROUP BY YEAR(DataTransazione), IdProgettorendiconto"
        Ssql &= vbCrLf & ")"
        EseguiSqlComm(Ssql)


        ' Income per year and project from lines in the group returned by Id_GruppoIntroiti. The
        ' sign is withdrawals minus deposits, the reverse of the realised view, so withdrawals of
        ' 200 against deposits of 50 give 150.
        Ssql = " CREATE VIEW [EstrazioneIntroiti] AS ("
        Ssql &= vbCrLf & " SELECT "
        Ssql &= vbCrLf & " YEAR(DataTransazione) AS Anno, "
        Ssql &= vbCrLf & " IdProgettorendiconto, "
        ' For a company whose name contains evdarex in any letter case (LCase lowers it before
        ' Like), only withdrawals are summed and deposits are ignored.
        If LCase(Nome_Azienda) Like "*evdarex*" Then
            Ssql &= vbCrLf & "   cast(SUM(M.EuroPrelievi)  AS decimal(18, 2)) "
        Else
            Ssql &= vbCrLf & "   CAST(SUM(M.EuroPrelievi - M.EuroDepositi)  AS decimal(18, 2)) "
        End If
        Ssql &= vbCrLf & " AS Introiti"
        Ssql &= vbCrLf & " FROM         " & NomeContabilità & " M"
        Ssql &= vbCrLf & " WHERE  "
        Ssql &= vbCrLf & "  (M.idgruppo = " & Id_GruppoIntroiti() & ") "
        If IsNt(Anno) = False Then Ssql &= vbCrLf & " AND Year(M.datatransazione) < " & (Anno + 1)
        Ssql &= vbCrLf & " and     "
        Ssql &= vbCrLf & " (NOT EXISTS"
        Ssql &= vbCrLf & " (SELECT    Z.idconto"
        Ssql &= vbCrLf & " FROM          " & NomeContabilità & " AS Z"
        Ssql &= vbCrLf & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede) AND ("
        Ssql &= vbCrLf & " Z.idconto = " & Id_contoChiusuraE()
        Ssql &= vbCrLf & " or"
        Ssql &= vbCrLf & " Z.idconto = " & Id_contoChiusuraP()
        Ssql &= vbCrLf & " or"
        Ssql &= vbCrLf & " Z.idconto = " & Id_contoApertura()
        Ssql &= vbCrLf & " ))) "

        ' For the same company, the transaction must also have a line on an account whose IdGruppi
        ' starts with C.IV and whose IDMastro is 3, or whose IdGruppi equals D.03.II and whose
        ' IDMastro is 2.
        If LCase(Nome_Azienda) Like "*evdarex*" Then
            Ssql &= vbCrLf & " and ( EXISTS"
            Ssql &= vbCrLf & " (SELECT B.idconto FROM  " & NomeContabilità & " AS B  INNER JOIN CONTI ON B.idconto=Conti.idconto"
            Ssql &= vbCrLf & "  WHERE"
            Ssql &= vbCrLf & " (B.numerotransazione = M.numerotransazione"
            Ssql &= vbCrLf & " and B.idsede = M.idsede)"
            Ssql &= vbCrLf & " and "
            Ssql &= vbCrLf & " (((IdGruppi like N'C.IV%') AND (IDMastro = 3)) OR"
            Ssql &= vbCrLf & " ((IdGruppi = N'D.03.II') AND (IDMastro = 2))) "
            Ssql &= vbCrLf & ")) "
        End If


        Ssql &= vbCrLf & " GROUP BY YEAR(DataTransazione), IdProgettorendiconto"
        ' The HAVING expression repeats the branch chosen for the SELECT, so both test the same
        ' sum.
        If LCase(Nome_Azienda) Like "*evdarex*" Then
            Ssql &= vbCrLf & " having not SUM(M.EuroPrelievi) is null "
        Else
            Ssql &= vbCrLf & " having not SUM(M.EuroPrelievi - M.EuroDepositi) is null "
        End If
        Ssql &= vbCrLf & ")"
        EseguiSqlComm(Ssql)


        ' Same income measure, restricted to transactions that also have a line on an account
        ' whose IDGRUPPI matches C.IV.%.2, where % stands for any run of characters. Unlike
        ' EstrazioneIntroiti, the evdarex branch adds no extra account test here.
        Ssql = " CREATE VIEW [EstrazioneIntroitiLoco] AS ("
        Ssql &= vbCrLf & " SELECT "
        Ssql &= vbCrLf & " YEAR(DataTransazione) AS Anno, "
        Ssql &= vbCrLf & " IdProgettorendiconto, "
        If LCase(Nome_Azienda) Like "*evdarex*" Then
            Ssql &= vbCrLf & "   cast(SUM(M.EuroPrelievi)  AS decimal(18, 2)) "
        Else
            Ssql &= vbCrLf & "   CAST(SUM(M.EuroPrelievi - M.EuroDepositi)  AS decimal(18, 2)) "
        End If
        Ssql &= vbCrLf & " AS Introiti"
        Ssql &= vbCrLf & " FROM         " & NomeContabilità & " M"
        Ssql &= vbCrLf & " WHERE  "

        Ssql &= vbCrLf & "  (M.idgruppo = " & Id_GruppoIntroiti() & ") "
        If IsNt(Anno) = False Then Ssql &= vbCrLf & " AND Year(M.datatransazione) < " & (Anno + 1)
        Ssql &= vbCrLf & " and     "
        Ssql &= vbCrLf & " (NOT EXISTS"
        Ssql &= vbCrLf & " (SELECT    Z.idconto"
        Ssql &= vbCrLf & " FROM          " & NomeContabilità & " AS Z"
        Ssql &= vbCrLf & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede) AND ("
        Ssql &= vbCrLf & " Z.idconto = " & Id_contoChiusuraE()
        Ssql &= vbCrLf & " or"
        Ssql &= vbCrLf & " Z.idconto = " & Id_contoChiusuraP()
        Ssql &= vbCrLf & " or"
        Ssql &= vbCrLf & " Z.idconto = " & Id_contoApertura()
        Ssql &= vbCrLf & " ))) "
        Ssql &= vbCrLf & " and     "
        Ssql &= vbCrLf & " ( EXISTS"
        Ssql &= vbCrLf & " (SELECT    W.idconto"
        Ssql &= vbCrLf & " FROM          " & NomeContabilità & " AS W"
        Ssql &= vbCrLf & " INNER JOIN CONTI ON CONTI.IDCONTO= W.IDCONTO"
        Ssql &= vbCrLf & " WHERE      (W.numerotransazione = M.numerotransazione AND w.idsede = M.idsede) AND ("

        Ssql &= vbCrLf & " CONTI.IDGRUPPI LIKE 'C.IV.%.2' "
        Ssql &= vbCrLf & " ))) "

        Ssql &= vbCrLf & " GROUP BY YEAR(DataTransazione), IdProgettorendiconto"
        If LCase(Nome_Azienda) Like "*evdarex*" Then
            Ssql &= vbCrLf & " having not SUM(M.EuroPrelievi) is null "
        Else
            Ssql &= vbCrLf & " having not SUM(M.EuroPrelievi - M.EuroDepositi) is null "
        End If
        Ssql &= vbCrLf & ")"
        EseguiSqlComm(Ssql)


        ' Deposits minus withdrawals on the single account returned by F_ContoInvii, per year and
        ' project, with closing and opening transactions removed.
        Ssql = " CREATE VIEW [EstrazioneFondiInviati] AS ("
        Ssql &= vbCrLf & " SELECT "
        Ssql &= vbCrLf & " YEAR(DataTransazione) AS Anno, "
        Ssql &= vbCrLf & " IdProgettorendiconto, "
        Ssql &= vbCrLf & "   CAST(SUM(M.EuroDepositi-M.EuroPrelievi)  AS decimal(18, 2)) "
        Ssql &= vbCrLf & " AS FondiInviati"
        Ssql &= vbCrLf & " FROM         " & NomeContabilità & " M"
        Ssql &= vbCrLf & " WHERE"
        Ssql &= vbCrLf & "    (M.idconto = " & F_ContoInvii() & ") "
        If IsNt(Anno) = False Then Ssql &= vbCrLf & " AND Year(M.datatransazione) < " & (Anno + 1)
        Ssql &= vbCrLf & " and     "
        Ssql &= vbCrLf & " (NOT EXISTS"
        Ssql &= vbCrLf & " (SELECT    Z.idconto"
        Ssql &= vbCrLf & " FROM          " & NomeContabilità & " AS Z"
        Ssql &= vbCrLf & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede) AND ("
        Ssql &= vbCrLf & " Z.idconto = " & Id_contoChiusuraE()
        Ssql &= vbCrLf & " or"
        Ssql &= vbCrLf & " Z.idconto = " & Id_contoChiusuraP()
        Ssql &= vbCrLf & " or"
        Ssql &= vbCrLf & " Z.idconto = " & Id_contoApertura()
        Ssql &= vbCrLf & " ))) "
        Ssql &= vbCrLf & " GROUP BY YEAR(DataTransazione), IdProgettorendiconto"
        Ssql &= vbCrLf & " having not SUM(M.EuroDepositi-M.EuroPrelievi) is null "
        Ssql &= vbCrLf & ")"
        EseguiSqlComm(Ssql)


        ' Mirror of the sent-funds view on the account returned by F_ContoTransfers, with the
        ' opposite sign: withdrawals minus deposits.
        Ssql = " CREATE VIEW [EstrazioneFondiRicevuti] AS ("
        Ssql &= vbCrLf & " SELECT "
        Ssql &= vbCrLf & " YEAR(DataTransazione) AS Anno, "
        Ssql &= vbCrLf & " IdProgettorendiconto, "
        Ssql &= vbCrLf & "   CAST(SUM(M.EuroPrelievi - M.EuroDepositi)  AS decimal(18, 2)) "
        Ssql &= vbCrLf & " AS FondiRicevuti"
        Ssql &= vbCrLf & " FROM         " & NomeContabilità & " M"
        Ssql &= vbCrLf & " WHERE  "
        Ssql &= vbCrLf & "    (M.idconto = " & F_ContoTransfers() & ") "
        If IsNt(Anno) = False Then Ssql &= vbCrLf & " AND Year(M.datatransazione) < " & (Anno + 1)
        Ssql &= vbCrLf & " and     "
        Ssql &= vbCrLf & " (NOT EXISTS"
        Ssql &= vbCrLf & " (SELECT    Z.idconto"
        Ssql &= vbCrLf & " FROM          " & NomeContabilità & " AS Z"
        Ssql &= vbCrLf & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede) AND ("
        Ssql &= vbCrLf & " Z.idconto = " & Id_contoChiusuraE()
        Ssql &= vbCrLf & " or"
        Ssql &= vbCrLf & " Z.idconto = " & Id_contoChiusuraP()
        Ssql &= vbCrLf & " or"
        Ssql &= vbCrLf & " Z.idconto = " & Id_contoApertura()
        Ssql &= vbCrLf & " ))) "
        Ssql &= vbCrLf & " GROUP BY YEAR(DataTransazione), IdProgettorendiconto"
        Ssql &= vbCrLf & " having not SUM(M.EuroPrelievi - M.EuroDepositi) is null "
        Ssql &= vbCrLf & ")"
        EseguiSqlComm(Ssql)


        ' Withdrawals minus deposits on either of the accounts returned by Id_ContoProventiOng and
        ' Id_ContoProventiOngValorizzati, summed together into one figure per year and project.
        Ssql = " CREATE VIEW [EstrazioneApportoOng] AS ("
        Ssql &= vbCrLf & " SELECT "
        Ssql &= vbCrLf & " YEAR(DataTransazione) AS Anno, "
        Ssql &= vbCrLf & " IdProgettorendiconto, "
        Ssql &= vbCrLf & " CAST(SUM( M.EuroPrelievi - M.EuroDepositi )  AS decimal(18, 2)) "
        Ssql &= vbCrLf & " As ApportoOng"
        Ssql &= vbCrLf & " FROM         " & NomeContabilità & " M"
        Ssql &= vbCrLf & " WHERE  "
        ' The unqualified idconto resolves to the outer ledger alias M, because the NOT EXISTS
        ' subquery uses its own alias Z.
        Ssql &= vbCrLf & " (idconto= " & Id_ContoProventiOng() & " or idconto = " & Id_ContoProventiOngValorizzati() & ")"


        Ssql &= vbCrLf & " and     "
        Ssql &= vbCrLf & " (NOT EXISTS"
        Ssql &= vbCrLf & " (SELECT    Z.idconto"
        Ssql &= vbCrLf & " FROM          " & NomeContabilità & " AS Z"
        Ssql &= vbCrLf & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede) AND ("
        Ssql &= vbCrLf & " Z.idconto = " & Id_contoChiusuraE()
        Ssql &= vbCrLf & " or"
        Ssql &= vbCrLf & " Z.idconto = " & Id_contoChiusuraP()
        Ssql &= vbCrLf & " or"
        Ssql &= vbCrLf & " Z.idconto = " & Id_contoApertura()
        Ssql &= vbCrLf & " ))) "
        ' In this view and the three after it, the year cutoff follows the NOT EXISTS filter.
        ' Because the clauses are joined by AND, this order selects the same rows as in the
        ' earlier views.
        If IsNt(Anno) = False Then Ssql &= vbCrLf & " AND Year(M.datatransazione) < " & (Anno + 1)
        Ssql &= vbCrLf & " GROUP BY YEAR(DataTransazione), IdProgettorendiconto"
        Ssql &= vbCrLf & " having not SUM(M.EuroPrelievi - M.EuroDepositi) is null "
        Ssql &= vbCrLf & ")"
        EseguiSqlComm(Ssql)


        ' Same measure on the single account returned by Id_ContoProventiTerzi.
        Ssql = " CREATE VIEW [EstrazioneApportoTerzi] AS ("
        Ssql &= vbCrLf & " SELECT "
        Ssql &= vbCrLf & " YEAR(DataTransazione) AS Anno, "
        Ssql &= vbCrLf & " IdProgettorendiconto, "
        Ssql &= vbCrLf & " CAST(SUM( M.EuroPrelievi - M.EuroDepositi )  AS decimal(18, 2)) "
        Ssql &= vbCrLf & " AS ApportoTerzi"
        Ssql &= vbCrLf & " FROM         " & NomeContabilità & " M"
        Ssql &= vbCrLf & " WHERE  "
        Ssql &= vbCrLf & " (idconto= " & Id_ContoProventiTerzi() & ")"
        Ssql &= vbCrLf & " and     "
        Ssql &= vbCrLf & " (NOT EXISTS"
        Ssql &= vbCrLf & " (SELECT    Z.idconto"
        Ssql &= vbCrLf & " FROM          " & NomeContabilità & " AS Z"
        Ssql &= vbCrLf & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede) AND ("
        Ssql &= vbCrLf & " Z.idconto = " & Id_contoChiusuraE()
        Ssql &= vbCrLf & " or"
        Ssql &= vbCrLf & " Z.idconto = " & Id_contoChiusuraP()
        Ssql &= vbCrLf & " or"
        Ssql &= vbCrLf & " Z.idconto = " & Id_contoApertura()
        Ssql &= vbCrLf & " ))) "
        If IsNt(Anno) = False Then Ssql &= vbCrLf & " AND Year(M.datatransazione) < " & (Anno + 1)
        Ssql &= vbCrLf & " GROUP BY YEAR(DataTransazione), IdProgettorendiconto"
        Ssql &= vbCrLf & " having not SUM(M.EuroPrelievi - M.EuroDepositi) is null "
        Ssql &= vbCrLf & ")"
        EseguiSqlComm(Ssql)


        ' Withdrawals minus deposits on the accounts returned by Id_PatrApportoPrivati and
        ' Id_PatrApportoONG, combined under one FondoApportoONG column.
        Ssql = " CREATE VIEW [EstrazioneFondoApportoOng] AS ("
        Ssql &= vbCrLf & " SELECT "
        Ssql &= vbCrLf & " YEAR(DataTransazione) AS Anno, "
        Ssql &= vbCrLf & " IdProgettorendiconto, "
        Ssql &= vbCrLf & "   CAST(SUM( M.EuroPrelievi - M.EuroDepositi )  AS decimal(18, 2)) "
        Ssql &= vbCrLf & " As FondoApportoONG"
        Ssql &= vbCrLf & " FROM         " & NomeContabilità & " M"
        Ssql &= vbCrLf & " WHERE  "
        Ssql &= vbCrLf & " (idconto= " & Id_PatrApportoPrivati() & " or idconto = " & Id_PatrApportoONG() & ")"
        Ssql &= vbCrLf & " and     "
        Ssql &= vbCrLf & " (NOT EXISTS"
        Ssql &= vbCrLf & " (SELECT    Z.idconto"
        Ssql &= vbCrLf & " FROM          " & NomeContabilità & " AS Z"
        Ssql &= vbCrLf & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede) AND ("
        Ssql &= vbCrLf & " Z.idconto = " & Id_contoChiusuraE()
        Ssql &= vbCrLf & " or"
        Ssql &= vbCrLf & " Z.idconto = " & Id_contoChiusuraP()
        Ssql &= vbCrLf & " or"
        Ssql &= vbCrLf & " Z.idconto = " & Id_contoApertura()
        Ssql &= vbCrLf & " ))) "
        If IsNt(Anno) = False Then Ssql &= vbCrLf & " AND Year(M.datatransazione) < " & (Anno + 1)
        Ssql &= vbCrLf & " GROUP BY YEAR(DataTransazione), IdProgettorendiconto"
        Ssql &= vbCrLf & " having not SUM(M.EuroPrelievi - M.EuroDepositi) is null "
        Ssql &= vbCrLf & ")"
        EseguiSqlComm(Ssql)

        ' Same measure on the account returned by Id_PatrApportoTerzi alone.
        Ssql = " CREATE VIEW [EstrazioneFondoApportoTerzi] AS ("
        Ssql &= vbCrLf & " SELECT "
        Ssql &= vbCrLf & " YEAR(DataTransazione) AS Anno, "
        Ssql &= vbCrLf & " IdProgettorendiconto, "
        Ssql &= vbCrLf & " CAST(SUM( M.EuroPrelievi - M.EuroDepositi )  AS decimal(18, 2)) "
        Ssql &= vbCrLf & " As FondoApportoTerzi"
        Ssql &= vbCrLf & " FROM         " & NomeContabilità & " M"
        Ssql &= vbCrLf & " WHERE  "
        Ssql &= vbCrLf & " (idconto= " & Id_PatrApportoTerzi() & ")"
        Ssql &= vbCrLf & " and     "
        Ssql &= vbCrLf & " (NOT EXISTS"
        Ssql &= vbCrLf & " (SELECT    Z.idconto"
        Ssql &= vbCrLf & " FROM          " & NomeContabilità & " AS Z"
        Ssql &= vbCrLf & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede) AND ("
        Ssql &= vbCrLf & " Z.idconto = " & Id_contoChiusuraE()
        Ssql &= vbCrLf & " or"
        Ssql &= vbCrLf & " Z.idconto = " & Id_contoChiusuraP()
        Ssql &= vbCrLf & " or"
        Ssql &= vbCrLf & " Z.idconto = " & Id_contoApertura()
        Ssql &= vbCrLf & " ))) "
        If IsNt(Anno) = False Then Ssql &= vbCrLf & " AND Year(M.datatransazione) < " & (Anno + 1)
        Ssql &= vbCrLf & " GROUP BY YEAR(DataTransazione), IdProgettorendiconto"
        Ssql &= vbCrLf & " having not SUM(M.EuroPrelievi - M.EuroDepositi) is null "
        Ssql &= vbCrLf & ")"
        EseguiSqlComm(Ssql)

        ' Return keeps the normal flow from falling into L0. Reaching Resume Next without an
        ' active error would itself raise a runtime error.
        Return


L0:
        ' Execution continues at the statement after the one that failed. A bad create therefore
        ' leaves only that view missing or unchanged, while the later views are still built.
        Resume Next
    End Sub

End Module
