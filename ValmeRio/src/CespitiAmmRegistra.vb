' Computes each fixed asset's depreciation for the year of the typed date and shows it in a grid
' where rows can be ticked. On command it records each ticked row in cespitiammortamenti, either
' alone or together with a balancing pair of PartitaDoppia rows. A date, project or branch choice
' runs CaricaAmmortamenti, which rebuilds the table "TempCespiti" & NomePc; Ridimensiona then
' reads that table into DataGrid1 and fills the totals. The Seleziona column of that table holds
' the tick state, and the click, double-click and key handlers change it through NomeTabella. In
' Command3, Registra_PN must run before Salvataggio, because it sets the transaction number iii
' that Salvataggio reuses.
Option Strict Off
Option Explicit On

Imports ADODB
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop
Partial Friend Class CespitiAmmRegistra
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Reused for each grid query; Ridimensiona replaces it with a fresh command from
    ''' cs.CreateCommand on every reload.
    ''' </summary>
    Dim Command01 As New SqlCommand
    ''' <summary>
    ''' Index of the current grid row, captured before a reload so Ridimensiona can select the same
    ''' row again.
    ''' </summary>
    Dim PosDgv1 As Integer
    ''' <summary>
    ''' First displayed row index, captured with PosDgv1 so Ridimensiona can restore the scroll
    ''' position after rebinding.
    ''' </summary>
    Dim PosStart1 As Integer
    ''' <summary>
    ''' SQL text of the last grid query. EsportaInExcel runs it again to fill the sheet, so an
    ''' export matches the last Ridimensiona call.
    ''' </summary>
    Dim StringaExportDataGrid1 As String
    ''' <summary>
    ''' Sum of a row's residuoanno and ResiduoAnno€ cells. Command3 uses it only to decide whether
    ''' that row is posted or saved.
    ''' </summary>
    Dim Differenza As Decimal
    ''' <summary>
    ''' Project filter. CaricaAmmortamenti adds it to the asset query and Ctrl+Z uses it to re-tick
    ''' rows; setting it to 0 clears it.
    ''' </summary>
    Dim C_Progetto As Double
    ''' <summary>
    ''' Currency filter, read only by the Ctrl+Z re-tick query and reset to 0 when the form closes.
    ''' </summary>
    Dim C_Valuta As Double
    ''' <summary>
    ''' Set by Formatta_data to say whether the typed date text could be normalised.
    ''' </summary>
    Dim valida As Boolean
    ''' <summary>
    ''' First and last transaction numbers written in one Command3 run, shown in its closing
    ''' message.
    ''' </summary>
    Dim Inizio, Fine As Integer
    ''' <summary>
    ''' Transaction number. Registra_PN passes it to AggiornaProgressivoPrimaNotaserie and stamps
    ''' both posting rows with it, and Salvataggio copies it to the depreciation record. The
    ''' no-posting path sets it to -1.
    ''' </summary>
    Dim iii As Double
    ''' <summary>
    ''' Branch filter, compared with Cespiti.idfield in CaricaAmmortamenti.
    ''' </summary>
    Dim C_SedeAmm As Double
    ''' <summary>
    ''' Workbook name built by Salva from the typed date.
    ''' </summary>
    Dim NomeFile As String
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")
    ''' <summary>
    ''' Posts the current grid row as two PartitaDoppia rows that share transaction number iii: the
    ''' first on the idfondo account and the second on the idcquota account, with the amounts on
    ''' opposite sides. Reads every value from DataGrid1.CurrentRow, so the caller must move the
    ''' current cell to the row first. Errors are not handled here; they reach Command3, which
    ''' checks Err after the call.
    ''' </summary>
    Private Sub Registra_PN()
        ' The filter idtransazione = 0 is used only to open an updatable keyset for AddNew; none
        ' of the rows it may return are read.
        sql = "select * from PartitaDoppia where idtransazione =0"
        rrcd4.Open(sql, Cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' Command3 sets Inizio to 0 before its loop. Inizio is set from iii only while
        ' IsNt(Inizio) holds, and Fine follows every posting. For postings numbered 501, 502 and
        ' 503, the message reports 501 and 503.
        ErrorHandling.AggiornaProgressivoPrimaNotaserie(iii)
        If IsNt(Inizio) Then
            Inizio = CInt(iii)
        End If
        Fine = CInt(iii)
        rrcd4.AddNew()
        ' Account comes from the asset's idfondo column; its group and project come from
        ' Conto_Collegato and Progetto_Collegato for that account.
        rrcd4.Fields("idconto").Value = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idfondo").Value
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("IdValuta").Value = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdValuta").Value
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("definito").Value = -1
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("idprogettorendiconto").Value = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idprogetto").Value
        ' A report project id above 10000001 takes its branch from Sede_progetto; any other id
        ' falls back to the asset's own IdField.
        If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
            rrcd4.Fields("idsedecompetenza").Value = Sede_progetto(rrcd4.Fields("idprogettorendiconto").Value)
        Else
            rrcd4.Fields("idsedecompetenza").Value = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdField").Value
        End If
        ' The administrative branch is always the asset's IdField, whichever way idsedecompetenza
        ' was chosen.
        rrcd4.Fields("idsedeamm").Value = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdField").Value
        '------------------------------------------------------------------
        rrcd4.Fields("DataReport").Value = DataTransazione.Text
        ' DataReport, dataTransazione and dataFattura all take the typed text, which ADO converts
        ' to the field type on assignment.
        rrcd4.Fields("dataTransazione").Value = DataTransazione.Text
        rrcd4.Fields("dataFattura").Value = DataTransazione.Text
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = iii
        ' Reference and description both use at most the first 40 characters of the asset title;
        ' the description adds the "Amm. Esercizio " prefix.
        rrcd4.Fields("Ref_Nr").Value = Microsoft.VisualBasic.Left(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Cespite").Value, 40)
        rrcd4.Fields("Description").Value = "Amm. Esercizio " & Microsoft.VisualBasic.Left(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Cespite").Value, 40)
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        ' Only currencies with an id above 1001 take the currency amount here. For id 1001 the
        ' currency amounts stay 0 until they are copied from the euro amounts further down.
        If DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdValuta").Value > 1001 Then
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("residuoanno").Value
        End If
        rrcd4.Fields("eurodepositi").Value = 0
        ' The euro residual starts on the prelievi side. A negative value moves to depositi with
        ' its sign flipped: ResiduoAnno€ = -120.50 gives eurodepositi 120.50 and europrelievi 0.
        rrcd4.Fields("europrelievi").Value = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("ResiduoAnno€").Value
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0
        End If

        ' A second check from the other side, so that neither euro column is left negative.
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4.Fields("eurodepositi").Value = 0
        End If


        ' Applies the same sign rule to the currency amounts, so a negative residuoanno ends up on
        ' depositi as a positive figure.
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
            rrcd4.Fields("importodepositi").Value = 0
        End If

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' For currency 1001 the currency amounts equal the euro amounts: europrelievi 250 gives
        ' importoprelievi 250.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        ' DValuta and AValuta are stored as zero, since each is the amount multiplied by 0.
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0


        With rrcd4
            ' Report amounts are the currency amounts times the rate from F_TassoRendiconto for
            ' this currency, report date and report project, and TassoCambio is the reciprocal.
            ' With a rate of 0.9 and importoprelievi 100, AvereRendiconto is 90 and TassoCambio is
            ' about 1.111.
            .Fields("Darerendiconto").Value = (.Fields("importodepositi").Value) * F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
            .Fields("AvereRendiconto").Value = (.Fields("importoprelievi").Value) * F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
            .Fields("IsoValuta").Value = ValutaIdeale.F_ValutaIso(ValutaIdeale.F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1 / F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
        End With
        ' Saves the first row before AddNew starts the second one on the same recordset.
        rrcd4.Update()

        ' Mirror row on the idcquota account. The amounts start on the depositi side, so a
        ' positive residual of 300 gives europrelievi 300 on the first row and eurodepositi 300
        ' here.
        rrcd4.AddNew()
        rrcd4.Fields("idconto").Value = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idcquota").Value
        rrcd4.Fields("idContatto").Value = 0
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("IdValuta").Value = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdValuta").Value
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("definito").Value = -1
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("idprogettorendiconto").Value = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idprogetto").Value
        If rrcd4.Fields("idprogettorendiconto").Value > 10000001 Then
            rrcd4.Fields("idsedecompetenza").Value = Sede_progetto(rrcd4.Fields("idprogettorendiconto").Value)
        Else
            rrcd4.Fields("idsedecompetenza").Value = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdField").Value
        End If
        rrcd4.Fields("idsedeamm").Value = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdField").Value
        '------------------------------------------------------------------
        rrcd4.Fields("DataReport").Value = DataTransazione.Text
        rrcd4.Fields("dataTransazione").Value = DataTransazione.Text
        rrcd4.Fields("dataFattura").Value = DataTransazione.Text
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("numerotransazione").Value = iii
        rrcd4.Fields("Ref_Nr").Value = Microsoft.VisualBasic.Left(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Cespite").Value, 40)
        rrcd4.Fields("Description").Value = "Amm. Esercizio " & Microsoft.VisualBasic.Left(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Cespite").Value, 40)
        rrcd4.Fields("importodepositi").Value = 0
        rrcd4.Fields("importoprelievi").Value = 0
        ' Same currency rule as the first row, with the amount on depositi.
        If DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdValuta").Value > 1001 Then
            rrcd4.Fields("importodepositi").Value = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("residuoanno").Value
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        rrcd4.Fields("eurodepositi").Value = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("ResiduoAnno€").Value
        rrcd4.Fields("europrelievi").Value = 0
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0
        End If

        ' A negative euro residual moves to prelievi, so this row always takes the side opposite
        ' to the first row.
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4.Fields("eurodepositi").Value = 0
        End If


        ' Sign normalisation for the currency amounts of the mirror row.
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
            rrcd4.Fields("importoprelievi").Value = 0
        End If
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
            rrcd4.Fields("importodepositi").Value = 0
        End If

        rrcd4.Fields("DValuta").Value = 0
        rrcd4.Fields("AValuta").Value = 0
        ' For currency 1001 the currency amounts again copy the euro amounts.
        If rrcd4.Fields("IdValuta").Value = 1001 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If
        rrcd4.Fields("DValuta").Value = rrcd4.Fields("importodepositi").Value * 0
        rrcd4.Fields("AValuta").Value = rrcd4.Fields("importoprelievi").Value * 0


        ' Report amounts and rate are computed exactly as for the first row.
        With rrcd4
            .Fields("Darerendiconto").Value = (.Fields("importodepositi").Value) * F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
            .Fields("AvereRendiconto").Value = (.Fields("importoprelievi").Value) * F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
            .Fields("IsoValuta").Value = ValutaIdeale.F_ValutaIso(ValutaIdeale.F_ValutaReport(.Fields("idprogettorendiconto").Value))
            .Fields("TassoCambio").Value = 1 / F_TassoRendiconto(ValutaIdeale.StringaValuta(.Fields("IdValuta").Value), .Fields("DataReport").Value, .Fields("idprogettorendiconto").Value)
        End With
        rrcd4.Update()

        ' Closing here lets the next row's call open the recordset again.
        rrcd4.Close()

    End Sub

    ''' <summary>
    ''' Rebuilds the scratch table for the year of DataTransazione. It loads assets installed up to
    ''' that year, with sums of depreciation recorded before the year and within it. It then
    ''' computes the year's planned amount, capped at what remains to be depreciated, and zeroes it
    ''' for projects in area 1 of AreaBilProgetti. On Error Resume Next lets each statement fail on
    ''' its own, for example the drop when the table does not yet exist.
    ''' </summary>
    Private Sub CaricaAmmortamenti()
        ' Resets the range reported by Command3, so a new load never shows numbers from an earlier
        ' run.
        Inizio = 0
        Fine = 0
        ' Handlers that update Seleziona build their SQL from NomeTabella, so it must name this
        ' table before the grid is used.
        NomeTabella = "TempCespiti" & NomePc
        On Error Resume Next

        If IsNt(DataTransazione.Text) Then
            Exit Sub
        Else
            Dim Year As Integer
            ' Only the year of the typed date is used; every filter and subquery below compares
            ' whole years.
            Year = Microsoft.VisualBasic.Year(DataTransazione.Text)
            If Not IsNumeric(Year) And Not IsNt(Year) Then Exit Sub
            If IsNt(Year) Then Exit Sub
            '------------------------------------------------------------------------------------------
            sql = " drop TABLE  TempCespiti" & NomePc
            EseguiSqlComm(sql)
            sql = " CREATE TABLE  TempCespiti" & NomePc & " ("
            sql = sql & vbCrLf & " IDAutonumber int IDENTITY(1,1) NOT NULL,"
            sql = sql & vbCrLf & " IdCespite int NULL,"
            sql = sql & vbCrLf & " IdField int NULL,"
            sql = sql & vbCrLf & " DataAcquisto smallDateTime NULL,"
            sql = sql & vbCrLf & " IDCondizioni int NULL,"
            sql = sql & vbCrLf & " IdProgetto int NULL,"
            sql = sql & vbCrLf & " IDConto int NULL,"
            sql = sql & vbCrLf & " IDFondo int NULL,"
            sql = sql & vbCrLf & " IDCQuota int NULL,"
            sql = sql & vbCrLf & " IDContatto int NULL,"
            sql = sql & vbCrLf & " IdValuta int NULL,"
            sql = sql & vbCrLf & " QuotaAmm numeric(19,2) NULL,"
            sql = sql & vbCrLf & " QuotaAmmAcc numeric(19,2) NULL,"
            sql = sql & vbCrLf & " Valore numeric(19,2) NULL,"
            sql = sql & vbCrLf & " ValoreEuro numeric(19,2) NULL,"
            sql = sql & vbCrLf & " ValoreAmmto numeric(19,2) NULL,"
            sql = sql & vbCrLf & " ValoreEuroAmmto numeric(19,2) NULL,"
            sql = sql & vbCrLf & " QuotaAmmAnno numeric(19,2) NULL,"
            sql = sql & vbCrLf & " QuotaAmmEuroAnno numeric(19,2) NULL,"
            sql = sql & vbCrLf & " QuotaRAmmAnno numeric(19,2) NULL,"
            sql = sql & vbCrLf & " QuotaRAmmEuroAnno numeric(19,2) NULL,"
            ' Seleziona defaults to 0, but the insert below writes 1, so every freshly loaded row
            ' starts ticked.
            sql = sql & vbCrLf & " [Seleziona] [bit] NOT NULL DEFAULT (0)"
            sql = sql & vbCrLf & " )"
            EseguiSqlComm(sql)
            '------------------------------------------------------------------------------------------
            sql = " delete  from TempCespiti" & NomePc
            EseguiSqlComm(sql)
            ' INSERT ... SELECT matches columns by position, so the subquery aliases have no
            ' effect. DataInstallazione fills DataAcquisto, Importo fills Valore and Euro fills
            ' ValoreEuro. Sums before the year fill ValoreAmmto and ValoreEuroAmmto, sums within
            ' the year fill QuotaAmmAnno and QuotaAmmEuroAnno, and the two residual columns start
            ' at 0.
            sql = " Insert INTO  TempCespiti" & NomePc & " ("
            sql = sql & vbCrLf & " IdCespite,"
            sql = sql & vbCrLf & " IdField,"
            sql = sql & vbCrLf & " DataAcquisto,"
            sql = sql & vbCrLf & " IDCondizioni,"
            sql = sql & vbCrLf & " IdProgetto,"
            sql = sql & vbCrLf & " IDConto,"
            sql = sql & vbCrLf & " IDFondo,"
            sql = sql & vbCrLf & " IDCQuota,"
            sql = sql & vbCrLf & " IDContatto,"
            sql = sql & vbCrLf & " IdValuta,"
            sql = sql & vbCrLf & " QuotaAmm,"
            sql = sql & vbCrLf & " QuotaAmmAcc,"
            sql = sql & vbCrLf & " Valore,"
            sql = sql & vbCrLf & " ValoreEuro,"
            sql = sql & vbCrLf & " ValoreAmmto,"
            sql = sql & vbCrLf & " ValoreEuroAmmto,"
            sql = sql & vbCrLf & " QuotaAmmAnno,"
            sql = sql & vbCrLf & " QuotaAmmEuroAnno,"
            sql = sql & vbCrLf & " QuotaRAmmAnno,"
            sql = sql & vbCrLf & " QuotaRAmmEuroAnno,"
            sql = sql & vbCrLf & " Seleziona "
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " SELECT     "
            sql = sql & vbCrLf & " Cespiti.IdCespite, "
            sql = sql & vbCrLf & " Cespiti.IdField, "
            sql = sql & vbCrLf & " Cespiti.DataInstallazione, "
            sql = sql & vbCrLf & " Cespiti.IDCondizioni,"
            sql = sql & vbCrLf & " Cespiti.IdProgetto,"
            sql = sql & vbCrLf & " Cespiti.IDConto,"
            sql = sql & vbCrLf & " Cespiti.IDFondo,"
            sql = sql & vbCrLf & " Cespiti.IDCQuota,"
            sql = sql & vbCrLf & " IDContatto,"
            sql = sql & vbCrLf & " Cespiti.IdValuta,"
            sql = sql & vbCrLf & " Cespiti.QuotaAmm,"
            sql = sql & vbCrLf & " Cespiti.QuotaAmmAcc,"
            sql = sql & vbCrLf & " Cespiti.Importo,"
            sql = sql & vbCrLf & " Cespiti.Euro,"
            sql = sql & vbCrLf & " (SELECT     SUM(c.Importo) AS Euro"
            sql = sql & vbCrLf & " FROM          CespitiAmmortamenti AS C"
            sql = sql & vbCrLf & " WHERE      (IdCespite = Cespiti.IdCespite) "
            ' For year Y, rows whose DataInizio falls before Y count as already depreciated, and
            ' rows within Y count toward the current year.
            sql = sql & vbCrLf & " AND YEAR(DataInizio)  < " & Year & ")"
            sql = sql & vbCrLf & "   AS Ammortizzato, "
            sql = sql & vbCrLf & " (SELECT     SUM(c.Euro) AS Euro"
            sql = sql & vbCrLf & " FROM          CespitiAmmortamenti AS C"
            sql = sql & vbCrLf & " WHERE      (IdCespite = Cespiti.IdCespite) "
            sql = sql & vbCrLf & " AND YEAR(DataInizio)  < " & Year & ")"
            sql = sql & vbCrLf & "   AS AmmortizzatoEuro, "
            sql = sql & vbCrLf & " (SELECT     SUM(c.Importo) AS Euro"
            sql = sql & vbCrLf & " FROM          CespitiAmmortamenti AS C"
            sql = sql & vbCrLf & " WHERE      (IdCespite = Cespiti.IdCespite) "
            sql = sql & vbCrLf & " AND YEAR(DataInizio)  = " & Year & ")"
            sql = sql & vbCrLf & "   AS Ammortizzato, "
            sql = sql & vbCrLf & " (SELECT     SUM(c.Euro) AS Euro"
            sql = sql & vbCrLf & " FROM          CespitiAmmortamenti AS C"
            sql = sql & vbCrLf & " WHERE      (IdCespite = Cespiti.IdCespite) "
            sql = sql & vbCrLf & " AND YEAR(DataInizio)  = " & Year & ")"
            sql = sql & vbCrLf & "   AS AmmortizzatoEuro, "
            sql = sql & vbCrLf & " 0,"
            sql = sql & vbCrLf & " 0,"
            sql = sql & vbCrLf & " 1"
            sql = sql & vbCrLf & " FROM         Cespiti "
            ' "< Year + 1" keeps assets installed in or before the selected year.
            sql = sql & vbCrLf & " where YEAR(Cespiti.DataInstallazione) < " & Year + 1
            ' The base query already contains where, so the project filter is always joined with
            ' and. It is added only when IsNt(C_Progetto) does not hold.
            If Not IsNt(C_Progetto) Then
                If InStr(1, sql, "where") <> 0 Then
                    sql = sql & vbCrLf & " and "
                Else
                    sql = sql & vbCrLf & " where "
                End If
                sql = sql & vbCrLf & " Cespiti.idprogetto=  " & C_Progetto

            End If
            ' The branch filter compares C_SedeAmm with Cespiti.idfield and is joined the same
            ' way.
            If Not IsNt(C_SedeAmm) Then
                If InStr(1, sql, "where") <> 0 Then
                    sql = sql & vbCrLf & " and "
                Else
                    sql = sql & vbCrLf & " where "
                End If
                sql = sql & vbCrLf & " Cespiti.idfield=  " & C_SedeAmm
            End If
            ' Groups by every Cespiti column in the select list, so each asset gives one row.
            sql = sql & vbCrLf & " GROUP BY "
            sql = sql & vbCrLf & " Cespiti.IdCespite, "
            sql = sql & vbCrLf & " Cespiti.IdField, "
            sql = sql & vbCrLf & " Cespiti.DataInstallazione, "
            sql = sql & vbCrLf & " Cespiti.IDCondizioni,"
            sql = sql & vbCrLf & " Cespiti.IdProgetto,"
            sql = sql & vbCrLf & " Cespiti.IDConto,"
            sql = sql & vbCrLf & " Cespiti.IDFondo,"
            sql = sql & vbCrLf & " Cespiti.IDCQuota,"
            sql = sql & vbCrLf & " Cespiti.IDContatto,"
            sql = sql & vbCrLf & " Cespiti.IdValuta,"
            sql = sql & vbCrLf & " Cespiti.QuotaAmm,"
            sql = sql & vbCrLf & " Cespiti.QuotaAmmAcc,"
            sql = sql & vbCrLf & " Cespiti.Importo,"
            sql = sql & vbCrLf & " Cespiti.Euro"
            ' Empties the table just before the insert, so repeated loads do not stack rows.
            EseguiSqlComm(" delete from  TempCespiti" & NomePc)
            EseguiSqlComm(sql)
            '------------------------------------------------------------------------------------------------------
            sql = " UPDATE  TempCespiti" & NomePc & " SET "
            sql = sql & vbCrLf & " QuotaAmm= 0 where QuotaAmm is null"
            EseguiSqlComm(sql)

            sql = " UPDATE  TempCespiti" & NomePc & " SET "
            sql = sql & vbCrLf & " QuotaAmmAcc = 0 where QuotaAmmAcc is null"
            EseguiSqlComm(sql)

            sql = " UPDATE  TempCespiti" & NomePc & " SET "
            sql = sql & vbCrLf & " Valore= 0 where Valore is null"
            EseguiSqlComm(sql)

            sql = " UPDATE  TempCespiti" & NomePc & " SET "
            sql = sql & vbCrLf & " ValoreEuro = 0 where ValoreEuro is null"
            EseguiSqlComm(sql)

            sql = " UPDATE  TempCespiti" & NomePc & " SET "
            sql = sql & vbCrLf & " ValoreAmmto = 0 where ValoreAmmto is null"
            EseguiSqlComm(sql)

            sql = " UPDATE  TempCespiti" & NomePc & " SET "
            sql = sql & vbCrLf & " ValoreEuroAmmto = 0 where ValoreEuroAmmto  is null"
            EseguiSqlComm(sql)

            sql = " UPDATE  TempCespiti" & NomePc & " SET "
            sql = sql & vbCrLf & " QuotaAmmAnno = 0 where QuotaAmmAnno is null"
            EseguiSqlComm(sql)

            sql = " UPDATE  TempCespiti" & NomePc & " SET "
            sql = sql & vbCrLf & " QuotaAmmEuroAnno = 0 where QuotaAmmEuroAnno is null"
            EseguiSqlComm(sql)

            sql = " UPDATE  TempCespiti" & NomePc & " SET "
            sql = sql & vbCrLf & " QuotaRAmmAnno = 0 where QuotaRAmmAnno is null"
            EseguiSqlComm(sql)

            sql = " UPDATE  TempCespiti" & NomePc & " SET "
            sql = sql & vbCrLf & " QuotaRAmmEuroAnno = 0 where QuotaRAmmEuroAnno is null"
            EseguiSqlComm(sql)

            ' Planned amount for the year is round(Valore × QuotaAmm / 100, 2) plus round(Valore ×
            ' QuotaAmmAcc / 100, 2). Valore 10000 with rates 20 and 5 gives 2000 + 500 = 2500.
            sql = " UPDATE  TempCespiti" & NomePc & " SET "
            sql = sql & vbCrLf & " QuotaRAmmAnno = round(Valore * QuotaAmm / 100, 2)  "
            EseguiSqlComm(sql)

            sql = " UPDATE  TempCespiti" & NomePc & " SET "
            sql = sql & vbCrLf & " QuotaRAmmAnno =  QuotaRAmmAnno + round(Valore * QuotaAmmAcc / 100, 2)  "
            EseguiSqlComm(sql)


            ' Same two-part computation on the euro value.
            sql = " UPDATE  TempCespiti" & NomePc & " SET "
            sql = sql & vbCrLf & " QuotaRAmmEuroAnno = round(ValoreEuro * QuotaAmm / 100, 2)  "
            EseguiSqlComm(sql)

            sql = " UPDATE  TempCespiti" & NomePc & " SET "
            sql = sql & vbCrLf & " QuotaRAmmEuroAnno = QuotaRAmmEuroAnno + round(ValoreEuro * QuotaAmmAcc / 100, 2)  "
            EseguiSqlComm(sql)

            ' Caps the planned amount at Valore − ValoreAmmto − QuotaAmmAnno. With Valore 10000,
            ' ValoreAmmto 8000 and nothing yet this year, 2500 becomes 2000. A fully depreciated
            ' asset gets 0, and an over-depreciated one gets a negative figure that Registra_PN
            ' moves to the other side.
            sql = " UPDATE  TempCespiti" & NomePc & " SET "
            sql = sql & vbCrLf & " QuotaRAmmAnno = (Valore - ValoreAmmto-QuotaAmmAnno) where QuotaRAmmAnno > (Valore - ValoreAmmto-QuotaAmmAnno) "
            EseguiSqlComm(sql)

            ' Same cap on the euro columns.
            sql = " UPDATE  TempCespiti" & NomePc & " SET "
            sql = sql & vbCrLf & " QuotaRAmmEuroAnno = (ValoreEuro - ValoreEuroAmmto-QuotaAmmEuroAnno) where QuotaRAmmEuroAnno > (ValoreEuro - ValoreEuroAmmto-QuotaAmmEuroAnno) "
            EseguiSqlComm(sql)
            '-------------------------------------------------------------------------
            sql = " UPDATE  TempCespiti" & NomePc & " SET "
            sql = sql & vbCrLf & " QuotaRAmmAnno = 0 "
            sql = sql & vbCrLf & " where exists(Select idareabil from AreaBilProgetti B where B.idprogetto =  TempCespiti" & NomePc & ".idprogetto and idareabil = 1)"
            EseguiSqlComm(sql)

            sql = " UPDATE  TempCespiti" & NomePc & " SET "
            sql = sql & vbCrLf & " QuotaRAmmEuroAnno = 0"
            sql = sql & vbCrLf & " where exists(Select idareabil from AreaBilProgetti B where B.idprogetto =  TempCespiti" & NomePc & ".idprogetto and idareabil = 1)"
            EseguiSqlComm(sql)
            '-------------------------------------------------------------------------
        End If
    End Sub
    ''' <summary>
    ''' Recomputes the planned and capped residuals on the rows already in the table, leaving the
    ''' loaded sums and the Seleziona ticks unchanged. It does not repeat the null-to-zero steps, so
    ''' it depends on a table built by CaricaAmmortamenti.
    ''' </summary>
    Private Sub RiCaricaAmmortamenti()
        NomeTabella = "TempCespiti" & NomePc
        sql = " UPDATE  TempCespiti" & NomePc & " SET "
        sql = sql & vbCrLf & " QuotaRAmmAnno = round(Valore * QuotaAmm / 100, 2)  "
        EseguiSqlComm(sql)

        sql = " UPDATE  TempCespiti" & NomePc & " SET "
        sql = sql & vbCrLf & " QuotaRAmmAnno =  QuotaRAmmAnno + round(Valore * QuotaAmmAcc / 100, 2)  "
        EseguiSqlComm(sql)


        sql = " UPDATE  TempCespiti" & NomePc & " SET "
        sql = sql & vbCrLf & " QuotaRAmmEuroAnno = round(ValoreEuro * QuotaAmm / 100, 2)  "
        EseguiSqlComm(sql)

        sql = " UPDATE  TempCespiti" & NomePc & " SET "
        sql = sql & vbCrLf & " QuotaRAmmEuroAnno = QuotaRAmmEuroAnno + round(ValoreEuro * QuotaAmmAcc / 100, 2)  "
        EseguiSqlComm(sql)

        sql = " UPDATE  TempCespiti" & NomePc & " SET "
        sql = sql & vbCrLf & " QuotaRAmmAnno = (Valore - ValoreAmmto-QuotaAmmAnno) where QuotaRAmmAnno > (Valore - ValoreAmmto-QuotaAmmAnno) "
        EseguiSqlComm(sql)

        sql = " UPDATE  TempCespiti" & NomePc & " SET "
        sql = sql & vbCrLf & " QuotaRAmmEuroAnno = (ValoreEuro - ValoreEuroAmmto-QuotaAmmEuroAnno) where QuotaRAmmEuroAnno > (ValoreEuro - ValoreEuroAmmto-QuotaAmmEuroAnno) "
        EseguiSqlComm(sql)
        '-------------------------------------------------------------------------
        sql = " UPDATE  TempCespiti" & NomePc & " SET "
        sql = sql & vbCrLf & " QuotaRAmmAnno = 0 "
        sql = sql & vbCrLf & " where exists(Select idareabil from AreaBilProgetti B where B.idprogetto =  TempCespiti" & NomePc & ".idprogetto and idareabil = 1)"
        EseguiSqlComm(sql)

        sql = " UPDATE  TempCespiti" & NomePc & " SET "
        sql = sql & vbCrLf & " QuotaRAmmEuroAnno = 0"
        sql = sql & vbCrLf & " where exists(Select idareabil from AreaBilProgetti B where B.idprogetto =  TempCespiti" & NomePc & ".idprogetto and idareabil = 1)"
        EseguiSqlComm(sql)
        '-------------------------------------------------------------------------
    End Sub
    ''' <summary>
    ''' Calls Close_rrcd before closing the form; FormClosed then runs its own cleanup.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        Close_rrcd()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Walks every grid row and handles the ticked ones. After Yes, each ticked row is posted with
    ''' Registra_PN and then recorded by Salvataggio. After No, ticked rows are only recorded, with
    ''' transaction number -1, and every row is unticked. The table is then rebuilt, so recorded
    ''' amounts count as this year's depreciation.
    ''' </summary>
    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        If IsNt(DataTransazione) Then Exit Sub
        If Not IsDate(DataTransazione.Text) Then Exit Sub
        Inizio = 0
        Fine = 0
        ' Reloads the grid first, so the loop sees the current Seleziona values from the table.
        Ridimensiona()
        If MsgBox(S_SalvoPn, MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then
            ' A date on or before LaDataDef() is refused and nothing is posted; Compare returns 0
            ' or less in both cases.
            If System.DateTime.Compare(CDate(DataTransazione.Text), LaDataDef()) <= 0 Then
                MsgBox(S_WrongDate)
                With DataTransazione
                    .Focus()
                End With
                Exit Sub
            End If
            ' Lets one failing row be reported while the loop goes on to the next row.
            On Error Resume Next
            C_rig = 0
            Do Until C_rig = DataGrid1.Rows.Count
                DataGrid1.Rows(C_rig).Selected = True
                ' A row counts as ticked when IsNt does not hold for its Seleziona cell.
                If Not IsNt(DataGrid1.Rows(C_rig).Cells("Seleziona").Value) Then
                    ' Registra_PN and Salvataggio read DataGrid1.CurrentRow, so moving the current
                    ' cell here is what points them at this row.
                    DataGrid1.CurrentCell = DataGrid1.Rows(C_rig).Cells(0)

                    Differenza = (DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("residuoanno").Value + DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("ResiduoAnno€").Value)
                    If Not IsNt(Differenza) Then
                        ' Clearing Err first means Err.Number afterwards reflects only this
                        ' Registra_PN call, and Salvataggio runs only when posting raised nothing.
                        Err.Clear()
                        Registra_PN()
                        If Err.Number = 0 Then
                            Salvataggio()
                        Else
                            MsgBox(Err.Description)
                            ' After a failure the recordset may still hold a pending AddNew;
                            ' cancelling and closing it lets the next row's Open succeed.
                            If rrcd4.State <> ObjectStateEnum.adStateClosed Then
                                rrcd4.CancelUpdate()
                                rrcd4.Close()
                            End If
                        End If
                    End If
                End If
                DataGrid1.Rows(C_rig).Selected = True
                C_rig = C_rig + 1
            Loop
        Else
            On Error Resume Next
            C_rig = 0
            Do Until C_rig = DataGrid1.Rows.Count
                If Not IsNt(DataGrid1.Rows(C_rig).Cells("Seleziona").Value) Then
                    DataGrid1.CurrentCell = DataGrid1.Rows(C_rig).Cells(0)
                    ' No posting on this path, so the record gets numerotransazione -1 and the
                    ' closing message reports -1 for both ends.
                    iii = -1
                    Inizio = CInt(iii)
                    Fine = CInt(iii)
                    Differenza = (DataGrid1.Rows(C_rig).Cells("residuoanno").Value + DataGrid1.Rows(C_rig).Cells("ResiduoAnno€").Value)
                    If Not IsNt(Differenza) Then
                        Salvataggio()
                    End If

                End If
                ' Unticks every row the loop visits, whether or not it was ticked, so the flags
                ' are cleared in the table as well as in the grid.
                sql = " UPDATE  TempCespiti" & NomePc & " SET "
                sql = sql & vbCrLf & " seleziona = 0 where idcespite =" & DataGrid1.Rows(C_rig).Cells("idcespite").Value
                EseguiSqlComm(sql)
                C_rig = C_rig + 1
            Loop
        End If
        ' After the reload, the saved records fall in the selected year and raise QuotaAmmAnno, so
        ' the cap shrinks the residual. A saved residual of 2000 on Valore 10000 with ValoreAmmto
        ' 8000 reloads as 0.
        MsgBox(S_InfoRegTra() & Inizio & S_InfoAnd() & Fine)
        Close_rrcd()
        CaricaAmmortamenti()
        Ridimensiona()
    End Sub
    ''' <summary>
    ''' Adds one cespitiammortamenti row for the current grid row. The year's residuals become
    ''' importo and Euro, the account is idfondo, and DataInizio is the first day of the typed year,
    ''' which is what CaricaAmmortamenti counts as this year's depreciation. Errors are swallowed
    ''' here, so Command3 cannot tell whether this step failed.
    ''' </summary>
    Private Sub Salvataggio()
        On Error Resume Next
        With rrcd1


            ' The filter idcespite = 0 only opens an updatable keyset for AddNew.
            .Open("select * from cespitiammortamenti where idcespite = 0", Cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            .AddNew()
            .Fields("idcespite").Value = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idcespite").Value
            .Fields("numerotransazione").Value = iii
            .Fields("idsede").Value = Id_SedeGlobale
            ' DateSerial builds the first day of the year of the typed date; DataFine keeps the
            ' typed date itself.
            .Fields("Datainizio").Value = DateSerial(Year(DataTransazione.Text), 1, 1)
            .Fields("DataFine").Value = DataTransazione.Text
            .Fields("idprogetto").Value = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idprogetto").Value
            .Fields("idconto").Value = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idfondo").Value
            .Fields("idcondizioni").Value = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idcondizioni").Value
            .Fields("descrizione").Value = "Ammortamento esercizio chiuso al " & DataTransazione.Text
            .Fields("IdValuta").Value = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdValuta").Value
            .Fields("importo").Value = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("residuoanno").Value
            .Fields("Euro").Value = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("ResiduoAnno€").Value
            .Fields("idcquota").Value = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idcquota").Value
            .Fields("dataTransazione").Value = DataTransazione.Text
            .Update()
            .Close()
        End With
    End Sub
    ''' <summary>
    ''' Exports the grid to a workbook and saves it, but only when a date is present, since Salva
    ''' builds the file name from it.
    ''' </summary>
    Private Sub Command39_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command39.Click
        If IsNt(DataTransazione) Then
            MsgBox(S_NonCompleto)
            DataTransazione.Focus()
            Exit Sub
        End If
        If IsNt(DataTransazione) Then
            MsgBox(S_NonCompleto)
            DataTransazione.Focus()
            Exit Sub
        End If
        EsportaInExcel()
        ' Hides Excel before saving; EsportaInExcel showed it while filling the sheet.
        GestisciExcel.MyXl.Application.Visible = False
        Salva()
    End Sub
    ''' <summary>
    ''' Opens Cespiti.xlsx in NomeFolderTemp through GestisciExcel and moves to the sheet
    ''' "Ammortamenti". It then runs the last grid query again and pastes its rows from A3, with the
    ''' grid's header texts in row 2. Columns hidden in the grid get width 0, so the sheet shows
    ''' what the grid shows.
    ''' </summary>
    Private Sub EsportaInExcel()
        Dim Apprs As Recordset
        Dim PercorsoExcel As String
        Dim FoglioDest As String
        Dim FoglioReferenzeDest As String
        Dim Riga As Integer
        Dim Colonna As Integer
        Dim As_Colonna As Integer
        '-crea file excel -------------------------------------------------------------------------------------------------------------------------
        PercorsoExcel = NomeFolderTemp & "\Cespiti.xlsx"
        GestisciExcel.GetExcel(PercorsoExcel)
        GestisciExcel.MyXl.Application.Visible = True

        FoglioDest = "Ammortamenti"
        GestisciExcel.FocusSheet(FoglioDest)
        '--------------------------------------------------------------------------------------------------------------------------------------
        GestisciExcel.MyXl.Application.Cells.Select()
        xlSheet.Range("A3").Activate()

        '--------------------------------------------------------------------------------------------------------------------------------------
        Apprs = New ADODB.Recordset
        GestisciExcel.MyXl.Application.Visible = True
        GestisciExcel.MyXl.Application.Cells.Select()
        xlSheet.Range("A3").Activate()
        ' Depends on Ridimensiona having set StringaExportDataGrid1. The recordset keeps the
        ' query's column order, so sheet column N holds grid column N − 1.
        Apprs.Open(StringaExportDataGrid1, Cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        xlSheet.Range("A3").CopyFromRecordset(Apprs)
        Apprs.Close()
        With GestisciExcel.MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        '-------------------------------------------------------------------------------------------
        Riga = 2
        ' Excel columns start at 1 and grid columns at 0, hence the +1. A hidden column is
        ' collapsed through a range of the form letter:letter built from Lettera.
        For As_Colonna = 0 To DataGrid1.Columns.Count - 1
            Colonna = As_Colonna + 1
            xlSheet.Cells(Riga, Colonna).Value = DataGrid1.Columns(As_Colonna).HeaderText
            If Not DataGrid1.Columns(As_Colonna).Visible Then
                Colonna = As_Colonna + 1
                FoglioReferenzeDest = Lettera(Colonna) & ":" & Lettera(Colonna)
                xlSheet.Columns(FoglioReferenzeDest).ColumnWidth = 0
            End If
        Next
    End Sub
    ''' <summary>
    ''' Saves under "CespitiAmmortamenti" followed by the typed date with its slashes removed, so
    ''' the text dd/mm/yyyy becomes ddmmyyyy.
    ''' </summary>
    Private Sub Salva()
        GestisciExcel.MyXl.Application.Visible = False
        NomeFile = "CespitiAmmortamenti" & Replace(DataTransazione.Text, "/", "")
        GestisciExcel.SalvaXls(NomeFile)

    End Sub
    ''' <summary>
    ''' Selects the whole date text on entry so typing replaces it.
    ''' </summary>
    Private Sub Datatransazione_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataTransazione.Enter
        With DataTransazione
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' On Enter, normalises the typed date with Formatta_data. A valid date after LaDataDef()
    ''' offers a rebuild, with No as the default button, and then refreshes the grid either way. A
    ''' date on or before it only shows a warning.
    ''' </summary>
    Private Sub Datatransazione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataTransazione.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            If Not IsNt(DataTransazione.Text) Then
                Val_Data = DataTransazione.Text
                Formatta_data(Val_Data, valida)
                If valida Then
                    DataTransazione.Text = Val_Data

                    If System.DateTime.Compare(CDate(DataTransazione.Text), LaDataDef()) <= 0 Then
                        MsgBox(S_WrongDate)
                    Else
                        If MsgBox(S_Ricalcolo, MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2) = MsgBoxResult.Yes Then
                            CaricaAmmortamenti()
                        End If
                        Ridimensiona()
                    End If
                End If
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub
    ''' <summary>
    ''' The grid is read-only, so a tick is stored by writing the value from ControllaCheckCell to
    ''' Seleziona in the table, by IDAutonumber, and reloading. The saved scroll and row positions
    ''' bring the view back to the clicked row.
    ''' </summary>
    Private Sub DataGrid1_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGrid1.CellMouseClick
        Dim nomecolonna As String
        Dim Seleziona As Integer
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        If IsNt(DataGrid1.Rows.Count) Then
            Exit Sub
        End If
        nomecolonna = DataGrid1.Columns(e.ColumnIndex).Name
        Select Case LCase(nomecolonna)
            Case "seleziona"
                Seleziona = ControllaCheckCell(DataGrid1, e.ColumnIndex)
                PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
                PosDgv1 = DataGrid1.CurrentRow.Index
                sql = "Update " & NomeTabella & "  set Seleziona = " & Seleziona & "  where IDAutonumber=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value
                EseguiSqlComm(sql)
                On Error Resume Next

                Ridimensiona()
        End Select
    End Sub
    ''' <summary>
    ''' Saves the scroll and current row, then handles keys. F3 or Ctrl+[ shows help, Ctrl+X unticks
    ''' every row, and Ctrl+Z unticks every row and then ticks those matching the project and
    ''' currency filters.
    ''' </summary>
    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index


        Select Case eventArgs.KeyCode
            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            Case System.Windows.Forms.Keys.F12
                DataGrid1.RowTemplate.Height = 19
                For Each r As DataGridViewRow In DataGrid1.Rows
                    r.Height = 19
                Next
            Case Else
                On Error Resume Next
                If IsNt(DataGrid1.Rows.Count) Then
                    Exit Sub
                End If
                PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
                PosDgv1 = DataGrid1.CurrentRow.Index
                ' In VB, = binds tighter than And, so each test reads as Control And (KeyCode =
                ' key).
                If (eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.OemOpenBrackets) Or eventArgs.KeyCode = System.Windows.Forms.Keys.F3 Then
                    MsgBox(S_Info_DblClick & vbNewLine & S_InfoCtrlZ_SelectAll & vbNewLine & S_InfoCtrlX_UnSelectAll)
                ElseIf eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.X Then
                    On Error Resume Next
                    sql = "Update " & NomeTabella & "  set Seleziona = 0"
                    EseguiSqlComm(sql)
                    Ridimensiona()
                ElseIf eventArgs.Control And eventArgs.KeyCode = System.Windows.Forms.Keys.Z Then
                    On Error Resume Next
                    ' Ctrl+Z first clears every tick, so rows outside the filters end up unticked.
                    sql = "Update " & NomeTabella & "  set Seleziona = 0 "
                    EseguiSqlComm(sql)
                    sql = "Update " & NomeTabella & "  set Seleziona = 1 "
                    ' With C_Progetto 12 and IsNt(C_Valuta) true, the statement becomes "set
                    ' Seleziona = 1 where idprogetto= 12". With neither filter set, every row is
                    ' ticked.
                    If Not IsNt(C_Progetto) Then
                        sql = sql & vbCrLf & " where idprogetto=  " & C_Progetto

                    End If
                    ' The currency filter joins with and when the project filter already added
                    ' where, and starts the where clause otherwise.
                    If Not IsNt(C_Valuta) Then
                        If InStr(1, sql, "where") <> 0 Then
                            sql = sql & vbCrLf & " and "
                        Else
                            sql = sql & vbCrLf & " where "
                        End If
                        sql = sql & vbCrLf & " idValuta=  " & C_Valuta
                    End If
                    EseguiSqlComm(sql)
                    Ridimensiona()
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Toggles the tick of the current row in the table. A Seleziona cell for which IsNt holds
    ''' becomes 1, and any other value becomes 0. Each branch then reloads the grid.
    ''' </summary>
    Private Sub DataGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.DoubleClick
        On Error Resume Next

        Id_Progetto = 0
        Id_Progetto = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("id").Value
        NomeTabella = "TempCespiti" & NomePc
        If IsNt(DataGrid1.Rows.Count) Then
            Exit Sub
        End If
        On Error Resume Next
        '------------------------------------------------------------
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index
        On Error Resume Next
        ' IDAutonumber identifies the table row, because grid indexes change with sorting and the
        ' auto-filter headers.
        N_riga = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value

        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Seleziona").Value) Then
            sql = "update " & NomeTabella & " set Seleziona = 1 where IDAutonumber = " & N_riga
            EseguiSqlComm(sql)
            Ridimensiona()
        Else
            sql = "update " & NomeTabella & " set Seleziona = 0 where IDAutonumber = " & N_riga
            EseguiSqlComm(sql)
            Ridimensiona()
        End If
    End Sub
    ''' <summary>
    ''' Fills the project combo with all projects ordered by short title, then shows the title for
    ''' C_Progetto. A project filter for which IsNt holds is first set to 0.
    ''' </summary>
    Private Sub CaricaDcProgettiL()
        If IsNt(C_Progetto) Then
            C_Progetto = 0
        End If
        sql = "Select id,titolobreve from progetti order by titolobreve"
        CaricaValoriControlli.CaricaCB(DcProgettoL, sql, "TitoloBreve", "id")
        On Error Resume Next
        DcProgettoL.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_Progetto)
    End Sub

    ''' <summary>
    ''' Ignores commits without a value. Otherwise it stores the project filter, rebuilds the table
    ''' and grid, and moves focus to the branch combo once a project is set.
    ''' </summary>
    Private Sub DcProgettoL_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcProgettoL.SelectionChangeCommitted
        Dim Bol As Boolean
        Bol = DcProgettoL.SelectedValue Is Nothing
        If Bol Then
            Exit Sub
        End If
        C_Progetto = DcProgettoL.SelectedValue
        DcProgettoL.Text = DcProgettoL.GetItemText(DcProgettoL.SelectedItem)
        CaricaAmmortamenti()
        Ridimensiona()

        Bol = Not IsNt(C_Progetto)
        If Bol Then
            DcProgettoL.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_Progetto)
            DCSede.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Shows the title of the current project filter and selects it so typing replaces it.
    ''' </summary>
    Private Sub DcProgettoL_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgettoL.Enter
        Dim Bol As Boolean
        Bol = IsNt(C_Progetto)
        If Bol Then
            C_Progetto = 0
        End If
        DcProgettoL.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        With DcProgettoL
            .Select(0, Len(DcProgettoL.Text))
        End With
    End Sub
    ''' <summary>
    ''' Enter moves focus to the branch combo only when a project filter is set.
    ''' </summary>
    Private Sub DcProgettoL_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgettoL.KeyPress
        If Asc(e.KeyChar) = 13 Then

            If Not IsNt(C_Progetto) Then
                DCSede.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Delete without Shift clears the project filter and rebuilds the table.
    ''' </summary>
    Private Sub DcProgettoL_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgettoL.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            C_Progetto = 0
            CaricaAmmortamenti()
            Ridimensiona()
        End If
        ' F8 without Shift reloads the list with projects whose title contains the typed text;
        ' typing "Scuola" gives titolobreve like '%Scuola%'. The text passes through
        ' Controlla_Likestringa before it is inserted.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then

            sql = "Select id,titolobreve from progetti"
            ' The base query has no where, so this test always picks " where ".
            If InStr(1, sql, "where") <> 0 Then
                sql = sql & vbCrLf & " and "
            Else
                sql = sql & vbCrLf & " where "
            End If
            sql = sql & vbCrLf & " titolobreve like '%" & ModuliUniversali.Controlla_Likestringa(DcProgettoL.Text) & "%' "
            sql = sql & vbCrLf & "  order by titolobreve"
            CaricaValoriControlli.CaricaCB(DcProgettoL, sql, "TitoloBreve", "id")
            On Error Resume Next
            On Error Resume Next
            DcProgettoL.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_Progetto)
            With DcProgettoL
                .Select(0, Len(.Text))
            End With
        End If
    End Sub
    ''' <summary>
    ''' Fills the branch combo from elencosedi ordered by città, then shows the name for C_SedeAmm.
    ''' A branch filter for which IsNt holds is first set to 0.
    ''' </summary>
    Private Sub CaricaDcSedi()
        If IsNt(C_SedeAmm) Then
            C_SedeAmm = 0
        End If
        sql = "SELECT  "
        sql = sql & vbCrLf & " Idsede, "
        sql = sql & vbCrLf & " città "
        sql = sql & vbCrLf & " From elencosedi "
        sql = sql & vbCrLf & " ORDER BY città"
        CaricaValoriControlli.CaricaCB(DCSede, sql, "Città", "idsede")

        On Error Resume Next
        DCSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
    End Sub
    ''' <summary>
    ''' Stores the chosen branch as the filter and rebuilds the table and the grid.
    ''' </summary>
    Private Sub DCSede_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCSede.SelectionChangeCommitted
        If DCSede.SelectedValue Is Nothing Then Exit Sub
        C_SedeAmm = DCSede.SelectedValue
        DCSede.Text = DCSede.GetItemText(DCSede.SelectedItem)

        CaricaAmmortamenti()
        Ridimensiona()
    End Sub
    ''' <summary>
    ''' Selects the whole branch text on entry.
    ''' </summary>
    Private Sub DCSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCSede.Enter
        With DCSede
            .Select(0, Len(DCSede.Text))
        End With
    End Sub
    ''' <summary>
    ''' Enter shows the stored branch name again in place of whatever was typed.
    ''' </summary>
    Private Sub DCSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCSede.KeyPress
        If Asc(e.KeyChar) = 13 Then

            If Not IsNt(C_SedeAmm) Then
                DCSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Delete without Shift clears the branch filter and rebuilds.
    ''' </summary>
    Private Sub DCSede_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCSede.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            C_SedeAmm = 0
            CaricaAmmortamenti()
            Ridimensiona()
        End If
    End Sub
    ''' <summary>
    ''' Translates the labels and fills both combos; the grid stays empty until a date, project or
    ''' branch triggers a load.
    ''' </summary>
    Private Sub CespitiAmmRegistra_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormCespitiAmmRegistra()
        On Error Resume Next
        CaricaDcProgettiL()
        CaricaDcSedi()
    End Sub
    ''' <summary>
    ''' Binds DataGrid1 to the scratch table joined to Cespiti, progetti and valute, and saves the
    ''' query for export. It then formats columns by position and fills the totals from the whole
    ''' table. Finally it restores the saved scroll and row. The formatting indexes depend on the
    ''' select order: 0 to 4 are descriptive, 5 to 14 numeric, and 15 onward hidden ids.
    ''' </summary>
    Private Sub Ridimensiona()
        On Error Resume Next
        sql = " Select"
        sql = sql & vbCrLf & "   c.Titolo AS Cespite," & vbCrLf
        sql = sql & vbCrLf & "   T.DataAcquisto ,"
        sql = sql & vbCrLf & "   Seleziona," & vbCrLf
        sql = sql & vbCrLf & "   p.TitoloBreve AS Progetto," & vbCrLf
        sql = sql & vbCrLf & "   V.Descrizione AS [Valuta Report]," & vbCrLf
        sql = sql & vbCrLf & "   T.QuotaAmm ,"
        sql = sql & vbCrLf & "   T.QuotaAmmAcc ,"
        sql = sql & vbCrLf & "   T.Valore ,"
        sql = sql & vbCrLf & "   T.ValoreEuro ,"
        sql = sql & vbCrLf & "   T.ValoreAmmto ,"
        sql = sql & vbCrLf & "   T.ValoreEuroAmmto ,"
        sql = sql & vbCrLf & "   QuotaAmmAnno as [Ammto Anno],"
        sql = sql & vbCrLf & "   QuotaAmmEuroAnno as [Ammto Anno €],"
        sql = sql & vbCrLf & "   QuotaRAmmAnno as [ResiduoAnno] ,"
        sql = sql & vbCrLf & "   QuotaRAmmEuroAnno as [ResiduoAnno€] ,"
        sql = sql & vbCrLf & "   T.IDAutonumber ,"
        sql = sql & vbCrLf & "   T.idprogetto," & vbCrLf
        sql = sql & vbCrLf & "   T.IdCespite ,"
        sql = sql & vbCrLf & "   T.IdField ,"
        sql = sql & vbCrLf & "   T.IDContatto ,"
        sql = sql & vbCrLf & "   T.IdValuta ,"
        sql = sql & vbCrLf & "   T.IDConto ,"
        sql = sql & vbCrLf & "   T.IDCondizioni ,"
        sql = sql & vbCrLf & "   T.IDFondo ,"
        sql = sql & vbCrLf & "   T.IDCQuota "
        sql = sql & vbCrLf & " FROM      TempCespiti" & NomePc & " T"
        sql = sql & vbCrLf & " left JOIN Cespiti C ON c.idcespite = t.idcespite "
        sql = sql & vbCrLf & " left JOIN progetti P ON P.id = t.idprogetto "
        sql = sql & vbCrLf & " left JOIN valute AS V ON T.IdValuta = V.Id "
        sql = sql & vbCrLf & " order by "
        sql = sql & vbCrLf & " cespite,"
        sql = sql & vbCrLf & " T.dataAcquisto"
        ' Opens cs before the command is created from it; Cs_close releases both after the data is
        ' loaded.
        Apri_Cs()
        Dim AppDataTable As New DataTable
        Command01 = cs.CreateCommand
        Command01.CommandText = sql
        ' Kept so EsportaInExcel can run the same query through ADODB.
        StringaExportDataGrid1 = Command01.CommandText
        AppDataTable.Clear()
        Dim dbReader As SqlClient.SqlDataReader = Command01.ExecuteReader()
        ' Loading into a DataTable reads the whole result, so the reader is done before the
        ' command is disposed.
        AppDataTable.Load(dbReader)
        Command01.Dispose()
        DataGrid1.InitializeLifetimeService()
        Dim Source As BindingSource
        Source = New BindingSource(AppDataTable, Nothing)
        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = Source
        If Not DataGrid1.DataSource Is Nothing Then
            For Each column As DataGridViewColumn In DataGrid1.Columns
                ' Each header is wrapped in DataGridViewAutoFilterColumnHeaderCell to add a filter
                ' drop-down to every column.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs, Command01)
        ' Ticks change through the click handlers writing to the table, never by editing cells
        ' directly.
        DataGrid1.ReadOnly = True
        On Error Resume Next
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next
        ' By the query order, columns 5, 6, 13 and 14 are QuotaAmm, QuotaAmmAcc, ResiduoAnno and
        ' ResiduoAnno€.
        DataGrid1.Columns(5).ReadOnly = False
        DataGrid1.Columns(6).ReadOnly = False
        DataGrid1.Columns(13).ReadOnly = False
        DataGrid1.Columns(14).ReadOnly = False
        DataGrid1.Columns(0).Width = 250
        DataGrid1.Columns(1).Width = 100
        DataGrid1.Columns(2).Width = 45
        DataGrid1.Columns(3).Width = 250
        DataGrid1.Columns(4).Width = 41
        ' Columns 5 to 14 are amounts: right-aligned, two decimals and grouped, so 2500 shows as
        ' 2,500.00 under a culture with comma grouping.
        For i = 5 To 14
            DataGrid1.Columns(i).Width = 100
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next
        ' The header of column 14 is split over three lines.
        DataGrid1.Columns(14).HeaderText = "Residuo" & vbCrLf & " Amm.to €" & vbCrLf & "nell'Anno"
        ' Id columns are hidden but still readable by name, which Registra_PN, Salvataggio and the
        ' tick handlers rely on.
        For i = 15 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).Visible = False
        Next
        ' Totals sum the whole table, not only the rows left visible by the grid's auto-filter.
        ' Totale0 to Totale7 follow the select order, from Valore to QuotaRAmmEuroAnno.
        sql = " Select"
        sql = sql & vbCrLf & "     sum(Valore) as expr1," & vbCrLf
        sql = sql & vbCrLf & "     sum(ValoreEuro) as expr2 ," & vbCrLf
        sql = sql & vbCrLf & "     sum(ValoreAmmto) as expr3 ," & vbCrLf
        sql = sql & vbCrLf & "     sum(ValoreEuroAmmto) as expr4 ," & vbCrLf
        sql = sql & vbCrLf & "     sum(QuotaAmmAnno) as expr5 ," & vbCrLf
        sql = sql & vbCrLf & "     sum(QuotaAmmEuroAnno) as expr6 ," & vbCrLf
        sql = sql & vbCrLf & "     sum(QuotaRAmmAnno ) as expr7 ,"
        sql = sql & vbCrLf & "     sum(QuotaRAmmEuroAnno) as expr8 "
        sql = sql & vbCrLf & " FROM      TempCespiti" & NomePc & " T"
        With rrcd1
            .Open(sql, Cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                Totale0.Text = FormatNumber(.Fields(0).Value, 2)
                Totale1.Text = FormatNumber(.Fields(1).Value, 2)
                Totale2.Text = FormatNumber(.Fields(2).Value, 2)
                Totale3.Text = FormatNumber(.Fields(3).Value, 2)

                Totale4.Text = FormatNumber(.Fields(4).Value, 2)
                Totale5.Text = FormatNumber(.Fields(5).Value, 2)
                Totale6.Text = FormatNumber(.Fields(6).Value, 2)
                Totale7.Text = FormatNumber(.Fields(7).Value, 2)
            End If
            .Close()
        End With
        TraduciFormDataGrid_CespitiAmmRegistra()
        On Error Resume Next
        DataGrid1.Rows(0).Selected = False
        ' Restores the scroll and the selected row saved before the reload; any out-of-range index
        ' is skipped by On Error Resume Next.
        If Not IsNt(PosDgv1) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True
        End If

    End Sub
    ''' <summary>
    ''' Keeps the grid filling the form. With a form 800 high, a grid top at 100 and Frame1 120
    ''' high, the grid gets 800 − 100 − 120 − 42 = 538.
    ''' </summary>
    Private Sub CespitiAmmRegistra_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        On Error Resume Next
        DataGrid1.Width = Me.Width - 29
        Label25.Width = Me.Width
        Label25.SetBounds(0, 0, Me.Width, 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y Or System.Windows.Forms.BoundsSpecified.Width)
        DataGrid1.Height = Me.Height - DataGrid1.Top - Frame1.Height - 42
    End Sub
    ''' <summary>
    ''' Sets NomeContabilità back to "Partitadoppia", clears the currency filter, calls Close_rrcd
    ''' and hands control back through TreatForms.Back_Form.
    ''' </summary>
    Private Sub CespitiAmmRegistra_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        NomeContabilità = "Partitadoppia"
        C_Valuta = 0
        Close_rrcd()
        TreatForms.Back_Form()
    End Sub
    ''' <summary>
    ''' Sets the label texts from Id_LinguaClient: EN, ES, PO and FR have their own texts, and any
    ''' other code gets the Italian ones.
    ''' </summary>
    Private Sub TraduciFormCespitiAmmRegistra()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Label16.Text = "Record Date"
                Label25.Text = "Enter depreciation"
                lblLabels0.Text = "Field"
                lblLabels1.Text = "Project"
            Case "ES"
                Label16.Text = "Fecha de Registro"
                Label25.Text = "Entrar depreciación"
                lblLabels0.Text = "Field"
                lblLabels1.Text = "Proyecto"
            Case "PO"
                Label16.Text = "Data de Entrada"
                Label25.Text = "Recorde Depreciação"
                lblLabels0.Text = "Filial"
                lblLabels1.Text = "Projeto"
            Case "FR"
                Label16.Text = "Date d'inscription"
                Label25.Text = "Entrez dépréciation"
                lblLabels0.Text = "Field"
                lblLabels1.Text = "Projet"

            Case Else
                Label16.Text = "Data Registrazione"
                Label25.Text = "Registra ammortamenti"
                lblLabels0.Text = "Field"
                lblLabels1.Text = "Progetto"
        End Select
    End Sub
End Class
