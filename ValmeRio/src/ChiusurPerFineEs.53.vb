' Handlers for a Windows Forms closing screen: most of them first check the DataInizio and
' DataFine boxes, then open a related form, launch a report, or build a scratch table and show it
' in a grid. They share state through variables declared outside these handlers: the sql text, the
' selected project, site and currency codes (C_Progetto, C_Sede, C_valuta), the Id_ filter values
' and the per-table names. The scratch-table flows run in a fixed order: create or reset the
' table, fill it, then format the grid that shows it. Grid formatting addresses columns by
' position, so it depends on the column order of the SELECT it displays.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.DataTable
Partial Friend Class ChiusurPerFineEs
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens the ledger movement filter for the account returned by
    ''' Funzioni_leggi_conto_fornitori.Id_contoSpravvRischiCambioA, over this form's date range,
    ''' when F6 is pressed alone.
    ''' </summary>
    Private Sub SCambioA1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles SCambioA1.KeyUp
        Dim KeyAscii As Short = CShort(eventArgs.KeyCode)
        ' KeyData holds the modifier keys in its high 16 bits, so integer division by &H10000
        ' leaves only them; 0 means no Shift, Ctrl or Alt was held.
        Dim shift As Short = CShort(eventArgs.KeyData \ &H10000)
        Dim DareCambioA As Double = Funzioni_leggi_conto_fornitori.Id_contoSpravvRischiCambioA

        ' With no account configured there is nothing to filter on, so the key is ignored.
        If IsNothing.IsNt(DareCambioA) Then Exit Sub

        ' 117 is the Keys.F6 code; together with shift = 0 this reacts only to a plain F6.
        If KeyAscii = 117 And shift = 0 Then

            If IsNothing.IsNt(DataFine.Text) Then Exit Sub
            If IsNothing.IsNt(DataInizio.Text) Then Exit Sub

            If Not IsDate(DataFine.Text) Then Exit Sub
            If Not IsDate(DataInizio.Text) Then Exit Sub

            NomeContabilità = "Partitadoppia"

            ' From here on any runtime error is skipped and execution goes on with the next
            ' statement, so a failure while filling or loading the filter form does not stop the
            ' handler.
            On Error Resume Next

            ' These shared values act as the filter's default project, currency, site and account
            ' while the filter form is loaded.
            Id_Progetto = C_Progetto
            Id_Valuta = C_valuta1
            Id_SedeCompetenza = C_Sede
            Id_conto = Funzioni_leggi_conto_fornitori.Id_contoSpravvRischiCambioA

            MovimentiFiltri_Pd.DataInizio.Text = DataInizio.Text
            MovimentiFiltri_Pd.DataFine.Text = DataFine.Text
            MovimentiFiltri_Pd.Check1.CheckState = System.Windows.Forms.CheckState.Checked
            MovimentiFiltri_Pd.Check5.CheckState = System.Windows.Forms.CheckState.Checked
            MovimentiFiltri_Pd.CheckBox1.CheckState = System.Windows.Forms.CheckState.Unchecked
            MovimentiFiltri_Pd.CheckBox9.CheckState = System.Windows.Forms.CheckState.Checked

            ' The same field values are written both before and after LoadForm, so the filter form
            ' shows this range and these check states even if loading resets its controls.
            TreatForms.LoadForm("MovimentiFiltri_Pd", True)
            MovimentiFiltri_Pd.DataInizio.Text = DataInizio.Text
            MovimentiFiltri_Pd.DataFine.Text = DataFine.Text
            MovimentiFiltri_Pd.Check1.CheckState = System.Windows.Forms.CheckState.Checked
            MovimentiFiltri_Pd.Check5.CheckState = System.Windows.Forms.CheckState.Checked
            MovimentiFiltri_Pd.CheckBox1.CheckState = System.Windows.Forms.CheckState.Unchecked
            MovimentiFiltri_Pd.CheckBox9.CheckState = System.Windows.Forms.CheckState.Checked
            MovimentiFiltri_Pd.Activate()

            ' The project, currency and site defaults are cleared once the filter form is open, so
            ' later screens don't inherit them; Id_conto keeps its value.
            Id_Progetto = 0
            Id_Valuta = 0
            Id_SedeCompetenza = 0

            ' This form is hidden, not closed, so its date boxes keep their values for when it is
            ' shown again.
            Me.Hide()
        End If


    End Sub


    ''' <summary>
    ''' Reads every row of the per-table NomeTabellaCPO into DataGridCApp, then formats the grid by
    ''' column position and restores the scroll position and selected row from x and y.
    ''' </summary>
    Private Sub RidimensionaCTC()

        On Error Resume Next

        sql = "select IDTransazione,"
        sql = sql + vbCrLf + "  gruppicoge.budgetitem ,"
        sql = sql + vbCrLf + " Cast (( " & NomeTabellaCPO & ".Spunta) as Bit) As Spunta ,"
        sql = sql + vbCrLf + "  conti.nomeconto ,"
        sql = sql + vbCrLf + "  contatti.NomeSocietà ,"
        sql = sql + vbCrLf + "  valute.descrizione ,"
        sql = sql + vbCrLf + "  ImportoDepositi  ,"
        sql = sql + vbCrLf + "  ImportoPrelievi  ,"
        sql = sql + vbCrLf + "  EuroDepositi ,"
        sql = sql + vbCrLf + "  EuroPrelievi , "
        sql = sql + vbCrLf + "  DValuta ,"
        sql = sql + vbCrLf + "  AValuta , "
        sql = sql + vbCrLf + "  SaldoOngValuta,"
        sql = sql + vbCrLf + "  SaldoOng,"
        sql = sql + vbCrLf + "" & NomeTabellaCPO & ".IdProgetto  ,"
        sql = sql + vbCrLf + "" & NomeTabellaCPO & ".idgruppo ,"
        sql = sql + vbCrLf + "" & NomeTabellaCPO & ".IDConto,"
        sql = sql + vbCrLf + "" & NomeTabellaCPO & ".IDContatto ,"
        sql = sql + vbCrLf + "" & NomeTabellaCPO & ".IdValuta,"
        sql = sql + vbCrLf + "" & NomeTabellaCPO & ".idprogettorendiconto ,"
        sql = sql + vbCrLf + "" & NomeTabellaCPO & ".IdSedeCompetenza,"
        sql = sql + vbCrLf + "" & NomeTabellaCPO & ".IdSedeAmm,"
        sql = sql + vbCrLf + " E.città as Comp,"
        sql = sql + vbCrLf + " EE.città as Field,"
        sql = sql + vbCrLf + "" & NomeTabellaCPO & ".badge,"
        sql = sql + vbCrLf + "  TitoloBreve"
        sql = sql + vbCrLf + " from "
        sql = sql + vbCrLf + "" & NomeTabellaCPO & ""
        ' These joins are inner joins, so a row whose account, group, currency, either site or
        ' reporting project has no match is left out of the grid; contatti is a left join, so rows
        ' without a contact still appear with an empty NomeSocietà.
        sql = sql + vbCrLf + "  inner join conti on  " & NomeTabellaCPO & ".idconto = conti.idconto"
        sql = sql + vbCrLf + "  left join contatti on " & NomeTabellaCPO & ".idcontatto = contatti.idcontatto"
        sql = sql + vbCrLf + "  inner join gruppicoge on " & NomeTabellaCPO & ".idgruppo = gruppicoge.idgruppo"
        sql = sql + vbCrLf + "  inner join valute on " & NomeTabellaCPO & ".idValuta = valute.id"
        sql = sql + vbCrLf + "  inner join Elencosedi E on " & NomeTabellaCPO & ".idsedecompetenza = E.idsede"
        sql = sql + vbCrLf + "  inner join Elencosedi EE on " & NomeTabellaCPO & ".idsedeAmm = EE.idsede"
        sql = sql + vbCrLf + "  inner join Progetti PP on " & NomeTabellaCPO & ".idprogettorendiconto = PP.id"

        ' The ordering decides which row each grid index points to, and the saved selection
        ' restored at the end of this method depends on that.
        sql = sql + vbCrLf + " order by "
        sql = sql + vbCrLf + "  gruppicoge.budgetitem ,"
        sql = sql + vbCrLf + "  conti.nomeconto ,"
        sql = sql + vbCrLf + "  contatti.NomeSocietà "

        Apri_Cs()

        Dim tmpadp As New DataTable

        CommandCPO = cs.CreateCommand
        CommandCPO.CommandText = sql
        StringaExportCPO1 = CommandCPO.CommandText
        tmpadp.Clear()
        ' Load reads the whole result into tmpadp, so the grid does not need the connection once
        ' Cs_close runs below.
        tmpadp.Load(CommandCPO.ExecuteReader)
        CommandCPO.Dispose()

        DataGridCApp.InitializeLifetimeService()
        Dim source As New BindingSource()

        source.DataSource = tmpadp

        DataGridCApp.ReadOnly = False
        DataGridCApp.DataSource = source

        If Not DataGridCApp.DataSource Is Nothing Then
            For Each column As DataGridViewColumn In DataGridCApp.Columns
                ' Each header cell is wrapped in an auto-filter cell that keeps the original,
                ' which adds a filter dropdown to every column.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 12.2, GraphicsUnit.Pixel)
            Next
        End If
        DataGridCApp.RowTemplate.Height = 18
        Cs_close(cs, CommandCPO)



        DataGridCApp.ReadOnly = False

        On Error Resume Next

        On Error Resume Next

        ' Every column is painted light yellow first, then the editable ones (2 and 6 to 9) are
        ' repainted light cyan, so colour marks what the user can change.
        With DataGridCApp
            Dim NumColonne As Integer
            NumColonne = CInt(.Columns.Count - 1)

            For i = 0 To NumColonne
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next i
            .Columns(2).DefaultCellStyle.BackColor = Color.LightCyan
            .Columns(6).DefaultCellStyle.BackColor = Color.LightCyan
            .Columns(7).DefaultCellStyle.BackColor = Color.LightCyan
            .Columns(8).DefaultCellStyle.BackColor = Color.LightCyan
            .Columns(9).DefaultCellStyle.BackColor = Color.LightCyan
            .Refresh()
        End With


        ' Only the checkbox (2) and the four amounts (6 to 9) stay editable; with the SELECT
        ' above, 0 and 1 are the transaction id and budget item, 3 to 5 are account, contact and
        ' currency, and everything from 10 on is read-only.
        For i = 0 To 1
            DataGridCApp.Columns(i).ReadOnly = True
        Next i

        For i = 2 To 2
            DataGridCApp.Columns(i).ReadOnly = False
        Next i

        For i = 3 To 5
            DataGridCApp.Columns(i).ReadOnly = True
        Next i


        For i = 6 To 9
            DataGridCApp.Columns(i).ReadOnly = False
        Next i

        For i = 10 To CInt(DataGridCApp.Columns.Count - 1)
            DataGridCApp.Columns(i).ReadOnly = True
        Next i


        DataGridCApp.Columns(0).Visible = False

        DataGridCApp.Columns(1).Width = 90
        DataGridCApp.Columns(2).Width = 70
        DataGridCApp.Columns(3).Width = 250
        DataGridCApp.Columns(4).Width = 200

        DataGridCApp.Columns(6).Width = 100
        DataGridCApp.Columns(7).Width = 100
        DataGridCApp.Columns(8).Width = 100
        DataGridCApp.Columns(9).Width = 100
        ' With the 26 columns of this SELECT, these are columns 24 and 25; the loops below set
        ' them again to 120 and 180, and those later values are the ones that stay.
        DataGridCApp.Columns(DataGridCApp.Columns.Count - 2).Width = 50
        DataGridCApp.Columns(DataGridCApp.Columns.Count - 1).Width = 50

        DataGridCApp.Columns(6).HeaderText = "Saldo D Val"
        DataGridCApp.Columns(7).HeaderText = "Saldo A Val"
        DataGridCApp.Columns(8).HeaderText = "Saldo D €"
        DataGridCApp.Columns(9).HeaderText = "Saldo A €"
        DataGridCApp.Columns(12).HeaderText = "Saldo Ong"
        DataGridCApp.Columns(13).HeaderText = "Saldo Ong"

        ' With 26 columns this hides 12 to 21: the two Ong balances and all the id columns, which
        ' leaves the site names, badge and short title visible at the right.
        For i = 12 To CInt(DataGridCApp.Columns.Count - 5)
            DataGridCApp.Columns(i).Visible = False
        Next

        ' Count - 3 to Count - 2 covers columns 23 and 24 when there are 26 columns.
        For i = CInt(DataGridCApp.Columns.Count - 3) To CInt(DataGridCApp.Columns.Count - 2)
            DataGridCApp.Columns(i).Width = 120
        Next

        For i = CInt(DataGridCApp.Columns.Count - 1) To CInt(DataGridCApp.Columns.Count - 1)
            DataGridCApp.Columns(i).Width = 180
        Next


        For i = 6 To 9
            DataGridCApp.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGridCApp.Columns(i).Width = 100
            DataGridCApp.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next i

        For i = 12 To 13
            DataGridCApp.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGridCApp.Columns(i).Width = 100
            DataGridCApp.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        ' DValuta and AValuta get a number format but are hidden, so they remain readable from
        ' code without being shown.
        For i = 10 To 11
            DataGridCApp.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGridCApp.Columns(i).Visible = False
            DataGridCApp.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next i


        ' Binding selects the first row by default, so it is deselected; with Resume Next an empty
        ' grid or an out-of-range saved index is skipped quietly.
        On Error Resume Next
        DataGridCApp.Rows(0).Selected = False

        PosDgvCPO1 = y
        PosStartCPO1 = x


        ' The first visible row is scrolled back to x, and only row y is left selected, restoring
        ' the view that x and y held.
        If Not IsNothing.IsNt(PosDgvCPO1) Then

            DataGridCApp.FirstDisplayedScrollingRowIndex = PosStartCPO1
            DataGridCApp.Rows(DataGridCApp.FirstDisplayedScrollingRowIndex).Selected = False
            DataGridCApp.Rows(0).Selected = False
            DataGridCApp.Rows(PosDgvCPO1).Selected = True
        End If

    End Sub

    ''' <summary>
    ''' After confirmation, clears every tick in the transfer table and resets the site and project
    ''' codes, then redraws the grid.
    ''' </summary>
    Private Sub Command2C_Trasf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command2C_Trasf.Click
        If MsgBox(S_Ask_UnFlagtAll(), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        C_Sede = 0
        C_Progetto = 0
        ' This update has no WHERE clause, so every row of NomeTabellaC_Trasf is unticked, not
        ' just the visible ones.
        sql = "update " & NomeTabellaC_Trasf & " set spunta = 0"
        EseguiSqlComm(sql)

        On Error Resume Next

        RidimensionaC_Trasf(DataGridC_Trasf)

        ' With nothing ticked, both totals and the balance must be zero, so they are set directly
        ' instead of being recomputed.
        TDareC_Trasf.Text = FormatNumber(0, 2)
        TAvereC_Trasf.Text = FormatNumber(0, 2)
        BalanceC_Trasf.Text = FormatNumber(0, 2)

    End Sub

    ''' <summary>
    ''' Prints the project balance report for the date range; it needs both dates and a selected
    ''' project.
    ''' </summary>
    Private Sub Button44_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button44.Click
        If IsNothing.IsNt(DataInizio.Text) Or IsNothing.IsNt(DataFine.Text) Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            DataInizio.Focus()
            Exit Sub
        End If

        If IsNothing.IsNt(C_Progetto) Then
            MsgBox(S_MancaProgetto, MsgBoxStyle.OkOnly)
            Exit Sub
        End If



        If IsNothing.IsNt(DataInizio.Text) Or IsNothing.IsNt(DataFine.Text) Then
            MsgBox(S_NonCompleto, MsgBoxStyle.OkOnly)
            DataInizio.Focus()
            Exit Sub
        End If

        If Not IsDate(DataInizio.Text) Then
            DataInizio.Focus()
            Exit Sub
        End If

        If Not IsDate(DataFine.Text) Then
            DataFine.Focus()
            Exit Sub
        End If


        ' The wait cursor covers both the data preparation and the report launch, which can take a
        ' while.
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor


        If Not IsNothing.IsNt(C_Progetto) Then
            ' StampaBilancioProgettoValutaReport prepares the report data first, then AccessReport
            ' opens the BilancioPrNoVal report from the database at Percorso_db.
            StampaBilancioProgettoValutaReport(DataInizio.Text, DataFine.Text, C_Progetto)
            AccessReport(Percorso_db, "BilancioPrNoVal", 2)
        End If

        Me.Cursor = System.Windows.Forms.Cursors.Default


    End Sub

    ''' <summary>
    ''' Selecting all the text on entry lets the user overwrite the description by simply typing.
    ''' </summary>
    Private Sub DescrizioneChiusuraCPr_Cr_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DescrizioneChiusuraCPr_Cr.Enter

        With DescrizioneChiusuraCPr_Cr
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DescrizioneChiusuraCPr_Cr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DescrizioneChiusuraCPr_Cr.KeyPress
        Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))

        ' Enter (13) and Tab (9) are marked handled so they do not reach the text box, and focus
        ' jumps straight to the button that builds the closing.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            On Error Resume Next
            Button32.Focus()
        End If


    End Sub

    ''' <summary>
    ''' Opens the SitgenChiusureEvdarex screen and hides this one.
    ''' </summary>
    Private Sub Button18_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button18.Click
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        TreatForms.LoadForm("SitgenChiusureEvdarex", True)
        Me.Hide()
        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Both dates are checked, end date first, setting the shared Errore flag on failure; then the
    ''' closing is built in three steps.
    ''' </summary>
    Private Sub Button17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button17.Click

        If IsNothing.IsNt(DataFine.Text) Or Not IsDate(DataFine.Text) Then
            Errore = True
            MsgBox(S_WrongDate, MsgBoxStyle.OkOnly)
            DataFine.Focus()
            Exit Sub
        End If

        If IsNothing.IsNt(DataInizio.Text) Or Not IsDate(DataInizio.Text) Then
            Errore = True
            MsgBox(S_WrongDate, MsgBoxStyle.OkOnly)
            DataInizio.Focus()
            Exit Sub
        End If

        C_valuta = 0
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting

        ' The table must exist before CaricaChiusuraEvdarex fills it, and the grid is formatted
        ' only after it has data.
        CreaTabChiusura()
        CaricaChiusuraEvdarex()
        RidimensionaChiusuraEvdarex()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Rebuilds this workstation's provisional closing table from scratch, fills it and shows it.
    ''' </summary>
    Private Sub Button32_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button32.Click
        If IsNothing.IsNt(DataFine.Text) Or Not IsDate(DataFine.Text) Then
            Errore = True
            MsgBox(S_WrongDate, MsgBoxStyle.OkOnly)
            DataFine.Focus()
            Exit Sub
        End If

        If IsNothing.IsNt(DataInizio.Text) Or Not IsDate(DataInizio.Text) Then
            Errore = True
            MsgBox(S_WrongDate, MsgBoxStyle.OkOnly)
            DataInizio.Focus()
            Exit Sub
        End If


        C_valuta = 0

        DataValute.Text = ""


        On Error Resume Next

        ' Appending NomePc gives each workstation its own table name, so users on different PCs do
        ' not overwrite each other's data.
        NomeTabellaCPr_Cr = "ChiusuraProvACr" & NomePc

        ' The drop runs under Resume Next, so a table that does not exist yet is not an error.
        cn.Execute("drop table " & NomeTabellaCPr_Cr)

        ' From here on an error shows its message, saves the failing sql to a text file and
        ' resumes with the next statement.
        On Error GoTo MsgErrore1
        On Error GoTo MsgErrore1

        ' The table has an IDENTITY key, a Sel tick that defaults to 0, balances stored as
        ' Decimal(18,2), plus account, contact and badge columns for each row.
        sql = "CREATE TABLE [" & NomeTabellaCPr_Cr & "] ("
        sql = sql + vbCrLf + "  [IDTransazione] [int] IDENTITY (1,1) NOT NULL "
        sql = sql + vbCrLf + ",  [Sel] [Bit] not NULL default '0' "
        sql = sql + vbCrLf + ",  [SaldoCrItalia] [Decimal] (18,2)  NULL "
        sql = sql + vbCrLf + ",  [SaldoCrLoco] [Decimal] (18,2)  NULL "
        sql = sql + vbCrLf + ",  [SaldoProventi] [Decimal] (18,2)  NULL "
        sql = sql + vbCrLf + ",  [Saldo] [Decimal] (18,2)  NULL "
        sql = sql + vbCrLf + ",  [SaldoCrItaliaE] [Decimal] (18,2)  NULL "
        sql = sql + vbCrLf + ",  [SaldoCrLocoE] [Decimal] (18,2)  NULL "
        sql = sql + vbCrLf + ",  [SaldoProventiE] [Decimal] (18,2)  NULL "
        sql = sql + vbCrLf + ",  [SaldoE] [Decimal] (18,2)  NULL "
        sql = sql + vbCrLf + ",  [IdProgetto] [int] NULL "
        sql = sql + vbCrLf + ",  [IdValuta] [int] NULL "
        sql = sql + vbCrLf + ",  [IdSedeCompetenza] [int] NULL"
        sql = sql + vbCrLf + ",  [BadgeCrI] nvarchar(20) NULL"
        sql = sql + vbCrLf + ",  [BadgeCrL] nvarchar(20) NULL"
        sql = sql + vbCrLf + ",  [BadgeD] nvarchar(20) NULL"
        sql = sql + vbCrLf + ",  [IdContoCrHq] [int] NULL "
        sql = sql + vbCrLf + ",  [IdContoCrLoco] [int] NULL "
        sql = sql + vbCrLf + ",  [IdContoPr] [int] NULL"
        sql = sql + vbCrLf + ",  [IdContattoCrHq] [int] NULL "
        sql = sql + vbCrLf + ",  [IdContattoCrLoco] [int] NULL "
        sql = sql + vbCrLf + ",  [IdContattoPr] [int] NULL"
        sql = sql + vbCrLf + ",  [Loco] [int] NULL"
        sql = sql + vbCrLf + ",  [Budget] [Decimal] (18,2)  NULL "
        sql = sql + vbCrLf + ",  [Introiti] [Decimal] (18,2)  NULL "
        sql = sql + vbCrLf + ") "
        EseguiSqlComm(sql)
        CaricaChiusureCPr_Cr()
        RidimensionaCPr_Cr()
        Exit Sub
' Resume Next goes back to the statement after the one that failed, so a failed CREATE still leads
' on to the load and grid steps.
MsgErrore1:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next

    End Sub

    Private Sub Button26_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button26.Click
        ' Only users whose Id_SedeGlobale is 1 or lower and who have AB_Inserisci permission can
        ' open the SitgenDC screen; everyone else gets the not-authorised message.
        If Id_SedeGlobale > 1 Then
            MsgBox(S_NonAutorizzato, MsgBoxStyle.OkOnly)
            Exit Sub
        End If

        If Not AB_Inserisci Then
            MsgBox(S_NonAutorizzato, MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        TreatForms.LoadForm("SitgenDC", True)
        Me.Hide()
    End Sub

End Class
