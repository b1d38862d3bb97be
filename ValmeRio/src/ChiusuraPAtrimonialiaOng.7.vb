' For each row of the table named by NomeTabellaCPO that sits on the account from
' F_ProgettiDebiti_V_Ong in a currency id above 1001, this code writes two balanced double-entry
' transactions that move the amount off that account onto the account from F_ProgettiCreditiOng,
' passing through the transit account from F_IdContoTransitorioE. Its one routine first validates
' the project and dates. It then reads the source rows into rrcd0, appends the ledger rows to
' partitadoppia through rrcd4, and links the two transaction numbers in partitadoppiaCollegate
' through rrcd1. It finishes by refreshing the closures list with CaricaChiusureCPONEW. The
' routine relies on form-level state (Errore, sql, iii, N_TransCPO1 and N_TransCPO2,
' Sede_Passaggio and the progress-bar counters) that it overwrites as it goes.
Imports ADODB
Imports npw.TabelleCbLibrary
Partial Class ChiusuraPAtrimonialiaOng
    Inherits Form

    ''' <summary>
    ''' Errore is reset here and set True only by the three validation failures below, so a caller
    ''' reading it sees False after a silent early exit or a completed run.
    ''' </summary>
    Private Sub Aggiorna_CCreditiDebitiCPO()
        Errore = False
        If IsNt(C_Progetto) Then
            Errore = True
            MsgBox(S_SelProj)
            Exit Sub
        End If
        ' Both the closing date and the registration date must be filled and parse as dates; any
        ' failure shows one message and moves focus to DataFine.
        If IsNt(DataFine.Text) Or Not IsDate(DataFine.Text) Or IsNt(DataReg.Text) Or Not IsDate(DataReg.Text) Then
            Errore = True
            MsgBox(S_WrongDate)

            DataFine.Focus()
            Exit Sub
        End If
        ' Only the registration date is checked against the project, passed as both ends of the
        ' range; a False result exits without showing a message from this routine.
        If ControllaDate(CDate(DataReg.Text), CDate(DataReg.Text), C_Progetto, 0) = False Then
            Errore = True
            DataFine.Focus()
            Exit Sub
        End If
        ' Both account lookups must return a value, otherwise the routine stops with no message,
        ' Errore still False and no rows written.
        If IsNt(F_ProgettiCreditiOng()) Or IsNt(F_ProgettiDebiti_V_Ong()) Then Exit Sub

        ProgressBar1.Visible = True
        sql = "select * from " & NomeTabellaCPO
        If Not IsNt(F_ProgettiDebiti_V_Ong()) Then
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo etichetta1
            End If
            sql = sql & vbCrLf & " and "
etichetta1:
            sql = sql & vbCrLf & " idconto =" & F_ProgettiDebiti_V_Ong()
        End If
        ' This appended "and" depends on the where clause added above being present.
        sql = sql & vbCrLf & " and idValuta > 1001"
        ' A keyset cursor with pessimistic locking lets rows be read in order while other code may
        ' update the same tables.
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' With no matching rows the recordset is closed and the closures list reloaded before
        ' returning, just as after a full run.
        If rrcd0.EOF Then
            Close_rrcd()
            CaricaChiusureCPONEW()
            Exit Sub
        End If

        ' Each source row produces two transactions of two rows each; for example, a source row
        ' with importoprelievi 500 gives transaction 1 as a deposit of 500 on the source account
        ' against a withdrawal of 500 on the transit account, and transaction 2 as a deposit of
        ' 500 on transit against a withdrawal of 500 on the credits account, so the transit
        ' account nets to zero.
        Do While Not rrcd0.EOF
            ' The idtransazione = 0 filter only serves to open partitadoppia as an updatable
            ' cursor for AddNew; it is closed at the end of each pass and reopened here.
            Tbloutput1 = "select * from partitadoppia where idtransazione =0"

            rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' iii is then written as numerotransazione on both rows of the first transaction and
            ' kept in N_TransCPO1 for the link record; the same call is repeated before the second
            ' transaction, whose rows use iii as it then stands.
            AggiornaProgressivoPrimaNota(iii)
            Nr_RecordTCPO.Text = iii
            Sede_Passaggio = Id_SedeGlobale
            N_TransCPO1 = iii
            With rrcd4
                .AddNew()
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("numerotransazione").Value = iii
                .Fields("dataTransazione").Value = DataReg.Text
                .Fields("DataReport").Value = DataReg.Text
                .Fields("Description").Value = DescrizioneCPO.Text
                .Fields("Ref_Nr").Value = ""
                ' The first row posts on the source row's own account, group, project and sites.
                .Fields("idconto").Value = rrcd0("idconto").Value
                ' Badge is copied only when F_UsaBadge accepts the account; otherwise the field is
                ' left untouched on the new row.
                If F_UsaBadge(.Fields("idconto").Value) = True Then .Fields("Badge").Value = rrcd0("Badge").Value
                .Fields("IdGruppo").Value = rrcd0("IdGruppo").Value
                .Fields("idContatto").Value = 0

                ' The contact is copied only when the source has one and F_Anagrafica accepts the
                ' account, otherwise it stays 0; And does not short-circuit, so F_Anagrafica is
                ' called even when the contact is null.
                If Not IsNt(rrcd0("idContatto").Value) And F_Anagrafica(CDbl(.Fields("idconto").Value)) = True Then .Fields("idContatto").Value = rrcd0("idContatto").Value

                .Fields("idprogetto").Value = rrcd0("idprogetto").Value
                .Fields("idprogettorendiconto").Value = rrcd0("idprogettorendiconto").Value
                .Fields("IdSedeCompetenza").Value = rrcd0("IdSedeCompetenza").Value
                .Fields("IdSedeAmm").Value = rrcd0("IdSedeAmm").Value
                .Fields("IdValuta").Value = rrcd0("IdValuta").Value
                .Fields("Spunta").Value = 0
                .Fields("Correzione").Value = 0
                .Fields("Definito").Value = -1
                .Fields("importodepositi").Value = 0
                .Fields("importoprelievi").Value = 0
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = 0
                .Fields("DValuta").Value = 0
                .Fields("AValuta").Value = 0
                'ripristino importi originali
                If rrcd0("importoprelievi").Value > 0 Then
                    .Fields("importodepositi").Value = rrcd0("importoprelievi").Value
                    .Fields("importoprelievi").Value = 0
                Else
                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = rrcd0("importodepositi").Value
                End If
                If rrcd0("europrelievi").Value > 0 Then
                    .Fields("eurodepositi").Value = rrcd0("europrelievi").Value
                    .Fields("europrelievi").Value = 0
                Else
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = rrcd0("eurodepositi").Value
                End If
                If rrcd0("AValuta").Value > 0 Then
                    .Fields("DValuta").Value = rrcd0("AValuta").Value
                    .Fields("AValuta").Value = 0
                Else
                    .Fields("DValuta").Value = 0
                    .Fields("AValuta").Value = rrcd0("DValuta").Value
                End If
                If .Fields("IdValuta").Value = 1001 Then
                    .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                    .Fields("importoprelievi").Value = .Fields("europrelievi").Value
                End If
                .Fields("Darerendiconto").Value = 0
                .Fields("AvereRendiconto").Value = 0
                ' The ISO code comes from the reporting currency of the rendiconto project, and
                ' the exchange rate is fixed at 1 whatever IdValuta is.
                .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
                .Fields("TassoCambio").Value = 1
                ' The first row is saved before AddNew starts the counterpart on the same
                ' recordset.
                .Update()
            End With

            'controparte

            With rrcd4
                ' The counterpart row goes on the transit account with the fixed project id
                ' 10000001 and no contact. Its amounts keep the source's own sides, so they offset
                ' the mirrored first row.
                .AddNew()
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("numerotransazione").Value = iii
                .Fields("dataTransazione").Value = DataReg.Text
                .Fields("DataReport").Value = DataReg.Text
                .Fields("Description").Value = DescrizioneCPO.Text
                .Fields("Ref_Nr").Value = ""
                .Fields("idconto").Value = F_IdContoTransitorioE()
                If F_UsaBadge(.Fields("idconto").Value) = True Then .Fields("Badge").Value = rrcd0("Badge").Value
                ' The group is whatever Conto_Collegato returns for the transit account, not the
                ' source row's group.
                .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
                .Fields("idContatto").Value = 0

                .Fields("idprogetto").Value = 10000001

                .Fields("idprogettorendiconto").Value = rrcd0("idprogettorendiconto").Value

                .Fields("IdSedeCompetenza").Value = rrcd0("IdSedeCompetenza").Value
                .Fields("IdSedeAmm").Value = rrcd0("IdSedeAmm").Value
                .Fields("IdValuta").Value = rrcd0("IdValuta").Value
                .Fields("Spunta").Value = 0
                .Fields("Correzione").Value = 0
                .Fields("Definito").Value = -1
                .Fields("importodepositi").Value = 0
                .Fields("importoprelievi").Value = 0
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = 0
                .Fields("DValuta").Value = 0
                .Fields("AValuta").Value = 0

                If rrcd0("importoprelievi").Value > 0 Then
                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = rrcd0("importoprelievi").Value
                Else
                    .Fields("importodepositi").Value = rrcd0("importodepositi").Value
                    .Fields("importoprelievi").Value = 0
                End If
                If rrcd0("europrelievi").Value > 0 Then
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = rrcd0("europrelievi").Value
                Else
                    .Fields("eurodepositi").Value = rrcd0("eurodepositi").Value
                    .Fields("europrelievi").Value = 0
                End If
                If rrcd0("AValuta").Value > 0 Then
                    .Fields("DValuta").Value = 0
                    .Fields("AValuta").Value = rrcd0("AValuta").Value
                Else
                    .Fields("DValuta").Value = rrcd0("DValuta").Value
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
                .Update()
            End With

            ' The second transaction gets its number here and keeps it in N_TransCPO2, while the
            ' link record still looks up N_TransCPO1.
            AggiornaProgressivoPrimaNota(iii)
            Nr_RecordTCPO.Text = iii
            Sede_Passaggio = Id_SedeGlobale
            N_TransCPO2 = iii
            With rrcd4
                ' This row reverses the transit posting of transaction 1, with its amounts
                ' mirrored like the first row. The project comes from Progetto_Collegato, and
                ' IdSedeAmm is taken from the source's IdSedeCompetenza rather than its IdSedeAmm.
                .AddNew()
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("numerotransazione").Value = iii
                .Fields("dataTransazione").Value = DataReg.Text
                .Fields("DataReport").Value = DataReg.Text
                .Fields("Description").Value = DescrizioneCPO.Text
                .Fields("Ref_Nr").Value = ""
                .Fields("idContatto").Value = 0
                .Fields("idconto").Value = F_IdContoTransitorioE()
                .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
                If F_UsaBadge(.Fields("idconto").Value) = True Then .Fields("Badge").Value = rrcd0("Badge").Value
                .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
                .Fields("idprogettorendiconto").Value = rrcd0("idprogettorendiconto").Value
                .Fields("IdSedeCompetenza").Value = rrcd0("IdSedeCompetenza").Value
                .Fields("IdSedeAmm").Value = rrcd0("IdSedeCompetenza").Value
                .Fields("IdValuta").Value = rrcd0("IdValuta").Value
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

                If rrcd0("importoprelievi").Value > 0 Then
                    .Fields("importodepositi").Value = rrcd0("importoprelievi").Value
                    .Fields("importoprelievi").Value = 0
                Else
                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = rrcd0("importodepositi").Value
                End If
                If rrcd0("europrelievi").Value > 0 Then
                    .Fields("eurodepositi").Value = rrcd0("europrelievi").Value
                    .Fields("europrelievi").Value = 0
                Else
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = rrcd0("eurodepositi").Value
                End If
                If rrcd0("AValuta").Value > 0 Then
                    .Fields("DValuta").Value = rrcd0("AValuta").Value
                    .Fields("AValuta").Value = 0
                Else
                    .Fields("DValuta").Value = 0
                    .Fields("AValuta").Value = rrcd0("DValuta").Value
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
            ' This row, and the closing row after it, are saved through Cn_rcd1Update rather than
            ' the recordset's own Update.
            Cn_rcd1Update(rrcd4)


            With rrcd4
                ' The closing row on the F_ProgettiCreditiOng account keeps the source's sides,
                ' which balances the transit reversal. Its contact is copied under the same rule
                ' as the first row, and its project and IdSedeAmm are derived the same way as the
                ' transit row above.
                .AddNew()
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("numerotransazione").Value = iii
                .Fields("dataTransazione").Value = DataReg.Text
                .Fields("DataReport").Value = DataReg.Text
                .Fields("Description").Value = DescrizioneCPO.Text
                .Fields("Ref_Nr").Value = ""
                .Fields("idconto").Value = F_ProgettiCreditiOng()
                If F_UsaBadge(.Fields("idconto").Value) = True Then .Fields("Badge").Value = rrcd0("Badge").Value
                .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
                .Fields("idContatto").Value = 0
                If Not IsNt(rrcd0("idContatto").Value) And F_Anagrafica(CDbl(.Fields("idconto").Value)) = True Then .Fields("idContatto").Value = rrcd0("idContatto").Value
                .Fields("idprogetto").Value = Progetto_Collegato(.Fields("idconto").Value)
                .Fields("idprogettorendiconto").Value = rrcd0("idprogettorendiconto").Value
                .Fields("IdSedeCompetenza").Value = rrcd0("IdSedeCompetenza").Value
                .Fields("IdSedeAmm").Value = rrcd0("IdSedeCompetenza").Value
                .Fields("IdValuta").Value = rrcd0("IdValuta").Value
                .Fields("Spunta").Value = 0
                .Fields("Correzione").Value = 0
                .Fields("Definito").Value = -1
                .Fields("importodepositi").Value = 0
                .Fields("importoprelievi").Value = 0
                .Fields("eurodepositi").Value = 0
                .Fields("europrelievi").Value = 0
                .Fields("DValuta").Value = 0
                .Fields("AValuta").Value = 0

                If rrcd0("importoprelievi").Value > 0 Then
                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = rrcd0("importoprelievi").Value
                Else
                    .Fields("importodepositi").Value = rrcd0("importodepositi").Value
                    .Fields("importoprelievi").Value = 0
                End If
                If rrcd0("europrelievi").Value > 0 Then
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = rrcd0("europrelievi").Value
                Else
                    .Fields("eurodepositi").Value = rrcd0("eurodepositi").Value
                    .Fields("europrelievi").Value = 0
                End If
                If rrcd0("AValuta").Value > 0 Then
                    .Fields("DValuta").Value = 0
                    .Fields("AValuta").Value = rrcd0("AValuta").Value
                Else
                    .Fields("DValuta").Value = rrcd0("DValuta").Value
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


            'collego le 2 transazioni ma in una Collegate

            With rrcd1
                ' The link record is found by the first transaction number and site; if none
                ' exists a new one is started, stamped with the site and with the form name cut to
                ' 100 characters.
                sql = "select * from partitadoppiaCollegate"
                sql = sql & vbCrLf & " where numerotransazione = " & N_TransCPO1
                sql = sql & vbCrLf & " and  idsede = " & Id_SedeGlobale
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If .EOF = True Then
                    .AddNew()
                    .Fields("idsede").Value = Id_SedeGlobale
                    .Fields("Form").Value = Strings.Left(Name, 100)
                End If

                ' All four slots are zeroed before filling, so a record that already existed loses
                ' whatever NumeroTransazione2 and NumeroTransazione3 held; the first transaction
                ' goes in numerotransazione and the second in NumeroTransazione1.
                .Fields("numerotransazione").Value = 0
                .Fields("NumeroTransazione1").Value = 0
                .Fields("NumeroTransazione2").Value = 0
                .Fields("NumeroTransazione3").Value = 0
                If Not IsNt(N_TransCPO1) Then .Fields("numerotransazione").Value = N_TransCPO1
                If Not IsNt(N_TransCPO2) Then .Fields("NumeroTransazione1").Value = N_TransCPO2
                .Update()

                ' rrcd1 is closed so it can be reopened with the next source row's query.
                .Close()

            End With

            rrcd4.Close()

            'e aggiorno bilancio e locazioni se necessario
            P_AggiornaLocoSerie(N_TransCPO1, N_TransCPO2, Id_SedeGlobale)

            ' The bar advances by PassiBarra and wraps to 0 instead of reaching Maximum; with
            ' Maximum 100 and a step of 30 it shows 30, 60 and 90, then returns to 0 because 120
            ' is not below 100.
            If PosizioneBarra + PassiBarra < ProgressBar1.Maximum Then
                PosizioneBarra = PosizioneBarra + PassiBarra
            Else
                PosizioneBarra = 0
            End If
            ProgressBar1.Value = PosizioneBarra
            ' Only after both transactions and their link are stored does the loop move to the
            ' next source row.
            rrcd0.MoveNext()
        Loop
        ' Close_rrcd closes the source recordset, and the bar is hidden only on this path, not on
        ' the empty-result exit.
        Close_rrcd()
        ProgressBar1.Visible = False

        ' Reloading the closures list shows the postings just written.
        CaricaChiusureCPONEW()



    End Sub

End Class
