' Records a currency exchange as two matching double-entry rows in the partitadoppia table. One
' row is on the transfer account and carries the changed amount as a deposit. The other is on the
' bank account and carries it as a withdrawal. A new transaction number is drawn first and stamped
' on both rows so they stay linked; the amounts and euro values come from module state, and the
' date and description come from the I_PD_Fondi form. The reporting rate is looked up while
' building the first row and reused for the second, and an error that reaches the handler shows
' its message and abandons the pending row.
Imports ADODB

Partial Module I_PD_FondiContab

    Public Sub CNGCLggCambioScarica()
        Dim rs5 As New ADODB.Recordset
        Dim VarTr As Double
        Dim wTasso As Decimal
        CNGCC_Bank = 0

        ' When a reporting project above the base 10000001 is set, its site replaces PD_SedeCom,
        ' which later becomes the competence site of both rows whenever no project site applies.
        If IsNothing.IsNt(PD_ProgR) = False And PD_ProgR > 10000001 Then PD_SedeCom = Sede_progetto(PD_ProgR)

        On Error GoTo Errore
        ' VarTr receives the next journal number here; both rows and the form field share it, so
        ' it must be fetched before any row is built.
        AggiornaProgressivoPrimaNota(VarTr)
        I_PD_Fondi.CNGCNumTr_S.Text = VarTr
        MsgBox(S_InfoRcdNr() & VarTr)
        ''2 Partita doppia


        TblOutput = "select * from partitadoppia where idtransazione =0"
        ' The filter on idtransazione 0 only serves to open an editable keyset recordset on the
        ' table for AddNew; no existing row is read from it.
        rrcd4.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, CommandTypeEnum.adCmdUnspecified)
        With rrcd4


            .AddNew()
            rrcd4!idprogetto = 10000001
            rrcd4!dataTransazione = I_PD_Fondi.CNGCIddate.Text
            rrcd4!dataFattura = I_PD_Fondi.CNGCIddate.Text
            rrcd4!Description = I_PD_Fondi.CNGCDescrizione.Text
            rrcd4!Ref_Nr = ""

            rrcd4!idconto = CNGCC_ContoTransfers
            rrcd4!IdGruppo = Conto_Collegato(rrcd4!idconto)
            rrcd4!DataReport = I_PD_Fondi.CNGCIddate.Text
            rrcd4!DataFattura = I_PD_Fondi.CNGCIddate.Text
            rrcd4!IdContatto = 0
            rrcd4!Importodepositi = 0
            rrcd4!Importoprelievi = 0
            rrcd4!EuroDepositi = 0
            rrcd4!EuroPrelievi = 0
            ' Only currencies coded above 1001 get the changed amount in the currency column; for
            ' 1001 that column is filled from the euro values further down.
            If PD_Val > 1001 Then
                rrcd4!Importodepositi = CNGCImportoCambiato
                rrcd4!Importoprelievi = 0
            Else
                rrcd4!Importodepositi = 0
                rrcd4!Importoprelievi = 0
            End If
            rrcd4!EuroDepositi = CNGCParzialeEuroCambiato
            rrcd4!EuroPrelievi = 0
            ' These checks keep every amount non-negative by moving a negative value to the
            ' opposite column, e.g. a deposit of -50 becomes a withdrawal of 50 with deposit 0.
            If rrcd4!Importodepositi < 0 Then
                rrcd4!Importoprelievi = rrcd4!Importodepositi * -1
                rrcd4!Importodepositi = 0
            End If
            If rrcd4!Importoprelievi < 0 Then
                rrcd4!Importodepositi = rrcd4!Importoprelievi * -1
                rrcd4!Importoprelievi = 0
            End If

            If rrcd4!EuroDepositi < 0 Then
                rrcd4!EuroPrelievi = rrcd4!EuroDepositi * -1
                rrcd4!EuroDepositi = 0
            End If
            If rrcd4!EuroPrelievi < 0 Then
                rrcd4!EuroDepositi = rrcd4!EuroPrelievi * -1
                rrcd4!EuroPrelievi = 0

            End If
            rrcd4!IdValuta = PD_Val
            rrcd4!Definito = True

            rrcd4!spunta = 0
            rrcd4!Correzione = 0
            rrcd4!ReportLocked = 0
            rrcd4!EtsLocked = 0

            rrcd4!idsede = Id_SedeGlobale
            rrcd4!numerotransazione = VarTr
            rrcd4!IdProgettoRendiconto = PD_ProgR
            If rrcd4!IdProgettoRendiconto > 10000001 Then
                rrcd4!IdSedeCompetenza = F_SedeProgetto(rrcd4!IdProgettoRendiconto)
            Else
                rrcd4!IdSedeCompetenza = PD_SedeCom
            End If
            ' An empty administrative site falls back to the competence site; this overwrites the
            ' shared PD_SedeAmm, so the second row and later calls see the same value.
            If IsNothing.IsNt(PD_SedeAmm) = False Then
            Else
                PD_SedeAmm = PD_SedeCom
            End If
            rrcd4!IdSedeAmm = PD_SedeAmm
            ' From here until the handler is restored, a failing assignment is skipped and the row
            ' is still saved with that field unset.
            On Error Resume Next
            rrcd4!DValuta = 0
            rrcd4!AValuta = 0
            If rrcd4!IdValuta = 1001 Then
                rrcd4!Importodepositi = rrcd4!EuroDepositi
                rrcd4!Importoprelievi = rrcd4!EuroPrelievi
            End If

            rrcd4!DValuta = rrcd4!Importodepositi * 0
            rrcd4!AValuta = rrcd4!Importoprelievi * 0
            C_valR = StringaValuta(rrcd4!IdValuta)

            ' The rate turns the row's amounts into reporting values: with wTasso 0.5 and a
            ' deposit of 200, DareRendiconto is 100 and TassoCambio stores the inverse, 2.
            wTasso = F_TassoPd(C_valR, CDate(rrcd4!DataReport), rrcd4!IdProgettoRendiconto)
            rrcd4!DareRendiconto = rrcd4!importodepositi * wTasso
            rrcd4!AvereRendiconto = rrcd4!importoprelievi * wTasso
            rrcd4!Isovaluta = C_valR
            rrcd4!TassoCambio = 1 / wTasso
            rrcd4!Dividi = 1
            On Error GoTo Errore
            .Update()


            ' Second row: the bank account side, holding the changed amount and euro value as
            ' withdrawals so it mirrors the first row.
            .AddNew()
            rrcd4!idprogetto = 10000001
            rrcd4!dataTransazione = I_PD_Fondi.CNGCIddate.Text
            rrcd4!dataFattura = I_PD_Fondi.CNGCIddate.Text
            rrcd4!Description = I_PD_Fondi.CNGCDescrizione.Text
            rrcd4!Ref_Nr = ""
            rrcd4!idconto = PD_ContoBanca
            rrcd4!IdGruppo = Conto_Collegato(rrcd4!idconto)
            rrcd4!DataReport = I_PD_Fondi.CNGCIddate.Text
            rrcd4!DataFattura = I_PD_Fondi.CNGCIddate.Text
            rrcd4!IdContatto = 0
            rrcd4!IdValuta = PD_Val
            rrcd4!Definito = True

            rrcd4!spunta = 0
            rrcd4!Correzione = 0
            rrcd4!ReportLocked = 0
            rrcd4!EtsLocked = 0

            rrcd4!Importodepositi = 0
            rrcd4!Importoprelievi = 0
            rrcd4!EuroDepositi = 0
            rrcd4!EuroPrelievi = 0
            If PD_Val > 1001 Then
                rrcd4!Importodepositi = 0
                rrcd4!Importoprelievi = CNGCImportoCambiato
            Else
                rrcd4!Importodepositi = 0
                rrcd4!Importoprelievi = 0
            End If
            rrcd4!Importodepositi = 0
            rrcd4!EuroDepositi = 0
            rrcd4!EuroPrelievi = CNGCParzialeEuroCambiato
            If rrcd4!Importodepositi < 0 Then
                rrcd4!Importoprelievi = rrcd4!Importodepositi * -1
                rrcd4!Importodepositi = 0
            End If
            If rrcd4!Importoprelievi < 0 Then
                rrcd4!Importodepositi = rrcd4!Importoprelievi * -1
                rrcd4!Importoprelievi = 0
            End If

            If rrcd4!EuroDepositi < 0 Then
                rrcd4!EuroPrelievi = rrcd4!EuroDepositi * -1
                rrcd4!EuroDepositi = 0
            End If
            If rrcd4!EuroPrelievi < 0 Then
                rrcd4!EuroDepositi = rrcd4!EuroPrelievi * -1
                rrcd4!EuroPrelievi = 0

            End If

            rrcd4!idsede = Id_SedeGlobale
            rrcd4!numerotransazione = VarTr
            rrcd4!IdProgettoRendiconto = PD_ProgR
            If rrcd4!IdProgettoRendiconto > 10000001 Then
                rrcd4!IdSedeCompetenza = F_SedeProgetto(rrcd4!IdProgettoRendiconto)
            Else
                rrcd4!IdSedeCompetenza = PD_SedeCom
            End If
            If IsNothing.IsNt(PD_SedeAmm) = False Then
            Else
                PD_SedeAmm = PD_SedeCom
            End If
            rrcd4!IdSedeAmm = PD_SedeAmm
            On Error Resume Next
            rrcd4!DValuta = 0
            rrcd4!AValuta = 0
            If rrcd4!IdValuta = 1001 Then
                rrcd4!Importodepositi = rrcd4!EuroDepositi
                rrcd4!Importoprelievi = rrcd4!EuroPrelievi
            End If

            rrcd4!DValuta = rrcd4!Importodepositi * 0
            rrcd4!AValuta = rrcd4!Importoprelievi * 0
            ' wTasso and C_valR still hold the first row's values; both rows share currency, date
            ' and project, so the rate is not looked up again.
            rrcd4!DareRendiconto = rrcd4!importodepositi * wTasso
            rrcd4!AvereRendiconto = rrcd4!importoprelievi * wTasso
            rrcd4!Isovaluta = C_valR
            rrcd4!TassoCambio = 1 / wTasso
            rrcd4!Dividi = 1
            On Error GoTo Errore
            .Update()
            ' rrcd4 is not local to this procedure, so closing it lets the next Open on it
            ' succeed.
            .Close()


        End With
        I_PD_Fondi.CNGCNumTr_S.Text = VarTr
        ' Reached only after both rows are saved; an error that jumps to the handler skips this
        ' call.
        P_AggiornaLoco(VarTr, Id_SedeGlobale)

Uscita:
        Exit Sub
Errore:
        MsgBox(Err.Description)
        ' The handler cancels only the row still pending; a row already saved by Update stays in
        ' the table, and closing keeps rrcd4 reusable.
        If rrcd4.State = ADODB.ObjectStateEnum.adStateOpen Then
            If rrcd4.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
            rrcd4.Close()
        End If
        Resume Uscita

    End Sub

End Module
