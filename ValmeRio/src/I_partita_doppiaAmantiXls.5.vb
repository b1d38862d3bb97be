' Shows one double-entry transaction from DataGrid2 in the edit controls and drives the grid's
' filter and lookup combos. Visualizza reads the current row into form-level fields such as
' N_transizione, Sede_Passaggio and the C_ ids. It then turns those ids into display text with
' CaricaValore and CaricaLikeValore lookups. The filter controls store their choice in C_ContoF or
' C_ContattoF and call LeggiTabella to reload the grid, and the check boxes reload it too.
' DataCombo1 and DataCombo2 list contacts, and F8 searches them by name or badge.
Option Strict Off
Option Explicit On

Partial Friend Class I_partita_doppiaAmantiXls
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Amount filter; the next control focused after DataCombo6.
    ''' </summary>
    Public WithEvents ImportoF As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Account filter; a committed choice goes into C_ContoF.
    ''' </summary>
    Public WithEvents DataCombo5 As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Contact filter; a committed choice goes into C_ContattoF.
    ''' </summary>
    Public WithEvents DataCombo6 As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Switches DcBitemCp between the full account list and a restricted one.
    ''' </summary>
    Public WithEvents CheckFiltri1 As System.Windows.Forms.CheckBox
    Public WithEvents Data_report As System.Windows.Forms.TextBox
    Public WithEvents DcProgetto As System.Windows.Forms.ComboBox
    Public WithEvents ComboSede As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Counterpart account list; its text shows the name of C_contoCp.
    ''' </summary>
    Public WithEvents DcBitemCp As System.Windows.Forms.ComboBox


    ''' <summary>
    ''' Copies the grid's current row into the shared fields and controls, then decodes each id into
    ''' readable text for the combos.
    ''' </summary>
    Private Sub Visualizza()

        ' A cell that cannot be read skips only its own assignment, so that field keeps the value
        ' cleared below.
        On Error Resume Next

        N_riga = 0
        ' Leaves N_riga at 0 and the other fields untouched when IsNt reports the row count as
        ' empty.
        If IsNt(DataGrid2.Rows.Count) = True Then Exit Sub

        On Error Resume Next

        ' Every shared key is cleared before reading, so a missing cell yields Nothing rather than
        ' the previous row's value.
        N_transizione = Nothing
        Sede_Passaggio = Nothing
        C_Conto = Nothing
        C_fornitore = Nothing
        C_Progetto = Nothing
        C_contoCp = Nothing
        C_fornitoreCp = Nothing
        C_Sede = Nothing
        C_SedeAmm = Nothing
        Id_Badge = Nothing
        N_Badge = Nothing
        Id_BadgeCp = Nothing
        N_BadgeCp = Nothing
        Nr_Record.Text = ""
        Data.Text = ""
        DataFattura.Text = ""
        Data_report.Text = ""
        Account.Text = ""
        Description.Text = ""
        Ref_nr.Text = ""
        ' With no current row the form stays blank after the reset above.
        If DataGrid2.CurrentRow Is Nothing Then Exit Sub


        ' Scroll position and row index are kept in PosStart1 and PosDgv1 so the grid position can
        ' be found again later.
        PosStart1 = DataGrid2.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid2.CurrentRow.Index
        With DataGrid2.Rows.Item(DataGrid2.CurrentRow.Index)
            N_transizione = .Cells("numerotransazione").Value
            Nr_Record.Text = N_transizione
            Sede_Passaggio = .Cells("idsede").Value
            N_riga = .Cells("idtransazione").Value


            Data.Text = .Cells("dataTransazione").Value

            DataFattura.Text = .Cells("DataFattura").Value


            Data_report.Text = .Cells("datareport").Value

            C_Conto = .Cells("idconto").Value
            C_fornitore = .Cells("idContatto").Value
            ' C_valuta is zeroed first, so if IdValuta cannot be read the euro columns are used
            ' below.
            C_valuta = 0
            DataCombo4.Text = ""
            C_valuta = .Cells("IdValuta").Value


            ' Currency ids above 1001 show the importo columns and all others show the euro
            ' columns. Withdrawals are checked after deposits, so a row with both filled shows the
            ' withdrawal. For example, IdValuta 1002 with importoprelievi 50 shows 50 with 2
            ' decimals.
            If C_valuta > 1001 Then
                If Not IsNt(.Cells("importodepositi").Value) Then

                    Account.Text = FormatNumber(.Cells("importodepositi").Value, 2)

                End If

                If Not IsNt(.Cells("importoprelievi").Value) Then

                    Account.Text = FormatNumber(.Cells("importoprelievi").Value, 2)
                End If

            Else

                If Not IsNt(.Cells("eurodepositi").Value) Then

                    Account.Text = FormatNumber(.Cells("eurodepositi").Value, 2)
                End If

                If Not IsNt(.Cells("europrelievi").Value) Then

                    Account.Text = FormatNumber(.Cells("europrelievi").Value, 2)
                End If


            End If

            Description.Text = .Cells("Description").Value
            C_Progetto = .Cells("idprogettorendiconto").Value

            C_contoCp = .Cells("idcontocp").Value
            Ref_nr.Text = .Cells("ref_nr").Value

            C_fornitoreCp = .Cells("IDContattoCp").Value

            C_Sede = .Cells("idsedecompetenza").Value


            ' An empty idsedeamm falls back to Id_SedeGlobale, so ComboSedeAmm always gets a
            ' lookup.
            If Not IsNt(.Cells("idsedeamm").Value) Then
                C_SedeAmm = .Cells("idsedeamm").Value
            Else
                C_SedeAmm = Id_SedeGlobale
            End If

            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

            ' The badge text is turned into an id and back into a badge number; N_Badge then
            ' drives the supplier lookup below.
            Id_Badge = F_IdBadge(.Cells("Badge").Value)
            N_Badge = F_Badge(Id_Badge)


            Id_BadgeCp = F_IdBadge(.Cells("badgecp").Value)
            N_BadgeCp = F_Badge(Id_BadgeCp)



        End With

        ' These list loads run only after the row's ids are stored in the shared fields.
        Carica_Conti()
        CaricaDcBItem()

        DcBitemCp.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_contoCp)


        'decodifica fornitore
        Id_Fornitore = C_fornitore
        ' The contact id is decoded first, and the badge lookup that follows overwrites DataCombo2
        ' when a badge exists too.
        If Not IsNt(C_fornitore) Then
            DataCombo2.Visible = True
            DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", Id_Fornitore)

        End If
        If Not IsNt(N_Badge) Then
            DataCombo2.Visible = True
            DataCombo2.Text = CaricaLikeValore("contatti", "nomesocietà", "badge", N_Badge)

        End If

        ' Id_Fornitore is used only during the supplier decode and is zeroed once it is done.
        Id_Fornitore = 0

        ' The counterpart contact follows the same order, with the badge name taking precedence
        ' when both are present.
        If Not IsNt(C_fornitoreCp) Then
            DataCombo1.Visible = True
            DataCombo1.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_fornitoreCp)
        End If

        If Not IsNt(N_BadgeCp) Then
            DataCombo1.Visible = True
            DataCombo1.Text = CaricaLikeValore("contatti", "nomesocietà", "badge", N_BadgeCp)

        End If

        ' decodifica progetto

        If Not IsNt(C_Progetto) Then
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        End If


        'decodifica valuta
        If Not IsNt(C_valuta) Then

            ' An empty currency resets C_valuta to 0 and blanks DataCombo4.
            DataCombo4.Text = CaricaValore("valute", "descrizione", "id", C_valuta)
        Else
            C_valuta = 0
            DataCombo4.Text = ""
        End If

        'decodifica progetto

        If Not IsNt(C_Progetto) Then
            ' Unlike the earlier lookup, this one also blanks DcProgetto when there is no project.
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        Else
            DcProgetto.Text = ""

        End If
        ' decodifica progetto

        If C_Progetto > 10000001 Then
            ' For project ids above 10000001 the site comes from Sede_progetto and replaces
            ' idsedecompetenza, and ComboSede is tinted to show this.
            ComboSede.BackColor = ColorTranslator.FromOle(&HC0FFFF)

            C_Sede = Sede_progetto(C_Progetto)
        End If


        'decodifica sede competenza
        If Not IsNt(C_Sede) Then
            ' Runs after the project override, so the site shown may be the project's site and not
            ' the row's.
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
            Data.Focus()
        Else
        End If

        Data.Focus()
    End Sub

    ''' <summary>
    ''' Each of these check boxes only reloads the grid through LeggiTabella.
    ''' </summary>
    Private Sub Check10_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check10.CheckStateChanged

        LeggiTabella()


    End Sub

    Private Sub Check11_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check11.CheckStateChanged

        LeggiTabella()

    End Sub

    Private Sub Check8_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check8.CheckStateChanged

        LeggiTabella()

    End Sub

    Private Sub Check9_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check9.CheckStateChanged


        LeggiTabella()

    End Sub


    ''' <summary>
    ''' Unchecked restores the full list through Carica_Conti. Checked lists only the accounts of
    ''' project 10000001 that pass the exclusions below.
    ''' </summary>
    Private Sub CheckFiltri1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckFiltri1.CheckStateChanged

        If CheckFiltri1.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            Carica_Conti()
        Else
            ' Excludes accounts whose contoreport ends in ".0", accounts whose idmastro is 5 or
            ' above, and a set of special accounts placed inside NOT(...).
            sql = "select "
            sql = sql & vbCrLf & " IdConto, "
            sql = sql & vbCrLf & " conti.NomeConto + ' ' +  conti.contoreport as nomeconto,"
            sql = sql & vbCrLf & " IdProgetto,"
            sql = sql & vbCrLf & " IdGruppoCoge,"
            sql = sql & vbCrLf & " conti.IDTipoConto, "
            sql = sql & vbCrLf & " conti.idmastro  "
            sql = sql & vbCrLf & " from conti "
            sql = sql & vbCrLf & " WHERE "
            sql = sql & vbCrLf & " conti.idprogetto = 10000001 and not contoreport Like '%.0'"
            sql = sql & vbCrLf & " and  not conti.idmastro=5"
            sql = sql & vbCrLf & " and  not conti.idmastro>4"
            sql = sql & vbCrLf & " and NOT("
            sql = sql & vbCrLf & " idconto =  " & F_ContoInvii()
            sql = sql & vbCrLf & " OR idconto = " & F_ContoTransfers()
            sql = sql & vbCrLf & " or idconto = " & F_ContoPrestitiAProgetti()


            ' Optional special accounts are added only when their function returns a non-empty
            ' value. An empty one is left out of the condition rather than producing an incomplete
            ' "idconto =" term.
            If Not IsNt(Id_ContoIntroiti()) Then
                sql = sql & vbCrLf & " or  idconto = " & Id_ContoIntroiti()
            End If

            If Not IsNt(F_DareIntroitiDonor()) Then
                sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor()
            End If

            If Not IsNt(F_AvereIntroitiDonor()) Then
                sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiDonor()
            End If

            If Not IsNt(F_AvereIntroitiLocoDonor()) Then
                sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor()
            End If

            If Not IsNt(F_ContoTransfersDaLoco()) Then
                sql = sql & vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco()
            End If

            If Not IsNt(F_ContoInviiDaloco()) Then
                sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiDaloco()
            End If

            ' These three accounts and the first three are always added, with no emptiness check.
            sql = sql & vbCrLf & " or idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & " or idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " or idconto = " & Id_contoChiusuraP()

            ' Closes the NOT group opened above; the OR terms must stay inside it.
            sql = sql & vbCrLf & ") "


            sql = sql & vbCrLf & " ORDER BY  conti.NomeConto + ' ' +  conti.contoreport "

            CaricaCB(DcBitemCp, sql, "nomeconto", "idconto")

            ' Reloading the list resets the combo text, so the current counterpart name is written
            ' back.
            If Not IsNt(C_contoCp) Then
                DcBitemCp.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contoCp)
            End If


        End If


    End Sub


    ''' <summary>
    ''' Delete without Shift clears C_SedeAmmF and moves to DataCombo5 without reloading the grid.
    ''' </summary>
    Private Sub DcSedeF_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcSedeF.KeyUp

        If eventArgs.Shift = 0 And eventArgs.KeyCode = System.Windows.Forms.Keys.Delete Then

            C_SedeAmmF = 0

            DataCombo5.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Filter lists are reloaded on every entry, then the text is selected so typing replaces it.
    ''' </summary>
    Private Sub DataCombo5_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo5.Enter

        CaricaFiltri()


        With DataCombo5
            .Select(0, Len(.Text))
        End With

    End Sub

    ''' <summary>
    ''' Stores the committed value, reloads the grid with it and moves to the contact filter.
    ''' </summary>
    Private Sub DataCombo5_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo5.SelectionChangeCommitted
        If DataCombo5.SelectedValue Is Nothing Then Exit Sub

        C_ContoF = DataCombo5.SelectedValue
        DataCombo5.Text = DataCombo5.GetItemText(DataCombo5.SelectedItem)
        LeggiTabella()

        DataCombo6.Focus()

    End Sub

    ''' <summary>
    ''' Enter (13) or Tab (9) reloads with the current C_ContoF. Typed text alone does not change
    ''' that value.
    ''' </summary>
    Private Sub DataCombo5_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo5.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then

            LeggiTabella()

            DataCombo6.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Delete without Shift clears the account filter to 0 and reloads the grid without it.
    ''' </summary>
    Private Sub DataCombo5_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo5.KeyUp

        If eventArgs.Shift = 0 And eventArgs.KeyCode = System.Windows.Forms.Keys.Delete Then
            C_ContoF = 0

            LeggiTabella()
            DataCombo5.Focus()

        End If
    End Sub

    Private Sub DataCombo6_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo6.Enter

        CaricaFiltri()


        With DataCombo6
            .Select(0, Len(.Text))
        End With

    End Sub

    ''' <summary>
    ''' Same flow as DataCombo5, but the value goes into C_ContattoF and focus moves on to ImportoF.
    ''' </summary>
    Private Sub DataCombo6_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo6.SelectionChangeCommitted
        If DataCombo6.SelectedValue Is Nothing Then Exit Sub

        C_ContattoF = DataCombo6.SelectedValue
        DataCombo6.Text = DataCombo6.GetItemText(DataCombo6.SelectedItem)
        LeggiTabella()


        ImportoF.Focus()

    End Sub

    ''' <summary>
    ''' Unlike DataCombo5, Enter or Tab here only moves focus and does not reload.
    ''' </summary>
    Private Sub DataCombo6_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo6.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            ImportoF.Focus()
        End If

    End Sub



    Private Sub DataCombo6_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo6.KeyUp

        If eventArgs.Shift = 0 And eventArgs.KeyCode = System.Windows.Forms.Keys.Delete Then
            ' Delete without Shift clears the contact filter to 0 and reloads.
            C_ContattoF = 0

            LeggiTabella()
            DataCombo6.Focus()

        End If


    End Sub

    ''' <summary>
    ''' F8 without Shift searches contacts for the typed text, escaped by Controlla_Likestringa. The
    ''' text is matched anywhere in the name, the badge or both together; for example, "ros" matches
    ''' any name or badge containing "ros".
    ''' </summary>
    Private Sub DataCombo1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo1.KeyUp

        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then

            'ricerca fornitore

            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " From contatti "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa((DataCombo1.Text)) & "%' "
            sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa((DataCombo1.Text)) & "%' "
            sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa((DataCombo1.Text)) & "%' "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            CaricaCB(DataCombo1, sql, "nomesocietà", "idcontatto")


            ' After the list reloads, the text goes back to the name of C_fornitoreCp rather than
            ' the search text.
            DataCombo1.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_fornitoreCp)

        End If

    End Sub

    ''' <summary>
    ''' Badge accounts keep the list already loaded. Otherwise, once both C_Conto and C_IdGruppo are
    ''' set, both contact combos are refilled with the contacts allowed for the account.
    ''' </summary>
    Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter
        If Not IsNt(C_Conto) Then

            If F_UsaBadge(C_Conto) Then

                With DataCombo2
                    .Select(0, Len(.Text))
                End With
                Exit Sub
            End If
        End If
        If Not IsNt(C_Conto) And Not IsNt(C_IdGruppo) Then


            ' The result of F_IdTipo is appended straight after the table name, so it supplies any
            ' WHERE clause.
            sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà From contatti" & F_IdTipo(C_Conto)
            sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge"

            CaricaCB(DataCombo1, sql, "nomesocietà", "idcontatto")
            CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")

            If Not IsNt(C_fornitore) Then

                DataCombo2.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_fornitore)
            End If

            ' These are the same shared values the item handlers pass to IdContoLeggi.
            Variabile_passaggio = C_Conto
            Variabile_passaggio1 = C_IdGruppo



        Else

        End If
        With DataCombo2
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Same F8 search as DataCombo1, but it fills DataCombo2 and restores the name of C_fornitore.
    ''' </summary>
    Private Sub DataCombo2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo2.KeyUp

        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then

            'ricerca fornitore

            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " From contatti "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa((DataCombo2.Text)) & "%' "
            sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa((DataCombo2.Text)) & "%' "
            sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa((DataCombo2.Text)) & "%' "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"

            CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")

            DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_fornitore)

        End If

    End Sub


    ''' <summary>
    ''' Records the clicked row's index and idtransazione in N_rigaStampa. If there is no current
    ''' row, both keep their previous values.
    ''' </summary>
    Private Sub DataGrid2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGrid2.Click
        On Error Resume Next

        pos = DataGrid2.CurrentRow.Index
        N_rigaStampa = DataGrid2.Rows.Item(DataGrid2.CurrentRow.Index).Cells("idtransazione").Value
    End Sub

End Class
