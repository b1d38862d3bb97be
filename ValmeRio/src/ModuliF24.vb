''' <summary>
''' Sums payroll, payee and ledger amounts for one contact or one transaction, and returns each
''' total as a Double. Most functions build one SQL aggregate over the payslip tables (bustetesta
''' and its children) and then a second over the payee tables (percipientitesta and its children),
''' passing the same id to both. F24Quiescenza and F24AltriOneri instead filter partitadoppia by
''' transaction number and site through the reclassification tables. Every function uses the
''' module-level Ssql text and the single rcd recordset on the connection cn, so calls must run one
''' after another and never overlap.
''' </summary>
Module ModuliF24
    ''' <summary>
    ''' Rebuilt from its first fragment before every query, so it only ever holds the SQL of the
    ''' query being run.
    ''' </summary>
    Dim Ssql As String
    ''' <summary>
    ''' Shared by all functions; each Open needs the previous query's Close to have run, which is
    ''' why every query block ends with rcd.Close.
    ''' </summary>
    Dim rcd As New ADODB.Recordset
    ''' <summary>
    ''' Returns credit minus debit over the IRPEF rows of one payslip, then of one payee record.
    ''' There is no explicit reset, so the result starts at the Double default of 0. The second sum
    ''' overwrites the first whenever it is not null. For example, a payslip total of 150 with no
    ''' payee rows returns 150, but a payslip total of 150 with payee rows summing to 80 returns 80.
    ''' </summary>
    Public Function F24Irpef(ByRef idContatto As Double, ByRef IdBusta As Double) As Double
        Ssql = "SELECT "
        Ssql = Ssql & " Sum(ImportoAvere-ImportoDare) as ImportoTotale"
        Ssql = Ssql & " FROM         "
        Ssql = Ssql & " Bustepagairpef inner join bustetesta A on  A.idbusta = bustepagairpef.idbusta "
        Ssql = Ssql & " WHERE     "
        Ssql = Ssql & " Bustepagairpef.idbusta= " & IdBusta
        Ssql = Ssql & " AND  A.idcontatto=" & idContatto
        ' An aggregate without GROUP BY yields one row even when nothing matches, with a NULL sum.
        ' The EOF test therefore rarely fails, and the value is only copied when IsNt returns
        ' False.
        rcd.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rcd.EOF = False Then
            If IsNt(rcd.Fields("ImportoTotale").Value) = False Then F24Irpef = rcd.Fields("ImportoTotale").Value
        End If
        rcd.Close()

        Ssql = "SELECT "
        Ssql = Ssql & " Sum(ImportoAvere-ImportoDare) as ImportoTotale"
        Ssql = Ssql & " FROM         "
        Ssql = Ssql & " percipientiirpef inner join percipientitesta A on  A.idpercipienti = percipientiirpef.idpercipienti "
        Ssql = Ssql & " WHERE     "
        ' The id given as IdBusta is reused here as a payee header key, so a number present in
        ' both tables is read from both.
        Ssql = Ssql & " percipientiirpef.idpercipienti= " & IdBusta
        Ssql = Ssql & " AND  A.idcontatto=" & idContatto
        rcd.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rcd.EOF = False Then
            If IsNt(rcd.Fields("ImportoTotale").Value) = False Then F24Irpef = rcd.Fields("ImportoTotale").Value
        End If
        rcd.Close()
    End Function
    ''' <summary>
    ''' Adds all four INPS and INAIL columns, employee and employer, so the result equals
    ''' F24OneriPrevidenziali plus F24OneriPrevidenzialiQuotaOng on the same table. For example,
    ''' employee 100+10 and employer 300+20 give 430.
    ''' </summary>
    Public Function F24DebitiPrevidenza(ByRef idContatto As Double, ByRef IdBusta As Double) As Double
        F24DebitiPrevidenza = 0
        Ssql = " SELECT "
        Ssql = Ssql & " Sum(A.Inpsdipendente+A.inaildipendente+A.InailDatore+A.inpsdatore) as ImportoTotale"
        Ssql = Ssql & " FROM         "
        Ssql = Ssql & " Bustetesta A"
        Ssql = Ssql & " WHERE     "
        Ssql = Ssql & " idbusta= " & IdBusta
        Ssql = Ssql & " AND  A.idcontatto=" & idContatto
        rcd.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rcd.EOF = False Then
            If IsNt(rcd.Fields("ImportoTotale").Value) = False Then F24DebitiPrevidenza = rcd.Fields("ImportoTotale").Value
        End If
        rcd.Close()


        ' Same sum over the payee header. A non-null result replaces the payslip total rather than
        ' adding to it.
        Ssql = " SELECT "
        Ssql = Ssql & " Sum(A.Inpsdipendente+A.inaildipendente+A.InailDatore+A.inpsdatore) as ImportoTotale"
        Ssql = Ssql & " FROM         "
        Ssql = Ssql & " percipientitesta A"
        Ssql = Ssql & " WHERE     "
        Ssql = Ssql & " idpercipienti= " & IdBusta
        Ssql = Ssql & " AND  A.idcontatto=" & idContatto
        rcd.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rcd.EOF = False Then
            If IsNt(rcd.Fields("ImportoTotale").Value) = False Then F24DebitiPrevidenza = rcd.Fields("ImportoTotale").Value
        End If
        rcd.Close()


    End Function
    Public Function F24IVA(ByRef idContatto As Double, ByRef IdBusta As Double) As Double
        ' Only payee detail rows are read here; the payslip tables are not consulted for this
        ' amount.
        F24IVA = 0
        Ssql = " SELECT "
        Ssql = Ssql & " Sum(eurodepositi-europrelievi) as ImportoTotale"
        Ssql = Ssql & " FROM         "
        Ssql = Ssql & "  PercipientiDettaglio INNER JOIN"
        Ssql = Ssql & "  PercipientiTesta ON PercipientiDettaglio.IdPercipienti = PercipientiTesta.IdPercipienti "
        Ssql = Ssql & " WHERE     "
        Ssql = Ssql & " PercipientiDettaglio.idpercipienti= " & IdBusta
        Ssql = Ssql & " AND  idcontatto=" & idContatto
        ' NOT(IMPIVA=0) is unknown when IMPIVA is NULL, so rows with no VAT value are dropped
        ' along with rows whose VAT is 0.
        Ssql = Ssql & " AND  not(IMPIVA=0)"
        rcd.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rcd.EOF = False Then
            If IsNt(rcd.Fields("ImportoTotale").Value) = False Then F24IVA = rcd.Fields("ImportoTotale").Value
        End If
        rcd.Close()


    End Function
    ''' <summary>
    ''' Deposits minus withdrawals from the payslip detail, then from the payee detail restricted to
    ''' a positive IRPEF rate. The second sum replaces the first when not null.
    ''' </summary>
    Public Function F24Compensi(ByRef idContatto As Double, ByRef IdBusta As Double) As Double
        F24Compensi = 0
        Ssql = " SELECT "
        Ssql = Ssql & " Sum(eurodepositi-europrelievi) as ImportoTotale"
        Ssql = Ssql & " FROM         "
        Ssql = Ssql & " Bustedettaglio inner join bustetesta A on  A.idbusta = Bustedettaglio.idbusta "
        Ssql = Ssql & " WHERE     "
        Ssql = Ssql & " A.idbusta= " & IdBusta
        Ssql = Ssql & " AND  A.idcontatto=" & idContatto
        rcd.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rcd.EOF = False Then
            If IsNt(rcd.Fields("ImportoTotale").Value) = False Then F24Compensi = rcd.Fields("ImportoTotale").Value
        End If
        rcd.Close()

        Ssql = " SELECT "
        Ssql = Ssql & " Sum(eurodepositi-europrelievi) as ImportoTotale"
        Ssql = Ssql & " FROM         "
        Ssql = Ssql & " percipientidettaglio inner join percipientitesta A on  A.idpercipienti = percipientidettaglio.idpercipienti "
        Ssql = Ssql & " WHERE     "
        Ssql = Ssql & " A.idpercipienti= " & IdBusta
        Ssql = Ssql & " AND  A.idcontatto=" & idContatto
        ' Payee rows with a positive rate and a nonzero IMPIVA are counted both here and in
        ' F24IVA. Rows with a zero, negative or NULL rate are left out.
        Ssql = Ssql & " AND  aliquotairpef > 0"
        rcd.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rcd.EOF = False Then
            If IsNt(rcd.Fields("ImportoTotale").Value) = False Then F24Compensi = rcd.Fields("ImportoTotale").Value
        End If
        rcd.Close()

    End Function
    ''' <summary>
    ''' Plain average of the positive IRPEF rates on the payee rows, not weighted by amount: rates
    ''' 20 and 30 give 25 whatever the row totals. Returns 0 when no row has a positive rate,
    ''' because the average is then NULL.
    ''' </summary>
    Public Function F24Aliquota(ByRef idContatto As Double, ByRef IdBusta As Double) As Double
        F24Aliquota = 0
        Ssql = " SELECT "
        Ssql = Ssql & " AVG(Aliquotairpef) as ImportoTotale"
        Ssql = Ssql & " FROM         "
        Ssql = Ssql & " percipientidettaglio inner join percipientitesta A on  A.idpercipienti = percipientidettaglio.idpercipienti "
        Ssql = Ssql & " WHERE     "
        Ssql = Ssql & " A.idpercipienti= " & IdBusta
        Ssql = Ssql & " AND  A.idcontatto=" & idContatto
        Ssql = Ssql & " AND  aliquotairpef > 0"
        rcd.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rcd.EOF = False Then
            If IsNt(rcd.Fields("ImportoTotale").Value) = False Then F24Aliquota = rcd.Fields("ImportoTotale").Value
        End If
        rcd.Close()

    End Function
    ''' <summary>
    ''' Employee share only, INPS plus INAIL employee columns, with the same payslip-then-payee
    ''' order and overwrite rule as F24DebitiPrevidenza.
    ''' </summary>
    Public Function F24OneriPrevidenziali(ByRef idContatto As Double, ByRef IdBusta As Double) As Double
        F24OneriPrevidenziali = 0
        Ssql = " SELECT "
        Ssql = Ssql & " Sum(A.Inpsdipendente+A.inaildipendente) as ImportoTotale"
        Ssql = Ssql & " FROM         "
        Ssql = Ssql & " Bustetesta A"
        Ssql = Ssql & " WHERE     "
        Ssql = Ssql & " idbusta= " & IdBusta
        Ssql = Ssql & " AND  A.idcontatto=" & idContatto
        rcd.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rcd.EOF = False Then
            If IsNt(rcd.Fields("ImportoTotale").Value) = False Then F24OneriPrevidenziali = rcd.Fields("ImportoTotale").Value
        End If
        rcd.Close()


        ' Replaces the payslip figure above whenever the payee header has a matching row with
        ' non-null columns.
        Ssql = " SELECT "
        Ssql = Ssql & " Sum(A.Inpsdipendente+A.inaildipendente) as ImportoTotale"
        Ssql = Ssql & " FROM         "
        Ssql = Ssql & " percipientitesta A"
        Ssql = Ssql & " WHERE     "
        Ssql = Ssql & " idpercipienti= " & IdBusta
        Ssql = Ssql & " AND  A.idcontatto=" & idContatto
        rcd.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rcd.EOF = False Then
            If IsNt(rcd.Fields("ImportoTotale").Value) = False Then F24OneriPrevidenziali = rcd.Fields("ImportoTotale").Value
        End If
        rcd.Close()
    End Function
    ''' <summary>
    ''' Sums deposits minus withdrawals of one transaction at one site, over ledger rows whose group
    ''' is reclassified under macro account 4 as B.09.c or B.09.d. The parameters are keys into
    ''' partitadoppia, not contact or payslip ids.
    ''' </summary>
    Public Function F24Quiescenza(ByRef numerotransazione As Double, ByRef idsede As Double) As Double
        F24Quiescenza = 0
        Ssql = "SELECT "
        Ssql = Ssql & " Sum(B.eurodepositi-B.europrelievi) as ImportoTotale"
        Ssql = Ssql & " FROM         "
        Ssql = Ssql & " GruppiCogeRiclCee "
        Ssql = Ssql & " INNER JOIN gruppicoge ON GruppiCogeRiclCee.IdCodice = gruppicoge.IdGruppi "
        ' Groups join on both code and macro id, so the same code under a different macro account
        ' does not match.
        Ssql = Ssql & " AND GruppiCogeRiclCee.IDMacroContiCoge = gruppicoge.IDMacro "
        Ssql = Ssql & " INNER JOIN"
        Ssql = Ssql & " partitadoppia B ON gruppicoge.IDGruppo = B.idgruppo"
        Ssql = Ssql & " WHERE     "
        Ssql = Ssql & " (GruppiCogeRiclCee.IDMacroContiCoge = 4) "
        ' The patterns contain no wildcard characters, so each LIKE acts as an exact comparison
        ' with that code. The N prefix makes them Unicode literals.
        Ssql = Ssql & " AND  (GruppiCogeRiclCee.IdCodice LIKE N'B.09.c' or GruppiCogeRiclCee.IdCodice LIKE N'B.09.d' )  "
        Ssql = Ssql & " AND  B.numerotransazione=" & numerotransazione
        ' Rows from other sites with the same transaction number are excluded by this filter.
        Ssql = Ssql & " AND  B.idsede=" & idsede
        rcd.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rcd.EOF = False Then
            If IsNt(rcd.Fields("ImportoTotale").Value) = False Then F24Quiescenza = rcd.Fields("ImportoTotale").Value
        End If
        rcd.Close()
    End Function
    ''' <summary>
    ''' Employer share only, INPS plus INAIL employer columns. The payslip header is read first and
    ''' the payee header replaces it when its sum is not null.
    ''' </summary>
    Public Function F24OneriPrevidenzialiQuotaOng(ByRef idContatto As Double, ByRef IdBusta As Double) As Double
        F24OneriPrevidenzialiQuotaOng = 0
        Ssql = " SELECT "
        Ssql = Ssql & " Sum(A.Inpsdatore+A.inaildatore) as ImportoTotale"
        Ssql = Ssql & " FROM         "
        Ssql = Ssql & " Bustetesta A"
        Ssql = Ssql & " WHERE     "
        Ssql = Ssql & " idbusta= " & IdBusta
        Ssql = Ssql & " AND  A.idcontatto=" & idContatto
        rcd.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rcd.EOF = False Then
            If IsNt(rcd.Fields("ImportoTotale").Value) = False Then F24OneriPrevidenzialiQuotaOng = rcd.Fields("ImportoTotale").Value
        End If
        rcd.Close()


        ' Same employer sum over the payee header, keyed on the id passed as IdBusta.
        Ssql = " SELECT "
        Ssql = Ssql & " Sum(A.Inpsdatore+A.inaildatore) as ImportoTotale"
        Ssql = Ssql & " FROM         "
        Ssql = Ssql & " percipientitesta A"
        Ssql = Ssql & " WHERE     "
        Ssql = Ssql & " idpercipienti= " & IdBusta
        Ssql = Ssql & " AND  A.idcontatto=" & idContatto
        rcd.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rcd.EOF = False Then
            If IsNt(rcd.Fields("ImportoTotale").Value) = False Then F24OneriPrevidenzialiQuotaOng = rcd.Fields("ImportoTotale").Value
        End If
        rcd.Close()
    End Function
    ''' <summary>
    ''' Same ledger join and filters as F24Quiescenza, but restricted to reclassification code
    ''' B.09.e, so the two functions never sum the same group rows.
    ''' </summary>
    Public Function F24AltriOneri(ByRef numerotransazione As Double, ByRef idsede As Double) As Double
        F24AltriOneri = 0
        Ssql = "SELECT "
        Ssql = Ssql & " Sum(B.eurodepositi-B.europrelievi) as ImportoTotale"
        Ssql = Ssql & " FROM         "
        Ssql = Ssql & " GruppiCogeRiclCee "
        Ssql = Ssql & " INNER JOIN gruppicoge ON GruppiCogeRiclCee.IdCodice = gruppicoge.IdGruppi "
        Ssql = Ssql & " AND GruppiCogeRiclCee.IDMacroContiCoge = gruppicoge.IDMacro "
        Ssql = Ssql & " INNER JOIN"
        Ssql = Ssql & " partitadoppia B ON gruppicoge.IDGruppo = B.idgruppo"
        Ssql = Ssql & " WHERE     "
        Ssql = Ssql & " (GruppiCogeRiclCee.IDMacroContiCoge = 4) "
        Ssql = Ssql & " AND  (GruppiCogeRiclCee.IdCodice LIKE N'B.09.e')  "
        Ssql = Ssql & " AND  B.numerotransazione=" & numerotransazione
        Ssql = Ssql & " AND  B.idsede=" & idsede
        rcd.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rcd.EOF = False Then
            If IsNt(rcd.Fields("ImportoTotale").Value) = False Then F24AltriOneri = rcd.Fields("ImportoTotale").Value
        End If
        rcd.Close()
    End Function
    ''' <summary>
    ''' Totals payee detail rows that carry neither a positive IRPEF rate nor any VAT, the rows that
    ''' neither F24IVA nor the payee half of F24Compensi counts.
    ''' </summary>
    Public Function F24RimborsiCoCoPro(ByRef idContatto As Double, ByRef IdBusta As Double) As Double
        F24RimborsiCoCoPro = 0
        Ssql = " SELECT "
        Ssql = Ssql & " Sum(eurodepositi-europrelievi) as ImportoTotale"
        Ssql = Ssql & " FROM         "
        Ssql = Ssql & " percipientidettaglio inner join percipientitesta A on  A.idpercipienti = percipientidettaglio.idpercipienti "
        Ssql = Ssql & " WHERE     "
        Ssql = Ssql & " A.idpercipienti= " & IdBusta
        Ssql = Ssql & " AND  A.idcontatto=" & idContatto
        ' NOT aliquotairpef > 0 is unknown for a NULL rate, so rows with no rate are excluded
        ' here, just as IMPIVA=0 excludes rows with NULL VAT.
        Ssql = Ssql & " AND  not aliquotairpef > 0"
        Ssql = Ssql & " AND  IMPIVA=0"
        ' Payee tables only; unlike most functions here there is no payslip query, so no earlier
        ' value can be overwritten.
        rcd.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rcd.EOF = False Then
            If IsNt(rcd.Fields("ImportoTotale").Value) = False Then F24RimborsiCoCoPro = rcd.Fields("ImportoTotale").Value
        End If
        rcd.Close()
    End Function



End Module
