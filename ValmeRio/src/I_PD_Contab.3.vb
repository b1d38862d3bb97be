' Records one posting as four rows in the partitadoppia table. All four share one newly obtained
' transaction number and the date, description and reference typed on the I_PD form. Rows one and
' four hit the account read for the contact PD_Contatto, row two hits PD_ContoBanca and row three
' hits PD_ContoRicavo; rows one and three carry withdrawals and rows two and four carry deposits,
' with gross in the importo columns and net in the euro columns. The shared recordset rrcd4, the
' connection cn, the PD_ values and Id_SedeGlobale must be set before the call. After the last row
' the recordset is closed, CreaViewes_14.P_AggiornaLoco is given the number, and the user is shown
' it.
Partial Module I_PD_Contab

    Public Sub AggiornaIDP_Lgg()

        On Error GoTo Err_Form
        ' The filter on idtransazione = 0 only opens the table for appending. ADO cursor type 1
        ' (keyset) with lock type 2 (pessimistic) gives an updatable recordset for the AddNew
        ' calls below.
        TblOutput = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(TblOutput, cn, 1, 2)


        Dim nuovonumerotransazione As Double
        ' The number is fetched once, before any row exists, and is reused in all four rows so
        ' that they read as one transaction.
        Call ErrorHandling.AggiornaProgressivoPrimaNota(nuovonumerotransazione)
        I_PD.IDP_NrTr.Text = nuovonumerotransazione

        ' CONTABILIZZAZIONE

        rrcd4.AddNew()

        ' The fund 
        rrcd4.Fields("idprogetto").Value = 10000001

        rrcd4.Fields("DataTransazione").Value = I_PD.IddateIDP.Text
        rrcd4.Fields("Description").Value = I_PD.DescriptionIDP.Text
        rrcd4.Fields("Ref_Nr").Value = I_PD.Ref_NrIDP.Text

        rrcd4.Fields("DataFattura").Value = I_PD.IddateIDP.Text

        rrcd4.Fields("idContatto").Value = 0


        ' la transazione sul piano
        rrcd4.Fields("idContatto").Value = PD_Contatto


        ' The account is looked up from the contact just stored in idContatto, so the contact must
        ' be assigned first. IdGruppo is then derived from idconto, so that order matters too.
        rrcd4.Fields("idconto").Value = Funzioni_leggi_conto_fornitori.IdContoRiLeggi(rrcd4.Fields("idContatto").Value)
        rrcd4.Fields("IdGruppo").Value = Funzioni_base.Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = I_PD.IddateIDP.Text
        rrcd4.Fields("importodepositi").Value = 0
        ' Gross from GrossBirrIDP goes to the importo column and net from NetTransferredIDP to the
        ' euro column. With gross 100 and net 95, this row withdraws 100 and 95.
        rrcd4.Fields("importoprelievi").Value = I_PD.GrossBirrIDP.Text
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = I_PD.NetTransferredIDP.Text
        rrcd4.Fields("IdValuta").Value = PD_Val
        rrcd4.Fields("definito").Value = 0

        rrcd4.Fields("idsede").Value = Id_SedeGlobale


        rrcd4.Fields("numerotransazione").Value = nuovonumerotransazione


        rrcd4.Fields("idProgettoRendiconto").Value = PD_ProgR
        rrcd4.Fields("idsedecompetenza").Value = PD_SedeCom
        rrcd4.Fields("idsedeamm").Value = PD_SedeAmm

        ' From here on, errors still jump to Err_Form. A failing statement stops the procedure
        ' before the next rows.
        On Error GoTo Err_Form

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        ' When the currency is 1001, the importo columns are overwritten by the euro ones, so
        ' gross 100 and net 95 both end up as 95 in this row. Any other currency keeps gross and
        ' net apart.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0

        rrcd4.Fields("Dividi").Value = 1

        ' Each Update writes its row before the next AddNew starts. Nothing in this procedure
        ' undoes rows already written if a later row fails.
        rrcd4.Update()

        ' Creates other entry

        ' create the bank (CR) from Income / Credit (DR)

        rrcd4.AddNew()

        ' The fund 
        rrcd4.Fields("idprogetto").Value = 10000001

        rrcd4.Fields("DataTransazione").Value = I_PD.IddateIDP.Text
        rrcd4.Fields("Description").Value = I_PD.DescriptionIDP.Text
        rrcd4.Fields("Ref_Nr").Value = I_PD.Ref_NrIDP.Text


        rrcd4.Fields("idconto").Value = PD_ContoBanca

        rrcd4.Fields("IdGruppo").Value = Funzioni_base.Conto_Collegato(rrcd4.Fields("idconto").Value)

        rrcd4.Fields("DataReport").Value = I_PD.IddateIDP.Text

        ' per prima : verifica se utilizzare il contatto

        rrcd4.Fields("DataFattura").Value = I_PD.IddateIDP.Text

        rrcd4.Fields("idContatto").Value = 0

        ' The contact goes on the bank row only when F_UsaContatto says the bank account uses one;
        ' otherwise idContatto stays 0.
        If F_UsaContatto(PD_ContoBanca) = True Then
            rrcd4.Fields("idContatto").Value = PD_Contatto
        End If

        ' The badge check runs after the contact check and clears idContatto, so a row whose
        ' account uses badges keeps only the badge, never both.
        If F_UsaBadge(PD_ContoBanca) = True Then
            rrcd4.Fields("Badge").Value = F_Badge(PD_Contatto)
            rrcd4.Fields("idContatto").Value = 0
        End If

        rrcd4.Fields("IdValuta").Value = PD_Val
        rrcd4.Fields("definito").Value = 0

        ' This row mirrors the first with deposits instead of withdrawals. With gross 100 and net
        ' 95, rows one and two offset each other in both column pairs.
        rrcd4.Fields("importodepositi").Value = I_PD.GrossBirrIDP.Text
        rrcd4.Fields("importoprelievi").Value = 0

        rrcd4.Fields("eurodepositi").Value = I_PD.NetTransferredIDP.Text
        rrcd4.Fields("europrelievi").Value = 0

        rrcd4.Fields("idsede").Value = Id_SedeGlobale

        rrcd4.Fields("numerotransazione").Value = nuovonumerotransazione


        rrcd4.Fields("idProgettoRendiconto").Value = PD_ProgR
        rrcd4.Fields("idsedecompetenza").Value = PD_SedeCom
        rrcd4.Fields("idsedeamm").Value = PD_SedeAmm

        On Error GoTo Err_Form

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0

        rrcd4.Fields("Dividi").Value = 1
        rrcd4.Update()

        ' OTHER RECORD ACTUAL BALANCE  

        rrcd4.AddNew()

        ' The fund 
        rrcd4.Fields("idprogetto").Value = 10000001


        rrcd4.Fields("DataTransazione").Value = I_PD.IddateIDP.Text
        rrcd4.Fields("Description").Value = I_PD.DescriptionIDP.Text
        rrcd4.Fields("Ref_Nr").Value = I_PD.Ref_NrIDP.Text

        rrcd4.Fields("DataReport").Value = I_PD.IddateIDP.Text

        rrcd4.Fields("DataFattura").Value = I_PD.IddateIDP.Text

        ' contropartita 

        rrcd4.Fields("idconto").Value = PD_ContoRicavo
        rrcd4.Fields("IdGruppo").Value = Funzioni_base.Conto_Collegato(rrcd4.Fields("idconto").Value)

        rrcd4.Fields("idContatto").Value = 0
        If F_UsaContatto(PD_ContoRicavo) = True Then
            rrcd4.Fields("idContatto").Value = PD_Contatto
        End If

        If F_UsaBadge(PD_ContoRicavo) = True Then
            rrcd4.Fields("Badge").Value = F_Badge(PD_Contatto)
            rrcd4.Fields("idContatto").Value = 0
        End If


        ' The third row withdraws from PD_ContoRicavo the same amounts the bank row deposits. The
        ' contact and badge rules are the same as on the bank row, but they are checked against
        ' PD_ContoRicavo.
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = I_PD.GrossBirrIDP.Text

        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("europrelievi").Value = I_PD.NetTransferredIDP.Text


        rrcd4.Fields("IdValuta").Value = PD_Val
        rrcd4.Fields("definito").Value = 0

        rrcd4.Fields("idsede").Value = Id_SedeGlobale

        rrcd4.Fields("numerotransazione").Value = nuovonumerotransazione


        rrcd4.Fields("idProgettoRendiconto").Value = PD_ProgR
        rrcd4.Fields("idsedecompetenza").Value = PD_SedeCom
        rrcd4.Fields("idsedeamm").Value = PD_SedeAmm

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0

        rrcd4.Fields("Dividi").Value = 1

        rrcd4.Update()

        ' CONTABILIZZAZIONE

        rrcd4.AddNew()

        ' The fund 
        rrcd4.Fields("idprogetto").Value = 10000001

        rrcd4.Fields("DataTransazione").Value = I_PD.IddateIDP.Text
        rrcd4.Fields("Description").Value = I_PD.DescriptionIDP.Text
        rrcd4.Fields("Ref_Nr").Value = I_PD.Ref_NrIDP.Text

        rrcd4.Fields("DataFattura").Value = I_PD.IddateIDP.Text


        ' la transazione sul piano
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("idContatto").Value = PD_Contatto


        ' As in the first row, the account is re-read from PD_Contatto, so this deposit lands on
        ' the same account that the first row withdrew from.
        rrcd4.Fields("idconto").Value = Funzioni_leggi_conto_fornitori.IdContoRiLeggi(rrcd4.Fields("idContatto").Value)
        rrcd4.Fields("IdGruppo").Value = Funzioni_base.Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = I_PD.IddateIDP.Text

        rrcd4.Fields("IdValuta").Value = PD_Val
        rrcd4.Fields("definito").Value = 0

        ' The gross deposit is kept only when PD_ValCr is not 1001. With PD_ValCr 1001, a PD_Val
        ' other than 1001, gross 100 and net 95, this gives importodepositi 0 and eurodepositi 95.
        ' When PD_Val itself is 1001, the check below replaces importodepositi with the net
        ' anyway, so PD_ValCr then has no effect.
        If PD_ValCr <> 1001 Then
            rrcd4.Fields("importodepositi").Value = I_PD.GrossBirrIDP.Text
        Else
            rrcd4.Fields("importodepositi").Value = 0
        End If

        rrcd4.Fields("importoprelievi").Value = 0

        rrcd4.Fields("eurodepositi").Value = I_PD.NetTransferredIDP.Text
        rrcd4.Fields("europrelievi").Value = 0

        rrcd4.Fields("idsede").Value = Id_SedeGlobale

        rrcd4.Fields("numerotransazione").Value = nuovonumerotransazione


        rrcd4.Fields("idProgettoRendiconto").Value = PD_ProgR
        rrcd4.Fields("idsedecompetenza").Value = PD_SedeCom
        rrcd4.Fields("idsedeamm").Value = PD_SedeAmm

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0

        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0

        rrcd4.Fields("Dividi").Value = 1

        rrcd4.Update()


        ' The recordset is closed before P_AggiornaLoco runs, so all four rows have already passed
        ' through Update when it receives the transaction number and the site id.
        rrcd4.Close()

        CreaViewes_14.P_AggiornaLoco(nuovonumerotransazione, Id_SedeGlobale)

        ' The new number is appended to the text from S_InfoRcdNr.
        MsgBox(S_InfoRcdNr() & nuovonumerotransazione)
Exitp:
        ' Exitp is reached on success and, through Resume, after an error, so Close_rrcd runs on
        ' either path.
        Call Close_rrcd()
        Exit Sub
Err_Form:
        ' The error text is shown before cleanup. Rows already passed to Update are not touched
        ' here; only a row still pending is cancelled.
        MsgBox(Err.Description)
        ' A row left pending would keep rrcd4 open, and the next posting from opening it.
        If rrcd4.State <> ADODB.ObjectStateEnum.adStateClosed AndAlso rrcd4.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
        Resume Exitp

    End Sub


End Module
