' Shows one recorded double-entry transaction so its amount can be split across projects, and
' keeps the account and contact pickers in step with the current project and contact.
' VisualizzaOrigine reads the transaction's rows and totals them into ImportoDaRipartire. On the
' way it fills shared module-level variables for the source project, branch, currency and invoice
' date. CaricaDcBItem and CaricaBadge build queries into the shared sql variable and hand them to
' CaricaCB to fill the combos. They then preselect a value from the current C_Conto, C_Contatto or
' N_Badge. Two routines set captions and grid headers from Id_LinguaClient, with Italian as the
' fallback.
Option Strict Off
Option Explicit On
Imports ADODB
Imports VB = Microsoft.VisualBasic
Partial Friend Class M_RipartisciCorMR
	Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Source contact of the transaction; VisualizzaOrigine resets it to 0 each time it runs,
    ''' alongside C_Contatto.
    ''' </summary>
    Dim C_contattoOrigine As Double

    ''' <summary>
    ''' Designer-style control fields declared WithEvents so handlers can attach with Handles; their
    ''' captions are set by TraduciFormM_RipartisciCorMR, and ValutaOrigine is filled by
    ''' VisualizzaOrigine.
    ''' </summary>
    Public WithEvents Label33 As System.Windows.Forms.Label
    Public WithEvents Label32 As System.Windows.Forms.Label
    Public WithEvents Label31 As System.Windows.Forms.Label
    Public WithEvents Label28 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents frame5 As System.Windows.Forms.GroupBox
    Public WithEvents ValutaOrigine As System.Windows.Forms.TextBox
    Public WithEvents Label30 As System.Windows.Forms.Label
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label25 As System.Windows.Forms.Label
    Public WithEvents Label23 As System.Windows.Forms.Label
    Public WithEvents Label27 As System.Windows.Forms.Label
    Public WithEvents Label26 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox

    ''' <summary>
    ''' Each time the second tab gains focus, the allocation tab is rebuilt first and only then
    ''' resized, so the resize works on the freshly arranged content.
    ''' </summary>
    Private Sub TabPage2_Enter(sender As Object, e As EventArgs) Handles TabPage2.Enter
        OrganizzaTabRipartizioniDef()
        RidimensionaDett()
    End Sub
    ''' <summary>
    ''' Fills DataCombo2 with every contact sorted by company name, storing idcontatto as the value,
    ''' then preselects one from the current contact id or badge.
    ''' </summary>
    Private Sub CaricaBadge()

        sql = "Select  contatti.IdContatto As idcontatto, NomeSocietà As NomeSocietà From contatti"
        sql = sql & vbCrLf & " ORDER BY NomeSocietà"
        CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")

        ' From here any failing lookup is skipped silently, leaving the combo text as it was
        ' instead of raising to the caller.
        On Error Resume Next
        If IsNt(C_Contatto) = False Then
            DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
            On Error Resume Next
        End If

        ' The badge lookup runs after the contact lookup, so when both C_Contatto and N_Badge are
        ' set, the contact matched by badge (a LIKE match) overwrites the one chosen by id.
        If IsNt(N_Badge) = False Then
            DataCombo2.Text = CaricaLikeValore("contatti", "nomesocietà", "Badge", N_Badge)
            On Error Resume Next
        End If

    End Sub

    ''' <summary>
    ''' Totals the transaction numbered N_transizioneRipartita at branch Sede_PassaggioRipartita.
    ''' Only rows on accounts whose mastro is 1 or 4 are counted, summed as deposits minus
    ''' withdrawals per distinct group of project, branch, dates, currency, description and admin
    ''' branch. It copies that group's fields into the shared origin variables and shows the total,
    ''' its currency and the Dare minus Avere balance.
    ''' </summary>
    Private Sub VisualizzaOrigine()
        Dim Rs As Recordset
        Dim Tot As Double

        Tot = 0
        ' Each result row is one group; the query returns several rows when the transaction's
        ' lines differ in any grouped column, for example two descriptions.
        sql = "Select sum (EuroDepositi-europrelievi) As Totale,"
        sql = sql & vbCrLf & " PartitaDoppia.idProgettoRendiconto,"
        sql = sql & vbCrLf & " PartitaDoppia.idProgetto,"
        sql = sql & vbCrLf & " PartitaDoppia.idsedecompetenza,"
        sql = sql & vbCrLf & " PartitaDoppia.dataTransazione,"
        sql = sql & vbCrLf & " PartitaDoppia.DataReport,"
        sql = sql & vbCrLf & " PartitaDoppia.DataFattura,"
        sql = sql & vbCrLf & " PartitaDoppia.IdValuta,"
        sql = sql & vbCrLf & " PartitaDoppia.Description,"
        sql = sql & vbCrLf & " PartitaDoppia.idsedeamm"
        sql = sql & vbCrLf & " FROM PartitaDoppia   "
        sql = sql & vbCrLf & " inner join conti On conti.idconto = Partitadoppia.idconto"
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & "  (conti.idmastro = 1 Or conti.idmastro = 4) "
        ' Both filter values are concatenated straight into the SQL text, so they must already be
        ' numeric for the statement to parse.
        sql = sql & vbCrLf & " And PartitaDoppia.numerotransazione = " & N_transizioneRipartita
        sql = sql & vbCrLf & " And PartitaDoppia.idsede = " & Sede_PassaggioRipartita

        sql = sql & vbCrLf & " group by"
        sql = sql & vbCrLf & " PartitaDoppia.idProgettoRendiconto,"
        sql = sql & vbCrLf & " PartitaDoppia.idProgetto,"
        sql = sql & vbCrLf & " PartitaDoppia.idsedecompetenza,"
        sql = sql & vbCrLf & " PartitaDoppia.dataTransazione,"
        sql = sql & vbCrLf & " PartitaDoppia.DataReport,"
        sql = sql & vbCrLf & " PartitaDoppia.DataFattura,"

        sql = sql & vbCrLf & " PartitaDoppia.Description,"
        sql = sql & vbCrLf & " PartitaDoppia.IdValuta,"
        sql = sql & vbCrLf & " PartitaDoppia.idsedeamm"


        Rs = New ADODB.Recordset

        ' Any error while opening or reading the recordset jumps to Errore, which shows the
        ' message and closes the recordset if it is still open; the total and labels are then left
        ' unchanged.
        On Error GoTo Errore
        Rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


        Do While Rs.EOF = False


            ' Each row overwrites these shared origin values, so with several groups the last row
            ' read wins while Tot keeps accumulating every group.
            C_progettoOrigine = Rs.Fields.Item("idprogetto").Value
            C_progettorendicontoOrigine = Rs.Fields.Item("idprogettorendiconto").Value

            C_SedeCompetenzaOrigine = Rs.Fields.Item("idsedecompetenza").Value

            DataFattura = Rs.Fields.Item("dataFattura").Value


            C_Valuta = Rs.Fields.Item("IdValuta").Value
            C_sedeAmmOrigine = Rs.Fields.Item("idsedeamm").Value


            ' The administrative branch is replaced only when the row carries one, per IsNt;
            ' otherwise the C_SedeAmm already in effect is kept.
            If IsNt(C_sedeAmmOrigine) = False Then
                C_SedeAmm = C_sedeAmmOrigine
            End If


            ' Example: groups totalling 150 and -30 give Tot = 120, later shown in TotaleOriginale
            ' with two decimals.
            Tot = Tot + Rs.Fields.Item("Totale").Value

            ' Set on every pass, and only when at least one row exists; with no rows Nrmov keeps
            ' its previous text.
            Nrmov.Text = N_transizioneRipartita


            Rs.MoveNext()
        Loop
        Rs.Close()
        Rs = Nothing
        ' With no matching rows Tot stays 0, so the amount to split is 0 and the box shows zero
        ' with two decimals.
        ImportoDaRipartire = Tot
        If IsNt(ImportoDaRipartire) = False Then
            TotaleOriginale.Text = FormatNumber(ImportoDaRipartire, 2)
        Else
            TotaleOriginale.Text = FormatNumber(0, 2)
        End If

        ' Cleared first so a null currency id leaves the box empty instead of showing the previous
        ' transaction's currency.
        ValutaOrigine.Text = ""
        If IsNt(C_Valuta) = False Then
            ValutaOrigine.Text = CaricaValore("Valute", "Descrizione", "id", C_Valuta)
        End If
        ' Both contact ids are reset so a contact chosen for an earlier transaction does not carry
        ' over.
        C_Contatto = 0

        C_contattoOrigine = 0

        ' Errors are ignored from here on, so a non-numeric Dare or avere text skips just that
        ' statement. Example: Dare "100" and avere "40" give Saldo 60. Dare "100" with an
        ' unparsable avere leaves Saldo at 100.
        On Error Resume Next
        Dim Saldo As Double = 0

        If IsDBNull(CDbl(Dare.Text)) = False Then Saldo = Dare.Text
        If IsDBNull(CDbl(avere.Text)) = False Then Saldo = Saldo - avere.Text

        saldoeuro.Text = FormatNumber(Saldo, 2)

        ' Keeps the normal path out of the error handler below.
        Exit Sub
Errore:
        MsgBox(Err.Description)
        If Not Rs Is Nothing AndAlso Rs.State = ObjectStateEnum.adStateOpen Then Rs.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds the budget-item account list for DcBItem from whichever option button is checked.
    ''' Every branch drops accounts whose ContoReport ends in ".0", and the final filter keeps only
    ''' mastro 1 or 4. Project 10000001 serves as the fallback or companion project for the current
    ''' C_ProgettoRendiconto.
    ''' </summary>
    Private Sub CaricaDcBItem()
        ' Option12 lists accounts of project 10000001 plus, when a reporting project is set, that
        ' project's accounts; this is the only branch that does not exclude accounts linked in
        ' tipoanagrafica.
        If Option12.Checked = True Then
            sql = "Select  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where (("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " )"
            If IsNt(C_ProgettoRendiconto) = False Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " ("
                sql = sql & vbCrLf & " (idprogetto =  " & C_ProgettoRendiconto & ") "
                sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                sql = sql & vbCrLf & " )"
            End If
            sql = sql & vbCrLf & " )"
        ElseIf Option10.Checked = True Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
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
        ElseIf Option11.Checked = True Then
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
        ' Every branch closes its WHERE group with a parenthesis, so this condition applies to the
        ' whole preceding filter, not just the last alternative.
        sql = sql & vbCrLf & " and (idmastro = 1 or idmastro = 4) "
        ' The sort follows the display expression, so Option10 orders by report code and the
        ' others alphabetically by name.
        If Option10.Checked = True Then
            sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
        Else
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        End If

        CaricaCB(DcBItem, sql, "Nomeconto", "idconto")
        On Error Resume Next

        ' Preselects the current account using the name-then-code text; with no current account
        ' the combo is blanked so no stale selection remains.
        If IsNt(C_Conto) = False Then
            DcBItem.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_Conto)
        Else
            DcBItem.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' Sets captions of frames and labels for the client language: "EN", "ES", "PO" and "FR" have
    ''' their own texts, and any other code gets the Italian ones.
    ''' </summary>
    Private Sub TraduciFormM_RipartisciCorMR()
        ' A failing assignment is skipped and the remaining captions are still set.
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Frame2.Text = "Amount to transfer"
                Frame3.Text = "Total"
                frame5.Text = "Amount for the project"
                Label1.Text = "Date"
                Label10.Text = "Budget Item"
                Label12.Text = "Date"
                Label13.Text = "Amount"
                Label15.Text = "Project"
                Label16.Text = "Balance"
                Label17.Text = "Project competence"
                Label2.Text = "Report Date"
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
            Case "ES"

                Frame2.Text = "Importe a transferir"
                Frame3.Text = "Totales"
                frame5.Text = "Monto del proyecto"
                Label1.Text = "Fecha"
                Label10.Text = "Itens de orçamento"
                Label12.Text = "Fecha"
                Label13.Text = "Importe"
                Label15.Text = "Proyecto"
                Label16.Text = "Balanza"
                Label17.Text = "Proyectos Competencia"
                Label2.Text = "Informe Fecha"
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
            Case "PO" 'Portoghese
                Frame2.Text = "Montante a ser transferido"
                Frame3.Text = "Totais"
                frame5.Text = "Valor de o projeto"
                Label1.Text = "Data"
                Label10.Text = "Artículos presupuestarios"
                Label12.Text = "Data"
                Label13.Text = "Valor"
                Label15.Text = "Projeto"
                Label16.Text = "Saldo Da Conta"
                Label17.Text = "Projeto Competência"
                Label2.Text = "Data do relatório"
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
                Label12.Text = "Date"
                Label13.Text = "Montant"
                Label15.Text = "Projet"
                Label16.Text = "Solde du compte"
                Label17.Text = "Projet compétence"
                Label2.Text = "Date du rapport"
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
                Label12.Text = "Data"
                Label13.Text = "Importo"
                Label15.Text = "Progetto"
                Label16.Text = "Saldo Conto"
                Label17.Text = "Progetto competenza"
                Label2.Text = "Data report"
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

    ''' <summary>
    ''' Renames the headers of grid columns 1, 2, 5, 6, 7 and 8 for the client language. It runs
    ''' only when IsLd reports "m_RipartisciCor" as loaded, and the other columns keep their
    ''' headers.
    ''' </summary>
    Public Sub TraduciFormDataGrid_m_RipartisciCorMR()
        ' If the grid has fewer columns than an index used below, that assignment is skipped and
        ' the following ones still run.
        On Error Resume Next
        If IsLd("m_RipartisciCor") = False Then Exit Sub
        Select Case Id_LinguaClient
            Case "EN"
                DataGrid1.Columns(1).HeaderText = "Account"
                DataGrid1.Columns(2).HeaderText = "Budget Ltem"
                DataGrid1.Columns(5).HeaderText = "Description"
                DataGrid1.Columns(6).HeaderText = "Ref_Nr"
                DataGrid1.Columns(7).HeaderText = "Debit"
                DataGrid1.Columns(8).HeaderText = "Credit"
            Case "ES"
                DataGrid1.Columns(1).HeaderText = "Cuenta"
                DataGrid1.Columns(2).HeaderText = "Rubro"
                DataGrid1.Columns(5).HeaderText = "Descripción"
                DataGrid1.Columns(6).HeaderText = "Ref_Nr"
                DataGrid1.Columns(7).HeaderText = "Débito"
                DataGrid1.Columns(8).HeaderText = "Haber"
            Case "PO" 'Portoghese
                DataGrid1.Columns(1).HeaderText = "Conta"
                DataGrid1.Columns(2).HeaderText = "Rubrica orçamental"
                DataGrid1.Columns(5).HeaderText = "Descrição"
                DataGrid1.Columns(6).HeaderText = "Ref_Nr"
                DataGrid1.Columns(7).HeaderText = "Dar"
                DataGrid1.Columns(8).HeaderText = "Have"
            Case "FR"
                DataGrid1.Columns(1).HeaderText = "Compte"
                DataGrid1.Columns(2).HeaderText = "Poste budgétaire"
                DataGrid1.Columns(5).HeaderText = "Description"
                DataGrid1.Columns(6).HeaderText = "Ref_Nr"
                DataGrid1.Columns(7).HeaderText = "Donner"
                DataGrid1.Columns(8).HeaderText = "Avoir"
            Case Else
                DataGrid1.Columns(1).HeaderText = "Conto"
                DataGrid1.Columns(2).HeaderText = "Budget Line"
                DataGrid1.Columns(5).HeaderText = "Descrizione"
                DataGrid1.Columns(6).HeaderText = "Ref_Nr"
                DataGrid1.Columns(7).HeaderText = "Dare"
                DataGrid1.Columns(8).HeaderText = "Avere"
        End Select
    End Sub
End Class
