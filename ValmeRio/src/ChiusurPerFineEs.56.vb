' Handles closing balances for a date range over a working table whose name is held in
' NomeTabellaCPr_Cr, shown in DataGridCPr_Cr. Double-clicking a grid row presets the movement
' filter form MovimentiFiltri_Pd with this form's dates and the row's project, shows it and hides
' this form. Button31 checks its inputs, turns Sel = -1 rows into Sel = 1, then makes four passes
' over the table with the same recordset rrcd0, so each pass closes it before the next opens it.
' The first pass calls RegistraEstCrIntroiti for each selected row. The other three pass a balance
' and an account/contact pair to DGAChiudiSaldiDcIntroiti, and all four move ProgressBar1 by a
' shared step.
Partial Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes the selected row's idprogetto into Id_Progetto, copies DataInizio and DataFine into
    ''' MovimentiFiltri_Pd, sets its check boxes, shows it and hides this form.
    ''' </summary>
    Private Sub DataGridCPr_Cr_DoubleClick(eventSender As Object, eventArgs As EventArgs) Handles DataGridCPr_Cr.DoubleClick
        If DataGridCPr_Cr Is Nothing Then Exit Sub
        ' From here on, a failing statement, such as reading CurrentRow when no row is current,
        ' passes control to the next statement instead of raising.
        On Error Resume Next
        If IsNt(DataGridCPr_Cr.Rows.Count) Then Exit Sub


        ' Keeps the first visible row index and the current row index; x and y get the same two
        ' values.
        PosStartCPr_Cr = DataGridCPr_Cr.FirstDisplayedScrollingRowIndex
        PosDgvCPr_Cr = DataGridCPr_Cr.CurrentRow.Index
        x = PosDgvCPr_Cr
        y = PosStartCPr_Cr

        ' Every filter id is zeroed so that only the project read from this row carries over to
        ' the filter form.
        Id_conto = 0
        Id_gruppoMastro = 0
        Id_Fornitore = 0
        N_Badge = ""
        Id_Progetto = 0
        Id_SedeAmm = 0
        Id_SedeCompetenza = 0
        Id_Valuta = 0


        ' Id_Progetto takes the cell value only when IsNt does not flag the cell; otherwise it
        ' stays 0.
        If Not IsNt(DataGridCPr_Cr.Rows(PosDgvCPr_Cr).Cells("idprogetto").Value) Then Id_Progetto = DataGridCPr_Cr.Rows(PosDgvCPr_Cr).Cells("idprogetto").Value

        Cursor = Cursors.AppStarting

        F_FiltraInroiti = True
        MovimentiFiltri_Pd.DataInizio.Text = DataInizio.Text
        MovimentiFiltri_Pd.DataFine.Text = DataFine.Text

        ' In this first block Check1 is unchecked and then checked again a few lines later, so it
        ' ends up Checked.
        MovimentiFiltri_Pd.Check10.CheckState = CheckState.Checked
        MovimentiFiltri_Pd.Check7.CheckState = CheckState.Checked
        MovimentiFiltri_Pd.Check1.CheckState = CheckState.Unchecked

        MovimentiFiltri_Pd.DataInizio.Text = DataInizio.Text
        MovimentiFiltri_Pd.DataFine.Text = DataFine.Text
        MovimentiFiltri_Pd.Check1.CheckState = CheckState.Checked
        MovimentiFiltri_Pd.Check7.CheckState = CheckState.Checked
        MovimentiFiltri_Pd.CheckBox2.CheckState = CheckState.Checked
        MovimentiFiltri_Pd.CheckBox1.CheckState = CheckState.Checked
        MovimentiFiltri_Pd.Check17.CheckState = CheckState.Unchecked

        MovimentiFiltri_Pd.CheckBox9.CheckState = CheckState.Unchecked
        MovimentiFiltri_Pd.Check13.CheckState = CheckState.Checked


        ' The same dates and check states are applied again after TreatForms.LoadForm, so they
        ' hold whatever state LoadForm leaves the form in.
        TreatForms.LoadForm("MovimentiFiltri_Pd", True)
        MovimentiFiltri_Pd.DataInizio.Text = DataInizio.Text
        MovimentiFiltri_Pd.DataFine.Text = DataFine.Text
        MovimentiFiltri_Pd.Check1.CheckState = CheckState.Checked
        MovimentiFiltri_Pd.Check7.CheckState = CheckState.Checked
        MovimentiFiltri_Pd.CheckBox2.CheckState = CheckState.Checked
        MovimentiFiltri_Pd.CheckBox1.CheckState = CheckState.Checked
        MovimentiFiltri_Pd.Check17.CheckState = CheckState.Unchecked

        MovimentiFiltri_Pd.CheckBox9.CheckState = CheckState.Unchecked
        MovimentiFiltri_Pd.Check13.CheckState = CheckState.Checked

        MovimentiFiltri_Pd.Activate()
        Cursor = Cursors.Default

        ' Hide keeps this form instance and its grid alive instead of disposing it.
        Me.Hide()
        Ripeti = True

        ' The ids are cleared again once the filter form is activated, so later reads of these
        ' variables here see 0 and an empty N_Badge.
        Id_conto = 0
        Id_gruppoMastro = 0
        Id_Fornitore = 0
        N_Badge = ""
        Id_Progetto = 0
        Id_SedeAmm = 0
        Id_SedeCompetenza = 0
        Id_Valuta = 0
    End Sub

    ''' <summary>
    ''' Each missing input puts focus on its control and ends the handler before any table is
    ''' touched. The transaction date must be strictly later than LaDataDef(): a date equal to it
    ''' fails the test and focus returns to DataTransazione.
    ''' </summary>
    Private Sub Button31_Click(sender As Object, e As EventArgs) Handles Button31.Click
        If DataGridCPr_Cr Is Nothing Then Exit Sub
        If IsNt(DataGridCPr_Cr.RowCount) Then Exit Sub
        If IsNt(DataTransazione.Text) Then DataTransazione.Focus() : Exit Sub
        If IsNt(DataInizio.Text) Then DataInizio.Focus() : Exit Sub
        If IsNt(DataFine.Text) Then DataFine.Focus() : Exit Sub
        If IsNt(C_Progetto) And IsNt(C_Sede) Then
        End If
        If IsNt(DescrizioneChiusuraCPr_Cr) Then DescrizioneChiusuraCPr_Cr.Focus() : Exit Sub
        ' On Error Resume Next is only set below, so text that CDate cannot convert raises an
        ' exception here.
        If Not CDate(DataTransazione.Text) > LaDataDef() Then DataTransazione.Focus() : Exit Sub

        On Error Resume Next
        iii = 0
        Inizio = 0
        Fine = 0
        N_TransRR1 = 0
        N_TransRR2 = 0
        ' The transaction date is passed as both bounds together with Id_SedeGlobale and 10000001;
        ' a False result stops the handler before the Sel update.
        If Not ControllaDate(DataTransazione.Text, DataTransazione.Text, 10000001, Id_SedeGlobale) Then Exit Sub
        ProgressBar1.Visible = True


        ' Rows marked -1 become 1, so the select below, which reads only Sel = 1, takes them along
        ' with rows already at 1.
        sql = "UPDATE " + NomeTabellaCPr_Cr + " Set Sel = 1 where Sel = -1 "
        cn.Execute(sql)


        sql = " Select  "
        sql += vbCrLf + "  *"
        sql += vbCrLf + " from " + NomeTabellaCPr_Cr
        sql += vbCrLf + "  where Sel = 1 "
        sql += vbCrLf + " order by IdProgetto"

        ' MoveLast before RecordCount makes the full row count available, and MoveFirst puts the
        ' loop back at the first row.
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' On an empty result the loop does not run and PassiBarra keeps its earlier value.
        If Not rrcd0.EOF Then
            rrcd0.MoveLast()
            N_TransRR1 = 0
            ' Example: a Maximum of 100 with 40 rows gives a step of 2.5. N_TransRR1 is also reset
            ' at the start of this handler.
            PassiBarra = CDbl(ProgressBar1.Maximum) / CDbl(rrcd0.RecordCount)
            ProgressBar1.Visible = True
            PosizioneBarra = 0
            rrcd0.MoveFirst()
        End If
        ' A row whose IdContoPr is flagged by IsNt, or whose Saldo and Saldoe are both flagged,
        ' jumps to a1 and skips RegistraEstCrIntroiti, but it still moves the progress bar.
        Do While Not rrcd0.EOF
            C_valuta1 = rrcd0.Fields("IdValuta").Value
            C_Progetto1 = rrcd0.Fields("idprogetto").Value
            C_Comp = rrcd0.Fields("IdSedeCompetenza").Value
            C_Amm = rrcd0.Fields("IdSedeCompetenza").Value

            If IsNt(rrcd0.Fields("IdContoPr").Value) Then GoTo a1
            sql += vbCrLf + "" + " , IdContoCrHq"
            sql += vbCrLf + "" + " , IdContoCrLoco"
            sql += vbCrLf + "" + " , IdContoPr"
            If IsNt(rrcd0.Fields("Saldo").Value) And IsNt(rrcd0.Fields("Saldoe").Value) Then GoTo a1
            RegistraEstCrIntroiti(C_Comp, C_Progetto1, C_valuta1, CheckIntroiti)
a1:
            ' The bar wraps instead of overflowing. With a Maximum of 100 and a step of 2.5 at
            ' position 97.5, 100 is not below 100, so the position goes back to 0.
            If CDbl(PosizioneBarra) + PassiBarra < ProgressBar1.Maximum Then
                PosizioneBarra += PassiBarra
            Else
                PosizioneBarra = 0
            End If
            ProgressBar1.Value = CDec(PosizioneBarra)
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        ' The grid is reloaded and resized after the first pass and again at the end of the
        ' handler.
        CaricaChiusureCPr_Cr()
        RidimensionaCPr_Cr()



        '*******************************Saldi parziali contratti********************************

        sql += vbCrLf + "," + "  [SaldoProventi] [Decimal] (18,2)  NULL "
        sql += vbCrLf + "," + "  [SaldoProventiE] [Decimal] (18,2)  NULL "

        ' Reassigning sql here replaces the text concatenated above. This pass takes rows with a
        ' non-zero SaldoProventiE, a zero SaldoProventi and an IdValuta above 1001.
        sql = " Select  "
        sql += vbCrLf + "  *"
        sql += vbCrLf + " from " + NomeTabellaCPr_Cr
        sql += vbCrLf + "  where  SaldoProventiE <>0 and SaldoProventi =0"
        sql += vbCrLf + "" + " And IdValuta > 1001"
        sql += vbCrLf + " order by IdProgetto"

        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            rrcd0.MoveLast()
            PassiBarra = CDbl(ProgressBar1.Maximum) / CDbl(rrcd0.RecordCount)
            ProgressBar1.Visible = True
            PosizioneBarra = 0
            rrcd0.MoveFirst()
        End If
        Do While Not rrcd0.EOF
            C_valuta1 = rrcd0.Fields("IdValuta").Value
            C_Progetto1 = rrcd0.Fields("idprogetto").Value
            C_Comp = rrcd0.Fields("IdSedeCompetenza").Value
            C_Amm = rrcd0.Fields("IdSedeCompetenza").Value

            ' The sign is flipped: a SaldoProventiE of 250 gives an N_Entrate of -250. The Italia
            ' and Loco passes keep the sign as read.
            Dim N_Entrate = CDec(rrcd0.Fields("SaldoProventiE").Value * -1)

            sql += vbCrLf + "" + ",  [BadgeCrI] nvarchar(20) NULL"
            sql += vbCrLf + "" + ",  [BadgeCrL] nvarchar(20) NULL"
            sql += vbCrLf + "" + ",  [BadgeD] nvarchar(20) NULL"
            sql += vbCrLf + "" + ",  [IdContoCrHq] [int] NULL "
            sql += vbCrLf + "" + ",  [IdContoCrLoco] [int] NULL "
            sql += vbCrLf + "" + ",  [IdContoPr] [int] NULL"

            sql += vbCrLf + "" + ",  [IdContattoCrHq] [int] NULL "
            sql += vbCrLf + "" + ",  [IdContattoCrLoco] [int] NULL "
            sql += vbCrLf + "" + ",  [IdContattoPr] [int] NULL"


            ' CDbl runs before the IsDBNull test below. DGAChiudiSaldiDcIntroiti is called only
            ' when both IdContoPr and IdContattoPr are non-null.
            Dim CdIdContoL = CDbl(rrcd0.Fields("IdContoPr").Value)

            Dim CdIdContattoL = CDbl(rrcd0.Fields("IdContattoPr").Value)
            Dim bg1 = ""
            ' bg1 stays an empty string when BadgeD is null.
            If Not IsDBNull(rrcd0.Fields("BadgeD").Value) Then bg1 = rrcd0.Fields("BadgeD").Value

            If Not IsDBNull(rrcd0.Fields("IdContoPr").Value) And Not IsDBNull(rrcd0.Fields("IdContattoPr").Value) Then DGAChiudiSaldiDcIntroiti(C_Progetto1, C_Comp, C_valuta1, N_Entrate, CdIdContoL, CdIdContattoL, bg1)

            If CDbl(PosizioneBarra) + PassiBarra < ProgressBar1.Maximum Then
                PosizioneBarra += PassiBarra
            Else
                PosizioneBarra = 0
            End If
            ProgressBar1.Value = CDec(PosizioneBarra)
            rrcd0.MoveNext()
        Loop

        ' The bar is hidden after each pass and shown again only when the next pass finds rows.
        ProgressBar1.Visible = False
        rrcd0.Close()

        '****************************************************************************

        'Italia 

        sql += vbCrLf + "," + "  [SaldoCrItalia] [Decimal] (18,2)  NULL "
        sql += vbCrLf + "," + "  [SaldoCrItaliaE] [Decimal] (18,2)  NULL "

        ' This pass takes rows with a non-zero SaldoCrItaliaE and a zero SaldoCrItalia, and passes
        ' the Hq account, the Hq contact and BadgeCrI.
        sql = " Select  "
        sql += vbCrLf + "  *"
        sql += vbCrLf + " from " + NomeTabellaCPr_Cr
        sql += vbCrLf + "  where  SaldoCrItaliaE <>0 and SaldoCrItalia =0"
        sql += vbCrLf + "" + " And IdValuta > 1001"
        sql += vbCrLf + " order by IdProgetto"

        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            rrcd0.MoveLast()
            PassiBarra = CDbl(ProgressBar1.Maximum) / CDbl(rrcd0.RecordCount)
            ProgressBar1.Visible = True
            PosizioneBarra = 0
            rrcd0.MoveFirst()
        End If
        Do While Not rrcd0.EOF
            C_valuta1 = rrcd0.Fields("IdValuta").Value
            C_Progetto1 = rrcd0.Fields("idprogetto").Value
            C_Comp = rrcd0.Fields("IdSedeCompetenza").Value
            C_Amm = rrcd0.Fields("IdSedeCompetenza").Value


            ' Unlike the proventi pass, the balance is passed with the sign it has in the table.
            Dim N_Entrate = CDec(rrcd0.Fields("SaldoCrItaliaE").Value)

            sql += vbCrLf + "" + ",  [BadgeCrI] nvarchar(20) NULL"
            sql += vbCrLf + "" + ",  [BadgeCrL] nvarchar(20) NULL"
            sql += vbCrLf + "" + ",  [BadgeD] nvarchar(20) NULL"
            sql += vbCrLf + "" + ",  [IdContoCrHq] [int] NULL "
            sql += vbCrLf + "" + ",  [IdContoCrLoco] [int] NULL "
            sql += vbCrLf + "" + ",  [IdContoPr] [int] NULL"

            sql += vbCrLf + "" + ",  [IdContattoCrHq] [int] NULL "
            sql += vbCrLf + "" + ",  [IdContattoCrLoco] [int] NULL "
            sql += vbCrLf + "" + ",  [IdContattoPr] [int] NULL"

            Dim CdIdContoL = CDbl(rrcd0.Fields("IdContoCrHq").Value)

            Dim CdIdContattoL = CDbl(rrcd0.Fields("IdContattoCrHq").Value)
            Dim bg1 = ""
            If Not IsDBNull(rrcd0.Fields("BadgeCrI").Value) Then bg1 = rrcd0.Fields("BadgeCrI").Value

            If Not IsDBNull(rrcd0.Fields("IdContoCrHq").Value) And Not IsDBNull(rrcd0.Fields("IdContattoCrHq").Value) Then DGAChiudiSaldiDcIntroiti(C_Progetto1, C_Comp, C_valuta1, N_Entrate, CdIdContoL, CdIdContattoL, bg1)

            If CDbl(PosizioneBarra) + PassiBarra < ProgressBar1.Maximum Then
                PosizioneBarra += PassiBarra
            Else
                PosizioneBarra = 0
            End If
            ProgressBar1.Value = CDec(PosizioneBarra)
            rrcd0.MoveNext()
        Loop

        ProgressBar1.Visible = False
        rrcd0.Close()


        'Loco

        sql += vbCrLf + "," + "  [SaldoCrLoco] [Decimal] (18,2)  NULL "
        sql += vbCrLf + "," + "  [SaldoCrLocoE] [Decimal] (18,2)  NULL "

        ' This pass takes rows with a non-zero SaldoCrLocoE and a zero SaldoCrLoco, and passes the
        ' Loco account, the Loco contact and BadgeCrL.
        sql = " Select  "
        sql += vbCrLf + "  *"
        sql += vbCrLf + " from " + NomeTabellaCPr_Cr
        sql += vbCrLf + "  where  SaldoCrLocoE <>0 and SaldoCrLoco =0"
        sql += vbCrLf + "" + " And IdValuta > 1001"
        sql += vbCrLf + " order by IdProgetto"

        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            rrcd0.MoveLast()
            PassiBarra = CDbl(ProgressBar1.Maximum) / CDbl(rrcd0.RecordCount)
            ProgressBar1.Visible = True
            PosizioneBarra = 0
            rrcd0.MoveFirst()
        End If
        Do While Not rrcd0.EOF
            C_valuta1 = rrcd0.Fields("IdValuta").Value
            C_Progetto1 = rrcd0.Fields("idprogetto").Value
            C_Comp = rrcd0.Fields("IdSedeCompetenza").Value
            C_Amm = rrcd0.Fields("IdSedeCompetenza").Value


            Dim N_Entrate = CDec(rrcd0.Fields("SaldoCrLocoE").Value)

            sql += vbCrLf + "" + ",  [BadgeCrI] nvarchar(20) NULL"
            sql += vbCrLf + "" + ",  [BadgeCrL] nvarchar(20) NULL"
            sql += vbCrLf + "" + ",  [BadgeD] nvarchar(20) NULL"
            sql += vbCrLf + "" + ",  [IdContoCrHq] [int] NULL "
            sql += vbCrLf + "" + ",  [IdContoCrLoco] [int] NULL "
            sql += vbCrLf + "" + ",  [IdContoPr] [int] NULL"

            sql += vbCrLf + "" + ",  [IdContattoCrHq] [int] NULL "
            sql += vbCrLf + "" + ",  [IdContattoCrLoco] [int] NULL "
            sql += vbCrLf + "" + ",  [IdContattoPr] [int] NULL"

            Dim CdIdContattoL = CDbl(rrcd0.Fields("IdContattoCrLoco").Value)
            Dim bg1 = ""
            If Not IsDBNull(rrcd0.Fields("BadgeCrL").Value) Then bg1 = rrcd0.Fields("BadgeCrL").Value
            ' The Loco account goes into CdIdContoS, while CdIdContattoL carries the Loco contact;
            ' both are non-null when the call below is made.
            Dim CdIdContoS = CDbl(rrcd0.Fields("IdContoCrLoco").Value)

            If Not IsDBNull(rrcd0.Fields("IdContoCrLoco").Value) And Not IsDBNull(rrcd0.Fields("IdContattoCrLoco").Value) Then DGAChiudiSaldiDcIntroiti(C_Progetto1, C_Comp, C_valuta1, N_Entrate, CdIdContoS, CdIdContattoL, bg1)

            If CDbl(PosizioneBarra) + PassiBarra < ProgressBar1.Maximum Then
                PosizioneBarra += PassiBarra
            Else
                PosizioneBarra = 0
            End If
            ProgressBar1.Value = CDec(PosizioneBarra)
            rrcd0.MoveNext()
        Loop

        ProgressBar1.Visible = False
        rrcd0.Close()

        ' Reports the two transaction counters. Both are reset at the start of this handler.
        MsgBox(S_InfoRegTra() + CStr(N_TransRR1) + S_InfoAnd() + CStr(N_TransRR2))

        ' Sede_Passaggio goes back to 0 after the three balance passes, before the grid is
        ' reloaded.
        Sede_Passaggio = 0
        ProgressBar1.Visible = False

        CaricaChiusureCPr_Cr()
        RidimensionaCPr_Cr()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The handler goes on only when Id_SedeGlobale is at most 1 and AB_Inserisci is True. An
    ''' Id_SedeGlobale of 2 shows the not-authorized message and stops there.
    ''' </summary>
    Private Sub Button19_Click(sender As Object, e As EventArgs) Handles Button19.Click
        If Id_SedeGlobale > 1 Then MsgBox(S_NonAutorizzato()) : Exit Sub
        If Not AB_Inserisci Then MsgBox(S_NonAutorizzato()) : Exit Sub
        ' SpostaContiSpesoInHQ is loaded and this form is hidden rather than closed.
        TreatForms.LoadForm("SpostaContiSpesoInHQ", True)
        Me.Hide()
    End Sub
End Class
