' Builds a balance-sheet working table, StampaBilLocale, through the connection cn, fills it from
' the ledger table named by NomeContabilità, and exports it to Excel with nested subtotals.
' CreaTabellaBilanci recreates the table. One of the three Carica procedures then appends grouped
' balances with INSERT ... SELECT statements: the FROM clause comes from an F_ builder and the
' WHERE clause is driven by the same filter parameters. That procedure next adds zero rows through
' CaricaBancheNonMov, patches Mastro and sometimes CD and IdMacro, and recreates the view
' EstrazioneBilancioProgetto. The Esporta procedures write a header row, pass a query to
' ExportRsetInXls and group the sheet with Excel Subtotal. The loaders only append, so rows pile
' up until CreaTabellaBilanci runs again.
Imports ADODB
Imports Excel = Microsoft.Office.Interop.Excel

Module ProcedureBilanci
    ''' <summary>
    ''' Drops and recreates StampaBilLocale with no rows, so the next loader starts clean.
    ''' CaricaBancheNonMov's NOT EXISTS test looks at the whole table, so this reset is what keeps
    ''' earlier runs from suppressing its zero rows. It writes the shared sql variable rather than a
    ''' local one, so afterwards sql holds the CREATE text.
    ''' </summary>
    Public Sub CreaTabellaBilanci()
        ' DROP TABLE fails when the table does not exist yet, for example on a new database;
        ' Resume Next ignores that so execution still reaches CREATE.
        On Error Resume Next
        sql = "DROP TABLE StampaBilLocale "
        cn.Execute(sql)
        ' From here on, a failure shows the error text, saves the statement through
        ' SalvaInTxtComando and resumes after the failing line. A failed CREATE therefore falls
        ' through to Exit Sub with no table, and the loaders' inserts then fail inside their own
        ' handlers.
        On Error GoTo errprinc
        sql = "CREATE TABLE StampaBilLocale ("
        ' ID is an IDENTITY column, so rows are numbered in insertion order. No loader lists it in
        ' its INSERT column list.
        sql = sql & vbCrLf & "           ID  int IDENTITY(1,1) NOT NULL"
        sql = sql & vbCrLf & "           ,IsoValuta  nvarchar(4) NULL"
        sql = sql & vbCrLf & "           ,Inizio  nvarchar(10) NULL"
        sql = sql & vbCrLf & "           ,Fine  nvarchar(10) NULL"
        sql = sql & vbCrLf & "           ,Area  nvarchar(100) NULL"
        sql = sql & vbCrLf & "           ,Sede  nvarchar(50) NULL"
        sql = sql & vbCrLf & "           ,Progetto  nvarchar(30) NULL"
        sql = sql & vbCrLf & "           ,Donor  nvarchar(20) NULL"
        sql = sql & vbCrLf & "           ,Stato  nvarchar(255) NULL"
        ' The loaders fill Ordine from OrdineBilancio.Ordine and Ordine1 from
        ' OrdineBilancio.IdMacro. The views built by CaricaValoriBilanci and
        ' CaricaValoriBilanciNoArea expose Ordine1 under the name IDMacro.
        sql = sql & vbCrLf & "           ,Ordine  int NULL"
        sql = sql & vbCrLf & "           ,Ordine1  int NULL"
        ' IDMacro receives OrdineBilancio.IDMacroContiCoge, not OrdineBilancio.IdMacro. The Mastro
        ' updates match this value against GruppiCogeRiclCee.IDMacroContiCoge.
        sql = sql & vbCrLf & "           ,IDMacro  int NULL"
        sql = sql & vbCrLf & "           ,IdGruppi  nvarchar(25) NULL"
        sql = sql & vbCrLf & "           ,Natura  nvarchar(50) NULL"
        ' CDir is the only NOT NULL column besides ID. It defaults to 0, and only
        ' CaricaValoriBilanciNoAreaCD writes it, copying gruppicoge.CDir.
        sql = sql & vbCrLf & "           ,CDir Bit Not NULL Default 0"
        ' No loader's INSERT fills CD except the CD variant. CaricaValoriBilanci and the CD
        ' variant later turn NULL values here into an empty string; CaricaValoriBilanciNoArea
        ' leaves them NULL.
        sql = sql & vbCrLf & "           ,CD  nvarchar(15) NULL"
        sql = sql & vbCrLf & "           ,IdGruppoC  nvarchar(8) NULL"
        sql = sql & vbCrLf & "           ,Mastro  nvarchar(255) NULL"
        sql = sql & vbCrLf & "           ,Conto  nvarchar(255) NULL"
        sql = sql & vbCrLf & "           ,Gruppi  nvarchar(50) NULL"
        sql = sql & vbCrLf & "           ,Sottogruppi  nvarchar(50) NULL"
        sql = sql & vbCrLf & "           ,category  nvarchar(5) NULL"
        sql = sql & vbCrLf & "           ,Number  int NULL"
        sql = sql & vbCrLf & "           ,contoreport  nvarchar(20) NULL"
        sql = sql & vbCrLf & "           ,Dettagli  nvarchar(50) NULL"
        sql = sql & vbCrLf & "           ,Curr  nvarchar(5) NULL"
        ' Valuta holds the transaction-currency sum and Saldo the euro sum, each cast to two
        ' decimals. Every INSERT in this module writes 0 to SaldoCurr and to the four Loco
        ' columns.
        sql = sql & vbCrLf & "           ,Valuta  decimal(18,2) NULL"
        sql = sql & vbCrLf & "           ,Saldo  decimal(18,2) NULL"
        sql = sql & vbCrLf & "           ,SaldoCurr  decimal(18,2) NULL"
        sql = sql & vbCrLf & "           ,ValutaLoco  decimal(18,2) NULL"
        sql = sql & vbCrLf & "           ,SaldoLoco  decimal(18,2) NULL"
        sql = sql & vbCrLf & "           ,ValutaBilLoco  decimal(18,2) NULL"
        sql = sql & vbCrLf & "           ,SaldoBilLoco  decimal(18,2) NULL"
        sql = sql & vbCrLf & "           ,IdGruppo  int NULL"
        sql = sql & vbCrLf & "           ,IdSedeCompetenza  int NULL"
        sql = sql & vbCrLf & "           ,IdValuta  int NULL"
        ' IdDonor is text. Each loader writes either the quoted C_Donor value or an empty string,
        ' never a joined donor id.
        sql = sql & vbCrLf & "           ,IdDonor  nvarchar(50) NULL"
        sql = sql & vbCrLf & "           ,IdProgettorendiconto  int NULL"
        sql = sql & vbCrLf & "           ,IdStato  int NULL"
        ' IdAreaBil ends up as one of four things: 0 when areas are not reported, the chosen
        ' VariabiliComuni.Id_Area written as a literal, or the area joined for that row. A NULL
        ' comes from a LEFT JOIN to the area tables that found no match, and the area exports show
        ' such rows as area 7.
        sql = sql & vbCrLf & "           ,IdAreaBil  int NULL"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)
        Exit Sub
errprinc:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub
    ''' <summary>
    ''' Appends three grouped passes to StampaBilLocale. The first takes mastro 1 and 4 movements on
    ''' projects above 10000001, with areas from AreaBilProgetti. The second takes mastro 1 and 4
    ''' movements on project 10000001 or on accounts mapped to area 4 or 5, with areas from
    ''' AreaBilOng. The third takes mastri 2, 3 and above 4 from a start that can precede DataIni.
    ''' Each pass yields one row per balance line, and also per currency when Vero is True and per
    ''' area when AreaBil is True.
    ''' </summary>
    Public Sub CaricaValoriBilanci(ByVal IsoValuta As String,
                                   ByVal DataIni As String,
                                   ByVal DataFin As String,
                                   ByVal Vero As Boolean,
                                   ByVal Check3 As Boolean,
                                   ByVal Check7 As Boolean,
                                   ByVal C_stato As Double,
                                   ByVal C_Progetto As Double,
                                   ByVal C_sede As Double,
                                   ByVal C_Donor As Double,
                                   ByVal C_Coord As Double,
                                   ByVal AreaBil As Boolean)
        ' This local sql hides the shared variable, which stays untouched. The string is reset at
        ' each INSERT, and each cn.Execute sends only the text built since that reset.
        Dim sql As String
        ' The column list is positional, so the SELECT below must yield 31 values in this order.
        ' Ordine1 takes OrdineBilancio.IdMacro, IDMacro takes IDMacroContiCoge, and five trailing
        ' zeros fill SaldoCurr through SaldoBilLoco. Adding a column therefore means editing both
        ' lists in step.
        sql = "INSERT INTO StampaBilLocale ("
        sql = sql & vbCrLf & "IsoValuta  "
        sql = sql & vbCrLf & ",Inizio  "
        sql = sql & vbCrLf & ",Fine  "
        sql = sql & vbCrLf & ",IdAreaBil   "
        sql = sql & vbCrLf & ",Ordine   "
        sql = sql & vbCrLf & ",Ordine1   "
        sql = sql & vbCrLf & ",IDMacro   "
        sql = sql & vbCrLf & ",IdGruppi  "
        sql = sql & vbCrLf & ",Natura  "
        sql = sql & vbCrLf & ",Conto  "
        sql = sql & vbCrLf & ",IdGruppoC  "
        sql = sql & vbCrLf & ",Gruppi  "
        sql = sql & vbCrLf & ",Sottogruppi  "
        sql = sql & vbCrLf & ",category  "
        sql = sql & vbCrLf & ",Number   "
        sql = sql & vbCrLf & ",contoreport  "
        sql = sql & vbCrLf & ",Dettagli  "
        sql = sql & vbCrLf & ",IdGruppo   "
        sql = sql & vbCrLf & ",Curr   "
        sql = sql & vbCrLf & ",Valuta   "
        sql = sql & vbCrLf & ",Saldo   "
        sql = sql & vbCrLf & ",IdValuta   "
        sql = sql & vbCrLf & ",IdSedeCompetenza   "
        sql = sql & vbCrLf & ",IdDonor  "
        sql = sql & vbCrLf & ",IdStato   "
        sql = sql & vbCrLf & ",IdProgettorendiconto   "
        sql = sql & vbCrLf & ",SaldoCurr   "
        sql = sql & vbCrLf & ",ValutaLoco   "
        sql = sql & vbCrLf & ",SaldoLoco   "
        sql = sql & vbCrLf & ",ValutaBilLoco   "
        sql = sql & vbCrLf & ",SaldoBilLoco   "
        sql = sql & vbCrLf & ")  "
        sql = sql & vbCrLf & " SELECT "
        ' Single quotes are doubled so a quote inside the value stays within the SQL literal. The
        ' currency code and the two date strings are copied unchanged onto every inserted row.
        sql = sql & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta "
        sql = sql & vbCrLf & ", '" & Replace(DataIni, "'", "''") & "' as Inizio "
        sql = sql & vbCrLf & ", '" & Replace(DataFin, "'", "''") & "' as Fine "
        ' With AreaBil True the area comes from the LEFT JOIN to AreaBilProgetti, and it is NULL
        ' for projects that have no area row. With AreaBil False every row gets the literal 0,
        ' which needs no GROUP BY entry.
        If AreaBil = True Then
            sql = sql & vbCrLf & ", AreaBilProgetti.IdAreaBil "
        Else
            sql = sql & vbCrLf & ", 0 "
        End If
        ' These three OrdineBilancio columns land in Ordine, Ordine1 and IDMacro in that order.
        ' The Mastro updates later join on IDMacro, so that column must keep receiving
        ' IDMacroContiCoge.
        sql = sql & vbCrLf & ", OrdineBilancio.Ordine "
        sql = sql & vbCrLf & ", OrdineBilancio.IdMacro "
        sql = sql & vbCrLf & ", OrdineBilancio.IDMacroContiCoge "
        sql = sql & vbCrLf & ", gruppicoge.IdGruppi "
        sql = sql & vbCrLf & ", OrdineBilancio.Natura "
        sql = sql & vbCrLf & ", GruppiCogeRiclCee.conto"
        sql = sql & vbCrLf & ", GruppiCogeRiclCee.IdGruppoC"
        sql = sql & vbCrLf & ", gruppicoge.Gruppi "
        sql = sql & vbCrLf & ", gruppicoge.Sottogruppi "
        sql = sql & vbCrLf & ", gruppicoge.category "
        sql = sql & vbCrLf & ", gruppicoge.Number "
        ' BudgetItem is stored in contoreport. Every export sorts on it after IdGruppi.
        sql = sql & vbCrLf & ", gruppicoge.BudgetItem as ContoReport "
        sql = sql & vbCrLf & ", gruppicoge.Dettagli AS Dettagli "
        sql = sql & vbCrLf & ", gruppicoge.IdGruppo "
        ' Vero selects per-currency output: Curr takes V.Descrizione and Valuta the sum in
        ' transaction currency, and both V.Descrizione and P.idValuta are grouped. Without Vero,
        ' Curr is '', Valuta and IdValuta are 0, and all currencies of a balance line merge into
        ' one euro row.
        If Vero = True Then
            sql = sql & vbCrLf & ", V.Descrizione "
            sql = sql & vbCrLf & ", cast(Sum(importoDepositi-importoprelievi) AS decimal(18, 2)) As Valuta "
        Else
            sql = sql & vbCrLf & ", '' as Curr   "
            sql = sql & vbCrLf & ", 0"
        End If
        ' Saldo sums euro deposits minus withdrawals and rounds to two decimals. For example,
        ' deposits of 150.255 and withdrawals of 50 give 100.255, stored as 100.26. The HAVING
        ' test below uses the same sum before rounding.
        sql = sql & vbCrLf & ", cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "
        If Vero = True Then
            sql = sql & vbCrLf & ", P.idValuta "
        Else
            sql = sql & vbCrLf & ", 0"
        End If
        ' The sede column records which filter was applied, not each transaction's own sede.
        ' C_sede takes precedence, then C_Coord, otherwise 0. The value is a constant, so it has
        ' no GROUP BY entry.
        If IsNt(C_sede) = False Then
            sql = sql & vbCrLf & ", " & C_sede & " as idSedeCompetenza"
        Else
            If IsNt(C_Coord) = False Then
                sql = sql & vbCrLf & ", " & C_Coord & " as idSedeCompetenza"
            Else
                sql = sql & vbCrLf & ", 0"
            End If
        End If
        ' Donor, state and project are also copied from the filter values rather than from the
        ' data. C_Donor and C_Progetto are quoted, and SQL Server converts the quoted project
        ' number when it is stored in the int column IdProgettorendiconto.
        If IsNt(C_Donor) = False Then
            sql = sql & vbCrLf & ", '" & C_Donor & "' as Donor"
        Else
            sql = sql & vbCrLf & ", ''"
        End If
        If IsNt(C_stato) = False Then
            sql = sql & vbCrLf & ", " & C_stato & " as IdStato"
        Else
            sql = sql & vbCrLf & ", 0"
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & ", '" & C_Progetto & "' as IdProg"
        Else
            sql = sql & vbCrLf & ", 0"
        End If
        ' These five zeros fill SaldoCurr, ValutaLoco, SaldoLoco, ValutaBilLoco and SaldoBilLoco.
        ' No later statement in this module updates them.
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        ' F_AreaBilProg supplies the FROM clause: the ledger as P, conti, OrdineBilancio,
        ' gruppicoge, progetti, AreaBilProgetti and AreeBilanci, plus V and AreeGeografiche on
        ' demand. The WHERE and GROUP BY below refer to those exact names.
        sql = sql & vbCrLf & F_AreaBilProg(C_Coord, Vero)
        ' The LEFT JOIN keeps groups that have no CEE reclassification, leaving their Conto and
        ' IdGruppoC NULL. A NULL IdGruppoC can match neither Mastro update, so Mastro stays NULL
        ' for those rows.
        sql = sql & vbCrLf & "       LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        sql = sql & vbCrLf & " WHERE "
        ' The first and second passes never select the same transaction. Project 10000001 fails
        ' the greater-than test here, and accounts mapped to area 4 or 5 are removed by the NOT
        ' EXISTS below. Mastro 1 and 4 lines on lower project numbers, or with no project, are
        ' read by neither pass unless their account has such a mapping.
        sql = sql & vbCrLf & " (conti.idmastro = 1 or conti.idmastro = 4) and  "
        sql = sql & vbCrLf & "(P.idprogettorendiconto > 10000001) and "
        sql = sql & vbCrLf & " P.DataTransazione Between "
        ' The text StringaData returns is pasted directly after Between and And, so it must form a
        ' complete SQL date expression. BETWEEN includes both ends of the range.
        sql = sql & StringaData(DataIni)
        sql = sql & vbCrLf & "And "
        sql = sql & StringaData(DataFin)
        sql = sql & vbCrLf & " and not ( EXISTS"
        sql = sql & vbCrLf & " (SELECT  idconto FROM  AreaBilOng ABO "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " ABO.idconto = P.IdConto"
        sql = sql & vbCrLf & " and (ABO.idAreaBil = 4 or ABO.idAreaBil = 5)"
        sql = sql & vbCrLf & " ))  "
        ' The handler is armed only here, after the SELECT list and FROM clause are built, so an
        ' exception raised earlier in this sub goes back to the caller. From here on, failures are
        ' reported and execution resumes at the next statement.
        On Error GoTo errprinc
        ' With Check3 True, only transactions that have a line on the account returned by
        ' Id_contoApertura in the same sede are kept. With Check3 False, transactions that have a
        ' line on either closing account are dropped. The match uses NumeroTransazione together
        ' with idsede, so equal transaction numbers in different sedi stay separate.
        If Check3 = True Then
            sql = sql & vbCrLf & " and ( EXISTS"
            ' NomeContabilità is pasted in as a table name, the same table the FROM clause aliases
            ' as P. The alias B lets the subquery look at the other lines of the transaction being
            ' tested.
            sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = P.idsede"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & " )))  "
        Else
            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = P.idsede"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " )))  "
        End If
        ' The project filter compares idprogettorendiconto with C_Progetto unquoted, although the
        ' SELECT list above writes the same value quoted.
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            sql = sql & vbCrLf & "   )"
        End If
        ' With C_sede set, Check7 True switches the match from the sede of competence to the
        ' administrative sede. Whether Escluso is True or False, the other branch compares
        ' idsedecompetenza in the same way.
        If IsNt(C_sede) = False Then
            If Check7 = True Then
                sql = sql & vbCrLf & " and  ("
                sql = sql & vbCrLf & " P.idsedeamm= " & C_sede
                sql = sql & vbCrLf & "   )"
            Else
                If Escluso = True Then
                    sql = sql & vbCrLf & " and ("
                    sql = sql & vbCrLf & " P.idsedecompetenza= " & C_sede
                    sql = sql & vbCrLf & "   )"
                Else
                    sql = sql & vbCrLf & " and ("
                    sql = sql & vbCrLf & " P.idsedecompetenza= " & C_sede
                    sql = sql & vbCrLf & "   )"
                End If
            End If
        Else
            ' Without C_sede, a coordination sede matches a transaction in three ways: through its
            ' competence sede, through its administrative sede, or through the IdSedePrincipale of
            ' the administrative sede's AreeGeografiche row. AreeGeografiche is in scope only
            ' because the F_ builders join it under the same IsNt(C_Coord) test, so the two tests
            ' must change together.
            If IsNt(C_Coord) = False Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Coord
                sql = sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                sql = sql & vbCrLf & "  Or "
                sql = sql & vbCrLf & " P.idsedeamm= " & C_Coord
                sql = sql & vbCrLf & "   )"
            End If
        End If
        ' Keeps only projects that AreaBilProgetti lists under the chosen area. The subquery names
        ' its own table, so it does not depend on the joins in the FROM clause.
        ' The joined AreaBilProgetti row is then limited to one per transaction: the chosen area,
        ' or the lowest listed area when areas are not reported.
        If IsNt(VariabiliComuni.Id_Area) = False Then
            sql = sql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            sql = sql & vbCrLf & " where IdAreaBil =" & VariabiliComuni.Id_Area
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql = sql & vbCrLf & "  ) "
            sql = sql & vbCrLf & " and AreaBilProgetti.IdAreaBil =" & VariabiliComuni.Id_Area
        ElseIf AreaBil = False Then
            sql = sql & vbCrLf & " and (AreaBilProgetti.IdAreaBil IS NULL OR AreaBilProgetti.IdAreaBil = "
            sql = sql & vbCrLf & " (Select Min(A2.IdAreaBil) from AreaBilProgetti A2 where A2.Idprogetto = P.idprogettorendiconto))"
        End If
        ' The state filter passes when either the competence sede or the administrative sede of
        ' the transaction is listed in elencosedi under C_stato.
        If IsNt(C_stato) = False Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & "   (SELECT  idstato FROM  elencosedi ES  "
            sql = sql & vbCrLf & "    WHERE"
            sql = sql & vbCrLf & "       (Es.idsede = P.idsedecompetenza"
            sql = sql & vbCrLf & "          or es.idsede = P.idsedeamm)"
            sql = sql & vbCrLf & "       and ("
            sql = sql & vbCrLf & "        ES.idstato = " & C_stato
            sql = sql & vbCrLf & "   )))  "
        End If
        ' The donor filter compares the finanziatore name of the transaction's project with the
        ' text of C_Donor using LIKE. Transactions whose project has no matching donor row are
        ' dropped.
        If IsNt(C_Donor) = False Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            sql = sql & vbCrLf & "    WHERE"
            sql = sql & vbCrLf & "       (PR.id= P.idprogettorendiconto)"
            sql = sql & vbCrLf & "       and ("
            sql = sql & vbCrLf & "        FN.finanziatore like '" & C_Donor & "'"
            sql = sql & vbCrLf & "   )))  "
        End If
        ' The GROUP BY lists every non-aggregated SELECT column except the constants. The result
        ' is one row per balance line, split further by currency and area when those options are
        ' on.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " OrdineBilancio.Ordine "
        sql = sql & vbCrLf & ", OrdineBilancio.IdMacro "
        sql = sql & vbCrLf & ", OrdineBilancio.IDMacroContiCoge "
        sql = sql & vbCrLf & ", gruppicoge.IdGruppi "
        sql = sql & vbCrLf & ", OrdineBilancio.Natura "
        sql = sql & vbCrLf & ", GruppiCogeRiclCee.conto"
        sql = sql & vbCrLf & ", GruppiCogeRiclCee.IdGruppoC"
        sql = sql & vbCrLf & ", gruppicoge.Gruppi "
        sql = sql & vbCrLf & ", gruppicoge.Sottogruppi "
        sql = sql & vbCrLf & ", gruppicoge.category  "
        sql = sql & vbCrLf & ", gruppicoge.Number "
        sql = sql & vbCrLf & ", gruppicoge.BudgetItem  "
        sql = sql & vbCrLf & ", gruppicoge.Dettagli "
        sql = sql & vbCrLf & ", gruppicoge.IdGruppo "
        ' With Vero, V.Descrizione and P.idValuta are grouped, so each currency of a balance line
        ' becomes its own row. Without Vero, those columns are not selected and need no entry
        ' here.
        If Vero = True Then
            sql = sql & vbCrLf & ", V.Descrizione "
            sql = sql & vbCrLf & ", P.idValuta "
        End If
        ' The area column is grouped whenever AreaBil is True.
        ' The SELECT adds AreaBilProgetti.IdAreaBil whenever AreaBil is True.
        If IsNt(VariabiliComuni.Id_Area) = False And AreaBil = False Then
        Else
            If AreaBil = True Then
                sql = sql & vbCrLf & ", AreaBilProgetti.IdAreaBil "
            End If
        End If
        sql = sql & vbCrLf & " HAVING  "
        ' Groups whose euro net is exactly zero are not inserted, even when their
        ' transaction-currency sum is not zero. For example, 100 deposited and 100 withdrawn in
        ' euro leave no row.
        sql = sql & vbCrLf & " (Sum(Eurodepositi-EuroPrelievi) <>0) "
        ' The first pass runs here. If it fails, the handler logs the text and resumes with the
        ' second pass, so the table can end up holding only the later passes.
        cn.Execute(sql)
        ' The second pass uses the same 31-column list and SELECT shape as the first, but its area
        ' joins come from F_AreaBilONG, keyed on the account through AreaBilOng instead of on the
        ' project.
        sql = "INSERT INTO StampaBilLocale ("
        sql = sql & vbCrLf & "IsoValuta  "
        sql = sql & vbCrLf & ",Inizio  "
        sql = sql & vbCrLf & ",Fine  "
        sql = sql & vbCrLf & ",IdAreaBil   "
        sql = sql & vbCrLf & ",Ordine   "
        sql = sql & vbCrLf & ",Ordine1   "
        sql = sql & vbCrLf & ",IDMacro   "
        sql = sql & vbCrLf & ",IdGruppi  "
        sql = sql & vbCrLf & ",Natura  "
        sql = sql & vbCrLf & ",Conto  "
        sql = sql & vbCrLf & ",IdGruppoC  "
        sql = sql & vbCrLf & ",Gruppi  "
        sql = sql & vbCrLf & ",Sottogruppi  "
        sql = sql & vbCrLf & ",category  "
        sql = sql & vbCrLf & ",Number   "
        sql = sql & vbCrLf & ",contoreport  "
        sql = sql & vbCrLf & ",Dettagli  "
        sql = sql & vbCrLf & ",IdGruppo   "
        sql = sql & vbCrLf & ",Curr   "
        sql = sql & vbCrLf & ",Valuta   "
        sql = sql & vbCrLf & ",Saldo   "
        sql = sql & vbCrLf & ",IdValuta   "
        sql = sql & vbCrLf & ",IdSedeCompetenza   "
        sql = sql & vbCrLf & ",IdDonor  "
        sql = sql & vbCrLf & ",IdStato   "
        sql = sql & vbCrLf & ",IdProgettorendiconto   "
        sql = sql & vbCrLf & ",SaldoCurr   "
        sql = sql & vbCrLf & ",ValutaLoco   "
        sql = sql & vbCrLf & ",SaldoLoco   "
        sql = sql & vbCrLf & ",ValutaBilLoco   "
        sql = sql & vbCrLf & ",SaldoBilLoco   "
        sql = sql & vbCrLf & ")  "
        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta "
        sql = sql & vbCrLf & ", '" & Replace(DataIni, "'", "''") & "' as Inizio "
        sql = sql & vbCrLf & ", '" & Replace(DataFin, "'", "''") & "' as Fine "
        ' The area here is AreeBilanci.IdAreaBil, reached through the account's AreaBilOng row. A
        ' chosen VariabiliComuni.Id_Area is only tested by the EXISTS further down and is never
        ' written into this column.
        If AreaBil = True Then
            sql = sql & vbCrLf & ", AreeBilanci.IdAreaBil "
        Else
            sql = sql & vbCrLf & ", 0 "
        End If
        sql = sql & vbCrLf & ", OrdineBilancio.Ordine "
        sql = sql & vbCrLf & ", OrdineBilancio.IdMacro "
        sql = sql & vbCrLf & ", OrdineBilancio.IDMacroContiCoge "
        sql = sql & vbCrLf & ", gruppicoge.IdGruppi "
        sql = sql & vbCrLf & ", OrdineBilancio.Natura "
        sql = sql & vbCrLf & ", GruppiCogeRiclCee.conto"
        sql = sql & vbCrLf & ", GruppiCogeRiclCee.IdGruppoC"
        sql = sql & vbCrLf & ", gruppicoge.Gruppi "
        sql = sql & vbCrLf & ", gruppicoge.Sottogruppi "
        sql = sql & vbCrLf & ", gruppicoge.category "
        sql = sql & vbCrLf & ", gruppicoge.Number "
        sql = sql & vbCrLf & ", gruppicoge.BudgetItem as ContoReport "
        sql = sql & vbCrLf & ", gruppicoge.Dettagli AS Dettagli "
        sql = sql & vbCrLf & ", gruppicoge.IdGruppo "
        If Vero = True Then
            sql = sql & vbCrLf & ", V.Descrizione "
            sql = sql & vbCrLf & ", cast(Sum(importoDepositi-importoprelievi) AS decimal(18, 2)) As Valuta "
        Else
            sql = sql & vbCrLf & ",''    "
            sql = sql & vbCrLf & ", 0"
        End If
        sql = sql & vbCrLf & ", cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "
        If Vero = True Then
            sql = sql & vbCrLf & ", P.idValuta "
        Else
            sql = sql & vbCrLf & ", 0"
        End If
        If IsNt(C_sede) = False Then
            sql = sql & vbCrLf & ", " & C_sede & " as idSedeCompetenza"
        Else
            If IsNt(C_Coord) = False Then
                sql = sql & vbCrLf & ", " & C_Coord & " as idSedeCompetenza"
            Else
                sql = sql & vbCrLf & ", 0"
            End If
        End If
        If IsNt(C_Donor) = False Then
            sql = sql & vbCrLf & ", '" & C_Donor & "' as Donor"
        Else
            sql = sql & vbCrLf & ", ''"
        End If
        If IsNt(C_stato) = False Then
            sql = sql & vbCrLf & ", " & C_stato & " as IdStato"
        Else
            sql = sql & vbCrLf & ", 0"
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & ", '" & C_Progetto & "' as IdProg"
        Else
            sql = sql & vbCrLf & ", 0"
        End If
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        ' F_AreaBilONG joins AreaBilOng on P.IDConto, so an account with several AreaBilOng rows
        ' repeats each of its transactions once per row. With AreaBil False those copies add into
        ' one larger sum; with AreaBil True each area row carries the full amount.
        sql = sql & vbCrLf & F_AreaBilONG(C_Coord, Vero)
        sql = sql & vbCrLf & "       LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        sql = sql & vbCrLf & "       GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        ' This is the complement of the first pass's project test. It covers mastro 1 and 4 rows
        ' on project 10000001 exactly, plus any mastro 1 or 4 account listed in AreaBilOng under
        ' area 4 or 5. Its areas come from AreeBilanci through AreaBilOng, not from
        ' AreaBilProgetti.
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " ( "
        sql = sql & vbCrLf & " ((conti.idmastro = 1 or conti.idmastro = 4) and  "
        sql = sql & vbCrLf & " (P.idprogettorendiconto = 10000001) ) "
        ' An account mapped to area 4 or 5 qualifies whatever its project is. Its output area is
        ' therefore its AreaBilOng area, never a project area.
        sql = sql & vbCrLf & " Or ( (conti.idmastro = 1 or conti.idmastro = 4) and EXISTS"
        sql = sql & vbCrLf & " (    SELECT  idconto FROM  AreaBilOng ABO "
        sql = sql & vbCrLf & "      WHERE"
        sql = sql & vbCrLf & "      ABO.idconto = P.IdConto"
        sql = sql & vbCrLf & "      and (ABO.idAreaBil = 4 or ABO.idAreaBil = 5)"
        sql = sql & vbCrLf & "  ))  "
        sql = sql & vbCrLf & " ) and  "
        ' The period is DataIni to DataFin, the same window the first pass uses for mastri 1 and
        ' 4.
        sql = sql & vbCrLf & " P.DataTransazione Between "
        sql = sql & StringaData(DataIni)
        sql = sql & vbCrLf & "And "
        sql = sql & StringaData(DataFin)
        On Error GoTo errprinc
        If Check3 = True Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = P.idsede"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & " )))  "
        Else
            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = P.idsede"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " )))  "
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            sql = sql & vbCrLf & "   )"
        End If
        If IsNt(C_sede) = False Then
            If Check7 = True Then
                sql = sql & vbCrLf & " and  ("
                sql = sql & vbCrLf & " P.idsedeamm= " & C_sede
                sql = sql & vbCrLf & "   )"
            Else
                If Escluso = True Then
                    sql = sql & vbCrLf & " and ("
                    sql = sql & vbCrLf & " P.idsedecompetenza= " & C_sede
                    sql = sql & vbCrLf & "   )"
                Else
                    sql = sql & vbCrLf & " and ("
                    sql = sql & vbCrLf & " P.idsedecompetenza= " & C_sede
                    sql = sql & vbCrLf & "   )"
                End If
            End If
        Else
            If IsNt(C_Coord) = False Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Coord
                sql = sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                sql = sql & vbCrLf & "  Or "
                sql = sql & vbCrLf & " P.idsedeamm= " & C_Coord
                sql = sql & vbCrLf & "   )"
            End If
        End If
        ' Here a chosen area only requires the project to be listed under it in AreaBilProgetti.
        ' AreaBilProgetti is not joined in this pass, so no join row is restricted the way the
        ' first pass does it.
        If IsNt(VariabiliComuni.Id_Area) = False Then
            sql = sql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            sql = sql & vbCrLf & " where IdAreaBil =" & VariabiliComuni.Id_Area
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql = sql & vbCrLf & "  ) "
        End If
        If IsNt(C_stato) = False Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & "   (SELECT  idstato FROM  elencosedi ES  "
            sql = sql & vbCrLf & "    WHERE"
            sql = sql & vbCrLf & "       (Es.idsede = P.idsedecompetenza"
            sql = sql & vbCrLf & "          or es.idsede = P.idsedeamm)"
            sql = sql & vbCrLf & "       and ("
            sql = sql & vbCrLf & "        ES.idstato = " & C_stato
            sql = sql & vbCrLf & "   )))  "
        End If
        If IsNt(C_Donor) = False Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            sql = sql & vbCrLf & "    WHERE"
            sql = sql & vbCrLf & "       (PR.id= P.idprogettorendiconto)"
            sql = sql & vbCrLf & "       and ("
            sql = sql & vbCrLf & "        FN.finanziatore like '" & C_Donor & "'"
            sql = sql & vbCrLf & "   )))  "
        End If
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " OrdineBilancio.Ordine "
        sql = sql & vbCrLf & ", OrdineBilancio.IdMacro "
        sql = sql & vbCrLf & ", OrdineBilancio.IDMacroContiCoge "
        sql = sql & vbCrLf & ", gruppicoge.IdGruppi "
        sql = sql & vbCrLf & ", OrdineBilancio.Natura "
        sql = sql & vbCrLf & ", GruppiCogeRiclCee.conto"
        sql = sql & vbCrLf & ", GruppiCogeRiclCee.IdGruppoC"
        sql = sql & vbCrLf & ", gruppicoge.Gruppi "
        sql = sql & vbCrLf & ", gruppicoge.Sottogruppi "
        sql = sql & vbCrLf & ", gruppicoge.category  "
        sql = sql & vbCrLf & ", gruppicoge.Number "
        sql = sql & vbCrLf & ", gruppicoge.BudgetItem  "
        sql = sql & vbCrLf & ", gruppicoge.Dettagli "
        sql = sql & vbCrLf & ", gruppicoge.IdGruppo "
        If Vero = True Then
            sql = sql & vbCrLf & ", V.Descrizione "
            sql = sql & vbCrLf & ", P.idValuta "
        End If
        ' Area grouping depends on AreaBil alone, matching the SELECT above, which also uses
        ' AreeBilanci.IdAreaBil only when AreaBil is True.
        If AreaBil = True Then
            sql = sql & vbCrLf & ", AreeBilanci.IdAreaBil "
        End If
        sql = sql & vbCrLf & " HAVING  "
        sql = sql & vbCrLf & " (Sum(Eurodepositi-EuroPrelievi) <>0) "
        cn.Execute(sql)
        ' The third pass covers every mastro other than 1 and 4. It reads through F_AreaBilPatr
        ' and uses a window that can start before DataIni.
        sql = "INSERT INTO StampaBilLocale ("
        sql = sql & vbCrLf & "IsoValuta  "
        sql = sql & vbCrLf & ",Inizio  "
        sql = sql & vbCrLf & ",Fine  "
        sql = sql & vbCrLf & ",IdAreaBil   "
        sql = sql & vbCrLf & ",Ordine   "
        sql = sql & vbCrLf & ",Ordine1   "
        sql = sql & vbCrLf & ",IDMacro   "
        sql = sql & vbCrLf & ",IdGruppi  "
        sql = sql & vbCrLf & ",Natura  "
        sql = sql & vbCrLf & ",Conto  "
        sql = sql & vbCrLf & ",IdGruppoC  "
        sql = sql & vbCrLf & ",Gruppi  "
        sql = sql & vbCrLf & ",Sottogruppi  "
        sql = sql & vbCrLf & ",category  "
        sql = sql & vbCrLf & ",Number   "
        sql = sql & vbCrLf & ",contoreport  "
        sql = sql & vbCrLf & ",Dettagli  "
        sql = sql & vbCrLf & ",IdGruppo   "
        sql = sql & vbCrLf & ",Curr   "
        sql = sql & vbCrLf & ",Valuta   "
        sql = sql & vbCrLf & ",Saldo   "
        sql = sql & vbCrLf & ",IdValuta   "
        sql = sql & vbCrLf & ",IdSedeCompetenza   "
        sql = sql & vbCrLf & ",IdDonor  "
        sql = sql & vbCrLf & ",IdStato   "
        sql = sql & vbCrLf & ",IdProgettorendiconto   "
        sql = sql & vbCrLf & ",SaldoCurr   "
        sql = sql & vbCrLf & ",ValutaLoco   "
        sql = sql & vbCrLf & ",SaldoLoco   "
        sql = sql & vbCrLf & ",ValutaBilLoco   "
        sql = sql & vbCrLf & ",SaldoBilLoco   "
        sql = sql & vbCrLf & ")  "
        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta "
        sql = sql & vbCrLf & ", '" & Replace(DataIni, "'", "''") & "' as Inizio "
        sql = sql & vbCrLf & ", '" & Replace(DataFin, "'", "''") & "' as Fine "
        ' A chosen area is written as a literal here; otherwise the row gets the account's
        ' AreeBilanci area or 0. When Id_Area is set and AreaBil is True, the GROUP BY still adds
        ' AreeBilanci.IdAreaBil. One row per joined area is then inserted, and every one of them
        ' is labelled with Id_Area.
        If IsNt(VariabiliComuni.Id_Area) = False Then
            sql = sql & ", " & VariabiliComuni.Id_Area & " as IdAreaBil "
        Else
            If AreaBil = True Then
                sql = sql & vbCrLf & ",  AreeBilanci.IdAreaBil "
            Else
                sql = sql & vbCrLf & ", 0 "
            End If
        End If
        sql = sql & vbCrLf & ", OrdineBilancio.Ordine "
        sql = sql & vbCrLf & ", OrdineBilancio.IdMacro "
        sql = sql & vbCrLf & ", OrdineBilancio.IDMacroContiCoge "
        sql = sql & vbCrLf & ", gruppicoge.IdGruppi "
        sql = sql & vbCrLf & ", OrdineBilancio.Natura "
        sql = sql & vbCrLf & ", GruppiCogeRiclCee.conto"
        sql = sql & vbCrLf & ", GruppiCogeRiclCee.IdGruppoC"
        sql = sql & vbCrLf & ", gruppicoge.Gruppi "
        sql = sql & vbCrLf & ", gruppicoge.Sottogruppi "
        sql = sql & vbCrLf & ", gruppicoge.category "
        sql = sql & vbCrLf & ", gruppicoge.Number "
        sql = sql & vbCrLf & ", gruppicoge.BudgetItem as ContoReport "
        sql = sql & vbCrLf & ", gruppicoge.Dettagli AS Dettagli "
        sql = sql & vbCrLf & ", gruppicoge.IdGruppo "
        If Vero = True Then
            sql = sql & vbCrLf & ", V.Descrizione "
            sql = sql & vbCrLf & ", cast(Sum(importoDepositi-importoprelievi) AS decimal(18, 2)) As Valuta "
        Else
            sql = sql & vbCrLf & ",''    "
            sql = sql & vbCrLf & ", 0"
        End If
        sql = sql & vbCrLf & ", cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "
        If Vero = True Then
            sql = sql & vbCrLf & ", P.idValuta "
        Else
            sql = sql & vbCrLf & ", 0"
        End If
        If IsNt(C_sede) = False Then
            sql = sql & vbCrLf & ", " & C_sede & " as idSedeCompetenza"
        Else
            If IsNt(C_Coord) = False Then
                sql = sql & vbCrLf & ", " & C_Coord & " as idSedeCompetenza"
            Else
                sql = sql & vbCrLf & ", 0"
            End If
        End If
        If IsNt(C_Donor) = False Then
            sql = sql & vbCrLf & ", '" & C_Donor & "' as Donor"
        Else
            sql = sql & vbCrLf & ", ''"
        End If
        If IsNt(C_stato) = False Then
            sql = sql & vbCrLf & ", " & C_stato & " as IdStato"
        Else
            sql = sql & vbCrLf & ", 0"
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & ", '" & C_Progetto & "' as IdProg"
        Else
            sql = sql & vbCrLf & ", 0"
        End If
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & F_AreaBilPatr(C_Coord, Vero)
        sql = sql & vbCrLf & "       LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        sql = sql & vbCrLf & "       GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        sql = sql & vbCrLf & " WHERE "
        ' Mastri 2, 3 and every mastro above 4 are read only in this pass. The first two passes
        ' take mastri 1 and 4 only.
        sql = sql & vbCrLf & " (conti.idmastro between 2 and 3 or conti.idmastro> 4) and  "
        sql = sql & vbCrLf & " (P.DataTransazione BETWEEN "
        ' The start is DataIni only when its year is earlier than the year of F_DataEsercizio. In
        ' the same or a later year the window opens at F_DataEsercizio instead, so these accounts
        ' include movements from that date even when DataIni is later. The end is DataFin in both
        ' cases.
        If Year(DataIni) < Year(F_DataEsercizio) Then
            sql = sql & StringaData(DataIni)
        Else
            sql = sql & StringaData(F_DataEsercizio)
        End If
        sql = sql & vbCrLf & " AND " & StringaData(DataFin)
        sql = sql & vbCrLf & " )"
        On Error GoTo errprinc
        If Check3 = True Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = P.idsede"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & " )))  "
        Else
            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = P.idsede"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " )))  "
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            sql = sql & vbCrLf & "   )"
        End If
        If IsNt(C_sede) = False Then
            If Check7 = True Then
                sql = sql & vbCrLf & " and  ("
                sql = sql & vbCrLf & " P.idsedeamm= " & C_sede
                sql = sql & vbCrLf & "   )"
            Else
                If Escluso = True Then
                    sql = sql & vbCrLf & " and ("
                    sql = sql & vbCrLf & " P.idsedecompetenza= " & C_sede
                    sql = sql & vbCrLf & "   )"
                Else
                    sql = sql & vbCrLf & " and ("
                    sql = sql & vbCrLf & " P.idsedecompetenza= " & C_sede
                    sql = sql & vbCrLf & "   )"
                End If
            End If
        Else
            If IsNt(C_Coord) = False Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Coord
                sql = sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                sql = sql & vbCrLf & "  Or "
                sql = sql & vbCrLf & " P.idsedeamm= " & C_Coord
                sql = sql & vbCrLf & "   )"
            End If
        End If
        ' As in the second pass, a chosen area only filters projects through EXISTS. The area
        ' column comes from AreaBilOng or from the literal written above.
        If IsNt(VariabiliComuni.Id_Area) = False Then
            sql = sql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            sql = sql & vbCrLf & " where IdAreaBil =" & VariabiliComuni.Id_Area
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql = sql & vbCrLf & "  ) "
        End If
        If IsNt(C_stato) = False Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & "   (SELECT  idstato FROM  elencosedi ES  "
            sql = sql & vbCrLf & "    WHERE"
            sql = sql & vbCrLf & "       (Es.idsede = P.idsedecompetenza"
            sql = sql & vbCrLf & "          or es.idsede = P.idsedeamm)"
            sql = sql & vbCrLf & "       and ("
            sql = sql & vbCrLf & "        ES.idstato = " & C_stato
            sql = sql & vbCrLf & "   )))  "
        End If
        If IsNt(C_Donor) = False Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            sql = sql & vbCrLf & "    WHERE"
            sql = sql & vbCrLf & "       (PR.id= P.idprogettorendiconto)"
            sql = sql & vbCrLf & "       and ("
            sql = sql & vbCrLf & "        FN.finanziatore like '" & C_Donor & "'"
            sql = sql & vbCrLf & "   )))  "
        End If
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & "  OrdineBilancio.Ordine "
        sql = sql & vbCrLf & ", OrdineBilancio.IdMacro "
        sql = sql & vbCrLf & ", OrdineBilancio.IDMacroContiCoge "
        sql = sql & vbCrLf & ", gruppicoge.IdGruppi "
        sql = sql & vbCrLf & ", OrdineBilancio.Natura "
        sql = sql & vbCrLf & ", GruppiCogeRiclCee.conto"
        sql = sql & vbCrLf & ", GruppiCogeRiclCee.IdGruppoC"
        sql = sql & vbCrLf & ", gruppicoge.Gruppi "
        sql = sql & vbCrLf & ", gruppicoge.Sottogruppi "
        sql = sql & vbCrLf & ", gruppicoge.category  "
        sql = sql & vbCrLf & ", gruppicoge.Number "
        sql = sql & vbCrLf & ", gruppicoge.BudgetItem  "
        sql = sql & vbCrLf & ", gruppicoge.Dettagli "
        sql = sql & vbCrLf & ", gruppicoge.IdGruppo "
        If Vero = True Then
            sql = sql & vbCrLf & ", V.Descrizione "
            sql = sql & vbCrLf & ", P.idValuta "
        End If
        If AreaBil = True Then
            sql = sql & vbCrLf & ", AreeBilanci.IdAreaBil "
        End If
        sql = sql & vbCrLf & " HAVING  "
        sql = sql & vbCrLf & " (Sum(Eurodepositi-EuroPrelievi) <>0) "
        ' After the third pass, CaricaBancheNonMov adds zero rows for bank groups that are still
        ' absent. It has to run after all three inserts because its NOT EXISTS looks at what they
        ' wrote.
        cn.Execute(sql)
        Call CaricaBancheNonMov(IsoValuta,
                                        DataIni,
                                            DataFin,
                                            Vero,
                                            Check3,
                                            Check7,
                                            C_stato,
                                            C_Progetto,
                                            C_sede,
                                            C_Donor,
                                            C_Coord, AreaBil)
        ' Mastro is filled in two steps. This first step matches the row's IdGruppoC against
        ' GruppiCogeRiclCee.IdCodice under the same macro; Min keeps the lowest conto when several
        ' match, and no match sets NULL.
        sql = "update StampaBilLocale Set Mastro = (Select Min(conto) from Gruppicogericlcee"
        sql = sql & " where IdCodice  = StampaBilLocale.IdGruppoC AND"
        sql = sql & " IDMacroContiCoge = StampaBilLocale.IDMacro)"
        cn.Execute(sql)
        ' The second step touches only rows still NULL and matches on GruppiCogeRiclCee.IdGruppoC
        ' instead. The unconditional first update must run before it, or it would overwrite these
        ' values with NULL wherever no IdCodice matches.
        sql = "update StampaBilLocale Set Mastro = (Select Min(conto) from Gruppicogericlcee"
        sql = sql & " where IdGruppoC  = StampaBilLocale.IdGruppoC AND"
        sql = sql & " IDMacroContiCoge = StampaBilLocale.IDMacro)"
        sql = sql & " WHERE Mastro IS NULL"
        cn.Execute(sql)
        ' None of this sub's inserts sets CD, so every row they added becomes '' here.
        sql = "update StampaBilLocale Set CD = '' WHERE CD IS NULL"
        cn.Execute(sql)
        ' Rows with Ordine 1 and IdMacro 3 are moved to IdMacro 1. This runs after both Mastro
        ' updates, so those matched on the value 3. The view below takes its IDMacro from Ordine1,
        ' so the change shows only to readers of the table's own column, such as
        ' EsportaBilAdOComplInXls.
        sql = "update StampaBilLocale Set IdMacro = 1 WHERE Ordine = 1 and IdMacro = 3"
        cn.Execute(sql)
        ' Dropping a view that does not exist yet fails; Resume Next ignores that failure on the
        ' first run.
        On Error Resume Next
        sql = "drop view EstrazioneBilancioProgetto "
        cn.Execute(sql)
        On Error GoTo errprinc
        ' The view renames Ordine1 to IDMacro and IdSedeCompetenza to Id_sede. This version
        ' includes IdAreaBil, which EsportaBilAdOInXls selects; the views built by the other two
        ' loaders have no such column.
        sql = "Create view EstrazioneBilancioProgetto as ("
        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & "  IsoValuta "
        sql = sql & vbCrLf & "            , Inizio "
        sql = sql & vbCrLf & "            , Fine "
        sql = sql & vbCrLf & "            , Ordine "
        sql = sql & vbCrLf & "            , Ordine1 as IDMacro "
        sql = sql & vbCrLf & "            , IdAreaBil "
        sql = sql & vbCrLf & "            , IdGruppi "
        sql = sql & vbCrLf & "            , Natura "
        sql = sql & vbCrLf & "            , IdGruppoC "
        sql = sql & vbCrLf & "            , Conto "
        sql = sql & vbCrLf & "            , Mastro"
        sql = sql & vbCrLf & "            , Gruppi "
        sql = sql & vbCrLf & "            , Sottogruppi "
        sql = sql & vbCrLf & "            , contoreport "
        sql = sql & vbCrLf & "            , Dettagli "
        sql = sql & vbCrLf & "            , Valuta "
        sql = sql & vbCrLf & "            , Saldo "
        sql = sql & vbCrLf & "            , ValutaLoco "
        sql = sql & vbCrLf & "            , SaldoLoco "
        sql = sql & vbCrLf & "            , IdValuta "
        sql = sql & vbCrLf & "            , IdSedeCompetenza As Id_sede"
        sql = sql & vbCrLf & " FROM  StampaBilLocale "
        sql = sql & vbCrLf & " )"
        On Error GoTo errprinc
        cn.Execute(sql)
        Exit Sub
errprinc:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub
    ''' <summary>
    ''' Loads the table in a single pass over mastri 1 to 4 within DataIni to DataFin, with no area
    ''' tables joined and no mastro above 4 read. It shares the filters, the zero-row step, the
    ''' Mastro updates and the view name with CaricaValoriBilanci. It skips the CD and IdMacro
    ''' updates, so CD stays NULL and IdMacro keeps its inserted value.
    ''' </summary>
    Public Sub CaricaValoriBilanciNoArea(ByVal IsoValuta As String,
                                   ByVal DataIni As String,
                                   ByVal DataFin As String,
                                   ByVal Vero As Boolean,
                                   ByVal Check3 As Boolean,
                                   ByVal Check7 As Boolean,
                                   ByVal C_stato As Double,
                                   ByVal C_Progetto As Double,
                                   ByVal C_sede As Double,
                                   ByVal C_Donor As Double,
                                   ByVal C_Coord As Double,
                                   ByVal AreaBil As Boolean)
        Dim sql As String
        sql = "INSERT INTO StampaBilLocale ("
        sql = sql & vbCrLf & "IsoValuta  "
        sql = sql & vbCrLf & ",Inizio  "
        sql = sql & vbCrLf & ",Fine  "
        sql = sql & vbCrLf & ",IdAreaBil   "
        sql = sql & vbCrLf & ",Ordine   "
        sql = sql & vbCrLf & ",Ordine1   "
        sql = sql & vbCrLf & ",IDMacro   "
        sql = sql & vbCrLf & ",IdGruppi  "
        sql = sql & vbCrLf & ",Natura  "
        sql = sql & vbCrLf & ",Conto  "
        sql = sql & vbCrLf & ",IdGruppoC  "
        sql = sql & vbCrLf & ",Gruppi  "
        sql = sql & vbCrLf & ",Sottogruppi  "
        sql = sql & vbCrLf & ",category  "
        sql = sql & vbCrLf & ",Number   "
        sql = sql & vbCrLf & ",contoreport  "
        sql = sql & vbCrLf & ",Dettagli  "
        sql = sql & vbCrLf & ",IdGruppo   "
        sql = sql & vbCrLf & ",Curr   "
        sql = sql & vbCrLf & ",Valuta   "
        sql = sql & vbCrLf & ",Saldo   "
        sql = sql & vbCrLf & ",IdValuta   "
        sql = sql & vbCrLf & ",IdSedeCompetenza   "
        sql = sql & vbCrLf & ",IdDonor  "
        sql = sql & vbCrLf & ",IdStato   "
        sql = sql & vbCrLf & ",IdProgettorendiconto   "
        sql = sql & vbCrLf & ",SaldoCurr   "
        sql = sql & vbCrLf & ",ValutaLoco   "
        sql = sql & vbCrLf & ",SaldoLoco   "
        sql = sql & vbCrLf & ",ValutaBilLoco   "
        sql = sql & vbCrLf & ",SaldoBilLoco   "
        sql = sql & vbCrLf & ")  "
        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta "
        sql = sql & vbCrLf & ", '" & Replace(DataIni, "'", "''") & "' as Inizio "
        sql = sql & vbCrLf & ", '" & Replace(DataFin, "'", "''") & "' as Fine "
        ' The movement rows always get area 0. A chosen VariabiliComuni.Id_Area still filters
        ' projects through the EXISTS below, but it is not written into the row.
        sql = sql & vbCrLf & ", 0 "
        sql = sql & vbCrLf & ", OrdineBilancio.Ordine "
        sql = sql & vbCrLf & ", OrdineBilancio.IdMacro "
        sql = sql & vbCrLf & ", OrdineBilancio.IDMacroContiCoge "
        sql = sql & vbCrLf & ", gruppicoge.IdGruppi "
        sql = sql & vbCrLf & ", OrdineBilancio.Natura "
        sql = sql & vbCrLf & ", GruppiCogeRiclCee.conto"
        sql = sql & vbCrLf & ", GruppiCogeRiclCee.IdGruppoC"
        sql = sql & vbCrLf & ", gruppicoge.Gruppi "
        sql = sql & vbCrLf & ", gruppicoge.Sottogruppi "
        sql = sql & vbCrLf & ", gruppicoge.category "
        sql = sql & vbCrLf & ", gruppicoge.Number "
        sql = sql & vbCrLf & ", gruppicoge.BudgetItem as ContoReport "
        sql = sql & vbCrLf & ", gruppicoge.Dettagli AS Dettagli "
        sql = sql & vbCrLf & ", gruppicoge.IdGruppo "
        If Vero = True Then
            sql = sql & vbCrLf & ", V.Descrizione "
            sql = sql & vbCrLf & ", cast(Sum(importoDepositi-importoprelievi) AS decimal(18, 2)) As Valuta "
        Else
            sql = sql & vbCrLf & ", '' as Curr   "
            sql = sql & vbCrLf & ", 0"
        End If
        sql = sql & vbCrLf & ", cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "
        If Vero = True Then
            sql = sql & vbCrLf & ", P.idValuta "
        Else
            sql = sql & vbCrLf & ", 0"
        End If
        If IsNt(C_sede) = False Then
            sql = sql & vbCrLf & ", " & C_sede & " as idSedeCompetenza"
        Else
            If IsNt(C_Coord) = False Then
                sql = sql & vbCrLf & ", " & C_Coord & " as idSedeCompetenza"
            Else
                sql = sql & vbCrLf & ", 0"
            End If
        End If
        If IsNt(C_Donor) = False Then
            sql = sql & vbCrLf & ", '" & C_Donor & "' as Donor"
        Else
            sql = sql & vbCrLf & ", ''"
        End If
        If IsNt(C_stato) = False Then
            sql = sql & vbCrLf & ", " & C_stato & " as IdStato"
        Else
            sql = sql & vbCrLf & ", 0"
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & ", '" & C_Progetto & "' as IdProg"
        Else
            sql = sql & vbCrLf & ", 0"
        End If
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        ' F_Bil joins no area table, so no area mapping can repeat a transaction in these sums.
        sql = sql & vbCrLf & F_Bil(C_Coord, Vero)
        sql = sql & vbCrLf & "       LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        sql = sql & vbCrLf & "       GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        sql = sql & vbCrLf & " WHERE "
        ' Unlike CaricaValoriBilanci, this pass has no project-number or AreaBilOng test, and
        ' mastri 2 and 3 use the same DataIni to DataFin window as mastri 1 and 4.
        sql = sql & vbCrLf & " (conti.idmastro between  1 and 4)   "
        sql = sql & vbCrLf & " and (P.DataTransazione Between "
        sql = sql & StringaData(DataIni)
        sql = sql & vbCrLf & "And "
        sql = sql & StringaData(DataFin)
        sql = sql & vbCrLf & ") "
        On Error GoTo errprinc
        If Check3 = True Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = P.idsede"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & " )))  "
        Else
            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = P.idsede"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " )))  "
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            sql = sql & vbCrLf & "   )"
        End If
        If IsNt(C_sede) = False Then
            If Check7 = True Then
                sql = sql & vbCrLf & " and  ("
                sql = sql & vbCrLf & " P.idsedeamm= " & C_sede
                sql = sql & vbCrLf & "   )"
            Else
                If Escluso = True Then
                    sql = sql & vbCrLf & " and ("
                    sql = sql & vbCrLf & " P.idsedecompetenza= " & C_sede
                    sql = sql & vbCrLf & "   )"
                Else
                    sql = sql & vbCrLf & " and ("
                    sql = sql & vbCrLf & " P.idsedecompetenza= " & C_sede
                    sql = sql & vbCrLf & "   )"
                End If
            End If
        Else
            If IsNt(C_Coord) = False Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Coord
                sql = sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                sql = sql & vbCrLf & "  Or "
                sql = sql & vbCrLf & " P.idsedeamm= " & C_Coord
                sql = sql & vbCrLf & "   )"
            End If
        End If
        If IsNt(VariabiliComuni.Id_Area) = False Then
            sql = sql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            sql = sql & vbCrLf & " where IdAreaBil =" & VariabiliComuni.Id_Area
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql = sql & vbCrLf & "  ) "
        End If
        If IsNt(C_stato) = False Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & "   (SELECT  idstato FROM  elencosedi ES  "
            sql = sql & vbCrLf & "    WHERE"
            sql = sql & vbCrLf & "       (Es.idsede = P.idsedecompetenza"
            sql = sql & vbCrLf & "          or es.idsede = P.idsedeamm)"
            sql = sql & vbCrLf & "       and ("
            sql = sql & vbCrLf & "        ES.idstato = " & C_stato
            sql = sql & vbCrLf & "   )))  "
        End If
        If IsNt(C_Donor) = False Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            sql = sql & vbCrLf & "    WHERE"
            sql = sql & vbCrLf & "       (PR.id= P.idprogettorendiconto)"
            sql = sql & vbCrLf & "       and ("
            sql = sql & vbCrLf & "        FN.finanziatore like '" & C_Donor & "'"
            sql = sql & vbCrLf & "   )))  "
        End If
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " OrdineBilancio.Ordine "
        sql = sql & vbCrLf & ", OrdineBilancio.IdMacro "
        sql = sql & vbCrLf & ", OrdineBilancio.IDMacroContiCoge "
        sql = sql & vbCrLf & ", gruppicoge.IdGruppi "
        sql = sql & vbCrLf & ", OrdineBilancio.Natura "
        sql = sql & vbCrLf & ", GruppiCogeRiclCee.conto"
        sql = sql & vbCrLf & ", GruppiCogeRiclCee.IdGruppoC"
        sql = sql & vbCrLf & ", gruppicoge.Gruppi "
        sql = sql & vbCrLf & ", gruppicoge.Sottogruppi "
        sql = sql & vbCrLf & ", gruppicoge.category  "
        sql = sql & vbCrLf & ", gruppicoge.Number "
        sql = sql & vbCrLf & ", gruppicoge.BudgetItem  "
        sql = sql & vbCrLf & ", gruppicoge.Dettagli "
        sql = sql & vbCrLf & ", gruppicoge.IdGruppo "
        If Vero = True Then
            sql = sql & vbCrLf & ", V.Descrizione "
            sql = sql & vbCrLf & ", P.idValuta "
        End If
        ' Zero-net groups are skipped as in CaricaValoriBilanci. CaricaBancheNonMov, called next,
        ' then supplies zero rows for absent bank groups.
        sql = sql & vbCrLf & " HAVING  "
        sql = sql & vbCrLf & " (Sum(Eurodepositi-EuroPrelievi) <>0) "
        cn.Execute(sql)
        Call CaricaBancheNonMov(IsoValuta,
                                        DataIni,
                                            DataFin,
                                            Vero,
                                            Check3,
                                            Check7,
                                            C_stato,
                                            C_Progetto,
                                            C_sede,
                                            C_Donor,
                                            C_Coord, AreaBil)
        ' This is the same two-step Mastro fill as in CaricaValoriBilanci, in the same order for
        ' the same reason.
        sql = "update StampaBilLocale Set Mastro = (Select Min(conto) from Gruppicogericlcee"
        sql = sql & " where IdCodice  = StampaBilLocale.IdGruppoC AND"
        sql = sql & " IDMacroContiCoge = StampaBilLocale.IDMacro)"
        cn.Execute(sql)
        sql = "update StampaBilLocale Set Mastro = (Select Min(conto) from Gruppicogericlcee"
        sql = sql & " where IdGruppoC  = StampaBilLocale.IdGruppoC AND"
        sql = sql & " IDMacroContiCoge = StampaBilLocale.IDMacro)"
        sql = sql & " WHERE Mastro IS NULL"
        cn.Execute(sql)
        On Error Resume Next
        sql = "drop view EstrazioneBilancioProgetto "
        cn.Execute(sql)
        On Error GoTo errprinc
        ' This view has the same columns as the one CaricaValoriBilanci builds, minus IdAreaBil.
        ' EsportaBilAdOInXls selects EB.IdAreaBil, so it cannot read this view.
        sql = "Create view EstrazioneBilancioProgetto as ("
        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & "  IsoValuta "
        sql = sql & vbCrLf & "            , Inizio "
        sql = sql & vbCrLf & "            , Fine "
        sql = sql & vbCrLf & "            , Ordine "
        sql = sql & vbCrLf & "            , Ordine1 as IDMacro "
        sql = sql & vbCrLf & "            , IdGruppi "
        sql = sql & vbCrLf & "            , Natura "
        sql = sql & vbCrLf & "            , IdGruppoC "
        sql = sql & vbCrLf & "            , Conto "
        sql = sql & vbCrLf & "            , Mastro"
        sql = sql & vbCrLf & "            , Gruppi "
        sql = sql & vbCrLf & "            , Sottogruppi "
        sql = sql & vbCrLf & "            , contoreport "
        sql = sql & vbCrLf & "            , Dettagli "
        sql = sql & vbCrLf & "            , Valuta "
        sql = sql & vbCrLf & "            , Saldo "
        sql = sql & vbCrLf & "            , ValutaLoco "
        sql = sql & vbCrLf & "            , SaldoLoco "
        sql = sql & vbCrLf & "            , IdValuta "
        sql = sql & vbCrLf & "            , IdSedeCompetenza As Id_sede"
        sql = sql & vbCrLf & " FROM  StampaBilLocale "
        sql = sql & vbCrLf & " )"
        On Error GoTo errprinc
        cn.Execute(sql)
        Exit Sub
errprinc:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub
    ''' <summary>
    ''' Adds one zero-valued row for each mastro 3 balance line whose IdGruppi starts with C.IV and
    ''' whose Bexcl is not 1, provided no row for that gruppicoge.IdGruppo is already in
    ''' StampaBilLocale. It reads no ledger lines, so the dates, Check3, Check7 and the filters
    ''' never restrict it. The filter values are only copied into the descriptive columns.
    ''' </summary>
    Public Sub CaricaBancheNonMov(ByVal IsoValuta As String,
                                   ByVal DataIni As String,
                                   ByVal DataFin As String,
                                   ByVal Vero As Boolean,
                                   ByVal Check3 As Boolean,
                                   ByVal Check7 As Boolean,
                                   ByVal C_stato As Double,
                                   ByVal C_Progetto As Double,
                                   ByVal C_sede As Double,
                                   ByVal C_Donor As Double,
                                   ByVal C_Coord As Double,
                                   ByVal AreaBil As Boolean)
        Dim sql As String
        ' This handler only saves the statement through SalvaInTxtComando and shows no message. A
        ' failure here is therefore not reported on screen before the caller's next steps run.
        On Error GoTo errprinc
        sql = "INSERT INTO StampaBilLocale ("
        sql = sql & vbCrLf & "IsoValuta  "
        sql = sql & vbCrLf & ",Inizio  "
        sql = sql & vbCrLf & ",Fine  "
        sql = sql & vbCrLf & ",IdAreaBil   "
        sql = sql & vbCrLf & ",Ordine   "
        sql = sql & vbCrLf & ",Ordine1   "
        sql = sql & vbCrLf & ",IDMacro   "
        sql = sql & vbCrLf & ",IdGruppi  "
        sql = sql & vbCrLf & ",Natura  "
        sql = sql & vbCrLf & ",Conto  "
        sql = sql & vbCrLf & ",IdGruppoC  "
        sql = sql & vbCrLf & ",Gruppi  "
        sql = sql & vbCrLf & ",Sottogruppi  "
        sql = sql & vbCrLf & ",category  "
        sql = sql & vbCrLf & ",Number   "
        sql = sql & vbCrLf & ",contoreport  "
        sql = sql & vbCrLf & ",Dettagli  "
        sql = sql & vbCrLf & ",IdGruppo   "
        sql = sql & vbCrLf & ",Curr   "
        sql = sql & vbCrLf & ",Valuta   "
        sql = sql & vbCrLf & ",Saldo   "
        sql = sql & vbCrLf & ",IdValuta   "
        sql = sql & vbCrLf & ",IdSedeCompetenza   "
        sql = sql & vbCrLf & ",IdDonor  "
        sql = sql & vbCrLf & ",IdStato   "
        sql = sql & vbCrLf & ",IdProgettorendiconto   "
        sql = sql & vbCrLf & ",SaldoCurr   "
        sql = sql & vbCrLf & ",ValutaLoco   "
        sql = sql & vbCrLf & ",SaldoLoco   "
        sql = sql & vbCrLf & ",ValutaBilLoco   "
        sql = sql & vbCrLf & ",SaldoBilLoco   "
        sql = sql & vbCrLf & ")  "
        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta "
        sql = sql & vbCrLf & ", '" & Replace(DataIni, "'", "''") & "' as Inizio "
        sql = sql & vbCrLf & ", '" & Replace(DataFin, "'", "''") & "' as Fine "
        ' A chosen area is written on every added row; otherwise the row gets 0. These rows never
        ' carry an AreeBilanci area, even when AreaBil is True.
        If IsNt(VariabiliComuni.Id_Area) = False Then
            sql = sql & ", " & VariabiliComuni.Id_Area & " as IdAreaBil "
        Else
            sql = sql & vbCrLf & ", 0 "
        End If
        sql = sql & vbCrLf & ", OrdineBilancio.Ordine "
        sql = sql & vbCrLf & ", OrdineBilancio.IdMacro "
        sql = sql & vbCrLf & ", OrdineBilancio.IDMacroContiCoge "
        sql = sql & vbCrLf & ", gruppicoge.IdGruppi "
        sql = sql & vbCrLf & ", OrdineBilancio.Natura "
        sql = sql & vbCrLf & ", GruppiCogeRiclCee.conto"
        sql = sql & vbCrLf & ", GruppiCogeRiclCee.IdGruppoC"
        sql = sql & vbCrLf & ", gruppicoge.Gruppi "
        sql = sql & vbCrLf & ", gruppicoge.Sottogruppi "
        sql = sql & vbCrLf & ", gruppicoge.category "
        sql = sql & vbCrLf & ", gruppicoge.Number "
        sql = sql & vbCrLf & ", gruppicoge.BudgetItem as ContoReport "
        sql = sql & vbCrLf & ", gruppicoge.Dettagli AS Dettagli "
        sql = sql & vbCrLf & ", gruppicoge.IdGruppo "
        sql = sql & vbCrLf & ",''    "
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        ' Curr is '', and Valuta and Saldo are 0, so these rows hold no amount. The literal 1001
        ' is written as IdValuta on every row added here.
        sql = sql & vbCrLf & ", 1001"
        ' Sede, donor, state and project columns are filled exactly as the loaders fill them, so
        ' zero rows carry the same filter markers as the movement rows.
        If IsNt(C_sede) = False Then
            sql = sql & vbCrLf & ", " & C_sede & " as idSedeCompetenza"
        Else
            If IsNt(C_Coord) = False Then
                sql = sql & vbCrLf & ", " & C_Coord & " as idSedeCompetenza"
            Else
                sql = sql & vbCrLf & ", 0"
            End If
        End If
        If IsNt(C_Donor) = False Then
            sql = sql & vbCrLf & ", '" & C_Donor & "' as Donor"
        Else
            sql = sql & vbCrLf & ", ''"
        End If
        If IsNt(C_stato) = False Then
            sql = sql & vbCrLf & ", " & C_stato & " as IdStato"
        Else
            sql = sql & vbCrLf & ", 0"
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & ", '" & C_Progetto & "' as IdProg"
        Else
            sql = sql & vbCrLf & ", 0"
        End If
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        ' The nested join ties conti to gruppicoge and gruppicoge to OrdineBilancio. Every conti
        ' row in a group produces a row here, and the GROUP BY below collapses them to one per
        ' balance line.
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & "        conti INNER JOIN"
        sql = sql & vbCrLf & "        OrdineBilancio INNER JOIN"
        sql = sql & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        sql = sql & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        sql = sql & vbCrLf & "       LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        sql = sql & vbCrLf & "       GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " (conti.idmastro = 3 ) "
        ' NOT (Bexcl = 1) is unknown when Bexcl is NULL, so groups with no Bexcl value are skipped
        ' together with those flagged 1.
        sql = sql & vbCrLf & " And (Not gruppicoge.Bexcl = 1) "
        ' The pattern matches any IdGruppi beginning with the characters C.IV, such as C.IV.1;
        ' LIKE treats the dots literally.
        sql = sql & vbCrLf & " And (gruppicoge.IdGruppi Like 'C.IV%' )"
        ' NOT EXISTS checks the whole table, not just the current run. A group that already has
        ' any movement row gets no extra zero row, which is why the loaders call this only after
        ' their own inserts.
        sql = sql & vbCrLf & " and  NOT EXISTS ( Select idgruppo from   StampaBilLocale SL "
        sql = sql & vbCrLf & "  where SL.idgruppo = gruppicoge.idgruppo "
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " OrdineBilancio.Ordine "
        sql = sql & vbCrLf & ", OrdineBilancio.IdMacro "
        sql = sql & vbCrLf & ", OrdineBilancio.IDMacroContiCoge "
        sql = sql & vbCrLf & ", gruppicoge.IdGruppi "
        sql = sql & vbCrLf & ", OrdineBilancio.Natura "
        sql = sql & vbCrLf & ", GruppiCogeRiclCee.conto"
        sql = sql & vbCrLf & ", GruppiCogeRiclCee.IdGruppoC"
        sql = sql & vbCrLf & ", gruppicoge.Gruppi "
        sql = sql & vbCrLf & ", gruppicoge.Sottogruppi "
        sql = sql & vbCrLf & ", gruppicoge.category  "
        sql = sql & vbCrLf & ", gruppicoge.Number "
        sql = sql & vbCrLf & ", gruppicoge.BudgetItem  "
        sql = sql & vbCrLf & ", gruppicoge.Dettagli "
        sql = sql & vbCrLf & ", gruppicoge.IdGruppo "
        cn.Execute(sql)
        Exit Sub
errprinc:
        SalvaInTxtComando(sql)
        Resume Next
    End Sub
    ''' <summary>
    ''' Returns the FROM clause for the first pass. It joins the ledger named by NomeContabilità as
    ''' P to conti, gruppicoge and OrdineBilancio, then adds LEFT JOINs to progetti, AreaBilProgetti
    ''' and AreeBilanci. Callers' SELECT, WHERE and GROUP BY rely on these aliases, so removing a
    ''' join here breaks the matching reference there.
    ''' </summary>
    Private Function F_AreaBilProg(ByVal C_Coord As Double, ByVal Vero As Boolean) As String
        F_AreaBilProg = ""
        F_AreaBilProg = " FROM "
        F_AreaBilProg = F_AreaBilProg & vbCrLf & "        conti INNER JOIN"
        F_AreaBilProg = F_AreaBilProg & vbCrLf & vbCrLf & "        OrdineBilancio INNER JOIN"
        F_AreaBilProg = F_AreaBilProg & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        F_AreaBilProg = F_AreaBilProg & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        ' The INNER JOINs keep only ledger lines whose account has a conti row, a gruppicoge group
        ' and an OrdineBilancio entry. Any other line is dropped before grouping.
        F_AreaBilProg = F_AreaBilProg & vbCrLf & "        INNER JOIN " & NomeContabilità & " P ON conti.IdConto = P.IDConto "
        F_AreaBilProg = F_AreaBilProg & vbCrLf & "        LEFT JOIN progetti ON progetti.id =  P.IDprogettorendiconto  "
        ' Each AreaBilProgetti row for the project repeats the transaction in the join. The sums
        ' therefore count it once per listed area, unless the caller's WHERE keeps a single area row.
        F_AreaBilProg = F_AreaBilProg & vbCrLf & "        LEFT JOIN  AreaBilProgetti "
        F_AreaBilProg = F_AreaBilProg & vbCrLf & "        ON P.idprogettorendiconto = AreaBilProgetti.Idprogetto"
        F_AreaBilProg = F_AreaBilProg & vbCrLf & "        LEFT JOIN  AreeBilanci ON AreaBilProgetti.IdAreaBil = AreeBilanci.IdAreaBil "
        If Vero = True Then
            ' The INNER JOIN to Valute drops ledger lines whose idvaluta has no Valute row, so
            ' turning Vero on can lower Saldo as well as add the Valuta column. The text is
            ' appended without vbCrLf; its leading spaces keep it apart from the previous clause.
            F_AreaBilProg = F_AreaBilProg & "        INNER JOIN Valute V ON V.Id  = P.idvaluta "
        End If
        If IsNt(C_Coord) = False Then
            ' This INNER JOIN also drops lines whose administrative sede has no AreeGeografiche
            ' row. It is added whenever C_Coord is set, even when C_sede takes precedence in the
            ' WHERE clause.
            F_AreaBilProg = F_AreaBilProg & vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        End If
        Return F_AreaBilProg
    End Function
    ''' <summary>
    ''' Builds the FROM clause for the second pass. It matches F_AreaBilProg except that progetti is
    ''' not joined and areas come from AreaBilOng, keyed on the account.
    ''' </summary>
    Private Function F_AreaBilONG(ByVal C_Coord As Double, ByVal Vero As Boolean) As String
        F_AreaBilONG = ""
        F_AreaBilONG = " FROM "
        F_AreaBilONG = F_AreaBilONG & "        conti INNER JOIN"
        F_AreaBilONG = F_AreaBilONG & "        OrdineBilancio "
        F_AreaBilONG = F_AreaBilONG & "        INNER JOIN gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        F_AreaBilONG = F_AreaBilONG & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        F_AreaBilONG = F_AreaBilONG & "        INNER JOIN " & NomeContabilità & " P ON conti.IdConto = P.IDConto "
        ' In the nested form, AreeBilanci is joined to AreaBilOng first and the pair is then
        ' attached to the ledger line by P.IDConto. An AreaBilOng row whose area is unknown still
        ' keeps its transaction, with a NULL area.
        F_AreaBilONG = F_AreaBilONG & vbCrLf & "        LEFT JOIN  AreaBilOng "
        F_AreaBilONG = F_AreaBilONG & vbCrLf & "        LEFT JOIN AreeBilanci ON AreaBilOng.IdAreaBil = AreeBilanci.IdAreaBil "
        F_AreaBilONG = F_AreaBilONG & vbCrLf & "           ON P.IDConto = AreaBilOng.IdConto"
        If Vero = True Then
            F_AreaBilONG = F_AreaBilONG & "        INNER JOIN Valute V ON V.ID  = P.idvaluta "
        End If
        If IsNt(C_Coord) = False Then
            F_AreaBilONG = F_AreaBilONG & vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        End If
        Return F_AreaBilONG
    End Function
    ''' <summary>
    ''' Returns the same joins as F_AreaBilONG for the third pass of CaricaValoriBilanci. The only
    ''' difference is a line break before FROM and between clauses.
    ''' </summary>
    Private Function F_AreaBilPatr(ByVal C_Coord As Double, ByVal Vero As Boolean) As String
        F_AreaBilPatr = ""
        F_AreaBilPatr = vbCrLf & " FROM "
        F_AreaBilPatr = F_AreaBilPatr & vbCrLf & "        conti INNER JOIN"
        F_AreaBilPatr = F_AreaBilPatr & vbCrLf & "        OrdineBilancio INNER JOIN"
        F_AreaBilPatr = F_AreaBilPatr & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        F_AreaBilPatr = F_AreaBilPatr & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        F_AreaBilPatr = F_AreaBilPatr & vbCrLf & "        INNER JOIN " & NomeContabilità & " P ON conti.IdConto = P.IDConto "
        F_AreaBilPatr = F_AreaBilPatr & vbCrLf & "        LEFT JOIN  AreaBilOng "
        F_AreaBilPatr = F_AreaBilPatr & vbCrLf & "        LEFT JOIN AreeBilanci ON AreaBilOng.IdAreaBil = AreeBilanci.IdAreaBil "
        F_AreaBilPatr = F_AreaBilPatr & vbCrLf & "           ON P.IDConto = AreaBilOng.IdConto"
        If Vero = True Then
            F_AreaBilPatr = F_AreaBilPatr & "        INNER JOIN Valute V ON V.Id  = P.idvaluta "
        End If
        If IsNt(C_Coord) = False Then
            F_AreaBilPatr = F_AreaBilPatr & vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        End If
        Return F_AreaBilPatr
    End Function
    ''' <summary>
    ''' Builds the FROM clause for the area-free loaders: ledger, account, group, order tables and
    ''' progetti, plus Valute when Vero is True and AreeGeografiche when C_Coord is set. No area
    ''' table is joined, so callers cannot select area columns with it.
    ''' </summary>
    Private Function F_Bil(ByVal C_Coord As Double, ByVal Vero As Boolean) As String
        F_Bil = ""
        F_Bil = " FROM "
        F_Bil = F_Bil & vbCrLf & "        conti INNER JOIN"
        F_Bil = F_Bil & vbCrLf & "        OrdineBilancio INNER JOIN"
        F_Bil = F_Bil & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        F_Bil = F_Bil & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        F_Bil = F_Bil & vbCrLf & "        INNER JOIN " & NomeContabilità & " P ON conti.IdConto = P.IDConto "
        F_Bil = F_Bil & vbCrLf & "        LEFT JOIN progetti ON progetti.id =  P.IDprogettorendiconto  "
        If Vero = True Then
            F_Bil = F_Bil & "        INNER JOIN Valute V ON V.Id  = P.idvaluta "
        End If
        If IsNt(C_Coord) = False Then
            F_Bil = F_Bil & vbCrLf & "        INNER JOIN  AreeGeografiche ON P.IdSedeAmm = AreeGeografiche.IdSede"
        End If
        Return F_Bil
    End Function
    ''' <summary>
    ''' Runs the same single pass over mastri 1 to 4 as CaricaValoriBilanciNoArea, adding the CDir
    ''' flag and a CD label to each row. It then applies the Mastro, CD and IdMacro updates of
    ''' CaricaValoriBilanci. Its view exposes IDMacro and CD directly instead of Ordine1.
    ''' </summary>
    Public Sub CaricaValoriBilanciNoAreaCD(ByVal IsoValuta As String,
                                   ByVal DataIni As String,
                                   ByVal DataFin As String,
                                   ByVal Vero As Boolean,
                                   ByVal Check3 As Boolean,
                                   ByVal Check7 As Boolean,
                                   ByVal C_stato As Double,
                                   ByVal C_Progetto As Double,
                                   ByVal C_sede As Double,
                                   ByVal C_Donor As Double,
                                   ByVal C_Coord As Double,
                                   ByVal AreaBil As Boolean)
        Dim sql As String
        sql = "INSERT INTO StampaBilLocale ("
        sql = sql & vbCrLf & "IsoValuta  "
        sql = sql & vbCrLf & ",Inizio  "
        sql = sql & vbCrLf & ",Fine  "
        sql = sql & vbCrLf & ",IdAreaBil   "
        sql = sql & vbCrLf & ",Ordine   "
        sql = sql & vbCrLf & ",Ordine1   "
        sql = sql & vbCrLf & ",IDMacro   "
        sql = sql & vbCrLf & ",IdGruppi  "
        sql = sql & vbCrLf & ",Natura  "
        ' CDir and CD sit between Natura and Conto in this list, so the SELECT must produce
        ' gruppicoge.CDir and the CD expression in the same positions.
        sql = sql & vbCrLf & ",CDir  "
        sql = sql & vbCrLf & ",CD  "
        sql = sql & vbCrLf & ",Conto  "
        sql = sql & vbCrLf & ",IdGruppoC  "
        sql = sql & vbCrLf & ",Gruppi  "
        sql = sql & vbCrLf & ",Sottogruppi  "
        sql = sql & vbCrLf & ",category  "
        sql = sql & vbCrLf & ",Number   "
        sql = sql & vbCrLf & ",contoreport  "
        sql = sql & vbCrLf & ",Dettagli  "
        sql = sql & vbCrLf & ",IdGruppo   "
        sql = sql & vbCrLf & ",Curr   "
        sql = sql & vbCrLf & ",Valuta   "
        sql = sql & vbCrLf & ",Saldo   "
        sql = sql & vbCrLf & ",IdValuta   "
        sql = sql & vbCrLf & ",IdSedeCompetenza   "
        sql = sql & vbCrLf & ",IdDonor  "
        sql = sql & vbCrLf & ",IdStato   "
        sql = sql & vbCrLf & ",IdProgettorendiconto   "
        sql = sql & vbCrLf & ",SaldoCurr   "
        sql = sql & vbCrLf & ",ValutaLoco   "
        sql = sql & vbCrLf & ",SaldoLoco   "
        sql = sql & vbCrLf & ",ValutaBilLoco   "
        sql = sql & vbCrLf & ",SaldoBilLoco   "
        sql = sql & vbCrLf & ")  "
        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta "
        sql = sql & vbCrLf & ", '" & Replace(DataIni, "'", "''") & "' as Inizio "
        sql = sql & vbCrLf & ", '" & Replace(DataFin, "'", "''") & "' as Fine "
        sql = sql & vbCrLf & ",  0 "
        sql = sql & vbCrLf & ", OrdineBilancio.Ordine "
        sql = sql & vbCrLf & ", OrdineBilancio.IdMacro "
        sql = sql & vbCrLf & ",  OrdineBilancio.IDMacroContiCoge "
        sql = sql & vbCrLf & ",  gruppicoge.IdGruppi "
        sql = sql & vbCrLf & ",  OrdineBilancio.Natura "
        sql = sql & vbCrLf & ",  gruppicoge.CDir "
        ' CD is '' unless IDMacroContiCoge is 4. In that case CDir = 1 gives 'C.Diretti', and any
        ' other CDir, including NULL, gives 'C.Indiretti'.
        sql = sql & vbCrLf & ", IIF (OrdineBilancio.IDMacroContiCoge<>4, '', IIF( gruppicoge.CDir=1 , 'C.Diretti', 'C.Indiretti' )) as CD "
        sql = sql & vbCrLf & ",  GruppiCogeRiclCee.conto"
        sql = sql & vbCrLf & ",  GruppiCogeRiclCee.IdGruppoC"
        sql = sql & vbCrLf & ",  gruppicoge.Gruppi "
        sql = sql & vbCrLf & ",  gruppicoge.Sottogruppi "
        sql = sql & vbCrLf & ",  gruppicoge.category "
        sql = sql & vbCrLf & ",  gruppicoge.Number "
        sql = sql & vbCrLf & ",  gruppicoge.BudgetItem as ContoReport "
        sql = sql & vbCrLf & ",  gruppicoge.Dettagli AS Dettagli "
        sql = sql & vbCrLf & ",  gruppicoge.IdGruppo "
        If Vero = True Then
            sql = sql & vbCrLf & ", V.Descrizione "
            sql = sql & vbCrLf & ",  cast(Sum(importoDepositi-importoprelievi) AS decimal(18, 2)) As Valuta "
        Else
            sql = sql & vbCrLf & ", '' as Curr   "
            sql = sql & vbCrLf & ", 0"
        End If
        sql = sql & vbCrLf & ",  cast(Sum(eurodepositi-EuroPrelievi) AS decimal(18, 2)) As Saldo "
        If Vero = True Then
            sql = sql & vbCrLf & ", P.idValuta "
        Else
            sql = sql & vbCrLf & ", 0"
        End If
        If IsNt(C_sede) = False Then
            sql = sql & vbCrLf & ",  " & C_sede & " as idSedeCompetenza"
        Else
            If IsNt(C_Coord) = False Then
                sql = sql & vbCrLf & ",  " & C_Coord & " as idSedeCompetenza"
            Else
                sql = sql & vbCrLf & ", 0"
            End If
        End If
        If IsNt(C_Donor) = False Then
            sql = sql & vbCrLf & ", '" & C_Donor & "' as Donor"
        Else
            sql = sql & vbCrLf & ", ''"
        End If
        If IsNt(C_stato) = False Then
            sql = sql & vbCrLf & ",  " & C_stato & " as IdStato"
        Else
            sql = sql & vbCrLf & ", 0"
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & ", '" & C_Progetto & "' as IdProg"
        Else
            sql = sql & vbCrLf & ", 0"
        End If
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & F_Bil(C_Coord, Vero)
        sql = sql & vbCrLf & "       LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        sql = sql & vbCrLf & "       GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        sql = sql & vbCrLf & " WHERE "
        ' One window covers mastri 1 to 4 with no project-number or AreaBilOng test, the same
        ' selection as CaricaValoriBilanciNoArea.
        sql = sql & vbCrLf & " (conti.idmastro between  1 and 4)   "
        sql = sql & vbCrLf & " and (P.DataTransazione Between "
        sql = sql & StringaData(DataIni)
        sql = sql & vbCrLf & "And "
        sql = sql & StringaData(DataFin)
        sql = sql & vbCrLf & ") "
        On Error GoTo errprinc
        If Check3 = True Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = P.idsede"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & " )))  "
        Else
            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = P.idsede"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " )))  "
        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            sql = sql & vbCrLf & "   )"
        End If
        If IsNt(C_sede) = False Then
            If Check7 = True Then
                sql = sql & vbCrLf & " and  ("
                sql = sql & vbCrLf & " P.idsedeamm= " & C_sede
                sql = sql & vbCrLf & "   )"
            Else
                If Escluso = True Then
                    sql = sql & vbCrLf & " and ("
                    sql = sql & vbCrLf & " P.idsedecompetenza= " & C_sede
                    sql = sql & vbCrLf & "   )"
                Else
                    sql = sql & vbCrLf & " and ("
                    sql = sql & vbCrLf & " P.idsedecompetenza= " & C_sede
                    sql = sql & vbCrLf & "   )"
                End If
            End If
        Else
            If IsNt(C_Coord) = False Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " P.idsedecompetenza= " & C_Coord
                sql = sql & vbCrLf & " OR AreeGeografiche.IdSedePrincipale = " & C_Coord
                sql = sql & vbCrLf & "  Or "
                sql = sql & vbCrLf & " P.idsedeamm= " & C_Coord
                sql = sql & vbCrLf & "   )"
            End If
        End If
        If IsNt(VariabiliComuni.Id_Area) = False Then
            sql = sql & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            sql = sql & vbCrLf & " where IdAreaBil =" & VariabiliComuni.Id_Area
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            sql = sql & vbCrLf & "  ) "
        End If
        If IsNt(C_stato) = False Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & "   (SELECT  idstato FROM  elencosedi ES  "
            sql = sql & vbCrLf & "    WHERE"
            sql = sql & vbCrLf & "       (Es.idsede = P.idsedecompetenza"
            sql = sql & vbCrLf & "          or es.idsede = P.idsedeamm)"
            sql = sql & vbCrLf & "       and ("
            sql = sql & vbCrLf & "        ES.idstato = " & C_stato
            sql = sql & vbCrLf & "   )))  "
        End If
        If IsNt(C_Donor) = False Then
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            sql = sql & vbCrLf & "    WHERE"
            sql = sql & vbCrLf & "       (PR.id= P.idprogettorendiconto)"
            sql = sql & vbCrLf & "       and ("
            sql = sql & vbCrLf & "        FN.finanziatore like '" & C_Donor & "'"
            sql = sql & vbCrLf & "   )))  "
        End If
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " OrdineBilancio.Ordine "
        sql = sql & vbCrLf & ", OrdineBilancio.IdMacro "
        sql = sql & vbCrLf & ",  OrdineBilancio.IDMacroContiCoge "
        sql = sql & vbCrLf & ",  gruppicoge.IdGruppi "
        sql = sql & vbCrLf & ",  OrdineBilancio.Natura "
        sql = sql & vbCrLf & ",  GruppiCogeRiclCee.conto"
        sql = sql & vbCrLf & ",  GruppiCogeRiclCee.IdGruppoC"
        sql = sql & vbCrLf & ",  gruppicoge.Gruppi "
        ' CDir is listed because it is selected without an aggregate. CD needs no entry because it
        ' is computed only from grouped columns.
        sql = sql & vbCrLf & ",  gruppicoge.CDir "
        sql = sql & vbCrLf & ",  gruppicoge.Sottogruppi "
        sql = sql & vbCrLf & ",  gruppicoge.category  "
        sql = sql & vbCrLf & ",  gruppicoge.Number "
        sql = sql & vbCrLf & ",  gruppicoge.BudgetItem  "
        sql = sql & vbCrLf & ",  gruppicoge.Dettagli "
        sql = sql & vbCrLf & ",  gruppicoge.IdGruppo "
        If Vero = True Then
            sql = sql & vbCrLf & ", V.Descrizione "
            sql = sql & vbCrLf & ", P.idValuta "
        End If
        sql = sql & vbCrLf & " HAVING  "
        sql = sql & vbCrLf & " (Sum(Eurodepositi-EuroPrelievi) <>0) "
        cn.Execute(sql)
        Call CaricaBancheNonMov(IsoValuta,
                                        DataIni,
                                            DataFin,
                                            Vero,
                                            Check3,
                                            Check7,
                                            C_stato,
                                            C_Progetto,
                                            C_sede,
                                            C_Donor,
                                            C_Coord, AreaBil)
        sql = "update StampaBilLocale Set Mastro = (Select Min(conto) from Gruppicogericlcee"
        sql = sql & " where IdCodice  = StampaBilLocale.IdGruppoC AND"
        sql = sql & " IDMacroContiCoge = StampaBilLocale.IDMacro)"
        cn.Execute(sql)
        sql = "update StampaBilLocale Set Mastro = (Select Min(conto) from Gruppicogericlcee"
        sql = sql & " where IdGruppoC  = StampaBilLocale.IdGruppoC AND"
        sql = sql & " IDMacroContiCoge = StampaBilLocale.IDMacro)"
        sql = sql & " WHERE Mastro IS NULL"
        cn.Execute(sql)
        sql = "update StampaBilLocale Set CD = '' WHERE CD IS NULL"
        cn.Execute(sql)
        ' This runs after both Mastro updates, so they matched on the original value. This view
        ' shows the table's IDMacro itself, so a row with Ordine 1 and IdMacro 3 appears there
        ' with IDMacro 1.
        sql = "update StampaBilLocale Set IdMacro = 1 WHERE Ordine = 1 and IdMacro = 3"
        cn.Execute(sql)
        On Error Resume Next
        sql = "drop view EstrazioneBilancioProgetto "
        cn.Execute(sql)
        On Error GoTo errprinc
        ' This view has CD and the table's own IDMacro, but neither Ordine1 nor IdAreaBil.
        sql = "Create view EstrazioneBilancioProgetto as ("
        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & "  IsoValuta "
        sql = sql & vbCrLf & "            , Inizio "
        sql = sql & vbCrLf & "            , Fine "
        sql = sql & vbCrLf & "            , Ordine "
        sql = sql & vbCrLf & "            , IDMacro "
        sql = sql & vbCrLf & "            , IdGruppi "
        sql = sql & vbCrLf & "            , Natura "
        sql = sql & vbCrLf & "            , CD "
        sql = sql & vbCrLf & "            , IdGruppoC "
        sql = sql & vbCrLf & "            , Conto "
        sql = sql & vbCrLf & "            , Mastro"
        sql = sql & vbCrLf & "            , Gruppi "
        sql = sql & vbCrLf & "            , Sottogruppi "
        sql = sql & vbCrLf & "            , contoreport "
        sql = sql & vbCrLf & "            , Dettagli "
        sql = sql & vbCrLf & "            , Valuta "
        sql = sql & vbCrLf & "            , Saldo "
        sql = sql & vbCrLf & "            , ValutaLoco "
        sql = sql & vbCrLf & "            , SaldoLoco "
        sql = sql & vbCrLf & "            , IdValuta "
        sql = sql & vbCrLf & "            , IdSedeCompetenza As Id_sede"
        sql = sql & vbCrLf & " FROM  StampaBilLocale "
        sql = sql & vbCrLf & " )"
        On Error GoTo errprinc
        cn.Execute(sql)
        Exit Sub
errprinc:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub
    ''' <summary>
    ''' Writes ten header cells on row Rig, passes a query over EstrazioneBilancioProgettoCompl
    ''' joined to Valute to ExportRsetInXls, then adds nested Excel subtotals on the Euro column.
    ''' Headers and query columns are matched by position only, so the SELECT must keep ten columns
    ''' in header order.
    ''' </summary>
    Public Sub EsportaBilInXls(ByVal AR As String, ByVal Rig As Integer)
        ' clp is incremented before each write, so the headers fill columns 1 to 10.
        Dim clp As Integer = 0
        clp = clp + 1
        MyXl.Application.Cells(Rig, clp).Value = "Quadro Bil."
        clp = clp + 1
        MyXl.Application.Cells(Rig, clp).Value = "Natura"
        clp = clp + 1
        MyXl.Application.Cells(Rig, clp).Value = "Conto Cee"
        clp = clp + 1
        MyXl.Application.Cells(Rig, clp).Value = "Mastro"
        clp = clp + 1
        MyXl.Application.Cells(Rig, clp).Value = "Conto"
        clp = clp + 1
        MyXl.Application.Cells(Rig, clp).Value = "Sotto Conto"
        clp = clp + 1
        MyXl.Application.Cells(Rig, clp).Value = "Sotto Conto"
        clp = clp + 1
        MyXl.Application.Cells(Rig, clp).Value = "Curr"
        clp = clp + 1
        MyXl.Application.Cells(Rig, clp).Value = "Valuta"
        clp = clp + 1
        MyXl.Application.Cells(Rig, clp).Value = "Euro"
        sql = " SELECT"
        ' Ordine 1 is labelled S.Patrimoniale and every other Ordine is labelled P & P. This text
        ' is the first column and the outermost subtotal group.
        sql = sql & vbCrLf & " CASE WHEN EB.Ordine = 1 THEN 'S.Patrimoniale' ELSE 'P & P' END As Quadro"
        sql = sql & vbCrLf & " ,  EB.Natura"
        sql = sql & vbCrLf & " ,  EB.conto"
        sql = sql & vbCrLf & " ,  EB.Gruppi"
        sql = sql & vbCrLf & " ,  EB.Sottogruppi"
        sql = sql & vbCrLf & " ,  EB.ContoReport"
        sql = sql & vbCrLf & " ,  EB.Dettagli"
        sql = sql & vbCrLf & " ,  valute.Descrizione AS Curr"
        sql = sql & vbCrLf & " ,  EB.Valuta"
        sql = sql & vbCrLf & " ,  EB.Saldo"
        sql = sql & vbCrLf & " FROM  "
        sql = sql & vbCrLf & " EstrazioneBilancioProgettoCompl EB"
        ' The INNER JOIN drops view rows whose idValuta has no Valute row. This query reads
        ' EstrazioneBilancioProgettoCompl, not the EstrazioneBilancioProgetto view the loaders
        ' create.
        sql = sql & vbCrLf & " INNER JOIN Valute ON  EB.idValuta =  valute.Id"
        ' Excel Subtotal inserts a total at every change in the grouping column, so the rows
        ' arrive sorted by Ordine, IDMacro, IdGruppi and ContoReport.
        sql = sql & vbCrLf & " ORDER BY  "
        sql = sql & vbCrLf & " EB.Ordine"
        sql = sql & vbCrLf & " ,  EB.IDMacro"
        sql = sql & vbCrLf & " ,  EB.IdGruppi"
        sql = sql & vbCrLf & " ,  EB.ContoReport"
        ExportRsetInXls(AR, sql)
        ' The range runs from column A on the header row to column K at row N_RigheRset + 10,
        ' using the count read after ExportRsetInXls returns. For example, N_RigheRset of 50 with
        ' Rig 1 gives A1 :K60.
        Stringa = "A" & Rig & " :K" & N_RigheRset + 10
        MyXl.Application.Visible = True
        MyXl.Application.Cells(2, 1).select()
        ' Subtotals are added only when IsNt reports N_RigheRset as set.
        If IsNt(N_RigheRset) = False Then
            MyXl.Application.Range(Stringa).Select()
            ' TotalList {10} sums the tenth column of the selection, Euro. The first Subtotal uses
            ' Replace True to clear earlier subtotals. The next two use Replace False and nest
            ' inside it, giving totals by Quadro, then Natura, then Conto Cee.
            Dim TotalList() As Integer = {10}
            MyXl.Application.Selection.Subtotal(GroupBy:=1, Function:=Excel.XlConsolidationFunction.xlSum, TotalList:=TotalList, Replace:=True, PageBreaks:=False, SummaryBelowData:=True)
            MyXl.Application.Selection.Subtotal(GroupBy:=2, Function:=Excel.XlConsolidationFunction.xlSum, TotalList:=TotalList, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
            MyXl.Application.Selection.Subtotal(GroupBy:=3, Function:=Excel.XlConsolidationFunction.xlSum, TotalList:=TotalList, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
        End If
    End Sub
    ''' <summary>
    ''' Exports EstrazioneBilancioProgetto grouped by area, taking the area description from
    ''' AreeBilanci. It needs the view built by CaricaValoriBilanci, the only one of the three views
    ''' with an IdAreaBil column.
    ''' </summary>
    Public Sub EsportaBilAdOInXls(ByVal AR As String, ByVal Rig As Integer)
        Dim clp As Integer = 0
        clp = clp + 1
        MyXl.Application.Cells(Rig, clp).Value = "Area Att"
        clp = clp + 1
        MyXl.Application.Cells(Rig, clp).Value = "Area Att"
        clp = clp + 1
        MyXl.Application.Cells(Rig, clp).Value = "Class Cee"
        clp = clp + 1
        MyXl.Application.Cells(Rig, clp).Value = "Natura"
        clp = clp + 1
        MyXl.Application.Cells(Rig, clp).Value = "Conto Cee"
        clp = clp + 1
        MyXl.Application.Cells(Rig, clp).Value = "Mastro"
        clp = clp + 1
        MyXl.Application.Cells(Rig, clp).Value = "Conto"
        clp = clp + 1
        MyXl.Application.Cells(Rig, clp).Value = "Sotto Conto"
        clp = clp + 1
        MyXl.Application.Cells(Rig, clp).Value = "Sotto Conto"
        clp = clp + 1
        MyXl.Application.Cells(Rig, clp).Value = "Euro"
        sql = " SELECT"
        ' Rows with no area get IdArea 7 and a fixed label instead of a description. The LEFT JOIN
        ' keeps them rather than dropping them.
        sql = sql & vbCrLf & " Case WHEN EB.IdAreaBil IS NULL THEN 7 ELSE EB.IdAreaBil END As IdArea"
        sql = sql & vbCrLf & " , Case WHEN EB.IdAreaBil IS NULL THEN 'Conti d`ordine' ELSE AB.Descrizione END As  AreaBil"
        sql = sql & vbCrLf & " ,  EB.IdGruppi"
        sql = sql & vbCrLf & " ,  EB.Natura"
        sql = sql & vbCrLf & " ,  EB.conto"
        sql = sql & vbCrLf & " ,  EB.Gruppi"
        sql = sql & vbCrLf & " ,  EB.Sottogruppi"
        sql = sql & vbCrLf & " ,  EB.ContoReport"
        sql = sql & vbCrLf & " ,  EB.Dettagli"
        sql = sql & vbCrLf & " ,  EB.Saldo"
        sql = sql & vbCrLf & " FROM  "
        sql = sql & vbCrLf & " EstrazioneBilancioProgetto EB"
        sql = sql & vbCrLf & " LEFT JOIN AreeBilanci AB ON EB.IdAreaBil = AB.IdAreaBil"
        sql = sql & vbCrLf & " ORDER BY  "
        ' Sorting uses the IdArea alias first, so rows without an area fall where 7 sits in the
        ' area order.
        sql = sql & vbCrLf & " IdArea, EB.Ordine"
        sql = sql & vbCrLf & " ,  EB.IDMacro"
        sql = sql & vbCrLf & " ,  EB.IdGruppi"
        sql = sql & vbCrLf & " ,  EB.ContoReport"
        ExportRsetInXls(AR, sql)
        ' The range covers A to K down to row N_RigheRset + 15. For example, 40 rows from row 1
        ' give A1 :K55.
        Stringa = "A" & Rig & " :K" & N_RigheRset + 15
        MyXl.Application.Visible = True
        MyXl.Application.Cells(2, 1).select()
        If IsNt(N_RigheRset) = False Then
            MyXl.Application.Range(Stringa).Select()
            ' Subtotals sum column 10, Euro. The first groups by Natura (column 4) with Replace
            ' True, and the next nest by area description (2), IdGruppi (3) and Sottogruppi (7).
            Dim TotalList() As Integer = {10}
            MyXl.Application.Selection.Subtotal(GroupBy:=4, Function:=Excel.XlConsolidationFunction.xlSum, TotalList:=TotalList, Replace:=True, PageBreaks:=False, SummaryBelowData:=True)
            MyXl.Application.Selection.Subtotal(GroupBy:=2, Function:=Excel.XlConsolidationFunction.xlSum, TotalList:=TotalList, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
            MyXl.Application.Selection.Subtotal(GroupBy:=3, Function:=Excel.XlConsolidationFunction.xlSum, TotalList:=TotalList, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
            MyXl.Application.Selection.Subtotal(GroupBy:=7, Function:=Excel.XlConsolidationFunction.xlSum, TotalList:=TotalList, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
        End If
    End Sub
    ''' <summary>
    ''' Uses the same headers and subtotals as EsportaBilAdOInXls but reads StampaBilLocale
    ''' directly, so it works after any loader. Its IDMacro is the table's own column: it holds
    ''' IDMacroContiCoge after the IdMacro remap, not Ordine1.
    ''' </summary>
    Public Sub EsportaBilAdOComplInXls(ByVal AR As String, ByVal Rig As Integer)
        Dim clp As Integer = 0
        clp = clp + 1
        MyXl.Application.Cells(Rig, clp).Value = "Area Att"
        clp = clp + 1
        MyXl.Application.Cells(Rig, clp).Value = "Area Att"
        clp = clp + 1
        MyXl.Application.Cells(Rig, clp).Value = "Class Cee"
        clp = clp + 1
        MyXl.Application.Cells(Rig, clp).Value = "Natura"
        clp = clp + 1
        MyXl.Application.Cells(Rig, clp).Value = "Conto Cee"
        clp = clp + 1
        MyXl.Application.Cells(Rig, clp).Value = "Mastro"
        clp = clp + 1
        MyXl.Application.Cells(Rig, clp).Value = "Conto"
        clp = clp + 1
        MyXl.Application.Cells(Rig, clp).Value = "Sotto Conto"
        clp = clp + 1
        MyXl.Application.Cells(Rig, clp).Value = "Sotto Conto"
        clp = clp + 1
        MyXl.Application.Cells(Rig, clp).Value = "Euro"
        sql = " SELECT"
        sql = sql & vbCrLf & " Case WHEN EB.IdAreaBil IS NULL THEN 7 ELSE EB.IdAreaBil END As IdArea"
        sql = sql & vbCrLf & " , Case WHEN EB.IdAreaBil IS NULL THEN 'Conti d`ordine' ELSE AB.Descrizione END As  AreaBil"
        sql = sql & vbCrLf & " ,  EB.IdGruppi"
        sql = sql & vbCrLf & " ,  EB.Natura"
        sql = sql & vbCrLf & " ,  EB.conto"
        sql = sql & vbCrLf & " ,  EB.Gruppi"
        sql = sql & vbCrLf & " ,  EB.Sottogruppi"
        sql = sql & vbCrLf & " ,  EB.ContoReport"
        sql = sql & vbCrLf & " ,  EB.Dettagli"
        sql = sql & vbCrLf & " ,  EB.Saldo"
        sql = sql & vbCrLf & " FROM  "
        sql = sql & vbCrLf & " StampaBilLocale EB"
        sql = sql & vbCrLf & " LEFT JOIN AreeBilanci AB ON EB.IdAreaBil = AB.IdAreaBil"
        sql = sql & vbCrLf & " ORDER BY  "
        sql = sql & vbCrLf & " IdArea, EB.Ordine"
        sql = sql & vbCrLf & " ,  EB.IDMacro"
        sql = sql & vbCrLf & " ,  EB.IdGruppi"
        sql = sql & vbCrLf & " ,  EB.ContoReport"
        ExportRsetInXls(AR, sql)
        ' The range reaches row N_RigheRset + 25. For example, 40 rows from row 1 give A1 :K65.
        Stringa = "A" & Rig & " :K" & N_RigheRset + 25
        MyXl.Application.Visible = True
        MyXl.Application.Cells(2, 1).select()
        If IsNt(N_RigheRset) = False Then
            MyXl.Application.Range(Stringa).Select()
            Dim TotalList() As Integer = {10}
            MyXl.Application.Selection.Subtotal(GroupBy:=4, Function:=Excel.XlConsolidationFunction.xlSum, TotalList:=TotalList, Replace:=True, PageBreaks:=False, SummaryBelowData:=True)
            MyXl.Application.Selection.Subtotal(GroupBy:=2, Function:=Excel.XlConsolidationFunction.xlSum, TotalList:=TotalList, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
            MyXl.Application.Selection.Subtotal(GroupBy:=3, Function:=Excel.XlConsolidationFunction.xlSum, TotalList:=TotalList, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
            MyXl.Application.Selection.Subtotal(GroupBy:=7, Function:=Excel.XlConsolidationFunction.xlSum, TotalList:=TotalList, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
        End If
    End Sub
    ''' <summary>
    ''' Exports StampaBilLocale by balance section, with IdGruppoC in the second column and rows
    ''' sorted by Ordine and Ordine1. Euro is totalled by section, Natura, IdGruppoC and IdGruppi.
    ''' </summary>
    Public Sub EsportaBilComplInXls(ByVal AR As String, ByVal Rig As Integer)
        Dim clp As Integer = 0
        clp = clp + 1
        MyXl.Application.Cells(Rig, clp).Value = "Quadro Bil."
        clp = clp + 1
        MyXl.Application.Cells(Rig, clp).Value = "Class Cee"
        clp = clp + 1
        MyXl.Application.Cells(Rig, clp).Value = "Class Cee"
        clp = clp + 1
        MyXl.Application.Cells(Rig, clp).Value = "Natura"
        clp = clp + 1
        MyXl.Application.Cells(Rig, clp).Value = "Conto Cee"
        clp = clp + 1
        MyXl.Application.Cells(Rig, clp).Value = "Mastro"
        clp = clp + 1
        MyXl.Application.Cells(Rig, clp).Value = "Conto"
        clp = clp + 1
        MyXl.Application.Cells(Rig, clp).Value = "Sotto Conto"
        clp = clp + 1
        MyXl.Application.Cells(Rig, clp).Value = "Sotto Conto"
        clp = clp + 1
        MyXl.Application.Cells(Rig, clp).Value = "Euro"
        sql = " SELECT"
        sql = sql & vbCrLf & " CASE WHEN EB.Ordine = 1 THEN 'S.Patrimoniale' ELSE 'P & P' END As Quadro"
        sql = sql & vbCrLf & " ,  EB.IdGruppoC"
        sql = sql & vbCrLf & " ,  EB.IdGruppi"
        sql = sql & vbCrLf & " ,  EB.Natura"
        sql = sql & vbCrLf & " ,  EB.conto"
        sql = sql & vbCrLf & " ,  EB.Gruppi"
        sql = sql & vbCrLf & " ,  EB.Sottogruppi"
        sql = sql & vbCrLf & " ,  EB.ContoReport"
        sql = sql & vbCrLf & " ,  EB.Dettagli"
        sql = sql & vbCrLf & " ,  EB.Saldo"
        sql = sql & vbCrLf & " FROM  "
        sql = sql & vbCrLf & " StampaBilLocale EB"
        sql = sql & vbCrLf & " ORDER BY  "
        sql = sql & vbCrLf & " EB.Ordine"
        sql = sql & vbCrLf & " ,  EB.Ordine1"
        sql = sql & vbCrLf & " ,  EB.IdGruppi"
        sql = sql & vbCrLf & " ,  EB.ContoReport"
        ExportRsetInXls(AR, sql)
        ' The selection stops at column J, the tenth column, at row N_RigheRset + 25. For example,
        ' Rig 1 and 30 rows give A1 :J55.
        Stringa = "A" & Rig & " :J" & N_RigheRset + 25
        MyXl.Application.Visible = True
        MyXl.Application.Cells(2, 1).select()
        If IsNt(N_RigheRset) = False Then
            MyXl.Application.Range(Stringa).Select()
            ' Euro is the tenth column. Replace True on the Quadro subtotal clears earlier
            ' subtotals, then Natura (4), IdGruppoC (2) and IdGruppi (3) nest inside it in that
            ' order.
            Dim TotalList() As Integer = {10}
            MyXl.Application.Selection.Subtotal(GroupBy:=1, Function:=Excel.XlConsolidationFunction.xlSum, TotalList:=TotalList, Replace:=True, PageBreaks:=False, SummaryBelowData:=True)
            MyXl.Application.Selection.Subtotal(GroupBy:=4, Function:=Excel.XlConsolidationFunction.xlSum, TotalList:=TotalList, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
            MyXl.Application.Selection.Subtotal(GroupBy:=2, Function:=Excel.XlConsolidationFunction.xlSum, TotalList:=TotalList, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
            MyXl.Application.Selection.Subtotal(GroupBy:=3, Function:=Excel.XlConsolidationFunction.xlSum, TotalList:=TotalList, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
        End If
    End Sub
End Module
