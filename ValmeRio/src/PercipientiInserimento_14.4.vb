' Sets up a data-entry form for payments to selected contacts, using two work tables named with
' NomePc: a detail table named in Tabella_Percipienti and a PercipientiTesta header table. The
' Load handler fills the lookup combos, rebuilds and empties the work tables, shows the detail
' grid and computes the starting totals. Salvataggio_dettaglio writes one detail row with the
' shared rrcd1 recordset, then calls Ridimensiona_dettaglio to reload the grid and
' S_Totaleemolumento to recompute the gross total. Totale_Percipienti recomputes the gross sum and
' derives the net amount from it and ImpIrpef, after forcing the amount boxes to numeric text.
Option Strict Off
Option Explicit On
Imports System.Data.SqlClient ' nuova
Imports ADODB
Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices.Marshal
Partial Friend Class PercipientiInserimento_14
	Inherits System.Windows.Forms.Form

    '   Inizio passaggio variabili
    '  Fine passaggio variabili
    Private Sub PercipientiInserimento_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load

        TraduciFormPercipientiInserimento()
        Errore_Dati = False
        ' Only contacts whose IdTipoAnagrafica is 3, 5 or above 18 are offered, ordered by name
        ' and then by type.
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
        CaricaCB(DataCombo1, sql, "nomesocietà", "idcontatto")
        ' From here on, runtime errors are skipped, so a missing currency row or a failed table
        ' statement does not stop the form from loading.
        On Error Resume Next
        ' 05/05/2023

        C_Valuta = 1001


        ' The currency is fixed to id 1001 and only its description is shown in Combo4.
        TblInput = "Select * from valute where id=" & C_Valuta

        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        Combo4.Text = rrcd0.Fields("descrizione").Value
        rrcd0.Close()

        ' Only projects whose chiuso flag is 0 or NULL are listed.
        CaricaCB(DcProgetto, "SELECT ID, TitoloBreve,Description, Type From progetti where chiuso=0 or chiuso is null   ORDER BY titolobreve", "titolobreve", "id")

        On Error Resume Next
        Combo1.Items.Add("Debito")
        Combo1.Items.Add("Credito")

        ' Suffixing NomePc gives each machine its own detail table, so that users on different
        ' machines do not share rows.
        Tabella_Percipienti = "Percipientidettaglio" & NomePc
        On Error Resume Next
        ' The detail table is dropped and recreated on every load, so its layout always matches
        ' the CREATE below and its identity counter restarts.
        sql = "drop TABLE [" & Tabella_Percipienti & "] "
        EseguiSqlComm(sql)

        sql = "CREATE TABLE [" & Tabella_Percipienti & "] ("
        sql = sql & vbCrLf & " [IdPercipientiPaga] int NULL,"
        sql = sql & vbCrLf & " [IdProgetto] int NULL,"
        sql = sql & vbCrLf & " [IDConto] int NULL,"
        sql = sql & vbCrLf & " [PercentualeProgetto] decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [ImportoDepositi] decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [ImportoPrelievi] decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [EuroDepositi] decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [EuroPrelievi] decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [AliquotaIrpef] decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [Description] nvarchar (60) NULL,"
        sql = sql & vbCrLf & " [Ref_Nr] Nvarchar(Max) NULL,"
        sql = sql & vbCrLf & " [DataReport] smalldatetime NULL,"
        ' IdAutonumber is the key that Salvataggio_dettaglio uses to find the row being edited.
        sql = sql & vbCrLf & " [IdAutonumber] int NOT NULL identity(1,1),"
        sql = sql & vbCrLf & " [ComodoAutoNumberSede] int NULL,"
        sql = sql & vbCrLf & " [idSedeLocale] int NULL,"
        sql = sql & vbCrLf & " [IDConto1] int NULL,"
        sql = sql & vbCrLf & " [IdProgettoAdmin] int NULL,"
        sql = sql & vbCrLf & " [ImpIva] bit not NULL default 0"

        sql = sql & vbCrLf & " )"
        EseguiSqlComm(sql)

        ' The header table is created but not dropped first, so when it already exists the CREATE
        ' has no effect under On Error Resume Next.
        sql = " CREATE TABLE [PercipientiTesta" & NomePc & "] ("
        sql = sql & vbCrLf & " [IdPercipientiPaga] int NULL,"
        sql = sql & vbCrLf & " [IDContatto] int NULL,"
        sql = sql & vbCrLf & " [Debito_Credito] nvarchar (7) NULL,"
        sql = sql & vbCrLf & " [DataPercipienti] smalldatetime NULL,"
        sql = sql & vbCrLf & " [DataPagamento] smalldatetime NULL,"
        sql = sql & vbCrLf & " [IdSede] int NULL,"
        sql = sql & vbCrLf & " [IdValuta] int NULL,"
        sql = sql & vbCrLf & " [NumeroTransazione] int NULL,"
        sql = sql & vbCrLf & " [InpsDipendente] decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [InailDipendente] decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [InpsDatore] decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [InailDatore] decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [DetrazioneIrpef] decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [ConguaglioIrpef] decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [Debito_CreditoConguaglio] nvarchar (7) NULL,"
        sql = sql & vbCrLf & " [IrpefLorda] decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [AltreTrattenute] decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [Acconti] decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [IdPercipienti] int NULL,"
        sql = sql & vbCrLf & " [ComodoAutoNumberSede] int NULL,"
        sql = sql & vbCrLf & " [idSedeLocale] int NULL,"
        sql = sql & vbCrLf & " [IdProgetto] int NULL,"
        sql = sql & vbCrLf & " [DataReport] smalldatetime NULL,"
        sql = sql & vbCrLf & " [Donazione] decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [NettoInPercipienti] decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [IrpefNetta] decimal(18,2) NULL"

        sql = sql & vbCrLf & " )"
        EseguiSqlComm(sql)

        ' Both tables are emptied whether or not they were just created, so every session starts
        ' with no rows.
        EseguiSqlComm("delete from PercipientiTesta" & NomePc)
        EseguiSqlComm("delete from " & Tabella_Percipienti)

        Ridimensiona_dettaglio()
        On Error Resume Next

        On Error Resume Next

        Combo1.Text = "Debito"

        AliquotaIrpef.Text = "0,00"
        Azzera_dettaglio()
        S_Totaleemolumento()
        Totale_Percipienti()
        On Error Resume Next
        CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")
        On Error Resume Next
        On Error Resume Next

        ComboSede.Text = ""

        ' When IsNt(C_SedeCompetenza) is False, the competence site fills ComboSede, and it is
        ' also copied into the administrative site when IsNt(C_SedeAmm) is True.
        If IsNt(C_SedeCompetenza) = False Then

            If IsNt(C_SedeAmm) = True And IsNt(C_SedeCompetenza) = False Then

                C_SedeAmm = C_SedeCompetenza


                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            End If

            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)

        End If

        ' UsaSedeAmm decides whether the administrative site combo and its label are shown at all.
        If UsaSedeAmm() = True Then
            ComboSedeAmm.Visible = True
            Label6.Visible = True
        Else
            ComboSedeAmm.Visible = False
            Label6.Visible = False
        End If
        Frame1.Enabled = True
        Frame3.Enabled = True
        Frame1.Visible = True
        Frame3.Visible = True
        Combo1.Visible = True
        CaricaContiIrpef()
        Azzera()

        If IsNt(Id_Fornitore) = False Then
            C_Contatto = Id_Fornitore

            DataCombo1.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", Id_Fornitore)
            Id_Fornitore = 0

            If IsNt(Id_Progetto) = False Then
                C_ProgettoRendiconto = Id_Progetto

            End If

            CaricaDcBItem()

        End If
        Id_Progetto = 0
        DataCombo1.Focus()

    End Sub
    ''' <summary>
    ''' Reloads the detail grid from the work table, joined to the account, project and
    ''' account-group tables.
    ''' </summary>
    Private Sub Ridimensiona_dettaglio()
        sql = "SELECT T.IdPercipientiPaga, "
        sql = sql & vbCrLf & " T.idprogetto, "
        sql = sql & vbCrLf & " P.titolobreve, "
        sql = sql & vbCrLf & " T.idconto, "
        sql = sql & vbCrLf & " C.nomeconto,"
        sql = sql & vbCrLf & " T.PercentualeProgetto,"

        sql = sql & vbCrLf & " T.eurodepositi, "
        sql = sql & vbCrLf & " T.AliquotaIrpef, "
        sql = sql & vbCrLf & " T.impiva,"
        sql = sql & vbCrLf & " T.description, "
        sql = sql & vbCrLf & " T.Ref_Nr, "
        sql = sql & vbCrLf & " T.IDConto1,"
        sql = sql & vbCrLf & " G.IDGruppo, "
        sql = sql & vbCrLf & " G.BudgetItem, "
        sql = sql & vbCrLf & " G.Dettagli,"
        sql = sql & vbCrLf & " T.idautonumber,T.idprogettoadmin "


        ' The joins are inner joins, so a detail row whose account, project or account group has
        ' no match does not appear in the grid.
        sql = sql & vbCrLf & " FROM ((" & Tabella_Percipienti & " AS T "

        ' modifica del 160323
        sql = sql & vbCrLf & " inner join Conti AS C on  T.IDConto = C.IdConto)"
        sql = sql & vbCrLf & " inner join Progetti AS P on T.IdProgetto = P.ID) "
        sql = sql & vbCrLf & " inner join gruppicoge as G  "
        sql = sql & vbCrLf & " on C.idGruppoCoge= g.idgruppo "

        Apri_Cs()

        Dim Dt As New DataTable


        Command = cs.CreateCommand()
        Command.CommandText = sql

        ' The exact query text is kept in StringaExportDataGrid1 for later use by other code.
        StringaExportDataGrid1 = Command.CommandText
        Dt.Clear()

        ' The rows are copied into a DataTable, so the grid keeps its data after Cs_close closes
        ' the connection.
        Dt.Load(Command.ExecuteReader())
        Command.Dispose()

        DataGrid1.InitializeLifetimeService()

        Dim dss As New BindingSource(Dt, Nothing)

        With DataGrid1
            .ReadOnly = False
            .DataSource = dss

            If Not .DataSource Is Nothing Then
                For Each column As DataGridViewColumn In .Columns
                    ' Each header cell is swapped for an auto-filter header cell that wraps the
                    ' original.
                    column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                    column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
                Next
            End If
            .RowTemplate.Height = 19
        End With

        Cs_close(cs, Command)

        DataGrid1.ReadOnly = True
        ' Column indexes follow the SELECT order: 0 IdPercipientiPaga, 1 idprogetto, 2
        ' titolobreve, 3 idconto, 4 nomeconto, 5 PercentualeProgetto, 6 eurodepositi, 7
        ' AliquotaIrpef, 8 impiva, 9 description, 10 Ref_Nr, 11 IDConto1, 12 IDGruppo, 13
        ' BudgetItem, 14 Dettagli, 15 idautonumber, 16 idprogettoadmin.
        On Error Resume Next
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Visible = False
        DataGrid1.Columns(2).HeaderText = "Progetto"

        DataGrid1.Columns(2).Width = 200

        DataGrid1.Columns(3).Visible = False

        DataGrid1.Columns(4).HeaderText = "Budget item"
        DataGrid1.Columns(4).Width = 300

        DataGrid1.Columns(5).HeaderText = "% Progetto"
        DataGrid1.Columns(5).Visible = False
        DataGrid1.Columns(5).DefaultCellStyle.Format = "#,##0.00"

        DataGrid1.Columns(6).DefaultCellStyle.Format = "#,##0.00"
        DataGrid1.Columns(6).HeaderText = "     €"
        DataGrid1.Columns(6).Width = 100
        DataGrid1.Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGrid1.Columns(7).HeaderText = "Al.Irpef"
        DataGrid1.Columns(7).Width = 100
        DataGrid1.Columns(7).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGrid1.Columns(8).Width = 70
        DataGrid1.Columns(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGrid1.Columns(9).HeaderText = "Descrizione"
        DataGrid1.Columns(9).Width = 350

        DataGrid1.Columns(10).Visible = True
        DataGrid1.Columns(10).Width = 250
        DataGrid1.Columns(11).Visible = False


        DataGrid1.Columns(12).Visible = False
        DataGrid1.Columns(13).Width = 100
        DataGrid1.Columns(14).HeaderText = "Piano Conti"
        ' This second assignment replaces the header text set on the line above.
        DataGrid1.Columns(14).HeaderText = "Descrizione Conto"
        DataGrid1.Columns(14).Width = 250
        DataGrid1.Columns(14).Visible = True
        DataGrid1.Columns(15).Visible = True
        DataGrid1.Columns(13).Visible = True
        ' With 17 columns, Count - 2 is idautonumber and Count - 1 is idprogettoadmin, so both end
        ' up hidden even though column 15 was made visible above.
        DataGrid1.Columns(DataGrid1.Columns.Count - 2).Visible = False
        DataGrid1.Columns(DataGrid1.Columns.Count - 1).Visible = False
        DataGrid1.Columns(6).DefaultCellStyle.Format = "#,##0.00"
        DataGrid1.Columns(7).DefaultCellStyle.Format = "#,##0.00"
        On Error Resume Next
        DataGrid1.Rows(0).Selected = False

        ' When a saved position exists, the grid scrolls to PosStart1 and reselects row PosDgv1;
        ' out-of-range values are skipped by the error handler.
        If IsNt(PosDgv1) = False Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If
        TraduciFormDataGrid_PercipientiInserimento()
    End Sub
    ''' <summary>
    ''' Inserts a new detail row, or updates the row whose idautonumber equals
    ''' Id_Percipienti_dettaglio when that value is set. Afterwards it clears the id and refreshes
    ''' the grid and the gross total.
    ''' </summary>
    Private Sub Salvataggio_dettaglio()
        On Error GoTo ErroreSalvataggio
        If IsNt(Id_Percipienti_dettaglio) = False Then
            TblInput = "Select * from " & Tabella_Percipienti & " where idautonumber=" & Id_Percipienti_dettaglio
            rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd1.MoveFirst()
        Else
            TblInput = "Select * from " & Tabella_Percipienti
            rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd1.AddNew()
        End If
        rrcd1.Fields("idconto").Value = Cd_conto

        ' The project is not taken from a combo but derived from the account through
        ' Progetto_Collegato.
        rrcd1.Fields("idprogetto").Value = Progetto_Collegato(Cd_conto)
        rrcd1.Fields("percentualeprogetto").Value = 0
        rrcd1.Fields("importodepositi").Value = 0
        rrcd1.Fields("importoprelievi").Value = 0
        rrcd1.Fields("eurodepositi").Value = Eurodepositi.Text
        rrcd1.Fields("europrelievi").Value = 0
        ' CheckState.Checked is 1 and Unchecked is 0, so negating gives -1 or 0, and the bit
        ' column stores True or False.
        rrcd1.Fields("impiva").Value = -Check1.CheckState
        ' When the box is not checked, the rate is cleared to 0 in the textbox before it is saved,
        ' so only checked rows keep an IRPEF rate.
        If Not Check1.CheckState = CheckState.Checked Then
            AliquotaIrpef.Text = 0
        End If

        rrcd1.Fields("AliquotaIrpef").Value = AliquotaIrpef.Text
        rrcd1.Fields("Description").Value = Cd_descrizione
        ' Only the first 50 characters of the reference are stored.
        rrcd1.Fields("Ref_Nr").Value = Mid(Ref_Nr.Text, 1, 50)

        rrcd1.Fields("DataReport").Value = DataReport.Text ' aggiunto 140621
        rrcd1.Fields("idconto1").Value = C_spese ' aggiunto 180922
        rrcd1.Fields("idprogettoadmin").Value = C_Donor ' aggiunto 200122

        rrcd1.Update()
        rrcd1.Close()
        On Error Resume Next

        If IsNt(DataGrid1.Rows.Count) Then
            On Error Resume Next

        End If

        ' Clearing the id makes the next save insert a new row unless an existing row is selected
        ' again.
        Id_Percipienti_dettaglio = 0

        Ridimensiona_dettaglio()

        S_Totaleemolumento()
        Exit Sub

ErroreSalvataggio:
        ' Err is copied before the cleanup calls below, because those calls could overwrite it.
        Dim NumeroErrore As Integer = Err.Number
        Dim FonteErrore As String = Err.Source
        Dim DescrizioneErrore As String = Err.Description
        ' Any pending edit is cancelled and the shared rrcd1 is closed, so later callers can open
        ' it again. The original error is then raised again to the caller.
        If rrcd1.State <> ObjectStateEnum.adStateClosed Then
            If rrcd1.EditMode <> EditModeEnum.adEditNone Then
                rrcd1.CancelUpdate()
            End If
            rrcd1.Close()
        End If
        Err.Raise(NumeroErrore, FonteErrore, DescrizioneErrore)

    End Sub
    ''' <summary>
    ''' Resets the entry fields and the selected-row id, so the next save adds a new row with the
    ''' IVA box unchecked.
    ''' </summary>
    Private Sub Azzera_dettaglio()
        Id_Percipienti_dettaglio = 0
        Cd_conto = 0
        C_Donor = 0
        Cd_descrizione = ""
        Eurodepositi.Text = ""
        AliquotaIrpef.Text = "0,00"
        Ref_Nr.Text = ""
        DCBItem.Text = ""
        Description.Text = ""
        Check1.CheckState = CheckState.Unchecked
    End Sub
    Private Sub PercipientiInserimento_FormClosed(eventSender As Object, eventArgs As FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        ' Closing the form clears N_transizione and then calls Back_Form.
        N_transizione = 0
        Back_Form()
    End Sub
    ''' <summary>
    ''' Normalizes the amount boxes and recomputes the gross total and the net amount. For example,
    ''' a gross of 1.500,00 and ImpIrpef of 300,00 give NettoInPercipienti 1.200,00.
    ''' </summary>
    Private Sub Totale_Percipienti()
        If IsNumeric(TotaleImponibile.Text) = False Then
            ' The "0,00" defaults use a comma decimal separator, and the later IsNumeric,
            ' FormatNumber and CDbl calls read the text with the current culture.
            TotaleImponibile.Text = "0,00"
        End If
        If IsNumeric(Emolumentolordo.Text) = False Then
            Emolumentolordo.Text = "0,00"
        End If
        If IsNt(Emolumentolordo.Text) = True Then
            Emolumentolordo.Text = "0,00"
        End If
        If IsNt(TotaleImponibile.Text) = True Then
            TotaleImponibile.Text = "0,00"
        End If
        ' The loop runs exactly once, for i = 0.
        For i = 0 To 0
            If IsNt(ImpIrpef.Text) Then
                ImpIrpef.Text = "0,00"
            End If
        Next
        If IsNumeric(TotaleImponibile.Text) = True Then
            TotaleImponibile.Text = FormatNumber(TotaleImponibile.Text, 2)
        End If
        If IsNumeric(Emolumentolordo.Text) = True Then
            Emolumentolordo.Text = FormatNumber(Emolumentolordo.Text, 2)
        End If
        With rrcd1
            ' SUM returns one row even on an empty table, but its value is NULL then, which is why
            ' the NULL case writes 0.
            .Open("Select sum (Eurodepositi) as Totale from " & Tabella_Percipienti, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If .EOF = False Then
                If IsNt(.Fields("Totale").Value) = False Then
                    Emolumentolordo.Text = FormatNumber(.Fields("Totale").Value, 2)
                Else
                    Emolumentolordo.Text = FormatNumber(0, 2)
                End If

            End If
            .Close()
        End With
        ' ImpIrpef must hold numeric text here; the defaults set above make sure an empty box is
        ' treated as zero.
        NettoInPercipienti.Text = FormatNumber(CDbl(Emolumentolordo.Text) - CDbl(ImpIrpef.Text), 2)

    End Sub
    Private Sub ImpIrpef_Enter(eventSender As Object, eventArgs As EventArgs) Handles ImpIrpef.Enter
        With ImpIrpef
            ' Selecting the whole text on entry lets a new amount replace the old one instead of
            ' being appended to it.
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub ImpIrpef_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles ImpIrpef.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Only the Enter key (code 13) acts. Marking it handled stops the key from reaching the
        ' textbox.
        If KeyAscii = 13 Then
            KeyAscii = 0
            eventArgs.Handled = True

            ' Numeric input is passed through ControllaVirgola and formatted to two decimals;
            ' anything else becomes 0,00 before the amount is saved and the totals are recomputed.
            If IsNumeric(ImpIrpef.Text) Then

                ImportoConVirgola = ImpIrpef.Text
                ControllaVirgola(ImportoConVirgola)
                ImpIrpef.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                ImpIrpef.Text = "0,00"

            End If

            SalvataggioIrpefTemp()
            Totale_Percipienti()
            Command2.Focus()

        End If
    End Sub
    ''' <summary>
    ''' Sums eurodepositi over the non-NULL detail rows into Emolumentolordo, reading the result by
    ''' position. It uses its own local recordset, so it does not disturb the shared rrcd1.
    ''' </summary>
    Private Sub S_Totaleemolumento()

        Dim RsTotReg As New ADODB.Recordset
        RsTotReg.Open("SELECT Sum(" & Tabella_Percipienti & ".eurodepositi) AS SommaDiPercentualeProgetto FROM " & Tabella_Percipienti & " where not eurodepositi is null", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' If there are no rows or the sum is NULL, the total is shown as 0,00.
        If RsTotReg.EOF = False Then
            If IsNt(RsTotReg.Fields(0).Value) = False Then
                Emolumentolordo.Text = FormatNumber(RsTotReg.Fields(0).Value, 2)
            Else : Emolumentolordo.Text = "0,00"
            End If
        Else : Emolumentolordo.Text = "0,00"
        End If

        RsTotReg.Close()
    End Sub

End Class
