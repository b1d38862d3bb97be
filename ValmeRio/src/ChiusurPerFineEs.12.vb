' Lists the exchange-rate differences held in the table PartitaDoppiaDiffCambi suffixed with
' NomePc, and posts the ones the user ticks. CreaTabellaDifCambi drops and rebuilds that table,
' RidimensionaDCambi aggregates it into DataGrid1, and the DCCommand2 click walks the grid, hands
' each ticked row to Aggiorna_LggDC, deletes it from the table and reloads. The methods share
' form-level state: sql, PosDgv1/PosStart1 (the selected row and the first visible row, kept
' across reloads), the filter ids C_valuta, C_Progetto, C_Sede and C_ContoF, and the counters
' N_regI/N_RegF. The grid code addresses columns by position, so the SELECT list and the
' formatting indexes must change together.
Imports ADODB.Recordset
Imports System.Data.SqlClient

Imports System.Drawing.Color
Imports System.Math

Partial Friend Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reloads DataGrid1 and puts the user back where they were. PosDgv1 and PosStart1 are copied
    ''' into P1/P2 at entry and written back just before the position is reapplied, so nothing that
    ''' runs in between can move the grid's return point.
    ''' </summary>
    Private Sub RidimensionaDCambi()
        ' Without an end date nothing is queried and the grid keeps its previous content.
        If IsNothing.IsNt(DataFine.Text) Then
            Exit Sub
        End If
        On Error Resume Next

        Dim P1 As Integer = PosDgv1
        Dim P2 As Integer = PosStart1

        sql = "Select "
        sql = sql & vbCrLf & " PartitaDoppiaDiffCambi" & NomePc & ".seleziona"
        sql = sql & vbCrLf & ", gruppicoge.IDMacro"
        sql = sql & vbCrLf & ", gruppicoge.IdGruppi"
        sql = sql & vbCrLf & ", gruppicoge.Dettagli As S_Conto"
        sql = sql & vbCrLf & ", Conti.Contoreport"
        sql = sql & vbCrLf & ", Conti.Nomeconto as BudgetLine"
        sql = sql & vbCrLf & ", Contatti.Nomesocietà"
        sql = sql & vbCrLf & ", Progetti.titolobreve as Project"
        sql = sql & vbCrLf & ", PartitaDoppiaDiffCambi" & NomePc & ".badge "
        sql = sql & vbCrLf & ", valute.descrizione as Curr"
        ' Each group yields three sums: the amount in its own currency, the euro amount as booked,
        ' and the euro amount at the InforEuro rate. Diff1 is the sum of the stored difference
        ' column.
        sql = sql & vbCrLf & ", SUM(ImportoDepositi - ImportoPrelievi) AS Currency"

        sql = sql & vbCrLf & ", SUM(EuroDepositi - EuroPrelievi) AS Contabilità"

        sql = sql & vbCrLf & ", SUM(EuroDepositiInforeuro - EuroPrelieviInforeuro)  AS Attuale"
        sql = sql & vbCrLf & ", SUM(DiffCambioInforEuro) As Diff1"
        sql = sql & vbCrLf & ", E.città as Comp"
        sql = sql & vbCrLf & ", E1.città as Field"
        sql = sql & vbCrLf & ", PartitaDoppiaDiffCambi" & NomePc & ".idContatto"
        sql = sql & vbCrLf & ", PartitaDoppiaDiffCambi" & NomePc & ".idValuta"
        'IncoerenzaSedeAmm
        sql = sql & vbCrLf & ", PartitaDoppiaDiffCambi" & NomePc & ".idsedecompetenza"
        sql = sql & vbCrLf & ", PartitaDoppiaDiffCambi" & NomePc & ".idsedeamm"
        sql = sql & vbCrLf & ", PartitaDoppiaDiffCambi" & NomePc & ".idConto"
        sql = sql & vbCrLf & ", PartitaDoppiaDiffCambi" & NomePc & ".idprogettorendiconto"
        ' IdTransazione is in the select and group lists, and it is an identity column, so every
        ' grid row is exactly one table row. This is what lets the click handler delete precisely
        ' the row it posted.
        sql = sql & vbCrLf & ", PartitaDoppiaDiffCambi" & NomePc & ".IdTransazione"

        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " PartitaDoppiaDiffCambi" & NomePc & " "
        sql = sql & vbCrLf & " INNER JOIN gruppicoge  ON PartitaDoppiaDiffCambi" & NomePc & ".idgruppo = gruppicoge.IDGruppo "
        sql = sql & vbCrLf & " INNER JOIN conti  ON PartitaDoppiaDiffCambi" & NomePc & ".idconto = conti.idconto "
        sql = sql & vbCrLf & " INNER JOIN valute ON PartitaDoppiaDiffCambi" & NomePc & ".idValuta = valute.ID "
        sql = sql & vbCrLf & " INNER JOIN elencosedi E ON PartitaDoppiaDiffCambi" & NomePc & ".idsedecompetenza = E.IDsede "

        sql = sql & vbCrLf & " INNER JOIN elencosedi E1 ON PartitaDoppiaDiffCambi" & NomePc & ".idsedeamm = E1.IDsede "
        ' Only contatti is a left join, so rows without a contact still appear with an empty
        ' company name. A row with no match in any inner-joined table is dropped.
        sql = sql & vbCrLf & " left JOIN contatti ON PartitaDoppiaDiffCambi" & NomePc & ".idcontatto = contatti.IDcontatto "
        sql = sql & vbCrLf & " INNER JOIN progetti  ON progetti.id = PartitaDoppiaDiffCambi" & NomePc & ".idprogettorendiconto "


        If IsNothing.IsNt(C_valuta) Then
        Else
            ' The condition is appended to the ON clause of the progetti inner join, which filters
            ' the same way a WHERE would. For example, C_valuta = 3 adds " and (idValuta=  3)".
            sql = sql & vbCrLf & " and (idValuta=  " & C_valuta & ")"
        End If

        sql = sql & vbCrLf & " GROUP BY "

        sql = sql & vbCrLf & " PartitaDoppiaDiffCambi" & NomePc & ".seleziona"
        sql = sql & vbCrLf & ", gruppicoge.IDMacro"
        sql = sql & vbCrLf & ", gruppicoge.IdGruppi"
        sql = sql & vbCrLf & ", gruppicoge.Dettagli"
        sql = sql & vbCrLf & ", Conti.Contoreport"
        sql = sql & vbCrLf & ", Conti.Nomeconto"
        sql = sql & vbCrLf & ", Contatti.Nomesocietà"
        sql = sql & vbCrLf & ", PartitaDoppiaDiffCambi" & NomePc & ".badge "
        sql = sql & vbCrLf & ", valute.descrizione"
        sql = sql & vbCrLf & ", Progetti.titolobreve"
        sql = sql & vbCrLf & ", E.città"
        sql = sql & vbCrLf & ", E1.città"
        sql = sql & vbCrLf & ", PartitaDoppiaDiffCambi" & NomePc & ".idContatto"

        sql = sql & vbCrLf & ", PartitaDoppiaDiffCambi" & NomePc & ".idValuta"
        sql = sql & vbCrLf & ", PartitaDoppiaDiffCambi" & NomePc & ".idsedecompetenza"
        sql = sql & vbCrLf & ", PartitaDoppiaDiffCambi" & NomePc & ".idsedeamm"
        sql = sql & vbCrLf & ", PartitaDoppiaDiffCambi" & NomePc & ".idConto"
        sql = sql & vbCrLf & ", PartitaDoppiaDiffCambi" & NomePc & ".idprogettorendiconto"
        sql = sql & vbCrLf & ", PartitaDoppiaDiffCambi" & NomePc & ".IdTransazione"
        ' Groups whose difference sums to exactly zero are left out, so a row stored with the
        ' default DiffCambioInforEuro of 0 never shows.
        sql = sql & vbCrLf & " HAVING NOT"
        sql = sql & vbCrLf & "  SUM(DiffCambioInforEuro) =0"

        sql = sql & vbCrLf & " ORDER  BY "
        sql = sql & vbCrLf & " gruppicoge.IDMacro"
        sql = sql & vbCrLf & ", gruppicoge.IdGruppi"
        sql = sql & vbCrLf & ", gruppicoge.Dettagli "
        sql = sql & vbCrLf & ", Conti.Contoreport"
        sql = sql & vbCrLf & ", Conti.Nomeconto  "
        sql = sql & vbCrLf & ", Contatti.Nomesocietà"
        sql = sql & vbCrLf & ", Progetti.titolobreve "
        sql = sql & vbCrLf & ", PartitaDoppiaDiffCambi" & NomePc & ".badge "
        sql = sql & vbCrLf & ", valute.descrizione"
        sql = sql & vbCrLf & ", E.città "
        sql = sql & vbCrLf & ", E1.città "
        Apri_Cs3()
        Dim DbContoReportDataTable34 As New DataTable


        Command01 = cs3.CreateCommand
        Command01.CommandText = sql
        On Error GoTo MykErr0
        ' The final query text is also kept in StringaExportDataGrid1.
        StringaExportDataGrid1 = Command01.CommandText

        DbContoReportDataTable34.Clear()
        DbContoReportDataTable34.Load(Command01.ExecuteReader)

        Command01.Dispose()

        DataGrid1.InitializeLifetimeService()
        Dim bindingSource2 As New BindingSource(DbContoReportDataTable34, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = bindingSource2
        If Not DataGrid1.DataSource Is Nothing Then
            For Each c As DataGridViewColumn In DataGrid1.Columns
                ' Every header is wrapped in an auto-filter header cell, so the user can filter
                ' the grid by column values.
                c.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(c.HeaderCell)
                c.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)

            Next c
        End If
        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs3, Command01)
        'colora 
        With DataGrid1
            For i = 0 To .Columns.Count - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next
            .Columns(0).DefaultCellStyle.BackColor = Color.LightCyan
            ' Index 13 is Diff1 by its place in the SELECT list, so it is shaded grey to set it
            ' apart.
            .Columns(13).DefaultCellStyle.BackColor = Color.LightGray
            .Columns(13).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        End With
        ' Columns 10 to 13 are Currency, Contabilità, Attuale and Diff1, shown with two decimals
        ' and right-aligned.
        For i = 10 To 13
            DataGrid1.Columns(i).Width = 100
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        'SOLA LETTURA GENERALE
        DataGrid1.ReadOnly = True
        DataGrid1.Columns(0).ReadOnly = False
        ' Errors are ignored again from here, so a result with fewer columns than expected skips
        ' the missing settings silently.
        On Error Resume Next
        DataGrid1.Columns(0).Width = 50
        DataGrid1.Columns(1).Visible = False
        DataGrid1.Columns(2).Width = 52
        DataGrid1.Columns(3).Width = 220
        DataGrid1.Columns(4).Width = 70
        DataGrid1.Columns(5).Width = 200
        DataGrid1.Columns(6).Width = 250
        DataGrid1.Columns(7).Width = 110
        DataGrid1.Columns(8).Width = 60
        DataGrid1.Columns(9).Width = 50
        For i = 10 To 13
            DataGrid1.Columns(i).Width = 100
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        ' From column 14 on (Comp, Field and the ids) the columns are hidden but stay bound. The
        ' click handler reads idtransazione from them by name.
        For i = 14 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).Visible = False
        Next i

        For i = 0 To 0
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        Next i
        DataGrid1.Columns(0).ReadOnly = False
        DataGrid1.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGrid1.Columns(0).DefaultCellStyle.BackColor = Color.LightCyan
        CalcolaTotaliDCambi()
        ' With an empty result this line fails, and the failure is ignored under Resume Next.
        DataGrid1.Rows(0).Selected = False

        PosDgv1 = P1
        PosStart1 = P2
        ' The saved row is selected again, and the first visible row is scrolled back to
        ' PosStart1.
        If IsNothing.IsNt(PosDgv1) Then
        Else
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If

        Exit Sub
' Shows the error, saves the query through SalvaInTxtComando, and carries on with the statement
' after the one that failed.
MykErr0:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Rebuilds the difference table from scratch. Resume Next lets the DROP fail when the table
    ''' does not exist yet, and the CREATE still runs.
    ''' </summary>
    Private Sub CreaTabellaDifCambi()

        On Error Resume Next

        sql = "DROP TABLE  PartitaDoppiaDiffCambi" & NomePc
        cn.Execute(sql)
        sql = "CREATE TABLE  PartitaDoppiaDiffCambi" & NomePc & "("
        ' An identity starting at 1 with step 1 gives the unique key that RidimensionaDCambi
        ' groups by and that DCCommand2 deletes by.
        sql = sql & vbCrLf & " IDTransazione int NOT NULL  IDENTITY(1,1) "
        sql = sql & vbCrLf & " ,NumeroTransazioneTemp nvarchar (50)  NULL"
        sql = sql & vbCrLf & " ,NumeroTransazione int NULL"
        sql = sql & vbCrLf & " ,DataTransazione datetime NULL"
        sql = sql & vbCrLf & " ,IDConto int NULL"
        sql = sql & vbCrLf & " ,IDContatto int NULL"
        sql = sql & vbCrLf & " ,IdValuta int NULL"
        sql = sql & vbCrLf & " ,ImportoDepositi numeric (19, 4)  NULL"
        sql = sql & vbCrLf & " ,ImportoPrelievi numeric (19, 4)  NULL"
        sql = sql & vbCrLf & " ,Description nvarchar (60)  NULL"
        sql = sql & vbCrLf & " ,Ref_Nr nvarchar (50)  NULL"
        sql = sql & vbCrLf & " ,DareRendiconto numeric (19, 4)  NULL"
        sql = sql & vbCrLf & " ,AvereRendiconto numeric (19, 4)  NULL"
        sql = sql & vbCrLf & " ,EuroDepositi numeric (19, 4)  NULL"
        sql = sql & vbCrLf & " ,EuroPrelievi numeric (19, 4)  NULL"
        sql = sql & vbCrLf & " ,IdProgetto int NULL"
        sql = sql & vbCrLf & " ,DataReport datetime NULL"
        sql = sql & vbCrLf & " ,Spunta smallint NULL"
        sql = sql & vbCrLf & " ,Correzione smallint NULL"
        sql = sql & vbCrLf & " ,Definito smallint NULL"
        sql = sql & vbCrLf & " ,IdSede int NULL"
        sql = sql & vbCrLf & " ,IdProgettoAdmin int NULL"
        sql = sql & vbCrLf & " ,ComodoAutoNumberSede int NULL"
        sql = sql & vbCrLf & " ,idSedeLocale int NULL"
        sql = sql & vbCrLf & " ,idprogettorendiconto int NULL"
        sql = sql & vbCrLf & " ,idgruppo int NULL"
        sql = sql & vbCrLf & " ,SezIva int NULL"
        sql = sql & vbCrLf & " ,TipoIva nvarchar (2)  NULL"
        sql = sql & vbCrLf & " ,NumeroFattura int NULL"
        sql = sql & vbCrLf & " ,NumeroFatturaAcquisto nvarchar (15)  NULL"
        sql = sql & vbCrLf & " ,DataFattura datetime NULL"
        sql = sql & vbCrLf & " ,TraIva int NULL"
        sql = sql & vbCrLf & " ,Aliquota float   NULL"
        sql = sql & vbCrLf & " ,QuotaDeduzione float   NULL"
        sql = sql & vbCrLf & " ,TassoCambio float   NULL"
        sql = sql & vbCrLf & " ,IdSedeCompetenza int NULL"
        sql = sql & vbCrLf & " ,IdSedeAmm int NULL"
        sql = sql & vbCrLf & " ,EuroDepositiInforEuro Decimal (18,2) NULL "
        sql = sql & vbCrLf & " ,EuroPrelieviInforEuro Decimal (18,2) NULL "
        sql = sql & vbCrLf & " ,EuroDepositiUic Decimal (18,2) NULL "
        sql = sql & vbCrLf & " ,EuroPrelieviUic Decimal (18,2) NULL "
        sql = sql & vbCrLf & " ,EuroCont Decimal (18,2) NULL "
        sql = sql & vbCrLf & " ,eurobilancio Decimal (18,2) NULL "
        sql = sql & vbCrLf & " ,EuroReport Decimal (18,2) NULL "

        ' Seleziona defaults to 0, so every row starts unticked. It becomes grid column 0, the
        ' only editable one.
        sql = sql & vbCrLf & " ,Seleziona bit NOT NULL  DEFAULT (0)"
        ' Being NOT NULL with a default of 0, a row inserted without a difference sums to zero and
        ' is removed by the HAVING clause.
        sql = sql & vbCrLf & " ,DiffCambioInforEuro DECIMAL (18,2)  NOT NULL  DEFAULT (0)"

        sql = sql & vbCrLf & " ,DiffCambioUic DECIMAL (18,2)  NOT NULL  DEFAULT (0)"
        sql = sql & vbCrLf & " ,Badge nchar (20)  NULL"
        sql = sql & vbCrLf & " ,IsoValuta nvarchar (5)  NULL"
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)


    End Sub

    ''' <summary>
    ''' Validates the filters and the date, reloads the grid, then posts and removes each ticked
    ''' row.
    ''' </summary>
    Private Sub DCCommand2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCCommand2.Click

		If V_vellalor Then
			' With V_vellalor set, the run needs at least one of project, office or account.
			If IsNothing.IsNt(C_Progetto) And IsNothing.IsNt(C_Sede) And IsNothing.IsNt(C_ContoF) Then
                DcProgettoL.Focus()
				Exit Sub
			End If
		End If

		If IsNothing.IsNt(DataTransazione.Text) Then
			DataTransazione.Focus()
			Exit Sub
        End If

        ' The same transaction date is passed as both start and end, together with 10000001 and
        ' Id_SedeGlobale. A False result stops the run with S_WrongDate.
        If ControllaDate(
            CDate(DataTransazione.Text),
            CDate(DataTransazione.Text), 10000001,
            Id_SedeGlobale) = False Then
            MsgBox(S_WrongDate, vbCritical)
            DataTransazione.Focus()
            Exit Sub
        End If

        Dim Corrente, Totale As Double
        On Error Resume Next
        iii = 0
        Inizio = 0
        Fine = 0
        N_regI = 0
        ProgressBar1.Visible = True

        ' The first visible row is kept, and PosDgv1 is set to 0, so after the reload the
        ' selection sits on the top row.
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        RidimensionaDCambi()

        If IsNothing.IsNt(DataGrid1.Rows.Count) Then
            Exit Sub
        End If
        'Azzero le variabili numero registrazione iniziale e finale:
        On Error Resume Next
        N_regI = 0
        N_RegF = 0
        C_rig = 0

        Corrente = ProgressBar1.Maximum / DataGrid1.Rows.Count

        Totale = 0
        ' The step is 10000 divided by the row count; with 400 rows it is 25 per row. Whenever the
        ' running total passes Maximum it restarts at 0, so Value is never set above the bar's
        ' range.
        Corrente = 10000 / DataGrid1.Rows.Count

        Dim seleziona As Integer
        ' C_rig runs from 0 to Count - 1. The deletes hit only the database, not the bound
        ' DataTable, so row indexes stay stable throughout the loop.
        Do While C_rig <> DataGrid1.Rows.Count

            Totale = Totale + Corrente
            If Totale > ProgressBar1.Maximum Then
                Totale = 0
            End If
            ProgressBar1.Visible = True
            ProgressBar1.Value = Totale

            DataGrid1.Rows(C_rig).Selected = True
            ' Seleziona arrives as a Boolean; stored in an Integer, True becomes -1 and False 0.
            ' Comparing with False (0) therefore skips exactly the unticked rows.
            seleziona = DataGrid1.Rows(C_rig).Cells("Seleziona").Value
            If seleziona = False Then
            Else
                Differenza = DataGrid1.Rows(C_rig).Cells("Diff1").Value
                If IsNothing.IsNt(Differenza) Then
                Else
                    Aggiorna_LggDC(DataGrid1, C_rig, Differenza)
                End If
                ' The row is deleted whether or not Aggiorna_LggDC was called for it, so it no
                ' longer appears after the closing reload.
                sql = "Delete From PartitaDoppiaDiffCambi" & NomePc & "  "
                sql = sql & vbCrLf & " where idtransazione =" & DataGrid1.Rows(C_rig).Cells("idtransazione").Value
                ' From the first ticked row on, errors go to MykErr11, which shows them and
                ' continues. Before that point, errors are silently ignored.
                On Error GoTo MykErr11

                cn.Execute(sql)
            End If
            C_rig = C_rig + 1
        Loop
        'Determino gli estremi del numero di registrazione assegnati:
        MsgBox("Numeri di registrazione da " & N_regI & " a " & N_RegF)


        ProgressBar1.Visible = False


        On Error Resume Next
        ' The grid is reloaded so the deleted rows disappear and the totals are recomputed.
        RidimensionaDCambi()

        ' The project and office boxes get their display texts back from the stored ids.
        DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
        Me.Cursor = Cursors.Default

        Exit Sub
MykErr11:
        MsgBox(Err.Description)
        Resume Next

    End Sub


    ''' <summary>
    ''' Refreshes the grid when the button gains focus. This happens only if the transaction date is
    ''' set and later than LaDataDef(), and Text4 is not empty.
    ''' </summary>
    Private Sub DCCommand2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCCommand2.Enter
		
		
		If IsNothing.IsNt(DataTransazione.Text) Then
			DataTransazione.Focus()
            Exit Sub
        End If

        If CDate(DataTransazione.Text) <= LaDataDef() Then
            DataTransazione.Focus()
            Exit Sub

        End If
        If IsNothing.IsNt(Text4.Text) Then
			Exit Sub
		End If
        On Error Resume Next

        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        ' PosDgv1 is zeroed first, so if there is no current row the failing assignment is ignored
        ' and the reload selects row 0.
        PosDgv1 = DataGrid1.CurrentRow.Index
        RidimensionaDCambi()
        DCRidimensiona()

    End Sub
	''' <summary>
	''' Clears the account, project and currency filters and their texts. C_Sede and its box are
	''' left as they are.
	''' </summary>
	Private Sub DCCommand6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCCommand6.Click
		C_ContoF = 0
		C_Progetto = 0
        C_valuta = 0
        DcProgettoL.Text = ""
        DataBItem.Text = ""
        DataValute.Text = ""
    End Sub
End Class
