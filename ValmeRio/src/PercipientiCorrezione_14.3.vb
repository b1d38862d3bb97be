' Loads one Percipienti record, identified by Id_percipienti, for correction. On load it sets null
' amounts to zero across the whole header and withholding tables, fills the lookup combos, and
' takes the project from the detail rows. It then shows the detail grid and totals and fills the
' site and currency combos. Withholding rows are copied into a scratch table whose name ends with
' NomePc, padded to eight rows, and written back by MemorizzaIrpef, which needs CaricaIrpefTemp to
' have built that table first. The module-level sql text and the recordsets rrcd0 and rrcd1 are
' reused throughout, so each recordset must be closed before it is opened again.
Imports System.Data.SqlClient
Imports ADODB
Imports System.Management
Partial Friend Class PercipientiCorrezione_14
	Inherits System.Windows.Forms.Form

    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Shows the withholding amount as ImportoAvere minus ImportoDare, taken from the last row that
    ''' CaricaIrpefTemp copies.
    ''' </summary>
    Public WithEvents ImpIrpef As System.Windows.Forms.TextBox
    Public WithEvents DataCombo1 As System.Windows.Forms.ComboBox
    Public WithEvents DCValute As System.Windows.Forms.ComboBox
    Public WithEvents Label6 As System.Windows.Forms.Label

    ''' <summary>
    ''' Runs null cleanup, lookups, project derivation, grid, totals, data check and withholding
    ''' load, in that order.
    ''' </summary>
    Private Sub PercipientiCorrezione_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormPercipientiCorrezione()
        ' These updates touch every row of the tables, not only this record. They let later
        ' arithmetic such as Avere minus Dare work on numbers instead of Null.
        sql = " UPDATE PercipientiIrpef set ImportoAvere = 0 where ImportoAvere IS NULL"
        cn.Execute(sql)
        sql = " UPDATE PercipientiIrpef set ImportoDare = 0 where ImportoDare IS NULL"
        cn.Execute(sql)
        sql = " UPDATE PercipientiIrpef set ImportoAvere = 0 where ImportoAvere IS NULL"
        cn.Execute(sql)
        sql = " UPDATE PercipientiTesta set NettoInPercipienti = 0 where NettoInPercipienti   IS NULL"
        cn.Execute(sql)
        sql = " UPDATE PercipientiTesta set AccontiPagamenti = 0 WHERE AccontiPagamenti IS NULL"
        cn.Execute(sql)
        Errore_Dati = False

        ' From here on, a failing statement is skipped and the method goes on with the next one,
        ' so a combo whose query fails just stays empty.
        On Error Resume Next
        sql = "select ID, descrizione from Valute order by descrizione"
        CaricaValoriControlli.CaricaCB(DCValute, sql, "Descrizione", "ID")


        sql = "SELECT  "
        sql = sql & vbCrLf & " IdContatto, "
        sql = sql & vbCrLf & " NomeSocietà, "
        sql = sql & vbCrLf & " IdTipoAnagrafica "
        sql = sql & vbCrLf & " From "
        sql = sql & vbCrLf & " contatti "
        sql = sql & vbCrLf & " Where "
        sql = sql & vbCrLf & " IdTipoAnagrafica = 3 "
        sql = sql & vbCrLf & " Or IdTipoAnagrafica = 5  Or IdTipoAnagrafica > 18 "
        sql = sql & vbCrLf & " ORDER BY NomeSocietà, IdTipoAnagrafica"
        CaricaValoriControlli.CaricaCB(DataCombo1, sql, "nomesocietà", "idcontatto")
        On Error Resume Next
        CaricaValoriControlli.CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaValoriControlli.CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")

        On Error Resume Next
        On Error Resume Next
        ComboSede.Text = ""
        ' UsaSedeAmm controls whether the administrative-site combo and its label are shown.
        If UsaSedeAmm() Then
            ComboSedeAmm.Visible = True
            Label6.Visible = True
        Else
            ComboSedeAmm.Visible = False
            Label6.Visible = False
        End If

        CaricaValoriControlli.CaricaCB(DcProgetto, "SELECT ID, TitoloBreve,Description, Type From progetti  where chiuso=0 or chiuso is null  ORDER BY titolobreve", "titolobreve", "id")
        On Error Resume Next
        Combo1.Items.Add("Debito")
        Combo1.Items.Add("Credito")
        On Error Resume Next
        CaricaContiIrpef()

        ' The aggregate always returns one row, holding Null when there are no detail rows, so the
        ' IsNt check decides whether to update. For example, if the detail accounts carry projects
        ' 4 and 7, the header gets idprogetto 7.
        sql = "SELECT "
        sql = sql & vbCrLf & " max(conti.idprogetto) as Progettorendiconto"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " Percipientidettaglio AS T inner join conti on t.idconto = conti.idconto"

        sql = sql & vbCrLf & " where T.idPercipienti=" & Id_percipienti
        ' Id_percipienti is joined straight into the SQL text, so it must hold a numeric value for
        ' the statement to parse.
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd0.EOF = False Then
            rrcd0.MoveLast()
            If IsNt(rrcd0.Fields("Progettorendiconto").Value) Then

            Else
                C_ProgettoRendiconto = rrcd0.Fields("Progettorendiconto").Value
                ' Writes the derived project to the header table as soon as the form loads, before
                ' anything is saved.
                TblOutput = "update Percipientitesta  set idprogetto =" & C_ProgettoRendiconto
                TblOutput = TblOutput & " where idPercipienti=" & Id_percipienti
                EseguiSqlComm(TblOutput)
            End If
        End If
        rrcd0.Close()
        CaricaDcBItem()
        ' SUM yields Null when the record has no detail rows, and that case shows the fixed text
        ' "0,00".
        sql = "SELECT "
        sql = sql & vbCrLf & " sum (EuroDepositi) as TotaleImponibile"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " Percipientidettaglio AS T "
        sql = sql & vbCrLf & " where T.idPercipienti=" & Id_percipienti
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd1.EOF = False AndAlso IsNt(rrcd1.Fields("TotaleImponibile").Value) = False Then
            TotaleImponibile.Text = FormatNumber(rrcd1.Fields("TotaleImponibile").Value, 2)
        Else
            TotaleImponibile.Text = "0,00"
        End If
        rrcd1.Close()
        On Error Resume Next
        ' Overwrites C_ProgettoRendiconto with the highest project id taken from the detail rows'
        ' own IdProgetto. This later value, not the account-based one, sets DcProgetto and the
        ' site near the end of Load.
        sql = "SELECT "
        sql = sql & vbCrLf & " max(P.id ) as idprog"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " ((Percipientidettaglio AS T "
        sql = sql & vbCrLf & " LEFT JOIN "
        sql = sql & vbCrLf & " Conti AS C ON T.IDConto = C.IdConto)"
        sql = sql & vbCrLf & " LEFT JOIN "
        sql = sql & vbCrLf & " Progetti AS P ON T.IdProgetto = P.ID) "
        sql = sql & vbCrLf & " left JOIN "
        sql = sql & vbCrLf & " gruppicoge   ON C.idGruppoCoge = gruppicoge.IDGruppo "
        sql = sql & vbCrLf & " where T.idPercipienti=" & Id_percipienti
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd1.EOF = False Then
            C_ProgettoRendiconto = rrcd1.Fields("IdProg").Value
        End If
        rrcd1.Close()
        On Error Resume Next
        Ridimensiona_dettaglio()
        Visualizza()

        Frame1.Visible = True
        Frame3.Visible = True

        S_Totaleemolumento()

        Errore_Dati = False
        ' Controlla_data may set Errore_Dati. Me.Close does not leave this method, so the steps
        ' below still run.
        Controlla_data()
        If Errore_Dati Then
            Me.Close()

        Else
        End If
        Visualizza_dettaglio()
        CaricaIrpefTemp()
        Totale_Percipienti()
        DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
        C_SedeCompetenza = Sede_progetto(C_ProgettoRendiconto)
        ' When no administrative site is set yet, it defaults to the site of the chosen project.
        If IsNt(C_SedeAmm) And IsNt(C_SedeCompetenza) = False Then C_SedeAmm = C_SedeCompetenza
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        If IsNt(C_SedeCompetenza) = False Then
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
        Else
            ComboSede.Text = ""
        End If

        DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
    End Sub
    ''' <summary>
    ''' Reads the detail rows through the SqlClient connection cs into a DataTable and binds it to
    ''' DataGrid1. Columns are then styled by position, following the SELECT order: 0 idPercipienti,
    ''' 2 titolobreve, 4 NomeConto, 6 EuroDepositi, 7 AliquotaIrpef, 9 Description, 13 BudgetItem,
    ''' 14 Dettagli, 15 T.id, and the last two idprog and idprogettoadmin. Adding or reordering
    ''' selected fields shifts every index below.
    ''' </summary>
    Private Sub Ridimensiona_dettaglio()
        On Error Resume Next


        sql = "SELECT "
        sql = sql & vbCrLf & " T.idPercipienti, "
        sql = sql & vbCrLf & " T.IdProgetto,"
        sql = sql & vbCrLf & " P.titolobreve,"
        sql = sql & vbCrLf & " T.IDConto, "
        sql = sql & vbCrLf & " C.NomeConto, "
        sql = sql & vbCrLf & " T.PercentualeProgetto,"

        sql = sql & vbCrLf & " T.EuroDepositi,"
        sql = sql & vbCrLf & " T.AliquotaIrpef,"
        sql = sql & vbCrLf & " T.impiva,"
        sql = sql & vbCrLf & " T.Description,"
        sql = sql & vbCrLf & " T.Ref_Nr,"
        sql = sql & vbCrLf & " T.IDConto1,"

        sql = sql & vbCrLf & " gruppicoge.IDGruppo, "
        sql = sql & vbCrLf & " gruppicoge.BudgetItem,"
        sql = sql & vbCrLf & " gruppicoge.Dettagli, "

        sql = sql & vbCrLf & " T.id, "
        sql = sql & vbCrLf & " P.id as idprog,T.idprogettoadmin"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " ((Percipientidettaglio AS T "
        sql = sql & vbCrLf & " LEFT JOIN "
        sql = sql & vbCrLf & " Conti AS C ON T.IDConto = C.IdConto)"
        sql = sql & vbCrLf & " LEFT JOIN "
        sql = sql & vbCrLf & " Progetti AS P ON T.IdProgetto = P.ID) "
        sql = sql & vbCrLf & " left JOIN "
        sql = sql & vbCrLf & " gruppicoge   ON C.idGruppoCoge = gruppicoge.IDGruppo "
        sql = sql & vbCrLf & " where T.idPercipienti=" & Id_percipienti
        Apri_Cs()
        Dim sqlDataTable As New System.Data.DataTable
        Command01 = cs.CreateCommand
        Command01.CommandText = sql
        ' Keeps the exact query text in StringaExportDataGrid1.
        StringaExportDataGrid1 = Command01.CommandText

        sqlDataTable.Clear()
        ' Load reads the whole result into memory, so the grid no longer needs the connection once
        ' Cs_close runs.
        sqlDataTable.Load(Command01.ExecuteReader)
        Command01.Dispose()
        DataGrid1.InitializeLifetimeService()
        Dim bindingSource As New BindingSource(sqlDataTable, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = bindingSource
        If Not (DataGrid1.DataSource Is Nothing) Then
            Dim column As DataGridViewColumn
            For Each column In DataGrid1.Columns
                ' Wraps each existing header cell in an auto-filter header cell.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font() = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, Drawing.GraphicsUnit.Pixel)
            Next column
        End If

        DataGrid1.RowTemplate.Height() = 19
        Cs_close(cs, Command01)
        DataGrid1.ReadOnly = True

        On Error Resume Next
        On Error Resume Next
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Visible = False


        DataGrid1.Columns(2).HeaderText = "Progetto"
        DataGrid1.Columns(2).Width = 170

        DataGrid1.Columns(3).Visible = False


        ' Column 4 holds C.NomeConto, shown under the heading "Budget item".
        DataGrid1.Columns(4).HeaderText = "Budget item"
        DataGrid1.Columns(4).Width = 180

        DataGrid1.Columns(5).HeaderText = "% Progetto"
        DataGrid1.Columns(5).Visible = False

        DataGrid1.Columns(5).DefaultCellStyle.Format = "#,##0.00"
        DataGrid1.Columns(6).DefaultCellStyle.Format = "#,##0.00"
        DataGrid1.Columns(6).HeaderText = "     €"
        DataGrid1.Columns(6).Width = 80
        DataGrid1.Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        DataGrid1.Columns(7).HeaderText = "Al.Irpef"
        DataGrid1.Columns(7).Width = 80
        DataGrid1.Columns(7).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGrid1.Columns(8).Width = 70
        DataGrid1.Columns(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGrid1.Columns(9).HeaderText = "Descrizione"

        DataGrid1.Columns(9).Width = 150
        DataGrid1.Columns(10).Visible = True
        DataGrid1.Columns(10).Width = 150

        DataGrid1.Columns(11).Visible = False
        DataGrid1.Columns(12).Visible = False


        DataGrid1.Columns(13).Width = 100
        DataGrid1.Columns(14).HeaderText = "Piano Conti"
        ' Column 14 holds gruppicoge.Dettagli, and the second assignment is the heading that ends
        ' up shown.
        DataGrid1.Columns(14).HeaderText = "Descrizione Conto"
        DataGrid1.Columns(14).Width = 150
        DataGrid1.Columns(14).Visible = True
        DataGrid1.Columns(15).Visible = True
        DataGrid1.Columns(13).Visible = True
        ' Count-2 and Count-1 are idprog and idprogettoadmin, hidden whatever the total column
        ' count is.
        DataGrid1.Columns(DataGrid1.Columns.Count - 2).Visible = False
        DataGrid1.Columns(DataGrid1.Columns.Count - 1).Visible = False

        DataGrid1.Columns(6).DefaultCellStyle.Format = "#,##0.00"
        DataGrid1.Columns(7).DefaultCellStyle.Format = "#,##0.00"
        On Error Resume Next
        DataGrid1.Rows(0).Selected = False
        ' PosStart1 restores the scroll position, and the selected rows are cleared so no row
        ' starts highlighted.
        If IsNt(PosDgv1) = False Then


            DataGrid1.FirstDisplayedScrollingRowIndex() = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False

            DataGrid1.Rows(PosDgv1).Selected = False
        End If
        TraduciFormDataGrid_PercipientiCorrezione()
    End Sub
    ''' <summary>
    ''' Drops and recreates the scratch table. The drop fails quietly when the table does not exist,
    ''' because errors are skipped. Each stored withholding row of this record is copied in
    ''' idautonumber order. The scratch IdPercipienti column receives the source row's IdAutonumber,
    ''' and MemorizzaIrpef uses that link to find the row again. DcRitenuta, ArrContoIrpef and
    ''' ImpIrpef end up showing the last copied row.
    ''' </summary>
    Private Sub CaricaIrpefTemp()
        On Error Resume Next

        ArrContoIrpef = 0

        On Error Resume Next

        sql = "drop TABLE PercipientiIrpef" & NomePc
        EseguiSqlComm(sql)
        sql = "CREATE TABLE PercipientiIrpef" & NomePc

        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " IdAutonumber int NOT NULL IDENTITY (1, 1),"
        sql = sql & vbCrLf & " idPercipienti int NULL ,"
        sql = sql & vbCrLf & " idConto int not NULL default 0,"

		sql = sql & vbCrLf & " ImportoDare decimal(18,2) not NULL default 0,"
		sql = sql & vbCrLf & " ImportoAvere decimal(18,2) not NULL default 0,"

		sql = sql & vbCrLf & " numerotransazione int  NULL,"
		sql = sql & vbCrLf & " idsede int  NULL,"
		sql = sql & vbCrLf & " Comodoautonumbersede int  NULL,"
		sql = sql & vbCrLf & " idsedelocale int  NULL "

		sql = sql & vbCrLf & " ) "
		EseguiSqlComm(sql)
        TblInput = "Select * from Percipientiirpef" & " where idPercipienti=" & Id_percipienti & " order by idautonumber"
        ' The bare table name is the recordset source, so the recordset opens on the whole scratch
        ' table.
        rrcd0.Open("PercipientiIrpef" & NomePc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        i = -1
        With rrcd1
            rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            While Not rrcd1.EOF
                i = i + 1
                DcRitenuta.Text = CaricaValore("conti", "nomeconto + ' ' + Contoreport", "idconto", rrcd1.Fields("idconto").Value)
                ArrContoIrpef = rrcd1.Fields("idconto").Value
                rrcd0.AddNew()
                rrcd0.Fields("IdPercipienti").Value = rrcd1.Fields("IdAutonumber").Value
                rrcd0.Fields("idconto").Value = rrcd1.Fields("idconto").Value
                rrcd0.Fields("ImportoDare").Value = rrcd1.Fields("ImportoDare").Value
                rrcd0.Fields("ImportoAvere").Value = rrcd1.Fields("ImportoAvere").Value
                ' For example, ImportoAvere 150 and ImportoDare 20 show as 130 formatted with two
                ' decimals.
                ImpIrpef.Text = FormatNumber(rrcd0.Fields("ImportoAvere").Value - rrcd0.Fields("ImportoDare").Value, 2)
                rrcd0.Fields("numerotransazione").Value = rrcd1.Fields("numerotransazione").Value
                rrcd0.Fields("idsede").Value = rrcd1.Fields("idsede").Value
                rrcd0.Fields("ComodoAutoNumberSede").Value = rrcd1.Fields("ComodoAutoNumberSede").Value
                rrcd0.Fields("idsedelocale").Value = rrcd1.Fields("idsedelocale").Value
                rrcd0.Update()
                rrcd1.MoveNext()
            End While
            rrcd0.Close()
            rrcd1.Close()
        End With
        On Error Resume Next
        ' Reopens the scratch table to count its rows, then adds zero-filled rows up to eight. For
        ' example, with three copied rows, five are added. With none, cont stays 0 and eight are
        ' added.
        rrcd0.Open("PercipientiIrpef" & NomePc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Dim cont As Int16
        If rrcd0.EOF = False Then
            rrcd0.MoveLast()
            cont = rrcd0.RecordCount


        End If
        While cont <> 8
            cont = cont + 1
            rrcd0.AddNew()
            ' Padding rows get idconto 0, so the idconto > 0 filter in MemorizzaIrpef skips them
            ' unless an account is later set on them.
            rrcd0.Fields("IdPercipienti").Value = 0
            rrcd0.Fields("idconto").Value = 0
            rrcd0.Fields("ImportoDare").Value = 0
            rrcd0.Fields("ImportoAvere").Value = 0
            rrcd0.Fields("numerotransazione").Value = 0
            rrcd0.Fields("idsede").Value = 0
            rrcd0.Fields("ComodoAutoNumberSede").Value = 0
            rrcd0.Fields("idsedelocale").Value = 0
            rrcd0.Update()
        End While
        Close_rrcd()
    End Sub
    ''' <summary>
    ''' Handles each scratch row that has an account. It looks up the stored row whose idautonumber
    ''' equals the scratch IdPercipienti. This method has no error handler, so a failing query or
    ''' update is raised to the caller, and rrcd0 and rrcd1 must be closed on entry.
    ''' </summary>
    Private Sub MemorizzaIrpef()
        rrcd0.Open("select * from PercipientiIrpef" & NomePc & " where idconto >0", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Do While rrcd0.EOF = False

            TblInput = "Select * from Percipientiirpef" & " where idautonumber=" & rrcd0.Fields("IdPercipienti").Value & " order by idautonumber"
            rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            With rrcd1
                ' If no stored row has this idautonumber, a new row is added, and its
                ' IdPercipienti is set to the current payee.
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                    rrcd1.Fields("IdPercipienti").Value = Id_percipienti
                End If

                ' Only the account and the two amounts are written back. numerotransazione and the
                ' site fields of the stored row are left as they were.
                rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                rrcd1.Fields("ImportoAvere").Value = rrcd0.Fields("ImportoAvere").Value
                rrcd1.Fields("ImportoDare").Value = rrcd0.Fields("ImportoDare").Value
                rrcd1.Update()
                rrcd1.Close()
                rrcd0.MoveNext()
            End With
        Loop
        rrcd0.Close()
    End Sub
End Class
