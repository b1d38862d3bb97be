' Posts a double-entry transaction to partitadoppia for the temp-table rows that match the origin
' transaction and site of the current rrcd0 record. A fresh transaction number is obtained into
' iii and stored in two places before any rows are written: a PartitaDoppiaRipartizioni link to
' N_transizioneRipartita/Sede_PassaggioRipartita, and a partitadoppiaCollegate row that pairs it
' with N_Storno. Each source row then yields two rows under iii. The first swaps deposits and
' withdrawals onto the account from F_ProgettiDebiti_V_Ong, and the second keeps them on Id_conto
' or the row's own account. rrcd0 must already sit on a record, and the form-level recordsets rcd,
' rrcd3, rrcd4 and rrcd5 are opened and closed here, with ProgressBar1 advanced once per source
' row.
Partial Friend Class M_ConciliaBadge
    Inherits System.Windows.Forms.Form
#Region "Conciliazione contabilità"
	
    Private Sub MemorizzaContabilità()
        ' No row of this recordset is read; it is opened keyset/pessimistic only so that
        ' AddNew/Update below can append to partitadoppia.
        Tbloutput1 = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(Tbloutput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        With rcd
            ' The temp table name is templgg followed by NomePc, and it is filtered on the origin
            ' number and site taken from the current rrcd0 record.
            sql = "select * from templgg" & NomePc
            sql = sql & vbCrLf & " where numerotransazioneorigine = " & CDbl(rrcd0.Fields("Numerotransazioneorigine").Value)
            sql = sql & vbCrLf & " and idsedeorigine = " & CDbl(rrcd0.Fields("idsedeorigine").Value)
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            .MoveFirst()
462:
            ' iii is reset before each call to AggiornaProgressivoPrimaNotaserie, and the code
            ' jumps back to 462 as long as IsNt(iii) holds after the call.
            iii = 0
            AggiornaProgressivoPrimaNotaserie(iii)
            If IsNt(iii) Then GoTo 462
            sql = " Select * from  PartitaDoppiaRipartizioni"
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " numerotransazione = " & iii
            sql = sql & vbCrLf & " and idsede =" & Id_SedeGlobale
            sql = sql & vbCrLf & " and NumeroTransazioneOrigine = " & N_transizioneRipartita
            sql = sql & vbCrLf & " and IdSedeOrigine = " & Sede_PassaggioRipartita
            rrcd5.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' The link row is added only when no row with these four keys exists, so running the
            ' posting again for the same numbers does not add a second link.
            If rrcd5.EOF Then
                rrcd5.AddNew()
                rrcd5.Fields("numerotransazione").Value = iii
                rrcd5.Fields("idsede").Value = Id_SedeGlobale
                rrcd5.Fields("Numerotransazioneorigine").Value = N_transizioneRipartita
                rrcd5.Fields("idsedeorigine").Value = Sede_PassaggioRipartita
                rrcd5.Update()
            End If
            rrcd5.Close()
            With rrcd3
                sql = "select * from partitadoppiaCollegate"
                .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                .AddNew()
                .Fields("Form").Value = Strings.Left(Me.Name, 100)
                ' All four transaction slots are zeroed first. Slot numerotransazione takes
                ' N_Storno and slot numerotransazione1 takes iii, each only when IsNt is false for
                ' it, and slots 2 and 3 stay 0.
                .Fields("numerotransazione").Value = 0
                .Fields("numerotransazione1").Value = 0
                .Fields("numerotransazione2").Value = 0
                .Fields("numerotransazione3").Value = 0
                If Not IsNt(N_Storno) Then .Fields("numerotransazione").Value = N_Storno
                If Not IsNt(iii) Then .Fields("numerotransazione1").Value = iii
                .Fields("idsede").Value = Id_SedeGlobale
                .Update()
                .Close()
            End With
            ' Every source row produces two partitadoppia rows sharing numerotransazione iii: a
            ' mirrored row here and a counterpart row at the second AddNew.
            While Not .EOF
                rrcd4.AddNew()
                rrcd4.Fields("idsedeamm").Value = .Fields("idsedeamm").Value
                rrcd4.Fields("dataTransazione").Value = .Fields("dataTransazione").Value

                rrcd4.Fields("dataFattura").Value = .Fields("dataFattura").Value
                rrcd4.Fields("Description").Value = .Fields("Description").Value
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("idprogettorendiconto").Value = .Fields("idprogettorendiconto").Value
                rrcd4.Fields("idsedecompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
                ' Columns are crossed so this row offsets the source. Example: source
                ' importodepositi 100 and importoprelievi 0 give importodepositi 0 and
                ' importoprelievi 100 here.
                rrcd4.Fields("importodepositi").Value = .Fields("importoprelievi").Value
                rrcd4.Fields("importoprelievi").Value = .Fields("importodepositi").Value

                rrcd4.Fields("eurodepositi").Value = .Fields("europrelievi").Value
                rrcd4.Fields("europrelievi").Value = .Fields("eurodepositi").Value

                ' A negative value in one column is moved, sign flipped, into the other column.
                ' Example: europrelievi -50 and eurodepositi 20 become eurodepositi 50 and
                ' europrelievi 0, so the earlier 20 is replaced. The euro pair is handled first,
                ' then the importo pair.
                If rrcd4.Fields("europrelievi").Value < 0 Then
                    rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                    rrcd4.Fields("europrelievi").Value = 0
                End If

                If rrcd4.Fields("eurodepositi").Value < 0 Then
                    rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                    rrcd4.Fields("eurodepositi").Value = 0
                End If

                If rrcd4.Fields("importoprelievi").Value < 0 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                    rrcd4.Fields("importoprelievi").Value = 0
                End If

                If rrcd4.Fields("importodepositi").Value < 0 Then
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                    rrcd4.Fields("importodepositi").Value = 0
                End If


                ' The account comes from F_ProgettiDebiti_V_Ong. IdGruppo and idprogetto are then
                ' derived from that account through Conto_Collegato and Progetto_Collegato.
                rrcd4.Fields("idconto").Value = F_ProgettiDebiti_V_Ong()
                rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                rrcd4.Fields("IdValuta").Value = .Fields("IdValuta").Value
                rrcd4.Fields("DataReport").Value = .Fields("DataReport").Value
                rrcd4.Fields("idsede").Value = Id_SedeGlobale
                rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
                rrcd4.Fields("numerotransazione").Value = iii
                rrcd4.Fields("Ref_Nr").Value = .Fields("Ref_Nr").Value

                ' Badge is written only when F_UsaBadge accepts the account; otherwise the field
                ' keeps whatever default the new row has.
                If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                    rrcd4.Fields("Badge").Value = P_Badge
                End If

                rrcd4.Fields("Spunta").Value = 0
                rrcd4.Fields("definito").Value = 0
                rrcd4.Fields("Correzione").Value = 0
                rrcd4.Fields("QuotaDeduzione").Value = 0


                ' From here on, runtime errors in this procedure no longer stop it. Failures are
                ' detected only through the Err.Number check that follows each Update.
                On Error Resume Next
                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                ' When IdValuta is 1001, the importo columns are overwritten with the already
                ' normalised euro columns.
                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                End If

                rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

                ' Err is cleared just before Update so that the check below sees only an error
                ' raised by the Update itself.
                Err.Clear()
                rrcd4.Update()
                ' On a failed insert the pending row is cancelled, the source recordset closed and
                ' the loop left. Rows already saved for earlier source rows stay in partitadoppia.
                If Err.Number <> 0 Then
                    MsgBox(Err.Description, MsgBoxStyle.Critical)
                    rrcd4.CancelUpdate()
                    .Close()
                    GoTo Chiusura
                End If

                ' This counterpart row copies each amount into the same column as the source, so
                ' together with the mirrored row it balances to zero per column.
                rrcd4.AddNew()
                rrcd4.Fields("idsedeamm").Value = .Fields("idsedeamm").Value
                rrcd4.Fields("dataTransazione").Value = .Fields("dataTransazione").Value
                rrcd4.Fields("dataFattura").Value = .Fields("dataFattura").Value
                rrcd4.Fields("Description").Value = .Fields("Description").Value
                ' When the source row has an origin transaction number (IsNt false), the
                ' form-level Id_conto is used instead of the row's own idconto.
                If Not IsNt(.Fields("Numerotransazioneorigine").Value) Then
                    rrcd4.Fields("idconto").Value = Id_conto
                Else
                    rrcd4.Fields("idconto").Value = .Fields("idconto").Value
                End If
                rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                rrcd4.Fields("idContatto").Value = 0
                rrcd4.Fields("importodepositi").Value = .Fields("importodepositi").Value
                rrcd4.Fields("importoprelievi").Value = .Fields("importoprelievi").Value
                rrcd4.Fields("eurodepositi").Value = .Fields("eurodepositi").Value
                rrcd4.Fields("europrelievi").Value = .Fields("europrelievi").Value

                If rrcd4.Fields("europrelievi").Value < 0 Then
                    rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
                    rrcd4.Fields("europrelievi").Value = 0
                End If

                If rrcd4.Fields("eurodepositi").Value < 0 Then
                    rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
                    rrcd4.Fields("eurodepositi").Value = 0
                End If

                If rrcd4.Fields("importoprelievi").Value < 0 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
                    rrcd4.Fields("importoprelievi").Value = 0
                End If

                If rrcd4.Fields("importodepositi").Value < 0 Then
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
                    rrcd4.Fields("importodepositi").Value = 0
                End If
                rrcd4.Fields("IdValuta").Value = .Fields("IdValuta").Value
                rrcd4.Fields("DataReport").Value = .Fields("DataReport").Value
                rrcd4.Fields("idsede").Value = Id_SedeGlobale
                rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
                ' Unlike the mirrored row, this row also carries idprogettoadmin from the source.
                rrcd4.Fields("idprogettoadmin").Value = .Fields("idprogettoadmin").Value
                rrcd4.Fields("idprogettorendiconto").Value = .Fields("idprogettorendiconto").Value
                rrcd4.Fields("idsedecompetenza").Value = F_SedeProgetto(rrcd4.Fields("idprogettorendiconto").Value)
                rrcd4.Fields("numerotransazione").Value = iii
                rrcd4.Fields("Ref_Nr").Value = .Fields("Ref_Nr").Value

                rrcd4.Fields("Spunta").Value = 0
                rrcd4.Fields("definito").Value = 0
                rrcd4.Fields("Correzione").Value = 0
                On Error Resume Next

                If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                    rrcd4.Fields("Badge").Value = P_Badge
                End If

                rrcd4.Fields("QuotaDeduzione").Value = 0
                On Error Resume Next
                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                End If

                rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
                rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
                Err.Clear()
                rrcd4.Update()
                If Err.Number <> 0 Then
                    MsgBox(Err.Description, MsgBoxStyle.Critical)
                    rrcd4.CancelUpdate()
                    .Close()
                    GoTo Chiusura
                End If


                ' Absolute_Positione grows by Passi only while the sum stays below
                ' ProgressBar1.Maximum. Example: Maximum 100, position 95 and Passi 10 leave the
                ' position at 95.
                .MoveNext()
                If Passi + Absolute_Positione < ProgressBar1.Maximum Then
                    Absolute_Positione = Passi + Absolute_Positione
                End If
                ProgressBar1.Value = Absolute_Positione
            End While
            .Close()
        End With
' This point is reached both after the loop ends and from a failed Update. It closes rrcd3 and the
' partitadoppia append recordset.
Chiusura:
        rrcd3.Close()
        rrcd4.Close()
        Exit Sub
        Resume Chiusura
        Command1_Click(Command1, New System.EventArgs())
    End Sub
#End Region
End Class
