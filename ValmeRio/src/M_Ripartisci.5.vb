' Loads the rows of a per-workstation temporary ledger table into a grid and handles the original
' transaction whose amount is being split across projects. VisualizzaOrigine reads that
' transaction from PartitaDoppia, summing its net euro amount and setting C_ValutaOrigine and
' C_Valuta. Ridimensiona then uses C_ValutaOrigine to pick the euro or the original-currency
' amount columns before it fills and formats DataGrid1. Visualizza copies the grid's current row
' into the edit controls, and Prepara_inserimento clears that state for a new entry. All of them
' share form- or module-level variables such as N_riga, C_Conto and C_Progetto, which makes the
' order of calls significant.
Imports System.Data.SqlClient

Partial Friend Class M_Ripartisci
    Inherits System.Windows.Forms.Form

	
	''' <summary>
	''' Builds the SELECT, binds the result to DataGrid1 through a BindingSource and formats the
	''' columns by position. It then restores the scroll position, translates the headers and
	''' recomputes the balance. On Error Resume Next makes any failing statement fall through
	''' silently to the next one.
	''' </summary>
	Private Sub Ridimensiona()

        On Error Resume Next

        ' With C_ValutaOrigine equal to 1001, the grid shows euroDepositi and euroPrelievi and the
        ' title carries €. With any other value it shows ImportoDepositi and ImportoPrelievi; both
        ' branches keep the same column order.
        If C_ValutaOrigine = 1001 Then

            Label21.Text = "Ripartizione spese tra i progetti  -  €"

            ' The table name is TempLgg followed by ApriDbSede.NomePc, so each workstation reads
            ' its own table. The column order fixes the indexes used below: 0 IDTransazione, 1
            ' budgetitem, 2 account name plus report code, 3 numerotransazione, 4 idsede, 5
            ' Description, 6 Ref_Nr, 7 deposits, 8 withdrawals, 9 DataReport, 10 Datatransazione,
            ' 11 titolobreve.
            Stringa_sql = "SELECT TempLgg" & ApriDbSede.NomePc & ".IDTransazione"
            Stringa_sql = Stringa_sql & System.Convert.ToChar(13) & Microsoft.VisualBasic.Constants.vbLf & ", gruppicoge.Dettagli as budgetitem"
            ' This expression has no alias, so its grid header is assigned later by index rather
            ' than from a column name.
            Stringa_sql = Stringa_sql & System.Convert.ToChar(13) & Microsoft.VisualBasic.Constants.vbLf & ", conti.NomeConto  +' ' +  Conti.Contoreport "
            Stringa_sql = Stringa_sql & System.Convert.ToChar(13) & Microsoft.VisualBasic.Constants.vbLf & ", TempLgg" & ApriDbSede.NomePc & ".numerotransazione "
            Stringa_sql = Stringa_sql & System.Convert.ToChar(13) & Microsoft.VisualBasic.Constants.vbLf & ", TempLgg" & ApriDbSede.NomePc & ".idsede "
            Stringa_sql = Stringa_sql & System.Convert.ToChar(13) & Microsoft.VisualBasic.Constants.vbLf & ", TempLgg" & ApriDbSede.NomePc & ".Description"
            Stringa_sql = Stringa_sql & System.Convert.ToChar(13) & Microsoft.VisualBasic.Constants.vbLf & ", TempLgg" & ApriDbSede.NomePc & ".Ref_Nr"
            Stringa_sql = Stringa_sql & System.Convert.ToChar(13) & Microsoft.VisualBasic.Constants.vbLf & ", TempLgg" & ApriDbSede.NomePc & ".euroDepositi"
            Stringa_sql = Stringa_sql & System.Convert.ToChar(13) & Microsoft.VisualBasic.Constants.vbLf & ", TempLgg" & ApriDbSede.NomePc & ".euroPrelievi"
            Stringa_sql = Stringa_sql & System.Convert.ToChar(13) & Microsoft.VisualBasic.Constants.vbLf & ", TempLgg" & ApriDbSede.NomePc & ".DataReport"
            Stringa_sql = Stringa_sql & System.Convert.ToChar(13) & Microsoft.VisualBasic.Constants.vbLf & ", TempLgg" & ApriDbSede.NomePc & ".Datatransazione"
            Stringa_sql = Stringa_sql & System.Convert.ToChar(13) & Microsoft.VisualBasic.Constants.vbLf & ", Progetti.titolobreve"

            ' The LEFT JOINs keep every temporary row even when no account, project or budget
            ' group matches; those columns then come back NULL.
            Stringa_sql = Stringa_sql & System.Convert.ToChar(13) & Microsoft.VisualBasic.Constants.vbLf & " FROM TempLgg" & ApriDbSede.NomePc & " "
            Stringa_sql = Stringa_sql & System.Convert.ToChar(13) & Microsoft.VisualBasic.Constants.vbLf & " LEFT JOIN Conti ON TempLgg" & ApriDbSede.NomePc & ".IDConto = Conti.IdConto"
            Stringa_sql = Stringa_sql & System.Convert.ToChar(13) & Microsoft.VisualBasic.Constants.vbLf & " LEFT JOIN Progetti ON progetti.id = Conti.IdProgetto"
            Stringa_sql = Stringa_sql & System.Convert.ToChar(13) & Microsoft.VisualBasic.Constants.vbLf & " LEFT JOIN gruppicoge ON TempLgg" & ApriDbSede.NomePc & ".idGruppo = gruppicoge.IDGruppo"

        Else

            Label21.Text = "Ripartizione spese tra i progetti  - Valute diverse da €"

            Stringa_sql = "SELECT TempLgg" & ApriDbSede.NomePc & ".IDTransazione"
            Stringa_sql = Stringa_sql & System.Convert.ToChar(13) & Microsoft.VisualBasic.Constants.vbLf & ", gruppicoge.Dettagli as budgetitem"
            Stringa_sql = Stringa_sql & System.Convert.ToChar(13) & Microsoft.VisualBasic.Constants.vbLf & ", conti.NomeConto  +' ' +  Conti.Contoreport "
            Stringa_sql = Stringa_sql & System.Convert.ToChar(13) & Microsoft.VisualBasic.Constants.vbLf & ", TempLgg" & ApriDbSede.NomePc & ".numerotransazione "
            Stringa_sql = Stringa_sql & System.Convert.ToChar(13) & Microsoft.VisualBasic.Constants.vbLf & ", TempLgg" & ApriDbSede.NomePc & ".idsede "
            Stringa_sql = Stringa_sql & System.Convert.ToChar(13) & Microsoft.VisualBasic.Constants.vbLf & ", TempLgg" & ApriDbSede.NomePc & ".Description"
            Stringa_sql = Stringa_sql & System.Convert.ToChar(13) & Microsoft.VisualBasic.Constants.vbLf & ", TempLgg" & ApriDbSede.NomePc & ".Ref_Nr"
            Stringa_sql = Stringa_sql & System.Convert.ToChar(13) & Microsoft.VisualBasic.Constants.vbLf & ", TempLgg" & ApriDbSede.NomePc & ".ImportoDepositi"
            Stringa_sql = Stringa_sql & System.Convert.ToChar(13) & Microsoft.VisualBasic.Constants.vbLf & ", TempLgg" & ApriDbSede.NomePc & ".ImportoPrelievi"
            Stringa_sql = Stringa_sql & System.Convert.ToChar(13) & Microsoft.VisualBasic.Constants.vbLf & ", TempLgg" & ApriDbSede.NomePc & ".DataReport"
            Stringa_sql = Stringa_sql & System.Convert.ToChar(13) & Microsoft.VisualBasic.Constants.vbLf & ", TempLgg" & ApriDbSede.NomePc & ".Datatransazione"
            Stringa_sql = Stringa_sql & System.Convert.ToChar(13) & Microsoft.VisualBasic.Constants.vbLf & ", Progetti.titolobreve"

            Stringa_sql = Stringa_sql & System.Convert.ToChar(13) & Microsoft.VisualBasic.Constants.vbLf & " FROM "
            Stringa_sql = Stringa_sql & System.Convert.ToChar(13) & Microsoft.VisualBasic.Constants.vbLf & " templgg" & ApriDbSede.NomePc
            Stringa_sql = Stringa_sql & System.Convert.ToChar(13) & Microsoft.VisualBasic.Constants.vbLf & " LEFT JOIN Conti ON TempLgg" & ApriDbSede.NomePc & ".IDConto = Conti.IdConto"
            Stringa_sql = Stringa_sql & System.Convert.ToChar(13) & Microsoft.VisualBasic.Constants.vbLf & " LEFT JOIN Progetti ON progetti.id = Conti.IdProgetto"
            Stringa_sql = Stringa_sql & System.Convert.ToChar(13) & Microsoft.VisualBasic.Constants.vbLf & " LEFT JOIN gruppicoge ON TempLgg" & ApriDbSede.NomePc & ".idGruppo = gruppicoge.IDGruppo"

        End If

        ' cs is used straight after this call and is released with Cs_close once the data has been
        ' copied into x1.
        Apri_Cs()

        Dim x1 As System.Data.DataTable = New System.Data.DataTable
        Command01 = cs.CreateCommand()
        Command01.CommandText = Stringa_sql
        ' The exact query text is kept in StringaExportDataGrid1 alongside the grid it fills.
        StringaExportDataGrid1 = Command01.CommandText
        x1.Clear()
        ' DataTable.Load copies every row into x1, so the grid no longer needs the connection
        ' after this point.
        x1.Load(Command01.ExecuteReader)
        Command01.Dispose()
        DataGrid1.InitializeLifetimeService()

        ' Passing Nothing as DataMember binds the DataTable itself rather than a child list.
        Dim dataBind As Windows.Forms.BindingSource = New BindingSource(x1, Nothing)

        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = dataBind


        If DataGrid1.DataSource IsNot Nothing Then

            ' Each header cell is wrapped in an auto-filter header cell that keeps the original
            ' one, and each column gets a 10.2-pixel font.
            For Each cl As DataGridViewColumn In DataGrid1.Columns

                ' Setup a filter button on the column header cell.
                cl.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(cl.HeaderCell)
                cl.DefaultCellStyle.Font = New Drawing.Font("Microsoft Sans Serif", 10.2!, Drawing.GraphicsUnit.Pixel)

            Next

        End If

        DataGrid1.RowTemplate.Height = 19

        Cs_close(cs, Command01)

        DataGrid1.ReadOnly = True

        ' From here on, setting a column that does not exist is ignored, so a shorter result set
        ' leaves the remaining settings unapplied without raising an error.
        On Error Resume Next

        DataGrid1.Columns.Item(0).Visible = False

        DataGrid1.Columns.Item(1).HeaderText = "Conto"
        DataGrid1.Columns.Item(1).Visible = False

        DataGrid1.Columns.Item(2).HeaderText = "Budget Item"

        DataGrid1.Columns.Item(2).Width = 300

        DataGrid1.Columns.Item(3).HeaderText = "Nr.Reg."
        DataGrid1.Columns.Item(3).Width = 80

        DataGrid1.Columns.Item(4).HeaderText = "Ref_Nr"
        DataGrid1.Columns.Item(4).Visible = False

        DataGrid1.Columns.Item(5).Width = 250

        DataGrid1.Columns.Item(6).Width = 60

        ' Indexes 7 and 8 hold deposits and withdrawals in both query branches, shown as DARE and
        ' AVERE.
        DataGrid1.Columns.Item(7).HeaderText = "DARE"
        DataGrid1.Columns.Item(8).HeaderText = "AVERE"

        DataGrid1.Columns.Item(9).Width = 90
        DataGrid1.Columns.Item(10).Width = 90

        ' The "#,##0.00" format shows 1234.5 as 1,234.50 when the culture groups with commas and
        ' uses a point for decimals; the amounts are also right-aligned.
        For i = 7 To 8

            DataGrid1.Columns.Item(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns.Item(i).Width = 90
            DataGrid1.Columns.Item(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Next i

        On Error Resume Next

        DataGrid1.Rows.Item(0).Selected = False
        ' When PosDgv1 holds a value, the grid scrolls back to row PosStart1 and any selection is
        ' cleared. An index that is out of range is skipped by the error handler.
        If IsNt(PosDgv1) = False Then

            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows.Item(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False

            DataGrid1.Rows.Item(0).Selected = False
            DataGrid1.Rows.Item(PosDgv1).Selected = False

        End If

        ' Both calls run only after the grid has been rebound, so they work on the freshly loaded
        ' rows.
        TraduciFormDataGrid_m_Ripartisci()
        Calcola_balance()

    End Sub


    ''' <summary>
    ''' Clears the edit fields and sets N_riga, the account, the group and the donor to 0, so no
    ''' temporary row is current; focus then moves to the project combo.
    ''' </summary>
    Private Sub Prepara_inserimento()
        Azzera()
        N_riga = 0
        C_Conto = 0
        C_IdGruppo = 0
        C_Donor = 0

        DataCombo2.Text = ""

        DcProgetto.Focus()

    End Sub
	
	''' <summary>
	''' Reads the temporary row whose IDTransazione sits in column 0 of the grid's current row. It
	''' copies the group, amount, project, description, administrative site and account into the
	''' controls and the shared variables.
	''' </summary>
	Private Sub Visualizza()
		
		Dim rs1 As New ADODB.Recordset
		
		If IsNt(DataGrid1.Rows.Count) = True Then Exit Sub
		
		N_riga = DataGrid1.Rows.Item(DataGrid1.CurrentRow.Index).Cells(0).Value
		
		If IsNt(N_riga) = True Then Exit Sub
		
		' N_riga is concatenated straight into the WHERE clause and the row is opened on cn with a
		' keyset cursor and pessimistic locking.
		rs1.Open("Select * from TempLgg" & ApriDbSede.NomePc & " where idtransazione=" & N_riga, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		
		If IsNt(rs1.Fields("IdGruppo").Value) = False Then C_IdGruppo = rs1.Fields("IdGruppo").Value
		
		
		' This branch tests C_Valuta rather than C_ValutaOrigine; VisualizzaOrigine assigns both
		' the same IdValuta.
		If C_Valuta = 1001 Then
			If IsNumeric(rs1.Fields("eurodepositi").Value) Then Importo.Text = FormatNumber(rs1.Fields("eurodepositi").Value, 2)
		Else
			If IsNumeric(rs1.Fields("importodepositi").Value) Then Importo.Text = FormatNumber(rs1.Fields("importodepositi").Value, 2)
		End If
		
		' Withdrawals are read only when Importo.Text still tests as empty under IsNt after the
		' deposit column was tried.
		If IsNt(Importo.Text) Then
			If C_Valuta = 1001 Then
				If IsNumeric(rs1.Fields("europrelievi").Value) Then Importo.Text = FormatNumber(rs1.Fields("europrelievi").Value, 2)
			Else
				If IsNumeric(rs1.Fields("importoprelievi").Value) Then Importo.Text = FormatNumber(rs1.Fields("importoprelievi").Value, 2)
			End If
			
		End If
		
		' The project id is also stored in C_ProgettoRendiconto, which is the value compared
		' against the account's linked project further down.
		If IsNt(rs1.Fields("idprogetto").Value) = False Then
			C_Progetto = rs1.Fields("idprogetto").Value
            C_ProgettoRendiconto = C_Progetto
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
        End If
        
        If IsNt(rs1.Fields("Description").Value) = False Then
            C_descrizione = rs1.Fields("Description").Value
            DescrMovimento.Text = C_descrizione
        End If

        If IsNt(rs1.Fields("idsedeamm").Value) = False Then
            C_SedeAmm = rs1.Fields("idsedeamm").Value
            If IsNt(C_SedeAmm) = False Then
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            End If

        End If

        Dim dc2 As ComboBox
		
		' The account list is reloaded before DcBItem is given the account text.
		CaricaConti()
		
		If IsNt(rs1.Fields("idconto").Value) = False Then
			C_Conto = rs1.Fields("idconto").Value
			dc2 = DcBItem
            dc2.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_Conto)
            dc2 = Nothing
        Else
            C_Conto = 0

            DcBItem.Text = ""
			
        End If

        ' When Progetto_Collegato returns a different project for C_Conto, C_Conto is set to 0,
        ' yet DcBItem keeps the account text already shown.
        If C_ProgettoRendiconto <> Progetto_Collegato(C_Conto) Then C_Conto = 0
		 
		rs1.Close()
		
	End Sub
	
	''' <summary>
	''' Reads transaction N_transizioneRipartita at site Sede_PassaggioRipartita from PartitaDoppia,
	''' using only lines whose account has idmastro 1 or 4. Net euro amounts are summed per group of
	''' project, site, dates, currency and administrative site.
	''' </summary>
	Private Sub VisualizzaOrigine()
		
		C_descrizione = "Ripartizione spese ai progetti"
		
		AmountOrigine = 0
		
		' SUM skips any line where EuroDepositi or europrelievi is NULL, because the difference
		' for that line is NULL.
		sql = "SELECT sum (EuroDepositi-europrelievi) as Totale,"
        sql = sql & vbNewLine & " PartitaDoppia.idProgettoRendiconto,"
        sql = sql & vbNewLine & " PartitaDoppia.idsedecompetenza,"
        sql = sql & vbNewLine & " PartitaDoppia.dataTransazione,"
        sql = sql & vbNewLine & " PartitaDoppia.DataReport,"
        sql = sql & vbNewLine & " PartitaDoppia.IdValuta,"
        sql = sql & vbNewLine & " PartitaDoppia.idsedeamm"
        sql = sql & vbNewLine & " FROM PartitaDoppia   "

        sql = sql & vbNewLine & " inner join conti on conti.idconto = Partitadoppia.idconto"
		
		sql = sql & vbNewLine & " " & " where "
		sql = sql & vbNewLine & " " & " (conti.idmastro = 1 or conti.idmastro = 4) "
		sql = sql & vbNewLine & " and PartitaDoppia.numerotransazione = " & N_transizioneRipartita
		sql = sql & vbNewLine & " and PartitaDoppia.idsede = "
        sql = sql & Sede_PassaggioRipartita

        sql = sql & vbNewLine & " group by"
        sql = sql & vbNewLine & " PartitaDoppia.idProgettoRendiconto,"
        sql = sql & vbNewLine & " PartitaDoppia.idsedecompetenza,"
        sql = sql & vbNewLine & " PartitaDoppia.dataTransazione,"
        sql = sql & vbNewLine & " PartitaDoppia.DataReport,"
        sql = sql & vbNewLine & " PartitaDoppia.IdValuta,"
        sql = sql & vbNewLine & " PartitaDoppia.idsedeamm"
        
		Dim rs1 As New ADODB.Recordset
		
        ' From here on, a failing statement jumps to errsql, which shows the message and leaves
        ' the rest of the setup undone.
        On Error GoTo errsql


        With rs1
			
			.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			
			' Each group overwrites the origin fields, so the values from the last group read are
			' the ones kept. Totale accumulates instead: groups of 300 and -100 give an
			' AmountOrigine of 200.
			Do Until .EOF = True
				
				C_progettoOrigine = .Fields.Item("idprogettorendiconto").Value
				C_progettorendicontoOrigine = .Fields.Item("idprogettorendiconto").Value
                C_SedeCompetenzaOrigine = .Fields.Item("idsedecompetenza").Value
                DataOrigine.Text = .Fields.Item("dataTransazione").Value
				DatareportOrigine.Text = .Fields.Item("DataReport").Value
				C_ValutaOrigine = .Fields.Item("IdValuta").Value
				C_Valuta = .Fields.Item("IdValuta").Value
                C_sedeAmmOrigine = .Fields.Item("idsedeamm").Value

                If IsNt(C_sedeAmmOrigine) = False Then
                    C_SedeAmm = C_sedeAmmOrigine
                End If

                AmountOrigine = AmountOrigine + .Fields.Item("Totale").Value
                Nrmov.Text = N_transizioneRipartita
				
				
				.MoveNext()
				
			Loop 
			
			.Close()
			
		End With 
		
		' When no group is found, AmountOrigine stays 0 and TotaleOriginale shows 0.00.
		C_val = AmountOrigine
		ImportoDaRipartire = AmountOrigine
		
		If IsNt(ImportoDaRipartire) = False Then
			TotaleOriginale.Text = FormatNumber(ImportoDaRipartire, 2)
		Else
			TotaleOriginale.Text = FormatNumber(0, 2)
		End If
		
		
		ValutaOrigine.Text = ""
		
		If IsNt(C_ValutaOrigine) = False Then
			ValutaOrigine.Text = CaricaValore("Valute", "Descrizione", "id", C_ValutaOrigine)
		End If
		
		' Both contact ids are cleared, so no contact carries over from a previous transaction.
		C_Contatto = 0
		
		C_contattoOrigine = 0
		
		' rrcd1 is a shared recordset rather than a local one, which is why the error handler can
		' close it. With ORDER BY ImportoDepositi DESC, the description comes from the qualifying
		' line with the largest deposit.
		With rrcd1
			
			sql = "Select description from partitadoppia P inner join conti C ON C.idconto=P.idconto"
			
			sql = sql & vbNewLine & " " & " where "
			sql = sql & vbNewLine & " " & " (C.idmastro = 1 or C.idmastro = 4) "
			sql = sql & vbNewLine & " and (P.numerotransazione = " & N_transizioneRipartita & ")"
			sql = sql & vbNewLine & " and (P.idsede = " & Sede_PassaggioRipartita & ")"
			sql = sql & vbNewLine & " " & "ORDER BY ImportoDepositi DESC"
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                TextOrigine.Text = .Fields.Item("description").Value
				
				
			End If
			
			.Close()
			
			
		End With
		
		Exit Sub
' Reached only through On Error GoTo; it reports Err.Description and closes rrcd1 if it is still
' open.
errsql: 
		
		MsgBox(Err.Description)
		If rrcd1.State <> ADODB.ObjectStateEnum.adStateClosed Then rrcd1.Close()
		
	End Sub
End Class
