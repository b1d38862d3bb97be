' Saves a purchase and its payment rows through ADODB recordsets on shared form-level state.
' Registra clears the error flags, then calls RegistraAcquisto followed by
' AggiornaTabelleAcquisti. AggiornaTabelleAcquisti first inserts or overwrites the acquisti row
' for the current transaction number and local site. It then derives and reads back IdAcquisto,
' and appends one AcquistiPagamenti row for each filled payment amount. Id_Acquisto is written by
' the read-back and used by the payment inserts, so that order must hold.
Imports ADODB

Partial Friend Class GestioneAcquisti_14
    Inherits System.Windows.Forms.Form

    Private Sub AggiornaTabelleAcquisti()
        ' The transaction number goes unquoted into each query below, so an empty or non-numeric
        ' value ends the save with nothing written.
        If IsNt(NumeroTransazione.Text) = True Then Exit Sub
        If Not IsNumeric(NumeroTransazione.Text) Then Exit Sub
        TblInput = "Select * from acquisti where numerotransazione=" & NumeroTransazione.Text & " and idsedelocale = " & Id_SedeGlobale
        With rrcd4
            .Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' From here to the end of the procedure, a runtime error skips to the next statement
            ' instead of stopping the save.
            On Error Resume Next
            ' An existing row for this transaction and site is overwritten in place, so saving the
            ' same transaction again updates it rather than adding a duplicate.
            If .EOF Then
                .AddNew()
            End If
            .Fields("idContatto").Value = C_Contatto
            .Fields("idconto").Value = Cd_conto
            .Fields("IdProgettoAdmin").Value = 0
            .Fields("dataTransazione").Value = DataAcquisti.Text
            .Fields("DataReport").Value = DataReport.Text
            .Fields("NumeroTransazione").Value = NumeroTransazione.Text
            .Fields("idsedelocale").Value = Id_SedeGlobale
            .Fields("idsede").Value = C_SedeCompetenza
            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Fields("idprogetto").Value = Cd_Progetto
            .Fields("IdValuta").Value = C_Valuta
            .Fields("ImportoAcquisto").Value = Eurodepositi.Text
            .Fields("Ref_Nr").Value = Ref_Nr.Text
            .Fields("IdContoiva").Value = C_contoCp2
            .Fields("Iva").Value = Acconti2.Text
            .Fields("Arrotondamento").Value = 0
            ' Description is capped at 60 characters: a 60-character text is kept whole, and a
            ' 75-character one keeps its first 60.
            If Len(CampoDes.Text) < 61 Then
                .Fields("Description").Value = CampoDes.Text
            Else
                .Fields("Description").Value = Mid(CampoDes.Text, 1, 60)
            End If
            Cn_rcd1Update(rrcd4)
            .Close()
        End With
        ' IdAcquisto is built as idautonumber times 1000 plus the local site, so autonumber 57 at
        ' site 3 gives 57003. It runs after Cn_rcd1Update so that the row it targets exists.
        sql = "update acquisti set idacquisto=(idautonumber*1000)+ " & Id_SedeGlobale & " where NumeroTransazione = " & NumeroTransazione.Text & " and idsedelocale = " & Id_SedeGlobale
        EseguiSqlComm(sql)
        TblInput = "SELECT * "
        TblInput = TblInput & " FROM acquisti where "
        TblInput = TblInput & " NumeroTransazione = "
        TblInput = TblInput & NumeroTransazione.Text
        TblInput = TblInput & " and idsedelocale = "
        TblInput = TblInput & Id_SedeGlobale
        rrcd24.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' MoveFirst expects the row just saved to be there; its IdAcquisto becomes the key for the
        ' payment rows.
        rrcd24.MoveFirst()
        Id_Acquisto = rrcd24.Fields("IdAcquisto").Value
        rrcd24.Close()
        ' No payment rows are written when both amounts are empty, or when both payment numbers
        ' are empty.
        If IsNt(Acconti.Text) = True And IsNt(Acconti1.Text) = True Then Exit Sub
        If IsNt(N_Pagamento.Text) = True And IsNt(N_Pagamento1.Text) = True Then Exit Sub
        Close_rrcd()
        If IsNt(Id_Acquisto) = True Then Exit Sub
        TblInput = "select * from AcquistiPagamenti "
        ' The payment table is opened unfiltered on S_C_sql rather than cn, and is only used to
        ' append rows.
        rrcd14.Open(TblInput, S_C_sql, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If IsNt(Acconti.Text) = False Then
            With rrcd14
                .AddNew()
                .Fields("IdAcquisto").Value = Id_Acquisto
                .Fields("idconto").Value = C_contoCp
                .Fields("IdValuta").Value = C_Valuta
                ' For a currency code above 1001, the original amount goes to ImportoPrelievi and
                ' europrelievi gets the Cambio conversion at the report date. Otherwise the amount
                ' goes straight to europrelievi and ImportoPrelievi is 0. The + 0 turns the text
                ' into a number.
                If C_Valuta > 1001 Then
                    .Fields("ImportoPrelievi").Value = Acconti.Text
                    .Fields("europrelievi").Value = CambiUtilizza.Cambio(DataCombo4.Text, Acconti.Text + 0, Me.DataReport.Text)
                Else
                    .Fields("europrelievi").Value = Acconti.Text
                    .Fields("ImportoPrelievi").Value = 0
                End If
                ' The "Pag. " prefix takes 5 characters, so a 58-character description gives 63
                ' characters and is cut to 60.
                If Len("Pag. " & CampoDes.Text) < 61 Then
                    .Fields("Description").Value = "Pag. " & CampoDes.Text
                Else
                    .Fields("Description").Value = Mid("Pag. " & CampoDes.Text, 1, 60)
                End If
                .Fields("Ref_Nr").Value = Ref_Nr.Text
                .Fields("DataPagamento").Value = DataAcquisti.Text
                .Fields("DataReport").Value = DataReport.Text
                .Fields("NumeroTransazione").Value = N_Pagamento.Text
                .Fields("idprogettorendiconto").Value = Cd_Progetto
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("IdSedeAmm").Value = C_SedeAmm
            End With
            Cn_rcd1Update(rrcd14)
        End If
        ' The second payment row repeats the first with Acconti1 and C_ContoCp1.
        If IsNt(Acconti1.Text) = False Then
            With rrcd14
                .AddNew()
                .Fields("IdAcquisto").Value = Id_Acquisto
                .Fields("idconto").Value = C_ContoCp1
                .Fields("IdValuta").Value = C_Valuta
                If C_Valuta > 1001 Then
                    .Fields("ImportoPrelievi").Value = Acconti1.Text
                    .Fields("europrelievi").Value = CambiUtilizza.Cambio(DataCombo4.Text, Acconti1.Text + 0, Me.DataReport.Text)
                Else
                    .Fields("europrelievi").Value = Acconti1.Text
                    .Fields("ImportoPrelievi").Value = 0
                End If
                If Len("Pag. " & CampoDes.Text) < 61 Then
                    .Fields("Description").Value = "Pag. " & CampoDes.Text
                Else
                    .Fields("Description").Value = Mid("Pag. " & CampoDes.Text, 1, 60)
                End If
                .Fields("Ref_Nr").Value = Ref_Nr.Text
                .Fields("DataPagamento").Value = DataAcquisti.Text
                .Fields("DataReport").Value = DataReport.Text
                .Fields("NumeroTransazione").Value = N_Pagamento.Text
                .Fields("idprogettorendiconto").Value = Cd_Progetto
                .Fields("idsede").Value = Id_SedeGlobale
                .Fields("IdSedeAmm").Value = C_SedeAmm
            End With
            Cn_rcd1Update(rrcd14)
        End If
        Close_rrcd()

    End Sub

    ''' <summary>
    ''' RegistraAcquisto must run before AggiornaTabelleAcquisti, which then writes the acquisti and
    ''' payment rows; the flags are cleared before either runs.
    ''' </summary>
    Private Sub Registra()
        Errore_Dati = False
        Errore = False
        RegistraAcquisto()
        AggiornaTabelleAcquisti()
        Close_rrcd()
    End Sub
End Class
