' Builds the SQL behind project expense reports: the view PreparaStampaLoco, WHERE tails that pick
' ledger rows by date window, project and transaction kind, and a per-period summary view over the
' BudgetsMae table. Every builder reads module-level state. NomeContabilità names the ledger table
' and defaults to Partitadoppia when IsNt reports it empty. Id_Progetto fixes the project, and
' S_Unione with Stringa_UnioneP widen that project filter. Each tail starts with FROM, so it can
' only follow a SELECT column list, and it ends with a correlated EXISTS or NOT EXISTS test on
' other lines of the same transaction and site. Views are dropped and recreated with literal
' values, so they must be rebuilt whenever the project, period or dates change.
Imports ADODB
Partial Module QueryMae

    ''' <summary>
    ''' Recreates the view PreparaStampaLoco for the current project: one row per ledger line, with
    ''' net amounts, the two report dates as constant columns, and the row filter that
    ''' StringaLocoMae supplies. DataInizioR, DataFineR and Option5 are only passed on to
    ''' StringaLocoMae here.
    ''' </summary>
    Public Sub StampaSpesoLocoInterimMae(ByRef DataFine As Date, ByRef DataInizio As Date, ByRef DataFineR As Date, _
                                           ByRef DataInizioR As Date, ByRef Option5 As Boolean)
        Dim Rs As Recordset

        ' Called with the module-level ids IdCassa, IdBanca, idTransf, idTransf1, IdTerzi,
        ' IdTerzi1 and IdDonor before any SQL is built; none of them is read again in this sub.
        Funzioni_leggi_conto_fornitori.IdgruppoLeggiCash(IdCassa, IdBanca, idTransf, idTransf1, IdTerzi, IdTerzi1, IdDonor)

        ' Every builder in this module repeats this default so that each works even when called
        ' first; the table name is concatenated unquoted into all the SQL below.
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        ' Looks up idstato for the current project through its site (progetti joined to elencosedi
        ' on idsede); Id_Progetto is inlined as a number.
        TblInput = "select progetti.idsede, idstato from progetti"
        TblInput = TblInput & " inner join elencosedi on progetti.idsede = elencosedi.idsede"
        TblInput = TblInput & " where id =" & Id_Progetto

        Rs = New Recordset
        Rs.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' Only the first row is read, into the module-level C_Stato. No error handler is active
        ' yet, so a failure on this lookup propagates to the caller.
        C_Stato = Rs.Fields("IdStato").Value
        Rs.Close()

        ' From here on, failures are ignored. The drop fails harmlessly when the view does not
        ' exist yet. Dropping first is needed because CREATE VIEW fails while a view of that name
        ' is still present.
        On Error Resume Next

        sql = "drop view PreparaStampaLoco"
        cn.Execute(sql)

        ' The statement is built in sql, a module-level variable that the other procedures here
        ' also overwrite.
        sql = " CREATE VIEW [PreparaStampaLoco] AS "
        sql = sql & vbCrLf & " SELECT TOP 100 PERCENT "
        sql = sql & vbCrLf & " " & NomeContabilità & ".IDConto, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".idValuta, "

        ' DataInizio and DataFine become constant columns in every row, so the view always carries
        ' the dates of the call that last created it.
        sql = sql & StringaData(DataInizio) & " as DataInizio, "
        sql = sql & StringaData(DataFine) & " as datafine, "

        sql = sql & vbCrLf & " " & NomeContabilità & ".NumeroTransazione, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".idprogettorendiconto, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".idsedecompetenza, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".datatransazione, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".DataReport, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".description, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".Ref_Nr, "
        ' importoDepositi is redefined as deposits minus withdrawals, cast to two decimals: a line
        ' with 100 deposited and 40 withdrawn yields 60.00, and a pure withdrawal of 25 yields
        ' -25.00.
        sql = sql & vbCrLf & " cast((" & NomeContabilità & ".importoDepositi-"
        sql = sql & vbCrLf & " " & NomeContabilità & ".importoprelievi)  AS decimal(18, 2)) as importoDepositi,"
        ' eurodepositi applies the same net rule to the DareRendiconto/AvereRendiconto pair, with
        ' the Dare side positive: Dare 0 and Avere 30 gives -30.00.
        sql = sql & vbCrLf & " cast((" & NomeContabilità & ".DareRendiconto-"
        sql = sql & vbCrLf & " " & NomeContabilità & ".AvereRendiconto)  AS decimal(18, 2)) as eurodepositi,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".idsede "
        ' The last column has no trailing comma, so StringaLocoMae's result, appended directly,
        ' has to begin the FROM clause and carry the whole row filter of the view.
        sql = sql & StringaLocoMae(DataInizio, DataFine, DataInizioR, DataFineR, Option5)

        ' An error while creating the view jumps to L0. Its Resume Next continues at Exit Sub, so
        ' a failed statement leaves no view and raises nothing to the caller.
        On Error GoTo L0
        cn.Execute(sql)
        Exit Sub

L0:
        Resume Next

    End Sub

    ''' <summary>
    ''' Returns the mesiExtra value of the project with id idprogetto. It returns 0 when the id
    ''' IsNt, when no project row exists, or when the query or the read fails.
    ''' </summary>
    Public Function F_mesiMae(ByRef idprogetto As Double) As Integer
        On Error GoTo E_F
        Dim Rs As Recordset
        F_mesiMae = 0
        If IsNt(idprogetto) Then
            Exit Function
        End If
        ' The Double id is turned into text by the default conversion and inlined; for 12 the
        ' query reads where id = 12.
        sql = "select * from progetti where id = " & idprogetto
        Rs = New Recordset
        Rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If Rs.EOF = False Then
            ' With errors resumed, a NULL or non-convertible mesiExtra leaves the earlier 0 in
            ' place; a stored 6 makes the function return 6.
            On Error Resume Next

            F_mesiMae = Rs.Fields("mesiExtra").Value
        End If
        Rs.Close()
        Rs = Nothing
E_F:
    End Function

    ''' <summary>
    ''' Returns the FROM/WHERE tail for ledger rows of the current project. Their date must lie
    ''' between DataInizioR and DataFineR, using DataReport when Option5 is True and Datatransazione
    ''' otherwise. Their transaction must also have a line on an account whose IdGruppi starts with
    ''' C.IV and whose IDMastro is 3. DataInizio and DataFine are accepted but not used.
    ''' </summary>
    Public Function StringaSpeseCashUn(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef DataInizioR As Date, _
                                       ByRef DataFineR As Date, ByRef Option5 As Boolean) As String

        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        'questa è la stringa per la FASE CASH
        StringaSpeseCashUn = " FROM "
        StringaSpeseCashUn = StringaSpeseCashUn & " " & NomeContabilità & ""
        StringaSpeseCashUn = StringaSpeseCashUn & " where "
        If Option5 = True Then
            StringaSpeseCashUn = StringaSpeseCashUn & " ( " & NomeContabilità & ".DataReport"
        Else
            StringaSpeseCashUn = StringaSpeseCashUn & " ( " & NomeContabilità & ".Datatransazione"
        End If
        StringaSpeseCashUn = StringaSpeseCashUn & " Between "
        StringaSpeseCashUn = StringaSpeseCashUn & StringaData(DataInizioR)
        StringaSpeseCashUn = StringaSpeseCashUn & " And "
        StringaSpeseCashUn = StringaSpeseCashUn & StringaData(DataFineR)
        StringaSpeseCashUn = StringaSpeseCashUn & ") "

        StringaSpeseCashUn = StringaSpeseCashUn & " AND "
        StringaSpeseCashUn = StringaSpeseCashUn & " (idprogetto = " & Id_Progetto
        ' Stringa_UnioneP goes inside the same parentheses, right after the project id, so its
        ' text has to continue that condition.
        If S_Unione = True Then
            StringaSpeseCashUn = StringaSpeseCashUn & Stringa_UnioneP
        End If
        StringaSpeseCashUn = StringaSpeseCashUn & ") "

        StringaSpeseCashUn = StringaSpeseCashUn & " and "

        StringaSpeseCashUn = StringaSpeseCashUn & " ( "
        StringaSpeseCashUn = StringaSpeseCashUn & "  EXISTS"
        StringaSpeseCashUn = StringaSpeseCashUn & " ("

        ' Correlated subquery: the outer ledger table is referred to by its full name and the
        ' inner copy by the alias C. The NumeroTransazione and IdSede match below therefore picks
        ' lines of the same transaction at the same site.
        StringaSpeseCashUn = StringaSpeseCashUn & "SELECT  J.idconto FROM conti j inner join " _
                    & NomeContabilità & " AS C   on j.idconto=c.idconto"
        StringaSpeseCashUn = StringaSpeseCashUn & " where ("
        ' As a side effect, this sets the shared ApriDbSede.Stringa, which keeps this account
        ' condition after the call. IdGruppi 'C.IV.2' with IDMastro 3 matches; 'C.III' does not.
        ApriDbSede.Stringa = " ((J.IdGruppi like N'C.IV%') AND (J.IDMastro = 3)) "

        StringaSpeseCashUn = StringaSpeseCashUn & ApriDbSede.Stringa
        StringaSpeseCashUn = StringaSpeseCashUn & ")"
        StringaSpeseCashUn = StringaSpeseCashUn & " and  "
        StringaSpeseCashUn = StringaSpeseCashUn & " ("
        StringaSpeseCashUn = StringaSpeseCashUn & " " & NomeContabilità & ".NumeroTransazione = c.NumeroTransazione"
        StringaSpeseCashUn = StringaSpeseCashUn & " AND " & NomeContabilità & ".IdSede = c.IdSede "
        StringaSpeseCashUn = StringaSpeseCashUn & ")"
        ' These two closings end the EXISTS and then the group opened before it; the parentheses
        ' must stay balanced when these lines are edited.
        StringaSpeseCashUn = StringaSpeseCashUn & " )"
        StringaSpeseCashUn = StringaSpeseCashUn & " )"

    End Function
    ''' <summary>
    ''' Same shape as StringaSpeseCashUn, but a transaction qualifies when any of its lines at the
    ''' same site has idcontatto above 0. A transaction whose lines all have idcontatto 0 or NULL is
    ''' left out.
    ''' </summary>
    Public Function StringaSpeseFornitoreUn(ByRef DataInizio As Date,
                                            ByRef DataFine As Date,
                                            ByRef DataInizioR As Date,
                                            ByRef DataFineR As Date,
                                            ByRef Option5 As Boolean) As String

        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        StringaSpeseFornitoreUn = " FROM "
        StringaSpeseFornitoreUn = StringaSpeseFornitoreUn & " " & NomeContabilità & ""
        StringaSpeseFornitoreUn = StringaSpeseFornitoreUn & " where "
        If Option5 = True Then
            StringaSpeseFornitoreUn = StringaSpeseFornitoreUn & " ( " & NomeContabilità & ".DataReport"
        Else
            StringaSpeseFornitoreUn = StringaSpeseFornitoreUn & " ( " & NomeContabilità & ".Datatransazione"
        End If
        StringaSpeseFornitoreUn = StringaSpeseFornitoreUn & " Between "
        StringaSpeseFornitoreUn = StringaSpeseFornitoreUn & StringaData(DataInizioR)
        StringaSpeseFornitoreUn = StringaSpeseFornitoreUn & " And "
        StringaSpeseFornitoreUn = StringaSpeseFornitoreUn & StringaData(DataFineR)
        StringaSpeseFornitoreUn = StringaSpeseFornitoreUn & ") "

        StringaSpeseFornitoreUn = StringaSpeseFornitoreUn & " AND "
        StringaSpeseFornitoreUn = StringaSpeseFornitoreUn & " (idprogetto = " & Id_Progetto
        If S_Unione = True Then
            StringaSpeseFornitoreUn = StringaSpeseFornitoreUn & Stringa_UnioneP
        End If
        StringaSpeseFornitoreUn = StringaSpeseFornitoreUn & ") "

        StringaSpeseFornitoreUn = StringaSpeseFornitoreUn & " and "

        StringaSpeseFornitoreUn = StringaSpeseFornitoreUn & " ( "
        StringaSpeseFornitoreUn = StringaSpeseFornitoreUn & " EXISTS"
        StringaSpeseFornitoreUn = StringaSpeseFornitoreUn & " ("

        StringaSpeseFornitoreUn = StringaSpeseFornitoreUn & "SELECT  numerotransazione FROM  " _
                    & NomeContabilità & " AS Z "

        StringaSpeseFornitoreUn = StringaSpeseFornitoreUn & " where ("
        StringaSpeseFornitoreUn = StringaSpeseFornitoreUn & " z.idcontatto > 0 "

        StringaSpeseFornitoreUn = StringaSpeseFornitoreUn & ")"
        StringaSpeseFornitoreUn = StringaSpeseFornitoreUn & " and  "
        StringaSpeseFornitoreUn = StringaSpeseFornitoreUn & " ("
        ' Matching on both NumeroTransazione and IdSede keeps apart transactions that share a
        ' number but belong to different sites.
        StringaSpeseFornitoreUn = StringaSpeseFornitoreUn & " " & NomeContabilità & ".NumeroTransazione = z.NumeroTransazione"
        StringaSpeseFornitoreUn = StringaSpeseFornitoreUn & " AND " & NomeContabilità & ".IdSede = z.IdSede "
        StringaSpeseFornitoreUn = StringaSpeseFornitoreUn & ")"
        StringaSpeseFornitoreUn = StringaSpeseFornitoreUn & " )"
        StringaSpeseFornitoreUn = StringaSpeseFornitoreUn & " )"

    End Function
    ''' <summary>
    ''' Same shape again; it keeps transactions that contain a line on either of the two accounts
    ''' returned by F_IdContoTransitorioE and F_IdContoTransitorio.
    ''' </summary>
    Public Function StringaSpeseRipartite(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef DataInizioR As Date, _
                                       ByRef DataFineR As Date, ByRef Option5 As Boolean) As String

        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        StringaSpeseRipartite = " FROM "
        StringaSpeseRipartite = StringaSpeseRipartite & " " & NomeContabilità & ""
        StringaSpeseRipartite = StringaSpeseRipartite & " where "
        If Option5 = True Then
            StringaSpeseRipartite = StringaSpeseRipartite & " ( " & NomeContabilità & ".DataReport"
        Else
            StringaSpeseRipartite = StringaSpeseRipartite & " ( " & NomeContabilità & ".Datatransazione"
        End If
        StringaSpeseRipartite = StringaSpeseRipartite & " Between "
        StringaSpeseRipartite = StringaSpeseRipartite & StringaData(DataInizioR)
        StringaSpeseRipartite = StringaSpeseRipartite & " And "
        StringaSpeseRipartite = StringaSpeseRipartite & StringaData(DataFineR)
        StringaSpeseRipartite = StringaSpeseRipartite & ") "

        StringaSpeseRipartite = StringaSpeseRipartite & " AND "
        StringaSpeseRipartite = StringaSpeseRipartite & " (idprogetto = " & Id_Progetto
        If S_Unione = True Then
            StringaSpeseRipartite = StringaSpeseRipartite & Stringa_UnioneP
        End If
        StringaSpeseRipartite = StringaSpeseRipartite & ") "

        StringaSpeseRipartite = StringaSpeseRipartite & " and "

        StringaSpeseRipartite = StringaSpeseRipartite & " ( "
        StringaSpeseRipartite = StringaSpeseRipartite & "  EXISTS"
        StringaSpeseRipartite = StringaSpeseRipartite & " ("

        StringaSpeseRipartite = StringaSpeseRipartite & "SELECT  numerotransazione FROM  " _
                    & NomeContabilità & " AS zZ "

        StringaSpeseRipartite = StringaSpeseRipartite & " where ("
        ' Both account ids are fetched on every call and inlined as numbers, so the tail reflects
        ' the account setup at the moment it is built.
        StringaSpeseRipartite = StringaSpeseRipartite & " zz.idconto = " & Funzioni_leggi_conto_fornitori.F_IdContoTransitorioE()
        StringaSpeseRipartite = StringaSpeseRipartite & " OR zz.idconto = " & Funzioni_leggi_conto_fornitori.F_IdContoTransitorio()

        StringaSpeseRipartite = StringaSpeseRipartite & ")"
        StringaSpeseRipartite = StringaSpeseRipartite & " and  "
        StringaSpeseRipartite = StringaSpeseRipartite & " ("
        StringaSpeseRipartite = StringaSpeseRipartite & " " & NomeContabilità & ".NumeroTransazione = zz.NumeroTransazione"
        StringaSpeseRipartite = StringaSpeseRipartite & " AND " & NomeContabilità & ".IdSede = zz.IdSede "
        StringaSpeseRipartite = StringaSpeseRipartite & ")"
        StringaSpeseRipartite = StringaSpeseRipartite & " )"
        StringaSpeseRipartite = StringaSpeseRipartite & " )"

    End Function

    ''' <summary>
    ''' Returns a tail with two date windows. Datatransazione must lie in DataInizioR..DataFineR,
    ''' and DataReport (when Option5 is True) or Datatransazione must lie in DataInizio..DataFine. A
    ''' row is kept only when both windows hold.
    ''' </summary>
    Public Function StringaSpeseNonValorizzate(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef DataInizioR As Date, _
                                       ByRef DataFineR As Date, ByRef Option5 As Boolean) As String
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        StringaSpeseNonValorizzate = " FROM "
        StringaSpeseNonValorizzate = StringaSpeseNonValorizzate & " " & NomeContabilità & ""

        StringaSpeseNonValorizzate = StringaSpeseNonValorizzate & " where "
        StringaSpeseNonValorizzate = StringaSpeseNonValorizzate & " ( " & NomeContabilità & ".Datatransazione"
        StringaSpeseNonValorizzate = StringaSpeseNonValorizzate & " Between "
        StringaSpeseNonValorizzate = StringaSpeseNonValorizzate & StringaData(DataInizioR)
        StringaSpeseNonValorizzate = StringaSpeseNonValorizzate & " And "
        StringaSpeseNonValorizzate = StringaSpeseNonValorizzate & StringaData(DataFineR)
        StringaSpeseNonValorizzate = StringaSpeseNonValorizzate & ") "
        StringaSpeseNonValorizzate = StringaSpeseNonValorizzate & " and "
        ' With Option5 False both tests are on Datatransazione, so only the overlap counts: for
        ' windows of days 1..31 and 10..20 of one month, only days 10..20 pass.
        If Option5 = True Then
            StringaSpeseNonValorizzate = StringaSpeseNonValorizzate & " ( " & NomeContabilità & ".DataReport"
        Else
            StringaSpeseNonValorizzate = StringaSpeseNonValorizzate & " ( " & NomeContabilità & ".Datatransazione"
        End If
        StringaSpeseNonValorizzate = StringaSpeseNonValorizzate & " Between " & StringaData(DataInizio)
        StringaSpeseNonValorizzate = StringaSpeseNonValorizzate & " And"
        StringaSpeseNonValorizzate = StringaSpeseNonValorizzate & StringaData(DataFine)
        StringaSpeseNonValorizzate = StringaSpeseNonValorizzate & ") "


        StringaSpeseNonValorizzate = StringaSpeseNonValorizzate & " AND "
        StringaSpeseNonValorizzate = StringaSpeseNonValorizzate & " (idprogetto = " & Id_Progetto
        If S_Unione = True Then
            StringaSpeseNonValorizzate = StringaSpeseNonValorizzate & Stringa_UnioneP
        End If
        StringaSpeseNonValorizzate = StringaSpeseNonValorizzate & ") "

        StringaSpeseNonValorizzate = StringaSpeseNonValorizzate & " and "

        StringaSpeseNonValorizzate = StringaSpeseNonValorizzate & " ( "
        ' NOT EXISTS keeps a transaction only when none of its lines at the same site is on an
        ' account with idmastro 1 or above 4. Lines on idmastro 2, 3 and 4 are allowed.
        StringaSpeseNonValorizzate = StringaSpeseNonValorizzate & " not EXISTS"
        StringaSpeseNonValorizzate = StringaSpeseNonValorizzate & " ("

        StringaSpeseNonValorizzate = StringaSpeseNonValorizzate & "SELECT  numerotransazione FROM  " _
                    & NomeContabilità & " AS C "
        ' The inner join drops lines whose idconto has no row in conti, so such lines never
        ' exclude a transaction. A NULL idmastro matches neither test.
        StringaSpeseNonValorizzate = StringaSpeseNonValorizzate & "inner join conti on conti.idconto = c.idconto "
        StringaSpeseNonValorizzate = StringaSpeseNonValorizzate & " where ("
        StringaSpeseNonValorizzate = StringaSpeseNonValorizzate & " conti.idmastro = 1 or conti.idmastro > 4"
        StringaSpeseNonValorizzate = StringaSpeseNonValorizzate & ")"
        StringaSpeseNonValorizzate = StringaSpeseNonValorizzate & " and  "
        StringaSpeseNonValorizzate = StringaSpeseNonValorizzate & " ("
        StringaSpeseNonValorizzate = StringaSpeseNonValorizzate & " " & NomeContabilità & ".NumeroTransazione = c.NumeroTransazione"
        StringaSpeseNonValorizzate = StringaSpeseNonValorizzate & " AND " & NomeContabilità & ".IdSede = c.IdSede "
        StringaSpeseNonValorizzate = StringaSpeseNonValorizzate & ")"
        StringaSpeseNonValorizzate = StringaSpeseNonValorizzate & " )"
        StringaSpeseNonValorizzate = StringaSpeseNonValorizzate & " )"

    End Function

    ''' <summary>
    ''' Returns a two-window tail like StringaSpeseNonValorizzate. Its EXISTS test keeps
    ''' transactions that have a line meeting the StringaFinCash condition or a line with idcontatto
    ''' above 0.
    ''' </summary>
    Public Function StringaSpeseCashMae(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef DataInizioR As Date, _
                                       ByRef DataFineR As Date, ByRef Option5 As Boolean) As String
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        'questa è la stringa per la FASE CASH
        StringaSpeseCashMae = " FROM "
        StringaSpeseCashMae = StringaSpeseCashMae & " " & NomeContabilità & ""
        StringaSpeseCashMae = StringaSpeseCashMae & " where "
        StringaSpeseCashMae = StringaSpeseCashMae & " ( " & NomeContabilità & ".dataTransazione "
        StringaSpeseCashMae = StringaSpeseCashMae & " Between "
        ' This first window writes its dates by hand. Year, Month and Day give unpadded parts, so
        ' day 5 of month 3 becomes 'YYYY-3-5', which CONVERT with style 102 reads as year, month,
        ' day.
        StringaSpeseCashMae = StringaSpeseCashMae & " CONVERT(DATETIME, '" & Year(DataInizioR) & "-" & Month(DataInizioR) & "-" & Day(DataInizioR) & "', 102)"
        StringaSpeseCashMae = StringaSpeseCashMae & " And"
        StringaSpeseCashMae = StringaSpeseCashMae & " CONVERT(DATETIME, '" & Year(DataFineR) & "-" & Month(DataFineR) & "-" & Day(DataFineR) & "', 102)"
        StringaSpeseCashMae = StringaSpeseCashMae & ") "
        StringaSpeseCashMae = StringaSpeseCashMae & " and "
        If Option5 = True Then
            StringaSpeseCashMae = StringaSpeseCashMae & " ( " & NomeContabilità & ".DataReport"
        Else
            StringaSpeseCashMae = StringaSpeseCashMae & " ( " & NomeContabilità & ".dataTransazione "
        End If
        StringaSpeseCashMae = StringaSpeseCashMae & " Between " & StringaData(DataInizio)
        StringaSpeseCashMae = StringaSpeseCashMae & " And"
        StringaSpeseCashMae = StringaSpeseCashMae & StringaData(DataFine)
        StringaSpeseCashMae = StringaSpeseCashMae & ") "

        StringaSpeseCashMae = StringaSpeseCashMae & " AND "
        StringaSpeseCashMae = StringaSpeseCashMae & " (idprogetto = " & Id_Progetto
        If S_Unione = True Then
            StringaSpeseCashMae = StringaSpeseCashMae & Stringa_UnioneP
        End If
        StringaSpeseCashMae = StringaSpeseCashMae & ") "

        StringaSpeseCashMae = StringaSpeseCashMae & "and "

        StringaSpeseCashMae = StringaSpeseCashMae & " ( "
        StringaSpeseCashMae = StringaSpeseCashMae & "EXISTS"
        StringaSpeseCashMae = StringaSpeseCashMae & " ("

        StringaSpeseCashMae = StringaSpeseCashMae & "SELECT  numerotransazione FROM  " _
                    & NomeContabilità & " AS C "
        StringaSpeseCashMae = StringaSpeseCashMae & vbCrLf & "   inner join conti COn on con.idconto = c.idconto"
        StringaSpeseCashMae = StringaSpeseCashMae & " where "
        StringaSpeseCashMae = StringaSpeseCashMae & "("
        StringaSpeseCashMae = StringaSpeseCashMae & "("
        ' The StringaFinCash text is inserted verbatim inside these parentheses, so it can only
        ' refer to the aliases in scope here: C for the ledger line and Con for its account.
        StringaSpeseCashMae = StringaSpeseCashMae & Funzioni_leggi_conto_fornitori.StringaFinCash()
        StringaSpeseCashMae = StringaSpeseCashMae & " OR"
        ' A line linked to a contact qualifies on its own, even when the StringaFinCash condition
        ' is false for it.
        StringaSpeseCashMae = StringaSpeseCashMae & " (C.idcontatto > 0) "
        StringaSpeseCashMae = StringaSpeseCashMae & ")"
        StringaSpeseCashMae = StringaSpeseCashMae & " )"
        StringaSpeseCashMae = StringaSpeseCashMae & " and  "
        StringaSpeseCashMae = StringaSpeseCashMae & " ("
        StringaSpeseCashMae = StringaSpeseCashMae & " " & NomeContabilità & ".NumeroTransazione = c.NumeroTransazione"
        StringaSpeseCashMae = StringaSpeseCashMae & " AND " & NomeContabilità & ".IdSede = c.IdSede "
        StringaSpeseCashMae = StringaSpeseCashMae & ")"
        ' Closes the EXISTS and then the group opened before it.
        StringaSpeseCashMae = StringaSpeseCashMae & " ))"

    End Function

    ''' <summary>
    ''' Ensures the table BudgetsMae exists and rebuilds the view PreparaStampaTabBudgetsMae, which
    ''' summarises it for the current project and the period Id_periodo. All errors are ignored, so
    ''' the caller learns nothing of an existing table, a missing view or a failed create.
    ''' </summary>
    Public Sub CreaVisteUn(ByRef Id_periodo As Integer)
        On Error Resume Next

        If IsNt(NomeContabilità) Then
            NomeContabilità = "Partitadoppia"
        End If
        ' CREATE TABLE fails when BudgetsMae already exists, and with errors resumed this step
        ' only creates a missing table. Existing rows are kept, and a column added to this list is
        ' not added to an existing table.
        sql = "CREATE TABLE [BudgetsMae] ("
        sql = sql & vbCrLf & " [IdAutonumber] int NOT NULL identity(1,1),"
        sql = sql & vbCrLf & " [IdProgetto] int NULL,"
        sql = sql & vbCrLf & " [DataInizio] smalldatetime NULL,"
        sql = sql & vbCrLf & " [DataFine] smalldatetime NULL,"
        sql = sql & vbCrLf & " [Interim] int NULL,"
        ' ResiduoImpegnato is a bit flag, while ResiduoImpegnato1 is the money column; the view
        ' groups by the first and sums the second.
        sql = sql & vbCrLf & " [ResiduoImpegnato] bit not NULL default 0,"
        sql = sql & vbCrLf & " [IdConto] int NULL,"
        sql = sql & vbCrLf & " [IdValuta] int NULL,"
        sql = sql & vbCrLf & " [BudgetItem] nvarchar (40) NULL,"
        sql = sql & vbCrLf & " [NomeConto] nvarchar (100) NULL,"
        sql = sql & vbCrLf & " [BudgetTotale] money not NULL default 0,"
        sql = sql & vbCrLf & " [Variazioni] money not NULL default 0,"
        sql = sql & vbCrLf & " [Compensazioni] money not NULL default 0,"
        sql = sql & vbCrLf & " [CostoTotale] money not NULL default 0,"
        sql = sql & vbCrLf & " CostoTotaleCash money  not NULL default 0, "
        sql = sql & vbCrLf & " [CostoMae] money not NULL default 0,"
        sql = sql & vbCrLf & " [OngMonetario] money not NULL default 0,"
        sql = sql & vbCrLf & " [OngValorizzato] money not NULL default 0,"
        sql = sql & vbCrLf & " [Terzi] money not NULL default 0,"
        sql = sql & vbCrLf & " [Altri] money not NULL default 0,"
        sql = sql & vbCrLf & " [CostoTotaleLoco] money not NULL default 0,"
        sql = sql & vbCrLf & " [CostoTotaleNonLoco] money not NULL default 0,"
        sql = sql & vbCrLf & " [ImportoAmmissibile] money not NULL default 0,"
        sql = sql & vbCrLf & " [ImportoNonAmmissibile] money not NULL default 0,"
        sql = sql & vbCrLf & " [ResiduoAttivo] money not NULL default 0,"
        sql = sql & vbCrLf & " [ResiduoImpegnato1] money not NULL default 0,"
        sql = sql & vbCrLf & " [SpeseAnticipate] money not NULL default 0,"
        sql = sql & vbCrLf & " [QuotaTerzi] money not NULL default 0,"
        sql = sql & vbCrLf & " [QuotaOng] money not NULL default 0,"
        sql = sql & vbCrLf & " [QuotaOngV] money not NULL default 0,"
        sql = sql & vbCrLf & " [QuotaAltri] money not NULL default 0,"
        sql = sql & vbCrLf & " [IdContatto] int not NULL default 0,"
        sql = sql & vbCrLf & " [CostoFornitori] decimal(18,2) not NULL default 0,"
        sql = sql & vbCrLf & " [FornitoriPrecedente] decimal(18,2) not NULL default 0,"
        sql = sql & vbCrLf & " [FornitoriIncrementi] decimal(18,2) not NULL default 0,"
        sql = sql & vbCrLf & " [FornitoriDecrementi] decimal(18,2) not NULL default 0,"
        sql = sql & vbCrLf & " [FornitoriSaldo] decimal(18,2) not NULL default 0"
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)


        ' The view is dropped first because CREATE VIEW cannot replace an existing one; a failed
        ' drop on a first run is ignored.
        sql = "drop view PreparaStampaTabBudgetsMae"
        cn.Execute(sql)

        sql = " CREATE VIEW [PreparaStampaTabBudgetsMae] AS "
        sql = sql & vbCrLf & " ( select "
        sql = sql & vbCrLf & " IdProgetto, "
        sql = sql & vbCrLf & " DataInizio,"
        sql = sql & vbCrLf & " DataFine,"
        sql = sql & vbCrLf & " Interim, "
        sql = sql & vbCrLf & " ResiduoImpegnato,"
        sql = sql & vbCrLf & " IdConto, "
        sql = sql & vbCrLf & " BudgetItem,"
        sql = sql & vbCrLf & " NomeConto,"
        ' Each total is summed over its group and cast to decimal(18,2), including the columns
        ' already stored as decimal, so every total has one type.
        sql = sql & vbCrLf & " Cast((sum(BudgetTotale))  AS decimal(18, 2)) as BudgetTotale,"
        sql = sql & vbCrLf & " Cast((sum(Variazioni))  AS decimal(18, 2)) as   Variazioni,"
        sql = sql & vbCrLf & " Cast((sum(Compensazioni))  AS decimal(18, 2)) as  Compensazioni ,"
        sql = sql & vbCrLf & " Cast((sum(CostoTotale))  AS decimal(18, 2)) as  CostoTotale , "
        sql = sql & vbCrLf & " Cast((sum(CostoTotaleCash))  AS decimal(18, 2)) as  CostoTotaleCash , "
        sql = sql & vbCrLf & " Cast((sum(OngValorizzato))  AS decimal(18, 2)) as  OngValorizzato ,"
        sql = sql & vbCrLf & " Cast((sum(Terzi))  AS decimal(18, 2)) as  Terzi ,"
        sql = sql & vbCrLf & " Cast((sum(Altri))  AS decimal(18, 2)) as Altri  ,"
        sql = sql & vbCrLf & " Cast((sum(ImportoAmmissibile))  AS decimal(18, 2)) as  ImportoAmmissibile ,"
        sql = sql & vbCrLf & " Cast((sum(ImportoNonAmmissibile))  AS decimal(18, 2)) as  ImportoNonAmmissibile ,"
        sql = sql & vbCrLf & " Cast((sum(ResiduoAttivo))  AS decimal(18, 2)) as  ResiduoAttivo ,"
        sql = sql & vbCrLf & " Cast((sum(ResiduoImpegnato1))  AS decimal(18, 2)) as ResiduoImpegnato1  ,"
        sql = sql & vbCrLf & " Cast((sum(SpeseAnticipate))  AS decimal(18, 2)) as SpeseAnticipate  ,"
        sql = sql & vbCrLf & " Cast((sum(CostoMae))  AS decimal(18, 2)) as CostoMae  ,"
        sql = sql & vbCrLf & " Cast((sum(OngMonetario))  AS decimal(18, 2)) as OngMonetario  ,"
        sql = sql & vbCrLf & " Cast((sum(CostoTotaleLoco))  AS decimal(18, 2)) as  CostoTotaleLoco ,"
        sql = sql & vbCrLf & " Cast((sum(CostoTotaleNonLoco))  AS decimal(18, 2)) as CostoTotaleNonLoco,  "
        sql = sql & vbCrLf & " Cast((sum(CostoFornitori))  AS decimal(18, 2)) as CostoFornitori,"
        sql = sql & vbCrLf & " Cast((sum(FornitoriPrecedente))  AS decimal(18, 2)) as FornitoriPrecedente,"
        sql = sql & vbCrLf & " Cast((sum(FornitoriIncrementi))  AS decimal(18, 2)) as FornitoriIncrementi,"
        sql = sql & vbCrLf & " Cast((sum(FornitoriDecrementi))  AS decimal(18, 2)) as FornitoriDecrementi,"
        sql = sql & vbCrLf & " Cast((sum(FornitoriSaldo))  AS decimal(18, 2)) as FornitoriSaldo"
        sql = sql & vbCrLf & " from BudgetsMae"
        sql = sql & vbCrLf & " where"
        ' Id_Progetto and Id_periodo are written in as literals, so the view shows only the
        ' project and period current at this call until it is rebuilt. Rows for project 7 and
        ' interim 2 appear only after a call made with those values.
        sql = sql & vbCrLf & " (idprogetto = " & Id_Progetto
        sql = sql & vbCrLf & ") "
        sql = sql & vbCrLf & " and"
        sql = sql & vbCrLf & " interim = " & Id_periodo

        ' IdValuta, IdContatto and the Quota columns are neither grouped nor selected. Rows
        ' differing only in them are summed into one row, and their values are not shown.
        sql = sql & vbCrLf & " group by"
        sql = sql & vbCrLf & " IdProgetto, "
        sql = sql & vbCrLf & " DataInizio,"
        sql = sql & vbCrLf & " DataFine,"
        sql = sql & vbCrLf & " Interim, "
        sql = sql & vbCrLf & " ResiduoImpegnato,"
        sql = sql & vbCrLf & " IdConto, "
        sql = sql & vbCrLf & " BudgetItem,"
        sql = sql & vbCrLf & " NomeConto"
        sql = sql & vbCrLf & " )"

        cn.Execute(sql)

    End Sub

End Module
