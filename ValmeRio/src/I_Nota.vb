' Records one customer note (type V) or return note (type VR) and posts it to the books. Combo,
' text and key handlers fill form fields: tipoiva, date, customer C_Contatto, payment C_Pagamento,
' project C_Progetto, branch C_SedeT, account c_conto1 and amount. Command1_Click checks them and
' asks for confirmation and a dialog. It then takes the next transaction number from contatorepd
' and the next yearly note number from contatorend, and writes the transaction number back.
' Aggiorna_Iva adds two balancing partitadoppia rows, Aggiorna_Archivi writes the note header,
' description and detail rows, and the note is printed through an Access report.
Option Strict Off
Option Explicit On
Imports ADODB
Friend Class I_Nota
    Inherits System.Windows.Forms.Form
    Dim Nr_Contatore_Reso As Double
    ''' <summary>
    ''' Built from the shared connection cs when the form instance is constructed.
    ''' </summary>
    Dim Command As System.Data.SqlClient.SqlCommand = cs.CreateCommand
    ''' <summary>
    ''' Branch id used for idsedecompetenza, idsedeamm and the detail idsede. It is set from
    ''' Id_SedeGlobale on show, from the branch combo, from Sede_progetto for large project ids, or
    ''' to 1 when the branch combo is entered while it is blank.
    ''' </summary>
    Dim C_SedeT As Double
    Dim C_Banca As Double
    ''' <summary>
    ''' Account picked in DCBItem. It becomes the counter-entry account of the second ledger row and
    ''' the idconto of the Notadettaglio row.
    ''' </summary>
    Dim c_conto1 As Double
    ''' <summary>
    ''' Customer id picked in DataCombo2. It feeds the first ledger row, the note header, the
    ''' payment default and the address lookup.
    ''' </summary>
    Dim C_Contatto As Double
    Dim C_Aliquota As Double
    Dim S_IndMail As String

    Dim NumeroBolla As Double
    Dim ImportoConVirgola As String
    ''' <summary>
    ''' Project id from DcProgetto, stored as idprogettorendiconto on both ledger rows and as
    ''' idprogetto on the detail row.
    ''' </summary>
    Dim C_Progetto As Double

    Dim C_Detrazione As Double
    Dim Intestazione As Boolean
    Dim TipoNota As Double
    Dim tuttibi As Double
    Dim I_arr As Double
    Dim C_Conto As Double
    Dim C_IdGruppo As Double
    Dim C_Id_Gruppo1 As Double
    ''' <summary>
    ''' Composite note key built in Aggiorna_Archivi and passed to the description, detail and print
    ''' steps.
    ''' </summary>
    Dim C_IdNota As Double
    Dim C_TotaleVendite As Decimal
    ''' <summary>
    ''' Note type, "V" or "VR" as set here. It picks the ledger side of the amount, the description
    ''' prefix, the last digit of the note key and the report printed.
    ''' </summary>
    Dim tipoiva As String

    Dim C_descrizioneNota As String
    Dim sql As String
    Dim valida As Boolean
    Dim C_Stato As Double
    Dim C_statoSpedizione As Double
    Dim C_statoAmministrazione As Double
    Dim Nr_Contatore_Iva As Double
    ''' <summary>
    ''' Transaction number, equal to contatorepd.contatore + 1. It is stamped on both ledger rows
    ''' and on the note header.
    ''' </summary>
    Dim Nr_ContatorePn As Double

    ''' <summary>
    ''' Payment terms id, defaulted from the customer on leaving DataCombo2 or chosen in DataCombo3.
    ''' </summary>
    Dim C_Pagamento As Double
    Dim Data_definitiva As Date
    Dim N_NotaDettaglio As Double
    Dim Val_Data As String
    Dim Totale_Iva As Decimal
    Dim C_traiva As Double
    Dim C_TraIva1 As Double
    Dim DateControllo As Date

    ''' <summary>
    ''' Row key for the temp detail table. When IsNt holds, Salvataggio_Contropartite adds a new
    ''' row; otherwise it edits the row whose idAutonumber equals this value.
    ''' </summary>
    Dim N_riga As Double
    Dim NN_riga As Double

    ''' <summary>
    ''' On entry an empty date is filled with the proposal from LeggiDataNotaDebito, seeded with 1
    ''' January of the current year. The whole text is then selected so typing replaces it.
    ''' </summary>
    Private Sub Data_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data.Enter
        If IsNt(Data.Text) Then
            DateControllo = DateSerial(Year(Today), 1, 1)
            Data.Text = LeggiDataNotaDebito(DateControllo)
        End If
        With Data
            .Select(0, Len(.Text))
        End With

    End Sub
    ''' <summary>
    ''' Enter runs three checks in order: Formatta_data reformats the text and sets valida,
    ''' ControllaDate checks the accounting period, and ControllaDataNotaDebito checks note dating.
    ''' Only when all three pass does focus move on to the customer combo.
    ''' </summary>
    Private Sub Data_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Then

            If Not IsNt(Data.Text) Then
                Val_Data = Data.Text
                ' Formatta_data gets Val_Data and valida by reference, so Val_Data comes back as
                ' the reformatted text.
                Formatta_data(Val_Data, valida)
                If Not valida Then
                    Data.SelectionStart = 0
                    Data.SelectionLength = Len(Data.Text)
                    Data.Focus()
                Else
                    Data.Text = Val_Data
                End If
            Else
                Data.Focus()
            End If

            ' This check runs even after a failed reformat, and it is what stops the flow when the
            ' text is still not a date.
            If Not IsDate(Data.Text) Then
                Data.Focus()
            Else
                ' The typed date is passed as both the start and the end of the range.
                Dim data1 As Date = CDate(Data.Text)
                Dim Data2 As Date = CDate(Data.Text)
                Dim DataContabileinizio As Double = 10000001
                Dim DataContabilefine As Double = 0
                If Not ControllaDate(data1, Data2, DataContabileinizio, DataContabilefine) Then

                    MsgBox(S_WrongDate, MsgBoxStyle.Critical) : Data.Focus()
                    Exit Sub
                End If

                DateControllo = CDate(Data.Text)
                ' A True result here means the date is refused: a warning is shown, the proposed
                ' date is put back and focus stays on the field.
                If ControllaDataNotaDebito(DateControllo) Then
                    MsgBox(S_WrongDate, MsgBoxStyle.Exclamation)
                    Data.Text = LeggiDataNotaDebito(DateControllo)
                    Exit Sub
                End If
                ' Writes back the text reformatted by Formatta_data earlier in this handler.
                Data.Text = Val_Data
                DataCombo2.Focus()
            End If
        End If
        ' KeyAscii is not changed above, so the key passes through as typed; Handled is set only
        ' for a NUL character.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub Combo4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo4.Enter

        With Combo4
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Enter or Tab maps the combo text to tipoiva. Any unmatched text falls back to "V". Label5 is
    ''' reset to "Cliente" in every case, which replaces the translated caption.
    ''' </summary>
    Private Sub Combo4_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Combo4.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            Select Case Combo4.Text

                Case Is = " V  - Vendite"
                    tipoiva = "V"
                    Label5.Text = "Cliente"
                Case Is = "VR - Reso su Vendite"
                    tipoiva = "VR"
                    Label5.Text = "Cliente"

                Case Else
                    tipoiva = "V"
                    Label5.Text = "Cliente"
                    Data.Focus()

            End Select
            Data.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Fills DCBItem with the idmastro = 1 accounts whose contoreport does not end in ".0". Each
    ''' item shows the account name, a space and contoreport, and its value is idconto. The query is
    ''' sorted by that same display text.
    ''' </summary>
    Private Sub CaricaConti()
        TblInput = "select " 'NON CAMBIARE QUI, QUERY GENERICA
        TblInput = TblInput & " IdConto, "
        TblInput = TblInput & " NomeConto + ' ' +  contoreport as nomeconto,"
        TblInput = TblInput & " IdProgetto,"
        TblInput = TblInput & " IdGruppoCoge,"
        TblInput = TblInput & " conti.IDTipoConto, "
        TblInput = TblInput & " conti.idmastro,  "
        TblInput = TblInput & " gruppicoge.budgetitem"
        TblInput = TblInput & " from conti "
        TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
        TblInput = TblInput & " WHERE "
        TblInput = TblInput & "  conti.idmastro = 1 and not contoreport like '%.0'"
        TblInput = TblInput & " order by NomeConto + ' ' +  contoreport"
        CaricaCB(DCBItem, TblInput, "NomeConto", "idconto")
        ' If the lookup of the current account's display text fails, it is skipped and the combo
        ' keeps the text it already has.
        On Error Resume Next
        If Not IsNt(c_conto1) Then DCBItem.Text = CaricaValore("Conti", "NomeConto + ' ' +  contoreport As nomeconto", "idconto", c_conto1)
    End Sub
    ''' <summary>
    ''' Sums PrezzoUnitario over every row of the table named by nome. That name is pasted into the
    ''' SQL as is. A null sum, from an empty table, is skipped, so the result is 0.
    ''' </summary>
    Private Function F_NonImponibile(ByRef nome As String) As Decimal


        Dim RR As New Recordset
        Dim sql As String

        F_NonImponibile = 0


        sql = "SELECT "
        sql = sql & " SUM(" & nome & ".PrezzoUnitario) AS Importo"
        sql = sql & " FROM         "
        sql = sql & " " & nome & " "

        With RR
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Do While Not .EOF
                If Not IsNt(.Fields("Importo").Value) Then
                    F_NonImponibile = F_NonImponibile + .Fields("Importo").Value
                End If
                .MoveNext()
            Loop
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Returns True only when tipoiva, the date, C_Contatto and C_Conto are all set. At the first
    ''' missing one it focuses the matching control and returns False.
    ''' </summary>
    Private Function Controlla() As Boolean
        Controlla = False
        If IsNt(tipoiva) Then

            Combo4.Focus() : Exit Function
        End If
        If Not IsDate(Data.Text) Then

            Data.Focus() : Exit Function

        End If
        If IsNt(C_Contatto) Then
            ' Clears the customer text so the user has to pick again from the list.
            DataCombo2.Text = ""

            DataCombo2.Focus()
            Exit Function
        End If
        If Not IsDate(Data.Text) Then

            Data.Focus() : Exit Function

        End If
        If IsNt(C_Conto) Then
            DataCombo2.Focus()
            Exit Function
        End If
        Controlla = True
    End Function

    ''' <summary>
    ''' A committed pick stores the branch id, shows its item text and moves on to the account
    ''' combo.
    ''' </summary>
    Private Sub ComboSede_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboSede.SelectionChangeCommitted
        If ComboSede.SelectedValue Is Nothing Then Exit Sub
        C_SedeT = ComboSede.SelectedValue
        ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)
        DCBItem.Focus()
    End Sub
    ''' <summary>
    ''' A blank branch defaults to id 1 on entry. The city of the current branch is then shown and
    ''' selected for overtyping.
    ''' </summary>
    Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter
        If IsNt(C_SedeT) Then C_SedeT = 1
        If Not IsNt(C_SedeT) Then
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeT)
        End If
        ComboSede.Select(0, Len(ComboSede.Text))
    End Sub

    Private Sub ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then

            If Not IsNt(C_SedeT) Then
                ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeT)
                DCBItem.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Project ids above 10000001 take their branch from Sede_progetto and skip the branch combo.
    ''' Other ids enable the branch combo for a manual choice. For example, id 10000002 gets its
    ''' branch filled in and focus goes to the account, while id 5 sends focus to ComboSede.
    ''' </summary>
    Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcProgetto.SelectionChangeCommitted
        If DcProgetto.SelectedValue Is Nothing Then Exit Sub
        C_Progetto = DcProgetto.SelectedValue
        DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)
        If Not IsNt(C_Progetto) And C_Progetto > 10000001 Then
            Id_Progetto = C_Progetto
            Me.Cursor = System.Windows.Forms.Cursors.Default
            C_SedeT = Funzioni.Sede_progetto(Id_Progetto)
            If Not IsNt(C_SedeT) Then
                ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeT)
            End If
            DCBItem.Focus()
        ElseIf Not IsNt(C_Progetto) Then
            ComboSede.Enabled = True
            ComboSede.Enabled = True
            ComboSede.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Enter or Tab repeats the branch logic of the selection handler using the stored C_Progetto.
    ''' When IsNt holds for the project, nothing happens and focus stays put.
    ''' </summary>
    Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If IsNt(C_Progetto) Then

            ElseIf Not IsNt(C_Progetto) And C_Progetto > 10000001 Then
                Id_Progetto = C_Progetto
                C_SedeT = Funzioni.Sede_progetto(Id_Progetto)
                If Not IsNt(C_SedeT) Then
                    ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeT)
                End If
                DCBItem.Focus()
            Else
                ComboSede.Enabled = True
                ComboSede.Enabled = True
                ComboSede.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Selecting with the mouse maps the item text to tipoiva. The texts matched include the
    ''' leading space used by the items added in I_Nota_Shown.
    ''' </summary>
    Private Sub Combo4_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo4.SelectedIndexChanged
        Select Case Combo4.Text

            Case Is = " V  - Vendite"
                tipoiva = "V"
                Label5.Text = "Cliente"
            Case Is = " VR - Reso su Vendite"
                tipoiva = "VR"
                Label5.Text = "Cliente"

            Case Else
                tipoiva = "V"
                Label5.Text = "Cliente"
                Data.Focus()

        End Select
        Data.Focus()
    End Sub

    ''' <summary>
    ''' Stores the picked account. Focus moves to the amount only when IsNt does not hold for it.
    ''' </summary>
    Private Sub DCBItem_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCBItem.SelectionChangeCommitted
        If DCBItem.SelectedValue Is Nothing Then Exit Sub
        c_conto1 = DCBItem.SelectedValue
        DCBItem.Text = DCBItem.GetItemText(DCBItem.SelectedItem)
        If IsNt(c_conto1) Then Exit Sub
        PrezzoUnitario.Focus()
    End Sub
    ''' <summary>
    ''' Errors in looking up the account's display text are ignored, so entering the combo never
    ''' fails.
    ''' </summary>
    Private Sub DCBItem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem.Enter
        On Error Resume Next
        If Not IsNt(c_conto1) Then DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' +contoreport as nomeconto", "idconto", c_conto1)
        DCBItem.Select(0, Len(DCBItem.Text))
    End Sub

    Private Sub DCBItem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            ' An account id of 0 keeps focus on the combo, so the amount cannot be reached without
            ' an account.
            If c_conto1 = 0 Then DCBItem.Focus() : Exit Sub
            PrezzoUnitario.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Saves and prints the note. It runs, in order: the required-field checks, the period check, a
    ''' Yes/No confirmation, a dialog, counter allocation, the ledger and archive writes, a first
    ''' report call, a second dialog, and a second report call. After that it resets the form for
    ''' the next note.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

        ' Checks the fields in screen order and focuses the first one that is missing: date,
        ' customer, project, amount, description, then branch.
        If IsNt(Data.Text) OrElse Not IsDate(Data.Text) Then
            Data.Focus() : Exit Sub
        ElseIf IsNt(C_Contatto) Then
            DataCombo2.Focus() : Exit Sub
        ElseIf IsNt(C_Progetto) Then
            DcProgetto.Focus() : Exit Sub
        ElseIf IsNt(PrezzoUnitario.Text) Then
            PrezzoUnitario.Focus() : Exit Sub
        ElseIf IsNt(Articolo.Text) Then
            Articolo.Focus() : Exit Sub

        ElseIf IsNt(C_SedeT) Then
            ComboSede.Focus() : Exit Sub

        End If
        If IsNt(C_Contatto) Then Exit Sub

        Dim data1 As Date = CDate(Data.Text)
        Dim Data2 As Date = CDate(Data.Text)
        Dim DataContabileinizio As Double = 10000001
        Dim DataContabilefine As Double = 0
        If Not ControllaDate(data1, Data2, DataContabileinizio, DataContabilefine) Then

            MsgBox(S_WrongDate, MsgBoxStyle.Critical) : Data.Focus()
            Exit Sub
        End If

        ' Releases the shared recordsets before they are reopened below.
        Close_rrcd()
        If MsgBox(S_Sicuro, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then

            Exit Sub
        End If

        On Error GoTo errorHandler
        Err.Clear()
        ' Cancelling this dialog aborts before any counter is read. While errorHandler is active,
        ' an error here also ends in a silent exit.
        If CommonDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If
        If Not IsNt(Err) Then
            Exit Sub
        End If
        ' From here on an error shows its text and Resume Next carries on with the following
        ' statement. A failed step does not stop the later writes or the printing.
        On Error GoTo errHCont

' Reads the single transaction counter and proposes the next value. For example, contatore 120
' shows 121 in NumeroPrimaNota. Nothing is written to contatorepd until the update after the note
' counter step. The GoTo repeats the read while IsNt holds for the result.
Leggi_primanota:
        With rrcd1
            sql = "SELECT "
            sql = sql & vbCrLf & " contatore "
            sql = sql & vbCrLf & " From "
            sql = sql & vbCrLf & " contatorepd"

            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            NumeroPrimaNota.Text = .Fields("Contatore").Value + 1
            .Close()
            Nr_ContatorePn = NumeroPrimaNota.Text

        End With
        If IsNt(Nr_ContatorePn) Then GoTo Leggi_primanota

' Yearly note counter. An existing row for the year is incremented in place, so 41 gives note 42.
' A year with no row gets a new row starting at 1, dated with the note date. Update saves either
' case.
Leggi_contatore_note:

        With rrcd1
            sql = "SELECT "
            sql = sql & vbCrLf & " * "
            sql = sql & vbCrLf & " From "
            sql = sql & vbCrLf & " contatorend"
            sql = sql & vbCrLf & " where anno =" & Year(CDate(Data.Text))

            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                NumeroNota.Text = .Fields("Contatore").Value + 1
                .Fields("Contatore").Value = .Fields("Contatore").Value + 1
            Else
                .AddNew()
                .Fields("anno").Value = Year(CDate(Data.Text))
                .Fields("Descrizione").Value = "Note di Debito "
                .Fields("iddate").Value = Data.Text

                .Fields("Contatore").Value = 1
                NumeroNota.Text = .Fields("Contatore").Value

            End If
            .Update()
            .Close()
        End With
        If IsNt(NumeroNota) Then GoTo Leggi_contatore_note
        ' Stores the transaction number as an absolute value, not as an increment, taken from the
        ' text box filled above.
        sql = "update  "
        sql = sql & vbCrLf & " contatorepd"
        sql = sql & vbCrLf & " set  "
        sql = sql & vbCrLf & " contatore= " & NumeroPrimaNota.Text
        EseguiSqlComm(sql)

        ' Order matters here. Aggiorna_Iva needs Nr_ContatorePn and NumeroNota, and
        ' Aggiorna_Archivi sets C_IdNota, which CreaNotaDescrizione then reads.
        Aggiorna_Iva()
        Aggiorna_Archivi()

        Close_rrcd()
        Apri_SCTemp()

        Close_rrcd()

        CreaStampaNota()
        CreaNotaDescrizione(C_IdNota, CDate(Data.Text), PrezzoUnitario.Text, 0, NumeroNota.Text)
        ' Type V prints the "Nota" report and every other type prints "Accredito". The same report
        ' is called again with 2 after the second dialog.
        If tipoiva = "V" Then AccessReportFatture(Percorso_db, "Nota", 0)
        If tipoiva <> "V" Then AccessReportFatture(Percorso_db, "Accredito", 0)

        On Error GoTo errorHandler
        Err.Clear()
        If CommonDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If
        If Not IsNt(Err) Then
            Exit Sub
        End If
        On Error GoTo errHCont
        If tipoiva = "V" Then AccessReportFatture(Percorso_db, "Nota", 2)
        If tipoiva <> "V" Then AccessReportFatture(Percorso_db, "Accredito", 2)
        ' The save button stays disabled until Command3 starts a new note, so the same entry
        ' cannot be posted twice by clicking again.
        Command1.Enabled = False
        Azzera()

' Reached both by a jump from an error during a dialog and by normal fall-through after Azzera;
' either way the handler ends.
errorHandler:

        Exit Sub

errHCont:
        MsgBox(Err.Description)

        Resume Next
    End Sub
    ''' <summary>
    ''' Starts a new note: clears the fields and enables the save button again.
    ''' </summary>
    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        Azzera()
        Command1.Enabled = True
    End Sub

    Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress

        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If Not IsNt(C_Contatto) Then
                DataCombo3.Focus()
            End If
        End If
    End Sub

    Private Sub DataCombo3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo3.Enter

        With DataCombo3
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Stores the payment terms id and moves on to the description.
    ''' </summary>
    Private Sub DataCombo3_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo3.SelectionChangeCommitted
        If DataCombo3.SelectedValue Is Nothing Then Exit Sub
        C_Pagamento = DataCombo3.SelectedValue
        DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)
        Articolo.Focus()
    End Sub
    Private Sub DataCombo3_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo3.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            Articolo.Focus()
        End If
    End Sub
    Private Sub Articolo_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Articolo.Enter
        With Articolo
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' KeyData \ &amp;H10000 moves the Shift, Ctrl and Alt flags into the low bits. For example,
    ''' Ctrl+Down (&amp;H20028) gives 2 and is ignored. Only an unmodified Down arrow (40) or F3
    ''' (114) strips tabs from the description and, if text remains, moves on to the project.
    ''' </summary>
    Private Sub Articolo_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Articolo.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If (KeyCode = 40 Or KeyCode = 114) And Shift = 0 Then
            Articolo.Text = Replace(Articolo.Text, vbTab, "")
            If Not IsNt(Articolo.Text) Then
                DcProgetto.Focus()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Finds or creates the contatorend row for the note's year. It stores the note date in iddate
    ''' and copies it, without time, into Data_definitiva. A newly created row gets the year
    ''' appended to its description. Every error is ignored, and rrcd0 is left open for the caller's
    ''' Close_rrcd.
    ''' </summary>
    Private Sub MemorizzaData()
        On Error Resume Next
        If Not IsNt(Data.Text) Then
            sql = " select * from contatorend where anno = " & Year(CDate(Data.Text))
            rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            With rrcd0
                If .EOF Then
                    .AddNew()

                    .Fields("anno").Value = Year(CDate(Data.Text))
                    .Fields("Descrizione").Value = "Note di Debito " & .Fields("anno").Value
                End If
                .Fields("iddate").Value = Data.Text
                Data_definitiva = DateSerial(Year(.Fields("iddate").Value),
                                             Month(.Fields("iddate").Value),
                                             Day(.Fields("iddate").Value))
                .Update()
            End With
        End If
    End Sub
    ''' <summary>
    ''' Posts the note as two balancing partitadoppia rows sharing Nr_ContatorePn. The first is on
    ''' the customer's account and carries the VAT fields. The second is on the chosen account
    ''' c_conto1, with contact 0. For type V the amount goes to eurodepositi on the customer row and
    ''' europrelievi on the account row; for VR the sides are swapped.
    ''' </summary>
    Private Sub Aggiorna_Iva()
        Close_rrcd()
        ' The query only supplies an updatable keyset for AddNew; every value on the new rows
        ' comes from the form.
        rrcd1.Open("select * from partitadoppia where  idtransazione =0", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        On Error GoTo errH
        With rrcd1
            .AddNew()
            If tipoiva = "V" Then
                rrcd1.Fields("description").Value = "Nota N. " & NumeroNota.Text
                rrcd1.Fields("description").Value = rrcd1.Fields("description").Value & " " & Mid(DataCombo2.Text, 1, 40)
            Else
                rrcd1.Fields("description").Value = "Nota di Storno N. " & NumeroNota.Text
                rrcd1.Fields("description").Value = rrcd1.Fields("description").Value & " " & Mid(DataCombo2.Text, 1, 40)
            End If
            rrcd1.Fields("idContatto").Value = C_Contatto
            ' The customer's ledger account comes from IdContoRiLeggi, and its group from
            ' Conto_Collegato of that account.
            rrcd1.Fields("idconto").Value = IdContoRiLeggi(rrcd1.Fields("idContatto").Value)
            rrcd1.Fields("IdGruppo").Value = Conto_Collegato(rrcd1.Fields("idconto").Value)
            If tipoiva = "V" Or tipoiva = "AR" Or tipoiva = "RA" Or tipoiva = "VD" Then
                rrcd1.Fields("ImportoDepositi").Value = 0
                rrcd1.Fields("eurodepositi").Value = PrezzoUnitario.Text
                rrcd1.Fields("ImportoPrelievi").Value = 0
                rrcd1.Fields("europrelievi").Value = 0
            Else
                rrcd1.Fields("ImportoPrelievi").Value = 0
                rrcd1.Fields("europrelievi").Value = PrezzoUnitario.Text
                rrcd1.Fields("ImportoDepositi").Value = 0
                rrcd1.Fields("eurodepositi").Value = 0
            End If
            ' A negative amount is moved to the other column with its sign flipped. For example,
            ' type V with -50 leaves eurodepositi -50, the second check turns it into europrelievi
            ' 50, and eurodepositi becomes 0.
            If rrcd1.Fields("europrelievi").Value < 0 Then
                rrcd1.Fields("eurodepositi").Value = rrcd1.Fields("europrelievi").Value * -1
                rrcd1.Fields("europrelievi").Value = 0
            End If
            If rrcd1.Fields("eurodepositi").Value < 0 Then
                rrcd1.Fields("europrelievi").Value = rrcd1.Fields("eurodepositi").Value * -1
                rrcd1.Fields("eurodepositi").Value = 0
            End If
            If rrcd1.Fields("ImportoPrelievi").Value < 0 Then
                rrcd1.Fields("ImportoDepositi").Value = rrcd1.Fields("ImportoPrelievi").Value * -1
                rrcd1.Fields("ImportoPrelievi").Value = 0
            End If
            If rrcd1.Fields("ImportoDepositi").Value < 0 Then
                rrcd1.Fields("ImportoPrelievi").Value = rrcd1.Fields("ImportoDepositi").Value * -1
                rrcd1.Fields("ImportoDepositi").Value = 0
            End If
            rrcd1.Fields("dataTransazione").Value = Data.Text
            rrcd1.Fields("DataReport").Value = Data.Text
            rrcd1.Fields("Aliquota").Value = 0
            rrcd1.Fields("QuotaDeduzione").Value = 0
            rrcd1.Fields("IDPagamento").Value = C_Pagamento
            rrcd1.Fields("Spunta").Value = 0
            rrcd1.Fields("Correzione").Value = 0
            rrcd1.Fields("definito").Value = 0

            ' idprogetto is the project linked to the account, while idprogettorendiconto holds
            ' the project picked on the form.
            rrcd1.Fields("idprogetto").Value = Progetto_Collegato(rrcd1.Fields("idconto").Value)

            rrcd1.Fields("idprogettorendiconto").Value = C_Progetto

            rrcd1.Fields("IdValuta").Value = 1001

            rrcd1.Fields("idsede").Value = Id_SedeGlobale
            rrcd1.Fields("idsedecompetenza").Value = C_SedeT
            rrcd1.Fields("idsedeamm").Value = C_SedeT

            rrcd1.Fields("TassoCambio").Value = 1
            rrcd1.Fields("numerotransazione").Value = Nr_ContatorePn

            rrcd1.Fields("tipoiva").Value = tipoiva

            rrcd1.Fields("DataFattura").Value = Data.Text
            rrcd1.Fields("TraIva").Value = 1
            ' Either way the note number is stored as NumeroFattura, and DataFattura is the note
            ' date.
            If tipoiva = "V" Then rrcd1.Fields("NumeroFattura").Value = NumeroNota.Text
            If tipoiva <> "V" Then rrcd1.Fields("NumeroFattura").Value = NumeroNota.Text
        End With
        rrcd1.Update()
        ' Counter-entry row, which carries no VAT fields. The amount sits on the opposite side
        ' from the customer row, so the two rows balance.
        With rrcd1

            .AddNew()
            If tipoiva = "V" Then
                rrcd1.Fields("description").Value = "Nota N. " & NumeroNota.Text
                rrcd1.Fields("description").Value = rrcd1.Fields("description").Value & " " & Mid(DataCombo2.Text, 1, 40)
            Else
                rrcd1.Fields("description").Value = "Nota di Storno N. " & NumeroNota.Text
                rrcd1.Fields("description").Value = rrcd1.Fields("description").Value & " " & Mid(DataCombo2.Text, 1, 40)
            End If
            rrcd1.Fields("idconto").Value = c_conto1
            rrcd1.Fields("IdGruppo").Value = Conto_Collegato(rrcd1.Fields("idconto").Value)
            rrcd1.Fields("idContatto").Value = 0
            If tipoiva = "V" Or tipoiva = "AR" Or tipoiva = "RA" Or tipoiva = "VD" Then
                rrcd1.Fields("ImportoDepositi").Value = 0
                rrcd1.Fields("eurodepositi").Value = 0
                rrcd1.Fields("ImportoPrelievi").Value = 0
                rrcd1.Fields("europrelievi").Value = PrezzoUnitario.Text
            Else
                rrcd1.Fields("ImportoPrelievi").Value = 0
                rrcd1.Fields("europrelievi").Value = 0
                rrcd1.Fields("ImportoDepositi").Value = 0
                rrcd1.Fields("eurodepositi").Value = PrezzoUnitario.Text
            End If
            If rrcd1.Fields("europrelievi").Value < 0 Then
                rrcd1.Fields("eurodepositi").Value = rrcd1.Fields("europrelievi").Value * -1
                rrcd1.Fields("europrelievi").Value = 0
            End If
            If rrcd1.Fields("eurodepositi").Value < 0 Then
                rrcd1.Fields("europrelievi").Value = rrcd1.Fields("eurodepositi").Value * -1
                rrcd1.Fields("eurodepositi").Value = 0
            End If
            If rrcd1.Fields("ImportoPrelievi").Value < 0 Then
                rrcd1.Fields("ImportoDepositi").Value = rrcd1.Fields("ImportoPrelievi").Value * -1
                rrcd1.Fields("ImportoPrelievi").Value = 0
            End If
            If rrcd1.Fields("ImportoDepositi").Value < 0 Then
                rrcd1.Fields("ImportoPrelievi").Value = rrcd1.Fields("ImportoDepositi").Value * -1
                rrcd1.Fields("ImportoDepositi").Value = 0
            End If

            rrcd1.Fields("DataReport").Value = Data.Text
            rrcd1.Fields("idprogetto").Value = Progetto_Collegato(rrcd1.Fields("idconto").Value)

            rrcd1.Fields("idprogettorendiconto").Value = C_Progetto

            rrcd1.Fields("idsede").Value = Id_SedeGlobale
            rrcd1.Fields("idsedecompetenza").Value = C_SedeT
            rrcd1.Fields("idsedeamm").Value = C_SedeT

            rrcd1.Fields("TassoCambio").Value = 1
            rrcd1.Fields("numerotransazione").Value = Nr_ContatorePn
            rrcd1.Fields("IdValuta").Value = 1001
            rrcd1.Fields("dataTransazione").Value = Data.Text
            rrcd1.Fields("IDPagamento").Value = C_Pagamento
            rrcd1.Fields("Spunta").Value = 0
            rrcd1.Fields("Correzione").Value = 0
            rrcd1.Fields("definito").Value = 0

        End With
        rrcd1.Update()

        ' Once both rows are saved, close errors are ignored. The schedules are refreshed for this
        ' transaction and branch, and the year's note date is stored.
        On Error Resume Next
        rrcd1.Close()

        AggiornaScadenziari(Nr_ContatorePn, Id_SedeGlobale, False)

        MemorizzaData()
        Close_rrcd()

        Exit Sub
' Any failing statement in the posting is skipped without a message, and the next one runs.
errH:

        Resume Next
    End Sub
    ''' <summary>
    ''' Writes the note header to NotaIntestazione, then one NotaDescrizone row and one
    ''' Notadettaglio row linked to it through C_IdNota. Errors show their text and the remaining
    ''' statements still run.
    ''' </summary>
    Private Sub Aggiorna_Archivi()
        On Error GoTo errH
        rrcd1.Open("NotaIntestazione", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        With rrcd1
            .AddNew()
            If tipoiva = "V" Then
                ' The key is the branch as 2 digits, the year as 4, the note number as 5, then 1
                ' for type V or 2 otherwise. For example, branch 3 and note 42 in year YYYY give
                ' 03YYYY000421.
                .Fields("idnota").Value = Format(Id_SedeGlobale, "00") & Format(Year(CDate(Data.Text)), "0000") & Format(NumeroNota.Text, "00000") & "1"
                C_IdNota = Format(Id_SedeGlobale, "00") & Format(Year(CDate(Data.Text)), "0000") & Format(NumeroNota.Text, "00000") & "1"
            Else
                .Fields("idnota").Value = Format(Id_SedeGlobale, "00") & Format(Year(CDate(Data.Text)), "0000") & Format(NumeroNota.Text, "00000") & "2"
                C_IdNota = Format(Id_SedeGlobale, "00") & Format(Year(CDate(Data.Text)), "0000") & Format(NumeroNota.Text, "00000") & "2"
            End If
            .Fields("idContatto").Value = C_Contatto
            ' The company name is looked up from the contact id, while the address fields are
            ' copied from the form's text boxes.
            .Fields("nomesocietà").Value = F_RagioneSociale(.Fields("idContatto").Value)
            .Fields("indirizzo").Value = Indirizzo.Text
            .Fields("città").Value = DataCombo5.Text
            .Fields("statooprovincia").Value = statooprovincia.Text
            .Fields("cap").Value = Cap.Text
            .Fields("IdStato").Value = C_Stato

            .Fields("IDPagamento").Value = C_Pagamento

            .Fields("IdBanca").Value = C_Banca

            .Fields("numerotransazione").Value = Nr_ContatorePn
            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("dataTransazione").Value = Data.Text
            .Fields("TassoCambio").Value = 1
            .Fields("IdValuta").Value = 1001
            ' The header account is the customer's ledger account, the same one used on the first
            ' partitadoppia row.
            .Fields("idconto").Value = IdContoRiLeggi(.Fields("idContatto").Value)
            .Fields("ImportoNota").Value = PrezzoUnitario.Text
            .Fields("NumeroNota").Value = NumeroNota.Text
            .Fields("DataNota").Value = Data.Text

            .Update()

        End With
        rrcd1.Close()


        On Error GoTo errH

        ' The description row holds the trimmed Articolo text under the same key as the header.
        rrcd1.Open("select * from NotaDescrizone where idNota = 0 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        With rrcd1
            .AddNew()
            .Fields("idnota").Value = C_IdNota
            .Fields("Descrizione").Value = Trim(Articolo.Text)
            .Update()
        End With
        rrcd1.Close()
        On Error Resume Next
        ' The detail row records the amount, the picked project, the account and the row branch
        ' C_SedeT, whereas the header's idsede is Id_SedeGlobale.
        rrcd1.Open("select * from Notadettaglio where idNota = 0 ", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        With rrcd1
            .AddNew()

            On Error GoTo errH
            .Fields("idnota").Value = C_IdNota
            .Fields("PrezzoUnitario").Value = PrezzoUnitario.Text
            .Fields("TassoCambio").Value = 1
            .Fields("idprogetto").Value = C_Progetto
            .Fields("idconto").Value = c_conto1
            .Fields("idsede").Value = C_SedeT
            .Update()

        End With

        rrcd1.Close()

        Close_rrcd()

        Exit Sub
' Shows the error text, then resumes with the next statement, so later archive rows are still
' attempted.
errH:
        MsgBox(Err.Description)

        Resume Next
    End Sub
    ''' <summary>
    ''' Saves the current amount, project, branch and account into the per-PC temp table
    ''' tempdettaglioNota plus NomePc. Errore is set True first and cleared only after Update
    ''' succeeds. A caller therefore sees True whenever a validation check left early.
    ''' </summary>
    Private Sub Salvataggio_Contropartite()
        Errore = True

        On Error Resume Next
        If IsNt(tipoiva) Then


            Combo4.Focus()
            Exit Sub
        ElseIf IsNt(C_Progetto) Then
            DcProgetto.Focus()
            Exit Sub
        ElseIf IsNt(C_SedeT) Then
            ComboSede.Focus()
            Exit Sub
        ElseIf IsNt(c_conto1) Then
            DCBItem.Focus()
            Exit Sub

        ElseIf IsNt(Articolo.Text) Then
            Articolo.Focus()
            Exit Sub
        ElseIf Not IsDate(Data.Text) Then
            Data.Focus()
            Exit Sub

        ElseIf IsNt(DataCombo1.Text) Then
            DataCombo1.Focus()
            Exit Sub


        ElseIf Not IsDate(Data.Text) Then

            Data.Focus()
            Exit Sub
        ElseIf Not IsNumeric(PrezzoUnitario.Text) Then

            PrezzoUnitario.Focus()
            Exit Sub
        End If
        NomeTemp = "tempdettaglioNota" & NomePc
        ' The description is cut to its first 3000 characters.
        If Len(Articolo.Text) > 3000 Then Articolo.Text = Mid(Articolo.Text, 1, 3000)
        ' With no current row a new row is added with zero ids; otherwise the existing row is
        ' reopened and overwritten.
        If IsNt(N_riga) Then
            sql = "select * from " & NomeTemp
            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            rrcd1.AddNew()
            rrcd1.Fields("IdNotaDettaglio").Value = 0
            rrcd1.Fields("idnota").Value = 0
        Else
            sql = "select * from " & NomeTemp & " where idAutonumber=" & N_riga

            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            rrcd1.MoveFirst()
        End If
        rrcd1.Fields("PrezzoUnitario").Value = PrezzoUnitario.Text
        rrcd1.Fields("TassoCambio").Value = 1
        rrcd1.Fields("idprogetto").Value = C_Progetto
        rrcd1.Fields("idsede").Value = C_SedeT

        rrcd1.Fields("idconto").Value = c_conto1

        rrcd1.Update()
        Close_rrcd()
        Errore = False

    End Sub

    ''' <summary>
    ''' Assigning Nothing to a Double sets it to 0, which clears the row selections and the row key.
    ''' </summary>
    Private Sub Azzera_Riga()
        On Error Resume Next
        PrezzoUnitario.Text = FormatNumber(0, 2)
        N_riga = Nothing
        C_Progetto = Nothing
        C_SedeT = Nothing

        c_conto1 = Nothing
        DcProgetto.Text = ""
        ComboSede.Text = ""
        DCBItem.Text = ""
    End Sub
    ''' <summary>
    ''' Rebuilds the temp detail table and clears the customer, address, amount and description. The
    ''' date, the note type and C_Pagamento are not reset, so they carry over to the next note.
    ''' </summary>
    Private Sub Azzera()
        On Error Resume Next
        CreaTempDettaglioNota()
        NomeTemp = "TempDettaglioNota" & NomePc
        Azzera_Riga()
        C_descrizioneNota = "Rilevata Nota Nr."
        DataCombo2.Text = ""
        C_Contatto = Nothing

        S_IndMail = ""
        Totale_Iva = 0
        C_Stato = Nothing
        C_statoSpedizione = Nothing
        C_statoAmministrazione = Nothing


        PrezzoUnitario.Text = FormatNumber(0, 2)
        DataCombo2.Text = ""
        Indirizzo.Text = ""
        Cap.Text = ""
        DataCombo5.Text = ""
        statooprovincia.Text = ""
        Articolo.Text = ""

    End Sub
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Close_rrcd()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Stores the customer id and moves on to the payment terms once IsNt no longer holds for it.
    ''' </summary>
    Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted
        If DataCombo2.SelectedValue Is Nothing Then Exit Sub
        C_Contatto = DataCombo2.SelectedValue
        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
        If IsNt(C_Contatto) Then Exit Sub

        DataCombo3.Focus()
    End Sub
    ''' <summary>
    ''' Loads the customer's address into the form. A missing IdStato defaults all three state ids
    ''' to 1. The state's DescStato is shown in DataCombo1 and the payment description in
    ''' DataCombo3.
    ''' </summary>
    Private Sub Visualizza_Indirizzi()

        If IsNt(C_Contatto) Then Exit Sub

        sql = "Select * from contatti where idcontatto = " & C_Contatto

        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
        Dim rscombo As New Recordset

        If Not rrcd0.EOF Then
            With rrcd0
                ' Every field copy below ignores errors, so a null column leaves its control
                ' unchanged.
                On Error Resume Next
                Cap.Text = .Fields("cap").Value
                Indirizzo.Text = .Fields("indirizzo").Value
                If Not IsNt(.Fields("IdStato").Value) Then

                    C_Stato = .Fields("IdStato").Value
                    C_statoSpedizione = .Fields("IdStato").Value

                    C_statoAmministrazione = .Fields("IdStato").Value
                Else
                    C_Stato = 1
                    C_statoSpedizione = 1

                    C_statoAmministrazione = 1
                End If
                rscombo.Open("Select * from stati where idstato=" & C_Stato, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not rscombo.EOF Then
                    If Not IsNt(rscombo.Fields(1).Value) Then DataCombo1.Text = rscombo.Fields("DescStato").Value
                End If
                rscombo.Close()
                DataCombo5.Text = .Fields("città").Value
                statooprovincia.Text = .Fields("statooprovincia").Value
            End With
        End If

        rrcd0.Close()
        If Not IsNt(C_Pagamento) Then DataCombo3.Text = CaricaValore("condizionipagamento", "Descrizione", "Idpagamento", C_Pagamento)

        If IsNt(C_Stato) Then C_Stato = 1
        If IsNt(C_statoSpedizione) Then C_statoSpedizione = 1
        If IsNt(C_statoAmministrazione) Then C_statoAmministrazione = 1

        ' The state lookup runs again after the defaults, so a missing contact also ends with
        ' state 1 shown.
        rscombo.Open("Select * from stati where idstato=" & C_Stato, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rscombo.EOF Then
            If Not IsNt(rscombo.Fields(1).Value) Then DataCombo1.Text = rscombo.Fields("DescStato").Value
        End If
        rscombo.Close()

    End Sub

    ''' <summary>
    ''' F9 with Shift up clears the customer and Id_Fornitore, opens the anagrafica form and hides
    ''' this one.
    ''' </summary>
    Private Sub DataCombo2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo2.KeyUp

        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            C_Contatto = 0
            Id_Fornitore = 0
            LoadForm("anagrafica", True)
            Me.Hide()
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If

    End Sub

    ''' <summary>
    ''' The customer cannot be picked until the date is valid and DataDefinitivaLeggi accepts it;
    ''' otherwise focus goes back to the date.
    ''' </summary>
    Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter
        If Not IsDate(Data.Text) Then Data.Focus() : Exit Sub
        If Not DataDefinitivaLeggi(CDate(Data.Text)) Then Data.Focus() : Exit Sub
        If Not IsNt(C_Contatto) Then
            DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
        End If
        DataCombo2.Select(0, Len(DataCombo2.Text))
    End Sub

    ''' <summary>
    ''' On leaving, the payment defaults to the contact's idpagamento. When that is empty,
    ''' F_PagStandard supplies it, and its description is then shown.
    ''' </summary>
    Private Sub DataCombo2_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Leave
        If Not IsNt(C_Contatto) Then
            If Not IsNt(C_Contatto) Then
                If Not IsNt(CaricaValore("contatti", "idpagamento", "idcontatto", C_Contatto)) Then
                    C_Pagamento = CaricaValore("contatti", "idpagamento", "idcontatto", C_Contatto)
                Else
                    C_Pagamento = F_PagStandard()
                End If
                DataCombo3.Text = CaricaValore("condizionipagamento ", "Descrizione", "Idpagamento", C_Pagamento)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets type V, reopens the temp structures through Apri_SCTemp and puts focus on the date.
    ''' </summary>
    Private Sub Carica_Apertura()
        tipoiva = "V"
        Close_rrcd()
        Apri_SCTemp()
        On Error Resume Next

        Data.Enabled = True
        Data.Enabled = True

        On Error Resume Next
        Data.Focus()
    End Sub
    ''' <summary>
    ''' Setup order: captions are translated, the temp detail table is created and the default
    ''' branch is set. Then the account, branch, payment and customer combos are filled, the two
    ''' note types are added, and the project combo is loaded. Finally focus goes to the note type.
    ''' </summary>
    Private Sub I_Nota_Shown(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Shown
        On Error Resume Next

        TraduciFormI_Nota()


        CreaTempDettaglioNota()
        NomeTemp = "TempDettaglioNota" & NomePc
        C_SedeT = Id_SedeGlobale
        If Not IsNt(C_SedeT) Then ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeT)

        NomeTemp = "tempdettaglioNota" & NomePc
        CaricaConti()
        CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaCB(DataCombo3, "SELECT Idpagamento, Descrizione From condizionipagamento ORDER BY  Descrizione", "descrizione", "idpagamento")
        sql = "SELECT IdContatto, nomesocietà as NomeSocietà,  Città,idgruppo,idpagamento,idgruppo From contatti  ORDER BY nomesocietà,  Città"
        CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")

        With Combo4
            .Items.Add(" V  - Vendite")
            .Items.Add(" VR - Reso su Vendite")
        End With
        ' tipoiva is set directly, so type V is the default whatever the combo text matches.
        tipoiva = "V"
        Combo4.Text = "V  - Vendite"

        Carica_Apertura()
        CreaStampaNota()
        CaricaValoriControlli.CaricaCB(DcProgetto,
                                       "SELECT ID, titolobreve From progetti   ORDER BY titolobreve",
                                       "TitoloBreve",
                                       "id")
        Data.Enabled = True
        Combo4.Focus()
    End Sub

    ''' <summary>
    ''' Closing releases the shared recordsets and returns to the previous form through Back_Form.
    ''' </summary>
    Private Sub I_Nota_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        On Error Resume Next
        Close_rrcd()
        Back_Form()
    End Sub

    Private Sub PrezzoUnitario_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PrezzoUnitario.Enter
        With PrezzoUnitario
        End With
        With PrezzoUnitario
            .Select(0, Len(.Text))
        End With

    End Sub
    ''' <summary>
    ''' Enter or Tab passes the amount through ControllaVirgola by reference, then formats it to two
    ''' decimals in the current culture (1234.5 becomes "1,234.50" under en-US) and moves to the
    ''' save button. An empty amount becomes 0 formatted.
    ''' </summary>
    Private Sub PrezzoUnitario_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles PrezzoUnitario.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            Err.Clear()
            If Not IsNt(PrezzoUnitario.Text) Then
                ImportoConVirgola = PrezzoUnitario.Text
                ControllaVirgola(ImportoConVirgola)
                PrezzoUnitario.Text = FormatNumber(ImportoConVirgola, 2)
                Command1.Focus()
            Else
                PrezzoUnitario.Text = FormatNumber(0, 2)
            End If

        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Sets the captions for Id_LinguaClient EN, ES, PO or FR, with Italian for any other value. It
    ''' does nothing unless IsLd accepts the form name.
    ''' </summary>
    Private Sub TraduciFormI_Nota()
        Dim nomeform As String

        On Error Resume Next
        nomeform = "I_Nota"
        If Not IsLd(nomeform) Then Exit Sub
        Select Case Id_LinguaClient
            Case "EN"
                Label1.Text = "Date"
                Label10.Text = "Address"
                Label11.Text = "Country"
                Label12.Text = "Distr"
                Label15.Text = "Amount"
                Label18.Text = "Kind of Note"
                Label2.Text = "Book Keeping"
                Label20.Text = "Branch"
                Label21.Text = "Account"
                Label25.Text = "Description"
                Label27.Text = "Terms of Payment"
                Label4.Text = "Town"
                Label5.Text = "Debitor"
                Label6.Text = "ZIP Code"
                Label8.Text = "Print Debit Note"
                Label9.Text = "Project"
            Case "ES"
                Label1.Text = "Fecha"
                Label10.Text = "Dirección"
                Label11.Text = "Pays"
                Label12.Text = "Prov"
                Label15.Text = "Importe"
                Label18.Text = "Tipo Nota"
                Label2.Text = "Contabilidad"
                Label20.Text = "Rama"
                Label21.Text = "Cuenta"
                Label25.Text = "Descripción"
                Label27.Text = "Forma de pago"
                Label4.Text = "Ciudad"
                Label5.Text = "Cliente"
                Label6.Text = "C.A.P."
                Label8.Text = "Imprimir Nota de Débito"
                Label9.Text = "Proyecto"
            Case "PO"
                Label1.Text = "Data"
                Label10.Text = "Endereço"
                Label11.Text = "Paìs"
                Label12.Text = "Prov"
                Label15.Text = "Valor"
                Label18.Text = "Tipo Nota"
                Label2.Text = "Contabilidade"
                Label20.Text = "Filial"
                Label21.Text = "Conta"
                Label25.Text = "Descrição"
                Label27.Text = "Forma de Pagamento"
                Label4.Text = "Cidade"
                Label5.Text = "Cliente"
                Label6.Text = "C.E.P."
                Label8.Text = "Imprimir Nota de carga"
                Label9.Text = "Projeto"
            Case "FR"
                Label1.Text = "Date"
                Label10.Text = "Adresse"
                Label11.Text = "Pays"
                Label12.Text = "Prov"
                Label15.Text = "Montant"
                Label18.Text = "Type note"
                Label2.Text = "Comptabilité"
                Label20.Text = "Branche"
                Label21.Text = "Compte"
                Label25.Text = "Description"
                Label27.Text = "Modes de paie"
                Label4.Text = "Ville"
                Label5.Text = "Client"
                Label6.Text = "CODE P."
                Label8.Text = "Imprimer Note de frais"
                Label9.Text = "Projet"
            Case Else

                Label1.Text = "Data"
                Label10.Text = "Indirizzo"
                Label11.Text = "Stato"
                Label12.Text = "Prov"
                Label15.Text = "Importo"
                Label18.Text = "Tipo Nota"
                Label2.Text = "Prima Nota"
                Label20.Text = "Sede"
                Label21.Text = "Conto"
                Label25.Text = "Descrizione"
                Label27.Text = "Modalità pagamento"
                Label4.Text = "Città"
                Label5.Text = "Cliente"
                Label6.Text = "C.A.P."
                Label8.Text = "Stampa Nota di Addebito"
                Label9.Text = "Progetto"
        End Select


    End Sub
End Class
