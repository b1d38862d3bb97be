' Resets the pay-slip (BP) and percipienti (RA) entry screens of the I_PD form, along with the
' module-level PD_ and BP variables behind them, and prepares this computer's work tables.
' BPAzzera and RAAzzera clear a whole entry, while the _dettaglio routines clear only the detail
' line. RAAzzera ends by calling RAAzzera_dettaglio. BPCaricaIrpefTemp rebuilds a per-computer
' IRPEF table with eight zeroed rows. ViewTabPage10 turns the ids held in the PD_ variables into
' display texts, so those ids must be set before it runs.
Partial Module I_PD_Adj
    ''' <summary>
    ''' Clears the whole pay-slip entry. It resets the module state, empties the eight IRPEF account
    ''' boxes, and writes zeros in the comma-decimal form "0,00" into the amount boxes.
    ''' </summary>
    Public Sub BPAzzera()
        ' RAAzzera sets PD_Val to the same 1001, so both screens start from one value.
        PD_Val = 1001
        BPMemorizzaId = 0
        BPErrore_Dati = False
        PD_Contatto = 0
        BP_idBustaDett = 0

        'variabili irpef
        PD_IPDC_Irpef0 = 0
        PD_IPDC_Irpef1 = 0
        PD_IPDC_Irpef2 = 0
        PD_IPDC_Irpef3 = 0
        PD_IPDC_Irpef4 = 0
        PD_IPDC_Irpef5 = 0
        PD_IPDC_Irpef6 = 0
        PD_IPDC_Irpef7 = 0

        'campi visualizzazione  
        I_PD.BPCombo1.Text = "Debito"

        I_PD.BPDCIrpef0.Text = ""
        I_PD.BPDCIrpef1.Text = ""
        I_PD.BPDCIrpef2.Text = ""
        I_PD.BPDCIrpef3.Text = ""
        I_PD.BPDCIrpef4.Text = ""
        I_PD.BPDCIrpef5.Text = ""
        I_PD.BPDCIrpef6.Text = ""
        I_PD.BPDCIrpef7.Text = ""

        I_PD.BPIrpefNetta.Text = "0,00"
        I_PD.BPImpIrpef7.Text = "0,00"
        I_PD.BPImpIrpef6.Text = "0,00"
        I_PD.BPImpIrpef5.Text = "0,00"
        I_PD.BPImpIrpef4.Text = "0,00"
        I_PD.BPImpIrpef3.Text = "0,00"
        I_PD.BPImpIrpef2.Text = "0,00"
        I_PD.BPImpIrpef1.Text = "0,00"
        I_PD.BPImpIrpef0.Text = "0,00"

        I_PD.BP_NrTr.Text = ""
        I_PD.BPDcContatto.Text = ""
        I_PD.BPImponibileInps.Text = "0,00"
        I_PD.BPImponibileInail.Text = "0,00"
        I_PD.BPInailTotale.Text = "0,00"
        I_PD.BPArrAttuale.Text = "0,00"
        I_PD.BPArrPrecedente.Text = "0,00"
        I_PD.BPDCBItem.Text = ""
        I_PD.BPDcProgetto.Text = ""
        I_PD.BPComboSede.Text = ""
        I_PD.BPNrPr.Text = ""
        I_PD.BPCombo4.Text = "Euro"

        I_PD.BPInpsDipendente.Text = "0"
        I_PD.BPInpsTotale.Text = "0,00"

        I_PD.BPAltriFondiDatore.Text = "0,00"
        I_PD.BPAltriFondiDipendente.Text = "0"
        I_PD.BPTotaleAltriFondi.Text = "0,00"

        I_PD.BPInpsTotale.Text = "0"

        I_PD.BPInailDipendente.Text = "0"
        I_PD.BPInpsDatore.Text = "0"
        I_PD.BPInailDatore.Text = "0"
        I_PD.BPInailTotale.Text = "0"

        I_PD.BPIrpefNetta.Text = "0,00"
        I_PD.BPAccontiInB.Text = "0"
        I_PD.BPAltreTratt.Text = "0"
        I_PD.BPNettoBusta.Text = "0"
        I_PD.BPEmolumentoNetto.Text = "0"
        ' BPEmolumentolordo is the only box in these checks that is not overwritten just above. A
        ' numeric gross amount already typed therefore survives the reset. Only text that
        ' IsNumeric rejects, such as "abc" or "", becomes "0,00".
        If IsNumeric(I_PD.BPEmolumentolordo.Text) = False Then
            I_PD.BPEmolumentolordo.Text = "0,00"
        End If
        If IsNumeric(I_PD.BPInpsDipendente.Text) = False Then
            I_PD.BPInpsDipendente.Text = "0,00"
        End If
        If IsNumeric(I_PD.BPInailDipendente.Text) = False Then
            I_PD.BPInailDipendente.Text = "0,00"
        End If
        If IsNumeric(I_PD.BPInpsDatore.Text) = False Then
            I_PD.BPInpsDatore.Text = "0,00"
        End If
        If IsNumeric(I_PD.BPInailDatore.Text) = False Then
            I_PD.BPInailDatore.Text = "0,00"
        End If
        If IsNumeric(I_PD.BPIrpefNetta.Text) = False Then
            I_PD.BPIrpefNetta.Text = "0,00"
        End If
        If IsNumeric(I_PD.BPAccontiInB.Text) = False Then
            I_PD.BPAccontiInB.Text = "0,00"
        End If
        If IsNumeric(I_PD.BPAltreTratt.Text) = False Then
            I_PD.BPAltreTratt.Text = "0,00"
        End If
        I_PD.TotaleInps.Text = "0,00"
        I_PD.TotaleInail.Text = "0,00"

    End Sub

    ''' <summary>
    ''' Clears only the current detail line and leaves the contact and the IRPEF accounts untouched.
    ''' PD_Descrizione restarts as "Emol. " because ViewTabPage10 appends the contact and the
    ''' pay-slip date to it, giving "Emol.  &lt;contact&gt; &lt;date&gt;".
    ''' </summary>
    Public Sub BPAzzera_dettaglio()
        BP_idBustaDett = 0
        PD_ContoCp = 0
        PD_Descrizione = "Emol. "
        I_PD.BPEurodepositi.Text = ""
        I_PD.BPRef_Nr.Text = ""
        I_PD.BPDCBItem.Text = ""
        I_PD.BPDcDescr.Text = ""

    End Sub

    ''' <summary>
    ''' Zeroes the IRPEF account ids and amounts, then recreates the work table for the IRPEF
    ''' calculation. Because of On Error Resume Next, each later step still runs if an earlier one
    ''' fails.
    ''' </summary>
    Public Sub BPCaricaIrpefTemp()

        'carica dati precedenti
        On Error Resume Next

        'variabili irpef
        PD_IPDC_Irpef0 = 0
        PD_IPDC_Irpef1 = 0
        PD_IPDC_Irpef2 = 0
        PD_IPDC_Irpef3 = 0
        PD_IPDC_Irpef4 = 0
        PD_IPDC_Irpef5 = 0
        PD_IPDC_Irpef6 = 0
        PD_IPDC_Irpef7 = 0

        ' Each description box is refreshed from an id that was just set to 0, so it shows
        ' whatever CaricaValore returns for id 0.
        I_PD.BPDCIrpef0.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_IPDC_Irpef0)
        I_PD.BPDCIrpef1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_IPDC_Irpef1)
        I_PD.BPDCIrpef2.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_IPDC_Irpef2)
        I_PD.BPDCIrpef3.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_IPDC_Irpef3)
        I_PD.BPDCIrpef4.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_IPDC_Irpef4)
        I_PD.BPDCIrpef5.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_IPDC_Irpef5)
        I_PD.BPDCIrpef6.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_IPDC_Irpef6)
        I_PD.BPDCIrpef7.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_IPDC_Irpef7)

        I_PD.BPIrpefNetta.Text = "0,00"
        I_PD.BPImpIrpef7.Text = "0,00"
        I_PD.BPImpIrpef6.Text = "0,00"
        I_PD.BPImpIrpef5.Text = "0,00"
        I_PD.BPImpIrpef4.Text = "0,00"
        I_PD.BPImpIrpef3.Text = "0,00"
        I_PD.BPImpIrpef2.Text = "0,00"
        I_PD.BPImpIrpef1.Text = "0,00"
        I_PD.BPImpIrpef0.Text = "0,00"


        '-------------------------------------------------------------------------------------
        'crea tabelle x calcolo irpef
        'creo tabella x calcolo valori precedenti
        On Error Resume Next
        ' Runs before rrcd1 is opened further down.
        Close_rrcd()

        ' The table name carries NomePc, so each computer gets its own copy. Dropping it first
        ' lets the CREATE below run on every call, and a failing DROP on a missing table is
        ' skipped under On Error Resume Next.
        sql = "drop TABLE BustePagaIrpef" & NomePc
        EseguiSqlComm(sql)

        sql = "CREATE TABLE BustePagaIrpef" & NomePc
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " IdAutonumber int NOT NULL IDENTITY (1, 1),"
        sql = sql & vbCrLf & " idbusta int NULL ,"
        ' The NOT NULL defaults mean the account id and both amounts are never NULL in this table.
        sql = sql & vbCrLf & " idConto int not NULL default 0," 'conto calcolo
        sql = sql & vbCrLf & " ImportoDare decimal(18,2) not NULL default 0,"
        sql = sql & vbCrLf & " ImportoAvere decimal(18,2) not NULL default 0,"
        sql = sql & vbCrLf & " Comodoautonumbersede int  NULL,"
        sql = sql & vbCrLf & " idsedelocale int  NULL "
        sql = sql & vbCrLf & " ) "

        EseguiSqlComm(sql)
        i = -1
        With rrcd1
            ' Rows are written through the recordset with AddNew and Update. That needs an
            ' updatable cursor, which is why it opens with a keyset cursor and pessimistic
            ' locking.
            .Open("select * FROM BustePagaIrpef" & NomePc, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' Writes eight rows, indices 0 to 7, matching the slots PD_IPDC_Irpef0 to
            ' PD_IPDC_Irpef7. Every field starts at 0.
            For i = 0 To 7
                .AddNew()
                .Fields("IdBusta").Value = 0
                .Fields("idconto").Value = 0
                .Fields("ImportoDare").Value = 0
                .Fields("ImportoAvere").Value = 0
                .Fields("ComodoAutoNumberSede").Value = 0 'autonumber sede
                .Fields("idsedelocale").Value = 0
                .Update()
            Next
            .Close()
        End With

    End Sub


    ''' <summary>
    ''' Fills the tab's lookup texts from PD_ProgR, PD_SedeCom, PD_SedeAmm, PD_Contatto, PD_ContoCp
    ''' and the eight IRPEF ids. Each text comes from CaricaValore, which is given a table, a
    ''' display expression, a key column and an id.
    ''' </summary>
    Public Sub ViewTabPage10()
        'tab per irpef e altri dettagli non inseriti nel tab emolumento
        On Error Resume Next

        I_PD.BPDcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
        I_PD.BPComboSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
        I_PD.BPComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
        I_PD.BPDcContatto.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", PD_Contatto)

        I_PD.BPDCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoCp)

        'variabili irpef
        I_PD.BPDCIrpef0.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_IPDC_Irpef0)
        I_PD.BPDCIrpef1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_IPDC_Irpef1)
        I_PD.BPDCIrpef2.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_IPDC_Irpef2)
        I_PD.BPDCIrpef3.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_IPDC_Irpef3)
        I_PD.BPDCIrpef4.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_IPDC_Irpef4)
        I_PD.BPDCIrpef5.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_IPDC_Irpef5)
        I_PD.BPDCIrpef6.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_IPDC_Irpef6)
        I_PD.BPDCIrpef7.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_IPDC_Irpef7)

        ' This text is replaced two lines below unless the description build fails.
        I_PD.BPDcDescr.Text = "Emolumento"
        On Error Resume Next
        ' The new text is appended to the current value, so it grows on each call.
        ' BPAzzera_dettaglio must have reset PD_Descrizione to "Emol. " first. The contact text
        ' comes from BPDcContatto, which was refreshed above.
        PD_Descrizione = PD_Descrizione & " " & I_PD.BPDcContatto.Text & " " & I_PD.BPDatabusta.Text
        I_PD.BPDcDescr.Text = PD_Descrizione

        ' Shows the value returned by F_lastPn in LastNrPn.
        I_PD.LastNrPn.Text = F_lastPn()

    End Sub


    ''' <summary>
    ''' Clears the RA screen and empties this computer's PercipientiTesta and detail tables. It then
    ''' replaces NULL amounts with 0 in the PercipientiIrpef and PercipientiTesta tables and ends by
    ''' clearing the detail line.
    ''' </summary>
    Public Sub RAAzzera()
        On Error Resume Next
        Close_rrcd()

        PD_Val = 1001
        PD_IdPerDett = 0
        PD_ArrIrpef = 0
        PD_Errore_Dati = False
        PD_MemorizzaId = 0
        PD_ContoSpese = 0
        PD_ArrIrpef = 0

        I_PD.RACombo1.Text = "Debito"
        PD_Contatto = 0

        I_PD.RAIrpef.Text = FormatNumber(0, 2)
        I_PD.RAAlIrpef.Text = "0,00"
        I_PD.RADcRitenuta.Text = ""
        I_PD.RADcContatti.Text = ""
        I_PD.RADcBItem.Text = ""
        I_PD.RADcProgetto.Text = ""
        I_PD.RADcSede.Text = ""
        I_PD.RADcValute.Text = "Euro"
        I_PD.RANettPercip.Text = "0,00"
        I_PD.RANrTr.Text = ""
        I_PD.RANrPrPag.Text = ""
        I_PD.RANumeroFattura.Text = ""
        I_PD.RAEmLordo.Text = "0,00"


        ' The per-computer detail table name is kept in Tabella_Percipienti and used by the delete
        ' just below.
        Tabella_Percipienti = "Percipientidettaglio" & NomePc
        ' DELETE keeps the table structure, unlike the drop-and-create in BPCaricaIrpefTemp.
        EseguiSqlComm("delete from PercipientiTesta" & NomePc)
        EseguiSqlComm("delete from " & Tabella_Percipienti)

        ' These tables have no NomePc suffix, so the updates reach rows of every computer.
        ' Afterwards the listed amount columns hold no NULLs.
        sql = " UPDATE PercipientiIrpef set ImportoAvere = 0 where ImportoAvere IS NULL"
        cn.Execute(sql)

        sql = " UPDATE PercipientiIrpef set ImportoDare = 0 where ImportoDare IS NULL"
        cn.Execute(sql)

        sql = " UPDATE PercipientiIrpef set ImportoAvere = 0 where ImportoAvere IS NULL"
        cn.Execute(sql)

        sql = " UPDATE PercipientiTesta set NettoInPercipienti = 0 where NettoInPercipienti   IS NULL"
        cn.Execute(sql)

        sql = " UPDATE PercipientiTesta set AccontiPagamenti = 0 WHERE AccontiPagamenti IS NULL"
        cn.Execute(sql)
        RAAzzera_dettaglio()
    End Sub

    ''' <summary>
    ''' Resets only the RA detail line and is called last by RAAzzera. RAImporto is left empty
    ''' rather than "0,00", and RACheck1 goes back to Unchecked.
    ''' </summary>
    Public Sub RAAzzera_dettaglio()
        PD_IdPerDett = 0
        PD_ContoSpese = 0
        PD_Descrizione = ""
        I_PD.RAImporto.Text = ""
        I_PD.RAAlIrpef.Text = "0,00"
        I_PD.RARef_Nr.Text = ""
        I_PD.RADcBItem.Text = ""
        I_PD.RADescription.Text = ""
        I_PD.RACheck1.CheckState = CheckState.Unchecked

    End Sub

End Module
