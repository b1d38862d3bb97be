' Handles keyboard and selection events for a form that collects a date range, a transaction date,
' a balance closing date, a site, a project and an account, and fills its combo boxes from SQL
' queries. Pressing Enter in each date box validates it and moves focus to the next box: start
' date, end date, transaction date, then either the closing date (when F_abilitazioneUtenti is
' true) or the project box. The handlers share module-level state: the sql string, Val_Data and
' valida for date checks, and the selected ids C_Progetto, C_Sede and C_ContoF. A confirmed
' closing date is stored in BilancioDataInChiusura and copied into Id_DataChiusuraEsercizio, which
' the Enter handlers of two date boxes then use as their default.
Imports ADODB
Partial Friend Class ChiusurPerFineEs
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Delete clears the chosen project, F8 searches projects by the typed text, and F9 lists
	''' projects that have entries in the chosen date range; the F8 and F9 branches apply only when
	''' Shift is not held.
	''' </summary>
	Private Sub DcProgettoL_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgettoL.KeyUp
		If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete Then
			' Setting the id to 0 and looking up title 0 clears the box to whatever CaricaValore
			' returns for a missing id.
			C_Progetto = 0
			DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
			On Error Resume Next
		End If

		If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
			sql = "Select id,titolobreve from progetti"
			' The base query has no "where", so the where branch always runs and the "and" line is
			' skipped by the jump.
			If InStr(1, sql, "where") <> 0 Then
			Else
				sql = sql & vbCrLf & " where "
				GoTo continua_a
			End If
			sql = sql & vbCrLf & " and "
continua_a:
			' Controlla_Likestringa processes the typed text before it goes into the LIKE pattern,
			' and the pattern matches any title containing it.
			sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DcProgettoL.Text) & "%' "
			sql = sql & vbCrLf & "  order by titolobreve"

			CaricaCB3(DcProgettoL, sql, "TitoloBreve", "id")
			On Error Resume Next
			' After the list is reloaded, the box shows the title of the current C_Progetto again,
			' not the typed search text; the text is then selected so the next keystroke replaces
			' it.
			DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
			With DcProgettoL
				.Select(0, Len(.Text))
			End With
		End If
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
			sql = "Select id,titolobreve from progetti "
			' The join gives one row for each matching PARTITADOPPIA entry, and the GROUP BY below
			' reduces these to one row per project.
			sql = sql & vbCrLf & " INNER JOIN PARTITADOPPIA ON id = partitadoppia.idprogettorendiconto"
			sql = sql & vbCrLf & " where idValuta > 1001"
			' Both bounds come from the start and end date boxes through StringaData, and BETWEEN
			' includes both ends.
			sql = sql & vbCrLf & " and datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(DataFine.Text)
			sql = sql & vbCrLf & " GROUP BY id,titolobreve "
			sql = sql & vbCrLf & " order by titolobreve"
			CaricaCB3(DcProgettoL, sql, "TitoloBreve", "id")
			On Error Resume Next
			DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
			With DcProgettoL
				.Select(0, Len(.Text))
			End With
		End If
	End Sub

	Private Sub DataInizio_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataInizio.DoubleClick
		On Error Resume Next
		' Double-clicking resets the start date to F_DataEsercizio and also stores it in
		' C_DataEsercizio.
		C_DataEsercizio = F_DataEsercizio()
		DataInizio.Text = C_DataEsercizio
	End Sub
    Private Sub DataInizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataInizio.Enter
        ' An empty start date defaults to Id_DataEsercizio when the box gets focus.
        If IsNothing.IsNt(DataInizio.Text) Then
            DataInizio.Text = Id_DataEsercizio
        End If
        With DataInizio
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DataInizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataInizio.KeyPress
        ' Only Enter is handled; the keystroke is marked handled so the box does not process it.
        ' An empty box leaves focus where it is.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If Not IsNothing.IsNt(DataInizio.Text) Then
                Val_Data = DataInizio.Text
                ' Formatta_data sets valida; on an invalid date the text is selected and focus
                ' stays so the user can retype.
                Formatta_data(Val_Data, valida)
                If Not valida Then
                    With DataInizio
                        .Select(0, Len(.Text))
                    End With
                    DataInizio.Focus()
                    Exit Sub
                Else
                    DataInizio.Text = Val_Data
                End If
                ' A valid start date always overwrites the end date with 31 December of the year
                ' of F_DataEsercizio, whatever end date was there before.
                DataFine.Text = DateSerial(Year(F_DataEsercizio), 12, 31)
                DataFine.Focus()
            End If
        End If
    End Sub
    Private Sub DataFine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFine.Enter

        If IsNothing.IsNt(DataFine.Text) Then
            ' An empty end date defaults to 31 December of F_DataEsercizio's year.
            DataFine.Text = DateSerial(Year(F_DataEsercizio), 12, 31)
        End If
        With DataFine
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DataFine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If Not IsNothing.IsNt(DataFine.Text) Then
                Val_Data = DataFine.Text
                Formatta_data(Val_Data, valida)
                If Not valida Then
                    With DataFine
                        .Select(0, Len(.Text))
                    End With
                    DataFine.Focus()
                    Exit Sub
                Else
                    DataFine.Text = Val_Data
                End If
                ' Confirming the end date likewise overwrites the transaction date with 31
                ' December of F_DataEsercizio's year before moving focus there.
                DataTransazione.Text = DateSerial(Year(F_DataEsercizio), 12, 31)
                DataTransazione.Focus()
            End If
        End If
    End Sub
    Private Sub DataTransazione_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataTransazione.Enter
        ' The empty default uses the year of Id_DataEsercizio. The check below runs even when the
        ' box already has text, so a closing date later than Id_DataEsercizio always replaces the
        ' content.
        If IsNothing.IsNt(DataTransazione.Text) Then
            DataTransazione.Text = DateSerial(Year(Id_DataEsercizio), 12, 31)
        End If
        If Id_DataEsercizio < Id_DataChiusuraEsercizio Then
            DataTransazione.Text = Id_DataChiusuraEsercizio
        End If
        With DataTransazione
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DataTransazione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataTransazione.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            'controllo data docume
            If Not IsNothing.IsNt(DataTransazione.Text) Then
                Val_Data = DataTransazione.Text
                Formatta_data(Val_Data, valida)
                If Not valida Then
                    With DataTransazione
                        .Select(0, Len(.Text))
                    End With
                    DataTransazione.Focus()
                    Exit Sub
                Else
                    DataTransazione.Text = Val_Data
                    ' ControllaDate receives the same date as both of its date arguments; when it
                    ' returns false, a message is shown and focus goes to the end date box, not
                    ' back to this one.
                    If Not ControllaDate(CDate(DataTransazione.Text), CDate(DataTransazione.Text), 0, 0) Then
                        MsgBox(S_WrongDate)
                        DataFine.Focus()
                        Exit Sub
                    End If
                End If
                ' The closing date box is offered only when F_abilitazioneUtenti is true;
                ' otherwise the closing date is skipped.
                If F_abilitazioneUtenti Then
                    DataChiusuraBilancio.Focus()
                Else
                    DcProgettoL.Focus()
                End If
            End If
        End If
    End Sub
    Private Sub DataChiusuraBilancio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataChiusuraBilancio.Enter
        If IsNothing.IsNt(DataChiusuraBilancio.Text) Then
            ' Same defaulting as the transaction date: 31 December of Id_DataEsercizio's year,
            ' replaced by Id_DataChiusuraEsercizio whenever that is later than Id_DataEsercizio.
            DataChiusuraBilancio.Text = DateSerial(Year(Id_DataEsercizio), 12, 31)
        End If
        If Id_DataEsercizio < Id_DataChiusuraEsercizio Then
            DataChiusuraBilancio.Text = Id_DataChiusuraEsercizio
        End If
        With DataChiusuraBilancio
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DataChiusuraBilancio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataChiusuraBilancio.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            'controllo data docume
            If Not IsNothing.IsNt(DataChiusuraBilancio.Text) Then
                Val_Data = DataChiusuraBilancio.Text
                Formatta_data(Val_Data, valida)
                If Not valida Then
                    With DataChiusuraBilancio
                        .Select(0, Len(.Text))
                    End With
                    DataChiusuraBilancio.Focus()
                    Exit Sub
                Else
                    DataChiusuraBilancio.Text = Val_Data
                    ' A closing date earlier than Id_DataBilancio is raised to Id_DataBilancio.
                    ' For example, typing a date in March of the same year as an Id_DataBilancio
                    ' of 31 December stores 31 December instead.
                    If CDate(DataChiusuraBilancio.Text) < Id_DataBilancio Then
                        DataChiusuraBilancio.Text = Id_DataBilancio
                    End If
                End If


                Dim rs As New ADODB.Recordset
                Dim salvato As Boolean = False
                ' Error trapping stays active for the rest of this handler, so every later failure
                ' is only visible through Err.
                On Error Resume Next
                sql = " SELECT DataFine From BilancioDataInChiusura Where Id = 1 "
                ' The single row with Id 1 holds the closing date; when it is absent, a new row is
                ' added before the value is written.
                If OpenRSet(rs, sql, cn, True) Then
                    If rs.EOF Then
                        rs.AddNew()
                        rs.Fields("id").Value = 1
                    End If
                    ' The select has no Id column, so the line above fails and is skipped; the new row
                    ' takes Id 1 from the column's default. Only the steps below tell whether it saved.
                    Err.Clear()
                    rs.Fields("DataFine").Value = DataChiusuraBilancio.Text
                    rs.Update()
                    ' Only the field assignment and Update after Err.Clear decide salvato. If
                    ' OpenRSet returns false, salvato stays false and the message below shows
                    ' whatever error is pending.
                    salvato = (Err.Number = 0)
                    rs.Close()
                End If
                ' On failure, Id_DataChiusuraEsercizio keeps its old value and focus returns to
                ' the closing date, so the Enter defaults of the date boxes do not change.
                If Not salvato Then
                    MsgBox("BilancioDataInChiusura: " & Err.Description)
                    DataChiusuraBilancio.Focus()
                    Exit Sub
                End If
                ' Once saved, the global closing date drives the later-date override in
                ' DataTransazione_Enter and DataChiusuraBilancio_Enter.
                Id_DataChiusuraEsercizio = DataChiusuraBilancio.Text
                'mando il cursore alla casella del codice
                DcProgettoL.Focus()
            End If

        End If
    End Sub
    Private Sub DCSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCSede.SelectionChangeCommitted
        ' When nothing is selected, C_Sede is left unchanged.
        If DCSede.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_Sede = DCSede.SelectedValue

        DCSede.Text = DCSede.GetItemText(DCSede.SelectedItem)
        If Not IsNothing.IsNt(C_Sede) Then

            ' The shown text is replaced by the city looked up in elencosedi for the selected
            ' idsede.
            DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
            DcProgettoL.Focus()
        End If
    End Sub
    Private Sub DCSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCSede.Enter
        With DCSede
            .Select(0, Len(DCSede.Text))
        End With

    End Sub
    Private Sub DCSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCSede.KeyPress
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            ' Enter re-reads the city for the current C_Sede when one is set, then always moves on
            ' to the project box.
            If Not IsNothing.IsNt(C_Sede) Then

                DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
            End If
            DcProgettoL.Focus()
        End If

    End Sub
    Private Sub DataBItem_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataBItem.KeyUp
        ' Delete clears the account; F8 lists accounts whose report code or name contains the
        ' typed text; F9 lists all eligible accounts. F8 and F9 do nothing to the list when the
        ' box is empty.
        If e.KeyValue = Keys.Delete Then 'canc
            C_ContoF = 0
            DataBItem.Text = ""
        ElseIf e.KeyValue = Keys.F8 Then
            If Not IsNothing.IsNt(DataBItem.Text) Then
                sql = "SELECT     P.IdConto, P.ContoReport + ' ' + P.NomeConto AS nomeconto"
                sql = sql & vbCrLf & " FROM        conti AS P "
                ' Eligible accounts have idmastro 2 or 3, are not one of the accounts returned by
                ' the functions listed below, and have at least one entry dated after
                ' Id_DataBilancio.
                sql = sql & vbCrLf & " where idmastro between 2 and 3"
                sql = sql & vbCrLf & " and ("
                ' Single quotes are doubled so the typed text stays inside the SQL string literal.
                sql = sql & vbCrLf & " ContoReport like '%" & Replace(DataBItem.Text, "'", "''") & "%'"
                sql = sql & vbCrLf & " OR NomeConto like '%" & Replace(DataBItem.Text, "'", "''") & "%'"
                sql = sql & vbCrLf & " )"
                sql = sql & vbCrLf & " and NOT ("
                sql = sql & vbCrLf & " P.IDConto =  " & F_ContoInvii()
                sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoTransfersDaLoco()
                sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoTransfers()
                sql = sql & vbCrLf & " OR P.IDConto =  " & Id_ContoCreditiDonor()
                sql = sql & vbCrLf & " OR P.IDConto =  " & Id_ContoCreditiDonorLoco()
                sql = sql & vbCrLf & " OR P.IDConto =  " & Id_ContoProventiDonor()
                sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoPrestitiAProgetti()
                sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoTransfersDaLoco()
                sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoInviiDaloco()
                sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoInviiTraloco()
                sql = sql & vbCrLf & " OR P.IDConto =  " & Id_ContoIntroiti()
                sql = sql & vbCrLf & " ) "
                sql = sql & vbCrLf & " AND Exists (select idconto from Partitadoppia pp where idconto = p.idconto"
                sql = sql & vbCrLf & "              and PP.Datatransazione > " & StringaData(Id_DataBilancio) & ")"
                sql = sql & vbCrLf & " order by  P.ContoReport + ' ' + P.NomeConto"

                CaricaCB(DataBItem, sql, "nomeconto", "IdConto")
            End If
            ' After either search the selected id and the text are cleared, so the user must pick
            ' an entry from the reloaded list.
            C_ContoF = 0
            DataBItem.Text = ""
        ElseIf e.KeyValue = Keys.F9 Then
            If Not IsNothing.IsNt(DataBItem.Text) Then
                sql = "SELECT     P.IdConto, P.ContoReport + ' ' + P.NomeConto AS nomeconto"
                sql = sql & vbCrLf & " FROM        conti AS P "
                sql = sql & vbCrLf & " where idmastro between 2 and 3"
                sql = sql & vbCrLf & " and NOT ("
                sql = sql & vbCrLf & " P.IDConto =  " & F_ContoInvii()
                sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoTransfersDaLoco()
                sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoTransfers()
                sql = sql & vbCrLf & " OR P.IDConto =  " & Id_ContoCreditiDonor()
                sql = sql & vbCrLf & " OR P.IDConto =  " & Id_ContoCreditiDonorLoco()
                sql = sql & vbCrLf & " OR P.IDConto =  " & Id_ContoProventiDonor()
                sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoPrestitiAProgetti()
                sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoTransfersDaLoco()
                sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoInviiDaloco()
                sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoInviiTraloco()
                sql = sql & vbCrLf & " OR P.IDConto =  " & Id_ContoIntroiti()
                sql = sql & vbCrLf & " ) "
                sql = sql & vbCrLf & " AND Exists (select idconto from Partitadoppia pp where idconto = p.idconto"
                sql = sql & vbCrLf & "              and PP.Datatransazione > " & StringaData(Id_DataBilancio) & ")"
                sql = sql & vbCrLf & " order by  P.ContoReport + ' ' + P.NomeConto"

                CaricaCB(DataBItem, sql, "nomeconto", "IdConto")
            End If
            C_ContoF = 0
            DataBItem.Text = ""
        End If
    End Sub
    Private Sub DataBItem_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataBItem.SelectionChangeCommitted
        If DataBItem.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' The selected IdConto becomes C_ContoF; the text is then rebuilt as name followed by
        ' report code, the reverse of the list's report-then-name order.
        C_ContoF = DataBItem.SelectedValue

        DataBItem.Text = DataBItem.GetItemText(DataBItem.SelectedItem)
        If Not IsNothing.IsNt(C_ContoF) Then

            DataBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoF)
            On Error Resume Next
            ' Focus moves to the currency box; any error from doing so is ignored.
            DataValute.Focus()

        End If
    End Sub

    ''' <summary>
    ''' Fills the account box with every account of idmastro 2 or 3 that has any entry, with no date
    ''' limit and the same excluded accounts as the F8 and F9 searches, then shows the name of the
    ''' current C_ContoF.
    ''' </summary>
    Private Sub CaricaBItemDC()

        sql = "SELECT  "
        sql = sql & vbCrLf & " Idconto, "
        sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
        sql = sql & vbCrLf & " From conti PP where exists (select idconto from PartitaDoppia P where P.idconto = PP.idconto)"
        sql = sql & vbCrLf & " AND PP.Idmastro between 2 and 3"
        sql = sql & vbCrLf & " and NOT ("
        sql = sql & vbCrLf & " PP.IDConto =  " & F_ContoInvii()
        sql = sql & vbCrLf & " OR PP.IDConto =  " & F_ContoTransfersDaLoco()
        sql = sql & vbCrLf & " OR PP.IDConto =  " & F_ContoTransfers()
        sql = sql & vbCrLf & " OR PP.IDConto =  " & Id_ContoCreditiDonor()
        sql = sql & vbCrLf & " OR PP.IDConto =  " & Id_ContoCreditiDonorLoco()
        sql = sql & vbCrLf & " OR PP.IDConto =  " & Id_ContoProventiDonor()
        sql = sql & vbCrLf & " OR PP.IDConto =  " & F_ContoPrestitiAProgetti()
        sql = sql & vbCrLf & " OR PP.IDConto =  " & F_ContoTransfersDaLoco()
        sql = sql & vbCrLf & " OR PP.IDConto =  " & F_ContoInviiDaloco()
        sql = sql & vbCrLf & " OR PP.IDConto =  " & F_ContoInviiTraloco()
        sql = sql & vbCrLf & " OR PP.IDConto =  " & Id_ContoIntroiti()
        sql = sql & vbCrLf & " ) "
        sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        CaricaCB3(DataBItem, sql, "NomeConto", "idconto")
        On Error Resume Next
        ' With error trapping on, a failed lookup for C_ContoF leaves the box text as CaricaCB3
        ' left it.
        DataBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoF)
    End Sub

End Class
