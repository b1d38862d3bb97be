' Builds a per-workstation set of SQL views that total project movements (debit minus credit of
' the Rendiconto amounts) from the ledger table named by NomeContabilità. It also returns the
' FROM/WHERE fragments those views are assembled from. VediValoriValuta drops and recreates each
' view, adding NomePc to every name so each machine keeps its own copies, and splices in text
' returned by the Stringa functions. The fragments test the outer ledger row P against other rows
' (C or B) of the same transaction, matched on NumeroTransazione plus IdSede, to decide which
' transactions count. Each builder falls back to the Partitadoppia table when IsNothing.IsNt holds
' for NomeContabilità, and starts Ssql afresh, so nothing from an earlier call carries over.
Partial Module StampeBilanci1_14

    ''' <summary>
    ''' DataFine bounds every view, but DataInizio is used only by VediExpLocoCurr. The other views
    ''' are therefore running totals of everything dated before the MinoreStringaData(DataFine)
    ''' bound, not totals for the period.
    ''' </summary>
    Public Sub VediValoriValuta(ByVal DataInizio As Date, ByVal DataFine As Date)
        If IsNothing.IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        ' Resume Next lets each DROP VIEW fail quietly when the view does not exist yet, as on a
        ' machine's first run. The drops must come first, because CREATE VIEW fails while a view
        ' of the same name is still present.
        On Error Resume Next
        sql = "drop view VediLocoCurr" & NomePc
        cn.Execute(sql)

        sql = "drop view VediCashLocoCurr" & NomePc
        cn.Execute(sql)

        sql = "drop view VediFornitoriLocoCurr" & NomePc
        cn.Execute(sql)

        sql = "drop view VediAltriLocoCurr" & NomePc
        cn.Execute(sql)

        sql = "drop view VediLocoSalCurr" & NomePc
        cn.Execute(sql)

        cn.Execute("Drop VIEW [VediLocoAltriCurr" & NomePc & "]    ")
        sql = "drop view VediFornitoriPagatiLocoCurr" & NomePc
        cn.Execute(sql)

        sql = "drop view VediExpLocoCurr" & NomePc
        cn.Execute(sql)

        ' Groups by P.IdProgetto, while the other views group by IdProgettorendiconto. It keeps
        ' only rows with P.Loco = 1 on projects strictly above 10000001, using the same filter
        ' StringaLocoEuro builds, written out inline.
        sql = " CREATE VIEW [VediLocoCurr" & NomePc & "] AS "
        sql = sql & vbCrLf & "  (SELECT "
        sql = sql & vbCrLf & "  P.IdProgetto as ID "
        sql = sql & vbCrLf & " , sum(DareRendiconto-AvereRendiconto)  as PagatoLocoEuro"
        sql = sql & vbCrLf & "  FROM "
        sql = sql & vbCrLf & "  " & NomeContabilità & " as P"
        sql = sql & vbCrLf & "  INNER JOIN Conti on conti.idconto=p.idconto"

        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & "  (P.idProgetto > 10000001) "
        ' If any leg of a transaction (NumeroTransazione plus IdSede) sits on one of the accounts
        ' from Id_contoApertura, Id_contoChiusuraE or Id_contoChiusuraP, the whole transaction
        ' drops out, not just that leg.
        sql = sql & vbCrLf & "    AND (NOT EXISTS"
        sql = sql & vbCrLf & "   (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & "    WHERE"
        sql = sql & vbCrLf & "   (B.numerotransazione = P.numerotransazione"
        sql = sql & vbCrLf & "   and B.idsede = P.idsede)"
        sql = sql & vbCrLf & "   and ("
        sql = sql & vbCrLf & "   b.Idconto=" & Id_contoApertura()
        sql = sql & vbCrLf & "   or b.Idconto=" & Id_contoChiusuraE()
        sql = sql & vbCrLf & "   or b.Idconto=" & Id_contoChiusuraP()
        sql = sql & vbCrLf & "  ))) "
        sql = sql & vbCrLf & "  AND (Datatransazione <" & MinoreStringaData(DataFine) & ")"

        sql = sql & vbCrLf & "  and (P.Loco = 1)"
        sql = sql & vbCrLf & "  GROUP BY  P.IdProgetto )"
        ' From here on, an error jumps to L0. L0 shows the message, saves the failing SQL and
        ' resumes at the next statement, so one bad view does not stop the later ones from being
        ' created.
        On Error GoTo L0
        cn.Execute(sql)

        sql = " CREATE VIEW [VediFornitoriLocoCurr" & NomePc & "] AS "

        sql = sql & vbCrLf & "  SELECT IdProgettorendiconto as ID "
        sql = sql & vbCrLf & " , sum(DareRendiconto-AvereRendiconto)  as PagatoLocoEuro"

        ' The fragment supplies FROM and WHERE. The date bound is then joined with AND, so the
        ' fragment has to end with a complete WHERE expression.
        sql = sql & StringaFornitoriLocoEuro()
        sql = sql & vbCrLf & "  AND (Datatransazione <" & MinoreStringaData(DataFine) & ")"

        sql = sql & vbCrLf & "  GROUP BY  IdProgettorendiconto"

        cn.Execute(sql)

        sql = " CREATE VIEW [VediAltriLocoCurr" & NomePc & "] AS "
        sql = sql & vbCrLf & "  SELECT IdProgettorendiconto as ID "
        sql = sql & vbCrLf & " , sum(DareRendiconto-AvereRendiconto)  as PagatoLocoEuro"
        sql = sql & StringaAltriLocoEuro()

        sql = sql & vbCrLf & "  AND (Datatransazione <" & MinoreStringaData(DataFine) & ")"
        sql = sql & vbCrLf & "  GROUP BY  IdProgettorendiconto"

        cn.Execute(sql)

        On Error GoTo L0
        sql = " CREATE VIEW [VediLocoSalCurr" & NomePc & "] AS "
        sql = sql & vbCrLf & "  SELECT IdProgettorendiconto as ID "
        sql = sql & vbCrLf & " , sum(DareRendiconto-AvereRendiconto)  as PagatoLocoEuro"

        sql = sql & StringaPagatoLocoSalEuro()

        sql = sql & vbCrLf & "  AND (Datatransazione <" & MinoreStringaData(DataFine) & ")"
        sql = sql & vbCrLf & "  GROUP BY  IdProgettorendiconto"

        cn.Execute(sql)

        On Error GoTo L0
        sql = " CREATE VIEW [VediLocoAltriCurr" & NomePc & "] AS "
        sql = sql & vbCrLf & "  SELECT IdProgettorendiconto as ID "
        ' The sign is reversed here, credit minus debit. A row with DareRendiconto 100 and
        ' AvereRendiconto 30 adds 70 in the other views but −70 in this one.
        sql = sql & vbCrLf & " , sum(AvereRendiconto-DareRendiconto)  as PagatoLocoEuro"
        sql = sql & StringaLocoAltriEuro()
        ' This clause refers to alias P, so the text from StringaLocoAltriEuro must name the
        ' ledger table AS P.
        sql = sql & vbCrLf & "  and (NOT EXISTS"
        sql = sql & vbCrLf & "  (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & "   WHERE"
        sql = sql & vbCrLf & "  B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & "  and B.idsede =  P.idsede"
        sql = sql & vbCrLf & "  and ("
        sql = sql & vbCrLf & "  b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & "  or"
        sql = sql & vbCrLf & "  b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & "  or"
        sql = sql & vbCrLf & "  b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & "  )))  "
        sql = sql & vbCrLf & "  AND (Datatransazione <" & MinoreStringaData(DataFine) & ")"
        sql = sql & vbCrLf & "  GROUP BY  IdProgettorendiconto"
        cn.Execute(sql)

        sql = " CREATE VIEW [VediFornitoriPagatiLocoCurr" & NomePc & "] AS "
        sql = sql & vbCrLf & "  SELECT IdProgettorendiconto as ID "
        sql = sql & vbCrLf & " , sum(DareRendiconto-AvereRendiconto)  as PagatoLocoEuro"
        sql = sql & StringaPagatiLocoFornitoriEuro()

        sql = sql & vbCrLf & "  AND (Datatransazione <" & MinoreStringaData(DataFine) & ")"
        sql = sql & vbCrLf & "  GROUP BY  IdProgettorendiconto"
        On Error GoTo L0
        cn.Execute(sql)

        ' Totals only rows for contacts with IdTipoAnagrafica 19 whose transaction also has a leg
        ' on a C.IV.%.2 group account in mastro 3. The inner join drops ledger rows with no
        ' matching contact.
        sql = " CREATE VIEW [VediExpLocoCurr" & NomePc & "] AS "
        sql = sql & vbCrLf & "  SELECT IdProgettorendiconto as ID "
        sql = sql & vbCrLf & " , sum(DareRendiconto-AvereRendiconto)  as PagatoLocoEuro"
        sql = sql & vbCrLf & "  FROM "
        sql = sql & vbCrLf & " " & NomeContabilità & " AS P"
        sql = sql & vbCrLf & " inner join contatti on contatti.idcontatto =  P.idcontatto"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " (contatti.IdTipoAnagrafica= 19)"
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & "  (EXISTS"
        sql = sql & vbCrLf & "      (SELECT  c.idconto FROM  " & NomeContabilità & " AS C "
        sql = sql & vbCrLf & "      INNER JOIN conti ON c.IDConto = conti.IdConto"
        sql = sql & vbCrLf & "      left JOIN contatti  ON C.IDcontatto = contatti.IDcontatto"
        sql = sql & vbCrLf & "      where "
        ' The LIKE pattern matches group codes such as C.IV.1.2 or C.IV.10.2, because % stands for
        ' any run of characters between the literal dots.
        sql = sql & vbCrLf & "          ((IdGruppi Like N'C.IV.%.2') AND (idmastro = 3)) "
        sql = sql & vbCrLf & "          and  "
        sql = sql & vbCrLf & "      ( P.NumeroTransazione = c.NumeroTransazione  AND  P.IdSede = c.IdSede   )"
        sql = sql & vbCrLf & " ))"
        ' This is the only view limited on both ends. BETWEEN includes both DataInizio and
        ' DataFine.
        sql = sql & vbCrLf & "   AND  (datatransazione BETWEEN " & StringaData(DataInizio) & " AND " & StringaData(DataFine) & ")"
        sql = sql & vbCrLf & "  GROUP BY  IdProgettorendiconto"


        On Error GoTo L0
        cn.Execute(sql)
        ' Exit Sub keeps the normal path from falling into the error handler below.
        Exit Sub
' Resume Next goes back to the statement after the one that failed, so every remaining CREATE VIEW
' is still attempted.
L0:     MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next

    End Sub

    ''' <summary>
    ''' Returns the FROM/WHERE text for Loco = 1 rows on projects above 10000001, leaving out
    ''' transactions that touch the three accounts from the Id_conto functions. The caller supplies
    ''' the SELECT list and any further conditions.
    ''' </summary>
    Public Function StringaLocoEuro() As String
        If IsNothing.IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        Ssql = vbCrLf & " FROM "
        Ssql = Ssql & vbCrLf & " " & NomeContabilità & " as P"
        Ssql = Ssql & vbCrLf & " INNER JOIN Conti on conti.idconto=p.idconto"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " (P.idProgetto > 10000001) "
        Ssql = Ssql & vbCrLf & "   AND (NOT EXISTS"
        Ssql = Ssql & vbCrLf & "  (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        Ssql = Ssql & vbCrLf & "   WHERE"
        Ssql = Ssql & vbCrLf & "  (B.numerotransazione = P.numerotransazione"
        Ssql = Ssql & vbCrLf & "  and B.idsede = P.idsede)"
        Ssql = Ssql & vbCrLf & "  and ("
        Ssql = Ssql & vbCrLf & "  b.Idconto=" & Id_contoApertura()
        Ssql = Ssql & vbCrLf & "  or b.Idconto=" & Id_contoChiusuraE()
        Ssql = Ssql & vbCrLf & "  or b.Idconto=" & Id_contoChiusuraP()
        Ssql = Ssql & vbCrLf & " ))) "

        ' Loco is not qualified with P here, so it must be a column of only one of the joined
        ' tables, the ledger or Conti.
        Ssql = Ssql & vbCrLf & " and (Loco = 1)"
        Ssql = Ssql & vbCrLf & " )"
        StringaLocoEuro = Ssql
    End Function
    ''' <summary>
    ''' Returns an extra alternative that starts with OR, meant to follow another WHERE condition.
    ''' It admits rows of project 10000001 exactly, on mastro 4 and dated in the current calendar
    ''' year (Year(Today), not the report dates), when the transaction has at least one of the three
    ''' kinds of leg tested below.
    ''' </summary>
    Public Function StringaLocoEuroONG() As String

        Ssql = vbCrLf & " OR "
        ' Each of these steps puts vbCrLf before the whole text built so far, so the result starts
        ' with many blank lines. SQL ignores that whitespace.
        Ssql = vbCrLf & Ssql & " ("
        Ssql = vbCrLf & Ssql & " (P.idProgetto = 10000001) AND (Conti.idmastro = 4) and (year(datatransazione) = " & Year(Today) & ")"
        Ssql = vbCrLf & Ssql & " and ("
        ' First kind: some leg of the same transaction is on a group code matching C.IV.%.2.
        Ssql = vbCrLf & Ssql & " ( EXISTS ("
        Ssql = vbCrLf & Ssql & " SELECT  c.NumeroTransazione FROM  " & NomeContabilità & " AS C "
        Ssql = vbCrLf & Ssql & " INNER JOIN conti ON C.IDConto = conti.IdConto"
        Ssql = vbCrLf & Ssql & " where "
        Ssql = vbCrLf & Ssql & "("
        Ssql = vbCrLf & Ssql & " (IdGruppi like N'C.IV.%.2') "
        Ssql = vbCrLf & Ssql & " AND (P.NumeroTransazione = c.NumeroTransazione)"
        Ssql = vbCrLf & Ssql & " AND (P.IdSede = c.IdSede )"
        Ssql = vbCrLf & Ssql & ")"

        Ssql = vbCrLf & Ssql & " ))"
        ' Second kind: some leg is on mastro 2 or 3 with idsedeamm equal to idsedecompetenza.
        Ssql = vbCrLf & Ssql & " OR "
        Ssql = vbCrLf & Ssql & " ( "
        Ssql = vbCrLf & Ssql & "EXISTS"
        Ssql = vbCrLf & Ssql & " ("
        Ssql = vbCrLf & Ssql & " SELECT  c.NumeroTransazione FROM  " & NomeContabilità & " AS C "
        Ssql = vbCrLf & Ssql & " INNER JOIN conti ON C.IDConto = conti.IdConto"
        Ssql = vbCrLf & Ssql & " where "
        Ssql = vbCrLf & Ssql & "("
        Ssql = vbCrLf & Ssql & "  (idsedeamm= idsedecompetenza)"
        Ssql = vbCrLf & Ssql & " AND (IDMastro between 2 and 3)"
        Ssql = vbCrLf & Ssql & " AND (P.NumeroTransazione = c.NumeroTransazione)"
        Ssql = vbCrLf & Ssql & " AND (P.IdSede = c.IdSede )"
        Ssql = vbCrLf & Ssql & ")"

        Ssql = vbCrLf & Ssql & " ))"
        ' Third kind: some leg is linked to a contact with idcontatto above 0 and IdStato above 1,
        ' and that contact's type is not one of the excluded ones.
        Ssql = vbCrLf & Ssql & " OR "
        Ssql = vbCrLf & Ssql & " ( "
        Ssql = vbCrLf & Ssql & "EXISTS"
        Ssql = vbCrLf & Ssql & " ("
        Ssql = vbCrLf & Ssql & " SELECT  c.NumeroTransazione FROM  " & NomeContabilità & " AS C "
        Ssql = vbCrLf & Ssql & " INNER JOIN  contatti  ON C.IDcontatto = contatti.IDcontatto"
        Ssql = vbCrLf & Ssql & " where "
        Ssql = vbCrLf & Ssql & " (C.idcontatto >0 )"
        Ssql = vbCrLf & Ssql & " And"
        Ssql = vbCrLf & Ssql & " (contatti.IdStato >1)"
        ' These lines append instead of prepending. The NOT applies to the whole bracketed OR
        ' list, so every listed type is excluded.
        Ssql = Ssql & vbCrLf & " AND NOT("
        Ssql = Ssql & vbCrLf & " idtipoanagrafica = 6  "
        ' When V_vellalor is set, contacts of type 20 are excluded as well as type 6.
        If V_vellalor Then Ssql = Ssql & vbCrLf & " or idtipoanagrafica = 20  "
        Ssql = Ssql & vbCrLf & ")"
        Ssql = vbCrLf & Ssql & " AND (P.NumeroTransazione = c.NumeroTransazione)"
        Ssql = vbCrLf & Ssql & " AND (P.IdSede = c.IdSede )"
        Ssql = vbCrLf & Ssql & " ))"
        Ssql = vbCrLf & Ssql & " )"
        Ssql = vbCrLf & Ssql & " )"
        StringaLocoEuroONG = Ssql
    End Function
    ''' <summary>
    ''' Admits a transaction when any of its legs points to a contact with IdStato above 1 whose
    ''' type is not excluded. There is no project, Loco or date filter here; the caller adds the
    ''' date bound.
    ''' </summary>
    Public Function StringaFornitoriLocoEuro() As String
        If IsNothing.IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        Ssql = vbCrLf & " FROM "
        Ssql = vbCrLf & Ssql & " " & NomeContabilità & " AS P"
        Ssql = vbCrLf & Ssql & " where "
        Ssql = vbCrLf & Ssql & " ( "
        Ssql = vbCrLf & Ssql & "EXISTS"
        Ssql = vbCrLf & Ssql & " ("
        Ssql = vbCrLf & Ssql & " SELECT  c.NumeroTransazione FROM  " & NomeContabilità & " AS C "
        Ssql = vbCrLf & Ssql & " INNER JOIN  contatti "
        Ssql = vbCrLf & Ssql & " ON C.IDcontatto = contatti.IDcontatto"
        Ssql = vbCrLf & Ssql & " where "
        Ssql = vbCrLf & Ssql & " (C.idcontatto >0 )"
        Ssql = vbCrLf & Ssql & " And"
        Ssql = vbCrLf & Ssql & " (contatti.IdStato >1)"
        Ssql = Ssql & vbCrLf & " AND NOT("
        Ssql = Ssql & vbCrLf & " idtipoanagrafica = 6  "
        If V_vellalor Then Ssql = Ssql & vbCrLf & " or idtipoanagrafica = 20  "
        Ssql = Ssql & vbCrLf & ")"
        Ssql = vbCrLf & Ssql & " AND ( P.NumeroTransazione = c.NumeroTransazione)"
        Ssql = vbCrLf & Ssql & " AND ( P.IdSede = c.IdSede )"
        Ssql = vbCrLf & Ssql & " ))"

        StringaFornitoriLocoEuro = Ssql
    End Function
    ''' <summary>
    ''' Admits a transaction that has a mastro 2–3 leg where idsedeamm equals idsedecompetenza, no
    ''' C.IV.%.2 leg in mastro 3, and no leg with idcontatto above 1.
    ''' </summary>
    Public Function StringaAltriLocoEuro() As String
        If IsNothing.IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        Ssql = vbCrLf & " FROM "
        Ssql = vbCrLf & Ssql & " " & NomeContabilità & " AS P"
        Ssql = vbCrLf & Ssql & " where "
        Ssql = vbCrLf & Ssql & " ( EXISTS"
        Ssql = vbCrLf & Ssql & " ("
        Ssql = vbCrLf & Ssql & " SELECT  c.NumeroTransazione FROM  " & NomeContabilità & " AS C "
        Ssql = vbCrLf & Ssql & " INNER JOIN conti ON C.IDConto = conti.IdConto"
        Ssql = vbCrLf & Ssql & " where "
        Ssql = vbCrLf & Ssql & "("
        Ssql = vbCrLf & Ssql & "  (idsedeamm= idsedecompetenza)"
        Ssql = vbCrLf & Ssql & " AND (IDMastro between 2 and 3)"
        Ssql = vbCrLf & Ssql & " AND ( P.NumeroTransazione = c.NumeroTransazione)"
        Ssql = vbCrLf & Ssql & " AND ( P.IdSede = c.IdSede )"
        Ssql = vbCrLf & Ssql & ")"

        Ssql = vbCrLf & Ssql & " ))"
        Ssql = vbCrLf & Ssql & " and ( NOT EXISTS ("
        Ssql = vbCrLf & Ssql & " SELECT  c.NumeroTransazione FROM  " & NomeContabilità & " AS C "
        Ssql = vbCrLf & Ssql & " INNER JOIN conti ON C.IDConto = conti.IdConto"
        Ssql = vbCrLf & Ssql & " where "
        Ssql = vbCrLf & Ssql & "("
        Ssql = vbCrLf & Ssql & " (IdGruppi like N'C.IV.%.2') AND (IDMastro = 3)"

        Ssql = vbCrLf & Ssql & " AND ( P.NumeroTransazione = c.NumeroTransazione)"
        Ssql = vbCrLf & Ssql & " AND ( P.IdSede = c.IdSede )"
        Ssql = vbCrLf & Ssql & ")"
        Ssql = vbCrLf & Ssql & " ))"
        Ssql = vbCrLf & Ssql & "and "

        Ssql = vbCrLf & Ssql & " (  NOT EXISTS"
        Ssql = vbCrLf & Ssql & " ("
        Ssql = vbCrLf & Ssql & " SELECT  c.NumeroTransazione FROM  " & NomeContabilità & " AS C "
        Ssql = vbCrLf & Ssql & " where "
        ' The bound here is above 1, while the supplier builders use above 0. A leg with
        ' idcontatto = 1 therefore does not rule a transaction out here.
        Ssql = vbCrLf & Ssql & " (C.idcontatto >1 )"
        Ssql = vbCrLf & Ssql & " AND ( P.NumeroTransazione = c.NumeroTransazione)"
        Ssql = vbCrLf & Ssql & " AND ( P.IdSede = c.IdSede )"
        Ssql = vbCrLf & Ssql & " ))"
        StringaAltriLocoEuro = Ssql
    End Function


    ''' <summary>
    ''' Keeps only ledger rows that are themselves linked to a contact with IdStato above 1, on
    ''' projects above 10000001, and whose transaction also has a C.IV.%.2 leg in mastro 3. The text
    ''' starts with " FROM " and no line break, so the caller's SELECT list must end where a space
    ''' is enough to separate it.
    ''' </summary>
    Public Function StringaPagatiLocoFornitoriEuro() As String
        If IsNothing.IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        Ssql = " FROM "
        Ssql = Ssql & vbCrLf & " " & NomeContabilità & " AS P"
        Ssql = Ssql & vbCrLf & " inner join contatti on contatti.idcontatto =  P.idcontatto"
        ' The project threshold on idprogettorendiconto matches the one in StringaLocoExpSalEuro.
        Ssql = Ssql & vbCrLf & " where  P.idcontatto >0 and contatti.idstato > 1 and  idprogettorendiconto >10000001"
        Ssql = Ssql & vbCrLf & " and  (  EXISTS ("
        Ssql = Ssql & vbCrLf & "     SELECT  c.idconto FROM  " & NomeContabilità & " AS C "
        Ssql = Ssql & vbCrLf & "     INNER JOIN conti ON c.IDConto = conti.IdConto"
        Ssql = Ssql & vbCrLf & "     left JOIN contatti "
        Ssql = Ssql & vbCrLf & "     ON C.IDcontatto = contatti.IDcontatto"
        ' IdGruppi and idmastro are meant to come from conti. contatti is left-joined in this
        ' subquery, so C legs with no contact still count.
        Ssql = Ssql & vbCrLf & "     where (((IdGruppi Like N'C.IV.%.2') AND (idmastro = 3))  )"

        Ssql = Ssql & vbCrLf & "     and  "
        Ssql = Ssql & vbCrLf & "     ( P.NumeroTransazione = c.NumeroTransazione"
        Ssql = Ssql & vbCrLf & "     AND  P.IdSede = c.IdSede )"
        Ssql = Ssql & vbCrLf & "     ))"

        StringaPagatiLocoFornitoriEuro = Ssql

    End Function

    ''' <summary>
    ''' Uses the same filter as StringaPagatiLocoFornitoriEuro except that it requires
    ''' contatti.idstato = 1. Between them, the two fragments split contacts by state: exactly 1
    ''' here, above 1 there.
    ''' </summary>
    Public Function StringaLocoExpSalEuro() As String
        If IsNothing.IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        Ssql = " FROM "
        Ssql = Ssql & vbCrLf & " " & NomeContabilità & " AS P"
        Ssql = Ssql & vbCrLf & " inner join contatti on contatti.idcontatto =  P.idcontatto"
        Ssql = Ssql & vbCrLf & " where "
        ' The inner join to contatti plus idcontatto > 0 means rows with no contact never qualify,
        ' whatever the rest of the transaction holds.
        Ssql = Ssql & vbCrLf & "  ( P.idcontatto >0 and contatti.idstato = 1 and idprogettorendiconto > 10000001)"
        Ssql = Ssql & vbCrLf & " and "
        Ssql = Ssql & vbCrLf & " ( "
        Ssql = Ssql & vbCrLf & " EXISTS"
        Ssql = Ssql & vbCrLf & " ("
        Ssql = Ssql & vbCrLf & " SELECT  c.idconto FROM  " & NomeContabilità & " AS C "
        Ssql = Ssql & vbCrLf & " INNER JOIN conti ON c.IDConto = conti.IdConto"
        Ssql = Ssql & vbCrLf & " left JOIN contatti "
        Ssql = Ssql & vbCrLf & " ON C.IDcontatto = contatti.IDcontatto"

        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " ((IdGruppi Like N'C.IV.%.2') AND (idmastro = 3)) "
        Ssql = Ssql & vbCrLf & " and  "
        Ssql = Ssql & vbCrLf & " ("
        Ssql = Ssql & vbCrLf & "  P.NumeroTransazione = c.NumeroTransazione"

        Ssql = Ssql & vbCrLf & " AND  P.IdSede = c.IdSede "
        Ssql = Ssql & vbCrLf & ")"
        Ssql = Ssql & vbCrLf & " ))"

        StringaLocoExpSalEuro = Ssql
    End Function

End Module
