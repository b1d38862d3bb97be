' Writes the rows of a pay slip into a staging table named after the machine, using the shared ADO
' recordset rrcd1. It writes a main row with the slip amount plus optional charges, an advance row
' and a payment row, and it recomputes the total when the debit/credit combo changes. Each save
' method builds the table name into VariabiliComuni.NomeTabella and opens rrcd1 on an updatable
' keyset. It then appends one record with AddNew, fills it from form controls and shared C_
' variables, and calls Update and Close, so the methods must run one at a time. SalvaRigaAdvance
' and SalvaRigaPagamento overwrite the shared C_Conto with the account read back for C_Contatto,
' so a later SalvaRigaAcquisto writes that value into IDContoCp.
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports Microsoft.Win32
Partial Friend Class GestioneBustePagaLoco_14
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Appends the main pay slip row, then either hands the C_Irpef rows to SalvaRigaOneri or
	''' deletes them. Any failure while building the row cancels the pending insert, closes rrcd1
	''' and rethrows, so the caller sees the original exception and rrcd1 can be reopened.
	''' </summary>
	Private Sub SalvaRigaAcquisto()
        ' The table name depends on the machine name through Controlla_stringa(NomePc) and is kept
        ' in the shared VariabiliComuni.NomeTabella, which the delete after the insert reuses.
        VariabiliComuni.NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)
        'apre transazione
        sql = "select * from " & VariabiliComuni.NomeTabella & " where numerotransazione  = " & Val(NumeroTransazione.Text) & " and idsede = " & Id_SedeGlobale
        ' Rows on the C_Irpef counter-account are left out of this recordset; only the block after
        ' the insert touches them.
        sql = sql & vbCrLf & " and not idcontocp = " & C_Irpef
        ' A keyset cursor with optimistic locking makes the recordset updatable so AddNew and
        ' Update can append to it; the filter only limits which rows are fetched.
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        'inserisce nella tabella
        Try
        With rrcd1
            .AddNew()
            .Fields("numerotransazione").Value = NumeroTransazione.Text
            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("NumeroTransazioneTemp").Value = ""
            ' dataTransazione and dataFattura both take the pay slip date, while DataReport is
            ' kept separately and also drives currency conversion below.
            .Fields("dataTransazione").Value = Databusta.Text
            .Fields("dataFattura").Value = Databusta.Text
            .Fields("DataReport").Value = DataReport.Text
            .Fields("idconto").Value = Cd_conto
            .Fields("IdProgettoAdmin").Value = C_Fornitore
            .Fields("idsedelocale").Value = Id_SedeGlobale
            .Fields("idContatto").Value = 0
            .Fields("IdValuta").Value = C_Valuta
            ' With C_Valuta equal to 1001 the amount goes straight into the euro columns; any
            ' other value goes to the Importo columns and is converted afterwards. Combo1 reading
            ' exactly "Debito" selects the deposit side and any other text selects the withdrawal
            ' side, so only one side is filled per row.
            If C_Valuta = 1001 Then
                If Combo1.Text = "Debito" Then
                    ' CDbl fails on empty or non-numeric text, and that failure lands in the Catch
                    ' below.
                    .Fields("eurodepositi").Value = CDbl(Eurodepositi.Text) + 0
                    If C_Personalizza = True Then
                        ' With C_Personalizza set, each of the first Controlli charge pairs
                        ' (OneriN plus OneriOngN) is added to the amount. Only indices 0 to 4 have
                        ' a Case, so indices above 4 add nothing, and a Controlli of 0 adds
                        ' nothing. Example: Eurodepositi 1000, Controlli 2, Oneri0 50, OneriOng0
                        ' 10, Oneri1 20, OneriOng1 0 gives 1080.
                        For i = 0 To Controlli - 1
                            Select Case i
                                Case 0
                                    .Fields("eurodepositi").Value = .Fields("eurodepositi").Value + (CDbl(Oneri0.Text) + 0) + (CDbl(OneriOng0.Text) + 0)
                                Case 1
                                    .Fields("eurodepositi").Value = .Fields("eurodepositi").Value + (CDbl(Oneri1.Text) + 0) + (CDbl(OneriOng1.Text) + 0)
                                Case 2
                                    .Fields("eurodepositi").Value = .Fields("eurodepositi").Value + (CDbl(Oneri2.Text) + 0) + (CDbl(OneriOng2.Text) + 0)
                                Case 3
                                    .Fields("eurodepositi").Value = .Fields("eurodepositi").Value + (CDbl(Oneri3.Text) + 0) + (CDbl(OneriOng3.Text) + 0)
                                Case 4
                                    .Fields("eurodepositi").Value = .Fields("eurodepositi").Value + (CDbl(Oneri4.Text) + 0) + (CDbl(OneriOng4.Text) + 0)
                            End Select
                        Next
                    End If
                Else
                    ' Same charge accumulation, applied to the withdrawal side.
                    .Fields("europrelievi").Value = CDbl(Eurodepositi.Text) + 0
                    If C_Personalizza = True Then
                        For i = 0 To Controlli - 1
                            Select Case i
                                Case 0
                                    .Fields("europrelievi").Value = .Fields("europrelievi").Value + (CDbl(Oneri0.Text) + 0) + (CDbl(OneriOng0.Text) + 0)
                                Case 1
                                    .Fields("europrelievi").Value = .Fields("europrelievi").Value + (CDbl(Oneri1.Text) + 0) + (CDbl(OneriOng1.Text) + 0)
                                Case 2
                                    .Fields("europrelievi").Value = .Fields("europrelievi").Value + (CDbl(Oneri2.Text) + 0) + (CDbl(OneriOng2.Text) + 0)
                                Case 3
                                    .Fields("europrelievi").Value = .Fields("europrelievi").Value + (CDbl(Oneri3.Text) + 0) + (CDbl(OneriOng3.Text) + 0)
                                Case 4

                                    .Fields("europrelievi").Value = .Fields("europrelievi").Value + (CDbl(Oneri4.Text) + 0) + (CDbl(OneriOng4.Text) + 0)
                            End Select

                        Next
                    End If
                End If
            Else
                If Combo1.Text = "Debito" Then
                    ' In the converted branch the total, with the same charge summation, is built
                    ' in Importodepositi or Importoprelievi.
                    .Fields("Importodepositi").Value = CDbl(Eurodepositi.Text) + 0
                    If C_Personalizza = True Then
                        For i = 0 To Controlli - 1
                            Select Case i
                                Case 0
                                    .Fields("Importodepositi").Value = .Fields("importodepositi").Value + (CDbl(Oneri0.Text) + 0) + (CDbl(OneriOng0.Text) + 0)
                                Case 1
                                    .Fields("Importodepositi").Value = .Fields("importodepositi").Value + (CDbl(Oneri1.Text) + 0) + (CDbl(OneriOng1.Text) + 0)
                                Case 2
                                    .Fields("Importodepositi").Value = .Fields("importodepositi").Value + (CDbl(Oneri2.Text) + 0) + (CDbl(OneriOng2.Text) + 0)
                                Case 3
                                    .Fields("Importodepositi").Value = .Fields("importodepositi").Value + (CDbl(Oneri3.Text) + 0) + (CDbl(OneriOng3.Text) + 0)
                                Case 4
                                    .Fields("Importodepositi").Value = .Fields("importodepositi").Value + (CDbl(Oneri4.Text) + 0) + (CDbl(OneriOng4.Text) + 0)
                            End Select
                        Next
                    End If
                Else
                    .Fields("Importoprelievi").Value = CDbl(Eurodepositi.Text) + 0
                    If C_Personalizza = True Then
                        For i = 0 To Controlli - 1
                            Select Case i
                                Case 0
                                    .Fields("Importoprelievi").Value = .Fields("Importoprelievi").Value + (CDbl(Oneri0.Text) + 0) + (CDbl(OneriOng0.Text) + 0)
                                Case 1
                                    .Fields("Importoprelievi").Value = .Fields("Importoprelievi").Value + (CDbl(Oneri1.Text) + 0) + (CDbl(OneriOng1.Text) + 0)
                                Case 2
                                    .Fields("Importoprelievi").Value = .Fields("Importoprelievi").Value + (CDbl(Oneri2.Text) + 0) + (CDbl(OneriOng2.Text) + 0)
                                Case 3
                                    .Fields("Importoprelievi").Value = .Fields("Importoprelievi").Value + (CDbl(Oneri3.Text) + 0) + (CDbl(OneriOng3.Text) + 0)
                                Case 4
                                    .Fields("Importoprelievi").Value = .Fields("Importoprelievi").Value + (CDbl(Oneri4.Text) + 0) + (CDbl(OneriOng4.Text) + 0)
                            End Select

                        Next
                    End If
                End If

                ' Both euro columns are derived from the Importo columns via Cambio with the
                ' DcValuta currency and the DataReport date, so this must come after the summation
                ' above.
                .Fields("eurodepositi").Value = Cambio(DcValuta.Text, .Fields("importodepositi").Value, DataReport.Text)
                .Fields("europrelievi").Value = Cambio(DcValuta.Text, .Fields("importoprelievi").Value, DataReport.Text)
            End If
            ' Descriptions longer than 60 characters are cut to the first 60; for example, a
            ' 75-character text keeps characters 1 to 60.
            If Len(CampoDes.Text) < 61 Then
                .Fields("Description").Value = CampoDes.Text
            Else
                .Fields("Description").Value = Mid(CampoDes.Text, 1, 60)
            End If
            .Fields("Ref_Nr").Value = Ref_Nr.Text
            .Fields("idprogetto").Value = Cd_Progetto
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = 0
            .Fields("IdProgettoAdmin").Value = 0
            .Fields("idprogettorendiconto").Value = Cd_Progetto
            .Fields("IDContoCp").Value = C_Conto
            ' IdGruppo is looked up from the idconto value already set on the record from
            ' Cd_conto.
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("IDContattoCp").Value = C_Contatto
            .Fields("IdSedeCompetenza").Value = C_SedeCompetenza
            ' Update commits the new record, and Close frees rrcd1 for the next save method.
            .Update()
            .Close()
        End With
        Catch
            ' State is tested as a bit mask because an ADO state can combine flags. CancelUpdate
            ' discards the half-filled record only when an AddNew is pending. Closing keeps rrcd1
            ' reusable before the exception is rethrown unchanged.
            If (rrcd1.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then
                If rrcd1.EditMode = ADODB.EditModeEnum.adEditAdd Then rrcd1.CancelUpdate()
                rrcd1.Close()
            End If
            Throw
        End Try
        'chiude transazione
        If Not IsNt(IrpefLorda.Text) Then
            ' When IsNt is false for IrpefLorda, the C_Irpef rows are written by SalvaRigaOneri.
            ' Otherwise existing C_Irpef rows for this transaction and site are deleted, so none
            ' from an earlier save remains.
            SalvaRigaOneri()
        Else
            sql = "delete from " & VariabiliComuni.NomeTabella & " where numerotransazione  = " & Val(NumeroTransazione.Text) & " and idsede = " & Id_SedeGlobale
            sql = sql & vbCrLf & " and idcontocp = " & C_Irpef
            EseguiSqlComm(sql)
        End If

    End Sub
    ''' <summary>
    ''' Appends the advance row; it returns at once when IsNt is true for Advance.Text.
    ''' </summary>
    Private Sub SalvaRigaAdvance()
        If IsNt(Advance.Text) Then Exit Sub
        VariabiliComuni.NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)
        'apre transazione
        sql = "select * from " & VariabiliComuni.NomeTabella & " where numerotransazione  = " & Val(N_Pagamento.Text) & " and idsede = " & Id_SedeGlobale
        ' The select is filtered on N_Pagamento and only supplies an updatable keyset to append
        ' to; the new row takes its own number from N_Advance.
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        'inserisce nella tabella
        With rrcd1
            .AddNew()
            .Fields("numerotransazione").Value = N_Advance.Text
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Fields("NumeroTransazioneTemp").Value = ""
            .Fields("dataTransazione").Value = Databusta.Text
            .Fields("dataFattura").Value = Databusta.Text
            .Fields("DataReport").Value = DataReport.Text
            .Fields("idContatto").Value = C_Contatto
            ' Reassigns the shared C_Conto from the contact's account, which also changes what
            ' later code reads from C_Conto.
            C_Conto = IdContoRiLeggi(.Fields("idContatto").Value)
            .Fields("idconto").Value = C_Conto
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("IdProgettoAdmin").Value = 0
            .Fields("idprogettorendiconto").Value = Cd_Progetto
            ' The counter-account comes from F_AnticipiEspatriati rather than from C_Conto or
            ' C_contoCp.
            .Fields("IDContoCp").Value = F_AnticipiEspatriati()
            .Fields("IDContattoCp").Value = 0
            .Fields("IdSedeCompetenza").Value = C_SedeCompetenza
            .Fields("IdValuta").Value = C_Valuta
            ' Above 1001, the original amount is kept in the Importo columns and its Cambio
            ' conversion in the euro columns; at 1001 or below, only the euro columns hold a
            ' value. Advance.Text is compared as a number, so a value of 0 takes the withdrawal
            ' branch and writes zeros everywhere.
            If C_Valuta > 1001 Then
                If Advance.Text > 0 Then
                    .Fields("importodepositi").Value = Advance.Text
                    .Fields("eurodepositi").Value = Cambio(DcValuta.Text, Advance.Text + 0, DataReport.Text)
                    .Fields("importoprelievi").Value = 0
                    .Fields("europrelievi").Value = 0
                Else
                    .Fields("eurodepositi").Value = 0
                    .Fields("importodepositi").Value = 0
                    ' Negative advances are stored as positive withdrawals: Advance -200 gives
                    ' importoprelievi 200 and europrelievi equal to Cambio of -200 with its sign
                    ' flipped.
                    .Fields("europrelievi").Value = Cambio(DcValuta.Text, Advance.Text + 0, DataReport.Text) * -1
                    .Fields("importoprelievi").Value = (Advance.Text + 0) * -1
                End If
            Else
                If Advance.Text > 0 Then
                    .Fields("eurodepositi").Value = Advance.Text
                    .Fields("europrelievi").Value = 0
                    .Fields("importoprelievi").Value = 0
                    .Fields("importodepositi").Value = 0
                Else
                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = 0
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = (Advance.Text + 0) * -1
                End If
            End If
            ' The "Advance " prefix counts toward the 60-character limit, leaving 52 characters of
            ' CampoDes.
            If Len("Advance " & CampoDes.Text) < 61 Then
                .Fields("Description").Value = "Advance " & CampoDes.Text
            Else
                .Fields("Description").Value = Mid("Advance " & CampoDes.Text, 1, 60)
            End If
            .Fields("Ref_Nr").Value = Ref_Nr.Text
            .Fields("idprogetto").Value = Cd_Progetto
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = 0
            .Update()
            .Close()
        End With
        'chiude transazione
    End Sub
    ''' <summary>
    ''' Appends the payment row numbered from N_Pagamento for the Acconti amount; it returns at once
    ''' when IsNt is true for N_Pagamento.Text. Its sign handling and currency split match
    ''' SalvaRigaAdvance.
    ''' </summary>
    Private Sub SalvaRigaPagamento()
        If IsNt(N_Pagamento.Text) Then Exit Sub
        VariabiliComuni.NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)
        'apre transazione
        sql = "select * from " & VariabiliComuni.NomeTabella & " where numerotransazione  = " & Val(N_Pagamento.Text) & " and idsede = " & Id_SedeGlobale
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
        'inserisce nella tabella
        With rrcd1
            .AddNew()
            .Fields("numerotransazione").Value = N_Pagamento.Text
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Fields("NumeroTransazioneTemp").Value = ""
            .Fields("dataTransazione").Value = Databusta.Text
            .Fields("dataFattura").Value = Databusta.Text
            .Fields("DataReport").Value = DataReport.Text
            .Fields("idContatto").Value = C_Contatto
            ' As in the advance row, the shared C_Conto is overwritten with the account read back
            ' for C_Contatto.
            C_Conto = IdContoRiLeggi(.Fields("idContatto").Value)
            .Fields("idconto").Value = C_Conto
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("IdValuta").Value = C_Valuta
            If C_Valuta > 1001 Then
                If Acconti.Text > 0 Then
                    .Fields("importodepositi").Value = Acconti.Text
                    .Fields("eurodepositi").Value = Cambio(DcValuta.Text, Acconti.Text + 0, DataReport.Text)
                    .Fields("importoprelievi").Value = 0
                    .Fields("europrelievi").Value = 0
                Else
                    .Fields("eurodepositi").Value = 0
                    .Fields("importodepositi").Value = 0
                    .Fields("europrelievi").Value = Cambio(DcValuta.Text, Acconti.Text + 0, DataReport.Text) * -1
                    .Fields("importoprelievi").Value = (Acconti.Text + 0) * -1
                End If
            Else
                ' At 1001 or below: Acconti 150 stores eurodepositi 150, Acconti -150 stores
                ' europrelievi 150, and all other amount columns get 0.
                If Acconti.Text > 0 Then
                    .Fields("eurodepositi").Value = Acconti.Text
                    .Fields("europrelievi").Value = 0
                    .Fields("importoprelievi").Value = 0
                    .Fields("importodepositi").Value = 0
                Else
                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = 0
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = (Acconti.Text + 0) * -1
                End If
            End If
            ' The "Pag. " prefix leaves 55 characters of CampoDes within the 60-character limit.
            If Len("Pag. " & CampoDes.Text) < 61 Then
                .Fields("Description").Value = "Pag. " & CampoDes.Text
            Else
                .Fields("Description").Value = Mid("Pag. " & CampoDes.Text, 1, 60)
            End If
            .Fields("Ref_Nr").Value = Ref_Nr.Text
            .Fields("idprogetto").Value = Cd_Progetto
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = 0
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("IdProgettoAdmin").Value = 0
            .Fields("idprogettorendiconto").Value = Cd_Progetto
            ' Unlike the advance row, the counter-account here is the shared C_contoCp, and
            ' IDContattoCp is set to 0.
            .Fields("IDContoCp").Value = C_contoCp
            .Fields("IDContattoCp").Value = 0
            .Fields("IdSedeCompetenza").Value = C_SedeCompetenza
            .Update()
            .Close()
        End With
        'chiude transazione
    End Sub

    ''' <summary>
    ''' Switching between debit and credit recomputes the pay slip total via Totale_busta, then
    ''' moves focus to the date field.
    ''' </summary>
    Private Sub Combo1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo1.SelectedIndexChanged
        Totale_busta()
        Databusta.Focus()
    End Sub

    Private Sub Combo1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Combo1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter (character 13) is marked handled so the combo does not process it further, and it
        ' triggers the same recalculation as a selection change.
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            Totale_busta()
            Databusta.Focus()
        End If
    End Sub

End Class
