' Drives a payroll-slip correction form through shared module-level state (sql, cn, NomePc,
' C_Contatto, C_Stato, C_ProgettoRendiconto, Errore) and a per-machine work table named
' TempLggBusta followed by NomePc. Button handlers open other forms and hide this one, and a
' checkbox reloads the employee combo with a different contact-type filter. BPNCalcolaPrezzo,
' BPNControllaProgetto and BPNAggiornariga each run a chain of UPDATE statements on the work table
' in a fixed order, because later statements read values that earlier ones wrote. F_CheckProgetto
' runs BPNControllaProgetto first and then checks its result. TraduciFormBustePagaHQCorr sets the
' label captions from the client language code.
Imports ADODB
Partial Class BustePagaHQCorr
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Hides this form rather than closing it, so the instance and its field values remain after
    ''' StrutturaBustaPaga is loaded.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

        TreatForms.LoadForm("StrutturaBustaPaga", True)
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Rebuilds the employee list for the checkbox state and then restores the current contact and
    ''' state. With On Error Resume Next, a failed query or lookup skips only that statement, and
    ''' the handler still goes on to set focus.
    ''' </summary>
    Private Sub CheckLoco_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckLoco.Click
        On Error Resume Next

        sql = "SELECT  " & vbCrLf _
            & "IdContatto" & vbCrLf _
            & ", NomeSocietà + ' ' + Badge as nomesocietà " & vbCrLf _
            & "From " & vbCrLf _
            & "contatti " & vbCrLf _
            & "WHERE " & vbCrLf
        ' When checked, the list holds only contact type 7. Otherwise it holds types 4, 5, 19 and
        ' 20. The WHERE clause is pure ORs, so it needs no parentheses.
        If CheckLoco.Checked Then
            sql = sql & "IdTipoAnagrafica = 7"
        Else
            sql = sql & "IdTipoAnagrafica = 4 OR IdTipoAnagrafica = 5 OR IdTipoAnagrafica = 19 OR IdTipoAnagrafica = 20"
        End If
        sql = sql & vbCrLf _
            & "ORDER BY NomeSocietà + ' ' + Badge"
        ' The combo displays the "nomesocietà" alias, which is company name plus badge, and keeps
        ' idcontatto as the value. This matches the ORDER BY expression, so the list is sorted by
        ' the displayed text.
        CaricaValoriControlli.CaricaCB2(Me.BPNDipendente, sql, "nomesocietà", "idcontatto")

        ' Re-shows the name of the contact held in C_Contatto after the reload, so the selection
        ' is not lost when the list changes.
        Me.BPNDipendente.Text = CaricaValoriControlli.CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_Contatto)
        ' The state follows the checkbox: F_StatoSede(C_SedeCompetenza) when checked, or fixed
        ' state 1 otherwise. DcStati then shows that state's description.
        If CheckLoco.Checked Then
            C_Stato = F_StatoSede(C_SedeCompetenza)
        Else
            C_Stato = 1
        End If
        Me.DcStati.Text = CaricaValoriControlli.CaricaValore("Stati", "DescStato", "idStato", C_Stato)

        BPNDipendente.Focus()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        ' Errore is cleared before any distribution form opens and is read again after LoadForm
        ' returns. If it is True at that point, the handler exits and this form stays visible.
        Errore = False
        If MsgBox(S_AskDistr, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
            ' ControllaSeRipartizioni chooses between the correction distribution forms and
            ' m_Ripartisci. On the correction path, the project and both branch ids are reset to 0
            ' and Ripeti is set before loading. ControllaRipaMultiRighe then picks the multi-row
            ' variant.
            If ControllaSeRipartizioni() Then
                Errore = False
                Id_Progetto = 0
                C_SedeCompetenza = 0
                Id_SedeAmm = 0
                Ripeti = True
                If ControllaRipaMultiRighe() Then
                    TreatForms.LoadForm("m_RipartisciCorMR", True)
                    If Errore Then Exit Sub
                    Me.Hide()
                Else
                    TreatForms.LoadForm("m_RipartisciCor", True)
                    If Errore Then Exit Sub
                    Me.Hide()
                End If
            Else
                TreatForms.LoadForm("m_Ripartisci", True)
                If Errore Then Exit Sub
                Me.Hide()
            End If
        Else
            Errore = False
        End If

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Refreshes the lines first and resizes afterwards, so the layout is computed on the
        ' updated content.
        AggiornaBLines()
        BPNRidimensiona()
    End Sub

    Private Sub BPNCalcolaPrezzo()

        On Error GoTo L0

        ' Each Ordine 1 row's share is its net amount (ImportoDepositi minus ImportoPrelievi)
        ' divided by the net total of all Ordine 1 rows. For example, nets of 300 and 100 give
        ' 0.75 and 0.25. Rows whose share comes out as zero keep their previous PercOneri, and so
        ' do all rows while the net total is zero (a new line has no amounts yet).
        sql = "UPDATE TempLggBusta" & NomePc & vbCrLf _
        & "SET PercOneri=" & vbCrLf _
        & " (ImportoDepositi-ImportoPrelievi)/NULLIF((SELECT SUM(ImportoDepositi-ImportoPrelievi) FROM TempLggBusta" & NomePc & " TM" & vbCrLf _
        & "              WHERE Ordine = 1 ),0)" & vbCrLf _
        & "Where Ordine = 1" & vbCrLf _
        & "AND NOT  (ImportoDepositi-ImportoPrelievi)/NULLIF((SELECT SUM(ImportoDepositi-ImportoPrelievi) FROM TempLggBusta" & NomePc & " TM" & vbCrLf _
        & "              WHERE Ordine = 1 ),0) =0"
        cn.Execute(sql)

        ' Each Ordine 2 row copies PercOneri from the Ordine 1 row with the same IdProg. The NOT
        ' ... IS NULL guard leaves an Ordine 2 row unchanged when no such Ordine 1 row exists or
        ' its PercOneri is NULL.
        sql = "UPDATE TempLggBusta" & NomePc & vbCrLf _
        & " SET PercOneri = " & vbCrLf _
        & " (SELECT PercOneri From TempLggBusta" & NomePc & " P" & vbCrLf _
        & " where Ordine = 1" & vbCrLf _
        & " AND  IdProg = TempLggBusta" & NomePc & ".IdProg)" & vbCrLf _
        & " where Ordine = 2" & vbCrLf _
        & " AND NOT (SELECT PercOneri From TempLggBusta" & NomePc & " P" & vbCrLf _
        & " where Ordine = 1" & vbCrLf _
        & " AND  IdProg = TempLggBusta" & NomePc & ".IdProg) IS NULL"
        cn.Execute(sql)

        ' NULL Acconti and Pagamento are turned into 0, so later arithmetic on these columns does
        ' not produce NULL.
        sql = "UPDATE TempLggBusta" & NomePc & vbCrLf _
         & "SET Acconti =0" & vbCrLf _
         & "Where Acconti IS NULL "
        cn.Execute(sql)

        sql = "UPDATE TempLggBusta" & NomePc & vbCrLf _
          & "SET Pagamento =0" & vbCrLf _
          & "Where Pagamento IS NULL"
        cn.Execute(sql)

        ' Rows with Ordine 1, 2 or 10 get a quantity of at least 1, so the price division below
        ' never divides by zero for them. For example, Ordine 2 with Quantita 0 becomes 1.
        sql = "UPDATE TempLggBusta" & NomePc & vbCrLf _
        & "SET Quantita =1" & vbCrLf _
        & "Where ( Ordine Between 1 and 2 OR Ordine =10) and Quantita =0"
        cn.Execute(sql)

        ' Every other row is forced to quantity 0, which sends it to the Prezzo = 0 branch. Rows
        ' with a NULL Ordine match neither condition and keep their quantity.
        sql = "UPDATE TempLggBusta" & NomePc & vbCrLf _
        & "SET Quantita =0" & vbCrLf _
        & "Where NOT Ordine Between 1 and 2 and NOT Ordine =10"
        cn.Execute(sql)

        ' The price uses the sum of deposits and withdrawals, not the net amount. For example,
        ' ImportoDepositi 300, ImportoPrelievi 0 and Quantita 1 give Prezzo 300.
        sql = "UPDATE TempLggBusta" & NomePc & vbCrLf _
        & "SET Prezzo = (ImportoDepositi+ImportoPrelievi)/Quantita" & vbCrLf _
        & "Where NOT Quantita =0"
        cn.Execute(sql)

        sql = "UPDATE TempLggBusta" & NomePc & vbCrLf _
        & "SET Prezzo = 0" & vbCrLf _
        & "Where  Quantita =0 or Quantita IS NULL"
        cn.Execute(sql)

        ' This runs after the prices are set. A row whose IdConto is not a conti row with IdMastro
        ' 4 has its quantity zeroed but keeps its computed Prezzo. For example, Prezzo 300 stays
        ' and Quantita goes from 1 to 0.
        sql = "UPDATE TempLggBusta" & NomePc & " " & vbCrLf _
        & " SET Quantita = 0" & vbCrLf _
        & "WHERE " & vbCrLf _
        & "NOT Exists (Select IdConto From conti where idconto =TempLggBusta" & NomePc & ".IdConto and IdMastro =4)"
        cn.Execute(sql)
        Exit Sub
' Shows the error and logs the failing statement, then resumes at the statement after it, so one
' failed update does not stop the rest.
L0:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub
    Private Sub CheckFC_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckFC.CheckedChanged
        ' Selects option 12 when checked and option 10 otherwise. The item combo is reloaded in
        ' both cases, so it matches the chosen option.
        If CheckFC.CheckState = CheckState.Checked Then
            BPNOption12.Checked = True
            BPNCaricaDcBitem()
        Else
            BPNOption10.Checked = True
            BPNCaricaDcBitem()
        End If
    End Sub

    Private Sub BPNControllaProgetto()
        On Error GoTo L0

        ' Copies each row's project from its account in Conti. A row whose IdConto has no Conti
        ' match gets NULL here, not 0.
        sql = "UPDATE TempLggBusta" & NomePc & " " & vbCrLf _
          & " SET IdProgetto = (SELECT IdProgetto from Conti where IdConto = TempLggBusta" & NomePc & ".IdConto)"
        cn.Execute(sql)

        ' Rows tied to a project above 10000001 other than C_ProgettoRendiconto lose their
        ' account. For example, with C_ProgettoRendiconto 10000005, a row on project 10000007 is
        ' cleared, while rows on 10000005 or 10000001 are kept.
        sql = "UPDATE TempLggBusta" & NomePc & " " & vbCrLf _
        & " SET IdConto = 0" & vbCrLf _
        & " WHERE  IdProgetto > 10000001 AND Not IdProgetto =" & CStr(C_ProgettoRendiconto)
        cn.Execute(sql)

        ' Every row with IdConto 0 is marked with project 0, including rows cleared just above.
        ' This is the marker F_CheckProgetto looks for.
        sql = "UPDATE TempLggBusta" & NomePc & " " & vbCrLf _
          & " SET IdProgetto = 0" & vbCrLf _
          & " WHERE IdConto =0"
        cn.Execute(sql)

        ' Ordine 2 rows on project 10000001 receive the smallest IdContoD of their IdGruppo from
        ' BustePagaStd2024, or NULL when the group has no entry. IdProgetto is not recomputed
        ' afterwards.
        sql = "UPDATE TempLggBusta" & NomePc & vbCrLf _
        & "SET IdConto=" & vbCrLf _
        & "  (SELECT Min(IdContoD) FROM  BustePagaStd2024 TM" & vbCrLf _
        & "              WHERE IdGruppoD =   TempLggBusta" & NomePc & ".IdGruppo" & vbCrLf _
        & "               )" & vbCrLf _
        & "Where Ordine = 2 AND IdProgetto = 10000001"
        cn.Execute(sql)
        Exit Sub
L0:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Returns True only when, after BPNControllaProgetto, no row has IdProgetto 0. Otherwise it
    ''' refreshes and resizes the lines and returns False. Rows whose project is NULL do not count
    ''' as 0.
    ''' </summary>
    Private Function F_CheckProgetto() As Boolean
        F_CheckProgetto = False
        ' Called before this function's own error handler is set, so an error inside
        ' BPNControllaProgetto is handled by that routine's own handler.
        BPNControllaProgetto()
        On Error GoTo L0

        sql = "Select * from  TempLggBusta" & NomePc & " Where IdProgetto = 0"
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd0.EOF = False Then
            ' rrcd0 is closed on both exit paths so the shared recordset can be opened again by
            ' later code.
            rrcd0.Close()
            AggiornaBLinesONG()
            BPNRidimensiona()
            Exit Function
        End If

        rrcd0.Close()
        F_CheckProgetto = True
        Exit Function

L0:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Function

    Private Sub BPNAggiornariga()
        ' Returns without touching the work table when IsNt(C_riga) is true.
        If IsNt(C_riga) Then Exit Sub
        On Error GoTo L0

        sql = "UPDATE TempLggBusta" & NomePc & " " & vbCrLf _
          & " SET IdProgetto = (SELECT IdProgetto from Conti where IdConto = TempLggBusta" & NomePc & ".IdConto)"
        cn.Execute(sql)

        ' The account-copying steps run only when C_ProgettoRendiconto is above 10000001.
        ' Otherwise only the standard default account for Ordine 2 rows is applied.
        If C_ProgettoRendiconto > 10000001 Then
            ' Ordine 2 rows on a project above 10000001 take the account of the Ordine 1 row with
            ' the same IdProg.
            sql = "UPDATE TempLggBusta" & NomePc & " " & vbCrLf _
            & "SET IdConto=" & vbCrLf _
            & "  (SELECT IdConto FROM TempLggBusta" & NomePc & " TM" & vbCrLf _
            & "              WHERE Ordine = 1 " & vbCrLf _
            & "              AND  IdProg =TempLggBusta" & NomePc & ".IdProg )" & vbCrLf _
            & "Where Ordine = 2" & vbCrLf _
            & "AND IdProgetto > 10000001"
            cn.Execute(sql)

            ' Every Ordine 10 row takes the account of the Ordine 1 row whose IdProg is 1.
            sql = "UPDATE TempLggBusta" & NomePc & " " & vbCrLf _
            & "SET IdConto=" & vbCrLf _
            & "  (SELECT IdConto FROM TempLggBusta" & NomePc & " TM" & vbCrLf _
            & "              WHERE Ordine = 1 " & vbCrLf _
            & "              AND  IdProg =1 )" & vbCrLf _
            & "Where Ordine =10 "
            cn.Execute(sql)

            ' Projects are read again from Conti because the two steps above changed the accounts.
            ' The default-account step below depends on the refreshed value 10000001.
            sql = "UPDATE TempLggBusta" & NomePc & " " & vbCrLf _
            & " SET IdProgetto = (SELECT IdProgetto from Conti where IdConto = TempLggBusta" & NomePc & ".IdConto)"
            cn.Execute(sql)

            sql = "UPDATE TempLggBusta" & NomePc & vbCrLf _
            & "SET IdConto=" & vbCrLf _
            & "  (SELECT Min(IdContoD) FROM  BustePagaStd2024 TM" & vbCrLf _
            & "              WHERE IdGruppoD =   TempLggBusta" & NomePc & ".IdGruppo" & vbCrLf _
            & "               )" & vbCrLf _
            & "Where Ordine = 2 AND IdProgetto = 10000001"
            cn.Execute(sql)
        Else
            sql = "UPDATE TempLggBusta" & NomePc & vbCrLf _
            & "SET IdConto=" & vbCrLf _
            & "  (SELECT Min(IdContoD) FROM  BustePagaStd2024 TM" & vbCrLf _
            & "              WHERE IdGruppoD =   TempLggBusta" & NomePc & ".IdGruppo" & vbCrLf _
            & "               )" & vbCrLf _
            & "Where Ordine = 2 AND IdProgetto = 10000001"
            cn.Execute(sql)
        End If
        Exit Sub
L0:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    Private Sub TraduciFormBustePagaHQCorr()

        ' Each caption assignment is independent, so a failure skips only that line and the others
        ' are still set.
        On Error Resume Next

        ' Id_LinguaClient selects one caption set. EN, ES, PO and FR have their own texts; any
        ' other value, including an empty one, falls to the Italian texts in Case Else.
        Select Case Id_LinguaClient
            Case "EN"

                BPNLabel1.Text = "Field"
                BPNLabel10.Text = "View: Digit B.Items"
                BPNLabel15.Text = "Budget"
                BPNLabel16.Text = "Balance"
                BPNLabel2.Text = "Date"
                BPNLabel20.Text = "Enter timetable automatically"
                BPNLabel21.Text = "Pay Slip"
                BPNLabel22.Text = "Branch"
                BPNLabel29.Text = "Project"
                BPNLabel3.Text = "Report and Pay Slip Date"
                BPNLabel30.Text = "Only B.Items Project A---->Z"
                BPNLabel31.Text = "Clear filters"
                BPNLabel4.Text = "Debit"
                BPNLabel5.Text = "Collaborator (F7 - All)"
                BPNLabel6.Text = "Credit"
                BPNLabel7.Text = "Currency"
                BPNLabel8.Text = "Balance"
                BPNLabel9.Text = "Record Nr"
                Button3.Text = "Distribute"
                Button6.Text = "Pay Slip Standard"
                Label1.Text = "Description"
                Label5.Text = "Receiver"
                Label68.Text = "Add Single Row"
                Label2.Text = "Local Salary"

            Case "ES"

                BPNLabel1.Text = "Rama Adm."
                BPNLabel10.Text = "Ver: D" & Chr(237) & "gito B.Art" & Chr(237) & "culos"
                BPNLabel15.Text = "Presupuesto"
                BPNLabel16.Text = "Balanza"
                BPNLabel2.Text = "Fecha"
                BPNLabel20.Text = "Entrar Programaci" & Chr(243) & "n autom" & Chr(225) & "ticamente"
                BPNLabel21.Text = "Salario"
                BPNLabel22.Text = "Rama Principal"
                BPNLabel29.Text = "Proyecto"
                BPNLabel3.Text = "Fecha Salario"
                BPNLabel30.Text = "S" & Chr(243) & "lo B. Elementos Proyecto A---->Z"
                BPNLabel31.Text = "Limpiar Filtros"
                BPNLabel4.Text = "D" & Chr(233) & "bito"
                BPNLabel5.Text = "Colaborador (F7 - Todos)"
                BPNLabel6.Text = "Haber"
                BPNLabel7.Text = "Moneda"
                BPNLabel8.Text = "Saldos"
                BPNLabel9.Text = "Nr. Registro"
                Button3.Text = "Distribuir"
                Button6.Text = "Padr" & Chr(227) & "o de Salario"
                Label1.Text = "Descripci" & Chr(243) & "n"
                Label5.Text = "Receptor"
                Label68.Text = "N" & Chr(227) & "o tribut" & Chr(225) & "vel para F social."
                Label2.Text = "Salario En Sito"

            Case "PO"

                BPNLabel1.Text = "Filial debitado"
                BPNLabel10.Text = "Visualizar: D" & Chr(237) & "gito B.Itens"
                BPNLabel15.Text = "Or" & Chr(231) & "amento"
                BPNLabel16.Text = "Saldo Da Conta"
                BPNLabel2.Text = "Data"
                BPNLabel20.Text = "Programa" & Chr(231) & Chr(227) & "o Calendario autom" & Chr(225) & "tica"
                BPNLabel21.Text = "Sal" & Chr(225) & "rioo"
                BPNLabel22.Text = "Filial Comp."
                BPNLabel29.Text = "Projeto"
                BPNLabel3.Text = "Data del Sal" & Chr(225) & "rio"
                BPNLabel30.Text = "Somente B.Items Projeto A---->Z"
                BPNLabel31.Text = "Limpar filtros"
                BPNLabel4.Text = "D" & Chr(233) & "bito"
                BPNLabel5.Text = "Colaborador (F7 - Todos)"
                BPNLabel6.Text = "Have"
                BPNLabel7.Text = "Moeda"
                BPNLabel8.Text = "Saldos"
                BPNLabel9.Text = "Nr. Inscri" & Chr(231) & Chr(227) & "o"
                Button3.Text = "Distribuir"
                Button6.Text = "Est" & Chr(225) & "ndar de Sal" & Chr(225) & "rio"
                Label1.Text = "Descri" & Chr(231) & Chr(227) & "o"
                Label5.Text = "Receptor"
                Label68.Text = "No Gravable para F social."
                Label2.Text = "Sal" & Chr(225) & "rioo no local"

            Case "FR"

                BPNLabel1.Text = "Branche Adm"
                BPNLabel10.Text = "Vue" & Chr(160) & ":" & Chr(160) & "Chiffre B.Items"
                BPNLabel15.Text = "Budget"
                BPNLabel16.Text = "Solde du compte"
                BPNLabel2.Text = "Date"
                BPNLabel20.Text = "Calendrier automatique"
                BPNLabel21.Text = "Salaire"
                BPNLabel22.Text = "Branche Comp" & Chr(233) & "tence"
                BPNLabel29.Text = "Projet"
                BPNLabel3.Text = "Date Salaire"
                BPNLabel30.Text = "Uniquement le projet B.Items A---->Z"
                BPNLabel31.Text = "Effacer les filtres"
                BPNLabel4.Text = "Donner"
                BPNLabel5.Text = "Collaborateur (F7 - Tous)"
                BPNLabel6.Text = "Cr" & Chr(233) & "dit"
                BPNLabel7.Text = "Devise"
                BPNLabel8.Text = "Soldes"
                BPNLabel9.Text = "Nr inscription"
                Button3.Text = "Distribuer"
                Button6.Text = "Standard Salaire"
                Label1.Text = "Description"
                Label5.Text = "Destinataire"
                Label68.Text = "Non imposable pour les F sociaux."
                Label2.Text = "Salaire Locales"

            Case Else

                BPNLabel1.Text = "Sede Amministrativa"
                BPNLabel10.Text = "Visualizza: Digit B.Items"
                BPNLabel15.Text = "Budget"
                BPNLabel16.Text = "Saldo Conto"
                BPNLabel2.Text = "Data"
                BPNLabel20.Text = "Scadenziario Automatico"
                BPNLabel21.Text = "Busta paga"
                BPNLabel22.Text = "Sede Competenza"
                BPNLabel29.Text = "Progetto"
                BPNLabel3.Text = "Data Busta/Report"
                BPNLabel30.Text = "Solo B.Items Progetto A---->Z"
                BPNLabel31.Text = "Elimina Filtri"
                BPNLabel4.Text = "Dare"
                BPNLabel5.Text = "Collaboratore (F7 - Tutti)"
                BPNLabel6.Text = "Avere"
                BPNLabel7.Text = "Valuta"
                BPNLabel8.Text = "Saldo"
                BPNLabel9.Text = "Nr registrazione"
                Button3.Text = "Ripartisci"
                Button6.Text = "Struttura Busta"
                Label1.Text = "Descrizione"
                Label5.Text = "Creditore"
                Label68.Text = "Nuova C/Partita"
                Label2.Text = "Busta Paga Loco"

        End Select

    End Sub

End Class
