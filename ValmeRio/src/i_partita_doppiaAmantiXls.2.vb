' Code-behind for a Windows Forms screen that lists double-entry transactions from the table named
' in NomeTabella. CaricaFiltri fills the account and contact combo boxes with only the entries
' that table references, and preselects the saved filter values. Ridimensiona builds one SELECT
' over that table with its joins, adds a bracketed clause for each filter whose check box and
' value are set, loads the rows into Righe and lays out DataGrid2 by column position.
' ControllaSpunta reads the Spunta value of the rows of one transaction. The methods pass their
' query text through the shared sql field, so each one must finish building and running its query
' before another starts.
Imports System.Data.SqlClient

Partial Friend Class I_partita_doppiaAmantiXls
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Status bar label declared WithEvents, so handlers for its events can be attached with
    ''' Handles clauses.
    ''' </summary>
    Private WithEvents ShowAllLabel As ToolStripStatusLabel

    ''' <summary>
    ''' Check box that turns the currency filter (C_valutaF on idvaluta) on or off in Ridimensiona.
    ''' </summary>
    Public WithEvents Check11 As Global.System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Rows from the last query run by Ridimensiona. Each run replaces it with a new DataTable,
    ''' which DataGrid2 then shows through a BindingSource.
    ''' </summary>
    Public Overridable Property Righe() As DataTable

    ''' <summary>
    ''' Fills DataCombo5 with accounts and DataCombo6 with contacts. Only entries referenced by
    ''' NomeTabella on either side of a transaction are listed. Saldo_BancaF runs first, before any
    ''' query text is built.
    ''' </summary>
    Private Sub CaricaFiltri()
        Saldo_BancaF()


        ' Keeps this condition in ApriDbSede.Stringa and appends it after the " and " below. It
        ' removes accounts whose contoreport ends in ".0" or ".00", for example "12.0" or "12.00",
        ' but keeps "12.01".
        ApriDbSede.Stringa = " not (contoreport Like '%.0')  " & " and not (contoreport Like '%.00')"

        sql = "select "
        sql = sql & vbCrLf & " CONTI.IdConto, "
        sql = sql & vbCrLf & " NomeConto + '  ' +  contoreport as nomeconto"
        sql = sql & vbCrLf & " from conti "
        ' An account qualifies if some row uses it either as the main account (idconto) or as the
        ' counter account (idcontocp). The two EXISTS tests are joined by OR inside one pair of
        ' parentheses so that the AND that follows applies to both.
        sql = sql & vbCrLf & " where (exists(select idconto from   " & NomeTabella & " where conti.idconto=" & NomeTabella & ".idconto) "
        sql = sql & vbCrLf & " or exists(select idconto from   " & NomeTabella & " where conti.idconto=" & NomeTabella & ".idcontocp)) "
        sql = sql & vbCrLf & " and "

        sql = sql & ApriDbSede.Stringa
        ' With a project filter set, the list is limited to accounts of that project plus those
        ' with idprogetto 10000001.
        If IsNt(C_ProgettoF) = False Then
            sql = sql & vbCrLf & " AND (conti.idprogetto = " & C_ProgettoF & " or conti.idprogetto = 10000001)"
        End If

        ' GROUP BY on the id and the display text gives one combo entry per account. The display
        ' text is the name, two spaces, then contoreport.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " CONTI.IdConto, "
        sql = sql & vbCrLf & " NomeConto + '  ' +  contoreport"
        ' The combo shows the nomeconto alias and uses idconto as its value.
        CaricaValoriControlli.CaricaCB(DataCombo5, sql, "nomeconto", "idconto")
        '''''''''''''''CARICA COMBO CONTATTI''''''''''''''''''
        sql = "select "
        sql = sql & vbCrLf & " Contatti.IdContatto, "
        sql = sql & vbCrLf & " NomeSocietà+' ' + contatti.Badge as Nomesocietà"
        sql = sql & vbCrLf & " from contatti "
        ' A contact qualifies if it appears as the main contact or as the counterpart contact of
        ' any row. The list is sorted by the name-plus-badge text shown in the combo.
        sql = sql & vbCrLf & " where exists (select idcontattocp from   " & NomeTabella & " where contatti.idcontatto=" & NomeTabella & ".idcontattoCP )"
        sql = sql & vbCrLf & " or exists (select idcontatto from   " & NomeTabella & " where contatti.idcontatto=" & NomeTabella & ".idcontatto )"
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " Contatti.IdContatto, "
        sql = sql & vbCrLf & " NomeSocietà+' ' + contatti.Badge"
        sql = sql & vbCrLf & " Order BY "
        sql = sql & vbCrLf & " NomeSocietà+' ' + contatti.Badge"
        CaricaValoriControlli.CaricaCB(DataCombo6, sql, "nomesocietà", "idcontatto")
        '        ''''''''''''''CARICA FILTRI DA PARAMETRI DB
        If IsNt(C_ContoF) = False Then
            ' Shows the saved account filter by putting its display text into the combo. The text
            ' is built from the same expression used for the combo rows, so it matches one of the
            ' listed entries.
            DataCombo5.Text = CaricaValoriControlli.CaricaValore("conti", "NomeConto + '  ' +  contoreport", "idconto", C_ContoF)
        End If
        If IsNt(C_ContattoF) = False Then
            DataCombo6.Text = CaricaValoriControlli.CaricaValore("contatti", "NomeSocietà+' ' + Badge", "idcontatto", C_ContattoF)
        End If
    End Sub

    ''' <summary>
    ''' Opens the rows of transaction N_transizione at site Sede_Passaggio with a keyset cursor and
    ''' pessimistic lock. It walks them, checking the Spunta value on rows whose account is C_Conto
    ''' or C_contoCp.
    ''' </summary>
    Private Sub ControllaSpunta()
        On Error Resume Next
        Dim TabellaIN As New ADODB.Recordset


        sql = "select * from partitadoppia where numerotransazione = " & N_transizione & " and idsede = " & Sede_Passaggio
        With TabellaIN
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' On Error Resume Next hides the failure of Open, so Err.Number is tested here. That
            ' keeps the loop from running on a recordset that never opened.
            If Err.Number <> 0 Then Exit Sub
            Do While Not .EOF
                If .Fields("idconto").Value = C_Conto Then
                    If Not IsNt(.Fields("Spunta").Value) Then
                    End If
                End If
                If .Fields("idconto").Value = C_contoCp Then
                    If Not IsNt(.Fields("Spunta").Value) Then
                    End If
                End If
                .MoveNext()
            Loop
            .Close()
        End With
        TabellaIN = Nothing
    End Sub
    ''' <summary>
    ''' Builds and runs the filtered transaction query, binds the result to DataGrid2, then sizes
    ''' and labels the columns. The column order in the SELECT list fixes the indexes used below: 0
    ''' IDTransazione, 5 account, 6 contact, 8 currency, 9–12 amounts, 13 project, 14 counter
    ''' account, 15 counter contact, 16 Ref_Nr, and the last two the badge columns.
    ''' </summary>
    Private Sub Ridimensiona()
        ' The form width is recorded only on the first call. Later calls measure how much wider
        ' the grid has become against this starting value.
        If IsNt(largoInizio) Then
            largoInizio = Width
        End If

        sql = "select"
        sql = sql & vbCrLf & "  IDTransazione, "
        sql = sql & vbCrLf & "  NumeroTransazione, "
        sql = sql & NomeTabella & ".IdSede, "
        sql = sql & vbCrLf & "  Spunta, "
        sql = sql & vbCrLf & "  DataTransazione, "
        sql = sql & vbCrLf & " conti.nomeconto, "
        sql = sql & vbCrLf & " contatti.nomesocietà, "
        sql = sql & NomeTabella & ".Description, "
        sql = sql & vbCrLf & " valute.descrizione, "
        sql = sql & vbCrLf & "  ImportoDepositi, "
        sql = sql & vbCrLf & "  ImportoPrelievi, "
        sql = sql & vbCrLf & "  EuroDepositi, "
        sql = sql & vbCrLf & "  EuroPrelievi, "
        sql = sql & vbCrLf & " progetti.titolobreve, "
        sql = sql & vbCrLf & " conti1.nomeconto, "
        sql = sql & vbCrLf & " contatti1.nomesocietà, "
        sql = sql & vbCrLf & "  Ref_Nr, "
        sql = sql & vbCrLf & "  Correzione, "
        sql = sql & vbCrLf & "  NumeroFatturaAcquisto, "
        sql = sql & vbCrLf & "  DataFattura, "
        sql = sql & vbCrLf & "  DataReport, "
        sql = sql & vbCrLf & "  idprogettorendiconto, "
        sql = sql & NomeTabella & ".IDConto, "
        sql = sql & NomeTabella & ".IDContoCp, "
        sql = sql & NomeTabella & ".IDContatto, "
        sql = sql & NomeTabella & ".IDContattoCp, "
        sql = sql & NomeTabella & ".IdValuta, "
        sql = sql & NomeTabella & ".IdProgetto, "
        sql = sql & NomeTabella & ".IdSedeCompetenza,"
        sql = sql & NomeTabella & ".IdSedeAmm,"
        sql = sql & NomeTabella & ".ref_nr,"
        sql = sql & NomeTabella & ".Idprogettoadmin,"
        sql = sql & NomeTabella & ".badge,"
        sql = sql & NomeTabella & ".badgeCP"
        sql = sql & vbCrLf & " from " & NomeTabella
        ' Inner joins drop any row without a matching currency, report project, account or counter
        ' account. Left joins keep rows without a contact or counter contact, whose names then
        ' come back null.
        sql = sql & vbCrLf & " inner join valute on valute.id = " & NomeTabella & ".idvaluta"
        sql = sql & vbCrLf & " inner join progetti on progetti.id = " & NomeTabella & ".idprogettorendiconto"
        sql = sql & vbCrLf & " inner join conti on conti.idconto = " & NomeTabella & ".idconto"
        sql = sql & vbCrLf & " inner join conti as conti1 on conti1.idconto = " & NomeTabella & ".idcontocp"
        sql = sql & vbCrLf & " left join contatti on contatti.idcontatto = " & NomeTabella & ".idcontatto"
        sql = sql & vbCrLf & " left join contatti as contatti1 on contatti1.idcontatto = " & NomeTabella & ".idcontattocp"

        '''''''''''''''''''''''PROGETTO''''''''''''''''''
        If IsNt(Check1.CheckState) = False Then
            If IsNt(C_ProgettoF) = False Then
                Dim P As Integer
                ' Searches for "where" from position 100 onward. The first active filter opens the
                ' WHERE clause and each later one is joined with AND. Each filter sits in its own
                ' parentheses so that its internal ORs do not spread across the AND chain. For
                ' example, project 5 plus contact 7 gives "where (T.IDprogettorendiconto= 5) and
                ' (T.IdContattoCP= 7 OR T.IdContatto= 7 )".
                P = InStr(100, LCase(sql), "where")
                If P <> 0 Then
                    sql = sql & vbCrLf & " and" & " (" 'sql_insert for the next row
                Else
                    sql = sql & vbCrLf & "  where" & " (" 'sql_insert for the next row
                End If
                sql = sql & NomeTabella & ".IDprogettorendiconto=" & " " & C_ProgettoF 'sql_insert for the next row
                sql = sql & vbCrLf & ")"
            End If
        End If
        '''''''''''''''''''''''DATA''''''''''''''''''
        If IsNt(Check2.CheckState) = False Then
            ' With both dates the clause is BETWEEN the two. With only a start date it is >
            ' MaggioreStringaData(start). With only an end date it is < MaggioreStringaData(end).
            If IsNt(StartDate) = False And IsNt(EndDate) = False Then

                Dim P As Integer
                P = InStr(100, LCase(sql), "where")
                If P <> 0 Then
                    sql = sql & vbCrLf & " and" & " (" 'sql_insert for the next row
                Else
                    sql = sql & vbCrLf & "  where" & " (" 'sql_insert for the next row
                End If
                sql = sql & NomeTabella & ".datatransazione between  " & StringaData(CDate(StartDate.Text)) & " and " & StringaData(CDate(EndDate.Text)) 'sql_insert for the next row

                sql = sql & vbCrLf & ")"
            Else
                If IsNt(StartDate) = False Then
                    Dim P As Integer
                    P = InStr(100, LCase(sql), "where")
                    If P <> 0 Then
                        sql = sql & vbCrLf & " and" & " (" 'sql_insert for the next row
                    Else
                        sql = sql & vbCrLf & "  where" & " (" 'sql_insert for the next row
                    End If
                    sql = sql & NomeTabella & ".datatransazione" & " >  " & MaggioreStringaData(CDate(StartDate.Text)) 'sql_insert for the next row
                    sql = sql & vbCrLf & ")"
                Else
                    If IsNt(EndDate) = False Then
                        Dim P As Integer
                        P = InStr(100, LCase(sql), "where")
                        If P <> 0 Then
                            sql = sql & vbCrLf & " and" & " (" 'sql_insert for the next row
                        Else
                            sql = sql & vbCrLf & "  where" & " (" 'sql_insert for the next row
                        End If
                        sql = sql & NomeTabella & ".datatransazione" & " <  " & MaggioreStringaData(CDate(EndDate.Text)) 'sql_insert for the next row
                        sql = sql & vbCrLf & ")"

                    End If
                End If

            End If
        End If
        '''''''''''''''''''''SEDECOMPETENZA''''''''''''''''''''
        If IsNt(Check3.CheckState) = False Then
            ' This filter, the IDsede filter under Check10 and the IDsedeamm filter under Check4
            ' all compare against the same value, C_SedeAmmF.
            If IsNt(C_SedeAmmF) = False Then
                Dim P As Integer
                P = InStr(100, LCase(sql), "where")
                If P <> 0 Then
                    sql = sql & vbCrLf & " and" & " (" 'sql_insert for the next row
                Else
                    sql = sql & vbCrLf & "  where" & " (" 'sql_insert for the next row
                End If
                sql = sql & NomeTabella & ".IDsedecompetenza=" & " " & C_SedeAmmF 'sql_insert for the next row
                sql = sql & vbCrLf & ")"
            End If
        End If
        If IsNt(Check10.CheckState) = False Then
            If IsNt(C_SedeAmmF) = False Then
                Dim P As Integer
                ' This search starts at position 1, while the other filter blocks start at 100.
                P = InStr(1, LCase(sql), "where")
                If P <> 0 Then
                    sql = sql & vbCrLf & " and" & " (" 'sql_insert for the next row
                Else
                    sql = sql & vbCrLf & "  where" & " (" 'sql_insert for the next row
                End If
                sql = sql & NomeTabella & ".IDsede=" & " " & C_SedeAmmF 'sql_insert for the next row
                sql = sql & vbCrLf & ")"
            End If
        End If
        If IsNt(Check4.CheckState) = False Then
            If IsNt(C_SedeAmmF) = False Then
                Dim P As Integer
                P = InStr(100, LCase(sql), "where")
                If P <> 0 Then
                    sql = sql & vbCrLf & " and" & " (" 'sql_insert for the next row
                Else
                    sql = sql & vbCrLf & "  where" & " (" 'sql_insert for the next row
                End If
                If IsNt(C_SedeAmmF) = False Then
                    sql = sql & NomeTabella & ".IDsedeamm=" & " " & C_SedeAmmF 'sql_insert for the next row
                End If
                sql = sql & vbCrLf & ")"
            End If
        End If
        '''''''''''''''''''''''''CONTATTO/CONTATTOCP'''''''''''''''''''''''''
        If IsNt(Check5.CheckState) = False Then
            If IsNt(C_ContattoF) = False Then
                Dim P As Integer
                P = InStr(100, LCase(sql), "where")
                If P <> 0 Then
                    sql = sql & vbCrLf & " and" & " (" 'sql_insert for the next row
                Else
                    sql = sql & vbCrLf & "  where" & " (" 'sql_insert for the next row
                End If
                ' Matches the contact on either side of the transaction.
                sql = sql & NomeTabella & ".IdContattoCP=" & " " & C_ContattoF & " OR "
                sql = sql & NomeTabella & ".IdContatto=" & " " & C_ContattoF 'sql_insert for the next row
                sql = sql & vbCrLf & " )"
            End If
        End If
        '''''''''''''''''''''''''''''''''''''''''''''''''''
        If IsNt(Check7.CheckState) = False Then
            If IsNt(C_ContoF) = False Then
                Dim P As Integer
                P = InStr(100, LCase(sql), "where")
                If P <> 0 Then
                    sql = sql & vbCrLf & " and" & " (" 'sql_insert for the next row
                Else
                    sql = sql & vbCrLf & "  where" & " (" 'sql_insert for the next row
                End If
                ' Matches the account whether it is the main account or the counter account.
                sql = sql & NomeTabella & ".IdContoCP=" & " " & C_ContoF & " OR "
                sql = sql & NomeTabella & ".IdConto=" & " " & C_ContoF 'sql_insert for the next row
                sql = sql & vbCrLf & " )"
            End If
        End If

        '''''''''''''''''''''''''''''''''''''''''''''''
        If IsNt(Check8.CheckState) = False Then
            If IsNt(DescriptionF) = False Then
                Dim P As Integer
                P = InStr(100, LCase(sql), "where")
                If P <> 0 Then
                    sql = sql & vbCrLf & " and" & " (" 'sql_insert for the next row
                Else
                    sql = sql & vbCrLf & "  where" & " (" 'sql_insert for the next row
                End If
                ' Doubles each single quote so the typed text stays inside the SQL string literal.
                ' For example, O'Neil becomes O''Neil.
                Dim TestoF As String = Replace(DescriptionF.Text, "'", "''")
                ' A row matches when the text appears anywhere in its description or in ref_nr.
                sql = sql & NomeTabella & ".description" & " like " & "'%" & TestoF & "%'" & " or ref_nr like " & "'%" & TestoF & "%' or " 'sql_insert for the next row
                sql = sql & NomeTabella & ".description" & " like " & "'%" & TestoF & "%' or ref_nr like " & "'%" & TestoF & "%'  " 'sql_insert for the next row
                sql = sql & vbCrLf & ")"
            End If
        End If
        '''''''''''''''''''''''''''''''''''''''''''''''
        If IsNt(Check11.CheckState) = False Then
            If IsNt(C_valutaF) = False Then
                Dim P As Integer
                P = InStr(100, LCase(sql), "where")
                If P <> 0 Then
                    sql = sql & vbCrLf & " and" & " (" 'sql_insert for the next row
                Else
                    sql = sql & vbCrLf & "  where" & " (" 'sql_insert for the next row
                End If
                sql = sql & NomeTabella & ".idvaluta" & " = " & C_valutaF 'sql_insert for the next row
                sql = sql & vbCrLf & ")"
            End If
        End If

        '''''''''''''''IMPORTO FILTRO'''''''''''''''''
        If IsNt(Check9.CheckState) = False Then
            If IsNt(ImportoF) = False Then
                Dim P As Integer
                P = InStr(100, LCase(sql), "where")
                If P <> 0 Then
                    sql = sql & vbCrLf & " and" & " (" 'sql_insert for the next row
                Else
                    sql = sql & vbCrLf & "  where" & " (" 'sql_insert for the next row
                End If
                Dim N As Integer
                ' Converts the typed amount to hundredths: 12.34 gives N = 1234. Assigning to the
                ' Integer N rounds the result. Each amount column is multiplied by 100 and
                ' compared with N, so a value of 12.34 in any of the four amount columns matches.
                N = CDbl(ImportoF.Text) * 100 'sql_insert for the next row
                sql = sql & NomeTabella & ".eurodepositi" & " *100 = " & N & " or " 'sql_insert for the next row
                sql = sql & NomeTabella & ".europrelievi" & " * 100=" & N & " or "
                sql = sql & NomeTabella & ".importodepositi" & "*100 = " & N & " or "
                sql = sql & NomeTabella & ".importoprelievi" & " *100 = " & N & "  "
                sql = sql & vbCrLf & ")"
            End If
        End If

        ' Sorting by transaction number and then site keeps the rows of one transaction together.
        sql = sql & vbCrLf & " order by numerotransazione, " & NomeTabella & ".idsede"


        Apri_Cs()
        Righe = New DataTable

        Command01 = cs.CreateCommand
        Command01.CommandText = sql
        ' Keeps the exact query text that was run in StringaExportDataGrid2.
        StringaExportDataGrid2 = Command01.CommandText
        Righe.Clear()
        ' Load reads every row of the result into Righe before the command is disposed on the next
        ' line.
        Righe.Load(Command01.ExecuteReader())
        Command01.Dispose()

        DataGrid2.InitializeLifetimeService()
        Dim BS1 As New BindingSource(Righe, Nothing)
        ' The grid is made editable while it is bound and its headers are set up, then made
        ' read-only again once the layout is done.
        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = BS1
        If Not DataGrid2.DataSource Is Nothing Then
            For Each dgvColumn As DataGridViewColumn In DataGrid2.Columns
                ' Replaces each header cell with a DataGridViewAutoFilterColumnHeaderCell built
                ' from the existing header.
                dgvColumn.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(dgvColumn.HeaderCell)
                dgvColumn.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next




        End If

        DataGrid2.AutoResizeColumns()
        DataGrid2.AutoResizeRows()
        DataGrid2.Refresh()

        DataGrid2.ReadOnly = True

        For i = 0 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).ReadOnly = True
        Next
        DataGrid2.Columns(0).Visible = False
        DataGrid2.Columns(1).Width = 85
        DataGrid2.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        DataGrid2.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGrid2.Columns(2).Width = 45

        DataGrid2.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGrid2.Columns(3).Width = 45
        DataGrid2.Columns(4).Width = 85

        DataGrid2.Columns(5).Width = 180
        DataGrid2.Columns(5).HeaderText = "Conto"

        DataGrid2.Columns(6).Width = 140
        DataGrid2.Columns(6).HeaderText = "Anagrafica"
        DataGrid2.Columns(7).Width = 180

        DataGrid2.Columns(8).Width = 55
        DataGrid2.Columns(8).HeaderText = "Valuta"

        DataGrid2.Columns(9).Width = 88
        DataGrid2.Columns(10).Width = 88
        DataGrid2.Columns(11).Width = 88
        DataGrid2.Columns(12).Width = 88
        DataGrid2.Columns(13).Visible = True
        DataGrid2.Columns(13).Width = 160
        DataGrid2.Columns(13).HeaderText = "   Progetto"
        DataGrid2.Columns(14).HeaderText = "C/Partita"
        DataGrid2.Columns(15).Width = 120
        DataGrid2.Columns(15).HeaderText = "Anagrafica"
        ' Hides the columns from index 17 up to, but not including, the last two. With the 34
        ' selected columns that is indexes 17–31, leaving the two badge columns visible.
        For i = 17 To DataGrid2.Columns.Count - 3 'altrimenti nella prima interrogazione(e.dereplizzi
            DataGrid2.Columns(i).Visible = False
        Next

        DataGrid2.Columns(DataGrid2.Columns.Count - 1).Width = 85
        DataGrid2.Columns(DataGrid2.Columns.Count - 2).Width = 85

        For i = 9 To 12
            ' The four amount columns use thousands separators and two decimals, and are
            ' right-aligned.
            DataGrid2.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid2.Columns(i).Width = 88
            DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        DataGrid2.Columns(9).HeaderText = "   +"
        DataGrid2.Columns(10).HeaderText = "   -"
        DataGrid2.Columns(11).HeaderText = "  + €"
        DataGrid2.Columns(12).HeaderText = "   - €"
        ' largo is the current grid width minus the form width recorded on the first call. It is
        ' taken before the grid is resized to Width - 9.
        largo = (DataGrid2.Width)
        largo = largo - largoInizio
        DataGrid2.Width = Width - 9
        Label21.Width = Width + 190
        DataGrid2.Columns(5).Width = 180
        ' The account, description, project and counter account columns each take column 6's width
        ' plus a quarter of largo. For example, a grid width of 1200 and largoInizio of 1000 give
        ' largo = 200, so each of these columns becomes 140 + 50 = 190.
        DataGrid2.Columns(5).Width = DataGrid2.Columns(6).Width + (largo / 4)
        DataGrid2.Columns(7).Width = DataGrid2.Columns(6).Width + (largo / 4)
        DataGrid2.Columns(13).Width = DataGrid2.Columns(6).Width + (largo / 4)
        DataGrid2.Columns(14).Width = DataGrid2.Columns(6).Width + (largo / 4)

        TraduciFormDataGrid_i_partita_doppiaAmantiXls()

        ' pos is applied only when it is a valid row index for the reloaded rows.
        If pos < DataGrid2.Rows.Count Then
            ' Scrolls back to the saved row position, then removes the selection from that row.
            DataGrid2.FirstDisplayedScrollingRowIndex = pos
            DataGrid2.Rows(DataGrid2.FirstDisplayedScrollingRowIndex).Selected = False
        End If

        ' Clears the selection on the first row as well, so no row is highlighted after the
        ' reload.
        If DataGrid2.Rows.Count > 0 Then DataGrid2.Rows(0).Selected = False

    End Sub

End Class
