' Works out how much has been paid against debts and computes supplier and customer balances. It
' also records a payment by spreading it over open installments. Every routine builds SQL text in
' the module-level sql or sqlS string and runs it through ADODB recordsets on the shared
' connection cn, so each call overwrites that string. The balance functions read the shared
' Id_Cliente. Registra_Pagamento needs rcTemp, TabRate, NomeTabellaRate, ImportoDebito and
' ImportoDebitoVal set by the caller beforehand, and it leaves its running totals in
' ProgressivoPagato and ProgressivoPagatoVal. ScorporaRata splits installment rows so that each
' row's amount due matches what was paid, moving the difference into a new unpaid row.
Imports System.Text.RegularExpressions
Imports System.Management
Imports System.Math
Imports System
Imports Microsoft.Win32
Imports System.Security.Cryptography


Partial Module CalcolaScadenze

    ''' <summary>
    ''' Finds the debt row linked to the transaction in the debt table that F_TabellaDebito picks
    ''' for the contact, then sums that debt's payments from the table F_TabellaPagamento picks. It
    ''' returns 0 when an input or the debt id fails the IsNt check, when no debt row matches, or
    ''' when the sum is null. Only the first debt row read is used if several share the transaction.
    ''' </summary>
    Public Function ImportoDebitiPagati(ByRef idtransazione As Double, ByRef C_Contatto As Double) As Decimal
        Dim rs As ADODB.Recordset
        Dim idDebito As Integer
        Dim IdTransazioneS As String
        ImportoDebitiPagati = 0
        rs = New ADODB.Recordset
        If IsNt(idtransazione) Then Exit Function
        IdTransazioneS = idtransazione
        ImportoDebitiPagati = 0
        If IsNt(C_Contatto) Then Exit Function
        If IsNt(IdTransazioneS) Then Exit Function
        sql = "SELECT *"
        sql += vbCrLf & " from " & F_TabellaDebito(C_Contatto)
        sql += vbCrLf & " WHERE    "
        sql += vbCrLf & " " & F_TabellaDebito(C_Contatto) & ".idtransazione =" & idtransazione
        rs.Open(sql, cn, 3, 3)
        If rs.EOF = True Then rs.Close() : Exit Function
        If IsNt(rs.Fields("idDebito").Value) Then rs.Close() : Exit Function
        idDebito = rs.Fields("idDebito").Value
        rs.Close()
        sql = "SELECT "
        sql += vbCrLf & " SUM(ImportoPagamento) AS Pagato"
        sql += vbCrLf & " FROM "
        sql += F_TabellaPagamento(C_Contatto)
        sql += vbCrLf & " WHERE    "
        sql += vbCrLf & " iddebito =" & idDebito
        ' Zero and null payments are left out, so a debt with only such rows gives a null sum and
        ' the function returns 0.
        sql += vbCrLf & " AND not(ImportoPagamento = 0 or ImportoPagamento is null)  "

        With rs
            .Open(sql, cn, 3, 3)
            If .EOF = False Then
                If IsNt(.Fields("pagato").Value) = False Then ImportoDebitiPagati = .Fields("pagato").Value
            End If
            .Close()
        End With
    End Function

    ''' <summary>
    ''' Total paid to the supplier in Id_Cliente: the sum of ImportoPagamento in fornitoripagamenti
    ''' plus the sum of ImportoPagato in fornitoriratepagamenti. A part with no rows or a null sum
    ''' counts as 0, so 300 in payments and no installment rows gives 300.
    ''' </summary>
    Public Function SaldoScadFornitori() As Decimal
        Dim rs As ADODB.Recordset
        SaldoScadFornitori = 0
        If IsNt(Id_Cliente) Then Exit Function
        sql = "SELECT "
        sql += vbCrLf & " SUM(fornitoripagamenti.ImportoPagamento) AS Pagato"
        sql += vbCrLf & " FROM "
        sql += vbCrLf & " fornitoripagamenti "
        sql += vbCrLf & " WHERE    "
        sql += vbCrLf & " fornitoripagamenti.idfornitore =" & Id_Cliente

        rs = New ADODB.Recordset
        With rs
            .Open(sql, cn, 3, 3)
            ' The labels skip only the assignment; the recordset is still closed below so it can
            ' be reopened for the second query.
            If .EOF = True Then GoTo salta
            If IsNt(.Fields("pagato").Value) Then GoTo salta
            SaldoScadFornitori = .Fields("pagato").Value
        End With
salta:
        rs.Close()
        '***********************************************Rate
        sql = "SELECT "
        sql += vbCrLf & " SUM(ImportoPagato) AS Pagato"
        sql += vbCrLf & " FROM "
        sql += vbCrLf & " fornitoriratepagamenti "
        sql += vbCrLf & " WHERE    "
        sql += vbCrLf & " idfornitore =" & Id_Cliente


        With rs
            .Open(sql, cn, 3, 3)
            If .EOF = True Then GoTo sakta
            If IsNt(.Fields("pagato").Value) Then GoTo sakta
            ' Added to the first total rather than replacing it.
            SaldoScadFornitori = SaldoScadFornitori + .Fields("pagato").Value
        End With
sakta:
        rs.Close()

    End Function

    ''' <summary>
    ''' Same two-part total for the customer in Id_Cliente, read from Clientiincassi and
    ''' clientirateincassi, where the customer id sits in the idfornitore column.
    ''' </summary>
    Public Function SaldoScadClienti() As Decimal
        Dim rs As ADODB.Recordset
        SaldoScadClienti = 0
        If IsNt(Id_Cliente) Then Exit Function
        sql = "SELECT "
        sql += vbCrLf & " SUM(Clientiincassi.ImportoPagamento) AS Pagato"
        sql += vbCrLf & " FROM "
        sql += vbCrLf & " Clientiincassi "
        sql += vbCrLf & " WHERE    "
        sql += vbCrLf & " Clientiincassi.idfornitore =" & Id_Cliente
        ' Receipts flagged riba = 1 are excluded from the first sum only; clientirateincassi is
        ' summed without that filter.
        sql += vbCrLf & " and not    "
        sql += vbCrLf & " riba = 1"

        rs = New ADODB.Recordset
        With rs
            .Open(sql, cn, 3, 3)
            If .EOF = True Then GoTo salta
            If IsNt(.Fields("pagato").Value) Then GoTo salta
            SaldoScadClienti = .Fields("pagato").Value
        End With
salta:
        rs.Close()
        '***********************************************Rate
        sql = "SELECT "
        sql += vbCrLf & " SUM(ImportoPagato) AS Pagato"
        sql += vbCrLf & " FROM "
        sql += vbCrLf & " clientirateincassi "
        sql += vbCrLf & " WHERE    "
        sql += vbCrLf & " idfornitore =" & Id_Cliente
        With rs
            .Open(sql, cn, 3, 3)
            If .EOF = True Then GoTo sakta
            If IsNt(.Fields("pagato").Value) Then GoTo sakta
            SaldoScadClienti = SaldoScadClienti + .Fields("pagato").Value
        End With
sakta:
        rs.Close()
    End Function

    ''' <summary>
    ''' For the contact and transaction in Rcdz, walks the rows of NomeTabella whose paid amount
    ''' differs from the amount due, in date order. It sets each row's ImportoPagamento to what was
    ''' actually paid and moves the difference into a new unpaid row. Example: due 100 and paid 60
    ''' becomes due 60, plus a new row due 40 with ImportoPagato 0 and idtransazione 0. Paid 120
    ''' against 100 gives a new row of -20.
    ''' </summary>
    Public Sub ScorporaRata(ByRef Rcdz As ADODB.Recordset,
                           ByRef NomeTabella As String)
        Dim ImportoDaTogliere As Decimal = 0
        Dim rcdx As New ADODB.Recordset
        sqlS = "select "
        sqlS += " * "
        sqlS += " from "
        sqlS += NomeTabella
        sqlS += " where"
        sqlS += " idfornitore = " & Rcdz.Fields("idContatto").Value
        sqlS += " and (importopagato < importopagamento or " &
                    "importopagato > importopagamento) "
        sqlS += " and idtransazione = " & Rcdz.Fields("idtransazione").Value
        sqlS += " and not (importopagato=0 or importopagato is null)"
        sqlS += " Order by "
        sqlS += " DataPagamento, "
        sqlS += " iddata, "
        sqlS += " datapagato"
        ' Opened before On Error Resume Next, so a failure here reaches the caller; the
        ' module-level rrcd1 must not already be open.
        rrcd1.Open(sqlS, cn, 3, 3)
        ' From here on, errors never stop the loop: Err is cleared once per row and checked after
        ' the key steps, and a failing row is skipped.
        On Error Resume Next
        While rrcd1.EOF = False
            With rrcd1
                Err.Clear()
                ImportoDaTogliere = .Fields("ImportoPagamento").Value - .Fields("ImportoPagato").Value
                If Err.Number <> 0 Then GoTo gotonext
                .Fields("ImportoPagamento").Value = .Fields("ImportoPagato").Value
                .Update()
                If Err.Number <> 0 Then .CancelUpdate() : GoTo gotonext
                If ImportoDaTogliere = 0 Then GoTo gotonext

                sqlS = "select "
                sqlS += " * "
                sqlS += " from "
                sqlS += NomeTabella
                sqlS += " where"
                sqlS += " idfornitore = " & Rcdz.Fields("idContatto").Value
                sqlS += " and idtransazione = " & Rcdz.Fields("idtransazione").Value
                ' Opened only to append a row; the new row gets idtransazione 0, so it is no
                ' longer tied to this transaction.
                rcdx.Open(sqlS, cn, 3, 3)
                rcdx.AddNew()
                rcdx.Fields("idDebito").Value = .Fields("idDebito").Value
                rcdx.Fields("idFornitore").Value = Rcdz.Fields("idContatto").Value
                ' Both counters take the source row's NrRate plus one, so NrRate 3 gives 4 in
                ' each.
                rcdx.Fields("NrRate").Value = .Fields("NrRate").Value + 1
                rcdx.Fields("RataNr").Value = .Fields("NrRate").Value + 1
                rcdx.Fields("iddata").Value = .Fields("iddata").Value
                rcdx.Fields("DataPagamento").Value = .Fields("DataPagamento").Value
                rcdx.Fields("ImportoPagamento").Value = ImportoDaTogliere
                rcdx.Fields("Note").Value = .Fields("Note").Value
                rcdx.Fields("IDPagamento").Value = .Fields("IDPagamento").Value
                rcdx.Fields("IdBanca").Value = 0
                rcdx.Fields("pagato").Value = 0
                rcdx.Fields("ImportoPagato").Value = 0
                rcdx.Fields("idtransazione").Value = 0
                ' Only the customer receipts table gets Riba, presentata and Bloccata set here,
                ' and the name check ignores case.
                If LCase(NomeTabella) = "clientiincassi" Then
                    rcdx.Fields("Riba").Value = 0
                    rcdx.Fields("presentata").Value = 0
                    rcdx.Fields("Bloccata").Value = 0
                End If

                rcdx.Update()
                ' Err has not been cleared since the first update, so any failure from opening
                ' rcdx onward lands here. The new row is dropped and the original row gets back
                ' its full amount due, paid plus difference.
                If Err.Number <> 0 Then
                    rcdx.CancelUpdate()
                    .Fields("ImportoPagamento").Value = .Fields("ImportoPagato").Value + ImportoDaTogliere
                    .Update()
                End If
                rcdx.Close()
            End With

gotonext:

            rrcd1.MoveNext()
        End While

        rrcd1.Close()

    End Sub

    ''' <summary>
    ''' Allocates the payment of the transaction in rcTemp, worth ImportoDebito (ImportoDebitoVal in
    ''' currency), over the contact's open installments in NomeTabellaRate, earliest DataPagamento
    ''' first. It writes one TabRate row per installment touched, and any remainder becomes a single
    ''' row with IdRata 0.
    ''' </summary>
    Public Sub Registra_Pagamento(ByRef IncassiSiNo As Boolean)
        Dim scadenze As Double, ScadenzeVal As Double
        On Error GoTo errore
        ProgressivoPagato = 0
        ProgressivoPagatoVal = 0
        ImportoRata = 0
        On Error GoTo msgerror
        Dim rcAu As New ADODB.Recordset
        ' Pagamenti and PagamentiVal add up, for the same supplier, the TabRate rows tied to this
        ' installment together with every row that has IdRata 0, because AND binds tighter than
        ' OR. Unallocated amounts therefore reduce every installment's residual.
        sqlS = "select  " & vbCrLf & " D.IdFornitore" & vbCrLf & ", D.ImportoPagamento AS Scadenze " & vbCrLf & ", D.ImportoPagamentoVal AS ScadenzeVal " & vbCrLf & ", D.ID " & vbCrLf & ", D.idDebito " & vbCrLf & ", D.IdValuta " & vbCrLf & ", D.Tassoc " & vbCrLf & ", D.DataPagamento " & vbCrLf & ", D.IdData" &
                            vbCrLf & ", (SELECT     SUM(ImportoPagato) AS Expr1 FROM   " & TabRate & " AS P" & vbCrLf & " Where (d.ID = P.IdRata)  AND (IdFornitore = D.IdFornitore) " & vbCrLf & " or (P.IdRata = 0) AND (IdFornitore = D.IdFornitore)" & vbCrLf & " ) as Pagamenti" &
                            vbCrLf & ", (SELECT     SUM(ImportoPagatoVal) AS Expr1 FROM   " & TabRate & " AS P" & vbCrLf & " Where (d.ID = P.IdRata)  AND (IdFornitore = D.IdFornitore) " & vbCrLf & " or (P.IdRata = 0) AND (IdFornitore = D.IdFornitore)" & vbCrLf & " ) as PagamentiVal" & vbCrLf & " From " & vbCrLf & NomeTabellaRate & " D " & vbCrLf & " Where D.IdFornitore = " & rcTemp.Fields("idContatto").Value & vbCrLf
        ' Leaves out installments whose linked payments in TabRate already sum exactly to
        ' ImportoPagamento.
        sqlS += " and      (NOT EXISTS"
        sqlS += " (SELECT     SUM(ImportoPagato) AS Expr1"
        sqlS += " FROM   " & TabRate & " AS P"
        sqlS += " Where (d.ID = IdRata) and bloccata = 0"
        sqlS += " GROUP BY IdRata"
        sqlS += " HAVING      (D.ImportoPagamento = SUM(ImportoPagato))))"
        sqlS += " and bloccata = 0"
        sqlS += " ORDER BY " & vbCrLf & " D.DataPagamento, " & vbCrLf & " D.IdData" & vbCrLf
' An error while building the query jumps here and falls straight through into the normal path.
msgerror:
        On Error GoTo errore
        With rcAu
            .Open(sqlS, cn, 3, 3)
            While .EOF = False
                On Error GoTo errore
                ' Stops once the payment is used up, which also skips the remainder row below.
                If ProgressivoPagato >= ImportoDebito Then
                    .Close() : Exit Sub ' esce
                End If
                scadenze = .Fields("Scadenze").Value
                If IsNt(.Fields("Pagamenti").Value) = False Then
                    scadenze = .Fields("Scadenze").Value - .Fields("Pagamenti").Value
                End If
                ScadenzeVal = 0
                If IsNt(.Fields("ScadenzeVal").Value) = False Then ScadenzeVal = .Fields("ScadenzeVal").Value
                If IsNt(.Fields("PagamentiVal").Value) = False Then ScadenzeVal = ScadenzeVal - .Fields("PagamentiVal").Value
                If IsNt(scadenze) = True Then GoTo salta
                If scadenze < 0 Then GoTo salta
                ' Compares what is left of the payment with the installment's residual: if less,
                ' only that rest is paid, otherwise the whole residual. Example: a payment of 150
                ' over residuals 100 and 80 writes 100, then 50, then exits on the next row.
                Select Case ImportoDebito - ProgressivoPagato
                    Case scadenze
                        ImportoRata = scadenze : ImportoRataVal = ScadenzeVal
                    Case Is < scadenze
                        ImportoRata = ImportoDebito - ProgressivoPagato
                        ImportoRataVal = ImportoDebitoVal - ProgressivoPagatoVal
                    Case Else
                        ImportoRata = scadenze : ImportoRataVal = ScadenzeVal
                End Select
                ' The shared rrcd7 is opened on the whole table just to append the row; the error
                ' handler closes it if it is left open.
                rrcd7.Open(TabRate, cn, 3, 3)
                rrcd7.AddNew()
                rrcd7.Fields("DataPagato").Value = rcTemp.Fields("dataTransazione").Value
                rrcd7.Fields("idtransazione").Value = rcTemp.Fields("idtransazione").Value
                rrcd7.Fields("IdBanca").Value = 0
                rrcd7.Fields("IdRata").Value = .Fields("id").Value
                rrcd7.Fields("IdValuta").Value = .Fields("idValuta").Value
                rrcd7.Fields("TassoC").Value = .Fields("TassoC").Value
                rrcd7.Fields("idDebito").Value = .Fields("idDebito").Value
                rrcd7.Fields("idFornitore").Value = rcTemp.Fields("idContatto").Value
                rrcd7.Fields("ImportoPagato").Value = ImportoRata
                rrcd7.Fields("ImportoPagatoVal").Value = ImportoRataVal
                ProgressivoPagato = ProgressivoPagato + ImportoRata
                ProgressivoPagatoVal = ProgressivoPagatoVal + ImportoRataVal
                rrcd7.Update()
                rrcd7.Close()

salta:
                .MoveNext()
            End While
            .Close()
            Dim RcX As New ADODB.Recordset
            ' ProgressivoPagato starts at 0 and only grows by nonnegative amounts, so reaching
            ' here means ImportoDebito is above 0 and the Tassoc division is never by zero.
            If ProgressivoPagato < ImportoDebito Then
                With RcX
                    .Open(TabRate, cn, 3, 3)
                    .AddNew()
                    .Fields("DataPagato").Value = rcTemp.Fields("dataTransazione").Value
                    .Fields("idtransazione").Value = rcTemp.Fields("idtransazione").Value
                    .Fields("IdBanca").Value = 0
                    ' IdRata and idDebito of 0 mark an unallocated amount, which the Pagamenti
                    ' subquery counts against every installment of this supplier.
                    .Fields("IdRata").Value = 0
                    .Fields("idDebito").Value = 0
                    .Fields("idFornitore").Value = rcTemp.Fields("idContatto").Value
                    .Fields("IdValuta").Value = rcTemp.Fields("IdValuta").Value
                    .Fields("ImportoPagato").Value = ImportoDebito - ProgressivoPagato
                    .Fields("ImportoPagatoVal").Value = ImportoDebitoVal - ProgressivoPagatoVal
                    ProgressivoPagato = ImportoDebito
                    ProgressivoPagatoVal = ImportoDebitoVal
                    ' The rate is derived from the totals instead of copied from an installment,
                    ' so 110 in currency over 100 gives 1.1.
                    .Fields("Tassoc").Value = Math.Round(ImportoDebitoVal / ImportoDebito, 4)
                    .Update()
                    .Close()
                End With
            End If

        End With
        On Error Resume Next
        rcAu.Close()
        Exit Sub

' Cancels any pending new row on rrcd7, closes both recordsets and returns silently; the running
' totals keep whatever was added before the failure.
errore:
        If rrcd7.State <> 0 Then
            If rrcd7.EditMode <> 0 Then rrcd7.CancelUpdate()
            rrcd7.Close()
        End If
        If rcAu IsNot Nothing AndAlso rcAu.State <> 0 Then rcAu.Close()
        Exit Sub
    End Sub

End Module
