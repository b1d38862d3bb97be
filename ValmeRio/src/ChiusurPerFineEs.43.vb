' Rolls a per-account balance summary forward at period end, then reloads its current figures from
' the double-entry ledger. After a yes/no confirmation, the history columns of
' BilancioRiassuntoDettagliato are shifted back one slot and the current slot is set to zero.
' Ledger movements between the form's start and end dates are then summed per account, contact,
' currency, group, sites and report project. Each sum is added into the matching summary row,
' which is created when absent. ADODB recordsets on the shared connection cn carry both the read
' and the write, and the form's progress bar follows the loop.
Imports ADODB
Partial Friend Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saves the current balance as history and rebuilds it. The four language strings are set just
    ''' before S_Ask is called, and answering No leaves every table unchanged.
    ''' </summary>
    Private Sub Memori_Bilancio()
        Dim AA As Boolean = True
        ITA = "Memorizzo il bilancio ?"
        ENG = "Should I save new values with old Balance sheets ?"
        ESP = "Debo guardar balance?"
        POR = "Devo salvar Balanço ?"
        FRA = "Dois-je sauvegarder Bilan ?"
        If MsgBox(S_Ask(), vbQuestion + vbYesNo) = vbNo Then Exit Sub

        ProgressBar1.Visible = True
        ' The shift runs oldest slot first: 3 from 2, then 2 from 1, then 1 from current, then
        ' current to 0. Each value is copied before it is overwritten; running the steps in
        ' reverse would copy the current value into every slot. No UPDATE has a WHERE clause, so
        ' every summary row is shifted.
        sql = "update BilancioRiassuntoDettagliato"
        sql = sql + vbCrLf + " set "
        sql = sql + vbCrLf + " parzialeeuroConto3 = parzialeeuroConto2"
        EseguiSqlComm(sql)
        sql = "update BilancioRiassuntoDettagliato"
        sql = sql + vbCrLf + " set "
        sql = sql + vbCrLf + " parzialeeuroConto2 = parzialeeuroConto1"
        EseguiSqlComm(sql)
        sql = "update BilancioRiassuntoDettagliato"
        sql = sql + vbCrLf + " set "
        sql = sql + vbCrLf + " parzialeeuroConto1 = parzialeeuroConto"
        EseguiSqlComm(sql)
        sql = "update BilancioRiassuntoDettagliato"
        sql = sql + vbCrLf + " set "
        sql = sql + vbCrLf + " parzialeeuroConto = 0"
        EseguiSqlComm(sql)

        ' The same four-step shift, applied to the original-currency columns.
        sql = "update BilancioRiassuntoDettagliato"
        sql = sql + vbCrLf + " set "
        sql = sql + vbCrLf + " ParzialeConto3 = ParzialeConto2"
        EseguiSqlComm(sql)
        sql = "update BilancioRiassuntoDettagliato"
        sql = sql + vbCrLf + " set "
        sql = sql + vbCrLf + " ParzialeConto2 = ParzialeConto1"
        EseguiSqlComm(sql)
        sql = "update BilancioRiassuntoDettagliato"
        sql = sql + vbCrLf + " set "
        sql = sql + vbCrLf + " ParzialeConto1 = ParzialeConto"
        EseguiSqlComm(sql)
        sql = "update BilancioRiassuntoDettagliato"
        sql = sql + vbCrLf + " set "
        sql = sql + vbCrLf + " ParzialeConto = 0"
        EseguiSqlComm(sql)

        ' Nets each group as deposits minus withdrawals, both in the original currency (Valuta)
        ' and in euro (Euro). Period-closing entries are left out, so the closing postings do not
        ' count toward the balance they close.
        sql = "SELECT "
        sql = sql + vbCrLf + " IDConto,"
        sql = sql + vbCrLf + " IDContatto, "
        sql = sql + vbCrLf + " IdValuta, "
        sql = sql + vbCrLf + " idgruppo, "
        sql = sql + vbCrLf + " Idsedecompetenza, "
        sql = sql + vbCrLf + " IdsedeAmm, "
        sql = sql + vbCrLf + " idprogettorendiconto, "
        sql = sql + vbCrLf + " SUM(ImportoDepositi - ImportoPrelievi) AS Valuta, "
        sql = sql + vbCrLf + " SUM(EuroDepositi - EuroPrelievi)  As Euro"
        sql = sql + vbCrLf + " From partitadoppia"
        sql = sql + vbCrLf + " WHERE     "
        DataComodo = DateSerial(Year(DataFine.Text), Month(DataFine.Text), DateAndTime.Day(DataFine.Text) + 1)
        sql = sql + vbCrLf + " ("
        sql = sql + vbCrLf + " DataTransazione between " & StringaData(CDate(DataInizio.Text))
        sql = sql + vbCrLf + " and " & StringaData(CDate(DataFine.Text))
        sql = sql + vbCrLf + ") "
        sql = sql + vbCrLf + " AND "
        sql = sql + vbCrLf + " (NOT (Description = N'Chiusura periodo contabile'))"
        sql = sql + vbCrLf + " GROUP BY "
        sql = sql + vbCrLf + " IDConto, "
        sql = sql + vbCrLf + " IDContatto, "
        sql = sql + vbCrLf + " IdValuta, "
        sql = sql + vbCrLf + " IdsedeAmm, "
        sql = sql + vbCrLf + " Idsedecompetenza, "
        sql = sql + vbCrLf + " idprogettorendiconto, "
        sql = sql + vbCrLf + " idgruppo"

        ' From here on, any runtime error shows its description, and execution resumes at the
        ' statement after the one that failed.
        On Error GoTo ERR1
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' When the period has no ledger movements, the routine leaves right after the shift. The
        ' current columns then stay at zero and Aggiorna_idAreaB is not called.
        If rrcd0.EOF Then
            rrcd0.Close()
            Exit Sub
        End If
        ' The cursor moves to the last row before RecordCount is read so the keyset cursor reports
        ' the full count. Passi is the bar share per row; for example, a Maximum of 100 and 8 rows
        ' gives 12.5.
        rrcd0.MoveLast()
        Passo_attuale = 0
        Passi = 0
        Passi = ProgressBar1.Maximum / rrcd0.RecordCount
        rrcd0.MoveFirst()
        While Not rrcd0.EOF
            ' Groups without an account are skipped, jumping straight to MoveNext without moving
            ' the bar.
            If IsNt(rrcd0.Fields("idconto").Value) Then GoTo proxi_risultato
            ' Finds the summary row with the same keys. Null sites are matched as 1 and a null
            ' contact as 0, the same defaults written when a new row is added below, so a row
            ' created here is found again on later runs.
            TblOutput = "select * from BilancioRiassuntoDettagliato "
            TblOutput = TblOutput + " where idconto = " & rrcd0.Fields("idconto").Value
            TblOutput = TblOutput + " and  idValuta = " & rrcd0.Fields("IdValuta").Value
            TblOutput = TblOutput + " and  IdGruppoCoge = " & rrcd0.Fields("IdGruppo").Value
            TblOutput = TblOutput + " and  idprogettorendiconto = " & rrcd0.Fields("idprogettorendiconto").Value
            If Not IsNt(rrcd0.Fields("IdSedeCompetenza").Value) Then
                TblOutput = TblOutput + " and  idsedecompetenza = " & rrcd0.Fields("IdSedeCompetenza").Value
            Else
                TblOutput = TblOutput + " and  idsedecompetenza = 1"
            End If
            If Not IsNt(rrcd0.Fields("IdSedeAmm").Value) Then
                TblOutput = TblOutput + " and  idsedeamm = " & rrcd0.Fields("IdSedeAmm").Value
            Else
                TblOutput = TblOutput + " and  idsedeamm = 1"
            End If
            If Not IsNt(rrcd0.Fields("idContatto").Value) Then
                TblOutput = TblOutput + " and  idContatto = " & rrcd0.Fields("idContatto").Value
            Else
                TblOutput = TblOutput + " and  idContatto = 0"
            End If
            rrcd1.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' AA is True, so this case means no summary row matched and a new one is added with
            ' the group's keys. Otherwise the cursor is placed on the first match.
            Select Case rrcd1.EOF
                Case AA
                    rrcd1.AddNew()
                    rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                    rrcd1.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                    rrcd1.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
                    If Not IsNt(rrcd0.Fields("IdSedeCompetenza").Value) Then
                        rrcd1.Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value
                    Else
                        rrcd1.Fields("IdSedeCompetenza").Value = 1
                    End If
                    If Not IsNt(rrcd0.Fields("IdSedeAmm").Value) Then
                        rrcd1.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
                    Else
                        rrcd1.Fields("IdSedeAmm").Value = 1
                    End If
                    If Not IsNt(rrcd0.Fields("idContatto").Value) Then
                        rrcd1.Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                    Else
                        rrcd1.Fields("idContatto").Value = 0
                    End If
                    rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                    rrcd1.Fields("IdGruppoCoge").Value = rrcd0.Fields("IdGruppo").Value
                Case Else
                    rrcd1.MoveFirst()
            End Select
            ' The amounts are added rather than assigned. The current columns were zeroed above,
            ' so an existing row ends up holding the period total. Groups that land on the same
            ' row after null defaulting, such as site null and site 1, add up in that row.
            rrcd1.Fields("ParzialeConto").Value = rrcd1.Fields("ParzialeConto").Value + rrcd0.Fields("Valuta").Value
            rrcd1.Fields("parzialeeuroConto").Value = rrcd1.Fields("parzialeeuroConto").Value + rrcd0.Fields("Euro").Value
            Cn_rcd1Update(rrcd1)
            rrcd1.Close()
            ' The bar advances only while the step stays below Maximum, so its value never leaves
            ' its range. For example, with Maximum 100 and Passi 12.5, the bar reads 87.5 after 7
            ' rows; the 8th row would reach 100, which is not below Maximum, so it stays at 87.5.
            If Passo_attuale + Passi < ProgressBar1.Maximum Then
                Passo_attuale = Passo_attuale + Passi
            End If
            ProgressBar1.Value = Passo_attuale
proxi_risultato:
            rrcd0.MoveNext()
        End While
        rrcd0.Close()
        ' Reached only after the full pass over the grouped rows.
        Aggiorna_idAreaB()
        Exit Sub
ERR1:
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Class
