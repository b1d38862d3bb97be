' Posts a transfer as linked rows in table partitadoppia that all share one transaction number.
' AggLgg_CambioCarica reads the form's gross amount, bank charges, exchange rate and converted
' amount. From them it derives the net received amount and the bank difference into the shared
' fields C_received, C_Transferred and C_bank. It then adds a withdrawal row on C_ContoTransfers,
' a deposit row on C_ContoBanca_C and, when charges are entered, a charges row on C_ContoSpese_C.
' Each row is sign-normalised and given report-currency amounts before Update, and the recordset
' is closed before P_AggiornaLoco runs with the new number.
Partial Class TransfersHQCompensazioni
    Inherits System.Windows.Forms.Form
    Private Sub AggLgg_CambioCarica()

Dim N As Double
' The competence sede is taken from the project only for project ids above 10000001; otherwise the
' value already in C_SedeCompetenza_C is kept.
If IsNt(C_progetto_Crendiconto_C) = False And C_progetto_Crendiconto_C > 10000001 Then
C_SedeCompetenza_C = Sede_progetto(C_progetto_Crendiconto_C)
End If

' A non-numeric rate ends the routine before a number is taken or any row is written, even when
' the currency is 1001.
If IsNumeric(ExchangeRate_C.Text) = False Then Exit Sub '"Devi compilare l'ID Rate Change"
' Forcing the rate to 1 for currency 1001 makes the division below leave the received amount
' unchanged.
If C_ValutaC = 1001 Then ExchangeRate_C.Text = 1

' Adding 0 turns the text boxes into numbers. Example: gross 1000 and charges 50 give received
' 950; empty charges count as 0.
received.Text = Grossbirr.Text + 0 - If(IsNt(Bankcharges.Text), 0, Bankcharges.Text + 0)
' With rate 20, 950 / 20 gives C_received 47.5. If CambiatiInforEuro holds 50, C_Transferred is 50
' and C_bank is 2.5, so the later deposits 47.5 + 2.5 match the withdrawal of 50.
C_received = (received.Text) / ExchangeRate_C.Text
C_received = Math.Round(C_received, 2)
C_Transferred = Math.Round(CDbl(CambiatiInforEuro.Text), 2)
C_bank = C_Transferred - C_received

If IsNt(Bankcharges.Text) Then C_received = C_Transferred: C_bank = 0
If IsNt(Bankcharges.Text) Then C_received = C_Transferred: C_bank = 0
' For currency 1001 the difference is taken in the entered amounts instead: 1000 - 950 gives 50.
' With no charges it is 0, because received then equals gross.
If C_ValutaC = 1001 Then C_bank = Grossbirr.Text + 0 - (received.Text + 0)
Id_Progetto = C_progetto_Crendiconto_C
' The number shown and stamped on every row is whatever N holds after this call.
Call AggiornaProgressivoPrimaNota(N)
MsgBox(S_InfoRcdNr() & N)

Numerotransazione_C.Text = N
' The filter only opens an updatable keyset on partitadoppia; all rows are added with AddNew.
TblOutput = "select * from partitadoppia where idtransazione =0"
' Err1 covers only the steps up to the On Error Resume Next further down. Errors after that point,
' including the Update calls, are passed over.
On Error GoTo Err1
rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
rrcd4.AddNew()
rrcd4.Fields("idprogetto").Value = 10000001
rrcd4.Fields("dataTransazione").Value = Iddate.Text
rrcd4.Fields("dataFattura").Value = Iddate.Text
rrcd4.Fields("Description").Value = Descrizione.Text
rrcd4.Fields("Ref_Nr").Value = ""
rrcd4.Fields("idconto").Value = C_ContoTransfers

rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
rrcd4.Fields("DataReport").Value = Iddate.Text
rrcd4.Fields("DataFattura").Value = Iddate.Text
rrcd4.Fields("idContatto").Value = 0
rrcd4.Fields("importodepositi").Value = 0
rrcd4.Fields("importoprelievi").Value = 0
rrcd4.Fields("eurodepositi").Value = 0
rrcd4.Fields("europrelievi").Value = 0

' The first row is the withdrawal from the transfers account: the gross amount in local columns
' and C_Transferred in euro columns, or the gross amount in euro columns only for currency 1001.
If C_ValutaC <> 1001 Then
rrcd4.Fields("importoprelievi").Value = Grossbirr.Text
rrcd4.Fields("eurodepositi").Value = 0
rrcd4.Fields("europrelievi").Value = C_Transferred
Else
rrcd4.Fields("importoprelievi").Value = 0
rrcd4.Fields("eurodepositi").Value = 0
rrcd4.Fields("europrelievi").Value = Grossbirr.Text
End If
    ' A negative amount is moved, made positive, to the opposite column of the same pair. For
    ' example, europrelievi -2.5 becomes eurodepositi 2.5 and europrelievi 0.
    If rrcd4.Fields("importodepositi").Value < 0 Then rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1: rrcd4.Fields("importodepositi").Value = 0
    If rrcd4.Fields("importoprelievi").Value < 0 Then rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1: rrcd4.Fields("importoprelievi").Value = 0
    If rrcd4.Fields("eurodepositi").Value < 0 Then rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1: rrcd4.Fields("eurodepositi").Value = 0
    If rrcd4.Fields("europrelievi").Value < 0 Then rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1: rrcd4.Fields("europrelievi").Value = 0

rrcd4.Fields("IdValuta").Value = C_ValutaC


rrcd4.Fields("Definito").Value = True
rrcd4.Fields("idsede").Value = Id_SedeGlobale
rrcd4.Fields("numerotransazione").Value = N
rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C

If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
rrcd4.Fields("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
Else
rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza_C
End If
' An empty administrative sede falls back to the competence sede, and the later rows reuse the
' value set here.
If IsNt(C_SedeAmm1) Then C_SedeAmm1 = C_SedeCompetenza_C
'Sede amministrativa
rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm1
On Error Resume Next

rrcd4.Fields("DValuta").Value = 0
rrcd4.Fields("AValuta").Value = 0

' For currency 1001 the local columns copy the euro columns, so the report amounts below are based
' on the same figures.
If rrcd4.Fields("IdValuta").Value = 1001 Then
rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
End If

rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0


' Report amounts are the local amounts times the rate F_TassoRendiconto returns for this currency,
' report date and project; TassoCambio stores its reciprocal.
rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
rrcd4.Update()
'+++++++++++++++++++++++++++++++++Conto+++++++++++++++++++++++++++++++++++++++++++++++++++
rrcd4.AddNew()
rrcd4.Fields("idprogetto").Value = 10000001
rrcd4.Fields("dataTransazione").Value = Iddate.Text
rrcd4.Fields("dataFattura").Value = Iddate.Text
rrcd4.Fields("Description").Value = Descrizione.Text
rrcd4.Fields("Ref_Nr").Value = ""
rrcd4.Fields("idconto").Value = C_ContoBanca_C

rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
rrcd4.Fields("DataReport").Value = Iddate.Text
rrcd4.Fields("DataFattura").Value = Iddate.Text
rrcd4.Fields("idContatto").Value = 0
rrcd4.Fields("IdValuta").Value = C_ValutaC

rrcd4.Fields("Definito").Value = True
rrcd4.Fields("importodepositi").Value = 0
rrcd4.Fields("importoprelievi").Value = 0
rrcd4.Fields("eurodepositi").Value = 0
rrcd4.Fields("europrelievi").Value = 0
' The second row is the deposit on the bank account: received in local columns and C_received in
' euro columns, or received in euro columns only for currency 1001.
If C_ValutaC <> 1001 Then
rrcd4.Fields("importodepositi").Value = received.Text
rrcd4.Fields("eurodepositi").Value = C_received
Else
rrcd4.Fields("importodepositi").Value = 0
rrcd4.Fields("importodepositi").Value = 0
rrcd4.Fields("eurodepositi").Value = received.Text
End If
rrcd4.Fields("importoprelievi").Value = 0
rrcd4.Fields("europrelievi").Value = 0
    If rrcd4.Fields("importodepositi").Value < 0 Then rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1: rrcd4.Fields("importodepositi").Value = 0
    If rrcd4.Fields("importoprelievi").Value < 0 Then rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1: rrcd4.Fields("importoprelievi").Value = 0
    If rrcd4.Fields("eurodepositi").Value < 0 Then rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1: rrcd4.Fields("eurodepositi").Value = 0
    If rrcd4.Fields("europrelievi").Value < 0 Then rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1: rrcd4.Fields("europrelievi").Value = 0

rrcd4.Fields("idsede").Value = Id_SedeGlobale
rrcd4.Fields("numerotransazione").Value = N
rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C

If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
rrcd4.Fields("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
Else
rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza_C
End If
'Sede amministrativa
rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm1
On Error Resume Next

rrcd4.Fields("DValuta").Value = 0
rrcd4.Fields("AValuta").Value = 0

If rrcd4.Fields("IdValuta").Value = 1001 Then
rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
End If

rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)

rrcd4.Update()


'==============================================aggiunta di Conto=================================================================================
If IsNumeric(Bankcharges.Text) = False Or IsNt(Bankcharges.Text) Then GoTo Salto
rrcd4.AddNew()
' Unlike the other rows, whose project is fixed at 10000001, this row takes its project from the
' expense account through Progetto_Collegato.
rrcd4.Fields("idprogetto").Value = Progetto_Collegato(C_ContoSpese_C)
rrcd4.Fields("dataTransazione").Value = Iddate.Text
rrcd4.Fields("dataFattura").Value = Iddate.Text
rrcd4.Fields("Description").Value = Descrizione.Text
rrcd4.Fields("Ref_Nr").Value = ""
rrcd4.Fields("idconto").Value = C_ContoSpese_C
rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
rrcd4.Fields("DataReport").Value = Iddate.Text
rrcd4.Fields("DataFattura").Value = Iddate.Text 'Data Inserita
rrcd4.Fields("idContatto").Value = 0
rrcd4.Fields("IdValuta").Value = C_ValutaC
rrcd4.Fields("IdProgettoAdmin").Value = C_Contatto

rrcd4.Fields("Definito").Value = True
' The entered charges go in the local column, but the euro column gets C_bank, the difference
' computed earlier. For currency 1001 the local column is later filled from C_bank as well.
If C_ValutaC <> 1001 Then
rrcd4.Fields("importodepositi").Value = Bankcharges.Text
Else
rrcd4.Fields("importodepositi").Value = 0
End If
rrcd4.Fields("importoprelievi").Value = 0
rrcd4.Fields("eurodepositi").Value = C_bank
rrcd4.Fields("europrelievi").Value = 0
    ' C_bank can be negative when the converted amount is lower than the received amount; the swap
    ' below then turns the row into a withdrawal of the same size.
    If rrcd4.Fields("importodepositi").Value < 0 Then rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1: rrcd4.Fields("importodepositi").Value = 0
    If rrcd4.Fields("importoprelievi").Value < 0 Then rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1: rrcd4.Fields("importoprelievi").Value = 0
    If rrcd4.Fields("eurodepositi").Value < 0 Then rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1: rrcd4.Fields("eurodepositi").Value = 0
    If rrcd4.Fields("europrelievi").Value < 0 Then rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1: rrcd4.Fields("europrelievi").Value = 0

rrcd4.Fields("idsede").Value = Id_SedeGlobale
rrcd4.Fields("numerotransazione").Value = N
rrcd4.Fields("idprogettorendiconto").Value = C_progetto_Crendiconto_C
If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
rrcd4.Fields("IdSedeCompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
Else
rrcd4.Fields("IdSedeCompetenza").Value = C_SedeCompetenza_C
End If
'Sede amministrativa
rrcd4.Fields("IdSedeAmm").Value = C_SedeAmm1
On Error Resume Next

rrcd4.Fields("DValuta").Value = 0
rrcd4.Fields("AValuta").Value = 0

If rrcd4.Fields("IdValuta").Value = 1001 Then
rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
End If

rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
rrcd4.Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))
rrcd4.Fields("TassoCambio").Value = 1 / F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
rrcd4.Update()
Salto:
On Error Resume Next
' The recordset is closed before P_AggiornaLoco runs with the transaction number and the global
' sede.
rrcd4.Close()
P_AggiornaLoco(N, Id_SedeGlobale)
L0:
Close_rrcd()
Exit Sub
Err1:
' The pending row is dropped so that Close_rrcd can close rrcd4, and the error goes back to
' Command1_Click, which shows it and stops the remaining postings.
Dim nErrCarica As Integer = Err.Number
Dim sErrCarica As String = Err.Description
' CancelUpdate is called only when a row is still being added or edited on an open recordset.
If rrcd4.State = ADODB.ObjectStateEnum.adStateOpen Then
If rrcd4.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
End If
Close_rrcd()
Err.Raise(nErrCarica, , sErrCarica)
End Sub


End Class
