' Code for a data-entry form that keeps amount fields at two decimals, recomputes a total after
' each amount is confirmed, and fills its combo boxes from the database through the shared ADODB
' connection `cn`. Pressing Enter or Tab in a field normalizes it and moves focus along a fixed
' chain. The chain into each charge row depends on which rows `BPLControlliPersonalizzati`
' enabled. `BPLCaricaDcBitem` rebuilds the account list according to three mutually exclusive
' options. `BPLCambioInv` converts an amount with the rate valid on the report date. The methods
' share module-level state such as `sql`, `TblInput`, `ImportoConVirgola`, the recordsets `rrcd0`
' and `rrcd30`, and the `PD_` values.
Imports ADODB
Partial Friend Class I_PD
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Enter (13) or Tab (9) confirms the value, and Handled stops the key reaching the box. The
    ''' text passes through `ControllaVirgola` and is shown with two decimals, or reset to "0,00" if
    ''' it is not numeric. `BPLEmolumentoNetto` is normalized the same way before `BPLTotale_busta`
    ''' recomputes, so the total always sees formatted inputs. Other keys are left untouched.
    ''' </summary>
    Private Sub BPLOneriOng1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPLOneriOng1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True

            If IsNumeric(BPLOneriOng1.Text) Then
                ' `ImportoConVirgola` is shared module state, so its value is only valid right
                ' after this assignment. For example, an entry read as 12.5 leaves `FormatNumber`
                ' as 12.50 in the current culture's separators.
                ImportoConVirgola = BPLOneriOng1.Text
                ControllaVirgola(ImportoConVirgola)
                BPLOneriOng1.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                BPLOneriOng1.Text = "0,00"
            End If
            ' These are two separate checks rather than If/Else. Formatted text stays numeric, so
            ' the second check only fires when the net amount was not numeric to begin with.
            If IsNumeric(BPLEmolumentoNetto.Text) Then
                BPLEmolumentoNetto.Text = FormatNumber(BPLEmolumentoNetto.Text, 2)
            End If
            If Not IsNumeric(BPLEmolumentoNetto.Text) Then
                BPLEmolumentoNetto.Text = "0,00"
            End If
            Call BPLTotale_busta()
            ' Focus moves to the next row's `BPLOneri` box only when that row is enabled. Rows are
            ' enabled one per loaded charge, so the last configured row hands over to
            ' `BPLDcBanca`.
            If BPLOneri2.Enabled = True Then
                BPLOneri2.Focus()
                Exit Sub
            End If
            BPLDcBanca.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Same commit logic as row 1, applied to row 2; the next stop is `BPLOneri3` if enabled.
    ''' </summary>
    Private Sub BPLOneriOng2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPLOneriOng2.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True

            If IsNumeric(BPLOneriOng2.Text) Then
                ImportoConVirgola = BPLOneriOng2.Text
                ControllaVirgola(ImportoConVirgola)
                BPLOneriOng2.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                BPLOneriOng2.Text = "0,00"
            End If
            If IsNumeric(BPLEmolumentoNetto.Text) Then
                BPLEmolumentoNetto.Text = FormatNumber(BPLEmolumentoNetto.Text, 2)
            End If
            If Not IsNumeric(BPLEmolumentoNetto.Text) Then
                BPLEmolumentoNetto.Text = "0,00"
            End If
            Call BPLTotale_busta()
            If BPLOneri3.Enabled = True Then
                BPLOneri3.Focus()
                Exit Sub
            End If
            BPLDcBanca.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Same commit logic for row 3; the next stop is `BPLOneri4` if enabled.
    ''' </summary>
    Private Sub BPLOneriOng3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPLOneriOng3.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True

            If IsNumeric(BPLOneriOng3.Text) Then
                ImportoConVirgola = BPLOneriOng3.Text
                ControllaVirgola(ImportoConVirgola)
                BPLOneriOng3.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                BPLOneriOng3.Text = "0,00"
            End If
            If IsNumeric(BPLEmolumentoNetto.Text) Then
                BPLEmolumentoNetto.Text = FormatNumber(BPLEmolumentoNetto.Text, 2)
            End If
            If Not IsNumeric(BPLEmolumentoNetto.Text) Then
                BPLEmolumentoNetto.Text = "0,00"
            End If
            Call BPLTotale_busta()
            If BPLOneri4.Enabled = True Then
                BPLOneri4.Focus()
                Exit Sub
            End If
            BPLDcBanca.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Same commit logic for row 4. There is no fifth row after it, so focus always goes to
    ''' `BPLDcBanca`.
    ''' </summary>
    Private Sub BPLOneriOng4_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPLOneriOng4.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True

            If IsNumeric(BPLOneriOng4.Text) Then
                ImportoConVirgola = BPLOneriOng4.Text
                ControllaVirgola(ImportoConVirgola)
                BPLOneriOng4.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                BPLOneriOng4.Text = "0,00"
            End If
            If IsNumeric(BPLEmolumentoNetto.Text) Then
                BPLEmolumentoNetto.Text = FormatNumber(BPLEmolumentoNetto.Text, 2)
            End If
            If Not IsNumeric(BPLEmolumentoNetto.Text) Then
                BPLEmolumentoNetto.Text = "0,00"
            End If
            Call BPLTotale_busta()
            BPLDcBanca.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The three options are kept mutually exclusive by hand. Work happens only when the clicked
    ''' option ends up checked. `Checked` is read late-bound from the Object sender.
    ''' </summary>
    Private Sub BPLOption10_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles BPLOption10.Click
        If eventSender.Checked Then

            BPLOption11.Checked = False
            BPLOption12.Checked = False
            ' The account list is reloaded because each option builds a different query in
            ' `BPLCaricaDcBitem`.
            Call BPLCaricaDcBitem()
        End If
    End Sub

    Private Sub BPLOption11_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles BPLOption11.Click
        If eventSender.Checked Then

            BPLOption10.Checked = False
            BPLOption12.Checked = False
            Call BPLCaricaDcBitem()
        End If
    End Sub

    Private Sub BPLOption12_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles BPLOption12.Click
        If eventSender.Checked Then

            BPLOption10.Checked = False
            BPLOption11.Checked = False
            Call BPLCaricaDcBitem()
        End If
    End Sub

    ''' <summary>
    ''' On Enter or Tab the reference is cut to its first 50 characters; a 60-character entry keeps
    ''' characters 1–50.
    ''' </summary>
    Private Sub BPLRef_Nr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPLRef_Nr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If Len(BPLRef_Nr.Text) > 50 Then
                BPLRef_Nr.Text = Mid(BPLRef_Nr.Text, 1, 50)
            End If
            BPLNrPr.Focus()
        End If
    End Sub


    ''' <summary>
    ''' Leaving the box applies the same 50-character limit, so the text is capped whether focus
    ''' moves by key or by mouse.
    ''' </summary>
    Private Sub BPLRef_Nr_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPLRef_Nr.Leave
        On Error Resume Next
        If Len(BPLRef_Nr.Text) > 50 Then
            BPLRef_Nr.Text = Mid(BPLRef_Nr.Text, 1, 50)
        End If
    End Sub

    ''' <summary>
    ''' `BPLCampoDes` is enabled before `Focus` is called, because a disabled control cannot take
    ''' focus.
    ''' </summary>
    Private Sub BLNrRes_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BLNrRes.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            BPLCampoDes.Enabled = True
            BPLCampoDes.Focus()
        End If
    End Sub

    Private Sub BPLNrPr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPLNrPr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            BPLDcValuta.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The action needs a commercial site. An administrative site, when set, takes its place, and
    ''' site 1 ends the action. The two flags are set before the other form loads, and this form
    ''' hides afterwards. The cursor shows AppStarting only while the load runs.
    ''' </summary>
    Private Sub BPLCommand39_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BPLCommand39.Click
        If IsNt(PD_SedeCom) Then Exit Sub
        F_sede = PD_SedeCom
        If Not IsNt(PD_SedeAmm) Then F_sede = PD_SedeAmm
        If IsNt(F_sede) Then Exit Sub
        If F_sede = 1 Then Exit Sub
        BPLC_Personalizza = False
        RipetiBpl = True
        Cursor = System.Windows.Forms.Cursors.AppStarting
        Call TreatForms.LoadForm("LocalStaffBasicTable", True)
        Hide()
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' The whole text is selected on entry, so typing replaces the old number instead of appending
    ''' to it.
    ''' </summary>
    Private Sub BPLNrPr_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles BPLNrPr.Enter
        With BPLNrPr
            .Select(0, Len(.Text))
        End With
    End Sub


    ''' <summary>
    ''' Returns `importo` times the rate whose period contains the date in `BPLDataReport`, rounded
    ''' to two decimals. It returns 0 on any missing input, when no row is found, or when `Tasso` is
    ''' null. For example, importo 100 with Tasso 1.0857 gives 108.57. `Math.Round` on Decimal
    ''' rounds a midpoint to even. `importo` is passed ByRef but never changed.
    ''' </summary>
    Private Function BPLCambioInv(ByRef importo As Decimal) As Decimal
        Dim TassoToUsd As Decimal

        BPLCambioInv = 0
        TassoToUsd = 0
        If Not IsDate(BPLDatabusta.Text) Or IsNt(BPLDatabusta) Then Exit Function
        If IsNt(BPLDcValuta.Text) Then Exit Function
        If IsNt(importo) Then Exit Function
        TblInput = "Select * FROM   "
        ' `F_UsaUic` chooses which rate table is read; both tables are queried with the same
        ' columns.
        If F_UsaUic() Then
            TblInput = TblInput & vbCrLf & " CambiUIC  "
        Else
            TblInput = TblInput & vbCrLf & " CambiInfoEuro  "
        End If
        TblInput = TblInput & vbCrLf & " where ("
        ' The "<" or "=" pairs make the period inclusive at both ends: inizio <= date <= fine.
        TblInput = TblInput & vbCrLf & " (inizio <" & StringaData(CDate(BPLDataReport.Text))
        TblInput = TblInput & vbCrLf & " or inizio = " & StringaData(CDate(BPLDataReport.Text)) & ")"
        TblInput = TblInput & vbCrLf & " and "
        TblInput = TblInput & vbCrLf & " (fine >" & StringaData(CDate(BPLDataReport.Text))
        TblInput = TblInput & vbCrLf & " or fine = " & StringaData(CDate(BPLDataReport.Text)) & ")"
        TblInput = TblInput & vbCrLf & ") AND "
        TblInput = TblInput & vbCrLf & " ("
        TblInput = TblInput & vbCrLf & " isoValuta like  '" & Replace(BPLDcValuta.Text, "'", "''")
        TblInput = TblInput & "' )"
        ' Newest start first, so when periods overlap, the first row read is the one that started
        ' most recently.
        TblInput = TblInput & vbCrLf & " ORDER BY Inizio desc"
        ' `rrcd30` is a shared recordset, so every exit path below closes it to leave it free for
        ' the next call.
        rrcd30.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        On Error Resume Next

        If rrcd30.EOF Or rrcd30.BOF Then
            BPLCambioInv = 0
            rrcd30.Close()
            Exit Function
        End If

        If Not IsNt(rrcd30.Fields("Tasso").Value) Then
            TassoToUsd = rrcd30.Fields("Tasso").Value
        End If
        If IsNt(TassoToUsd) Then
            BPLCambioInv = 0
            rrcd30.Close()
            Exit Function
        End If
        BPLCambioInv = Math.Round((importo + 0) * TassoToUsd, 2)
        rrcd30.Close()
    End Function

    ''' <summary>
    ''' All five charge rows are first reset to zero, disabled and "Not Available". Charges for the
    ''' state of the commercial site are then read in a fixed order. Each record enables the next
    ''' row, sets its label and stores its `idconto` at the same index in `BPLArrOneri`.
    ''' `BPLControlli` ends as the number of rows loaded, from 0 to 5. For example, three records
    ''' enable rows 0–2 and leave rows 3–4 disabled.
    ''' </summary>
    Private Sub BPLControlliPersonalizzati()
        BPLControlli = 0
        BPLC_Personalizza = False
        BPLOneri0.Text = "0,00"
        BPLOneriOng0.Text = "0,00"
        BPLOneri1.Text = "0,00"
        BPLOneriOng1.Text = "0,00"
        BPLOneri2.Text = "0,00"
        BPLOneriOng2.Text = "0,00"
        BPLOneri3.Text = "0,00"
        BPLOneriOng3.Text = "0,00"
        BPLOneri4.Text = "0,00"
        BPLOneriOng4.Text = "0,00"
        BPLIrpefLorda.Text = "0,00"
        BPLOneriOng0.Enabled = False
        BPLOneriOng1.Enabled = False
        BPLOneriOng2.Enabled = False
        BPLOneriOng3.Enabled = False
        BPLOneriOng4.Enabled = False
        BPLOneri0.Enabled = False
        BPLOneri1.Enabled = False
        BPLOneri2.Enabled = False
        BPLOneri3.Enabled = False
        BPLOneri4.Enabled = False
        BPLLabelOneri0.Text = "Not Available"
        BPLLabelOneri1.Text = "Not Available"
        BPLLabelOneri2.Text = "Not Available"
        BPLLabelOneri3.Text = "Not Available"
        BPLLabelOneri4.Text = "Not Available"
        BPLLabel10.Visible = True
        BPLLabel14.Visible = True
        BPLLabel7.Visible = True
        BPLLabel24.Visible = True
        BPLIrpefLorda.Visible = True
        BPLIrpefLorda.ReadOnly = False
        BPLC_Personalizza = False
        ' Without a commercial site the form keeps the reset state, with `BPLIrpefLorda` editable.
        If IsNt(PD_SedeCom) Then Exit Sub
        Dim sql As String
        sql = "select * FROM BustePagaLocoLocalCharges"
        ' The state id is looked up from the site through `CaricaValore` and concatenated into the
        ' filter.
        sql = sql & " where  idstato = " & CaricaValore("elencosedi", "IdStato", "idsede", PD_SedeCom)
        sql = sql & "  order by Comodoautonumbersede, IdAutonumber"

        Dim rs As New ADODB.Recordset
        With rs
            rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Do While Not .EOF
                ' Any loaded charge turns `BPLIrpefLorda` off and zeroes it, and marks the form as
                ' personalised.
                BPLIrpefLorda.Enabled = False
                BPLIrpefLorda.Text = "0,00"
                BPLC_Personalizza = True
                BPLArrOneri(BPLControlli) = rs.Fields("idconto").Value
                Select Case BPLControlli
                    Case 0
                        BPLOneri0.Enabled = True
                        BPLOneriOng0.Enabled = True
                        BPLLabelOneri0.Text = rs.Fields("descrizione").Value
                    Case 1
                        BPLOneri1.Enabled = True
                        BPLOneriOng1.Enabled = True
                        BPLLabelOneri1.Text = rs.Fields("descrizione").Value
                    Case 2
                        BPLOneri2.Enabled = True
                        BPLOneriOng2.Enabled = True
                        BPLLabelOneri2.Text = rs.Fields("descrizione").Value
                    Case 3
                        BPLOneri3.Enabled = True
                        BPLOneriOng3.Enabled = True
                        BPLLabelOneri3.Text = rs.Fields("descrizione").Value
                    Case 4
                        BPLOneri4.Enabled = True
                        BPLOneriOng4.Enabled = True
                        BPLLabelOneri4.Text = rs.Fields("descrizione").Value
                End Select
                BPLControlli = BPLControlli + 1
                ' The loop stops at five because only rows 0–4 exist in the form and in the array
                ' indices used here.
                If BPLControlli = 5 Then
                    Exit Do
                End If
                .MoveNext()
            Loop
            .Close()
        End With

    End Sub

    ''' <summary>
    ''' Reads account `PD_ContoCp`. It sets `PD_ContoSpese` from its group, and for accounts with
    ''' `Idmastro` 4 it shows FirstBudget plus Revisions, with nulls counted as 0. For example, 1000
    ''' and 250 show as 1250 with two decimals. On error the message is shown and Resume Next
    ''' continues, so the recordset is still closed.
    ''' </summary>
    Private Sub BPLCaricaParametri()
        If IsNt(PD_ContoCp) Then Exit Sub
        TblInput = "Select * FROM Conti where idconto = "
        TblInput = TblInput & PD_ContoCp
        On Error GoTo Errore


        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then

            PD_ContoSpese = rrcd0.Fields("IdGruppoCoge").Value
            ' The budget is reset to 0 first, so accounts without `Idmastro` 4 do not keep the
            ' previous figure.
            BPLS_budget.Text = 0
            If rrcd0.Fields("Idmastro").Value = 4 Then
                Dim budget As Double
                budget = 0
                If Not IsDBNull(rrcd0.Fields("FirstBudget").Value) Then budget = rrcd0.Fields("FirstBudget").Value
                If Not IsDBNull(rrcd0.Fields("Revisions").Value) Then budget = budget + rrcd0.Fields("Revisions").Value
                BPLS_budget.Text = FormatNumber(budget, 2)
            End If

        End If
        rrcd0.Close()

        Exit Sub

Errore:

        MsgBox(Err.Description)

        Resume Next

    End Sub

    ''' <summary>
    ''' Only projects with `Chiuso` set to 0 or null are listed. The current project `PD_ProgR` is
    ''' then selected by title, and a failed lookup is ignored.
    ''' </summary>
    Private Sub BPLCaricaDcProgetti()

        sql = "Select id,titolobreve FROM progetti WHERE Chiuso = 0 OR Chiuso is null order by titolobreve"

        Call CaricaCB(BPLDCProgetto, sql, "TitoloBreve", "id")

        On Error Resume Next
        BPLDCProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
    End Sub

    ''' <summary>
    ''' The query depends on the checked option. `BPLOption12`, and the case where none is checked,
    ''' list accounts of project 10000001 plus those of `PD_ProgR` when it is set. `BPLOption10` and
    ''' `BPLOption11` list one project only: `PD_ProgR`, or 10000001 when it is unset. `BPLOption10`
    ''' puts `ContoReport` first in the label and in the sort order. Every branch excludes accounts
    ''' found in `TipoAnagrafica` and report codes ending in ".0".
    ''' </summary>
    Private Sub BPLCaricaDcBitem()

        If BPLOption12.Checked Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " FROM conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            sql = sql & vbCrLf & " and not exists (select idconto FROM TipoAnagrafica T"
            sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " )"
            If Not IsNt(PD_ProgR) Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " ("
                sql = sql & vbCrLf & " (idprogetto =  " & PD_ProgR & ") "
                sql = sql & vbCrLf & " and not exists (select idconto FROM TipoAnagrafica T"
                sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
                sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                sql = sql & vbCrLf & " )"
            End If
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        Else
            If BPLOption10.Checked Then

                sql = "SELECT  "
                sql = sql & vbCrLf & " Idconto, "
                sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
                sql = sql & vbCrLf & " FROM conti "
                sql = sql & vbCrLf & " where ("
                sql = sql & vbCrLf & " idprogetto =  "
                If IsNt(PD_ProgR) Then
                    sql = sql & vbCrLf & " 10000001"
                Else
                    ' The project id is appended directly after "idprogetto =", with no line
                    ' break, unlike the fallback value above.
                    sql = sql & PD_ProgR
                End If
                sql = sql & vbCrLf & " and not exists (select idconto FROM TipoAnagrafica T"
                sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
                sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                sql = sql & vbCrLf & " )"
                sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
            Else
                If BPLOption11.Checked Then
                    sql = "SELECT  "
                    sql = sql & vbCrLf & " Idconto, "
                    sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
                    sql = sql & vbCrLf & " FROM conti "
                    sql = sql & vbCrLf & " where ("
                    sql = sql & vbCrLf & " idprogetto =  "
                    If IsNt(PD_ProgR) Then
                        sql = sql & vbCrLf & " 10000001"
                    Else
                        sql = sql & PD_ProgR
                    End If
                    sql = sql & vbCrLf & " and not exists (select idconto FROM TipoAnagrafica T"
                    sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
                    sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                    sql = sql & vbCrLf & " )"
                    sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
                Else

                    sql = "SELECT  "
                    sql = sql & vbCrLf & " Idconto, "
                    sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
                    sql = sql & vbCrLf & " FROM conti "
                    sql = sql & vbCrLf & " where ("
                    sql = sql & vbCrLf & " (idprogetto = 10000001) "
                    sql = sql & vbCrLf & " and not exists (select idconto FROM TipoAnagrafica T"
                    sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
                    sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                    sql = sql & vbCrLf & " )"
                    If Not IsNt(PD_ProgR) Then
                        sql = sql & vbCrLf & " or "
                        sql = sql & vbCrLf & " ("
                        sql = sql & vbCrLf & " (idprogetto =  " & PD_ProgR & ") "
                        sql = sql & vbCrLf & " and not exists (select idconto FROM TipoAnagrafica T"
                        sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
                        sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                        sql = sql & vbCrLf & " )"
                    End If
                    sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
                End If
            End If
        End If

        ' The combo is filled first and then `PD_ContoCp` is selected by its label, with a failed
        ' lookup ignored.
        Call CaricaCB(BPLDCBItem, sql, "NomeConto", "idconto")

        On Error Resume Next
        BPLDCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoCp)
    End Sub

    Private Sub BPLCaricaDcSedi()
        ' Null sites are set to 0 before the lookups below, and this 0 persists in the shared
        ' variables.
        If IsNt(PD_SedeCom) Then PD_SedeCom = 0
        If IsNt(PD_SedeAmm) Then PD_SedeAmm = 0

        sql = "SELECT  "
        sql = sql & vbCrLf & " Idsede, "
        sql = sql & vbCrLf & " città "
        sql = sql & vbCrLf & " FROM elencosedi "
        sql = sql & vbCrLf & " ORDER BY città"

        ' Both site combos are filled from the same city query and then set to the commercial and
        ' administrative sites.
        Call CaricaCB(BPLDCSede, sql, "Città", "idsede")
        Call CaricaCB(BPLDCSedeAmm, sql, "Città", "idsede")
        On Error Resume Next
        On Error Resume Next

        BPLDCSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
        BPLDCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)


    End Sub

End Class
