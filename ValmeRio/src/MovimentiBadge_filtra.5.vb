' Handles keyboard shortcuts on the badge-movements grid of a double-entry ledger, where each
' Ctrl+letter combination acts on the selected row. Most shortcuts copy the row's account,
' contact, project, office, currency and amounts into shared module-level variables, set Ripeti,
' open another entry form with LoadForm, fill that form's boxes and then hide this form. Other
' shortcuts delete the row's transaction after date and VAT checks, set or clear the spunta flag
' on every listed row, open the account movements form, or print a cover sheet. Errors inside the
' handler skip the failing statement instead of stopping the handler, so later steps still run.
Imports VB = Microsoft.VisualBasic

Partial Friend Class MovimentiBadge_filtra
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every shortcut leaves through Exit Sub once it is done, so a single key press runs at most
    ''' one action.
    ''' </summary>
    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        Dim Dare, Avere As Decimal
        Dim importoforn As Decimal
        Dim cSedeVatDeb As Double
        Dim C_dataTrans, C_dataRep As Date
        Dim cProgNc As Double
        Dim C_NumTrans As Double, C_sede_trans As Double
        Dim Dare1, Avere1 As Decimal
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        ' The comparison ignores case. The handler does nothing unless the active ledger name is
        ' "partitadoppia", and the same name is used later as the table name in the SQL for delete
        ' and flag updates.
        If LCase(NomeContabilità) <> "partitadoppia" Then Exit Sub
        On Error Resume Next
        If IsNt(eventArgs.KeyCode) = True Then Exit Sub
        If IsNt(DataGrid1.Rows.Count) = True Then Exit Sub
        ' And binds tighter than Or, so this reads as (Ctrl+[) Or F3. F3 shows the help list with
        ' or without Ctrl.
        If eventArgs.Control = True And eventArgs.KeyCode = System.Windows.Forms.Keys.OemOpenBrackets Or eventArgs.KeyCode = System.Windows.Forms.Keys.F3 Then
            VB.MsgBox(S_Info_DblClick() & vbCrLf & S_InfoCtrlA_Checked() & vbCrLf & S_InfoCtrlB_UnChecked() & vbCrLf & S_InfoCtrlE_All() & vbCrLf & vbCrLf & S_InfoCtrlF_Project() & vbCrLf & vbCrLf & S_InfoCtrlD_Delete() & vbCrLf & S_InfoCtrlG_EnterAmount() & vbCrLf & S_InfoCtrlH_EnterB() & vbCrLf & S_InfoCtrlI_EnterRecord() & vbCrLf & "<Ctrl> + K per cambiare la data Report" & vbCrLf & S_InfoCtrlM_MoveRcd() & vbCrLf & S_InfoCtrlQ_MoveResiduoImpegnato() & vbCrLf & S_InfoCtrlR_RemFilters() & vbCrLf & S_InfoCtrlX_UnFlagAll())
            Exit Sub
        End If
        ' The first visible row is saved in PosStartR and the current row index in PosDgvR. These
        ' are shared values, available to code that runs after the grid is rebuilt (for example
        ' Ridimensiona after a delete).
        PosDgvR = 0
        PosStartR = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgvR = DataGrid1.CurrentRow.Index
        ' P_BadgeOri takes P_Badge only while it is still empty. The current row's own Badge then
        ' overrides it if the row has one.
        If Not IsNt(P_Badge) And IsNt(P_BadgeOri) Then
            P_BadgeOri = P_Badge
        End If
        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Badge").Value) Then
            P_BadgeOri = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Badge").Value
        End If
        ' From this point an error jumps to L0, where Resume Next continues with the statement
        ' after the one that failed. The effect is the same as Resume Next, but it is restated
        ' after VisualizzaFiltri.
        On Error GoTo L0
        VisualizzaFiltri()
        C_rig = PosDgvR
        If IsNt(eventArgs.KeyCode) = True Then Exit Sub
        ' Every action below needs Ctrl to be held. Plain letter keys do nothing after the filter
        ' display is refreshed.
        If eventArgs.Control = False Then Exit Sub
        On Error GoTo L0
        If eventArgs.KeyCode = System.Windows.Forms.Keys.OemOpenBrackets Then
            VB.MsgBox(S_Info_DblClick() & vbCrLf & S_InfoCtrlN_ExcDiff() & vbCrLf & S_InfoCtrlD_Delete() & vbCrLf & S_InfoCtrlG_EnterAmount() & vbCrLf & S_InfoCtrlH_EnterB() & vbCrLf & S_InfoCtrlI_EnterRecord() & vbCrLf & S_InfoCtrlJ_DivAmount() & vbCrLf & S_InfoCtrlL_DivBalance() & vbCrLf & S_InfoCtrlM_MoveRcd() & vbCrLf & S_InfoCtrlPStampaCover() & vbCrLf & S_InfoCtrlX_UnFlagAll() & vbCrLf & S_InfoCtrlZ_FlagtAll() & vbCrLf)
            Exit Sub
        End If

        importoforn = 0
        Dare = 0
        Avere = 0
        Avere1 = 0
        Dare = 0
        Dare1 = 0
        Avere = 0
        ' A row whose numerotransazione is negative or reported by IsNt ends the handler before
        ' any Ctrl action. The flag-all, unflag-all, move and print shortcuts therefore also need
        ' a valid current row.
        If DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value < 0 Or IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value) = True Then Exit Sub
        ' Ctrl+N opens the exchange-difference form. It needs a balance in s_euro, and it refuses
        ' rows whose IdValuta is 1001.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.N Then
            If IsNt(s_euro.Text) = True Then
                VB.MsgBox(S_WarnNonConsentito() & " Euro = 0 !!!")
                Exit Sub
            End If
            If DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdValuta").Value = 1001 Then
                VB.MsgBox(S_WarnNonConsentito() & vbCrLf & "In Euro !!!")
                Exit Sub
            End If
            On Error GoTo L0
            Dare = 0
            Avere1 = 0
            If IsNt(s_euro.Text) = False Then
                Avere1 = s_euro.Text
            End If


            C_ContoDebitoDC = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdConto").Value
            C_progetto_DebitoDC = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idprogettorendiconto").Value
            ' The row must have an account or a project. A row whose account F_Economico accepts
            ' is refused.
            If IsNt(C_ContoDebitoDC) And IsNt(C_progetto_DebitoDC) Then
                VB.MsgBox(S_WarnNonConsentito())
                Exit Sub
            End If
            If F_Economico(C_ContoDebitoDC) Then
                VB.MsgBox(S_WarnNonConsentito())
                Exit Sub
            End If
            C_ValutaDC = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdValuta").Value
            C_SedeCompetenzaDebitoDC = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdSedeCompetenza").Value
            C_SedeAmmDebitoDC = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdSedeAmm").Value
            ' The contact defaults to 0 when the row has none, so the shared C_ContattoDebitoDC
            ' never keeps an earlier row's contact.
            C_ContattoDebitoDC = 0
            If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdContatto").Value) Then
                C_ContattoDebitoDC = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdContatto").Value
            End If

            ' LoadForm has to run before the I_DiffCambi boxes are filled. Ripeti is set before
            ' the hand-over, like in every other form-opening shortcut here.
            LoadForm("I_DiffCambi", True)
            I_DiffCambi.Iddate.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("dataTransazione").Value
            Ripeti = True
            ' V_Euro is never positive. An s_euro of 50 gives -50, and an s_euro of -50 stays -50.
            ' V_Valuta is always set to 0.
            If Avere1 < 0 Then
                I_DiffCambi.V_Euro.Text = Avere1
                I_DiffCambi.V_Valuta.Text = 0
            Else
                I_DiffCambi.V_Euro.Text = Avere1 * -1
                I_DiffCambi.V_Valuta.Text = 0
            End If
            Me.Hide()
            Exit Sub

        End If
        On Error GoTo L0
        ' Ctrl+D deletes the whole transaction identified by numerotransazione and idsede. The
        ' user needs both the AB_Cancella and the AB_Progetta permission.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.D Then
            If AB_Cancella = False Then VB.MsgBox(S_NonAutorizzato()) : Exit Sub
            If AB_Progetta = False Then VB.MsgBox(S_NonAutorizzato()) : Exit Sub
            C_NumTrans = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
            C_sede_trans = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value

            If Not IsNt(C_NumTrans) And Not IsNt(C_sede_trans) Then
                TblInput = "select datatransazione,DataReport,idprogettorendiconto,seziva from " & NomeContabilità & " "
                TblInput = TblInput & " where numerotransazione = " & C_NumTrans
                TblInput = TblInput & " and idsede = " & C_sede_trans
                ' The transaction header is read to check its VAT section, its dates and its
                ' project before anything is deleted.
                rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd0.EOF = False Then
                    ' When the record has a SezIva value, the delete is refused and the shared
                    ' transaction keys are reset to 0.
                    If IsNt(rrcd0.Fields("SezIva").Value) = False Then
                        cSedeVatDeb = rrcd0.Fields("SezIva").Value
                    End If
                    If IsNt(cSedeVatDeb) = False Then
                        VB.MsgBox(S_NotDelVat(), MsgBoxStyle.Critical) : rrcd0.Close()
                        C_NumTrans = 0 : C_sede_trans = 0
                        Exit Sub
                    End If
                    C_dataTrans = rrcd0.Fields("dataTransazione").Value
                    C_dataRep = rrcd0.Fields("DataReport").Value
                    cProgNc = rrcd0.Fields("idprogettorendiconto").Value
                    ' ControllaDate validates the transaction date and report date against the
                    ' project and office. A False result stops the delete.
                    If ControllaDate(C_dataTrans, C_dataRep, cProgNc, DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value) = False Then
                        VB.MsgBox(S_WrongDate(), MsgBoxStyle.Critical) : rrcd0.Close()
                        C_NumTrans = 0 : C_sede_trans = 0
                        Exit Sub
                    End If
                End If
                ' When no record matches, the checks above are skipped and the user is still asked
                ' to confirm the delete.
                rrcd0.Close()
                If VB.MsgBox(S_Delete(), vbYesNo + MsgBoxStyle.Question) = vbNo Then Call Close_rrcd() : Exit Sub
                On Error GoTo L0
                ' After CancellaPn, the keys, VAT section and project are zeroed so no later
                ' action reuses them. Ridimensiona then runs on the changed data.
                CancellaPn(C_NumTrans, C_sede_trans) : C_NumTrans = 0 : C_sede_trans = 0 : cSedeVatDeb = 0 : cProgNc = 0
                Call Ridimensiona()
            End If
        End If

        ' Ctrl+G copies the row's local and euro amounts into a new entry. Zero cells leave the
        ' matching variable at 0.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.G Then
            Dare = 0 : Avere = 0 : Avere1 = 0 : Dare1 = 0
            If DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("importodepositi").Value <> 0 Then
                Dare = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("importodepositi").Value
            End If
            If DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("importoprelievi").Value <> 0 Then
                Avere = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("importoprelievi").Value
            End If
            If DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("eurodepositi").Value <> 0 Then
                Avere1 = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("eurodepositi").Value
            End If
            If DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("europrelievi").Value <> 0 Then
                Dare1 = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("europrelievi").Value


            End If

            ' The target forms read these shared fields for account, contact (0 when empty),
            ' project and offices.
            C_conto_2 = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idconto").Value
            C_fornitore_2 = 0
            If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idcontatto").Value) = False Then
                C_fornitore_2 = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idcontatto").Value
            End If

            C_progetto_2 = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idprogettorendiconto").Value
            C_SedeCompetenza = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsedecompetenza").Value
            Id_SedeAmm = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsedeamm").Value
            ' When the row has a project, the competence office comes from Sede_progetto and
            ' replaces the row's IdSedeCompetenza.
            If Not IsNt(C_progetto_2) Then
                C_SedeCompetenza = Sede_progetto(C_progetto_2)
            End If

            If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Badge").Value) Then
                P_BadgeOri = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Badge").Value
            End If
            Ripeti = True

            ' A positive euro withdrawal (europrelievi) opens S_Partita_doppia_aa with the local
            ' withdrawal and euro withdrawal amounts. Otherwise S_Partita_doppia_dd opens with the
            ' deposit amounts. For example, europrelievi 20 and importoprelievi 30 give account
            ' 30.00 and accountE 20.00 in the aa form.
            If Dare1 > 0 Then
                Id_Valuta = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdValuta").Value
                N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
                Sede_Passaggio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value


                ' LoadForm must come before the target form's boxes are written. FormatNumber with
                ' 2 gives two-decimal text.
                LoadForm("S_Partita_doppia_aa", True)

                S_Partita_doppia_aa.account.Text = FormatNumber(Avere, 2)
                S_Partita_doppia_aa.accountE.Text = FormatNumber(Dare1, 2)

                Me.Hide()
                Exit Sub
            Else
                Id_Valuta = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdValuta").Value
                N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
                Sede_Passaggio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value

                LoadForm("S_Partita_doppia_dd", True)
                Id_Valuta = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdValuta").Value


                S_Partita_doppia_dd.account.Text = FormatNumber(Dare, 2)
                S_Partita_doppia_dd.accountE.Text = FormatNumber(Avere1, 2)
                Me.Hide()
                Exit Sub
            End If
        End If

        ' Ctrl+H builds the entry from the filter balances in s_euro and s_locale instead of the
        ' row's amounts, while account, contact, project and badge still come from the row.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.H Then
            C_conto_2 = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idconto").Value
            C_fornitore_2 = 0
            If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idcontatto").Value) = False Then
                C_fornitore_2 = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idcontatto").Value
            End If
            If IsNt(C_conto_2) = True And IsNt(C_fornitore_2) = True Then
                VB.MsgBox(S_WarnNonConsentito())
                Exit Sub
            End If
            C_progetto_2 = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idprogettorendiconto").Value
            C_SedeCompetenza = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsedecompetenza").Value
            Id_SedeAmm = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsedeamm").Value
            If Not IsNt(C_progetto_2) Then
                C_SedeCompetenza = Sede_progetto(C_progetto_2)
            End If
            If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Badge").Value) Then
                P_BadgeOri = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Badge").Value
            End If
            ' An empty balance is set to the text "0,00", so the arithmetic below has a number to
            ' convert. The comma as decimal separator only parses in a culture that uses it.
            If IsNt(s_euro.Text) = True Then
                s_euro.Text = "0,00"
            End If
            If IsNt(s_locale.Text) = True Then
                s_locale.Text = "0,00"
            End If

            Dare = 0 : Avere = 0 : Avere1 = 0 : Dare1 = 0
            ' Adding 0 makes VB convert the text to a number. Each balance is split by sign into a
            ' positive magnitude. Negative euro goes to Dare1 and positive euro to Avere1.
            ' Negative local goes to Avere and positive local to Dare. For example, s_euro -20 and
            ' s_locale -30 give Dare1 20 and Avere 30.
            If (s_euro.Text + 0) < 0 Then
                Dare1 = s_euro.Text * -1
            End If
            If (s_euro.Text + 0) > 0 Then
                Avere1 = s_euro.Text
            End If

            If (s_locale.Text + 0) < 0 Then
                Avere = s_locale.Text * -1
            End If
            If (s_locale.Text + 0) > 0 Then
                Dare = s_locale.Text
            End If

            Ripeti = True
            ' With a negative euro balance, the aa form gets account = Avere and accountE = Dare1.
            ' Otherwise the dd form gets Dare and Avere1.
            If Dare1 > 0 Or Dare1 > 0 Then

                Id_Valuta = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdValuta").Value
                N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
                Sede_Passaggio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value


                LoadForm("S_Partita_doppia_aa", True)

                S_Partita_doppia_aa.account.Text = FormatNumber(Avere, 2)
                S_Partita_doppia_aa.accountE.Text = FormatNumber(Dare1, 2)

                Me.Hide()
                Exit Sub
            Else

                Id_Valuta = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdValuta").Value
                N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
                Sede_Passaggio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value

                LoadForm("S_Partita_doppia_dd", True)


                S_Partita_doppia_dd.account.Text = FormatNumber(Dare, 2)
                S_Partita_doppia_dd.accountE.Text = FormatNumber(Avere1, 2)
                Me.Hide()
                Exit Sub
            End If

        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.I Then
            Dare = 0 : Avere = 0
            Dare = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("importodepositi").Value
            Avere = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("importoprelievi").Value

            Avere1 = 0 : Dare1 = 0

            Avere1 = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("eurodepositi").Value
            Dare1 = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("europrelievi").Value

            C_conto_2 = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idconto").Value
            C_fornitore_2 = 0
            If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idcontatto").Value) = False Then
                C_fornitore_2 = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idcontatto").Value
            End If
            If IsNt(C_conto_2) = True And IsNt(C_fornitore_2) = True Then
                VB.MsgBox(S_WarnNonConsentito())
                Exit Sub
            End If
            C_progetto_2 = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idprogettorendiconto").Value
            C_SedeCompetenza = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsedecompetenza").Value
            Id_SedeAmm = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsedeamm").Value
            If Not IsNt(C_progetto_2) Then
                C_SedeCompetenza = Sede_progetto(C_progetto_2)
            End If

            If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Badge").Value) Then
                P_BadgeOri = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Badge").Value
            End If

            Ripeti = True
            If Avere > 0 Or Dare1 > 0 Then
                N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
                Sede_Passaggio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value


                LoadForm("S_Partita_doppia_dd", True)
                Id_Valuta = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdValuta").Value

                ' Both the entry date and the report date are taken from dataTransazione, and the
                ' row's Description is carried over as well.
                S_Partita_doppia_dd.Data.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("dataTransazione").Value
                S_Partita_doppia_dd.Data_report.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("dataTransazione").Value
                S_Partita_doppia_dd.Description.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Description").Value

                S_Partita_doppia_dd.account.Text = FormatNumber(Avere, 2)
                S_Partita_doppia_dd.accountE.Text = FormatNumber(Dare1, 2)
                Me.Hide()
                Exit Sub
            Else

                N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
                Sede_Passaggio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value


                LoadForm("S_Partita_doppia_aa", True)

                S_Partita_doppia_aa.Data.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("dataTransazione").Value
                S_Partita_doppia_aa.Data_report.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("dataTransazione").Value
                S_Partita_doppia_aa.Description.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Description").Value
                S_Partita_doppia_aa.account.Text = FormatNumber(Dare, 2)
                S_Partita_doppia_aa.accountE.Text = FormatNumber(Avere1, 2)
                Me.Hide()
                Exit Sub
            End If
        End If
        ' Ctrl+J opens the transfer form I_Giroconto prefilled from the row, using the row's own
        ' currency and amounts.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.J Then
            On Error GoTo L0
            Id_conto = CStr(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdConto").Value)
            Id_Fornitore = 0
            If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idcontatto").Value) = False Then
                Id_Fornitore = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idcontatto").Value
            End If
            If IsNt(Id_conto) = True And IsNt(Id_Fornitore) = True Then
                VB.MsgBox(S_WarnNonConsentito())
                Exit Sub
            End If
            C_SedeCompetenza = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdSedeCompetenza").Value
            Id_Valuta = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdValuta").Value
            Id_Progetto = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idprogettorendiconto").Value
            Id_SedeAmm = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdSedeAmm").Value
            If Not IsNt(Id_Progetto) Then
                C_SedeCompetenza = Sede_progetto(Id_Progetto)
            End If
            If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Badge").Value) Then
                P_BadgeOri = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Badge").Value
            End If
            Dare = 0 : Avere = 0 : Avere1 = 0 : Dare1 = 0
            Dare = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("importodepositi").Value
            Avere = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("importoprelievi").Value
            Avere1 = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("eurodepositi").Value
            Dare1 = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("europrelievi").Value
            N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
            Sede_Passaggio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value
            ' P_BadgeOri is cleared and reread from the row, so a row without a badge leaves it
            ' empty. An earlier value is not kept.
            P_BadgeOri = ""
            If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("badge").Value) Then P_BadgeOri = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("badge").Value
            Ripeti = True
            LoadForm("I_Giroconto", True)
            I_GiroConto.Iddate.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("dataTransazione").Value
            Id_Valuta = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdValuta").Value
            ' Avere1 ends as europrelievi minus eurodepositi, and Avere as importoprelievi minus
            ' importodepositi. For example, eurodepositi 100 with europrelievi 0 puts -100 in
            ' V_Euro.
            If (Avere1 - Dare1) > 0 Or (Dare - Dare1) > 0 Then
                Avere1 = Dare1 - Avere1
                Avere = Avere - Dare
            Else
                Avere1 = Dare1 - Avere1
                Avere = Avere - Dare
            End If

            ' When a badge filter is active, the contact box is filled with the company name and
            ' badge that CaricaLikeValore finds in contatti.
            If Not IsNt(P_Badge) Then
                I_GiroConto.DataCombo4.Text = CaricaLikeValore("contatti", "NomeSocietà + ' ' + Badge", "badge", P_Badge)
            End If

            I_GiroConto.V_Euro.Text = Avere1
            I_GiroConto.V_Valuta.Text = Avere


            Me.Hide()
            Exit Sub
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.K Then

        End If

        ' Ctrl+L opens a transfer for the filtered balance. IdValuta is fixed at 1001, and the
        ' amounts come from s_euro and s_locale rather than from the row.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.L Then
            If IsNt(DataGrid1.Rows.Count) = True Then Exit Sub
            If IsNt(s_euro.Text) = True Then Exit Sub
            On Error GoTo L0
            Id_conto = CStr(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdConto").Value)
            Id_Fornitore = CStr(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdContatto").Value)
            If IsNt(Id_conto) = True And IsNt(Id_Fornitore) = True Then
                VB.MsgBox(S_WarnNonConsentito())
                Exit Sub
            End If
            C_SedeCompetenza = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdSedeCompetenza").Value
            Id_Valuta = 1001
            Id_Progetto = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idprogettorendiconto").Value
            Id_SedeAmm = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdSedeAmm").Value
            If Not IsNt(Id_Progetto) Then
                C_SedeCompetenza = Sede_progetto(Id_Progetto)
            End If
            If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Badge").Value) Then
                P_BadgeOri = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Badge").Value
            End If
            Avere = s_locale.Text
            Avere1 = s_euro.Text
            ' This replaces the row's badge read just above with the active filter badge P_Badge,
            ' or with an empty string when no filter badge is set.
            P_BadgeOri = "" : If Not IsNt(P_Badge) Then P_BadgeOri = P_Badge
            I_GiroConto.Iddate.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("dataTransazione").Value

            ' When no currency filter C_Valuta is set, the description of currency id 1001 is
            ' shown.
            If IsNt(C_Valuta) = True Then
                I_GiroConto.DC_Valuta.Text = CaricaValore("valute", "descrizione", "id", 1001)
            Else
                I_GiroConto.DC_Valuta.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
            End If
            Ripeti = True
            LoadForm("I_Giroconto", True)
            ' Both amounts take the sign of s_euro, which puts a positive V_Euro in the form.
            ' V_Valuta is 0 when no currency filter is set. For example, s_euro -10 and s_locale
            ' -15 give 10 and 15.
            If Avere1 < 0 Then
                I_GiroConto.V_Euro.Text = Avere1 * -1
                If Not IsNt(C_Valuta) Then
                    I_GiroConto.V_Valuta.Text = Avere * -1
                Else
                    I_GiroConto.V_Valuta.Text = 0
                End If
                Me.Hide()
                Exit Sub
            Else
                I_GiroConto.V_Euro.Text = Avere1
                If Not IsNt(C_Valuta) Then
                    I_GiroConto.V_Valuta.Text = Avere
                Else
                    I_GiroConto.V_Valuta.Text = 0
                End If

            End If

            Me.Hide()
            Exit Sub
        End If
        ' Ctrl+M opens movimenti_conto_1 for the row's contact and account. The office filters
        ' come from the shared C_SedeCompetenza and C_SedeAmm, not from the current row.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.M Then
            Id_Fornitore = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idcontatto").Value
            Id_conto = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idconto").Value
            If Not IsNt(C_SedeCompetenza) Then Id_FiltraC = C_SedeCompetenza
            If Not IsNt(C_SedeAmm) Then Id_FiltraA = C_SedeAmm

            Ripeti = True
            LoadForm("movimenti_conto_1", True)
            Me.Hide()
            Exit Sub
        End If

        ' Ctrl+P passes the row's transaction keys to StampaCover and leaves this form open.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.P Then
            N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
            Sede_Passaggio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value
            Call StampaCover()
            Exit Sub
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Q Then

        End If


        ' Ctrl+X clears spunta for every row shown in the grid, one UPDATE per row, using the
        ' value in the first grid column as idtransazione. C_rig ends equal to the row count.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.X Then
            If VB.MsgBox(S_Ask_UnFlagtAll(), vbYesNo + vbQuestion) = vbNo Then Exit Sub
            ' With no rows, this line raises an error that L0 skips. The loop then runs zero
            ' times.
            DataGrid1.Rows(0).Selected = True
            C_rig = 0
            Do Until C_rig = DataGrid1.Rows.Count
                sql = "update " & NomeContabilità & "  set spunta=0 where  idtransazione=" & DataGrid1.Rows(C_rig).Cells(0).Value
                Call EseguiSqlComm(sql)
                C_rig = C_rig + 1
            Loop
            Close_rrcd()
            Call Ridimensiona()
            Exit Sub
        End If
        ' Ctrl+Z sets spunta to 1 for each listed row in the same way, selecting each row as it
        ' goes. Ridimensiona runs afterwards, as after a delete.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Z Then
            If VB.MsgBox(S_Ask_FlagAll(), vbYesNo + vbQuestion) = vbNo Then Exit Sub
            DataGrid1.Rows(0).Selected = True
            C_rig = 0
            Do Until C_rig = DataGrid1.Rows.Count
                DataGrid1.Rows(C_rig).Selected = True
                sql = "update " & NomeContabilità & "  set Spunta=1 where  idtransazione=" & DataGrid1.Rows(C_rig).Cells(0).Value
                Call EseguiSqlComm(sql)
                DataGrid1.Rows(C_rig).Selected = True
                C_rig = C_rig + 1
            Loop
            Close_rrcd()
            Call Ridimensiona()
            Exit Sub
        End If


        Exit Sub

' Target of On Error GoTo L0: execution resumes with the statement after the one that failed.
L0:     Resume Next
    End Sub


End Class
