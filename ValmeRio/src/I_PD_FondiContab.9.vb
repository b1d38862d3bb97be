' Posts a receipt of funds from head office as one double-entry transaction in PartitaDoppia,
' reading amounts straight from the I_PD_Fondi form and the shared PD_ settings. It derives an
' exchange rate and the euro value of the amount received. It then writes a withdrawal row on the
' transfers account and a deposit row on the bank account, plus a row on the expense account when
' a bank charge is entered, all under one transaction number from AggiornaProgressivoPrimaNota.
' Each row is normalised so that no amount column is negative, and report-currency amounts use one
' rate looked up for the first row. Finally it sums euro deposits minus withdrawals for that
' transaction and site and moves any remainder onto one existing row so that the euro sides match.
Imports ValmeRio.Identificasede

Partial Module I_PD_FondiContab
    Public Sub FRL_LggRicevuti()
        Dim Transazione As Double
        Dim Calc_cambio As Double
        Dim IsoValuta As String
        Dim DPrj As Decimal
        Dim Sede As Double
        Dim Arg As Object

        ' Only project ids above 10000001 get their competence site looked up; for others
        ' PD_SedeCom keeps whatever value it already holds. Arg carries the id into Sede_progetto
        ' as an Object and is copied back into PD_ProgR, so any change the call makes to it is
        ' kept.
        If Not IsNt(PD_ProgR) And PD_ProgR > 10000001 Then
            Arg = PD_ProgR
            Sede = Sede_progetto(Arg)
            PD_ProgR = Arg
            PD_SedeCom = Sede
        End If

        ' The rate is local units per euro, rounded to 6 places and written back into the form,
        ' where the next line reads it as text again. Example: gross 1000 and 20 euro give 50. The
        ' text boxes are converted implicitly and no On Error is active yet, so a non-numeric box
        ' raises out of the sub before any row is written.
        I_PD_Fondi.FRLExchangeRate.Text = Math.Round((I_PD_Fondi.FRLgrossbirr.Text) / (I_PD_Fondi.FRLCambiatiInforEuro.Text), 6)
        ' Euro value of the amount actually received, rounded to cents: 990 received at rate 50
        ' gives 19.80.
        Calc_cambio = (I_PD_Fondi.FRLreceived.Text) / (I_PD_Fondi.FRLExchangeRate.Text)
        Calc_cambio = Math.Round(Calc_cambio, 2)

        Dim Prima As Double
        Dim Dopo As Double
        Dim Differenza As Double
        Prima = (CDbl(FormatNumber(I_PD_Fondi.FRLCambiatiInforEuro.Text, 2)))
        Dopo = (CDbl(FormatNumber(Calc_cambio, 2)))
        ' Differenza is the euro amount lost between sending and receiving, later booked on the
        ' bank-charge row: 20.00 - 19.80 = 0.20. With no bank charge entered it is forced to 0 and
        ' the third row is not written, leaving any gap to the balancing step at L0.
        Differenza = (CDbl(FormatNumber(Prima - Dopo, 2)))
        If IsNt(I_PD_Fondi.FRLBankcharges.Text) Then
            Calc_cambio = Math.Round((I_PD_Fondi.FRLreceived.Text) / (I_PD_Fondi.FRLExchangeRate.Text), 2)
            Differenza = 0
        End If

        ' Exposes the charge difference through the shared PD_ValoreBanca.
        PD_ValoreBanca = Differenza

        ' Transazione is assigned only through this call. Its number ties all rows together and is
        ' put into FRLNumTr before any row is written, so the balancing query at L0 can find the
        ' transaction even after an error.
        AggiornaProgressivoPrimaNota(Transazione)

        I_PD_Fondi.FRLNumTr.Text = Transazione


        ' The filter on idtransazione = 0 opens an updatable keyset cursor used only as a target
        ' for AddNew; the same open recordset receives every row of the transaction.
        TblOutput = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset,
                       ADODB.LockTypeEnum.adLockPessimistic)
        ' From here until the next On Error Resume Next, a failure jumps to L1, which shows the
        ' message and resumes at L0. That skips the close, the confirmation and P_AggiornaLoco but
        ' still runs the euro balancing. From the Resume Next onward, errors are ignored instead.
        On Error GoTo L1
        rrcd4.AddNew()

        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.FRLIddate.Text
        rrcd4.Fields("DataFattura").Value = I_PD_Fondi.FRLIddate.Text
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("Description").Value = I_PD_Fondi.FRLDescription.Text
        rrcd4.Fields("Ref_Nr").Value = ""

        ' Row one: the transfers account, booked as a withdrawal.
        rrcd4.Fields("idconto").Value = FRLC_ContoTransfers

        rrcd4.Fields("IdGruppo").Value =
            Funzioni_base.Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = I_PD_Fondi.FRLIddate.Text
        If ValutaIdeale.F_UsaBadge(rrcd4.Fields("idconto").Value) Then
            rrcd4.Fields("Badge").Value = N_Badge
        End If

        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        ' For accounts not in currency 1001 the gross local amount is the withdrawal; for 1001 the
        ' local columns are later copied from the euro ones.
        If Not PD_Val = 1001 Then


            rrcd4.Fields("importoprelievi").Value = I_PD_Fondi.FRLgrossbirr.Text + 0

        Else ' il Conto e' in Euro

            rrcd4.Fields("importoprelievi").Value = 0
        End If
        rrcd4.Fields("eurodepositi").Value = 0
        ' With FRLCheck1 checked, the euro withdrawal is the same euro amount used for the rate,
        ' so the euro deposits sum exactly to it (19.80 + 0.20 = 20.00). Otherwise
        ' FRLNetTransferred is used, and any gap is left for the balancing step.
        If I_PD_Fondi.FRLCheck1.CheckState = CheckState.Checked Then
            rrcd4.Fields("europrelievi").Value = I_PD_Fondi.FRLCambiatiInforEuro.Text + 0
        Else
            rrcd4.Fields("europrelievi").Value = I_PD_Fondi.FRLNetTransferred.Text + 0
        End If
        rrcd4.Fields("IdValuta").Value = PD_Val
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = Transazione

        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm
        On Error Resume Next
        ' These four checks move a negative value to the opposite column as a positive, so each
        ' pair holds at most one non-zero amount. A value moved by the first check of a pair is
        ' already positive and is not moved back by the second.
        If rrcd4.Fields("europrelievi").Value < 0 Then 'non ammessi importi in entrata in euro se ho i valori inseriti a partitadoppia
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
            rrcd4.Fields("europrelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then 'se valore in entrata, in euro,  trovo  queste due poste
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
            rrcd4.Fields("eurodepositi").Value = 0
        End If

        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
            rrcd4.Fields("importodepositi").Value = 0
        End If

        On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' For currency 1001 the local-currency columns mirror the euro columns, so the report
        ' amounts below are computed from euro values.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        ' The report rate is looked up once, from row one's currency, date and reporting project.
        ' Rows two and three share the same PD_Val, form date and PD_ProgR and reuse DPrj and
        ' IsoValuta. A missing rate becomes 1, so report amounts then equal the transaction
        ' amounts.
        DPrj = F_TassoRendiconto(StringaValuta(rrcd4.Fields("IdValuta").Value), rrcd4.Fields("DataReport").Value, rrcd4.Fields("idprogettorendiconto").Value)
        If IsNt(DPrj) Then DPrj = 1

        IsoValuta = F_ValutaIso(F_ValutaReport(rrcd4.Fields("idprogettorendiconto").Value))

        ' Report amounts are the normalised local amounts times DPrj; TassoCambio stores the
        ' inverse, e.g. DPrj 0.02 gives 50.
        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * (DPrj)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * (DPrj)
        rrcd4.Fields("IsoValuta").Value = IsoValuta
        If Not IsNt(DPrj) Then rrcd4.Fields("TassoCambio").Value = 1 / (DPrj)
        rrcd4.Fields("Dividi").Value = 1


        ' Update commits row one; AddNew starts a blank record, so every field of row two has to
        ' be set again.
        rrcd4.Update()
        rrcd4.AddNew()


        'seconda Transazione  ####

        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.FRLIddate.Text
        rrcd4.Fields("DataFattura").Value = I_PD_Fondi.FRLIddate.Text
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("Description").Value = I_PD_Fondi.FRLDescription.Text
        rrcd4.Fields("Ref_Nr").Value = ""

        ' Row two: the bank account, booked as a deposit of the received amount with Calc_cambio
        ' as its euro value.
        rrcd4.Fields("idconto").Value = PD_ContoBanca

        rrcd4.Fields("IdGruppo").Value = Funzioni_base.Conto_Collegato(rrcd4.Fields("idconto").Value)

        rrcd4.Fields("DataReport").Value = I_PD_Fondi.FRLIddate.Text
        rrcd4.Fields("IdValuta").Value = PD_Val
        If ValutaIdeale.F_UsaBadge(rrcd4.Fields("idconto").Value) Then
            rrcd4.Fields("Badge").Value = N_Badge
        End If
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        If Not PD_Val = 1001 Then
            rrcd4.Fields("importodepositi").Value = I_PD_Fondi.FRLreceived.Text
        Else
            rrcd4.Fields("importodepositi").Value = 0
        End If
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = Calc_cambio

        rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = Transazione

        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm

        If rrcd4.Fields("europrelievi").Value < 0 Then 'non ammessi importi in entrata in euro se ho i valori inseriti a partitadoppia
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
            rrcd4.Fields("europrelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then 'se valore in entrata, in euro,  trovo  queste due poste
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
            rrcd4.Fields("eurodepositi").Value = 0
        End If

        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
            rrcd4.Fields("importodepositi").Value = 0
        End If

        On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0


        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * (DPrj)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * (DPrj)
        rrcd4.Fields("IsoValuta").Value = IsoValuta
        If Not IsNt(DPrj) Then rrcd4.Fields("TassoCambio").Value = 1 / (DPrj)
        rrcd4.Fields("Dividi").Value = 1

        rrcd4.Update()
        ' A bank charge that is empty or not numeric skips the third row and goes straight to
        ' closing.
        If Not IsNumeric(I_PD_Fondi.FRLBankcharges.Text) Or IsNt(I_PD_Fondi.FRLBankcharges.Text) Then
            GoTo L2
        End If
        'terza transazione bank charges####
        rrcd4.AddNew()


        ' Row three books the charge on the expense account. Its project comes from
        ' Progetto_Collegato rather than the fixed project of the other rows, and only this row
        ' sets IdProgettoAdmin.
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(PD_ContoSpese)
        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.FRLIddate.Text
        rrcd4.Fields("DataFattura").Value = I_PD_Fondi.FRLIddate.Text
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("Description").Value = "Bank service charge for trasfers from H.Q."
        rrcd4.Fields("Ref_Nr").Value = ""

        rrcd4.Fields("idconto").Value = PD_ContoSpese

        rrcd4.Fields("IdGruppo").Value = Funzioni_base.Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = I_PD_Fondi.FRLIddate.Text
        rrcd4.Fields("IdValuta").Value = PD_Val
        rrcd4.Fields("IdProgettoAdmin").Value = PD_Contatto
        If ValutaIdeale.F_UsaBadge(rrcd4.Fields("idconto").Value) Then
            rrcd4.Fields("Badge").Value = N_Badge
        End If
        rrcd4.Fields("Definito").Value = True
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        If Not PD_Val = 1001 Then
            rrcd4.Fields("importodepositi").Value = I_PD_Fondi.FRLBankcharges.Text
        Else
            rrcd4.Fields("importodepositi").Value = 0
        End If
        rrcd4.Fields("importoprelievi").Value = 0
        ' Its euro value is Differenza, so with the example figures the bank and charge rows
        ' together carry the full 20.00 euro withdrawn.
        rrcd4.Fields("eurodepositi").Value = Differenza
        rrcd4.Fields("europrelievi").Value = 0
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = Transazione

        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        rrcd4.Fields("IdSedeCompetenza").Value = PD_SedeCom
        rrcd4.Fields("IdSedeAmm").Value = PD_SedeAmm

        If rrcd4.Fields("europrelievi").Value < 0 Then 'non ammessi importi in entrata in euro se ho i valori inseriti a partitadoppia
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
            rrcd4.Fields("europrelievi").Value = 0
        End If
        If rrcd4.Fields("eurodepositi").Value < 0 Then 'se valore in entrata, in euro,  trovo  queste due poste
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * (-1)
            rrcd4.Fields("eurodepositi").Value = 0
        End If

        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * (-1)
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * (-1)
            rrcd4.Fields("importodepositi").Value = 0
        End If

        On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0


        rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * (DPrj)
        rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * (DPrj)
        rrcd4.Fields("IsoValuta").Value = IsoValuta
        If Not IsNt(DPrj) Then rrcd4.Fields("TassoCambio").Value = 1 / (DPrj)
        rrcd4.Fields("Dividi").Value = 1

        rrcd4.Update()

' Reached after row two or row three is committed, depending on whether a bank charge was entered.
L2:     rrcd4.Close()

        I_PD_Fondi.FRLNumTr.Text = Transazione

        MsgBox(S_InfoRcdNr() & Transazione)

        P_AggiornaLoco(Transazione, Id_SedeGlobale)

        'aggiusta cambio_cancella
L0:
        ' L0 is reached both after a normal post and through Resume from L1.
        On Error Resume Next
        ' CancelUpdate matters on the error path, where an AddNew may still be pending; on the
        ' normal path the recordset is already closed and the resulting error is ignored.
        rrcd4.CancelUpdate()
        Close_rrcd()
        ' This query returns the euro imbalance (deposits minus withdrawals) of this transaction
        ' at this site, counting only rows whose report and transaction dates are after
        ' DataStartElaborazioneCambi. Grouping by the two columns the WHERE already fixes yields
        ' at most one row, and the HAVING drops it when the sum is zero.
        TblOutput = "SELECT "
        TblOutput += " sum(eurodepositi-europrelievi) as differenza,"

        TblOutput += " NumeroTransazione,"
        TblOutput += " idsede"
        TblOutput += " FROM PartitaDoppia "
        TblOutput += " where "
        TblOutput += " ( DataReport >  " & DataStartElaborazioneCambi()
        TblOutput += ") and ("
        TblOutput += " DataTransazione "
        TblOutput += " > " & DataStartElaborazioneCambi()
        TblOutput += " ) "
        TblOutput += " and "
        TblOutput += " ( numerotransazione = " & I_PD_Fondi.FRLNumTr.Text & ")"
        TblOutput += " and "
        TblOutput += " ( idsede = " & Id_SedeGlobale & ")"
        TblOutput += " group BY "
        TblOutput += " NumeroTransazione,"
        TblOutput += " idsede"
        TblOutput += " having"
        TblOutput += " sum(eurodepositi-europrelievi) > 0 "
        TblOutput += " or "
        TblOutput += " sum(eurodepositi-europrelievi) < 0 "
        TblOutput += " ORDER BY "
        TblOutput += " NumeroTransazione,"
        TblOutput += " idsede"

        rrcd10.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset,
                       ADODB.LockTypeEnum.adLockPessimistic)
        Passi = 0
        Passo_attuale = 0
        Dim Numtr As Integer
        Dim idsede As Integer
        Dim differenza1 As Decimal
        ' Assigning Nothing sets the Decimal to 0.
        differenza1 = Nothing
        Do Until rrcd10.EOF

            Numtr = rrcd10.Fields("numerotransazione").Value
            idsede = rrcd10.Fields("idsede").Value
            differenza1 = rrcd10.Fields("Differenza").Value

            ' A null sum skips to E0, bypassing both the open and the Close of rrcd13.
            If IsNt(differenza1) Then GoTo E0

            sql = "select idtransazione, "

            ' A negative sum means withdrawals exceed deposits, so the smallest positive euro
            ' deposit is raised by the gap. Example: net transferred 20.05 against deposits 19.80
            ' and 0.20 gives -0.05, and the 0.20 row becomes 0.25. If no row qualifies, the
            ' imbalance stays.
            If differenza1 < 0 Then


                sql += vbCrLf & " eurodepositi"
                sql += vbCrLf & " from PartitaDoppia "
                sql += vbCrLf & " where "
                sql += vbCrLf & " NumeroTransazione = " & Numtr
                sql += vbCrLf & " and idsede = " & idsede
                sql += vbCrLf & " and eurodepositi > 0 and not eurodepositi is null "
                sql += vbCrLf & " order by eurodepositi "

                rrcd13.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset,
                              ADODB.LockTypeEnum.adLockPessimistic)
                If Not rrcd13.EOF Then
                    rrcd13.MoveFirst()
                    rrcd13.Fields("eurodepositi").Value = rrcd13.Fields("eurodepositi").Value + differenza1 * (-1)
                    rrcd13.Update()
                End If

            Else


                ' A positive sum is added to the smallest non-zero euro withdrawal. Example:
                ' deposits of 20.00 against 19.95 withdrawn give 0.05, and the withdrawal becomes
                ' 20.00.
                sql += vbCrLf & " EuroPrelievi"
                sql += vbCrLf & " from PartitaDoppia "
                sql += vbCrLf & " where "
                sql += vbCrLf & " NumeroTransazione = " & Numtr
                sql += vbCrLf & " and idsede = " & idsede
                sql += vbCrLf & " and europrelievi <> 0 and not europrelievi is null"
                sql += vbCrLf & " order by europrelievi "

                rrcd13.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset,
                              ADODB.LockTypeEnum.adLockPessimistic)
                If Not rrcd13.EOF Then
                    rrcd13.MoveFirst()
                    ' Only the euro column changes here; Darerendiconto and AvereRendiconto on
                    ' that row keep the values computed when it was written.
                    rrcd13.Fields("europrelievi").Value = rrcd13.Fields("europrelievi").Value + differenza1
                    rrcd13.Update()
                End If
            End If

            rrcd13.Close()
E0:
            rrcd10.MoveNext()
        Loop


        Close_rrcd()


        Exit Sub
' Shows the error text and resumes at L0, so the balancing still runs on whatever rows were
' already committed.
L1:     MsgBox(Err.Description)
        Resume L0
    End Sub
End Module
