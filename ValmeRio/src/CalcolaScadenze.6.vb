' Looks up or creates payment-condition and remittance-type rows, classifies payment terms and
' contact types, saves one payable record per transaction, and sums or counts installments and
' collections. Every query is a string built into the module-level sqlS, sql or TblInput and
' opened keyset/pessimistic on the shared connection cn, then read and closed. Memorizza_scadenza
' is the main path: it reads the current row of rcTemp, inserts or updates the matching row in the
' table named by NomeTabella, flags it through Riba and passes the saved values to
' Calcola_scadenza. Callers must set rcTemp, rrcdScadenza, NomeTabella, ImportoDebito and
' ImportoDebitoVal before calling it.
Partial Module CalcolaScadenze
  ''' <summary>
  ''' Get-or-create: returns the IDPagamento of a condition with Scadenza1 30, Scadenza2 0 and
  ''' remittance type Id_TipoRiba, inserting one when none exists, so repeated calls reuse the same
  ''' row instead of adding duplicates.
  ''' </summary>
  Public Function Id_RibaRiemissione() As Integer
    Dim r_rimessa_30gg_DF As ADODB.Recordset
    Id_RibaRiemissione = 0
    ' Only Scadenza1, Scadenza2 and the type are matched. Any existing row with those values is
    ' reused whatever its later Scadenza columns hold, and when several rows match, the first one
    ' returned wins.
    sqlS = " select * from CondizioniPagamento where Scadenza1 = 30 and Scadenza2 = 0 and IdTipoRimessa= " & Id_TipoRiba()

    r_rimessa_30gg_DF = New ADODB.Recordset
    r_rimessa_30gg_DF.Open(sqlS, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

    If r_rimessa_30gg_DF.EOF Then
      ' The new row is one installment: Scadenza1 is 30, every other Scadenza column and Oltre12
      ' are 0, and the decorrenza comes from Id_Vista.
      r_rimessa_30gg_DF.AddNew()
      r_rimessa_30gg_DF.Fields("IdTipoRimessa").Value = Id_TipoRiba()
      r_rimessa_30gg_DF.Fields("descrizione").Value = "Ri.Ba. 30 GG data fattura"
      r_rimessa_30gg_DF.Fields("IDDecorrenza").Value = Id_Vista()
      r_rimessa_30gg_DF.Fields("NrRate").Value = 1
      r_rimessa_30gg_DF.Fields("Scadenza1").Value = 30
      r_rimessa_30gg_DF.Fields("Scadenza2").Value = 0
      r_rimessa_30gg_DF.Fields("Scadenza3").Value = 0
      r_rimessa_30gg_DF.Fields("Scadenza4").Value = 0
      r_rimessa_30gg_DF.Fields("Scadenza5").Value = 0
      r_rimessa_30gg_DF.Fields("Scadenza6").Value = 0
      r_rimessa_30gg_DF.Fields("Scadenza7").Value = 0
      r_rimessa_30gg_DF.Fields("Scadenza8").Value = 0
      r_rimessa_30gg_DF.Fields("Scadenza9").Value = 0
      r_rimessa_30gg_DF.Fields("Scadenza10").Value = 0
      r_rimessa_30gg_DF.Fields("Scadenza11").Value = 0
      r_rimessa_30gg_DF.Fields("Scadenza12").Value = 0
      r_rimessa_30gg_DF.Fields("Oltre12").Value = 0
      r_rimessa_30gg_DF.Update()
      ' IDPagamento is not assigned above, so it is read after Update and its value comes from the
      ' row as saved.
      Id_RibaRiemissione = r_rimessa_30gg_DF.Fields("IDPagamento").Value
    Else
      Id_RibaRiemissione = r_rimessa_30gg_DF.Fields("IDPagamento").Value
    End If

    r_rimessa_30gg_DF.Close()
    r_rimessa_30gg_DF = Nothing

  End Function
  ''' <summary>
  ''' Fixed remittance type used by Id_RibaRiemissione for both lookup and insert. Riba tests
  ''' IdTipoRimessa against the same literal 2, so the two must stay equal.
  ''' </summary>
  Public Function Id_TipoRiba() As Integer
    Id_TipoRiba = 2

  End Function

  ''' <summary>
  ''' Get-or-create by description: returns the IdTipoRimessa of the 'Insolute' row. When the row is
  ''' missing it inserts one with only the description set and reads the key back from the saved
  ''' row.
  ''' </summary>
  Public Function Id_TipoInsoluta() As Integer
    Dim r_rimessa_insoluta As ADODB.Recordset
    Id_TipoInsoluta = 0
    sqlS = " select idtiporimessa, descrizione from CondizioniPagamentoTipoIncasso where  Descrizione= 'Insolute'"

    r_rimessa_insoluta = New ADODB.Recordset
    r_rimessa_insoluta.Open(sqlS, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

    If r_rimessa_insoluta.EOF Then
      r_rimessa_insoluta.AddNew()
      r_rimessa_insoluta.Fields("descrizione").Value = "Insolute"
      r_rimessa_insoluta.Update()
      Id_TipoInsoluta = r_rimessa_insoluta.Fields("IdTipoRimessa").Value
    Else
      Id_TipoInsoluta = r_rimessa_insoluta.Fields("IdTipoRimessa").Value
    End If

    r_rimessa_insoluta.Close()
    r_rimessa_insoluta = Nothing
  End Function

  ''' <summary>
  ''' True only when the condition row whose IDPagamento equals C_Pagamento has IdTipoRimessa 2. A
  ''' missing row gives False. For example, a row of type 2 gives True and a row of type 1 gives
  ''' False.
  ''' </summary>
  Public Function Riba(ByRef C_Pagamento As Double) As Boolean
    Dim r_rimessa_r30_DF As ADODB.Recordset
    Riba = False
    If IsNothing.IsNt(C_Pagamento) Then
      Riba = False
    End If
    sqlS = " select idtiporimessa from CondizioniPagamento where  IDPagamento= " & C_Pagamento

    r_rimessa_r30_DF = New ADODB.Recordset
    r_rimessa_r30_DF.Open(sqlS, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
    If r_rimessa_r30_DF.EOF Then
      Riba = False
    Else
      If r_rimessa_r30_DF.Fields("IdTipoRimessa").Value = 2 Then
        Riba = True
      Else
        Riba = False
      End If
    End If
    r_rimessa_r30_DF.Close()
    r_rimessa_r30_DF = Nothing

  End Function
  ''' <summary>
  ''' Same lookup as Riba, but True for IdTipoRimessa 1. When IsNothing.IsNt reports C_Pagamento, no
  ''' query runs and the result stays False.
  ''' </summary>
  Public Function Cash(ByRef C_Pagamento As Double) As Boolean
    Dim r_rimessa_r30_DF As ADODB.Recordset
    Cash = False
    If IsNothing.IsNt(C_Pagamento) Then
    Else
      sqlS = " select idtiporimessa from CondizioniPagamento where  IDPagamento= " & C_Pagamento

      r_rimessa_r30_DF = New ADODB.Recordset
      r_rimessa_r30_DF.Open(sqlS, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
      If r_rimessa_r30_DF.EOF Then
        Cash = False
      Else
        If r_rimessa_r30_DF.Fields("IdTipoRimessa").Value = 1 Then
          Cash = True
        Else
          Cash = False
        End If
      End If

      r_rimessa_r30_DF.Close()
      r_rimessa_r30_DF = Nothing
    End If

  End Function

  ''' <summary>
  ''' Classifies a contact through F_IdTipoAnagrafica: codes 1, 6, 8, 11, 12, 17, 18 and 20 give
  ''' True. Every other code, including values outside 1 to 20, gives False. Errors resume at the
  ''' next statement instead of propagating.
  ''' </summary>
  Public Function Cliente(ByRef C_Contatto As Object) As Boolean
    Dim r_Anagrafica_TR_DF As ADODB.Recordset
    r_Anagrafica_TR_DF = New ADODB.Recordset
    Cliente = False
    If IsNothing.IsNt(C_Contatto) Then
      Return False
    End If
    On Error GoTo err_controllo
    Cliente = False

    ' The Exit Function branches return the False set just above, so they behave exactly like
    ' codes that match no Case.
    Select Case F_IdTipoAnagrafica(C_Contatto)
      Case 1
        Cliente = True
      Case 2
        Exit Function
      Case 3
        Exit Function
      Case 4
        Exit Function
      Case 5
        Exit Function
      Case 6
        Cliente = True
      Case 7
        Exit Function
      Case 8
        Cliente = True
      Case 9
        Exit Function
      Case 10
        Exit Function
      Case 11
        Cliente = True
      Case 12
        Cliente = True
      Case 13
        Exit Function
      Case 14
        Exit Function
      Case 15
        Exit Function
      Case 16
        Exit Function
      Case 17
        Cliente = True
      Case 18
        Cliente = True
      Case 19
        Exit Function
      Case 20
        Cliente = True
    End Select
    Exit Function
err_controllo:
    Resume Next

  End Function

  ''' <summary>
  ''' Same code table as Cliente, applied to a type code the caller already holds instead of one
  ''' looked up for a contact. The two lists are separate copies, so a change to one does not reach
  ''' the other.
  ''' </summary>
  Public Function F_Cliente(ByRef C_Tipo As Object) As Boolean

    F_Cliente = False
    On Error GoTo err_controllo
    F_Cliente = False
    Select Case C_Tipo
      Case 1
        F_Cliente = True
      Case 2
        Exit Function
      Case 3
        Exit Function
      Case 4
        Exit Function
      Case 5
        Exit Function
      Case 6
        F_Cliente = True
      Case 7
        Exit Function
      Case 8
        F_Cliente = True
      Case 9
        Exit Function
      Case 10
        Exit Function
      Case 11
        F_Cliente = True
      Case 12
        F_Cliente = True
      Case 13
        Exit Function
      Case 14
        Exit Function
      Case 15
        Exit Function
      Case 16
        Exit Function
      Case 17
        F_Cliente = True
      Case 18
        F_Cliente = True
      Case 19
        Exit Function
      Case 20
        F_Cliente = True
    End Select
    Exit Function
err_controllo:
    Resume Next
  End Function

  ''' <summary>
  ''' Upserts the payable for the transaction on the current rcTemp row, then schedules its
  ''' installments. Every error resumes at the next statement, so a failing step is skipped rather
  ''' than stopping the save.
  ''' </summary>
  Public Sub Memorizza_scadenza(ByRef Fisso As Boolean)
    On Error GoTo errmem
    TblInput = "SELECT *   From  " & NomeTabella & " where idTransazione = " & rcTemp.Fields("idtransazione").Value
    rrcdScadenza.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
    With rrcdScadenza

      ' With no row for this idTransazione a new record is started; otherwise the first existing
      ' row is overwritten, so saving the same transaction twice updates it instead of duplicating
      ' it.
      If rrcdScadenza.EOF Then
        .AddNew()
      Else
        .MoveFirst()
      End If
      ' Id_Pagamento is module-level and is later passed to Riba and Calcola_scadenza. When rcTemp
      ' has no IDPagamento, the stored column keeps its current value and Id_Pagamento becomes 0.
      If Not IsNothing.IsNt(rcTemp.Fields("IDPagamento").Value) Then
        Id_Pagamento = rcTemp.Fields("IDPagamento").Value
        .Fields("IDPagamento").Value = rcTemp.Fields("IDPagamento").Value
      Else
        Id_Pagamento = 0
      End If
      .Fields("idprogettorendiconto").Value = rcTemp.Fields("idprogettorendiconto").Value
      .Fields("idtransazione").Value = rcTemp.Fields("idtransazione").Value
      ' When IsNothing.IsNt reports Id_Pagamento, it is replaced by 1 before being passed on.
      If IsNothing.IsNt(Id_Pagamento) Then
        Id_Pagamento = 1
      End If

      ' The emission date takes the invoice date and falls back to the transaction date. The
      ' registration date is the transaction date in both branches.
      If Not IsNothing.IsNt(rcTemp.Fields("DataFattura").Value) Then
        .Fields("DataEmissione").Value = rcTemp.Fields("DataFattura").Value
        .Fields("DataRegistrazione").Value = rcTemp.Fields("dataTransazione").Value
      Else
        .Fields("DataEmissione").Value = rcTemp.Fields("dataTransazione").Value
        .Fields("DataRegistrazione").Value = rcTemp.Fields("dataTransazione").Value
      End If

      ' The purchase invoice number is written first, then replaced by the transaction number when
      ' IsNothing.IsNt reports it.
      .Fields("NumeroFattura").Value = rcTemp.Fields("NumerofatturaAcquisto").Value
      If IsNothing.IsNt(rcTemp.Fields("NumerofatturaAcquisto").Value) Then
        .Fields("NumeroFattura").Value = rcTemp.Fields("numerotransazione").Value
      End If
      .Fields("idFornitore").Value = rcTemp.Fields("idContatto").Value
      .Fields("ImportoDebito").Value = ImportoDebito
      .Fields("ImportoDebitoVal").Value = ImportoDebitoVal
      .Fields("IdValuta").Value = rcTemp.Fields("IdValuta").Value
      ' Ratio of ImportoDebitoVal to ImportoDebito rounded to four decimals; for example 1234.5
      ' over 1000 gives 1.2345.
      .Fields("Tassoc").Value = Math.Round(ImportoDebitoVal / ImportoDebito, 4)
      ' Keeps the first 50 characters of the description, then trims spaces.
      .Fields("descrizione").Value = Trim(Mid$(rcTemp.Fields("Description").Value, 1, 50))
      .Fields("Bloccata").Value = 0
      On Error GoTo errmem
      ' The row is saved here, then the Riba flag is set and saved again by the second Update.
      .Update()
      If IsNothing.IsNt(rrcdScadenza.Fields("Bloccata").Value) Then
        .Fields("Bloccata").Value = 0
      End If
      .Fields("Riba").Value = 0

      ' Riba opens its own recordset and overwrites the module-level sqlS, but not TblInput.
      If Riba(Id_Pagamento) Then
        .Fields("Riba").Value = 1
      End If
      .Update()
      ' These values are read back from the saved row, so Calcola_scadenza receives what was
      ' stored, including this payable's idDebito.
      C_Contatto = rrcdScadenza.Fields("idFornitore").Value
      DataEmissione = rrcdScadenza.Fields("DataEmissione").Value
      id = rrcdScadenza.Fields("idDebito").Value

      Calcola_scadenza(C_Contatto, ImportoDebito, ImportoDebitoVal, rcTemp.Fields("IdValuta").Value, id, DataEmissione, Id_Pagamento)

    End With
    On Error GoTo errmem
    ' Closing here lets the next call reopen the shared rrcdScadenza.
    rrcdScadenza.Close()
    Exit Sub
errmem:
    Resume Next
  End Sub

  ''' <summary>
  ''' Sums importopagamento of the clientiriba rows for the invoice number that have a
  ''' datapresentazione. SUM over no rows yields NULL, which leaves the result at 0.
  ''' </summary>
  Public Function ImportoRibaEmesse(ByRef NumeroFattura As Integer) As Decimal
    Dim rs As ADODB.Recordset
    ImportoRibaEmesse = 0
    If IsNothing.IsNt(NumeroFattura) Then Exit Function
    sql = "select "
    sql += vbCrLf & " sum(importopagamento) as Pagato"
    sql += vbCrLf & " FROM "
    sql += vbCrLf & " clientiriba"
    sql += vbCrLf & " where "
    sql += vbCrLf & " numerofattura =" & NumeroFattura
    sql += vbCrLf & " and not datapresentazione is null"
    rs = New ADODB.Recordset
    With rs
      .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
      If Not .EOF Then
        If Not IsNothing.IsNt(.Fields("pagato").Value) Then
          ImportoRibaEmesse = .Fields("pagato").Value
        End If
      End If
      .Close()
    End With
    rs = Nothing
  End Function
  ''' <summary>
  ''' Sums positive ImportoPagato on ClientiIncassi rows that have a matching ClientiCrediti debt.
  ''' It filters on the incasso's idtransazione. Rows whose Riba is NULL are excluded too, because
  ''' NOT of an unknown comparison is not true.
  ''' </summary>
  Public Function ImportoCreditiIncassati(ByRef idtransazione As Double) As Decimal
    Dim rs As ADODB.Recordset
    ImportoCreditiIncassati = 0
    If IsNothing.IsNt(idtransazione) Then Exit Function
    sql = "SELECT "
    sql += vbCrLf & " SUM(ClientiIncassi.ImportoPagato) AS Pagato"
    sql += vbCrLf & " FROM "
    sql += vbCrLf & " ClientiIncassi"
    sql += vbCrLf & " INNER JOIN"
    sql += vbCrLf & " ClientiCrediti ON ClientiIncassi.IdDebito = ClientiCrediti.IdDebito"
    sql += vbCrLf & " Where ("
    sql += vbCrLf & " clientiincassi.idtransazione =" & idtransazione
    sql += vbCrLf & " ) And (ClientiIncassi.ImportoPagato > 0) And (Not (ClientiIncassi.Riba = 1))"

    rs = New ADODB.Recordset
    With rs
      .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
      If Not .EOF Then
        If Not IsNothing.IsNt(.Fields("pagato").Value) Then
          ImportoCreditiIncassati = .Fields("pagato").Value
        End If
      End If
      .Close()
    End With
    rs = Nothing
  End Function


  ''' <summary>
  ''' Counts the clientiriba rows for the transaction that have a datapresentazione. COUNT returns 0
  ''' rather than NULL when nothing matches.
  ''' </summary>
  Public Function NumeroRibaEmesse(ByRef idtransazione As Double) As Decimal
    Dim rs As ADODB.Recordset
    Dim strnrtrans As String
    NumeroRibaEmesse = 0
    strnrtrans = idtransazione
    If IsNothing.IsNt(idtransazione) Then Exit Function
    sql = "select "
    sql += vbCrLf & " COUNT(*) as Pagato"
    sql += vbCrLf & " FROM "
    sql += vbCrLf & " clientiriba"
    sql += vbCrLf & " where "
    sql += vbCrLf & " idtransazione =" & idtransazione
    sql += vbCrLf & " and not datapresentazione is null"

    rs = New ADODB.Recordset
    With rs
      .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
      If Not .EOF Then
        If Not IsNothing.IsNt(.Fields("pagato").Value) Then
          NumeroRibaEmesse = .Fields("pagato").Value
        End If
      End If
      .Close()
    End With
    rs = Nothing
  End Function

  ''' <summary>
  ''' Counts the same kind of incasso rows that ImportoCreditiIncassati sums, but filters on
  ''' ClientiCrediti.idtransazione instead of ClientiIncassi.idtransazione.
  ''' </summary>
  Public Function NumeroRateClientiIncassate(ByRef idtransazione As Double) As Decimal
    Dim rs As ADODB.Recordset
    Dim strnrtrans As String
    NumeroRateClientiIncassate = 0
    strnrtrans = idtransazione
    If IsNothing.IsNt(idtransazione) Then Exit Function
    sql = "SELECT     COUNT(*) AS pagato"
    sql += vbCrLf & " FROM         ClientiIncassi INNER JOIN"
    sql += vbCrLf & " ClientiCrediti ON ClientiIncassi.IdDebito = ClientiCrediti.IdDebito"
    sql += vbCrLf & " WHERE    "
    sql += vbCrLf & " clienticrediti.idtransazione =" & idtransazione
    sql += vbCrLf & " AND (ClientiIncassi.ImportoPagato > 0)  AND not (ClientiIncassi.Riba = 1) "
    rs = New ADODB.Recordset
    With rs
      .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
      If Not .EOF Then
        If Not IsNothing.IsNt(.Fields("pagato").Value) Then
          NumeroRateClientiIncassate = .Fields("pagato").Value
        End If
      End If
      .Close()
    End With
    rs = Nothing

  End Function
  ''' <summary>
  ''' Counts the installments of the debt in the table named by TabRate that have a positive
  ''' ImportoPagamento. Val turns idDebito into a number, so a non-numeric value becomes 0 and
  ''' matches iddebito 0.
  ''' </summary>
  Public Function NumeroRateFornitoriPagate(ByRef idDebito As Object) As Short
    Dim rs As ADODB.Recordset
    rs = New ADODB.Recordset
    NumeroRateFornitoriPagate = 0
    sql = "SELECT     COUNT(*) AS pagato"
    sql += vbCrLf & " FROM "
    sql += vbCrLf & " " & TabRate
    sql += vbCrLf & " WHERE    "
    sql += vbCrLf & " iddebito =" & Val(idDebito)
    sql += vbCrLf & " AND ( ImportoPagamento > 0)  "
    With rs
      .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
      If Not .EOF Then
        If Not IsNothing.IsNt(.Fields("pagato").Value) Then
          NumeroRateFornitoriPagate = .Fields("pagato").Value
        End If
      End If
      .Close()
    End With
    rs = Nothing

  End Function
  ''' <summary>
  ''' Totals importopagamento for the debt in NomeTabellaPagamento with no amount filter. With no
  ''' rows the result is 0.
  ''' </summary>
  Public Function ImportiRateFattura(ByRef IdDebito As Object) As Decimal
    Dim rs As ADODB.Recordset
    rs = New ADODB.Recordset
    ImportiRateFattura = 0
    sql = "SELECT  sum(importopagamento) AS pagato"
    sql += vbCrLf & " FROM "
    sql += vbCrLf & " " & NomeTabellaPagamento & " "
    sql += vbCrLf & " WHERE    "
    sql += vbCrLf & " iddebito =" & Val(IdDebito)
    With rs
      .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
      If Not .EOF Then
        If Not IsNothing.IsNt(.Fields("pagato").Value) Then
          ImportiRateFattura = .Fields("pagato").Value
        End If
      End If
      .Close()
    End With
    rs = Nothing

  End Function

  ''' <summary>
  ''' Returns ImportoDebito of the first NomeTabella row for the transaction. It returns 0 when
  ''' IsNothing.IsNt reports either argument, when no row exists, or when that row's idDebito is
  ''' reported. C_Contatto is only checked and is not used in the query.
  ''' </summary>
  Public Function ImportoDebitiFattura(ByRef idtransazione As Double, ByRef C_Contatto As Double) As Decimal
    Dim rs As ADODB.Recordset
    rs = New ADODB.Recordset
    Dim strnrtrans As String
    ImportoDebitiFattura = 0
    If IsNothing.IsNt(idtransazione) Then
      Exit Function
    Else
      strnrtrans = idtransazione
      If IsNothing.IsNt(C_Contatto) Then
        Exit Function
      ElseIf IsNothing.IsNt(strnrtrans) Then
        Exit Function
      End If
    End If

    sql = "SELECT *"
    sql += vbCrLf & " from " & NomeTabella & " "
    sql += vbCrLf & " WHERE    "
    sql += vbCrLf & " idtransazione =" & idtransazione
    With rs
      .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
      If .EOF Then
        .Close()
      Else
        If IsNothing.IsNt(.Fields("idDebito").Value) Then
          .Close()
          Exit Function
        End If
        ImportoDebitiFattura = .Fields("ImportoDebito").Value
        .Close()

      End If

    End With
    rs = Nothing
  End Function

End Module
