' Part of a Windows form for dividing the transaction held in N_transizioneRipartita among project
' budget items. DataGrid1 lists the entries. Command3 deletes the selected entry and its paired
' storno entry from the per-PC TempLgg table and from Partitadoppia, then recomputes the balance
' and resets the input. CaricaDcBItem fills DcBItem with accounts chosen by the checked option
' button, TraduciFormM_RipartisciCor sets captions for the client language, and Button1 reopens
' m_Ripartisci and hides this form. The methods share fields kept outside this part, such as sql,
' cn and NomePc, and each SQL block resets sql before building on it.
Partial Friend Class M_RipartisciCor
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Captions of these labels and group boxes are set per language by TraduciFormM_RipartisciCor;
    ''' the WithEvents fields let handlers elsewhere in the class attach to them.
    ''' </summary>
    Public WithEvents Label33 As Label
    Public WithEvents Label32 As Label
    Public WithEvents Label31 As Label
    Public WithEvents Label20 As Label
    Public WithEvents Label28 As Label
    Public WithEvents Label9 As Label
    Public WithEvents Label16 As Label
    Public WithEvents Label15 As Label
    Public WithEvents Label1 As Label
    Public WithEvents Label2 As Label
    Public WithEvents Label22 As Label
    Public WithEvents Label10 As Label
    Public WithEvents Label13 As Label
    Public WithEvents frame5 As GroupBox
    Public WithEvents Label30 As Label
    Public WithEvents Label17 As Label
    Public WithEvents Label5 As Label
    Public WithEvents Label25 As Label
    Public WithEvents Label23 As Label
    Public WithEvents Label27 As Label
    Public WithEvents Label26 As Label
    Public WithEvents Label3 As Label
    Public WithEvents Label8 As Label
    Public WithEvents Label6 As Label
    Public WithEvents Label4 As Label
    Public WithEvents Frame3 As GroupBox
    Public WithEvents Label14 As Label
    Public WithEvents Label11 As Label
    Public WithEvents Label12 As Label
    Public WithEvents Label7 As Label
    Public WithEvents Frame2 As GroupBox

    ''' <summary>
    ''' Deletes the entry selected in DataGrid1 together with its storno counterpart, both from the
    ''' workstation's temporary table and from Partitadoppia, then refreshes the form through
    ''' Calcola_balance, Azzera, Prepara_inserimento and Ridimensiona in that order.
    ''' </summary>
    Private Sub Command3_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Command3.Click
        Dim NumeroTra#
        Dim NumeroTraStorno#, IdSede#, IdSedeStorno#

        If IsNt(DataGrid1.Rows.Count) = False Then
            ' From here on any runtime error is skipped and execution carries on with the next
            ' statement, so a failing step does not stop the later deletes or the refresh calls.
            On Error Resume Next
            ' The first visible row and the current row index are stored in PosStart1 and PosDgv1,
            ' fields kept outside this method.
            PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
            ' PosDgv1 is zeroed first so that, if CurrentRow is Nothing and the next line fails
            ' under Resume Next, it holds 0 rather than a stale index.
            PosDgv1 = 0
            PosDgv1 = DataGrid1.CurrentRow.Index

            ' Entries dated before the date returned by F_DataEsercizio are refused with the
            ' S_WrongDate message and nothing is deleted.
            If CDate(DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells("dataTransazione").Value) < F_DataEsercizio() Then
                MsgBox(S_WrongDate())
                Exit Sub
            End If

            'Controllo se registzione bloccata
            If F_RegDef(DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value, DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells("idsede").Value) Then
                ' F_RegDef is given the row's transaction number and branch id; a True result
                ' refuses the delete with the same message as a too-early date.
                MsgBox(S_WrongDate())
                Exit Sub
            End If
            ' The four keys are read as Doubles from named cells of the current row and identify
            ' the entry and its storno entry, each by transaction number plus branch id.
            NumeroTra = CDbl(DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value)
            NumeroTraStorno = CDbl(DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells("NumeroTransazioneStorno").Value)
            IdSede = CDbl(DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells("IdSede").Value)
            IdSedeStorno = CDbl(DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells("IdSedeStorno").Value)

            ' Nothing is deleted when the row's transaction or storno number equals
            ' N_transizioneRipartita, or when IsNt reports the transaction number as empty.
            If NumeroTraStorno = N_transizioneRipartita Or NumeroTra = N_transizioneRipartita = True Or IsNt(NumeroTra) Then
                Exit Sub
            Else
                ' A row whose storno number equals its own transaction number is left alone.
                If NumeroTraStorno = NumeroTra Then
                    Exit Sub
                Else
                    ' TempLgg plus NomePc names a table per workstation. With NumeroTra 120,
                    ' IdSede 3, NumeroTraStorno 45 and IdSedeStorno 1, the text built is DELETE
                    ' FROM TempLgg<pc> WHERE (numerotransazione =120 AND IdSede =3) OR
                    ' (NumeroTransazioneStorno=45 AND IdSedeStorno =1).
                    sql = "DELETE"
                    sql = sql & vbCrLf & "FROM TempLgg" & NomePc
                    If IsNt(NumeroTra) = False Then
                        sql = sql & vbCrLf & "WHERE "
                        sql = sql & vbCrLf & "(numerotransazione =" & NumeroTra
                        sql = sql & vbCrLf & " AND IdSede =" & IdSede & ")"
                    End If
                    If IsNt(NumeroTraStorno) = False Then
                        ' InStr returns the 1-based position of WHERE, or 0 when absent. A nonzero
                        ' value means a first condition exists and the storno condition is joined
                        ' with OR; otherwise it opens its own where clause.
                        If InStr(1, sql, "WHERE ") Then
                            sql = sql & vbCrLf & " OR "
                        Else
                            sql = sql & vbCrLf & " where "
                        End If
                        sql = sql & vbCrLf & "  (NumeroTransazioneStorno=" & NumeroTraStorno
                        sql = sql & vbCrLf & " AND IdSedeStorno =" & IdSedeStorno & ")"
                    End If
                    cn.Execute(sql)

                    ' Partitadoppia is cleared for both halves of the pair. Unlike the temp-table
                    ' delete, both conditions are always included, and the storno half is matched
                    ' on NumeroTransazione and IdSede rather than the storno columns.
                    sql = "DELETE"
                    sql = sql & vbCrLf & "FROM Partitadoppia"
                    sql = sql & vbCrLf & "WHERE "
                    sql = sql & vbCrLf & "(numerotransazione =" & NumeroTra
                    sql = sql & vbCrLf & " AND IdSede =" & IdSede & ")"
                    sql = sql & vbCrLf & "OR (NumeroTransazione=" & NumeroTraStorno
                    sql = sql & vbCrLf & " AND IdSede =" & IdSedeStorno & ")"
                    cn.Execute(sql)
                    ' The refresh runs only after both deletes, so the recomputed balance and the
                    ' reset input reflect the removed rows.
                    Call Calcola_balance()
                    Call Azzera()
                    Call Prepara_inserimento()
                    On Error Resume Next
                    On Error Resume Next
                    Call Ridimensiona()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds the account query for the DcBItem combo, excluding any account whose ContoReport ends
    ''' in .0 and keeping only idmastro 1 or 4, then preselects C_Conto if one is set.
    ''' </summary>
    Private Sub CaricaDcBItem()
        ' Option12 takes accounts of project 10000001, plus those of C_ProgettoRendiconto when
        ' IsNt says it is set, with no tipoanagrafica exclusion.
        If Option12.Checked = True Then
            'BUDGET COMPLETO
            sql = "Select  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where (("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " )"
            'Aggiugno i progetti di rendiconto
            If IsNt(C_ProgettoRendiconto) = False Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " ("
                sql = sql & vbCrLf & " (idprogetto =  " & C_ProgettoRendiconto & ") "
                sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                sql = sql & vbCrLf & " )"
            End If
            sql = sql & vbCrLf & " )"
            'BUDGET competenza
            '08/06/2007  Modifica
        ElseIf Option10.Checked = True Then
            ' Option10 restricts to one project only: C_ProgettoRendiconto, or 10000001 when that
            ' is empty. It also drops accounts listed in tipoanagrafica and shows ContoReport
            ' before NomeConto.
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " idprogetto =  "
            If IsNt(C_ProgettoRendiconto) Then
                sql = sql & vbCrLf & " 10000001"
            Else
                ' No line break is added here, so a project id of 20000005 yields idprogetto =
                ' 20000005 on the same line.
                sql = sql & C_ProgettoRendiconto
            End If
            sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
            sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " )"
            'FINE MODIFICA
        ElseIf Option11.Checked = True Then
            ' Option11 uses the same filter as Option10 but shows NomeConto before ContoReport.
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " idprogetto =  "
            If IsNt(C_ProgettoRendiconto) = True Then
                sql = sql & vbCrLf & " 10000001"
            Else
                sql = sql & C_ProgettoRendiconto
            End If
            sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
            sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " )"
        Else
            'BUDGET ROVERSCIO
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where (("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
            sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " )"
            If IsNt(C_ProgettoRendiconto) = False Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " ("
                sql = sql & vbCrLf & " (idprogetto =  " & C_ProgettoRendiconto & ") "
                sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
                sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
                sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                sql = sql & vbCrLf & " )"
            End If
            sql = sql & vbCrLf & " )"
        End If
        ' Appended after each branch's closing parenthesis, so the idmastro filter is ANDed with
        ' whatever project filter the branch built.
        sql = sql & vbCrLf & " and (idmastro = 1 or idmastro = 4) "
        'AGGIUSTATO AGGIUNGI PROGETTO DI RENDICONTO SE ESISTE
        If Option10.Checked = True Then   '08/06/2007
            ' The sort key matches the display expression of each branch, so the list reads
            ' alphabetically in the order it is shown.
            sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
        Else
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        End If
        ' CaricaCB receives the query with Nomeconto and idconto as the column names for the
        ' combo.
        Call CaricaCB(DcBItem, sql, "Nomeconto", "idconto")
        ' Errors from the lookup below are skipped, leaving DcBItem's text as it was if
        ' CaricaValore fails.
        On Error Resume Next
        If IsNt(C_Conto) = False Then
            ' The text is looked up in conti by idconto as nomeconto followed by ContoReport.
            DcBItem.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_Conto)
        Else
            DcBItem.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' On each key release EvidenziaCella is called with the grid and the event data; with Resume
    ''' Next active, a failure there does not block the F12 handling.
    ''' </summary>
    Private Sub DataGrid1_KeyUp(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        Call EvidenziaCella(DataGrid1, eventSender, eventArgs)
        If DataGrid1 Is Nothing Then
            Exit Sub
        Else
            If eventArgs.KeyCode = Keys.F12 Then
                ' F12 puts the height of the rows shown, and of rows created later, back to 19.
                DataGrid1.RowTemplate.Height = 19
                For Each r As DataGridViewRow In DataGrid1.Rows
                    r.Height = 19
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Does nothing until both N_transizioneRipartita and Sede_PassaggioRipartita are set.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        'Chiudo il form
        If IsNt(N_transizioneRipartita) Or IsNt(Sede_PassaggioRipartita) Then Exit Sub

        ' Errore is cleared before m_Ripartisci is loaded, so that form starts without a leftover
        ' error flag from this one.
        Errore = False
        LoadForm("m_Ripartisci", False)

        ' The form is hidden, not closed, so its controls and state remain for a later return.
        Me.Hide()
        'Assegno la variabile comune per cambiare il form
        Ripeti = True
    End Sub
    ''' <summary>
    ''' Sets group box and label captions by the value of Id_LinguaClient: EN, ES, PO and FR have
    ''' their own texts, and any other value, including empty, gets the Italian captions.
    ''' </summary>
    Private Sub TraduciFormM_RipartisciCor()
        ' A caption that cannot be set is skipped and the remaining assignments still run.
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Frame2.Text = "Amount to transfer"
                Frame3.Text = "Total"
                frame5.Text = "Amount for the project"
                Label1.Text = "Date"
                Label10.Text = "Budget Item"
                Label11.Text = "Description"
                Label12.Text = "Date"
                Label13.Text = "Amount"
                Label14.Text = "Budget Item"
                Label15.Text = "Project"
                Label16.Text = "Balance"
                Label17.Text = "Project competence"
                Label2.Text = "Report Date"
                Label20.Text = "Chart of Accounts"
                Label21.Text = "Divert Expenditures to Projects"
                Label22.Text = "Branch"
                Label23.Text = "Currency"
                Label24.Text = "Field"
                Label25.Text = "Field"
                Label26.Text = "Total amount"
                Label27.Text = "Proportion allocated"
                Label28.Text = "BADGE"
                Label3.Text = "Record Nr"
                Label30.Text = "Proportion reversed"
                Label31.Text = "Digits - B.Items"
                Label32.Text = "B.Line A------Z"
                Label33.Text = "Clear filters"
                Label34.Text = "Project"
                Label4.Text = "Debit"
                Label5.Text = "Branch"
                Label6.Text = "Credit"
                Label7.Text = "Report Date"
                Label8.Text = "Balance"
                Label9.Text = "Budget"
            ' ES, PO and FR assign no text to Label21, so it keeps whatever caption it had; only
            ' EN and the default case set it.
            Case "ES"
                Frame2.Text = "Importe a transferir"
                Frame3.Text = "Totales"
                frame5.Text = "Monto del proyecto"
                Label1.Text = "Fecha"
                Label10.Text = "Itens de orçamento"
                Label11.Text = "Descripción"
                Label12.Text = "Fecha"
                Label13.Text = "Importe"
                Label14.Text = "Itens de orçamento"
                Label15.Text = "Proyecto"
                Label16.Text = "Balanza"
                Label17.Text = "Proyectos Competencia"
                Label2.Text = "Informe Fecha"
                Label20.Text = "Catálogo de cuentas"
                Label22.Text = "Rama Principal"
                Label23.Text = "Moneda"
                Label24.Text = "Rama"
                Label25.Text = "Rama Adm."
                Label26.Text = "Importe total"
                Label27.Text = "Proporción asignada"
                Label28.Text = "BADGE"
                Label3.Text = "Nr. Registro"
                Label30.Text = "Proporción inversa"
                Label31.Text = "Dígitos - B.Itens"
                Label32.Text = "Rubro A------Z"
                Label33.Text = "Limpiar Filtros"
                Label34.Text = "Proyecto"
                Label4.Text = "Débito"
                Label5.Text = "Rama Principal"
                Label6.Text = "Haber"
                Label7.Text = "Informe Fecha"
                Label8.Text = "Saldos"
                Label9.Text = "Presupuesto"
            Case "PO"
                Frame2.Text = "Montante a ser transferido"
                Frame3.Text = "Totais"
                frame5.Text = "Valor de o projeto"
                Label1.Text = "Data"
                Label10.Text = "Artículos presupuestarios"
                Label11.Text = "Descrição"
                Label12.Text = "Data"
                Label13.Text = "Valor"
                Label14.Text = "Artículos presupuestarios"
                Label15.Text = "Projeto"
                Label16.Text = "Saldo Da Conta"
                Label17.Text = "Projeto Competência"
                Label2.Text = "Data do relatório"
                Label20.Text = "Plano de Contas"
                Label22.Text = "Filial Comp."
                Label23.Text = "Moeda"
                Label24.Text = "Filial"
                Label25.Text = "Filial debitado"
                Label26.Text = "Valor total"
                Label27.Text = "Proporção alocado"
                Label28.Text = "BADGE"
                Label3.Text = "Nr. Inscrição"
                Label30.Text = "Proporção revertida"
                Label31.Text = "Dígitos - B.Artículos"
                Label32.Text = "B.Item A------Z"
                Label33.Text = "Limpar filtros"
                Label34.Text = "Projeto"
                Label4.Text = "Débito"
                Label5.Text = "Filial Comp."
                Label6.Text = "Have"
                Label7.Text = "Data do relatório"
                Label8.Text = "Saldos"
                Label9.Text = "Orçamento"
            Case "FR"
                Frame2.Text = "Montant à transférer"
                Frame3.Text = "Totaux"
                frame5.Text = "Montant pour le projet"
                Label1.Text = "Date"
                Label10.Text = "Postes budgétaires"
                Label11.Text = "Description"
                Label12.Text = "Date"
                Label13.Text = "Montant"
                Label14.Text = "Postes budgétaires"
                Label15.Text = "Projet"
                Label16.Text = "Solde du compte"
                Label17.Text = "Projet compétence"
                Label2.Text = "Date du rapport"
                Label20.Text = "Plan comptable"
                Label22.Text = "Branche Compétence"
                Label23.Text = "Devise"
                Label24.Text = "Branche"
                Label25.Text = "Branche Adm"
                Label26.Text = "Montant total"
                Label27.Text = "Alloué proportion"
                Label28.Text = "BADGE"
                Label3.Text = "Nr inscription"
                Label30.Text = "Proportion inversée"
                Label31.Text = "Chiffres - B.Items"
                Label32.Text = "B.Line A------Z"
                Label33.Text = "Effacer les filtres"
                Label34.Text = "Projet"
                Label4.Text = "Donner"
                Label5.Text = "Branche Compétence"
                Label6.Text = "Crédit"
                Label7.Text = "Date du rapport"
                Label8.Text = "Soldes"
                Label9.Text = "Budget"
            Case Else
                Frame2.Text = "Importo da stornare"
                Frame3.Text = "Totali"
                frame5.Text = "Importo sul progetto"
                Label1.Text = "Data"
                Label10.Text = "Budget Item"
                Label11.Text = "Descrizione"
                Label12.Text = "Data"
                Label13.Text = "Importo"
                Label14.Text = "Budget Item"
                Label15.Text = "Progetto"
                Label16.Text = "Saldo Conto"
                Label17.Text = "Progetto competenza"
                Label2.Text = "Data report"
                Label20.Text = "Piano dei Conti"
                Label21.Text = "Ripartizione Spese ai Progetti"
                Label22.Text = "Sede Competenza"
                Label23.Text = "Valuta"
                Label24.Text = "Sede Amm."
                Label25.Text = "Sede Amministrativa"
                Label26.Text = "Importo totale"
                Label27.Text = "Proporzione ripartita"
                Label28.Text = "BADGE"
                Label3.Text = "Nr.Registrazione"
                Label30.Text = "Proporzione Stornata"
                Label31.Text = "Digit B.Items"
                Label32.Text = "B.Items Progetto A---->Z"
                Label33.Text = "Elimina Filtri"
                Label34.Text = "Progetto"
                Label4.Text = "Dare"
                Label5.Text = "Sede Competenza"
                Label6.Text = "Avere"
                Label7.Text = "Data report"
                Label8.Text = "Saldo"
                Label9.Text = "Budget"
        End Select
    End Sub
End Class
