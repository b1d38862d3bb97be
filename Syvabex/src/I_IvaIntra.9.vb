' Turns a short IVA (VAT) type code from Combo4 into an internal code in tipoiva and adapts the
' form to it. Aggiorna_Iva then posts the rows of the temporary table NomeTemp into partitadoppia.
' Posting normalises the signs of the amounts, stamps shared values, takes a VAT progressive and a
' transaction number, and copies each row with report amounts computed from one rate. The handlers
' and the posting share form-level state: tipoiva, NomeTemp, Nr_Contatore, Nr_ContatorePd and the
' recordsets rrcd4 and rrcd30. Combo4 must be left, so that tipoiva is set, before Aggiorna_Iva
' runs, because the progressive and the descriptions depend on it.
Imports ADODB
Imports ADODB.CursorTypeEnum
Imports ADODB.LockTypeEnum

Partial Friend Class I_IvaIntra
    Inherits System.Windows.Forms.Form

    Private Sub Combo4_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Combo4.SelectedIndexChanged
        ' Only non-empty codes shorter than three characters are used. Here the mapped code goes
        ' to C_TipoIva while tipoiva keeps the raw trimmed text: "PD" leaves tipoiva = "PD" and
        ' sets C_TipoIva = "AR". The KeyPress and Leave handlers overwrite tipoiva itself.
        If Not IsNt(Combo4.Text) And Len(Combo4.Text) < 3 Then
            tipoiva = Trim(Combo4.Text)
            If tipoiva = "P" Then C_TipoIva = "A"
            If tipoiva = "S" Then C_TipoIva = "V"
            If tipoiva = "PD" Then C_TipoIva = "AR"
            If tipoiva = "PS" Then C_TipoIva = "VR"
            ' The sezionale control is enabled before Focus, because a disabled control cannot
            ' take the focus.
            DCSezionale.Enabled = True
            DCSezionale.Focus()
        End If
    End Sub

    Private Sub Combo4_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Combo4.Enter
        ' Selecting the whole text on entry lets the next keystroke replace the code; any failure
        ' of Select is ignored.
        On Error Resume Next
        With Combo4
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Combo4_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Combo4.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' Only Enter (13) and Tab (9) are consumed; marking them handled stops their default
        ' processing, and any other key reaches the combo normally.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            e.Handled = True
            If Not IsNt(Combo4.Text) And Len(Combo4.Text) < 3 Then
                tipoiva = Trim(Combo4.Text)
                ' P becomes A, S becomes V, PD becomes AR and PS becomes VR; any other short code,
                ' such as "VD", stays as typed.
                If tipoiva = "P" Then tipoiva = "A"
                If tipoiva = "S" Then tipoiva = "V"
                If tipoiva = "PD" Then tipoiva = "AR"
                If tipoiva = "PS" Then tipoiva = "VR"
                DCSezionale.Focus()
            End If
        End If
    End Sub

    Private Sub Combo4_Leave(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Combo4.Leave
        ' NumeroFattura is enabled first and may be disabled again below, depending on the final
        ' code.
        Label22.Visible = True
        NumeroFattura.Enabled = True
        ' When the text is empty or three characters or longer, tipoiva keeps its earlier value
        ' and the chains below use that value.
        If Not IsNt(Combo4.Text) And Len(Combo4.Text) < 3 Then
            tipoiva = Trim(Combo4.Text)
            If tipoiva = "P" Then tipoiva = "A"
            If tipoiva = "S" Then tipoiva = "V"
            If tipoiva = "PD" Then tipoiva = "AR"
            If tipoiva = "PS" Then tipoiva = "VR"
        End If

        ' The counterpart label follows the code and Id_LinguaClient: A and AR get the supplier
        ' wording; V, VR and VD get the client wording. "VD" is reached only when typed directly,
        ' since no mapping produces it.
        If tipoiva = "A" Then
            If Id_LinguaClient = "EN" Then Label5.Text = "Supplier" Else Label5.Text = "Fornitore"
        ElseIf tipoiva = "AR" Then
            If Id_LinguaClient = "EN" Then Label5.Text = "Supplier" Else Label5.Text = "Fornitore"
        ElseIf tipoiva = "V" Then
            If Id_LinguaClient = "EN" Then Label5.Text = "Client" Else Label5.Text = "Cliente"
        ElseIf tipoiva = "VR" Then
            If Id_LinguaClient = "EN" Then Label5.Text = "Client" Else Label5.Text = "Cliente"
        ElseIf tipoiva = "VD" Then
            If Id_LinguaClient = "EN" Then Label5.Text = "Client" Else Label5.Text = "Cliente"
        End If

        If tipoiva = "A" Or tipoiva = "AR" Then
            NumeroFattura.Enabled = True
        ElseIf tipoiva = "V" Or tipoiva = "VR" Then
            NumeroFattura.Enabled = False
        ElseIf tipoiva = "VD" Then
            NumeroFattura.Enabled = False
        Else
            ' An unrecognised code, for example "X", clears tipoiva and leaves Label5 unchanged,
            ' so Aggiorna_Iva would receive an empty type.
            tipoiva = ""
        End If
    End Sub

    Private Sub Aggiorna_Iva()
        On Error GoTo L3
        TblInput = "update  " & NomeTemp & " Set importoprelievi = importodepositi * -1 where importodepositi < 0"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " Set importodepositi = importoprelievi * -1 where importoprelievi < 0"
        EseguiSqlComm(TblInput)

        TblInput = "update  " & NomeTemp & " Set europrelievi = eurodepositi * -1 where eurodepositi < 0"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " Set eurodepositi = europrelievi * -1 where europrelievi < 0"
        EseguiSqlComm(TblInput)

        TblInput = "update  " & NomeTemp & " Set importodepositi =0 where importodepositi < 0"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " Set importoprelievi =0 where importoprelievi < 0"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " Set eurodepositi =0  where eurodepositi < 0"
        EseguiSqlComm(TblInput)
        TblInput = "update  " & NomeTemp & " Set europrelievi =0  where europrelievi < 0"
        EseguiSqlComm(TblInput)

        ' Each form-level value that is set is written into every row of NomeTemp, concatenated
        ' into the SQL as a bare number.
        If Not IsNt(C_Pagamento) Then EseguiSqlComm("update " & NomeTemp & " Set    idpagamento = " & C_Pagamento)
        If Not IsNt(C_SedeCompetenza) Then EseguiSqlComm("update " & NomeTemp & " Set    idsedecompetenza = " & C_SedeCompetenza)
        If Not IsNt(C_SedeAmm) Then EseguiSqlComm("update " & NomeTemp & " Set    idsedeamm = " & C_SedeAmm)
        If Not IsNt(C_ProgettoRendiconto) Then EseguiSqlComm("update " & NomeTemp & " Set    idprogettorendiconto = " & C_ProgettoRendiconto)

L0:
        ' Repeats until Nr_Contatore is not null; the progressive depends on Sezionale_Iva and
        ' tipoiva.
        Call AggiornaProgressivoIva(Sezionale_Iva, tipoiva, Nr_Contatore)
        If IsNt(Nr_Contatore) Then GoTo L0
        On Error Resume Next
        EseguiSqlComm("Update  " & NomeTemp & " Set numerofattura = " & Nr_Contatore)
        ' Only V and VR rows with traiva 1 or above 97 get a description. With Nr_Contatore = 125,
        ' V yields 'Fattura N. 125'; both V and VR also copy the number into
        ' NumerofatturaAcquisto.
        If tipoiva = "V" Then
            EseguiSqlComm("Update  " & NomeTemp & " Set Description = 'Fattura N. " & Nr_Contatore & "' where traiva = 1 or traiva > 97")
            EseguiSqlComm("Update  " & NomeTemp & " set NumerofatturaAcquisto =" & Nr_Contatore)
        End If
        If tipoiva = "VR" Then
            EseguiSqlComm("Update  " & NomeTemp & " set Description = 'Accr.N. " & Nr_Contatore & "' where traiva = 1 or traiva > 97")
            EseguiSqlComm("Update  " & NomeTemp & " set NumerofatturaAcquisto = " & Nr_Contatore)
        End If
L1:
        ' Same retry pattern for the journal transaction number, which is then stamped on every
        ' temp row.
        Call AggiornaProgressivoPrimaNotaserie(Nr_ContatorePd)
        If IsNt(Nr_ContatorePd) Then GoTo L1
        EseguiSqlComm("Update  " & NomeTemp & " set NumeroTransazione = " & Nr_ContatorePd)

        ' rrcd4 is a keyset with a pessimistic lock on partitadoppia, used only to append rows
        ' with AddNew; it stays open through the loop.
        rrcd4.Open("select * from partitadoppia where idtransazione =0", cn, adOpenKeyset, adLockPessimistic)
        Nrmov.Text = Nr_ContatorePd

        If Not IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
            C_SedeCompetenza = Sede_progetto(C_ProgettoRendiconto)
        End If
        With rrcd30
            ' **TASSORENDICONTO**
            C_TassoRend = 0
            sql = "SELECT  *"
            sql = sql & vbCrLf & " FROM  "
            sql = sql & vbCrLf & NomeTemp
            .Open(sql, cn, adOpenKeyset, adLockPessimistic)
            If Not .EOF Then
                C_TassoRend = F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("dataFattura").Value, .Fields("idprogettorendiconto").Value)
                C_ValRend = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            End If
            ' Each temp row becomes one new partitadoppia row under transaction Nr_ContatorePd.
            Do While Not .EOF
                On Error GoTo L3
                rrcd4.AddNew()
                rrcd4.Fields("numerotransazione").Value = Nr_ContatorePd
                rrcd4.Fields("idsede").Value = Id_SedeGlobale
                rrcd4.Fields("dataTransazione").Value = rrcd30.Fields("dataTransazione").Value
                rrcd4.Fields("dataFattura").Value = rrcd30.Fields("dataFattura").Value
                rrcd4.Fields("Description").Value = rrcd30.Fields("Description").Value
                rrcd4.Fields("Ref_Nr").Value = rrcd30.Fields("Ref_Nr").Value
                If Not IsDBNull(NrPr.Text) Then
                    rrcd4.Fields("NrPr").Value = NrPr.Text
                End If
                rrcd4.Fields("importodepositi").Value = 0
                rrcd4.Fields("importoprelievi").Value = 0
                rrcd4.Fields("eurodepositi").Value = 0
                rrcd4.Fields("europrelievi").Value = 0
                rrcd4.Fields("IdValuta").Value = rrcd30.Fields("IdValuta").Value
                rrcd4.Fields("europrelievi").Value = rrcd30.Fields("europrelievi").Value
                rrcd4.Fields("eurodepositi").Value = rrcd30.Fields("eurodepositi").Value
                rrcd4.Fields("importodepositi").Value = rrcd30.Fields("importodepositi").Value
                rrcd4.Fields("importoprelievi").Value = rrcd30.Fields("importoprelievi").Value
                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd30.Fields("europrelievi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd30.Fields("eurodepositi").Value
                End If
                rrcd4.Fields("idconto").Value = rrcd30.Fields("idconto").Value
                ' Group and project are derived from the account, not read from the temp row.
                rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
                ' The contact defaults to 0 and is replaced only when the source has one.
                rrcd4.Fields("idcontatto").Value = 0
                If Not IsDBNull(rrcd30.Fields("idContatto").Value) Then
                    rrcd4.Fields("idContatto").Value = rrcd30.Fields("idContatto").Value
                End If
                rrcd4.Fields("DataReport").Value = Data_report.Text
                rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)

                rrcd4.Fields("idprogettorendiconto").Value = rrcd30.Fields("IdProgettoRendiconto").Value
                rrcd4.Fields("IdSedeCompetenza").Value = rrcd30.Fields("IdSedeCompetenza").Value
                rrcd4.Fields("IdSedeAmm").Value = rrcd30.Fields("IdSedeAmm").Value

                rrcd4.Fields("Spunta").Value = False
                rrcd4.Fields("Correzione").Value = False
                rrcd4.Fields("Definito").Value = True
                rrcd4.Fields("SezIva").Value = rrcd30.Fields("SezIva").Value
                rrcd4.Fields("tipoiva").Value = rrcd30.Fields("tipoiva").Value
                rrcd4.Fields("NumeroFattura").Value = rrcd30.Fields("NumeroFattura").Value
                rrcd4.Fields("NumerofatturaAcquisto").Value = rrcd30.Fields("NumerofatturaAcquisto").Value
                rrcd4.Fields("DataFattura").Value = rrcd30.Fields("DataFattura").Value
                rrcd4.Fields("TraIva").Value = rrcd30.Fields("TraIva").Value
                rrcd4.Fields("Aliquota").Value = rrcd30.Fields("Aliquota").Value
                rrcd4.Fields("QuotaDeduzione").Value = rrcd30.Fields("QuotaDeduzione").Value
                ' Rows with Traiva 1 always carry a zero rate and zero deduction share.
                If rrcd4.Fields("Traiva").Value = 1 Then
                    rrcd4.Fields("Aliquota").Value = 0
                    rrcd4.Fields("QuotaDeduzione").Value = 0
                End If
                rrcd4.Fields("TassoCambio").Value = rrcd30.Fields("TassoCambio").Value
                rrcd4.Fields("idpagamento").Value = rrcd30.Fields("idpagamento").Value
                On Error Resume Next
                If F_UsaBadge(rrcd4.Fields("idconto").Value) Then
                    rrcd4.Fields("Badge").Value = rrcd30.Fields("Badge").Value
                    rrcd4.Fields("idContatto").Value = 0
                End If

                rrcd4.Fields("DValuta").Value = 0
                rrcd4.Fields("AValuta").Value = 0
                If rrcd4.Fields("IdValuta").Value = 1001 Then
                    rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
                    rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
                End If
                ' aggiorna report
                rrcd4.Fields("Darerendiconto").Value = rrcd4.Fields("importodepositi").Value * C_TassoRend
                rrcd4.Fields("AvereRendiconto").Value = rrcd4.Fields("importoprelievi").Value * C_TassoRend
                ' aggiorna report
                rrcd4.Fields("IsoValuta").Value = C_ValRend
                rrcd4.Fields("TassoReport").Value = 1 / C_TassoRend
                ' Cn_rcd1Update saves the appended row before the cursor moves to the next temp
                ' row.
                Cn_rcd1Update(rrcd4)
                .MoveNext()
            Loop
            .Close()
        End With
        rrcd4.Close()
        ' Deduction shares left null by the copy become 0, only for this transaction.
        TblInput = "update  PartitaDoppia set QuotaDeduzione = 0 Where QuotaDeduzione IS NULL AND NumeroTransazione =" & Nr_ContatorePd
        EseguiSqlComm(TblInput)
        ' The follow-up procedures all take the new transaction number and run only after every
        ' row has been saved.
        Call P_AggiornaLoco(Nr_ContatorePd, Id_SedeGlobale)
        Call P_AggiornaNrPr(Nr_ContatorePd, Sede_Passaggio)
        Call AggiornaScadenziari(Nr_ContatorePd, Id_SedeGlobale, False)
        Call CheckDifferenceReportNTransazione(Nr_ContatorePd, Id_SedeGlobale)
        Cursor = System.Windows.Forms.Cursors.Default

        Nrmov.Text = Nr_ContatorePd
        DescrizioneRiga.Text = ""
        ' DcProgetto ends with the &H99FFFF background and disabled; the first assignment is
        ' overwritten at once.
        With DcProgetto
            .BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)

            .BackColor = System.Drawing.ColorTranslator.FromOle(&H99FFFF)
            .Enabled = False
        End With
        Close_rrcd()
L2:
        Cursor = System.Windows.Forms.Cursors.Default
        Exit Sub

L3:
        ' The error text is shown and execution continues at the statement after the one that
        ' failed.
        MsgBox(Err.Description)
        Resume Next
        Resume L2
    End Sub

End Class
