' Code-behind for a transfer/loan form that fills three account drop-downs from SQL built as
' strings, checks the posted total of a transaction, and retitles its labels by language.
' Carica_Conti_C loads the bank, expense and transfer lists, and Carica_Conti_C_spese reloads only
' the expense list with the same filter. ControllaCambio sums a transaction's lines on the
' transfers account for the current site. The language combo is refilled whenever it gets focus;
' choosing a value or pressing Enter/Tab hides it and calls TraduciFormTransfersLoanHq, which
' picks label texts from Id_LinguaClient.
Imports VB = Microsoft.VisualBasic

Partial Friend Class TransfersLoanHq
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Labels declared WithEvents so Handles clauses can bind to them; all nine are among those
    ''' retitled by TraduciFormTransfersLoanHq.
    ''' </summary>
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label19 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label

    Private Sub Carica_Conti_C()
        Funzioni_leggi_conto_fornitori.IdgruppoLeggiCash(CC_Cassaloco_C, CC_Bancaloco_C, 0, 0, 0, 0, 0)
        ' ApriDbSede.stringa carries the report-code filter that is appended to the bank query
        ' further down, so it must be set before that append.
        ApriDbSede.stringa = " and not ((ContoReport like '%.0')  or (ContoReport like '%.00'))"


        TblInput = "select "
        TblInput = TblInput & " conti.IdConto, "
        TblInput = TblInput & " NomeConto + ' ' +  contoreport as nomeconto,"
        TblInput = TblInput & " conti.IdProgetto,"
        TblInput = TblInput & " conti.IdGruppoCoge,"
        TblInput = TblInput & " conti.IDTipoConto, "
        TblInput = TblInput & " conti.idmastro,  "
        TblInput = TblInput & " gruppicoge.budgetitem, "
        TblInput = TblInput & " conti.idchiave "

        TblInput = TblInput & " from conti "

        TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "

        TblInput = TblInput & " where "
        TblInput = TblInput & "( "
        ' The bank list's main condition comes from StringaIdGruppoCogeBanca and is wrapped in
        ' parentheses so the AND filter appended after it applies to the whole condition.
        TblInput = TblInput & StringaIdGruppoCogeBanca("conti")
        TblInput = TblInput & ") "

        TblInput = TblInput & ApriDbSede.stringa
        TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "

        ' The drop-down shows the nomeconto alias and keeps idconto as its value.
        CaricaValoriControlli.CaricaCB(DCBanca1, TblInput, "nomeconto", "idconto")

        ' Once set, Resume Next stays active for the rest of the procedure, so errors in the later
        ' queries and lookups are skipped as well, not just in the next statement.
        On Error Resume Next
        If Not IsNt(C_ContoBanca_C) Then
            ' The lookup builds the same "NomeConto + ' ' + contoreport" text as the list, e.g.
            ' "Cassa" and "01.02" give "Cassa 01.02", so the shown text matches an item in the
            ' list.
            DCBanca1.Text = CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", C_ContoBanca_C)
        End If

        TblInput = "select "
        TblInput = TblInput & " IdConto, "
        TblInput = TblInput & " NomeConto + ' ' +  contoreport as nomeconto,"
        TblInput = TblInput & " IdProgetto,"
        TblInput = TblInput & " IdGruppoCoge,"
        TblInput = TblInput & " conti.IDTipoConto, "
        TblInput = TblInput & " conti.idmastro,  "
        TblInput = TblInput & " gruppicoge.budgetitem"

        TblInput = TblInput & " from conti "

        TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "

        TblInput = TblInput & " WHERE  "
        ' Like and = share precedence and bind left to right, so this compares the Like result
        ' with 0. The first branch runs when the lower-cased company name is not exactly
        ' "emergency". Both branches open the parenthesis that is closed after the project and
        ' key filters.
        If LCase(Nome_Azienda) Like "emergency" = 0 Then
            TblInput = TblInput & " ( conti.idmastro = 4"
        Else
            TblInput = TblInput & " ( gruppicoge.budgetitem like '050.030%'"
        End If
        TblInput = TblInput & " and conti.idprogetto = 10000001"
        ' Both patterns are needed: "12.0" matches '%.0', but "12.00" does not, because its last
        ' two characters are "00", so it is caught only by '%.00'; "12.05" passes both.
        TblInput = TblInput & " and not conti.idchiave  like '%.0' and not conti.idchiave  like '%.00'"
        If V_vellalor Then
            ' With V_vellalor set, the expense list is narrowed further to budget items
            ' starting V99.
            TblInput = TblInput & " and gruppicoge.budgetitem like 'V99.%'"
        End If
        TblInput = TblInput & " ) "

        ' Example: a project id of 10000005 adds an OR group for that project, while 10000001 or
        ' less adds nothing. The OR sits outside the first parenthesis, so that project's accounts
        ' are listed without the mastro, budget-item or V99 tests. They need only a report code
        ' not ending in ".0" and an idmastro not above 4.
        If Not IsNt(C_progetto_Crendiconto_C) And C_progetto_Crendiconto_C > 10000001 Then
            TblInput = TblInput & " or ("
            TblInput = TblInput & " conti.idprogetto = " & C_progetto_Crendiconto_C
            TblInput = TblInput & " and not conti.contoreport like '%.0'"
            TblInput = TblInput & " and not conti.idmastro> 4)"
        End If

        TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "

        CaricaValoriControlli.CaricaCB(DcSpese, TblInput, "nomeconto", "idconto")

        On Error Resume Next
        If Not IsNt(C_ContoSpese_C) Then
            DcSpese.Text = CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", C_ContoSpese_C)
        End If

        ' The filter is set again with the same value; the transfer query below writes its own
        ' report-code test and does not append ApriDbSede.stringa.
        ApriDbSede.stringa = " and not ((ContoReport like '%.0')  or (ContoReport like '%.00'))"


        TblInput = "select "
        TblInput = TblInput & " conti.IdConto, "
        TblInput = TblInput & " NomeConto + ' ' +  contoreport as NomeConto,"
        TblInput = TblInput & " conti.IdProgetto,"
        TblInput = TblInput & " conti.IdGruppoCoge,"
        TblInput = TblInput & " conti.IDTipoConto, "
        TblInput = TblInput & " conti.idmastro,  "
        TblInput = TblInput & " gruppicoge.budgetitem, "
        TblInput = TblInput & " conti.idchiave "

        TblInput = TblInput & " from conti "

        TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "

        TblInput = TblInput & " where "
        TblInput = TblInput & "( "
        ' The transfer list is limited to the single account returned by F_ContoInviiTraloco, so
        ' it holds at most one row, and none if that account's report code ends in ".0".
        TblInput = TblInput & " conti.idconto = " & F_ContoInviiTraloco()
        TblInput = TblInput & ") "

        TblInput = TblInput & " and not contoreport like '%.0'"


        TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport"
        CaricaValoriControlli.CaricaCB(DcTransfer, TblInput, "nomeconto", "idconto")
        On Error Resume Next
        If Not IsNt(F_ContoInviiTraloco) Then
            DcTransfer.Text = CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", F_ContoInviiTraloco)
        End If

    End Sub

    ''' <summary>
    ''' Reloads only DcSpese with the same SQL as the expense block in Carica_Conti_C, so any change
    ''' to that filter has to be made in both places.
    ''' </summary>
    Private Sub Carica_Conti_C_spese()


        TblInput = "select "
        TblInput = TblInput & " IdConto, "
        TblInput = TblInput & " NomeConto + ' ' +  contoreport as NomeConto,"
        TblInput = TblInput & " IdProgetto,"
        TblInput = TblInput & " IdGruppoCoge,"
        TblInput = TblInput & " conti.IDTipoConto, "
        TblInput = TblInput & " conti.idmastro,  "
        TblInput = TblInput & " gruppicoge.budgetitem"

        TblInput = TblInput & " from conti "

        TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "

        TblInput = TblInput & " WHERE  "
        If LCase(Nome_Azienda) Like "emergency" = 0 Then
            TblInput = TblInput & " ( conti.idmastro = 4"
        Else
            TblInput = TblInput & " ( gruppicoge.budgetitem like '050.030%'"
        End If
        TblInput = TblInput & " and conti.idprogetto = 10000001"
        TblInput = TblInput & " and not conti.idchiave  like '%.0' and not conti.idchiave  like '%.00'"
        If V_vellalor Then
            TblInput = TblInput & " and gruppicoge.budgetitem like 'V99.%'"
        End If

        TblInput = TblInput & " ) "

        If Not IsNt(C_progetto_Crendiconto_C) And C_progetto_Crendiconto_C > 10000001 Then
            TblInput = TblInput & " or "
            TblInput = TblInput & " (conti.idprogetto = " & C_progetto_Crendiconto_C
            TblInput = TblInput & " and not conti.contoreport like '%.0'"
            TblInput = TblInput & " and  not conti.idmastro>4)"
        End If

        TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "

        CaricaValoriControlli.CaricaCB(DcSpese, TblInput, "nomeconto", "idconto")

        On Error Resume Next
        If Not IsNt(C_ContoSpese_C) Then
            DcSpese.Text = CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", C_ContoSpese_C)
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the deposits minus withdrawals for this transaction number, on the
    ''' transfers account at site C_SedeC, add up to more than zero. For example, 500 deposited and
    ''' 200 withdrawn give 300 and True, while equal amounts give 0 and False.
    ''' </summary>
    Private Function ControllaCambio() As Boolean
        ControllaCambio = False

        ' Every early exit returns False, because the result was set to False just above.
        If IsNt(Numerotransazione.Text) Then Return False

        If IsNt(C_SedeC) Then Exit Function

        ' The transaction number is checked to be numeric before it is placed unquoted into the
        ' SQL text.
        If Not IsNumeric(Numerotransazione.Text) Then Exit Function

        sql = "SELECT sum (Eurodepositi-europrelievi) as Totale FROM PartitaDoppia "

        sql = sql & vbCrLf & " WHERE NumeroTransazione = "
        sql = sql & Numerotransazione.Text
        sql = sql & vbCrLf & " and idsede = "
        sql = sql & C_SedeC

        sql = sql & vbCrLf & " and PartitaDoppia.idconto = " & F_ContoTransfers()


        Dim Rst As ADODB.Recordset = New ADODB.Recordset
        ' Any error from here jumps to erroreapertura, which shows it and leaves the result False.
        On Error GoTo erroreapertura
        Rst.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


        ' SUM over no matching rows still returns one row, with a NULL total, so the IsNt test
        ' covers the case where the transaction has no lines.
        If Not Rst.EOF Then
            If Not IsNt(Rst.Fields("Totale").Value) Then
                If Rst.Fields("Totale").Value > 0 Then
                    ControllaCambio = True
                End If
            End If
        End If

        Rst.Close()
        Rst = Nothing
        Exit Function

erroreapertura:
        MsgBox(Err.Description)
        Exit Function
    End Function

    Private Sub ComboLingua_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.SelectedIndexChanged
        ' An empty text leaves the combo visible and the labels unchanged.
        If ComboLingua.Text <> "" Then
            ComboLingua.Visible = False
            ' The labels are chosen from Id_LinguaClient, not read from the combo's text.
            TraduciFormTransfersLoanHq()
        End If

    End Sub


    Private Sub ComboLingua_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.Enter
        On Error Resume Next

        With Me.ComboLingua
            ' Clearing the items first keeps the three entries from piling up each time the combo
            ' is entered.
            .Items.Clear()
            .Items.Add("EN")
            .Items.Add("ES")
            .Items.Add("IT")
        End With

        ' F_Lingua("") gives the initial text, and the selection that follows highlights all of it
        ' so typing replaces it.
        Me.ComboLingua.Text = F_Lingua("")

        With Me.ComboLingua
            .Select(0, Len(.Text))
        End With
    End Sub


    Private Sub ComboLingua_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboLingua.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' 13 is Enter and 9 is Tab; marking them Handled stops the combo from processing the key
        ' itself.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If ComboLingua.Text <> "" Then
                ComboLingua.Visible = False
                TraduciFormTransfersLoanHq()
            End If

        End If
    End Sub

    Private Sub TraduciFormTransfersLoanHq()
        ' Resume Next lets the remaining labels be set even if one assignment fails; labels not
        ' named in a case keep their current text.
        On Error Resume Next
        Select Case Id_LinguaClient

            Case "EN"
                Me.Label1.Text = "Date"
                Me.Label10.Text = "Received"
                Me.Label11.Text = "Record no."
                Me.Label12.Text = "Expenses"
                Me.Label13.Text = "From  Account"
                Me.Label14.Text = "Field charged"
                Me.Label15.Text = "Report Date"
                Me.Label18.Text = "Currency"
                Me.Label19.Text = "Rate"
                Me.Label2.Text = "Project"
                Me.Label20.Text = "Account for Transfers"
                Me.Label21.Text = "Loan Sent to Branch"
                Me.Label22.Text = "Office Charged"
                Me.Label3.Text = "Description"
                Me.Label4.Text = "GrossAmount"
                Me.Label6.Text = "Expend."
                Me.Label7.Text = "Net €"
                Me.Label8.Text = "Net Amount"

            Case "ES"
                Me.Label1.Text = "Fecha"
                Me.Label10.Text = "Recebido"
                Me.Label11.Text = "Registro N."
                Me.Label12.Text = "Gastos"
                Me.Label13.Text = "Da conta"
                Me.Label14.Text = "Filial cobrada"
                Me.Label15.Text = "Fecha del informe"
                Me.Label18.Text = "Moeda"
                Me.Label19.Text = "Tarifa"
                Me.Label2.Text = "Projeto"
                Me.Label20.Text = "Conta para transferências"
                Me.Label21.Text = "Préstamo enviado para agência"
                Me.Label22.Text = "Rama cobrado"
                Me.Label3.Text = "Descripción"
                Me.Label4.Text = "Valor Bruto"
                Me.Label6.Text = "Gastos"
                Me.Label7.Text = "€ netos"
                Me.Label8.Text = "Valor líquido"


            Case "PO"
                Me.Label1.Text = "Data"
                Me.Label10.Text = "Recibió"
                Me.Label11.Text = "Registro Nr."
                Me.Label12.Text = "Despesas"
                Me.Label13.Text = "Da conta"
                Me.Label14.Text = "Oficina cargada"
                Me.Label15.Text = "Data do relatório"
                Me.Label18.Text = "Divisa"
                Me.Label19.Text = "Taxa"
                Me.Label2.Text = "Proyecto"
                Me.Label20.Text = "Cuenta para Transferencias"
                Me.Label21.Text = "Préstamo enviado a Rama"
                Me.Label22.Text = "Oficina cargada"
                Me.Label3.Text = "Descrição"
                Me.Label4.Text = "Cantidad bruta"
                Me.Label6.Text = "Despesa"
                Me.Label7.Text = "€ Net"
                Me.Label8.Text = "Importe neto"


            Case "FR"
                Me.Label1.Text = "Date"
                Me.Label10.Text = "Reçu"
                Me.Label11.Text = "Enregistrez Nr."
                Me.Label12.Text = "Dépenses"
                Me.Label13.Text = "Du compte"
                Me.Label14.Text = "Champ chargé"
                Me.Label15.Text = "Date du compte rendu"
                Me.Label18.Text = "Devise"
                Me.Label19.Text = "Taux"
                Me.Label2.Text = "Projet"
                Me.Label20.Text = "Compte pour les transferts"
                Me.Label21.Text = "Prêt envoyé à la succursale"
                Me.Label22.Text = "Bureau facturé"
                Me.Label3.Text = "Description"
                Me.Label4.Text = "Montant brut"
                Me.Label6.Text = "Dépense"
                Me.Label7.Text = "€ net"
                Me.Label8.Text = "Montant net"

            ' The combo offers IT, which has no case of its own and lands here, as does any code
            ' other than EN, ES, PO or FR.
            Case Else
                Me.Label1.Text = "Data"
                Me.Label10.Text = "Received"
                Me.Label11.Text = "Record Nr."
                Me.Label12.Text = "Oneri"
                Me.Label13.Text = "Dal Conto"
                Me.Label14.Text = "Field charged"
                Me.Label15.Text = "Data Report"
                Me.Label18.Text = "Valuta"
                Me.Label19.Text = "Tasso"
                Me.Label2.Text = "Progetto"
                Me.Label20.Text = "Conto Invio F.di"
                Me.Label21.Text = "Prestito a Sede"
                Me.Label22.Text = "Office Charged"
                Me.Label3.Text = "Description"
                Me.Label4.Text = "Importo Totale"
                Me.Label6.Text = "Oneri"
                Me.Label7.Text = "Netto €"
                Me.Label8.Text = "Importo Netto"
        End Select
    End Sub

End Class
