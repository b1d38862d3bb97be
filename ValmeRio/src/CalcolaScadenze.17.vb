' Maintains the supplier and customer payment schedules in the database through the shared
' connection cn. PuliziaScadenziari flags payments as Riba when their payment condition has
' remittance type 2, then deletes debt, payment and installment rows whose contact or transaction
' no longer exists. AggiornaPagamentiFornitore calls ApriPagamentiFornitore and then walks rcTemp
' one row per transaction. For each row it deletes that transaction's installments and sets the
' module-level amount and table-name fields. Only then does it call Registra_Pagamento, and
' afterwards it fills NULL amounts and flags with zero.
Partial Module CalcolaScadenze

    ''' <summary>
    ''' Set per row as the negation of europrelievi minus eurodepositi. For example, 100 and 30 give
    ''' 70, which is stored as -70.
    ''' </summary>
    Public ImportoDebito As Decimal
    Private NomeTabella As String
    Private NomeTabellaPagamento As String

    Public TabRate As String
    Public Sub PuliziaScadenziari()
        ' Any failing statement is skipped, so the later cleanup steps still run.
        On Error Resume Next

        ' Only sets Riba to 1. Rows with other remittance types keep their current value and are
        ' not reset to 0.
        sql = "Update FornitoriPagamenti " & " Set Riba = 1 where exists (Select IdTiporimessa from   CondizioniPagamento  "
        sql = sql & vbCrLf & "where CondizioniPagamento.IDPagamento = FornitoriPagamenti.IdPagamento And CondizioniPagamento.IdTipoRimessa = 2)"
        cn.Execute(sql)


        ' Removes supplier debts whose supplier is not found in CercaStatoBadge.
        sql = "Delete From  FornitoriDebiti"
        sql = sql & vbCrLf & "   WHERE NOT  Exists ( SELECT  IdContatto FROM    CercaStatoBadge C2 "
        sql = sql & vbCrLf & "          WHERE (C2.IdContatto = FornitoriDebiti.IdFornitore)"
        sql = sql & vbCrLf & "          )"
        cn.Execute(sql)

        sql = "Delete From  FornitoriDebiti"
        sql = sql & vbCrLf & "            Where Not Exists(Select IDTransazione from"
        sql = sql & vbCrLf & "            partitadoppia  where IdContatto =Fornitoridebiti.IDFornitore "
        sql = sql & vbCrLf & "            AND IDTransazione = Fornitoridebiti.Idtransazione)"
        cn.Execute(sql)

        ' Debts are deleted before payments on purpose. The IdDebito check below then also removes
        ' payments orphaned by the two debt deletions above. Swapping the order would leave those
        ' payments behind.
        sql = "Delete From  FornitoriPagamenti"
        sql = sql & vbCrLf & "            Where Not Exists(Select IDTransazione from"
        sql = sql & vbCrLf & "            partitadoppia  where IdContatto =FornitoriPagamenti.IDFornitore "
        sql = sql & vbCrLf & "            AND IDTransazione = FornitoriPagamenti.Idtransazione)"
        cn.Execute(sql)

        sql = "Delete From FornitoriPagamenti"
        sql = sql & vbCrLf & "            Where Not Exists(Select IdDebito from"
        sql = sql & vbCrLf & "            FornitoriDebiti  where IdDebito =FornitoriPagamenti.IdDebito )"
        cn.Execute(sql)

        sql = "Delete From FornitoriRatePagamenti"
        sql = sql & vbCrLf & "            Where Not Exists(Select IDTransazione from"
        sql = sql & vbCrLf & "            partitadoppia  where IdContatto =FornitoriRatePagamenti.IDFornitore "
        sql = sql & vbCrLf & "            AND IDTransazione = FornitoriRatePagamenti.Idtransazione)"
        cn.Execute(sql)


        ' The customer tables repeat the supplier steps and also use an IDFornitore column as the
        ' contact key.
        sql = "Update ClientiCrediti " & " Set Riba = 1 where exists (Select IdTiporimessa from   CondizioniPagamento  "
        sql = sql & vbCrLf & "where CondizioniPagamento.IDPagamento = ClientiCrediti.IdPagamento And CondizioniPagamento.IdTipoRimessa = 2)"
        cn.Execute(sql)
        sql = "Update ClientiIncassi" & " Set Riba = 1 where exists (Select IdTiporimessa from   CondizioniPagamento  "
        sql = sql & vbCrLf & "where CondizioniPagamento.IDPagamento = ClientiIncassi.IdPagamento And CondizioniPagamento.IdTipoRimessa = 2)"
        cn.Execute(sql)

        sql = "Delete From  ClientiCrediti"
        sql = sql & vbCrLf & "   WHERE NOT  Exists ( SELECT  IdContatto FROM    CercaStatoBadge C2 "
        sql = sql & vbCrLf & "          WHERE (C2.IdContatto = ClientiCrediti.IDFornitore)"
        sql = sql & vbCrLf & "          )"
        cn.Execute(sql)

        sql = "Delete From ClientiCrediti"
        sql = sql & vbCrLf & "            Where Not Exists(Select IDTransazione from"
        sql = sql & vbCrLf & "            partitadoppia  where IdContatto =ClientiCrediti.IDFornitore "
        sql = sql & vbCrLf & "            AND IDTransazione = ClientiCrediti.Idtransazione)"
        cn.Execute(sql)


        sql = "Delete From ClientiIncassi"
        sql = sql & vbCrLf & "            Where Not Exists(Select IDTransazione from"
        sql = sql & vbCrLf & "            partitadoppia  where IdContatto =ClientiIncassi.IDFornitore "
        sql = sql & vbCrLf & "            AND IDTransazione = ClientiIncassi.Idtransazione)"

        cn.Execute(sql)


        ' This must run after the ClientiCrediti deletions so that incassi of removed credits are
        ' dropped as well.
        sql = "Delete From ClientiIncassi"
        sql = sql & vbCrLf & "            Where Not Exists(Select IdDebito from"
        sql = sql & vbCrLf & "            ClientiCrediti  where IdDebito =ClientiIncassi.IdDebito )"
        cn.Execute(sql)

        sql = "Delete From ClientiRateIncassi"
        sql = sql & vbCrLf & "            Where Not Exists(Select IDTransazione from"
        sql = sql & vbCrLf & "            partitadoppia  where IdContatto =ClientiRateIncassi.IDFornitore "
        sql = sql & vbCrLf & "            AND IDTransazione = ClientiRateIncassi.Idtransazione)"
        cn.Execute(sql)

    End Sub
    ''' <summary>
    ''' All three arguments are only passed through to ApriPagamentiFornitore.
    ''' </summary>
    Public Sub AggiornaPagamentiFornitore(ByVal iii As Double, ByVal C_sede As Double, ByVal C_Fornitore As Double)

        ApriPagamentiFornitore(iii, C_sede, C_Fornitore)



        ' rcTemp must be open and positioned when ApriPagamentiFornitore returns. Each record
        ' supplies idtransazione, europrelievi and eurodepositi.
        With rcTemp
            Do While Not .EOF
                ' With L0 doing Resume Next, an error skips just the failing statement, and the
                ' loop moves on to the next row.
                On Error GoTo L0
                ' The transaction's existing installments are cleared before Registra_Pagamento
                ' runs, so they are not kept alongside the new registration.
                cn.Execute("delete from  FornitoriRatePagamenti  where idTransazione = " & CLng(!idtransazione))

                NomeTabella = "fornitoridebiti"

                ImportoDebito = !europrelievi - !eurodepositi
                NomeTabellaPagamento = "fornitoriPagamenti"
                TabRate = "FornitoriRatePagamenti"

                ' These updates act on the whole table, not just the current transaction, and they
                ' repeat on every row.
                cn.Execute("Update fornitoripagamenti set ImportoPagamento=0  where ImportoPagamento IS NULL ")
                cn.Execute("Update fornitoripagamenti set ImportoPagato=0  where ImportoPagato IS NULL ")
                cn.Execute("Update fornitoripagamenti set Bloccata=0  where Bloccata IS NULL ")
                ImportoDebito = ImportoDebito * -1
                NomeTabellaRate = "FornitoriPagamenti"
                Registra_Pagamento(False)

                .MoveNext()
            Loop
            On Error GoTo L0
            .Close()
        End With
        ' After the loop, NULL amounts and Bloccata flags are zeroed in both the customer and
        ' supplier tables, with errors ignored.
        On Error Resume Next
        cn.Execute("update clientiincassi set importopagato = 0 where importopagato is null")
        cn.Execute("update clientiincassi set importopagamento = 0 where importopagamento is null")
        cn.Execute("Update ClientiIncassi set Bloccata=0  where Bloccata IS NULL")
        cn.Execute("update fornitoripagamenti set importopagato = 0 where importopagato is null")
        cn.Execute("update fornitoripagamenti set importopagamento = 0 where importopagamento is null")
        cn.Execute("Update fornitoripagamenti set Bloccata=0  where Bloccata IS NULL ")

        ' Keeps normal execution from falling into the L0 handler.
        Exit Sub
L0:
        Resume Next
    End Sub


End Module
