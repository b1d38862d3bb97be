' Saves corrections for a percipiente from form fields into database tables through ADODB
' recordsets on the shared connection cn. Salvataggio_dettaglio writes one detail row to the table
' named by Tabella_Percipienti. It updates the row whose id is Id_Percipienti_dettaglio, or
' appends a row when that id is empty, then clears the id and refreshes the totals.
' SalvataggioIrpefTemp stores the ImpIrpef amount as one row on either the dare side or the avere
' side, then purges rows whose total is zero. Registra validates the header fields and sets
' Errore_Dati when one is missing; otherwise it calls RegistraStipendi and empties the temporary
' header and detail tables.
Partial Friend Class PercipientiCorrezione_14
    Inherits System.Windows.Forms.Form

    Public WithEvents Eurodepositi As System.Windows.Forms.TextBox

    Private Sub SalvataggioIrpefTemp()
        If IsNothing.IsNt(Id_percipienti) Then Exit Sub
        On Error GoTo ErrorHandler
        If IsNothing.IsNt(ImpIrpef.Text) Then
            ' A blank IRPEF amount writes nothing and only removes this percipiente's rows that
            ' net to zero.
            EseguiSqlComm("delete from Percipientiirpef where idPercipienti = " & Id_percipienti & " and (importodare+importoavere) =0")
        Else
            Dim ToVarCom As Double
            sql = "DELETE  from PercipientiIrpef" & NomePc
            cn.Execute(sql)
            ' The preceding delete empties the per-machine table, so the EOF branch normally adds
            ' a fresh row keyed to Id_percipienti.
            rrcd0.Open("Select * from PercipientiIrpef" & NomePc, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            With rrcd0
                If .EOF() = True Then
                    .AddNew()
                    .Fields("IdPercipienti").Value = Id_percipienti
                End If
                .Fields("idconto").Value = ArrContoIrpef
                .Fields("ImportoAvere").Value = 0
                .Fields("ImportoDare").Value = 0
                ToVarCom = CDbl(ImpIrpef.Text) + 0
                ' A positive amount goes to ImportoAvere and zero or a negative amount goes to
                ' ImportoDare. For example, 150 gives Avere 150 and Dare 0, while -20 gives Dare
                ' -20 and Avere 0.
                Select Case ToVarCom
                    Case Is > 0
                        .Fields("ImportoDare").Value = 0
                        .Fields("ImportoAvere").Value = ImpIrpef.Text
                    Case Else
                        .Fields("ImportoDare").Value = ImpIrpef.Text
                        .Fields("ImportoAvere").Value = 0
                End Select
                .Update()
                .Close()
            End With
        End If
        If rrcd0.State <> ADODB.ObjectStateEnum.adStateClosed Then rrcd0.Close()
        EseguiSqlComm("delete from Percipientiirpef where idPercipienti = " & Id_percipienti & " And importodare+importoavere =0")
        Exit Sub
ErrorHandler:
        ' The error number and description are copied before cleanup, so the original error is
        ' what gets re-raised to the caller.
        Dim ErrNumIrpef As Integer = Err.Number
        Dim ErrDescIrpef As String = Err.Description
        If rrcd0.State <> ADODB.ObjectStateEnum.adStateClosed Then
            If rrcd0.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd0.CancelUpdate()
            rrcd0.Close()
        End If
        Err.Raise(ErrNumIrpef, , ErrDescIrpef)
    End Sub

    Private Sub Salvataggio_dettaglio()
        On Error GoTo ErrorHandler
        ' Nothing is saved without an amount, and a missing account or expense code returns focus
        ' to DCBItem.
        If IsNothing.IsNt(Eurodepositi.Text) Then Exit Sub
        If IsNothing.IsNt(Cd_conto) Then DCBItem.Focus() : Exit Sub
        If IsNothing.IsNt(C_spese) Then DCBItem.Focus() : Exit Sub
        If Not IsNothing.IsNt(Id_Percipienti_dettaglio) Then
            TblInput = "Select * from " & Tabella_Percipienti & " where id=" & Id_Percipienti_dettaglio
            rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd1.EOF Then
                rrcd1.AddNew()
            Else : rrcd1.MoveFirst()
            End If
        Else
            TblInput = "Select * from " & Tabella_Percipienti
            rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            rrcd1.AddNew()
        End If
        If IsNothing.IsNt(Id_percipienti) Then MsgBox(S_WrongExp) : GoTo ErrorHandler
        rrcd1.Fields("IdPercipienti").Value = Id_percipienti
        rrcd1.Fields("impiva").Value = Check1.CheckState * 1
        ' When Check1 is not checked, the IRPEF rate is forced to 0 before it is stored.
        If Not Check1.CheckState = 1 Then
            AliquotaIrpef.Text = 0
        End If
        rrcd1.Fields("AliquotaIrpef").Value = AliquotaIrpef.Text
        rrcd1.Fields("idconto").Value = Cd_conto
        rrcd1.Fields("idprogetto").Value = Id_Progetto_conto(Cd_conto)
        rrcd1.Fields("percentualeprogetto").Value = 100
        rrcd1.Fields("importodepositi").Value = 0
        rrcd1.Fields("importoprelievi").Value = 0
        rrcd1.Fields("eurodepositi").Value = Eurodepositi.Text
        rrcd1.Fields("europrelievi").Value = 0
        rrcd1.Fields("idprogettoadmin").Value = C_Donor
        rrcd1.Fields("Description").Value = Cd_descrizione
        ' Ref_Nr is cut to its first 50 characters.
        rrcd1.Fields("Ref_Nr").Value = Mid(Ref_Nr.Text, 1, 50)
        rrcd1.Fields("DataReport").Value = DataReport.Text
        rrcd1.Fields("idconto1").Value = C_spese

        rrcd1.Update()
        rrcd1.Close()
        On Error Resume Next
        On Error Resume Next

        ' Clearing the id makes the next save append a new row instead of overwriting this one.
        Id_Percipienti_dettaglio = Nothing
        Ridimensiona_dettaglio()
        S_Totaleemolumento()
        Totale_Percipienti()
        Exit Sub
ErrorHandler:
        ' Errore tells callers that the detail row was not saved.
        Errore = True
        rrcd1.CancelUpdate()
        rrcd1.Close()
    End Sub

    Private Sub Registra()
        ' Each failed check sets Errore_Dati and returns before anything is registered.
        If Not (Combo1.Text = "Debito" Or Combo1.Text = "Credito") Then MsgBox(S_DebitoCredito) : Errore_Dati = True : Exit Sub
        If IsDate(DataPercipienti.Text) = False Then MsgBox(S_WrongDate) : DataPercipienti.Focus() : Errore_Dati = True : Exit Sub
        If IsNothing.IsNt(C_Contatto) Or IsNothing.IsNt(C_SedeCompetenza) Or IsNothing.IsNt(C_Valuta) Then
            GoTo Errore_Dati
        End If
        If Not IsNothing.IsNt(C_Contatto) Then
            Variabile_passaggio = C_Contatto
            ' The two accounts used for registration are derived from the selected contact.
            C_Conto = IdContoRiLeggi(Variabile_passaggio)
            c_conto1 = IdContoRiLeggi_1(Variabile_passaggio)
        Else
            GoTo Errore_Dati
        End If
        If IsNothing.IsNt(C_ProgettoRendiconto) Then GoTo Errore_Dati
        RegistraStipendi()
        ' Clearing the temporary tables ignores errors, so a failure there cannot undo the
        ' completed registration.
        On Error Resume Next
        Apri_SCTemp()
        EseguiSqlCommTmp("delete from PercipientiTestaTmp")
        EseguiSqlCommTmp("delete  from PercipientiDettaglioTmp")
CancellaTmp:
        Exit Sub
Errore_Dati:
        MsgBox(S_NonCompleto)
        Errore_Dati = True
        Exit Sub
        Errore_Dati = True
        Resume CancellaTmp
    End Sub
End Class
