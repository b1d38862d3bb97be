' Part of a Windows Forms class that edits the detail rows of an employee pay slip. It copies the
' grid's current row into the entry fields, refills the account combo from a query that depends on
' the chosen project and on the option buttons, checks dates when a project is chosen, and wires
' keyboard shortcuts across the entry fields. The methods share class-level state
' (C_ProgettoRendiconto, Cd_conto, C_spese, Id_busta_dettaglio) rather than passing values, so
' CaricaConti reads whatever project and account the caller last set, and Ref_Nr's Enter key
' drives the save, total and reset sequence.
Partial Friend Class Gestionebustepagadipendenti_14
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' On Error Resume Next lets each failed statement be skipped, so with no current row every
    ''' read fails and the fields keep what they showed before.
    ''' </summary>
    Private Sub Visualizza_dettaglio()
        On Error Resume Next
        ' The key column depends on Tabella_Buste: "id" for the "bustedettaglio" table,
        ' "IdAutonumber" for any other.
        If Tabella_Buste <> "bustedettaglio" Then
            Id_busta_dettaglio = DataGrid1.CurrentRow.Cells("IdAutonumber").Value
        Else
            Id_busta_dettaglio = DataGrid1.CurrentRow.Cells("id").Value
        End If
        CaricaConti()

        Dim sVistorip As String = ""

        If Not IsNt(C_ProgettoRendiconto) Then
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
        End If
        ' Each field is written only when its cell has a value, so a blank cell leaves the value
        ' from the previously shown row in place rather than clearing it.
        If Not IsNt(DataGrid1.CurrentRow.Cells("idconto1").Value) Then
            C_spese = DataGrid1.CurrentRow.Cells("idconto1").Value
        End If
        If Not IsNt(DataGrid1.CurrentRow.Cells("idconto").Value) Then
            Cd_conto = DataGrid1.CurrentRow.Cells("idconto").Value
            DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", Cd_conto)
        End If
        If Not IsNt(DataGrid1.CurrentRow.Cells("eurodepositi").Value) Then
            Eurodepositi.Text = FormatNumber(DataGrid1.CurrentRow.Cells("eurodepositi").Value, 2)
        End If
        ' C_Donor is reset on every call, whatever the row holds.
        C_Donor = 0
        If Not IsNt(DataGrid1.CurrentRow.Cells("Description").Value) Then
            Dim Appodescrizione As String = DataGrid1.CurrentRow.Cells("Description").Value
            ' The description is cut to 60 characters for display, e.g. a 75-character text shows
            ' its first 60; Visualizza_errore copies it in full.
            DescrBusta.Text = Strings.Left(Appodescrizione, 60)
        End If
        If Not IsNt(DataGrid1.CurrentRow.Cells("Ref_Nr").Value) Then
            Ref_Nr.Text = DataGrid1.CurrentRow.Cells("Ref_Nr").Value
        End If

    End Sub

    ''' <summary>
    ''' Fills the entry fields from the grid like Visualizza_dettaglio, but first stores the scroll
    ''' position and current row index, and can also adopt the row's project.
    ''' </summary>
    Private Sub Visualizza_errore()
        On Error Resume Next

        If Not IsNt(DataGrid1.Rows.Count) Then
            On Error Resume Next
            PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
            ' PosDgv1 is zeroed first so that, if CurrentRow is Nothing and the next line fails
            ' under Resume Next, it stays 0 instead of keeping an old index.
            PosDgv1 = 0
            PosDgv1 = DataGrid1.CurrentRow.Index
            ' Setting Selected on row 0 does not change DataGridView.CurrentRow, so the reads
            ' below still use the row that was current.
            DataGrid1.Rows(0).Selected = True

            On Error Resume Next
            If Tabella_Buste <> "bustedettaglio" Then
                Id_busta_dettaglio = DataGrid1.CurrentRow.Cells("IdAutonumber").Value
            Else
                Id_busta_dettaglio = DataGrid1.CurrentRow.Cells("id").Value
            End If
            CaricaConti()

            If Not IsNt(DataGrid1.CurrentRow.Cells("idconto1").Value) Then
                C_spese = DataGrid1.CurrentRow.Cells("idconto1").Value
            End If
            Dim sVistorip As String = ""
            If Not IsNt(DataGrid1.CurrentRow.Cells("idconto").Value) Then
                Cd_conto = DataGrid1.CurrentRow.Cells("idconto").Value
                DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", Cd_conto)
            End If
            If Not IsNt(DataGrid1.CurrentRow.Cells("eurodepositi").Value) Then
                Eurodepositi.Text = FormatNumber(DataGrid1.CurrentRow.Cells("eurodepositi").Value, 2)
            End If

            If Not IsNt(DataGrid1.CurrentRow.Cells("Description").Value) Then
                DescrBusta.Text = DataGrid1.CurrentRow.Cells("Description").Value
            End If

            If Not IsNt(DataGrid1.CurrentRow.Cells("Ref_Nr").Value) Then
                Ref_Nr.Text = DataGrid1.CurrentRow.Cells("Ref_Nr").Value
            End If

            ' The row's project replaces the current one when none is set, when the current one is
            ' 10000001, or when the row's idprogetto exceeds 10000001; e.g. current 10000001 with
            ' row 10000050 becomes 10000050, while current 10000050 with row 10000001 is kept.
            If IsNt(C_ProgettoRendiconto) Or C_ProgettoRendiconto = 10000001 Or DataGrid1.CurrentRow.Cells("idprogetto").Value > 10000001 Then
                C_ProgettoRendiconto = DataGrid1.CurrentRow.Cells("idprogetto").Value
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enables the four detail inputs for typing a new line; it does not clear them.
    ''' </summary>
    Private Sub Prepara_inserimento()
        DCBItem.Enabled = True
        DescrBusta.Enabled = True
        Eurodepositi.Enabled = True
        Ref_Nr.Enabled = True

    End Sub

    ''' <summary>
    ''' Enter or Tab here commits the detail line: the reference is capped, saved, and the slip
    ''' total recalculated.
    ''' </summary>
    Private Sub Ref_Nr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Ref_Nr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = System.Windows.Forms.Keys.Return Or KeyAscii = System.Windows.Forms.Keys.Tab Then
            eventArgs.Handled = True

            ' Len over 50 is cut with Mid to the first 50 characters, e.g. a 55-character
            ' reference keeps characters 1 to 50.
            If Len(Ref_Nr.Text) > 50 Then
                Ref_Nr.Text = Mid(Ref_Nr.Text, 1, 50)
            End If
            ' Errore is reset before saving so that only Salvataggio_dettaglio or Totale_busta can
            ' set it; when it stays False the fields are cleared for the next line, otherwise the
            ' entered values remain for correction.
            Errore = False
            Salvataggio_dettaglio()
            Totale_busta()
            If Errore = False Then
                Azzera_dettaglio()
                Prepara_inserimento()
                DCBItem.Enabled = True
                DCBItem.Focus()
            Else
                DCBItem.Enabled = True
                DCBItem.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies the same 50-character cap when focus leaves without Enter or Tab.
    ''' </summary>
    Private Sub Ref_Nr_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Ref_Nr.Leave
        On Error Resume Next
        If Len(Ref_Nr.Text) > 50 Then
            Ref_Nr.Text = Mid(Ref_Nr.Text, 1, 50)
        End If

    End Sub

    Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProgetto.SelectionChangeCommitted
        If DcProgetto.SelectedValue Is Nothing Then

        Else

            ' The previous project id and title are kept so a failed date check can restore them.
            C_ProgettoRendicontoOld = C_ProgettoRendiconto
            TitoloOld = DcProgetto.Text
            C_ProgettoRendiconto = DcProgetto.SelectedValue
            DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)

            If Not IsNt(C_ProgettoRendiconto) Then
                ' Here, as in the KeyPress path, the report date is passed as the second
                ' one.
                If ControllaDate(CDate(Databusta.Text), CDate(DataReport.Text), C_ProgettoRendiconto, Id_SedeGlobale) = False Then
                    MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
                    DcProgetto.Text = "Seleziona"
                    Databusta.Focus()
                    C_ProgettoRendiconto = C_ProgettoRendicontoOld
                    DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
                    Exit Sub
                End If
                ' A failed validity check only warns; the new project remains selected.
                If DataValiditaProgetto(CDate(DataReport.Text), C_ProgettoRendiconto) = False Then
                    MsgBox(S_NonElDate(), MsgBoxStyle.Critical)
                End If
            End If

            If IsNt(C_ProgettoRendiconto) AndAlso DataValiditaProgetto(CDate(DataReport.Text), C_ProgettoRendiconto) = False Then
                MsgBox(S_NonElDate(), MsgBoxStyle.Critical)

            End If
            CaricaConti()
            If Not IsNt(C_ProgettoRendiconto) Then
                ' Ids above 10000001 take their site from Sede_progetto and fill the
                ' administrative site only when it is still empty; 10000001 or lower leaves
                ' ComboSede white and enabled for manual choice.
                If C_ProgettoRendiconto > 10000001 Then
                    C_SedeCompetenza = Sede_progetto(C_ProgettoRendiconto)
                    If Not IsNt(C_SedeCompetenza) Then
                        If IsNt(C_SedeAmm) Then
                            C_SedeAmm = C_SedeCompetenza
                        End If
                        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

                        ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
                        Carica_Valuta()
                        If UsaSedeAmm() = True Then
                            ComboSedeAmm.Focus()
                        Else
                            NrPr.Focus()
                        End If
                    End If

                Else
                    ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
                    Carica_Valuta()
                    ComboSede.Enabled = True
                    ComboSede.Focus()

                End If

                ' The cursor is reset only on the path where a project id is set.
                Me.Cursor = System.Windows.Forms.Cursors.Default

            End If

        End If

    End Sub

    ''' <summary>
    ''' Rebuilds DCBItem's list from the conti table. Every branch excludes accounts that appear in
    ''' tipoanagrafica and accounts whose contoreport ends in ".0". Option12 and the final fallback
    ''' list accounts of project 10000001 plus, when a project is set, that project's accounts;
    ''' Option10 and Option11 list only one project (the current one, or 10000001 when none is set).
    ''' </summary>
    Private Sub CaricaConti()
        If Option12.Checked = True Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
            sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " )"
            If Not IsNt(C_ProgettoRendiconto) Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " ("
                sql = sql & vbCrLf & " (idprogetto =  " & C_ProgettoRendiconto & ") "
                sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
                sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
                sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                sql = sql & vbCrLf & " )"
            End If
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        Else
            If Option10.Checked = True Then
                sql = "SELECT  "
                sql = sql & vbCrLf & " Idconto, "
                ' Option10 puts ContoReport before NomeConto in the label and sorts by that order;
                ' the other branches put NomeConto first.
                sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
                sql = sql & vbCrLf & " From conti "
                sql = sql & vbCrLf & " where ("
                sql = sql & vbCrLf & " idprogetto =  "
                If IsNt(C_ProgettoRendiconto) Then
                    sql = sql & vbCrLf & " 10000001"
                Else
                    ' The project id is concatenated into the SQL text; the spaces after
                    ' "idprogetto =" keep it separated from the keyword.
                    sql = sql & C_ProgettoRendiconto
                End If

                sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
                sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
                sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                sql = sql & vbCrLf & " )"

                sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"

            Else
                If Option11.Checked = True Then
                    sql = "SELECT  "
                    sql = sql & vbCrLf & " Idconto, "
                    sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
                    sql = sql & vbCrLf & " From conti "
                    sql = sql & vbCrLf & " where ("
                    sql = sql & vbCrLf & " idprogetto =  "
                    If IsNt(C_ProgettoRendiconto) Then
                        sql = sql & vbCrLf & " 10000001"
                    Else
                        sql = sql & C_ProgettoRendiconto
                    End If
                    sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
                    sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
                    sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                    sql = sql & vbCrLf & " )"

                    sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
                Else
                    sql = "SELECT  "
                    sql = sql & vbCrLf & " Idconto, "
                    sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
                    sql = sql & vbCrLf & " From conti "
                    sql = sql & vbCrLf & " where ("
                    sql = sql & vbCrLf & " (idprogetto = 10000001) "
                    sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
                    sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
                    sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                    sql = sql & vbCrLf & " )"
                    If Not IsNt(C_ProgettoRendiconto) Then
                        sql = sql & vbCrLf & " or "
                        sql = sql & vbCrLf & " ("
                        sql = sql & vbCrLf & " (idprogetto =  " & C_ProgettoRendiconto & ") "
                        sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
                        sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
                        sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                        sql = sql & vbCrLf & " )"
                    End If
                    sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"

                End If
            End If
        End If
        ' CaricaCB receives "NomeConto" as the displayed column and "idconto" as the value column.
        CaricaCB(DCBItem, sql, "NomeConto", "idconto")
        ' After the list is refilled the text is reset from Cd_conto; Resume Next lets a failed
        ' lookup leave the combo as CaricaCB left it.
        On Error Resume Next
        DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", Cd_conto)
    End Sub

    ''' <summary>
    ''' With no project set the handler returns at once and the key is not marked handled.
    ''' </summary>
    Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
        If IsNt(C_ProgettoRendiconto) Then
            Exit Sub
        End If
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = System.Windows.Forms.Keys.Return Or KeyAscii = System.Windows.Forms.Keys.Tab Then
            e.Handled = True
            ' A failed date check sets the text to "Seleziona" and focuses Databusta;
            ' C_ProgettoRendiconto keeps its value, since this handler never assigns it.
            If ControllaDate(CDate(Databusta.Text), CDate(DataReport.Text), C_ProgettoRendiconto, Id_SedeGlobale) = False Then
                MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
                DcProgetto.Text = "Seleziona"
                Databusta.Focus()
                Exit Sub
            End If
            If DataValiditaProgetto(CDate(DataReport.Text), C_ProgettoRendiconto) = False Then
                MsgBox(S_NonElDate(), MsgBoxStyle.Critical)
            End If
            CaricaConti()
            Carica_Valuta()
            ' Only the exact id 10000001 keeps ComboSede editable; any other project disables it
            ' with a different background and sends focus to the administrative site or NrPr,
            ' depending on UsaSedeAmm.
            If C_ProgettoRendiconto = 10000001 Then
                ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
                ComboSede.Enabled = True
                ComboSede.Focus()
            Else
                ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
                ComboSede.Enabled = False
                If UsaSedeAmm() = True Then
                    ComboSedeAmm.Focus()
                Else
                    NrPr.Focus()
                End If

            End If
        End If
    End Sub

    Private Sub DCBItem_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCBItem.KeyUp
        On Error Resume Next

        ' F5 without Shift takes the account from F_IdContoContatti for C_Contatto, sets C_spese
        ' from Conto_Collegato for that account, and moves to the amount field ready for input.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F5 And eventArgs.Shift = 0 Then
            Cd_conto = F_IdContoContatti(C_Contatto)
            DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", Cd_conto)
            C_spese = Conto_Collegato(Cd_conto)
            Eurodepositi.Enabled = True
            Eurodepositi.ReadOnly = False
            Eurodepositi.Focus()
        End If
        ' Shift+R and Shift+B behave the same: they only redisplay the name of the current
        ' Cd_conto.
        If eventArgs.Shift And eventArgs.KeyCode = System.Windows.Forms.Keys.R Then
            On Error Resume Next

            If Not IsNt(Cd_conto) Then
                DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", Cd_conto)
            End If

        End If
        If eventArgs.Shift And eventArgs.KeyCode = System.Windows.Forms.Keys.B Then
            On Error Resume Next
            If Not IsNt(Cd_conto) Then
                DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", Cd_conto)
            End If
        End If
        ' Shift+F reloads the account list and then reselects Cd_conto.
        If eventArgs.Shift And eventArgs.KeyCode = System.Windows.Forms.Keys.F Then
            CaricaConti()
            DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", Cd_conto)
        End If
    End Sub

    Private Sub TotaleImponibile_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TotaleImponibile.Enter
        On Error Resume Next
        With TotaleImponibile
            ' Selecting all text on entry means typing replaces the whole amount.
            .Select(0, Len(.Text))
        End With
        DCBItem.Enabled = True
    End Sub

    Private Sub TotaleImponibile_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TotaleImponibile.KeyPress
        Dim Keyascii As Short = Asc(eventArgs.KeyChar)
        ' Tab moves to ImponibileInps without the numeric formatting that Enter applies.
        If Keyascii = System.Windows.Forms.Keys.Tab Then
            ImponibileInps.Enabled = True
            ImponibileInps.Focus()
        End If
        If Keyascii = System.Windows.Forms.Keys.Return Then
            eventArgs.Handled = True

            ' A numeric entry passes through ControllaVirgola and is formatted with two decimals;
            ' anything non-numeric becomes "0,00".
            If IsNumeric(TotaleImponibile.Text) Then
                ImportoConVirgola = TotaleImponibile.Text
                ControllaVirgola(ImportoConVirgola)
                TotaleImponibile.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                TotaleImponibile.Text = "0,00"
            End If

            DCBItem.Enabled = True
            DCBItem.Focus()
        End If

    End Sub

    Private Sub TotaleImponibile_KeyUp(sender As Object, e As KeyEventArgs) Handles TotaleImponibile.KeyUp
        ' F3 is a second way to reach ImponibileInps from this field.
        Dim KeyCode As Short = CShort(e.KeyValue)
        If KeyCode = System.Windows.Forms.Keys.F3 Then
            ImponibileInps.Enabled = True
            ImponibileInps.Focus()
        End If
    End Sub

    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then
            Exit Sub
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
            ' RowTemplate.Height applies to rows the grid creates afterwards; rows already shown
            ' keep their height.
            DataGrid1.RowTemplate.Height = 20 - 1
        Else
        End If
    End Sub

    Private Sub AlInps_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AlInps.Enter
        With AlInps
            ' Selecting all text on entry means typing replaces the whole value.
            .Select(0, Len(.Text))
        End With
    End Sub
End Class
