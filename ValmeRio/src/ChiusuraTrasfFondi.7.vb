' Moves a project's foreign-currency balance off the account returned by F_ContoInvii, for row
' C_rig of DataGridC_Trasf. Aggiorna_Lgg_Trasf sums that account's movements per currency and per
' pair of sites up to the date in DataFine. For each group it writes two double-entry pairs into
' partitadoppia. The first pair moves the group's net foreign-currency amount into the account
' from F_IdContoTransitorioE. The second pair books the same euro value back on the F_ContoInvii
' account in currency 1001 and takes it out of that account. The form-level recordsets rrcd1
' (groups) and rrcd4 (new rows), the connection cn, the sql string and the counter iii are shared
' state. After each pair, iii is passed to P_AggiornaLoco.
Partial Friend Class ChiusuraTrasfFondi
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Worked example: a foreign-currency group with 800 euro of deposits and 300 of withdrawals
    ''' gives Importo 500. The first pair withdraws 500 from the F_ContoInvii account and deposits
    ''' 500 on the transit account in that currency. The second pair deposits 500 on the
    ''' F_ContoInvii account in currency 1001 and withdraws 500 from the transit account.
    ''' </summary>
    Private Sub Aggiorna_Lgg_Trasf()
        Dim id As Integer
        Dim sedecompetenza As Double
        Dim sedeammcompetenza As Double

        On Error GoTo errore_

        ' The grid cell only serves as a gate: when IsNothing.IsNt returns True for it, the method
        ' leaves before opening any recordset, so nothing is posted.
        EuroInviatiC_Trasf = DataGridC_Trasf.Rows(C_rig).Cells("Inviato").Value
        If IsNothing.IsNt(EuroInviatiC_Trasf) = True Then Exit Sub

        ' iii starts at 0 and is passed to AggiornaProgressivoPrimaNotaserie before each pair; the
        ' value it then holds is stored as numerotransazione on both rows of the pair and given to
        ' P_AggiornaLoco.
        iii = 0

        ' Importo is the net euro amount and ImportoV the net amount in the movement's own
        ' currency, both as deposits minus withdrawals, so a positive value means the account
        ' holds money to move out.
        sql = "select sum(Eurodepositi-europrelievi) as Importo,sum(importodepositi-importoprelievi) as ImportoV, idValuta,idsedecompetenza,idsedeamm"

        sql = sql & ChrW(13) & "" & ChrW(10) & " from partitadoppia"
        ' Movements already in currency 1001 are left out, so only foreign-currency balances are
        ' moved; in SQL a row with a null idValuta also fails this test and is excluded.
        sql = sql & ChrW(13) & "" & ChrW(10) & " where " &
              "(idconto = " & F_ContoInvii() & ") and not idValuta = 1001"


        sql = sql & ChrW(13) & "" & ChrW(10) & " and  idprogettorendiconto  = " & DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value

        ' The range runs from Id_DataEsercizio to the date typed in DataFine, with both ends
        ' included by BETWEEN; CDate raises an error on text that is not a date, which sends
        ' control to errore_ before any query runs.
        sql = sql & ChrW(13) & "" & ChrW(10) & " and datatransazione between " & StringaData(Id_DataEsercizio) & " AND " & StringaData(CDate(DataFine.Text))

        ' One result row per combination of currency, competence site and administrative site, so
        ' each combination gets its own two pairs of postings.
        sql = sql & ChrW(13) & "" & ChrW(10) & " GROUP BY idValuta,idsedecompetenza,idsedeamm"
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        Do While rrcd1.EOF = False
            ' A group with a null euro sum posts nothing and jumps straight to salta1.
            If IsNothing.IsNt(rrcd1.Fields("importo").Value) = True Then
                GoTo salta1
            End If
            sedecompetenza = Sede_progetto(DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value)
            ' This query only opens an updatable keyset recordset on partitadoppia for AddNew;
            ' both rows of a pair are added through it, and it is closed before P_AggiornaLoco
            ' runs.
            sql = "select * from partitadoppia where idtransazione =0"

            rrcd4.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            id = 1001                                    'valuta nazionale
            AggiornaProgressivoPrimaNotaserie(iii)
            rrcd4.AddNew()
            ' The fixed idprogetto goes on every row written here, while the grid's project goes
            ' into idprogettorendiconto, the same column the query filtered on.
            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("idprogettorendiconto").Value = DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value
            ' The first pair keeps the sites of the group being closed, copied from rrcd1.
            rrcd4.Fields("IdSedeCompetenza").Value = rrcd1.Fields("IdSedeCompetenza").Value
            rrcd4.Fields("IdSedeAmm").Value = rrcd1.Fields("IdSedeAmm").Value
            rrcd4.Fields("dataTransazione").Value = DataTransazione.Text
            rrcd4.Fields("dataFattura").Value = DataTransazione.Text
            rrcd4.Fields("DataReport").Value = DataTransazione.Text
            rrcd4.Fields("Description").Value = DescrizioneC_Trasf.Text
            rrcd4.Fields("IdValuta").Value = rrcd1.Fields("IdValuta").Value
            ' -1 is the Visual Basic value of True.
            rrcd4.Fields("Definito").Value = -1
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = iii
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("importodepositi").Value = 0
            ' The group's net amount is booked as a withdrawal in both currency columns, which
            ' cancels the balance: a net of 500 becomes europrelievi 500.
            rrcd4.Fields("importoprelievi").Value = rrcd1.Fields("importov").Value
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = rrcd1.Fields("importo").Value

            ' These four checks keep every amount column non-negative by moving a negative value
            ' to the opposite side as its absolute value: a net of -200 turns europrelievi -200
            ' into eurodepositi 200 and europrelievi 0, which cancels an overdrawn balance.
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

            rrcd4.Fields("idconto").Value = F_ContoInvii()
            ' IdGruppo is looked up from the account just set, so idconto must be written first.
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            On Error GoTo errore_
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            'all'estero partiamo da valuta
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

            rrcd4.Fields("Darerendiconto").Value = 0
            rrcd4.Fields("AvereRendiconto").Value = 0
            ' Update writes the first row; AddNew then starts its counterpart on the same
            ' recordset.
            rrcd4.Update()
            rrcd4.AddNew()
            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("idprogettorendiconto").Value = DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value
            rrcd4.Fields("IdSedeCompetenza").Value = rrcd1.Fields("IdSedeCompetenza").Value
            rrcd4.Fields("IdSedeAmm").Value = rrcd1.Fields("IdSedeAmm").Value
            rrcd4.Fields("dataTransazione").Value = DataTransazione.Text
            rrcd4.Fields("dataFattura").Value = DataTransazione.Text
            rrcd4.Fields("DataReport").Value = DataTransazione.Text
            rrcd4.Fields("Description").Value = DescrizioneC_Trasf.Text
            rrcd4.Fields("IdValuta").Value = rrcd1.Fields("IdValuta").Value
            rrcd4.Fields("Definito").Value = -1
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = iii
            rrcd4.Fields("eurodepositi").Value = 0
            ' The counterpart mirrors the first row: the same net amounts go on the deposit side,
            ' and the sign checks below move them to withdrawals when the net is negative, so the
            ' two rows balance.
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

            ' The counterpart goes to the account from F_IdContoTransitorioE, which receives the
            ' foreign-currency amount.
            rrcd4.Fields("idconto").Value = F_IdContoTransitorioE()
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            On Error GoTo errore_
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            'all'estero partiamo da valuta
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

            rrcd4.Fields("Darerendiconto").Value = 0
            rrcd4.Fields("AvereRendiconto").Value = 0


            rrcd4.Update()
            rrcd4.Close()

            ' The pair is complete here, so P_AggiornaLoco gets the number that both rows share.
            Call P_AggiornaLoco(iii, Id_SedeGlobale)

            sql = "select * from partitadoppia where idtransazione =0"

            rrcd4.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' The second pair gets a fresh number; it books the same euro value in currency 1001.
            AggiornaProgressivoPrimaNotaserie(iii)

            ' Unlike in the first pair, both site columns come from Sede_progetto for the grid's
            ' project instead of from the group.
            sedecompetenza = Sede_progetto(DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value)
            sedeammcompetenza = Sede_progetto(DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value)
            rrcd4.AddNew()
            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("idprogettorendiconto").Value = DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value
            rrcd4.Fields("IdSedeCompetenza").Value = sedecompetenza
            rrcd4.Fields("IdSedeAmm").Value = sedeammcompetenza
            rrcd4.Fields("dataTransazione").Value = DataTransazione.Text
            rrcd4.Fields("dataFattura").Value = DataTransazione.Text
            rrcd4.Fields("DataReport").Value = DataTransazione.Text
            rrcd4.Fields("Description").Value = DescrizioneC_Trasf.Text
            rrcd4.Fields("IdValuta").Value = 1001
            rrcd4.Fields("Definito").Value = -1
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = iii
            rrcd4.Fields("eurodepositi").Value = 0
            ' Only the euro sum is used here: in currency 1001 the local amount equals the euro
            ' amount, which is also why the local columns are copied from the euro ones further
            ' down.
            rrcd4.Fields("importodepositi").Value = rrcd1.Fields("importo").Value
            rrcd4.Fields("importoprelievi").Value = 0
            ' This row runs opposite to the first one: a net of 500 becomes a 500 deposit on the
            ' F_ContoInvii account, which puts the euro value back there in currency 1001.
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

            rrcd4.Fields("idconto").Value = F_ContoInvii()
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            On Error GoTo errore_
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            ' The copy is unconditional because this row's currency is fixed at 1001.
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

            rrcd4.Fields("Darerendiconto").Value = 0
            rrcd4.Fields("AvereRendiconto").Value = 0
            rrcd4.Update()
            rrcd4.AddNew()
            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("idprogettorendiconto").Value = DataGridC_Trasf.Rows(C_rig).Cells("idprogetto").Value
            rrcd4.Fields("IdSedeCompetenza").Value = sedecompetenza
            rrcd4.Fields("IdSedeAmm").Value = sedeammcompetenza
            rrcd4.Fields("dataTransazione").Value = DataTransazione.Text
            rrcd4.Fields("dataFattura").Value = DataTransazione.Text
            rrcd4.Fields("DataReport").Value = DataTransazione.Text
            rrcd4.Fields("Description").Value = DescrizioneC_Trasf.Text
            rrcd4.Fields("IdValuta").Value = 1001
            rrcd4.Fields("Definito").Value = -1
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = iii
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("importodepositi").Value = 0
            ' The closing row withdraws the same euro value from the transit account, so across
            ' both pairs that account nets zero in euro: +500 in the foreign currency, -500 in
            ' currency 1001.
            rrcd4.Fields("importoprelievi").Value = rrcd1.Fields("importo").Value
            rrcd4.Fields("eurodepositi").Value = 0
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

            rrcd4.Fields("idconto").Value = F_IdContoTransitorioE()
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            On Error GoTo errore_
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value

            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

            rrcd4.Fields("Darerendiconto").Value = 0
            rrcd4.Fields("AvereRendiconto").Value = 0


            rrcd4.Update()

            rrcd4.Close()
            Call P_AggiornaLoco(iii, Id_SedeGlobale)

' Reached both after a group has been posted and when its euro sum is null.
salta1:
            rrcd1.MoveNext()
        Loop
        ' Exit Sub keeps normal completion out of the error handler below.
        rrcd1.Close()
        Exit Sub
' On any error the message is shown, a row still being added in rrcd4 is cancelled, and both
' recordsets are closed if open; rows already written by earlier Update calls are not removed by
' this handler.
errore_:
        MsgBox(Err.Description)
        If rrcd4.State <> ADODB.ObjectStateEnum.adStateClosed Then
            If rrcd4.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
            rrcd4.Close()
        End If
        If rrcd1.State <> ADODB.ObjectStateEnum.adStateClosed Then rrcd1.Close()
    End Sub

End Class
