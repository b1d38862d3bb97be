' Lets the user set a report date on one double-entry transaction, then moves on to whichever
' movement form is loaded. On load, the form closes at once unless the project, transaction number
' and site globals are all set. Pressing Enter in the date box checks the date through
' Formatta_data and rejects dates before the project's default date. A valid date is written to
' partitadoppia, and then the Command4 handler runs to decide which form to show next.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class DataReport
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Flag passed to Formatta_data with the date text and read right after it to decide whether
    ''' the entry is accepted.
    ''' </summary>
    Dim valida As Boolean
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        ' Each loaded form is checked in a fixed order and the first match is shown; the form
        ' closes only if none is loaded.
        If TreatForms.IsLd("movimenti_Badge") Then
            TreatForms.ViewForm("Movimenti_Badge")
        Else
            If TreatForms.IsLd("MovimentiFiltri_pd") Then TreatForms.ViewForm("MovimentiFiltri_pd")
            If TreatForms.IsLd("movimenti_continr") Then
                TreatForms.ViewForm("movimenti_contiNr")
            ElseIf TreatForms.IsLd("movimentiBadge_filtra") Then
                TreatForms.ViewForm("movimentiBadge_filtra")
            ElseIf TreatForms.IsLd("MovimentiFiltri_pd") Then
                TreatForms.ViewForm("MovimentiFiltri_pd")
            ElseIf TreatForms.IsLd("MovimentiFiltri_pd") Then
                TreatForms.ViewForm("MovimentiFiltri_pd")
            ElseIf TreatForms.IsLd("MovimentiFiltri_pd") Then
                TreatForms.ViewForm("MovimentiFiltri_pd")
            Else
                Close()
            End If
        End If
    End Sub
    Private Sub DataInizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Datainizio.Enter
        With Datainizio
            ' Selecting the whole text lets a new date replace the old one as it is typed.
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DataInizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Datainizio.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Nothing happens until Enter (13) is pressed, so partial typing is never checked or
        ' saved.
        If KeyAscii = 13 Then
            If Not IsNt(Datainizio.Text) Then

                Val_Data = Datainizio.Text

                Formatta_data(Val_Data, valida)

                If Not valida Then
                    Datainizio.SelectionStart = 0
                    Datainizio.SelectionLength = Len(Datainizio.Text)
                    Datainizio.Focus()
                Else
                    ' Val_Data holds the text as Formatta_data left it, and that text replaces
                    ' what the user typed.
                    Datainizio.Text = Val_Data
                    Datainizio.Text = Val_Data
                    ' A date earlier than the project's default date is refused and focus returns
                    ' to the box.
                    If CDate(Datainizio.Text) < LaDataDefProgetto(Id_Progetto) Then
                        MsgBox(S_WrongDate)
                        Datainizio.Focus()
                    Else
                        ' The update touches only rows that match both the current transaction
                        ' number and the current site.
                        sql = "update partitadoppia set"
                        sql += vbCrLf & " DataReport = " & StringaData(CDate(Datainizio.Text))
                        sql += vbCrLf & " where numerotransazione = " & N_transizione
                        sql += vbCrLf & " and  idsede = " & Sede_Passaggio
                        EseguiSqlComm(sql)

                        ' Once saved, the Command4 handler is reused to leave the form.
                        Command4_Click(Command4, New System.EventArgs())
                    End If
                End If
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)

        ' KeyAscii is never changed above, so the key is marked handled only if its code is 0.
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub DataReport_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormDataReport()
        On Error Resume Next
        ' If any of the three globals is missing, there is nothing to update, so the form closes.
        If IsNt(Id_Progetto) Or IsNt(N_transizione) Or IsNt(Sede_Passaggio) Then
            Close()
            Exit Sub
        Else
            Datainizio.Focus()

        End If

    End Sub
    Private Sub TraduciFormDataReport()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                DatainiziotransEtichetta.Text = "Report Date"
            Case "ES"
                DatainiziotransEtichetta.Text = "Informe Fecha"
            Case "PO"
                DatainiziotransEtichetta.Text = "Data do relatório"
            Case "FR"
                DatainiziotransEtichetta.Text = "Date du rapport"
            Case Else
                ' Any language code not listed, including an empty one, gets the Italian label.
                DatainiziotransEtichetta.Text = "Data report"
        End Select

    End Sub
End Class
