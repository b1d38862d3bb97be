''' <summary>
''' Form for applying exchange rates to every office (sede) of one chosen state. Loading translates
''' the labels and fills the state combo. The user then picks a state and a start date, with an
''' optional end date and a choice between summary date and report date. Command110 confirms the
''' action, collects the state's office ids from elencosedi and calls
''' NuovaApplCambi.Applica_NewTassiEuro once per office. Closing the form drops the per-PC work
''' tables named with NomePc and then calls Back_Form.
''' </summary>
Friend Class CambiApplicaUicStati

    ''' <summary>
    ''' Both date KeyPress handlers share valida and Val_Data. Formatta_data receives Val_Data, may
    ''' rewrite it, and reports through valida whether the text is a usable date.
    ''' </summary>
    Dim valida As Boolean
    Dim Val_Data As String

    ''' <summary>
    ''' C_Stato holds the id of the state chosen in DCStato. C_Sede holds the office currently being
    ''' processed by Command110.
    ''' </summary>
    Dim C_Stato As Double
    Dim C_Sede As Double
    Dim Stringa As String

    Private Sub Command110_Click(eventSender As Object, eventArgs As EventArgs) Handles Command110.Click

        Dim DataCambioS As String

        Dim Msg As String


        ' Nothing runs until a state is chosen and the start date is filled and is a real date.
        If IsNt(C_Stato) Then Exit Sub

        If IsNt(Datainizio.Text) Then
            Datainizio.Focus()
            Exit Sub
        End If
        If Not IsDate(Datainizio.Text) Then Exit Sub



        ' S_ApplicoCambio builds the confirmation text. Answering No leaves the data untouched,
        ' because no update has run yet.
        Msg = S_ApplicoCambio()

        If MsgBox(Msg, MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub


        Me.Cursor = Cursors.AppStarting
        ProgressBar1.Visible = True

        Me.Cursor = Cursors.AppStarting
        ProgressBar1.Visible = True

        ' AggiornaDataFatturaNull runs before any rates are applied, so it happens once per run,
        ' not once per office.
        CambiManuali.AggiornaDataFatturaNull()


        ' DataRep is cleared on every run and set only when the report-date option is chosen. A
        ' value left from an earlier run therefore never carries over.
        DataRep = False
        If Option51.Checked = True Then
            DataRep = True
        End If
        ' The effective start is the later of the exercise date and the typed date. With an
        ' exercise date of 01/01/2024, a typed 01/03/2024 is used, while a typed 01/10/2023 falls
        ' back to 01/01/2024.
        DataCambioS = F_DataEsercizio()

        If Not IsNt(Datainizio.Text) Then
            If CDate(Datainizio.Text) > CDate(DataCambioS) Then
                DataCambioS = Datainizio.Text
            End If
        End If


        Dim DataF As String
        DataF = ""
        ' An empty end box is passed on as an empty string rather than as a date.
        If Not IsNt(Datafine.Text) Then DataF = Datafine.Text

        Dim Sequenza As Integer
        Sequenza = 2
        NuovaApplCambi.UsaSedeI = False

        ' The first id goes into slot 0, and each further row grows the array by one. With three
        ' offices, NumSedi ends at 2 and the array holds indexes 0 to 2. With no rows, slot 0
        ' keeps the Double default.
        Dim ArraySedi(0) As Double
        Dim NumSedi As Integer = 0

        With rrcd0
            sql = "Select idSede from elencosedi where IdStato =" & C_Stato
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If Not .EOF Then
                ArraySedi(0) = .Fields("IdSede").Value
            End If

            If Not .EOF Then .MoveNext()
            While Not .EOF
                NumSedi = NumSedi + 1
                ReDim Preserve ArraySedi(NumSedi)
                ArraySedi(NumSedi) = .Fields("IdSede").Value
                .MoveNext()
            End While

            .Close()
        End With

        ' If the first slot holds no office, the state has none. The cursor and progress bar are
        ' restored before leaving.
        C_Sede = ArraySedi(0)
        If IsNt(C_Sede) Then
            ProgressBar1.Visible = False
            Me.Cursor = Cursors.Default
            Exit Sub
        End If


        Dim JJ As Integer
        ' The loop covers indexes 0 through NumSedi inclusive. Every office uses the same start
        ' date, end date and sequence value of 2.
        For JJ = 0 To NumSedi

            C_Sede = ArraySedi(JJ)
            If Not IsNt(C_Sede) Then
                NuovaApplCambi.Applica_NewTassiEuro(0, C_Sede, Sequenza, DataCambioS, DataF, False, True, False)
            End If

        Next

        MsgBox("Done")


        ProgressBar1.Visible = False
        Me.Cursor = Cursors.Default
        Close_rrcd()

    End Sub

    Private Sub Command35_Click(eventSender As Object, eventArgs As EventArgs) Handles Command35.Click
        Me.Close()
    End Sub

    Private Sub DataInizio_Enter(eventSender As Object, eventArgs As EventArgs) Handles Datainizio.Enter

        ' Entering an empty box fills it with 01/01 of the year after
        ' LaDataDef(). The + is evaluated before &, so a 2024 date gives "01/01/2025".
        If IsNt(Datainizio.Text) Then
            Stringa = "01/01/" & Year(LaDataDef()) + 1
            Datainizio.Text = Stringa
        End If
        With Datainizio
            .Select(0, Len(.Text))
        End With

    End Sub

    Private Sub DataInizio_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles Datainizio.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True

            If IsNt(Datainizio.Text) Then Exit Sub

            ' The typed text is reformatted through Formatta_data. On failure the text is
            ' reselected and focus stays here. On success the cleaned date is written back and
            ' focus moves to the end date.
            Val_Data = Datainizio.Text
            Formatta_data(Val_Data, valida)

            If Not valida Then
                With Datainizio
                    .Select(0, Len(.Text))
                End With
                Datainizio.Focus()
            Else
                Datainizio.Text = Val_Data
                Datainizio.Text = Val_Data
                Datafine.Focus()
            End If

        End If
    End Sub

    Private Sub DataFine_Enter(eventSender As Object, eventArgs As EventArgs) Handles Datafine.Enter
        With Datafine
            .Select(0, Len(.Text))
        End With

    End Sub

    Private Sub Datafine_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles Datafine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True

            If IsNt(Datafine.Text) Then Exit Sub

            ' Works like the start-date handler, except that a valid date sends focus to the apply
            ' button.
            Val_Data = Datafine.Text
            Formatta_data(Val_Data, valida)

            If Not valida Then
                With Datafine
                    .Select(0, Len(.Text))
                End With
                Datafine.Focus()
            Else
                Datafine.Text = Val_Data
                Datafine.Text = Val_Data
                Command110.Focus()
            End If

        End If
    End Sub

    Private Sub CambiApplicaUicStati_FormClosed(eventSender As Object, eventArgs As FormClosedEventArgs) Handles Me.FormClosed
        ' Errors are ignored so that dropping a table that does not exist cannot stop Back_Form
        ' from running.
        On Error Resume Next

        sql = "DROP TABLE   CambiaDirettoReport" & NomePc & ""
        cn.Execute(sql)
        sql = "DROP TABLE  CambiaDiretto" & NomePc
        cn.Execute(sql)

        Back_Form()

    End Sub

    Private Sub DCStato_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCStato.SelectionChangeCommitted
        ' The chosen id is stored first. The description is then reloaded from Stati by that id so
        ' the box shows the stored text.
        If DCStato.SelectedValue Is Nothing Then Return

        C_Stato = DCStato.SelectedValue
        DCStato.Text = DCStato.GetItemText(DCStato.SelectedItem)

        If Not IsNt(C_Stato) Then DCStato.Text = CaricaValore("Stati", "DescStato", "idStato", C_Stato)
        Datainizio.Focus()

    End Sub


    Private Sub DCStato_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles DCStato.KeyPress
        ' Enter and Tab both confirm the current state and move on to the start date.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If Not IsNt(C_Stato) Then
                DCStato.Text = CaricaValore("Stati", "DescStato", "idStato", C_Stato)
                Datainizio.Focus()
            End If
        End If
    End Sub
    Private Sub DCStato_Enter(eventSender As Object, eventArgs As EventArgs) Handles DCStato.Enter
        ' Assigning Nothing to a Double sets it to 0. The box then shows whatever CaricaValore
        ' returns for that id, and the text is selected for overtyping.
        If IsNt(C_Stato) Then

            C_Stato = Nothing
        End If

        DCStato.Text = CaricaValore("Stati", "DescStato", "idStato", C_Stato)
        With DCStato
            DCStato.Select(0, Len(DCStato.Text))
        End With

    End Sub
    Private Sub CambiApplicaUicStati_Load(eventSender As Object, eventArgs As EventArgs) Handles Me.Load


        On Error Resume Next
        TraduciFormCambiApplicaUicStati()

        ' The translation runs before the combo is filled. On Error Resume Next keeps a failed
        ' translation from stopping the form from loading.
        CaricaDcStati()

    End Sub

    Private Sub CaricaDcStati()
        If IsNt(C_Stato) Then
            C_Stato = Nothing

        End If

        ' States are listed by description, with idStato as the value behind each entry.
        sql = "SELECT  "
        sql = sql & vbCrLf & " IdStato"
        sql = sql & vbCrLf & " ,DescStato"
        sql = sql & vbCrLf & " From Stati"
        sql = sql & vbCrLf & " order by DescStato"

        CaricaCB(DCStato, sql, "DescStato", "idStato")

        DCStato.Text = CaricaValore("Stati", "DescStato", "idStato", C_Stato)

    End Sub

    Private Sub Check2_Click(eventSender As Object, eventArgs As EventArgs) Handles Check2.Click
        ' The invoice-date update runs only when the box becomes checked. Unchecking it does
        ' nothing.
        If Check2.CheckState = CheckState.Checked Then
            E_UpdateDataFattura()
        End If
    End Sub

    Private Sub Option50_CheckedChanged(eventSender As Object, eventArgs As EventArgs) Handles Option50.CheckedChanged
        ' The two options are kept exclusive by hand: checking one clears the other.
        If eventSender.Checked Then
            If Option50.Checked = True Then
                Option51.Checked = False
            End If
        End If
    End Sub
    Private Sub Option51_CheckedChanged(eventSender As Object, eventArgs As EventArgs) Handles Option51.CheckedChanged
        If eventSender.Checked Then
            If Option51.Checked = True Then
                Option50.Checked = False
            End If
        End If
    End Sub
    Private Sub TraduciFormCambiApplicaUicStati()
        On Error Resume Next

        ' Each known language code sets its own texts, and any other code gets the default Italian
        ' labels.
        Select Case Id_LinguaClient
            Case "EN"

                DatafinetransEtichetta.Text = "To"
                DatainiziotransEtichetta.Text = "From"
                Etichetta8.Text = "Country"

                Label23.Text = "Use Doc. Date"

                Label25.Text = "Conversion OER"
                Option50.Text = "Use Summary Date"
                Option51.Text = "Use Report Date"
            Case "ES"
                DatafinetransEtichetta.Text = "A"
                DatainiziotransEtichetta.Text = "Del"
                Etichetta8.Text = "Pays"

                Label23.Text = "Utilice Documento Fecha"

                Label25.Text = "Conversión TCO"
                Option50.Text = "Uso Fecha Balance"
                Option51.Text = "Usar Fecha de informe"

            Case "PO"
                DatafinetransEtichetta.Text = "A"
                DatainiziotransEtichetta.Text = "De"
                Etichetta8.Text = "Paìs"

                Label23.Text = "Use Document Data"

                Label25.Text = "TCO Conversion"
                Option50.Text = "Use Data Balanço"
                Option51.Text = "Use data relatório"

            Case "FR"
                DatafinetransEtichetta.Text = "Un"
                DatainiziotransEtichetta.Text = "De"
                Etichetta8.Text = "Pays"

                Label23.Text = "Utilisez Document Date"

                Label25.Text = "Conversion TCO"
                Option50.Text = "Utiliser la date Bilan"
                Option51.Text = "Utilisation date de Rapport"
            Case Else
                DatafinetransEtichetta.Text = "Al"
                DatainiziotransEtichetta.Text = "Dal"
                Etichetta8.Text = "Stato"

                Label23.Text = "Usa Data Documento"

                Label25.Text = "Conversione B.d.I."
                Option50.Text = "Usa Data Bilancio"
                Option51.Text = "Usa Data Report"

        End Select


    End Sub

End Class
