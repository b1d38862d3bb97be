' Builds SQL Server views for expense reports over a ledger table whose name is kept in
' NomeContabilità, which falls back to Partitadoppia when IsNt reports it unset. Each of the four
' Sub methods drops and recreates one view. They share one column list and differ in the view name
' and in the helper that supplies the FROM/WHERE tail. StringaLocoMae builds a tail of that kind:
' two date ranges, a project filter and a correlated EXISTS. The two cash builders store the
' project's site status in C_Stato, and StringaLocoMae reads that value, so its status branch
' depends on which builder ran last.
Partial Module QueryMae
    ''' <summary>
    ''' IdCassa through IdDonor are only passed to IdgruppoLeggiCash at the start of the two cash
    ''' builders; no other code in this module reads them.
    ''' </summary>
    Dim IdCassa As Double
    Private IdBanca As Double
    Private IdTerzi As Double
    Private IdTerzi1 As Double
    Private IdDonor As Integer
    Dim idTransf As Double
    Dim idTransf1 As Double
    ''' <summary>
    ''' Site status of the current project, set by the two cash builders and read by StringaLocoMae;
    ''' it starts at 0, which leaves out the contact-status branch.
    ''' </summary>
    Private C_Stato As Integer
    Private posizione_attuale As Integer
    ''' <summary>
    ''' Returns a FROM ... WHERE clause; a row must fall inside both date ranges, so in effect their
    ''' intersection, and Option5 picks DataReport instead of Datatransazione for both; dates are
    ''' written as year-month-day without zero padding inside CONVERT(DATETIME, ..., 102).
    ''' </summary>
    Public Function StringaLocoMae(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef DataInizioR As Date, ByRef DataFineR As Date, ByRef Option5 As Boolean) As String
        ' The default is written back to the shared name, so later builders use the same table.
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        StringaLocoMae = " FROM "
        StringaLocoMae = StringaLocoMae & " " & NomeContabilità & ""
        StringaLocoMae = StringaLocoMae & " where "
        If Option5 = True Then
            StringaLocoMae = StringaLocoMae & " ( " & NomeContabilità & ".DataReport"
        Else
            StringaLocoMae = StringaLocoMae & " ( " & NomeContabilità & ".Datatransazione"
        End If

        StringaLocoMae = StringaLocoMae & " Between "
        StringaLocoMae = StringaLocoMae & " CONVERT(DATETIME, '" & (Year(DataInizioR) & "-" & Month(DataInizioR) & "-" & Day(DataInizioR)) & "', 102)"
        StringaLocoMae = StringaLocoMae & " And"
        StringaLocoMae = StringaLocoMae & " CONVERT(DATETIME, '" & (Year(DataFineR) & "-" & Month(DataFineR) & "-" & Day(DataFineR)) & "', 102)"
        StringaLocoMae = StringaLocoMae & ") "
        ' The second range is ANDed with the first, so two ranges that do not overlap select no
        ' rows.
        StringaLocoMae = StringaLocoMae & " and "
        If Option5 = True Then
            StringaLocoMae = StringaLocoMae & " ( " & NomeContabilità & ".DataReport"
        Else
            StringaLocoMae = StringaLocoMae & " ( " & NomeContabilità & ".Datatransazione"
        End If

        StringaLocoMae = StringaLocoMae & " Between "
        StringaLocoMae = StringaLocoMae & " CONVERT(DATETIME, '" & (Year(DataInizio) & "-" & Month(DataInizio) & "-" & Day(DataInizio)) & "', 102)"
        StringaLocoMae = StringaLocoMae & " And"
        StringaLocoMae = StringaLocoMae & " CONVERT(DATETIME, '" & (Year(DataFine) & "-" & Month(DataFine) & "-" & Day(DataFine)) & "', 102)"
        StringaLocoMae = StringaLocoMae & ") "
        StringaLocoMae = StringaLocoMae & " AND "
        ' Stringa_UnioneP is added inside the same parentheses as the project test, so its text
        ' must continue that expression for the closing parenthesis to match.
        StringaLocoMae = StringaLocoMae & " (idprogetto = " & Id_Progetto
        If S_Unione = True Then
            StringaLocoMae = StringaLocoMae & Stringa_UnioneP
        End If

        StringaLocoMae = StringaLocoMae & ") "
        StringaLocoMae = StringaLocoMae & "and "
        StringaLocoMae = StringaLocoMae & " ( "
        ' Keeps a ledger row when any row with the same NumeroTransazione and IdSede passes the
        ' cash test from StringaFinCashLoco; the LEFT JOIN on contatti keeps rows without a
        ' contact eligible for that test.
        StringaLocoMae = StringaLocoMae & "EXISTS"
        StringaLocoMae = StringaLocoMae & " ("
        StringaLocoMae = StringaLocoMae & "SELECT  numerotransazione FROM  " & NomeContabilità & " AS C "
        StringaLocoMae = StringaLocoMae & " INNER JOIN conti ON C.IDConto = conti.IdConto"
        StringaLocoMae = StringaLocoMae & " left JOIN contatti "
        StringaLocoMae = StringaLocoMae & " ON C.IDcontatto = contatti.IDcontatto"
        StringaLocoMae = StringaLocoMae & " where "
        StringaLocoMae = StringaLocoMae & "("
        StringaLocoMae = StringaLocoMae & "("
        StringaLocoMae = StringaLocoMae & StringaFinCashLoco()
        StringaLocoMae = StringaLocoMae & ")"
        ' With C_Stato of 2, for instance, a row also qualifies when its contact id is positive
        ' and that contact's IdStato is above 1; with 0 or 1 only the cash test applies.
        If C_Stato > 1 Then
            StringaLocoMae = StringaLocoMae & " or"
            StringaLocoMae = StringaLocoMae & " (C.idcontatto >0 "
            StringaLocoMae = StringaLocoMae & " And"
            StringaLocoMae = StringaLocoMae & " contatti.IdStato > 1"
            StringaLocoMae = StringaLocoMae & ")"
        End If
        StringaLocoMae = StringaLocoMae & " )"
        StringaLocoMae = StringaLocoMae & " and  "
        StringaLocoMae = StringaLocoMae & " ("
        StringaLocoMae = StringaLocoMae & " " & NomeContabilità & ".NumeroTransazione = c.NumeroTransazione"
        StringaLocoMae = StringaLocoMae & " AND " & NomeContabilità & ".IdSede = c.IdSede "
        StringaLocoMae = StringaLocoMae & ")"
        ' Closes the EXISTS subquery and then the group opened just before EXISTS, balancing the
        ' two opening parentheses added there.
        StringaLocoMae = StringaLocoMae & " ))"
    End Function
    ''' <summary>
    ''' The parameters come end date first and start date second, while the tail helper takes start
    ''' then end, so callers passing by position must keep this order.
    ''' </summary>
    Public Sub StampaSpesoCashInterimMae(ByRef DataFine As Date, ByRef DataInizio As Date, ByRef DataFineR As Date, ByRef DataInizioR As Date, ByRef Option5 As Boolean)
        Dim RdoProgetto As ADODB.Recordset

        IdgruppoLeggiCash(IdCassa, IdBanca, idTransf, idTransf1, IdTerzi, IdTerzi1, IdDonor)

        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        ' Reads IdStato from the first project row joined to its site; the value is stored in
        ' C_Stato before the view is built.
        TblInput = "select progetti.idsede, idstato from progetti"
        TblInput = TblInput & " inner join elencosedi on progetti.idsede = elencosedi.idsede"
        TblInput = TblInput & " where id =" & Id_Progetto

        RdoProgetto = New ADODB.Recordset
        RdoProgetto.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        C_Stato = RdoProgetto.Fields("IdStato").Value
        RdoProgetto.Close()

        ' Errors are ignored from here so that dropping a view that does not exist yet does not
        ' stop the rebuild.
        On Error Resume Next
        sql = "drop view PreparaStampaSpesoCash"
        cn.Execute(sql)
        sql = " CREATE VIEW [PreparaStampaSpesoCash] AS "
        sql = sql & vbCrLf & " SELECT TOP 100 PERCENT "
        sql = sql & vbCrLf & " " & NomeContabilità & ".IDConto, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".idValuta, "
        sql = sql & StringaData(DataInizio) & " as DataInizio, "
        sql = sql & StringaData(DataFine) & " as datafine, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".NumeroTransazione, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".idprogettorendiconto, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".idsedecompetenza, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".datatransazione, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".DataReport, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".description, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".Ref_Nr, "
        ' Net amounts are rounded to two decimals by the cast: deposits 150.456 with withdrawals
        ' 20 give 130.46; eurodepositi is DareRendiconto minus AvereRendiconto, handled the same
        ' way.
        sql = sql & vbCrLf & " cast((" & NomeContabilità & ".importoDepositi-"
        sql = sql & vbCrLf & " " & NomeContabilità & ".importoprelievi)  AS decimal(18, 2)) as importoDepositi,"
        sql = sql & vbCrLf & " cast((" & NomeContabilità & ".DareRendiconto-"
        sql = sql & vbCrLf & " " & NomeContabilità & ".AvereRendiconto)  AS decimal(18, 2)) as eurodepositi,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".idsede "
        ' The FROM/WHERE tail comes from StringaSpeseCashMae, which receives both date ranges and
        ' Option5.
        sql = sql & StringaSpeseCashMae(DataInizio, DataFine, DataInizioR, DataFineR, Option5)

        ' If CREATE VIEW fails, the handler resumes at Exit Sub with no message, so the view stays
        ' dropped.
        On Error GoTo L0

        cn.Execute(sql)
        Exit Sub
L0:
        Resume Next

    End Sub
    ''' <summary>
    ''' Same steps as StampaSpesoCashInterimMae, but it reads the full project row, builds
    ''' StampaSpesoCashUn from StringaSpeseCashUn, and shows the error text if creation fails.
    ''' </summary>
    Public Sub StampaSpesoCashInterimUn(ByRef DataFine As Date, ByRef DataInizio As Date, ByRef DataFineR As Date, ByRef DataInizioR As Date, ByRef Option5 As Boolean)
        Dim RdoProgetto As ADODB.Recordset

        IdgruppoLeggiCash(IdCassa, IdBanca, idTransf, idTransf1, IdTerzi, IdTerzi1, IdDonor)

        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        TblInput = "select * from progetti"
        TblInput = TblInput & " inner join elencosedi on progetti.idsede = elencosedi.idsede"
        TblInput = TblInput & " where id =" & Id_Progetto

        RdoProgetto = New ADODB.Recordset
        RdoProgetto.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' This overwrites any C_Stato set by the other cash builder, so the last one to run
        ' decides the status branch.
        C_Stato = RdoProgetto.Fields("IdStato").Value
        RdoProgetto.Close()

        On Error Resume Next
        sql = "drop view StampaSpesoCashUn"
        cn.Execute(sql)
        sql = " CREATE VIEW [StampaSpesoCashUn] AS "
        sql = sql & vbCrLf & " SELECT TOP 100 PERCENT "
        sql = sql & vbCrLf & " " & NomeContabilità & ".IDConto, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".idValuta, "
        sql = sql & StringaData(DataInizio) & " as DataInizio, "
        sql = sql & StringaData(DataFine) & " as datafine, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".NumeroTransazione, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".idprogettorendiconto, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".idsedecompetenza, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".datatransazione, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".DataReport, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".description, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".Ref_Nr, "
        sql = sql & vbCrLf & " cast((" & NomeContabilità & ".importoDepositi-"
        sql = sql & vbCrLf & " " & NomeContabilità & ".importoprelievi)  AS decimal(18, 2)) as importoDepositi,"
        sql = sql & vbCrLf & " cast((" & NomeContabilità & ".DareRendiconto-"
        sql = sql & vbCrLf & " " & NomeContabilità & ".AvereRendiconto)  AS decimal(18, 2)) as eurodepositi,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".idsede "
        sql = sql & StringaSpeseCashUn(DataInizio, DataFine, DataInizioR, DataFineR, Option5)

        On Error GoTo L0
        cn.Execute(sql)
        Exit Sub
L0:
        ' The message is shown, then execution resumes at Exit Sub.
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Builds StampaSpesoRipartitoUn from StringaSpeseRipartite; it makes no status lookup and no
    ''' IdgruppoLeggiCash call, so C_Stato and the group fields keep their earlier values.
    ''' </summary>
    Public Sub StampaSpesoRipartitoInterimUn(ByRef DataFine As Date, ByRef DataInizio As Date, ByRef DataFineR As Date, ByRef DataInizioR As Date, ByRef Option5 As Boolean)

        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        ' Set before the drop so that a missing view does not stop the rebuild.
        On Error Resume Next
        sql = "drop view StampaSpesoRipartitoUn"
        cn.Execute(sql)
        sql = " CREATE VIEW [StampaSpesoRipartitoUn] AS "
        sql = sql & vbCrLf & " SELECT TOP 100 PERCENT "
        sql = sql & vbCrLf & " " & NomeContabilità & ".IDConto, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".idValuta, "
        sql = sql & StringaData(DataInizio) & " as DataInizio, "
        sql = sql & StringaData(DataFine) & " as datafine, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".NumeroTransazione, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".idprogettorendiconto, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".idsedecompetenza, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".datatransazione, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".DataReport, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".description, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".Ref_Nr, "
        sql = sql & vbCrLf & " cast((" & NomeContabilità & ".importoDepositi-"
        sql = sql & vbCrLf & " " & NomeContabilità & ".importoprelievi)  AS decimal(18, 2)) as importoDepositi,"
        sql = sql & vbCrLf & " cast((" & NomeContabilità & ".DareRendiconto-"
        sql = sql & vbCrLf & " " & NomeContabilità & ".AvereRendiconto)  AS decimal(18, 2)) as eurodepositi,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".idsede "
        sql = sql & StringaSpeseRipartite(DataInizio, DataFine, DataInizioR, DataFineR, Option5)

        ' A failed CREATE VIEW is skipped without notice.
        On Error GoTo L0

        cn.Execute(sql)
        Exit Sub
L0:
        Resume Next

    End Sub
    ''' <summary>
    ''' Builds StampaSpesoADebitoFornitoriUn from StringaSpeseFornitoreUn with the same columns;
    ''' like the split-expense builder, it does not touch C_Stato.
    ''' </summary>
    Public Sub StampaSpesoADebitoFornitoriUn(ByRef DataFine As Date, ByRef DataInizio As Date, ByRef DataFineR As Date, ByRef DataInizioR As Date, ByRef Option5 As Boolean)

        ' Errors are ignored from the start, including during the table-name default, until the
        ' handler is switched on before CREATE VIEW.
        On Error Resume Next

        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        sql = "drop view StampaSpesoADebitoFornitoriUn"
        cn.Execute(sql)
        sql = " CREATE VIEW [StampaSpesoADebitoFornitoriUn] AS "
        sql = sql & vbCrLf & " SELECT TOP 100 PERCENT "
        sql = sql & vbCrLf & " " & NomeContabilità & ".IDConto, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".idValuta, "
        sql = sql & StringaData(DataInizio) & " as DataInizio, "
        sql = sql & StringaData(DataFine) & " as datafine, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".NumeroTransazione, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".idprogettorendiconto, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".idsedecompetenza, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".datatransazione, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".DataReport, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".description, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".Ref_Nr, "
        sql = sql & vbCrLf & " cast((" & NomeContabilità & ".importoDepositi-"
        sql = sql & vbCrLf & " " & NomeContabilità & ".importoprelievi)  AS decimal(18, 2)) as importoDepositi,"
        sql = sql & vbCrLf & " cast((" & NomeContabilità & ".DareRendiconto-"
        sql = sql & vbCrLf & " " & NomeContabilità & ".AvereRendiconto)  AS decimal(18, 2)) as eurodepositi,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".idsede "
        sql = sql & StringaSpeseFornitoreUn(DataInizio, DataFine, DataInizioR, DataFineR, Option5)

        ' As in the other builders, L0 resumes at Exit Sub, so a failed creation leaves no view
        ' and no message.
        On Error GoTo L0
        cn.Execute(sql)
        Exit Sub
L0:
        Resume Next

    End Sub
End Module
