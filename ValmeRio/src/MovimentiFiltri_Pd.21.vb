' Handles key releases on the movements grid. F8 and F9 reformat the rate columns, and Ctrl
' combinations act on the current row, but only when NomeContabilità is "partitadoppia". Most Ctrl
' actions copy identifiers and amounts from the current row, or from the SaldoE and SaldoV balance
' boxes, into shared fields such as N_transizione, Sede_Passaggio, Id_Valuta and C_SedeCompetenza.
' They then load another form through LoadForm and hide this one, so the loaded form works from
' those shared fields. Deletion checks the VAT section and the dates of the ledger record before
' calling CancellaPn, and the flag shortcuts update each listed row before the grid is rebuilt.
' Most errors resume at the next statement through L0, while the deletion checks jump to L1, which
' reports the error and closes rrcd0.
Partial Friend Class MovimentiFiltri_Pd
    Inherits System.Windows.Forms.Form

	Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp

        ' With L0 active, any runtime error resumes at the statement after the one that failed, so
        ' a failing step is skipped rather than ending the handler.
        On Error GoTo L0

        If DataGrid1 Is Nothing Then
            Exit Sub
        End If

        ' The row count is checked with IsNt before CurrentRow is read below.
        If IsNt(DataGrid1.Rows.Count) Then
            Exit Sub
        End If


        ' Scroll position and current row index are stored in shared fields for every key; the X
        ' and Z branches later reuse C_rig as their loop counter, so the stored row index is
        ' overwritten there.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        C_rig = PosDgv1

        ' The comparison is made on the lowercased name, so any casing of "partitadoppia" passes;
        ' every other ledger gets no shortcuts at all, F8 and F9 included.
        If LCase(NomeContabilità) <> "partitadoppia" Then
            Exit Sub
        End If

        If IsNt(eventArgs.KeyCode) Then
            Exit Sub
        End If
        On Error GoTo L0
        ' F9 shows both rate columns with six decimals and F8 with four, so a rate of 1.2345678
        ' reads 1.234568 after F9 and 1.2346 after F8; Resume Next skips any of the two columns
        ' the grid lacks.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 Then
            On Error Resume Next
            DataGrid1.Columns("Tasso").Width = 90
            DataGrid1.Columns("Tasso").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns("Tasso").DefaultCellStyle.Format = "#,##0.000000"
            DataGrid1.Columns("TassoCambio").Width = 90
            DataGrid1.Columns("TassoCambio").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns("TassoCambio").DefaultCellStyle.Format = "#,##0.000000"
            Exit Sub
        ElseIf eventArgs.KeyCode = System.Windows.Forms.Keys.F8 Then
            On Error Resume Next
            DataGrid1.Columns("Tasso").Width = 90
            DataGrid1.Columns("Tasso").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns("Tasso").DefaultCellStyle.Format = "#,##0.0000"
            DataGrid1.Columns("TassoCambio").Width = 90
            DataGrid1.Columns("TassoCambio").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns("TassoCambio").DefaultCellStyle.Format = "#,##0.0000"
            Exit Sub
        End If

        ' Every shortcut below requires Ctrl to be held; a plain letter key ends here.
        If Not eventArgs.Control Then
            Exit Sub
        End If
        ' Ctrl+[ shows the shortcut help, one text per line from the S_ functions, with a blank
        ' line before the flag entries.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.OemOpenBrackets Then
            MsgBox(S_Info_DblClick() + vbCrLf +
                S_InfoCtrlB_MoveRcd() + vbCrLf +
                S_InfoCtrlD_Delete() + vbCrLf +
                S_RipPag() + vbCrLf +
                S_InfoCtrlG_EnterAmount() + vbCrLf +
                S_InfoCtrlH_EnterB() + vbCrLf +
                S_InfoCtrlI_EnterRecord() + vbCrLf +
                S_InfoCtrlJ_DivAmount() + vbCrLf +
                S_InfoCtrlL_DivBalance() + vbCrLf +
                S_InfoCtrlM_MoveRcd() + vbCrLf +
                S_InfoCtrlN_ExcDiff() + vbCrLf +
                S_InfoCtrlO_MoveRcd() + vbCrLf +
                S_InfoCtrlPStampaCover() + vbCrLf +
                vbCrLf +
                S_InfoCtrlX_UnFlagAll() + vbCrLf +
                S_InfoCtrlZ_FlagtAll() + vbCrLf)
            Exit Sub
        End If

        ' Local amounts start at zero on every key press; the branches fill only those they need.
        Dim importoP As Decimal = 0
        Dim importoV As Decimal = 0
        Dim euroP As Decimal = 0
        Dim euroV As Decimal = 0
        Dim K_importo As Decimal = 0
        Dim K_euro As Decimal = 0

        ' Shared fields are cleared before any branch runs, so identifiers left by an earlier
        ' shortcut do not reach the form opened by this one.
        C_ValutaDC = 0
        C_SedeCompetenzaDebitoDC = 0
        C_SedeAmmDebitoDC = 0
        C_ContattoDebitoDC = 0
        P_BadgeOri = ""
        P_Badge = ""
        C_Sez = 0
        N_transizione = 0
        Sede_Passaggio = 0
        Id_FiltraI = 0
        Id_FiltraV = 0
        Id_FiltraP = 0
        Id_FiltraC = 0
        Id_FiltraA = 0
        Id_conto = 0
        Id_Fornitore = 0
        Id_SedeAmm = 0


        ' The badge found by BadgeFind becomes the original badge; P_Badge only fills it in when
        ' BadgeFind returns an empty value.
        P_BadgeOri = BadgeFind()

        If Not IsNt(P_Badge) And IsNt(P_BadgeOri) Then
            P_BadgeOri = P_Badge
        End If

        ' Every Ctrl shortcut except the help needs a current row whose transaction number is
        ' present and not negative; this includes X and Z, which do not use the row themselves.
        If DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value < 0 Or IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value) Then
            Exit Sub
        End If

        ' Ripeti is set before a form is opened so that the shared state reads as a repeat
        ' request.
        Ripeti = True

        ' Ctrl+N prepares an exchange-difference entry from the euro balance in SaldoE for a
        ' non-euro row.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.N Then
            If IsNt(SaldoE.Text) Then
                MsgBox(S_WarnNonConsentito() & " Euro = 0 !!!")
                Exit Sub
            End If
            ' Code 1001 is the euro, as the later check says, and an exchange difference is
            ' refused on an euro row.
            If DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdValuta").Value = 1001 Then
                MsgBox(S_WarnNonConsentito() & vbCrLf & "In Euro !!!")
                Exit Sub
            End If
            On Error GoTo L0
            importoP = 0
            euroP = 0


            If Not IsNt(SaldoE.Text) Then
                ' The text is converted to Decimal with the current culture's number rules.
                euroP = SaldoE.Text
            End If

            If IsNt(euroP) Then
                MsgBox(S_WarnNonConsentito() & " Euro = 0 !!!")
                Exit Sub
            End If

            ' A currency must be chosen in the form's filter (DCValute) before the entry can be
            ' built.
            If IsNt(C_Valuta) Then
                MsgBox(S_WarnNonConsentito)
                DCValute.Focus()
                Exit Sub
            End If

            ' The row needs an account or a project; an account for which F_Economico is true is
            ' refused just below.
            C_ContoDebitoDC = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdConto").Value
            C_progetto_DebitoDC = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idprogettorendiconto").Value
            If IsNt(C_ContoDebitoDC) And IsNt(C_progetto_DebitoDC) Then
                MsgBox(S_WarnNonConsentito()) : Exit Sub
            End If

            If F_Economico(C_ContoDebitoDC) Then
                MsgBox(S_WarnNonConsentito) : Exit Sub
            End If
            ' Currency, sites and contact of the row become the DC fields read by I_DiffCambi; an
            ' empty contact stays 0.
            C_ValutaDC = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdValuta").Value
            C_SedeCompetenzaDebitoDC = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdSedeCompetenza").Value
            C_SedeAmmDebitoDC = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdSedeAmm").Value
            C_ContattoDebitoDC = 0
            If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdContatto").Value) Then
                C_ContattoDebitoDC = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdContatto").Value
            End If


            ' Each refusal from here on clears all DC fields and both badges, so a later form
            ' never receives a half-filled set of values.
            If C_ValutaDC = 1001 Then 'valuta euro
                MsgBox(S_WarnNonConsentito() & vbCrLf & "In Euro !!!")
                C_progetto_DebitoDC = 0
                C_SedeCompetenzaDebitoDC = 0
                C_SedeAmmDebitoDC = 0
                C_ContattoDebitoDC = 0
                C_ContoDebitoDC = 0
                C_ValutaDC = 0
                P_BadgeOri = ""
                P_Badge = ""
                Exit Sub
            End If

            If IsNt(euroP) Then
                MsgBox(S_WarnNonConsentito() & " Euro = 0 !!!")
                Exit Sub
            End If

            If IsNt(C_ContoDebitoDC) Then
                MsgBox(S_WarnNonConsentito())
                C_progetto_DebitoDC = 0
                C_SedeCompetenzaDebitoDC = 0
                C_SedeAmmDebitoDC = 0
                C_ContattoDebitoDC = 0
                C_ContoDebitoDC = 0
                C_ValutaDC = 0
                P_BadgeOri = ""
                P_Badge = ""
                Exit Sub
            End If

            If IsNt(C_ValutaDC) Then
                MsgBox(S_WarnNonConsentito())
                C_progetto_DebitoDC = 0
                C_SedeCompetenzaDebitoDC = 0
                C_SedeAmmDebitoDC = 0
                C_ContattoDebitoDC = 0
                C_ContoDebitoDC = 0
                C_ValutaDC = 0
                P_BadgeOri = ""
                P_Badge = ""
                Exit Sub
            End If

            If IsNt(C_progetto_DebitoDC) Then
                MsgBox(S_WarnNonConsentito())
                C_progetto_DebitoDC = 0
                C_SedeCompetenzaDebitoDC = 0
                C_SedeAmmDebitoDC = 0
                C_ContattoDebitoDC = 0
                C_ContoDebitoDC = 0
                C_ValutaDC = 0
                P_BadgeOri = ""
                P_Badge = ""
                Exit Sub
            End If

            If IsNt(C_SedeCompetenzaDebitoDC) Then
                MsgBox(S_WarnNonConsentito())
                C_progetto_DebitoDC = 0
                C_SedeCompetenzaDebitoDC = 0
                C_SedeAmmDebitoDC = 0
                C_ContattoDebitoDC = 0
                C_ContoDebitoDC = 0
                C_ValutaDC = 0
                P_BadgeOri = ""
                P_Badge = ""
                Exit Sub
            End If


            ' I_DiffCambi receives the row's date and the euro balance, with a currency amount of
            ' 0.
            LoadForm("I_DiffCambi", True)
            I_DiffCambi.Iddate.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("dataTransazione").Value
            Ripeti = True
            ' A negative balance is passed as it is and a positive one is negated, so the euro
            ' field receives a negative amount.
            If euroP < 0 Then
                I_DiffCambi.V_Euro.Text = euroP
                I_DiffCambi.V_Valuta.Text = 0
            Else
                I_DiffCambi.V_Euro.Text = euroP * -1
                I_DiffCambi.V_Valuta.Text = 0
            End If

            ' This form hides and I_DiffCambi carries on from the shared DC fields.
            Me.Hide()
            Exit Sub
        End If
        On Error GoTo L0

        ' Ctrl+D deletes the whole transaction of the current row, and needs both the AB_Cancella
        ' and AB_Progetta rights.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.D Then
            If AB_Cancella = False Then
                MsgBox(S_NonAutorizzato)
                Exit Sub
            End If
            If AB_Progetta = False Then
                MsgBox(S_NonAutorizzato)
                Exit Sub
            End If
            ' A failing badge lookup is skipped. From the transaction checks until the deletion
            ' call, a failing step ends the branch without deleting.
            On Error Resume Next
            'Controllo periodi contabili
            If IsNt(C_Fornitore) = False Then
                C_Badge = CaricaValore("contatti", "badge", "idcontatto", C_Fornitore)
            End If

            On Error GoTo L1
            ' A transaction is identified by its number together with its site, and the query, the
            ' checks and the deletion all use that pair.
            Dim IdTrans As Double = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
            Dim IdSede As Double = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value
            If IsNt(IdTrans) = False And IsNt(IdSede) = False Then
                ' Only the fields needed for the checks are read from the ledger table named by
                ' NomeContabilità.
                TblInput = "select datatransazione,DataReport,idprogettorendiconto,seziva from " & NomeContabilità & " "
                TblInput = TblInput & " where numerotransazione = " & IdTrans
                TblInput = TblInput & " and idsede = " & IdSede
                rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
                Dim K_datatransazione As Date
                Dim K_DataReport As Date
                Dim K_progetto As Double
                If rrcd0.EOF = False Then
                    ' C_Sez was cleared at the start of the handler, so only this record's VAT
                    ' section decides; any non-empty value blocks the deletion.
                    If IsNt(rrcd0.Fields("SezIva").Value) = False Then
                        C_Sez = rrcd0.Fields("SezIva").Value
                    End If
                    If Not IsNt(C_Sez) Then
                        MsgBox(S_NotDelVat(), vbCritical)
                        rrcd0.Close()
                        IdTrans = 0
                        IdSede = 0
                        Exit Sub
                    End If
                    ' A null date or project is skipped and left empty; ControllaDate judges it.
                    On Error Resume Next
                    K_datatransazione = rrcd0.Fields("dataTransazione").Value
                    K_DataReport = rrcd0.Fields("DataReport").Value
                    K_progetto = rrcd0.Fields("idprogettorendiconto").Value
                    On Error GoTo L1
                    ' ControllaDate must accept the transaction date, report date and project for
                    ' this site; a rejection reports a wrong date and nothing is deleted.
                    If Not ControllaDate(K_datatransazione, K_DataReport, K_progetto, IdSede) Then
                        MsgBox(S_WrongDate(), vbCritical)
                        rrcd0.Close()
                        IdTrans = 0
                        IdSede = 0
                        Exit Sub
                    End If
                End If


                ' When no record matches, both checks are skipped and the user is still asked to
                ' confirm.
                rrcd0.Close()
                If MsgBox(S_Delete, vbQuestion + vbYesNo) = vbNo Then
                    Close_rrcd()
                    Exit Sub
                End If
                ' From here, errors resume at the next statement again, so a failure inside
                ' CancellaPn does not stop the grid refresh below.
                On Error GoTo L0
                CancellaPn(IdTrans, IdSede)
                IdTrans = 0
                IdSede = 0
                C_Sez = 0
                K_progetto = 0
            End If

            'aggiorna datagrid senza il record cancellato
            On Error Resume Next
            ' The grid is rebuilt by RidimensionaLoco when CheckBox5 or CheckBox6 is checked and
            ' by Ridimensiona otherwise, and the rebuild runs even when the deletion was skipped.
            If CheckBox5.CheckState = 1 Or CheckBox6.CheckState = 1 Or CheckBox6.CheckState = 1 Then
                RidimensionaLoco()
            Else
                Ridimensiona()
            End If
            Exit Sub

        ElseIf eventArgs.KeyCode = System.Windows.Forms.Keys.G Then
            importoP = 0
            importoV = 0
            euroP = 0
            euroV = 0
            ' Only non-zero cells are copied, so an amount missing on the row stays 0.
            If DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("importodepositi").Value <> 0 Then
                importoP = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("importodepositi").Value
            End If
            If DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("importoprelievi").Value <> 0 Then
                importoV = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("importoprelievi").Value
            End If
            If DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("eurodepositi").Value <> 0 Then
                euroP = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("eurodepositi").Value
            End If
            If DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("europrelievi").Value <> 0 Then
                euroV = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("europrelievi").Value
            End If
            C_conto_2 = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idconto").Value
            C_fornitore_2 = 0
            If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idcontatto").Value) Then
                C_fornitore_2 = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idcontatto").Value
            End If

            C_progetto_2 = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idprogettorendiconto").Value
            C_SedeCompetenza = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsedecompetenza").Value
            Id_SedeAmm = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsedeamm").Value
            ' Projects numbered above 10000001 take their competence site from Sede_progetto, so
            ' 10000005 is looked up while 10000001 keeps the row's site.
            If Not IsNt(C_progetto_2) And C_progetto_2 > 10000001 Then
                C_SedeCompetenza = Sede_progetto(C_progetto_2)
            End If
            Ripeti = True
            Id_Valuta = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdValuta").Value
            N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
            Sede_Passaggio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value

            ' For example, a row with a 100 euro withdrawal opens the aa form showing 100.00,
            ' while a pure deposit opens the dd form; both amounts are formatted with two
            ' decimals.
            If euroV > 0 Then
                LoadForm("S_Partita_doppia_aa", True)
                S_Partita_doppia_aa.account.Text = FormatNumber(importoV, 2)
                S_Partita_doppia_aa.accountE.Text = FormatNumber(euroV, 2)
                Me.Hide()
                Exit Sub
            Else
                LoadForm("S_Partita_doppia_dd", True)
                Id_Valuta = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdValuta").Value
                S_Partita_doppia_dd.account.Text = FormatNumber(importoP, 2)
                S_Partita_doppia_dd.accountE.Text = FormatNumber(euroP, 2)
                Me.Hide()
                Exit Sub
            End If


        ElseIf eventArgs.KeyCode = System.Windows.Forms.Keys.H Then
            C_conto_2 = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idconto").Value
            C_fornitore_2 = 0
            If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idcontatto").Value) Then
                C_fornitore_2 = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idcontatto").Value
            End If


            If IsNt(C_conto_2) And IsNt(C_fornitore_2) Then
                MsgBox(S_WarnNonConsentito()) : Exit Sub
            End If

            C_progetto_2 = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idprogettorendiconto").Value
            C_SedeCompetenza = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsedecompetenza").Value
            Id_SedeAmm = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsedeamm").Value
            If Not IsNt(C_progetto_2) And C_progetto_2 > 10000001 Then
                C_SedeCompetenza = Sede_progetto(C_progetto_2)
            End If
            ' An empty balance box is set to the text "0,00" before it is compared.
            If IsNt(SaldoE.Text) Then
                SaldoE.Text = "0,00"
            End If
            If IsNt(SaldoV.Text) Then
                SaldoV.Text = "0,00"
            End If
            importoP = 0
            importoV = 0
            euroP = 0
            euroV = 0
            ' Adding 0 makes the comparison numeric; a negative balance goes to the withdrawal
            ' side as a positive amount, so "-250,00" gives euroV 250 and euroP 0.
            If (SaldoE.Text + 0) < 0 Then
                euroV = SaldoE.Text * -1
            End If
            If (SaldoE.Text + 0) > 0 Then
                euroP = SaldoE.Text
            End If

            If (SaldoV.Text + 0) < 0 Then
                importoV = SaldoV.Text * -1
            End If
            If (SaldoV.Text + 0) > 0 Then
                importoP = SaldoV.Text
            End If
            Ripeti = True
            Id_Valuta = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdValuta").Value
            N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
            Sede_Passaggio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value

            ' A negative euro or currency balance opens the aa form, and anything else, including
            ' two zero balances, opens the dd form.
            If euroV > 0 Or importoV > 0 Then
                LoadForm("S_Partita_doppia_aa", True)
                S_Partita_doppia_aa.account.Text = FormatNumber(importoV, 2)
                S_Partita_doppia_aa.accountE.Text = FormatNumber(euroV, 2)
                Me.Hide()
                Exit Sub
            Else
                LoadForm("S_Partita_doppia_dd", True)
                S_Partita_doppia_dd.account.Text = FormatNumber(importoP, 2)
                S_Partita_doppia_dd.accountE.Text = FormatNumber(euroP, 2)
                Me.Hide()
                Exit Sub
            End If

        ElseIf eventArgs.KeyCode = System.Windows.Forms.Keys.I Then

            importoP = 0
            importoV = 0

            importoP = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("importodepositi").Value
            importoV = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("importoprelievi").Value

            euroP = 0
            euroV = 0

            euroP = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("eurodepositi").Value
            euroV = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("europrelievi").Value


            C_conto_2 = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idconto").Value
            C_fornitore_2 = 0
            If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idcontatto").Value) Then
                C_fornitore_2 = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idcontatto").Value
            End If

            If IsNt(C_conto_2) And IsNt(C_fornitore_2) Then
                MsgBox(S_WarnNonConsentito()) : Exit Sub
            End If

            C_progetto_2 = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idprogettorendiconto").Value
            C_SedeCompetenza = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsedecompetenza").Value
            Id_SedeAmm = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsedeamm").Value
            If Not IsNt(C_progetto_2) And C_progetto_2 > 10000001 Then
                C_SedeCompetenza = Sede_progetto(C_progetto_2)
            End If
            Ripeti = True
            If importoV > 0 Or euroV > 0 Then
                N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
                Sede_Passaggio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value
                LoadForm("S_Partita_doppia_dd", True)
                Id_Valuta = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdValuta").Value
                ' Both the date and the report date are prefilled with the row's transaction date,
                ' and the description is copied as well.
                S_Partita_doppia_dd.Data.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("dataTransazione").Value
                S_Partita_doppia_dd.Data_report.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("dataTransazione").Value
                S_Partita_doppia_dd.Description.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Description").Value

                S_Partita_doppia_dd.account.Text = FormatNumber(importoV, 2)
                S_Partita_doppia_dd.accountE.Text = FormatNumber(euroV, 2)

                Me.Hide()
                Exit Sub

            Else
                N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
                Sede_Passaggio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value
                LoadForm("S_Partita_doppia_aa", True)
                S_Partita_doppia_aa.Data.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("dataTransazione").Value
                S_Partita_doppia_aa.Data_report.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("dataTransazione").Value
                S_Partita_doppia_aa.Description.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Description").Value

                S_Partita_doppia_aa.account.Text = FormatNumber(importoP, 2)
                S_Partita_doppia_aa.accountE.Text = FormatNumber(euroP, 2)
                Me.Hide()
                Exit Sub
            End If

        ElseIf eventArgs.KeyCode = System.Windows.Forms.Keys.J Then
            On Error GoTo L0

            Id_conto = 0
            ' A cell value of Nothing becomes account 0, which the check below treats together
            ' with the contact.
            Id_conto = IIf(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdConto").Value Is Nothing, 0, DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdConto").Value)
            Id_Fornitore = 0
            If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idcontatto").Value) Then
                Id_Fornitore = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idcontatto").Value
            End If

            If IsNt(Id_conto) And IsNt(Id_Fornitore) Then
                MsgBox(S_WarnNonConsentito())
                Exit Sub
            End If
            C_SedeCompetenza = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdSedeCompetenza").Value
            Id_Valuta = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdValuta").Value
            Id_Progetto = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idprogettorendiconto").Value
            Id_SedeAmm = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdSedeAmm").Value
            If Not IsNt(Id_Progetto) And Id_Progetto > 10000001 Then
                C_SedeCompetenza = Sede_progetto(Id_Progetto)
            End If
            importoP = 0
            importoV = 0

            euroP = 0
            euroV = 0

            importoP = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("importodepositi").Value
            importoV = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("importoprelievi").Value

            euroP = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("eurodepositi").Value
            euroV = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("europrelievi").Value

            N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
            Sede_Passaggio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value

            Ripeti = True
            LoadForm("I_Giroconto", True)
            I_GiroConto.Check3.Checked = True
            I_GiroConto.Iddate.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("dataTransazione").Value


            ' The net is withdrawals minus deposits, so a row with an 80 deposit and no withdrawal
            ' gives -80 in both euro and currency.
            K_euro = euroV - euroP 'Dare
            K_importo = importoV - importoP 'Dare

            I_GiroConto.V_Euro.Text = K_euro
            I_GiroConto.V_Valuta.Text = K_importo
            Me.Hide()
            ' For an euro row the currency field shows the euro net instead of the currency net.
            If Id_Valuta = 1001 Then
                I_GiroConto.V_Valuta.Text = K_euro
            End If

            Me.Hide()
            Exit Sub

        ElseIf eventArgs.KeyCode = System.Windows.Forms.Keys.E Then            'E Ripartizione di sede
            On Error Resume Next
            If IsNt(DataGrid1.Rows.Count) = False Then
                On Error Resume Next
                PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
                PosDgv1 = 0
                PosDgv1 = DataGrid1.CurrentRow.Index
                Id_Transazione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idtransazione").Value
                If IsNt(Id_Transazione) Then
                    Exit Sub
                End If
                N_transizioneRipartita = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
                Sede_PassaggioRipartita = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value
                LoadForm("M_Partitadoppia_RipartisciPatr", True)
                Me.Hide()
                Exit Sub
            End If

        ElseIf eventArgs.KeyCode = System.Windows.Forms.Keys.K Then 'K Chiudi (K riservata per il bilancio)


        ElseIf eventArgs.KeyCode = System.Windows.Forms.Keys.L Then 'L divide partita
            If IsNt(DataGrid1.Rows.Count) Then
                Exit Sub
            End If
            If IsNt(SaldoE.Text) Then
                Exit Sub
            End If
            On Error GoTo L0
            PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
            PosDgv1 = 0
            PosDgv1 = DataGrid1.CurrentRow.Index
            Id_conto = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdConto").Value
            Id_Fornitore = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdContatto").Value
            If IsNt(Id_conto) And IsNt(Id_Fornitore) Then
                MsgBox(S_WarnNonConsentito())
                Exit Sub
            End If
            ' Without a currency filter, only accounts for which F_Economico is true may go on;
            ' any other account sends focus to DCValute.
            If IsNt(C_Valuta) Then
                If Not F_Economico(Id_conto) Then
                    MsgBox(S_MancaValuta)
                    DCValute.Focus()
                    Exit Sub
                End If
            End If
            On Error Resume Next
            C_SedeCompetenza = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdSedeCompetenza").Value
            Id_Progetto = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idprogettorendiconto").Value
            Id_SedeAmm = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdSedeAmm").Value
            If Not IsNt(Id_Progetto) And Id_Progetto > 10000001 Then
                C_SedeCompetenza = Sede_progetto(Id_Progetto)
            End If

            ' The balances are negated before they are passed, so an euro balance of 300 is
            ' entered as -300.
            importoP = SaldoV.Text
            euroP = SaldoE.Text

            importoP = importoP * -1
            euroP = euroP * -1

            If Not IsNt(P_Badge) And IsNt(P_BadgeOri) Then
                P_BadgeOri = P_Badge
            End If


            ' The transfer is dated with the filter's end date, and the currency description is
            ' read from valute, using 1001 when no currency is filtered.
            I_GiroConto.Iddate.Text = DataFine.Text
            Id_Valuta = C_Valuta
            If IsNt(Id_Valuta) Then
                I_GiroConto.DC_Valuta.Text = CaricaValore("valute", "descrizione", "id", 1001)
            Else
                I_GiroConto.DC_Valuta.Text = CaricaValore("valute", "descrizione", "id", Id_Valuta)
            End If


            Ripeti = True
            LoadForm("I_Giroconto", True)

            I_GiroConto.Check3.Checked = True
            I_GiroConto.V_Euro.Text = euroP
            I_GiroConto.V_Valuta.Text = importoP
            Me.Hide()
            Exit Sub


        ElseIf eventArgs.KeyCode = System.Windows.Forms.Keys.M Then
            If IsNt(Id_Fornitore) And IsNt(Id_conto) Then
                Id_Fornitore = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idcontatto").Value
                Id_conto = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idconto").Value
            End If
            ' The form's project, competence site and administrative site filters are copied into
            ' the Id_Filtra fields read by the opened form.
            If Not IsNt(C_Progetto) Then
                Id_FiltraP = C_Progetto : ' idProgetto'Progetto
            End If
            If Not IsNt(C_SedeComp) Then
                Id_FiltraC = C_SedeComp : ' idSedeComp'SedeComp
            End If
            If Not IsNt(C_SedeAmm) Then
                Id_FiltraA = C_SedeAmm : ' idSedeAmm    'SedeAmm
            End If
            If Not IsNt(C_Valuta) Then
                Id_Valuta = C_Valuta
            End If
            Ripeti = True
            If Not IsNt(Id_Fornitore) Or Not IsNt(Id_conto) Then
                LoadForm("movimenti_conto_1", True)
                Me.Hide()
            Else
                MsgBox("Nothing to do!")
            End If
            Exit Sub

        ElseIf eventArgs.KeyCode = System.Windows.Forms.Keys.O Then 'o Ripeti e salva filtro (O riservata per il bilancio)
            Ripeti = True
            Str_Filtri = F_Filtra()
            Str_Filtri = vbCrLf & Str_Filtri & F_FiltraDate()
            If Not IsNt(Str_Filtri) Then
                LoadForm("MovimentiContoDR", True)
                Me.Hide()
            Else
                MsgBox("Nothing to do!")
            End If
            Exit Sub

        ElseIf eventArgs.KeyCode = System.Windows.Forms.Keys.B Then 'B Info su movimento
            If IsNt(Id_Fornitore) And IsNt(Id_conto) Then
                Id_Fornitore = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idcontatto").Value
                Id_conto = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idconto").Value
            End If
            If F_UsaBadge(Id_conto) = False Then
                Id_Fornitore = 0
                Id_conto = 0
                Exit Sub
            Else
                If Not IsNt(C_Progetto) Then
                    ' The project clause is appended to whatever the shared sql text already
                    ' holds.
                    sql = sql & vbCrLf & " and "
                    sql = sql & vbCrLf & "( idprogettorendiconto = " & C_Progetto
                    sql = sql & vbCrLf & " ) "
                End If
                If Not IsNt(C_Sede) Then
                    Id_FiltraI = C_Sede ': '                  idsede
                End If
                If Not IsNt(C_Valuta) Then
                    Id_FiltraV = C_Valuta ': '                  idValuta
                End If
                If Not IsNt(C_Progetto) Then
                    Id_FiltraP = C_Progetto : ' idProgetto'Progetto
                End If
                If Not IsNt(C_SedeComp) Then
                    Id_FiltraC = C_SedeComp : ' idSedeComp'SedeComp
                End If
                If Not IsNt(C_SedeAmm) Then
                    Id_FiltraA = C_SedeAmm : ' idSedeAmm    'SedeAmm
                End If
                Ripeti = True
                LoadForm("movimenti_conto_1B", True)
                If Not IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then
                ElseIf Not IsNt(DataFine.Text) Then
                End If
                Me.Hide()
                Exit Sub
            End If

        ElseIf eventArgs.KeyCode = System.Windows.Forms.Keys.P Then ' P Stampa Cover
            ' The cover is printed for the transaction identified by number and site through the
            ' shared fields.
            N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
            Sede_Passaggio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value
            StampaCover()
            Exit Sub

        ElseIf eventArgs.KeyCode = System.Windows.Forms.Keys.Q Then


        ElseIf eventArgs.KeyCode = System.Windows.Forms.Keys.X Then
            If MsgBox(S_Ask_UnFlagtAll(), vbQuestion + vbYesNo) = vbNo Then
                Exit Sub
            End If
            DataGrid1.Rows(0).Selected = True
            C_rig = 0

            ' One update runs for each row, with the first cell taken as idtransazione; with 3
            ' rows, C_rig counts 0, 1 and 2 and ends at 3.
            Do Until C_rig = DataGrid1.Rows.Count
                sql = "update " & NomeContabilità & "  set spunta=0 where  idtransazione=" & DataGrid1.Rows(C_rig).Cells(0).Value
                EseguiSqlComm(sql)
                C_rig = C_rig + 1
            Loop
            ' After the updates the grid is rebuilt so that it shows the new flag values.
            Close_rrcd()
            On Error Resume Next
            If CheckBox5.CheckState = 1 Or CheckBox6.CheckState = 1 Or CheckBox6.CheckState = 1 Then
                RidimensionaLoco()
            Else
                Ridimensiona()
            End If
            Exit Sub

        ElseIf eventArgs.KeyCode = System.Windows.Forms.Keys.Z Then 'Z Flag
            If MsgBox(S_Ask_FlagAll(), vbQuestion + vbYesNo) = vbNo Then
                Exit Sub
            End If
            DataGrid1.Rows(0).Selected = True
            C_rig = 0
            Do Until C_rig = DataGrid1.Rows.Count
                DataGrid1.Rows(C_rig).Selected = True
                sql = "update " & NomeContabilità & "  set Spunta=1 where  idtransazione=" & DataGrid1.Rows(C_rig).Cells(0).Value
                EseguiSqlComm(sql)
                DataGrid1.Rows(C_rig).Selected = True
                C_rig = C_rig + 1
            Loop
            Close_rrcd()
            On Error Resume Next
            If CheckBox5.CheckState = 1 Or CheckBox6.CheckState = 1 Or CheckBox6.CheckState = 1 Then
                RidimensionaLoco()
            Else
                Ridimensiona()
            End If
            Exit Sub
        End If

        Exit Sub
' Resumes after the failing statement, so a step that fails under L0 is skipped silently and the
' branch goes on.
L0:
        Resume Next
L1:
        ' A failed check before a deletion ends the handler without deleting.
        MsgBox(Err.Description, vbCritical)
        ' The recordset may already be closed when the error comes after the checks, so it is
        ' closed only if still open.
        If rrcd0.State = ADODB.ObjectStateEnum.adStateOpen Then rrcd0.Close()
        Exit Sub

    End Sub

End Class
