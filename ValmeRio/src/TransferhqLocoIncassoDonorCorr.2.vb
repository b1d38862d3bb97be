' Saves a transfer into a per-workstation staging table, whose name is built from NomePc, with one
' row per transaction number and site. SalvaRigaIncasso writes the receiving side, keyed by
' NumerotransazioneIncasso. SalvaRiga writes the withdrawal side, keyed by Numerotransazione. Both
' fill the same columns from the form's date, description and amount boxes. Each method edits the
' matching row or appends one, so repeating a call overwrites rather than duplicates. Both share
' the rrcd1 recordset, which must be closed on entry; their Finally blocks restore that after each
' call.
Partial Class TransferhqLocoIncassoDonorCorr
    Inherits System.Windows.Forms.Form

    Private Sub SalvaRigaIncasso() ''20-10-2025 INSERIMENTO RIGA PER TRANSFER 
        If IsNothing.IsNt(NumerotransazioneIncasso.Text) Then Exit Sub
        ' SALVATAGGIO INCASSO
        NomeTabella = "InserimentoProgetto" + Controlla_stringa(NomePc)
        ' Val keeps only the leading numeric part of the text, so the lookup key is numeric while
        ' a new row stores the raw text.
        sql = "select * from " & NomeTabella & " where numerotransazione  = " & Val(NumerotransazioneIncasso.Text) & " and idsede = " & Sede_Passaggio
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        Try
        With rrcd1
            ' With no matching row, a row is appended and its key columns are set; otherwise the
            ' found row is edited in place and every column below is overwritten.
            If .EOF Then
                .AddNew()
                .Fields("numerotransazione").Value = NumerotransazioneIncasso.Text
                .Fields("idsede").Value = Sede_Passaggio
            End If
            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Fields("NumeroTransazioneTemp").Value = ""
            .Fields("dataTransazione").Value = Iddate.Text
            .Fields("dataFattura").Value = Iddate.Text
            .Fields("DataReport").Value = Iddate.Text
            .Fields("idContatto").Value = 0
            .Fields("Description").Value = Description.Text
            .Fields("IdValuta").Value = C_Valuta_2
            ' IdValuta is read back right after being set, so the bank account C_contobanca is
            ' used only when C_Valuta_2 equals 1001; any other currency posts to C_ContoInvio.
            If .Fields("IdValuta").Value = 1001 Then
                .Fields("idconto").Value = C_contobanca
            Else
                .Fields("idconto").Value = C_ContoInvio
            End If
            .Fields("importodepositi").Value = Grossbirr.Text
            .Fields("eurodepositi").Value = NetTransferred.Text
            .Fields("importoprelievi").Value = 0
            .Fields("europrelievi").Value = 0
            ' A negative gross amount moves to the withdrawal columns as a positive value and the
            ' description is replaced. For example, Grossbirr -500 and NetTransferred -20 give
            ' importoprelievi 500, europrelievi 20 and zero deposits.
            If .Fields("importodepositi").Value < 0 Then
                .Fields("Description").Value = "Change of currency"
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * (-1)
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * (-1)
                .Fields("importodepositi").Value = 0
                .Fields("eurodepositi").Value = 0
            End If
            .Fields("Ref_Nr").Value = ""
            .Fields("idprogetto").Value = C_ProgettoRendiconto
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = 0
            .Fields("idsede").Value = Sede_Passaggio
            .Fields("IdProgettoAdmin").Value = 0
            .Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
            .Fields("IDContoCp").Value = F_AvereIntroitiLocoDonor()
            ' IdGruppo is derived from idconto, so idconto must be assigned before this line.
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("IDContattoCp").Value = 0
            .Fields("IdSedeCompetenza").Value = C_SedeCompetenza
            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Update()
            .Close()
        End With
        Finally
            ' This runs on both success and failure. After a normal Update and Close the state is
            ' already closed and nothing happens. After an exception it discards the pending edit
            ' and closes rrcd1 so the next call can open it again.
            If rrcd1.State = ADODB.ObjectStateEnum.adStateOpen Then
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()
            End If
        End Try
    End Sub


    Private Sub SalvaRiga() ''20-10-2025 INSERIMENTO RIGA PER TRANSFER 
        ' Nothing is saved when the IsNothing.IsNt check on the withdrawal transaction number
        ' holds.
        If IsNothing.IsNt(Numerotransazione.Text) Then Exit Sub
        ' SALVATAGGIO PRELIEVO
        NomeTabella = "InserimentoProgetto" + Controlla_stringa(NomePc)
        sql = "select * from " & NomeTabella & " where numerotransazione  = " & Val(Numerotransazione.Text) & " and idsede = " & Sede_Passaggio
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        Try
        With rrcd1
            If .EOF Then
                .AddNew()
                .Fields("numerotransazione").Value = Numerotransazione.Text
                .Fields("idsede").Value = Sede_Passaggio
            End If

            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Fields("NumeroTransazioneTemp").Value = ""
            .Fields("dataTransazione").Value = Iddate.Text
            .Fields("dataFattura").Value = Iddate.Text
            .Fields("DataReport").Value = Iddate.Text
            .Fields("idContatto").Value = 0
            .Fields("Description").Value = Description.Text
            .Fields("IdValuta").Value = C_Valuta_2
            .Fields("importodepositi").Value = Grossbirr.Text
            .Fields("eurodepositi").Value = NetTransferred.Text
            .Fields("importoprelievi").Value = 0
            .Fields("europrelievi").Value = 0
            ' This is the same sign flip as in SalvaRigaIncasso, turning a negative deposit into a
            ' positive withdrawal.
            If .Fields("importodepositi").Value < 0 Then
                .Fields("Description").Value = "Change of currency"
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * (-1)
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * (-1)
                .Fields("importodepositi").Value = 0
                .Fields("eurodepositi").Value = 0
            End If
            .Fields("Ref_Nr").Value = ""
            .Fields("idprogetto").Value = C_ProgettoRendiconto
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = 0
            .Fields("idsede").Value = Sede_Passaggio
            .Fields("IdProgettoAdmin").Value = 0
            .Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
            ' Unlike SalvaRigaIncasso, the account here is the bank account whatever the currency,
            ' with C_ContoTransfers as counterpart; idconto must precede IdGruppo because
            ' Conto_Collegato reads it.
            .Fields("idconto").Value = C_contobanca
            .Fields("IDContoCp").Value = C_ContoTransfers
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("IDContattoCp").Value = 0
            .Fields("IdSedeCompetenza").Value = C_SedeCompetenza
            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Update()
            .Close()

        End With
        Finally
            If rrcd1.State = ADODB.ObjectStateEnum.adStateOpen Then
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()
            End If
        End Try
    End Sub

End Class
