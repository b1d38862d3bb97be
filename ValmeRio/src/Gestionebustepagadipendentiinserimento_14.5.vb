' Lets the user enter an employee payslip and its detail lines. Loading fills the lookup combos
' and sets a default currency. It then rebuilds two scratch tables per workstation, one for
' payslip headers and one for detail lines, binds the empty detail table to DataGrid1 and
' initialises the tax and payslip totals. Ridimensiona_dettaglio rebinds the grid from the detail
' scratch table and lays out its columns by position. Salvataggio_dettaglio writes one detail
' line, either updating the row whose identity matches Id_busta_dettaglio or appending a new one,
' then refreshes the grid and the emolument total. The methods share the module-level sql,
' Tabella_Buste and the C_ and Cd_ selection variables.
Imports ADODB

Partial Friend Class Gestionebustepagadipendentiinserimento_14
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' The order of steps matters here: Tabella_Buste must be assigned before the grid query and
    ''' Ridimensiona_dettaglio, because both read it to name the scratch table.
    ''' </summary>
    Private Sub Gestionebustepagadipendentiinserimento_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormGestionebustepagadipendentiinserimento()
        Errore_Dati = False
        ' Lists contacts whose type is 3, 4, 5 or above 18, sorted by company name and then type;
        ' the combo shows nomesocietà and keeps idcontatto as its value.
        sql = "SELECT  "
        sql = sql & vbCrLf & " IdContatto, "
        sql = sql & vbCrLf & " NomeSocietà, "
        sql = sql & vbCrLf & " IdTipoAnagrafica "
        sql = sql & vbCrLf & " From "
        sql = sql & vbCrLf & " contatti "
        sql = sql & vbCrLf & " Where "
        sql = sql & vbCrLf & " IdTipoAnagrafica = 3 "
        sql = sql & vbCrLf & " Or IdTipoAnagrafica = 4  "
        sql = sql & vbCrLf & " Or IdTipoAnagrafica = 5  "
        sql = sql & vbCrLf & " Or IdTipoAnagrafica > 18  "
        sql = sql & vbCrLf & " ORDER BY NomeSocietà, IdTipoAnagrafica"

        CaricaValoriControlli.CaricaCB(DataCombo1, sql, "nomesocietà", "idcontatto")

        'Carico valuta
        On Error Resume Next
        C_Valuta = 1001
        sql = "Select * from valute where id=" & C_Valuta
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Combo4.Text = CStr(rrcd0.Fields("descrizione").Value)
        rrcd0.Close()
        CaricaContiRif()

        ' Combo1 offers the two signs of the payslip balance, and "Debito" is selected further
        ' down as the default.
        With Combo1
            .Items.Add("Debito")
        End With
        With Combo1
            .Items.Add("Credito")
        End With
        On Error Resume Next
        ' The table name ends in NomePc so each workstation works on its own copy; dropping first
        ' makes the CREATE below rebuild the detail schema, and an error from the drop does not
        ' stop the load.
        Tabella_Buste = "bustedettaglio" & NomePc
        sql = "drop TABLE [" & Tabella_Buste & "] "
        EseguiSqlComm(sql)
        sql = "CREATE TABLE [" & Tabella_Buste & "] ("
        sql = sql & vbCrLf & " [IdBustaPaga] int NULL,"
        sql = sql & vbCrLf & " [IdProgetto] int NULL,"
        sql = sql & vbCrLf & " [IDConto] int NULL,"
        sql = sql & vbCrLf & " [PercentualeProgetto] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [ImportoDepositi] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [ImportoPrelievi] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [EuroDepositi] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [EuroPrelievi] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [Description] nvarchar (60) NULL,"
        sql = sql & vbCrLf & " [Ref_Nr] Nvarchar(50) NULL,"
        sql = sql & vbCrLf & " [DataReport] smalldatetime NULL,"

        ' This identity column is the key that Salvataggio_dettaglio matches against
        ' Id_busta_dettaglio to find a line to overwrite.
        sql = sql & vbCrLf & " [IdAutonumber] int NOT NULL identity(1,1),"
        sql = sql & vbCrLf & " [ComodoAutoNumberSede] int NULL,"
        sql = sql & vbCrLf & " [idSedeLocale] int NULL,"
        sql = sql & vbCrLf & " [IDConto1] int NULL,"
        sql = sql & vbCrLf & " [IdProgettoAdmin] int NULL"
        sql = sql & vbCrLf & " )"
        EseguiSqlComm(sql)

        ' The header table is not dropped first, so when it already exists its CREATE fails and
        ' the existing table stays; the delete below empties it either way.
        sql = " CREATE TABLE [BusteTesta" & NomePc & "] ("
        sql = sql & vbCrLf & " [IdBustaPaga] int NULL,"
        sql = sql & vbCrLf & " [IDContatto] int NULL,"
        sql = sql & vbCrLf & " [Debito_Credito] nvarchar (7) NULL,"
        sql = sql & vbCrLf & " [DataBusta] smalldatetime NULL,"
        sql = sql & vbCrLf & " [DataPagamento] smalldatetime NULL,"
        sql = sql & vbCrLf & " [IdSede] int NULL,"
        sql = sql & vbCrLf & " [IdValuta] int NULL,"
        sql = sql & vbCrLf & " [NumeroTransazione] int NULL,"
        sql = sql & vbCrLf & " [InpsDipendente] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [InailDipendente] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [InpsDatore] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [InailDatore] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [DetrazioneIrpef] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [ConguaglioIrpef] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [Debito_CreditoConguaglio] nvarchar (7) NULL,"
        sql = sql & vbCrLf & " [IrpefLorda] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [AltreTrattenute] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [Acconti] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [IdBusta] int NULL,"
        sql = sql & vbCrLf & " [ComodoAutoNumberSede] int NULL,"
        sql = sql & vbCrLf & " [idSedeLocale] int NULL,"
        sql = sql & vbCrLf & " [IdProgetto] int NULL,"
        sql = sql & vbCrLf & " [DataReport] smalldatetime NULL,"
        sql = sql & vbCrLf & " [Donazione] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [NettoInBusta] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [IrpefNetta] Decimal (18,2) NULL "
        sql = sql & vbCrLf & " )"
        EseguiSqlComm(sql)
        ' Both scratch tables start empty on every opening, so no lines left from an earlier
        ' session reach the grid or the totals.
        EseguiSqlComm("delete from BusteTesta" & NomePc)
        EseguiSqlComm("delete from " & Tabella_Buste)

        ' The inner joins keep only lines that have a matching account, project and account group;
        ' the table was just emptied, so this first bind shows an empty grid with the full column
        ' set.
        sql = "SELECT T.IdBustaPaga, "
        sql = sql & vbCrLf & " T.idprogetto, "
        sql = sql & vbCrLf & " P.titolobreve, "
        sql = sql & vbCrLf & " T.idconto, "
        sql = sql & vbCrLf & " C.nomeconto,"
        sql = sql & vbCrLf & " T.PercentualeProgetto,"

        sql = sql & vbCrLf & " T.eurodepositi, "
        sql = sql & vbCrLf & " T.description, "

        sql = sql & vbCrLf & " T.Ref_Nr, "
        sql = sql & vbCrLf & " T.IDConto1,"
        sql = sql & vbCrLf & " G.IDGruppo, "
        sql = sql & vbCrLf & " G.BudgetItem, "
        sql = sql & vbCrLf & " G.Dettagli,"
        sql = sql & vbCrLf & " T.idautonumber,T.idprogettoadmin "
        sql = sql & vbCrLf & " FROM ((" & Tabella_Buste & " AS T "
        sql = sql & vbCrLf & " inner join Conti AS C on  T.IDConto = C.IdConto)"
        sql = sql & vbCrLf & " inner join Progetti AS P on T.IdProgetto = P.ID) "


        sql = sql & vbCrLf & " inner join gruppicoge as G  "

        sql = sql & vbCrLf & " on C.idGruppoCoge= g.idgruppo "
        Apri_Cs()
        Dim dt As New DataTable()
        Command = cs.CreateCommand()

        Command.CommandText = sql
        StringaExportDataGrid1 = Command.CommandText
        dt.Clear()
        dt.Load(Command.ExecuteReader())
        Command.Dispose()
        DataGrid1.InitializeLifetimeService()
        Dim BS1 As New BindingSource(dt, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = BS1

        ' Each header cell is wrapped in an auto-filter header, and cells get a 10.2-pixel font;
        ' this runs only when a data source was actually bound.
        If DataGrid1.DataSource Is Nothing = False Then
            For Each column As DataGridViewColumn In DataGrid1.Columns
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next column
        End If
        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs, Command)
        ' The grid is editable only while binding and is then locked, so lines change only through
        ' Salvataggio_dettaglio.
        DataGrid1.ReadOnly = True
        On Error Resume Next
        ' The grid is rebound at once with left joins and the positional column layout, replacing
        ' the grid built just above.
        Ridimensiona_dettaglio()


        On Error Resume Next
        CaricaValoriControlli.CaricaCB(DataCombo2, "Select * from descrizione_buste_paga order by description", "description", "description")

        On Error Resume Next
        Combo1.Text = "Debito"
        On Error Resume Next
        sql = "SELECT ID, TitoloBreve,Description, Type From progetti ORDER BY titolobreve"
        CaricaValoriControlli.CaricaCB(DcProgetto, sql, "TitoloBreve", "id")


        On Error Resume Next
        ' Blank tax fields are set to "0,00" first so that CDbl does not fail on them. For
        ' example, ImpIrpef0 "100,50", ImpIrpef3 "20,00" and the rest blank give an IrpefNetta of
        ' 120.50.
        IrpefNetta.Text = "0,00"
        If IsNt(ImpIrpef7.Text) Then ImpIrpef7.Text = "0,00"
        If IsNt(ImpIrpef6.Text) Then ImpIrpef6.Text = "0,00"
        If IsNt(ImpIrpef5.Text) Then ImpIrpef5.Text = "0,00"
        If IsNt(ImpIrpef4.Text) Then ImpIrpef4.Text = "0,00"
        If IsNt(ImpIrpef3.Text) Then ImpIrpef3.Text = "0,00"
        If IsNt(ImpIrpef2.Text) Then ImpIrpef2.Text = "0,00"
        If IsNt(ImpIrpef1.Text) Then ImpIrpef1.Text = "0,00"
        If IsNt(ImpIrpef0.Text) Then ImpIrpef0.Text = "0,00"
        ' The total is re-read from the textbox at each step and reformatted to two decimals, so
        ' the eight fields are summed one at a time into IrpefNetta.
        IrpefNetta.Text = FormatNumber(CDbl(IrpefNetta.Text) + 0.0 + (CDbl(ImpIrpef0.Text) + 0.0), 2)
        IrpefNetta.Text = FormatNumber(CDbl(IrpefNetta.Text) + 0.0 + (CDbl(ImpIrpef1.Text) + 0.0), 2)
        IrpefNetta.Text = FormatNumber(CDbl(IrpefNetta.Text) + 0.0 + (CDbl(ImpIrpef2.Text) + 0.0), 2)
        IrpefNetta.Text = FormatNumber(CDbl(IrpefNetta.Text) + 0.0 + (CDbl(ImpIrpef3.Text) + 0.0), 2)
        IrpefNetta.Text = FormatNumber(CDbl(IrpefNetta.Text) + 0.0 + (CDbl(ImpIrpef4.Text) + 0.0), 2)
        IrpefNetta.Text = FormatNumber(CDbl(IrpefNetta.Text) + 0.0 + (CDbl(ImpIrpef5.Text) + 0.0), 2)
        IrpefNetta.Text = FormatNumber(CDbl(IrpefNetta.Text) + 0.0 + (CDbl(ImpIrpef6.Text) + 0.0), 2)
        IrpefNetta.Text = FormatNumber(CDbl(IrpefNetta.Text) + 0.0 + (CDbl(ImpIrpef7.Text) + 0.0), 2)


        CaricaValoriControlli.CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaValoriControlli.CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")
        On Error Resume Next
        'Metodo Compatto 08/10/2013 Funzione CaricaValore
        On Error Resume Next
        ' The competence site combo is cleared and then filled only when C_SedeCompetenza has a
        ' value; C_SedeAmm takes that value only if it was empty, and only then is ComboSedeAmm
        ' filled.
        ComboSede.Text = ""
        If IsNt(C_SedeCompetenza) = False Then
            If IsNt(C_SedeAmm) And IsNt(C_SedeCompetenza) = False Then
                C_SedeAmm = C_SedeCompetenza
                ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            End If
            ComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
        End If

        ' UsaSedeAmm decides whether the administrative-site combo and its label are shown at all.
        If UsaSedeAmm() Then
            ComboSedeAmm.Visible = True
            Label6.Visible = True
        Else
            ComboSedeAmm.Visible = False
            Label6.Visible = False
        End If
        Frame1.Enabled = True
        Frame2.Enabled = True
        Frame3.Enabled = True
        Frame1.Visible = True
        Frame2.Visible = True
        Frame3.Visible = True
        Combo1.Visible = True
        CaricaContiIrpef()
        Azzera()


        'Carico Dati dal Db bilanci
        If IsNt(Id_Fornitore) = False Then
            C_Contatto = Id_Fornitore
            DataCombo1.Text = CaricaValoriControlli.CaricaValore("contatti", "nomesocietà", "idcontatto", Id_Fornitore)
            Id_Fornitore = 0
            If IsNt(Id_Progetto) = False Then
                C_ProgettoRendiconto = Id_Progetto
            End If
            ' C_ProgettoRendiconto ends up equal to Id_Progetto in every case, and Id_Progetto is
            ' cleared just after the block.
            C_ProgettoRendiconto = Id_Progetto
            DcProgetto.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
            CaricaConti()
        End If
        Id_Progetto = 0
        DataCombo1.Focus()

        ' Totals are recomputed last, after every control they read has been filled.
        Azzera_dettaglio()
        St_TotaleEmolumento()
        Totale_busta()
    End Sub
    ''' <summary>
    ''' Uses the same column list as the first bind, but with left joins, so lines whose account,
    ''' project or group is missing still appear with blank joined columns. The column formatting
    ''' below depends on this exact select order.
    ''' </summary>
    Private Sub Ridimensiona_dettaglio()
        sql = "SELECT T.IdBustaPaga, "
        sql = sql & vbCrLf & " T.idprogetto, "
        sql = sql & vbCrLf & " P.titolobreve, "
        sql = sql & vbCrLf & " T.idconto, "
        sql = sql & vbCrLf & " C.nomeconto,"
        sql = sql & vbCrLf & " T.PercentualeProgetto,"

        sql = sql & vbCrLf & " T.eurodepositi, "
        sql = sql & vbCrLf & " T.description, "
        sql = sql & vbCrLf & " T.Ref_Nr, "
        sql = sql & vbCrLf & " T.IDConto1,"
        sql = sql & vbCrLf & " G.IDGruppo, "
        sql = sql & vbCrLf & " G.BudgetItem, "
        sql = sql & vbCrLf & " G.Dettagli,"
        sql = sql & vbCrLf & " T.idautonumber,T.idprogettoadmin "
        sql = sql & vbCrLf & " FROM " & Tabella_Buste & " AS T "
        sql = sql & vbCrLf & " left join Conti AS C on  T.IDConto = C.IdConto"
        sql = sql & vbCrLf & " left join Progetti AS P on T.IdProgetto = P.ID "

        sql = sql & vbCrLf & " left join gruppicoge as G  "
        sql = sql & vbCrLf & " on C.idGruppoCoge= g.idgruppo "

        Apri_Cs()
        Dim dt As New DataTable()
        Command = cs.CreateCommand()
        Command.CommandText = sql
        StringaExportDataGrid1 = Command.CommandText
        dt.Clear()
        dt.Load(Command.ExecuteReader())
        Command.Dispose()
        DataGrid1.InitializeLifetimeService()
        Dim BS1 As New BindingSource(dt, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = BS1

        If DataGrid1.DataSource Is Nothing = False Then
            For Each column As DataGridViewColumn In DataGrid1.Columns
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next column
        End If
        DataGrid1.RowTemplate.Height = 19

        Cs_close(cs, Command)
        DataGrid1.ReadOnly = True

        ' The layout goes by index: 0 IdBustaPaga, 1 idprogetto, 2 titolobreve, 3 idconto, 4
        ' nomeconto, 5 PercentualeProgetto, 6 eurodepositi, 7 description, 8 Ref_Nr, 9 IDConto1,
        ' 10 IDGruppo, 11 BudgetItem, 12 Dettagli, 13 idautonumber, 14 idprogettoadmin. Adding or
        ' moving a selected column shifts all of them, and a missing index is skipped without
        ' error.
        On Error Resume Next
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Visible = False
        DataGrid1.Columns(2).HeaderText = "Progetto"
        DataGrid1.Columns(2).Width = 150
        DataGrid1.Columns(3).Visible = False
        DataGrid1.Columns(4).HeaderText = "Budget item"
        DataGrid1.Columns(4).Width = 250
        DataGrid1.Columns(5).HeaderText = "% Progetto"
        DataGrid1.Columns(5).Visible = False
        DataGrid1.Columns(5).DefaultCellStyle.Format = "#,##0.00"
        DataGrid1.Columns(6).DefaultCellStyle.Format = "#,##0.00"
        DataGrid1.Columns(6).HeaderText = "     €"
        DataGrid1.Columns(6).Width = 90
        DataGrid1.Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGrid1.Columns(7).HeaderText = "Descrizione"
        DataGrid1.Columns(7).Width = 250
        DataGrid1.Columns(8).Visible = True
        DataGrid1.Columns(8).Width = 200
        DataGrid1.Columns(9).Visible = False
        DataGrid1.Columns(10).Visible = False
        DataGrid1.Columns(11).Width = 90
        DataGrid1.Columns(11).HeaderText = "Piano Conti"
        DataGrid1.Columns(12).HeaderText = "Descrizione Conto"
        DataGrid1.Columns(12).Width = 220
        DataGrid1.Columns(12).Visible = True
        DataGrid1.Columns(13).Visible = True
        DataGrid1.Columns(11).Visible = True

        ' With 15 columns these hide indexes 13 and 14, so idautonumber ends hidden even though it
        ' was made visible just above.
        DataGrid1.Columns(DataGrid1.Columns.Count - 2).Visible = False
        DataGrid1.Columns(DataGrid1.Columns.Count - 1).Visible = False
        DataGrid1.Columns(6).DefaultCellStyle.Format = "#,##0.00"

        On Error Resume Next
        ' Clears the automatic selection after rebinding. When PosDgv1 is set, the view scrolls
        ' back to row PosStart1 and that row, row 0 and row PosDgv1 are deselected.
        DataGrid1.Rows(0).Selected = False
        If IsNt(PosDgv1) = False Then
            DataGrid1.FirstDisplayedScrollingRowIndex = CInt(PosStart1)
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(CInt(PosDgv1)).Selected = False
        End If
        TraduciPFormsCondDG_14.TraduciFormDataGrid_gestionebustepagadipendentiinserimento()
    End Sub
    ''' <summary>
    ''' A set Id_busta_dettaglio selects edit mode on that identity row; an empty one appends a new
    ''' line. The values come from shared variables and the form's textboxes.
    ''' </summary>
    Private Sub Salvataggio_dettaglio()
        On Error GoTo ErroreSalvataggio
        If IsNt(Id_busta_dettaglio) = False Then
            sql = "Select * from " & Tabella_Buste & " where idautonumber=" & Id_busta_dettaglio
            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' When no row has that identity, MoveFirst raises an error and control jumps to the
            ' handler without writing anything.
            rrcd1.MoveFirst()
        Else
            sql = "Select * from " & Tabella_Buste
            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd1.AddNew()
        End If
        rrcd1.Fields("idconto").Value = Cd_conto
        rrcd1.Fields("idprogetto").Value = C_ProgettoRendiconto
        ' Each line is stored at 100% of the project, and only the euro deposit amount comes from
        ' user input; the other amounts are fixed at 0.
        rrcd1.Fields("percentualeprogetto").Value = 100
        rrcd1.Fields("importodepositi").Value = 0
        rrcd1.Fields("importoprelievi").Value = 0
        ' The textbox text goes straight into a Decimal(18,2) field; text that cannot be converted
        ' raises an error and leads to the handler.
        rrcd1.Fields("eurodepositi").Value = Eurodepositi.Text
        rrcd1.Fields("europrelievi").Value = 0
        rrcd1.Fields("Description").Value = Cd_descrizione
        ' Truncated to 50 characters to fit the nvarchar(50) column.
        rrcd1.Fields("Ref_Nr").Value = Mid(Ref_Nr.Text, 1, 50)
        ' The date text is converted by ADO into the smalldatetime column, and a bad date ends in
        ' the handler.
        rrcd1.Fields("DataReport").Value = Me.DataReport.Text
        rrcd1.Fields("idconto1").Value = C_spese
        rrcd1.Fields("idprogettoadmin").Value = C_Donor
        rrcd1.Update()
        rrcd1.Close()

        On Error Resume Next
        ' Clearing the id makes the next save append a new line. This reset and the refresh run
        ' only after a successful Update.
        Id_busta_dettaglio = 0
        Ridimensiona_dettaglio()
        St_TotaleEmolumento()
        Exit Sub

ErroreSalvataggio:
        ' The message is saved before the cleanup calls, which could change the Err state.
        Dim Messaggio As String = Err.Description
        ' A pending AddNew or edit is cancelled so that Close does not try to write a half-filled
        ' row, and the recordset is closed so that the next save can open rrcd1 again.
        If rrcd1.State = ObjectStateEnum.adStateOpen Then
            If rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        MsgBox(Messaggio, MsgBoxStyle.Exclamation)
    End Sub

End Class
