' Records a payment as one double-entry transaction and links it back to the payee records for
' PD_MemorizzaId. RARegistraPagamento reads the gross, net and Irpef amounts from the I_PD form
' and takes a new transaction number. Through rrcd4 it adds three partitadoppia rows that share
' that number: the gross on PD_ContoD, the net on PD_ContoBanca and the Irpef amount on
' PD_ArrIrpef, with the gross on the opposite side from the other two. It then runs the follow-up
' updaters for that number. Through rrcd1 it stamps the number on the PercipientiIrpef row and
' writes the PercipientiTestaPagamento row. Module-level values such as PD_Val, PD_ProgR,
' PD_SedeCom and Id_SedeGlobale are read throughout, so they must be filled before the call.
Imports ADODB
Partial Module I_PD_Contab
    Public Sub RARegistraPagamento()
        'Registro il Pagamento

        On Error GoTo errore_encountered
        ' Starts at 0. The value it holds after AggiornaProgressivoPrimaNotaBP is shown in
        ' RANrPrPag and written into all three rows and both payee tables, which is what ties them
        ' together.
        Dim NumeroTransazione As Double
        ' The three amounts are read before the number is taken and any row is written, so an
        ' empty or non-numeric one stops the whole payment.
        Dim Lordo As Double = CDbl(I_PD.RAEmLordo.Text)
        Dim Netto As Double = CDbl(I_PD.RANettoPagato.Text)
        Dim Irpef As Double = CDbl(I_PD.RAIrpef.Text)
        ErrorHandling.AggiornaProgressivoPrimaNotaBP(NumeroTransazione)
        I_PD.RANrPrPag.Text = NumeroTransazione

        On Error GoTo errore_encountered

        ' The filter only gives a recordset to append to with AddNew. The same open recordset
        ' takes all three rows and is closed only after the third Update.
        TblOutput = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd4.AddNew()


        rrcd4.Fields("idsedecompetenza").Value = PD_SedeCom
        rrcd4.Fields("idsedeamm").Value = PD_SedeAmm
        rrcd4.Fields("idprogetto").Value = 10000001


        rrcd4.Fields("dataTransazione").Value = I_PD.RADataPag.Text
        rrcd4.Fields("dataReport").Value = I_PD.RADataPag.Text
        rrcd4.Fields("DataFattura").Value = I_PD.RADataDoc.Text

        Dim Descrizio As String
        ' The date is appended with no space before it, and the whole text is then cut to 60
        ' characters. With a 55-character contact, "Pag.to " plus the contact is already 62
        ' characters, so the date and invoice number are lost.
        Descrizio = "Pag.to " & I_PD.RADcContatti.Text
        If Not IsNt(I_PD.RADataDoc.Text) Then
            Descrizio = Descrizio & I_PD.RADataDoc.Text
        End If
        If Not IsNt(I_PD.RANumeroFattura.Text) Then
            Descrizio = Descrizio & " " & I_PD.RANumeroFattura.Text
        End If
        Descrizio = Left(Descrizio, 60)

        rrcd4.Fields("Description").Value = Descrizio
        rrcd4.Fields("Ref_Nr").Value = ""

        rrcd4.Fields("idconto").Value = PD_ContoD
        Dim ContoCollegato As Double
        ' IdGruppo is derived from the row's own account through Conto_Collegato. It is recomputed
        ' for each row because each row posts to a different account.
        ContoCollegato = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("IdGruppo").Value = ContoCollegato


        ' Only this first row carries the contact; the bank and Irpef rows write 0.
        rrcd4.Fields("idContatto").Value = PD_Contatto
        If Not IsNt(I_PD.RANrPr.Text) Then rrcd4.Fields("NrPr").Value = I_PD.RANrPr.Text

        ' Both sides are zeroed first, so the side not chosen below holds 0 and the sign checks
        ' compare numbers.
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0

        Dim Cambio As Decimal
        ' The Double is converted to Decimal here, and the same Cambio goes into both the importo
        ' and euro columns.
        Cambio = Lordo
        ' With "Debito" the gross goes to deposits here, while the net and Irpef rows go to
        ' withdrawals. Any other combo text reverses all three. Example: gross 1000, net 800,
        ' Irpef 200 gives 1000 on one side and 800 + 200 on the other. The code does not check
        ' that the gross equals net plus Irpef.
        If I_PD.RACombo1.Text = "Debito" Then
            rrcd4.Fields("importodepositi").Value = Cambio
            rrcd4.Fields("eurodepositi").Value = Cambio
        Else
            rrcd4.Fields("importoprelievi").Value = Cambio
            rrcd4.Fields("europrelievi").Value = Cambio
        End If

        ' A negative amount is moved to the other side as a positive. Example: gross -50 with
        ' "Debito" leaves eurodepositi at -50. The second check then sets europrelievi to 50 and
        ' eurodepositi to 0. A value flipped by the first check is positive, so the second check
        ' leaves it alone.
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


        rrcd4.Fields("IdValuta").Value = PD_Val
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = NumeroTransazione

        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        rrcd4.Fields("idprogettoadmin").Value = 0
        ' partitadoppia has no column of this name, so this write fails: it is skipped, as it
        ' always was.
        On Error Resume Next
        rrcd4.Fields("NumeroFatturaacuisto").Value = I_PD.RANumeroFattura.Text
        On Error GoTo errore_encountered

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        ' For IdValuta 1001, the importo columns are taken from the euro columns after the sign
        ' flips.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        ' All three rows get the same flags: everything 0 except Dividi, which is 1.
        rrcd4.Fields("Definito").Value = 0
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        rrcd4.Fields("Dividi").Value = 1


        ' This saves the gross row before the next AddNew. A later error does not remove it here.
        rrcd4.Update()


        ' This is the bank row, carrying the net amount on the side opposite the gross.
        rrcd4.AddNew()

        rrcd4.Fields("idsedecompetenza").Value = PD_SedeCom
        rrcd4.Fields("idsedeamm").Value = PD_SedeAmm
        rrcd4.Fields("idprogetto").Value = 10000001


        rrcd4.Fields("dataTransazione").Value = I_PD.RADataPag.Text
        rrcd4.Fields("dataReport").Value = I_PD.RADataPag.Text
        rrcd4.Fields("DataFattura").Value = I_PD.RADataDoc.Text


        rrcd4.Fields("Description").Value = Descrizio
        rrcd4.Fields("Ref_Nr").Value = ""

        rrcd4.Fields("idconto").Value = PD_ContoBanca
        ContoCollegato = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("IdGruppo").Value = ContoCollegato


        rrcd4.Fields("idContatto").Value = 0
        If Not IsNt(I_PD.RANrPr.Text) Then rrcd4.Fields("NrPr").Value = I_PD.RANrPr.Text

        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0


        ' Netto comes from the value parsed at the start, not from re-reading the form.
        Cambio = Netto
        If I_PD.RACombo1.Text = "Debito" Then
            rrcd4.Fields("importoprelievi").Value = Cambio
            rrcd4.Fields("europrelievi").Value = Cambio
        Else
            rrcd4.Fields("importodepositi").Value = Cambio
            rrcd4.Fields("eurodepositi").Value = Cambio
        End If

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


        rrcd4.Fields("IdValuta").Value = PD_Val
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = NumeroTransazione

        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        rrcd4.Fields("idprogettoadmin").Value = 0
        On Error Resume Next
        rrcd4.Fields("NumeroFatturaacuisto").Value = I_PD.RANumeroFattura.Text
        On Error GoTo errore_encountered

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Definito").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        rrcd4.Fields("Dividi").Value = 1


        rrcd4.Update()

        rrcd4.AddNew()

        rrcd4.Fields("idsedecompetenza").Value = PD_SedeCom
        rrcd4.Fields("idsedeamm").Value = PD_SedeAmm
        rrcd4.Fields("idprogetto").Value = 10000001


        rrcd4.Fields("dataTransazione").Value = I_PD.RADataPag.Text
        rrcd4.Fields("dataReport").Value = I_PD.RADataPag.Text
        rrcd4.Fields("DataFattura").Value = I_PD.RADataDoc.Text


        ' Built the same way as Descrizio, with the "R.Fisc " prefix and the same 60-character
        ' cut.
        Dim DescRit As String
        DescRit = "R.Fisc " & I_PD.RADcContatti.Text
        If Not IsNt(I_PD.RADataDoc.Text) Then
            DescRit = DescRit & I_PD.RADataDoc.Text
        End If
        If Not IsNt(I_PD.RANumeroFattura.Text) Then
            DescRit = DescRit & " " & I_PD.RANumeroFattura.Text
        End If
        DescRit = Left(DescRit, 60)

        rrcd4.Fields("Description").Value = DescRit
        rrcd4.Fields("Ref_Nr").Value = ""

        ' This is the Irpef row, on the same side as the bank row.
        rrcd4.Fields("idconto").Value = PD_ArrIrpef
        ContoCollegato = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("IdGruppo").Value = ContoCollegato


        rrcd4.Fields("idContatto").Value = 0
        If Not IsNt(I_PD.RANrPr.Text) Then rrcd4.Fields("NrPr").Value = I_PD.RANrPr.Text

        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0


        Cambio = Irpef
        If I_PD.RACombo1.Text = "Debito" Then
            rrcd4.Fields("importoprelievi").Value = Cambio
            rrcd4.Fields("europrelievi").Value = Cambio
        Else
            rrcd4.Fields("importodepositi").Value = Cambio
            rrcd4.Fields("eurodepositi").Value = Cambio
        End If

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


        rrcd4.Fields("IdValuta").Value = PD_Val
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = NumeroTransazione

        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        rrcd4.Fields("idprogettoadmin").Value = 0
        On Error Resume Next
        rrcd4.Fields("NumeroFatturaacuisto").Value = I_PD.RANumeroFattura.Text
        On Error GoTo errore_encountered

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Definito").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        rrcd4.Fields("Dividi").Value = 1

        rrcd4.Update()
        ' Closed only after the third Update, so the calls below run with all three rows saved.
        rrcd4.Close()

        ' These three calls take the transaction number and site of the rows just written, so they
        ' must follow the inserts.
        CreaViewes_14.P_AggiornaLoco(NumeroTransazione, Id_SedeGlobale)
        P_AggiornaNrPr(NumeroTransazione, Id_SedeGlobale)


        Call AggiornaScadenziari(NumeroTransazione, Id_SedeGlobale, False)

        ' PD_MemorizzaId is concatenated into the SQL. If no row matches, nothing is changed and
        ' no error is raised.
        TblInput = "Select * from PercipientiIrpef where IdPercipienti=" & PD_MemorizzaId
        With rrcd1
            .Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not .EOF Then
                .Fields("NumeroTransazione").Value = NumeroTransazione
                .Fields("idsede").Value = Id_SedeGlobale
                .Update()
            End If
            .Close()
        End With


        ' Works as an upsert: it adds a row when none exists. Otherwise it overwrites the first
        ' matching row, so a repeated payment replaces the earlier header.
        sql = "Select * From PercipientiTestaPagamento where IdPercipienti=" & PD_MemorizzaId
        With rrcd1
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If .EOF Then .AddNew()
            .Fields("IdPercipienti").Value = PD_MemorizzaId
            .Fields("IDConto").Value = PD_ContoBanca
            .Fields("IDgruppo").Value = Conto_Collegato(PD_ContoBanca)
            .Fields("ImportoPrelievi").Value = 0
            ' The net text is parsed again here. Only EuroPrelievi gets it, and ImportoPrelievi
            ' stays 0. Unlike the partitadoppia rows, Ref_Nr comes from RARef_Nr and DataReport
            ' from RADataReport.
            .Fields("EuroPrelievi").Value = CDbl(I_PD.RANettoPagato.Text)
            .Fields("Description").Value = Descrizio
            .Fields("Ref_Nr").Value = I_PD.RARef_Nr.Text
            .Fields("DataReport").Value = I_PD.RADataReport.Text
            .Fields("numerotransazione").Value = NumeroTransazione
            .Fields("Idsede").Value = Id_SedeGlobale
            .Fields("idValuta").Value = PD_Val
            .Fields("idprogettorendiconto").Value = PD_ProgR
            .Fields("Datapagamento").Value = I_PD.RADataPag.Text
            .Fields("IdSedeAmm").Value = PD_SedeAmm
            .Update()
            .Close()
        End With
        ' Keeps the success path from falling into the handler.
        Exit Sub
' Shows the error text, cancels only the row still being edited and closes whichever recordset is
' open. Rows already saved by Update, the taken number and RANrPrPag stay as they are, and nothing
' is retried.
errore_encountered:
        MsgBox(Err.Description)
        ' State is a bit mask, so openness is tested with And. This lets an error raised before
        ' either recordset was opened, such as a bad amount, skip the close.
        If (rrcd4.State And ObjectStateEnum.adStateOpen) <> 0 Then
            If rrcd4.EditMode <> EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
            rrcd4.Close()
        End If
        If (rrcd1.State And ObjectStateEnum.adStateOpen) <> 0 Then
            If rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
    End Sub
End Module
