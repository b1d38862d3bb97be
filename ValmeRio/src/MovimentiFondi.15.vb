' Loads the budget-line comparison grid of the funds form, exports whichever of the form's grids
' is selected to Excel, and sets the form's captions for the client language. AzzeraCBL builds its
' query in the shared VariabiliComuni.sql and records in PosL where the WHERE clause begins. It
' keeps the final text in StringaExportDataGridCBL, fills Elenco through the shared cs and
' Command01, formats DataGridCBL by column position and then calls Calcola_totaliCBL.
' EsportaInExcelCBL tests the same check boxes in the same order, three times over, to choose
' which grid to verify, size-check and copy, and then hands the pasted sheet to SalvaXls.
Imports System.Data.SqlClient

Partial Friend Class MovimentiFondi
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebinds DataGridCBL to a query restricted to account id 0 instead of a chosen account,
    ''' giving the grid its full column set, filter headers, widths and totals; the formatting below
    ''' addresses columns by index, so it depends on the SELECT list keeping its present order.
    ''' </summary>
    Private Sub AzzeraCBL()
        On Error Resume Next
        ' The second statement replaces the first, so an error while building, running or binding
        ' the query jumps to Errore, which shows the message and leaves the grid as it was at that
        ' point.
        On Error GoTo Errore

        VariabiliComuni.sql = "SELECT P.IDTransazione,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " P.DataReport,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " P.NumeroTransazione,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " C.contoreport,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " P.Description,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " P.Ref_Nr,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " P.IdValuta,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " V.Descrizione,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " P.ImportoDepositi,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " P.ImportoPrelievi,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " P.EuroDepositi,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " P.EuroPrelievi,"
        ' When the euro net is zero the rate is forced to 1 so the division never runs on zero;
        ' otherwise it is the currency net over the euro net, e.g. 1500 deposited in currency
        ' against 1000 euro gives 1500 / 1000 = 1.5.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " case when"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ( P.EuroDepositi- P.EuroPrelievi) =0 then"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " 1 else"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " (P.ImportoDepositi-P.ImportoPrelievi)/( P.EuroDepositi- P.EuroPrelievi)"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " end as tasso,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " P.IdProgettorendiconto,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " Progetti.TitoloBreve as Progetto,"
        ' Values 1 and -1 both count as ticked and anything else, including NULL, as not ticked,
        ' so the grid shows a check box rather than a number.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " CAST(CASE WHEN P.Spunta=1 or P.Spunta=-1 THEN 1 ELSE 0 END AS BIT) as Spunta, "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " P.IdSede,"
        ' The three ElencoSedi aliases resolve the city for IdSede, IdSedecompetenza and IdSedeAmm
        ' respectively, in that column order, all under the same column name.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " E.Città,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " EE.Città,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " EEE.Città,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " P.seziva, "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " P.DataTransazione"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " FROM ((PartitaDoppia AS P"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " LEFT JOIN Valute AS V ON P.IdValuta = V.Id)"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " LEFT JOIN Progetti  ON P.idprogettorendiconto = Progetti.ID)"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " LEFT JOIN ElencoSedi AS E ON P.IdSede = E.IdSede "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " LEFT JOIN ElencoSedi AS EE ON P.IdSedecompetenza = EE.IdSede "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " LEFT JOIN ElencoSedi AS EEE ON P.IdSedeAmm = EEE.IdSede "
        ' Unlike the LEFT JOINs above, this inner join drops any PartitaDoppia row whose IDConto
        ' has no match in conti.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " INNER JOIN  conti C ON P.IDConto = C.IdConto"
        ' PosL keeps the length of the SELECT and JOIN text, i.e. the position just before the
        ' WHERE clause is appended.
        PosL = Len(VariabiliComuni.sql)
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHERE "
        ' The account id is the literal 0 appended to the text, not a parameter.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " P.IDConto = " & 0
        ' Rows come in transaction date order, and within one date by transaction number.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " ORDER BY datatransazione, NumeroTransazione"

        ModuliUniversali.Apri_Cs()
        Elenco = New DataTable
        Command01 = cs.CreateCommand()
        Command01.CommandText = VariabiliComuni.sql
        ' The exact query text is kept in StringaExportDataGridCBL after it is assigned to the
        ' command.
        StringaExportDataGridCBL = Command01.CommandText
        Elenco.Clear()
        ' Load reads the whole result set into Elenco, creating its columns from the reader,
        ' before the command is disposed.
        Elenco.Load(Command01.ExecuteReader)
        Command01.Dispose()

        DataGridCBL.InitializeLifetimeService()
        ' Binding through a BindingSource rather than the table directly lets the auto-filter
        ' headers below filter the view without touching Elenco.
        Dim bsSource = New BindingSource(Elenco, Nothing)

        DataGridCBL.ReadOnly = False
        DataGridCBL.DataSource = bsSource
        If DataGridCBL.DataSource IsNot Nothing Then
            For Each col As DataGridViewColumn In DataGridCBL.Columns
                ' Each existing header cell is wrapped by an auto-filter header cell, which keeps
                ' the header it replaces.
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Next
        End If
        DataGridCBL.RowTemplate.Height = 19
        ModuliUniversali.Cs_close(cs, Command01)
        DataGridCBL.ReadOnly = True

        ' From here errors no longer reach Errore: a missing column index just skips that
        ' statement, so the remaining formatting and the totals still run.
        On Error Resume Next
        For i = 0 To DataGridCBL.Columns.Count - 1
            DataGridCBL.Columns(i).ReadOnly = True
        Next
        ' Index map: 0 IDTransazione, 1 DataReport, 2 NumeroTransazione, 3 contoreport, 4
        ' Description, 5 Ref_Nr, 6 IdValuta, 7 currency name, 8 to 11 currency and euro amounts,
        ' 12 tasso, 13 project id, 14 project title, 15 Spunta, 16 IdSede, 17 to 19 the three
        ' cities, 20 seziva, 21 DataTransazione.
        DataGridCBL.Columns(0).Visible = False
        DataGridCBL.Columns(1).Width = 100
        DataGridCBL.Columns(2).Width = 70
        DataGridCBL.Columns(4).Width = 250
        DataGridCBL.Columns(5).Visible = False
        DataGridCBL.Columns(6).Visible = False
        DataGridCBL.Columns(7).Width = 70
        DataGridCBL.Columns(8).Width = 120
        DataGridCBL.Columns(9).Width = 120
        DataGridCBL.Columns(10).Width = 120
        DataGridCBL.Columns(11).Width = 120
        DataGridCBL.Columns(8).HeaderText = "Dare in Valuta"
        DataGridCBL.Columns(9).HeaderText = "Avere in Valuta"
        DataGridCBL.Columns(10).HeaderText = "Dare in €"
        DataGridCBL.Columns(11).HeaderText = "Avere in €"
        DataGridCBL.Columns(12).HeaderText = "Tasso"
        DataGridCBL.Columns(13).Visible = False
        DataGridCBL.Columns(14).Width = 220
        DataGridCBL.Columns(15).Width = 70
        DataGridCBL.Columns(16).Visible = False
        DataGridCBL.Columns(17).Width = 150
        DataGridCBL.Columns(18).Width = 150
        DataGridCBL.Columns(19).Width = 150
        DataGridCBL.Columns(17).HeaderText = "Sede Reg."
        DataGridCBL.Columns(18).HeaderText = "Sede Comp."
        DataGridCBL.Columns(19).HeaderText = "Sede Amm."
        DataGridCBL.Columns(20).Visible = False
        ' This loop runs after the widths of 120 set above, so columns 8 to 11 end up 100 wide,
        ' right-aligned like the rate column.
        For i = 8 To 11
            DataGridCBL.Columns(i).Width = 100
            DataGridCBL.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        DataGridCBL.Columns(12).Width = 70
        DataGridCBL.Columns(12).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        ' Runs only after the grid is bound and formatted.
        Calcola_totaliCBL()
        Exit Sub

    ' Reached only from the part before the second On Error Resume Next.
    Errore:
        MsgBox(Err.Description)
    End Sub

    ''' <summary>
    ''' Copies one grid to the temporary ExpForm workbook in Excel, tidies the sheet and saves it
    ''' under the name BLines_Comparison.
    ''' </summary>
    Private Sub EsportaInExcelCBL()
        Dim tp As String 'stringa che conterrà nome file definitivo
        ' The grid is picked by the first ticked box in the order CheckCBL71 (DataGridCBL2),
        ' CheckCBL72 (DataGridCBL3), CheckCBL73 (DataGridCBL4), CheckBL74 (DataGridCBL4),
        ' otherwise DataGridCBL; the three chains below must keep that same order.
        On Error GoTo errore
        'nuova gestione
        If CheckCBL71.CheckState = System.Windows.Forms.CheckState.Checked Then
            If DataGridCBL2 Is Nothing Then
                MsgBox("Error - Datagrid is Nothing")
                Exit Sub
            End If
        Else
            If CheckCBL72.CheckState = System.Windows.Forms.CheckState.Checked Then
                If DataGridCBL3 Is Nothing Then
                    MsgBox("Error - Datagrid is Nothing")
                    Exit Sub
                End If
            Else
                If CheckCBL73.CheckState = System.Windows.Forms.CheckState.Checked Then
                    If DataGridCBL4 Is Nothing Then
                        MsgBox("Error - Datagrid is Nothing")
                        Exit Sub
                    End If

                Else
                    If CheckBL74.CheckState = System.Windows.Forms.CheckState.Checked Then
                        If DataGridCBL4 Is Nothing Then
                            MsgBox("Error - Datagrid is Nothing")
                            Exit Sub
                        End If


                    Else

                        If DataGridCBL Is Nothing Then
                            MsgBox("Error - Datagrid is Nothing")
                            Exit Sub
                        End If
                    End If
                End If
            End If
        End If

        ' Exports above 65000 rows stop here with a message asking the user to filter the grid
        ' first.
        If CheckCBL71.CheckState = System.Windows.Forms.CheckState.Checked Then
            If DataGridCBL2.RowCount > 65000 Then
                MsgBox("Rows exceed max allowed by excel, please apply some filters")
                Exit Sub
            End If
        Else
            If CheckCBL72.CheckState = System.Windows.Forms.CheckState.Checked Then
                If DataGridCBL3.RowCount > 65000 Then
                    MsgBox("Rows exceed max allowed by excel, please apply some filters")
                    Exit Sub
                End If
            Else
                If CheckCBL73.CheckState = System.Windows.Forms.CheckState.Checked Then
                    If DataGridCBL4.RowCount > 65000 Then
                        MsgBox("Rows exceed max allowed by excel, please apply some filters")
                        Exit Sub
                    End If
                Else
                    ' The If operator picks DataGridCBL4 when CheckBL74 is ticked and DataGridCBL
                    ' otherwise, matching the last two branches of the other chains.
                    If If(CheckBL74.CheckState = System.Windows.Forms.CheckState.Checked, DataGridCBL4, DataGridCBL).RowCount > 65000 Then
                        MsgBox("Rows exceed max allowed by excel, please apply some filters")
                        Exit Sub
                    End If
                End If
            End If
        End If


        ' GetExcel sets MyXl, and FocusSheet then sets the ExpForm sheet in xlSheet, which every
        ' step below writes to.
        GetExcel(VariabiliComuni.NomeFolderTemp + "\ExpForm.xlsx")                   'Si prova ad aprire il file excel. se è aperto legge il riferimento
        MyXl.Application.Visible = True                         'si rende visibile excel all'utente
        Call FocusSheet("ExpForm")                              'Si sceglie in quale sheet dovo lavorare

        'raccolto query e copiato nel file xls 
        If CheckCBL71.CheckState = System.Windows.Forms.CheckState.Checked Then
            ' Selecting every cell and putting the grid's clipboard content on the system
            ' clipboard replaces whatever the user had copied before.
            DataGridCBL2.SelectAll()
            Clipboard.SetDataObject(DataGridCBL2.GetClipboardContent())

        Else
            If CheckCBL72.CheckState = System.Windows.Forms.CheckState.Checked Then
                DataGridCBL3.SelectAll()
                Clipboard.SetDataObject(DataGridCBL3.GetClipboardContent())
            Else
                If CheckCBL73.CheckState = System.Windows.Forms.CheckState.Checked Then
                    DataGridCBL4.SelectAll()
                    Clipboard.SetDataObject(DataGridCBL4.GetClipboardContent())

                Else
                    If CheckBL74.CheckState = System.Windows.Forms.CheckState.Checked Then
                        DataGridCBL4.SelectAll()
                        Clipboard.SetDataObject(DataGridCBL4.GetClipboardContent())

                    Else
                        DataGridCBL.SelectAll()
                        Clipboard.SetDataObject(DataGridCBL.GetClipboardContent())
                    End If
                End If
            End If

        End If

        ' The clipboard content is pasted with its top-left cell at A1.
        xlSheet.Range("A1").Activate()
        xlSheet.Paste()


        xlSheet.Cells.Select()
        ' A fixed row height is set first, and the autofit calls that follow then resize rows and
        ' columns to the pasted content.
        xlSheet.Cells.RowHeight = 14.4

        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()

        xlSheet.Columns("A:A").Select()
        ' Column A is deleted and the remaining columns shift left, so the second pasted column
        ' starts in A.
        MyXl.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToLeft)



        ' SalvaXls receives only this base name, not a path or extension.
        tp = "BLines_Comparison"
        SalvaXls(tp)
        Exit Sub
    ' After the message the export stops, so a failed copy, paste or format step does not go on
    ' to the save.
    errore:
        MsgBox(Err.Description)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Sets captions of check boxes, buttons, labels and tab pages from Id_LinguaClient; only the
    ''' Text property changes.
    ''' </summary>
    Private Sub TraduciFormMovimentiFondi()

        ' A control that cannot take its text is skipped, and the remaining captions are still
        ' set.
        On Error Resume Next

        ' Codes EN, ES, PO and FR have their own texts; the tab page Standards keeps the same
        ' caption in every language.
        Select Case Id_LinguaClient

            Case "EN"                       ' INGLESE 

                CheckBL74.Text = "Balance"
                CheckCBL10.Text = "All Detailled"
                CommandCBL3.Text = "Curr at disposal"
                CommandCBL34.Text = "Manage Accounts Flags"
                CommandCBL4.Text = "Donor credit"
                CommandCBL6.Text = "Available Funds"
                CommandCBL8.Text = "Loans - Summary"
                CommandCBL9.Text = "Loans"
                Label1.Text = "Currency"
                Label11.Text = "Find String"
                Label13.Text = "Field"
                Label18.Text = "From Date"
                Label2.Text = "Until date"
                Label21.Text = "Compare Budget Lines"
                Label22.Text = "Except closing /opening records"
                Label3.Text = "Find Amount"
                Label4.Text = "Branch"
                Label5.Text = "Balances"
                Label9.Text = "Project"
                SSTabCBL_TabPage0.Text = "Curr /Financial"
                SSTabCBL_TabPage1.Text = "Economic Accounts/All"
                SSTabCBL_TabPage2.Text = "Filters"
                SSTabCBL_TabPage3.Text = "Standards"

            Case "ES"                       ' SPAGNOLO

                CheckBL74.Text = "Equilíbrio"
                CheckCBL10.Text = "Todos los detalles"
                CommandCBL3.Text = "Monedas disponibles"
                CommandCBL34.Text = "Administrar cuentas de Check"
                CommandCBL4.Text = "Crédito del Donante"
                CommandCBL6.Text = "Fondos Disponibles"
                CommandCBL8.Text = "Préstamos - Balance"
                CommandCBL9.Text = "Préstamos"
                Label1.Text = "Moneda"
                Label11.Text = "Búsqueda un valor"
                Label13.Text = "Rama Adm"
                Label18.Text = "Fecha desde"
                Label2.Text = "Hasta la fecha"
                Label21.Text = "Comparaciones Líneas Presupuestarias"
                Label22.Text = "Excepto registros de cierre/apertura"
                Label3.Text = "Buscar Monto"
                Label4.Text = "Rama"
                Label5.Text = "Saldos"
                Label9.Text = "Proyecto"
                SSTabCBL_TabPage0.Text = "Monedas/Financiera"
                SSTabCBL_TabPage1.Text = "Consolidado de gastos/ganancias"
                SSTabCBL_TabPage2.Text = "Filtros"
                SSTabCBL_TabPage3.Text = "Standards"

            Case "PO"                       ' PORTOGHESE

                CheckBL74.Text = "Balance"
                CheckCBL10.Text = "Todos os detalhes"
                CommandCBL3.Text = "Moedas disponíveis"
                CommandCBL34.Text = "Gestão de Contas Check"
                CommandCBL4.Text = "Crédito do Doador"
                CommandCBL6.Text = "Fundos Disponíveis"
                CommandCBL8.Text = "Préstamo - Balanços"
                CommandCBL9.Text = "Empréstimos"
                Label1.Text = "Moeda"
                Label11.Text = "Pesquisar"
                Label13.Text = "Filial debitado"
                Label18.Text = "Por Data"
                Label2.Text = "Até à data"
                Label21.Text = "Comparações Budget Lines"
                Label22.Text = "Exceto registros de fechamento/abertura"
                Label3.Text = "Pesquisa Montante"
                Label4.Text = "Filial"
                Label5.Text = "Saldos"
                Label9.Text = "Projeto"
                SSTabCBL_TabPage0.Text = "Moedas/Financeiro"
                SSTabCBL_TabPage1.Text = "Resultado Lucros/Perdas"
                SSTabCBL_TabPage2.Text = "Filtros"
                SSTabCBL_TabPage3.Text = "Standards"

            Case "FR"                       ' FRANCESE

                CheckBL74.Text = "Équilibre"
                CheckCBL10.Text = "Tous les détails"
                CommandCBL3.Text = "Devises disponibles"
                CommandCBL34.Text = "Gestion des comptes Check"
                CommandCBL4.Text = "Crédit Donateur"
                CommandCBL6.Text = "Fonds disponibles"
                CommandCBL8.Text = "Prêts - Sold"
                CommandCBL9.Text = "Prêt"
                Label1.Text = "Devise"
                Label11.Text = "Recherche Chaîne"
                Label13.Text = "Branche Adm"
                Label18.Text = "Par Date"
                Label2.Text = "Jusqu'à la date"
                Label21.Text = "Comparaisons lignes budgétaires"
                Label22.Text = "Sauf enregistrements de fermeture/ouverture"
                Label3.Text = "Recherche Montant"
                Label4.Text = "Branche"
                Label5.Text = "Soldes"
                Label9.Text = "Projet"
                SSTabCBL_TabPage0.Text = "Devises/Finance"
                SSTabCBL_TabPage1.Text = "Charges/Revenu - Tous"
                SSTabCBL_TabPage2.Text = "Filtres"
                SSTabCBL_TabPage3.Text = "Standards"

            ' Any other code, including an empty or unknown one, gets the Italian captions.
            Case Else                               ' ITALIANO

                CheckBL74.Text = "Saldi"
                CheckCBL10.Text = "Tutti i Dettagli"
                CommandCBL3.Text = "Valute disponibili"
                CommandCBL34.Text = "Gestione Conti Flags"
                CommandCBL4.Text = "Credito Donor"
                CommandCBL6.Text = "Fondi Disponibili"
                CommandCBL8.Text = "Prestiti - Riep"
                CommandCBL9.Text = "Prestiti"
                Label1.Text = "Valuta"
                Label11.Text = "Cerca Stringa"
                Label13.Text = "Sede Amm"
                Label18.Text = "Dalla Data"
                Label2.Text = "Sino alla data"
                Label21.Text = "Confronti Budget Lines"
                Label22.Text = "Escludi Scritture Ap/Chiusura"
                Label3.Text = "Cerca Importo"
                Label4.Text = "Sede"
                Label5.Text = "Saldi"
                Label9.Text = "Progetto"
                SSTabCBL_TabPage0.Text = "Valute / Finanziari"
                SSTabCBL_TabPage1.Text = "Economici / Tutti"
                SSTabCBL_TabPage2.Text = "Filtri"
                SSTabCBL_TabPage3.Text = "Standards"

        End Select

    End Sub
End Class
