' Drives a data-entry form that writes double-entry rows into a per-machine table named
' "InserimentoProgetto" plus the cleaned PC name, and shows filtered results and cash and bank
' balances. On load it fills the combos, resets the shared selection state and creates or extends
' that table. Key handlers then walk focus from field to field: DataFattura, then DCBItem or
' Description, then Ref_nr, then DataCombo4. SalvaRiga either adds a row or rewrites the row whose
' id is in N_riga, using Cambio for the euro value of foreign amounts. Each filter checkbox change
' and the DescriptionF field go through LeggiTabella to refresh the balance and the layout.
Partial Friend Class I_partita_doppiaAmantiXls
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checking it clears all the other filter boxes; see its CheckStateChanged handler.
    ''' </summary>
    Public WithEvents Check6 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Hidden until the load finds that UsaSedeAmm is enabled, and then shown together with
    ''' ComboSedeAmm.
    ''' </summary>
    Public WithEvents Label14 As System.Windows.Forms.Label

    ''' <summary>
    ''' An empty invoice date is prefilled from the transaction date and the whole text is selected,
    ''' so typing replaces it rather than appending.
    ''' </summary>
    Private Sub DataFattura_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFattura.Enter
        If IsNt(DataFattura) Then
            DataFattura.Text = Data.Text
        End If
        With DataFattura
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

    Private Sub DataFattura_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFattura.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Only Enter with some text present acts here; Enter on an empty field does nothing and
        ' focus stays put.
        If KeyAscii = 13 Then
            If Not IsNt(DataFattura.Text) Then
                Val_Data = DataFattura.Text
                ' The result is read from valida after this call: False reselects the text and
                ' keeps focus here so the user retypes, otherwise the field takes the reformatted
                ' Val_Data.
                Formatta_data(Val_Data, valida)
                If valida = False Then
                    DataFattura.SelectionStart = 0
                    DataFattura.SelectionLength = Len(DataFattura.Text)
                    DataFattura.Focus()
                    Exit Sub
                Else
                    DataFattura.Text = Val_Data
                End If
                ' The first valid date unlocks DCBItem and moves there; once it is enabled, later
                ' dates jump straight to Description.
                If DCBItem.Enabled = False Then
                    DCBItem.Enabled = True
                    DCBItem.Focus()
                Else
                    Description.Focus()
                End If
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub DescriptionF_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DescriptionF.Enter
        With DescriptionF
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

    Private Sub DescriptionF_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DescriptionF.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter or Tab refreshes the balance and layout before moving on to StartDate.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            LeggiTabella()
            StartDate.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub


    Private Sub Description_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Description.Enter
        ' A description cannot be typed before a project is chosen; focus is sent back to the
        ' project combo while C_Progetto is empty.
        If IsNt(C_Progetto) Then
            DcProgetto.Focus()
        Else
            With Description
                .SelectionStart = 0
                .SelectionLength = Len(.Text)
            End With
        End If
    End Sub

    Private Sub Description_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Description.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter or Tab continues the entry chain to the reference number.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            Ref_nr.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Writes the form's current entry: when N_riga is empty a new row is added with the
    ''' transaction number and site, otherwise the row with that idtransazione is reopened and every
    ''' field is overwritten.
    ''' </summary>
    Private Sub SalvaRiga()
        NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)
        If IsNt(N_riga) Then

            On Error GoTo Errore_Form_record
            rrcd1.Open(NomeTabella, cn, 1, 3)
            rrcd1.AddNew()
            rrcd1.Fields("numerotransazione").Value = Nr_Record.Text
            rrcd1.Fields("idsede").Value = Id_SedeGlobale
        Else
            sql = "select * from " & NomeTabella & " where idtransazione = " & N_riga
            rrcd1.Open(sql, cn, 1, 3)
            rrcd1.MoveFirst()
        End If
        With rrcd1
            .Fields("idsedeamm").Value = C_SedeAmm
            .Fields("idsedecompetenza").Value = C_Sede
            .Fields("NumeroTransazioneTemp").Value = ""
            .Fields("dataTransazione").Value = Data.Text
            .Fields("datareport").Value = Data_report.Text
            If Not IsNt(DataFattura.Text) Then
                .Fields("DataFattura").Value = DataFattura.Text
            End If
            .Fields("idconto").Value = C_Conto
            .Fields("idprogettoadmin").Value = 0
            .Fields("idContatto").Value = C_fornitore
            ' For badge accounts the badge number is stored and the contact id is forced to 0, so
            ' a row carries either a badge or a contact, never both; the counterpart account
            ' follows the same rule further down.
            If F_UsaBadge(.Fields("idconto").Value) Then
                .Fields("Badge").Value = N_Badge
                .Fields("idContatto").Value = 0
            End If
            .Fields("IdValuta").Value = C_valuta
            '''''''''''''''''''''''''''''''''''''''''''''''''''
            If C_valuta > 1001 Then
                If Account.Text > 0 Then
                    .Fields("importodepositi").Value = Account.Text
                    .Fields("eurodepositi").Value = Cambio()
                    .Fields("importoprelievi").Value = 0
                    .Fields("europrelievi").Value = 0

                Else ' dare la partita è in negativo
                    ' Account is negative here, so Cambio is negative too and both are negated.
                    ' For example, Account "-40" stores importoprelievi 40 and europrelievi as the
                    ' positive converted value.
                    .Fields("europrelievi").Value = Cambio() * -1
                    .Fields("importoprelievi").Value = CDbl(Account.Text + 0) * -1
                    .Fields("eurodepositi").Value = 0
                    .Fields("importodepositi").Value = 0
                End If
            Else
                If Account.Text > 0 Then
                    .Fields("eurodepositi").Value = Account.Text
                    .Fields("europrelievi").Value = 0
                    .Fields("importoprelievi").Value = 0
                    .Fields("importodepositi").Value = 0

                Else ' dare la partita è in negativo
                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = 0
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = CDbl(Account.Text + 0) * -1
                End If
            End If
            .Fields("Description").Value = Description.Text
            .Fields("ref_nr").Value = Ref_nr.Text
            .Fields("idprogetto").Value = C_Progetto
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("definito").Value = 0
            .Fields("idprogettorendiconto").Value = C_Progetto
            ' The group is derived from the account just stored, not taken from a form field.
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
            .Fields("idcontocp").Value = C_contoCp
            .Fields("IDContattoCp").Value = C_fornitoreCp
            If F_UsaBadge(.Fields("idcontocp").Value) Then
                .Fields("badgecp").Value = N_BadgeCp
                .Fields("IDContattoCp").Value = 0
            End If
            .Update()
            ' Errors are ignored from here on. For an added row, MoveLast on the whole-table
            ' recordset is relied on to reach the row just inserted so that its generated id can
            ' be kept for printing.
            On Error Resume Next
            .MoveLast()
            N_rigaStampa = .Fields("idtransazione").Value
            .Close()
        End With
        ' Balances are recomputed after every save so the labels include the new row.
        Saldo_Cassa1.Text = Saldo_Cassa()
        Saldo_Banca1.Text = Saldo_Banca()

        Exit Sub
' Shows the error and then drops into cleanup, where CancelUpdate and Close run under Resume Next
' so they cannot fail again when no edit is pending or the recordset is already closed.
Errore_Form_record:
        MsgBox(Err.Description)
        Resume Esci_SalvaRiga
Esci_SalvaRiga:
        On Error Resume Next
        rrcd1.CancelUpdate()
        rrcd1.Close()
    End Sub
    ''' <summary>
    ''' Converts the amount in Account to euro using the rate valid on the report date for the
    ''' currency in DataCombo4; it returns 0 when the date is missing or invalid, when no currency
    ''' is chosen, or when no rate row matches.
    ''' </summary>
    Private Function Cambio() As Decimal
        Dim ValoreVariabile As Decimal
        ValoreVariabile = 0
        If Not IsDate(Data_report.Text) Or IsNt(Data_report) Then Return ValoreVariabile
        If IsNt(DataCombo4.Text) Then Return ValoreVariabile
        Dim ValoreData As Date
        ValoreData = DateSerial(Year(Data_report.Text), Month(Data_report.Text), Day(Data_report.Text))

        sql = " select * FROM "
        ' F_UsaUic chooses which rate table is read; both are queried with the same columns.
        If F_UsaUic() Then
            sql = sql & vbCrLf & " CambiUIC  "
        Else
            sql = sql & vbCrLf & " CambiInfoEuro  "
        End If
        sql = sql & vbCrLf & " where ("
        ' "< or =" on inizio and "> or =" on fine make the date range inclusive at both ends, so a
        ' rate that starts or ends on the report date still matches.
        sql = sql & vbCrLf & " (inizio <" & StringaData(ValoreData)
        sql = sql & vbCrLf & " or inizio = " & StringaData(ValoreData) & ")"
        sql = sql & vbCrLf & " and  "
        sql = sql & vbCrLf & " (fine >" & StringaData(ValoreData)
        sql = sql & vbCrLf & " or fine = " & StringaData(ValoreData) & ")"
        sql = sql & vbCrLf & ") AND "
        sql = sql & vbCrLf & " ("
        ' Single quotes in the currency code are doubled so the text stays a valid SQL literal.
        sql = sql & vbCrLf & " isovaluta = '" & Replace(DataCombo4.Text, "'", "''")
        sql = sql & "' )"

        rrcd30.Open(sql, cn, 1, 2)
        On Error Resume Next
        Dim Math_round As Double
        If rrcd30.EOF Or rrcd30.BOF Then
            ValoreVariabile = 0
        Else
            If Not IsNt(rrcd30.Fields("Tasso").Value) Then
                ' The rate is scaled to an integer at six decimals, and the division below
                ' multiplies back by the same factor. Example: Account 100 with Tasso 1.25 gives
                ' Math_round 1250000, and 100 / 1250000 * 1000000 = 80.00 after rounding to two
                ' places.
                Math_round = Math.Round(rrcd30.Fields("Tasso").Value * 1000000)
            End If
            If IsNt(Math_round) Then
                ValoreVariabile = 0
            Else
                ValoreVariabile = Math.Round(CDbl(Account.Text + 0) / Math_round * 1000000, 2)
            End If
        End If
        rrcd30.Close()
        Return ValoreVariabile
    End Function

    ''' <summary>
    ''' Each step has its own Resume Next, so a failure in the balance refresh still lets the resize
    ''' run.
    ''' </summary>
    Private Sub LeggiTabella()

        On Error Resume Next
        Saldo_BancaF()

        On Error Resume Next
        Ridimensiona()

    End Sub

    ''' <summary>
    ''' Startup order matters: translation and combo loading come first, then the shared selection
    ''' ids are reset to 0, the per-PC table is made ready, and only then are the grid, filters and
    ''' accounts loaded.
    ''' </summary>
    Private Sub I_partita_doppiaAmantiXls_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load


        TraduciFormi_partita_doppiaAmantiXls()

        CaricaCBProject(DcProgetto, True)
        CaricaCBProject(DcProgettoF, True)

        CaricaCBContatti(DataCombo1)
        CaricaCBContatti(DataCombo2)
        CaricaCBContatti(DataCombo6)

        CaricaCBSedi(ComboSede)
        CaricaCBSedi(ComboSedeAmm)
        CaricaCBSedi(DcSedeF)

        CaricaCBValuteLoco(DataCombo4, Id_SedeGlobale)
        CaricaCBValute(DataCombo3)
        Cursor = Cursors.WaitCursor

        Id_Progetto = 0
        C_Progetto = 0
        C_SedeAmm = Id_SedeGlobale
        C_fornitore = 0
        N_transizione = 0
        Sede_Passaggio = 0

        Nr_Record.Text = 0
        C_SedeAmm = Id_SedeGlobale
        DataCombo1.Visible = False
        DataCombo2.Visible = False
        Label15.Visible = False

        DataCombo1.Text = ""
        DataCombo2.Text = ""
        DataCombo4.Text = ""
        C_fornitore = 0
        C_fornitoreCp = 0
        Cursor = Cursors.Default

        Cursor = Cursors.AppStarting
        If UsaSedeAmm() Then
            ComboSedeAmm.Enabled = True
            ComboSedeAmm.Visible = True
            Label14.Visible = True
        End If

        NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)

        ' Each PC works in its own table, which is created on first use with the site id as the
        ' default for IdSedeAmm.
        If Not VerificaEsisteTabella(NomeTabella) Then

            sql = "CREATE TABLE [" & NomeTabella & "] ("
            sql = sql & vbCrLf & "  [IDTransazione] [int] IDENTITY (1, 1) NOT NULL ,"
            sql = sql & vbCrLf & "  [NumeroTransazioneTemp] [nvarchar] (50)  NULL ,"
            sql = sql & vbCrLf & "  [NumeroTransazione] [int] NULL ,"
            sql = sql & vbCrLf & "  [DataTransazione] [datetime] NULL ,"
            sql = sql & vbCrLf & "  [IDConto] [int] NULL ,"
            sql = sql & vbCrLf & "  [IDContatto] [int] NULL ,"
            sql = sql & vbCrLf & "  [IdValuta] [int] NULL ,"
            sql = sql & vbCrLf & "  [ImportoDepositi] [money] NULL ,"
            sql = sql & vbCrLf & "  [ImportoPrelievi] [money] NULL ,"
            sql = sql & vbCrLf & "  [Description] [nvarchar] (60)  NULL ,"
            sql = sql & vbCrLf & "  [Ref_Nr] [nvarchar] (50)  NULL ,"
            sql = sql & vbCrLf & "  [EuroDepositi] [money] NULL ,"
            sql = sql & vbCrLf & "  [EuroPrelievi] [money] NULL ,"
            sql = sql & vbCrLf & "  [IdProgetto] [int] NULL ,"
            sql = sql & vbCrLf & "  [DataReport] [datetime] NULL ,"
            sql = sql & vbCrLf & "  [Spunta] [smallint] NULL ,"
            sql = sql & vbCrLf & "  [Correzione] [smallint] NULL ,"
            sql = sql & vbCrLf & "  [Definito] [smallint] NULL ,"
            sql = sql & vbCrLf & "  [IdSede] [int] NULL ,"
            sql = sql & vbCrLf & "  [IdProgettoAdmin] [int] NULL ,"
            sql = sql & vbCrLf & "  [idprogettorendiconto] [int] NULL ,"
            sql = sql & vbCrLf & "  [idgruppo] [int] NULL ,"
            sql = sql & vbCrLf & "  [IDContoCp] [int] NULL ,"
            sql = sql & vbCrLf & "  [IDContattoCp] [int] NULL ,"
            sql = sql & vbCrLf & "  [NumeroFattura] [int] NULL ,"
            sql = sql & vbCrLf & "  [NumeroFatturaAcquisto] [nvarchar] (15)  NULL ,"
            sql = sql & vbCrLf & "  [DataFattura] [datetime] NULL ,"
            sql = sql & vbCrLf & "  [IdSedeCompetenza] [int] NULL"
            sql = sql & vbCrLf & ",  [idsedelocale] [int] NULL"
            sql = sql & vbCrLf & ",  [IdSedeAmm] [int] not NULL default " & Id_SedeGlobale
            sql = sql & vbCrLf & ", [Badge] nvarchar(20) NULL"
            sql = sql & vbCrLf & ") "
            EseguiSqlComm(sql)
            Cursor = Cursors.Default
        End If
        ' These ALTERs add columns that older tables may lack. Where a column already exists the
        ' statement fails and Resume Next skips it, so running them on every load is harmless;
        ' BadgeCp is the only one that CREATE itself does not include.
        On Error Resume Next
        sql = "alter TABLE [" & NomeTabella & "] add "
        sql = sql & vbCrLf & "   [idsedelocale] [int] NULL"
        EseguiSqlComm(sql)

        sql = "alter TABLE [" & NomeTabella & "] add "
        sql = sql & vbCrLf & "   [IdSedeAmm] [int] NULL"
        EseguiSqlComm(sql)

        sql = "alter TABLE [" & NomeTabella & "] add "
        sql = sql & vbCrLf & "   [Badge] nvarchar(20) NULL"
        EseguiSqlComm(sql)

        sql = "alter TABLE [" & NomeTabella & "] add "
        sql = sql & vbCrLf & "   [BadgeCp] nvarchar(20) NULL"
        EseguiSqlComm(sql)


        LeggiTabella()
        Cursor = Cursors.Default
        N_transizione = 0
        Sede_Passaggio = 0
        N_riga = 0
        CaricaFiltri()
        Carica_Conti()
        Ridimensiona()
        ' The starting width is stored only once, the first time it is still empty, so later loads
        ' keep the original value for resizing.
        If IsNt(largoInizio) Then largoInizio = Width


    End Sub

    ''' <summary>
    ''' Closes the badge picker and returns to the previous form, ignoring errors if either is
    ''' already gone.
    ''' </summary>
    Private Sub I_partita_doppiaAmantiXls_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next

        Scegli_Badge.Close()
        Back_Form()

    End Sub

    ''' <summary>
    ''' Each of these filter boxes simply reloads the view on change.
    ''' </summary>
    Private Sub Check1_CheckStateChanged(sender As Object, e As System.EventArgs) Handles Check1.CheckStateChanged
        LeggiTabella()
    End Sub

    Private Sub Check2_CheckStateChanged(sender As Object, e As System.EventArgs) Handles Check2.CheckStateChanged
        LeggiTabella()
    End Sub

    Private Sub Check3_CheckStateChanged(sender As Object, e As System.EventArgs) Handles Check3.CheckStateChanged
        LeggiTabella()
    End Sub

    Private Sub Check4_CheckStateChanged(sender As Object, e As System.EventArgs) Handles Check4.CheckStateChanged
        LeggiTabella()
    End Sub

    Private Sub Check5_CheckStateChanged(sender As Object, e As System.EventArgs) Handles Check5.CheckStateChanged
        LeggiTabella()
    End Sub

    Private Sub Check7_CheckStateChanged(sender As Object, e As System.EventArgs) Handles Check7.CheckStateChanged
        LeggiTabella()
    End Sub

    ''' <summary>
    ''' Clears every filter box. Each box that changes state raises its own CheckStateChanged, so
    ''' boxes wired to LeggiTabella trigger a refresh as they are cleared.
    ''' </summary>
    Private Sub Check6_CheckStateChanged(sender As Object, e As System.EventArgs) Handles Check6.CheckStateChanged
        If Not IsNt(Check1.CheckState) Then
            Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        If Not IsNt(Check2.CheckState) Then
            Check2.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        If Not IsNt(Check3.CheckState) Then
            Check3.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        If Not IsNt(Check4.CheckState) Then
            Check4.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        If Not IsNt(Check5.CheckState) Then
            Check5.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        If Not IsNt(Check7.CheckState) Then
            Check7.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        If Not IsNt(Check8.CheckState) Then
            Check8.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        If Not IsNt(Check9.CheckState) Then
            Check9.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        If Not IsNt(Check10.CheckState) Then
            Check10.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        ' Unchecking Check6 raises this same handler again before Exit Sub runs, so whatever
        ' follows is left to that nested call.
        If Not IsNt(Check6.CheckState) Then
            Check6.CheckState = System.Windows.Forms.CheckState.Unchecked
            Exit Sub
        End If
        If Not IsNt(Check11.CheckState) Then
            Check11.CheckState = System.Windows.Forms.CheckState.Unchecked
            Exit Sub
        End If

        LeggiTabella()
    End Sub

    Private Sub ref_nr_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Ref_nr.Enter

        With Ref_nr
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

    Private Sub ref_nr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Ref_nr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Enter or Tab moves on to the currency combo, the next step in the entry chain.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            DataCombo4.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub


    ''' <summary>
    ''' Renames DataGrid2 headers for the client language, and only when IsLd reports the form as
    ''' loaded. Columns are addressed by index, so reordering the grid's columns would put the
    ''' labels on the wrong ones; Resume Next hides any index that does not exist.
    ''' </summary>
    Private Sub TraduciFormDataGrid_i_partita_doppiaAmantiXls()
        On Error Resume Next
        If IsLd("i_partita_doppiaAmantiXls") Then

            Select Case Id_LinguaClient
                Case "EN"

                    DataGrid2.Columns(13).HeaderText = "Project"
                    DataGrid2.Columns(14).HeaderText = "C/Account"
                    DataGrid2.Columns(15).HeaderText = "Deb/Creditor"
                    DataGrid2.Columns(5).HeaderText = "Account"
                    DataGrid2.Columns(6).HeaderText = "Deb/Creditor"
                    DataGrid2.Columns(8).HeaderText = "Currency"
                Case "ES"

                    DataGrid2.Columns(13).HeaderText = "Proyecto"
                    DataGrid2.Columns(14).HeaderText = "C/Cuenta"
                    DataGrid2.Columns(15).HeaderText = "Deu/Acreedore"
                    DataGrid2.Columns(5).HeaderText = "Cuenta"
                    DataGrid2.Columns(6).HeaderText = "Deu/Acreedore"
                    DataGrid2.Columns(8).HeaderText = "Moneda"
                Case "PO"

                    DataGrid2.Columns(13).HeaderText = "Projeto"
                    DataGrid2.Columns(14).HeaderText = "C/Jogo"
                    DataGrid2.Columns(15).HeaderText = "Cre/Devedores"
                    DataGrid2.Columns(5).HeaderText = "Conta"
                    DataGrid2.Columns(6).HeaderText = "Cre/Devedores"
                    DataGrid2.Columns(8).HeaderText = "Moeda"
                Case "FR"

                    DataGrid2.Columns(13).HeaderText = "Projet"
                    DataGrid2.Columns(14).HeaderText = "C/Conte"
                    DataGrid2.Columns(15).HeaderText = "Déb/Créanciers"
                    DataGrid2.Columns(5).HeaderText = "Compte"
                    DataGrid2.Columns(6).HeaderText = "Déb/Créanciers"
                    DataGrid2.Columns(8).HeaderText = "Monnaie"
                ' Only this default branch labels columns 9 to 12; the other languages leave those
                ' headers as they are.
                Case Else

                    DataGrid2.Columns(10).HeaderText = "-"
                    DataGrid2.Columns(11).HeaderText = "+ €"
                    DataGrid2.Columns(12).HeaderText = "- €"
                    DataGrid2.Columns(13).HeaderText = "Progetto"
                    DataGrid2.Columns(14).HeaderText = "C/Partita"
                    DataGrid2.Columns(15).HeaderText = "Anagrafica"
                    DataGrid2.Columns(5).HeaderText = "Conto"
                    DataGrid2.Columns(6).HeaderText = "Anagrafica"
                    DataGrid2.Columns(8).HeaderText = "Valuta"
                    DataGrid2.Columns(9).HeaderText = "+"


            End Select
        End If

    End Sub

End Class
