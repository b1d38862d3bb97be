' Partial form class that, when the form is activated, reads a net amount from a per-workstation
' temporary table, subtracts it from the running total C_val and shows both figures, then calls
' the form's balance, proportion, reset, entry-preparation and resize routines in that order. The
' Ripeti flag gates this refresh, so it runs once each time the flag is set rather than on every
' activation. A second routine sets frame and label captions from the client language code, with
' Italian as the fallback. Both routines use On Error Resume Next, so a failing statement is
' skipped and the next one runs.
Partial Class M_Ripartisci
    Inherits System.Windows.Forms.Form

    Private Sub M_Ripartisci_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Ripeti is cleared straight away, so switching back to the form later does not subtract
        ' the same amount from C_val a second time unless something sets the flag again.
        If Ripeti = True Then
            Ripeti = False
            ' From here on, an error such as a failed query or a missing table does not stop the
            ' handler; the failing line is skipped and the remaining calls still run.
            On Error Resume Next
            'Calcolo il ricevuto totale 

            sql = "SELECT     "
            ' Each row contributes withdrawals minus deposits, so the sum is a net outflow in the
            ' transaction currency.
            sql = sql & vbCrLf & " SUM(ImportoPrelievi - ImportoDepositi) AS Valuta,"
            ' The euro total is computed alongside, but only the Valuta column is read below.
            sql = sql & vbCrLf & " SUM(EuroPrelievi - EuroDepositi) AS Euro"
            sql = sql & vbCrLf & " FROM         "
            ' NomePc is appended to the table name, so each workstation queries its own copy of
            ' the temporary table.
            sql = sql & vbCrLf & " TempLggBis" & NomePc


            ' Only rows whose reversal transaction number and reversal branch equal their own are
            ' summed.
            sql = sql & vbCrLf & " where   NumeroTransazioneStorno=NumeroTransazione and IdSedeStorno=IdSede"
            Dim rs As New ADODB.Recordset
            ' Text1 is preset to zero, so it still shows 0,00 if the query or the field read
            ' fails.
            Me.Text1.Text = "0,00"
            With rs
                ' The query opens with a keyset cursor and pessimistic locking on the shared
                ' connection cn.
                .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                ' A SUM with no GROUP BY returns a single row even when no records match, and in
                ' that case the sums are Null.
                If Not .EOF Then
                    ' For example, if C_val is 1000 and Valuta is 250, C_val becomes 750. Text1
                    ' then shows 250 and Text2 shows 750, both with two decimals.
                    C_val = C_val - .Fields("Valuta").Value
                    Me.Text1.Text = FormatNumber(.Fields("Valuta").Value, 2)
                    Me.Text2.Text = FormatNumber(C_val, 2)
                End If
                .Close()
            End With

            ' These calls run only inside the Ripeti branch, after C_val and the two text boxes
            ' have been updated.
            Calcola_balance()
            VisualizzaProporzione()
            Azzera()
            Prepara_inserimento()
            Ridimensiona()
        End If
    End Sub

    Private Sub TraduciFormM_Ripartisci()
        ' If a control named below is absent or cannot be set, that line is skipped and the rest
        ' of the captions are still applied.
        On Error Resume Next
        ' The recognised codes are EN, ES, PO and FR. Any other value, including an empty one,
        ' falls through to the Italian captions.
        Select Case Id_LinguaClient
            Case "EN"
                Frame2.Text = "To be distributed among projects"
                Frame3.Text = "Total"
                frame5.Text = "Amount for the project"
                Label1.Text = "Date"
                Label10.Text = "Budget Item"
                Label11.Text = "Previous Rec."
                Label12.Text = "Date"
                Label13.Text = "Amount"
                Label14.Text = "View: Digit B.Items"
                Label15.Text = "Project"
                Label16.Text = "Balance"
                Label17.Text = "Residue"
                Label2.Text = "Report Date"
                Label21.Text = "Divert Expenditures"
                Label22.Text = "Branch"
                Label23.Text = "Currency"
                Label24.Text = "Field"
                Label26.Text = "Total Origin"
                Label27.Text = "Proportion"
                Label28.Text = "BADGE"
                Label3.Text = "Record Nr"
                Label30.Text = "Only B.Items Project A---->Z"
                Label31.Text = "Clear filters"
                Label4.Text = "Amount Allocated"
                Label5.Text = "Description"
                Label6.Text = "Ref. Nr"
                Label7.Text = "Report Date"
                Label8.Text = "Perc."
                Label9.Text = "Budget"

            ' Label21 is not assigned in this branch or in the PO and FR branches, so it keeps
            ' whatever caption it already had.
            Case "ES"
                Frame2.Text = "Para ser distribuidos entre los proyectos"
                Frame3.Text = "Totales"
                frame5.Text = "Monto del proyecto"
                Label1.Text = "Fecha"
                Label10.Text = "Itens de orçamento"
                Label11.Text = "Rec.Anterior."
                Label12.Text = "Fecha"
                Label13.Text = "Importe"
                Label14.Text = "Ver: Dígito B.Artículos"
                Label15.Text = "Proyecto"
                Label16.Text = "Balanza"
                Label17.Text = "Residuos"
                Label2.Text = "Informe Fecha"
                Label22.Text = "Rama Principal"
                Label23.Text = "Moneda"
                Label24.Text = "Rama"
                Label26.Text = "Total Fuente"
                Label27.Text = "Proporción"
                Label28.Text = "BADGE"
                Label3.Text = "Nr. Registro"
                Label30.Text = "Sólo B. Elementos Proyecto A---->Z"
                Label31.Text = "Limpiar Filtros"
                Label4.Text = "Importe asignada"
                Label5.Text = "Descripción"
                Label6.Text = "Ref. Nº"
                Label7.Text = "Informe Fecha"
                Label8.Text = "Perc."
                Label9.Text = "Presupuesto"
            Case "PO"
                Frame2.Text = "Para ser distribuído entre projetos"
                Frame3.Text = "Totais"
                frame5.Text = "Valor de o projeto"
                Label1.Text = "Data"
                Label10.Text = "Artículos presupuestarios"
                Label11.Text = "Reg. Anterior"
                Label12.Text = "Data"
                Label13.Text = "Valor"
                Label14.Text = "Visualizar: Dígito B.Itens"
                Label15.Text = "Projeto"
                Label16.Text = "Saldo Da Conta"
                Label17.Text = "Resíduo"
                Label2.Text = "Data do relatório"
                Label22.Text = "Filial Comp."
                Label23.Text = "Moeda"
                Label24.Text = "Filial"
                Label26.Text = "Total Fonte"
                Label27.Text = "Proporção"
                Label28.Text = "BADGE"
                Label3.Text = "Nr. Inscrição"
                Label30.Text = "Somente B.Items Projeto A---->Z"
                Label31.Text = "Limpar filtros"
                Label4.Text = "Montante atribuído"
                Label5.Text = "Descrição"
                Label6.Text = "Ref. Nº"
                Label7.Text = "Data do relatório"
                Label8.Text = "Perc."
                Label9.Text = "Orçamento"
            Case "FR"
                Frame2.Text = "À répartir entre les projets"
                Frame3.Text = "Totaux"
                frame5.Text = "Montant pour le projet"
                Label1.Text = "Date"
                Label10.Text = "Postes budgétaires"
                Label11.Text = "Reg. Précédent"
                Label12.Text = "Date"
                Label13.Text = "Montant"
                ' Non-breaking spaces (ChrW 160) surround the colon, following French spacing, so
                ' the line cannot wrap at the colon.
                Label14.Text = "Vue" & ChrW(160) & ":" & ChrW(160) & "Chiffre B.Items"
                Label15.Text = "Projet"
                Label16.Text = "Solde du compte"
                Label17.Text = "Résiduel"
                Label2.Text = "Date du rapport"
                Label22.Text = "Branche Comp."
                Label23.Text = "Devise"
                Label24.Text = "Branche"
                Label26.Text = "Total Source"
                Label27.Text = "Proportion"
                Label28.Text = "BADGE"
                Label3.Text = "Nr inscription"
                Label30.Text = "Uniquement le projet B.Items A---->Z"
                Label31.Text = "Effacer les filtres"
                Label4.Text = "Montant alloué"
                Label5.Text = "Description"
                Label6.Text = "Réf. N°"
                Label7.Text = "Date du rapport"
                Label8.Text = "Perc."
                Label9.Text = "Budget"
            ' The default branch sets the same captions as English, including Label21, so the form
            ' is fully labelled when the language code is unknown.
            Case Else
                Frame2.Text = "Da ripartire tra i progetti"
                Frame3.Text = "Totali"
                frame5.Text = "Importo sul progetto"
                Label1.Text = "Data"
                Label10.Text = "Budget Item"
                Label11.Text = "Reg. Precedenti"
                Label12.Text = "Data"
                Label13.Text = "Importo"
                Label14.Text = "Visualizza: Digit B.Items"
                Label15.Text = "Progetto"
                Label16.Text = "Saldo Conto"
                Label17.Text = "Residuo"
                Label2.Text = "Data report"
                Label21.Text = "Ripartizione Spese ai progetti"
                Label22.Text = "Sede Comp."
                Label23.Text = "Valuta"
                Label24.Text = "Sede Amm."
                Label26.Text = "Totale Origine"
                Label27.Text = "Proporzione"
                Label28.Text = "BADGE"
                Label3.Text = "Nr.Registrazione"
                Label30.Text = "Solo B.Items Progetto A---->Z"
                Label31.Text = "Elimina Filtri"
                Label4.Text = "Importo Ripartito"
                Label5.Text = "Descrizione"
                Label6.Text = "Ref. Nr"
                Label7.Text = "Data report"
                Label8.Text = "Perc."
                Label9.Text = "Budget"
        End Select
    End Sub
End Class
