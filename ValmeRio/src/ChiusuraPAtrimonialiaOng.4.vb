' Each handler acts on a button of this closure form and posts or rebuilds entries for the rows
' ticked in the working table named by NomeTabellaCPO (rows whose spunta is not 0). Each first
' checks the project, the description and the registration and end dates, and for project 10000001
' also a sede, before doing any work. The row-based handlers walk the ticked rows through rrcd0
' and write through rrcd4, an updatable keyset cursor on partitadoppia. They share the
' module-level variables Inizio and Fine with Estingui or ChiudiAEuro, then hand them to
' P_AggiornaLocoSerie. Every successful run ends by reloading the list with CaricaChiusureCPONEW,
' and the progress bar step is recomputed from the row count on each run.
Imports ADODB
Partial Friend Class ChiusuraPAtrimonialiaOng
    Inherits System.Windows.Forms.Form

#Region "OPERAZIONI SU emuria"


    ''' <summary>
    ''' Asks for confirmation, checks the inputs, then calls EmptyPd with the end date, the
    ''' registration date, the description, the form name, the record counter and the check state,
    ''' and shows the returned counter in Nr_RecordTCPO.
    ''' </summary>
    Private Sub ButCPO7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ButCPO7.Click
        Dim DataR As Date
        Dim dataF As Date
        If MsgBox(S_Sicuro(), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        If IsNt(C_Progetto) Then
            Errore = True
            MsgBox(S_SelProj())

            Exit Sub
        End If


        ' An empty description only moves focus back to the field: no message is shown and Errore
        ' is not set.
        If IsNt(DescrizioneCPO.Text) Then
            DescrizioneCPO.Focus()
            Exit Sub
        End If
        If IsNt(DataReg.Text) Then
            DataReg.Focus()
            Errore = True
            MsgBox(S_SelProj())

            Exit Sub
        End If

        ' An empty date was already caught just above, so this test in practice stops only text
        ' that IsDate cannot parse.
        If IsNt(DataReg.Text) Or Not IsDate(DataReg.Text) Then
            DataReg.Focus()
            Errore = True
            MsgBox(S_SelProj())

            Exit Sub
        End If
        If IsNt(DataFine.Text) Or Not IsDate(DataFine.Text) Then
            Errore = True
            MsgBox(S_WrongDate())
            DataFine.Focus()
            Exit Sub
        End If
        ' Both date arguments are filled from DataReg here, so ControllaDate is run with the
        ' registration date in each position.
        DataR = DataReg.Text
        dataF = DataReg.Text
        If ControllaDate(DataR, dataF, C_Progetto, 0) = False Then
            Errore = True
            DataFine.Focus()

            Exit Sub
        End If
        ' The counter is reset before EmptyPd, so the box shows only the records counted in this
        ' run.
        nr_recordCPO = 0
        ' Only project 10000001 requires a sede; for any other project an empty C_Sede passes.
        If IsNt(C_Sede) And C_Progetto = 10000001 Then
            DCSede.Focus()

            Exit Sub
        End If
        If IsNt(C_Sede) And C_Progetto = 10000001 Then
            DCSede.Focus()

            Exit Sub
        End If
        ' The dates are read again here, this time with dataF taken from DataFine, so EmptyPd
        ' receives the end date and the registration date in that order.
        dataF = DataFine.Text
        DataR = DataReg.Text
        EmptyPd(dataF, DataR, DescrizioneCPO.Text, Me.Name, nr_recordCPO, Check2CPO.CheckState)

        Nr_RecordTCPO.Text = nr_recordCPO


        CaricaChiusureCPONEW()
    End Sub


    ''' <summary>
    ''' Runs Estingui for every ticked row, passing its net amounts, then updates the series for the
    ''' posted range and rebuilds the balance queries before reloading.
    ''' </summary>
    Private Sub ButCPO8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ButCPO8.Click
        Dim SedeAmm As Double
        Dim DataR As Date
        Dim dataclose As Date

        If MsgBox(S_Sicuro(), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        If IsNt(C_Progetto) Then
            Errore = True
            MsgBox(S_SelProj())

            Exit Sub
        End If
        If IsNt(DescrizioneCPO.Text) Then
            DescrizioneCPO.Focus()
            Exit Sub
        End If

        If IsNt(DataReg.Text) Then
            DataReg.Focus()
            Errore = True
            MsgBox(S_SelProj())

            Exit Sub
        End If
        If IsNt(DataReg.Text) Or Not IsDate(DataReg.Text) Then
            DataReg.Focus()
            Errore = True
            MsgBox(S_SelProj())

            Exit Sub
        End If
        If IsNt(DataFine.Text) Or Not IsDate(DataFine.Text) Then
            Errore = True
            MsgBox(S_WrongDate())
            DataFine.Focus()
            Exit Sub
        End If

        DataR = DataReg.Text
        Dim dataclose1 As Date
        dataclose1 = DataReg.Text
        If ControllaDate(DataR, dataclose1, C_Progetto, 0) = False Then
            Errore = True
            DataFine.Focus()
            Exit Sub
        End If

        If IsNt(C_Sede) And C_Progetto = 10000001 Then
            DCSede.Focus()

            Exit Sub
        End If
        ProgressBar1.Visible = True

        ' A keyset cursor is used so that RecordCount can be read after MoveLast below to size the
        ' progress steps.
        sql = "select * from " + NomeTabellaCPO + " where not spunta = 0"
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' With no ticked rows nothing is posted: the recordsets are closed and the form is
        ' prepared for insertion instead.
        If rrcd0.EOF Then

            Close_rrcd()
            Prepara_inserimentoCPO()
            Exit Sub
        End If
        If Not rrcd0.EOF Then
            ProgressBar1.Visible = True
            PassiBarra = 0
            PosizioneBarra = 0
            rrcd0.MoveLast()
            ' The bar step is the maximum spread over the rows: with Maximum 100 and 4 rows, each
            ' row advances the bar by 25.
            PassiBarra = (ProgressBar1.Maximum) / rrcd0.RecordCount
            rrcd0.MoveFirst()
        End If

        ' Inizio and Fine start at 0 for each run and are passed to every Estingui call. After the
        ' loop they go to P_AggiornaLocoSerie.
        Inizio = 0
        Fine = 0

        While rrcd0.EOF = False
            ' From here to the end of the procedure a runtime error stops the run and is shown,
            ' and the series update and reload are not done.
            On Error GoTo ErroreCPO8

            ' Net amounts are withdrawals minus deposits. For example, importoprelievi 300 and
            ' importodepositi 120 give importo 180. The currency figure is AValuta minus DValuta.
            importo = rrcd0("importoprelievi").Value - rrcd0("importodepositi").Value
            Euro = rrcd0("europrelievi").Value - rrcd0("eurodepositi").Value
            DValuta = rrcd0("AValuta").Value - rrcd0("DValuta").Value
            nr_recordCPO = 0


            Dim SedeEse As Double
            SedeEse = rrcd0("IdSedeCompetenza").Value

            Dim IdValuta As Double
            IdValuta = rrcd0("IdValuta").Value

            Tbloutput1 = "select * from partitadoppia where idtransazione =0"


            ' rrcd4 is opened only while closed, so the first row opens it and later rows reuse
            ' the same cursor.
            If rrcd4.State = ObjectStateEnum.adStateClosed Then rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not IsNt(Euro) Then
                ' The competence sede is passed in both sede positions.
                Estingui(SedeEse, SedeEse, importo, Euro, DValuta, DataFine.Text, DataReg.Text, DescrizioneCPO.Text, Me.Name, nr_recordCPO, Check2CPO.CheckState, Inizio, Fine)
            End If

            Nr_RecordTCPO.Text = nr_recordCPO
            ' With a step of 25 and Maximum 100 the bar reads 25, 50 and 75, and on the fourth row
            ' 75 + 25 = 100 is not below the maximum, so it wraps to 0.
            If (PosizioneBarra) + PassiBarra < ProgressBar1.Maximum Then
                PosizioneBarra += PassiBarra
            Else
                PosizioneBarra = 0
            End If
            ProgressBar1.Value = PosizioneBarra
            rrcd0.MoveNext()

        End While
        Close_rrcd()

        ' This point is reached only when the loop ends without a runtime error.
        P_AggiornaLocoSerie(Inizio, Fine, Id_SedeGlobale)
        CreaQueryBilanci()
        CaricaChiusureCPONEW()

        Exit Sub
' On error the message is shown, the recordsets are closed and the bar is hidden. The series
' update and the reload are skipped.
ErroreCPO8:
        MsgBox(Err.Description)
        Close_rrcd()
        ProgressBar1.Visible = False
    End Sub

    ''' <summary>
    ''' Unlike the other handlers, this one validates before asking for confirmation and uses the
    ''' same S_WrongData message for every failed check. The work itself is delegated to
    ''' Aggiorna_CCreditiDebitiCPO.
    ''' </summary>
    Private Sub ButCPO9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ButCPO9.Click
        Dim dataclose As Date

        If IsNt(C_Progetto) Then
            MsgBox(S_WrongData())
            Exit Sub
        End If
        If IsNt(DataFine.Text) Then
            MsgBox(S_WrongData())
            Exit Sub
        End If
        If IsNt(DataReg.Text) Then
            MsgBox(S_WrongData())
            Exit Sub
        End If
        If Not IsDate(DataReg.Text) Then
            MsgBox(S_WrongData())
            Exit Sub
        End If
        If Not IsDate(DataFine.Text) Then
            MsgBox(S_WrongData())
            Exit Sub
        End If
        If IsNt(DescrizioneCPO.Text) Then
            DescrizioneCPO.Focus()
            Exit Sub
        End If
        If IsNt(C_Sede) And C_Progetto = 10000001 Then
            DCSede.Focus()
            Exit Sub
        End If
        If MsgBox(S_Sicuro(), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        Aggiorna_CCreditiDebitiCPO()

    End Sub


    ''' <summary>
    ''' Does the same as ButCPO8 but skips project 10000001 rows and passes the administrative sede
    ''' as the second sede. At the end it reports the posted range and clears Sede_Passaggio.
    ''' </summary>
    Private Sub ButCPO10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ButCPO10.Click
        Dim dataclose As Date
        Dim SedeAmm As Double
        If MsgBox(S_Sicuro(), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub


        If IsNt(C_Progetto) Then
            Errore = True
            MsgBox(S_SelProj())

            Exit Sub
        End If
        If IsNt(DescrizioneCPO.Text) Then
            DescrizioneCPO.Focus()
            Exit Sub
        End If
        If IsNt(DataReg.Text) Or Not IsDate(DataReg.Text) Then
            DataReg.Focus()
            Errore = True
            MsgBox(S_SelProj())

            Exit Sub
        End If
        If IsNt(DataReg.Text) Then
            DataReg.Focus()
            Errore = True
            MsgBox(S_SelProj())

            Exit Sub
        End If
        If IsNt(DataFine.Text) Or Not IsDate(DataFine.Text) Then
            Errore = True
            MsgBox(S_WrongDate())
            DataFine.Focus()
            Exit Sub
        End If

        Dim DataR As Date
        Dim dataF As Date
        DataR = DataReg.Text
        dataF = DataReg.Text
        If ControllaDate(DataR, dataF, C_Progetto, 0) = False Then
            Errore = True
            DataFine.Focus()
            Exit Sub
        End If

        If IsNt(C_Sede) And C_Progetto = 10000001 Then
            DCSede.Focus()
            Exit Sub
        End If

        sql = "select * from " + NomeTabellaCPO + " where not spunta = 0"
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd0.EOF Then

            rrcd0.Close()
            Prepara_inserimentoCPO()
            Exit Sub
        End If
        If Not rrcd0.EOF Then
            ProgressBar1.Visible = True
            PassiBarra = 0
            PosizioneBarra = 0
            rrcd0.MoveLast()
            PassiBarra = (ProgressBar1.Maximum) / rrcd0.RecordCount
            rrcd0.MoveFirst()
        End If

        Inizio = 0
        Fine = 0

        While rrcd0.EOF = False
            ' As in ButCPO8, a runtime error inside the loop jumps to the handler at the end, and
            ' the series update and reload are not done.
            On Error GoTo ErroreCPO10

            importo = rrcd0("importoprelievi").Value - rrcd0("importodepositi").Value
            Euro = rrcd0("europrelievi").Value - rrcd0("eurodepositi").Value
            DValuta = rrcd0("AValuta").Value - rrcd0("DValuta").Value
            nr_recordCPO = 0

            ' Rows whose idprogettorendiconto is 10000001 post nothing, but they still advance the
            ' progress bar.
            If Not (rrcd0("idprogettorendiconto").Value = 10000001) Then
                Dim SedeEse As Double
                SedeEse = rrcd0("IdSedeCompetenza").Value
                Dim IdValuta As Double
                ' The variable named IdValuta holds IdSedeAmm here. Estingui therefore receives
                ' the competence sede and the administrative sede, where ButCPO8 passes the
                ' competence sede twice.
                IdValuta = rrcd0("IdSedeAmm").Value
                Tbloutput1 = "select * from partitadoppia where idtransazione =0"
                If rrcd4.State = ObjectStateEnum.adStateClosed Then rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not IsNt(Euro) Then

                    Estingui(SedeEse, IdValuta, importo, Euro, DValuta, DataFine.Text, DataReg.Text, DescrizioneCPO.Text, Me.Name, nr_recordCPO, Check2CPO.CheckState, Inizio, Fine)
                End If

                Nr_RecordTCPO.Text = nr_recordCPO
            End If

            If (PosizioneBarra) + PassiBarra < ProgressBar1.Maximum Then
                PosizioneBarra += PassiBarra
            Else

                PosizioneBarra = 0
            End If
            ProgressBar1.Value = PosizioneBarra
            rrcd0.MoveNext()

        End While

        Close_rrcd()

        P_AggiornaLocoSerie(Inizio, Fine, Id_SedeGlobale)
        ' The message reports the range held in Inizio and Fine after all the Estingui calls.
        MsgBox(S_InfoRegTra() & Inizio & S_InfoAnd() & Fine)
        Sede_Passaggio = 0
        ProgressBar1.Visible = False
        CaricaChiusureCPONEW()

        Exit Sub
ErroreCPO10:
        MsgBox(Err.Description)
        Close_rrcd()
        ProgressBar1.Visible = False
    End Sub


    ''' <summary>
    ''' Calls ChiudiAEuro with currency 1001 for each ticked row that has a non-zero Euro amount and
    ''' is not already in currency 1001 at its own administrative sede.
    ''' </summary>
    Private Sub ButCPO11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ButCPO11.Click

        If MsgBox(S_Sicuro(), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        Dim sedeEse As Double
        If IsNt(C_Progetto) Then
            Errore = True
            MsgBox(S_SelProj())

            Exit Sub
        End If

        If IsNt(DescrizioneCPO.Text) Then
            DescrizioneCPO.Focus()
            Exit Sub
        End If
        If IsNt(DataReg.Text) Or Not IsDate(DataReg.Text) Then
            DataReg.Focus()
            Errore = True
            MsgBox(S_SelProj())

            Exit Sub
        End If

        If IsNt(DataReg.Text) Then
            DataReg.Focus()
            Errore = True
            MsgBox(S_SelProj())

            Exit Sub
        End If
        If IsNt(DataFine.Text) Or Not IsDate(DataFine.Text) Then
            Errore = True
            MsgBox(S_WrongDate())
            DataFine.Focus()
            Exit Sub
        End If

        Dim DataR As Date
        Dim dataF As Date
        DataR = DataReg.Text
        dataF = DataReg.Text
        If ControllaDate(DataR, dataF, C_Progetto, 0) = False Then
            Errore = True
            DataFine.Focus()
            Exit Sub
        End If

        If IsNt(C_Sede) And C_Progetto = 10000001 Then
            DCSede.Focus()
            Exit Sub
        End If

        sql = "select * from " + NomeTabellaCPO + " where not spunta = 0"
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' There is no early exit when no row is ticked: the loop is skipped, but
        ' P_AggiornaLocoSerie is still called with Inizio and Fine at 0 and the list is reloaded.
        If Not rrcd0.EOF Then
            ProgressBar1.Visible = True
            PassiBarra = 0
            PosizioneBarra = 0
            rrcd0.MoveLast()
            PassiBarra = (ProgressBar1.Maximum) / rrcd0.RecordCount
            rrcd0.MoveFirst()

        End If
        Tbloutput1 = "select * from partitadoppia where idtransazione =0"
        ' rrcd4 is opened here before the loop, so the closed-state check inside the loop finds it
        ' already open.
        rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        Inizio = 0
        Fine = 0

        While rrcd0.EOF = False
            On Error GoTo ErroreCPO11

            importo = rrcd0("importoprelievi").Value - rrcd0("importodepositi").Value
            Euro = rrcd0("europrelievi").Value - rrcd0("eurodepositi").Value
            DValuta = rrcd0("AValuta").Value - rrcd0("DValuta").Value
            nr_recordCPO = 0
            If Euro <> 0 Then
                ' A row is processed when its sedi differ or its currency is not 1001. For
                ' example, IdValuta 1001 with competence sede 5 and administrative sede 7 is
                ' processed, while IdValuta 1001 with both sedi equal to 5 is skipped.
                If Not (rrcd0("IdSedeCompetenza").Value = rrcd0("IdSedeAmm").Value) Or Not (rrcd0("IdValuta").Value = 1001) Then
                    sedeEse = rrcd0("IdSedeCompetenza").Value
                    Tbloutput1 = "select * from partitadoppia where idtransazione =0"
                    If rrcd4.State = ObjectStateEnum.adStateClosed Then rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    ' The competence sede fills both sede positions, and 1001 is passed as the
                    ' currency to close to.
                    ChiudiAEuro(sedeEse, sedeEse, 1001, importo, Euro, DValuta, DataFine.Text, DataReg.Text, DescrizioneCPO.Text, Me.Name, nr_recordCPO, Check2CPO.CheckState, Inizio, Fine)

                    Nr_RecordTCPO.Text = nr_recordCPO

                End If
            End If

            If (PosizioneBarra) + PassiBarra < ProgressBar1.Maximum Then
                PosizioneBarra += PassiBarra
            Else
                PosizioneBarra = 0
            End If
            ProgressBar1.Value = PosizioneBarra
            rrcd0.MoveNext()

        End While

        Close_rrcd()

        P_AggiornaLocoSerie(Inizio, Fine, Id_SedeGlobale)

        ProgressBar1.Visible = False

        CaricaChiusureCPONEW()

        Exit Sub
' A runtime error shows its description, closes the recordsets and hides the bar. The series
' update and the reload are skipped.
ErroreCPO11:
        MsgBox(Err.Description)
        Close_rrcd()
        ProgressBar1.Visible = False
    End Sub


#End Region

End Class
