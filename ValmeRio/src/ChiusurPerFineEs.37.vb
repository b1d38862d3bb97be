' Builds the per-workstation accrual worksheet for the chosen period in the table named by
' NomeTabellaRR, which the caller must already have created. Rows are first inserted with
' identifiers only and zero amounts: one per mastro 1 account grouping, then one per project that
' has only mastro 4 movements. A chain of correlated UPDATE statements then fills the oneri,
' proventi and project-wide totals in both report and euro amounts. NULL sums are set to 0 and the
' two differences are derived. Rows with no movement are dropped, and the checked radio button
' then decides which rows remain for the grid.
Partial Friend Class ChiusurPerFineEs
    Inherits Form

    Private Sub CaricaChiusureRR()
        ' With no period end there is no range to build, so the table is left exactly as the
        ' previous run left it.
        If IsNothing.IsNt(DataFine.Text) Then
            Exit Sub
        End If


        ' Resume Next covers the cursor change and the initial delete, so a failure there does not
        ' stop the fill.
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        Me.Cursor = Cursors.AppStarting

        ' DataComposta is reused as the date filter in every UPDATE below, so each amount covers
        ' the same DataInizio to DataFine range as the inserts.
        Dim DataComposta As String = " (datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(DataFine.Text) & ")"

        ' Clearing the table first makes repeated runs replace the rows instead of adding to them.
        sql = "Delete from " & NomeTabellaRR
        cn.Execute(sql)

        ' From here the first error shows its message, restores the cursor and leaves. The
        ' remaining inserts and updates are skipped, so the table can hold a partial result.
        On Error GoTo ChiudiMaleERR1

        'Carica Devoluzioni
        sql = "INSERT INTO " & NomeTabellaRR & " ("
        ' The first insert makes one row for each distinct combination of currency, IncLoco,
        ' project, valuta, site, account, badge and IdDateProroga among mastro 1 movements. A
        ' project with two mastro 1 accounts therefore gets two rows.
        sql = sql & vbCrLf & " Spunta "
        sql = sql & vbCrLf & "  , IsoValuta "
        sql = sql & vbCrLf & "  , ReportOneriProgetto"
        sql = sql & vbCrLf & "  , ReportOneriProgettoTotale"
        sql = sql & vbCrLf & "  , ReportProvProgetto"
        sql = sql & vbCrLf & "  , EuroOneriProgetto"
        sql = sql & vbCrLf & "  , EuroOneriProgettoTotale"
        sql = sql & vbCrLf & "  , ProvProgetto"
        sql = sql & vbCrLf & "  , ReportRateo"
        sql = sql & vbCrLf & "  , Rateo"
        sql = sql & vbCrLf & "  , Loco "
        sql = sql & vbCrLf & "  , IdProgetto  "
        sql = sql & vbCrLf & "  , IdValuta"
        sql = sql & vbCrLf & "  , IdSedeCompetenza"
        sql = sql & vbCrLf & "  , IdContoProventi  "
        sql = sql & vbCrLf & "  , Badge "
        sql = sql & vbCrLf & "  , DataFine "
        sql = sql & vbCrLf & ") "
        sql = sql & vbCrLf & "SELECT"
        ' Spunta and every money column start at 0; the UPDATE passes below overwrite the amounts.
        sql = sql & vbCrLf & " 0 "
        sql = sql & vbCrLf & "  , V.Descrizione "
        sql = sql & vbCrLf & "  , 0"
        sql = sql & vbCrLf & "  , 0"
        sql = sql & vbCrLf & "  , 0"
        sql = sql & vbCrLf & "  , 0"
        sql = sql & vbCrLf & "  , 0"
        sql = sql & vbCrLf & "  , 0"
        sql = sql & vbCrLf & "  , 0"
        sql = sql & vbCrLf & "  , 0"
        sql = sql & vbCrLf & "  ,  Progetti.IncLoco "
        sql = sql & vbCrLf & "  ,  partitadoppia.IdProgettoRendiconto  "
        sql = sql & vbCrLf & "  ,  Progetti.IdValutaReport"
        sql = sql & vbCrLf & "  ,  partitadoppia.IdSedeCompetenza"
        ' The account is stored as IdContoProventi, and the ReportProvProgetto and ProvProgetto
        ' passes use it to sum each row's own account only.
        sql = sql & vbCrLf & "  ,  partitadoppia.IdConto"
        sql = sql & vbCrLf & "  ,  Partitadoppia.Badge   "
        ' DataFine is loaded from Progetti.IdDateProroga and is later compared with the period end
        ' by the radio button filters.
        sql = sql & vbCrLf & "  ,  Progetti.IdDateProroga "
        sql = sql & vbCrLf & "  from partitadoppia "
        sql = sql & vbCrLf & "  inner join Progetti on Progetti.id=partitadoppia.idProgettoRendiconto "
        sql = sql & vbCrLf & "  inner join Conti on Conti.idConto=partitadoppia.idConto "
        sql = sql & vbCrLf & "  inner join VALUTE V on V.id=Progetti.IdValutaReport "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & DataComposta
        ' Optional filters: here the project and site are matched on the movement's own
        ' IdProgettoRendiconto and IdSedeCompetenza.
        If Not IsNothing.IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and   idprogettorendiconto = " & C_Progetto
        End If
        If Not IsNothing.IsNt(C_Sede) Then
            sql = sql & vbCrLf & " and   idsedecompetenza=" & C_Sede
        End If
        sql = sql & vbCrLf & " and  (Conti.IdMastro = 1)"
        ' Project 10000001 is excluded from both inserts.
        sql = sql & vbCrLf & " and NOT ( idprogettorendiconto = 10000001)"
        sql = sql & vbCrLf & " AND  datatransazione between " & StringaData(DataInizio.Text)
        sql = sql & vbCrLf & " and " & StringaData(DataFine.Text)
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " V.Descrizione "
        sql = sql & vbCrLf & "  ,  Progetti.IncLoco "
        sql = sql & vbCrLf & "  ,  partitadoppia.IdProgettoRendiconto  "
        sql = sql & vbCrLf & "  ,  Progetti.IdValutaReport"
        sql = sql & vbCrLf & "  ,  partitadoppia.IdSedeCompetenza"
        sql = sql & vbCrLf & "  ,  partitadoppia.IdConto"
        sql = sql & vbCrLf & "  ,  Partitadoppia.Badge   "
        sql = sql & vbCrLf & "  ,  Progetti.IdDateProroga "
        cn.Execute(sql)
        ' The second insert must run after the first, because its NOT EXISTS test reads the rows
        ' the first one wrote. It adds projects that have mastro 4 movements but got no mastro 1
        ' row.
        sql = "INSERT INTO " & NomeTabellaRR & " ("
        sql = sql & vbCrLf & " Spunta "
        sql = sql & vbCrLf & "  , IsoValuta "
        sql = sql & vbCrLf & "  , ReportOneriProgetto"
        sql = sql & vbCrLf & "  , ReportOneriProgettoTotale"
        sql = sql & vbCrLf & "  , ReportProvProgetto"
        sql = sql & vbCrLf & "  , EuroOneriProgetto"
        sql = sql & vbCrLf & "  , EuroOneriProgettoTotale"
        sql = sql & vbCrLf & "  , ProvProgetto"
        sql = sql & vbCrLf & "  , ReportRateo"
        sql = sql & vbCrLf & "  , Rateo"
        sql = sql & vbCrLf & "  ,  Loco "
        sql = sql & vbCrLf & " , IdProgetto  "
        sql = sql & vbCrLf & " ,  IdValuta"
        sql = sql & vbCrLf & " ,  IdSedeCompetenza"
        sql = sql & vbCrLf & "  , IdContoProventi  "
        sql = sql & vbCrLf & "  , DataFine "
        sql = sql & vbCrLf & ") "
        sql = sql & vbCrLf & "SELECT"
        sql = sql & vbCrLf & " 0 "
        sql = sql & vbCrLf & "  , V.Descrizione "
        sql = sql & vbCrLf & "  , 0"
        sql = sql & vbCrLf & "  , 0"
        sql = sql & vbCrLf & "  , 0"
        sql = sql & vbCrLf & "  , 0"
        sql = sql & vbCrLf & "  , 0"
        sql = sql & vbCrLf & "  , 0"
        sql = sql & vbCrLf & "  , 0"
        sql = sql & vbCrLf & "  , 0"
        sql = sql & vbCrLf & "  ,  Progetti.IncLoco "
        sql = sql & vbCrLf & "  ,  partitadoppia.IdProgettoRendiconto  "
        sql = sql & vbCrLf & "  ,  Progetti.IdValutaReport"
        sql = sql & vbCrLf & "  ,  partitadoppia.IdSedeCompetenza"
        ' These rows carry IdContoProventi 0 and no Badge, since they are grouped without an
        ' account.
        sql = sql & vbCrLf & "  ,  0"
        sql = sql & vbCrLf & "  ,  Progetti.IdDateProroga "
        sql = sql & vbCrLf & "  from partitadoppia "
        sql = sql & vbCrLf & "  inner join Progetti on Progetti.id=partitadoppia.IdProgettoRendiconto "
        sql = sql & vbCrLf & "  inner join Conti on Conti.idConto=partitadoppia.idConto "
        sql = sql & vbCrLf & "  inner join VALUTE V on V.id=Progetti.IdValutaReport "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & DataComposta
        If Not IsNothing.IsNt(C_Progetto) Then
            ' Unlike the first insert, the optional filters here test the project record's Id and
            ' IdSede rather than the movement's fields.
            sql = sql & vbCrLf & " and   Progetti.Id = " & C_Progetto
        End If
        If Not IsNothing.IsNt(C_Sede) Then
            sql = sql & vbCrLf & " and   Progetti.IdSede=" & C_Sede
        End If
        sql = sql & vbCrLf & " and NOT EXISTS (SELECT IdProgetto from " & NomeTabellaRR & " where idProgetto = partitadoppia.IdProgettoRendiconto )"
        sql = sql & vbCrLf & " and  ( Conti.idmastro=4)"
        sql = sql & vbCrLf & " and NOT ( idprogettorendiconto = 10000001)"
        sql = sql & vbCrLf & " AND  datatransazione between " & StringaData(DataInizio.Text)
        sql = sql & vbCrLf & " and " & StringaData(DataFine.Text)
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & "  V.Descrizione "
        sql = sql & vbCrLf & "  ,  Progetti.IncLoco "
        sql = sql & vbCrLf & "  ,  partitadoppia.IdProgettoRendiconto  "
        sql = sql & vbCrLf & "  ,  Progetti.IdValutaReport"
        sql = sql & vbCrLf & "  ,  partitadoppia.IdSedeCompetenza"
        sql = sql & vbCrLf & "  ,  Progetti.IdDateProroga "
        cn.Execute(sql)
        ProgressBar1.Visible = False

        ' Each pass sums movements with a correlated subquery on the worksheet row's project. SUM
        ' over no matching rows gives NULL, which the later passes reset to 0.
        sql = "UPDATE  " & NomeTabellaRR & "  SET"
        sql = sql & vbCrLf & "  ReportOneriProgetto ="
        sql = sql & vbCrLf & "( SELECT SUM("
        sql = sql & vbCrLf & "DareRendiconto-AvereRendiconto"
        sql = sql & vbCrLf & ") As Totale"
        sql = sql & vbCrLf & "FROM Partitadoppia "
        sql = sql & vbCrLf & "INNER JOIN Conti on Conti.idconto=partitadoppia.idconto"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & DataComposta
        sql = sql & vbCrLf & " and  ( Conti.idmastro=4)"
        ' This pass and EuroOneriProgetto match movements on Partitadoppia.idprogetto. The Totale
        ' passes match on idprogettorendiconto, so the two columns can differ.
        sql = sql & vbCrLf & " and   Partitadoppia.idprogetto =  " & NomeTabellaRR & ".idprogetto"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        sql = "UPDATE  " & NomeTabellaRR & "  SET"
        sql = sql & vbCrLf & "  ReportOneriProgettoTotale="
        sql = sql & vbCrLf & "( SELECT SUM("
        sql = sql & vbCrLf & "DareRendiconto-AvereRendiconto"
        sql = sql & vbCrLf & ") As Totale"
        sql = sql & vbCrLf & "FROM Partitadoppia "
        sql = sql & vbCrLf & "INNER JOIN Conti on Conti.idconto=partitadoppia.idconto"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & DataComposta
        sql = sql & vbCrLf & " and  ( Conti.idmastro=4)"
        sql = sql & vbCrLf & " and idprogettorendiconto =  " & NomeTabellaRR & ".idprogetto"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        ' Proventi are summed as credit minus debit, the opposite sign of oneri. For example 2000
        ' credit and 500 debit on the row's account give 1500.
        sql = "UPDATE  " & NomeTabellaRR & "  SET"
        sql = sql & vbCrLf & "  ReportProvProgetto="
        sql = sql & vbCrLf & "( SELECT SUM( AvereRendiconto-DareRendiconto ) As Totale"
        sql = sql & vbCrLf & "FROM Partitadoppia "
        sql = sql & vbCrLf & "INNER JOIN Conti on Conti.idconto=partitadoppia.idconto"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & DataComposta
        sql = sql & vbCrLf & " and  ( Conti.idmastro=1)"
        sql = sql & vbCrLf & " and   idprogettorendiconto =  " & NomeTabellaRR & ".idprogetto"
        ' The account condition makes this amount per row, not per project.
        sql = sql & vbCrLf & " And Partitadoppia.IdConto=" & NomeTabellaRR & ".IdContoProventi"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        sql = "UPDATE  " & NomeTabellaRR & "  SET"
        sql = sql & vbCrLf & "  EuroOneriProgetto="
        sql = sql & vbCrLf & "( SELECT SUM("
        sql = sql & vbCrLf & "EuroDepositi-EuroPrelievi"
        sql = sql & vbCrLf & ") As Totale"
        sql = sql & vbCrLf & "FROM Partitadoppia "
        sql = sql & vbCrLf & "INNER JOIN Conti on Conti.idconto=partitadoppia.idconto"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & DataComposta
        sql = sql & vbCrLf & " and  ( Conti.idmastro=4)"
        sql = sql & vbCrLf & " and   Partitadoppia.idprogetto =  " & NomeTabellaRR & ".idprogetto"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        sql = "UPDATE  " & NomeTabellaRR & "  SET"
        sql = sql & vbCrLf & "  EuroOneriProgettoTotale="
        sql = sql & vbCrLf & "( SELECT SUM("
        sql = sql & vbCrLf & "EuroDepositi-EuroPrelievi"
        sql = sql & vbCrLf & ") As Totale"
        sql = sql & vbCrLf & "FROM Partitadoppia "
        sql = sql & vbCrLf & "INNER JOIN Conti on Conti.idconto=partitadoppia.idconto"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & DataComposta
        sql = sql & vbCrLf & " and  ( Conti.idmastro=4)"
        sql = sql & vbCrLf & " and   idprogettorendiconto =  " & NomeTabellaRR & ".idprogetto"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        ' Euro proventi use withdrawals minus deposits, again for the row's account only.
        sql = "UPDATE  " & NomeTabellaRR & "  SET"
        sql = sql & vbCrLf & "  ProvProgetto="
        sql = sql & vbCrLf & "( SELECT SUM(EuroPrelievi-EuroDepositi) As Totale"
        sql = sql & vbCrLf & "FROM Partitadoppia "
        sql = sql & vbCrLf & "INNER JOIN Conti on Conti.idconto=partitadoppia.idconto"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & DataComposta
        sql = sql & vbCrLf & " and  ( Conti.idmastro=1)"
        sql = sql & vbCrLf & " and   idprogettorendiconto =  " & NomeTabellaRR & ".idprogetto"
        sql = sql & vbCrLf & " And Partitadoppia.IdConto=" & NomeTabellaRR & ".IdContoProventi"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        ' The S totals are project-wide, with no account condition. Every row of the same project
        ' therefore carries the same four totals.
        sql = "UPDATE  " & NomeTabellaRR & "  SET"
        sql = sql & vbCrLf & "  OneriSTotale="
        sql = sql & vbCrLf & "( SELECT SUM("
        sql = sql & vbCrLf & "EuroDepositi-EuroPrelievi"
        sql = sql & vbCrLf & ") As Totale"
        sql = sql & vbCrLf & "FROM Partitadoppia "
        sql = sql & vbCrLf & "INNER JOIN Conti on Conti.idconto=partitadoppia.idconto"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & DataComposta
        sql = sql & vbCrLf & " and  ( Conti.idmastro=4)"
        sql = sql & vbCrLf & " and   idprogettorendiconto =  " & NomeTabellaRR & ".idprogetto"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        sql = "UPDATE  " & NomeTabellaRR & "  SET"
        sql = sql & vbCrLf & "  ProvSTotale="
        sql = sql & vbCrLf & "( SELECT SUM("
        sql = sql & vbCrLf & "EuroPrelievi-EuroDepositi"
        sql = sql & vbCrLf & ") As Totale"
        sql = sql & vbCrLf & "FROM Partitadoppia "
        sql = sql & vbCrLf & "INNER JOIN Conti on Conti.idconto=partitadoppia.idconto"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & DataComposta
        sql = sql & vbCrLf & " and  ( Conti.idmastro=1)"
        sql = sql & vbCrLf & " and   idprogettorendiconto =  " & NomeTabellaRR & ".idprogetto"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        sql = "UPDATE  " & NomeTabellaRR & "  SET"
        sql = sql & vbCrLf & "  ReportOneriSTotale="
        sql = sql & vbCrLf & "( SELECT SUM("
        sql = sql & vbCrLf & "DareRendiconto-AvereRendiconto"
        sql = sql & vbCrLf & ") As Totale"
        sql = sql & vbCrLf & "FROM Partitadoppia "
        sql = sql & vbCrLf & "INNER JOIN Conti on Conti.idconto=partitadoppia.idconto"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & DataComposta
        sql = sql & vbCrLf & " and  ( Conti.idmastro=4)"
        sql = sql & vbCrLf & " and   idprogettorendiconto =  " & NomeTabellaRR & ".idprogetto"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        sql = "UPDATE  " & NomeTabellaRR & "  SET"
        sql = sql & vbCrLf & "  ReportProvSTotale="
        sql = sql & vbCrLf & "( SELECT SUM("
        sql = sql & vbCrLf & "AvereRendiconto-DareRendiconto"
        sql = sql & vbCrLf & ") As Totale"
        sql = sql & vbCrLf & "FROM Partitadoppia "
        sql = sql & vbCrLf & "INNER JOIN Conti on Conti.idconto=partitadoppia.idconto"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & DataComposta
        sql = sql & vbCrLf & " and  ( Conti.idmastro=1)"
        sql = sql & vbCrLf & " and   idprogettorendiconto =  " & NomeTabellaRR & ".idprogetto"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        ' These resets are needed before the subtractions, because a NULL operand would make the
        ' difference NULL. They also let the zero test in the deletes match rows that had no
        ' movements.
        sql = "UPDATE  " & NomeTabellaRR & "  SET"
        sql = sql & vbCrLf & "  ReportOneriProgetto= 0 WHERE ReportOneriProgetto IS NULL"
        cn.Execute(sql)

        sql = "UPDATE  " & NomeTabellaRR & "  SET"
        sql = sql & vbCrLf & "  ReportOneriProgettoTotale= 0 WHERE ReportOneriProgettoTotale IS NULL"
        cn.Execute(sql)

        sql = "UPDATE  " & NomeTabellaRR & "  SET"
        sql = sql & vbCrLf & "  ReportProvProgetto= 0 WHERE ReportProvProgetto IS NULL"
        cn.Execute(sql)

        sql = "UPDATE  " & NomeTabellaRR & "  SET"
        sql = sql & vbCrLf & "  EuroOneriProgetto= 0 WHERE EuroOneriProgetto IS NULL"
        cn.Execute(sql)

        sql = "UPDATE  " & NomeTabellaRR & "  SET"
        sql = sql & vbCrLf & "  EuroOneriProgettoTotale= 0 WHERE EuroOneriProgettoTotale IS NULL"
        cn.Execute(sql)
        sql = sql & vbCrLf & "  ="

        sql = "UPDATE  " & NomeTabellaRR & "  SET"
        sql = sql & vbCrLf & "  ProvProgetto= 0 WHERE ProvProgetto IS NULL"
        cn.Execute(sql)

        sql = "UPDATE  " & NomeTabellaRR & "  SET"
        sql = sql & vbCrLf & "  ReportProvSTotale= 0 WHERE ReportProvSTotale IS NULL"
        cn.Execute(sql)

        sql = "UPDATE  " & NomeTabellaRR & "  SET"
        sql = sql & vbCrLf & "  ReportOneriSTotale= 0 WHERE ReportOneriSTotale IS NULL"
        cn.Execute(sql)

        sql = "UPDATE  " & NomeTabellaRR & "  SET"
        sql = sql & vbCrLf & "  ProvSTotale= 0 WHERE ProvSTotale IS NULL"
        cn.Execute(sql)

        sql = "UPDATE  " & NomeTabellaRR & "  SET"
        sql = sql & vbCrLf & "  OneriSTotale= 0 WHERE OneriSTotale IS NULL"
        cn.Execute(sql)

        ' For example, ReportProvProgetto 1500 and ReportOneriProgetto 1200 give a ReportRateo of
        ' 300.
        sql = "UPDATE  " & NomeTabellaRR & "  SET"
        sql = sql & vbCrLf & "  ReportRateo= ReportProvProgetto-ReportOneriProgetto"
        cn.Execute(sql)

        ' Because the four totals are project-wide, a project with no mastro 1 or mastro 4
        ' movements in the period loses all of its rows at once.
        sql = "DELETE FROM  " & NomeTabellaRR & " WHERE"
        sql = sql & vbCrLf & "  ReportProvSTotale=0"
        sql = sql & vbCrLf & "AND  ReportOneriSTotale=0"
        sql = sql & vbCrLf & "AND  ProvSTotale=0"
        sql = sql & vbCrLf & "AND  OneriSTotale=0"
        cn.Execute(sql)

        ' Euro counterpart of ReportRateo: ProvProgetto 800 minus EuroOneriProgetto 650 gives a
        ' Rateo of 150.
        sql = "UPDATE  " & NomeTabellaRR & "  SET"
        sql = sql & vbCrLf & "  Rateo= ProvProgetto-EuroOneriProgetto"
        cn.Execute(sql)


        sql = "DELETE FROM  " & NomeTabellaRR & " WHERE"
        sql = sql & vbCrLf & "  ReportProvSTotale=0"
        sql = sql & vbCrLf & "AND  ReportOneriSTotale=0"
        sql = sql & vbCrLf & "AND  ProvSTotale=0"
        sql = sql & vbCrLf & "AND  OneriSTotale=0"
        cn.Execute(sql)


        sql = sql & vbCrLf & "  , ReportRateo Decimal (18, 2)  NULL  "
        sql = sql & vbCrLf & "  , EuroOneriProgetto Decimal (18, 2)  NULL  "
        sql = sql & vbCrLf & "  , EuroOneriProgettoTotale Decimal (18, 2)  NULL  "
        sql = sql & vbCrLf & "  , ProvProgetto Decimal (18, 2)  NULL  "
        sql = sql & vbCrLf & "  , Rateo Decimal (18, 2)  NULL  "


        ' RadioB1 keeps rows whose DataFine is after the period end and whose ReportRateo is not
        ' negative. A row with a NULL DataFine and a ReportRateo of at least 0 also stays, since
        ' the NULL comparison is not true.
        If RadioB1.Checked Then
            sql = "DELETE FROM  " & NomeTabellaRR
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & "  DataFine <=" & StringaData(DataFine.Text)
            sql = sql & vbCrLf & "  OR ReportRateo <0"
            cn.Execute(sql)
        End If
        ' RadioB2 keeps only rows with a negative ReportRateo, whatever their DataFine.
        If RadioB2.Checked Then
            sql = "DELETE FROM  " & NomeTabellaRR
            sql = sql & vbCrLf & " WHERE NOT ReportRateo <0"
            cn.Execute(sql)
        End If
        ' RadioB3 runs two deletes. The first removes rows ending within the period whose
        ' ReportRateo is 0 or less.
        If RadioB3.Checked Then
            sql = "DELETE FROM  " & NomeTabellaRR
            'una scadenza data tange  "da non estendere"
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & "  DataFine <=" & StringaData(DataFine.Text)
            sql = sql & vbCrLf & "  AND NOT ReportRateo >0"
            cn.Execute(sql)

            ' The second removes every row ending after the period. What remains is rows ending by
            ' the period end with a positive ReportRateo. Rows with a NULL DataFine survive both
            ' deletes.
            sql = "DELETE FROM  " & NomeTabellaRR
            'una scadenza data tange  "da non estendere"
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & "  DataFine >" & StringaData(DataFine.Text)
            cn.Execute(sql)
        End If
        Me.Cursor = Cursors.Default
        Exit Sub
' The cursor is reset here as well, because this path leaves before the normal reset above.
ChiudiMaleERR1:
        MsgBox(Err.Description)
        Me.Cursor = Cursors.Default
        Exit Sub
    End Sub


End Class
