' Checks and saves VAT journal rows in the temporary table NomeTemp and reads related values for
' the same form. Salvataggio runs its checks in a fixed ElseIf order, reports only the first
' failure and sets Errore, and otherwise writes a new row or the row named by N_riga.
' MemorizzaData moves the VAT section's last purchase or sale date forward. Cambio converts an
' amount with a stored exchange rate, and LeggiC_Totalefattura and F_TotaleFattura read the rows
' with TraIva = 1. The account combo's handlers set C_Conto and move focus to the badge or contact
' control, or to the reference field.
Partial Friend Class I_Iva
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Errore is set to True here but never cleared, so a value left from an earlier failed save
    ''' stays until something else resets it.
    ''' </summary>
    Private Sub Salvataggio()
        ' The currency check only shows a message and re-enables DataCombo3. It does not set
        ' Errore, so the ElseIf chain below still runs.
        If Not IsNumeric(C_Valuta) Then
            MsgBox(S_SelCurr)
            DataCombo3.Enabled = True
            DataCombo3.Focus()
        End If
        If Not IsDate(Data.Text) Then
            MsgBox(S_WrongDate)
            Data.Focus()
            Errore = True
        ElseIf Not IsDate(Data_report.Text) Then
            MsgBox(S_WrongDate)
            Data_report.Focus()
            Errore = True
        ElseIf Not IsDate(DataFattura.Text) Then
            MsgBox(S_WrongDate)
            DataFattura.Focus()
            Errore = True
        ElseIf Not IsNumeric(Eurodepositi.Text) Then
            MsgBox(S_WrongAmount)
            Eurodepositi.Focus()
            Errore = True
        ElseIf Not IsNumeric(Europrelievi.Text) Then
            MsgBox(S_WrongAmount)
            Europrelievi.Focus()
            Errore = True
        ElseIf IsNt(C_traiva) Then
            MsgBox(S_NonCompleto)
            Errore = True
        ElseIf IsNt(tipoiva) Then
            MsgBox(S_NonCompleto)
            Errore = True
        ElseIf IsNt(C_Conto) Then
            MsgBox(S_NonCompleto)
            Errore = True
        ElseIf IsNt(C_Contatto) And C_traiva = 1 Then
            MsgBox(S_NonCompleto)
            Errore = True
        ElseIf IsNt(C_Contatto) And C_traiva = 1 Then
            MsgBox(S_NonCompleto)
            Errore = True
        ElseIf ValutaIdeale.F_UsaContatto(C_Conto) And IsNt(C_Contatto) Then
            MsgBox(S_NonCompleto)
            Errore = True
        ElseIf IsNt(Eurodepositi.Text) And IsNt(Europrelievi.Text) And IsNt(ImportoDepositi.Text) And IsNt(ImportoPrelievi.Text) Then
            MsgBox(S_WrongAmount)
            Errore = True
        ElseIf IsNt(DescrizioneRiga.Text) Then
            MsgBox(S_NonCompleto)
            DescrizioneRiga.Focus()
            Errore = True
        Else
            If IsNt(C_Conto) Or IsNt(C_Valuta) Then Exit Sub

            ' An empty N_riga adds a new row. Otherwise the existing row with IDTransazione =
            ' N_riga is edited in place.
            ' A row left pending by a failed save is dropped first, as Close refuses it.
            If rrcd1.State <> ADODB.ObjectStateEnum.adStateClosed Then
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()
            End If
            If IsNt(N_riga) Then
                TblInput = "select * from  " & NomeTemp
                rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                rrcd1.AddNew()
            Else
                TblInput = "select * from  " & NomeTemp & " where IDTransazione=" & N_riga
                rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)
                ' The keyset cursor holds the row matched by IDTransazione, and MoveFirst
                ' positions on it before its fields are overwritten.
                rrcd1.MoveFirst()
            End If

            rrcd1.Fields("idsedecompetenza").Value = C_SedeCompetenza

            rrcd1.Fields("idsede").Value = Id_SedeGlobale
            rrcd1.Fields("dataTransazione").Value = Data.Text
            rrcd1.Fields("idconto").Value = C_Conto
            ' IdGruppo and idprogetto are both derived from the account just written, by reading
            ' it back from the idconto field.
            rrcd1.Fields("IdGruppo").Value = Conto_Collegato(rrcd1.Fields("idconto").Value)
            rrcd1.Fields("idprogetto").Value = Progetto_Collegato(rrcd1.Fields("idconto").Value)

            ' Description is capped at 60 characters. For example, a 75-character text keeps its
            ' first 60, because Mid is 1-based.
            If Len(DescrizioneRiga.Text) < 61 Then
                rrcd1.Fields("Description").Value = DescrizioneRiga.Text
            Else
                rrcd1.Fields("Description").Value = Mid(DescrizioneRiga.Text, 1, 60)
            End If

            rrcd1.Fields("idpagamento").Value = C_Pagamento
            rrcd1.Fields("Ref_Nr").Value = Ref_Nr.Text
            If Not IsDBNull(NrPr.Text) Then rrcd1.Fields("NrPr").Value = NrPr.Text
            rrcd1.Fields("DataReport").Value = Data_report.Text
            rrcd1.Fields("IdValuta").Value = C_Valuta
            rrcd1.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
            rrcd1.Fields("importoprelievi").Value = ImportoPrelievi.Text
            rrcd1.Fields("Europrelievi").Value = Europrelievi.Text
            rrcd1.Fields("importodepositi").Value = ImportoDepositi.Text
            rrcd1.Fields("Eurodepositi").Value = Eurodepositi.Text
            rrcd1.Fields("SezIva").Value = Sezionale_Iva
            rrcd1.Fields("tipoiva").Value = tipoiva
            ' NumeroFattura is always stored as 0. A typed invoice number goes to
            ' NumerofatturaAcquisto, and only when the box is not empty.
            rrcd1.Fields("NumeroFattura").Value = 0
            If Not IsNt(NumeroFattura.Text) Then rrcd1.Fields("NumerofatturaAcquisto").Value = NumeroFattura.Text
            rrcd1.Fields("DataFattura").Value = DataFattura.Text
            rrcd1.Fields("TraIva").Value = C_traiva
            ' idContatto is written only for TraIva 1. Otherwise the field keeps what it had: the
            ' stored value when editing, the default when adding.
            If C_traiva = 1 Then rrcd1.Fields("idContatto").Value = C_Contatto
            If Not IsNt(Aliquota.Text) Then rrcd1.Fields("Aliquota").Value = Aliquota.Text
            ' FormatNumber stores the deduction share with two decimals, so 12,3 becomes 12,30
            ' under the comma-decimal format the form uses.
            If Not IsNt(Detrazione.Text) Then rrcd1.Fields("QuotaDeduzione").Value = FormatNumber(Detrazione.Text, 2)
            rrcd1.Fields("TassoCambio").Value = TassoCambio.Text
            ' The badge comes from the contact for TraIva 1 and from C_Badge otherwise.
            If C_traiva = 1 Then
                rrcd1.Fields("Badge").Value = F_Badge(C_Contatto)
            Else
                rrcd1.Fields("Badge").Value = F_Badge(C_Badge)
            End If

            ' Close after Update frees rrcd1 for the next save. The state check before opening
            ' covers a recordset left open.
            rrcd1.Update()
            rrcd1.Close()

            Dim f As Double
            ' f is the Tipo of the ivatrattamento row whose IdAutoNumber is C_traiva. CaricaIva
            ' runs only strictly between 1 and 10, so Tipo 3 triggers it while 1 or 10 does not.
            f = CaricaValore("ivatrattamento", "Tipo", "IdAutoNumber", C_traiva)
            ' From here on, errors raised here or passed up from CaricaIva and Ridimensiona are
            ' skipped, and the next statement runs.
            On Error Resume Next
            If f > 1 And f < 10 Then
                CaricaIva()
            End If

            Ridimensiona()
            Option12.Checked = True
            N_riga = 0
        End If
    End Sub

    ''' <summary>
    ''' Purchase types A and AR update UltimaDataAcquisti, and sale types V, VR and VD update
    ''' UltimaDatavendite. Each date changes only when Data is later, so it only moves forward:
    ''' stored 10/03 with Data 15/03 updates, while Data 05/03 leaves it. Other tipoiva values leave
    ''' the row untouched.
    ''' </summary>
    Private Sub MemorizzaData()
        On Error Resume Next

        TblInput = " select * from ivasezionale where id = " & Sezionale_Iva
        rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If Not rrcd0.EOF Then
            rrcd0.MoveFirst()

            If tipoiva = "A" Or tipoiva = "AR" Then
                If CDate(Data.Text) > CDate(rrcd0.Fields("UltimaDataAcquisti").Value) Then
                    rrcd0.Fields("UltimaDataAcquisti").Value = Data.Text
                    rrcd0.Update()
                End If
            ElseIf tipoiva = "V" Or tipoiva = "VR" Or tipoiva = "VD" Then
                If CDate(Data.Text) > CDate(rrcd0.Fields("UltimaDatavendite").Value) Then
                    rrcd0.Fields("UltimaDatavendite").Value = Data.Text
                    rrcd0.Update()
                End If
            End If
        End If

        ' rrcd0 is closed even when no section row matched, so the next call can reopen it.
        rrcd0.Close()

        Data.Focus()
    End Sub

    Private Sub Elimina_tmp()
        On Error Resume Next

        sql = "delete  from templgg" & NomePc
        sql = "delete  from " & NomeTempTotali

        ' Only the statement left in sql runs, which empties NomeTempTotali. The totals boxes are
        ' then zeroed in the form's comma-decimal format.
        EseguiSqlComm(sql)

        Ridimensiona()

        Dare.Text = "0,00"
        avere.Text = "0,00"
        saldoeuro.Text = "0,00"
        Saldo1.Text = "0,00"
    End Sub

    ''' <summary>
    ''' Returns 0 when the report date is invalid or empty, no currency code is chosen, or no rate
    ''' row matches. Otherwise it returns the amount divided by the rate, with the rate rounded to
    ''' six decimals.
    ''' </summary>
    Private Function Cambio() As Decimal
        Dim DataCambio As Date
        Dim val0 As Decimal, val As Decimal

        Cambio = 0

        If Not IsDate(Data_report.Text) Or IsNt(Data_report.Text) Then Exit Function

        If IsNt(DataCombo3.Text) Then Exit Function

        ' DateSerial rebuilds the report date without any time part, so the day bounds compare
        ' whole days.
        DataCambio = DateSerial(Year(Data_report.Text), Month(Data_report.Text), Day(Data_report.Text))

        sql = "select * from "
        ' F_UsaUic chooses between the CambiUIC and CambiInfoEuro tables. The filter keeps rates
        ' whose inizio to fine range includes the date, newest Inizio first.
        If ValutaIdeale.F_UsaUic() Then
            sql = sql & vbCrLf & " CambiUIC  "
        Else
            sql = sql & vbCrLf & " CambiInfoEuro  "
        End If

        sql = sql & vbCrLf & " where ("
        sql = sql & vbCrLf & " (inizio <" & StringaData(DataCambio)
        sql = sql & vbCrLf & " or inizio = " & StringaData(DataCambio) & ")"

        sql = sql & vbCrLf & " and  "
        sql = sql & vbCrLf & " (fine >" & StringaData(DataCambio) & ""

        sql = sql & vbCrLf & " or fine = " & StringaData(DataCambio) & ")"

        sql = sql & vbCrLf & ") AND "
        sql = sql & vbCrLf & " ("
        ' Doubling apostrophes keeps a currency code that contains one inside the SQL string
        ' literal.
        sql = sql & vbCrLf & " isoValuta = " & "'" & Replace(DataCombo3.Text, "'", "''")

        sql = sql & "' )"
        sql = sql & vbCrLf & " ORDER BY Inizio desc"

        'legge il tasso di cambio
        val = 0
        ' When both boxes are filled, withdrawals win because they are read last. For C_Valuta
        ' 1001 or lower, val stays 0 and the result is 0.
        If Not IsNt(ImportoDepositi.Text) And C_Valuta > 1001 Then val = ImportoDepositi.Text

        If Not IsNt(ImportoPrelievi.Text) And C_Valuta > 1001 Then val = ImportoPrelievi.Text

        rrcd30.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        On Error Resume Next
        If rrcd30.EOF Or rrcd30.BOF Then
            Cambio = 0
        Else
            If Not IsNt(rrcd30.Fields("Tasso").Value) Then
                val0 = Math.Round(rrcd30.Fields("Tasso").Value * 1000000)
            End If
            If IsNt(val0) Then
                Cambio = 0
            Else
                ' Worked example: val 100 and Tasso 1,25 give val0 1250000, then 100 / 1250000 ×
                ' 1000000 = 80,00.
                Cambio = Math.Round(((val + 0) / val0) * 1000000, 2)
            End If
        End If

        rrcd30.Close()
    End Function

    Private Function LeggiC_Totalefattura() As Decimal
        ' The sign depends on tipoiva. A and VR use withdrawals minus deposits, while V, RA and AR
        ' use deposits minus withdrawals. With 122 withdrawn and nothing deposited, type A gives
        ' 122 and type V gives -122.
        If tipoiva = "A" Or tipoiva = "VR" Then
            TblInput = "SELECT Sum([EuroPrelievi]-[EuroDepositi]) AS TotaleFattura FROM  " & NomeTemp & " WHERE ((( " & NomeTemp & ".TraIva)=1))"
        ElseIf tipoiva = "V" Or tipoiva = "RA" Or tipoiva = "AR" Then
            TblInput = "SELECT Sum([EuroDepositi]-[EuroPrelievi]) AS TotaleFattura FROM  " & NomeTemp & " WHERE ((( " & NomeTemp & ".TraIva)=1))"
        End If

        On Error GoTo Errore

        rrcd21.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

        LeggiC_Totalefattura = 0

        If Not rrcd21.EOF Then
            rrcd21.MoveFirst()

            ' Sum returns Null when no TraIva 1 rows exist, and that case yields 0.
            If Not IsNt(rrcd21.Fields("TotaleFattura").Value) Then
                LeggiC_Totalefattura = rrcd21.Fields("TotaleFattura").Value
            Else
                LeggiC_Totalefattura = 0
            End If
        End If

        rrcd21.Close()

        LeggiC_Totalefattura = Math.Round(LeggiC_Totalefattura, 2)

        Exit Function
' The handler shows the error and resumes at the next statement, so the function still reaches its
' rounding and exit.
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Returns True when the temporary table holds at least one row with TraIva = 1.
    ''' </summary>
    Private Function F_TotaleFattura() As Boolean
        On Error GoTo Errore
        F_TotaleFattura = False

        TblInput = "SELECT Traiva FROM  " & NomeTemp & " WHERE  " & NomeTemp & ".TraIva=1"

        rrcd21.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

        If Not rrcd21.EOF Then F_TotaleFattura = True

        rrcd21.Close()

        Exit Function
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' The Delete key clears the chosen account, both C_Conto and the shown text.
    ''' </summary>
    Private Sub DCBItem_KeyUp(sender As Object, e As KeyEventArgs) Handles DCBItem.KeyUp
        If e.KeyValue = Keys.Delete Then
            C_Conto = 0
            DCBItem.Text = ""
        End If
    End Sub

    Private Sub DCBitem_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCBItem.SelectionChangeCommitted
        If DCBItem.SelectedValue Is Nothing Then
            Exit Sub
        End If

        ' C_Conto takes the combo's SelectedValue. The text is then set from the selected item so
        ' it matches the list display.
        C_Conto = DCBItem.SelectedValue

        DCBItem.Text = DCBItem.GetItemText(DCBItem.SelectedItem)

        If IsNt(C_Conto) Then
            Exit Sub
        End If

        If Not IsNt(C_Conto) Then
            ' Badge accounts open DcBadge on a white background and focus it. Accounts needing no
            ' contact clear C_Contatto, reset DcBadge to Seleziona and jump to Ref_Nr. The
            ' remaining contact accounts enable DcBadge for a choice.
            If ValutaIdeale.F_UsaBadge(C_Conto) Then
                Label43.Text = "Badge"
                DcBadge.Enabled = True
                DcBadge.Visible = True
                DcBadge.Visible = True
                DcBadge.BackColor = ColorTranslator.FromOle(&HFFFFFF)
                DcBadge.Focus()
            ElseIf Not ValutaIdeale.F_UsaContatto(C_Conto) Then
                C_Contatto = 0
                DcBadge.Text = "Seleziona"
                Ref_Nr.Focus()
            Else

                DcBadge.Enabled = True
                DcBadge.Focus()
            End If
        End If

        Exit Sub
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Class
