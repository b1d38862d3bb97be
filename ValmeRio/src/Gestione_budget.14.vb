' Handles budget work on the Gestione_budget form. Pressing F3 in the exchange-rate box stores the
' rate for the current project and recalculates a revision table from it. F12 on the grid resets
' row heights. A close-time routine writes contribution totals to the project archive, then saves
' and reloads the project, and a translation routine sets the captions. The rate routine reuses
' the recordset rrcd1 for two queries in a row, so it must be closed before the second Open, and
' it ends by calling Calcola_totali so the totals follow the new budget figures.
Option Strict Off
Option Explicit On
Partial Friend Class Gestione_budget
	Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
#End Region 
	
	Private Sub RateOfExchange_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles RateOfExchange.KeyUp
		Dim KeyAscii As Short = eventArgs.KeyCode
		' KeyData keeps the modifier flags above the low 16 bits (Shift &H10000, Control &H20000,
		' Alt &H40000), so integer division by &H10000 gives 0 only when no modifier is held;
		' Ctrl+F3, for example, gives 2.
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		' 114 is the key code of F3, so everything below runs only for a bare F3 press.
		If Shift = 0 And KeyAscii = 114 Then
			Dim TassoRevisione As Double

			' Non-numeric text leaves both the stored rate and the revision table untouched.
			If Not IsNumeric(RateOfExchange.Text) Then Exit Sub
			On Error Resume Next

			' Answering No cancels before anything is written.
			If MsgBox(ModuleTraduzioni.S_AskRimpiazzo(), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
				Exit Sub
			End If

			' The text passes through ErrorHandling.ControllaVirgola via ImportoConVirgola and is
			' shown again with four decimals, so 1.5 appears as 1.5000, with the separator taken
			' from the regional settings.
			ImportoConVirgola = RateOfExchange.Text
			ErrorHandling.ControllaVirgola(ImportoConVirgola)

			RateOfExchange.Text = FormatNumber(ImportoConVirgola, 4)
			' Each project keeps its rate in the progettitermine row keyed by id. If that row is
			' missing, one is created with idprogettoprincipale 0 and Rendiconto 30, so the rate
			' always has a row to go in.
			sql = "select * from progettitermine  "
			sql = sql & vbCrLf & "  where id = " & C_Progetto

			' A failure while opening or filling the row jumps to L0, which still tries Update and
			' Close, so rrcd1 is free for the TmpRevision query below.
			On Error GoTo L0
			rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

			If rrcd1.EOF Then
				rrcd1.AddNew()
				rrcd1.Fields("id").Value = C_Progetto
				rrcd1.Fields("idprogettoprincipale").Value = 0
				rrcd1.Fields("Rendiconto").Value = 30
			End If

			' The formatted four-decimal text is what gets stored, and the field converts it.
			rrcd1.Fields("TassoBudget").Value = RateOfExchange.Text

L0: 			On Error Resume Next
			rrcd1.Update()
			rrcd1.Close()

			' The rate is stored in every case. The revision table is recalculated only when
			' C_Valuta is not 1001 and IsNt flags neither the currency nor the rate text.
			If C_Valuta = 1001 Then
				Exit Sub
			End If

			If IsNt(C_Valuta) Then
				Exit Sub
			End If

			If IsNt(RateOfExchange.Text) Then
				Exit Sub
			End If

			' Adding 0.0# keeps the divisor a Double.
			TassoRevisione = CDbl(RateOfExchange.Text) + 0.0#

			With rrcd1
				' Every row of the TmpRevision table suffixed with ApriDbSede.NomePc is rewritten,
				' with no filter by project.
				.Open("Select * from TmpRevision" & ApriDbSede.NomePc, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
				Do While Not .EOF
					' Each budget figure is the matching source figure divided by the rate and
					' rounded to two decimals. For example, BudgetProposal 1500 with rate 1.5
					' gives BudgetApproved 1000.00. Math.Round rounds halves to even, so 0.125
					' becomes 0.12.
					.Fields("BudgetApproved").Value = System.Math.Round(.Fields("BudgetProposal").Value / TassoRevisione, 2)

					' The twelve Budget_x_y columns mirror Expenses_x_y one to one, with x being 1
					' or 2 and y 1 to 6, so a new column pair needs its own line here.
					.Fields("Budget_1_1").Value = System.Math.Round(.Fields("Expenses_1_1").Value / TassoRevisione, 2)
					.Fields("Budget_2_1").Value = System.Math.Round(.Fields("Expenses_2_1").Value / TassoRevisione, 2)
					.Fields("Budget_1_2").Value = System.Math.Round(.Fields("Expenses_1_2").Value / TassoRevisione, 2)
					.Fields("Budget_2_2").Value = System.Math.Round(.Fields("Expenses_2_2").Value / TassoRevisione, 2)
					.Fields("Budget_1_3").Value = System.Math.Round(.Fields("Expenses_1_3").Value / TassoRevisione, 2)
					.Fields("Budget_2_3").Value = System.Math.Round(.Fields("Expenses_2_3").Value / TassoRevisione, 2)
					.Fields("Budget_1_4").Value = System.Math.Round(.Fields("Expenses_1_4").Value / TassoRevisione, 2)
					.Fields("Budget_2_4").Value = System.Math.Round(.Fields("Expenses_2_4").Value / TassoRevisione, 2)
					.Fields("Budget_1_5").Value = System.Math.Round(.Fields("Expenses_1_5").Value / TassoRevisione, 2)
					.Fields("Budget_2_5").Value = System.Math.Round(.Fields("Expenses_2_5").Value / TassoRevisione, 2)
					.Fields("Budget_1_6").Value = System.Math.Round(.Fields("Expenses_1_6").Value / TassoRevisione, 2)
					.Fields("Budget_2_6").Value = System.Math.Round(.Fields("Expenses_2_6").Value / TassoRevisione, 2)
					' Update before MoveNext commits each row's edits as the loop goes.
					.Update()
					.MoveNext()
				Loop 
				.Close()
			End With

			' Totals are recomputed only after the loop, so they include every rewritten row.
			Calcola_totali()
		End If

	End Sub
	
	Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
		' Errors are ignored so that a failed height change never raises out of a key event.
		On Error Resume Next

		If DataGrid1 Is Nothing Then Exit Sub

		Dim KeyCode As System.Windows.Forms.Keys = eventArgs.KeyCode

		If KeyCode = System.Windows.Forms.Keys.F12 Then
			' F12 puts the height of the rows shown, and of rows created later, back to 19.
			DataGrid1.RowTemplate.Height = 19
			For Each r As DataGridViewRow In DataGrid1.Rows
				r.Height = 19
			Next
			Exit Sub
		End If

	End Sub
	
	Private Sub AggiornaBudgetChiudendo()
		' Answering No to saving and then Yes to the confirmation skips everything. No followed by
		' No, or Yes at the first question, goes on to save.
		If MsgBox(ModuleTraduzioni.S_Salvo(), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
			If MsgBox(ModuleTraduzioni.S_Sicuro(), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
				Exit Sub
			End If
		End If

		' Close_rrcd is called before ModuliUniversali.rrcd1 is opened again below.
		ModuliUniversali.Close_rrcd()

	On Error Resume Next
 
	If IsNt(TotalePcontribution.Text)
        TotalePcontribution.Text = 0
    End If


    ' Only the first progettiarchivio row for the project is written. With no row, nothing is
    ' written here, but SaveRecords and Carica_Progetto still run.
    sql = "Select * from  progettiarchivio where idprogetto=" & C_Progetto
    ModuliUniversali.rrcd1.Open(sql, ModuliUniversali.cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
    If Not ModuliUniversali.rrcd1.EOF Then
        With ModuliUniversali.rrcd1

            .MoveFirst()
            ' When IsNt flags a total, it is set to 0 on screen so that CDbl gets a number, and
            ' the form then shows 0.
            If IsNt(s_budgetapproved.Text)
                s_budgetapproved.Text = 0
            End If

            .Fields("AmmontareTotale").Value = CDbl(s_budgetapproved.Text)
            If IsNt(TotalePcontribution.Text)
            TotalePcontribution.Text = 0
            End If

            .Fields("PartnersContribution").Value = CDbl(TotalePcontribution.Text)
            If IsNt(TotaleOcontribution.Text)
                TotaleOcontribution.Text = 0
            End If


            .Fields("ContributoONG").Value = CDbl(TotaleOcontribution.Text)
            ' ContributoEf is what remains of the total after partner and NGO contributions, read
            ' back from the fields just set. For example, 100000 - 20000 - 10000 = 70000. Nothing
            ' stops it going negative when contributions exceed the total.
            .Fields("ContributoEf").Value = .Fields("ammontareTotale").Value - .Fields("PartnersContribution").Value - .Fields("ContributoONG").Value

            .Update()


        End With

    End If

    ModuliUniversali.rrcd1.Close()
    ' The AppStarting cursor stays up while SaveRecords and then Carica_Progetto run. Because
    ' errors are resumed here, Default is restored even if either call raises.
    Me.Cursor = System.Windows.Forms.Cursors.AppStarting
    SaveRecords()
    Carica_Progetto()
    Me.Cursor = System.Windows.Forms.Cursors.Default

	End Sub
	

	''' <summary>
	''' Captions follow ModuleTraduzioni.Id_LinguaClient. EN, ES, PO and FR each have their own
	''' texts, and any other value falls to the Italian captions in Case Else.
	''' </summary>
	Private Sub TraduciFormGestione_budget()
		' With errors resumed, a caption that fails to set does not stop the rest from being set.
		On Error Resume Next
		Select Case ModuleTraduzioni.Id_LinguaClient
			Case "EN"
                Button21.Text = "Budget AICS"
                CLabel.Text = "Rate - Forfait"

				Command3.Text = "Delete Row"
                Etichetta14.Text = "Currency"
                Frame2.Text = "Contributions in €"
                Label1.Text = "Expenses"
                Label10.Text = "Row                  Total"
                Label11.Text = "Partner"
                Label12.Text = "NGO"
                Label13.Text = "From Others"
                Label14.Text = "Other"
                Label16.Text = "NGO"
                Label17.Text = "Partner"
                Label19.Text = "Donor contribution"
                Label2.Text = "Totali from donors"
                Label20.Text = "Trial B. previous period"
                Label21.Text = "Total"
                Label22.Text = "Total"
                Label23.Text = "Inst."
                Label25.Text = "Budget for the period"
                Label3.Text = "Budget"
                Label4.Text = "Revision"
                Label5.Text = "Grant Own"
                Label6.Text = "Expend. in €"
                Label7.Text = "Budget to be shared (0 = OK)"
                Label9.Text = "Exch.Rate to €"
                Otto.Text = "The local currency is automatically loaded and should not be changed. After that currencies have been used in accounting should not be changed absolutely"
                t_spese.Text = "Total expenses"
                t_spese_e.Text = "Total expenses"
                TTTLabel.Text = "Local Partner"

			Case "ES"
                Button21.Text = "Orçamento AICS"
                CLabel.Text = "% - Forfait"

				Command3.Text = "Eliminar fila"
                Etichetta14.Text = "Moeda"
                Frame2.Text = "Contribuciones en €"
                Label1.Text = "Gastos Local"
                Label10.Text = "Filas           Total"
                Label11.Text = "Socio"
                Label12.Text = "Ong"
                Label13.Text = "Subvenciones de Otros"
                Label14.Text = "Otros"
                Label16.Text = "Ong"
                Label17.Text = "Socio"
                Label19.Text = "Contribuciones Donantes"
                Label2.Text = "Totales Doadores"
                Label20.Text = "Balance eje. Antèrior"
                Label21.Text = "Monto Global"
                Label22.Text = "Monto Global"
                Label23.Text = "Entrega"
                Label25.Text = "Presupuesto a plazo"
                Label3.Text = "Presupuesto"
                Label4.Text = "Revisión"
                Label5.Text = "Subvención Ong"
                Label6.Text = "Gastos €"
                Label7.Text = "Presupuesto a repartir (0 = OK)"
                Label9.Text = "Tasa cambio en €"
                Otto.Text = "La moneda local se carga automáticamente y no se debe cambiar. Después de que las monedas se han utilizado en la contabilidad no debe ser cambiado absolutamente"
                t_spese.Text = "Los gastos totales €"
                t_spese_e.Text = "Los gastos totales €"
                TTTLabel.Text = "Socio Local"

			Case "PO"
                Button21.Text = "Presupuesto AICS"
                CLabel.Text = "Forfait"

				Command3.Text = "Excluir linha"
                Etichetta14.Text = "Divisa"
                Frame2.Text = "As contribuições em €"
                Label1.Text = "Despesas Local"
                Label10.Text = "Linhas           Total"
                Label11.Text = "Parceiro"
                Label12.Text = "Ong"
                Label13.Text = "Outras contribuições"
                Label14.Text = "Outros"
                Label16.Text = "Ong"
                Label17.Text = "Parceiro"
                Label19.Text = "Contribuição Donor"
                Label2.Text = "Total de Doador"
                Label20.Text = "Balanço precedente"
                Label21.Text = "Total"
                Label22.Text = "Total"
                Label23.Text = "Parcelas"
                Label25.Text = "Orçamento para o período"
                Label3.Text = "Orçamento"
                Label4.Text = "Revisão"
                Label5.Text = "Contribuição Ong"
                Label6.Text = "Despesas €"
                Label7.Text = "Orçamento para ser compartilhado (0 = OK)"
                Label9.Text = "Taxa de câmbio em €"
                Otto.Text = "A moeda local é automaticamente carregado e não deve ser alterado. Depois que as moedas foram usadas em contabilidade não deve ser alterado completamente"
                t_spese.Text = "Total de despesas €"
                t_spese_e.Text = "Total de despesas €"
                TTTLabel.Text = "C/Part local"

			Case "FR"
                Button21.Text = "AICS budgétaire"
                CLabel.Text = "Forfait"
				Command3.Text = "Supprimer la ligne"
                Etichetta14.Text = "Devise"
                Frame2.Text = "Contributions en €"
                Label1.Text = "Dépenses Loco"
                Label10.Text = "Ligne           Total"
                Label11.Text = "Ma Moitié"
                Label12.Text = "Ong"
                Label13.Text = "Autres contributions"
                Label14.Text = "Autres"
                Label16.Text = "Ong"
                Label17.Text = "Ma Moitié"
                Label19.Text = "Contribution des donateurs"
                Label2.Text = "Total de donateur"
                Label20.Text = "Balance période précédente"
                Label21.Text = "Total"
                Label22.Text = "Total"
                Label23.Text = "Tranche"
                Label25.Text = "Budget pour la période"
                Label3.Text = "Budget"
                Label4.Text = "Révision"
                Label5.Text = "Contribution Ong"
                Label6.Text = "Dépenses €"
                Label7.Text = "Budget à partager (0 = OK)"
                Label9.Text = "Taux de change en €"
                Otto.Text = "La monnaie locale est automatiquement chargé et ne devrait pas être modifié. Après que les monnaies ont été utilisés dans la comptabilité ne doit pas être complètement changé"
                t_spese.Text = "Total Euro"
                t_spese_e.Text = "Total Euro"
                TTTLabel.Text = "C/partie locale"

			' This branch also serves as the default when the client language matches none of the
			' codes above.
			Case Else

                Button21.Text = "Budget AICS"
                CLabel.Text = "Quota Forfait"
				Command3.Text = "Elimina Riga"
                Etichetta14.Text = "Valuta"
                Frame2.Text = "Apporti in €"
                Label1.Text = "Spese"
                Label10.Text = "Riga                    Totale"
                Label11.Text = "Partner"
                Label12.Text = "Ong"
                Label13.Text = "Contributo Altri"
                Label14.Text = "Altri"
                Label16.Text = "Ong"
                Label17.Text = "Partner"
                Label19.Text = "Apporto Donor"
                Label2.Text = "Totali Apporti"
                Label20.Text = "Bilancio es.precedente"
                Label21.Text = "Totale"
                Label22.Text = "Totale"
                Label23.Text = "Tasso"
                Label25.Text = "Budget di periodo"
                Label3.Text = "Budget"
                Label4.Text = "Revisione"
                Label5.Text = "Contributo Ong"
                Label6.Text = "Spese in €"
                Label7.Text = "Budget da ripartire (0 = OK)"
                Label9.Text = "Tasso di cambio in  €"
                Otto.Text = "La valuta locale è caricate automaticamente e non deve essere modificata. Dopo che le valute sono state utilizzate in contabilità non devono essere modificate assolutamente"
                t_spese.Text = "Totale Spese"
                t_spese_e.Text = "Totale Spese"
                TTTLabel.Text = "C/Parte Locale"

		End Select
	End Sub
End Class
