' Handles a purchase-entry form: it checks the entered data, saves the purchase, builds its print
' data, and then writes up to two payment rows into a per-computer InserimentoProgetto table.
' Command2_Click drives the sequence: validation, then Registra, SalvaRigaAcquisto and
' StampeBilanci1_14.CreaStampa, and finally SalvaRigaPagamento. The Enter-key handlers format
' amounts and dates, call Totale_Acquisti and move focus to the next field. State is shared
' through form fields such as C_Conto, C_Valuta and Cd_Progetto, through VariabiliComuni globals,
' through the Errore_Dati and ApriDbSede.Errore flags, and through the single recordset
' ModuliUniversali.rrcd1. Option Strict Off matters here, because comparisons such as Acconti.Text
' > 0 depend on implicit string-to-number conversion.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Globalization
Imports System.Globalization.DateTimeFormatInfo
Partial Friend Class GestioneAcquisti_14
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Account combo; Command2_Click sends focus here when the main account is missing or belongs
    ''' to another project.
    ''' </summary>
    Public WithEvents DCBItemBLine As System.Windows.Forms.ComboBox
    Public WithEvents DCSede As System.Windows.Forms.ComboBox
    Public WithEvents DCProgetto As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Receives focus when the counter account for Acconti1 or Acconti2 is missing.
    ''' </summary>
    Public WithEvents DCBItemTax As System.Windows.Forms.ComboBox
    Public WithEvents DCBItemVat As System.Windows.Forms.ComboBox
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Contact selector; it is re-enabled and reset to "Seleziona" after a successful save.
    ''' </summary>
    Public WithEvents DataCombo1 As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Writes one payment row for each non-empty number, N_Pagamento and N_Pagamento1, each with
    ''' its own amount and counter account. Command2_Click calls it only after the purchase is saved
    ''' and rrcd1 is closed, because both blocks reopen that shared recordset.
    ''' </summary>
    Private Sub SalvaRigaPagamento()

        ' Nothing to write when both payment numbers are empty. Otherwise each block below is
        ' skipped on its own when its number is empty.
        If IsNothing.IsNt((N_Pagamento.Text)) And IsNothing.IsNt(N_Pagamento1.Text) Then Exit Sub

        ' The table name includes the cleaned computer name, so each workstation writes to its own
        ' table.
        VariabiliComuni.NomeTabella = "InserimentoProgetto" & ModuliUniversali.Controlla_stringa(ApriDbSede.NomePc)

        If Not IsNothing.IsNt((N_Pagamento.Text)) Then

            ' The SELECT only opens an updatable keyset recordset on the table; its rows are never
            ' read, and AddNew appends a new one. Val(...).ToString with the invariant culture
            ' keeps the number free of locale separators in the SQL text.
            sql = "select * from " & VariabiliComuni.NomeTabella &
        " where numerotransazione  = " & Val(N_Pagamento.Text).ToString(CultureInfo.InvariantCulture) & " and idsede = " & Identificasede.Id_SedeGlobale

            ' ADO refuses to open a recordset that is already open, so rrcd1 must be closed before
            ' this call; the block closes it again after Update.
            ModuliUniversali.rrcd1.Open(sql, ModuliUniversali.cn,
             ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

            With ModuliUniversali.rrcd1
                .AddNew()
                .Fields("NumeroTransazione").Value = N_Pagamento.Text
                .Fields("idsede").Value = Identificasede.Id_SedeGlobale
                .Fields("IdSedeCompetenza").Value = VariabiliComuni.C_SedeCompetenza
                .Fields("IdSedeAmm").Value = C_SedeAmm
                .Fields("NumeroTransazioneTemp").Value = ""
                .Fields("dataTransazione").Value = DataAcquisti.Text
                .Fields("datafattura").Value = DataAcquisti.Text
                .Fields("DataReport").Value = DataReport.Text
                .Fields("idconto").Value = C_Conto
                ' IdGruppo is derived from the account just stored in idconto.
                .Fields("IdGruppo").Value = Funzioni_base.Conto_Collegato(.Fields("idconto").Value)
                ' Badge is filled only for accounts that F_UsaBadge accepts; otherwise the field
                ' is left untouched.
                If ValutaIdeale.F_UsaBadge(.Fields("idconto").Value) = True Then
                    .Fields("Badge").Value = VariabiliComuni.N_Badge
                End If
                .Fields("idContatto").Value = C_Contatto
                .Fields("IdValuta").Value = C_Valuta
                ' For a currency code above 1001, both the original amount and the converted
                ' amount are stored. For 1001 or below, only the euro columns receive a value.
                If C_Valuta > 1001 Then
                    If Acconti.Text > 0 Then
                        .Fields("ImportoDepositi").Value = Acconti.Text
                        ' Cambio converts the amount using the currency combo text and the report
                        ' date. Adding 0 forces the text to be treated as a number.
                        .Fields("eurodepositi").Value = CambiUtilizza.Cambio(DataCombo4.Text, Acconti.Text + 0, DataReport.Text)
                        .Fields("ImportoPrelievi").Value = 0
                        .Fields("europrelievi").Value = 0
                    Else

                        .Fields("eurodepositi").Value = 0
                        .Fields("ImportoDepositi").Value = 0
                        ' A zero or negative amount goes to the withdrawal columns with its sign
                        ' flipped: -40 gives ImportoPrelievi 40 and europrelievi equal to the
                        ' converted 40.
                        .Fields("europrelievi").Value = CambiUtilizza.Cambio(DataCombo4.Text, Acconti.Text + 0, DataReport.Text) * -1
                        .Fields("ImportoPrelievi").Value = (Acconti.Text + 0) * -1

                    End If

                Else
                    ' Example: Acconti "150" gives eurodepositi 150 and zeros elsewhere. "-40"
                    ' falls to the Else branch and gives europrelievi 40. "0" leaves every amount
                    ' at 0.
                    If Acconti.Text > 0 Then
                        .Fields("eurodepositi").Value = (Acconti.Text)
                        .Fields("europrelievi").Value = 0
                        .Fields("ImportoPrelievi").Value = 0
                        .Fields("ImportoDepositi").Value = 0
                    Else
                        .Fields("ImportoDepositi").Value = 0
                        .Fields("ImportoPrelievi").Value = 0
                        .Fields("eurodepositi").Value = 0
                        .Fields("europrelievi").Value = (Acconti.Text + 0) * -1
                    End If
                End If

                ' The description is capped at 60 characters. With 58 characters in CampoDes,
                ' "Pag. " plus the text is 63 long, so Mid keeps the first 60, which is the prefix
                ' and 55 characters of the description.
                If Len("Pag. " & CampoDes.Text) < 61 Then
                    .Fields("Description").Value = "Pag. " & CampoDes.Text
                Else
                    .Fields("Description").Value = Mid("Pag. " & CampoDes.Text, 1, 60)
                End If
                .Fields("Ref_Nr").Value = Ref_Nr.Text
                .Fields("idprogetto").Value = Cd_Progetto
                .Fields("Spunta").Value = 0
                .Fields("Correzione").Value = 0
                .Fields("Definito").Value = 0
                .Fields("IdProgettoAdmin").Value = 0
                ' The reporting project is set to the same project as idprogetto.
                .Fields("idprogettorendiconto").Value = Cd_Progetto


                ' Counter account of the first payment; Command2_Click requires it whenever
                ' Acconti is filled.
                .Fields("IDContoCp").Value = C_contoCp
                .Fields("IDContattoCp").Value = 0

                .Update()
                .Close()

            End With
        End If

        ' The second row mirrors the first but takes its number, amount and counter account from
        ' N_Pagamento1, Acconti1 and C_ContoCp1.
        If Not IsNothing.IsNt((N_Pagamento1.Text)) Then
            sql = "select *" & " from " & VariabiliComuni.NomeTabella &
            " where numerotransazione  = " & Val(N_Pagamento1.Text).ToString(CultureInfo.InvariantCulture) & " and idsede = " & Identificasede.Id_SedeGlobale

            ModuliUniversali.rrcd1.Open(sql, ModuliUniversali.cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockOptimistic)

            With ModuliUniversali.rrcd1
                .AddNew()
                .Fields("NumeroTransazione").Value = N_Pagamento1.Text
                .Fields("idsede").Value = Identificasede.Id_SedeGlobale
                .Fields("IdSedeCompetenza").Value = VariabiliComuni.C_SedeCompetenza
                .Fields("IdSedeAmm").Value = C_SedeAmm
                .Fields("NumeroTransazioneTemp").Value = ""
                .Fields("dataTransazione").Value = DataAcquisti.Text
                .Fields("datafattura").Value = DataAcquisti.Text
                .Fields("DataReport").Value = DataReport.Text
                .Fields("idconto").Value = C_Conto
                .Fields("IdGruppo").Value = Funzioni_base.Conto_Collegato(.Fields("idconto").Value)
                If ValutaIdeale.F_UsaBadge(.Fields("idconto").Value) = True Then
                    .Fields("Badge").Value = VariabiliComuni.N_Badge
                End If
                .Fields("idContatto").Value = C_Contatto
                .Fields("IdValuta").Value = C_Valuta
                If C_Valuta > 1001 Then
                    If Acconti1.Text > 0 Then
                        .Fields("ImportoDepositi").Value = Acconti1.Text
                        .Fields("eurodepositi").Value = CambiUtilizza.Cambio(DataCombo4.Text, Acconti1.Text + 0, DataReport.Text)
                        .Fields("ImportoPrelievi").Value = 0
                        .Fields("europrelievi").Value = 0
                    Else

                        .Fields("eurodepositi").Value = 0
                        .Fields("ImportoDepositi").Value = 0
                        .Fields("europrelievi").Value = CambiUtilizza.Cambio(DataCombo4.Text, Acconti1.Text + 0, DataReport.Text) * -1
                        .Fields("ImportoPrelievi").Value = (Acconti1.Text + 0) * -1
                    End If

                Else

                    If Acconti1.Text > 0 Then
                        .Fields("eurodepositi").Value = (Acconti1.Text)
                        .Fields("europrelievi").Value = 0
                        .Fields("ImportoPrelievi").Value = 0
                        .Fields("ImportoDepositi").Value = 0
                    Else
                        .Fields("ImportoDepositi").Value = 0
                        .Fields("ImportoPrelievi").Value = 0
                        .Fields("eurodepositi").Value = 0
                        .Fields("europrelievi").Value = (Acconti1.Text + 0) * -1
                    End If
                End If

                If Len("Pag. " & CampoDes.Text) < 61 Then
                    .Fields("Description").Value = "Pag. " & CampoDes.Text
                Else
                    .Fields("Description").Value = Mid("Pag. " & CampoDes.Text, 1, 60)
                End If
                .Fields("Ref_Nr").Value = Ref_Nr.Text
                .Fields("idprogetto").Value = Cd_Progetto
                .Fields("Spunta").Value = 0
                .Fields("Correzione").Value = 0
                .Fields("Definito").Value = 0
                .Fields("IdProgettoAdmin").Value = 0
                .Fields("idprogettorendiconto").Value = Cd_Progetto

                .Fields("IDContoCp").Value = C_ContoCp1
                .Fields("IDContattoCp").Value = 0

                .Update()
                .Close()

            End With

        End If

    End Sub

    Private Sub Acconti_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Acconti.Enter
        ' Selects all text on entry, so typing replaces the old amount instead of appending to it.
        With Acconti : .Select(0, Len(.Text)) : End With
    End Sub

    Private Sub Acconti_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Acconti.KeyPress
        ' Only Enter (code 13) triggers formatting; other keys pass through unchanged.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If (KeyAscii = 13) Then
            If IsNumeric(Acconti.Text) Then
                ' The amount goes through ControllaVirgola before formatting; the result is shown
                ' with two decimals. Non-numeric text becomes 0 with two decimals.
                ImportoConVirgola = (Acconti.Text)
                ErrorHandling.ControllaVirgola(ImportoConVirgola)
                Acconti.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Acconti.Text = FormatNumber(0, 2)
            End If
            ' Totals are recalculated after every confirmed amount, then focus jumps to the save
            ' button.
            Totale_Acquisti()
            Command2.Focus()
        End If

        ' The key is written back. Handled is set only for code 0, which would suppress the key.
        eventArgs.KeyChar = Chr(KeyAscii)
        If (KeyAscii = 0) Then eventArgs.Handled = True
    End Sub


    Private Sub Acconti1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Acconti1.Enter
        With Acconti1 : .Select(0, Len(.Text)) : End With
    End Sub

    Private Sub Acconti1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Acconti1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If (KeyAscii = 13) Then
            If IsNumeric((Acconti1.Text)) Then

                ImportoConVirgola = (Acconti1.Text)
                ErrorHandling.ControllaVirgola(ImportoConVirgola)

                Acconti1.Text = FormatNumber(ImportoConVirgola, 2)


            Else
                Acconti1.Text = FormatNumber(0, 2)
            End If
            Totale_Acquisti()
            ' After the second amount, focus moves to the VAT combo instead of the save button.
            DCBItemVat.Focus()
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If (KeyAscii = 0) Then eventArgs.Handled = True
    End Sub


    Private Sub Acconti2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Acconti2.Enter
        With Acconti2 : .Select(0, Len(.Text)) : End With
    End Sub

    Private Sub Acconti2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Acconti2.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If (KeyAscii = 13) Then
            If IsNumeric((Acconti2.Text)) Then

                ImportoConVirgola = (Acconti2.Text)
                ErrorHandling.ControllaVirgola(ImportoConVirgola)

                Acconti2.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Acconti2.Text = FormatNumber(0, 2)
            End If
            Totale_Acquisti()
            ' After the third amount, focus moves to DCBItemB.
            DCBItemB.Focus()
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If (KeyAscii = 0) Then eventArgs.Handled = True
    End Sub

    ''' <summary>
    ''' Prints the receipt. Print data is built only when an Id_Acquisto exists, but the Access
    ''' report "dbo_StampaRicevuta" is opened in every case.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Me.Cursor = Cursors.AppStarting

        If Not IsNothing.IsNt(VariabiliComuni.Id_Acquisto) Then
            StampeBilanci1_14.CreaStampa((VariabiliComuni.Id_Acquisto))
        End If

        GestioneAccess.AccessReport(VariabiliComuni.Percorso_db, "dbo_StampaRicevuta", 2)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Save handler. Each check below shows a message, focuses the field at fault and leaves the
    ''' method, so the save steps run only when every check passes.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        Dim wData As Date
        Dim wCd_conto As Double

        Me.Cursor = Cursors.AppStarting
        Errore_Dati = False
        ' This check sets Errore_Dati and, like the next ones, leaves the method.
        If Not IsNothing.IsNt((Acconti.Text)) And IsNothing.IsNt(C_contoCp) Then
            MsgBox(ModuleTraduzioni.S_MancaConto())
            Errore_Dati = True
            Me.Cursor = Cursors.Default
            DCBItemB.Focus()
            Exit Sub
        End If


        ' A second amount without its own counter account is rejected, and so is a third amount at
        ' 287.
        If Not IsNothing.IsNt((Acconti1.Text)) And IsNothing.IsNt(C_ContoCp1) Then
            MsgBox(ModuleTraduzioni.S_MancaConto())
            Errore_Dati = True
            Me.Cursor = Cursors.Default
            DCBItemTax.Focus()
            Exit Sub
        End If


        If Not IsNothing.IsNt((Acconti2.Text)) And IsNothing.IsNt(C_contoCp2) Then
            MsgBox(ModuleTraduzioni.S_MancaConto())
            Errore_Dati = True
            Me.Cursor = Cursors.Default
            DCBItemTax.Focus()
            Exit Sub
        End If

        If Not IsDate(DataAcquisti.Text) Or IsNothing.IsNt(DataAcquisti.Text) Then
            MsgBox(ModuleTraduzioni.S_WrongDate())
            DataAcquisti.Focus()
            Errore_Dati = True
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        If Not IsDate((DataReport.Text)) Or IsNothing.IsNt(DataReport.Text) Then
            MsgBox(ModuleTraduzioni.S_WrongDate())
            DataReport.Focus()
            Errore_Dati = True
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        If IsNothing.IsNt(Cd_Progetto) Then
            MsgBox(ModuleTraduzioni.S_MancaProgetto())
            DCProgetto.Focus()
            Errore_Dati = True
            Exit Sub
        End If

        If IsNothing.IsNt(Cd_conto) Then
            MsgBox(ModuleTraduzioni.S_MancaConto())
            DCBItemBLine.Focus()
            Errore_Dati = True
            Exit Sub
        End If


        ' Looks up the project tied to the chosen account.
        wCd_conto = Funzioni_base.Progetto_Collegato(Cd_conto)

        ' An account with a linked project, other than 10000001, must belong to the selected
        ' project; otherwise it is rejected as a missing account.
        If Not IsNothing.IsNt(wCd_conto) And wCd_conto <> 10000001 Then
            If wCd_conto <> Cd_Progetto Then
                MsgBox(ModuleTraduzioni.S_MancaConto())
                DCBItemBLine.Focus()
                Errore_Dati = True
                Exit Sub
            End If
        End If


        If IsNothing.IsNt(C_Valuta) Then
            MsgBox(ModuleTraduzioni.S_MancaValuta())
            DataCombo4.Focus()
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        ' The euro amount must be present and numeric before saving.
        If IsNothing.IsNt((Eurodepositi.Text)) Or Not IsNumeric((Eurodepositi.Text)) Then
            MsgBox(ModuleTraduzioni.S_NonCompleto())
            Eurodepositi.Focus()
            Me.Cursor = Cursors.Default
            Exit Sub
        End If


        If IsNothing.IsNt(C_Contatto) Then
            MsgBox(ModuleTraduzioni.S_NonCompleto())
            DataCombo1.Focus()
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        If IsNothing.IsNt(VariabiliComuni.C_SedeCompetenza) Then
            MsgBox(ModuleTraduzioni.S_MancaSede())
            DCSede.Focus()
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        If IsNothing.IsNt(Cd_conto) Then
            MsgBox(ModuleTraduzioni.S_MancaConto())
            DCBItemBLine.Focus()
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        If IsNothing.IsNt((CampoDes.Text)) Then
            MsgBox(ModuleTraduzioni.S_NonCompleto())
            CampoDes.Focus()
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        If Not IsDate(DataAcquisti.Text) Or IsNothing.IsNt(DataAcquisti.Text) Then
            MsgBox(ModuleTraduzioni.S_WrongDate())
            DataAcquisti.Focus()
            Errore_Dati = True
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        If Not IsDate((DataReport.Text)) Or IsNothing.IsNt(DataReport.Text) Then
            MsgBox(ModuleTraduzioni.S_WrongDate())
            DataReport.Focus()
            Errore_Dati = True
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        ' This implicit conversion relies on the IsDate checks just above to guarantee that the
        ' text parses.
        wData = (DataAcquisti.Text)
        ' Checks the purchase date against the project with sede 0, whereas DataAcquisti_KeyPress
        ' passes C_SedeCompetenza.
        If Not Funzioni_datadefinitiva.ControllaDate(wData, (DataAcquisti.Text), Cd_Progetto, 0) Then

            MsgBox(ModuleTraduzioni.S_WrongDate(), MsgBoxStyle.Critical)
            DataAcquisti.Focus()
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        If Not IsNothing.IsNt((C_Contatto)) Then

            VariabiliComuni.Variabile_passaggio = C_Contatto
            ' The account is re-read from the chosen contact, passed in through
            ' VariabiliComuni.Variabile_passaggio, and overrides any earlier C_Conto. Both the
            ' purchase and the payment rows use this value.
            C_Conto = Funzioni_leggi_conto_fornitori.IdContoRiLeggi(VariabiliComuni.Variabile_passaggio)

        End If

        ' Both error flags are cleared right before Registra, so any True value seen later comes
        ' from the calls made after this point.
        ApriDbSede.Errore = False

        Errore_Dati = False

        Registra()

        Me.Cursor = Cursors.Default

        ' A database error in Registra stops the sequence before any purchase line or print data
        ' is written.
        If ApriDbSede.Errore = True Then Exit Sub

        SalvaRigaAcquisto()
        StampeBilanci1_14.CreaStampa((VariabiliComuni.Id_Acquisto))

        ' Closes the shared recordset before SalvaRigaPagamento reopens it.
        ModuliUniversali.Close_rrcd()

        ' Errore_Dati is reset to False right before Registra; if it is True here, the success
        ' message and the payment rows are skipped.
        If Errore_Dati = True Then Exit Sub

        MsgBox(ModuleTraduzioni.S_RegistraOk())

        ' Payment rows are written after the success message and before the form is reset, while
        ' the amounts, dates and accounts are still on the form.
        If Not IsNothing.IsNt((Acconti.Text)) Or Not IsNothing.IsNt(Acconti1.Text) Then SalvaRigaPagamento()

        ' Without a purchase id the form is left as it is, keeping the user's input.
        If IsNothing.IsNt(VariabiliComuni.Id_Acquisto) Then Exit Sub
        ModuliUniversali.Close_rrcd()

        ' The transaction number is kept in a global before the form is cleared.
        VariabiliComuni.N_transizione = NumeroTransazione.Text

        Azzera()
        DataCombo1.Enabled = True
        DataCombo1.Focus()
        DataCombo1.Text = "Seleziona"
        DCProgetto.Text = "Seleziona"
        ModuliUniversali.Close_rrcd()

    End Sub

    ''' <summary>
    ''' Closes the shared recordset before closing the form, so no open cursor outlives it.
    ''' </summary>
    Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
        ModuliUniversali.Close_rrcd()
        Me.Close()
    End Sub


    Private Sub DataAcquisti_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataAcquisti.Enter
        With DataAcquisti : .Select(0, Len(.Text)) : End With
    End Sub

    ''' <summary>
    ''' On Enter, the purchase date is checked only after a contact is chosen; without one, focus
    ''' returns to the contact combo.
    ''' </summary>
    Private Sub DataAcquisti_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataAcquisti.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim General As Boolean
        If (KeyAscii = 13) Then
            If IsNothing.IsNt(C_Contatto) Then
                Risposta = MsgBox(ModuleTraduzioni.S_NonCompleto(), MsgBoxStyle.Critical)
                DataCombo1.Focus()
            ElseIf Not IsNothing.IsNt((DataAcquisti.Text)) Then
                Dim DataFormattata As String = DataAcquisti.Text
                ' Formatta_data rewrites DataFormattata and sets General; the code reads both
                ' afterwards and writes the text back only when General is True.
                Formatta_data(DataFormattata, General)
                If General = False Then
                    With DataAcquisti : .Select(0, Len(.Text)) : End With
                    DataAcquisti.Focus()
                Else
                    DataAcquisti.Text = DataFormattata

                    ' A date rejected by DataDefinitivaLeggi is refused before the project and
                    ' sede check below is run.
                    If Not Funzioni_datadefinitiva.DataDefinitivaLeggi(CDate(DataAcquisti.Text)) Then
                        MsgBox(ModuleTraduzioni.S_WrongDate())
                        DataAcquisti.Focus()
                    Else


                        If Not Funzioni_datadefinitiva.ControllaDate((DataAcquisti.Text), (DataAcquisti.Text), Cd_Progetto, VariabiliComuni.C_SedeCompetenza) Then
                            MsgBox(ModuleTraduzioni.S_WrongDate(), MsgBoxStyle.Critical)
                            DataAcquisti.Focus()
                        Else
                            ' An accepted date reveals the two frames and enables the report date.
                            ' The chain of Focus calls ends on DataReport, which is where the
                            ' cursor lands.
                            Frame1.Visible = True
                            Frame3.Visible = True

                            DataReport.Enabled = True
                            DataReport.Focus()
                            DataAcquisti.Enabled = True
                            DataAcquisti.Focus()
                            DataReport.Focus()
                        End If
                    End If
                End If
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If (KeyAscii = 0) Then eventArgs.Handled = True
    End Sub

    ''' <summary>
    ''' The report date is enabled whenever the purchase date field loses focus, whether or not the
    ''' date was validated.
    ''' </summary>
    Private Sub DataAcquisti_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataAcquisti.Leave

        DataReport.Enabled = True
    End Sub
End Class
