' Registers the selected supplier payments on the date in Iddata and handles the form's controls.
' Registra_PrimaNota2023 stamps every selected FornitoriPagamenti row with that date. It then
' walks the selected instalments sorted by supplier, project and sede, and inserts one
' FornitoriRatePagamenti row per instalment. At each group break it passes the group's totals to
' Aggiorna_pn2023 and links the group's new rows to C_IdTransazione. EseguiConDataPagato runs each
' dated command with Iddata as its single parameter, and the Excl/Solo handlers keep paired check
' boxes exclusive before calling Ridimensiona.
Partial Friend Class ScadenziariRegistrazionePagamenti
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Groups are contiguous runs of rows, because the query sorts by the three break columns. A
    ''' new group starts when idFornitore changes, when idprogettorendiconto changes, or when
    ''' idsedecompetenza changes while the project id is null or at most 10000001. Each group gets
    ''' its own progressive number and its own Aggiorna_pn2023 posting.
    ''' </summary>
    Private Sub Registra_PrimaNota2023()
        ' A MemIdFornitore of 0 means no group has been opened yet, which is how the first row is
        ' recognised.
        Dim C_idprogettorendiconto, MemIdFornitore, MemImporto, MemImportovaluta As Double
        C_idprogettorendiconto = 0
        MemIdFornitore = 0
        MemImporto = 0
        MemImportovaluta = 0
        ' Any failing statement shows its message and logs the current sql text, then execution
        ' resumes at the next statement rather than aborting the whole registration.
        On Error GoTo errore_gestito
        ' The ? marker is filled by EseguiConDataPagato with the date typed in Iddata, so every
        ' selected payment gets the same DataPagato.
        sql = "Update   FornitoriPagamenti Set DataPagato =? Where Seleziona =1"

        EseguiConDataPagato(sql)
        'aggiorna pagamento
        Dim rrr1 As ADODB.Recordset = rrcd0
        Dim C_lastIdTransazione As Double = 0
        sql = "SELECT Max(idTransazione) from Partitadoppia"
        rrr1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrr1.EOF = False Then
            C_lastIdTransazione = rrr1.Fields(0).Value
        End If
        rrr1.Close()
        rrr1 = Nothing

        ' rrcd25 is opened as an updatable keyset cursor only so that AddNew and Update in the
        ' loop can insert instalment rows through it.
        TblInput = "select * from fornitoriratepagamenti where Id =0"
        rrcd25.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' The inner join on partitadoppia.IDTransazione drops any selected payment without a
        ' matching transaction row. The ORDER BY must stay on idFornitore, idprogettoRendiconto,
        ' idsedecompetenza, or the break logic below would split one group into several.
        sql = "SELECT     TOP (100) PERCENT"
        sql = sql + vbCrLf + " contatti.NomeSocietà,"
        sql = sql + vbCrLf + " FornitoriPagamenti.Seleziona,"
        sql = sql + vbCrLf + " FornitoriDebiti.DataEmissione,"
        sql = sql + vbCrLf + " FornitoriDebiti.NumeroFattura,"
        sql = sql + vbCrLf + " FornitoriDebiti.Descrizione,"
        sql = sql + vbCrLf + " FornitoriPagamenti.DataPagamento,"
        sql = sql + vbCrLf + " FornitoriPagamenti.ImportoPagamento,"
        sql = sql + vbCrLf + " FornitoriPagamenti.ImportoPagamentoVal,"
        sql = sql + vbCrLf + " FornitoriPagamenti.TassoC,"
        sql = sql + vbCrLf + " FornitoriPagamenti.IdValuta,"
        sql = sql + vbCrLf + " FornitoriPagamenti.ID , "
        sql = sql + vbCrLf + " FornitoriPagamenti.IdDebito,"
        sql = sql + vbCrLf + " partitadoppia.idprogettoRendiconto,"
        sql = sql + vbCrLf + " partitadoppia.idsedecompetenza,"
        sql = sql + vbCrLf + " FornitoriPagamenti.idFornitore"
        sql = sql + vbCrLf + " From FornitoriDebiti"
        sql = sql + vbCrLf + " Inner Join FornitoriPagamenti ON FornitoriDebiti.IdDebito = FornitoriPagamenti.IdDebito"
        sql = sql + vbCrLf + " Inner Join contatti ON FornitoriPagamenti.IdFornitore = contatti.IdContatto"
        sql = sql + vbCrLf + " Inner Join partitadoppia ON FornitoriPagamenti.idTransazione = partitadoppia.IDTransazione"
        sql = sql + vbCrLf + " WHERE FornitoriPagamenti.Seleziona = 1 "
        sql = sql + vbCrLf + " Order By"
        sql = sql + vbCrLf + " FornitoriPagamenti.idFornitore"
        sql = sql + vbCrLf + " ,partitadoppia.idprogettoRendiconto"
        sql = sql + vbCrLf + " ,partitadoppia.idsedecompetenza"

        rrcd5.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Tbloutput1 = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(Tbloutput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' MoveLast is done before reading RecordCount so the keyset cursor reports the full count.
        ' For example, a Maximum of 100 and 40 rows gives a step P of 2.5. With no rows the bar
        ' stays hidden and the loop body never runs.
        If rrcd5.EOF = False Then
            rrcd5.MoveLast()
            P = ProgressBar1.Maximum / rrcd5.RecordCount
            PP = 0
            rrcd5.MoveFirst()
            ProgressBar1.Visible = True
        End If
        On Error GoTo errore_gestito
        Do Until rrcd5.EOF = True
            ' The first row opens the first group: it captures the break keys, takes a new
            ' progressive number and zeroes the running totals.
            If MemIdFornitore = 0 Then
                'prima volta
                MemIdFornitore = rrcd5.Fields("idFornitore").Value
                C_idprogettorendiconto = rrcd5.Fields("idprogettorendiconto").Value
                MemNomesocietà = rrcd5.Fields("NomeSocietà").Value
                ' Project ids above 10000001 take their sede from Sede_progetto, while lower or
                ' null ids use the row's own idsedecompetenza. For example, 10000005 goes through
                ' Sede_progetto, but 10000001 keeps the row value.
                If Not IsNt(rrcd5.Fields("idprogettorendiconto").Value) AndAlso rrcd5.Fields("idprogettorendiconto").Value > 10000001 Then
                    C_SedeCompetenza = Sede_progetto(rrcd5.Fields("idprogettorendiconto").Value)
                Else
                    C_SedeCompetenza = rrcd5.Fields("idsedecompetenza").Value
                End If
                ' NrIni is set only for the first group, while NrEnd follows every group, so
                ' together they span the numbers used in this run.
                P_AggiornaNrPr(iii, Id_SedeGlobale)
                AggiornaProgressivoPrimaNotaserie(iii)
                If IsNt(NrIni) Then NrIni = iii
                NrEnd = iii
                MsgBox(S_I_Nome() & rrcd5.Fields("nomesocietà").Value & vbCrLf & S_InfoRcdNr() & iii)
                MemImporto = 0
                MemImportovaluta = 0
            End If
            ' Supplier break: the previous group is closed first, using the totals and keys still
            ' held in the Mem variables, and only then are the keys reloaded from the current row.
            If Not (MemIdFornitore = rrcd5.Fields("idFornitore").Value) Then
                'aggiorna pagamento
                Aggiorna_pn2023(MemImporto, MemImportovaluta, C_idprogettorendiconto, MemIdFornitore)
                ' rrcd25 is closed around the UPDATE and reopened afterwards, so later AddNew
                ' calls continue on a fresh cursor.
                rrcd25.Close()
                ' C_IdTransazione is read after Aggiorna_pn2023 has run. Rows inserted with
                ' idtransazione 0 for this date, the previous supplier and the bank C_IdConto
                ' receive that id, and rows already linked are skipped.
                sql = "UPDATE FornitoriRatePagamenti  set IdTransazione =" & C_IdTransazione
                sql = sql + vbCrLf + " where IdTransazione =0 "
                sql = sql + vbCrLf + "And  DataPagato=?"
                sql = sql + vbCrLf + " And IdFornitore =" & MemIdFornitore
                sql = sql + vbCrLf + " And IdBanca =" & C_IdConto
                EseguiConDataPagato(sql)


                TblInput = "select * from fornitoriratepagamenti where Id =0"
                rrcd25.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                P_AggiornaNrPr(iii, Id_SedeGlobale)
                MemIdFornitore = rrcd5.Fields("idFornitore").Value
                C_idprogettorendiconto = rrcd5.Fields("idprogettorendiconto").Value
                MemNomesocietà = rrcd5.Fields("NomeSocietà").Value
                If Not IsNt(rrcd5.Fields("idprogettorendiconto").Value) AndAlso rrcd5.Fields("idprogettorendiconto").Value > 10000001 Then
                    C_SedeCompetenza = Sede_progetto(rrcd5.Fields("idprogettorendiconto").Value)
                Else
                    C_SedeCompetenza = rrcd5.Fields("idsedecompetenza").Value
                End If

                AggiornaProgressivoPrimaNotaserie(iii)
                If IsNt(NrIni) Then NrIni = iii
                NrEnd = iii


                MsgBox(S_I_Nome() & rrcd5.Fields("nomesocietà").Value & vbCrLf & S_InfoRcdNr() & iii)
                ' The totals are reset here, but the current row's amounts are added after this
                ' block, so the new group's total starts with the row that caused the break.
                MemImporto = 0
                MemImportovaluta = 0
            Else
                ' Project break within the same supplier, using the same closing sequence as the
                ' supplier break.
                If Not (C_idprogettorendiconto = rrcd5.Fields("idprogettorendiconto").Value) Then
                    'aggiorna pagamento
                    Aggiorna_pn2023(MemImporto, MemImportovaluta, C_idprogettorendiconto, MemIdFornitore)
                    rrcd25.Close()
                    sql = "UPDATE FornitoriRatePagamenti  set IdTransazione =" & C_IdTransazione
                    sql = sql + vbCrLf + " where IdTransazione =0 "
                    sql = sql + vbCrLf + "And  DataPagato=?"
                    sql = sql + vbCrLf + " And IdFornitore =" & MemIdFornitore
                    sql = sql + vbCrLf + " And IdBanca =" & C_IdConto
                    EseguiConDataPagato(sql)

                    TblInput = "select * from fornitoriratepagamenti where Id =0"
                    rrcd25.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                    P_AggiornaNrPr(iii, Id_SedeGlobale)
                    MemIdFornitore = rrcd5.Fields("idFornitore").Value
                    C_idprogettorendiconto = rrcd5.Fields("idprogettorendiconto").Value
                    MemNomesocietà = rrcd5.Fields("NomeSocietà").Value
                    If Not IsNt(rrcd5.Fields("idprogettorendiconto").Value) AndAlso rrcd5.Fields("idprogettorendiconto").Value > 10000001 Then
                        C_SedeCompetenza = Sede_progetto(rrcd5.Fields("idprogettorendiconto").Value)
                    Else
                        C_SedeCompetenza = rrcd5.Fields("idsedecompetenza").Value
                    End If

                    AggiornaProgressivoPrimaNotaserie(iii)
                    If IsNt(NrIni) Then NrIni = iii
                    NrEnd = iii


                    MsgBox(S_I_Nome() & rrcd5.Fields("nomesocietà").Value & vbCrLf & S_InfoRcdNr() & iii)
                    MemImporto = 0
                    MemImportovaluta = 0
                Else
                    ' A sede change splits the group only when the sede comes from the row. When a
                    ' project above 10000001 fixes the sede through Sede_progetto, a different row
                    ' idsedecompetenza is ignored.
                    If Not (C_SedeCompetenza = rrcd5.Fields("idsedecompetenza").Value) AndAlso (IsNt(rrcd5.Fields("idprogettorendiconto").Value) OrElse rrcd5.Fields("idprogettorendiconto").Value <= 10000001) Then
                        'aggiorna pagamento
                        Aggiorna_pn2023(MemImporto, MemImportovaluta, C_idprogettorendiconto, MemIdFornitore)
                        rrcd25.Close()
                        sql = "UPDATE FornitoriRatePagamenti  set IdTransazione =" & C_IdTransazione
                        sql = sql + vbCrLf + " where IdTransazione =0 "
                        sql = sql + vbCrLf + "And  DataPagato=?"
                        sql = sql + vbCrLf + " And IdFornitore =" & MemIdFornitore
                        sql = sql + vbCrLf + " And IdBanca =" & C_IdConto
                        EseguiConDataPagato(sql)

                        TblInput = "select * from fornitoriratepagamenti where Id =0"
                        rrcd25.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                        P_AggiornaNrPr(iii, Id_SedeGlobale)
                        MemIdFornitore = rrcd5.Fields("idFornitore").Value
                        C_idprogettorendiconto = rrcd5.Fields("idprogettorendiconto").Value
                        MemNomesocietà = rrcd5.Fields("NomeSocietà").Value
                        If Not IsNt(rrcd5.Fields("idprogettorendiconto").Value) AndAlso rrcd5.Fields("idprogettorendiconto").Value > 10000001 Then
                            C_SedeCompetenza = Sede_progetto(rrcd5.Fields("idprogettorendiconto").Value)
                        Else
                            C_SedeCompetenza = rrcd5.Fields("idsedecompetenza").Value
                        End If

                        AggiornaProgressivoPrimaNotaserie(iii)
                        If IsNt(NrIni) Then NrIni = iii
                        NrEnd = iii


                        MsgBox(S_I_Nome() & rrcd5.Fields("nomesocietà").Value & vbCrLf & S_InfoRcdNr() & iii)
                        MemImporto = 0
                        MemImportovaluta = 0
                    Else
                        'altra rata stesso fornitore

                    End If


                End If
            End If
            'aggiorna totale conto
            MemImporto = MemImporto + rrcd5.Fields("ImportoPagamento").Value
            MemImportovaluta = MemImportovaluta + rrcd5.Fields("ImportoPagamentoVal").Value
            ' Both handler labels lead to the same code, so errors from here on are treated just
            ' like earlier ones.
            On Error GoTo errore_gestito1
            'aggiorna fornitoripagamento 
            'immettere pagamento
            rrcd25.AddNew()
            rrcd25.Fields("idtransazione").Value = 0
            rrcd25.Fields("DataPagato").Value = Iddata.Text
            rrcd25.Fields("IdBanca").Value = C_IdConto
            rrcd25.Fields("IdRata").Value = rrcd5.Fields("id").Value
            rrcd25.Fields("Idvaluta").Value = rrcd5.Fields("Idvaluta").Value
            rrcd25.Fields("idDebito").Value = rrcd5.Fields("idDebito").Value

            rrcd25.Fields("idFornitore").Value = MemIdFornitore
            rrcd25.Fields("ImportoPagato").Value = rrcd5.Fields("ImportoPagamento").Value
            rrcd25.Fields("ImportoPagatoVal").Value = rrcd5.Fields("ImportoPagamentoVal").Value

            rrcd25.Fields("TassoC").Value = rrcd5.Fields("TassoC").Value

            rrcd25.Update()
            ' If rounding pushes PP past Maximum, it restarts at P, so assigning Value never
            ' exceeds the bar's range.
            PP = PP + P
            If PP > ProgressBar1.Maximum Then PP = P
            ProgressBar1.Value = PP
            rrcd5.MoveNext()
        Loop
        ' The last group has no following break, so its totals are posted here, after the loop.
        If IsNt(MemImporto) = False Then
            Aggiorna_pn2023(MemImporto, MemImportovaluta, C_idprogettorendiconto, MemIdFornitore)
        End If
        ' This final UPDATE links the last group's rows, using the same filter as the in-loop
        ' breaks.
        rrcd25.Close()
        sql = "UPDATE FornitoriRatePagamenti  set IdTransazione =" & C_IdTransazione
        sql = sql + vbCrLf + " where IdTransazione =0 "
        sql = sql + vbCrLf + "And  DataPagato=?"
        sql = sql + vbCrLf + " And IdFornitore =" & MemIdFornitore
        sql = sql + vbCrLf + " And IdBanca =" & C_IdConto

        EseguiConDataPagato(sql)
        Close_rrcd()


        Exit Sub
' The sql logged is the last text assigned, which may belong to an earlier statement than the one
' that failed, for example when AddNew raises the error.
errore_gestito:
errore_gestito1:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)

        Resume Next
    End Sub

    ''' <summary>
    ''' Exactly one positional parameter is appended, so any command text passed in must contain a
    ''' single ? marker. CDate raises an error if Iddata does not hold a valid date, and inside
    ''' Registra_PrimaNota2023 that error reaches its handler.
    ''' </summary>
    Private Sub EseguiConDataPagato(ByVal testo As String)
        Dim cmd As New ADODB.Command
        cmd.ActiveConnection = cn
        cmd.CommandType = ADODB.CommandTypeEnum.adCmdText
        cmd.CommandText = testo
        cmd.Parameters.Append(cmd.CreateParameter("DataPagato", ADODB.DataTypeEnum.adDBTimeStamp, ADODB.ParameterDirectionEnum.adParamInput, 0, CDate(Iddata.Text)))
        cmd.Execute()
    End Sub

    ''' <summary>
    ''' On Error Resume Next lets Back_Form run even if Close_rrcd fails, for example on recordsets
    ''' that are not open.
    ''' </summary>
    Private Sub ScadenziariRegistrazionePagamenti_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        Close_rrcd()
        Back_Form()
    End Sub


    ''' <summary>
    ''' Selects all existing text on entry, so typing replaces the previous name.
    ''' </summary>
    Private Sub Nome_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Nome.Enter
        With Nome
            .Select(0, Len(.Text))
        End With

    End Sub

    ''' <summary>
    ''' Enter is swallowed, so the text box does not beep, and it reruns Ridimensiona with the
    ''' current text. Other keys pass through unchanged.
    ''' </summary>
    Private Sub Nome_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Nome.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        'CHECK THE VALUE OF KEYASCII
        'ENTER
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            Ridimensiona()
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
        End If


    End Sub

    ''' <summary>
    ''' Each Excl box is paired with a Solo box, and checking one clears the other. Setting
    ''' CheckState in code does not raise Click, so the paired handlers do not call each other.
    ''' Every change reruns Ridimensiona.
    ''' </summary>
    Private Sub Excl1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Excl1.Click
        If Excl1.CheckState = System.Windows.Forms.CheckState.Checked Then
            Solo1.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        Ridimensiona()
    End Sub
    Private Sub Excl2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Excl2.Click
        If Excl2.CheckState = System.Windows.Forms.CheckState.Checked Then
            Solo2.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        Ridimensiona()
    End Sub
    Private Sub Excl3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Excl3.Click
        If Excl3.CheckState = System.Windows.Forms.CheckState.Checked Then
            Solo3.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        Ridimensiona()
    End Sub

    Private Sub ScadenziariRegistrazionePagamenti_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TraduciFormScadenziariRegistrazionePagamenti()
    End Sub


    Private Sub Excl4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Excl4.Click
        If Excl4.CheckState = System.Windows.Forms.CheckState.Checked Then
            Solo4.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        Ridimensiona()
    End Sub
    ''' <summary>
    ''' Excl5 is paired with Solo6, not Solo5.
    ''' </summary>
    Private Sub Excl5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Excl5.Click
        If Excl5.CheckState = System.Windows.Forms.CheckState.Checked Then
            Solo6.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        Ridimensiona()
    End Sub
    Private Sub Solo1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Solo1.Click
        If Solo1.CheckState = System.Windows.Forms.CheckState.Checked Then
            Excl1.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        Ridimensiona()
    End Sub
    Private Sub Solo2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Solo2.Click
        If Solo2.CheckState = System.Windows.Forms.CheckState.Checked Then
            Excl2.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        Ridimensiona()
    End Sub
    Private Sub Solo3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Solo3.Click
        If Solo3.CheckState = System.Windows.Forms.CheckState.Checked Then
            Excl3.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        Ridimensiona()
    End Sub

    Private Sub Solo4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Solo4.Click
        If Solo4.CheckState = System.Windows.Forms.CheckState.Checked Then
            Excl4.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        Ridimensiona()
    End Sub
    ''' <summary>
    ''' Checking Solo5 changes no other box and only reruns Ridimensiona.
    ''' </summary>
    Private Sub Solo5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Solo5.Click
        If Solo5.CheckState = System.Windows.Forms.CheckState.Checked Then
        End If
        Ridimensiona()
    End Sub
    ''' <summary>
    ''' Solo6 clears Excl5, completing that pairing in both directions.
    ''' </summary>
    Private Sub Solo6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Solo6.Click
        If Solo6.CheckState = System.Windows.Forms.CheckState.Checked Then
            Excl5.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        Ridimensiona()
    End Sub
    Private Sub Ref_Nr_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Ref_Nr.Enter
        With Ref_Nr
            .Select(0, Len(.Text))
        End With

    End Sub


    ''' <summary>
    ''' Opens Partitario for the supplier in the grid's current row. Before that, the top visible
    ''' row index and the current row index are stored in PosStart1 and C_rig.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        If DataGrid1 Is Nothing Then Exit Sub
        If IsNt(DataGrid1.Rows.Count) Then Exit Sub


        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        C_rig = DataGrid1.CurrentRow.Index
        ' A row without an idFornitore leaves Id_Fornitore unchanged and opens nothing.
        If IsNt(DataGrid1.Rows.Item(C_rig).Cells("idFornitore").Value) Then Exit Sub

        Id_Fornitore = DataGrid1.Rows.Item(C_rig).Cells("idFornitore").Value
        If IsNt(Id_Fornitore) Then Exit Sub
        LoadForm("Partitario", False)

    End Sub


End Class
