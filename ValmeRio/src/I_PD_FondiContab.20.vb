' Saves fund transfer data from the I_PD_Fondi form into two tables, reading values from the
' form's text boxes and from shared PD_ globals, the connection cn and the module recordsets rrcd1
' and rrcd4. TONG_LggDiffCambi posts an exchange difference as two opposite partitadoppia rows
' inside one transaction: one row goes on the account returned by F_ProgettiDebiti_V_Ong and the
' other on PD_ContoDiffC. TONG_SalvaProjToOngScarica and TONG_SalvaProjToOngCarica each insert one
' Transfershq row and then derive its ID from the office and the autonumber.
' TONG_SalvaProjToOngCarica stores TONGNumTr_D, the text box that TONG_LggDiffCambi fills.
' TONG_LggDiffCambi reports its own errors and swallows them, while the two save routines clean up
' and re-raise their errors to the caller.
Partial Module I_PD_FondiContab

	Public Sub TONG_LggDiffCambi()
Dim Pronumero1 As Double
Dim InTransazione As Boolean = False

' PD_SedeComDiv is recomputed from the project only when PD_ProgR passes IsNt and is above
' 10000000; otherwise it keeps its earlier value.
If IsNt(PD_ProgR) = False And PD_ProgR > 10000000 Then
        PD_SedeComDiv = Sede_progetto(PD_ProgR)
    End If

' The handler also covers the numbering call, and an error there only shows a message, because
' InTransazione is still False.
On Error GoTo err_Carica

	' The value Pronumero1 holds after this call is used as numerotransazione for both rows. It is
	' shown on the form even when nothing is posted below.
	AggiornaProgressivoPrimaNota(Pronumero1)
	
	I_PD_Fondi.TONGNumTr_D.Text = Pronumero1


'FINE PROGRESSIVO PRIMA NOTA

If IsNumeric(I_PD_Fondi.TONGDiffCCambiati.Text) = True Then
    If IsNt(I_PD_Fondi.TONGDiffCCambiati.Text) = False Then
' The idtransazione = 0 filter is used only to open an updatable keyset cursor for AddNew. The
' rows it returns are not read.
TblOutput = "select * from partitadoppia where idtransazione =0"

' Both rows are written inside one transaction, so they commit or roll back together.
' InTransazione tells err_Carica whether a rollback is due.
cn.BeginTrans()
InTransazione = True
rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset,
                              ADODB.LockTypeEnum.adLockPessimistic)

    rrcd4.AddNew()

rrcd4.Fields("idprogetto").Value = 10000001
rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.TONGIddate.Text
rrcd4.Fields("dataFattura").Value = I_PD_Fondi.TONGIddate.Text
rrcd4.Fields("Description").Value = "Differenze cambio"

rrcd4.Fields("Ref_Nr").Value = ""
rrcd4.Fields("idconto").Value = F_ProgettiDebiti_V_Ong()

rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

rrcd4.Fields("DataReport").Value = I_PD_Fondi.TONGIddate.Text
rrcd4.Fields("DataFattura").Value = I_PD_Fondi.TONGIddate.Text

rrcd4.Fields("idContatto").Value = 0

            rrcd4.Fields("eurodepositi").Value = 0

            ' The first row carries the amount as a withdrawal. For example, 150 gives
            ' europrelievi 150 and eurodepositi 0, and -150 is turned by the block at 69 into
            ' eurodepositi 150.
            rrcd4.Fields("europrelievi").Value = I_PD_Fondi.TONGDiffCCambiati.Text

rrcd4.Fields("importodepositi").Value = 0
rrcd4.Fields("importoprelievi").Value = 0

' Each normalising block keeps both columns of a pair non-negative by moving a negative value,
' made positive, to the opposite column.
If (rrcd4.Fields("importodepositi").Value) < 0 Then
rrcd4.Fields("importoprelievi").Value = (rrcd4.Fields("importodepositi").Value) * -1
rrcd4.Fields("importodepositi").Value = 0
End If

If (rrcd4.Fields("importoprelievi").Value) < 0 Then
rrcd4.Fields("importodepositi").Value = (rrcd4.Fields("importoprelievi").Value) * -1
rrcd4.Fields("importoprelievi").Value = 0
End If

            If (rrcd4.Fields("eurodepositi").Value) < 0 Then
                rrcd4.Fields("europrelievi").Value = (rrcd4.Fields("eurodepositi").Value) * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If

            If (rrcd4.Fields("europrelievi").Value) < 0 Then
                rrcd4.Fields("eurodepositi").Value = (rrcd4.Fields("europrelievi").Value) * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If

rrcd4.Fields("IdValuta").Value = PD_ValCr
rrcd4.Fields("Definito").Value = True
rrcd4.Fields("Spunta").Value = 0
rrcd4.Fields("Correzione").Value = 0
rrcd4.Fields("ReportLocked").Value = 0
rrcd4.Fields("EtsLocked").Value = 0
rrcd4.Fields("idsede").Value = Id_SedeGlobale
rrcd4.Fields("numerotransazione").Value = Pronumero1
rrcd4.Fields("idprogettorendiconto").Value = PD_ProgRDiv
rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeComDiv
rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmmDiv

' Resume Next covers these currency and report columns, so a value a column rejects is skipped
' instead of aborting the posting. The normal handler comes back at 99.
On Error Resume Next

rrcd4.Fields("DValuta").Value = 0
rrcd4.Fields("AValuta").Value = 0
rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
rrcd4.Fields("Darerendiconto").Value = 0
rrcd4.Fields("AvereRendiconto").Value = 0

rrcd4.Fields("IsoValuta").Value = C_valR
rrcd4.Fields("TassoCambio").Value = 1
rrcd4.Fields("Dividi").Value = 1

On Error GoTo err_Carica

            ' Update saves the first row inside the open transaction, and AddNew on the same
            ' recordset starts the counterpart row.
            rrcd4.Update()

            rrcd4.AddNew()

            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.TONGIddate.Text
            rrcd4.Fields("dataFattura").Value = I_PD_Fondi.TONGIddate.Text
            rrcd4.Fields("Description").Value = "Differenze cambio"

            rrcd4.Fields("Ref_Nr").Value = ""
            rrcd4.Fields("idconto").Value = PD_ContoDiffC
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("DataReport").Value = I_PD_Fondi.TONGIddate.Text
            rrcd4.Fields("DataFattura").Value = I_PD_Fondi.TONGIddate.Text
            rrcd4.Fields("idContatto").Value = 0
            rrcd4.Fields("IdValuta").Value = PD_ValCr
            rrcd4.Fields("Definito").Value = True
            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("ReportLocked").Value = 0
            rrcd4.Fields("EtsLocked").Value = 0
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0

            ' The counterpart row puts the same amount on the deposit side of PD_ContoDiffC, so
            ' the pair balances. For example, 150 gives eurodepositi 150, and -150 becomes
            ' europrelievi 150 through the block at 129.
            rrcd4.Fields("eurodepositi").Value = I_PD_Fondi.TONGDiffCCambiati.Text

            rrcd4.Fields("europrelievi").Value = 0

            If (rrcd4.Fields("eurodepositi").Value) < 0 Then
                rrcd4.Fields("europrelievi").Value = (rrcd4.Fields("eurodepositi").Value) * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If

            If (rrcd4.Fields("europrelievi").Value) < 0 Then
                rrcd4.Fields("eurodepositi").Value = (rrcd4.Fields("europrelievi").Value) * -1
                        rrcd4.Fields("europrelievi").Value = 0
                    End If

                    rrcd4.Fields("idsede").Value = Id_SedeGlobale
                    rrcd4.Fields("numerotransazione").Value = Pronumero1
                    rrcd4.Fields("idprogettorendiconto").Value = PD_ProgRDiv
                    rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeComDiv
                    rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmmDiv

                    ' Unlike the first row, these fields are set while err_Carica is active, so a
                    ' failure here rolls back both rows.
                    rrcd4.Fields("DValuta").Value = 0
                    rrcd4.Fields("AValuta").Value = 0
                    rrcd4.Fields("DValuta").Value = 0
                    rrcd4.Fields("AValuta").Value = 0
            rrcd4.Fields("Darerendiconto").Value = 0
            rrcd4.Fields("AvereRendiconto").Value = 0

            rrcd4.Fields("IsoValuta").Value = C_valR
            rrcd4.Fields("TassoCambio").Value = 1
            rrcd4.Fields("Dividi").Value = 1

            rrcd4.Update()


            ' After the commit, InTransazione is cleared so that a failure in P_AggiornaLoco
            ' cannot trigger a rollback with no transaction open.
            rrcd4.Close()
            cn.CommitTrans()
            InTransazione = False


                I_PD_Fondi.TONGNumTr_D.Text = Pronumero1

                CreaViewes_14.P_AggiornaLoco(Pronumero1, Id_SedeGlobale)

            End If
        End If

Fine:
        Exit Sub

' The handler shows the error, cancels any pending AddNew, closes the recordset and rolls back an
' open transaction. Resume Fine then exits normally, so the caller never sees the error.
err_Carica:
        MsgBox(Err.Description)
        If rrcd4.State <> ADODB.ObjectStateEnum.adStateClosed Then
            If rrcd4.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
            rrcd4.Close()
        End If
        ' The first row is undone too, so it is not left without its counterpart.
        If InTransazione Then cn.RollbackTrans()
        Resume Fine
    End Sub

    ''' <summary>
    ''' Does nothing when PD_Val is 1001. Otherwise it writes one Transfershq row in which gross and
    ''' net both come from TONGNetTransferred, charges are 0, and GrossBirr and Received both come
    ''' from TONGAmountInCurrency.
    ''' </summary>
    Public Sub TONG_SalvaProjToOngScarica()

	If PD_Val <> 1001 Then
	
        TblInput = "Select * from Transfershq "
        rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset,
               ADODB.LockTypeEnum.adLockPessimistic)

        rrcd1.AddNew()

    With rrcd1
            ' err_Salva becomes active only after Open and AddNew, so an error in those two calls
            ' reaches the caller without cleanup here.
            On Error GoTo err_Salva


            .Fields.Item("Iddate").Value = I_PD_Fondi.TONGIddate.Text

            .Fields.Item("grossTransferred").Value = I_PD_Fondi.TONGNetTransferred.Text

            .Fields.Item("Transfercharges").Value = 0

            .Fields.Item("NetTransferred").Value = I_PD_Fondi.TONGNetTransferred.Text

            .Fields.Item("GrossBirr").Value = I_PD_Fondi.TONGAmountInCurrency.Text
            .Fields.Item("Bankcharges").Value = 0
            .Fields.Item("Received").Value = I_PD_Fondi.TONGAmountInCurrency.Text

            ' ExchangeRate is rounded to 6 decimals, so 1.23456789 is stored as 1.234568, while
            ' ExchangeRateAltraValuta receives the unrounded text.
            .Fields.Item("ExchangeRate").Value = Math.Round(CDbl(I_PD_Fondi.TONGExcRate.Text), 6)

            ' When TONGNumTr_S is empty, numerotransazione is not assigned and keeps whatever the
            ' new row starts with.
            If I_PD_Fondi.TONGNumTr_S.Text <> "" Then
                .Fields.Item("numerotransazione").Value = I_PD_Fondi.TONGNumTr_S.Text
            End If

            .Fields.Item("idprogetto").Value = PD_ProgR
            .Fields.Item("IDContoBanca").Value = PD_ContoBanca
            .Fields.Item("IDContoSpese").Value = PD_ContoSpeseC

            .Fields.Item("Valuta").Value = PD_Val
            .Fields.Item("ExchangeRateAltraValuta").Value = I_PD_Fondi.TONGExcRate.Text
            .Fields.Item("AmountInCurrency").Value = I_PD_Fondi.TONGAmountInCurrency.Text
            .Fields.Item("TransferChargesAV").Value = 0
            .Fields.Item("ValutaCaricata").Value = PD_Val

            .Fields.Item("idsede").Value = PD_SedeCom
            .Fields.Item("IdSede1").Value = Id_SedeGlobale
        ' This changes the shared PD_SedeAmm, not only this row, so later code also sees
        ' PD_SedeCom there.
        If IsNt(PD_SedeAmm) = True Then PD_SedeAmm = PD_SedeCom
            .Fields.Item("IdSedeAmm").Value = PD_SedeAmm

            .Fields.Item("idgruppo1").Value = 0
            .Fields.Item("idgruppo2").Value = 0
            .Fields.Item("idgruppo3").Value = 0

            .Fields.Item("IdProgettoAdmin").Value = 0

            .Fields.Item("idorigine").Value = PD_SedeCom
            .Fields.Item("IdDestinazione").Value = PD_SedeAmmDiv

        End With

       

        ' The row is saved and closed before the UPDATE statement runs, so the autonumber is
        ' already stored when the statement computes ID.
        Cn_rcd1Update(rrcd1)
        rrcd1.Close()

        ' Every row with a null ID gets office * 10000000 + autonumber, for example office 3 and
        ' autonumber 42 give ID 30000042. The statement covers every such row of this office, not
        ' only the new row.
        cn.Execute("Update Transfershq set " &
                   "ID = " & (Id_SedeGlobale * 10000000) & " + " &
                   "IdAutonumber  where id is null and IdSede1 = " & Id_SedeGlobale)

    End If
        Exit Sub

' The error number and description are captured before cleanup, so the re-raised error carries the
' original values whatever CancelUpdate or Close do.
err_Salva:
        Dim nErr As Integer = Err.Number
        Dim sDesc As String = Err.Description
        If rrcd1.State <> ADODB.ObjectStateEnum.adStateClosed Then
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        Err.Raise(nErr, , sDesc)

    End Sub

    ''' <summary>
    ''' Writes the incoming side of a transfer, with no currency guard. It stores the exchange
    ''' difference and its transaction number, and uses currency PD_ValCr at rate 1.
    ''' </summary>
    Public Sub TONG_SalvaProjToOngCarica()

        TblInput = "Select * from Transfershq "
        rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset,
               ADODB.LockTypeEnum.adLockPessimistic)

        rrcd1.AddNew()

        rrcd1.Fields("IdSede1").Value = Id_SedeGlobale
        With rrcd1
			' Resume Next covers the whole field block, so any field whose conversion or
			' assignment fails, such as non-numeric text passed to CDbl, is skipped and the row is
			' still saved.
			On Error Resume Next

            .Fields.Item("Iddate").Value = I_PD_Fondi.TONGIddate.Text
            .Fields.Item("grossTransferred").Value = CDbl(I_PD_Fondi.TONGNetTransferred.Text) + 0
            .Fields.Item("Transfercharges").Value = 0
            .Fields.Item("NetTransferred").Value = CDbl(I_PD_Fondi.TONGCInforEuro.Text) + 0
            .Fields.Item("GrossBirr").Value = I_PD_Fondi.TONGGrossBirr.Text
            .Fields.Item("Bankcharges").Value = I_PD_Fondi.TONGBankcharges.Text
            .Fields.Item("Received").Value = I_PD_Fondi.TONGReceived.Text
            .Fields.Item("ExchangeRate").Value = Math.Round(CDbl(I_PD_Fondi.TONGExcRate_C.Text), 6)

            ' numerotransazione is written only when TONGNumTr_C passes IsNt; otherwise the column
            ' keeps its starting value.
            If IsNt(I_PD_Fondi.TONGNumTr_C.Text) = False Then
                .Fields.Item("numerotransazione").Value = I_PD_Fondi.TONGNumTr_C.Text
            End If

            .Fields.Item("idprogetto").Value = PD_ProgR
            .Fields.Item("IDContoBanca").Value = PD_ContoBancaC
            .Fields.Item("IDContoSpese").Value = PD_ContoSpeseC

            .Fields.Item("IDContoDC").Value = PD_ContoDiffC

            .Fields.Item("DCambio").Value = I_PD_Fondi.TONGDiffCCambiati.Text

            .Fields.Item("NumeroTransazioneDC").Value = I_PD_Fondi.TONGNumTr_D.Text

            .Fields.Item("Valuta").Value = PD_ValCr
            .Fields.Item("ExchangeRateAltraValuta").Value = 1
            .Fields.Item("AmountInCurrency").Value = 0
            .Fields.Item("TransferChargesAV").Value = 0
            .Fields.Item("ValutaCaricata").Value = PD_ValCr

            .Fields.Item("idsede").Value = PD_SedeComDiv

            .Fields.Item("idgruppo1").Value = 0
            .Fields.Item("idgruppo2").Value = 0
            .Fields.Item("idgruppo3").Value = 0
        ' PD_SedeAmm falls back to PD_SedeComDiv in shared state and is then used as idorigine.
        ' IdSedeAmm always receives PD_SedeAmmDiv.
        If IsNt(PD_SedeAmm) = True Then PD_SedeAmm = PD_SedeComDiv
            .Fields.Item("IdSedeAmm").Value = PD_SedeAmmDiv

            .Fields.Item("IdProgettoAdmin").Value = PD_Contatto

            .Fields.Item("idorigine").Value = PD_SedeAmm
            .Fields.Item("IdDestinazione").Value = PD_SedeAmmDiv

        End With

        On Error GoTo err_Salva
        ' The first Update saves the row so that its IdAutonumber can be read back. For example,
        ' IdSede1 3 and IdAutonumber 42 give id 30000042, which the second Update saves. Only this
        ' row is changed.
        rrcd1.Update()
        rrcd1.Fields("id").Value = rrcd1.Fields("IdSede1").Value * 10000000 + rrcd1.Fields("IdAutonumber").Value
        
        rrcd1.Update()
        rrcd1.Close()
        Exit Sub

' Like the handler above, this one cancels a pending edit, closes rrcd1 and re-raises the original
' error number and description to the caller.
err_Salva:
        Dim nErr As Integer = Err.Number
        Dim sDesc As String = Err.Description
        If rrcd1.State <> ADODB.ObjectStateEnum.adStateClosed Then
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        Err.Raise(nErr, , sDesc)

    End Sub


End Module
