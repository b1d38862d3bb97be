' Posts a transfer entered on the I_PD form as a group of double-entry rows in partitadoppia, all
' sharing one transaction number. TRFAggiorna_Lgg writes a row on the F_ContoInvii account and a
' row on PD_ContoBanca. It adds a charge row on PD_ContoSpese when a transfer charge is entered,
' and a mirrored pair on F_ContoTransfers and F_ContoInvii when PD_Val is not 1001. All rows go
' through the one recordset rrcd4 inside a single transaction on cn, and the reporting rate and
' ISO code worked out for the first row are reused for the rest. Inputs come from I_PD text boxes
' and from the shared PD_*, Id_SedeGlobale and N_Badge values, which must be set before the call.
Option Strict Off
Option Explicit On

Imports ADODB
Imports VB = Microsoft.VisualBasic
Imports System.Math
Partial Module I_PD_Contab
	
	''' <summary>
	''' Any failure once the handler is set is raised again to the caller after cleanup, so callers
	''' must handle it and none of this transfer's rows stay written.
	''' </summary>
	Public Sub TRFAggiorna_Lgg()
		Dim CambioRP As Decimal : Dim NumTransazione As Double
		Dim strValuta As String
		
		Dim sedeV As Double
		Dim InTrans As Boolean
		
		Close_rrcd()
		sedeV = Id_SedeGlobale
		
		' NumTransazione is filled here and then stamped on every row, which ties the rows into
		' one transaction. This call runs before BeginTrans and before the handler is set, so it
		' is not part of the rollback done in Errore.
		AggiornaProgressivoPrimaNota(NumTransazione)

        ' Shown before posting; it is set again after the commit.
        I_PD.TRNumReg.Text = NumTransazione

        ' From here any runtime error jumps to Errore, which drops the pending row, rolls back the
        ' rows already written and passes the error to the caller, so posting stops.
        On Error GoTo Errore
        ' The recordset is used only to append rows, and the rows this query selects are never
        ' read.
        TblOutput = "select * from partitadoppia where idtransazione =0"

        ' InTrans is set right after BeginTrans, so Errore rolls back only when a transaction
        ' really exists.
        cn.BeginTrans()
        InTrans = True
        ' A keyset cursor with pessimistic locking allows AddNew and Update on the same open
        ' recordset for every row below.
        rrcd4.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd4.AddNew()
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = I_PD.TRIddate.Text
        rrcd4.Fields("dataFattura").Value = I_PD.TRIddate.Text
        rrcd4.Fields("DataReport").Value = I_PD.TRIddate.Text


        rrcd4.Fields("Description").Value = I_PD.TRDescrizione.Text
        rrcd4.Fields("Ref_Nr").Value = ""


        ' IdGruppo is looked up from the idconto value just stored, so idconto must be assigned
        ' first.
        rrcd4.Fields("idconto").Value = F_ContoInvii()
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0

        ' With a charge present the deposit is the amount less the charge: amount 1000 and charge
        ' 15 give importodepositi 985. When IsNt returns True for the charge text, the full amount
        ' stays.
        rrcd4.Fields("importodepositi").Value = I_PD.TRAmountInCurr.Text
        If IsNt(I_PD.TRTransfersChargeVal.Text) = True Then
        Else
            rrcd4.Fields("importodepositi").Value = CDbl(I_PD.TRAmountInCurr.Text) - CDbl(I_PD.TRTransfersChargeVal.Text) + 0
        End If

        rrcd4.Fields("importoprelievi").Value = 0
        ' The euro* side takes the net transferred figure, rounded to two decimals, and not a
        ' conversion of the importo* value.
        rrcd4.Fields("eurodepositi").Value = Round(CDbl(I_PD.TRNetTransferred.Text), 2)
        rrcd4.Fields("europrelievi").Value = 0

        rrcd4.Fields("IdValuta").Value = PD_Val
        ' These four checks move a negative value into the opposite column as a positive one. For
        ' example, importodepositi -985 becomes importoprelievi 985 with importodepositi 0. The
        ' pairs run in a fixed order, so a value moved by an earlier pair is seen by the later
        ' checks.
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0
        End If
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
            rrcd4.Fields("importodepositi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4.Fields("eurodepositi").Value = 0
        End If
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        ' Every row of this transfer gets the same NumTransazione, the same site values and the
        ' same reporting project PD_ProgR.
        rrcd4.Fields("numerotransazione").Value = NumTransazione
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm
        ' Errors from the contact and badge lookups or assignments are ignored, so the row is
        ' still saved without IdContatto or Badge. The handler is restored right after. When both
        ' checks pass, the badge branch runs second and resets IdContatto to 0.
        On Error Resume Next
        If F_UsaContatto(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("IdContatto").Value = PD_Contatto
        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("IdContatto").Value = 0 : rrcd4.Fields("Badge").Value = N_Badge
        On Error GoTo Errore
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0




        ' When IdValuta is 1001 the importo* columns are overwritten with the euro* values, so
        ' both column pairs hold the same figures.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If


        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        ' The rate depends only on currency, report date and reporting project. These are the same
        ' on every row, so it is computed once here and reused below.
        strValuta = StringaValuta(rrcd4.Fields("IdValuta").Value)

        CambioRP = F_TassoRendiconto(strValuta, rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        Dim PDVal As Double
        PDVal = F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value)

        Dim PD_IsoVal As String
        PD_IsoVal = F_ValutaIso(PDVal)
        ' When IsNt returns True for the rate, 1 is used, so the rendiconto amounts equal the
        ' importo* amounts.
        If IsNt(CambioRP) Then CambioRP = 1
        ' Rendiconto amounts are the importo* amounts times the rate: importodepositi 985 with
        ' CambioRP 0.8 gives Darerendiconto 788.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * CambioRP
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * CambioRP
        rrcd4.Fields("IsoValuta").Value = PD_IsoVal

        ' Stores the reciprocal of the reporting rate: a CambioRP of 0.8 gives 1.25. A zero rate
        ' leaves this field unset, since the division would fail.
        If CambioRP <> 0 Then rrcd4.Fields("TassoCambio").Value = 1 / CambioRP



        rrcd4.Fields("Dividi").Value = 1






        ' Update writes the pending row and AddNew starts the next one on the same recordset,
        ' still inside the transaction.
        rrcd4.Update()
        rrcd4.AddNew()

        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = I_PD.TRIddate.Text
        rrcd4.Fields("dataFattura").Value = I_PD.TRIddate.Text

        rrcd4.Fields("Description").Value = I_PD.TRDescrizione.Text

        rrcd4.Fields("Ref_Nr").Value = ""

        ' This row is the bank side of the transfer. Unlike the first row it takes the full amount
        ' as a withdrawal and the gross figure on the euro* side.
        rrcd4.Fields("idconto").Value = PD_ContoBanca
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

        rrcd4.Fields("idContatto").Value = 0

        rrcd4.Fields("DataReport").Value = I_PD.TRIddate.Text
        rrcd4.Fields("IdValuta").Value = PD_Val
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0

        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0

        ' With amount 1000, charge 15, net 980.40 and gross 995.40, this row withdraws 1000 /
        ' 995.40. The first row deposits 985 / 980.40 and the charge row deposits 15 / 15.00, so
        ' deposits and withdrawals balance in both column pairs.
        rrcd4.Fields("importoprelievi").Value = I_PD.TRAmountInCurr.Text

        rrcd4.Fields("europrelievi").Value = I_PD.TRGrossTransferred.Text

        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0
        End If


        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
            rrcd4.Fields("importodepositi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4.Fields("eurodepositi").Value = 0
        End If


        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = NumTransazione
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm
        On Error Resume Next
        If F_UsaContatto(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("IdContatto").Value = PD_Contatto
        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("IdContatto").Value = 0 : rrcd4.Fields("Badge").Value = N_Badge
        On Error GoTo Errore
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0




        ' The same 1001 override as on the first row, applied to this row's own values.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If


        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        ' CambioRP and PD_IsoVal come from the first row's lookup, so that row must stay first if
        ' the order changes.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * CambioRP
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * CambioRP
        rrcd4.Fields("IsoValuta").Value = PD_IsoVal

        If CambioRP <> 0 Then rrcd4.Fields("TassoCambio").Value = 1 / CambioRP
        rrcd4.Fields("Dividi").Value = 1
        rrcd4.Update()


        ' The charge row is written only when IsNt returns False for the charge text.
        If IsNt(I_PD.TRTransfersChargeVal.Text) = True Then
        Else


            rrcd4.AddNew()
            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = NumTransazione
            ' Unlike the other rows, idprogetto is taken from the expense account through
            ' Progetto_Collegato and not from the fixed value.
            rrcd4.Fields("idprogetto").Value = Progetto_Collegato(PD_ContoSpese)
            rrcd4.Fields("dataTransazione").Value = I_PD.TRIddate.Text
            rrcd4.Fields("dataFattura").Value = I_PD.TRIddate.Text

            rrcd4.Fields("Description").Value = I_PD.TRDescrizione.Text

            rrcd4.Fields("Ref_Nr").Value = ""

            rrcd4.Fields("idconto").Value = PD_ContoSpese
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

            rrcd4.Fields("idContatto").Value = 0

            rrcd4.Fields("DataReport").Value = I_PD.TRIddate.Text
            rrcd4.Fields("IdValuta").Value = PD_Val
            ' IdProgettoAdmin is filled only on this row, using PD_Contatto.
            rrcd4.Fields("IdProgettoAdmin").Value = PD_Contatto

            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("Definito").Value = True
            rrcd4.Fields("ReportLocked").Value = 0
            rrcd4.Fields("EtsLocked").Value = 0

            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            ' On the euro* side the charge is gross minus net, with net first rounded to two
            ' decimals: 995.40 - 980.40 gives 15.00. A gross below net yields a negative value,
            ' which the checks below move to europrelievi.
            rrcd4.Fields("importodepositi").Value = I_PD.TRTransfersChargeVal.Text
            rrcd4.Fields("eurodepositi").Value = Round(CDbl(I_PD.TRGrossTransferred.Text) - Round(CDbl(I_PD.TRNetTransferred.Text), 2), 2)

            rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
            rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
            rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm


            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If
            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If

            On Error Resume Next
            If F_UsaContatto(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("IdContatto").Value = PD_Contatto
            If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("IdContatto").Value = 0 : rrcd4.Fields("Badge").Value = N_Badge
            On Error GoTo Errore
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0




            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If


            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0


            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * CambioRP
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * CambioRP
            rrcd4.Fields("IsoValuta").Value = PD_IsoVal

            If CambioRP <> 0 Then rrcd4.Fields("TassoCambio").Value = 1 / CambioRP
            rrcd4.Fields("Dividi").Value = 1

            rrcd4.Update()
        End If

        ' When PD_Val is 1001 nothing more is written, and the transfer has two or three rows.
        If PD_Val = 1001 Then

        Else

            ' These two rows mirror each other with the same figures. The first deposits on
            ' F_ContoTransfers and the second withdraws on F_ContoInvii, so together they add no
            ' net amount.
            rrcd4.AddNew()

            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("dataTransazione").Value = I_PD.TRIddate.Text
            rrcd4.Fields("dataFattura").Value = I_PD.TRIddate.Text

            rrcd4.Fields("Description").Value = I_PD.TRDescrizione.Text

            rrcd4.Fields("Ref_Nr").Value = ""

            ' The amounts repeat the first row's calculation: amount less charge, and net rounded
            ' to two decimals.
            rrcd4.Fields("idconto").Value = F_ContoTransfers()
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

            rrcd4.Fields("idContatto").Value = 0

            rrcd4.Fields("DataReport").Value = I_PD.TRIddate.Text
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0
            rrcd4.Fields("importodepositi").Value = I_PD.TRAmountInCurr.Text
            If IsNt(I_PD.TRTransfersChargeVal.Text) = True Then
            Else
                rrcd4.Fields("importodepositi").Value = CDbl(I_PD.TRAmountInCurr.Text) - CDbl(I_PD.TRTransfersChargeVal.Text) + 0
            End If
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = Round(CDbl(I_PD.TRNetTransferred.Text), 2)
            rrcd4.Fields("europrelievi").Value = 0

            rrcd4.Fields("IdValuta").Value = PD_Val
            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If
            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If
            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("Definito").Value = True
            rrcd4.Fields("ReportLocked").Value = 0
            rrcd4.Fields("EtsLocked").Value = 0
            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = NumTransazione
            rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
            rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
            rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm
            On Error Resume Next
            If F_UsaContatto(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("IdContatto").Value = PD_Contatto
            If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("IdContatto").Value = 0 : rrcd4.Fields("Badge").Value = N_Badge
            On Error GoTo Errore
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0




            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If


            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * CambioRP
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * CambioRP
            rrcd4.Fields("IsoValuta").Value = PD_IsoVal

            If CambioRP <> 0 Then rrcd4.Fields("TassoCambio").Value = 1 / CambioRP
            rrcd4.Fields("Dividi").Value = 1
            rrcd4.Update()

            ' This counter-entry uses the same account as the first row, with the amounts on the
            ' withdrawal side.
            rrcd4.AddNew()
            rrcd4.Fields("idprogetto").Value = 10000001
            rrcd4.Fields("dataTransazione").Value = I_PD.TRIddate.Text
            rrcd4.Fields("dataFattura").Value = I_PD.TRIddate.Text

            rrcd4.Fields("Description").Value = I_PD.TRDescrizione.Text

            rrcd4.Fields("Ref_Nr").Value = ""


            rrcd4.Fields("idconto").Value = F_ContoInvii()
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

            rrcd4.Fields("idContatto").Value = 0

            rrcd4.Fields("DataReport").Value = I_PD.TRIddate.Text

            rrcd4.Fields("IdValuta").Value = PD_Val
            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("Definito").Value = True
            rrcd4.Fields("ReportLocked").Value = 0
            rrcd4.Fields("EtsLocked").Value = 0

            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0
            ' Amount less charge, e.g. 1000 - 15 gives importoprelievi 985. The euro* side takes
            ' the rounded net, matching the deposit on the row before.
            rrcd4.Fields("importoprelievi").Value = I_PD.TRAmountInCurr.Text
            If IsNt(I_PD.TRTransfersChargeVal.Text) = True Then
            Else
                rrcd4.Fields("importoprelievi").Value = CDbl(I_PD.TRAmountInCurr.Text) - CDbl(I_PD.TRTransfersChargeVal.Text) + 0
            End If

            rrcd4.Fields("europrelievi").Value = Round(CDbl(I_PD.TRNetTransferred.Text), 2)

            If rrcd4.Fields("importoprelievi").Value < 0 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                rrcd4.Fields("importoprelievi").Value = 0
            End If
            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                rrcd4.Fields("europrelievi").Value = 0
            End If


            If rrcd4.Fields("importodepositi").Value < 0 Then
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                rrcd4.Fields("importodepositi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
                rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                rrcd4.Fields("eurodepositi").Value = 0
            End If
            rrcd4.Fields("idsede").Value = Id_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = NumTransazione
            rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
            rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
            rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm
            On Error Resume Next
            If F_UsaContatto(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("IdContatto").Value = PD_Contatto
            If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("IdContatto").Value = 0 : rrcd4.Fields("Badge").Value = N_Badge
            On Error GoTo Errore
            rrcd4.Fields("DValuta").Value = 0
            rrcd4.Fields("AValuta").Value = 0




            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If


            rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
            rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

            rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * CambioRP
            rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * CambioRP
            rrcd4.Fields("IsoValuta").Value = PD_IsoVal

            If CambioRP <> 0 Then rrcd4.Fields("TassoCambio").Value = 1 / CambioRP
            rrcd4.Fields("Dividi").Value = 1

            rrcd4.Update()


        End If


        ' The recordset is closed before the commit, so Errore finds it closed if a later step
        ' fails.
        rrcd4.Close()
        cn.CommitTrans()
        ' From here on a failure does not roll back, because InTrans is False, so the committed
        ' rows stay.
        InTrans = False

        I_PD.TRNumReg.Text = NumTransazione

        ' This runs after the commit but still under the error handler. An error here is raised to
        ' the caller while the posted rows remain.
        P_AggiornaLoco(NumTransazione, Id_SedeGlobale)
Esci:
		Exit Sub
        Resume Esci
Errore:
        ' Number and description are saved first because the cleanup calls below could change Err
        ' before it is raised again.
        Dim ErrNum As Integer = Err.Number
        Dim ErrDesc As String = Err.Description
        ' The state check covers failures before Open or after Close, when there is no recordset
        ' to clean up.
        If rrcd4.State <> ObjectStateEnum.adStateClosed Then
            ' A row started with AddNew but not yet updated is dropped so Close does not try to
            ' save it.
            If rrcd4.EditMode = EditModeEnum.adEditAdd Then rrcd4.CancelUpdate()
            rrcd4.Close()
        End If
        If InTrans Then cn.RollbackTrans()
        ' The error is raised again with its original number and description, so the caller sees
        ' the first failure and not a cleanup one.
        Err.Raise(ErrNum, , ErrDesc)
		
	End Sub
	
	
End Module
