' Keeps the clientiriba bank-receipt portfolio in step with payment-schedule rows passed in as an
' ADODB recordset. Aggiorna_Portafoglio finds the portfolio row for the schedule id and creates or
' refreshes it while it has no presentation date. Once a presentation date exists, the difference
' between the stored and new amounts goes to SostituisciPortafoglio. That method takes the
' difference off the supplier's earliest unpresented rows, or, when none are left, records a
' negative row and a matching clientiincassi entry. ControllaRibaDef sets the module flag
' Controllo when the schedule's portfolio row is marked presented, and all methods build their
' query text in the shared sqlS.
Imports ADODB
Imports ADODB.CursorTypeEnum
Imports ADODB.LockTypeEnum

Partial Module CalcolaScadenze

    Private IDPagamento As Double
    Public DataPagamento() As Date
    Public ImportoPagamento() As Decimal
    ''' <summary>
    ''' Result of ControllaRibaDef: reset to False on each call and set True only when a matching
    ''' portfolio row has presentata set.
    ''' </summary>
    Private Controllo As Boolean
    ''' <summary>
    ''' Query text shared by every method; each one rebuilds it from scratch before opening a
    ''' recordset.
    ''' </summary>
    Private sqlS As String

    Private DataEmissione As Date
    Private id As Double



    ''' <summary>
    ''' Differenza is ByRef: each time a row is emptied it is set to the amount still left, which
    ''' also changes the caller's variable.
    ''' </summary>
    Private Sub SostituisciPortafoglio(ByRef DataScadenza As Date, ByRef Rcdz As ADODB.Recordset, ByRef Differenza As Decimal, ByRef NumeroFattura As String)


        Dim rs As New ADODB.Recordset
        Dim rs1 As New ADODB.Recordset
        On Error GoTo errSostituisciPor
        Dim Importo As Decimal
        Dim DataLimite As Date

        'creiamo lo scadenziario spese
        Importo = Differenza
        ' Each pass takes the earliest eligible row; Differenza 150 with rows of 100 and 80 first
        ' empties the 100 row (Importo 50), then lowers the 80 row to 30 and stops. A zero or
        ' negative Differenza never enters the loop.
        Do While Importo > 0
            sqlS = " select "
            sqlS = sqlS & " * from clientiriba"
            sqlS = sqlS & " where"
            ' DateSerial accepts a day below 1 and rolls back into the previous month, so the
            ' cutoff is always ten days before the due date.
            DataLimite = DateSerial(Year(DataScadenza), Month(DataScadenza), Day(DataScadenza) - 10)
            sqlS = sqlS & " Presentata =0"
            sqlS = sqlS & " and "
            sqlS = sqlS & " idfornitore=" & Rcdz!IDFornitore
            sqlS = sqlS & " and "
            sqlS = sqlS & " importopagamento>0"
            sqlS = sqlS & " and "
            sqlS = sqlS & " DataScadenza>" & StringaData(DataLimite)
            sqlS = sqlS & " order by DataScadenza"
            rs.Open(sqlS, cn, adOpenKeyset, adLockPessimistic)
            With rs
                On Error GoTo errSostituisciPor
                ' No unpresented positive row is left for this supplier, so the remaining amount
                ' is stored as a new negative row built from the schedule fields, and Importo is
                ' zeroed to end the loop.
                If .EOF Then
                    .AddNew()
                    On Error GoTo errSostituisciPor
                    !ImportoPagamento = Importo * -1
                    Importo = 0
                    !IDScadenziario = Rcdz!Id
                    !DataScadenza = Rcdz!DataPagamento
                    !DataFattura = Rcdz!IdData
                    !DataEmissione = Rcdz!IdData
                    !NrRate = Rcdz!NrRate
                    !IDFornitore = Rcdz!IDFornitore
                    !RataNr = Rcdz!RataNr
                    !idbanca = 0
                    !NumeroFattura = NumeroFattura
                    !note = "Scadenza F." & NumeroFattura
                    'modifichiamo anche gli incassi
                    sqlS = "select * from clientiincassi "
                    ' Errors while writing the clientiincassi entry are ignored; the error handler
                    ' is restored before rs.Update.
                    On Error Resume Next
                    rs1.Open(sqlS, cn, adOpenKeyset, adLockPessimistic)
                    rs1.AddNew()
                    rs1!DataPagamento = Rcdz!DataPagamento
                    rs1!IdData = Rcdz!DataPagamento
                    rs1!idDebito = Rcdz!idDebito
                    ' These read the just-added clientiriba row, so the receipt's rate numbers are
                    ' one above that row's NrRate.
                    rs1!IDFornitore = rs!IDFornitore
                    rs1!NrRate = rs!NrRate + 1
                    rs1!RataNr = rs!NrRate + 1
                    rs1!note = "Riba Stornata  "
                    rs1!IDPagamento = Rcdz!IDPagamento
                    rs1!ImportoPagato = !ImportoPagamento
                    rs1!ImportoPagamento = !ImportoPagamento
                    rs1!DataPagato = rs!DataPagamento
                    rs1.Update()
                    rs1.Close()
                Else
                    .MoveFirst()
                    ' If the row covers the whole difference it is reduced and the loop stops;
                    ' otherwise it is emptied and marked presented so later queries skip it, and
                    ' the rest carries to the next pass.
                    If !ImportoPagamento > Differenza Then
                        !ImportoPagamento = !ImportoPagamento - Differenza
                        Importo = 0
                    Else
                        Importo = Differenza - !ImportoPagamento
                        Differenza = Importo
                        !ImportoPagamento = 0
                        !presentata = True
                    End If

                    ' The receipt whose id equals the row's IDScadenziario gets the row's new
                    ' amount; Update runs even when none was found, under Resume Next.
                    sqlS = "select * from clientiincassi where id = " & !IDScadenziario
                    On Error Resume Next
                    rs1.Open(sqlS, cn, adOpenKeyset, adLockPessimistic)
                    If Not rs1.EOF Then
                        rs1!ImportoPagato = !ImportoPagamento
                    End If
                    rs1.Update()
                    rs1.Close()

                End If
                On Error GoTo errSostituisciPor
                .Update()
                .Close()
            End With
        Loop
        ' Each pass already closes rs; this closes it only if it is still open.
        If rs.State <> ADODB.ObjectStateEnum.adStateClosed Then rs.Close()
        Exit Sub
errSostituisciPor:
        ' Any runtime error is passed on to the caller.
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Sub
    Public Sub Aggiorna_Portafoglio(ByRef rrcdz As ADODB.Recordset, Optional ByRef NumeroFattura As String = "")
        Dim IDScadenziario As Integer
        Dim ImportoPagamento As Decimal

        ' Null or negative amounts leave the portfolio unchanged.
        If IsNothing.IsNt(rrcdz!ImportoPagamento) OrElse rrcdz!ImportoPagamento < 0 Then
            Exit Sub
        End If
        On Error GoTo errAggiorna_Portafoglio
        If Not IsNothing.IsNt(rrcdz!id) Then IDScadenziario = rrcdz!id

        If IsNothing.IsNt(IDScadenziario) Then
            Exit Sub
        End If
        Dim rs As New ADODB.Recordset
        sqlS = " select "
        sqlS = sqlS & " * from clientiriba"
        sqlS = sqlS & " where"
        sqlS = sqlS & " IdScadenziario = " & IDScadenziario
        ' Only the first matching row is used; with none, a new row is started and filled below.
        rs.Open(sqlS, cn, adOpenKeyset, adLockPessimistic)

        With rs
            If .EOF Then
                .AddNew()
            Else
                .MoveFirst()
            End If
            ' A presented row is not overwritten; stored 500 and new 350 send 150 to
            ' SostituisciPortafoglio.
            If Not IsNothing.IsNt(!DataPresentazione) Then
                ImportoPagamento = !ImportoPagamento - rrcdz!ImportoPagamento
                If Not IsNothing.IsNt(ImportoPagamento) Then
                    SostituisciPortafoglio(!DataScadenza, rrcdz, ImportoPagamento, NumeroFattura)
                End If
                .Close()
                Exit Sub
            End If

            !IDScadenziario = rrcdz!id
            !DataScadenza = rrcdz!DataPagamento
            !DataFattura = rrcdz!IdData
            !DataEmissione = rrcdz!IdData
            !NrRate = rrcdz!NrRate
            !IDFornitore = rrcdz!IDFornitore
            !RataNr = rrcdz!RataNr
            !idbanca = 0

            !NumeroFattura = NumeroFattura
            !ImportoPagamento = rrcdz!ImportoPagamento
            !note = "Scadenza F." & NumeroFattura
            !presentata = False
            .Update()
        End With

        rs.Close()
        Exit Sub
' Runtime errors, including those from SostituisciPortafoglio, reach the caller with their
' original number and text.
errAggiorna_Portafoglio:
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Sub


    Public Sub ControllaRibaDef(ByRef rrcdz As ADODB.Recordset)
        Dim IDScadenziario As Double

        ' Cleared first, so an early exit or a missing row leaves it False.
        Controllo = False

        If Not IsNothing.IsNt(rrcdz!id) Then IDScadenziario = rrcdz!id
        If IsNothing.IsNt(IDScadenziario) Then
            Exit Sub
        End If
        Dim rs As New ADODB.Recordset
        sqlS = " select "
        sqlS = sqlS & " * from clientiriba"
        sqlS = sqlS & " where"
        sqlS = sqlS & " IdScadenziario = " & IDScadenziario
        rs.Open(sqlS, cn, adOpenKeyset, adLockPessimistic)
        If Not rs.EOF Then
            If rs!presentata = True Then
                Controllo = True
            End If
        End If
        rs.Close()
    End Sub

End Module
