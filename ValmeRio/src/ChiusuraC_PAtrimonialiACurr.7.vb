' Drives a form where the user picks a project, a branch and three dates in sequence, then moves
' on to a description. The project choice filters the branch list and resets the later dates. Each
' date box, on Enter, is checked by Formatta_data and passes focus to the next box, and later
' boxes are pre-filled with 31 December of the year of F_DataEsercizio. The date boxes send the
' user back to DCBItem while C_Conto is unset. Several handlers share Val_Data, valida,
' C_Progetto, C_Sede and C_Conto, which are not declared here. The labels are set from
' Id_LinguaClient.
Option Strict Off
Option Explicit On

Partial Friend Class ChiusuraC_PAtrimonialiACurr
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Fills DCSede from elencosedi. With no project it lists every branch. With a project it joins
	''' partitadoppia to keep only branches used as idsedecompetenza in that project's entries.
	''' Either way the list is ordered by city, and then the current C_Sede is shown as the combo
	''' text.
	''' </summary>
	Private Sub CaricaDcSedi()
        ' An unset branch becomes 0, so the later lookup always gets a numeric key.
        If IsNt(C_Sede) Then C_Sede = 0
        sql = "SELECT  "
            sql = sql & vbNewLine & " E.Idsede "
            sql = sql & vbNewLine & ", E.città "
        sql = sql & vbNewLine & " From elencosedi E"
            If Not IsNt(C_Progetto) Then
                sql = sql & vbNewLine & " INNER JOIN Partitadoppia P on P.idsedecompetenza = E.idSede"
                sql = sql & vbNewLine & " Where P.idProgettorendiconto =" & C_Progetto
                ' The join returns one row per matching entry, so grouping on both selected
                ' columns folds those rows into one line per branch.
                sql = sql & vbNewLine & " GROUP BY "
                sql = sql & vbNewLine & " E.Idsede "
                sql = sql & vbNewLine & ", E.città "
            End If
            sql = sql & vbNewLine & " ORDER BY città"
        CaricaCB(DCSede, sql, "Città", "idsede")
        ' Errors from the lookup are suppressed here, so the combo keeps whatever text CaricaCB
        ' left.
        On Error Resume Next
        DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
    End Sub


    ''' <summary>
    ''' Fires only when the user commits a choice. It stores the project, recomputes the report
    ''' currency from it, and blanks the end and transaction dates. When those boxes are entered
    ''' again, they are re-filled with the year-end default.
    ''' </summary>
    Private Sub DcProgettoL_SelectionChangeCommitted(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgettoL.SelectionChangeCommitted
        ' A commit with nothing selected leaves the project and dates untouched.
        If DcProgettoL.SelectedValue Is Nothing Then Exit Sub
        C_Progetto = DcProgettoL.SelectedValue
        DcProgettoL.Text = DcProgettoL.GetItemText(DcProgettoL.SelectedItem)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        C_ValutaReport = F_ValutaReport(C_Progetto)
        DataFine.Text = ""
        DataTransazione.Text = ""
        DCSede.Focus()
    End Sub

    ''' <summary>
    ''' Shows the current project's short title and selects it all, so typing replaces it. An unset
    ''' project is looked up as id 0.
    ''' </summary>
    Private Sub DcProgettoL_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgettoL.Enter
        If IsNt(C_Progetto) Then C_Progetto = 0
        DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        DcProgettoL.Select(0, Len(DcProgettoL.Text))
    End Sub
    Private Sub DcProgettoL_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DcProgettoL.KeyPress
        ' Enter (13) skips straight to the branch combo. Other keys are left to the control.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            DCSede.Focus()
            Exit Sub
        End If
    End Sub

    Private Sub DataInizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataInizio.Enter
        ' The dates cannot be edited before an account is chosen, so focus is sent back to the
        ' account field.
        If IsNt(C_Conto) Then
            DCBItem.Focus()
            Exit Sub
        End If
        ' An empty start date defaults to Id_DataEsercizio.
        If IsNt(DataInizio.Text) Then
            DataInizio.Text = Id_DataEsercizio
        End If
        With DataInizio
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' On Enter, Formatta_data normalises Val_Data and sets valida, and both are read back
    ''' afterwards. An invalid date stays selected in the box for retyping. A valid one is written
    ''' back, and DataFine is then set to 31 December of the year of F_DataEsercizio. For a fiscal
    ''' date in 2023 that gives 31/12/2023. An empty box swallows the key and does nothing else.
    ''' </summary>
    Private Sub DataInizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataInizio.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If Not IsNt(DataInizio.Text) Then
                Val_Data = DataInizio.Text
                Call Formatta_data(Val_Data, valida)
                If valida = False Then
                    With DataInizio
                        .Select(0, Len(.Text))
                    End With
                    DataInizio.Focus()
                    Exit Sub
                Else
                    DataInizio.Text = Val_Data
                    ' This overwrites any end date already typed, because a new start date always
                    ' resets the end to year-end.
                    DataFine.Text = DateSerial(Year(F_DataEsercizio), 12, 31)
                    DataFine.Focus()
                End If
                Exit Sub
            End If
        End If

    End Sub
    Private Sub DataFine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFine.Enter
        If IsNt(C_Conto) Then
            DCBItem.Focus()
            Exit Sub
        End If
        ' The year-end default applies only when the box is empty, so a date the user typed
        ' survives re-entry.
        If IsNt(DataFine.Text) Then DataFine.Text = DateSerial(Year(F_DataEsercizio), 12, 31)
        With DataFine
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Same validation as the start date. A valid end date also resets DataTransazione to 31
    ''' December of the fiscal year and moves focus there.
    ''' </summary>
    Private Sub DataFine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If Not IsNt(DataFine.Text) Then
                Val_Data = DataFine.Text
                Call Formatta_data(Val_Data, valida)
                If valida = False Then
                    With DataFine
                        .Select(0, Len(.Text))
                    End With
                    DataFine.Focus()
                Else
                    DataFine.Text = Val_Data
                    DataTransazione.Text = DateSerial(Year(F_DataEsercizio), 12, 31)
                    DataTransazione.Focus()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Like the other date boxes, it needs an account first and defaults an empty box to the fiscal
    ''' year-end.
    ''' </summary>
    Private Sub DataTransazioneEnter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataTransazione.Enter
        If IsNt(C_Conto) Then
            DCBItem.Focus()
            Exit Sub
        End If
        If IsNt(DataTransazione.Text) Then DataTransazione.Text = DateSerial(Year(F_DataEsercizio), 12, 31)
        With DataTransazione
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' On Enter it validates the transaction date and then asks ControllaDate whether the date is
    ''' acceptable for the current project. A rejected date shows S_WrongDate and returns focus to
    ''' DataFine. An accepted one moves on to DescrizioneGV. Unlike the two earlier date boxes, this
    ''' handler does not mark Enter as handled before validating.
    ''' </summary>
    Private Sub DataTransazioneKeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataTransazione.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            If Not IsNt(DataTransazione.Text) Then
                Val_Data = DataTransazione.Text
                Call Formatta_data(Val_Data, valida)
                If valida = False Then
                    With DataTransazione
                        .Select(0, Len(.Text))
                    End With
                    DataTransazione.Focus()
                    GoTo EventExitSub
                Else
                    DataTransazione.Text = Val_Data
                    ' Both bounds come from the same text, so ControllaDate is asked about a
                    ' single date, not a range.
                    Dim d1 As Date
                    d1 = DataTransazione.Text
                    Dim d2 As Date
                    d2 = DataTransazione.Text
                    If ControllaDate(d1, d2, C_Progetto, 0) = False Then
                        MsgBox(S_WrongDate)
                        DataFine.Focus()
                        GoTo EventExitSub
                    End If
                End If
                DescrizioneGV.Focus()
            End If
        End If
' All exits meet here. KeyAscii is never changed in this handler, so the key is written back as
' typed, and Handled is set only for a zero code.
EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
	
    ''' <summary>
    ''' Sets the captions from the client language code. EN, ES, PO and FR each get their own text,
    ''' and any other code, including an empty one, falls to the Italian Case Else. Errors are
    ''' resumed, so one failing assignment does not stop the rest.
    ''' </summary>
    Private Sub TraduciFormChiusuraC_PAtrimonialiACurr()
        On Error Resume Next
        Select Case Id_LinguaClient
            ' ============================= inglese ==========================
            Case "EN"

                DescrizioneGV.Text = "Closing to HQ and grouping Currency"
                Label1.Text = "Record Date"
                Label10.Text = "Project"
                Label11.Text = "Use P and L C/Account"
                Label13.Text = "From Currency"
                Label14.Text = "To Currency"
                Label15.Text = "Exch.Rate"
                Label16.Text = "Account"
                Label2.Text = "Description"
                Label21.Text = "Closing Currency Financial Acc. Group on Projects's Branch"
                Label3.Text = "Total Credit"
                Label4.Text = "Total Debit"
                Label5.Text = "Difference"
                Label6.Text = "Diversions"
                Label7.Text = "Period from"
                Label8.Text = "Branch"
                Label9.Text = "Last Rcd. Number"
                ' spagnolo
            Case "ES"
                DescrizioneGV.Text = "Fechando a sede e agrupando a moeda"
                Label1.Text = "Fecha de Registro"
                Label10.Text = "Proyecto"
                Label11.Text = "Utilice C/transitoria Económico"
                Label13.Text = "De moneda"
                Label14.Text = "Para moeda"
                Label15.Text = "Tasa cambio"
                Label16.Text = "Cuenta"
                Label2.Text = "Descripción"
                Label21.Text = "Conta financeira de moeda de fechamento. Grupo na  Filial do Pr."
                Label3.Text = "Haber totales"
                Label4.Text = "Total débito"
                Label5.Text = "Diferencia"
                Label6.Text = "Desvios"
                Label7.Text = "Periodo de"
                Label8.Text = "Rama"
                Label9.Text = "Último Número de inscripción. Inserted"

            Case "PO"
                ' portoghese
                DescrizioneGV.Text = "Cierre a sede y agrupación Moneda"
                Label1.Text = "Data de Entrada"
                Label10.Text = "Projeto"
                Label11.Text = "Use C/transitória Economic"
                Label13.Text = "Da moeda"
                Label14.Text = "A moneda"
                Label15.Text = "Taxa câmbio"
                Label16.Text = "Conta"
                Label2.Text = "Descrição"
                Label21.Text = "Moneda de cierre Cuenta financiera Grupo en la Rama de Pr."
                Label3.Text = "Have total"
                Label4.Text = "Total débito"
                Label5.Text = "Diferença"
                Label6.Text = "Desvíos"
                Label7.Text = "Periodo desde"
                Label8.Text = "Filial"
                Label9.Text = "Último Número Reg. Inserida"
            Case "FR"
                '' French
                DescrizioneGV.Text = "Fermeture du siège et regroupement Devise"
                Label1.Text = "Date d'inscription"
                Label10.Text = "Projet"
                Label11.Text = "Utilisez C/transitoire économique"
                Label13.Text = "De la devise"
                Label14.Text = "Vers la devise"
                Label15.Text = "Taux de change"
                Label16.Text = "Compte"
                Label2.Text = "Description"
                Label21.Text = "Devise de clôture Compte Financier Groupe sur la Branche du Pr."
                Label3.Text = "Avoir total"
                Label4.Text = "Total débit"
                Label5.Text = "Différence"
                Label6.Text = "Détournements"
                Label7.Text = "Période de"
                Label8.Text = "Branche"
                Label9.Text = "Dernière Nombre Reg. Inséré"
            Case Else
                DescrizioneGV.Text = "Chiusura a Sede Comp e raggr. Valuta"
                Label1.Text = "Data Registrazione"
                Label10.Text = "Progetto"
                Label11.Text = "Usa C/transitorio Economico"
                Label13.Text = "Valuta Or."
                Label14.Text = "Valuta Dest."
                Label15.Text = "Tasso Cambio"
                Label16.Text = "Conto"
                Label2.Text = "Descrizione"
                Label21.Text = "Chiusura Valuta dei Conti Patrimoniali - Raggruppa su Sede Comp."
                Label3.Text = "Totale Avere"
                Label4.Text = "Totale Dare"
                Label5.Text = "Differenza"
                Label6.Text = "Giroconti"
                Label7.Text = "Periodo dal"
                Label8.Text = "Sede"
                Label9.Text = "Ultimo Numero Reg. inserito"
        End Select
    End Sub


End Class
