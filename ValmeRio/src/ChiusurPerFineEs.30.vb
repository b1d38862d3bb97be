' Closes out a project's open balances into the double-entry journal. Source rows for the account
' `F_ProgettiDebiti_V_Ong` with currency above 1001 are read from the `NomeTabellaCPO` table. Each
' row yields two transaction numbers in `partitadoppia`. The first reverses the row's account
' against the transitory account. The second reverses the transitory account against the
' `F_ProgettiCreditiOng` account, so the amount moves from the source account to the credit
' account and the transitory account nets to zero. Each pair of numbers is saved in
' `partitadoppiaCollegate`, and the whole number range is then passed to `P_AggiornaLocoSerie` and
' reported.
Partial Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets `errore` and returns early if the inputs fail validation. It shares the recordsets
    ''' `rrcd0`, `rrcd1` and `rrcd4`, the connection `cn` and the `iii` counter with the rest of the
    ''' form. It reloads the closing list through `CaricaChiusureCPONEW` on both the empty path and
    ''' the success path.
    ''' </summary>
    Private Sub Aggiorna_CCreditiDebitiCPO()
        ' Callers can read `errore` after the call; it becomes True only on the validation exits
        ' below, not when there are no source rows.
        errore = False

        ' Validation fails only when both project and site are empty; either one alone is enough
        ' to continue.
        If IsNt(C_Progetto) And IsNt(C_Sede) Then
            errore = True
            MsgBox(S_SelProj)
            Exit Sub
        End If

        ' A blank or unparsable end date stops the run before any query is opened, and focus
        ' returns to the field for correction.
        If IsNt(DataFine.Text) Or Not IsDate(DataFine.Text) Then
            errore = True
            MsgBox(S_WrongDate)
            DataFine.Focus()
            Exit Sub
        End If
        ' Both bounds come from `DataTransazione`, so `ControllaDate` checks a single day; its
        ' month and year outputs are not used later in this method.
        Dim DD As Date = DataTransazione.Text
        Dim DF As Date = DataTransazione.Text
        Dim IdMese As Double
        Dim Idanno As Double
        If ControllaDate(DD, DF, IdMese, Idanno) = False Then
            errore = True
            DataFine.Focus()
            Exit Sub
        End If

        ' With no debit account or no credit account there is nothing to post, so the method
        ' leaves silently without setting `errore`.
        If IsNt(F_ProgettiCreditiOng) Or IsNt(F_ProgettiDebiti_V_Ong) Then Exit Sub
        ProgressBar1.Visible = True
        sql = "select * from " & NomeTabellaCPO
        If Not IsNt(F_ProgettiDebiti_V_Ong) Then
            ' If the table expression already contains a "where", the account filter is joined
            ' with "and", so the query stays valid either way.
            Dim W As Integer = InStr(1, sql, "where")
            If W = 0 Then ' inserisci la
                sql = sql & vbCrLf & " where "
            Else
                sql = sql & vbCrLf & " and "
            End If

            sql = sql & vbCrLf & " idconto =" & F_ProgettiDebiti_V_Ong

        End If
        ' Only rows whose currency id is above 1001 are selected.
        sql = sql & vbCrLf & " and idValuta > 1001"
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' When nothing matches, no transaction numbers are used; the recordsets are closed and the
        ' list is simply reloaded.
        If rrcd0.EOF Then
            Close_rrcd()
            CaricaChiusureCPONEW()
            Exit Sub
        End If
        ' `Inizio` is reset before the loop so the first number issued in this run can be captured
        ' and later reported as the start of the range.
        Inizio = 0
        ' The query only provides an updatable `partitadoppia` recordset for `AddNew`; each new
        ' row is written through the same recordset.
        Tbloutput1 = "select * from partitadoppia where idtransazione =0"

        rrcd4.Open(Tbloutput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        Do While rrcd0.EOF = False


            'portare IN PARTITA DOPPIA 

            AggiornaProgressivoPrimaNota(iii)
            ' `AggiornaProgressivoPrimaNota` has just been called with `iii`, and `iii` is then
            ' used as the first transaction number for this source row. `N_TransCPO1` keeps it for
            ' the link table.
            Nr_RecordTCPO.Text = iii
            Sede_Passaggio = Id_SedeGlobale
            If IsNt(Inizio) Then Inizio = iii
            N_TransCPO1 = iii
            With rrcd4

                ' The first entry restates the source row on its own account with the sides
                ' swapped, which reverses it.
                .AddNew()
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("numerotransazione").Value = iii
                .Fields("dataTransazione").Value = DataTransazione.Text
                .Fields("DataReport").Value = DataTransazione.Text
                .Fields("Description").Value = DescrizioneCPO.Text
                .Fields("Ref_Nr").Value = ""
                .Fields("idconto").Value = rrcd0.Fields("idconto").Value
                ' The badge is copied only when the account is flagged to use one.
                If F_UsaBadge(.Fields("idconto").Value) Then
                    .Fields("Badge").Value = rrcd0.Fields("Badge").Value
                End If


                .Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
                .Fields("idContatto").Value = 0
                ' The contact is carried over only when the source row has one and the account
                ' accepts contacts; otherwise it stays 0.
                If Not IsNt(rrcd0.Fields("idContatto").Value) And F_Anagrafica(.Fields("idconto").Value) Then .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                .Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value

                .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value


                .Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value

                .Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
                .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                .Fields("Spunta").Value = 0
                .Fields("Correzione").Value = 0
                .Fields("Definito").Value = -1
                .Fields("importodepositi").Value = 0
                .Fields("importoprelievi").Value = 0
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = 0
                .Fields("DValuta").Value = 0
                .Fields("AValuta").Value = 0


                ' Swap the local-currency sides. For example, source prelievi 150 gives depositi
                ' 150 and prelievi 0. Source prelievi 0 with depositi 80 gives prelievi 80.
                If rrcd0.Fields("importoprelievi").Value > 0 Then
                    .Fields("importodepositi").Value = rrcd0.Fields("importoprelievi").Value
                    .Fields("importoprelievi").Value = 0
                Else
                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = rrcd0.Fields("importodepositi").Value
                End If

                ' The same side swap is applied to the euro amounts.
                If rrcd0.Fields("europrelievi").Value > 0 Then
                    .Fields("eurodepositi").Value = rrcd0.Fields("europrelievi").Value
                    .Fields("europrelievi").Value = 0
                Else
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = rrcd0.Fields("eurodepositi").Value
                End If

                ' The same swap is applied to the currency columns: a positive `AValuta` moves to
                ' `DValuta`, otherwise `DValuta` moves to `AValuta`.
                If rrcd0.Fields("AValuta").Value > 0 Then
                    .Fields("DValuta").Value = rrcd0.Fields("AValuta").Value
                    .Fields("AValuta").Value = 0
                Else
                    .Fields("DValuta").Value = 0
                    .Fields("AValuta").Value = rrcd0.Fields("DValuta").Value
                End If

                ' For currency 1001 the local amounts are overwritten with the euro amounts, so
                ' both column pairs match.
                If .Fields("IdValuta").Value = 1001 Then

                    .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                    .Fields("importoprelievi").Value = .Fields("europrelievi").Value

                End If


                .Fields("Darerendiconto").Value = 0
                .Fields("AvereRendiconto").Value = 0

                ' The ISO code comes from the report currency of the reporting project, not from
                ' `IdValuta`. The exchange rate is fixed at 1.
                .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))


                .Fields("TassoCambio").Value = 1

            End With
            ' The first entry is saved before the next `AddNew` on the same recordset starts the
            ' counter entry.
            rrcd4.Update()

            ' creo registrazione controparte
            With rrcd4

                ' The counter entry uses the same number `iii` on the transitory account with the
                ' source sides kept. With source prelievi 150, the first entry has depositi 150
                ' and this one prelievi 150, so the transaction balances.
                .AddNew()
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("numerotransazione").Value = iii
                .Fields("dataTransazione").Value = DataTransazione.Text
                .Fields("DataReport").Value = DataTransazione.Text
                .Fields("Description").Value = DescrizioneCPO.Text
                .Fields("Ref_Nr").Value = ""
                .Fields("idconto").Value = F_IdContoTransitorioE()
                If F_UsaBadge(.Fields("idconto").Value) Then .Fields("Badge").Value = rrcd0.Fields("Badge").Value
                ' The group is derived from the transitory account through `Conto_Collegato`
                ' rather than copied from the source row.
                .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
                .Fields("idContatto").Value = 0
                .Fields("idprogetto").Value = 10000001

                .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
                .Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value

                .Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
                .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                .Fields("Spunta").Value = 0
                .Fields("Correzione").Value = 0
                .Fields("Definito").Value = -1
                .Fields("importodepositi").Value = 0
                .Fields("importoprelievi").Value = 0
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = 0
                .Fields("DValuta").Value = 0
                .Fields("AValuta").Value = 0

                ' Unlike the first entry, the amounts keep the source row's original sides.
                If rrcd0.Fields("importoprelievi").Value > 0 Then
                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = rrcd0.Fields("importoprelievi").Value
                Else
                    .Fields("importodepositi").Value = rrcd0.Fields("importodepositi").Value
                    .Fields("importoprelievi").Value = 0
                End If

                If rrcd0.Fields("europrelievi").Value > 0 Then
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = rrcd0.Fields("europrelievi").Value
                Else
                    .Fields("eurodepositi").Value = rrcd0.Fields("eurodepositi").Value
                    .Fields("europrelievi").Value = 0
                End If

                If rrcd0.Fields("AValuta").Value > 0 Then
                    .Fields("DValuta").Value = 0
                    .Fields("AValuta").Value = rrcd0.Fields("AValuta").Value
                Else
                    .Fields("DValuta").Value = rrcd0.Fields("DValuta").Value
                    .Fields("AValuta").Value = 0
                End If

                If .Fields("IdValuta").Value = 1001 Then

                    .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                    .Fields("importoprelievi").Value = .Fields("europrelievi").Value

                End If


                .Fields("Darerendiconto").Value = 0
                .Fields("AvereRendiconto").Value = 0

                .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))

                .Fields("TassoCambio").Value = 1

            End With
            rrcd4.Update()


            ' portare IN PARTITA DOPPIA Controparte
            AggiornaProgressivoPrimaNota(iii)
            ' The second transaction number is issued here; `N_TransCPO2` keeps it for the link
            ' table and as the end of the reported range.
            Nr_RecordTCPO.Text = iii
            Sede_Passaggio = Id_SedeGlobale
            N_TransCPO2 = iii
            With rrcd4

                ' The third entry repeats the transitory account with sides swapped again,
                ' cancelling the counter entry of the first transaction.
                .AddNew()

                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("numerotransazione").Value = iii
                .Fields("dataTransazione").Value = DataTransazione.Text
                .Fields("DataReport").Value = DataTransazione.Text
                .Fields("Description").Value = DescrizioneCPO.Text
                .Fields("Ref_Nr").Value = ""
                .Fields("idContatto").Value = 0
                .Fields("idconto").Value = F_IdContoTransitorioE()

                .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
                If F_UsaBadge(.Fields("idconto").Value) Then .Fields("Badge").Value = rrcd0.Fields("Badge").Value

                ' The project comes from `Progetto_Collegato` for the account instead of the fixed
                ' id used in the first transaction's counter entry.
                .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)


                .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
                .Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value

                ' In the second transaction, `IdSedeAmm` is filled from the source row's
                ' `IdSedeCompetenza`.
                .Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeCompetenza").Value
                .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                .Fields("Spunta").Value = 0
                .Fields("Correzione").Value = 0
                .Fields("Definito").Value = -1
                .Fields("importodepositi").Value = 0
                .Fields("importoprelievi").Value = 0
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = 0
                .Fields("DValuta").Value = 0
                .Fields("AValuta").Value = 0


                .Fields("importodepositi").Value = 0
                .Fields("importoprelievi").Value = 0
                ' Swap as in the first entry: a positive source prelievi becomes depositi here,
                ' otherwise source depositi becomes prelievi.
                If rrcd0.Fields("importoprelievi").Value > 0 Then
                    .Fields("importodepositi").Value = rrcd0.Fields("importoprelievi").Value
                    .Fields("importoprelievi").Value = 0
                Else
                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = rrcd0.Fields("importodepositi").Value
                End If

                If rrcd0.Fields("europrelievi").Value > 0 Then
                    .Fields("eurodepositi").Value = rrcd0.Fields("europrelievi").Value
                    .Fields("europrelievi").Value = 0
                Else
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = rrcd0.Fields("eurodepositi").Value
                End If

                If rrcd0.Fields("AValuta").Value > 0 Then
                    .Fields("DValuta").Value = rrcd0.Fields("AValuta").Value
                    .Fields("AValuta").Value = 0
                Else
                    .Fields("DValuta").Value = 0
                    .Fields("AValuta").Value = rrcd0.Fields("DValuta").Value
                End If

                If .Fields("IdValuta").Value = 1001 Then

                    .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                    .Fields("importoprelievi").Value = .Fields("europrelievi").Value

                End If


                .Fields("Darerendiconto").Value = 0
                .Fields("AvereRendiconto").Value = 0

                .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))

                .Fields("TassoCambio").Value = 1


            End With

            Cn_rcd1Update(rrcd4)
            '----------------------------------------------
            ' creo registrazione controparte DEBITI F_ProgettiCreditiOng
            '****************************************************************
            With rrcd4

                ' The fourth entry posts to the credit account with the source sides kept.
                ' Together with the first entry, this moves the source amount from the debit
                ' account to the credit account.
                .AddNew()
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("numerotransazione").Value = iii
                .Fields("dataTransazione").Value = DataTransazione.Text
                .Fields("DataReport").Value = DataTransazione.Text
                .Fields("Description").Value = DescrizioneCPO.Text
                .Fields("Ref_Nr").Value = ""
                .Fields("idconto").Value = F_ProgettiCreditiOng()
                If F_UsaBadge(.Fields("idconto").Value) Then .Fields("Badge").Value = rrcd0.Fields("Badge").Value
                .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)

                .Fields("idContatto").Value = 0
                ' As in the first entry, the contact is kept only when the credit account accepts
                ' contacts and the source row has one.
                If Not IsNt(rrcd0.Fields("idContatto").Value) And F_Anagrafica(.Fields("idconto").Value) Then .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value

                .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)


                .Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
                .Fields("IdSedeCompetenza").Value = rrcd0.Fields("IdSedeCompetenza").Value

                .Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeCompetenza").Value
                .Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                .Fields("Spunta").Value = 0
                .Fields("Correzione").Value = 0
                .Fields("Definito").Value = -1
                .Fields("importodepositi").Value = 0
                .Fields("importoprelievi").Value = 0
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = 0
                .Fields("DValuta").Value = 0
                .Fields("AValuta").Value = 0

                ' Source sides are kept, mirroring the counter entry of the first transaction.
                If rrcd0.Fields("importoprelievi").Value > 0 Then
                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = rrcd0.Fields("importoprelievi").Value
                Else
                    .Fields("importodepositi").Value = rrcd0.Fields("importodepositi").Value
                    .Fields("importoprelievi").Value = 0
                End If

                If rrcd0.Fields("europrelievi").Value > 0 Then
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = rrcd0.Fields("europrelievi").Value
                Else
                    .Fields("eurodepositi").Value = rrcd0.Fields("eurodepositi").Value
                    .Fields("europrelievi").Value = 0
                End If

                If rrcd0.Fields("AValuta").Value > 0 Then
                    .Fields("DValuta").Value = 0
                    .Fields("AValuta").Value = rrcd0.Fields("AValuta").Value
                Else
                    .Fields("DValuta").Value = rrcd0.Fields("DValuta").Value
                    .Fields("AValuta").Value = 0
                End If

                If .Fields("IdValuta").Value = 1001 Then

                    .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                    .Fields("importoprelievi").Value = .Fields("europrelievi").Value

                End If


                .Fields("Darerendiconto").Value = 0
                .Fields("AvereRendiconto").Value = 0

                .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))

                .Fields("TassoCambio").Value = 1


            End With

            Cn_rcd1Update(rrcd4)
            '--------------------------------------------




            '--------- aggiornamento della tabella di appoggio
            Dim rsAppo As ADODB.Recordset
            ' `rsAppo` refers to the same object as `rrcd1`. It is opened and closed again in
            ' every loop pass.
            rsAppo = rrcd1
            ' The link row is found by the first transaction number and the current site; a
            ' matching row is reused instead of duplicated.
            sql = "select * from partitadoppiaCollegate"
            sql = sql & vbCrLf & " where numerotransazione = " & N_TransCPO1
            sql = sql & vbCrLf & " and  idsede = " & Id_SedeGlobale
            rsAppo.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rsAppo.EOF Then
                ' A new link row records the site and the form name, truncated to 100 characters.
                rsAppo.AddNew()

                rsAppo.Fields("idsede").Value = Id_SedeGlobale
                rsAppo.Fields("Form").Value = Strings.Left(Name, 100)

            End If
            ' All four number slots are cleared first, so only the two numbers from this pass
            ' remain, and a reused row loses any older third or fourth number.
            rsAppo.Fields("numerotransazione").Value = 0
            rsAppo.Fields("NumeroTransazione1").Value = 0
            rsAppo.Fields("NumeroTransazione2").Value = 0
            rsAppo.Fields("NumeroTransazione3").Value = 0

            If Not IsNt(N_TransCPO1) Then rsAppo.Fields("numerotransazione").Value = N_TransCPO1
            If Not IsNt(N_TransCPO2) Then rsAppo.Fields("NumeroTransazione1").Value = N_TransCPO2
            rsAppo.Update()

            ' Closing here leaves `rrcd1` closed so it can be reopened on the next source row.
            rsAppo.Close()
            rsAppo = Nothing


            ' The bar wraps instead of overflowing. With Maximum 100 and step 10, position 90
            ' would reach 100, which is not below the maximum, so it resets to 0.
            If PosizioneBarra + PassiBarra < ProgressBar1.Maximum Then
                PosizioneBarra += PassiBarra
            Else
                PosizioneBarra = 0
            End If
            ProgressBar1.Value = PosizioneBarra

            ' Moving on only after both transactions and the link row are written keeps each
            ' source row's postings together.
            rrcd0.MoveNext()

        Loop

        ' `P_AggiornaLocoSerie` receives the range from the first number of the first pass to the
        ' second number of the last pass, and the same range is shown to the user.
        Close_rrcd()
        P_AggiornaLocoSerie(Inizio, N_TransCPO2, Id_SedeGlobale)
        MsgBox("Numeri di registrazione da " & Inizio & " a " & N_TransCPO2)
        ProgressBar1.Visible = False
        ' The list is reloaded so the new closing postings appear.
        CaricaChiusureCPONEW()


    End Sub
End Class
