' Records a transfer between accounts. Command1_Click checks the date, description, project, bank,
' currency and amounts, and picks the transfer account from the selected currency. It then writes
' the transaction number into partitadoppiaCollegate for the current site and resets the form. The
' C_ fields, C_Valuta_1 above all, are shared state: the combo handlers set them and the save
' reads them. The DataCombo2 selection decides both the transfer account and which amount field
' gets focus next.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Friend Class TransfersALocoCorrezione
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Set to False after a successful save; nothing else in this file reads or sets it.
    ''' </summary>
    Dim Salvataggio_dati As Boolean

    Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' gestisce il codice ascii del tasto premuto
        If KeyAscii = 13 Or KeyAscii = 9 Then
            ' Enter (13) or Tab (9) moves to the description only when IsNt(C_SedeAmm) is false.
            If Not IsNt(C_SedeAmm) Then Descrizione.Focus()
        End If
    End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' Errors are ignored during validation; each failed check focuses the field to correct and
        ' leaves without saving.
        On Error Resume Next
        If Not IsDate(Iddate.Text) Then
            Iddate.Focus()
            Exit Sub
        End If
        If IsNt(Descrizione.Text) Then
            MsgBox(S_NonCompleto())
            Descrizione.Focus()
            Exit Sub
        End If
        If IsNt(C_ProgettoRendiconto) Then
            DcProgetto.Focus()
            Exit Sub
        End If
        ' The expense account is demanded only when a charge has been typed into
        ' TransfersChargeValuta.
        If IsNt(C_ContoSpese) And Not IsNt(TransfersChargeValuta.Text) Then
            DcSpese.Focus()
            Exit Sub
        End If
        If IsNt(C_idgruppo2) Then
            DCBanca1.Focus()
            Exit Sub
        End If
        If IsNt(C_contobanca) Then
            DCBanca1.Focus()
            Exit Sub
        End If
        If IsNt(C_Valuta_1) Then
            DataCombo2.Focus()
            Exit Sub
        End If
        ' Same rule as DataCombo2_SelectionChangeCommitted (1001 takes F_ContoInvii, any other
        ' currency F_ContoTransfers), repeated here for when the combo's own handler did not run.
        If C_Valuta_1 = 1001 Then
            C_ContoTransfers = F_ContoInvii
            Combo4.Text = CaricaValore("Conti", "nomeconto", "idconto", C_ContoTransfers)
        Else
            C_ContoTransfers = F_ContoTransfers()
            Combo4.Text = CaricaValore("Conti", "nomeconto", "idconto", C_ContoTransfers)
        End If
        If IsNt(C_ContoTransfers) Then
            MsgBox(S_WarnAccTransfers)
            Exit Sub
        End If
        If IsNt(C_ContoSpese) And Not IsNt(TransfersChargeValuta.Text) Then
            DcSpese.Focus()
            Exit Sub
        End If
        ' ControllaDate gets the same date as both start and end, checked against the project and
        ' site.
        Dim d1 As Date = CDate(Iddate.Text)
        Dim data2 As Date = CDate(Iddate.Text)
        If Not ControllaDate(d1, data2, C_ProgettoRendiconto, Sede_Passaggio) Then

            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Iddate.Focus()
            Exit Sub
        End If

        If Not IsNumeric(grossTransferred.Text) Then
            MsgBox(S_NonCompleto)
            grossTransferred.Focus()
            Exit Sub
        End If
        If Not IsNumeric(NetTransferred.Text) Then
            MsgBox(S_NonCompleto)
            NetTransferred.Focus()
            Exit Sub
        End If
        If IsNt(C_Valuta_1) Then
            MsgBox(S_NonCompleto)
            DataCombo2.Focus()
            Exit Sub
        End If
        If IsNt(Descrizione.Text) Then
            MsgBox(S_NonCompleto)
            Descrizione.Focus()
            Exit Sub
        End If


        ' From here on, an error jumps to ErrSalva instead of being skipped.
        On Error GoTo ErrSalva
        Cursor = System.Windows.Forms.Cursors.AppStarting
        Aggiorna_Lgg()

        MsgBox(Numerotransazione.Text)

        Close_rrcd()
        ' The fallback to Id_SedeGlobale must come first, because the site is used both in the
        ' query and in a new row.
        If IsNt(Sede_Passaggio) Then Sede_Passaggio = Id_SedeGlobale
        Dim rs As ADODB.Recordset = rrcd1
        ' The transaction number goes in as a parameter, while the site is joined into the text. A
        ' keyset cursor with pessimistic locking lets the found row be edited in place.
        sql = "select * from partitadoppiaCollegate"
        sql = sql & vbCrLf & " where (numerotransazione = ?" & vbCrLf
        sql = sql & ") and  idsede = " & Sede_Passaggio
        Dim cmd As New ADODB.Command
        cmd.ActiveConnection = cn
        cmd.CommandText = sql
        cmd.Parameters.Append(cmd.CreateParameter("numerotransazione", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, 255, Numerotransazione.Text))
        rs.Open(cmd, , CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' With no row for this number and site, a new one is added with the site and the form name
        ' cut to 100 characters.
        If rs.EOF Then
            rs.AddNew()
            rs("idsede").Value = Sede_Passaggio
            rs("Form").Value = Strings.Left(Me.Name, 100)
        End If
        ' All four numbers are zeroed before the main one is set, so a text of "57" leaves 57, 0,
        ' 0, 0, and an empty text leaves all four at 0.
        rs("numerotransazione").Value = 0
        rs("NumeroTransazione1").Value = 0
        rs("NumeroTransazione2").Value = 0
        rs("NumeroTransazione3").Value = 0
        If Not IsNt(Numerotransazione.Text) Then rs("numerotransazione").Value = Numerotransazione.Text
        rs.Update()
        rs.Close()
        rs = Nothing
        Close_rrcd()
        On Error Resume Next


        ' Null amounts across all of partitadoppia become 0. Each statement runs on its own, and
        ' failures are ignored under Resume Next.
        EseguiSqlComm("update partitadoppia set importodepositi = 0 where importodepositi is null")
        EseguiSqlComm("update partitadoppia set importoprelievi = 0 where importoprelievi is null")
        EseguiSqlComm("update partitadoppia set eurodepositi = 0 where eurodepositi is null")
        EseguiSqlComm("update partitadoppia set europrelievi = 0 where europrelievi is null")


        ' After saving, the transfer account returns to F_ContoInvii before Azzera clears the
        ' fields.
        C_ContoTransfers = F_ContoInvii
        Combo4.Text = CaricaValore("Conti", "nomeconto", "idconto", C_ContoTransfers)
        Azzera()
        Cursor = System.Windows.Forms.Cursors.Default
        Salvataggio_dati = False
        ' The form closes itself only when TreatForms.IsLd is true for e_Transferhq.
        If TreatForms.IsLd("e_Transferhq") Then Me.Close()
L0:
        Exit Sub
ErrSalva:
        Cursor = System.Windows.Forms.Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical)
        ' Resumes at L0 so the error path leaves through the same Exit Sub.
        Resume L0
    End Sub

    Private Sub Command1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Enter
        ' Entering the save button refreshes the bank text as the account name followed by
        ' contoreport for C_contobanca.
        DCBanca1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contobanca)
    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Close()

    End Sub
    'sceglie fra la trasformata in spesa, con soldi in loco
    'o con soldi inviati per la spesa trasformata
    Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted
        ' With no selection, the currency and account are left as they were.
        If DataCombo2.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_Valuta_1 = DataCombo2.SelectedValue
        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
        ' For 1001 focus goes to the gross amount; for any other currency it goes to
        ' AmountInCurrency.
        If C_Valuta_1 = 1001 Then
            C_ContoTransfers = F_ContoInvii
            Combo4.Text = CaricaValore("Conti", "nomeconto", "idconto", C_ContoTransfers)
            grossTransferred.Focus()
        Else
            C_ContoTransfers = F_ContoTransfers()
            Combo4.Text = CaricaValore("Conti", "nomeconto", "idconto", C_ContoTransfers)
            AmountInCurrency.Focus()
        End If
    End Sub

    Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter or Tab applies the same focus rule, based on the C_Valuta_1 already stored.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If C_Valuta_1 = 1001 Then
                grossTransferred.Focus()
            Else
                AmountInCurrency.Focus()
            End If
        End If
    End Sub
End Class
