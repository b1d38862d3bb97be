' Saves a pay slip entered on the form into the database through ADODB recordsets on the shared
' connection cn. Registra checks the form and the selected codes, then runs the salary
' registration and writes the slip header (BusteTesta) and its detail line (BusteDettaglio). Only
' when that write reported no error does it register the payment and write its row in
' busteTestaPagamento. The procedures share module-level state: the recordsets rrcd4 and rrcd14,
' the query string TblInput, selected codes such as Id_Busta, C_valuta and Cd_Progetto, and the
' flags Errore and Errore_Dati that tell how the save ended.
Imports ADODB
Imports System.Data.OleDb
Imports System.Data.SqlClient
Partial Friend Class GestioneBustePagaLocoCorrezione_14
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Upserts the header and detail rows of slip Id_Busta: each table is opened on that id with a
    ''' keyset cursor and pessimistic lock, a row is added when none exists, and its fields are
    ''' filled from the form.
    ''' </summary>
    Private Sub AggiornaTabelleBuste()
        On Error GoTo Errore_Agg_Buste

        ' Id_Busta is concatenated into the SQL text, so it must hold a numeric id.
        TblInput = "Select * from BusteTesta where idbusta =" & Id_Busta
        With rrcd4
            .Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' Until the header update, this replaces the handler above: failed field assignments
            ' are skipped silently. Errors from the query, open and the updates reach Errore_Agg_Buste.
            On Error Resume Next
            If .EOF Then
                .AddNew()
                .Fields("idbusta").Value = Id_Busta
            End If

            ' Fields are first set to 0 and some are overwritten below from text boxes; because
            ' failed assignments are skipped, a value that cannot be stored leaves the 0 in place,
            ' e.g. if Oneri0.Text cannot be stored, Oneri0 stays 0.
            .Fields("Acconti").Value = 0
            .Fields("AltreTrattenute").Value = 0
            .Fields("ConguaglioIrpef").Value = 0
            .Fields("databusta").Value = databusta.Text
            If IsDate(datareport.Text) Then
                .Fields("datareport").Value = datareport.Text
            End If
            .Fields("Debito_Credito").Value = Combo1.Text
            .Fields("Debito_CreditoConguaglio").Value = "Debito"
            .Fields("DetrazioneIrpef").Value = 0
            .Fields("idContatto").Value = C_Contatto
            .Fields("Donazione").Value = 0
            .Fields("idprogetto").Value = Cd_Progetto
            .Fields("idsede").Value = C_SedeCompetenza
            .Fields("idsedelocale").Value = Sede_Passaggio
            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Fields("IdValuta").Value = C_valuta
            .Fields("InailDatore").Value = 0
            .Fields("InailDipendente").Value = 0
            .Fields("InpsDatore").Value = 0
            .Fields("InpsDipendente").Value = 0
            .Fields("AddRegionale").Value = 0
            .Fields("AddComunale").Value = 0
            .Fields("IrpefLorda").Value = 0
            .Fields("IrpefNetta").Value = 0
            ' Without customisation both IrpefLorda and IrpefNetta take the IrpefLorda text box
            ' value; with customisation both stay 0 and the Oneri and OneriOng fields come from
            ' their text boxes.
            If C_Personalizza = False Then .Fields("IrpefLorda").Value = IrpefLorda.Text
            If C_Personalizza = False Then .Fields("IrpefNetta").Value = IrpefLorda.Text

            If C_Personalizza = True Then
                .Fields("IrpefLorda").Value = 0
                .Fields("InailDipendente").Value = 0
                .Fields("InpsDipendente").Value = 0
                .Fields("AddRegionale").Value = 0
                .Fields("AddComunale").Value = 0
                .Fields("IrpefNetta").Value = 0
                .Fields("Oneri0").Value = 0
                .Fields("Oneri1").Value = 0
                .Fields("Oneri2").Value = 0
                .Fields("Oneri3").Value = 0
                .Fields("Oneri4").Value = 0
                .Fields("Oneri0").Value = Oneri0.Text
                .Fields("Oneri1").Value = Oneri1.Text
                .Fields("Oneri2").Value = Oneri2.Text
                .Fields("Oneri3").Value = Oneri3.Text
                .Fields("Oneri4").Value = Oneri4.Text
                .Fields("OneriOng0").Value = OneriOng0.Text
                .Fields("OneriOng1").Value = OneriOng1.Text
                .Fields("OneriOng2").Value = OneriOng2.Text
                .Fields("OneriOng3").Value = OneriOng3.Text
                .Fields("OneriOng4").Value = OneriOng4.Text
            End If
            .Fields("EmolumentoNetto").Value = EmolumentoNetto.Text
            .Fields("NettoInBusta").Value = EmolumentoNetto.Text

            .Fields("ArrPrecedente").Value = 0
            .Fields("ArrAttuale").Value = 0
            ' AccontiPagamenti gets the total of advances, or 0 when IsNt is true for
            ' TotaleAcconti.Text.
            If IsNt(TotaleAcconti.Text) = False Then
                .Fields("AccontiPagamenti").Value = TotaleAcconti.Text
            Else
                .Fields("AccontiPagamenti").Value = 0
            End If
            .Fields("numerotransazione").Value = NumeroTransazione.Text
            ' From here any error goes to Errore_Agg_Buste, so a failed header update sets Errore.
            On Error GoTo Errore_Agg_Buste
            Cn_rcd1Update(rrcd4)
            .Close()
        End With

        TblInput = "select * from BusteDettaglio where idbusta = " & Id_Busta
        rrcd14.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd14.EOF Then
            rrcd14.AddNew()
            rrcd14.Fields("IdBusta").Value = Id_Busta
        End If
        rrcd14.Fields("datareport").Value = datareport.Text
        ' Description keeps at most the first 60 characters of CampoDes, e.g. a 75-character text
        ' is cut to 60.
        rrcd14.Fields("Description").Value = Mid(CampoDes.Text, 1, 60)
        rrcd14.Fields("idconto").Value = Cd_conto
        rrcd14.Fields("IdProgettoAdmin").Value = C_Fornitore
        ' idconto1 is derived from the idconto just assigned, so Cd_conto decides both.
        rrcd14.Fields("idconto1").Value = Conto_Collegato(rrcd14.Fields("idconto").Value)
        rrcd14.Fields("idprogetto").Value = Cd_Progetto
        ' A C_valuta above 1001 puts the amount in importodepositi, otherwise in eurodepositi; the
        ' other column of the pair is set to 0.
        If C_valuta > 1001 Then
            rrcd14.Fields("importodepositi").Value = eurodepositi.Text
            rrcd14.Fields("importoprelievi").Value = 0
        Else
            rrcd14.Fields("eurodepositi").Value = eurodepositi.Text
            rrcd14.Fields("europrelievi").Value = 0
        End If
        rrcd14.Fields("percentualeprogetto").Value = 100
        rrcd14.Fields("Ref_nr").Value = Ref_nr.Text
        Cn_rcd1Update(rrcd14)
        rrcd14.Close()
        Close_rrcd()
        Exit Sub
' The handler shows the error, sets Errore for Registra, and resumes at the statement after the
' failing one, so the remaining steps of this procedure still run.
Errore_Agg_Buste:
        MsgBox(Err.Description)
        Errore = True
        Resume Next

    End Sub
    ''' <summary>
    ''' Updates the row with id Id_Pagamento when IsNt is false for it, otherwise appends a row
    ''' carrying the transaction number and local site. Nothing is written when IsNt is true for
    ''' N_Pagamento.Text or Acconti.Text. There is no error handler here, so errors pass to the
    ''' caller.
    ''' </summary>
    Private Sub AggiornaTabellaPagamento()
        If IsNt(N_Pagamento.Text) = True Then Exit Sub
        If IsNt(Acconti.Text) = True Then Exit Sub

        If IsNt(Id_Pagamento) = False Then
            TblInput = "select * from busteTestaPagamento where id = " & Id_Pagamento
            rrcd14.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Else
            TblInput = "select * from busteTestaPagamento"
            rrcd14.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            With rrcd14
                .AddNew()
                .Fields("numerotransazione").Value = N_Pagamento.Text
                .Fields("idsedelocale").Value = Sede_Passaggio_Pagamento
            End With
        End If
        With rrcd14
            .Fields("idsede").Value = C_SedeCompetenza
            .Fields("IdSedeAmm").Value = C_SedeAmmPag
            .Fields("datareport").Value = DataReportPag.Text
            .Fields("Ref_nr").Value = Ref_nr.Text
            .Fields("IdBusta").Value = Id_Busta
            .Fields("idconto").Value = C_contoCp
            .Fields("IdGruppo").Value = Conto_Collegato(C_contoCp)
            .Fields("Description").Value = DescrizionePagamento.Text
            ' The slip's C_valuta picks the columns: above 1001 the amount goes to importoprelievi
            ' and europrelievi takes Cambio of the amount as Decimal at the slip's datareport
            ' date; otherwise the amount goes straight to europrelievi.
            If C_valuta > 1001 Then
                .Fields("importoprelievi").Value = Acconti.Text
                .Fields("europrelievi").Value = Cambio(TextValuta, CDec(Acconti.Text), datareport.Text)
            Else
                .Fields("europrelievi").Value = Acconti.Text
                .Fields("importoprelievi").Value = 0
            End If
            .Fields("IdValuta").Value = C_valutaPagamento
            .Fields("idprogettorendiconto").Value = Cd_Progetto
            .Fields("DataPagamento").Value = DataPagamento.Text
        End With
        ' The row is saved with rrcd14.Update directly rather than through Cn_rcd1Update.
        rrcd14.Update()
        rrcd14.Close()

    End Sub

    ''' <summary>
    ''' Checks the form, then runs the save steps in order; afterwards Errore_Dati is true when a
    ''' check stopped it and Errore when the slip tables failed.
    ''' </summary>
    Private Sub Registra()

        Errore_Dati = False
        Errore = False

        ' Combo1 must read exactly "Debito" or "Credito"; the value is stored as Debito_Credito.
        If Combo1.Text <> "Debito" And Combo1.Text <> "Credito" Then
            MsgBox(S_DebitoCredito)
            Errore_Dati = True
            Exit Sub
        End If

        ' An advance amount needs a payment account C_contoCp and, checked below, a payment
        ' currency; both checks exit without a message.
        If IsNt(Acconti.Text) = False And IsNt(C_contoCp) = True Then
            Errore_Dati = True
            Exit Sub
        End If
        If IsDate(databusta.Text) = False Then
            MsgBox(S_WrongDate)
            databusta.Focus()
            Errore_Dati = True
            Exit Sub
        End If


        ' A missing contact, site, currency or Irpef code jumps to Manca_Dato, which shows
        ' S_NonCompleto.
        If IsNt(C_Contatto) = True Or IsNt(C_SedeCompetenza) = True Or IsNt(C_valuta) = True Or IsNt(C_Irpef) = True Then
            Errore_Dati = True
            GoTo Manca_Dato
        End If
        If IsNt(Acconti.Text) = False And IsNt(C_valutaPagamento) = True Then
            Errore_Dati = True
            Exit Sub
        End If

        If IsNt(C_Contatto) = False Then
            Variabile_passaggio = C_Contatto
            ' Both account ids for the contact are read through Variabile_passaggio.
            C_Conto = IdContoRiLeggi(Variabile_passaggio)
            c_conto1 = IdContoRiLeggi_1(Variabile_passaggio)
        Else
            GoTo Manca_Dato
        End If
        If IsNt(Cd_Progetto) = True Then
            GoTo Manca_Dato
        End If
        If IsNt(C_Irpef) = True Then
            GoTo Manca_Dato
        End If


        ' The payment steps run only if AggiornaTabelleBuste left Errore false.
        RegistraStipendi()
        AggiornaTabelleBuste()
        If Errore = True Then Exit Sub
        RegistraPagamento()
        AggiornaTabellaPagamento()
        ' Id_Pagamento is cleared once the payment row has been written.
        Id_Pagamento = 0
        totale_busta()


        ' Errors raised by Ridimensiona are ignored.
        On Error Resume Next

        Ridimensiona()

Esci_Registra:
        Exit Sub
Manca_Dato:
        MsgBox(S_NonCompleto)
        Errore_Dati = True
        Exit Sub

        Errore_Dati = True
        Resume Esci_Registra

    End Sub
End Class
