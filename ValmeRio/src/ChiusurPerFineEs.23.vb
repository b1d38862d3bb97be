' Writes pairs of balancing ledger rows and drives the transfers grid of the form.
' ChiudiSaldiValDisp takes a transaction number and records it in ChiusurPerFineEsModuliReg. It
' then appends two rows under that number to the open recordset rrcd4: one on the account from
' F_IdContoTransitorioE, one on F_ContoTransfers, with the amounts on opposite sides. The caller
' must open rrcd4, and the method closes it on every path. The grid handlers write the spunta
' column to the table named by NomeTabellaC_Trasf, by row id, and then call RidimensionaC_Trasf.
' Ctrl+F3 and a double click hand the current row's ids to another form through shared Id_ fields,
' which are zeroed before and after that form is loaded.
Partial Friend Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The four ByRef parameters are only read here; they fill IdSedeAmm, IdSedeCompetenza,
    ''' idprogettorendiconto and IdValuta on both rows. The rows are written in a fixed order: the
    ''' first row is saved before the second AddNew, so each AddNew starts from a saved recordset.
    ''' </summary>
    Private Sub ChiudiSaldiValDisp(ByRef C_Progetto1 As Double, ByRef C_Comp1 As Double, ByRef C_SedeAmm1 As Double, ByRef C_Valuta1 As Double)

        ' When IsNt holds for both ChiusurPerFineEsModuliReg.Euro and
        ' ChiusurPerFineEsModuliReg.Importo, no row is written. rrcd4 is still closed, as on the
        ' other exits.
        If IsNt(ChiusurPerFineEsModuliReg.Euro) And IsNt(ChiusurPerFineEsModuliReg.Importo) Then
            rrcd4.Close()
            Exit Sub

        End If

        On Error GoTo salta
        ' The value of iii after this call becomes numerotransazione on both rows and is passed to
        ' P_AggiornaLoco, so the pair shares one number.
        ErrorHandling.AggiornaProgressivoPrimaNota(iii)
        DGANr_Record1.Text = iii
        Sede_Passaggio = Identificasede.Id_SedeGlobale

        ' inserisci le due linee; 
        If IsNt(ChiusurPerFineEsModuliReg.N_Trans1) Then
            ' N_Trans1 is set only while IsNt holds for it, and N_Trans2 is set on every call.
            ' After calls with iii 120 and then 121, N_Trans1 is 120 and N_Trans2 is 121.
            ChiusurPerFineEsModuliReg.N_Trans1 = iii
        End If
        ChiusurPerFineEsModuliReg.N_Trans2 = iii

        ' First row: the amounts go on the withdrawal side of the account returned by
        ' F_IdContoTransitorioE.
        With rrcd4
            .AddNew()

            .Fields("idsede").Value = Identificasede.Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = DataTransazione.Text
            .Fields("DataReport").Value = DataTransazione.Text
            .Fields("Description").Value = DescrizioneC_Trasf.Text
            .Fields("Ref_Nr").Value = ""
            Dim Cn As Double
            Cn = Funzioni_leggi_conto_fornitori.F_IdContoTransitorioE()

            .Fields("idconto").Value = Cn
            ' IdGruppo and idprogetto are both derived from the account just stored in idconto, so
            ' that field must be set first.
            .Fields("IdGruppo").Value = Funzioni_base.Conto_Collegato(.Fields("idconto").Value)
            .Fields("idContatto").Value = 0


            ' Badge is written only when F_UsaBadge accepts the account; otherwise the field is
            ' left as AddNew created it.
            If F_UsaBadge(.Fields("idconto").Value) Then .Fields("Badge").Value = "Err "
            .Fields("IdSedeAmm").Value = C_SedeAmm1
            .Fields("idprogettorendiconto").Value = C_Progetto1
            .Fields("IdSedeCompetenza").Value = C_Comp1
            .Fields("IdValuta").Value = C_Valuta1
            .Fields("idprogetto").Value = Funzioni_base.Progetto_Collegato(.Fields("idconto").Value)
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = -1
            ' Every amount field is zeroed first, so no column is left unset whichever branches
            ' below apply.
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0
            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = 0
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0


            .Fields("importodepositi").Value = 0
            ' Importo and Euro go in the withdrawal columns here; the second row puts the same
            ' values in the deposit columns, so the pair balances.
            .Fields("importoprelievi").Value = Importo

            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = Euro

            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = 0
            ' A negative amount moves to the opposite column as a positive one. With Euro = -50,
            ' europrelievi becomes 0 and eurodepositi becomes 50. The check on the other column
            ' then finds no negative, so neither column ends below zero.
            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                .Fields("europrelievi").Value = 0
            End If
            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("eurodepositi").Value = 0
            End If

            ' The same sign rule is applied to the local-currency pair, independently of the euro
            ' pair.
            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                .Fields("importoprelievi").Value = 0
            End If
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("importodepositi").Value = 0
            End If
            ' When IdValuta is 1001, the importo columns are overwritten with the already
            ' normalised euro columns, and Importo has no effect on the row.
            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If

            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0

            ' The ISO code comes from the report currency of the rendiconto project, and the
            ' exchange rate is fixed at 1.
            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1

        End With

        ' Cn_rcd1Update is called on rrcd4 after the row is filled and before the next AddNew
        ' starts the second row.
        Cn_rcd1Update(rrcd4)


        ' Second row: the same transaction, date, description and ids, posted on F_ContoTransfers
        ' with the amounts on the deposit side.
        With rrcd4
            .AddNew()

            .Fields("idsede").Value = Identificasede.Id_SedeGlobale
            .Fields("numerotransazione").Value = iii
            .Fields("dataTransazione").Value = DataTransazione.Text
            .Fields("DataReport").Value = DataTransazione.Text
            .Fields("Description").Value = DescrizioneC_Trasf.Text
            .Fields("Ref_Nr").Value = ""
            .Fields("idconto").Value = F_ContoTransfers
            .Fields("IdGruppo").Value = Funzioni_base.Conto_Collegato(.Fields("idconto").Value)
            .Fields("idContatto").Value = 0

            If F_UsaBadge(.Fields("idconto").Value) Then .Fields("Badge").Value = "Err  "
            .Fields("idprogettorendiconto").Value = C_Progetto1
            .Fields("IdSedeCompetenza").Value = C_Comp1
            .Fields("IdSedeAmm").Value = C_SedeAmm1
            .Fields("IdValuta").Value = C_Valuta1
            .Fields("idprogetto").Value = Funzioni_base.Progetto_Collegato(.Fields("idconto").Value)
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = -1
            .Fields("importodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("europrelievi").Value = 0
            .Fields("DValuta").Value = 0
            .Fields("AValuta").Value = 0
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0
            ' These are the mirror of the first row. With Euro = -50, eurodepositi becomes 0 and
            ' europrelievi becomes 50, the reverse of the first row's 50 on eurodepositi.
            .Fields("importodepositi").Value = Importo
            .Fields("importoprelievi").Value = 0
            .Fields("eurodepositi").Value = Euro
            .Fields("europrelievi").Value = 0
            .Fields("AValuta").Value = DValuta
            If .Fields("europrelievi").Value < 0 Then
                .Fields("eurodepositi").Value = .Fields("europrelievi").Value * -1
                .Fields("europrelievi").Value = 0
            End If
            If .Fields("eurodepositi").Value < 0 Then
                .Fields("europrelievi").Value = .Fields("eurodepositi").Value * -1
                .Fields("eurodepositi").Value = 0
            End If

            If .Fields("importoprelievi").Value < 0 Then
                .Fields("importodepositi").Value = .Fields("importoprelievi").Value * -1
                .Fields("importoprelievi").Value = 0
            End If
            If .Fields("importodepositi").Value < 0 Then
                .Fields("importoprelievi").Value = .Fields("importodepositi").Value * -1
                .Fields("importodepositi").Value = 0
            End If
            .Fields("AValuta").Value = 0
            .Fields("DValuta").Value = 0

            ' The same rule for IdValuta 1001 as on the first row, so both rows treat the currency
            ' alike.
            If .Fields("IdValuta").Value = 1001 Then
                .Fields("importodepositi").Value = .Fields("eurodepositi").Value
                .Fields("importoprelievi").Value = .Fields("europrelievi").Value
            End If
            .Fields("Darerendiconto").Value = 0
            .Fields("AvereRendiconto").Value = 0

            .Fields("IsoValuta").Value = F_ValutaIso(F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1

        End With
        Cn_rcd1Update(rrcd4)

        ' rrcd4 is closed only after both rows have gone through Cn_rcd1Update. P_AggiornaLoco
        ' then receives the same transaction number and site as the rows.
        rrcd4.Close()
        Call P_AggiornaLoco(iii, Identificasede.Id_SedeGlobale)

        Exit Sub
' A failing statement shows its message and ends the method, so no line is saved after a failed
' one; the unsaved line is dropped and rrcd4 is closed, as at the end of the method.
salta:


        MsgBox(Err.Description)
        If rrcd4.State = ADODB.ObjectStateEnum.adStateOpen Then
            If rrcd4.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
            rrcd4.Close()
        End If
        Exit Sub

    End Sub
    ''' <summary>
    ''' A click on the spunta cell flips its value in the database for that row's id and then calls
    ''' RidimensionaC_Trasf. Clicks on any other column do nothing.
    ''' </summary>
    Private Sub DataGridC_Trasf_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridC_Trasf.CellMouseClick
        Dim nome_colonna As String
        Dim Valore_spunta As Integer
        On Error Resume Next

        If DataGridC_Trasf Is Nothing Then Exit Sub

        If IsNt(DataGridC_Trasf.Rows.Count) Then
            Exit Sub

        End If
        ' A click on the header row arrives with RowIndex -1 and is ignored.
        If e.RowIndex < 0 Then Exit Sub
        nome_colonna = DataGridC_Trasf.Columns(e.ColumnIndex).Name

        Select Case LCase(nome_colonna)

            Case "spunta"
                Valore_spunta = ControllaCheckCell(DataGridC_Trasf, e.ColumnIndex)
                ' The scroll position and current row are stored in shared fields before
                ' RidimensionaC_Trasf is called.
                PosStartC_trasf = DataGridC_Trasf.FirstDisplayedScrollingRowIndex
                PosDgvC_trasf = DataGridC_Trasf.CurrentRow.Index
                N_rigaC_Trasf = DataGridC_Trasf.Rows(DataGridC_Trasf.CurrentRow.Index).Cells("id").Value
                ' The value read from the cell is negated before it is written: 1 is written as
                ' -1, -1 as 1, and 0 stays 0.
                Valore_spunta = Valore_spunta * -1
                ' The update targets one row, chosen by the id cell of the current row, in the
                ' table named by NomeTabellaC_Trasf.
                sql = "update " & NomeTabellaC_Trasf & " set spunta = " & Valore_spunta
                sql = sql & vbCrLf & "  where id = " & N_rigaC_Trasf
                EseguiSqlComm(sql)
                On Error Resume Next
                RidimensionaC_Trasf(DataGridC_Trasf)

            Case Else
        End Select

    End Sub

    ''' <summary>
    ''' Handles key shortcuts on the transfers grid: F12 row height, Ctrl+C copy, Ctrl+[ help,
    ''' Ctrl+X and Ctrl+Z to clear or set every flag, and Ctrl+F3 to open the filtered view.
    ''' </summary>
    Private Sub DataGridC_Trasf_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGridC_Trasf.KeyUp
        On Error Resume Next

        If DataGridC_Trasf Is Nothing Then Exit Sub

        PosStart1 = DataGridC_Trasf.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGridC_Trasf.CurrentRow.Index

        ' F12 is tested before the row-count check, so it works even on an empty grid.
        If eventArgs.KeyCode = Keys.F12 Then
            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DataGridC_Trasf.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGridC_Trasf.Rows
                r.Height = 19
            Next
            Exit Sub
        End If

        On Error Resume Next

        If IsNt(DataGridC_Trasf.Rows.Count) Then
            Exit Sub

        End If

        ' Ctrl+C returns at once, before the stored row position is read again.
        If eventArgs.KeyCode = Keys.C And eventArgs.Control Then
            DataToClipboard_da_giraconti()
            Exit Sub
        End If

        PosStart1 = DataGridC_Trasf.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGridC_Trasf.CurrentRow.Index

        ' Ctrl+[ only shows the list of shortcuts.
        If eventArgs.Control And eventArgs.KeyCode = Keys.OemOpenBrackets Then
            MsgBox(S_InfoCtrlZ_SelectAll() & vbCrLf & S_InfoCtrlX_UnSelectAll() & vbCrLf & "F3 - Open View BookKeeping", vbOKOnly)

            Exit Sub
        End If

        ' After a Yes, spunta is set to 0 with one UPDATE per grid row, matched by that row's id
        ' cell. Rows.Count is read again on each pass.
        If eventArgs.Control And eventArgs.KeyCode = Keys.X Then
            If MsgBox(S_Ask_UnFlagtAll(), vbYesNo + vbQuestion) = vbNo Then Exit Sub

            C_rig = 0
            DataGridC_Trasf.Rows(C_rig).Selected = True
            Do Until C_rig = DataGridC_Trasf.Rows.Count


                DataGridC_Trasf.Rows(C_rig).Selected = True
                N_rigaC_Trasf = DataGridC_Trasf.Rows(C_rig).Cells("id").Value
                sql = "update " & NomeTabellaC_Trasf & " set spunta = 0 where id = " & N_rigaC_Trasf
                EseguiSqlComm(sql)

                DataGridC_Trasf.Rows(C_rig).Selected = True

                C_rig = C_rig + 1
            Loop
            ' The grid is passed to RidimensionaC_Trasf once, after all rows are updated.
            RidimensionaC_Trasf(DataGridC_Trasf)
        End If
        ' The same loop as Ctrl+X, but it writes 1 to every row's spunta.
        If eventArgs.Control And eventArgs.KeyCode = Keys.Z Then
            If MsgBox(S_Ask_FlagAll(), vbYesNo + vbQuestion) = vbNo Then Exit Sub

            C_rig = 0
            DataGridC_Trasf.Rows(C_rig).Selected = True
            Do Until C_rig = DataGridC_Trasf.Rows.Count


                DataGridC_Trasf.Rows(C_rig).Selected = True
                N_rigaC_Trasf = DataGridC_Trasf.Rows(C_rig).Cells("id").Value
                sql = "update " & NomeTabellaC_Trasf & " set spunta = 1 where id = " & N_rigaC_Trasf
                EseguiSqlComm(sql)

                DataGridC_Trasf.Rows(C_rig).Selected = True

                C_rig = C_rig + 1
            Loop
            RidimensionaC_Trasf(DataGridC_Trasf)
        End If

        ' Ctrl+F3 presets the filters of MovimentiFiltri_Pd from the current row and this form's
        ' dates, loads that form and hides this one.
        If eventArgs.Control And eventArgs.KeyCode = Keys.F3 Then

            If DataGridC_Trasf Is Nothing Then Exit Sub

            'È NEL CASO CHE NON CI SONO RECORD.........invece di fallire sulla boucle che segue
            On Error Resume Next

            If IsNt(DataGridC_Trasf.Rows.Count) Then
                Exit Sub

            End If

            PosStartC_trasf = DataGridC_Trasf.FirstDisplayedScrollingRowIndex
            PosDgvC_trasf = 0
            PosDgvC_trasf = DataGridC_Trasf.CurrentRow.Index


            ' The shared ids are zeroed, so values left from an earlier call cannot reach the new
            ' form. Only IdSedeCompetenza and idprogetto are then taken from the row.
            Id_conto = 0
            Id_gruppoMastro = 0
            Id_Fornitore = 0
            N_Badge = ""
            Id_Progetto = 0
            Id_SedeAmm = 0
            Id_SedeCompetenza = 0
            Id_Valuta = 0

            If Not IsNt(DataGridC_Trasf.Rows(PosDgvC_trasf).Cells("IdSedeCompetenza").Value) Then Id_SedeCompetenza = DataGridC_Trasf.Rows(PosDgvC_trasf).Cells("IdSedeCompetenza").Value
            If Not IsNt(DataGridC_Trasf.Rows(PosDgvC_trasf).Cells("idprogetto").Value) Then Id_Progetto = DataGridC_Trasf.Rows(PosDgvC_trasf).Cells("idprogetto").Value
            Me.Cursor = Cursors.AppStarting
            ' The check boxes and the date range are set on MovimentiFiltri_Pd before LoadForm, so
            ' they are already in place when it loads.
            MovimentiFiltri_Pd.Check1.CheckState = System.Windows.Forms.CheckState.Checked
            MovimentiFiltri_Pd.Check10.CheckState = System.Windows.Forms.CheckState.Checked
            MovimentiFiltri_Pd.Check13.CheckState = System.Windows.Forms.CheckState.Checked
            MovimentiFiltri_Pd.Check15.CheckState = System.Windows.Forms.CheckState.Checked
            MovimentiFiltri_Pd.Check17.CheckState = System.Windows.Forms.CheckState.Unchecked

            MovimentiFiltri_Pd.Check7.CheckState = System.Windows.Forms.CheckState.Checked
            MovimentiFiltri_Pd.Check11.CheckState = System.Windows.Forms.CheckState.Checked
            MovimentiFiltri_Pd.CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
            MovimentiFiltri_Pd.CheckBox2.CheckState = System.Windows.Forms.CheckState.Unchecked
            MovimentiFiltri_Pd.CheckBox9.CheckState = System.Windows.Forms.CheckState.Unchecked
            MovimentiFiltri_Pd.CheckVD.CheckState = System.Windows.Forms.CheckState.Checked


            MovimentiFiltri_Pd.DataFine.Text = Me.DataFine.Text
            MovimentiFiltri_Pd.DataInizio.Text = Me.DataInizio.Text

            ' Ripeti is set to True both before LoadForm and after Me.Hide.
            Ripeti = True
            Call LoadForm("MovimentiFiltri_Pd", True)
            MovimentiFiltri_Pd.Activate()
            Me.Cursor = Cursors.Default
            Me.Hide()

            Ripeti = True
            ' The ids are zeroed again after loading, so the row's values are in place only while
            ' LoadForm runs.
            Id_conto = 0
            Id_gruppoMastro = 0
            Id_Fornitore = 0
            N_Badge = ""
            Id_Progetto = 0
            Id_SedeAmm = 0
            Id_SedeCompetenza = 0
            Id_Valuta = 0

        End If
    End Sub
    ''' <summary>
    ''' A double click opens Movimenti_mastri_trasf for the current row's site, competence site,
    ''' currency and project, then hides this form.
    ''' </summary>
    Private Sub DataGridC_Trasf_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGridC_Trasf.DoubleClick

        If DataGridC_Trasf Is Nothing Then Exit Sub

        'È NEL CASO CHE NON CI SONO RECORD.........invece di fallire sulla boucle che segue
        On Error Resume Next

        If IsNt(DataGridC_Trasf.Rows.Count) Then
            Exit Sub

        End If

        PosStartC_trasf = DataGridC_Trasf.FirstDisplayedScrollingRowIndex
        PosDgvC_trasf = 0
        PosDgvC_trasf = DataGridC_Trasf.CurrentRow.Index


        Id_conto = 0
        Id_gruppoMastro = 0
        Id_Fornitore = 0
        N_Badge = ""
        Id_Progetto = 0
        Id_SedeAmm = 0
        Id_SedeCompetenza = 0
        Id_Valuta = 0

        ' Each id is copied only when IsNt does not hold for its cell; otherwise it keeps the 0
        ' set above.
        If Not IsNt(DataGridC_Trasf.Rows(PosDgvC_trasf).Cells("IdSedeAmm").Value) Then Id_SedeAmm = DataGridC_Trasf.Rows(PosDgvC_trasf).Cells("IdSedeAmm").Value
        If Not IsNt(DataGridC_Trasf.Rows(PosDgvC_trasf).Cells("IdSedeCompetenza").Value) Then Id_SedeCompetenza = DataGridC_Trasf.Rows(PosDgvC_trasf).Cells("IdSedeCompetenza").Value
        If Not IsNt(DataGridC_Trasf.Rows(PosDgvC_trasf).Cells("IdValuta").Value) Then Id_Valuta = DataGridC_Trasf.Rows(PosDgvC_trasf).Cells("IdValuta").Value


        If Not IsNt(DataGridC_Trasf.Rows(PosDgvC_trasf).Cells("idprogetto").Value) Then Id_Progetto = DataGridC_Trasf.Rows(PosDgvC_trasf).Cells("idprogetto").Value
        Me.Cursor = Cursors.AppStarting
        ' The start date depends on Id_Progetto, so it must come after the project id is read; the
        ' end date is this form's DataFine.
        Movimenti_mastri_trasf.DataInizio.Text = F_DateStart(Id_Progetto)
        Movimenti_mastri_trasf.DataFine.Text = DataFine.Text

        Call LoadForm("Movimenti_mastri_trasf", True)
        Me.Hide()

        ' The shared ids are cleared after loading, as in the Ctrl+F3 path.
        Id_conto = 0
        Id_gruppoMastro = 0
        Id_Fornitore = 0
        N_Badge = ""
        Id_Progetto = 0
        Id_SedeAmm = 0
        Id_SedeCompetenza = 0
        Id_Valuta = 0
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' All the text is selected on entry, so typing replaces the previous description.
    ''' </summary>
    Private Sub DescrizioneC_Trasf_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DescrizioneC_Trasf.Enter
        With DescrizioneC_Trasf
            .Select(0, Len(.Text))
        End With

    End Sub
    Private Sub DescrizioneC_Trasf_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DescrizioneC_Trasf.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter (13) and Tab (9) are marked handled and move focus to Command2C_Trasf instead of
        ' reaching the text box.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            On Error Resume Next
            Me.Command2C_Trasf.Focus()
        End If
    End Sub

    ''' <summary>Ctrl+C on the transfers grid: its selected cells go to the clipboard, with the headers.</summary>
    Private Sub DataToClipboard_da_giraconti()
        Clipboard.SetDataObject(DataGridC_Trasf.GetClipboardContent)
    End Sub
End Class
