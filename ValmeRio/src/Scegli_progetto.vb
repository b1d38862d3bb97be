' Lets the user pick a project and a date range, then hands off to the project accounting
' movements form. The chosen project goes into Id_Progetto and the validated dates into
' DateContab(0) and DateContab(1). Neither is declared in this form, so the values stay available
' after it closes. Focus moves from the project combo to the start date, then the end date, then
' the confirm button. Entering the start date field fills both dates with the project's earliest
' and latest transaction dates.
Option Strict Off
Option Explicit On
Partial Friend Class Scegli_progetto
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Validity flag that Formatta_data sets, shared by both date key handlers.
    ''' </summary>
    Dim valida As Boolean
	
	Private Sub DcProgettoL_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProgettoL.SelectionChangeCommitted
		
		' Nothing is selected when the combo closes without a choice, so the current Id_Progetto
		' is left as it was.
		If DcProgettoL.SelectedValue Is Nothing Then Exit Sub
        Id_Progetto = DcProgettoL.SelectedValue
        ' Shows the chosen item's title rather than its id.
        DcProgettoL.Text = DcProgettoL.GetItemText(DcProgettoL.SelectedItem)
        Datainizio.Focus()
    End Sub

    Private Sub DcProgettoL_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgettoL.Enter

        ' Turns an unset project into 0, so the title lookup below always gets a number.
        If IsNt(Id_Progetto) Then Id_Progetto = 0

        ' Shows the current project's title, fully selected so typing replaces it.
        DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)
        With DcProgettoL
            .Select(0, Len(DcProgettoL.Text))
        End With
    End Sub

    Private Sub DcProgettoL_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgettoL.KeyPress

        ' ASCII 13 is Enter and 9 is Tab. Either key moves on to the start date only once a
        ' project is set.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If Not IsNt(Id_Progetto) Then
                Datainizio.Focus()
            End If
        End If
    End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ' Confirming without a project does nothing.
        If IsNt(Id_Progetto) Then Exit Sub
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting

        ' ReplForm opens the movements form only when Id_Scelta is unset. Otherwise the dialog
        ' simply closes.
        If IsNt(Id_Scelta) Then ReplForm("movimenti_contabilità_progetto")
        Me.Close()

        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click

        Me.Close()

    End Sub

    Private Sub DataFine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Datafine.Enter

        With Datafine
            .Select(0, Len(Datafine.Text))
        End With
    End Sub

    ''' <summary>
    ''' Mirrors the start date handler, but stores into DateContab(1) and then moves focus to the
    ''' confirm button.
    ''' </summary>
    Private Sub Datafine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Datafine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Then
            'Inserisco controlli per la validità delle date
            If Not IsNt(Datafine.Text) Then
                Val_Data = Datafine.Text
                ' Formatta_data is given the typed text and the flag. The code then reads back
                ' Val_Data as the formatted date and valida as the result.
                Formatta_data(Val_Data, valida)
                ' On an invalid date the text is reselected and focus stays, so the user must
                ' correct it before moving on.
                If Not valida Then
                    Datafine.SelectionStart = 0
                    Datafine.SelectionLength = Len(Datafine.Text)
                    Datafine.Focus()
                Else
                    Datafine.Text = Val_Data
                    Datafine.Text = Val_Data
                    DateContab(1) = Datafine.Text
                    Command1.Focus()
                End If
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        ' Handled is set only when KeyAscii is 0, so every other key reaches the text box, Enter
        ' included.
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub DataInizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Datainizio.Enter

        ' Without a project, focus is sent back to the combo, so dates cannot be entered first.
        If IsNt(Id_Progetto) Then
            DcProgettoL.Focus()
        Else
            ' Any error in the queries below is skipped, and the date fields keep their current
            ' text.
            On Error Resume Next
            With cmdByRoyalty
                .CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
                .CommandTimeout = 0
            End With
            ' Gets the earliest transaction date recorded in partitadoppia for this project.
            rrcd0.Open("select min(datatransazione) as Datareport from partitadoppia where idprogettorendiconto =" & Id_Progetto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' An aggregate over no rows still returns one row with a null value. The null check
            ' therefore leaves the field unchanged for a project with no transactions.
            If Not IsNt(rrcd0.Fields("DataReport").Value) And rrcd0.EOF = False Then
                Datainizio.Text = CStr(CDate(rrcd0.Fields("DataReport").Value))
            End If
            rrcd0.Close()

            ' The latest date overwrites the end field each time the start field is entered,
            ' replacing anything typed there before.
            rrcd0.Open("select max(datatransazione) as Datareport from partitadoppia where idprogettorendiconto =" & Id_Progetto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not IsNt(rrcd0.Fields("DataReport").Value) And rrcd0.EOF = False Then
                Datafine.Text = CStr(CDate(rrcd0.Fields("DataReport").Value))
            End If
            rrcd0.Close()
            With Datainizio
                .Select(0, Len(Datainizio.Text))
            End With
        End If

    End Sub

    Private Sub DataInizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Datainizio.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Then
            'Inserisco controlli per la validità delle date
            If Not IsNt(Datainizio.Text) Then
                Val_Data = Datainizio.Text
                Formatta_data(Val_Data, valida)
                If Not valida Then
                    Datainizio.SelectionStart = 0
                    Datainizio.SelectionLength = Len(Datainizio.Text)
                    Datainizio.Focus()
                Else
                    Datainizio.Text = Val_Data
                    Datainizio.Text = Val_Data
                    DateContab(0) = Datainizio.Text
                    Datafine.Focus()
                End If
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub DcProgettoL_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgettoL.KeyUp

        Dim i As Integer
        ' Delete without Shift clears the chosen project.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            Id_Progetto = Nothing
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"
            ' The base query has no where clause, so the filter is joined with where.
            i = InStr(1, sql, "where")
            If i = 0 Then
                sql = sql & vbCrLf & " where "
            Else
                sql = sql & vbCrLf & " and "
            End If
            ' The typed text goes through Controlla_Likestringa and is wrapped in % wildcards.
            ' Typing "acqua" therefore lists every title that contains "acqua" anywhere.
            sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa((DcProgettoL.Text)) & "%' "
            ' A null chiuso counts as open, so only closed projects are left out.
            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
            CaricaCB(DcProgettoL, sql, "TitoloBreve", "id")
            ' After reloading, the box shows the current project's title again, replacing the
            ' typed filter.
            DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)
            With DcProgettoL
                .Select(0, Len(DcProgettoL.Text))
            End With
        End If

        ' F9 lists every project, closed ones included, with no filter.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"
            sql = sql & vbCrLf & "    order by titolobreve"
            CaricaCB(DcProgettoL, sql, "TitoloBreve", "id")
            DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)
            With DcProgettoL
                .Select(0, Len(DcProgettoL.Text))
            End With
        End If
    End Sub

    Private Sub Scegli_progetto_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormScegli_progetto()
        'TRADEZIONE

        On Error Resume Next
        ' On load, only open projects are listed.
        sql = "Select id,titolobreve from progetti  where chiuso=0 or chiuso is null  order by titolobreve"
        CaricaCB(DcProgettoL, sql, "TitoloBreve", "id")
    End Sub

    Private Sub Scegli_progetto_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        On Error Resume Next
        ' Back_Form runs only while IsLd reports this form as loaded.
        If Not IsLd("Scegli_progetto") Then Exit Sub
        Back_Form()
    End Sub

	Private Sub TraduciFormScegli_progetto()

        On Error Resume Next
        ' Any language code other than EN, ES, PO or FR falls through to the Italian labels.
        Select Case Id_LinguaClient
            Case "EN"
                DatafinetransEtichetta.Text = "To"
                DatainiziotransEtichetta.Text = "From"
                Label1.Text = "Project"
                Label21.Text = "Select Project"
            Case "ES"
                DatafinetransEtichetta.Text = "A"
                DatainiziotransEtichetta.Text = "Del"
                Label1.Text = "Proyecto"
                Label21.Text = "Seleccione Proyecto"
            Case "PO"
                DatafinetransEtichetta.Text = "A"
                DatainiziotransEtichetta.Text = "De"
                Label1.Text = "Projeto"
                Label21.Text = "Escolha Projeto"
            Case "FR"
                DatafinetransEtichetta.Text = "Un"
                DatainiziotransEtichetta.Text = "De"
                Label1.Text = "Projet"
                Label21.Text = "Choix projet"
            Case Else
                DatafinetransEtichetta.Text = "Al"
                DatainiziotransEtichetta.Text = "Dal"
                Label1.Text = "Progetto"
                Label21.Text = "Scelta progetto"
        End Select
    End Sub

End Class
