' Posts closing entries into the partitadoppia ledger, working from the project selected in
' DataGridC_Trasf and the dates and description typed on the form. For the F_ContoInvii account it
' takes the balance dated before DataFine and groups it by currency, leaving out 1001. For each of
' those currencies it writes one journal pair that moves the balance to the F_IdContoTransitorioE
' account, then a second pair in currency 1001 that moves the euro value back. It then totals the
' F_ContoTransfersDaLoco account for C_Progetto and, when there is a total, writes a pair that
' moves it onto the F_ContoInvii account. Each pair is numbered by
' AggiornaProgressivoPrimaNotaserie(iii) before its rows are added and is passed to P_AggiornaLoco
' after rrcd4 is closed. The recordsets rrcd1 and rrcd4 and the connection cn are shared form
' state, and rrcd4 is left open on the empty query after the last pair is posted.
Imports ADODB

Partial Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Needs a current row in DataGridC_Trasf with an idprogetto cell and a date in DataFine.Text.
    ''' Without a current row the next line throws, and CDate throws on text that is not a date. The
    ''' Update calls are not wrapped in a transaction here, so rows written before a later step
    ''' fails remain in the table.
    ''' </summary>
    Private Sub Aggiorna_Lgg_TrasfDaLoco()
        ' C_rig is taken once and used for every row written below, while the two balance queries
        ' read CurrentRow again. Both point at the same row as long as the grid selection does not
        ' change while the method runs.
        C_rig = DataGridC_Trasf.CurrentRow.Index
        ' iii starts at 0 and is passed to AggiornaProgressivoPrimaNotaserie before each pair.
        ' Whatever value it holds after that call is written as numerotransazione on both rows of
        ' the pair and then handed to P_AggiornaLoco.
        iii = 0
        ' Total euro balance, deposits minus withdrawals, of the F_ContoInvii account for the
        ' grid's project across all currencies. Only transactions dated strictly before DataFine
        ' count, with the date literal built by MinoreStringaData.
        sql = "Select sum(Eurodepositi-europrelievi) As Importo"
        sql = sql & vbCrLf & " from partitadoppia"
        sql = sql & vbCrLf & " where (idconto = " & F_ContoInvii() & ")"
        ' The grid cell value is inserted into the SQL text as it stands, so it has to be a
        ' numeric id for the statement to parse.
        sql = sql & vbCrLf & " And  idprogettorendiconto  = " & DataGridC_Trasf.Rows(DataGridC_Trasf.CurrentRow.Index).Cells.Item("idprogetto").Value
        sql = sql & vbCrLf & " And datatransazione < " & MinoreStringaData(CDate(DataFine.Text))
        ' Reset first so that an empty or null sum leaves 0 rather than a value left over from an
        ' earlier call.
        EuroInviatiC_Trasf = 0
        With rrcd1
            ' Every recordset here is opened keyset and pessimistic on the shared connection cn,
            ' so rrcd1 has to be closed when the method is entered.
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' A SUM without GROUP BY returns one row even when nothing matches, with a null value,
            ' so it is the IsNt test and not EOF that keeps the variable at 0 in that case.
            If Not .EOF Then
                If Not IsNt(.Fields("importo").Value) Then
                    EuroInviatiC_Trasf = .Fields("importo").Value
                End If
            End If
            .Close()
        End With
        ' The per-currency postings run only when IsNt reports the total as present; the empty
        ' Then branch is the skip case.
        If IsNt(EuroInviatiC_Trasf) Then
        Else
            ' Second pass over the same account, project and cut-off date, now grouped by currency
            ' with 1001 left out. Each result row gives Importo as the euro balance and ImportoV
            ' as the balance in that currency.
            sql = "Select IdValuta,sum(Eurodepositi-europrelievi) As Importo,sum(importodepositi-importoprelievi) As ImportoV"
            sql = sql & vbCrLf & " from partitadoppia"
            sql = sql & vbCrLf & " where (idconto = " & F_ContoInvii() & ") And Not idValuta = 1001"
            sql = sql & vbCrLf & " And  idprogettorendiconto  = " & DataGridC_Trasf.Rows(DataGridC_Trasf.CurrentRow.Index).Cells.Item("idprogetto").Value
            sql = sql & vbCrLf & " And datatransazione < " & MinoreStringaData(CDate(DataFine.Text))
            sql = sql & vbCrLf & " group by IdValuta"
            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' Each currency row produces four ledger rows in two numbered pairs. Example: ImportoV
            ' 200 and Importo 150 give withdrawals 200 and 150 on F_ContoInvii and deposits 200
            ' and 150 on the transit account. They then give euro withdrawals of 150 on the
            ' transit account and euro deposits of 150 on F_ContoInvii, both in currency 1001.
            While Not rrcd1.EOF
                ' The filter idtransazione = 0 opens an updatable recordset on partitadoppia that
                ' the AddNew calls below write into. Rows matching the filter, if there are any,
                ' are not changed.
                sql = "Select * from partitadoppia where idtransazione =0"
                rrcd4.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                '----------------------------
                AggiornaProgressivoPrimaNotaserie(iii)
                ' Dare Fornitori
                rrcd4.AddNew()
                ' Both rows of every pair carry idprogetto 10000001, while the grid project goes
                ' into idprogettorendiconto. idprogettorendiconto is the column the balance
                ' queries filter on.
                rrcd4.Fields("idprogetto").Value = 10000001
                rrcd4.Fields("idprogettorendiconto").Value = DataGridC_Trasf.Rows(C_rig).Cells.Item("idprogetto").Value
                ' Both sede fields come from Sede_progetto for the grid project, while idsede
                ' takes Id_SedeGlobale, so a row can carry two different sede ids.
                rrcd4.Fields("IdSedeCompetenza").Value = Sede_progetto(DataGridC_Trasf.Rows(C_rig).Cells.Item("idprogetto").Value)
                rrcd4.Fields("IdSedeAmm").Value = Sede_progetto(DataGridC_Trasf.Rows(C_rig).Cells.Item("idprogetto").Value)
                ' All three dates come from DataTransazione.Text; DataFine is used only as the
                ' cut-off for the balances.
                rrcd4.Fields("dataTransazione").Value = DataTransazione.Text
                rrcd4.Fields("dataFattura").Value = DataTransazione.Text
                rrcd4.Fields("DataReport").Value = DataTransazione.Text
                rrcd4.Fields("Description").Value = DescrizioneC_Trasf.Text
                rrcd4.Fields("IdValuta").Value = rrcd1.Fields("IdValuta").Value
                rrcd4.Fields("Definito").Value = -1
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("idsede").Value = Id_SedeGlobale
                '------------------------
                rrcd4.Fields("numerotransazione").Value = iii
                '-------------
                rrcd4.Fields("eurodepositi").Value = 0
                ' This first row takes the currency total as a withdrawal in both the currency
                ' columns and the euro columns.
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = rrcd1.Fields("importov").Value
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("europrelievi").Value = rrcd1.Fields("importo").Value
                ' The four sign checks make every amount non-negative by moving a negative value
                ' to the opposite column. For example, europrelievi -40 becomes eurodepositi 40
                ' with europrelievi 0. A value moved by the first check is already positive, so
                ' the second check never moves it back.
                If rrcd4.Fields("europrelievi").Value < 0 Then
                    rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                    rrcd4.Fields("europrelievi").Value = 0
                End If
                If rrcd4.Fields("eurodepositi").Value < 0 Then
                    rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                    rrcd4.Fields("eurodepositi").Value = 0
                End If
                If rrcd4.Fields("importoprelievi").Value < 0 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                    rrcd4.Fields("importoprelievi").Value = 0
                End If
                If rrcd4.Fields("importodepositi").Value < 0 Then
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                    rrcd4.Fields("importodepositi").Value = 0
                End If
                '----------
                rrcd4.Fields("idconto").Value = F_ContoInvii()
                ' IdGruppo is looked up through Conto_Collegato from the account just assigned, so
                ' idconto must be set before this line.
                rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                ' From here until the On Error GoTo 0 before Update, runtime errors from the field
                ' writes are skipped and execution goes on.
                On Error Resume Next
                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                ' The grouped query excludes currency 1001, so for these rows this branch is not
                ' taken and the currency columns keep the ImportoV amounts.
                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                Else
                End If
                ' Multiplying by 0 leaves DValuta and AValuta at zero for every row. If one of
                ' these writes fails while errors are skipped, the field keeps the 0 written just
                ' above.
                rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
                rrcd4.Fields("Darerendiconto").Value = 0
                rrcd4.Fields("AvereRendiconto").Value = 0
                On Error GoTo 0
                ' Normal error handling is back in force here, so a failed insert raises an error
                ' instead of being skipped.
                rrcd4.Update()
                '-------------------------
                rrcd4.AddNew()
                ' Contra row of the first pair: it repeats the header fields of the row above and
                ' puts the same amounts on the deposit side against the F_IdContoTransitorioE
                ' account, so the pair balances.
                rrcd4.Fields("idprogetto").Value = 10000001
                rrcd4.Fields("idprogettorendiconto").Value = DataGridC_Trasf.Rows(C_rig).Cells.Item("idprogetto").Value
                rrcd4.Fields("IdSedeCompetenza").Value = Sede_progetto(DataGridC_Trasf.Rows(C_rig).Cells.Item("idprogetto").Value)
                rrcd4.Fields("IdSedeAmm").Value = Sede_progetto(DataGridC_Trasf.Rows(C_rig).Cells.Item("idprogetto").Value)
                rrcd4.Fields("dataTransazione").Value = DataTransazione.Text
                rrcd4.Fields("dataFattura").Value = DataTransazione.Text
                rrcd4.Fields("DataReport").Value = DataTransazione.Text
                rrcd4.Fields("Description").Value = DescrizioneC_Trasf.Text
                rrcd4.Fields("IdValuta").Value = rrcd1.Fields("IdValuta").Value
                rrcd4.Fields("Definito").Value = -1
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("idsede").Value = Id_SedeGlobale
                '------------------------
                rrcd4.Fields("numerotransazione").Value = iii
                '-------------
                rrcd4.Fields("eurodepositi").Value = 0
                ' ImportoV and Importo go to the deposit columns here. After the sign checks a
                ' negative total ends up as a withdrawal, which mirrors the row above.
                rrcd4.Fields("importodepositi").Value = rrcd1.Fields("importov").Value
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = rrcd1.Fields("importo").Value
                rrcd4.Fields("europrelievi").Value = 0
                If rrcd4.Fields("europrelievi").Value < 0 Then
                    rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                    rrcd4.Fields("europrelievi").Value = 0
                End If
                If rrcd4.Fields("eurodepositi").Value < 0 Then
                    rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                    rrcd4.Fields("eurodepositi").Value = 0
                End If
                If rrcd4.Fields("importoprelievi").Value < 0 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                    rrcd4.Fields("importoprelievi").Value = 0
                End If
                If rrcd4.Fields("importodepositi").Value < 0 Then
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                    rrcd4.Fields("importodepositi").Value = 0
                End If
                '----------
                rrcd4.Fields("idconto").Value = F_IdContoTransitorioE()
                rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                On Error Resume Next
                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                Else
                End If
                rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
                rrcd4.Fields("Darerendiconto").Value = 0
                rrcd4.Fields("AvereRendiconto").Value = 0
                On Error GoTo 0
                rrcd4.Update()

                '-----------
                rrcd4.Close()
                ' aggiorna lgg
                P_AggiornaLoco(iii, Id_SedeGlobale)
                '--------------------------------------
                '--------------------------------------
                '--------------------------------------
                '--------------------------------------
                '--------------------------------------
                sql = "Select * from partitadoppia where idtransazione =0"
                ' rrcd4 is reopened on the same empty query for the second pair. That pair gets
                ' its own number from the next AggiornaProgressivoPrimaNotaserie call.
                rrcd4.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                '----------------------------
                AggiornaProgressivoPrimaNotaserie(iii)
                ' Dare Fornitori
                rrcd4.AddNew()
                rrcd4.Fields("idprogetto").Value = 10000001
                rrcd4.Fields("idprogettorendiconto").Value = DataGridC_Trasf.Rows(C_rig).Cells.Item("idprogetto").Value
                rrcd4.Fields("IdSedeCompetenza").Value = Sede_progetto(DataGridC_Trasf.Rows(C_rig).Cells.Item("idprogetto").Value)
                rrcd4.Fields("IdSedeAmm").Value = Sede_progetto(DataGridC_Trasf.Rows(C_rig).Cells.Item("idprogetto").Value)
                rrcd4.Fields("dataTransazione").Value = DataTransazione.Text
                rrcd4.Fields("dataFattura").Value = DataTransazione.Text
                rrcd4.Fields("DataReport").Value = DataTransazione.Text
                rrcd4.Fields("Description").Value = DescrizioneC_Trasf.Text
                ' The second pair is posted in currency 1001 and carries only the euro total
                ' Importo of the current currency row.
                rrcd4.Fields("IdValuta").Value = 1001
                rrcd4.Fields("Definito").Value = -1
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("idsede").Value = Id_SedeGlobale
                '------------------------
                rrcd4.Fields("numerotransazione").Value = iii
                '-------------
                rrcd4.Fields("eurodepositi").Value = 0
                ' The currency columns start at 0 and are later overwritten with the euro amounts,
                ' whatever the sign checks do to them.
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = 0
                ' The euro amount is taken back out of the transit account. With Importo 150 this
                ' row gets europrelievi 150; with -150 it gets eurodepositi 150.
                rrcd4.Fields("europrelievi").Value = rrcd1.Fields("importo").Value
                If rrcd4.Fields("europrelievi").Value < 0 Then
                    rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                    rrcd4.Fields("europrelievi").Value = 0
                End If
                If rrcd4.Fields("eurodepositi").Value < 0 Then
                    rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                    rrcd4.Fields("eurodepositi").Value = 0
                End If
                If rrcd4.Fields("importoprelievi").Value < 0 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                    rrcd4.Fields("importoprelievi").Value = 0
                End If
                If rrcd4.Fields("importodepositi").Value < 0 Then
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                    rrcd4.Fields("importodepositi").Value = 0
                End If
                '----------
                rrcd4.Fields("idconto").Value = F_IdContoTransitorioE()
                rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                On Error Resume Next
                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                ' There is no IdValuta test here because the row is always 1001, so the currency
                ' columns simply copy the euro columns.
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
                rrcd4.Fields("Darerendiconto").Value = 0
                rrcd4.Fields("AvereRendiconto").Value = 0
                On Error GoTo 0
                rrcd4.Update()
                '-------------------------
                rrcd4.AddNew()
                ' Contra row of the second pair: the same euro amount comes back into the
                ' F_ContoInvii account as a deposit.
                rrcd4.Fields("idprogetto").Value = 10000001
                rrcd4.Fields("idprogettorendiconto").Value = DataGridC_Trasf.Rows(C_rig).Cells.Item("idprogetto").Value
                rrcd4.Fields("IdSedeCompetenza").Value = Sede_progetto(DataGridC_Trasf.Rows(C_rig).Cells.Item("idprogetto").Value)
                rrcd4.Fields("IdSedeAmm").Value = Sede_progetto(DataGridC_Trasf.Rows(C_rig).Cells.Item("idprogetto").Value)
                rrcd4.Fields("dataTransazione").Value = DataTransazione.Text
                rrcd4.Fields("dataFattura").Value = DataTransazione.Text
                rrcd4.Fields("DataReport").Value = DataTransazione.Text
                rrcd4.Fields("Description").Value = DescrizioneC_Trasf.Text
                rrcd4.Fields("IdValuta").Value = 1001
                rrcd4.Fields("Definito").Value = -1
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("idsede").Value = Id_SedeGlobale
                '------------------------
                rrcd4.Fields("numerotransazione").Value = iii
                '-------------
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = 0
                ' With Importo 150 this row gets eurodepositi 150 and, after the copy below,
                ' importodepositi 150; with -150 both amounts move to the withdrawal side.
                rrcd4.Fields("eurodepositi").Value = rrcd1.Fields("importo").Value
                rrcd4.Fields("europrelievi").Value = 0
                If rrcd4.Fields("europrelievi").Value < 0 Then
                    rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                    rrcd4.Fields("europrelievi").Value = 0
                End If
                If rrcd4.Fields("eurodepositi").Value < 0 Then
                    rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                    rrcd4.Fields("eurodepositi").Value = 0
                End If
                If rrcd4.Fields("importoprelievi").Value < 0 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                    rrcd4.Fields("importoprelievi").Value = 0
                End If
                If rrcd4.Fields("importodepositi").Value < 0 Then
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                    rrcd4.Fields("importodepositi").Value = 0
                End If
                '----------
                rrcd4.Fields("idconto").Value = F_ContoInvii()
                rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                On Error Resume Next
                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
                rrcd4.Fields("Darerendiconto").Value = 0
                rrcd4.Fields("AvereRendiconto").Value = 0
                On Error GoTo 0
                rrcd4.Update()
                '-----------
                rrcd4.Close()
                ' aggiorna lgg
                P_AggiornaLoco(iii, Id_SedeGlobale)

                '-----------
                '-----
                rrcd1.MoveNext()
            End While
            ' rrcd1 stays open and positioned on the current currency row for the whole loop,
            ' including the helper calls, until this Close.
            rrcd1.Close()
        End If
        ' Third step: the balance of the F_ContoTransfersDaLoco account is read for C_Progetto, a
        ' form value, rather than for the grid row used above. The same DataFine cut-off applies.
        EuroInviatiC_Trasf = 0
        sql = "Select sum(Eurodepositi-europrelievi) As Importo"
        sql = sql & vbCrLf & " from partitadoppia"
        sql = sql & vbCrLf & " where (idconto = " & F_ContoTransfersDaLoco() & ")"
        sql = sql & vbCrLf & " And  idprogettorendiconto  = " & C_Progetto
        sql = sql & vbCrLf & " And datatransazione < " & MinoreStringaData(CDate(DataFine.Text))
        With rrcd1
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                ' As in the first query, a null sum leaves EuroInviatiC_Trasf at the 0 set just
                ' above.
                If Not IsNt(.Fields("importo").Value) Then
                    EuroInviatiC_Trasf = .Fields("importo").Value
                End If
            End If
            .Close()
        End With
        ' As above, this pair is posted only when IsNt reports the total as present.
        If IsNt(EuroInviatiC_Trasf) Then
        Else
            ' This last pair is numbered once by AggiornaProgressivoPrimaNotaserie and posted
            ' entirely in currency 1001 through C_valuta1.
            sql = "Select * from partitadoppia where idtransazione =0"
            rrcd4.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' C_valuta1 is form state. Setting it to 1001 here makes the IdValuta tests further
            ' down copy the euro columns into the currency columns for both rows.
            C_valuta1 = 1001
            '-------
            AggiornaProgressivoPrimaNotaserie(iii)
            ' DARE TRansfersDaLoco
            rrcd4.AddNew()
            ' The header fields match the earlier rows, except that idprogettorendiconto and both
            ' sede fields use C_Progetto instead of the grid cell.
            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("idprogettorendiconto").Value = C_Progetto
            rrcd4.Fields("IdSedeCompetenza").Value = Sede_progetto(C_Progetto)
            rrcd4.Fields("IdSedeAmm").Value = Sede_progetto(C_Progetto)
            rrcd4.Fields("dataTransazione").Value = DataTransazione.Text
            rrcd4.Fields("dataFattura").Value = DataTransazione.Text
            rrcd4.Fields("DataReport").Value = DataTransazione.Text
            rrcd4.Fields("Description").Value = DescrizioneC_Trasf.Text
            rrcd4.Fields("IdValuta").Value = C_valuta1
            rrcd4.Fields("Definito").Value = -1
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            '------------------------
            rrcd4.Fields("numerotransazione").Value = iii
            '-------------
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            ' This credits F_ContoTransfersDaLoco with its own balance. If the balance is negative,
            ' for example -80, the normalisation turns it into eurodepositi 80.
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = EuroInviatiC_Trasf
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If
            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If
            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If
            '----------
            rrcd4.Fields("idconto").Value = F_ContoTransfersDaLoco()
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            On Error Resume Next
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            ' With IdValuta 1001 this branch is always taken, so a balance of 80 gives
            ' importoprelievi 80 as well as europrelievi 80.
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            Else
            End If
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
            rrcd4.Fields("Darerendiconto").Value = 0
            rrcd4.Fields("AvereRendiconto").Value = 0
            On Error GoTo 0
            rrcd4.Update()
            '-----------------------------------
            '--------------
            '--------------
            '-------------
            rrcd4.AddNew()
            ' This contra row is built in a different field order from the one above but carries
            ' the same header values.
            rrcd4.Fields("IdSedeCompetenza").Value = Sede_progetto(C_Progetto)
            rrcd4.Fields("IdSedeAmm").Value = Sede_progetto(C_Progetto)
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("idprogettorendiconto").Value = C_Progetto
            rrcd4.Fields("dataTransazione").Value = DataTransazione.Text
            rrcd4.Fields("dataFattura").Value = DataTransazione.Text
            rrcd4.Fields("DataReport").Value = DataTransazione.Text
            rrcd4.Fields("Description").Value = DescrizioneC_Trasf.Text
            rrcd4.Fields("IdValuta").Value = C_valuta1
            rrcd4.Fields("Definito").Value = -1
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            '------
            rrcd4.Fields("numerotransazione").Value = iii
            '-------------
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0
            ' The contra row carries the same balance on the opposite side. A balance of 80 gives
            ' eurodepositi 80 here, and -80 gives europrelievi 80.
            rrcd4.Fields("eurodepositi").Value = EuroInviatiC_Trasf
            ' europrelievi was just set to 0, so in this row only the eurodepositi check below can
            ' move the amount.
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If
            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If
            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If
            ' This debit goes to F_ContoInvii, the same account the first part cleared of its
            ' foreign-currency balance.
            rrcd4.Fields("idconto").Value = F_ContoInvii()
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            On Error Resume Next
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            ' C_valuta1 is 1001, so the currency columns take the euro amounts here as well; a
            ' balance of 80 gives importodepositi 80.
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            Else
            End If
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
            rrcd4.Fields("Darerendiconto").Value = 0
            rrcd4.Fields("AvereRendiconto").Value = 0
            On Error GoTo 0
            rrcd4.Update()
            '-----------
            '-----------
            rrcd4.Close()
            ' aggiorna lgg
            P_AggiornaLoco(iii, Id_SedeGlobale)
            '-----
            rrcd4.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        End If
    End Sub
End Class
