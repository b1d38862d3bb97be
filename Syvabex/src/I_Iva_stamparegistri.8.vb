' Drives printing of VAT journal reports for a chosen period: the user types a year and,
' optionally, a month or quarter, then picks one of three buttons that each turn those inputs into
' a start and end date. Each button asks F_Liquidazione whether periods are monthly (result 1);
' otherwise the month box is read as a quarter number, and with no month the whole year is used.
' The range goes to CreaRigheLggFatture with C_Sezionale_Iva, then AccessReport is called with a
' different report name per button. Key handlers move focus from month to year to the first
' button, and a translation routine sets captions from the client language code.
Partial Friend Class I_Iva_stamparegistri
	Inherits System.Windows.Forms.Form

#Region "Codice generato da Progettazione Windows Form "
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Button1 As System.Windows.Forms.Button
	Public WithEvents Button3 As System.Windows.Forms.Button
	Public WithEvents Button2 As System.Windows.Forms.Button
	''' <summary>
	''' Read as a month 1–12 when F_Liquidazione returns 1, otherwise as a quarter number; when IsNt
	''' is true for it, the whole year is used.
	''' </summary>
	Public WithEvents Mese1 As System.Windows.Forms.TextBox
    Public WithEvents Anno1 As System.Windows.Forms.TextBox
    Public WithEvents Label5 As System.Windows.Forms.Label
#End Region

    ''' <summary>
    ''' Builds the date range from Anno1 and Mese1 and asks for the NpwStampaLggIva report; Button2
    ''' and Button3 repeat the same steps and differ only in the report name.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim D1 As Date
        Dim D2 As Date
        ' The year must also convert with CInt, because the conversions below run before On Error
        ' Resume Next is set, so a non-numeric value raises rather than being skipped.
        If IsNt(Anno1.Text) Then Exit Sub
        If Not IsNt(Mese1.Text) Then
            ' Liquidazione is not a local, so each click overwrites the value it holds with a
            ' fresh result from F_Liquidazione.
            Liquidazione = F_Liquidazione()
            If Liquidazione = 1 Then
                D1 = DateSerial(CInt(Anno1.Text), CInt(Mese1.Text), 1)
                ' Day 0 of the next month rolls back to the last day of the chosen one: year 2024,
                ' month 2 gives DateSerial(2024, 3, 0) = 29 February 2024, and month 12 gives
                ' DateSerial(y, 13, 0) = 31 December. Mese1.Text + 1 adds numerically, so "2"
                ' becomes 3.
                D2 = DateSerial(CInt(Anno1.Text), CInt(Mese1.Text + 1), 0)
            Else
                ' Quarter mode: 2, 3 and 4 map to April–June, July–September and October–December,
                ' and any other value, including 1 or a month such as 5, falls to January–March.
                Select Case Mese1.Text
                    Case 2
                        D1 = DateSerial(CInt(Anno1.Text), 4, 1)
                        ' DateSerial(y, 7, 0) is 30 June, the last day of the second quarter; the
                        ' same day-0 rule gives 30 September and 31 March below.
                        D2 = DateSerial(CInt(Anno1.Text), 7, 0)
                    Case 3
                        D1 = DateSerial(CInt(Anno1.Text), 7, 1)
                        D2 = DateSerial(CInt(Anno1.Text), 10, 0)
                    Case 4
                        D1 = DateSerial(CInt(Anno1.Text), 10, 1)
                        D2 = DateSerial(CInt(Anno1.Text), 12, 31)
                    Case Else
                        D1 = DateSerial(CInt(Anno1.Text), 1, 1)
                        D2 = DateSerial(CInt(Anno1.Text), 4, 0)
                End Select
            End If
        Else
            ' With no month the range is the full calendar year, whatever F_Liquidazione would
            ' return, since it is not called on this path.
            D1 = DateSerial(CInt(Anno1.Text), 1, 1)
            D2 = DateSerial(CInt(Anno1.Text), 12, 31)
        End If
        ' From here any error in building the rows or calling the report is skipped, so the click
        ' ends quietly instead of stopping the program.
        On Error Resume Next
        ' Rows for D1–D2 and C_Sezionale_Iva are built first; only then is the report in
        ' Percorso_db requested, with the argument 2.
        CreaRigheLggFatture(D1, D2, C_Sezionale_Iva)
        AccessReport(Percorso_db, "NpwStampaLggIva", 2)
    End Sub

    ''' <summary>
    ''' Same range logic as Button1_Click; asks for NpwStampaLggIvaRiep instead.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim D1 As Date
        Dim D2 As Date
        If IsNt(Anno1.Text) Then Exit Sub
        If Not IsNt(Mese1.Text) Then
            Liquidazione = F_Liquidazione()
            If Liquidazione = 1 Then
                D1 = DateSerial(CInt(Anno1.Text), CInt(Mese1.Text), 1)
                D2 = DateSerial(CInt(Anno1.Text), CInt(Mese1.Text + 1), 0)
            Else
                Select Case Mese1.Text
                    Case 2
                        D1 = DateSerial(CInt(Anno1.Text), 4, 1)
                        D2 = DateSerial(CInt(Anno1.Text), 7, 0)
                    Case 3
                        D1 = DateSerial(CInt(Anno1.Text), 7, 1)
                        D2 = DateSerial(CInt(Anno1.Text), 10, 0)
                    Case 4
                        D1 = DateSerial(CInt(Anno1.Text), 10, 1)
                        D2 = DateSerial(CInt(Anno1.Text), 12, 31)
                    Case Else
                        D1 = DateSerial(CInt(Anno1.Text), 1, 1)
                        D2 = DateSerial(CInt(Anno1.Text), 4, 0)
                End Select
            End If
        Else
            D1 = DateSerial(CInt(Anno1.Text), 1, 1)
            D2 = DateSerial(CInt(Anno1.Text), 12, 31)
        End If
        On Error Resume Next
        CreaRigheLggFatture(D1, D2, C_Sezionale_Iva)
        AccessReport(Percorso_db, "NpwStampaLggIvaRiep", 2)
    End Sub

    ''' <summary>
    ''' Same range logic again; asks for NpwStampaLggIvaRiepGen.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim D1 As Date
        Dim D2 As Date
        If IsNt(Anno1.Text) Then Exit Sub
        If Not IsNt(Mese1.Text) Then
            Liquidazione = F_Liquidazione()
            If Liquidazione = 1 Then
                D1 = DateSerial(CInt(Anno1.Text), CInt(Mese1.Text), 1)
                D2 = DateSerial(CInt(Anno1.Text), CInt(Mese1.Text + 1), 0)
            Else
                Select Case Mese1.Text
                    Case 2
                        D1 = DateSerial(CInt(Anno1.Text), 4, 1)
                        D2 = DateSerial(CInt(Anno1.Text), 7, 0)
                    Case 3
                        D1 = DateSerial(CInt(Anno1.Text), 7, 1)
                        D2 = DateSerial(CInt(Anno1.Text), 10, 0)
                    Case 4
                        D1 = DateSerial(CInt(Anno1.Text), 10, 1)
                        D2 = DateSerial(CInt(Anno1.Text), 12, 31)
                    Case Else
                        D1 = DateSerial(CInt(Anno1.Text), 1, 1)
                        D2 = DateSerial(CInt(Anno1.Text), 4, 0)
                End Select
            End If
        Else
            D1 = DateSerial(CInt(Anno1.Text), 1, 1)
            D2 = DateSerial(CInt(Anno1.Text), 12, 31)
        End If
        On Error Resume Next
        CreaRigheLggFatture(D1, D2, C_Sezionale_Iva)
        AccessReport(Percorso_db, "NpwStampaLggIvaRiepGen", 2)
    End Sub


    ''' <summary>
    ''' Back_Form runs whenever the form closes, however the close was started.
    ''' </summary>
    Private Sub I_Iva_stamparegistri_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Back_Form()
    End Sub
    Private Sub Mese1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Mese1.Enter
        With Mese1
            ' Selecting all text on entry lets the next keystroke replace the old value instead of
            ' appending to it.
            .Select(0, Len(.Text))
        End With

    End Sub
    Private Sub Mese1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter (13) is marked handled so it is not processed as typed input, and focus jumps to
        ' the year box.
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            Anno1.Focus()

        End If

    End Sub
    Private Sub Anno1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Anno1.Enter
        With Anno1
            .Select(0, Len(.Text))
        End With

    End Sub
    Private Sub Anno1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Anno1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter (13) or Tab (9) moves focus to Button1, where a further Enter clicks it, so the
        ' month–year–print sequence can be done from the keyboard.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            Button1.Focus()

        End If

    End Sub
    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        ' Errors while resetting heights are skipped; the Nothing check ends the handler early
        ' when no grid is present.
        On Error Resume Next
        If DataGrid1 Is Nothing Then
            Exit Sub
        End If
        If KeyCode = System.Windows.Forms.Keys.F12 Then
            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        Else
        End If

    End Sub
    ''' <summary>
    ''' Sets captions from Id_LinguaClient: EN, ES, PO and FR have their own texts, and every other
    ''' code, including an unknown or empty one, gets the Italian texts.
    ''' </summary>
    Private Sub TraduciFormI_Iva_stamparegistri()
        ' A failing assignment is skipped and the remaining captions are still set.
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Button1.Text = "Print Journal Period"
                Button2.Text = "Print Summary Newspaper Period"
                Button3.Text = "Print Journal Period"
                Command1.Text = "Print All Registry"
                Command2.Text = "Print Hor."
                Command6.Text = "Print Period Register"
                Frame5.Text = "Print period"
                GroupBox1.Text = "Accounting records"
                Label1.Text = "Print definitive"
                Label18.Text = "Type Registry"
                Label19.Text = "Sectional Iva"
                Label2.Text = "Month"
                Label21.Text = "Print sectional VAT"
                Label3.Text = "Year"
                Label4.Text = "Intrastat VAT register"
                Label5.Text = "Year"
                Label6.Text = "Month"
            Case "ES"
                Button1.Text = "Imprimir período del diario"
                Button2.Text = "Imprimir Resumen Período Periódico"
                Button3.Text = "Imprimir período del diario"
                Command1.Text = "Imprimir todo el Registro"
                Command2.Text = "Imprimir Hor."
                Command6.Text = "Imprimir registro de periodo"
                Frame5.Text = "Período Imprimir"
                GroupBox1.Text = "Registros contables"
                Label1.Text = "Imprimir definitiva"
                Label18.Text = "Tipo Registro"
                Label19.Text = "Seccional Iva"
                Label2.Text = "Mes"
                Label21.Text = "Imprimir IVA sección"
                Label3.Text = "Año"
                Label4.Text = "Registro de IVA Intrastat"
                Label5.Text = "Año"
                Label6.Text = "Mes"
            Case "PO"
                Button1.Text = "Imprimir período do diário"
                Button2.Text = "Imprimir resumo do período do jornal"
                Button3.Text = "Imprimir período del diario"
                Command1.Text = "Imprimir tudo Registry"
                Command2.Text = "Imprimir Hor."
                Command6.Text = "Imprimir Cadastro de Período"
                Frame5.Text = "Período de Impressão"
                GroupBox1.Text = "Transacções contábeis"
                Label1.Text = "Imprimir Definitive"
                Label18.Text = "Tipo de Registro"
                Label19.Text = "Corte Iva"
                Label2.Text = "Mês"
                Label21.Text = "IVA corte de impressão"
                Label3.Text = "Ano"
                Label4.Text = "Registo de IVA Intrastat"
                Label5.Text = "Ano"
                Label6.Text = "Mês"
            Case "FR"
                Button1.Text = "Période du journal d'impression"
                Button2.Text = "Imprimer la période du journal récapitulatif"
                Button3.Text = "Période du journal d'impression"
                Command1.Text = "Imprimer Tous Registre"
                Command2.Text = "Imprimer Hor."
                Command6.Text = "Imprimer le registre des périodes"
                Frame5.Text = "Période Imprimer"
                GroupBox1.Text = "Mouvements Comptables"
                Label1.Text = "Imprimer définitif"
                Label18.Text = "Type de registre"
                Label19.Text = "Coupe Iva"
                Label2.Text = "Mois"
                Label21.Text = "Imprimer TVA coupe"
                Label3.Text = "Année"
                Label4.Text = "Registre TVA Intrastat"
                Label5.Text = "Année"
                Label6.Text = "Mois"
            Case Else
                Button1.Text = "Stampa Giornale Periodo"
                Button2.Text = "Stampa Riep. Giornale Periodo"
                Button3.Text = "Stampa Giornale Periodo"
                Command1.Text = "Stampa Tutto il Registro"
                Command2.Text = "Stampa Orizz."
                Command6.Text = "Stampa Registro Periodo"
                Frame5.Text = "Periodo Stampa"
                GroupBox1.Text = "Movimenti Contabili"
                Label1.Text = "Stampa Definitiva"
                Label18.Text = "Tipo Registro"
                Label19.Text = "Sezionale Iva"
                Label2.Text = "Mese"
                Label21.Text = "Stampa sezionali Iva"
                Label3.Text = "Anno"
                Label4.Text = "Registro IVA Intrastat"
                Label5.Text = "Anno"
                Label6.Text = "Mese"
        End Select

    End Sub

End Class
