' Edits a withholding record, its header and detail lines, whose postings sit in PartitaDoppia
' under transaction N_transizione and site Sede_Passaggio. Command2 checks the dates, invoice date
' and sites, saves through Registra, then takes the project from the detail accounts and writes
' it, and possibly a new site, to the ledger and header. Command3 deletes one detail row and
' Command7 closes after two refresh calls. The methods share module-level state: sql, TblOutput,
' Errore_Dati, C_ProgettoRendiconto and Id_percipienti.
Imports ADODB

Partial Friend Class PercipientiCorrezione_14
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
    Public WithEvents DCBItem As System.Windows.Forms.ComboBox
    Public WithEvents DataPercipienti As System.Windows.Forms.TextBox
    Public WithEvents DataFattura As System.Windows.Forms.TextBox
    Public WithEvents ComboSedeAmm As System.Windows.Forms.ComboBox
    Public WithEvents ComboSede As System.Windows.Forms.ComboBox
    Public WithEvents DcProgetto As System.Windows.Forms.ComboBox
    Public WithEvents DcRitenuta As System.Windows.Forms.ComboBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Description As System.Windows.Forms.TextBox
    Public WithEvents NrPr As System.Windows.Forms.TextBox
    Public WithEvents Label16 As System.Windows.Forms.Label
#End Region

    ''' <summary>
    ''' Loads DcRitenuta with accounts whose idgruppi starts with 'D.XI.', with idmastro 2 and
    ''' Number above zero. With On Error Resume Next, a failing query or lookup is passed over
    ''' silently.
    ''' </summary>
    Private Sub CaricaContiIrpef()

        On Error Resume Next

        sql = " select Idconto, "
        sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto from conti"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idgruppi like 'D.XI.%'"
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " idmastro = 2"
        sql = sql & vbCrLf & " AND Number > 0 "
        sql = sql & vbCrLf & " order by NomeConto + ' ' + ContoReport "

        CaricaCB(DcRitenuta, sql, "NomeConto", "idconto")
        ' The shown text is built with the same name-plus-ContoReport expression as the list
        ' items, so the account in ArrContoIrpef matches an existing entry.
        DcRitenuta.Text = CaricaValore("conti", "nomeconto + ' ' + Contoreport", "idconto", ArrContoIrpef)

    End Sub
    Private Sub Controlla_data()
        Dim NCData As Boolean
        Dim ControlloSuccessivo As Boolean
        ' The flag is set before the checks, so leaving early because a date is blank counts as an
        ' error; it is cleared only once both dates are present.
        Errore_Dati = True
        'controllo se ci sono le date...
        NCData = IsNothing.IsNt(DataPercipienti.Text) Or IsNothing.IsNt(DataReport.Text)
        If NCData = True Then Exit Sub
        Errore_Dati = False
        ControlloSuccessivo = Not ControllaDate(CDate(DataPercipienti.Text), CDate(DataReport.Text), C_ProgettoRendiconto, Sede_Passaggio)
        If ControlloSuccessivo = True Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            DataPercipienti.Focus()
            Errore_Dati = True
            Exit Sub
        End If
        ' A failed project-validity check only warns and leaves Errore_Dati False, unlike the
        ' ControllaDate failure above.
        ControlloSuccessivo = Not DataValiditaProgetto(CDate(DataReport.Text), C_ProgettoRendiconto)
        If ControlloSuccessivo = True Then
            MsgBox(S_NonElDate, MsgBoxStyle.Critical)
        End If
    End Sub

    Private Sub Check1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.Click
        ' Unchecking resets the rate to "0,00" in comma-decimal form; checking leaves the rate as
        ' it is.
        If Not Check1.CheckState = CheckState.Checked Then AliquotaIrpef.Text = "0,00"
    End Sub
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        Dim VistaOrdinamento As Boolean
        Dim ControlloSuccessivo As Boolean
        Errore_Dati = False
        ' Uses Or, not OrElse, so both dates are tested; if either does not parse, nothing is
        ' saved.
        If Not IsDate(DataPercipienti.Text) Or Not IsDate(DataReport.Text) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            DataPercipienti.Focus()
            Exit Sub
        End If
        VistaOrdinamento = Not ControllaDate(CDate(DataPercipienti.Text), CDate(DataReport.Text), C_ProgettoRendiconto, Sede_Passaggio)
        If VistaOrdinamento = True Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            DataPercipienti.Focus()
            Exit Sub
        End If
        ' As in Controlla_data, this check warns but does not stop the save.
        ControlloSuccessivo = Not DataValiditaProgetto(CDate(DataReport.Text), C_ProgettoRendiconto)
        If ControlloSuccessivo = True Then
            MsgBox(S_NonElDate, MsgBoxStyle.Critical)
        End If

        ' A blank invoice date moves focus without a message and stops before anything is stored.
        VistaOrdinamento = IsNothing.IsNt(DataFattura.Text)
        If VistaOrdinamento = True Then
            DataFattura.Focus()
            Exit Sub
        End If
        'memorizza irpef temp
        SalvataggioIrpefTemp()

        Totale_Percipienti()
        ' If the administrative site is blank but a competence site exists, it is copied over and
        ' the method returns. Example: C_SedeAmm blank and C_SedeCompetenza 3 gives C_SedeAmm = 3,
        ' but Registra does not run until the button is pressed again.
        VistaOrdinamento = IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_SedeCompetenza)
        If VistaOrdinamento = True Then
            C_SedeAmm = C_SedeCompetenza
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

            If Funzioni.UsaSedeAmm = True Then
                ComboSedeAmm.Focus()
            Else
                ComboSede.Focus()
            End If
            Exit Sub
        End If
        VistaOrdinamento = IsNothing.IsNt(C_SedeAmm)
        If VistaOrdinamento = True Then
            If Funzioni.UsaSedeAmm = True Then
                ComboSedeAmm.Focus()
            Else
                ComboSede.Focus()
            End If

            Exit Sub
        End If
        Me.Cursor = Cursors.AppStarting

        Registra()


        Me.Cursor = Cursors.Default
        ' Registra reports failure through Errore_Dati. On failure the project and site updates
        ' below are skipped and the form stays open.
        If Errore_Dati = True Then Exit Sub
        ' Takes the highest idprogetto among the accounts of this record's detail lines. A null
        ' result or 10000001 keeps the current C_ProgettoRendiconto.
        sql = "SELECT "
        sql = sql & vbCrLf & " max(conti.idprogetto) as Progettorendiconto"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " Percipientidettaglio AS T inner join conti on t.idconto = conti.idconto"
        sql = sql & vbCrLf & " where T.idPercipienti=" & Id_percipienti
        rrcd30.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd30.EOF = False Then
            rrcd30.MoveLast()
            If Not IsNothing.IsNt(rrcd30.Fields("Progettorendiconto").Value) AndAlso Not rrcd30.Fields("Progettorendiconto").Value = 10000001 Then
                C_ProgettoRendiconto = rrcd30.Fields("Progettorendiconto").Value
            End If
        End If
        rrcd30.Close()

        ' The ledger rows are matched by both transaction number and site, so rows of the same
        ' number under another site are untouched.
        TblOutput = "update PartitaDoppia  set idprogettorendiconto =" & C_ProgettoRendiconto
        TblOutput = TblOutput & " WHERE NumeroTransazione = "
        TblOutput = TblOutput & N_transizione
        TblOutput = TblOutput & " and idsede = "
        TblOutput = TblOutput & Sede_Passaggio
        EseguiSqlComm(TblOutput)

        TblOutput = "update Percipientitesta  set idprogetto =" & C_ProgettoRendiconto
        TblOutput = TblOutput & " where idPercipienti=" & Id_percipienti
        EseguiSqlComm(TblOutput)
        ' The competence site is looked up from the project only for values above 10000001. For
        ' example, 10000005 updates both tables' site, while 0 or 10000001 leave the sites as they
        ' were.
        If C_ProgettoRendiconto > 10000001 Then

            C_SedeCompetenza = Sede_progetto(C_ProgettoRendiconto)
            TblOutput = "update PartitaDoppia  set idsedecompetenza =" & C_SedeCompetenza
            TblOutput = TblOutput & " WHERE NumeroTransazione = "
            TblOutput = TblOutput & N_transizione
            TblOutput = TblOutput & " and idsede = "
            TblOutput = TblOutput & Sede_Passaggio
            EseguiSqlComm(TblOutput)

            TblOutput = "update Percipientitesta  set idsede =" & C_SedeCompetenza
            TblOutput = TblOutput & " where idPercipienti=" & Id_percipienti
            EseguiSqlComm(TblOutput)

            Id_Progetto = 0

        End If

        ' These null-to-zero updates have no record filter, so they touch every row of
        ' PercipientiIrpef.
        sql = " UPDATE PercipientiIrpef set ImportoAvere = 0 where ImportoAvere IS NULL"
        cn.Execute(sql)
        sql = " UPDATE PercipientiIrpef set ImportoDare = 0 where ImportoDare IS NULL"
        cn.Execute(sql)
        Me.Close()
    End Sub
    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        ' Deleting needs the AB_Cancella permission and a Yes to the confirmation.
        If AB_Cancella = False Then
            MsgBox(S_NonAutorizzato, MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        If MsgBox(S_SicuroCancella, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        If IsNothing.IsNt(DataGrid1.Rows.Count) Then Exit Sub
        ' From here on errors are ignored. PosDgv1 is set to 0 first, so it stays 0 if reading
        ' CurrentRow fails.
        On Error Resume Next
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index
        ' The row to delete is found by the "id" cell of the grid's current row.
        Stringa_elimina = "delete from percipientidettaglio where id=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("id").Value
        EseguiSqlComm(Stringa_elimina)

        On Error Resume Next
        Ridimensiona_dettaglio()

        Azzera_dettaglio()
        S_Totaleemolumento()
        ' DCBItem is enabled and focused again so the next detail line can be entered.
        DCBItem.Enabled = True
        DCBItem.Focus()
    End Sub
    Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click

        ' Closes without calling Registra; only the two refresh calls below run for this
        ' transaction and site.
        Close_rrcd()

        P_AggiornaLoco(N_transizione, Sede_Passaggio)
        P_AggiornaNrPr(N_transizione, Sede_Passaggio)
        Me.Close()

    End Sub


    Private Sub DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto.KeyUp

        ' Shift is a Boolean, so comparing it with 0 holds only when Shift is not pressed. Delete
        ' clears the project id but leaves the typed text.
        If (eventArgs.KeyCode = System.Windows.Forms.Keys.Delete) And eventArgs.Shift = 0 Then
            C_ProgettoRendiconto = 0
        End If

        If (eventArgs.KeyCode = System.Windows.Forms.Keys.F8) And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"

            ' sql has just been set without a where clause, so the where branch is taken here.
            If InStr(1, sql, "where") <> 0 Then
                sql = sql & vbCrLf & " and "
            Else
                sql = sql & vbCrLf & " where "
            End If
            ' The typed text goes through Controlla_Likestringa before it is placed in the LIKE
            ' pattern. Closed projects (chiuso not 0 and not null) are left out.
            sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DcProgetto.Text) & "%' "
            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
            CaricaCB(DcProgetto, sql, "titolobreve", "id")

            On Error Resume Next

            ' After reloading, the text becomes the title of the current project and is selected,
            ' replacing what was typed. Errors from the lookup are suppressed.
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
            With DcProgetto
                .Select(0, Len(.Text))
            End With
        End If

        If (eventArgs.KeyCode = System.Windows.Forms.Keys.F9) And eventArgs.Shift = 0 Then
            ' F9 lists every project, closed ones included, with no text filter.
            sql = "Select id,titolobreve from progetti"
            sql = sql & vbCrLf & "    order by titolobreve"

            CaricaCB(DcProgetto, sql, "titolobreve", "id")

            On Error Resume Next

            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
            With DcProgetto
                .Select(0, Len(.Text))
            End With
        End If

    End Sub


End Class
