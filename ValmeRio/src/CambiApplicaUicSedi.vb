''' <summary>
''' Applies exchange rates to one branch over a date range. The user picks the branch in DCSede,
''' which stores its id in the shared Id_sede. The user then types the From and To dates, where
''' Enter validates each field and moves focus to the next control. Command110 checks the inputs,
''' moves the start date up to the date F_DataEsercizio returns when the typed date is earlier, and
''' passes everything to Applica_NewTassiEuro. Closing the form drops two per-machine working tables
''' and returns through Back_Form, and loading translates the labels before filling the branch list.
''' </summary>
Friend Class CambiApplicaUicSedi
	Inherits System.Windows.Forms.Form
    Dim valida As Boolean
    Dim Val_Data As String

    Dim TassoCalcolato As Double

    Private Sub Command110_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command110.Click
        'Applica Cambi

        If IsNothing.IsNt(Id_sede) = True Then Exit Sub

        If IsNothing.IsNt(Datainizio.Text) = True Then
            Datainizio.Focus()
            Exit Sub
        End If

        ' A start date that is not a date exits without a message or a focus change, so nothing
        ' visible happens.
        If IsDate(Datainizio.Text) = False Then
            Exit Sub

        End If
        If MsgBox(S_ApplicoCambio(), MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        Cursor = System.Windows.Forms.Cursors.AppStarting
        ' DataRep is reset on every run, so it is True only when "report date" (Option51) is
        ' checked at the moment of applying.
        DataRep = False
        If Option51.Checked = True Then DataRep = True
        Dim DataEs As String = F_DataEsercizio()
        ' The range starts at the later of the two dates: with a typed 15/03 and a DataEs of
        ' 01/01, DataEs becomes 15/03, while a typed date earlier than DataEs leaves DataEs
        ' unchanged.
        If IsNothing.IsNt(Datainizio.Text) = False Then
            If CDate(Datainizio.Text) > CDate(DataEs) Then DataEs = Datainizio.Text
        End If
        Dim DataFin As String = ""
        ' A blank To field is passed on as an empty string rather than a date.
        If IsNothing.IsNt(Datafine.Text) = False Then DataFin = Datafine.Text
        Dim Tipo_Cambio As Integer = 2
        Applica_NewTassiEuro(0, Id_sede, Tipo_Cambio, DataEs, DataFin, False, True, False)

        Cursor = System.Windows.Forms.Cursors.Default
        MsgBox("Done")
        Cursor = System.Windows.Forms.Cursors.Default
        ProgressBar1.Visible = False
        Close_rrcd()

    End Sub
    Private Sub Command35_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command35.Click
        Me.Close()

    End Sub

    Private Sub DataInizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Datainizio.Enter
        With Datainizio
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DataInizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Datainizio.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Key code 13 is Enter, and marking it handled stops the TextBox from treating it as
        ' normal input.
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNothing.IsNt(Datainizio.Text) Then Exit Sub
            Val_Data = Datainizio.Text

            ' Formatta_data receives Val_Data and sets valida. The field is rewritten from
            ' Val_Data only when valida is True, so it keeps whatever text Formatta_data leaves in
            ' that variable.
            Formatta_data(Val_Data, valida)
            ' On an invalid date the text is selected so the next keystroke replaces it, and focus
            ' stays in the field.
            If valida = False Then
                With Datainizio
                    .Select(0, Len(.Text))
                End With
                Datainizio.Focus()
                Exit Sub
            End If

            Datainizio.Text = Val_Data
            Datainizio.Text = Val_Data

            ' Focus moves on to the end date only after a valid start date.
            Datafine.Focus()
        End If
    End Sub

    Private Sub DataFine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Datafine.Enter
        With Datafine
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Datafine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Datafine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Then
            eventArgs.Handled = True
            ' An empty end date is allowed and leaves focus where it is, matching how Command110
            ' treats a blank To field.
            If IsNothing.IsNt(Datafine.Text) Then Exit Sub

            Val_Data = Datafine.Text
            Formatta_data(Val_Data, valida)
            If valida = False Then
                With Datafine
                    .Select(0, Len(.Text))
                End With
                Datafine.Focus()
                Exit Sub
            End If

            Datafine.Text = Val_Data
            Datafine.Text = Val_Data

            ' After a valid end date, focus goes straight to the apply button.
            Command110.Focus()

        End If
    End Sub

    Private Sub CambiApplicaUicSedi_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' Errors are ignored so that a table that was never created does not stop the second drop
        ' or Back_Form.
        On Error Resume Next

        ' Both table names end with NomePc, so each workstation drops only its own copies.
        sql = "DROP TABLE   CambiaDirettoReport" & NomePc & ""
        cn.Execute(sql)

        sql = "DROP TABLE  CambiaDiretto" & NomePc
        cn.Execute(sql)

        Back_Form()
    End Sub

    Private Sub DCSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DCSede.SelectionChangeCommitted
        If DCSede.SelectedValue Is Nothing Then
            Return
        End If

        ' Id_sede is the value the apply button reads, so the branch takes effect only once a
        ' selection is committed here.
        Id_sede = DCSede.SelectedValue
        DCSede.Text = DCSede.GetItemText(DCSede.SelectedItem)
        Datainizio.Focus()

    End Sub

    Private Sub DCSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCSede.Enter
        ' An empty Id_sede becomes 0 before the lookup, so the city lookup always gets a number.
        If IsNothing.IsNt(Id_sede) Then Id_sede = 0

        DCSede.Text = CaricaValore("elencosedi", "città", "idsede", Id_sede)
        With DCSede
            DCSede.Select(0, Len(DCSede.Text))
        End With

    End Sub

    Private Sub DCSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCSede.KeyPress

        ' Either Enter (13) or Tab (9) confirms the branch, but focus moves on only when a branch
        ' id is set.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If IsNothing.IsNt(Id_sede) = True Then Exit Sub


            Datainizio.Focus()
        End If

    End Sub
    Private Sub CaricaDcSedi()
        ' Id_sede is defaulted here for the same reason as on Enter, because the list is loaded
        ' before the user has picked a branch.
        If IsNothing.IsNt(Id_sede) Then Id_sede = 0
        sql = "SELECT idsede, città From elencosedi "
        sql = sql & vbCrLf & " ORDER BY città"
        ' The list is ordered by city, shows the "Città" column and keeps idsede as the value
        ' behind each entry.
        CaricaCB(DCSede, sql, "Città", "idsede")

        DCSede.Text = CaricaValore("elencosedi", "città", "idsede", Id_sede)

    End Sub

    Private Sub CambiApplicaUicSedi_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        ' The labels are translated first, and because of On Error Resume Next a failure there
        ' does not stop the branch list from loading.
        TraduciFormCambiApplicaUicSedi()

        CaricaDcSedi()

    End Sub

    Private Sub Check2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check2.Click
        ' E_UpdateDataFattura runs only when the click leaves Check2 checked; unchecking it does
        ' nothing.
        If Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
            E_UpdateDataFattura()

        End If
    End Sub

    Private Sub Option50_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option50.CheckedChanged
        ' Option50 and Option51 clear each other, so at most one of the two date sources is
        ' selected.
        If eventSender.Checked Then
            If Option50.Checked Then
                Option51.Checked = False
            End If
        End If

    End Sub

    Private Sub Option51_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option51.CheckedChanged
        If eventSender.Checked Then
            If Option51.Checked Then

                Option50.Checked = False

            End If
        End If

    End Sub


    Private Sub TraduciFormCambiApplicaUicSedi()
        '15-09-2007 funzione di traduzione automatica della form in base all'utente
        On Error Resume Next

        ' Each language code sets the same seven captions, and any code not listed, including an
        ' empty one, gets the Italian texts.
        Select Case Id_LinguaClient
            Case "EN"
                DatafinetransEtichetta.Text = "To"
                DatainiziotransEtichetta.Text = "From"
                Etichetta8.Text = "Branch"
                Label23.Text = "Use Doc. Date"
                Label25.Text = "Conversion OER"

                Option50.Text = "Use Summary Date"
                Option51.Text = "Use Report Date"
            Case "ES"

                DatafinetransEtichetta.Text = "A"

                DatainiziotransEtichetta.Text = "Del"

                Etichetta8.Text = "Rama"

                Label23.Text = "Utilice Documento Fecha"

                Label25.Text = "Conversión TCO"

                Option50.Text = "Uso Fecha Balance"

                Option51.Text = "Usar Fecha de informe"

            Case "PO"
                DatafinetransEtichetta.Text = "A"
                DatainiziotransEtichetta.Text = "De"
                Etichetta8.Text = "Filial"

                Label23.Text = "Use Document Data"
                Label25.Text = "TCO Conversion"

                Option50.Text = "Use Data Balanço"
                Option51.Text = "Use data relatório"
            Case "FR"
                DatafinetransEtichetta.Text = "Un"
                DatainiziotransEtichetta.Text = "De"
                Etichetta8.Text = "Branche"

                Label23.Text = "Utilisez Document Date"
                Label25.Text = "Conversion TCO"

                Option50.Text = "Utiliser la date Bilan"
                Option51.Text = "Utilisation date de Rapport"
            Case Else
                DatafinetransEtichetta.Text = "Al"
                DatainiziotransEtichetta.Text = "Dal"


                Etichetta8.Text = "Sede"

                Label23.Text = "Usa Data Documento"
                Label25.Text = "Conversione B.d.I."

                Option50.Text = "Usa Data Bilancio"
                Option51.Text = "Usa Data Report"

        End Select

    End Sub
End Class
