' Handles data entry on a form that records a double-entry transaction: it moves focus between
' fields when Enter is pressed, warns about duplicate invoice numbers, and loads form fields from
' an existing transaction. It also reads and writes a contact's group and translates the labels.
' The database work runs through the shared connection cn and module-level recordsets (rrcd0,
' rrcd1, rrcd10), with the SQL built in TblInput or sql. Global values such as C_Contatto,
' C_IdGruppo_1 and C_fornitore_2 carry state between the routines, so Leggi_partita_spesa must set
' C_IdGruppo_1 before Salva_partita_spesa writes it back.
Option Strict Off
Option Explicit On

Partial Friend Class S_Partitadoppia_D
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
#End Region

    ''' <summary>
    ''' Enter (13) moves focus to the invoice date. Unlike Ref_Nr and NrPr, the key is not marked
    ''' handled here, so the control still receives it.
    ''' </summary>
    Private Sub NumeroFattura_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NumeroFattura.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            DataFattura.Focus()
        End If
        ' KeyAscii is never changed above, so this writes back the same character, and the Handled
        ' branch below runs only for a NUL character.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Runs the duplicate check only when IsNothing.IsNt returns False for both the typed number
    ''' and C_Contatto, so no query is made before a contact is chosen.
    ''' </summary>
    Private Sub NumeroFattura_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NumeroFattura.Leave

        If Not IsNothing.IsNt(NumeroFattura.Text) And Not IsNothing.IsNt(C_Contatto) Then

            TblInput = " select *"
            TblInput = TblInput & " from partitadoppia"
            TblInput = TblInput & " where"
            TblInput = TblInput & " idcontatto = " & C_Contatto
            TblInput = TblInput & " and"
            ' Single quotes are doubled so the number stays inside the SQL string literal, e.g.
            ' 12'A becomes '12''A'. C_Contatto is concatenated without quotes, so it must be
            ' numeric.
            TblInput = TblInput & " numerofatturaacquisto = '" & Replace(NumeroFattura.Text, "'", "''") & "'"
            ' rrcd0 is shared with other routines, so every branch below closes it; opening an ADO
            ' recordset that is already open raises an error.
            rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If rrcd0.EOF = False Then
                ITA = "E' già stata registrata una fattura con lo stesso numero" & vbCrLf & "Vuoi registrare ugualmente ?"
                ENG = "Invoice number already exists, double it?"
                ESP = "Ya existe el número de la factura, el doble que?"
                POR = "Número da fatura já existe, duplicá-la?"
                FRA = "Numéro de facture existe déjà, le doubler?"
                ' Yes keeps the duplicate number and moves on to the date; No moves focus back to
                ' the number and highlights it.
                If MsgBox(S_Ask(), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                    rrcd0.Close()
                    DataFattura.Focus()
                    Exit Sub
                Else
                    rrcd0.Close()
                    ' Calling Focus while Leave is still running can be overridden by the focus
                    ' change in progress, so the call is posted to run after the event finishes.
                    Me.BeginInvoke(New System.Windows.Forms.MethodInvoker(Sub() NumeroFattura.Focus()))
                    ' Selecting the whole number lets the user overwrite it at once.
                    NumeroFattura.Select(0, Len(NumeroFattura.Text))
                End If
            Else
                rrcd0.Close()
            End If

        End If

    End Sub
    ''' <summary>
    ''' Clearing the other two options raises their CheckedChanged handlers, but those find Checked
    ''' False and return. Choosing Option10 therefore reloads the list with CaricaDcBitem exactly
    ''' once.
    ''' </summary>
    Private Sub Option10_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option10.CheckedChanged
        If eventSender.Checked Then
            Option11.Checked = False
            Option12.Checked = False
            CaricaDcBitem()
        End If
    End Sub
    Private Sub Option11_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option11.CheckedChanged
        If eventSender.Checked Then
            Option10.Checked = False
            Option12.Checked = False
            CaricaDcBitem()
        End If
    End Sub
    Private Sub Option12_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option12.CheckedChanged
        If eventSender.Checked Then
            Option10.Checked = False
            Option11.Checked = False
            CaricaDcBitem()
        End If
    End Sub
    ''' <summary>
    ''' Enter is swallowed and focus jumps to NrPr, forming a keyboard chain Ref_Nr to NrPr to
    ''' DataCombo4.
    ''' </summary>
    Private Sub Ref_Nr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Ref_Nr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            NrPr.Focus()
        End If

    End Sub

    Private Sub NrPr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NrPr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            ' DataCombo4 is enabled first because a disabled control cannot take focus.
            DataCombo4.Enabled = True
            DataCombo4.Focus()
        End If
    End Sub
    Private Sub NrPr_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles NrPr.Enter
        ' Highlights the existing text on entry so typing replaces it rather than appending to it.
        NrPr.Select(0, Len(NrPr.Text))
    End Sub

    ''' <summary>
    ''' Clears the contact, account and group identifiers and the input boxes, then fills the header
    ''' fields from a stored transaction when N_transizione is set.
    ''' </summary>
    Private Sub Prepara_inserimento()

        C_Conto = 0
        C_IdGruppo_1 = 0
        C_Contatto = 0

        N_Badge = ""

        NrPr.Text = ""
        NumeroFattura.Text = ""
        DataFattura.Text = ""


        ' With no transaction number the form stays empty; DataFattura, cleared above, is refilled
        ' further down only when a row is found.
        If IsNothing.IsNt(N_transizione) Then
            Exit Sub
        End If


        ' Both values are concatenated unquoted, so N_transizione and Sede_Passaggio must be
        ' numeric for the query to parse.
        sql = "select * from partitadoppia where numerotransazione = " & N_transizione &
                     " and idsede = " & Sede_Passaggio

        With rrcd1
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' Only the first matching row is read, even if the transaction has several rows. With
            ' no match, the currency, site, project and text fields keep their earlier values.
            If .EOF = False Then
                C_SedeCompetenza = .Fields("IdSedeCompetenza").Value
                C_progetto_2 = .Fields("idprogettorendiconto").Value
                Id_SedeAmm = .Fields("IdSedeAmm").Value
                C_Valuta = .Fields("IdValuta").Value
                Data.Text = .Fields("dataTransazione").Value
                Data_report.Text = .Fields("dataTransazione").Value
                ' The invoice date defaults to the transaction date, which also fills both Data
                ' and Data_report.
                DataFattura.Text = Data_report.Text
                Description.Text = .Fields("Description").Value

            End If
            .Close()
        End With

        ' From here on, errors are ignored. If CaricaLikeValore fails, BadgeAddebitato keeps its
        ' old text. The Open and field reads above are not covered by this handler.
        On Error Resume Next

        If IsNothing.IsNt(P_BadgeOri) = False Then
            N_Badge = P_BadgeOri

            ' The second argument is an SQL expression joining NomeSocietà and Badge with a space,
            ' and the badge value is passed as the lookup key.
            BadgeAddebitato.Text = CaricaLikeValore("contatti", "NomeSocietà  + ' ' + Badge", "badge", N_Badge)

        End If


    End Sub


    ''' <summary>
    ''' Reads the group of contact C_fornitore_2 into C_IdGruppo_1. If several rows come back, the
    ''' last non-null IdGruppo wins; if none qualify, C_IdGruppo_1 keeps its previous value.
    ''' </summary>
    Private Sub Leggi_partita_spesa()


        TblInput = "Select idgruppo from contatti where idcontatto = " & C_fornitore_2
        rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Do While rrcd0.EOF = False
            If IsNothing.IsNt(rrcd0.Fields("IdGruppo").Value) = False Then
                C_IdGruppo_1 = rrcd0.Fields("IdGruppo").Value
            End If
            rrcd0.MoveNext()
        Loop
        Close_rrcd()

    End Sub

    ''' <summary>
    ''' Writes C_IdGruppo_1 back to contact C_fornitore_2, but only when that group's IdMacro in
    ''' gruppicoge is 1 or 4.
    ''' </summary>
    Private Sub Salva_partita_spesa()

        TblInput = "Select IDMacro from gruppicoge where idgruppo = " & C_IdGruppo_1
        rrcd10.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' Installed after the Open, so a failing Open is not caught here. An empty gruppicoge
        ' result makes MoveFirst fail and jumps straight to Esci.
        On Error GoTo Esci

        rrcd10.MoveFirst()

        If rrcd10.Fields("IdMacro").Value = 1 Or rrcd10.Fields("IdMacro").Value = 4 Then

            TblInput = "Select idgruppo from contatti where idcontatto = " & C_fornitore_2
            rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' Every row returned for the contact is updated. Update runs on each row even when the
            ' IsNt check skips the assignment.
            Do While rrcd0.EOF = False
                If IsNothing.IsNt(C_IdGruppo_1) = False Then
                    rrcd0.Fields("IdGruppo").Value = C_IdGruppo_1
                End If
                rrcd0.Update()
                rrcd0.MoveNext()
            Loop


        End If

' Reached on both normal completion and error. rrcd0 is closed only if it was opened, because it
' is not opened when IdMacro is neither 1 nor 4.
Esci:
        rrcd10.Close()
        If rrcd0.State = ADODB.ObjectStateEnum.adStateOpen Then rrcd0.Close()

    End Sub

    ''' <summary>
    ''' Sets the captions by the client language code. On Error Resume Next lets the remaining
    ''' captions be set if one assignment fails.
    ''' </summary>
    Private Sub TraduciFormS_partitadoppia_D()
        On Error Resume Next

        ' Only EN, ES, PO and FR are matched. Any other code, including an empty one, falls to the
        ' Italian captions in Case Else.
        Select Case Id_LinguaClient
            Case "EN"
                Frame1.Text = "Account to be credited"
                Frame4.Text = "Detailles"
                Label1.Text = "Only B.Items Project A---->Z"
                Label10.Text = "Project"
                Label11.Text = "Deb/Creditor"
                Label12.Text = "Currency"
                Label13.Text = "Pr.Nt."
                Label14.Text = "Fixed exchange"
                Label15.Text = "Euro"
                Label16.Text = "Balance"
                Label18.Text = "Doc. Number"
                Label19.Text = "Doc. Date"
                Label2.Text = "Credit account"
                Label20.Text = "Enter timetable automatically"
                Label21.Text = "Bookkeeping - Simple to Simple"
                Label22.Text = "Branch"
                Label24.Text = "Field"
                Label25.Text = "View: Digit B.Items"
                Label26.Text = "Clear filters"
                Label3.Text = "Description"
                Label4.Text = "Ref nr"
                Label5.Text = "Amount"
                Label6.Text = "Budget"

                Label7.Text = "Date"
                Label8.Text = "Report Date"
                Label9.Text = "Last Rcd. Number"
            Case "ES"
                Frame1.Text = "Cuenta C/partida"
                Frame4.Text = "Detalles"
                Label1.Text = "Sólo B. Elementos Proyecto A---->Z"
                Label10.Text = "Proyecto"
                Label11.Text = "Deu/Acreedore"
                Label12.Text = "Moneda"
                Label13.Text = "Pr.Nt."
                Label14.Text = "Cambio fijo"
                Label15.Text = "Euro"
                Label16.Text = "Balanza"
                Label18.Text = "Doc. Número"
                Label19.Text = "Fecha Doc."
                Label2.Text = "Cuenta de crédito"
                Label20.Text = "Entrar Programación automáticamente"
                Label21.Text = "Contabilidad - Simple a simple"
                Label22.Text = "Rama Principal"
                Label24.Text = "Rama Adm."
                Label25.Text = "Ver: Dígito B.Artículos"
                Label26.Text = "Limpiar Filtros"
                Label3.Text = "Descripción"
                Label4.Text = "Ref nr"
                Label5.Text = "Importe"
                Label6.Text = "Presupuesto"
                Label7.Text = "Fecha"
                Label8.Text = "Informe Fecha"
                Label9.Text = "Último Número de inscripción."
            Case "PO"
                Frame1.Text = "Conta a ser creditada"
                Frame4.Text = "Detalhes"
                Label1.Text = "Somente B.Items Projeto A---->Z"
                Label10.Text = "Projeto"
                Label11.Text = "Cre/Devedores"
                Label12.Text = "Moeda"
                Label13.Text = "Pr.Nt."
                Label14.Text = "Câmbios fixo"
                Label15.Text = "Euro"
                Label16.Text = "Saldo Da Conta"
                Label18.Text = "Número Doc."
                Label19.Text = "Data Doc."
                Label2.Text = "Tendo em conta"
                Label20.Text = "Programação Calendario automática"
                Label21.Text = "Contabilidadde - Simples a simples"
                Label22.Text = "Filial Comp."
                Label24.Text = "Filial debitado"
                Label25.Text = "Visualizar: Dígito B.Itens"
                Label26.Text = "Limpar filtros"
                Label3.Text = "Descrição"
                Label4.Text = "Ref nr"
                Label5.Text = "Valor"
                Label6.Text = "Orçamento"
                Label7.Text = "Data"
                Label8.Text = "Data relatório"
                Label9.Text = "Último Número Reg."
            Case "FR"
                Frame1.Text = "Compte à créditer"
                Frame4.Text = "Détails"
                Label1.Text = "Uniquement le projet B.Items A---->Z"
                Label10.Text = "Projet"
                Label11.Text = "Déb/Créancier"
                Label12.Text = "Devise"
                Label13.Text = "Pr.Nt."
                Label14.Text = "Changer fixe"
                Label15.Text = "Euro"
                Label16.Text = "Solde du compte"
                Label18.Text = "Nombre Doc."
                Label19.Text = "Date de Doc."
                Label2.Text = "Ayant compte"
                Label20.Text = "Calendrier automatique"
                Label21.Text = "Comptabilisation - simples à simples"
                Label22.Text = "Branche Compétence"
                Label24.Text = "Branche Adm"
                ' ChrW(160) is a non-breaking space, which keeps "Vue" and the colon from being
                ' split across lines.
                Label25.Text = "Vue" & ChrW(160) & ":" & ChrW(160) & "Chiffre B.Items"
                Label26.Text = "Effacer les filtres"
                Label3.Text = "Description"
                Label4.Text = "Ref nr"
                Label5.Text = "Montant"
                Label6.Text = "Budget"
                Label7.Text = "Date"
                Label8.Text = "Date du rapport"
                Label9.Text = "Dernière Nombre Reg."
            ' Italian is the fallback language, so this branch must set every caption the other
            ' branches set.
            Case Else
                Frame1.Text = "Conto da accreditare"
                Frame4.Text = "Dettagli"
                Label1.Text = "Solo B.Items Progetto A---->Z"
                Label10.Text = "Progetto"
                Label11.Text = "Fornitore"
                Label12.Text = "Valuta"
                Label13.Text = "PR. Nt."
                Label14.Text = "Cambio Fisso"
                Label15.Text = "Euro"
                Label16.Text = "Saldo Conto"
                Label18.Text = "Numero Doc."
                Label19.Text = "Data Doc."
                Label2.Text = "Conto in Avere"
                Label20.Text = "Scadenziario Automatico"
                Label21.Text = "Contabilita - Semplice a semplice"
                Label22.Text = "Sede Competenza"
                Label24.Text = "Sede Secondaria"
                Label25.Text = "Visualizza: Digit B.Items"
                Label26.Text = "Rimuovi filtri"
                Label3.Text = "Descrizione movimento"
                Label4.Text = "Ref nr"
                Label5.Text = "Importo"
                Label6.Text = "Budget " & ChrW(160) & " "
                Label7.Text = "Data"
                Label8.Text = "Data report"
                Label9.Text = "Ultimo Numero Reg. inserito"
        End Select

    End Sub

End Class
