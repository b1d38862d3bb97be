' Keeps the yearly forecast form's monthly amount boxes consistent, and also handles the
' contribution-type combo and the caption translation. Each of Mese3 through Mese11 selects its
' whole text on entry. On Enter or Tab it turns the typed amount into a two-decimal value, or into
' zero when IsNt flags the text. It then calls TotAnnuo to rebuild TotaleAnno and moves focus to
' the next box, so keyboard entry walks the months in order and ends on Command5. The form-level
' ImportoConVirgola field carries each amount between a handler and ControllaVirgola.
Imports System.Data.OleDb
Partial Friend Class Gestione_PrevisionaleAnno
    Inherits System.Windows.Forms.Form
#Region "Mesi"
    ''' <summary>
    ''' Selecting all the text on focus lets a typed amount replace the old one instead of being
    ''' added to it; an empty box has length 0, so nothing is selected.
    ''' </summary>
    Private Sub Mese3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Mese3.Enter
        With Mese3
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Only Enter (13) and Tab (9) commit the box; any other key passes through untouched. Example:
    ''' typing 1200,5 and pressing Enter sends the text through ControllaVirgola and back out as
    ''' FormatNumber's two-decimal text, such as 1.200,50 under an Italian culture, before the total
    ''' is rebuilt.
    ''' </summary>
    Private Sub Mese3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese3.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            ' When IsNt flags the text, the box is reset to a formatted zero rather than left as
            ' it is, so TotAnnuo later finds a value it can convert.
            If Not IsNt(Mese3.Text) Then
                ' The text is routed through the shared ImportoConVirgola so ControllaVirgola acts
                ' on it before formatting; if it is still not numeric, FormatNumber raises an
                ' exception and TotAnnuo is not reached.
                ImportoConVirgola = Mese3.Text
                ControllaVirgola(ImportoConVirgola)
                Mese3.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Mese3.Text = FormatNumber(0, 2)
            End If

            ' The total is rebuilt before focus moves, so TotaleAnno already shows the new amount
            ' when the next month box is entered.
            TotAnnuo()
            Mese4.Focus()
        End If
        ' The key is written back and suppressed only when KeyAscii is 0; this handler never
        ' changes KeyAscii, so every key reaches the box as typed.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub Mese4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Mese4.Enter
        With Mese4
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Mese4_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese4.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            ' This is the same commit path as Mese3: a flagged box becomes zero, and any other
            ' text is passed through ControllaVirgola and shown with two decimals.
            If Not IsNt(Mese4.Text) Then
                ImportoConVirgola = Mese4.Text
                ControllaVirgola(ImportoConVirgola)
                Mese4.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Mese4.Text = FormatNumber(0, 2)
            End If

            TotAnnuo()
            ' Mese4 hands over to Mese5, following the same month order that TotAnnuo sums.
            Mese5.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub Mese5_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Mese5.Enter
        With Mese5
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Mese5_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese5.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If Not IsNt(Mese5.Text) Then
                ImportoConVirgola = Mese5.Text
                ControllaVirgola(ImportoConVirgola)
                Mese5.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Mese5.Text = FormatNumber(0, 2)
            End If

            TotAnnuo()
            ' Focus moves to Mese6 only after the total is refreshed, so a wrong amount here shows
            ' at once in TotaleAnno.
            Mese6.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub Mese6_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Mese6.Enter
        With Mese6
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Mese6_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese6.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If Not IsNt(Mese6.Text) Then
                ImportoConVirgola = Mese6.Text
                ControllaVirgola(ImportoConVirgola)
                Mese6.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Mese6.Text = FormatNumber(0, 2)
            End If

            TotAnnuo()
            ' The Mese6 box passes focus on to Mese7, continuing the keyboard chain through the
            ' months.
            Mese7.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub Mese7_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Mese7.Enter
        With Mese7
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Mese7_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese7.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If Not IsNt(Mese7.Text) Then
                ImportoConVirgola = Mese7.Text
                ControllaVirgola(ImportoConVirgola)
                Mese7.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Mese7.Text = FormatNumber(0, 2)
            End If

            TotAnnuo()
            ' Mese7 moves on to Mese8; any key other than Enter or Tab keeps focus in this box.
            Mese8.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub Mese8_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Mese8.Enter
        With Mese8
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Mese8_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese8.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If Not IsNt(Mese8.Text) Then
                ImportoConVirgola = Mese8.Text
                ControllaVirgola(ImportoConVirgola)
                Mese8.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Mese8.Text = FormatNumber(0, 2)
            End If

            TotAnnuo()
            ' Mese8 moves on to Mese9 after its amount has been counted in the yearly total.
            Mese9.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub Mese9_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Mese9.Enter
        With Mese9
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Mese9_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese9.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If Not IsNt(Mese9.Text) Then
                ImportoConVirgola = Mese9.Text
                ControllaVirgola(ImportoConVirgola)
                Mese9.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Mese9.Text = FormatNumber(0, 2)
            End If

            TotAnnuo()
            ' Mese9 moves on to Mese10; the amount written back here is the formatted text that
            ' TotAnnuo reads with CDbl.
            Mese10.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub Mese10_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Mese10.Enter
        With Mese10
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Mese10_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese10.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If Not IsNt(Mese10.Text) Then
                ImportoConVirgola = Mese10.Text
                ControllaVirgola(ImportoConVirgola)
                Mese10.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Mese10.Text = FormatNumber(0, 2)
            End If

            TotAnnuo()
            ' Mese10 moves on to Mese11, the last box in the chain.
            Mese11.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub Mese11_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Mese11.Enter
        With Mese11
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Mese11_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Mese11.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If Not IsNt(Mese11.Text) Then
                ImportoConVirgola = Mese11.Text
                ControllaVirgola(ImportoConVirgola)
                Mese11.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Mese11.Text = FormatNumber(0, 2)
            End If

            TotAnnuo()
            ' Mese11 is the last month box, so Enter or Tab leaves the month boxes and lands on
            ' Command5.
            Command5.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds TotaleAnno from scratch as the sum of all twelve month boxes plus Precedente and
    ''' Successivo, so it can safely be called after any single box changes without keeping a
    ''' previous total.
    ''' </summary>
    Private Sub TotAnnuo()
        'Se non c'è dato sul mese metto 0 per poterci fare le operazioni
        On Error GoTo ErrTotAnnuo

        ' Blank boxes get "0,00" written back into the form itself, so the user sees the zero as
        ' well as the sum using it.
        If IsNt(Mese0.Text) Then
            Mese0.Text = "0,00"
        End If
        If IsNt(Mese1.Text) Then
            Mese1.Text = "0,00"
        End If
        If IsNt(Mese2.Text) Then
            Mese2.Text = "0,00"
        End If
        If IsNt(Mese3.Text) Then
            Mese3.Text = "0,00"
        End If
        If IsNt(Mese4.Text) Then
            Mese4.Text = "0,00"
        End If
        If IsNt(Mese5.Text) Then
            Mese5.Text = "0,00"
        End If
        If IsNt(Mese6.Text) Then
            Mese6.Text = "0,00"
        End If
        If IsNt(Mese7.Text) Then
            Mese7.Text = "0,00"
        End If
        If IsNt(Mese8.Text) Then
            Mese8.Text = "0,00"
        End If
        If IsNt(Mese9.Text) Then
            Mese9.Text = "0,00"
        End If
        If IsNt(Mese10.Text) Then
            Mese10.Text = "0,00"
        End If
        If IsNt(Mese11.Text) Then
            Mese11.Text = "0,00"
        End If

        ' Precedente and Successivo are padded the same way because they are added into the yearly
        ' total alongside the months.
        If IsNt(Precedente.Text) Then
            Precedente.Text = "0,00"
        End If

        If IsNt(Successivo.Text) Then
            Successivo.Text = "0,00"

        End If


        ' The running total lives in the TextBox itself: each step reads it back with CDbl, adds
        ' one box and stores the Double as text again, so every intermediate value goes through a
        ' string conversion under the current culture.
        TotaleAnno.Text = 0
        ' Example: Mese0 = 100, Mese1 = 50,5, Precedente = 10 and every other box zero gives 100,
        ' then 150.5, then 160.5 after Precedente, shown as 160,50 by the final FormatNumber under
        ' a comma-decimal culture.
        TotaleAnno.Text = CDbl(TotaleAnno.Text) + 0 + (CDbl(Mese0.Text) + 0)
        TotaleAnno.Text = CDbl(TotaleAnno.Text) + 0 + (CDbl(Mese1.Text) + 0)
        TotaleAnno.Text = CDbl(TotaleAnno.Text) + 0 + (CDbl(Mese2.Text) + 0)
        TotaleAnno.Text = CDbl(TotaleAnno.Text) + 0 + (CDbl(Mese3.Text) + 0)
        TotaleAnno.Text = CDbl(TotaleAnno.Text) + 0 + (CDbl(Mese4.Text) + 0)
        TotaleAnno.Text = CDbl(TotaleAnno.Text) + 0 + (CDbl(Mese5.Text) + 0)
        TotaleAnno.Text = CDbl(TotaleAnno.Text) + 0 + (CDbl(Mese6.Text) + 0)
        TotaleAnno.Text = CDbl(TotaleAnno.Text) + 0 + (CDbl(Mese7.Text) + 0)
        TotaleAnno.Text = CDbl(TotaleAnno.Text) + 0 + (CDbl(Mese8.Text) + 0)
        TotaleAnno.Text = CDbl(TotaleAnno.Text) + 0 + (CDbl(Mese9.Text) + 0)
        TotaleAnno.Text = CDbl(TotaleAnno.Text) + 0 + (CDbl(Mese10.Text) + 0)
        ' Precedente and Successivo are added before Mese11, so the sum does not follow box order;
        ' this changes nothing beyond floating-point rounding.
        TotaleAnno.Text = CDbl(TotaleAnno.Text) + 0 + (CDbl(Precedente.Text) + 0)
        TotaleAnno.Text = CDbl(TotaleAnno.Text) + 0 + (CDbl(Successivo.Text) + 0)

        ' Only this last step formats to two decimals; the earlier steps store unformatted
        ' numbers.
        TotaleAnno.Text = FormatNumber(CDbl(TotaleAnno.Text) + 0 + (CDbl(Mese11.Text) + 0), 2)
        Exit Sub
' A failing conversion jumps here. Resume Next continues with the statement after the failed one,
' so only that one addition is skipped and the total keeps its previous value, as the message
' says. If the failure is on the last line, execution goes on to Exit Sub and TotaleAnno stays
' unformatted. Each unconvertible box produces its own message on every call.
ErrTotAnnuo:
        MsgBox("Importo non numerico: il totale annuo non comprende questo valore." & vbCrLf & Err.Description, MsgBoxStyle.Exclamation)
        Resume Next
    End Sub

#End Region
#Region "Combo"
    ''' <summary>
    ''' A committed choice with no value is ignored, so C_tipocontributo keeps its earlier value.
    ''' </summary>
    Private Sub dcTipoContributo_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCTipoContributo.SelectionChangeCommitted
        If DCTipoContributo.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' The selected key is stored as a Double in C_tipocontributo; CDbl raises an exception if
        ' the value cannot be converted.
        C_tipocontributo = CDbl(DCTipoContributo.SelectedValue)
        ' Text is set to the chosen item's display text, so the box shows the caption and not the
        ' key.
        DCTipoContributo.Text = DCTipoContributo.GetItemText(DCTipoContributo.SelectedItem)
        DCSede.Focus()
    End Sub

    ''' <summary>
    ''' Enter or Tab only moves focus on to DCSede; it does not set C_tipocontributo, which changes
    ''' only through SelectionChangeCommitted.
    ''' </summary>
    Private Sub dcTipoContributo_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCTipoContributo.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            DCSede.Focus()
        End If

    End Sub

#End Region
    ''' <summary>
    ''' As with the month boxes, the whole entry is selected on focus so typing replaces it.
    ''' </summary>
    Private Sub DCAttivita_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCAttivita.Enter
        DCAttivita.Select(0, Len(DCAttivita.Text))
    End Sub

    ''' <summary>
    ''' Sets button, frame and label captions for the client language code held in Id_LinguaClient.
    ''' </summary>
    Private Sub TraduciFormGestione_PrevisionaleAnno()
        ' With Resume Next, a caption assignment that raises an error is skipped and the remaining
        ' ones still run, so a single failing control does not stop the rest of the form from
        ' being translated.
        On Error Resume Next
        ' Codes are compared as exact strings, so any value other than EN, ES, PO or FR, including
        ' an empty one, falls through to Case Else.
        Select Case Id_LinguaClient
            Case "EN"
                command1.Text = "Purchase procedures"
                Command17.Text = "Recovery of exp."
                Command37.Text = "Revenue/Solders"
                Command4.Text = "Resume"
                command63.Text = "Sent Funds"
                Command7.Text = "Duplicate"
                Frame1.Text = "Global Budget"
                Label1.Text = "Year"
                Label10.Text = "Budget item NGO"
                Label11.Text = "Budget Item"
                Label13.Text = "Activities"
                Label15.Text = "Where"
                Label18.Text = "Donor"
                Label19.Text = "Private"
                Label2.Text = "Next"
                Label20.Text = "Paid by"
                Label21.Text = "NGO non financial"
                Label22.Text = "NGO own Funds"
                Label23.Text = "Local P."
                Label25.Text = "Activities plan"
                Label26.Text = "Start Date"
                Label28.Text = "Other"
                Label29.Text = "Total activity - Refunded in %"
                Label3.Text = "Previous"
                Label30.Text = "Local Expenditure"
                Label32.Text = "Exchange Rate to Euro"
                Label33.Text = "Year"
                Label4.Text = "Amendement"
                Label5.Text = "Global Budget"
                Label6.Text = "Total"
                Label7.Text = "Total  activity"
                Label8.Text = "Currency"
                Label9.Text = "Recoveries"
                ' lbl1 to lbl12 are the month headings, with lbl1 as the first month; they are
                ' assigned out of numeric order, which has no effect on the result.
                lbl1.Text = "Jan"
                lbl10.Text = "Oct"
                lbl11.Text = "Nov"
                lbl12.Text = "Dec"
                lbl2.Text = "Feb"
                lbl3.Text = "Mar"
                lbl4.Text = "Apr"
                lbl5.Text = "May"
                lbl6.Text = "Jun"
                lbl7.Text = "Jul"
                lbl8.Text = "Aug"
                lbl9.Text = "Sep"
            Case "ES"
                command1.Text = "Procedimientos de compra"
                Command17.Text = "Recuperación gastos"
                Command37.Text = "Ingresos/soldadora"
                Command4.Text = "Resumen"
                command63.Text = "Fondos enviados"
                Command7.Text = "Duplicar"
                Frame1.Text = "Orçamento Global"
                Label1.Text = "Ano"
                Label10.Text = "Partida presupuestaria ONG"
                Label11.Text = "Itens de orçamento"
                Label13.Text = "Actividades"
                Label15.Text = "Onde"
                Label18.Text = "Donante"
                Label19.Text = "Privado"
                Label2.Text = "Próximo"
                Label20.Text = "Pagado por"
                Label21.Text = "Ong no financiero"
                Label22.Text = "Fondos Propios Ong"
                Label23.Text = "P. Local"
                Label25.Text = "plan de actividades"
                Label26.Text = "Data de início"
                Label28.Text = "Otros"
                Label29.Text = "Actividad total - Reembolsado en %"
                Label3.Text = "Anterior"
                Label30.Text = "Gasto local"
                Label32.Text = "Cambio a €"
                Label33.Text = "Ano"
                Label4.Text = "Enmienda"
                Label5.Text = "Orçamento Global"
                Label6.Text = "Total"
                Label7.Text = "Atividade total"
                Label8.Text = "Moeda"
                Label9.Text = "Recuperaciones"
                lbl1.Text = "Jen"
                lbl10.Text = "Oct"
                lbl11.Text = "Nov"
                lbl12.Text = "Dic"
                lbl2.Text = "Feb"
                lbl3.Text = "Mar"
                lbl4.Text = "Abr"
                lbl5.Text = "May"
                lbl6.Text = "Jun"
                lbl7.Text = "Jul"
                lbl8.Text = "Agosto"
                lbl9.Text = "Set"
            Case "PO"
                command1.Text = "Procedimentos de Compra"
                Command17.Text = "Recuperação Despesas"
                Command37.Text = "Receita/Soldas"
                Command4.Text = "Orçamento"
                command63.Text = "Envio de fundos"
                Command7.Text = "Duplicado"
                Frame1.Text = "Presupuesto global"
                Label1.Text = "Año"
                Label10.Text = "Item orçamentário ONG"
                Label11.Text = "Artículos presupuestarios"
                Label13.Text = "Atividades"
                Label15.Text = "Dónde"
                Label18.Text = "Doador"
                Label19.Text = "Privado"
                Label2.Text = "Próximo"
                Label20.Text = "Pago pelo"
                Label21.Text = "Ong não dinheiro"
                Label22.Text = "Ong FDI possui"
                Label23.Text = "P/local"
                Label25.Text = "Plano de atividades"
                Label26.Text = "Fecha de inicio"
                Label28.Text = "Outros"
                Label29.Text = "Atividade total - Reembolsado em %"
                Label3.Text = "Anterior"
                Label30.Text = "Despesas Locais"
                Label32.Text = "Taxa de câmbio para €"
                Label33.Text = "Año"
                Label4.Text = "Emenda"
                Label5.Text = "Presupuesto global"
                Label6.Text = "Total"
                Label7.Text = "Actividad total"
                Label8.Text = "Divisa"
                Label9.Text = "Recuperações"
                lbl1.Text = "Jan"
                lbl10.Text = "Out"
                lbl11.Text = "Nov"
                lbl12.Text = "Dez"
                lbl2.Text = "Fev"
                lbl3.Text = "Mar"
                lbl4.Text = "Abr"
                lbl5.Text = "Mai"
                lbl6.Text = "Jun"
                lbl7.Text = "Jul"
                lbl8.Text = "Agosto"
                lbl9.Text = "Set"
            Case "FR"
                command1.Text = "Procédures d'achat"
                Command17.Text = "Récupération frais"
                Command37.Text = "Revenus/brasure"
                Command4.Text = "Résumé"
                command63.Text = "Envoi Fonds"
                Command7.Text = "Dupliquer"
                Frame1.Text = "Budget global"
                Label1.Text = "Année"
                Label10.Text = "Poste budgétaire ONG"
                Label11.Text = "Postes budgétaires"
                Label13.Text = "Activités"
                Label15.Text = "Où"
                Label18.Text = "Donateur"
                Label19.Text = "Privé"
                Label2.Text = "Suivant"
                Label20.Text = "Payé par"
                Label21.Text = "Ong pas financiel"
                Label22.Text = "Ong PROPRE IDE"
                Label23.Text = "P/local"
                Label25.Text = "Plan d'activités"
                Label26.Text = "Date de début"
                Label28.Text = "Autres"
                Label29.Text = "Activité totale - Remboursé en %"
                Label3.Text = "Précédent"
                Label30.Text = "Dépenses locales"
                Label32.Text = "Taux de change en €"
                Label33.Text = "Année"
                Label4.Text = "Amendement"
                Label5.Text = "Budget global"
                Label6.Text = "Total"
                Label7.Text = "Activité totale"
                Label8.Text = "Devise"
                Label9.Text = "Recouvrements"
                lbl1.Text = "Jan"
                lbl10.Text = "Oct"
                lbl11.Text = "Nov"
                lbl12.Text = "Déc"
                lbl2.Text = "Fév"
                lbl3.Text = "Mar"
                lbl4.Text = "Avr"
                lbl5.Text = "Mai"
                lbl6.Text = "Jui"
                lbl7.Text = "Jui"
                lbl8.Text = "Août"
                lbl9.Text = "Sep"
            ' Case Else is the default caption set, used for every unlisted code; it mixes Italian
            ' and English labels.
            Case Else
                command1.Text = "Procedure Acquisto"
                Command17.Text = "Recupero Oneri"
                Command37.Text = "Introiti/Apporti"
                Command4.Text = "Bilancio"
                command63.Text = "Invio Fondi"
                Command7.Text = "Duplicate"
                Frame1.Text = "Global Budget"
                Label1.Text = "Anno"
                Label10.Text = "Budget item ONG"
                Label11.Text = "Budget Item"
                Label13.Text = "Activities"
                Label15.Text = "Dove"
                Label18.Text = "Donor"
                Label19.Text = "Privati"
                Label2.Text = "Next"
                Label20.Text = "Paid by"
                Label21.Text = "Ong Val"
                Label22.Text = "Ong Fdi Propri"
                Label23.Text = "P/Locale"
                Label25.Text = "Activities plan"
                Label26.Text = "Start Date"
                Label28.Text = "Altri"
                Label29.Text = "Totale activity - Refunded in %"
                Label3.Text = "Prec.te"
                Label30.Text = "Oneri Locali"
                Label32.Text = "Tasso cambio in €"
                Label33.Text = "Anno"
                Label4.Text = "Correzione"
                Label5.Text = "Global Budget"
                Label6.Text = "Total"
                Label7.Text = "Total  activity"
                Label8.Text = "Valuta"
                Label9.Text = "Recuperi"
                lbl1.Text = "Gen"
                lbl10.Text = "Ott"
                lbl11.Text = "Nov"
                lbl12.Text = "Dic"
                lbl2.Text = "Feb"
                lbl3.Text = "Mar"
                lbl4.Text = "Apr"
                lbl5.Text = "Mag"
                lbl6.Text = "Giu"
                lbl7.Text = "Lug"
                lbl8.Text = "Ago"
                lbl9.Text = "Set"
        End Select
    End Sub

End Class
