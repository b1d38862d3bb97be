' Partial Windows form for entering staff pay slips. It reacts to Enter and Tab in the project and
' taxable-total fields, loads the tax account lists, resets grid row heights on F12, and sets
' captions for the client language. The project handler is the main path. It checks the slip date
' and report date against the selected project, reloads the accounts, then works out the branch of
' competence and the administrative branch, either from the project or from the contact's record,
' and moves focus on. It works through shared module-level state: C_ProgettoRendiconto,
' C_SedeCompetenza, C_SedeAmm, C_Contatto, the connection cn, the reusable recordset rrcd0 and the
' sql string.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Friend Class Gestionebustepagadipendentiinserimento_14
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Every label declared here gets a caption in each branch of
	''' TraduciFormGestionebustepagadipendentiinserimento, so a new label needs a line in all five
	''' branches.
	''' </summary>
	Public WithEvents Label23 As System.Windows.Forms.Label
	Public WithEvents Label22 As System.Windows.Forms.Label
	Public WithEvents Label15 As System.Windows.Forms.Label
	Public WithEvents Label16 As System.Windows.Forms.Label
	Public WithEvents Label17 As System.Windows.Forms.Label
	Public WithEvents Label18 As System.Windows.Forms.Label
	Public WithEvents Label19 As System.Windows.Forms.Label
	Public WithEvents Label20 As System.Windows.Forms.Label
	Public WithEvents Label21 As System.Windows.Forms.Label
	Public WithEvents Label10 As System.Windows.Forms.Label
	Public WithEvents Label14 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label36 As System.Windows.Forms.Label
	Public WithEvents Label37 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label38 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label31 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Label27 As System.Windows.Forms.Label
	Public WithEvents Label26 As System.Windows.Forms.Label
	Public WithEvents Label25 As System.Windows.Forms.Label
	Public WithEvents Label40 As System.Windows.Forms.Label

    ''' <summary>
    ''' Completes the project choice on Enter (13) or Tab (9): validates dates, reloads accounts,
    ''' then fills both branch combos and decides where focus goes next.
    ''' </summary>
    Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
        ' This test comes before the key test, so with no project set, Enter and Tab are not
        ' marked handled and reach the control unchanged.
        If IsNt(C_ProgettoRendiconto) = True Then Exit Sub
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            ' From here on, a failing call such as CDate on a non-date text does not stop the
            ' handler; execution resumes at the following statement.
            On Error Resume Next
            If IsNt(C_ProgettoRendiconto) = False Then

                ' The slip date is passed as both the start and the end of the range. On failure
                ' the project text is cleared and focus returns to the date, so the user must fix
                ' the date before choosing a project again.
                If ControllaDate(CDate(Me.Databusta.Text), CDate(Me.Databusta.Text), C_ProgettoRendiconto, Id_SedeGlobale) = False Then
                    MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                    DcProgetto.Text = ""
                    Databusta.Focus()
                    Exit Sub
                End If
            End If
            ' A report date outside the project's validity only raises a warning; unlike the
            ' slip-date check, processing carries on.
            If DataValiditaProgetto(CDate(DataReport.Text), C_ProgettoRendiconto) = False Then
                MsgBox(S_NonElDate, MsgBoxStyle.Critical)
            End If
            ' The accounts are reloaded before the branch lookup, whatever the outcome of the
            ' report-date warning.
            CaricaConti()
            If IsNt(C_ProgettoRendiconto) = False Then
                ' Project codes above 10000001 take their branch from Sede_progetto; all others,
                ' including 10000001 itself, take it from the contact. For example, 10000002
                ' follows this branch and 10000000 goes to the Else part.
                If C_ProgettoRendiconto > 10000001 Then
                    ' The branch combo is tinted on this path only, marking a branch that came
                    ' from the project.
                    ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
                    C_SedeCompetenza = Sede_progetto(C_ProgettoRendiconto)
                    ' C_SedeAmm is cleared first. The next test replaces it with Id_SedeGlobale
                    ' only when a competence branch exists and IsNt judges C_SedeAmm unset.
                    C_SedeAmm = 0
                    If IsNt(C_SedeCompetenza) = False Then
                        If IsNt(C_SedeAmm) = True Then C_SedeAmm = Id_SedeGlobale
                    End If
                    ' CaricaValore reads the città column of elencosedi for the given idsede, so
                    ' the combos show the city name, not the id.
                    ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                    ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
                    ' UsaSedeAmm decides whether the user is asked for the administrative branch
                    ' next or jumps straight to NrPr.
                    If UsaSedeAmm() = True Then
                        ComboSedeAmm.Focus()
                    Else
                        NrPr.Focus()
                    End If
                Else
                    ' Non-project path: loads the currency and, only when a contact is set, reads
                    ' that contact's idsede to use as the branch of competence.
                    Carica_Valuta()
                    If IsNt(C_Contatto) = False Then
                        Dim cmdContatto As New ADODB.Command
                        cmdContatto.ActiveConnection = cn
                        cmdContatto.CommandText = "select idsede from contatti where idcontatto = ?"
                        ' The contact id is bound as an adDouble input parameter, not concatenated
                        ' into the SQL text.
                        cmdContatto.Parameters.Append(cmdContatto.CreateParameter("idcontatto", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput, , C_Contatto))
                        ' rrcd0 is shared, so it is closed if still open; opening an already open
                        ' ADO recordset raises an error.
                        If rrcd0.State = ADODB.ObjectStateEnum.adStateOpen Then rrcd0.Close()
                        ' Id_SedeGlobale is set before the query so it remains the branch if the
                        ' lookup fails under Resume Next.
                        C_SedeCompetenza = Id_SedeGlobale
                        rrcd0.Open(cmdContatto, , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
                        ' A null idsede on the contact falls back to the global branch as well.
                        If IsNt(rrcd0.Fields("idsede").Value) = False Then
                            C_SedeCompetenza = rrcd0.Fields("idsede").Value
                        Else
                            C_SedeCompetenza = Id_SedeGlobale
                        End If
                        ' Closed straight after reading so the shared recordset is free for the
                        ' next user.
                        rrcd0.Close()
                        ' Unlike the project path, C_SedeAmm is not cleared here. A value left
                        ' from earlier is kept, and Id_SedeGlobale is used only when IsNt judges
                        ' it unset.
                        If IsNt(C_SedeCompetenza) = False Then
                            If IsNt(C_SedeAmm) = True Then C_SedeAmm = Id_SedeGlobale
                        End If
                        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                        ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)

                        ' Enabled and focused so the user can confirm or change the branch taken
                        ' from the contact.
                        ComboSede.Enabled = True
                        ComboSede.Enabled = True
                        ComboSede.Focus()


                    End If

                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Selecting the whole text on entry means the first keystroke replaces the old amount instead
    ''' of appending to it.
    ''' </summary>
    Private Sub TotaleImponibile_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TotaleImponibile.Enter
        On Error Resume Next
        With Me.TotaleImponibile
            .Select(0, Len(.Text))
        End With
        DCBItem.Enabled = True
    End Sub


    ''' <summary>
    ''' On Enter or Tab, normalises the taxable total, then moves on to the budget item combo.
    ''' </summary>
    Private Sub TotaleImponibile_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TotaleImponibile.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            ' A numeric entry is copied into Importoconvirgola, passed through ControllaVirgola,
            ' and shown again with two decimals; for example 12.5 is shown with two decimal places
            ' in the current culture's format.
            If IsNumeric(TotaleImponibile.Text) = True Then
                Importoconvirgola = TotaleImponibile.Text
                ControllaVirgola(Importoconvirgola)
                TotaleImponibile.Text = FormatNumber(Importoconvirgola, 2)
            Else
                ' Non-numeric or empty input resets the field to the fixed text "0,00", written
                ' with a comma decimal whatever the culture.
                TotaleImponibile.Text = "0,00"
            End If
            ' The combo is enabled before Focus, since a disabled control cannot take focus.
            DCBItem.Enabled = True
            DCBItem.Enabled = True
            DCBItem.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Builds one account query and loads the same list into the eight tax combos DCIrpef0 to
    ''' DCIrpef7, so each offers identical choices.
    ''' </summary>
    Private Sub CaricaContiIrpef()
        Dim rs1 As ADODB.Recordset
        rs1 = New ADODB.Recordset
        On Error Resume Next
        ' sql is not declared locally, so this overwrites the shared query text. Each row shows
        ' the account name and report code joined by a space.
        sql = "select idconto,nomeconto + ' ' + contoreport as nomeconto from conti "
        sql = sql & vbCrLf & " where "
        ' Both branches are bracketed, so the "not like '%.0'" filter leaves out the summary
        ' accounts of either.
        sql = sql & vbCrLf & " ((conti.idgruppi like 'D.XI.%'"
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " conti.idmastro = 2)"
        ' Accounts already used in bustepagairpef stay in the list even when they no longer meet
        ' the group and mastro test.
        sql = sql & vbCrLf & " or exists ( select idconto from bustepagairpef where bustepagairpef.idconto = conti.idconto))"
        sql = sql & vbCrLf & " AND not conti.contoreport like '%.0' "
        ' Sorted on the same joined text that is displayed, so the list order matches what the
        ' user reads.
        sql = sql & vbCrLf & " order by nomeconto + ' ' + contoreport"

        ' NomeConto is the displayed column and idconto the value kept for each entry.
        Call CaricaCB(DCIrpef0, sql, "NomeConto", "idconto")

        Call CaricaCB(DCIrpef1, sql, "NomeConto", "idconto")

        Call CaricaCB(DCIrpef2, sql, "NomeConto", "idconto")

        Call CaricaCB(DCIrpef3, sql, "NomeConto", "idconto")

        Call CaricaCB(DCIrpef4, sql, "NomeConto", "idconto")

        Call CaricaCB(DCIrpef5, sql, "NomeConto", "idconto")

        Call CaricaCB(DCIrpef6, sql, "NomeConto", "idconto")

        Call CaricaCB(DCIrpef7, sql, "NomeConto", "idconto")

        Exit Sub
        Resume Next
    End Sub

    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        ' Guard so the F12 handling never runs against a missing grid.
        If DataGrid1 Is Nothing = True Then Exit Sub
        ' F12 puts the height of the rows shown, and of rows created later, back to 19.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        Else
        End If
    End Sub

    ''' <summary>
    ''' Sets captions from the client language code. EN, ES, PO and FR have their own branches; any
    ''' other value, including an empty one, gets the Italian captions in Case Else.
    ''' </summary>
    Private Sub TraduciFormGestionebustepagadipendentiinserimento()
        ' A caption assignment that fails does not prevent the remaining captions from being set.
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Frame1.Text = "Fees"
                Frame2.Text = "Staff charges"
                Label1.Text = "Collaborator"
                Label10.Text = "Ratable"
                Label12.Text = "Description"
                Label13.Text = "Ref. Nr."
                Label14.Text = "Rate"
                Label15.Text = "Total Amount"
                Label16.Text = "INPS"
                Label17.Text = "INAIL"
                Label18.Text = "Employee"
                Label19.Text = "Rate - Perc."
                Label2.Text = "Clear filters"
                Label20.Text = "NGO"
                Label21.Text = "Total"
                Label22.Text = "Amount"
                Label23.Text = "Other Funds"
                Label24.Text = "Project A ----> Z"
                Label25.Text = "Net income tax"
                Label26.Text = "Advance"
                Label27.Text = "Other deductions for prepaid expenses"
                Label28.Text = "Net salary"
                Label29.Text = "View: Digit B.Items"
                Label3.Text = "Debit or Credit"
                Label30.Text = "Pr.Nt."
                Label31.Text = "Rounding Current"
                Label34.Text = "Net fee"
                Label35.Text = "Transaction Nr."
                Label36.Text = "Payslip Management"
                Label37.Text = "Report Date"
                Label38.Text = "Project"
                Label4.Text = "Payslip Date"
                Label40.Text = "Tax Deductions"
                Label44.Text = "Total Taxable"
                Label5.Text = "Branch"
                Label6.Text = "Field"
                Label7.Text = "Currency"
                Label8.Text = "Rounding previous"
                Label9.Text = "Budget Item"
            Case "ES"
                Frame1.Text = "Honorarios"
                Frame2.Text = "Gastos de personal"
                Label1.Text = "Colaborador"
                Label10.Text = "Tasable"
                Label12.Text = "Descripción"
                Label13.Text = "Ref. Nº."
                Label14.Text = "Tarifa"
                Label15.Text = "Remuneración total"
                Label16.Text = "INPS"
                Label17.Text = "INAIL"
                Label18.Text = "Empleado"
                Label19.Text = "Cuota"
                Label2.Text = "Limpiar Filtros"
                Label20.Text = "Ong"
                Label21.Text = "Monto Global"
                Label22.Text = "Importe"
                Label23.Text = "Otros Fondos"
                Label24.Text = "Proyecto A ----> Z"
                Label25.Text = "Impuesto neto de renta"
                Label26.Text = "Avances"
                Label27.Text = "Deducciones por gastos anticipado"
                Label28.Text = "Salario neto"
                Label29.Text = "Ver: Dígito B.Artículos"
                Label3.Text = "Débito o Crédito"
                Label30.Text = "Pr.Nt."
                Label31.Text = "Redondeo Actual"
                Label34.Text = "Honorarios Netos"
                Label35.Text = "Transacción Número"
                Label36.Text = "Gestión de Boleta de pago"
                Label37.Text = "Informe Fecha"
                Label38.Text = "Proyecto"
                Label4.Text = "Fecha B.Pago"
                Label40.Text = "Gastos Fiscales."
                Label44.Text = "Total imponible"
                Label5.Text = "Rama Principal"
                Label6.Text = "Rama Adm."
                Label7.Text = "Moneda"
                Label8.Text = "Redondeo Anterior"
                Label9.Text = "Artículos presupuestarios"

            ' The code PO selects the Portuguese captions.
            Case "PO"
                Frame1.Text = "Emolumentos"
                Frame2.Text = "Taxas de segurança"
                Label1.Text = "Colaborador"
                Label10.Text = "Tributável"
                Label12.Text = "Descrição"
                Label13.Text = "Ref. Nº"
                Label14.Text = "Tarifa"
                Label15.Text = "Remuneração total"
                Label16.Text = "INPS"
                Label17.Text = "INAIL"
                Label18.Text = "Empregado"
                Label19.Text = "Taxa"
                Label2.Text = "Limpar filtros"
                Label20.Text = "Ong"
                Label21.Text = "Total"
                Label22.Text = "Valor"
                Label23.Text = "Outros fundos"
                Label24.Text = "Projeto A ----> Z"
                Label25.Text = "Imposto de renda Net"
                Label26.Text = "Adiantamentos"
                Label27.Text = "Outras deduções de despesas antecipadas"
                Label28.Text = "Bag Net"
                Label29.Text = "Visualizar: Dígito B.Itens"
                Label3.Text = "Dívida ou Reversão"
                Label30.Text = "Pr.Nt."
                Label31.Text = "Arredondamento atual"
                Label34.Text = "Emolumentos Net"
                Label35.Text = "Transações Número"
                Label36.Text = "Gestão de Folha de Pagamento"
                Label37.Text = "Data do relatório"
                Label38.Text = "Projeto"
                Label4.Text = "Data Folha de p."
                Label40.Text = "Despesas fiscais"
                Label44.Text = "Total de Tributável"
                Label5.Text = "Filial Comp."
                Label6.Text = "Filial debitado"
                Label7.Text = "Moeda"
                Label8.Text = "Completando anterior"
                Label9.Text = "Itens de orçamento"

            Case "FR"
                Frame1.Text = "Émoluments"
                Frame2.Text = "Dépense de sûreté"
                Label1.Text = "Collaborateur"
                Label10.Text = "Imposable"
                Label12.Text = "Description"
                Label13.Text = "Réf. N°"
                Label14.Text = "Taux"
                Label15.Text = "Rémunération totale"
                Label16.Text = "INPS"
                Label17.Text = "INAIL"
                Label18.Text = "Employé"
                Label19.Text = "Taux"
                Label2.Text = "Effacer les filtres"
                Label20.Text = "Ong"
                Label21.Text = "Total"
                Label22.Text = "Montant"
                Label23.Text = "Autres fonds"
                Label24.Text = "Projet A ----> Z"
                Label25.Text = "Charge nette d'impôt"
                Label26.Text = "Avances"
                Label27.Text = "Autres déductions pour dépenses prévues"
                Label28.Text = "Filet"
                ' Non-breaking spaces on both sides of the colon follow French spacing and keep
                ' the colon from wrapping onto its own line.
                Label29.Text = "Vue" & ChrW(160) & ":" & ChrW(160) & "Chiffre B.Items"
                Label3.Text = "Dette ou Reversal"
                Label30.Text = "Pr.Nt."
                Label31.Text = "Arrondi actuel"
                Label34.Text = "Émoluments net"
                Label35.Text = "Transactions Nombre"
                Label36.Text = "Gestion de Bulletin paie"
                Label37.Text = "Date du rapport"
                Label38.Text = "Projet"
                Label4.Text = "Date Bulletin"
                Label40.Text = "Les charges d'impôts"
                Label44.Text = "Total taxable"
                Label5.Text = "Branche Compétence"
                Label6.Text = "Branche Adm"
                Label7.Text = "Devise"
                Label8.Text = "Arrondir précédente"
                Label9.Text = "Postes budgétaires"


            ' Default branch: any language code not matched above.
            Case Else
                Frame1.Text = "Emolumenti"
                Frame2.Text = "Oneri Previdenza"
                Label1.Text = "Collaboratore"
                Label10.Text = "Imponibile"
                Label12.Text = "Descrizione"
                Label13.Text = "Ref. Nr."
                Label14.Text = "Aliquota"
                Label15.Text = "Totale emolumento"
                Label16.Text = "INPS"
                Label17.Text = "INAIL"
                Label18.Text = "Dipendente"
                Label19.Text = "Quota Perc."
                Label2.Text = "Elimina Filtri"
                Label20.Text = "Ong"
                Label21.Text = "Totale"
                Label22.Text = "Importo"
                Label23.Text = "Altri Fondi"
                Label24.Text = "Progetto A---->Z"
                Label25.Text = "Netto Irpef"
                Label26.Text = "Acconti"
                Label27.Text = "Altre trattenute per spese anticipate"
                Label28.Text = "Netto in busta"
                Label29.Text = "Visualizza: Digit B.Items"
                Label3.Text = "Debito o Storno"
                Label30.Text = "PR. Nt."
                Label31.Text = "Arrotondamento Attuale"
                Label34.Text = "Emolumento netto"
                Label35.Text = "Numero transazione"
                Label36.Text = "Gestione  Buste Paga"
                Label37.Text = "Data report"
                Label38.Text = "Progetto"
                Label4.Text = "Data busta"
                Label40.Text = "Oneri Fiscali"
                Label44.Text = "Totale Imponibile"
                Label5.Text = "Sede Competenza"
                Label6.Text = "Sede Amministrativa"
                Label7.Text = "Valuta"
                Label8.Text = "Arrotondamento precedente"
                Label9.Text = "Budget Item"

        End Select
    End Sub
End Class
