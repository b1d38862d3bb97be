' Saves a pay slip entered on this form to the database, after first checking its input. Registra
' checks the debit/credit choice, the date and the required codes, and sets Errore_Dati when
' something is missing. If all is present it calls RegistraStipendi, AggiornaTabelleBuste,
' SalvaRigaAcquisto and SalvaRigaPagamento in that order. AggiornaTabelleBuste writes the
' BusteTesta header, keyed by transaction number and local site, and stamps it with a new slip id.
' It then uses that id to add one BusteDettaglio line and up to two busteTestaPagamento rows, one
' for the payment and one for the advance.
Imports ADODB
Imports System
Imports System.Windows.Forms

Partial Friend Class GestioneBustePagaLoco_14
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The detail and payment rows all carry Id_Busta, which exists only after the header is saved,
    ''' so the header must be written first.
    ''' </summary>
    Private Sub AggiornaTabelleBuste()
        Dim t As Recordset
        Dim rrc As Recordset

        ' With no transaction number there is no key to find or create the header, so nothing is
        ' written at all.
        If IsNothing.IsNt(NumeroTransazione.Text) Then Return
        ' CDbl turns non-numeric text into an error here, before On Error Resume Next takes effect
        ' below.
        ModuliUniversali.TblInput = "Select * from BusteTesta where numerotransazione=" & CDbl(NumeroTransazione.Text) & " and idsedelocale = " & Identificasede.Id_SedeGlobale

        ' t is only another name for rrcd4, which is why the save below is done through rrcd4.
        t = rrcd4

        t.Open(ModuliUniversali.TblInput, ModuliUniversali.cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic) ' apro il db per la ricerca

        ' From here to the end of the method, any statement that fails, such as a field given text
        ' it can't convert, is skipped and execution goes on.
        On Error Resume Next
        ' If a header already exists for this number and site, it is edited rather than
        ' duplicated, so saving again overwrites the earlier values.
        If t.EOF Then
            t.AddNew()
        End If
        ' Every amount column is reset before the form values are written, so figures from an
        ' earlier save of the same header can't linger.
        t.Fields("Acconti").Value = 0
        t.Fields("AltreTrattenute").Value = 0
        t.Fields("ConguaglioIrpef").Value = 0
        t.Fields("databusta").Value = Databusta.Text
        If IsDate(DataReport.Text) Then
            t.Fields("DataReport").Value = DataReport.Text
        End If
        t.Fields("Debito_Credito").Value = Combo1.Text

        t.Fields("Debito_CreditoConguaglio").Value = "Debito"
        t.Fields("DetrazioneIrpef").Value = 0
        t.Fields("idContatto").Value = C_Contatto
        t.Fields("Donazione").Value = 0
        t.Fields("idprogetto").Value = Cd_Progetto
        t.Fields("idsede").Value = C_SedeCompetenza
        t.Fields("idsedelocale").Value = Identificasede.Id_SedeGlobale
        t.Fields("IdValuta").Value = C_Valuta
        t.Fields("InailDatore").Value = 0
        t.Fields("InailDipendente").Value = 0
        t.Fields("InpsDatore").Value = 0
        t.Fields("InpsDipendente").Value = 0
        t.Fields("AddRegionale").Value = 0
        t.Fields("AddComunale").Value = 0
        t.Fields("IrpefLorda").Value = 0
        t.Fields("IrpefNetta").Value = 0

        ' Without C_Personalizza, both gross and net Irpef take the IrpefLorda box. With it, the
        ' withholdings stay at zero and the ten Oneri columns come from their boxes.
        If Not C_Personalizza Then
            t.Fields("IrpefLorda").Value = IrpefLorda.Text
            t.Fields("IrpefNetta").Value = IrpefLorda.Text

        Else

            t.Fields("IrpefLorda").Value = 0
            t.Fields("InailDipendente").Value = 0
            t.Fields("InpsDipendente").Value = 0
            t.Fields("AddRegionale").Value = 0
            t.Fields("AddComunale").Value = 0
            t.Fields("IrpefNetta").Value = 0

            ' Zeroing before copying means that if a box's value fails to convert and the
            ' assignment is skipped, the column keeps 0 rather than an old value.
            t.Fields("Oneri0").Value = 0
            t.Fields("Oneri1").Value = 0
            t.Fields("Oneri2").Value = 0
            t.Fields("Oneri3").Value = 0
            t.Fields("Oneri4").Value = 0

            t.Fields("OneriOng0").Value = 0
            t.Fields("OneriOng1").Value = 0
            t.Fields("OneriOng2").Value = 0
            t.Fields("OneriOng3").Value = 0
            t.Fields("OneriOng4").Value = 0

            t.Fields("Oneri0").Value = Oneri0.Text
            t.Fields("Oneri1").Value = Oneri1.Text
            t.Fields("Oneri2").Value = Oneri2.Text
            t.Fields("Oneri3").Value = Oneri3.Text
            t.Fields("Oneri4").Value = Oneri4.Text

            t.Fields("OneriOng0").Value = OneriOng0.Text
            t.Fields("OneriOng1").Value = OneriOng1.Text
            t.Fields("OneriOng2").Value = OneriOng2.Text
            t.Fields("OneriOng3").Value = OneriOng3.Text
            t.Fields("OneriOng4").Value = OneriOng4.Text
        End If
        t.Fields("NettoInBusta").Value = EmolumentoNetto.Text

        t.Fields("IdSedeAmm").Value = C_SedeAmm

        t.Fields("ArrPrecedente").Value = 0
        t.Fields("ArrAttuale").Value = 0


        t.Fields("AccontiPagamenti").Value = 0

        ' AccontiPagamenti is the sum of Acconti and Advance. For example, Acconti "100" and
        ' Advance "50" give 100 and then 150, while an empty Acconti with Advance "50" gives 0 +
        ' 50.
        If Not IsNothing.IsNt(Acconti.Text) Then
            t.Fields("AccontiPagamenti").Value = CDbl(Acconti.Text) + 0
        Else
            t.Fields("AccontiPagamenti").Value = 0
        End If

        If Not IsNothing.IsNt(Advance.Text) Then
            t.Fields("AccontiPagamenti").Value = t.Fields("AccontiPagamenti").Value + Advance.Text + 0
        Else

        End If

        t.Fields("numerotransazione").Value = NumeroTransazione.Text
        Cn_rcd1Update(rrcd4)
        t.Close()
        t = Nothing
        ' This runs on the whole table, not just this header, turning any null AccontiPagamenti
        ' into 0.
        sql = "update bustetesta set AccontiPagamenti=0 where AccontiPagamenti is null "

        EseguiSqlComm(sql)


        ' The new id is written to every header row with this transaction number and site. It is
        ' then reused as IdBusta for the detail and payment rows.
        Id_Busta = GiveIdBusteT()
        sql = "update bustetesta set idbusta= " & Id_Busta & " where NumeroTransazione = " & CDbl(NumeroTransazione.Text) & " And idsedelocale = " & Identificasede.Id_SedeGlobale

        EseguiSqlComm(sql)


        TblInput = "Select * from BusteDettaglio"


        ' The table is opened only so that a new row can be appended.
        rrcd14.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


        rrcd14.AddNew()

        rrcd14.Fields("DataReport").Value = DataReport.Text
        ' Descriptions are capped at 60 characters, so a 75-character text keeps only its first
        ' 60.
        If Len(CampoDes.Text) < 61 Then
            rrcd14.Fields("Description").Value = CampoDes.Text
        Else
            rrcd14.Fields("Description").Value = Mid$(CampoDes.Text, 1, 60)
        End If
        rrcd14.Fields("IdBusta").Value = Id_Busta
        rrcd14.Fields("idconto").Value = Cd_conto


        rrcd14.Fields("IdProgettoAdmin").Value = C_Fornitore
        ' contropartita 29/10/2011
        rrcd14.Fields("idconto1").Value = Conto_Collegato(rrcd14.Fields("idconto").Value)
        rrcd14.Fields("idprogetto").Value = Cd_Progetto



        ' Currency codes above 1001 store the amount in the importo columns and convert it into
        ' the euro columns with Cambio at the report date. Other codes write the amount straight
        ' into the euro columns.
        If C_Valuta > 1001 Then

            rrcd14.Fields("importodepositi").Value = Eurodepositi.Text
            rrcd14.Fields("importoprelievi").Value = 0

            rrcd14.Fields("eurodepositi").Value = Cambio(DcValuta.Text, rrcd14.Fields("importodepositi").Value, DataReport.Text)
            rrcd14.Fields("europrelievi").Value = Cambio(DcValuta.Text, rrcd14.Fields("importoprelievi").Value, DataReport.Text)

        Else


            rrcd14.Fields("eurodepositi").Value = Eurodepositi.Text
            rrcd14.Fields("europrelievi").Value = 0
        End If
        rrcd14.Fields("percentualeprogetto").Value = 100
        rrcd14.Fields("Ref_Nr").Value = Ref_Nr.Text

        Cn_rcd1Update(rrcd14)
        Close_rrcd()

        ' This branch is empty only when the payment number, Advance and Acconti are all blank. In
        ' that case no payment rows are added.
        If IsNothing.IsNt(N_Pagamento.Text) And IsNothing.IsNt(Advance.Text) And IsNothing.IsNt(Acconti.Text) And IsNothing.IsNt(Advance.Text) Then
        Else
            ' A payment row needs both a payment number and an Acconti amount. Either one on its
            ' own produces no row.
            If Not IsNothing.IsNt(N_Pagamento.Text) And Not IsNothing.IsNt(Acconti.Text) Then

                TblInput = "Select * from busteTestaPagamento "
                rrcd14.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                rrc = rrcd14

                rrc.AddNew()

                rrc.Fields("DataReport").Value = DataReport.Text
                rrc.Fields("Ref_Nr").Value = Ref_Nr.Text
                rrc.Fields("IdBusta").Value = Id_Busta

                ' conto collegato 29/10/2011
                rrc.Fields("idconto").Value = C_contoCp
                ' The group comes from the account linked to C_contoCp.
                rrc.Fields("IdGruppo").Value = Conto_Collegato(rrc.Fields("idconto").Value)

                ' The "Pag. " prefix takes 5 of the 60 characters. A 58-character description
                ' becomes 63 characters and is cut back to 60.
                If Len("Pag. " & CampoDes.Text) < 61 Then
                    rrc.Fields("Description").Value = "Pag. " & CampoDes.Text
                Else
                    rrc.Fields("Description").Value = Mid$("Pag. " & CampoDes.Text, 1, 60)
                End If


                ' Payments are stored as withdrawals (prelievi), whereas the detail line above
                ' stores its amount as a deposit.
                If C_Valuta > 1001 Then

                    rrc.Fields("importoprelievi").Value = Acconti.Text
                    rrc.Fields("importodepositi").Value = 0

                    rrc.Fields("eurodepositi").Value = Cambio(DcValuta.Text, rrc.Fields("importodepositi").Value, DataReport.Text)
                    rrc.Fields("europrelievi").Value = Cambio(DcValuta.Text, rrc.Fields("importoprelievi").Value, DataReport.Text)

                Else


                    rrc.Fields("europrelievi").Value = Acconti.Text
                    rrc.Fields("importoprelievi").Value = 0
                End If


                rrc.Fields("IdValuta").Value = C_Valuta
                rrc.Fields("idprogettorendiconto").Value = Cd_Progetto
                rrc.Fields("numerotransazione").Value = N_Pagamento.Text
                rrc.Fields("idsedelocale").Value = Identificasede.Id_SedeGlobale
                rrc.Fields("IdSedeAmm").Value = C_SedeAmm
                rrc.Fields("idsede").Value = C_SedeCompetenza
                rrc.Fields("DataPagamento").Value = Databusta.Text

                ' Clearing rrc drops only the alias; rrcd14 still holds the new row that is saved
                ' next.
                rrc = Nothing

                Cn_rcd1Update(rrcd14)

            End If

            ' Called before rrcd14 is opened again for the advance row.
            Close_rrcd()

            ' Without an advance the method ends here, so the test that follows is always true
            ' when it is reached.
            If IsNothing.IsNt(Advance.Text) = True Then
                Exit Sub
            End If

            If Not IsNothing.IsNt(Advance.Text) Then

                TblInput = "select * from busteTestaPagamento "
                rrcd14.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                rrc = rrcd14

                rrc.AddNew()

                rrc.Fields("DataReport").Value = DataReport.Text
                rrc.Fields("Ref_Nr").Value = Ref_Nr.Text
                rrc.Fields("IdBusta").Value = Id_Busta

                ' The advance row takes its account from F_AnticipiEspatriati and its number from
                ' N_Advance, not from the payment fields.
                rrc.Fields("idconto").Value = F_AnticipiEspatriati()
                rrc.Fields("IdGruppo").Value = Conto_Collegato(rrc.Fields("idconto").Value)

                If Len("Advance " & CampoDes.Text) < 61 Then
                    rrc.Fields("Description").Value = "Advance " & CampoDes.Text
                Else
                    rrc.Fields("Description").Value = Mid$("Advance " & CampoDes.Text, 1, 60)
                End If


                If C_Valuta > 1001 Then

                    rrc.Fields("importoprelievi").Value = Advance.Text
                    rrc.Fields("importodepositi").Value = 0

                    rrc.Fields("eurodepositi").Value = Cambio(DcValuta.Text, rrc.Fields("importodepositi").Value, DataReport.Text)
                    rrc.Fields("europrelievi").Value = Cambio(DcValuta.Text, rrc.Fields("importoprelievi").Value, DataReport.Text)

                Else


                    rrc.Fields("europrelievi").Value = Advance.Text
                    rrc.Fields("importoprelievi").Value = 0
                End If

                rrc.Fields("IdValuta").Value = C_Valuta
                rrc.Fields("idprogettorendiconto").Value = Cd_Progetto
                rrc.Fields("numerotransazione").Value = N_Advance.Text

                rrc.Fields("idsedelocale").Value = Identificasede.Id_SedeGlobale
                rrc.Fields("IdSedeAmm").Value = C_SedeAmm
                rrc.Fields("idsede").Value = C_SedeCompetenza
                rrc.Fields("DataPagamento").Value = Databusta.Text

                rrc = Nothing

                Cn_rcd1Update(rrcd14)


                Close_rrcd()


            End If

        End If

    End Sub

    ''' <summary>
    ''' Validates the form, then runs the save steps. Errore_Dati is left True whenever the slip was
    ''' not saved, so callers can check it.
    ''' </summary>
    Private Sub Registra()

        ' Both flags are cleared at the start so an error from an earlier attempt doesn't carry
        ' over.
        Errore_Dati = False
        ApriDbSede.Errore = False

        If Combo1.Text <> "Debito" And Combo1.Text <> "Credito" Then

            MsgBox(S_DebitoCredito)

            Errore_Dati = True

            Exit Sub
        End If

        ' Acconti without a counter account fails silently, with no message, unlike the other
        ' checks.
        If Not IsNothing.IsNt(Acconti.Text) And IsNothing.IsNt(C_contoCp) Then
            Errore_Dati = True
            Exit Sub
        End If

        If IsDate(Databusta.Text) = False Then
            MsgBox(S_WrongDate)
            Databusta.Focus()
            Errore_Dati = True

            Exit Sub
        End If



        ' A missing contact, competence site or currency all lead to the same generic
        ' incomplete-data message.
        If IsNothing.IsNt(C_Contatto) = True Or IsNothing.IsNt(C_SedeCompetenza) = True Or IsNothing.IsNt(C_Valuta) = True Then
            Errore_Dati = True

            GoTo AvvisoErrore
        End If

        ' An Irpef amount is accepted only when an Irpef code is also set.
        If IsNothing.IsNt(C_Irpef) = True And Not IsNothing.IsNt(IrpefLorda.Text) Then
            Errore_Dati = True

            GoTo AvvisoErrore
        End If

        ' The contact's accounts are loaded into C_Conto and c_conto1 before any save step runs.
        If Not IsNothing.IsNt(C_Contatto) Then
            Variabile_passaggio = C_Contatto
            C_Conto = IdContoRiLeggi(Variabile_passaggio)
            c_conto1 = IdContoRiLeggi_1(Variabile_passaggio)
        Else
            GoTo AvvisoErrore
        End If

        ' Without a project nothing is saved, and control falls through to the incomplete-data
        ' message.
        If Not IsNothing.IsNt(Cd_Progetto) Then

            ' The stipend records, the header, detail and payment tables, the purchase row and the
            ' payment row are saved in this order.
            RegistraStipendi()

            AggiornaTabelleBuste()

            ' salvo la riga di acquisto
            SalvaRigaAcquisto()

            ' salvo la riga di pagamento
            SalvaRigaPagamento()
            Exit Sub
        End If
' Reached by the GoTo jumps above or when the project code is missing.
AvvisoErrore:

        MsgBox(S_NonCompleto)
        Errore_Dati = True

    End Sub

End Class
