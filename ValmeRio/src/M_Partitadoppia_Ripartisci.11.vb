' Partial form class for entering amounts to distribute among projects and for setting its
' captions in the client's language. Pressing Enter or Tab in Importo formats the amount, saves
' the line through Salvataggio, recalculates totals and resets the inputs. It then offers to save
' the whole entry through Command2 when IsNt holds for the Dare minus avere balance. Three option
' buttons act as one exclusive group, and each switch rebuilds the DcBItem account list from the
' conti table for project 10000001 and C_ProgettoRendiconto. The handlers share module-level state
' (sql, Errore, ImportoConVirgola, ImportoDaRipartire, C_Conto).
Partial Friend Class M_Partitadoppia_Ripartisci
    Inherits System.Windows.Forms.Form
#Region "Dichiarazioni"

    ''' <summary>
    ''' Labels and group boxes whose Text is replaced per language by
    ''' TraduciFormM_partitadoppia_Ripartisci; WithEvents lets handlers in the class bind to them
    ''' through Handles clauses.
    ''' </summary>
    Public WithEvents Label31 As System.Windows.Forms.Label
    Public WithEvents Label30 As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label28 As System.Windows.Forms.Label
    Public WithEvents Label24 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents frame5 As System.Windows.Forms.GroupBox
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents Label20 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label25 As System.Windows.Forms.Label
    Public WithEvents Label23 As System.Windows.Forms.Label
    Public WithEvents Label27 As System.Windows.Forms.Label
    Public WithEvents Label26 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label29 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label19 As System.Windows.Forms.Label
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
#End Region
    ''' <summary>
    ''' Only Enter (13) or Tab (9) commits the amount; every other key reaches the text box
    ''' unchanged, and Handled = 1 converts to True so the committing key itself is swallowed.
    ''' </summary>
    Private Sub Importo_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Importo.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If (KeyAscii = 13) Or (KeyAscii = 9) Then
            eventArgs.Handled = 1
            ' Text must pass IsNumeric and fail IsNt to be saved; any other text, such as letters,
            ' is replaced by zero formatted with two decimals and nothing is saved.
            If IsNumeric(Importo.Text) And IsNt(Importo.Text) = False Then
                ' The text goes through the shared ImportoConVirgola and ControllaVirgola before
                ' FormatNumber shows it with two decimals, for example 12.5 shown as 12.50 under a
                ' culture that uses a dot.
                ImportoConVirgola = Importo.Text
                ControllaVirgola(ImportoConVirgola)
                Importo.Text = FormatNumber(ImportoConVirgola, 2)

                ' Focus moves to the budget-item list before the save and reset steps run, so the
                ' cursor is there for the next line.
                Me.DcBItem.Focus()
                Close_rrcd()
                ' Errore is cleared before Salvataggio so that only a failure flagged during this
                ' save stops the handler; a leftover True would make every later entry stop here.
                Errore = False
                Salvataggio()
                If Errore = True Then Exit Sub

                ' After a good save the steps run in this order: totals recalculated, inputs
                ' cleared, a new line prepared, layout resized. From here on errors are ignored,
                ' including a failed Dare minus avere conversion below.
                Calcola_balance()
                Azzera()
                Prepara_inserimento()
                On Error Resume Next
                Ridimensiona()

                ' The balance relies on implicit conversion of both texts to numbers, e.g. Dare
                ' 150,00 and avere 150,00 give 0. When IsNt holds for it, MsgBox style 36 (Yes/No
                ' buttons with a question icon) asks whether to save.
                Me.saldoeuro.Text = Me.Dare.Text - Me.avere.Text
                If IsNt(Me.saldoeuro.Text) = True Then
                    If MsgBox(S_SalvoPn, 36) = MsgBoxResult.Yes Then
                        ' Yes runs the same code as clicking Command2. If that sets Errore the
                        ' form is left as it is; otherwise it is cleared and ImportoDaRipartire
                        ' goes back to 0 so a new distribution starts.
                        Call Me.Command2_Click(Me.Command2, New System.EventArgs())
                        If Errore = True Then Exit Sub
                        Azzera()
                        ImportoDaRipartire = 0
                    Else
                        ' No keeps the entry open: the inputs are cleared, a new line is prepared
                        ' and the user goes back to choosing the project.
                        Azzera()
                        Prepara_inserimento()
                        Me.DcProgetto.Focus()
                    End If
                End If
            Else
                Importo.Text = FormatNumber(0, 2)
            End If
        End If
    End Sub
    ''' <summary>
    ''' The three options are kept exclusive by hand: checking one unchecks the other two. Those
    ''' unchecks raise CheckedChanged again, but the Checked test skips them, so DcBItem is reloaded
    ''' once per switch.
    ''' </summary>
    Private Sub Option10_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option10.CheckedChanged
        If eventSender.Checked Then
            Option11.Checked = False
            Option12.Checked = False
            CaricaDcBItem()
        End If
    End Sub
    Private Sub Option11_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option11.CheckedChanged
        If eventSender.Checked Then
            Option10.Checked = False
            Option12.Checked = False
            CaricaDcBItem()
        End If
    End Sub
    Private Sub Option12_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option12.CheckedChanged
        If eventSender.Checked Then
            Option10.Checked = False
            Option11.Checked = False
            CaricaDcBItem()
        End If
    End Sub

    ''' <summary>
    ''' Builds one of four queries into the shared sql variable, chosen by which option is checked,
    ''' then fills DcBItem and preselects C_Conto. Nothing is loaded while IsNt holds for
    ''' C_ProgettoRendiconto.
    ''' </summary>
    Private Sub CaricaDcBItem()
        If IsNt(C_ProgettoRendiconto) = True Then Exit Sub

        ' Option12 lists accounts of project 10000001 or of C_ProgettoRendiconto without the
        ' tipoanagrafica exclusion, shown and sorted as name then code.
        If Option12.Checked = True Then 'project
            sql = "SELECT  "
            sql = sql + vbCrLf & " Idconto, "
            sql = sql + vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql + vbCrLf & " From conti "
            sql = sql + vbCrLf & " where ("
            sql = sql + vbCrLf & " (idprogetto = 10000001) "
            ' LIKE '%.0' drops every account whose contoreport ends in ".0": "3.0" and "10.0" are
            ' left out, while "3.1" and "3.10" stay.
            sql = sql + vbCrLf & " and not (contoreport like '%.0')"
            sql = sql + vbCrLf & " )"
            If IsNt(C_ProgettoRendiconto) = False Then


                ' The OR sits outside the first parenthesised group, so a row qualifies by
                ' matching either project's block, each with its own ".0" exclusion.
                sql = sql + vbCrLf & " or "
                sql = sql + vbCrLf & " ("
                sql = sql + vbCrLf & " (idprogetto =  " & C_ProgettoRendiconto & ") "
                sql = sql + vbCrLf & " and not (contoreport like '%.0')"
                sql = sql + vbCrLf & " )"
            End If
            sql = sql + vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        ElseIf Option10.Checked = True Then 'conto
            sql = "SELECT  "
            sql = sql + vbCrLf & " Idconto, "
            sql = sql + vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
            sql = sql + vbCrLf & " From conti "
            sql = sql + vbCrLf & " where ("
            sql = sql + vbCrLf & " idprogetto =  "
            If IsNt(C_ProgettoRendiconto) = True Then
                sql = sql + vbCrLf & " 10000001"
            Else
                ' The project id is appended directly after "idprogetto =" on the same text line,
                ' so the value becomes part of the SQL text itself.
                sql = sql & C_ProgettoRendiconto
            End If
            ' Accounts that have a row with the same idconto in tipoanagrafica are left out of
            ' this list.
            sql = sql + vbCrLf & " and not exists (select idconto from tipoanagrafica T"
            sql = sql + vbCrLf & " where t.idconto = conti.idconto)"

            sql = sql + vbCrLf & " and not (contoreport like '%.0')"
            sql = sql + vbCrLf & " )"
            sql = sql + vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"

        ElseIf Option11.Checked = True Then 'B-item
            ' Option11 applies the same filters as Option10 but shows and sorts by name then code.
            sql = "SELECT  "
            sql = sql + vbCrLf & " Idconto, "
            sql = sql + vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql + vbCrLf & " From conti "
            sql = sql + vbCrLf & " where ("
            sql = sql + vbCrLf & " idprogetto =  "
            If IsNt(C_ProgettoRendiconto) = True Then
                sql = sql + vbCrLf & " 10000001"
            Else
                sql = sql & C_ProgettoRendiconto
            End If
            sql = sql + vbCrLf & " and not exists (select idconto from tipoanagrafica T"
            sql = sql + vbCrLf & " where t.idconto = conti.idconto)"

            sql = sql + vbCrLf & " and not (contoreport like '%.0')"
            sql = sql + vbCrLf & " )"
            sql = sql + vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        Else
            ' With no option checked, the list joins both projects' accounts, each block leaving
            ' out tipoanagrafica accounts and codes ending in ".0".
            sql = "SELECT  "
            sql = sql + vbCrLf & " Idconto, "
            sql = sql + vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql + vbCrLf & " From conti "
            sql = sql + vbCrLf & " where ("
            sql = sql + vbCrLf & " (idprogetto = 10000001) "
            sql = sql + vbCrLf & " and not exists (select idconto from tipoanagrafica T"
            sql = sql + vbCrLf & " where t.idconto = conti.idconto)"
            sql = sql + vbCrLf & " and not (contoreport like '%.0')"
            sql = sql + vbCrLf & " )"
            If IsNt(C_ProgettoRendiconto) = False Then

                sql = sql + vbCrLf & " or "
                sql = sql + vbCrLf & " ("
                sql = sql + vbCrLf & " (idprogetto =  " & C_ProgettoRendiconto & ") "
                sql = sql + vbCrLf & " and not exists (select idconto from tipoanagrafica T"
                sql = sql + vbCrLf & " where t.idconto = conti.idconto)"
                sql = sql + vbCrLf & " and not (contoreport like '%.0')"
                sql = sql + vbCrLf & " )"
            End If
            sql = sql + vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        End If


        ' DcBItem is filled from the query just built, passing Nomeconto as the display column and
        ' idconto as the value column.
        Call CaricaCB(DcBItem, sql, "Nomeconto", "idconto")


        ' Errors during preselection are ignored. C_Conto is forced to 0 when IsNt holds for it
        ' before the lookup.
        On Error Resume Next
        If IsNt(C_Conto) = True Then
            C_Conto = 0
        End If
        ' The preselected text uses name, a space, then code. This matches the list text for every
        ' branch except Option10, which shows the code first.
        DcBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)

    End Sub


    ''' <summary>
    ''' On entry an empty description (per IsNt) takes C_descrizione, and all text is selected so
    ''' typing replaces it instead of appending.
    ''' </summary>
    Private Sub Text1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text1.Enter
        With Text1
            If IsNt(.Text) = True Then .Text = C_descrizione
            .Select(0, Len(.Text))
        End With
    End Sub


    ''' <summary>
    ''' Only Enter is intercepted, moving to Importo; Tab keeps its normal behaviour.
    ''' </summary>
    Private Sub Text1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = 1
            Me.Importo.Focus()
        End If
    End Sub

    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        On Error Resume Next
        ' The grid check and the surrounding On Error Resume Next keep a key release from raising
        ' errors while the grid is absent.
        If DataGrid1 Is Nothing = True Then Exit Sub
        If KeyCode = System.Windows.Forms.Keys.F12 Then
            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        End If

    End Sub


    Private Sub M_Partitadoppia_Ripartisci_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
    ''' <summary>
    ''' Sets captions from Id_LinguaClient: EN, ES, PO and FR have their own sets, and any other
    ''' value, including an empty one, gets the Italian set. Errors are ignored, so a failing
    ''' assignment does not stop the remaining ones.
    ''' </summary>
    Private Sub TraduciFormM_partitadoppia_Ripartisci()


        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Frame2.Text = "Amount to be distributed among the projects"
                Frame3.Text = "Total"
                frame5.Text = "Amount for the project"
                Label1.Text = "Date"
                Label10.Text = "Budget Item"
                Label11.Text = "Description"
                Label12.Text = "Date"
                Label13.Text = "Amount"
                ' Each language branch assigns the same controls, and Label21 is set only in the
                ' EN and default branches. Under ES, PO or FR it keeps whatever text it already
                ' had.
                Label14.Text = "View: Digit B.Items"
                Label15.Text = "Project"
                Label16.Text = "Balance"
                Label17.Text = "Project"
                Label18.Text = "Debit"
                Label19.Text = "Credit"
                Label2.Text = "Report Date"
                Label20.Text = "B-Item"
                Label21.Text = "Divert Expenditures"
                Label22.Text = "Branch"
                Label23.Text = "Currency"
                Label24.Text = "Field"
                Label25.Text = "Field"
                Label26.Text = "Total amount of the line"
                Label27.Text = "Proportion to be distributed"
                Label28.Text = "BADGE"
                Label29.Text = "Previous Rec."
                Label3.Text = "Record Nr"
                Label30.Text = "Only B.Items Project A---->Z"
                Label31.Text = "Clear filters"
                Label4.Text = "Debit"
                Label5.Text = "Branch"
                Label6.Text = "Credit"
                Label7.Text = "Report Date"
                Label8.Text = "Balance"
                Label9.Text = "Budget"

            Case "ES"
                Frame2.Text = "Importe a ser distribuida entre los proyectos"
                Frame3.Text = "Totales"
                frame5.Text = "Monto del proyecto"
                Label1.Text = "Fecha"
                Label10.Text = "Itens de orçamento"
                Label11.Text = "Descripción"
                Label12.Text = "Fecha"
                Label13.Text = "Importe"
                Label14.Text = "Ver: Dígito B.Artículos"
                Label15.Text = "Proyecto"
                Label16.Text = "Balanza"
                Label17.Text = "Proyecto"
                Label18.Text = "Débito"
                Label19.Text = "Haber"
                Label2.Text = "Informe Fecha"
                Label20.Text = "P. Cuenta"
                Label22.Text = "Rama Principal"
                Label23.Text = "Moneda"
                Label24.Text = "Rama"
                Label25.Text = "Rama Adm."
                Label26.Text = "Importe total de la línea"
                Label27.Text = "Proporción que se distribuirá"
                Label28.Text = "BADGE"
                Label29.Text = "Rec.Anterior."
                Label3.Text = "Nr. Registro"
                Label30.Text = "Sólo B. Elementos Proyecto A---->Z"
                Label31.Text = "Limpiar Filtros"
                Label4.Text = "Débito"
                Label5.Text = "Rama Principal"
                Label6.Text = "Haber"
                Label7.Text = "Informe Fecha"
                Label8.Text = "Saldos"
                Label9.Text = "Presupuesto"
            Case "PO"
                Frame2.Text = "Montante a ser distribuído entre os projetos"
                Frame3.Text = "Totais"
                frame5.Text = "Valor de o projeto"
                Label1.Text = "Data"
                Label10.Text = "Artículos presupuestarios"
                Label11.Text = "Descrição"
                Label12.Text = "Data"
                Label13.Text = "Valor"
                Label14.Text = "Visualizar: Dígito B.Itens"
                Label15.Text = "Projeto"
                Label16.Text = "Saldo Da Conta"
                Label17.Text = "Projeto"
                Label18.Text = "Débito"
                Label19.Text = "Have"
                Label2.Text = "Data do relatório"
                Label20.Text = "Rubro"
                Label22.Text = "Filial Comp."
                Label23.Text = "Moeda"
                Label24.Text = "Filial"
                Label25.Text = "Filial debitado"
                Label26.Text = "Valor total da linha"
                Label27.Text = "Proporção de ser dividido"
                Label28.Text = "BADGE"
                Label29.Text = "Reg. Anterior"
                Label3.Text = "Nr. Inscrição"
                Label30.Text = "Somente B.Items Projeto A---->Z"
                Label31.Text = "Limpar filtros"
                Label4.Text = "Débito"
                Label5.Text = "Filial Comp."
                Label6.Text = "Have"
                Label7.Text = "Data do relatório"
                Label8.Text = "Saldos"
                Label9.Text = "Orçamento"
            Case "FR"
                Frame2.Text = "Montant à distribuer parmi les projets"
                Frame3.Text = "Totaux"
                frame5.Text = "Montant pour le projet"
                Label1.Text = "Date"
                Label10.Text = "Postes budgétaires"
                Label11.Text = "Description"
                Label12.Text = "Date"
                Label13.Text = "Montant"
                ' ChrW(160) is a non-breaking space, placed on both sides of the colon so the
                ' label cannot wrap between "Vue" and ":".
                Label14.Text = "Vue" & ChrW(160) & ":" & ChrW(160) & "Chiffre B.Items"
                Label15.Text = "Projet"
                Label16.Text = "Solde du compte"
                Label17.Text = "Projet"
                Label18.Text = "Donner"
                Label19.Text = "Crédit"
                Label2.Text = "Date du rapport"
                Label20.Text = "Article"
                Label22.Text = "Branche Compétence"
                Label23.Text = "Devise"
                Label24.Text = "Branche"
                Label25.Text = "Branche Adm"
                Label26.Text = "Montant total de la ligne"
                Label27.Text = "Proportion d'être divisé"
                Label28.Text = "BADGE"
                Label29.Text = "Reg. Précédent"
                Label3.Text = "Nr inscription"
                Label30.Text = "Uniquement le projet B.Items A---->Z"
                Label31.Text = "Effacer les filtres"
                Label4.Text = "Donner"
                Label5.Text = "Branche Compétence"
                Label6.Text = "Crédit"
                Label7.Text = "Date du rapport"
                Label8.Text = "Soldes"
                Label9.Text = "Budget"
            Case Else
                ' Italian is the default set, used whenever Id_LinguaClient matches none of the
                ' codes above.
                Frame2.Text = "Importo da ripartire tra i progetti"
                Frame3.Text = "Totali"
                frame5.Text = "Importo sul progetto"
                Label1.Text = "Data"
                Label10.Text = "Budget Item"
                Label11.Text = "Descrizione"
                Label12.Text = "Data"
                Label13.Text = "Importo"
                Label14.Text = "Visualizza: Digit B.Items"
                Label15.Text = "Progetto"
                Label16.Text = "Saldo Conto"
                Label17.Text = "Progetto"
                Label18.Text = "Dare"
                Label19.Text = "Avere"
                Label2.Text = "Data report"
                Label20.Text = "B-Item"
                Label21.Text = "Ripartizione ai Progetti"
                Label22.Text = "Sede Competenza"
                Label23.Text = "Valuta"
                Label24.Text = "Sede Amm."
                Label25.Text = "Sede Amministrativa"
                Label26.Text = "Importo totale della riga"
                Label27.Text = "Proporzione da ripartire"
                Label28.Text = "BADGE"
                Label29.Text = "Reg. Precedenti"
                Label3.Text = "Nr.Registrazione"
                Label30.Text = "Solo B.Items Progetto A---->Z"
                Label31.Text = "Elimina Filtri"
                Label4.Text = "Dare"
                Label5.Text = "Sede Competenza"
                Label6.Text = "Avere"
                Label7.Text = "Data report"
                Label8.Text = "Saldo"
                Label9.Text = "Budget"
        End Select

    End Sub
End Class
