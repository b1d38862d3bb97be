' Holds the button handlers of the year-end closing form: one copies the grid into an Excel sheet
' and saves it, one clears the spunta flag on every row of the NomeTabellaCPO table, and the rest
' validate the project, branch, description and the two date boxes before calling a processing
' routine, most then reloading the list with CaricaChiusureCPONEW. The handlers share the form's
' C_Progetto, C_Sede and C_ContoF selections, the Errore flag, the nr_recordCPO counter and the
' sql string. ButCPO8 walks the flagged rows of NomeTabellaCPO, passes each to Estingui and then
' hands the first and last registration numbers to P_AggiornaLocoSerie.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Partial Friend Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Pastes the whole grid at A1 of the ExpForm sheet in the workbook at
    ''' NomeFolderTemp\ExpForm.xlsx, so the sheet layout follows what GetClipboardContent returns.
    ''' After sizing rows and columns it removes column A, shifting the rest left. It then saves
    ''' under a name built from ChiusuraProgetto and the project text, e.g. ChiusuraProgetto plus
    ''' ABC gives ChiusuraProgettoABC.
    ''' </summary>
    Private Sub ButCPO1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButCPO1.Click

        Dim FileNameNoEstensione As String
        With DataGridCPO
            If DataGridCPO Is Nothing Then Exit Sub
            Dim ftp As String
            ftp = ValmeRio.VariabiliComuni.NomeFolderTemp & "\ExpForm.xlsx"

            GestisciExcel.GetExcel(ftp)

            GestisciExcel.MyXl.Application.Visible = True
            GestisciExcel.FocusSheet("ExpForm")

            ' SelectAll is needed because GetClipboardContent copies only the selected cells; the
            ' copy replaces whatever the user had on the clipboard.
            DataGridCPO.SelectAll()
            Clipboard.SetDataObject(DataGridCPO.GetClipboardContent())
            GestisciExcel.xlSheet.Range("A1").Activate()
            GestisciExcel.xlSheet.Paste()
            GestisciExcel.xlSheet.Cells.Select()
            ' A fixed row height of 14.4 is set first; the AutoFit calls that follow then resize
            ' columns and rows to the pasted text.
            GestisciExcel.xlSheet.Cells.RowHeight = 14.4
            GestisciExcel.xlSheet.Cells.EntireColumn.AutoFit()
            GestisciExcel.xlSheet.Cells.EntireRow.AutoFit()
            'Scrivo per l'esportazione che voglio la colonna dalla cella A:A e quindi una intera colonna
            GestisciExcel.xlSheet.Columns("A:A").Select
            'cancello A:A e traslo tutto verso sinistra
            GestisciExcel.MyXl.Selection.Delete(Microsoft.Office.Interop.Excel.XlDirection.xlToLeft)
            FileNameNoEstensione = "ChiusuraProgetto"

            ' A control's Text is a String and never DBNull, so the project text is always
            ' appended; an empty box leaves the name as ChiusuraProgetto.
            If IsDBNull(DcProgettoL.Text) = False Then FileNameNoEstensione = FileNameNoEstensione & DcProgettoL.Text

            GestisciExcel.SalvaXls(FileNameNoEstensione)
            Exit Sub
        End With


    End Sub
    ''' <summary>
    ''' After a Yes, one statement resets spunta to 0 on every row of NomeTabellaCPO.
    ''' RidimensionaCPO redraws the grid, and the debit, credit and balance boxes are set to 0 with
    ''' two decimals, shown as 0,00 or 0.00 depending on regional settings. This keeps the totals in
    ''' step with a list that has nothing flagged.
    ''' </summary>
    Private Sub ButCPO2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ButCPO2.Click


        If MsgBox(S_Ask_UnFlagtAll(), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Exit Sub
        End If
        sql = "update " & NomeTabellaCPO & " set spunta = 0"
        EseguiSqlComm(sql)
        RidimensionaCPO()
        TDareCPO.Text = FormatNumber(0, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
        TAvereCPO.Text = FormatNumber(0, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
        SaldoCPO.Text = FormatNumber(0, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
        On Error Resume Next

    End Sub
    ''' <summary>
    ''' Requires a project, both dates filled and accepted by IsDate, and a description; a blank
    ''' description only moves focus, with no message. The confirmation comes before the branch
    ''' check, so for project 10000001 without a branch the user confirms and is then sent to DCSede
    ''' with nothing done.
    ''' </summary>
    Private Sub ButCPO3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ButCPO3.Click

        If IsNothing.IsNt(C_Progetto) Then
            MsgBox(S_WrongData)
            Exit Sub
        End If

        If IsNothing.IsNt(DataFine.Text) Then
            MsgBox(S_WrongData)
            Exit Sub
        End If
        If IsNothing.IsNt(DataTransazione.Text) Then
            MsgBox(S_WrongData)
            Exit Sub
        End If
        If IsDate(DataTransazione.Text) = False Then
            MsgBox(S_WrongData)
            Exit Sub
        End If
        If IsDate(DataFine.Text) = False Then
            MsgBox(S_WrongData)
            Exit Sub

        End If
        If IsNothing.IsNt(DescrizioneCPO.Text) Then
            DescrizioneCPO.Focus()
            Exit Sub

        End If
        If MsgBox(S_Sicuro(), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub


        If IsNothing.IsNt(C_Sede) And C_Progetto = 10000001 Then
            DCSede.Focus()
            Exit Sub
        End If

        AggiornaLgg_TrasfPr(C_Progetto, DataFine.Text, DataTransazione.Text, DescrizioneCPO.Text, C_Sede)
        CaricaChiusureCPONEW()
    End Sub
    Private Sub ButCPO4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ButCPO4.Click

        ' The first test uses And, so it rejects only when project, branch and C_ContoF are all
        ' empty; a missing project alone is caught further down with S_SelProj and Errore set to
        ' True.
        If IsNothing.IsNt(C_Progetto) And IsNothing.IsNt(C_Sede) And IsNothing.IsNt(C_ContoF) Then
            MsgBox(S_WrongData)
            Exit Sub
        End If

        If IsNothing.IsNt(DataFine.Text) Then
            MsgBox(S_WrongData)
            Exit Sub
        End If
        If IsNothing.IsNt(DataTransazione.Text) Then
            MsgBox(S_WrongData)
            Exit Sub
        End If
        If IsDate(DataTransazione.Text) = False Then
            MsgBox(S_WrongData)
            Exit Sub
        End If
        If IsDate(DataFine.Text) = False Then
            MsgBox(S_WrongData)
            Exit Sub

        End If
        If IsNothing.IsNt(DescrizioneCPO.Text) Then
            DescrizioneCPO.Focus()
            Exit Sub

        End If

        If IsNothing.IsNt(C_Progetto) Then
            Errore = True
            MsgBox(S_SelProj)
            Exit Sub
        End If
        If IsNothing.IsNt(C_Sede) And C_Progetto = 10000001 Then
            DCSede.Focus()
            Exit Sub
        End If

        If IsNothing.IsNt(DataFine.Text) Or IsDate(DataFine.Text) = False Then
            Errore = True
            MsgBox(S_WrongDate)
            DataFine.Focus() : Exit Sub

        End If
        ' ControllaDate must accept the transaction date against DataFine, with both extra
        ' arguments 0, before anything is written; on refusal the handler returns with no message
        ' of its own and Errore left True.
        If Not ControllaDate(DataTransazione.Text, DataFine.Text, 0, 0) Then
            Errore = True : DataFine.Focus() : Exit Sub
        End If
        If MsgBox(S_Sicuro(), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        ' nr_recordCPO is reset to 0 before the call and the value it holds afterwards is shown in
        ' Nr_RecordTCPO, so the box reflects this run rather than an earlier one.
        nr_recordCPO = 0
        Aggiorna_CTransito(C_Progetto, DataFine.Text, DataTransazione.Text, DescrizioneCPO.Text, Me.Name, nr_recordCPO)
        Nr_RecordTCPO.Text = nr_recordCPO
        CaricaChiusureCPONEW()
        Exit Sub

    End Sub
    ''' <summary>
    ''' Asks for confirmation before validating. It then requires any one of project, branch or
    ''' C_ContoF, a description, a transaction date and a valid DataFine accepted by ControllaDate,
    ''' and runs EmptyEuro. Errore is set back to False only once all of these checks have passed.
    ''' </summary>
    Private Sub ButCPO6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ButCPO6.Click


        If MsgBox(S_Sicuro(), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        If IsNothing.IsNt(C_Progetto) And IsNothing.IsNt(C_Sede) And IsNothing.IsNt(C_ContoF) Then
            Errore = True
            MsgBox(S_SelProj)
            Exit Sub
        End If

        If IsNothing.IsNt(DescrizioneCPO.Text) Then
            DescrizioneCPO.Focus() : Exit Sub
        End If

        If IsNothing.IsNt(DataTransazione.Text) Then
            DataTransazione.Focus() : Errore = True : MsgBox(S_SelProj) : Exit Sub
        End If

        If IsNothing.IsNt(DataTransazione.Text) Then
            DataTransazione.Focus() : Errore = True : MsgBox(S_SelProj) : Exit Sub
        End If

        If IsNothing.IsNt(DataFine.Text) Or IsDate(DataFine.Text) = False Then
            Errore = True
            MsgBox(S_WrongDate)
            DataFine.Focus() : Exit Sub

        End If

        If Not ControllaDate(DataTransazione.Text, DataFine.Text, 0, 0) Then
            Errore = True : DataFine.Focus() : Exit Sub
        End If

        Errore = False

        If IsNothing.IsNt(DataFine.Text) Or IsDate(DataFine.Text) = False Then
            Errore = True
            MsgBox(S_WrongDate)
            DataFine.Focus() : Exit Sub

        End If

        nr_recordCPO = 0
        If IsNothing.IsNt(C_Sede) And C_Progetto = 10000001 Then
            DCSede.Focus()
            Exit Sub
        End If

        ' CBool of CheckState maps Unchecked (0) to False and both Checked (1) and Indeterminate
        ' (2) to True.
        EmptyEuro(C_Progetto, DataFine.Text, DataTransazione.Text, DescrizioneCPO.Text, Me.Name, nr_recordCPO, CBool(Check2CPO.CheckState))
        Nr_RecordTCPO.Text = nr_recordCPO
        CaricaChiusureCPONEW()
        Exit Sub


    End Sub
    ''' <summary>
    ''' Same checks and order as ButCPO6, but EmptyPd receives no project code, only the dates,
    ''' description, form name, counter and checkbox; the 10000001 branch check still depends on
    ''' C_Progetto.
    ''' </summary>
    Private Sub ButCPO7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ButCPO7.Click

        If MsgBox(S_Sicuro(), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        If IsNothing.IsNt(C_Progetto) And IsNothing.IsNt(C_Sede) And IsNothing.IsNt(C_ContoF) Then
            Errore = True
            MsgBox(S_SelProj)
            Exit Sub
        End If

        If IsNothing.IsNt(DescrizioneCPO.Text) Then
            DescrizioneCPO.Focus() : Exit Sub
        End If

        If IsNothing.IsNt(DataTransazione.Text) Then
            DataTransazione.Focus() : Errore = True : MsgBox(S_SelProj) : Exit Sub
        End If

        If IsNothing.IsNt(DataTransazione.Text) Then
            DataTransazione.Focus() : Errore = True : MsgBox(S_SelProj) : Exit Sub
        End If

        If IsNothing.IsNt(DataFine.Text) Or IsDate(DataFine.Text) = False Then
            Errore = True
            MsgBox(S_WrongDate)
            DataFine.Focus() : Exit Sub
        End If
        If Not ControllaDate(DataTransazione.Text, DataFine.Text, 0, 0) Then
            Errore = True : DataFine.Focus() : Exit Sub
        End If

        nr_recordCPO = 0
        If IsNothing.IsNt(C_Sede) And C_Progetto = 10000001 Then
            DCSede.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(C_Sede) And C_Progetto = 10000001 Then
            DCSede.Focus()
            Exit Sub
        End If

        EmptyPd(DataFine.Text, DataTransazione.Text, DescrizioneCPO.Text, Me.Name, nr_recordCPO, CBool(Check2CPO.CheckState))
        Nr_RecordTCPO.Text = nr_recordCPO
        CaricaChiusureCPONEW()

        Exit Sub


    End Sub
    ''' <summary>
    ''' Processes each row of NomeTabellaCPO whose spunta is not 0 in turn, advancing the progress
    ''' bar. It then reports the range of registration numbers left in Inizio and Fine by the
    ''' Estingui calls.
    ''' </summary>
    Private Sub ButCPO8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ButCPO8.Click
        If MsgBox(S_Sicuro(), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        If IsNothing.IsNt(C_Progetto) And IsNothing.IsNt(C_Sede) And IsNothing.IsNt(C_ContoF) Then
            Errore = True
            MsgBox(S_SelProj)
            Exit Sub
        End If

        If IsNothing.IsNt(DescrizioneCPO.Text) Then
            DescrizioneCPO.Focus() : Exit Sub
        End If

        If IsNothing.IsNt(DataTransazione.Text) Then
            DataTransazione.Focus() : Errore = True : MsgBox(S_SelProj) : Exit Sub
        End If

        If IsNothing.IsNt(DataTransazione.Text) Then
            DataTransazione.Focus() : Errore = True : MsgBox(S_SelProj) : Exit Sub
        End If

        If IsNothing.IsNt(DataFine.Text) Or IsDate(DataFine.Text) = False Then
            Errore = True
            MsgBox(S_WrongDate)
            DataFine.Focus() : Exit Sub

        End If

        If Not ControllaDate(DataTransazione.Text, DataFine.Text, 0, 0) Then
            Errore = True : DataFine.Focus() : Exit Sub
        End If

        If IsNothing.IsNt(C_Sede) And C_Progetto = 10000001 Then
            DCSede.Focus()
            Exit Sub
        End If
        ProgressBar1.Visible = True

        sql = "select * from " & NomeTabellaCPO & " where not spunta = 0"
        ' A keyset cursor lets RecordCount be read after MoveLast and lets the cursor move back
        ' with MoveFirst.
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' With no flagged rows the recordset is closed and Prepara_inserimentoCPO is called
        ' instead; no range is shown and P_AggiornaLocoSerie is not called.
        If rrcd0.EOF Then
            Close_rrcd()
            Prepara_inserimentoCPO()
            Exit Sub
        End If

        If rrcd0.EOF = False Then
            ProgressBar1.Visible = True
            PassiBarra = 0 : PosizioneBarra = 0
            rrcd0.MoveLast()

            ' Step per row is Maximum divided by the row count, e.g. Maximum 100 and 4 rows give
            ' 25; MoveFirst then returns to the first row for the loop.
            PassiBarra = ProgressBar1.Maximum / rrcd0.RecordCount
            rrcd0.MoveFirst()
        End If
        ' Inizio and Fine start at 0 and are passed to each Estingui call; if none changes them,
        ' the final message reads from 0 to 0.
        Inizio = 0
        Fine = 0

        While rrcd0.EOF = False

            ' From here on, a runtime error while reading a row's branch or currency or settling
            ' it stops the loop over the flagged rows; other errors move on to the next statement.
            ' An amount that cannot be read, such as a NULL one, stays at 0 rather than keeping
            ' the previous row's.
            On Error Resume Next
            ChiusurPerFineEsModuliReg.Importo = 0
            ChiusurPerFineEsModuliReg.Euro = 0
            ChiusurPerFineEsModuliReg.DValuta = 0
            ' Each amount is withdrawals minus deposits, e.g. importoprelievi 150 and
            ' importodepositi 100 give Importo 50; a negative result means deposits were larger.
            ChiusurPerFineEsModuliReg.Importo = rrcd0.Fields("importoprelievi").Value - rrcd0.Fields("importodepositi").Value
            ChiusurPerFineEsModuliReg.Euro = rrcd0.Fields("europrelievi").Value - rrcd0.Fields("eurodepositi").Value
            ChiusurPerFineEsModuliReg.DValuta = rrcd0.Fields("AValuta").Value - rrcd0.Fields("DValuta").Value
            Err.Clear()

            nr_recordCPO = 0
            ' IdSedeCompetenza is later given to Estingui as both its first and second argument.
            Dim IdSedeCompetenza As Double = rrcd0.Fields("IdSedeCompetenza").Value
            Dim IdValuta As Double = rrcd0.Fields("IdValuta").Value
            If Err.Number <> 0 Then Exit While
            Tbloutput1 = "select * from partitadoppia where idtransazione =0"
            ' rrcd4 is opened on partitadoppia rows with idtransazione 0, and any error from that
            ' open is cleared at once, so it never ends the loop.
            rrcd4.Open(Tbloutput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            Err.Clear()
            ' Estingui runs only when IsNt reports Euro as not empty; otherwise the row is skipped
            ' but still advances the progress bar.
            If IsNothing.IsNt(ChiusurPerFineEsModuliReg.Euro) = False Then
                Estingui(IdSedeCompetenza, IdSedeCompetenza, ChiusurPerFineEsModuliReg.Importo, ChiusurPerFineEsModuliReg.Euro, ChiusurPerFineEsModuliReg.DValuta, DataFine.Text, DataTransazione.Text, DescrizioneCPO.Text, Me.Name, nr_recordCPO, CBool(Check2CPO.CheckState), Inizio, Fine)
            End If
            If Err.Number <> 0 Then Exit While

            Nr_RecordTCPO.Text = nr_recordCPO
            ' The bar stops at Maximum on the last row. Example: 3 rows give a step of
            ' 33.33, so the positions are 33.33, 66.67 and then Maximum for the last row, because
            ' 100 is not below 100.
            If PosizioneBarra + PassiBarra < ProgressBar1.Maximum = True Then
                PosizioneBarra += PassiBarra
            Else
                PosizioneBarra = ProgressBar1.Maximum
            End If
            ProgressBar1.Value = PosizioneBarra
            rrcd0.MoveNext()
        End While
        ' Err still holds the error that ended the loop, if any, so its description replaces the
        ' range message. In both cases the recordsets are closed and P_AggiornaLocoSerie runs with
        ' Inizio, Fine and Id_SedeGlobale.
        If Err.Number <> 0 Then MsgBox(Err.Description) Else MsgBox("Numeri di registrazione da " & Inizio & " a " & Fine)
        ProgressBar1.Visible = False
        Close_rrcd()
        CreaViewes_14.P_AggiornaLocoSerie(Inizio, Fine, Id_SedeGlobale)
        CaricaChiusureCPONEW()
    End Sub
    ''' <summary>
    ''' Accepts any one of project, branch or C_ContoF, then requires both dates valid and a
    ''' description, and asks for confirmation only after the branch check.
    ''' Aggiorna_CCreditiDebitiCPO takes no arguments, so it works from state set outside this
    ''' handler, and the list is not reloaded here.
    ''' </summary>
    Private Sub ButCPO9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ButCPO9.Click

        If IsNothing.IsNt(C_Progetto) And IsNothing.IsNt(C_Sede) And IsNothing.IsNt(C_ContoF) Then
            MsgBox(S_WrongData)
            Exit Sub
        End If

        If IsNothing.IsNt(DataFine.Text) Then
            MsgBox(S_WrongData)
            Exit Sub
        End If
        If IsNothing.IsNt(DataTransazione.Text) Then
            MsgBox(S_WrongData)
            Exit Sub
        End If
        If IsDate(DataTransazione.Text) = False Then
            MsgBox(S_WrongData)
            Exit Sub
        End If
        If IsDate(DataFine.Text) = False Then
            MsgBox(S_WrongData)
            Exit Sub

        End If
        If IsNothing.IsNt(DescrizioneCPO.Text) Then
            DescrizioneCPO.Focus()
            Exit Sub

        End If


        If IsNothing.IsNt(C_Sede) And C_Progetto = 10000001 Then
            DCSede.Focus()
            Exit Sub
        End If


        If MsgBox(S_Sicuro(), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        Aggiorna_CCreditiDebitiCPO()

        Exit Sub

    End Sub
End Class
