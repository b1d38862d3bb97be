' Lets the user select rows of a work table (NomeTabella) in DataGrid1 and then post each selected
' row through ChiudiSaldi. Entering a date in Data builds the underlying view with CreaViewConta
' and reloads the form with Inizializza. The account combo is filled on demand with F3, F7, F8 or
' F10. Clicking a spunta cell writes the flag straight to the table, and Command3 later reads only
' rows with spunta = 1. The handlers share form-level state: C_Conto, C_Sede, sql, cn and the
' rrcd0/rrcd4 recordsets. The grid can also be exported to Excel.
Imports ADODB
Imports Excel = Microsoft.Office.Interop.Excel

Partial Friend Class ChiusuraPatrimonialiCAuto
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Clears the chosen account, site and row counter so a new selection starts empty. It does
    ''' nothing while ApriDbSede.Errore is set, so a failed validation in Command3 keeps the user's
    ''' entries on screen.
    ''' </summary>
    Private Sub Prepara_inserimento()

        If ApriDbSede.Errore Then Return


        C_Conto = 0
        DataCombo2.Text = ""


        C_Sede = 0

        DcSedi.Text = ""


        N_riga = 0

    End Sub

    Private Sub Check1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.Click
        Inizializza()
    End Sub

    ''' <summary>
    ''' Validates the descriptive fields, then walks every flagged row in a single pass. Each row is
    ''' either skipped or sent to ChiudiSaldi, and in both cases it is then deleted from the work
    ''' table. Failed checks set ApriDbSede.Errore, so the later Prepara_inserimento leaves the
    ''' entries untouched.
    ''' </summary>
    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click


        If IsNt(Descrizione.Text) Then
            ApriDbSede.Errore = True
            Descrizione.Focus()
            Exit Sub
        End If
        If IsNt(Data.Text) Or Not IsDate(Data.Text) Then
            ApriDbSede.Errore = True

            MsgBox(S_WrongDate)
            Data.Focus()
            Exit Sub
        End If

        If IsNt(DataReg.Text) Or Not IsDate(DataReg.Text) Then
            ApriDbSede.Errore = True

            MsgBox(S_WrongDate)
            DataReg.Focus()
            Exit Sub
        End If

        If IsNt(Data.Text) Or Not IsDate(Data.Text) Then
            ApriDbSede.Errore = True

            MsgBox(S_WrongDate)
            Data.Focus()
            Exit Sub
        End If

        If IsNt(DataReg.Text) Or Not IsDate(DataReg.Text) Then
            ApriDbSede.Errore = True

            MsgBox(S_WrongDate)
            Data.Focus()
            Exit Sub
        End If

' From here on, runtime errors are skipped and execution continues with the next statement,
' until the loop starts.
On Error Resume Next
        If IsNt(DataGrid1.Rows.Count) Then
            Exit Sub
        End If


On Error Resume Next

        ' ControllaDate gets the registration date as both bounds, together with the fixed project
        ' code and the global site. A False result stops the run before any table is touched.
        If Not ControllaDate(CDate(DataReg.Text), CDate(DataReg.Text), 10000001, Identificasede.Id_SedeGlobale) Then
            Exit Sub
        End If

        SalvaSC = True
        SalvaSA = False
        ProgressBar1.Visible = True
        Inizio = 0
        ' The keyset cursor with pessimistic locking is needed because rows are deleted while the
        ' loop runs and RecordCount is read before the loop starts.
        sql = "select * from " & NomeTabella & " where spunta = 1 order by idConto"
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd0.EOF Then
            Close_rrcd()
            Prepara_inserimento()
            Exit Sub
        End If

        ' Moving to the last record makes RecordCount reliable. The progress step is Maximum
        ' divided by that count; for example, Maximum 100 and 4 rows give a step of 25.
        rrcd0.MoveLast()
        PassiBarra = ProgressBar1.Maximum / rrcd0.RecordCount
        PosizioneBarra = 0

        rrcd0.MoveFirst()
' From this point on, a runtime error leaves the loop and goes to ErroreChiusura. Rows already
' deleted stay deleted.
On Error GoTo ErroreChiusura
        Do While Not rrcd0.EOF


            ' The target currency, project, competence site and administrative site are fixed
            ' values. C_Comp and C_Amm are both 1 whichever branch runs.
            C_Valuta = 1001
            C_Progetto = 10000001


            If C_Progetto = 10000001 Then

                C_Comp = 1
                C_Amm = C_Comp


            Else

                C_Comp = 1
                C_Amm = C_Comp

            End If
            ' A row whose project, currency, competence site and administrative site already equal
            ' the targets needs no posting. It jumps straight to the progress update and is still
            ' deleted.
            If rrcd0.Fields("idprogettorendiconto").Value = C_Progetto Then
                If rrcd0.Fields("IdValuta").Value = C_Valuta Then
                    If rrcd0.Fields("IdSedeCompetenza").Value = C_Comp Then
                        If rrcd0.Fields("IdSedeAmm").Value = C_Amm Then
                            GoTo prossimo2
                        End If
                    End If
                End If
            End If


            ' Net amounts are withdrawals minus deposits, in both currency and euro, plus AValuta
            ' minus DValuta. For example, 300 withdrawn and 100 deposited gives importo = 200.
            importo = rrcd0.Fields("importoprelievi").Value - rrcd0.Fields("importodepositi").Value
            Euro = rrcd0.Fields("europrelievi").Value - rrcd0.Fields("eurodepositi").Value
            DValuta = rrcd0.Fields("AValuta").Value - rrcd0.Fields("DValuta").Value

            ' rrcd4 is opened as an updatable recordset on partitadoppia filtered to idtransazione
            ' 0 before ChiudiSaldi is called with the four target codes.
            Tbloutput1 = "select * from partitadoppia where idtransazione =0"
            rrcd4.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            ChiudiSaldi(C_Progetto, C_Comp, C_Amm, C_Valuta)



prossimo2:
            ' The position wraps to 0 instead of reaching Maximum. With a step of 25 and Maximum
            ' 100, the positions are 25, 50, 75, and then 0 on the fourth row.
            If PosizioneBarra + PassiBarra < ProgressBar1.Maximum Then
                PosizioneBarra = PosizioneBarra + PassiBarra
            Else
                PosizioneBarra = 0
            End If

            ProgressBar1.Value = CInt(PosizioneBarra)

            rrcd0.Delete()

            rrcd0.MoveNext()
        Loop

        Close_rrcd()


        ' Inizio is reset to 0 before the loop, so the message shows whatever the loop left in
        ' Inizio and Fine.
        MsgBox(S_InfoRegTra & CStr(Inizio) & S_InfoAnd & CStr(Fine))
        Sede_Passaggio = 0
        ProgressBar1.Visible = False

        Prepara_inserimento()
        CalcolaTotali()
        Ridimensiona()
        Exit Sub

' On an error the message is shown, the recordsets are closed and the bar is hidden. The form is
' not reset and totals are not recalculated.
ErroreChiusura:
        MsgBox(Err.Description)
        Close_rrcd()
        ProgressBar1.Visible = False

    End Sub


    ''' <summary>
    ''' Forgets the chosen site and account before reloading, so Inizializza sees no filter.
    ''' </summary>
    Private Sub Command9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command9.Click
        C_Sede = 0
        C_Conto = 0
        Inizializza()

    End Sub

    Private Sub DataCombo2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo2.KeyUp

        ' Delete without Shift clears the account and offers to remove every flag. Answering No
        ' only refreshes totals and layout.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            C_Conto = 0

            If MsgBox(S_Ask_UnFlagtAll, MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton1 Or MsgBoxStyle.Question) = MsgBoxResult.No Then
                CalcolaTotali()
                Ridimensiona()

                Exit Sub
            End If

            ' The first statement clears spunta on every row. The second repeats the clear,
            ' restricted to the chosen competence site when IsNt reports C_Sede as set.
            sql = "Update " & NomeTabella
            sql = sql & vbCrLf & " set spunta = 0 "


            EseguiSqlComm(sql)
            sql = "Update " & NomeTabella
            sql = sql & vbCrLf & " set spunta = 0 "
            sql = sql & vbCrLf & " "
            If IsNt(C_Sede) = False Then
                sql = sql & vbCrLf & " where  idsedecompetenza = " & CStr(C_Sede)
            End If
            EseguiSqlComm(sql)

            CalcolaTotali()
            Ridimensiona()
        End If
        ' Lists only accounts present in ContaPatrimonialiOng, shown and sorted as report code
        ' followed by name. The text box is then refilled for the current C_Conto, with errors
        ' ignored.
        If eventArgs.KeyCode = 118 And eventArgs.Shift = 0 Then ' F7 da conto piano
            sql = "SELECT     P.IdConto, P.ContoReport + ' ' + P.NomeConto AS nomeconto"
            sql = sql + vbCrLf & " FROM conti AS P "
            sql = sql + vbCrLf & " where exists (select idconto "
            sql = sql + vbCrLf & "  from ContaPatrimonialiOng where ContaPatrimonialiOng.idconto = P.IdConto)"
            sql = sql + vbCrLf & " order by  P.ContoReport + ' ' + P.NomeConto"

            CaricaCB(DataCombo2, sql, "nomeconto", "IdConto")
On Error Resume Next
            DataCombo2.Text = CaricaValore("conti", "ContoReport + ' ' + NomeConto", "idconto", C_Conto)

        End If
        ' The list is ordered by name, and the text shown for the current account is built
        ' with the name first as well.
        If eventArgs.KeyCode = 119 And eventArgs.Shift = 0 Then ' F8 da conto piano
            sql = "SELECT     P.IdConto, P.NomeConto + ' ' +  P.ContoReport AS nomeconto"
            sql = sql + vbCrLf & " FROM conti AS P "
            sql = sql + vbCrLf & " where exists (select idconto "
            sql = sql + vbCrLf & "  from ContaPatrimonialiOng where ContaPatrimonialiOng.idconto = P.IdConto)"
            sql = sql + vbCrLf & " order by  P.NomeConto + ' ' +  P.ContoReport"
            CaricaCB(DataCombo2, sql, "nomeconto", "IdConto")
On Error Resume Next
            DataCombo2.Text = CaricaValore("conti", "NomeConto + ' ' + ContoReport", "idconto", C_Conto)
        End If



        ' Adds a second set to the list: accounts in idmastro 2 to 3 that are not in
        ' ContaPatrimonialiOng but have partitadoppia rows where the administrative and competence
        ' sites differ. It keeps only those whose summed euro or currency difference is nonzero;
        ' deposits of 100 against withdrawals of 100 in both sum to 0, so that account is left
        ' out.
        If eventArgs.KeyCode = 113 And eventArgs.Shift = 0 Then ' F3
            sql = "SELECT     P.IdConto, P.ContoReport + ' ' + P.NomeConto AS nomeconto"
            sql = sql + vbCrLf & " FROM conti AS P "
            sql = sql + vbCrLf & " where exists (select idconto "
            sql = sql + vbCrLf & "  from ContaPatrimonialiOng where ContaPatrimonialiOng.idconto = P.IdConto)"
            sql = sql + vbCrLf & " Union"
            sql = sql + vbCrLf & " SELECT     C.IdConto, C.ContoReport + ' ' + C.NomeConto AS nomeconto"
            sql = sql + vbCrLf & " FROM        conti AS C "
            sql = sql + vbCrLf & " where exists (select idconto From "
            sql = sql + vbCrLf & " partitadoppia AS P "
            sql = sql + vbCrLf & " where idconto = C.IdConto"
            sql = sql + vbCrLf & " and  (NOT (IdSedeAmm = IdSedeCompetenza))    "
            sql = sql + vbCrLf & " GROUP BY IDConto"
            sql = sql + vbCrLf & " HAVING      (NOT (SUM(EuroDepositi - EuroPrelievi) = 0) OR NOT (SUM(ImportoDepositi - ImportoPrelievi) = 0)) "
            sql = sql + vbCrLf & " )"


            sql = sql + vbCrLf & " AND "
            sql = sql + vbCrLf & " (c.idmastro between 2 and 3)"
            sql = sql + vbCrLf & "   AND (NOT EXISTS"
            sql = sql + vbCrLf & " (SELECT     idconto"
            sql = sql + vbCrLf & " From ContaPatrimonialiOng"
            sql = sql + vbCrLf & " WHERE      (idconto = C.IDConto)))"

            ' Nomeconto here is the output alias, so sorting follows the displayed text, which
            ' starts with the report code.
            sql = sql + vbCrLf & " order by Nomeconto"


            CaricaCB(DataCombo2, sql, "nomeconto", "IdConto")
On Error Resume Next
            DataCombo2.Text = CaricaValore("conti", "ContoReport + ' ' + NomeConto", "idconto", C_Conto)

        End If

        ' Builds the same union as F3, but the text puts the account name first, so the list is
        ' sorted by description.
        If eventArgs.KeyCode = 121 And eventArgs.Shift = 0 Then  ' F10 ordinato per Descrizione
            sql = "SELECT     "
            sql = sql + vbCrLf & " P.IdConto as idconto, "
            sql = sql + vbCrLf & " P.NomeConto + ' ' +  P.ContoReport AS nomeconto"
            sql = sql + vbCrLf & " FROM conti AS P "
            sql = sql + vbCrLf & " where exists (select idconto "
            sql = sql + vbCrLf & "  from ContaPatrimonialiOng where ContaPatrimonialiOng.idconto = P.IdConto)"
            sql = sql + vbCrLf & " Union"
            sql = sql + vbCrLf & " SELECT     "
            sql = sql + vbCrLf & " C.IdConto, C.NomeConto + ' ' +  C.ContoReport AS nomeconto"
            sql = sql + vbCrLf & " FROM        conti AS C "

            sql = sql + vbCrLf & " where exists (select idconto from partitadoppia AS P "
            sql = sql + vbCrLf & " where idconto = C.IdConto"
            sql = sql + vbCrLf & " and    (NOT (IdSedeAmm = IdSedeCompetenza)) "
            sql = sql + vbCrLf & "  "
            sql = sql + vbCrLf & " GROUP BY IDConto"
            sql = sql + vbCrLf & " HAVING  (NOT (SUM(EuroDepositi - EuroPrelievi) = 0) OR NOT (SUM(ImportoDepositi - ImportoPrelievi) = 0))"
            sql = sql + vbCrLf & " ) "
            sql = sql + vbCrLf & " AND "
            sql = sql + vbCrLf & " (c.idmastro between 2 and 3)"
            sql = sql + vbCrLf & "   AND (NOT EXISTS"
            sql = sql + vbCrLf & " (SELECT     idconto"
            sql = sql + vbCrLf & "       From ContaPatrimonialiOng"
            sql = sql + vbCrLf & " WHERE      (idconto = C.IDConto)))"
            sql = sql + vbCrLf & " order by Nomeconto"
On Error Resume Next
            CaricaCB(DataCombo2, sql, "nomeconto", "IdConto")

On Error Resume Next
            DataCombo2.Text = CaricaValore("conti", "NomeConto + ' ' + ContoReport", "idconto", C_Conto)

        End If

    End Sub

    ''' <summary>
    ''' Stores the selected account id and moves to the date. Under Resume Next, a value that cannot
    ''' convert leaves C_Conto unchanged.
    ''' </summary>
    Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted

        If DataCombo2.SelectedValue Is Nothing Then
            Exit Sub
        End If


On Error Resume Next
        C_Conto = CDbl(DataCombo2.SelectedValue)

        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)

        Data.Focus()

    End Sub

    ''' <summary>
    ''' Selecting the whole text lets typing replace the current account name.
    ''' </summary>
    Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter
        With DataCombo2
            DataCombo2.Select(0, Len(DataCombo2.Text))
        End With
    End Sub


    ''' <summary>
    ''' Enter moves on to the date only once an account is set; otherwise focus stays on the combo.
    ''' </summary>
    Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress

        If Asc(e.KeyChar) = 13 Then
            If Not IsNt(C_Conto) Then
                Data.Focus()
            End If
        End If


    End Sub

    ''' <summary>
    ''' Stores the chosen site id in C_Sede, which the unflag-all update on the account combo uses
    ''' as its filter, and moves on to the account combo.
    ''' </summary>
    Private Sub DcSedi_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcSedi.SelectionChangeCommitted

        If DcSedi.SelectedValue Is Nothing Then
            Exit Sub
        End If


        Cursor = System.Windows.Forms.Cursors.Default
        C_Sede = CDbl(DcSedi.SelectedValue)

        DcSedi.Text = DcSedi.GetItemText(DcSedi.SelectedItem)

        DataCombo2.Focus()


    End Sub

    ''' <summary>
    ''' Entering the box clears the chosen site, so the city lookup runs with C_Sede at 0. A site
    ''' has to be picked again each time.
    ''' </summary>
    Private Sub DcSedi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcSedi.Enter

        C_Sede = 0


        DcSedi.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
        DcSedi.Select(0, Len(DcSedi.Text))

    End Sub


    Private Sub DcSedi_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcSedi.KeyPress


        ' Both Enter (13) and Tab (9) move on to the account combo.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            DataCombo2.Focus()
        End If


    End Sub

    ''' <summary>
    ''' Delete clears only the stored site id; the text in the box stays as it is.
    ''' </summary>
    Private Sub DcSedi_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcSedi.KeyUp

        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            C_Sede = 0
        End If


    End Sub

    ''' <summary>
    ''' Resets the shared transaction, site and row counters before closing, so they do not carry
    ''' over to the next use.
    ''' </summary>
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click

        N_transizione = 0
        Sede_Passaggio = 0
        N_riga = 0

        Me.Close()
    End Sub

    ''' <summary>
    ''' Copies the whole grid through the clipboard into the ExpForm sheet at A1. It fixes row
    ''' height, autofits, then deletes column A, shifting the rest left, before saving under the
    ''' form's name.
    ''' </summary>
    Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click

        If DataGrid1 Is Nothing Then
            Exit Sub
        End If


        GetExcel(NomeFolderTemp & "\ExpForm.xlsx")

        MyXl.Application.Visible = True
        FocusSheet("ExpForm")

        DataGrid1.SelectAll()
        Clipboard.SetDataObject(DataGrid1.GetClipboardContent())

        xlSheet.Range("A1").Activate()
        xlSheet.Paste()
        xlSheet.Cells.Select()


        xlSheet.Cells.RowHeight = 14.4

        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()

        xlSheet.Columns("A:A").Select()
        MyXl.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)
        Dim NomeModulo As String

        NomeModulo = Me.Name


        SalvaXls(NomeModulo)

    End Sub

    ''' <summary>
    ''' An empty date defaults to 31 December of the year after F_DataBilancio. For example, a
    ''' balance date in 2023 gives 31/12/2024.
    ''' </summary>
    Private Sub Data_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data.Enter
        Cursor = System.Windows.Forms.Cursors.Default

        If IsNt(Data.Text) Then
            Data.Text = CStr(DateSerial(Year(F_DataBilancio()) + 1, 12, 31))
        End If


        With Data
            .Select(0, Len(.Text))
        End With
    End Sub


    ''' <summary>
    ''' On Enter, Formatta_data normalises the text, and valida is read right after it. When valida
    ''' is false the text is reselected and nothing else happens.
    ''' </summary>
    Private Sub Data_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then


            If Not IsNt(Data.Text) Then
                Val_Data = Data.Text


                Formatta_data(Val_Data, valida)
                If Not valida Then
                    With Data
                        .Select(0, Len(.Text))
                    End With

                    Exit Sub
                End If

                ' The accepted date is copied to the registration date too. The view is rebuilt
                ' from 1 January of the year after F_DataBilancio up to this date before the form
                ' reloads.
                Data.Text = Val_Data
                DataReg.Text = Val_Data
                CreaViewConta(DateSerial(Year(F_DataBilancio()) + 1, 1, 1), CDate(Data.Text), 0)

                Inizializza()
                DataReg.Focus()


            End If
        End If
    End Sub


    ''' <summary>
    ''' Only clicks on the spunta column (name compared case-insensitively) do anything. The new
    ''' value from ControllaCheckCell is written to the table at once, and Command3 reads it from
    ''' there later.
    ''' </summary>
    Private Sub DataGrid1_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGrid1.CellClick

On Error Resume Next
        If DataGrid1 Is Nothing Then
            Exit Sub
        End If
        If IsNt(DataGrid1.Rows.Count) Then
            Exit Sub
        End If


        Dim titolo As String, Valore As Integer
        titolo = DataGrid1.Columns.Item(e.ColumnIndex).Name
        If (LCase(titolo) = "spunta") Then
        Else
            Exit Sub

        End If

        Valore = ControllaCheckCell(DataGrid1, e.ColumnIndex)

        ' The scroll position and current row index are saved before the update, since
        ' Ridimensiona runs afterwards.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index

        sql = "update " & NomeTabella & " set Spunta= " & CStr(Valore)

        ' The row is identified by its idtransazione taken from the grid's current row, not from
        ' the clicked row index in the event arguments.
        sql = sql & vbCrLf & " where  idtransazione=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idtransazione").Value
        cn.Execute(sql)

On Error Resume Next
        Ridimensiona()

    End Sub

End Class
