''' <summary>
''' Builds two SQL views that list, for a reporting period, scheduled installments with their
''' recorded payments and invoice data: one for suppliers and one for customers. Each procedure
''' drops the existing view and recreates it from SQL text assembled in the shared sql variable. The
''' period start and end are written into every row as literals, so the view has to be rebuilt
''' whenever the period changes. A positive Id_Cliente narrows both halves of the view to one
''' account, and 0 includes every account.
''' </summary>
Module EstrattiContiBis
    Private DataComodo As DateTime
    Private Ssql As String
    Public Sub CreaEstrattoContoFornitori(ByRef Datainizio As DateTime, ByRef DataFine As DateTime)

        ' DateSerial rolls an overflowing day into the next month, so a DataFine of 31 January
        ' yields 1 February, the day after the period ends.
        DataComodo = DateSerial(Year(DataFine), Month(DataFine), Day(DataFine) + 1)


        ' From here on any failure, including a failed drop or create, is skipped silently, so
        ' callers get no error if the view is left stale or missing.
        On Error Resume Next
        ' SQL Server has no CREATE OR REPLACE here, so the old view must be removed before its
        ' definition can change.
        If VerificaEsisteTabella("EstrattoContoScadenzeFornitori") Then
            sql = " DROP VIEW [EstrattoContoScadenzeFornitori]  "
            cn.Execute(sql)
        End If
        sql = " CREATE VIEW [EstrattoContoScadenzeFornitori] AS "
        sql = sql & vbCrLf & " SELECT "
        ' The period bounds become constant columns, which lets a report read them from the view
        ' without being passed them separately.
        sql = sql & StringaData(Datainizio) & " AS DataInizio, "
        sql = sql & StringaData(DataFine) & " As DataFine, "
        sql = sql & vbCrLf & " FornitoriPagamenti.IdFornitore, "
        sql = sql & vbCrLf & " FornitoriDebiti.idTransazione,"
        sql = sql & vbCrLf & " FornitoriPagamenti.NRrate, "
        sql = sql & vbCrLf & " FornitoriPagamenti.RataNr, "
        sql = sql & vbCrLf & " FornitoriPagamenti.IdData, "
        sql = sql & vbCrLf & " FornitoriPagamenti.DataPagamento,"
        sql = sql & vbCrLf & " FornitoriPagamenti.ImportoPagamento, "
        sql = sql & vbCrLf & " P.description as note, "
        sql = sql & vbCrLf & " FornitoriPagamenti.IDPagamento, "
        sql = sql & vbCrLf & " FornitoriPagamenti.IDBanca,"
        sql = sql & vbCrLf & " FornitoriRatePagamenti.DataPagato, "
        ' Installments with no matching payment row come through the left join with NULL, which is
        ' reported as 0 so that sums and balances still work.
        sql = sql & vbCrLf & " case when FornitoriratePagamenti.ImportoPagato is null then 0 else FornitoriratePagamenti.ImportoPagato ENd as ImportoPagato,"

        sql = sql & vbCrLf & " FornitoriDebiti.DataEmissione,"
        sql = sql & vbCrLf & " FornitoriDebiti.numerofattura, "
        sql = sql & vbCrLf & " FornitoriDebiti.ImportoDebito, "
        sql = sql & vbCrLf & " FornitoriDebiti.Descrizione,"
        sql = sql & vbCrLf & " FornitoriDebiti.IdPagamento AS IdPagamentoEmissioneFattura, "
        sql = sql & vbCrLf & " FornitoriDebiti.Bloccata AS BloccataFattura"

        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " FornitoriPagamenti "
        sql = sql & vbCrLf & " LEFT OUTER JOIN"
        ' The left join keeps installments that are still unpaid, while the inner join on debts
        ' below drops installments whose debt row is missing.
        sql = sql & vbCrLf & " FornitoriRatePagamenti ON FornitoriPagamenti.ID = FornitoriRatePagamenti.Idrata "
        sql = sql & vbCrLf & " INNER JOIN"
        sql = sql & vbCrLf & " FornitoriDebiti ON FornitoriPagamenti.IdDebito = FornitoriDebiti.IdDebito"
        sql = sql & vbCrLf & " left JOIN"
        ' The accounting description is looked up through the payment's transaction, so the note
        ' is NULL when there is no payment or no posting.
        sql = sql & vbCrLf & " partitadoppia P ON Fornitoriratepagamenti.Idtransazione = P.Idtransazione"
        ' The filter is only added for a known positive id. A missing or zero id leaves the first
        ' branch unfiltered.
        If Not IsNt(Id_Cliente) Then
            If Id_Cliente > 0 Then
                sql = sql & vbCrLf & " where fornitoridebiti.idfornitore =         " & Id_Cliente
            End If
        End If
        ' The second branch adds payments recorded with Idrata = 0, meaning they are not tied to
        ' any installment. The constants pad it to the same 20 columns in the same order as the
        ' first branch, whose aliases name the view's columns. UNION also collapses duplicate
        ' rows.
        sql = sql & vbCrLf & " UNION SELECT "
        sql = sql & StringaData(Datainizio) & " AS DataInizio, "
        sql = sql & StringaData(DataFine) & " As DataFine, "
        sql = sql & vbCrLf & " FornitoriRatePagamenti.IdFornitore, "
        sql = sql & vbCrLf & " 0,"
        sql = sql & vbCrLf & " 0, "
        sql = sql & vbCrLf & " 0, "
        sql = sql & vbCrLf & " '', "
        sql = sql & vbCrLf & " '',"
        sql = sql & vbCrLf & " 0, "
        sql = sql & vbCrLf & " P.description as note, "
        sql = sql & vbCrLf & " 0, "
        sql = sql & vbCrLf & " 0,"
        sql = sql & vbCrLf & " FornitoriRatePagamenti.DataPagato, "
        sql = sql & vbCrLf & " FornitoriratePagamenti.ImportoPagato,"

        sql = sql & vbCrLf & " '',"
        sql = sql & vbCrLf & " '', "
        sql = sql & vbCrLf & " 0, "
        sql = sql & vbCrLf & " '',"
        sql = sql & vbCrLf & " 0, "
        sql = sql & vbCrLf & " 0 "

        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " FornitoriRatePagamenti "
        sql = sql & vbCrLf & " left JOIN"
        sql = sql & vbCrLf & " partitadoppia P ON Fornitoriratepagamenti.Idtransazione = P.Idtransazione"
        ' Here the client filter has to be appended with "and", because this branch already has a
        ' WHERE clause.
        sql = sql & vbCrLf & " where idrata =0         "
        If Not IsNt(Id_Cliente) Then
            If Id_Cliente > 0 Then
                sql = sql & vbCrLf & " and fornitoriratepagamenti.idfornitore =         " & Id_Cliente
            End If
        End If
        ' The view is created through EseguiSqlComm, while the drop above goes through cn.Execute
        ' directly.
        EseguiSqlComm(sql)
        Exit Sub
        Resume Next
    End Sub
    ''' <summary>
    ''' Mirrors the supplier view for customer receipts and credits. Columns keep the supplier
    ''' names, such as IdFornitore and ImportoDebito, so both views share one layout.
    ''' </summary>
    Public Sub CreaEstrattoContoClienti(ByRef Datainizio As DateTime, ByRef DataFine As DateTime)

        ' Same day-after-end calculation as the supplier procedure. For example, 28 February in a
        ' non-leap year gives 1 March.
        DataComodo = DateSerial(Year(DataFine), Month(DataFine), Day(DataFine) + 1)

        On Error Resume Next
        If VerificaEsisteTabella("EstrattoContoScadenzeClienti") Then
            sql = " DROP VIEW [EstrattoContoScadenzeClienti]  "
            cn.Execute(sql)
        End If
        ' Unlike the supplier procedure, the view is only created if the drop actually removed it.
        ' If the drop failed, the old definition and its old period dates remain.
        If Not VerificaEsisteTabella("EstrattoContoScadenzeClienti") Then
            sql = " CREATE VIEW [EstrattoContoScadenzeClienti] AS "
            sql = sql & vbCrLf & " SELECT "
            sql = sql & StringaData(Datainizio) & " AS DataInizio, "
            sql = sql & StringaData(DataFine) & " As DataFine, "
            sql = sql & vbCrLf & " ClientiIncassi.IdFornitore, "
            sql = sql & vbCrLf & " ClientiCrediti.idTransazione,"
            sql = sql & vbCrLf & " ClientiIncassi.NRrate, "
            sql = sql & vbCrLf & " ClientiIncassi.RataNr, "
            sql = sql & vbCrLf & " ClientiIncassi.IdData, "
            sql = sql & vbCrLf & " ClientiIncassi.DataPagamento,"
            sql = sql & vbCrLf & " ClientiIncassi.ImportoPagamento, "
            sql = sql & vbCrLf & " P.description as note, "
            sql = sql & vbCrLf & " ClientiIncassi.IDPagamento, "
            sql = sql & vbCrLf & " ClientiIncassi.IDBanca,"
            sql = sql & vbCrLf & " ClientiRateIncassi.DataPagato, "
            sql = sql & vbCrLf & " case when ClientiRateIncassi.ImportoPagato is null then 0 else ClientiRateIncassi.ImportoPagato ENd as ImportoPagato,"

            sql = sql & vbCrLf & " ClientiCrediti.DataEmissione,"
            sql = sql & vbCrLf & " ClientiCrediti.numerofattura, "
            sql = sql & vbCrLf & " ClientiCrediti.ImportoDebito, "
            sql = sql & vbCrLf & " ClientiCrediti.Descrizione,"
            sql = sql & vbCrLf & " ClientiCrediti.IdPagamento AS IdPagamentoEmissioneFattura, "
            sql = sql & vbCrLf & " ClientiCrediti.Bloccata AS BloccataFattura"

            sql = sql & vbCrLf & " FROM         "
            sql = sql & vbCrLf & " ClientiIncassi "
            sql = sql & vbCrLf & " LEFT OUTER JOIN"
            ' Customer installments without any receipt are kept, and their received amount is
            ' forced to 0 in the CASE above.
            sql = sql & vbCrLf & " ClientiRateIncassi ON ClientiIncassi.ID = ClientiRateIncassi.Idrata "
            sql = sql & vbCrLf & " INNER JOIN"
            sql = sql & vbCrLf & " ClientiCrediti ON ClientiIncassi.IdDebito = ClientiCrediti.IdDebito"
            sql = sql & vbCrLf & " left JOIN"
            sql = sql & vbCrLf & " partitadoppia P ON ClientiRateIncassi.Idtransazione = P.Idtransazione"
            If Not IsNt(Id_Cliente) Then
                If Id_Cliente > 0 Then
                    ' Restricts the first branch to one customer through the credit's owner column
                    ' when a positive id is set.
                    sql = sql & vbCrLf & " where ClientiCrediti.idfornitore =         " & Id_Cliente
                End If
            End If
            sql = sql & vbCrLf & " UNION SELECT "
            sql = sql & StringaData(Datainizio) & " AS DataInizio, "
            sql = sql & StringaData(DataFine) & " As DataFine, "
            sql = sql & vbCrLf & " ClientiRateIncassi.IdFornitore, "
            sql = sql & vbCrLf & " 0,"
            sql = sql & vbCrLf & " 0, "
            sql = sql & vbCrLf & " 0, "
            sql = sql & vbCrLf & " '', "
            sql = sql & vbCrLf & " '',"
            sql = sql & vbCrLf & " 0, "
            sql = sql & vbCrLf & " P.description as note, "
            sql = sql & vbCrLf & " 0, "
            sql = sql & vbCrLf & " 0,"
            sql = sql & vbCrLf & " ClientiRateIncassi.DataPagato, "
            sql = sql & vbCrLf & " ClientiRateIncassi.ImportoPagato,"

            sql = sql & vbCrLf & " '',"
            sql = sql & vbCrLf & " '', "
            sql = sql & vbCrLf & " 0, "
            sql = sql & vbCrLf & " '',"
            sql = sql & vbCrLf & " 0, "
            sql = sql & vbCrLf & " 0 "

            sql = sql & vbCrLf & " FROM         "
            sql = sql & vbCrLf & " ClientiRateIncassi "
            sql = sql & vbCrLf & " left JOIN"
            sql = sql & vbCrLf & " partitadoppia P ON ClientiRateIncassi.Idtransazione = P.Idtransazione"
            ' Receipts not linked to an installment (Idrata = 0) are appended with placeholder
            ' values in the installment and invoice columns.
            sql = sql & vbCrLf & " where idrata =0         "
            If Not IsNt(Id_Cliente) Then
                If Id_Cliente > 0 Then
                    ' The customer filter is applied to this branch separately, so both halves of
                    ' the union cover the same account.
                    sql = sql & vbCrLf & " and ClientiRateIncassi.idfornitore =         " & Id_Cliente
                End If
            End If
            EseguiSqlComm(sql)
        End If
        Exit Sub
        Resume Next
    End Sub

End Module
