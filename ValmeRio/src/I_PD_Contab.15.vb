' Posts one compensation transaction for a payee from the I_PD form into the accounting tables. It
' takes a new transaction number and writes a double-entry header row on the payee's account for
' the full gross. It then writes one opposite-side row for each usable grid line and passes the
' number to P_AggiornaLoco and P_AggiornaNrPr. Next it inserts or updates the PercipientiTesta
' header and copies the staged detail and Irpef rows under that header's id. State is shared
' through module-level recordsets and PD_* globals, and most steps run under On Error Resume Next,
' so a failing statement is skipped silently.
Imports ADODB

Module I_PD_Contab
    Public Sub RALgg_percipienti()
        ' Holds the number left by AggiornaProgressivoPrimaNotaBP. It becomes the
        ' numerotransazione of every partitadoppia row written here and the key of the
        ' PercipientiTesta header.
        Dim FUNZ_MsAccessDB As Double
        ' From here on, a failing statement is skipped and the next one runs. An empty contact
        ' query or a bad conversion therefore leaves earlier values in place instead of stopping
        ' the post.
        On Error Resume Next
        Dim Pcnt As Double 'As Pf o PNF
        Dim Ir As Double 'irpef
        Dim Ip As Double 'inps
        Dim Ii As Double 'inail
        Dim Donaz As Double 'Donazione
        Dim Altre As Double 'Altre Trattenute
        Dim ImponibileContabile As Double 'ImponibileContabile
        Dim TrattenutePeriodo As Double 'TrattenutePeriodo
        Dim ImportoTrattato As Double
        Dim ImportoLordoPenetrazione As Double
        Dim ImportoParziale As Decimal
        Dim ImportoPrimario As Decimal
        Dim SommaImportoPenetrazione As Double
        Dim SommaImportoRedistribuito As Double
        Dim ImportoDaRedistribuire As Double
        Dim IdConto1 As Double
        Dim nRecs As Integer
        Dim IdPercipienti As Integer
        Dim DataDiReport As Date

        ' The contribution and deduction amounts stay zero for the whole routine. They are written
        ' as zeros into the PercipientiTesta header further down.
        Ir = 0 : Ip = 0 : Ii = 0 : Pcnt = 0 : Donaz = 0 : Altre = 0


        ' The same gross feeds two variables. ImponibileContabile is the header amount, and
        ' ImportoLordoPenetrazione is the divisor for each grid row's percentage share.
        ImponibileContabile = CDbl(I_PD.RAEmLordo.Text)
        ImportoLordoPenetrazione = CDbl(I_PD.RAEmLordo.Text)

        'cerco il destinatario se dipendente
        TblInput = "select * from contatti where idcontatto = "
        ' The contact id is concatenated into the SQL text, so PD_Contatto must already hold a
        ' numeric id.
        TblInput = TblInput & PD_Contatto
        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrcd0.MoveFirst()
        ' The company name of the contact becomes PD_Collaboratore. If no row matches, MoveFirst
        ' fails and the previous value stays.
        PD_Collaboratore = rrcd0.Fields("nomesocietà").Value
        rrcd0.Close()


        ' A project id above 10000001 decides the site of competence through Sede_progetto. The
        ' next line also falls back to the project's site when PD_SedeCom is still empty.
        If Not IsNt(PD_ProgR) And PD_ProgR > 10000001 Then : PD_SedeCom = Sede_progetto(PD_ProgR) : End If
        If IsNt(PD_SedeCom) Then : PD_SedeCom = Sede_progetto(PD_ProgR) : End If

        TblInput = "Select nomesocietà, TipoAanagrafica from contatti where idcontatto=" & PD_Contatto
        rrcd10.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd10.EOF Then
            ' Field index 1 is the second selected column, TipoAanagrafica.
            PD_TipoAnagrafica = rrcd10.Fields(1).Value
        End If
        rrcd10.Close()

        ' A new progressive number is fetched before any row is written. The value then held in
        ' FUNZ_MsAccessDB is shown on the form and stamped on every row below.
        AggiornaProgressivoPrimaNotaBP(FUNZ_MsAccessDB)
        I_PD.RANrPr.Text = FUNZ_MsAccessDB

        On Error Resume Next
        ''inserisco la parte di testata con conto a debito del collaboratore
        TblOutput = "select * from partitadoppia where idtransazione =0"
        'Aggiorno il Database centrale
        rrcd4.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' Header row on the payee's account (PD_ContoD). Its project is always 10000001, while the
        ' reporting project PD_ProgR goes into idprogettorendiconto.
        rrcd4.AddNew()
        rrcd4.Fields("idsedecompetenza").Value = PD_SedeCom
        rrcd4.Fields("idsedeamm").Value = PD_SedeAmm
        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("dataTransazione").Value = I_PD.RADataPercipienti.Text
        ' The description starts with "Compensi" and the contact text. The document date is
        ' appended with no separator and the invoice number after a space, e.g. "Compensi
        ' X01/02/2024 15".
        rrcd4.Fields("Description").Value = "Compensi " & I_PD.RADcContatti.Text
        If Not IsNt(I_PD.RADataDoc.Text) Then
            rrcd4.Fields("Description").Value = rrcd4.Fields("Description").Value & I_PD.RADataDoc.Text
        End If
        If Not IsNt(I_PD.RANumeroFattura.Text) Then
            rrcd4.Fields("Description").Value = rrcd4.Fields("Description").Value & " " & I_PD.RANumeroFattura.Text
        End If
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idconto").Value = PD_ContoD
        ' Conto_Collegato maps the account to its linked account. The result is stored as
        ' IdGruppo.
        IdConto1 = Conto_Collegato(rrcd4.Fields("idconto").Value)

        rrcd4.Fields("IdGruppo").Value = IdConto1
        rrcd4.Fields("idContatto").Value = PD_Contatto
        If Not IsDBNull(I_PD.RANrPr.Text) Then
            rrcd4.Fields("NrPr").Value = I_PD.RANrPr.Text
        End If
        rrcd4.Fields("DataReport").Value = I_PD.RADataReport.Text
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        ' With "Debito" the header puts the gross in the prelievi columns; any other value puts it
        ' in depositi. The grid rows below use the opposite side, so the transaction balances when
        ' the grid amounts add up to the gross.
        If I_PD.RACombo1.Text = "Debito" Then

            rrcd4.Fields("importoprelievi").Value = ImponibileContabile
            rrcd4.Fields("europrelievi").Value = ImponibileContabile
        Else

            rrcd4.Fields("importodepositi").Value = ImponibileContabile
            rrcd4.Fields("eurodepositi").Value = ImponibileContabile
        End If

        ' These four checks keep each side non-negative by moving a negative amount to the other
        ' side as a positive one. Example: a Debito gross of -150 first sets europrelievi to -150,
        ' then eurodepositi becomes 150 and europrelievi 0.
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
            rrcd4.Fields("europrelievi").Value = 0
        End If

        If rrcd4.Fields("eurodepositi").Value < 0 Then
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


        rrcd4.Fields("IdValuta").Value = PD_Val
        rrcd4.Fields("idsede").Value = ID_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = FUNZ_MsAccessDB
        rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
        rrcd4.Fields("idprogettoadmin").Value = 0
        rrcd4.Fields("DataFattura").Value = I_PD.RADataDoc.Text
        rrcd4.Fields("NumeroFatturaacuisto").Value = I_PD.RANumeroFattura.Text

        rrcd4.Fields("DValuta").Value = 0 : rrcd4.Fields("AValuta").Value = 0
        ' When IdValuta is 1001, the importo columns are overwritten with the normalized euro
        ' columns, so both pairs match.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If

        rrcd4.Fields("DValuta").Value = 0 : rrcd4.Fields("AValuta").Value = 0
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Definito").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        rrcd4.Fields("Dividi").Value = 1
        rrcd4.Update()

        On Error Resume Next

        C_rig = 0
        ' One counter row is written for each grid row, reusing the recordset opened for the
        ' header. The recordset closes only after the loop.
        Do Until C_rig = I_PD.RADataGrid1.Rows.Count
            I_PD.RADataGrid1.Rows(C_rig).Selected = True

            ' Rows whose eurodepositi is empty or not numeric are skipped without writing a row.
            If Not IsNumeric(I_PD.RADataGrid1.Rows(C_rig).Cells("eurodepositi").Value) Or IsNt(I_PD.RADataGrid1.Rows(C_rig).Cells("eurodepositi").Value) Then GoTo Chiudi_1

            If IsNt(I_PD.RADataGrid1.Rows(C_rig).Cells("eurodepositi").Value) Then GoTo ChiudiSenzaUpdate

            ' Share of the row in the gross, in percent. For example, 300 out of a gross of 1200
            ' gives 25.
            ImportoParziale = I_PD.RADataGrid1.Rows(C_rig).Cells("eurodepositi").Value * 100 / ImportoLordoPenetrazione
            rrcd4.AddNew()
            rrcd4.Fields("idsedecompetenza").Value = PD_SedeCom
            rrcd4.Fields("idsedeamm").Value = PD_SedeAmm
            rrcd4.Fields("idprogetto").Value = I_PD.RADataGrid1.Rows(C_rig).Cells("idprogetto").Value
            rrcd4.Fields("dataTransazione").Value = I_PD.RADataPercipienti.Text


            If Not IsNt(I_PD.RADataGrid1.Rows(C_rig).Cells("Description").Value) Then
                rrcd4.Fields("Description").Value = I_PD.RADataGrid1.Rows(C_rig).Cells("Description").Value
            Else
                rrcd4.Fields("Description").Value = "Compensi " & I_PD.RADcContatti.Text
            End If

            rrcd4.Fields("Ref_Nr").Value = I_PD.RADataGrid1.Rows(C_rig).Cells("Ref_Nr").Value

            If Not IsDBNull(I_PD.RANrPr.Text) Then
                rrcd4.Fields("NrPr").Value = I_PD.RANrPr.Text
            End If

            rrcd4.Fields("idconto").Value = I_PD.RADataGrid1.Rows(C_rig).Cells("idconto").Value
            rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
            rrcd4.Fields("idContatto").Value = 0

            ' Accounts for which F_UsaBadge is true carry the payee's badge from F_Badge. Other
            ' accounts keep contact 0.
            If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("idContatto").Value = F_Badge(PD_Contatto)
            rrcd4.Fields("DataReport").Value = I_PD.RADataReport.Text
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = 0
            ' The row amount goes on the side opposite the header: depositi for "Debito", prelievi
            ' otherwise. The sign normalization below then applies as for the header.
            If I_PD.RACombo1.Text = "Debito" Then
                rrcd4.Fields("eurodepositi").Value = I_PD.RADataGrid1.Rows(C_rig).Cells("eurodepositi").Value
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            Else
                rrcd4.Fields("europrelievi").Value = I_PD.RADataGrid1.Rows(C_rig).Cells("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If

            If rrcd4.Fields("europrelievi").Value < 0 Then
                rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * (-1)
                rrcd4.Fields("europrelievi").Value = 0
            End If
            If rrcd4.Fields("eurodepositi").Value < 0 Then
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


            rrcd4.Fields("IdValuta").Value = PD_Val
            rrcd4.Fields("idsede").Value = ID_SedeGlobale
            rrcd4.Fields("numerotransazione").Value = FUNZ_MsAccessDB
            rrcd4.Fields("idprogettorendiconto").Value = PD_ProgR
            rrcd4.Fields("idprogettoadmin").Value = 0
            ' Replaces the zero set on the previous line with the grid row's own admin project.
            rrcd4.Fields("idprogettoadmin").Value = I_PD.RADataGrid1.Rows(C_rig).Cells("idprogettoadmin").Value
            rrcd4.Fields("DataFattura").Value = I_PD.RADataDoc.Text
            rrcd4.Fields("NumeroFatturaacuisto").Value = I_PD.RANumeroFattura.Text

            rrcd4.Fields("DValuta").Value = 0 : rrcd4.Fields("AValuta").Value = 0
            If rrcd4.Fields("IdValuta").Value = 1001 Then
                rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
            End If
            rrcd4.Fields("DValuta").Value = 0 : rrcd4.Fields("AValuta").Value = 0
            rrcd4.Fields("Spunta").Value = 0
            rrcd4.Fields("Definito").Value = 0
            rrcd4.Fields("Correzione").Value = 0
            rrcd4.Fields("ReportLocked").Value = 0
            rrcd4.Fields("EtsLocked").Value = 0
            rrcd4.Fields("Dividi").Value = 1
            rrcd4.Update()
            ' Accumulates the percentage shares of the rows actually written.
            SommaImportoRedistribuito = SommaImportoRedistribuito + CDbl(ImportoParziale)
ChiudiSenzaUpdate:
Chiudi_1:
            I_PD.RADataGrid1.Rows(C_rig).Selected = True
            C_rig = C_rig + 1
        Loop
        rrcd4.Close()


        ' Both calls receive the new transaction number and the local site after all partitadoppia
        ' rows exist.
        P_AggiornaLoco(FUNZ_MsAccessDB, ID_SedeGlobale)

        'aggiorno NrPr nel DB trasferito
        P_AggiornaNrPr(FUNZ_MsAccessDB, ID_SedeGlobale)

        I_PD.RANrTr.Text = FUNZ_MsAccessDB

        ' Only opening the header recordset jumps to Gestione_Errore. The error message is shown,
        ' and Uscire is reached without writing the header or the detail rows.
        On Error GoTo Gestione_Errore
        TblInput = "Select * from PercipientiTesta where NumeroTransazione=" & FUNZ_MsAccessDB & " and idsedelocale = " & ID_SedeGlobale
        rrcd4.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        On Error Resume Next
        ' The header is looked up by transaction number and local site. An existing row is
        ' updated, otherwise a new one is added, so a repeat with the same number does not add a
        ' second header.
        If rrcd4.EOF Then rrcd4.AddNew()

        rrcd4.Fields("Acconti").Value = 0
        rrcd4.Fields("AltreTrattenute").Value = 0
        rrcd4.Fields("ConguaglioIrpef").Value = 0
        rrcd4.Fields("DataPercipienti").Value = I_PD.RADataPercipienti.Text
        rrcd4.Fields("DataFattura").Value = I_PD.RADataDoc.Text
        rrcd4.Fields("NumeroFattura").Value = I_PD.RANumeroFattura.Text
        If IsDate(I_PD.RADataReport.Text) = True Then rrcd4.Fields("DataReport").Value = I_PD.RADataReport.Text
        rrcd4.Fields("Debito_Credito").Value = I_PD.RACombo1.Text
        rrcd4.Fields("Debito_CreditoConguaglio").Value = I_PD.RACombo1.Text
        rrcd4.Fields("DetrazioneIrpef").Value = 0
        rrcd4.Fields("idContatto").Value = PD_Contatto
        rrcd4.Fields("Donazione").Value = Donaz
        rrcd4.Fields("idprogetto").Value = PD_ProgR
        rrcd4.Fields("idsede").Value = PD_SedeCom
        rrcd4.Fields("IdValuta").Value = PD_Val
        rrcd4.Fields("InailDatore").Value = Ii
        ' Both Inail fields take the same value Ii, which is zero here.
        rrcd4.Fields("InailDipendente").Value = Ii
        rrcd4.Fields("InpsDatore").Value = Pcnt
        rrcd4.Fields("InpsDipendente").Value = Ip
        rrcd4.Fields("IrpefLorda").Value = 0
        rrcd4.Fields("NettoInPercipienti").Value = I_PD.RANettPercip.Text
        rrcd4.Fields("IrpefNetta").Value = I_PD.RAIrpef.Text
        rrcd4.Fields("AddRegionale").Value = 0
        rrcd4.Fields("AddComunale").Value = 0
        rrcd4.Fields("ArrPrecedente").Value = 0
        rrcd4.Fields("ArrAttuale").Value = 0
        rrcd4.Fields("idsedeamm").Value = PD_SedeAmm
        If IsNt(rrcd4.Fields("AccontiPagamenti").Value) Then rrcd4.Fields("AccontiPagamenti").Value = 0
        rrcd4.Fields("idsedelocale").Value = ID_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = FUNZ_MsAccessDB
        ' IdPercipienti is read only after Cn_rcd1Update runs on the recordset. If the field is
        ' still null, PD_MemorizzaId stays 0.
        Cn_rcd1Update(rrcd4)
        PD_MemorizzaId = 0
        If Not IsDBNull(rrcd4.Fields("IdPercipienti").Value) Then
            PD_MemorizzaId = rrcd4.Fields("IdPercipienti").Value
        End If
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Definito").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        rrcd4.Fields("Dividi").Value = 1
        rrcd4.Update()
        rrcd4.Close()

        ' Sets a null AccontiPagamenti to 0 in every header row of the table, not only in this
        ' one.
        sql = "update Percipientitesta set AccontiPagamenti=0 where AccontiPagamenti is null "
        EseguiSqlComm(sql)

        ' When IsNt treats the stored id as empty, GiveIdPercipientiT supplies one. That id is
        ' written back into the header matching this transaction number and local site.
        If IsNt(PD_MemorizzaId) Then

            PD_MemorizzaId = GiveIdPercipientiT()

            sql = "update Percipientitesta set IdPercipienti= " & PD_MemorizzaId & " where NumeroTransazione = " & FUNZ_MsAccessDB & " And idsedelocale = " & ID_SedeGlobale
            EseguiSqlComm(sql)
        End If


        ' The report date text is converted to a Date, and StringaData formats it as a literal
        ' inside the SQL below.
        DataDiReport = I_PD.RADataReport.Text
        ' Copies every row of the staging table Tabella_Percipienti, with no filter, into
        ' PercipientiDettaglio. Each row is tagged with the header id and the report date, and
        ' IdProgettoAdmin is set to 0.
        sql = " INSERT INTO PercipientiDettaglio "
        sql = sql & vbCrLf & "            ( IdPercipienti "
        sql = sql & vbCrLf & "            , IdProgetto "
        sql = sql & vbCrLf & "            , IDConto "
        sql = sql & vbCrLf & "            , PercentualeProgetto "
        sql = sql & vbCrLf & "            , ImportoDepositi "
        sql = sql & vbCrLf & "            , ImportoPrelievi "
        sql = sql & vbCrLf & "            , EuroDepositi "
        sql = sql & vbCrLf & "            , EuroPrelievi "
        sql = sql & vbCrLf & "            , AliquotaIrpef "
        sql = sql & vbCrLf & "            , ImpIva "
        sql = sql & vbCrLf & "            , Description "
        sql = sql & vbCrLf & "            , Ref_Nr "
        sql = sql & vbCrLf & "            , DataReport "
        sql = sql & vbCrLf & "            , IDConto1 "
        sql = sql & vbCrLf & "            , IdProgettoAdmin )"
        sql = sql & vbCrLf & " SELECT"
        sql = sql & vbCrLf & "    " & PD_MemorizzaId
        sql = sql & vbCrLf & " , IdProgetto"
        sql = sql & vbCrLf & " , IDConto"
        sql = sql & vbCrLf & " , PercentualeProgetto"
        sql = sql & vbCrLf & " , ImportoDepositi"
        sql = sql & vbCrLf & " , ImportoPrelievi"
        sql = sql & vbCrLf & " , EuroDepositi"
        sql = sql & vbCrLf & " , EuroPrelievi"
        sql = sql & vbCrLf & " , AliquotaIrpef"
        sql = sql & vbCrLf & " , ImpIva "
        sql = sql & vbCrLf & " , Description"
        sql = sql & vbCrLf & " , Ref_Nr"
        sql = sql & vbCrLf & " , " & StringaData(DataDiReport)
        sql = sql & vbCrLf & " , IDConto1"
        sql = sql & vbCrLf & " , 0"
        sql = sql & vbCrLf & " FROM " & Tabella_Percipienti
        cn.Execute(sql)

        ' Copies the Irpef lines from the table named PercipientiIrpef plus NomePc, keeping only
        ' rows with idconto above 0. NumeroTransazione and idsede are written as 0.
        sql = " INSERT INTO PercipientiIrpef "
        sql = sql & vbCrLf & "            ( IdPercipienti "
        sql = sql & vbCrLf & "            , IDConto "
        sql = sql & vbCrLf & "            , ImportoAvere "
        sql = sql & vbCrLf & "            , ImportoDare "
        sql = sql & vbCrLf & "            , NumeroTransazione "
        sql = sql & vbCrLf & "            , idsede) "
        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & "    " & PD_MemorizzaId
        sql = sql & vbCrLf & "            , IDConto "
        sql = sql & vbCrLf & "            , ImportoAvere "
        sql = sql & vbCrLf & "            , ImportoDare "
        sql = sql & vbCrLf & "            , 0 "
        sql = sql & vbCrLf & "            , 0 "
        sql = sql & vbCrLf & " FROM PercipientiIrpef" & NomePc & " where  idconto >0"
        cn.Execute(sql)

        ' These two updates turn null ImportoAvere and ImportoDare into 0 across the whole
        ' PercipientiIrpef table.
        sql = " UPDATE PercipientiIrpef set ImportoAvere = 0 where ImportoAvere IS NULL"
        cn.Execute(sql)

        sql = " UPDATE PercipientiIrpef set ImportoDare = 0 where ImportoDare IS NULL"
        cn.Execute(sql)
Uscire:

        On Error Resume Next
        ' The shared recordsets are closed on both the normal path and the error path.
        Close_rrcd()
        Exit Sub
Gestione_Errore:
        ' Shows the error text, then resumes at Uscire so the recordsets are still closed.
        MsgBox(Err.Description)
        Resume Uscire
    End Sub
End Module
