' Code-behind for a form that lists ledger transfer movements in DataGrid1 and acts on them from
' the keyboard. Ctrl shortcuts on the grid tick or untick rows in partitadoppia, switch the ticked
' filter, print a cover sheet, delete a transaction after VAT and date checks, or copy the current
' row into one of three transfer entry forms and hide this one. Most actions leave through
' Ridimensiona() after they change data. The date, office and currency controls store their
' choices in shared fields such as Val_Data, C_SedeAmm and C_Valuta. The Resize handler keeps the
' grid and header label fitted to the form.
Imports System.Data.SqlClient
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.Windows.Forms.DataGridViewCellStyle
Imports System.Windows.Forms.DataGridView

Partial Friend Class Movimenti_mastri_trasf
    Inherits System.Windows.Forms.Form


    Private Sub DataGrid1_KeyUp(eventSender As System.Object, eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        ' Under On Error Resume Next a failing statement is skipped and the handler carries on, so
        ' no branch below stops on a bad cell or an empty grid.
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub

        ' The first visible row and the current row are stored in shared fields before any branch
        ' runs; if CurrentRow is Nothing, the assignment just fails and PosDgv1 keeps its old
        ' value.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        ' F12 puts the height of the rows shown, and of rows created later, back to 19.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
            ' The template is set as well as the existing rows so rows added later also get height
            ' 19.
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
            Exit Sub
        End If

        ' Because = binds tighter than And, and And tighter than Or, this reads as (Ctrl And [) Or
        ' F3, so F3 alone also opens the shortcut help.
        If eventArgs.Control And eventArgs.KeyCode = Windows.Forms.Keys.OemOpenBrackets Or eventArgs.KeyCode = Windows.Forms.Keys.F3 Then
            MsgBox(S_Info_DblClick() & vbCrLf &
            S_InfoCtrlA_Checked() & vbCrLf &
            S_InfoCtrlB_UnChecked() & vbCrLf &
            S_InfoCtrlE_All() & vbCrLf &
            S_InfoCtrlD_Delete() & vbCrLf &
            S_InfoCtrlG_EnterAmount() & vbCrLf &
            S_InfoCtrlZ_FlagtAll() & vbCrLf &
            S_InfoCtrlX_UnFlagAll)

            Exit Sub
        End If
        On Error Resume Next
        If IsNothing.IsNt(DataGrid1.Rows.Count) Then Exit Sub
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        If IsNothing.IsNt(DataGrid1.Rows.Count) Then Exit Sub
        If eventArgs.Control And eventArgs.KeyCode = Windows.Forms.Keys.P Then
            ' Ctrl+P passes the current row's transaction number and office through shared fields
            ' to StampaCover().
            N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
            Sede_Passaggio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value
            StampaCover()

            Exit Sub
        End If

        If eventArgs.Control And eventArgs.KeyCode = Windows.Forms.Keys.Z Then

            If MsgBox(S_Ask_FlagAll(), vbQuestion + vbYesNo) = vbNo Then Exit Sub

            On Error Resume Next
            C_rig = 0
            ' One UPDATE is sent per grid row, keyed by the first cell as idtransazione; with 3
            ' rows C_rig goes 0, 1, 2 and stops when it reaches Rows.Count.
            Do Until C_rig = DataGrid1.Rows.Count
                sql = "update partitadoppia set Spunta=1 where  idtransazione=" & CLng(DataGrid1.Rows.Item(C_rig).Cells(0).Value)
                EseguiSqlComm(sql)
                C_rig += 1
            Loop
            On Error Resume Next
            Ridimensiona()
        End If

        If eventArgs.Control And eventArgs.KeyCode = Windows.Forms.Keys.X Then
            If MsgBox(S_Ask_UnFlagtAll(), vbQuestion + vbYesNo) = vbNo Then Exit Sub
            On Error Resume Next
            C_rig = 0
            Do Until C_rig = DataGrid1.Rows.Count
                sql = "update partitadoppia set spunta=0 where  idtransazione=" & CLng(DataGrid1.Rows.Item(C_rig).Cells(0).Value)
                EseguiSqlComm(sql)
                C_rig += 1
            Loop
            On Error Resume Next
            Ridimensiona()
        End If

        ' Ctrl+A sets Spuntati to True and Ctrl+B or Ctrl+E set it to False, and each then calls
        ' Ridimensiona().
        If eventArgs.Control And eventArgs.KeyCode = Windows.Forms.Keys.A Then
            Spuntati = True
            Ridimensiona()
        ElseIf eventArgs.Control And eventArgs.KeyCode = Windows.Forms.Keys.B Then
            Spuntati = False
            Ridimensiona()
        ElseIf eventArgs.Control And eventArgs.KeyCode = Windows.Forms.Keys.E Then
            Spuntati = False
            Ridimensiona()
        End If

        If eventArgs.Control And eventArgs.KeyCode = Windows.Forms.Keys.D Then
            C_rig = DataGrid1.CurrentRow.Index
            ' Ctrl+D needs the AB_Cancella permission before anything is read from the database.
            If Not AB_Cancella Then
                MsgBox(S_NonAutorizzato(), MsgBoxStyle.OkOnly)
                Exit Sub
            End If

            ' A delete goes ahead only when the row has both a transaction number and an office
            ' id, because the pair selects the transaction's lines in partitadoppia.
            If Not IsNothing.IsNt(DataGrid1.Rows.Item(C_rig).Cells("numerotransazione").Value) And Not IsNothing.IsNt(DataGrid1.Rows.Item(C_rig).Cells("idsede").Value) Then
                If Not AB_Cancella Then
                    MsgBox(S_NonAutorizzato(), MsgBoxStyle.OkOnly)
                    Exit Sub
                End If

                TblInput = "select datatransazione,DataReport,idprogettorendiconto,seziva from partitadoppia"
                TblInput = TblInput & " where NumeroTransazione = " & CLng(DataGrid1.Rows.Item(C_rig).Cells("numerotransazione").Value)
                TblInput = TblInput & " and idsede = " & CLng(DataGrid1.Rows.Item(C_rig).Cells("idsede").Value)
                ' rrcd0 is closed on every exit path below, so the recordset can be opened again
                ' on the next delete.
                rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                If Not rrcd0.EOF Then
                    ' A transaction that has a VAT section (SezIva) is refused here and never
                    ' reaches the date check or the delete.
                    If Not IsNothing.IsNt(rrcd0.Fields("SezIva").Value) Then
                        MsgBox(S_NotDelVat(), MsgBoxStyle.OkOnly + MsgBoxStyle.Critical)
                        rrcd0.Close()
                        Exit Sub
                    End If
                    Dim ddd As Date
                    Dim aaa As Date
                    Dim pr As Double

                    ddd = rrcd0.Fields("dataTransazione").Value
                    aaa = rrcd0.Fields("DataReport").Value
                    pr = rrcd0.Fields("idprogettorendiconto").Value

                    Dim Ris As Boolean
                    ' ControllaDate gets the transaction date, report date, project and office,
                    ' and a False result blocks the delete with S_WrongDate.
                    Ris = Funzioni_datadefinitiva.ControllaDate(ddd, aaa, pr, DataGrid1.Rows.Item(C_rig).Cells("idsede").Value)
                    If Ris = False Then
                        MsgBox(S_WrongDate, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical)
                        rrcd0.Close()
                        Exit Sub
                    End If
                End If
                rrcd0.Close()

                On Error Resume Next
                ' Declining the confirmation calls Close_rrcd() before leaving; only Yes reaches
                ' CancellaPn and the grid refresh.
                If MsgBox(S_Delete(), vbQuestion + vbYesNo) = vbNo Then Close_rrcd() : Exit Sub
                On Error Resume Next
                Dim numerotrans As Double
                Dim sede As Double
                numerotrans = DataGrid1.Rows.Item(C_rig).Cells("numerotransazione").Value
                sede = DataGrid1.Rows.Item(C_rig).Cells("idsede").Value
                CancellaPn(numerotrans, sede)

                On Error Resume Next
                Ridimensiona()
            End If

        End If
        If eventArgs.Control And eventArgs.KeyCode = Windows.Forms.Keys.G Then
            ' Ctrl+G sends the current row to one of three entry forms: Transferhq_IE when there
            ' is a deposit amount, TransfersHQCambiaValutaIE when the user asks for a currency
            ' change, and TransfersALocoCorrezione otherwise.
            C_rig = DataGrid1.CurrentRow.Index
            If IsNothing.IsNt(DataGrid1.Rows.Count) Then Exit Sub
            ImportoDare = Nothing
            ImportoAvere = Nothing
            ' The deposit amount (importodepositi) takes priority, and eurodepositi is used only
            ' when ImportoDare is still unset; withdrawals follow the same rule with
            ' importoprelievi and europrelievi.
            If DataGrid1.Rows.Item(C_rig).Cells("importodepositi").Value > 0 Then ImportoDare = DataGrid1.Rows.Item(C_rig).Cells("importodepositi").Value
            If DataGrid1.Rows.Item(C_rig).Cells("eurodepositi").Value > 0 And ImportoDare = Nothing Then ImportoDare = DataGrid1.Rows.Item(C_rig).Cells("eurodepositi").Value
            If DataGrid1.Rows.Item(C_rig).Cells("importoprelievi").Value > 0 Then ImportoAvere = DataGrid1.Rows.Item(C_rig).Cells("importoprelievi").Value
            If DataGrid1.Rows.Item(C_rig).Cells("europrelievi").Value > 0 And ImportoAvere = Nothing Then ImportoAvere = DataGrid1.Rows.Item(C_rig).Cells("europrelievi").Value

            Dim Localita As String
            Localita = ""
            ' The city of the project's office is read into Localita when C_progetto_2 is set.
            If Not IsNothing.IsNt(C_progetto_2) Then
                C_Sede = Sede_progetto(C_progetto_2)
                TblInput = "SELECT Città FROM elencosedi   where idsede= " & C_Sede
                rrcd21.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If Not IsNothing.IsNt(rrcd21.Fields("città").Value) Then Localita = rrcd21.Fields("città").Value
                rrcd21.Close()
            End If

            ' Example: a row with importodepositi 500 takes this branch even if it also has
            ' withdrawals, so the currency question below is never asked.
            If ImportoDare > 0 Then
                Id_Progetto = DataGrid1.Rows.Item(C_rig).Cells("idprogettorendiconto").Value
                LoadForm("Transferhq_IE", True)
                Transferhq_IE.DataCombo3.Text = CaricaValore("Valute", "Descrizione", "id", DataGrid1.Rows.Item(C_rig).Cells("IdValuta").Value)
                Transferhq_IE.DcProgetto.Text = DataGrid1.Rows.Item(C_rig).Cells("Progetto").Value
                Transferhq_IE.Iddate.Text = DataGrid1.Rows.Item(C_rig).Cells("dataTransazione").Value
                ' Gross and received both start from importodepositi, net transferred comes from
                ' eurodepositi, and bank charges start at 0.00.
                Transferhq_IE.grossbirr.Text = FormatNumber(DataGrid1.Rows.Item(C_rig).Cells("importodepositi").Value, 2)
                Transferhq_IE.received.Text = FormatNumber(DataGrid1.Rows.Item(C_rig).Cells("importodepositi").Value, 2)
                Transferhq_IE.NetTransferred.Text = FormatNumber(DataGrid1.Rows.Item(C_rig).Cells("eurodepositi").Value, 2)
                Transferhq_IE.NetTransferred.Text = FormatNumber(DataGrid1.Rows.Item(C_rig).Cells("eurodepositi").Value, 2)
                Transferhq_IE.Bankcharges.Text = FormatNumber(0, 2)
                ' This form is hidden rather than closed while the entry form is in use.
                Me.Hide()

                Exit Sub
            End If
            C_rig = DataGrid1.CurrentRow.Index

            ' Prompt texts in five languages are assigned just before S_Ask() is called.
            ITA = "Vuoi inserire un cambio di Valuta?"
            ENG = "Do you want to enter a change of currency?"
            ESP = "Quieres entrar en un cambio de la moneda?"
            POR = "Você quer entrar de alteração da moeda?"
            FRA = "Voulez-vous entrer dans un changement de monnaie?"
            If MsgBox(S_Ask(), vbQuestion + vbYesNo) = vbYes Then

                Id_Progetto = DataGrid1.Rows.Item(C_rig).Cells("idprogettorendiconto").Value
                LoadForm("TransfersHQCambiaValutaIE", True)
                TransfersHQCambiaValutaIE.DcProgetto.Text = DataGrid1.Rows.Item(C_rig).Cells("Progetto").Value
                TransfersHQCambiaValutaIE.Iddate.Text = DataGrid1.Rows.Item(C_rig).Cells("dataTransazione").Value

                ' When IdValuta is not 1001 the amount comes from importoprelievi, and when it is
                ' 1001 it comes from europrelievi.
                If Not DataGrid1.Rows.Item(C_rig).Cells("IdValuta").Value = 1001 Then
                    TransfersHQCambiaValutaIE.AmountInCurrency.Text = FormatNumber(DataGrid1.Rows.Item(C_rig).Cells("importoprelievi").Value, 2)
                Else

                    TransfersHQCambiaValutaIE.AmountInCurrency.Text = FormatNumber(DataGrid1.Rows.Item(C_rig).Cells("europrelievi").Value, 2)

                End If
                TransfersHQCambiaValutaIE.NetTransferred.Text = FormatNumber(DataGrid1.Rows.Item(C_rig).Cells("eurodepositi").Value, 2)

                Me.Hide()
                Exit Sub
            End If

            C_rig = DataGrid1.CurrentRow.Index
            ' In this last case a row with IdValuta 1001 leaves AmountInCurrency unfilled, and
            ' this form is not hidden.
            LoadForm("TransfersALocoCorrezione", True)
            TransfersALocoCorrezione.DataCombo2.Text = CaricaValore("Valute", "Descrizione", "id", DataGrid1.Rows.Item(C_rig).Cells("IdValuta").Value)
            TransfersALocoCorrezione.DcProgetto.Text = DataGrid1.Rows.Item(C_rig).Cells("Progetto").Value
            TransfersALocoCorrezione.Iddate.Text = DataGrid1.Rows.Item(C_rig).Cells("dataTransazione").Value
            If Not DataGrid1.Rows.Item(C_rig).Cells("IdValuta").Value = 1001 Then
                TransfersALocoCorrezione.AmountInCurrency.Text = FormatNumber(DataGrid1.Rows.Item(C_rig).Cells("importodepositi").Value, 2)
            End If

            TransfersALocoCorrezione.grossTransferred.Text = FormatNumber(DataGrid1.Rows.Item(C_rig).Cells("eurodepositi").Value, 2)

        End If

    End Sub


    Private Sub DataInizio_Enter(eventSender As System.Object, eventArgs As System.EventArgs) Handles DataInizio.Enter
        With DataInizio
            ' Entering the start date selects its whole text, so typing replaces it.
            .Select(0, Len(.Text))
        End With
    End Sub


    Private Sub DataInizio_KeyPress(eventSender As System.Object, eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataInizio.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Then
            Val_Data = DataInizio.Text
            ' Formatta_data works on Val_Data and reports success through valida; an invalid date
            ' keeps focus here, and a valid one writes back the formatted text and moves to
            ' DataFine.
            Formatta_data(Val_Data, valida)
            If valida = False Then
                DataInizio.Focus()
            Else
                DataInizio.Text = Val_Data
                DataFine.Focus()

            End If
        End If
        ' KeyAscii is never changed in this handler, so only a typed NUL character is marked
        ' handled.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub DataSedeAmm_SelectionChangeCommitted(sender As Object, e As System.EventArgs) Handles DataSedeAmm.SelectionChangeCommitted

        If DataSedeAmm.SelectedValue Is Nothing Then Exit Sub
        ' The selected office id goes into the shared C_SedeAmm, and the box shows the item's
        ' display text.
        C_SedeAmm = DataSedeAmm.SelectedValue
        DataSedeAmm.Text = DataSedeAmm.GetItemText(DataSedeAmm.SelectedItem)
        If Not IsNothing.IsNt(C_SedeAmm) Then

        End If
    End Sub

    Private Sub DataSedeAmm_Enter(eventSender As System.Object, eventArgs As System.EventArgs) Handles DataSedeAmm.Enter
        ' On entry the box is refilled with the city stored in elencosedi for C_SedeAmm, then
        ' fully selected for overtyping.
        DataSedeAmm.Text = CaricaValore("elencosedi", "città", "idSede", C_SedeAmm)
        With DataSedeAmm
            .SelectionStart = 0
            .SelectionLength = Len(DataSedeAmm.Text)
        End With
    End Sub

    Private Sub DataSedeAmm_KeyPress(eventSender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DataSedeAmm.KeyPress
        If Asc(e.KeyChar) = 13 Then
            If Not IsNothing.IsNt(C_SedeAmm) Then
                DataSedeAmm.Text = CaricaValore("elencosedi", "città", "idSede", C_SedeAmm)
            End If
        End If
    End Sub

    Private Sub DCValute_SelectionChangeCommitted(sender As System.Object, e As System.EventArgs) Handles DCValute.SelectionChangeCommitted
        If DCValute.SelectedValue Is Nothing Then Exit Sub

        ' The chosen currency id is kept in C_Valuta for use elsewhere in the form.
        C_Valuta = DCValute.SelectedValue
        DCValute.Text = DCValute.GetItemText(DCValute.SelectedItem)
    End Sub


    Private Sub DCValute_Enter(eventSender As System.Object, eventArgs As System.EventArgs) Handles DCValute.Enter
        With DCValute
            DCValute.Select(0, Len(DCValute.Text))
        End With
    End Sub


    Private Sub DCValute_KeyPress(eventSender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DCValute.KeyPress
        If Asc(e.KeyChar) = 13 Then

        End If
    End Sub
    Private Sub DCValute_KeyUp(eventSender As System.Object, eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCValute.KeyUp
        ' Delete without Shift clears C_Valuta, leaving the filter with no currency even if text
        ' remains in the box.
        If eventArgs.Shift = 0 And eventArgs.KeyCode = System.Windows.Forms.Keys.Delete Then

            C_Valuta = Nothing
        End If
    End Sub


    Private Sub Europrelievi_KeyPress(eventSender As System.Object, eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Europrelievi.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Then
            ' On Enter a numeric entry is passed through ControllaVirgola and then shown with two
            ' decimals, and a non-numeric one becomes zero with two decimals.
            If VB.IsNumeric(Europrelievi.Text) Then
                Dim NoVirgola As String
                NoVirgola = Europrelievi.Text

                ControllaVirgola(NoVirgola)
                Europrelievi.Text = FormatNumber(NoVirgola, 2)
            Else
                Europrelievi.Text = FormatNumber(0, 2)
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub


    Private Sub Movimenti_mastri_trasf_Resize(eventSender As System.Object, eventArgs As System.EventArgs) Handles Me.Resize
        On Error Resume Next
        ' The grid keeps a 19-unit margin on the right; a form 1000 wide gives a grid 981 wide.
        DataGrid1.Width = Me.Width - 19
        ' The grid's height is the form height minus the grid's top minus 54, so it fills the rest
        ' of the form.
        If Not IsNothing.IsNt(Me.Height - DataGrid1.Top - 550) Then DataGrid1.Height = Me.Height - DataGrid1.Top - 54

        Label21.Width = Me.Width
        ' Only X, Y and Width are applied, so Label21 sits at the top-left corner, spans the form
        ' and keeps its own height.
        Label21.SetBounds(0, 0, Me.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)

    End Sub

End Class
