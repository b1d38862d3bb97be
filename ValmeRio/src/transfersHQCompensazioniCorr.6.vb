' Records a transfer correction as two mirror-image double-entry rows in partitadoppia, one on the
' transfers account and one on the bank account, with the same amounts and transaction number.
' Aggiorna_Lgg checks the date and exchange-rate fields, then adds both rows inside one connection
' transaction, so they are saved together or rolled back together. Success and failure both leave
' through the Errore1 label, which closes the recordset and calls P_AggiornaLoco for the
' transaction number and Sede_Passaggio.
#Region "Imports"

Imports ADODB.DataTypeEnum
Imports ADODB.LockTypeEnum
Imports ADODB.CursorLocationEnum
Imports ADODB.CursorTypeEnum
Imports ADODB.EventReasonEnum

#End Region

Partial Friend Class TransfersHQCompensazioniCorr
    Inherits System.Windows.Forms.Form

    Private Sub Aggiorna_Lgg()
        Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
        C_bank = 0
        ' C_SedeC is replaced by the project's site only for a report project above 10000001, the
        ' same value written to idprogetto below.
        If IsNt(C_ProgettoRendiconto) = False And C_ProgettoRendiconto > 10000001 Then C_SedeC = Sede_progetto(C_ProgettoRendiconto)

        ' From here, a runtime error in a statement goes to the Err1 handler instead of
        ' leaving the method.
        On Error GoTo Err1
        ' A rejected date returns with no message; text that CDate cannot parse raises an error
        ' and goes to Err1 instead.
        If DataDefinitivaLeggi(CDate(Iddate.Text)) = False Then Iddate.Focus() : Exit Sub


        If DataDefinitivaProgetto(CDate(Iddate.Text), C_ProgettoRendiconto) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical) : Iddate.Focus() : Exit Sub
        End If
        If DataDefinitivaProgetto(CDate(Iddate.Text), C_ProgettoRendiconto) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical) : Iddate.Focus() : Exit Sub
        End If

        ' A non-numeric rate in either field ends the method silently, before any recordset or
        ' transaction is opened.
        If IsNumeric(ExchangeRate.Text) = False Then Exit Sub
        If IsNumeric(ExchangeRate_C.Text) = False Then Exit Sub
        Dim numerotransazione As Double
        Dim inTrans As Boolean

        ' Implicit conversion of the text to Double; non-numeric text raises an error and goes to
        ' Err1.
        numerotransazione = Numerotransazione_S.Text

        ' The query serves only as an updatable recordset that AddNew can append to.
        TblOutput = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


        ' When C_ValutaSC is 1001, the euro amount is taken to equal the converted amount.
        If C_ValutaSC = 1001 Then Parziale_Euro_Cambiato = Importo_cambiato

        ' inTrans lets Err1 roll back only when a transaction is actually open.
        cn.BeginTrans() : inTrans = True
        rrcd4.AddNew()

        rrcd4("idprogetto").Value = 10000001
        rrcd4("dataTransazione").Value = Iddate.Text
        rrcd4("dataFattura").Value = Iddate.Text
        rrcd4("Description").Value = Descrizione.Text
        rrcd4("Ref_Nr").Value = ""

        rrcd4("idconto").Value = C_ContoTransfers
        rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)
        rrcd4("DataReport").Value = Iddate.Text
        rrcd4("DataFattura").Value = Iddate.Text
        rrcd4("idContatto").Value = 0
        rrcd4("importodepositi").Value = 0
        rrcd4("importoprelievi").Value = 0
        rrcd4("eurodepositi").Value = 0
        rrcd4("europrelievi").Value = 0


        rrcd4("importodepositi").Value = Importo_cambiato
        rrcd4("importoprelievi").Value = 0
        rrcd4("eurodepositi").Value = Parziale_Euro_Cambiato
        rrcd4("europrelievi").Value = 0

        ' The four checks turn a negative amount into a positive one on the opposite side.
        ' Example: Importo_cambiato -250 gives importodepositi 0 and importoprelievi 250 here,
        ' while the bank row below ends with importodepositi 250.
        If rrcd4("importodepositi").Value < 0 Then
            rrcd4("importoprelievi").Value = rrcd4("importodepositi").Value * -1
            rrcd4("importodepositi").Value = 0
        End If
        If rrcd4("importoprelievi").Value < 0 Then
            rrcd4("importodepositi").Value = rrcd4("importoprelievi").Value * -1
            rrcd4("importoprelievi").Value = 0
        End If
        If rrcd4("eurodepositi").Value < 0 Then
            rrcd4("europrelievi").Value = rrcd4("eurodepositi").Value * -1
            rrcd4("eurodepositi").Value = 0
        End If
        If rrcd4("europrelievi").Value < 0 Then
            rrcd4("eurodepositi").Value = rrcd4("europrelievi").Value * -1
            rrcd4("europrelievi").Value = 0
        End If
        rrcd4("IdValuta").Value = C_ValutaSC
        rrcd4("Spunta").Value = Check2.CheckState
        rrcd4("Definito").Value = True
        rrcd4("Correzione").Value = 0


        rrcd4("idsede").Value = Sede_Passaggio
        rrcd4("numerotransazione").Value = numerotransazione

        rrcd4("idprogettorendiconto").Value = C_ProgettoRendiconto

        If rrcd4("idprogettorendiconto").Value > 10000001 Then
            rrcd4("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4("idprogettorendiconto").Value)
        Else
            rrcd4("IdSedeCompetenza").Value = C_SedeC
        End If

        ' Once set here, C_SedeAmm keeps this value for the second row and for later calls.
        If IsNt(C_SedeAmm) Then C_SedeAmm = C_SedeC
        rrcd4("IdSedeAmm").Value = C_SedeAmm

        On Error GoTo Err1

        rrcd4("DValuta").Value = 0
        rrcd4("AValuta").Value = 0
        ' For currency 1001 the amounts in currency are overwritten by the euro amounts, so both
        ' pairs match.
        If rrcd4("IdValuta").Value = 1001 Then
            rrcd4("importodepositi").Value = rrcd4("eurodepositi").Value
            rrcd4("importoprelievi").Value = rrcd4("europrelievi").Value
        End If
        rrcd4("DValuta").Value = rrcd4("importodepositi").Value * 0

        rrcd4("AValuta").Value = rrcd4("importoprelievi").Value * 0
        ' Report-currency amounts are the amount times the rate F_TassoRendiconto gives for the
        ' currency, report date and project. Example: 100 at rate 0.9 gives Darerendiconto 90 and
        ' TassoCambio about 1.111. A zero rate makes the division raise an error and roll back.
        rrcd4("Darerendiconto").Value = rrcd4("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)
        rrcd4("AvereRendiconto").Value = rrcd4("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)
        rrcd4("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4("idprogettorendiconto").Value))
        rrcd4("TassoCambio").Value = (1 / F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value))
        rrcd4.Update()


        ' The second row mirrors the first on C_contobanca: the amount goes to the withdrawal
        ' columns rather than the deposit columns.
        rrcd4.AddNew()

        rrcd4("idprogetto").Value = 10000001
        rrcd4("dataTransazione").Value = Iddate.Text
        rrcd4("dataFattura").Value = Iddate.Text
        rrcd4("Description").Value = Descrizione.Text
        rrcd4("Ref_Nr").Value = ""

        rrcd4("idconto").Value = C_contobanca
        rrcd4("IdGruppo").Value = Conto_Collegato(rrcd4("idconto").Value)
        rrcd4("DataReport").Value = Iddate.Text
        rrcd4("DataFattura").Value = Iddate.Text
        rrcd4("idContatto").Value = 0
        rrcd4("IdValuta").Value = C_ValutaSC
        rrcd4("Spunta").Value = Check2.CheckState
        rrcd4("Definito").Value = True
        rrcd4("Correzione").Value = 0
        rrcd4("importodepositi").Value = 0
        rrcd4("importoprelievi").Value = 0
        rrcd4("eurodepositi").Value = 0
        rrcd4("europrelievi").Value = 0
        rrcd4("importoprelievi").Value = Importo_cambiato
        rrcd4("importodepositi").Value = 0
        rrcd4("eurodepositi").Value = 0
        rrcd4("europrelievi").Value = Parziale_Euro_Cambiato
        If rrcd4("importodepositi").Value < 0 Then
            rrcd4("importoprelievi").Value = rrcd4("importodepositi").Value * -1
            rrcd4("importodepositi").Value = 0
        End If
        If rrcd4("importoprelievi").Value < 0 Then
            rrcd4("importodepositi").Value = rrcd4("importoprelievi").Value * -1
            rrcd4("importoprelievi").Value = 0
        End If
        If rrcd4("eurodepositi").Value < 0 Then
            rrcd4("europrelievi").Value = rrcd4("eurodepositi").Value * -1
            rrcd4("eurodepositi").Value = 0
        End If
        If rrcd4("europrelievi").Value < 0 Then
            rrcd4("eurodepositi").Value = rrcd4("europrelievi").Value * -1
            rrcd4("europrelievi").Value = 0
        End If

        rrcd4("idsede").Value = Sede_Passaggio
        rrcd4("numerotransazione").Value = numerotransazione

        rrcd4("idprogettorendiconto").Value = C_ProgettoRendiconto

        If rrcd4("idprogettorendiconto").Value > 10000001 Then
            rrcd4("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4("idprogettorendiconto").Value)
        Else
            rrcd4("IdSedeCompetenza").Value = C_SedeC
        End If

        If IsNt(C_SedeAmm) Then C_SedeAmm = C_SedeC
        rrcd4("IdSedeAmm").Value = C_SedeAmm

        On Error GoTo Err1

        rrcd4("DValuta").Value = 0
        rrcd4("AValuta").Value = 0
        If rrcd4("IdValuta").Value = 1001 Then
            rrcd4("importodepositi").Value = rrcd4("eurodepositi").Value
            rrcd4("importoprelievi").Value = rrcd4("europrelievi").Value
        End If
        rrcd4("DValuta").Value = rrcd4("importodepositi").Value * 0

        rrcd4("AValuta").Value = rrcd4("importoprelievi").Value * 0
        rrcd4("Darerendiconto").Value = rrcd4("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)
        rrcd4("AvereRendiconto").Value = rrcd4("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value)
        rrcd4("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4("idprogettorendiconto").Value))
        rrcd4("TassoCambio").Value = (1 / F_TassoRendiconto(StringaValuta(rrcd4("IdValuta").Value), rrcd4("DataReport").Value, rrcd4("idprogettorendiconto").Value))
        rrcd4.Update()
        ' Commit follows the second Update, so a failure in either row discards both.
        cn.CommitTrans() : inTrans = False


' Common exit for success and failure. Resume Next lets Close fail harmlessly when the recordset
' was never opened, as happens when the checks fail before the query.
Errore1:
        On Error Resume Next
        rrcd4.Close()
        ' Runs even after a rolled-back failure. If the error happened before numerotransazione
        ' was read, it is called with 0.
        P_AggiornaLoco(numerotransazione, Sede_Passaggio)
        Exit Sub


Err1:
        ' inTrans is cleared before RollbackTrans, so an error raised by the rollback cannot lead
        ' to a second rollback attempt.
        If inTrans Then inTrans = False : cn.RollbackTrans()
        MsgBox(Err.Description)
        ' Resume clears the error state and continues at Errore1, so the cleanup and
        ' P_AggiornaLoco run after the message.
        Resume Errore1

    End Sub

End Class
