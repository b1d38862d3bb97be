' Records a staff advance as a double-entry transfer between two accounts. The date, project,
' offices, account, description, currency and amount are entered in order; Enter or Tab moves
' focus to the next field, and each pick is stored in a form-level field. Command1_Click checks
' the inputs and calls Aggiorna_Lgg. That routine writes a withdrawal row on the account chosen in
' DCBItem and a deposit row on the advance account, both under one transaction number held in iii,
' then calls SalvaRiga to copy the movement into a per-PC work table. Cambio converts the amount
' to euro from a dated rate table. Aggiorna_Lgg reports failure only through the shared Errore
' flag, which Command1_Click resets before the call and checks afterwards.
Option Strict Off
Option Explicit On

Imports System.Drawing.Color
Friend Class I_AnticipoExp
    Inherits System.Windows.Forms.Form
    Dim C_Progetto As Double
    ''' <summary>
    ''' Project id picked in DcProgettoL, and 0 when none is picked. Ids above 10000001 make the
    ''' offices follow the project through Sede_progetto and turn on the open-date check for that
    ''' project.
    ''' </summary>
    Dim C_ProgettoRendiconto As Double
    ''' <summary>
    ''' Filled with the global office id in DcProgettoL_Leave when it is empty.
    ''' </summary>
    Dim C_sede_1 As Double
    ''' <summary>
    ''' Office of competence, written to IdSedeCompetenza. Aggiorna_Lgg stops with Errore set when
    ''' it is empty.
    ''' </summary>
    Dim C_SedeC As Double
    ''' <summary>
    ''' Administrative office, written to IdSedeAmm. Several handlers copy C_SedeC into it whenever
    ''' it is still empty.
    ''' </summary>
    Dim C_SedeAmm As Double
    ''' <summary>
    ''' Advance account from F_AnticipiEspatriati, set in Carica_Conti. It gets the deposit row in
    ''' Aggiorna_Lgg and is the idconto in SalvaRiga.
    ''' </summary>
    Dim C_contobanca As Double
    ''' <summary>
    ''' Account picked in DCBItem. It gets the withdrawal row in Aggiorna_Lgg and is the counterpart
    ''' IDContoCp in SalvaRiga, so it must differ from C_contobanca.
    ''' </summary>
    Dim C_ContoCassa As Double

    Dim Cassa As Double
    Dim Banca As Double


    ''' <summary>
    ''' Transaction number filled by AggiornaProgressivoPrimaNota in Aggiorna_Lgg. SalvaRiga reads
    ''' it as well, so it must be set before SalvaRiga runs.
    ''' </summary>
    Dim iii As Double

    ''' <summary>
    ''' Currency id picked in DataCombo3. The id 1001 is treated as needing no conversion: Cambio
    ''' returns 0 for it and the euro columns take the typed amount.
    ''' </summary>
    Dim C_Valuta_2 As Double
    ''' <summary>
    ''' Val_Data and valida are passed together to Formatta_data; afterwards the callers read
    ''' Val_Data as the reformatted date and valida as its validity flag.
    ''' </summary>
    Dim valida As Boolean
    Dim Val_Data As String

    Dim xRate As Decimal

    ''' <summary>
    ''' Writes the same movement into the per-PC table InserimentoProgetto&lt;pc name&gt;. When
    ''' N_riga is empty it adds a new row keyed by iii; otherwise it rewrites the row whose
    ''' idtransazione equals N_riga.
    ''' </summary>
    Private Sub SalvaRiga()

        ' NomePc is passed through Controlla_stringa before it becomes part of the table name, so
        ' each workstation has its own table.
        NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)
        ' Adds the idsedeamm column when the table lacks it. On a table that already has the
        ' column the ALTER fails, and Resume Next ignores that error.
        On Error Resume Next
        cn.Execute("alter table " & NomeTabella & " add idsedeamm int null")
        On Error GoTo chiudi
        If IsNt(N_riga) Then

            ' Uses ADO cursor type 2 (dynamic) and lock type 3 (optimistic) so that the recordset
            ' can take AddNew and Update.
            rrcd1.Open(NomeTabella, cn, 2, 3)
            rrcd1.AddNew()
            rrcd1.Fields("numerotransazione").Value = iii
            rrcd1.Fields("idsede").Value = Identificasede.Id_SedeGlobale

        Else
            sql = "select * from " & NomeTabella & " where idtransazione = " & N_riga
            rrcd1.Open(sql, cn, 2, 3)
            rrcd1.MoveFirst()
        End If
        With rrcd1
            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Fields("IdSedeCompetenza").Value = C_SedeC
            .Fields("NumeroTransazioneTemp").Value = ""
            .Fields("dataTransazione").Value = Iddate.Text
            .Fields("DataReport").Value = Iddate.Text
            .Fields("idconto").Value = C_contobanca
            .Fields("idContatto").Value = 0
            .Fields("IdValuta").Value = C_Valuta_2
            ' Ids above 1001 keep the typed amount in the importo columns and the converted value
            ' in the euro columns. Ids up to 1001 fill only the euro columns, with the typed
            ' amount.
            If C_Valuta_2 > 1001 Then
                ' Adding 0 turns the text into a number under Option Strict Off. A positive amount
                ' is stored as a deposit; zero or a negative amount goes to withdrawals with its
                ' sign flipped, so "-50" becomes 50 in europrelievi.
                If grossbirr.Text + 0 > 0 Then
                    .Fields("importodepositi").Value = grossbirr.Text
                    .Fields("eurodepositi").Value = Cambio()
                    .Fields("importoprelievi").Value = 0
                    .Fields("europrelievi").Value = 0
                Else
                    .Fields("importoprelievi").Value = (grossbirr.Text + 0) * (-1)
                    .Fields("europrelievi").Value = Cambio()
                    .Fields("eurodepositi").Value = 0
                    .Fields("importodepositi").Value = 0
                End If
            Else
                If grossbirr.Text + 0 > 0 Then
                    .Fields("eurodepositi").Value = grossbirr.Text + 0
                    .Fields("europrelievi").Value = 0
                    .Fields("importoprelievi").Value = 0
                    .Fields("importodepositi").Value = 0
                Else
                    .Fields("importodepositi").Value = 0
                    .Fields("importoprelievi").Value = 0
                    .Fields("eurodepositi").Value = 0
                    .Fields("europrelievi").Value = (grossbirr.Text + 0) * (-1)
                End If
            End If

            .Fields("Description").Value = Description.Text
            If Not IsNt(Description.Text) Then
                .Fields("Description").Value = Description.Text
            End If
            .Fields("Ref_Nr").Value = ""
            .Fields("idprogetto").Value = 10000001
            .Fields("Spunta").Value = 0
            .Fields("Correzione").Value = 0
            .Fields("Definito").Value = 0

            .Fields("idsede").Value = Identificasede.Id_SedeGlobale
            .Fields("IdProgettoAdmin").Value = 0

            .Fields("idprogettorendiconto").Value = C_ProgettoRendiconto

            ' The group is taken from the account just written, so idconto must be set before this
            ' line.
            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)

            ' gruppo collegato
            .Fields("IDContoCp").Value = C_ContoCassa
            .Fields("IDContattoCp").Value = 0

            .Update()

            ' From here on errors are ignored, so a failure in MoveLast or Close does not reach
            ' the chiudi message.
            On Error Resume Next
            .MoveLast()


            .Close()
        End With

        ' Jumps over the handler. Without this jump, a run with no error would fall into chiudi
        ' and show an empty message.
        GoTo i1
chiudi:
        MsgBox(Err.Description)
        ' After the message, execution goes on with the statement after the one that failed, so
        ' the remaining field assignments and the Update are still attempted.
        Resume Next
i1:
    End Sub


    ''' <summary>
    ''' Posts the advance into partitadoppia as two rows with the same transaction number, then
    ''' updates the project report through P_AggiornaLoco and the work table through SalvaRiga. On a
    ''' missing account or office, or when both accounts are the same, it sets Errore and returns
    ''' before writing anything.
    ''' </summary>
    Private Sub Aggiorna_Lgg()

        'controlla se la data è ancora aperta al progetto
        If Not IsNt(C_ProgettoRendiconto) = True And C_ProgettoRendiconto > 10000001 Then
            C_SedeC = Sede_progetto(C_ProgettoRendiconto)

        End If


        ' The date is checked as both start and end of the range, for this project and the global
        ' office.
        If Not (ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_ProgettoRendiconto, Identificasede.Id_SedeGlobale)) Then
            MsgBox(ModuleTraduzioni.S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        End If

        If IsNt(C_contobanca) Then
            Errore = True
            Exit Sub
        End If

        If IsNt(C_ContoCassa) Then
            Errore = True
            Exit Sub
        End If

        If IsNt(C_SedeC) Then
            Errore = True
            Exit Sub
        End If

        ' A transfer from an account to itself would post a withdrawal and a deposit that cancel
        ' out, so it is refused.
        If C_contobanca = C_ContoCassa Then
            Errore = True
            Exit Sub
        End If


        Id_Progetto = C_ProgettoRendiconto
        ' The filter on idtransazione = 0 opens an empty recordset that is used only to add the
        ' two new rows.
        TblOutput = "select * from partitadoppia where idtransazione =0"
        rrcd4.Open(TblOutput, cn, 2, 2)

' Calls AggiornaProgressivoPrimaNota again for as long as iii stays empty, so no row is written
' without a transaction number.
sett:
        AggiornaProgressivoPrimaNota(iii)
        If IsNt(iii) Then GoTo sett

        'inserisce le registrazioni nella prima nota 
        With rrcd4
            .AddNew()
            .Fields("idprogetto").Value = 10000001
            .Fields("dataTransazione").Value = Iddate.Text
            .Fields("Description").Value = Description.Text
            .Fields("Ref_Nr").Value = ""
            .Fields("idContatto").Value = 0
            .Fields("idconto").Value = C_ContoCassa

            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)

            .Fields("DataReport").Value = Iddate.Text


            ' The four amount columns are zeroed first, so whichever branch runs below leaves the
            ' other side of the row at 0.
            .Fields("importodepositi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("europrelievi").Value = 0

            .Fields("IdValuta").Value = C_Valuta_2

            ' For a currency other than 1001, europrelievi holds the Cambio conversion. For 1001
            ' the typed amount goes into both columns.
            If Not C_Valuta_2 = 1001 Then
                .Fields("importoprelievi").Value = grossbirr.Text
                .Fields("europrelievi").Value = Cambio()

            Else
                .Fields("importoprelievi").Value = grossbirr.Text
                .Fields("europrelievi").Value = grossbirr.Text
                .Fields("eurodepositi").Value = 0
            End If


            .Fields("Definito").Value = 0

            .Fields("idsede").Value = Identificasede.Id_SedeGlobale
            .Fields("numerotransazione").Value = iii

            .Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
            Id_Progetto = C_ProgettoRendiconto

            .Fields("IdSedeCompetenza").Value = C_SedeC
            .Fields("IdSedeAmm").Value = C_SedeAmm

            ' Errors are ignored from here, so an account without a Badge column does not stop the
            ' posting.
            On Error Resume Next
            If F_UsaBadge(.Fields("idconto").Value) Then
                .Fields("Badge").Value = N_Badge
            End If
            Cn_rrcd1Update(rrcd4)

            ' Second row: the same amount as a deposit on the advance account. It is marked
            ' Definito = True, while the first row has 0.
            .AddNew()
            .Fields("idprogetto").Value = 10000001
            .Fields("dataTransazione").Value = Iddate.Text
            .Fields("Description").Value = Description.Text
            .Fields("Ref_Nr").Value = ""
            .Fields("idContatto").Value = 0
            .Fields("idconto").Value = C_contobanca

            .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)

            .Fields("DataReport").Value = Iddate.Text

            .Fields("IdValuta").Value = C_Valuta_2
            .Fields("Definito").Value = True
            .Fields("importodepositi").Value = 0
            .Fields("eurodepositi").Value = 0
            .Fields("importoprelievi").Value = 0
            .Fields("europrelievi").Value = 0

            If Not C_Valuta_2 = 1001 Then
                .Fields("importodepositi").Value = grossbirr.Text
                .Fields("eurodepositi").Value = Cambio()

            Else
                .Fields("importodepositi").Value = grossbirr.Text
                .Fields("eurodepositi").Value = grossbirr.Text
            End If

            .Fields("idsede").Value = Identificasede.Id_SedeGlobale
            .Fields("numerotransazione").Value = iii

            .Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
            Id_Progetto = C_ProgettoRendiconto

            .Fields("IdSedeCompetenza").Value = C_SedeC
            .Fields("IdSedeAmm").Value = C_SedeAmm

            On Error Resume Next
            If F_UsaBadge(.Fields("idconto").Value) Then
                .Fields("Badge").Value = N_Badge
            End If
            Cn_rrcd1Update(rrcd4)

            .Close()

            'rendiconto impegni
            CreaViewes_14.P_AggiornaLoco(iii, Identificasede.Id_SedeGlobale)
            Numerotransazione.Text = iii
            SalvaRiga()
            MsgBox("Num. Reg. " & iii)
        End With
il:
        Call Close_rrcd()
        Exit Sub
chiudi:
        MsgBox(Err.Description)
        Resume il
    End Sub

    ''' <summary>
    ''' Stores the chosen project. For a real project it checks that the date is open, takes both
    ''' offices from the project, and moves to the administrative office or straight to the account
    ''' list. Without a project office it sends the user to pick an office.
    ''' </summary>
    Private Sub DcProgettoL_SelectionChangeCommitted(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgettoL.SelectionChangeCommitted
        With DcProgettoL

            If .SelectedValue Is Nothing Then
                Exit Sub
            End If

            C_ProgettoRendiconto = .SelectedValue
            DcProgettoL.Text = .GetItemText(.SelectedItem)
            ' Only project ids above 10000001 have their own office. Any other id leaves the
            ' office to the user.
            If C_ProgettoRendiconto > 10000001 Then

                'controlla se la data è ancora aperta al progetto
                If Not (ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_ProgettoRendiconto, Identificasede.Id_SedeGlobale)) Then
                    MsgBox(ModuleTraduzioni.S_WrongDate, MsgBoxStyle.Critical)
                    Iddate.Focus()
                    Exit Sub
                End If
                C_SedeAmm = Sede_progetto(C_ProgettoRendiconto)
                C_SedeC = Sede_progetto(C_ProgettoRendiconto)

                DCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
                ' When administrative offices are not in use, DCSedeAmm is hidden, so focus skips
                ' it and goes to the account.
                If Funzioni.UsaSedeAmm() Then
                    DCSedeAmm.Focus()
                Else
                    C_SedeAmm = Sede_progetto(C_ProgettoRendiconto)
                    DCBItem.Focus()

                End If

            Else
                If IsNt(C_SedeC) Then

                    DCSede.Enabled = True
                    DCSede.Enabled = True
                    DCSede.Focus()

                Else

                    DCSede.Enabled = True
                    DCSede.Enabled = True

                    If Funzioni.UsaSedeAmm() Then
                        DCSedeAmm.Focus()
                    Else
                        ' With no separate administrative office, the competence office is used
                        ' for both fields.
                        C_SedeAmm = C_SedeC
                        DCBItem.Focus()
                    End If
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Runs when the project combo gets focus. It sends focus back to the date until the date is
    ''' valid, reformats it, and refuses a date that DataDefinitivaLeggi rejects.
    ''' </summary>
    Private Sub DcProgettoL_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgettoL.Enter
        If Not IsDate(Iddate.Text) Then
            Iddate.Focus()
            Exit Sub
        End If


        Val_Data = Iddate.Text
        Formatta_data(Val_Data, valida)
        If (Not valida And Val_Data <> "") Then
            Iddate.Focus()
        ElseIf valida Then
            Iddate.Text = Val_Data

            ' The reformatted date must pass DataDefinitivaLeggi before a project can be chosen.
            If Not (DataDefinitivaLeggi(CDate(Iddate.Text))) Then
                MsgBox(ModuleTraduzioni.S_WrongDate, MsgBoxStyle.Exclamation)
                Iddate.Focus()
                Exit Sub
            End If
            DcProgettoL.Focus()
        End If

        With DcProgettoL
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Key codes 13 (Enter) and 9 (Tab) move forward. They go to the office combo only when no
    ''' office is set and the project is not one above 10000001.
    ''' </summary>
    Private Sub DcProgettoL_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgettoL.KeyPress

        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If C_ProgettoRendiconto > 10000001 Then
                DCBItem.Focus()
            Else
                If IsNt(C_SedeC) Then

                    DCSede.Enabled = True
                    DCSede.Enabled = True
                    DCSede.Focus()

                Else
                    DCBItem.Focus()
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' When leaving the project combo, it looks up the project's office, shows its city, and
    ''' reloads the currency list for that office.
    ''' </summary>
    Private Sub DcProgettoL_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgettoL.Leave

        If IsNt(C_ProgettoRendiconto) Then
            Exit Sub
        End If

        TblInput = "select * from Progetti where id = "
        TblInput = TblInput & C_ProgettoRendiconto
        If IsNt(C_sede_1) Then
            C_sede_1 = Identificasede.Id_SedeGlobale
        End If

        Dim rsR As ADODB.Recordset
        rsR = New ADODB.Recordset

        rsR.Open(TblInput, cn, 1, 2)

        ' The query already filters on id, so the scan normally stops at the first row. The office
        ' is then read from the current row.
        Do Until rsR.EOF
            If rsR.Fields("id").Value = C_ProgettoRendiconto Then
                Exit Do
            End If
            rsR.MoveNext()
        Loop

        C_SedeC = rsR.Fields("idsede").Value
        rsR.Close()

        rsR.Open("Select * from elencosedi where idsede=" & C_SedeC, cn, 1, 1)
        If Not rsR.EOF Then
            DCSede.Text = rsR.Fields("Città").Value
        End If
        rsR.Close()

        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        ' Currencies offered depend on the office of competence. For project 10000001 the list is
        ' loaded again for the global office, using titolobreve as the display field.
        Call CaricaCB(DataCombo3, StringaCaricaValute(C_SedeC), "descrizione", "id")

        If C_ProgettoRendiconto = 10000001 Then
            Call CaricaCB(DataCombo3, StringaCaricaValute(Identificasede.Id_SedeGlobale), "titolobreve", "id")
        End If
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Stores the chosen counterpart account, then moves on to the description.
    ''' </summary>
    Private Sub DCBitem_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCBItem.SelectionChangeCommitted
        With DCBItem

            If .SelectedValue Is Nothing Then
                Exit Sub
            End If

            C_ContoCassa = .SelectedValue

            DCBItem.Text = .GetItemText(.SelectedItem)

            Description.Focus()
        End With
    End Sub

    Private Sub DCBitem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem.Enter
        With DCBItem
            DCBItem.Select(0, Len(DCBItem.Text))
        End With
    End Sub

    Private Sub DCBitem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            ' Focus moves on only once an account has been picked, so Enter on an empty choice
            ' keeps the user here.
            If Not IsNt(C_ContoCassa) Then
                Description.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores the office of competence and copies it into the administrative office when that is
    ''' still empty, showing the matching city.
    ''' </summary>
    Private Sub DCSede_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCSede.SelectionChangeCommitted
        With DCSede

            If .SelectedValue Is Nothing Then
                Exit Sub
            End If
            C_SedeC = .SelectedValue
            DCSede.Text = .GetItemText(.SelectedItem)
            If IsNt(C_SedeAmm) And Not IsNt(C_SedeC) Then
                C_SedeAmm = C_SedeC
                DCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            End If
            If Funzioni.UsaSedeAmm() Then
                DCSedeAmm.Focus()
            Else

                DCBItem.Focus()

            End If
        End With
    End Sub

    Private Sub DCSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCSede.Enter
        ' For a real project the office comes from the project. Admin is cleared and at once
        ' copied from it, and focus is moved away, so the office cannot be edited here.
        If Not IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then

            C_SedeC = Sede_progetto(C_ProgettoRendiconto)
            C_SedeAmm = 0
            If IsNt(C_SedeAmm) And Not IsNt(C_SedeC) Then
                C_SedeAmm = C_SedeC
                DCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            End If

            If Funzioni.UsaSedeAmm() Then
                DCSedeAmm.Focus()
            Else

                DCBItem.Focus()

            End If
        End If
    End Sub

    ''' <summary>
    ''' On Enter or Tab it defaults the administrative office from the competence office and moves
    ''' on only when an administrative office exists.
    ''' </summary>
    Private Sub DCSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCSede.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNt(C_SedeAmm) And Not IsNt(C_SedeC) Then
                C_SedeAmm = C_SedeC
                DCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            End If
            If Not IsNt(C_SedeAmm) Then
                DCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                If Funzioni.UsaSedeAmm() Then
                    DCSedeAmm.Focus()
                Else

                    DCBItem.Focus()

                End If
            End If
        End If
        ' The key is written back unchanged. Only a character with code 0 is marked as handled.
        e.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Stores the administrative office and moves to the account list once it is set.
    ''' </summary>
    Private Sub DCSedeAmm_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCSedeAmm.SelectionChangeCommitted
        With DCSedeAmm

            If .SelectedValue Is Nothing Then
                Exit Sub
            End If
            C_SedeAmm = Me.DCSedeAmm.SelectedValue


            Me.DCSedeAmm.Text = Me.DCSedeAmm.GetItemText(Me.DCSedeAmm.SelectedItem)

            If Not IsNt(C_SedeAmm) Then
                DCBItem.Focus()
            End If
        End With
    End Sub

    Private Sub DCSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCSedeAmm.Enter
        ' A project is required first, so focus is sent back to the project combo.
        If IsNt(C_ProgettoRendiconto) Then
            DcProgettoL.Focus()
            Exit Sub

        End If


        If IsNt(C_SedeAmm) And Not IsNt(C_SedeC) Then
            C_SedeAmm = C_SedeC
            DCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        End If


        With DCSedeAmm
            .Select(0, Len(DCSedeAmm.Text))
        End With

    End Sub

    Private Sub DCSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCSedeAmm.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then

            If Not IsNt(C_SedeAmm) Then
                DCBItem.Focus()

            End If

        End If
    End Sub

    ''' <summary>
    ''' Checks the inputs in order: date, project, description, open date for the project, numeric
    ''' amount, currency, non-empty amount. Each failure focuses the field to fix and posts nothing.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        If Not IsDate(Iddate.Text) Then
            Iddate.Focus()
            Exit Sub
        End If

        If IsNt(C_ProgettoRendiconto) Then
            DcProgettoL.Focus()
            Exit Sub

        End If
        If (IsNt(Description.Text)) Then
            Description.Focus()
            Exit Sub
        End If
        Id_Progetto = C_ProgettoRendiconto

        If Not (ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_ProgettoRendiconto, Identificasede.Id_SedeGlobale)) Then
            MsgBox(ModuleTraduzioni.S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        End If

        If Not IsNumeric(grossbirr.Text) Then
            MsgBox(ModuleTraduzioni.S_WrongData)
            grossbirr.Focus()
            Exit Sub

        End If

        If IsNt(C_Valuta_2) Then
            MsgBox(ModuleTraduzioni.S_WrongData)
            DataCombo3.Focus()
            Exit Sub

        End If
        If IsNt(grossbirr.Text) Then
            MsgBox(ModuleTraduzioni.S_WrongData)
            grossbirr.Focus()
            Exit Sub

        End If

        Me.Cursor = System.Windows.Forms.Cursors.AppStarting

        ' Cleared before posting. Aggiorna_Lgg sets it to the new transaction number on success.
        Numerotransazione.Text = 0

        Errore = False
        Call Aggiorna_Lgg()
        Me.Cursor = System.Windows.Forms.Cursors.Default
        ' Errore is set only by the checks inside Aggiorna_Lgg. When it is set, the inputs stay on
        ' screen so they can be corrected.
        If Errore = True Then
            Exit Sub
        End If
        ' After a successful post the form is reset for the next advance. Project, currency and
        ' offices go back to 0, and the amount is written with a comma decimal separator.
        DcProgettoL.Text = "Seleziona"
        DCBItem.Text = "Seleziona"
        DCSede.Text = "Seleziona"
        DCSedeAmm.Text = "Seleziona"


        DataCombo3.Text = "Seleziona"
        Iddate.Text = ""
        C_ProgettoRendiconto = 0

        C_Valuta_2 = 0
        C_SedeAmm = 0
        C_SedeC = 0

        grossbirr.Text = "0,00"
        Numerotransazione.Text = ""
        N_Badge = ""

    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Stores the currency id and moves to the amount.
    ''' </summary>
    Private Sub DataCombo3_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo3.SelectionChangeCommitted
        With DataCombo3

            If .SelectedValue Is Nothing Then
                Exit Sub
            End If
            C_Valuta_2 = .SelectedValue
            Me.DataCombo3.Text = .GetItemText(.SelectedItem)
            grossbirr.Focus()
        End With
    End Sub

    Private Sub DataCombo3_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo3.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then

            If Not IsNt(C_Valuta_2) Then
                grossbirr.Focus()
            End If

        End If
    End Sub

    Private Sub DataCombo3_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo3.Leave

    End Sub

    ''' <summary>
    ''' Selects the whole description so typing replaces it.
    ''' </summary>
    Private Sub Description_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Description.Enter
        With Description

        End With
        With Description
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Description_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Description.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' The description is required, so Enter or Tab moves to the currency only when text is
        ' present.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If Not IsNt(Description.Text) Then
                DataCombo3.Focus()
            End If

        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Loads the lists and sets default offices. On Error Resume Next lets the form open even if a
    ''' list fails to load.
    ''' </summary>
    Private Sub I_AnticipoExp_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        ComboLingua.Visible = False
        ComboLingua.Text = ModuleTraduzioni.Id_LinguaClient
        Call TraduciFormI_AnticipoExp()
        Call Carica_Conti()
        Call CaricaCB(DcProgettoL, "SELECT ID,titolobreve From progetti ORDER BY Titolobreve", "titolobreve", "id")

        TblInput = "SELECT Valute.Id, Valute.Descrizione From Valute "


        TblInput = TblInput & " ORDER BY Valute.Descrizione"


        Call CaricaCB(DataCombo3, TblInput, "Descrizione", "id")

        Call CaricaCB(DCSede, "Select * from elencosedi order by città", "città", "idsede")
        Call CaricaCB(DCSedeAmm, "Select * from elencosedi order by città", "città", "idsede")


        ' The competence office starts from the global C_SedeCompetenza when that has a value, and
        ' otherwise from 0.
        C_SedeC = 0
        If Not IsNt(C_SedeCompetenza) Then
            C_SedeC = C_SedeCompetenza

        End If
        DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)


        C_ProgettoRendiconto = 0
        C_Progetto = 0
        Numerotransazione.Text = 0


        C_SedeAmm = 0


        ' C_SedeAmm was set to 0 just above, so the administrative office always starts equal to
        ' the competence office.
        If IsNt(C_SedeAmm) And Not IsNt(C_SedeC) Then
            C_SedeAmm = C_SedeC

        End If


        DCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        ' Whether administrative offices are in use decides if the DCSedeAmm combo and its label
        ' are shown. Either way the combo stays enabled.
        If Funzioni.UsaSedeAmm() Then
            DCSedeAmm.Visible = True
            Label24.Visible = True

        Else
            DCSedeAmm.Visible = False
            Label24.Visible = False
        End If


        If Funzioni.UsaSedeAmm() Then
            DCSedeAmm.Enabled = True

            DCSedeAmm.Visible = True

            Label24.Visible = True

        Else
            DCSedeAmm.Enabled = True

            DCSedeAmm.Visible = False

            Label24.Visible = False

        End If

    End Sub
    Private Sub I_AnticipoExp_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        On Error Resume Next
        ' Errors from Back_Form are ignored so closing cannot fail.
        Call Back_Form()

    End Sub
    Private Sub Grossbirr_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles grossbirr.Enter
        With grossbirr
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' On Enter or Tab with a non-zero number, the amount is reformatted to two decimals and the
    ''' badge is cleared. Focus goes to the badge picker when the advance account uses badges, and
    ''' otherwise to the save button. A zero amount keeps focus here.
    ''' </summary>
    Private Sub Grossbirr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles grossbirr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNumeric(grossbirr.Text) Then

                If grossbirr.Text = 0 Then

                    grossbirr.Focus()
                Else
                    Dim W_stringa As String
                    W_stringa = grossbirr.Text

                    ' ControllaVirgola works on a copy of the text before FormatNumber rounds it
                    ' to 2 decimals.
                    Call ControllaVirgola(W_stringa)
                    grossbirr.Text = FormatNumber(W_stringa, 2)

                    N_Badge = ""
                    ' Scegli_Badge is shown only for accounts that use badges. Aggiorna_Lgg writes
                    ' N_Badge on rows whose account uses badges.
                    If F_UsaBadge(F_AnticipiEspatriati()) Then
                        Scegli_Badge.Visible = True
                        Scegli_Badge.DCContatti.Focus()
                    Else
                        Command1.Focus()
                    End If

                End If
            Else
                grossbirr.SelectionStart = 0
                grossbirr.SelectionLength = Len(grossbirr.Text)
                grossbirr.Focus()
            End If

        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub


    Private Sub Iddate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Iddate.Enter
        ' An empty date defaults to today.
        If IsNt(Iddate.Text) Then Iddate.Text = Today
        With Iddate
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' On Enter or Tab a non-empty date is reformatted through Formatta_data. An invalid date is
    ''' selected for retyping, and focus is then sent on to the project combo.
    ''' </summary>
    Private Sub Iddate_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Iddate.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then

            If Not IsNt(Iddate.Text) Then
                Val_Data = Iddate.Text
                Formatta_data(Val_Data, valida)
                If (Not valida And Val_Data <> "") Then
                    Iddate.SelectionStart = 0
                    Iddate.SelectionLength = Len(Iddate.Text)
                    Iddate.Focus()
                ElseIf valida Then
                    Iddate.Text = Val_Data
                    DcProgettoL.Focus()
                End If

                DcProgettoL.Focus()
            End If


        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Converts the typed amount to euro with the rate valid on the entered date. It returns 0 when
    ''' the date or currency is missing, for currency 1001, when no rate row matches, or when the
    ''' rate is empty; an empty rate also shows a warning.
    ''' </summary>
    Private Function Cambio() As Decimal

        Dim tasso As Decimal

        Dim Data_lavoro As Date

        Cambio = 0
        tasso = 0
        If Not IsDate(Iddate.Text) Or IsNt(Iddate.Text) Then
            Exit Function
        End If

        If IsNt(DataCombo3.Text) Then Exit Function
        If IsNt(C_Valuta_2) Then Exit Function


        If C_Valuta_2 = 1001 Then Exit Function


        ' DateSerial rebuilds the date from year, month and day, which drops any time part before
        ' the date goes into the query.
        Data_lavoro = DateSerial(Year(CDate(Iddate.Text)), Month(CDate(Iddate.Text)), Day(CDate(Iddate.Text)))


        sql = "select * from   "
        ' The rate table depends on F_UsaUic: CambiUIC when it is true, CambiInfoEuro otherwise.
        If (F_UsaUic()) Then
            sql = sql & vbCrLf & " CambiUIC  "
        Else
            sql = sql & vbCrLf & " CambiInfoEuro  "
        End If

        sql = sql & vbCrLf & " where ("
        ' Inizio <= date and fine >= date, written as < or =. With the newest start date first,
        ' the first row is the most recent period covering the date.
        sql = sql & vbCrLf & " (inizio <" & StringaData(Data_lavoro)
        sql = sql & vbCrLf & " or inizio = " & StringaData(Data_lavoro) & ")"
        sql = sql & vbCrLf & " and  "
        sql = sql & vbCrLf & " (fine >" & StringaData(Data_lavoro)
        sql = sql & vbCrLf & " or fine = " & StringaData(Data_lavoro) & ")"
        sql = sql & vbCrLf & ") AND "
        sql = sql & vbCrLf & " ("
        ' The currency combo's visible text is matched against isoValuta. Single quotes are
        ' doubled so the text cannot break the SQL literal.
        sql = sql & vbCrLf & " isoValuta like '" & Replace(DataCombo3.Text, "'", "''")
        sql = sql & "' )"

        sql = sql & vbCrLf & " ORDER BY Inizio desc"

        rrcd30.Open(sql, cn, 2, 2)

        On Error Resume Next

        If rrcd30.EOF Or rrcd30.BOF Then
            Cambio = 0

        Else
            If Not IsDBNull(rrcd30.Fields("Tasso").Value) Then
                ' Math.Round on rate × 1,000,000 keeps six decimals of the rate. A rate of
                ' 1.234567891 becomes 1234568.
                tasso = System.Math.Round(rrcd30.Fields("Tasso").Value * 1000000)
            End If
            If IsNt(tasso) Then
                MsgBox(ModuleTraduzioni.S_WarnRateMissing)
                Cambio = 0

            Else


                ' Dividing by the scaled rate and multiplying back gives amount / rate. 1000 /
                ' 1234568 × 1000000 = 809.99993…, rounded to 810.00.
                Cambio = System.Math.Round((grossbirr.Text + 0) / tasso * 1000000, 2)

            End If

        End If

        rrcd30.Close()

    End Function
    ''' <summary>
    ''' Shows a project's name and currency and reuses DcProgettoL_Leave to reload its office and
    ''' currency list. It then reloads currencies with StringaCaricaValute(0) and shows the
    ''' description for C_Valuta_2.
    ''' </summary>
    Private Sub Visualizza_G()
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        DcProgettoL.Text = CaricaValore("Progetti", "titolobreve", "id", C_ProgettoRendiconto)
        Call DcProgettoL_Leave(Me.DcProgettoL, New System.EventArgs())

        If Not IsNt(C_SedeC) Then
            Me.DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)

            If IsNt(C_SedeAmm) And Not IsNt(C_SedeC) Then
                C_SedeAmm = C_SedeC
                Me.DCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            End If

        End If

        Call CaricaCB(DataCombo3, StringaCaricaValute(0), "descrizione", "id")
        DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_Valuta_2)

        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub
    ''' <summary>
    ''' Sets the advance account and fills the counterpart list with that account plus the accounts
    ''' from StringaFinCashLoco.
    ''' </summary>
    Private Sub Carica_Conti()
        ' Stringa is a shared variable. Here it holds a filter that drops accounts whose IdChiave
        ' ends in ".0" or ".00".
        Stringa = " and not (IdChiave Like '%.0')  and not (IdChiave Like '%.00')"
        C_contobanca = F_AnticipiEspatriati()
        Combo3.Text = CaricaValore("conti", "nomeconto", "idconto", C_contobanca)

        TblInput = "select "
        TblInput = TblInput & " conti.IdConto, "
        TblInput = TblInput & " conti.NomeConto"
        TblInput = TblInput & " from conti "
        TblInput = TblInput & " where "
        ' SQL binds AND tighter than OR. In "(idconto = X) OR (cash condition) and not …", the
        ' IdChiave filters apply only to the cash group, so the advance account is listed even
        ' when its key ends in ".0".
        If Not (IsNt(F_AnticipiEspatriati())) Then
            TblInput = TblInput & "( "
            TblInput = TblInput & " conti.idconto = " & F_AnticipiEspatriati()
            TblInput = TblInput & ")  "
            TblInput = TblInput & " OR "
        End If
        TblInput = TblInput & "( "
        TblInput = TblInput & StringaFinCashLoco()
        TblInput = TblInput & ")  " & Stringa
        TblInput = TblInput & " ORDER BY  NomeConto"
        Call CaricaCB(DCBItem, TblInput, "nomeconto", "idconto")

    End Sub
    ''' <summary>
    ''' Hides the language combo once it has text and retranslates the labels.
    ''' TraduciFormI_AnticipoExp reads Id_LinguaClient, not this combo's text.
    ''' </summary>
    Private Sub ComboLingua_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.SelectedIndexChanged
        If ComboLingua.Text <> "" Then
            ComboLingua.Visible = False
            Call TraduciFormI_AnticipoExp()
        End If
    End Sub


    Private Sub ComboLingua_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.Enter
        On Error Resume Next
        With ComboLingua

            ' The list is rebuilt on every entry so items are not added twice. The current value
            ' then comes from F_Lingua("").
            .Items.Clear()
            .Items.Add("EN")
            .Items.Add("ES")
            .Items.Add("IT")
        End With

        ComboLingua.Text = F_Lingua("")
        With ComboLingua
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub ComboLingua_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboLingua.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If ComboLingua.Text <> "" Then
                ComboLingua.Visible = False
                Call TraduciFormI_AnticipoExp()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Sets the label captions from Id_LinguaClient. A code not matched by any Case, IT among them,
    ''' falls through to Case Else.
    ''' </summary>
    Private Sub TraduciFormI_AnticipoExp()
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Label1.Text = "Date"
                Label11.Text = "No."
                Label13.Text = "From Account"
                Label18.Text = "Currency"
                Label2.Text = "Project"
                Label21.Text = "Advance ftoor Staff"
                Label22.Text = "Office"
                Label24.Text = "Field charged"
                Label3.Text = "To Account"
                Label4.Text = "Description"
                Label8.Text = "Amount"
            Case "ES"
                Label1.Text = "Fecha"
                Label11.Text = "No."
                Label13.Text = "Da conta"
                Label18.Text = "Moeda"
                Label2.Text = "Projeto"
                Label21.Text = "Avanço para funcionários"
                Label22.Text = "Rama"
                Label24.Text = "Filial cobrada"
                Label3.Text = "A la cuenta"
                Label4.Text = "Descripción"
                Label8.Text = "Quantia"
            Case "PO"
                Label1.Text = "Data"
                Label11.Text = "Nr."
                Label13.Text = "Da conta"
                Label18.Text = "Divisa"
                Label2.Text = "Proyecto"
                Label21.Text = "Anticipo para el personal"
                Label22.Text = "Oficina"
                Label24.Text = "Oficina cargada"
                Label3.Text = "Para conta"
                Label4.Text = "Descrição"
                Label8.Text = "Cantidad"
            Case "FR"
                Label1.Text = "Date"
                Label11.Text = "Nr."
                Label13.Text = "Du compte"
                Label18.Text = "Devise"
                Label2.Text = "Projet"
                Label21.Text = "Avance pour le personnel"
                Label22.Text = "Bureau"
                Label24.Text = "Champ chargé"
                Label3.Text = "À comptes"
                Label4.Text = "Description"
                Label8.Text = "Montant"
            Case Else
                Label1.Text = "Data"
                Label11.Text = "Nr."
                Label13.Text = "Dal Conto"
                Label18.Text = "Valuta"
                Label2.Text = "Progetto"
                Label21.Text = "Anticipi Staff"
                Label22.Text = "Office"
                Label24.Text = "Field charged"
                Label3.Text = "To Account"
                Label4.Text = "Description"
                Label8.Text = "Importo"
        End Select
    End Sub

End Class
