' Records a withdrawal from one account into another as a pair of rows in the partitadoppia table.
' Combo-box and key handlers store the user's choices (project, competence site, administrative
' site, the two accounts, currency) in private fields and move focus along date, project, site,
' accounts, currency and amount. Command1_Click validates those fields and the typed amount, then
' calls Aggiorna_Lgg. Aggiorna_Lgg writes both rows under one transaction number, converting
' non-1001 currencies through Cambio. After the call the inputs and most fields are reset for the
' next entry.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports System.Data
Imports ADODB

Friend Class I_Prelievo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Cleared by the Delete key on DcProgetto; the F9 reload shows the project whose id it holds.
    ''' </summary>
    Private C_Progetto As Double
    ''' <summary>
    ''' Project id chosen in DcProgetto and written to idProgettoRendiconto on both rows. Values
    ''' above 10000001 make the competence site come from the project itself rather than from
    ''' ComboSede.
    ''' </summary>
    Private C_ProgettoRendiconto As Double

    Private C_sede_1 As Double
    ''' <summary>
    ''' Competence site written to idsedecompetenza. Set either from ComboSede or from
    ''' Sede_progetto, and the latter overwrites a manual choice whenever the project lookup runs.
    ''' </summary>
    Private C_SedeC As Double
    ''' <summary>
    ''' Administrative site written to idsedeamm. Whenever IsNt reports it empty while C_SedeC is
    ''' set, handlers copy C_SedeC into it, so an explicit choice survives later site changes.
    ''' </summary>
    Private C_SedeAmm As Double

    ''' <summary>
    ''' Account from DCBItem_0, booked on the first row as a withdrawal; C_ContoCassa from DCBItem_1
    ''' gets the matching deposit on the second row.
    ''' </summary>
    Private C_contobanca As Double
    Private C_ContoCassa As Double

    ''' <summary>
    ''' Passed to IdgruppoLeggiCash each time Carica_Conti runs.
    ''' </summary>
    Private Cassa As Double
    Private Banca As Double

    ''' <summary>
    ''' Currency id from DcValute. The code treats 1001 as the currency whose amount is stored
    ''' unchanged in the euro columns; any other id goes through Cambio.
    ''' </summary>
    Private C_Valuta_2 As Double

    ''' <summary>
    ''' Passed with Val_Data to Formatta_data. Afterwards the code reads valida as the verdict and
    ''' Val_Data as the text to put back into INC_Iddate.
    ''' </summary>
    Private valida As Boolean
    Private Val_Data As String

    Private xRate As Decimal

    ''' <summary>
    ''' Writes the withdrawal through the shared recordset rrcd4: first the row on C_contobanca,
    ''' then the row on C_ContoCassa, both with the same transaction number, date, project and
    ''' sites. Validation of the amount, currency and project happens earlier in Command1_Click.
    ''' </summary>
    Private Sub Aggiorna_Lgg()
        Dim Lgg_Numero_Transazione_ As Double

        ' For projects above 10000001 the competence site is re-read from the project, so it
        ' replaces whatever ComboSede held.
        If Not IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
            C_SedeC = Sede_progetto(C_ProgettoRendiconto)

        End If

        ' A rejected date leaves the table untouched; nothing has been opened yet.
        If Not ControllaDate(CType(INC_Iddate.Text, Date), CType(INC_Iddate.Text, Date), C_ProgettoRendiconto, Id_SedeGlobale) Then
            MsgBox(S_WrongDate(),MsgBoxStyle.Critical)
            INC_Iddate.Focus()
            Exit Sub
        End If


        ' No row is wanted from this query; the recordset is only appended to, and the keyset
        ' cursor with pessimistic locking makes it updatable.
        TblOutput = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        'Calcolo nuovo Progressivo PRIMANOTA
        AggiornaProgressivoPrimaNota(Lgg_Numero_Transazione_)


        ' First row: the account chosen in DCBItem_0, carrying the amount on the withdrawal side.
        rrcd4.AddNew()

        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("DataTransazione").Value = INC_Iddate.Text
        rrcd4.Fields("Description").Value = "Prelievo"
        rrcd4.Fields("Ref_Nr").Value = ""
        rrcd4.Fields("idContatto").Value = 0


        rrcd4.Fields("idconto").Value = C_contobanca
        ' The group is derived from the account just set, so idconto must be filled before this
        ' line.
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("DataReport").Value = INC_Iddate.Text
        ' All four amount columns start at zero so that only the withdrawal side of this row
        ' carries a value.
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0

        rrcd4.Fields("IdValuta").Value = C_Valuta_2
        If C_Valuta_2 <> 1001 Then
            rrcd4.Fields("importoprelievi").Value = grossbirr.Text
            rrcd4.Fields("europrelievi").Value = System.Math.Round(Cambio(), 2)
        Else
            rrcd4.Fields("europrelievi").Value = grossbirr.Text
        End If

        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("definito").Value = 0
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        ' The shared number is what ties this row to the second one and is later shown to the
        ' user.
        rrcd4.Fields("numerotransazione").Value = Lgg_Numero_Transazione_

        rrcd4.Fields("idProgettoRendiconto").Value = C_ProgettoRendiconto
        rrcd4.Fields("idsedecompetenza").Value = C_SedeC

        rrcd4.Fields("idsedeamm").Value = C_SedeAmm

        ' From here a failing statement is skipped and the next one runs, up to the first Update;
        ' a failing Update stops the write.
        On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' For currency 1001 the local-currency columns mirror the euro columns, so both sides show
        ' the same figure.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        ' Multiplying by zero leaves DValuta and AValuta at zero whatever the amount.
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0
        ' Only this Update goes to Errore: the pending row is cancelled, the error text shown, and
        ' control resumes at Uscita, so the second row is never added.
        On Error GoTo Errore
        rrcd4.Update()
        ' Errors go back to being skipped, so a failure while filling or updating the second row
        ' does not reach Errore; the method still closes the recordset and reports the number.
        On Error Resume Next

        ' Second row: the account from DCBItem_1, receiving the same amount on the deposit side.
        rrcd4.AddNew()

        rrcd4.Fields("idprogetto").Value = 10000001
        rrcd4.Fields("DataTransazione").Value = INC_Iddate.Text
        rrcd4.Fields("Description").Value = "Prelievo"
        rrcd4.Fields("Ref_Nr").Value = ""

        rrcd4.Fields("idContatto").Value = 0

        rrcd4.Fields("idconto").Value = C_ContoCassa
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)

        rrcd4.Fields("DataReport").Value = INC_Iddate.Text
        rrcd4.Fields("IdValuta").Value = C_Valuta_2


        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("definito").Value = 0
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("eurodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        rrcd4.Fields("europrelievi").Value = 0
        If C_Valuta_2 <> 1001 Then
            rrcd4.Fields("importodepositi").Value = grossbirr.Text
            rrcd4.Fields("eurodepositi").Value = System.Math.Round(Cambio(), 2)
        Else
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("eurodepositi").Value = grossbirr.Text
        End If

        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = Lgg_Numero_Transazione_

        rrcd4.Fields("idProgettoRendiconto").Value = C_ProgettoRendiconto
        rrcd4.Fields("idsedecompetenza").Value = C_SedeC
        rrcd4.Fields("idsedeamm").Value = C_SedeAmm
        ' DareRendiconto is set only on this second row; the first row leaves it at whatever the
        ' table supplies.
        rrcd4.Fields("DareRendiconto").Value = 0
        On Error Resume Next
        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0

        rrcd4.Update()

        ' The recordset is closed before the number is shown and passed on, so P_AggiornaLoco runs
        ' after both rows are written.
        rrcd4.Close()

        Numerotransazione.Text = Lgg_Numero_Transazione_

        P_AggiornaLoco(Lgg_Numero_Transazione_, Id_SedeGlobale)

        MsgBox(S_InfoRcdNr() & Lgg_Numero_Transazione_)
' Both the normal path and the error path end here, so Close_rrcd always runs before leaving.
Uscita:
        Close_rrcd()
        Exit Sub
' Reached only when the first Update fails.
Errore:
        rrcd4.CancelUpdate()
        MsgBox(Err.Description)
        Resume Uscita

    End Sub

    ''' <summary>
    ''' Stores the chosen project, reloads the account lists and moves focus. Projects above
    ''' 10000001 pass a date check and skip ComboSede; for the others ComboSede is enabled, and it
    ''' gets focus when no competence site is set yet.
    ''' </summary>
    Private Sub DcProgetto_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DcProgetto.SelectionChangeCommitted
        If DcProgetto.SelectedValue Is Nothing Then Exit Sub

        C_ProgettoRendiconto = DcProgetto.SelectedValue

        DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)

        Carica_Conti()

        ' A date outside what ControllaDate allows for this project keeps the user on the date
        ' field.
        If C_ProgettoRendiconto > 10000001 Then
            If Not ControllaDate(CType(INC_Iddate.Text, Date), CType(INC_Iddate.Text, Date), C_ProgettoRendiconto, Id_SedeGlobale) Then
                MsgBox(S_WrongDate(),MsgBoxStyle.Critical)
                INC_Iddate.Focus()
                Exit Sub
            End If
            ' UsaSedeAmm decides whether the administrative site is asked for or focus goes
            ' straight to the first account.
            If UsaSedeAmm() Then
                ComboSedeAmm.Focus()
            Else
                DCBItem_0.Focus()

            End If
            Exit Sub
        End If

        ' Without a competence site the user must pick one in ComboSede before going on.
        If IsNt(C_SedeC) Then
            ComboSede.Enabled = True
            ComboSede.Focus()
            Exit Sub
        End If

        ComboSede.Enabled = True
        If UsaSedeAmm() Then
            ComboSedeAmm.Focus()
        Else
            DCBItem_0.Focus()

        End If
        Exit Sub

    End Sub


    ''' <summary>
    ''' Keeps the user on the date field until its text is a date that Formatta_data accepts and
    ''' DataDefinitivaLeggi allows. An empty formatted value does not pull focus back.
    ''' </summary>
    Private Sub DcProgetto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Enter
        If Not IsDate(INC_Iddate.Text) Then
            INC_Iddate.Focus()
            Exit Sub
        End If
        Val_Data = INC_Iddate.Text
        Formatta_data(Val_Data, valida)
        If valida = False And Not IsNt(Val_Data) Then
            With INC_Iddate
                .Select(0, Len(.Text))
            End With
            INC_Iddate.Focus()
            Exit Sub
        ElseIf valida = True Then
            INC_Iddate.Text = Val_Data
            If Not DataDefinitivaLeggi(CType(INC_Iddate.Text, Date)) Then
                MsgBox(S_WrongDate(),MsgBoxStyle.Exclamation)
                INC_Iddate.Focus()
                Exit Sub
            End If
            DcProgetto.Focus()
            Exit Sub
        End If


    End Sub

    ''' <summary>
    ''' Enter (13) or Tab (9) applies the same focus routing as a committed selection, without the
    ''' date check.
    ''' </summary>
    Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If C_ProgettoRendiconto > 10000001 Then
                If UsaSedeAmm() Then
                    ComboSedeAmm.Focus()
                Else
                    DCBItem_0.Focus()
                End If
                Exit Sub
            End If
            If IsNt(C_SedeC) Then
                ComboSede.Enabled = True
                ComboSede.Focus()
                Exit Sub
            End If
            If UsaSedeAmm() Then
                ComboSedeAmm.Focus()
            Else
                DCBItem_0.Focus()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Delete clears C_Progetto. F8 reloads DcProgetto with open projects whose short title
    ''' contains the typed text. F9 reloads every project, closed ones included. Both F-key paths
    ''' run only without Shift.
    ''' </summary>
    Private Sub DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto.KeyUp

        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            C_Progetto = 0
        End If

        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"

            ' The base query has no "where", so this test always takes the second branch. Example:
            ' typing abc yields "... where titolobreve like '%abc%' and (chiuso=0 or chiuso is
            ' null) order by titolobreve", with the text first passed through
            ' Controlla_Likestringa.
            If InStr(1, sql, "where") <> 0 Then
                sql = sql & vbCrLf & " and "
            Else
                sql = sql & vbCrLf & " where "
            End If

            sql = sql & vbCrLf & " titolobreve like '%"
            sql = sql & Controlla_Likestringa(DcProgetto.Text) & "%' "

            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"

            ' The typed filter is kept aside and put back after the reload, so the box still shows
            ' what the user searched for.
            Dim sFiltro As String = DcProgetto.Text
            CaricaCB(DcProgetto, sql, "TitoloBreve", "id")

            On Error Resume Next
            DcProgetto.Text = sFiltro
            With DcProgetto
                .Select(0, Len(.Text))
            End With

        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then

            sql = "Select id,titolobreve from progetti"

            sql = sql & vbCrLf & "    order by titolobreve"

            CaricaCB(DcProgetto, sql, "TitoloBreve", "id")

            On Error Resume Next
            DcProgetto.Text = CaricaValore("progetti", ("titolobreve"), ("id"), C_Progetto)
            With DcProgetto
                .Select(0, Len(.Text))
            End With
        End If

    End Sub

    ''' <summary>
    ''' Leaving the project box derives the competence site from the project, shows its city, and
    ''' loads the currencies for that site. Project 10000001 then replaces that list with the
    ''' currencies for StringaCaricaValute(1).
    ''' </summary>
    Private Sub DcProgetto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Leave
        If IsNt(C_ProgettoRendiconto) Then Exit Sub

        C_SedeC = Sede_progetto(C_ProgettoRendiconto)


        ComboSede.Text = CaricaValore("elencosedi", ("città"), ("idsede"), C_SedeC)

        CaricaCB(DcValute, StringaCaricaValute(C_SedeC), "descrizione", "id")

        If C_ProgettoRendiconto = 10000001 Then
            CaricaCB(DcValute, StringaCaricaValute(1), "descrizione", "id")
        End If

        On Error Resume Next
        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Stores the first account and moves on to the second account.
    ''' </summary>
    Private Sub DCBItem_0_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCBItem_0.SelectionChangeCommitted
        If DCBItem_0.SelectedValue Is Nothing Then Exit Sub

        C_contobanca = DCBItem_0.SelectedValue

        DCBItem_0.Text = DCBItem_0.GetItemText(DCBItem_0.SelectedItem)

        DCBItem_1.Focus()


    End Sub

    ''' <summary>
    ''' Stores the second account and moves on to the currency.
    ''' </summary>
    Private Sub DCBItem_1_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCBItem_1.SelectionChangeCommitted
        If DCBItem_1.SelectedValue Is Nothing Then Exit Sub

        C_ContoCassa = DCBItem_1.SelectedValue

        DCBItem_1.Text = DCBItem_1.GetItemText(DCBItem_1.SelectedItem)

        DcValute.Focus()

    End Sub


    ''' <summary>
    ''' Selecting the whole text makes typing replace the current account name.
    ''' </summary>
    Private Sub DCBItem_0_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem_0.Enter
        With DCBItem_0
            .Select(0, Len(.Text))
        End With

    End Sub

    Private Sub DCBItem_1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem_1.Enter
        With DCBItem_1
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Enter or Tab advances only after an account has been stored.
    ''' </summary>
    Private Sub DCBItem_0_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem_0.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If Not IsNt(C_contobanca) Then
                DCBItem_1.Focus()

            End If

        End If

    End Sub

    Private Sub DCBItem_1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem_1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If Not IsNt(C_ContoCassa) Then
                DcValute.Focus()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Stores the competence site. The administrative site follows it only while still unset, then
    ''' focus goes to the administrative site or the first account.
    ''' </summary>
    Private Sub ComboSede_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboSede.SelectionChangeCommitted
        If ComboSede.SelectedValue Is Nothing Then Exit Sub

        C_SedeC = ComboSede.SelectedValue

        ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)

        If IsNt(C_SedeAmm) And Not IsNt(C_SedeC) Then
            C_SedeAmm = C_SedeC
            ComboSedeAmm.Text = CaricaValore("elencosedi", ("città"), ("idsede"), C_SedeAmm)
        End If

        If UsaSedeAmm() Then
            ComboSedeAmm.Focus()
        Else
            DCBItem_0.Focus()
        End If

    End Sub

    ''' <summary>
    ''' For projects above 10000001 the site is fixed by the project: it is re-read, the
    ''' administrative site is reset to it, and focus jumps past ComboSede.
    ''' </summary>
    Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter
        If Not IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
            C_SedeC = Sede_progetto(C_ProgettoRendiconto)
            C_SedeAmm = 0

            If IsNt(C_SedeAmm) And Not IsNt(C_SedeC) Then
                C_SedeAmm = C_SedeC
                ComboSedeAmm.Text = CaricaValore("elencosedi", ("città"), ("idsede"), C_SedeAmm)
            End If

            If UsaSedeAmm() Then
                ComboSedeAmm.Focus()
            Else
                DCBItem_0.Focus()
            End If

        End If

    End Sub

    ''' <summary>
    ''' On Enter or Tab a set competence site refreshes the administrative site's text and moves
    ''' focus on; without it focus stays.
    ''' </summary>
    Private Sub ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then

            If IsNt(C_SedeAmm) And Not IsNt(C_SedeC) Then
                C_SedeAmm = C_SedeC
                ComboSedeAmm.Text = CaricaValore("elencosedi", ("città"), ("idsede"), C_SedeAmm)
            End If

            If Not IsNt(C_SedeC) Then
                ' Shows the administrative site again even when the copy above did not run, so the
                ' box matches C_SedeAmm.
                ComboSedeAmm.Text = CaricaValore("elencosedi", ("città"), ("idsede"), C_SedeAmm)

                If UsaSedeAmm() Then
                    ComboSedeAmm.Focus()
                Else
                    DCBItem_0.Focus()
                End If

            End If

        End If

    End Sub

    Private Sub ComboSedeAmm_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
        If ComboSedeAmm.SelectedValue Is Nothing Then Exit Sub

        C_SedeAmm = ComboSedeAmm.SelectedValue

        ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)

        If Not IsNt(C_SedeAmm) Then
            DCBItem_0.Focus()

        End If



    End Sub

    ''' <summary>
    ''' Without a project focus goes back to DcProgetto; otherwise the administrative site defaults
    ''' to the competence site and its text is selected.
    ''' </summary>
    Private Sub ComboSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter
        If IsNt(C_ProgettoRendiconto) Then
            DcProgetto.Focus()
        Else

            If IsNt(C_SedeAmm) And Not IsNt(C_SedeC) Then
                C_SedeAmm = C_SedeC
                ComboSedeAmm.Text = CaricaValore("elencosedi", ("città"), ("idsede"), C_SedeAmm)
            End If

            ComboSedeAmm.Select(0, Len(ComboSedeAmm.Text))

        End If

    End Sub

    ''' <summary>
    ''' Enter or Tab moves on to the first account only once an administrative site is stored.
    ''' </summary>
    Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then

            If Not IsNt(C_SedeAmm) Then
                DCBItem_0.Focus()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Checks run in order: date present, project chosen, date allowed for the project, numeric
    ''' amount, currency chosen, amount not empty. The first failure focuses its field and stops.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        If Not IsDate(INC_Iddate.Text) Then
            INC_Iddate.Focus()
            Exit Sub
        End If

        If IsNt(C_ProgettoRendiconto) Then
            DcProgetto.Focus()
            Exit Sub
        End If

        If Not ControllaDate(CType(INC_Iddate.Text, Date), CType(INC_Iddate.Text, Date), C_ProgettoRendiconto, Id_SedeGlobale) Then
            MsgBox(S_WrongDate(),MsgBoxStyle.Critical)
            INC_Iddate.Focus()
            Exit Sub
        End If


        If Not IsNumeric(grossbirr.Text) Then
            MsgBox(S_WrongData())
            grossbirr.Focus()
            Exit Sub
        End If

        If IsNt(C_Valuta_2) Then
            MsgBox(S_WrongData())
            DcValute.Focus()
            Exit Sub
        End If

        If IsNt(grossbirr.Text) Then
            MsgBox(S_WrongData())
            grossbirr.Focus()
            Exit Sub
        Else
            ' The cursor and reset lines below run after Aggiorna_Lgg however it ended, including
            ' when it stopped on a date or write error.
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting

            Aggiorna_Lgg()

            Numerotransazione.Text = 0

            Me.Cursor = System.Windows.Forms.Cursors.Default

            DcProgetto.Text = "Seleziona"
            DCBItem_1.Text = "Seleziona"
            ComboSede.Text = "Seleziona"
            ComboSedeAmm.Text = "Seleziona"
            DcValute.Text = ""
            INC_Iddate.Text = ""

            ' C_contobanca and C_ContoCassa are not cleared, so the next entry reuses them unless
            ' the user picks new accounts.
            C_ProgettoRendiconto = 0
            C_Valuta_2 = 0
            C_SedeAmm = 0
            C_SedeC = 0

            ' The reset amount uses a comma as decimal separator.
            grossbirr.Text = "0,00"
            Numerotransazione.Text = ""

            INC_Iddate.Focus()

        End If


    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Stores the currency id and moves to the amount field.
    ''' </summary>
    Private Sub DcValute_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DcValute.SelectionChangeCommitted
        If DcValute.SelectedValue Is Nothing Then Exit Sub

        C_Valuta_2 = DcValute.SelectedValue

        DcValute.Text = DcValute.GetItemText(DcValute.SelectedItem)

        grossbirr.Focus()
    End Sub

    ''' <summary>
    ''' Enter or Tab reaches the amount only after a currency is stored.
    ''' </summary>
    Private Sub DcValute_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcValute.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If Not IsNt(C_Valuta_2) Then
                grossbirr.Focus()

            End If
        End If

    End Sub

    Private Sub DcValute_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcValute.Leave


    End Sub

    ''' <summary>
    ''' Translates the labels, shows the administrative-site box and its label only when UsaSedeAmm
    ''' is true, then fills every combo. Finally it clears project, account and administrative-site
    ''' state so the form opens empty with focus on the date.
    ''' </summary>
    Private Sub I_Prelievo_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormI_Prelievo()


        On Error Resume Next
        If UsaSedeAmm() Then
            ComboSedeAmm.Visible = True
            Label24.Visible = True
        Else
            ComboSedeAmm.Visible = False
            Label24.Visible = False
        End If


        Carica_Conti()
        CaricaCB(DcProgetto, "SELECT ID,titolobreve, Description, Type, Number From progetti  where chiuso=0 or chiuso is null   ORDER BY Titolobreve", "TitoloBreve", "id")

        TblInput = "SELECT Valute.Id, Valute.Descrizione From Valute order by descrizione"
        CaricaCB(DcValute, TblInput, "descrizione", "id")
        CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")

        On Error Resume Next

        ComboSede.Text = ""
        ' Shows the competence site and fills the administrative site from it when C_SedeC already
        ' holds a value at load.
        If Not IsNt(C_SedeC) Then
            If IsNt(C_SedeAmm) And Not IsNt(C_SedeC) Then
                C_SedeAmm = C_SedeC
                ComboSedeAmm.Text = CaricaValore("elencosedi", ("città"), ("idsede"), C_SedeAmm)
            End If

            ComboSede.Text = CaricaValore("elencosedi", ("città"), ("idsede"), C_SedeC)
        End If

        C_ProgettoRendiconto = 0
        C_Progetto = 0
        C_Progetto = 0
        C_contobanca = 0
        Numerotransazione.Text = 0

        C_SedeAmm = 0

        INC_Iddate.Focus()

    End Sub

    ''' <summary>
    ''' Back_Form runs on close, with any error it raises ignored.
    ''' </summary>
    Private Sub I_Prelievo_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        Back_Form()

    End Sub

    ''' <summary>
    ''' Selecting the whole amount lets typing replace it.
    ''' </summary>
    Private Sub Grossbirr_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles grossbirr.Enter
        With grossbirr
            .Select(0, Len(.Text))
        End With

    End Sub

    ''' <summary>
    ''' On Enter or Tab a numeric, non-zero amount is passed through ControllaVirgola, formatted
    ''' with two decimals, and enables and focuses Command1. A zero amount keeps focus here, and
    ''' non-numeric text is selected for retyping.
    ''' </summary>
    Private Sub Grossbirr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles grossbirr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNumeric(grossbirr.Text) Then
                If Not grossbirr.Text = 0 Then
                    Dim sTesto As String
                    sTesto = grossbirr.Text
                    ControllaVirgola(sTesto)
                    grossbirr.Text = FormatNumber(sTesto, 2)
                    Command1.Enabled = True
                    Command1.Focus()
                Else
                    grossbirr.Focus()
                End If
            Else
                With grossbirr
                    .Select(0, Len(.Text))
                End With

                grossbirr.Focus()
            End If
        End If
        ' KeyAscii is never set to zero in this handler, so the key is always passed back
        ' unchanged.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If


    End Sub

    ''' <summary>
    ''' An empty date box is filled with today's date, and the whole text is selected for
    ''' overwriting.
    ''' </summary>
    Private Sub INC_Iddate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles INC_Iddate.Enter
        If IsNt(INC_Iddate.Text) Then
            INC_Iddate.Text = Today
        End If

        With INC_Iddate
            .Select(0, Len(.Text))
        End With

        Exit Sub
    End Sub

    ''' <summary>
    ''' On Enter or Tab an empty box is left as is. Otherwise the text goes through Formatta_data:
    ''' an invalid value is reselected and keeps focus, a valid one is replaced by the formatted
    ''' text and focus moves to the project.
    ''' </summary>
    Private Sub INC_Iddate_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles INC_Iddate.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then

            If IsNt(INC_Iddate.Text) Then
                GoTo EventArgs
            End If

            Val_Data = INC_Iddate.Text
            Formatta_data(Val_Data, valida)
            If valida = False And Not IsNt(Val_Data) Then
                With INC_Iddate
                    .Select(0, Len(.Text))
                End With
                INC_Iddate.Focus()
                GoTo EventArgs
            ElseIf valida = True Then
                INC_Iddate.Text = Val_Data
                DcProgetto.Focus()
            End If

            ' Also reached when Formatta_data rejects the value but leaves Val_Data empty, so
            ' focus still moves on.
            DcProgetto.Focus()
        End If
EventArgs:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Converts the typed amount with the rate valid on the entry date. It returns 0 when the date
    ''' is missing, the currency text is empty or exactly "euro", no rate row matches, or the rate
    ''' is missing.
    ''' </summary>
    Private Function Cambio() As Decimal

        Dim xValore As Decimal
        Dim Long_data As Date
        Dim xBirr As Decimal

        Cambio = 0

        If Not IsDate(INC_Iddate.Text) Or IsNt(INC_Iddate.Text) Then
            Exit Function

        End If
        If IsNt(DcValute.Text) Then Exit Function

        If DcValute.Text Like "euro" Then

        Else

            ' The date is rebuilt from year, month and day so that StringaData receives a plain
            ' date value for the range test.
            Long_data = DateSerial(Year(CType(INC_Iddate.Text, Date)), Month(CType(INC_Iddate.Text, Date)), Day(CType(INC_Iddate.Text, Date)))

            sql = "select * from "
            ' F_UsaUic selects which rate table is read; both are queried with the same columns.
            If F_UsaUic() Then
                sql = sql & vbCrLf & " CambiUIC  "
            Else
                sql = sql & vbCrLf & " CambiInfoEuro  "
            End If

            ' Both ends are inclusive: a rate whose period starts or ends on the entry date still
            ' counts.
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " (inizio <" & (StringaData(Long_data))
            sql = sql & vbCrLf & " or inizio = " & (StringaData(Long_data)) & ")"

            sql = sql & vbCrLf & " and  "

            sql = sql & vbCrLf & " (fine >" & (StringaData(Long_data))
            sql = sql & vbCrLf & " or fine = " & (StringaData(Long_data)) & ")"
            sql = sql & vbCrLf & ")" & " AND "

            sql = sql & vbCrLf & " ("
            ' The match is on the text shown in DcValute, so the currency description must equal
            ' the isoValuta stored in the rate table.
            sql = sql & vbCrLf & " isoValuta = '" & Replace(DcValute.Text, "'", "''")
            sql = sql & "' )"

            ' With overlapping periods the most recently started rate is the one read below.
            sql = sql & vbCrLf & " ORDER BY Inizio desc"

            rrcd30.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            On Error Resume Next
            If rrcd30.EOF Or rrcd30.BOF Then
                Cambio = 0
            Else

                If Not IsNt(rrcd30.Fields("Tasso").Value) Then
                    ' The rate is scaled to an integer with six decimals kept. Example: Tasso 1.25
                    ' gives xBirr 1250000.
                    xBirr = System.Math.Round(rrcd30.Fields("Tasso").Value * 1000000)
                End If

                If IsNt(xBirr) Then
                    MsgBox(S_WarnRateMissing())
                    Cambio = 0
                Else
                    ' Amount divided by the rate: 100 with xBirr 1250000 gives 100 / 1250000 *
                    ' 1000000 = 80.00.
                    Cambio = System.Math.Round((CDbl(grossbirr.Text) + 0) / xBirr * 1000000, 2)
                End If

            End If

            rrcd30.Close()

        End If

    End Function


    ''' <summary>
    ''' Refreshes every box from the stored fields: project name, the derived site through
    ''' DcProgetto_Leave, account lists, sites, currencies and the chosen currency. Errors along the
    ''' way are skipped.
    ''' </summary>
    Private Sub Visualizza_G()
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting

        On Error Resume Next

        DcProgetto.Text = CaricaValore("progetti", ("titolobreve"), ("id"), C_ProgettoRendiconto)

        DcProgetto_Leave(DcProgetto, New System.EventArgs())

        Carica_Conti()

        If Not IsNt(C_SedeC) Then
            If IsNt(C_SedeAmm) And Not IsNt(C_SedeC) Then
                C_SedeAmm = C_SedeC
                ComboSedeAmm.Text = CaricaValore("elencosedi", ("città"), ("idsede"), C_SedeAmm)
            End If

            ComboSede.Text = CaricaValore("elencosedi", ("città"), ("idsede"), C_SedeC)
        End If

        CaricaCB(DcValute, StringaCaricaValute(C_SedeC), "descrizione", "id")

        If C_ProgettoRendiconto = 10000001 Then
            CaricaCB(DcValute, StringaCaricaValute(1), "descrizione", "id")
        End If


        On Error Resume Next

        DcValute.Text = CaricaValore("valute", ("descrizione"), ("id"), C_Valuta_2)

        Me.Cursor = System.Windows.Forms.Cursors.Default


    End Sub

    ''' <summary>
    ''' Fills both account combos from the same query, so either account can be picked from the same
    ''' list, then reselects the accounts already stored.
    ''' </summary>
    Private Sub Carica_Conti()

        ' Accounts whose IdChiave ends in .0 or .00 are left out of the list.
        Stringa = " and not (IdChiave Like '%.0')  and not (IdChiave Like '%.00')"

        IdgruppoLeggiCash(Cassa, Banca, 0, 0, 0, 0, 0)

        ' Fa vedere solo i conti di tipo cassa.
        TblInput = "select "
        TblInput = TblInput & " conti.IdConto, "
        TblInput = TblInput & " conti.NomeConto + ' ' +  conti.contoreport as nomeconto"
        TblInput = TblInput & " from conti "
        TblInput = TblInput & " where "
        TblInput = TblInput & "( "
        ' The account filter comes from StringaFinCash and is wrapped in parentheses so the extra
        ' conditions in Stringa apply to all of it.
        TblInput = TblInput & StringaFinCash()
        TblInput = TblInput & ")  " & Stringa
        TblInput = TblInput & " ORDER BY  conti.NomeConto+ ' ' +  conti.contoreport "

        CaricaCB(DCBItem_0, TblInput, "nomeconto", "Idconto")
        CaricaCB(DCBItem_1, TblInput, "nomeconto", "Idconto")
        On Error Resume Next

        ' A remembered account id is shown again after the list reload.
        If Not IsNt(C_contobanca) Then
            DCBItem_0.Text = CaricaValore("conti", ("nomeconto + ' ' + contoreport"), ("idconto"), C_contobanca)
        End If

        If Not IsNt(C_ContoCassa) Then
            DCBItem_1.Text = CaricaValore("conti", ("nomeconto + ' ' + contoreport"), ("idconto"), C_ContoCassa)
        End If

    End Sub

    ''' <summary>
    ''' Sets label texts from Id_LinguaClient. EN, ES, PO and FR have their own texts, and any other
    ''' value falls back to the Italian ones.
    ''' </summary>
    Private Sub TraduciFormI_Prelievo()

        On Error Resume Next

        Select Case Id_LinguaClient

            Case "EN"

                Label1.Text = "Date"
                Label11.Text = "Transaction No"
                Label13.Text = "Cash account"
                Label18.Text = "Currency"
                Label2.Text = "Project"
                Label21.Text = "Withdrawals from bank"
                Label22.Text = "Branch"
                ' Label24 is the caption shown and hidden together with ComboSedeAmm at load.
                Label24.Text = "Field"
                Label3.Text = "Debit account"
                Label8.Text = "Net received"

            Case "ES"

                Label1.Text = "Fecha"
                Label11.Text = "Número de transacción"
                Label13.Text = "Cuenta de caja"
                Label18.Text = "Moneda"
                Label2.Text = "Proyecto"
                Label21.Text = "Retiros de banco"
                Label22.Text = "Rama Principal"
                Label24.Text = "Rama Adm."
                Label3.Text = "Cuenta de débito"
                Label8.Text = "Neta recibida"

            Case "PO"

                Label1.Text = "Data"
                Label11.Text = "Transação Não"
                Label13.Text = "Conta caixa"
                Label18.Text = "Moeda"
                Label2.Text = "Projeto"
                Label21.Text = "Retiradas de banco"
                Label22.Text = "Filial Comp."
                Label24.Text = "Filial debitado"
                Label3.Text = "Débito em conta"
                Label8.Text = "Líquido recebido"

            Case "FR"

                Label1.Text = "Date"
                Label11.Text = "Numéro de transaction"
                Label13.Text = "Compte de trésorerie"
                Label18.Text = "Devise"
                Label2.Text = "Projet"
                Label21.Text = "Retraits de banque"
                Label22.Text = "Branche Compétence"
                Label24.Text = "Branche Adm"
                Label3.Text = "Compte à débiter"
                Label8.Text = "Net reçu"

            Case Else

                Label1.Text = "Data"
                Label11.Text = "N° transazione"
                Label13.Text = "Conto Incasso"
                Label18.Text = "Valuta"
                Label2.Text = "Progetto"
                Label21.Text = "Prelievi da banca"
                Label22.Text = "Sede Competenza"
                Label24.Text = "Sede Amministrativa"
                Label3.Text = "Conto Addebito"
                Label8.Text = "Netto ricevuto"

        End Select
    End Sub
End Class
