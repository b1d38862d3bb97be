' Collects a transfer's date, amount, project and accounts, and saves them as one row of the
' Transfershq table. Enter or Tab in each field validates it, then enables and focuses the next
' step: date to project, amount to bank account, bank account or expense account to the next
' control. Selection handlers copy the chosen account ids into shared variables such as
' C_ContoCredito and C_ContoSpese, which Salvataggio_C reads with Id_Transferhq, Sede_Passaggio
' and other shared values. The Carica_Conti methods and Shift shortcuts fill DcSpese with
' different account lists. Closing clears the shared transfer state before returning to the
' previous form.
Imports VB = Microsoft.VisualBasic
Partial Friend Class TransfersAcquistoValutaCorr
    Inherits System.Windows.Forms.Form

    Private Sub TransfersAcquistoValutaCorr_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Errors are ignored here so that Back_Form still runs if clearing any of the shared
        ' values fails.
        On Error Resume Next
        ' These shared values pick the site and the existing row for the next save, so they are
        ' cleared when the form closes.
        N_transizione = 0
        Sede_Passaggio = 0
        Id_Transferhq = 0
        N_transizione = 0
        Sede_Passaggio = 0
        Id_Transferhq = 0
        Back_Form()
    End Sub


    Private Sub Grossbirr_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles grossbirr.Enter
        With grossbirr
            .Select(0, Len(.Text))
        End With
    End Sub


    Private Sub Grossbirr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles grossbirr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Only Enter (13) and Tab (9) trigger validation; every other key is passed through
        ' unchanged.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNumeric(grossbirr.Text) Then
                ' The text is compared to 0 by numeric conversion, so a zero amount keeps the
                ' focus here and the user cannot move on.
                If grossbirr.Text = 0 Then
                    grossbirr.Focus()
                Else
                    Dim Appoingg As String
                    Appoingg = grossbirr.Text
                    ' The text goes through ControllaVirgola before FormatNumber shows two
                    ' decimals, for example 1234.5 as 1,234.50 under a culture that uses comma
                    ' grouping.
                    ControllaVirgola(Appoingg)
                    grossbirr.Text = FormatNumber(Appoingg, 2)
                    DcBanca2.Focus()
                End If
            Else
                ' Non-numeric text is selected whole so the next keystroke replaces it.
                With grossbirr
                    .Select(0, Len(.Text))
                End With
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub


    Private Sub Iddate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Iddate.Enter
        With Iddate
            .Select(0, Len(.Text))
        End With
    End Sub


    Private Sub Iddate_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Iddate.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            ' An empty date leaves the handler at once, with no validation and no change of focus.
            If IsNt(Iddate.Text) Then GoTo EventExitSub
            Val_Data = Iddate.Text
            ' Formatta_data sets valida and may rewrite Val_Data; the rewritten text is copied
            ' back into the box only when valida is set.
            Formatta_data(Val_Data, valida)
            If Not valida And Not IsNt(Val_Data) Then
                With Iddate
                    .Select(0, Len(.Text))
                End With
            Else
                If valida Then Iddate.Text = Val_Data
                ' The date is passed as both ends of the range, with project 10000001 and
                ' Sede_Passaggio; only an accepted date enables the project picker.
                If Not ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), 10000001, Sede_Passaggio) Then
                    MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                    Iddate.Focus()
                Else
                    DcProgetto.Enabled = True
                    DcProgetto.Focus()
                End If
            End If
        End If
EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub


    Private Sub Salvataggio_C()
        Dim Appoggio As ADODB.Recordset
        Appoggio = New ADODB.Recordset
        ' With no current transfer id a new row is added and stamped with Sede_Passaggio as
        ' IdSede1; otherwise the existing row is reopened by id for editing.
        If IsNt(Id_Transferhq) Then
            TblInput = "Select * from Transfershq "
            rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            rrcd1.AddNew()
            rrcd1.Fields("IdSede1").Value = Sede_Passaggio

        Else
            TblInput = "Select * from Transfershq where id=" & Id_Transferhq
            rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        End If

        With rrcd1
            ' This stays in effect for the rest of the method. A field that cannot be set,
            ' including a non-numeric text, or a failed Update stops the save and is shown.
            On Error GoTo ErrSalvataggio
            .Fields("Iddate").Value = Iddate.Text
            ' Gross and net both take NettoCambiato and the charges are fixed at zero, so the two
            ' amounts always match.
            .Fields("grossTransferred").Value = NettoCambiato.Text
            .Fields("Transfercharges").Value = 0
            .Fields("NetTransferred").Value = NettoCambiato.Text
            .Fields("grossbirr").Value = grossbirr.Text
            .Fields("bankcharges").Value = 0

            ' Received repeats the grossbirr amount.
            .Fields("Received").Value = grossbirr.Text

            ' Adding 0 forces the texts to numbers before dividing. Example: grossbirr 5500 and
            ' NettoCambiato 100 give a rate of 55, rounded to six decimals.
            .Fields("ExchangeRate").Value = Math.Round((grossbirr.Text + 0) / (NettoCambiato.Text + 0), 6)
            ' An empty transaction number leaves that field as it is, so an edit keeps the earlier
            ' value.
            If Not IsNt(Numerotransazione_C.Text) Then .Fields("numerotransazione").Value = Numerotransazione_C.Text
            .Fields("idprogetto").Value = C_ProgettoRendiconto

            .Fields("IDContoBanca").Value = C_ContoCredito
            .Fields("IDContoSpese").Value = 0
            ' The transferred currency is fixed at 1001 with a rate of 1; the currency actually
            ' loaded comes from C_ValutaCredito.
            .Fields("Valuta").Value = 1001
            .Fields("ExchangeRateAltraValuta").Value = 1
            .Fields("TransferChargesAV").Value = 0
            .Fields("ValutaCaricata").Value = C_ValutaCredito
            .Fields("idsede").Value = C_SedeC
            .Fields("idgruppo1").Value = 0
            .Fields("idgruppo2").Value = 0
            .Fields("idgruppo3").Value = 0
            ' An empty administrative site falls back to C_SedeC, and the shared variable keeps
            ' that value afterwards.
            If IsNt(C_SedeAmm) Then C_SedeAmm = C_SedeC
            .Fields("IdSedeAmm").Value = C_SedeAmm
            .Fields("IdProgettoAdmin").Value = C_Contatto
        End With

        ' The first Update writes the row so IdAutonumber exists before the id is built from it.
        rrcd1.Update()
        '   questo passaggio serve per sapere l'id definitivo. #################
        rrcd1.Fields("id").Value = rrcd1.Fields("IdSede1").Value * 10000000 + rrcd1.Fields("IdAutonumber").Value
        rrcd1.Update()
        Close_rrcd()
        Exit Sub
ErrSalvataggio:
        ' Command1_Click shows the error and undoes the save.
        Dim ErroreSalvataggio As Exception = Err.GetException()
        ' A field edit still pending is cancelled before the recordset is closed, so a partly
        ' filled row is not written, and the error is then rethrown to the caller.
        If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
        Close_rrcd()
        Throw ErroreSalvataggio
    End Sub


    Private Sub Carica_Conti_C_spese()
        TblInput = "select "
        TblInput = TblInput & " IdConto, "
        TblInput = TblInput & " NomeConto + ' ' +  contoreport as NomeConto,"
        TblInput = TblInput & " IdProgetto,"
        TblInput = TblInput & " IdGruppoCoge,"
        TblInput = TblInput & " conti.IDTipoConto, "
        TblInput = TblInput & " conti.idmastro,  "
        TblInput = TblInput & " gruppicoge.budgetitem"
        TblInput = TblInput & " from conti "
        TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
        TblInput = TblInput & " WHERE  "
        ' Like with no wildcards here works as an exact match on the lowercased company name, and
        ' that company lists by budget item prefix instead of idmastro 4.
        If Not LCase(Nome_Azienda) Like "clienteesempio" Then
            TblInput = TblInput & " (conti.idmastro = 4"
        Else
            TblInput = TblInput & " (gruppicoge.budgetitem like '050.030%'"
        End If
        ' The first group keeps accounts of project 10000001 and drops report codes ending in .0
        ' and any idmastro above 4.
        TblInput = TblInput & " and conti.idprogetto = 10000001"
        TblInput = TblInput & " and not conti.contoreport like '%.0'"
        TblInput = TblInput & " and  not conti.idmastro>4)"

        ' Accounts of the reporting project are added with OR only when its number is above
        ' 10000001, the general project.
        If Not IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
            TblInput = TblInput & " or "
            TblInput = TblInput & " (conti.idprogetto = " & C_ProgettoRendiconto
            TblInput = TblInput & " and conti.contoreport not like '%.0'"
            TblInput = TblInput & " and  not conti.idmastro>4)"
        End If
        TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport,budgetitem "

        ' DcSpese shows NomeConto and returns idconto as its selected value.
        CaricaCB(DcSpese, TblInput, "NomeConto", "idconto")

        On Error Resume Next
        On Error Resume Next
        ' The three combos get back the labels of the stored account ids; an error on any of these
        ' lines skips only that line.
        DcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoSpese)
        DCBanca1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoDebito)
        DcBanca2.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoCredito)
    End Sub
    Private Sub Carica_Conti_C()
        ' Without a reporting project the list is not reloaded and DcSpese keeps its current
        ' items.
        If IsNt(C_ProgettoRendiconto) Then Exit Sub
        TblInput = "select "
        TblInput = TblInput & " IdConto, "
        TblInput = TblInput & " NomeConto + ' ' +  contoreport as NomeConto,"
        TblInput = TblInput & " IdProgetto,"
        TblInput = TblInput & " IdGruppoCoge,"
        TblInput = TblInput & " conti.IDTipoConto, "
        TblInput = TblInput & " conti.idmastro,  "
        TblInput = TblInput & " gruppicoge.budgetitem"
        TblInput = TblInput & " from conti "
        TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
        TblInput = TblInput & " WHERE  "
        TblInput = TblInput & " (conti.idprogetto = " & C_ProgettoRendiconto
        TblInput = TblInput & " and not conti.contoreport   like '%.0'"
        TblInput = TblInput & " and  not conti.idmastro>4)"
        ' Unlike Carica_Conti_C_spese, only the reporting project's accounts are listed, sorted by
        ' budget item first.
        TblInput = TblInput & " ORDER BY  budgetitem, NomeConto + ' ' +  contoreport "

        CaricaCB(DcSpese, TblInput, "NomeConto", "idconto")

        On Error Resume Next
        On Error Resume Next
        DcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoSpese)
        DCBanca1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoDebito)
        DcBanca2.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoCredito)
    End Sub

    Private Sub DCBanca2_SelectionChangeCommitted(
                ByVal sender As Object,
                ByVal e As System.EventArgs) Handles DcBanca2.SelectionChangeCommitted
        If DcBanca2.SelectedValue Is Nothing Then Exit Sub
        ' The chosen id becomes C_ContoCredito, which Salvataggio_C stores as IDContoBanca; save
        ' is enabled only after this.
        C_ContoCredito = DcBanca2.SelectedValue
        DcBanca2.Text = DcBanca2.GetItemText(DcBanca2.SelectedItem)
        Command1.Enabled = True
        Command1.Focus()
    End Sub

    Private Sub DCBanca2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcBanca2.KeyPress
        ' Enter or Tab enables save even when no bank account has been selected in this session.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            Command1.Enabled = True
            Command1.Focus()
        End If
    End Sub


    Private Sub DcSpese_SelectionChangeCommitted(
                ByVal sender As Object,
                ByVal e As System.EventArgs) Handles DcSpese.SelectionChangeCommitted
        If DcSpese.SelectedValue Is Nothing Then Exit Sub
        ' DataCombo2 is enabled only once an expense account id is set.
        C_ContoSpese = DcSpese.SelectedValue
        DcSpese.Text = DcSpese.GetItemText(DcSpese.SelectedItem)
        If Not IsNt(C_ContoSpese) Then
            DataCombo2.Enabled = True
            DataCombo2.Focus()
        End If
    End Sub


    Private Sub DcSpese_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcSpese.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            On Error Resume Next
            If Not IsNt(C_ContoSpese) Then
                DataCombo2.Enabled = True
                DataCombo2.Focus()
            End If
        End If
    End Sub

    Private Sub DcSpese_KeyUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcSpese.KeyUp
        ' Shift+B lists accounts with the report code first and also drops codes ending in .00;
        ' with no reporting project there is no WHERE clause, so every account is listed.
        If eventArgs.Shift And eventArgs.KeyCode = System.Windows.Forms.Keys.B Then
            Stringa = " and not (ContoReport like '%.0')  and not (ContoReport like '%.00')"

            TblInput = "select "
            TblInput = TblInput & " IdConto, "
            TblInput = TblInput & " contoreport + ' ' + NomeConto  as NomeConto,"
            TblInput = TblInput & " contoreport,"
            TblInput = TblInput & " IdProgetto,"
            TblInput = TblInput & " IdGruppoCoge,"
            TblInput = TblInput & " conti.IDTipoConto, "
            TblInput = TblInput & " conti.idmastro,  "
            TblInput = TblInput & " gruppicoge.budgetitem"
            TblInput = TblInput & " from conti "
            TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
            If Not IsNt(C_ProgettoRendiconto) Then
                TblInput = TblInput & " WHERE "
                TblInput = TblInput & " (conti.idprogetto = " & C_ProgettoRendiconto & Stringa & ")"
            End If
            TblInput = TblInput & " ORDER BY contoreport + ' ' +  NomeConto "

            CaricaCB(DcSpese, TblInput, "NomeConto", "idconto")

            On Error Resume Next
        End If

        ' Shift+F runs the same filter with the name first, then shows the stored expense account
        ' again.
        If eventArgs.Shift And eventArgs.KeyCode = System.Windows.Forms.Keys.F Then
            Stringa = " and not (ContoReport like '%.0')  and not (ContoReport like '%.00')"

            TblInput = "select "
            TblInput = TblInput & " IdConto, "
            TblInput = TblInput & " NomeConto + ' ' +  contoreport as NomeConto,"
            TblInput = TblInput & " contoreport,"
            TblInput = TblInput & " IdProgetto,"
            TblInput = TblInput & " IdGruppoCoge,"
            TblInput = TblInput & " conti.IDTipoConto, "
            TblInput = TblInput & " conti.idmastro,  "
            TblInput = TblInput & " gruppicoge.budgetitem"
            TblInput = TblInput & " from conti "
            TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
            If Not IsNt(C_ProgettoRendiconto) Then
                TblInput = TblInput & " WHERE "
                TblInput = TblInput & " (conti.idprogetto = " & C_ProgettoRendiconto & Stringa & ")"
            End If
            TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "

            CaricaCB(DcSpese, TblInput, "NomeConto", "idconto")

            On Error Resume Next
            If Not IsNt(C_ContoSpese) Then
                With DcSpese
                    .Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_ContoSpese)
                End With
            End If

        End If
        ' Shift+R restores the default list from Carica_Conti_C and shows the stored expense
        ' account again.
        If eventArgs.Shift And eventArgs.KeyCode = System.Windows.Forms.Keys.R Then
            Carica_Conti_C()
            If Not IsNt(C_ContoSpese) Then
                With DcSpese
                    .Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_ContoSpese)
                End With
            End If
        End If
    End Sub
End Class
