' Computes per-account closing balances for a period, shows totals for ticked rows, exports a grid
' to Excel and saves grid ticks. ButtonCCG_Click rebuilds the work table named by NomeTabellaCCG
' and then calls CaricaChiusureCCG. That routine fills the table from partitadoppia by grouping
' movements between DataInizio and DataFine, attaches an exchange rate per currency, converts the
' balances and totals the rows with Spunta = 1 into labels. Both routines read the filter values
' C_Progetto, C_Sede, C_valuta and C_ContoF, and every statement is built in the shared sql
' variable. Two other handlers export DataGridCCG to Excel and write a grid tick back to a table
' named per PC.
Imports ADODB


Partial Friend Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only deletes and inserts rows, so the work table must already exist; ButtonCCG_Click creates
    ''' it just before calling this. Errors before the insert are ignored; from the insert on, L0
    ''' shows each error and carries on with the next statement, so one failed step does not stop
    ''' the later ones.
    ''' </summary>
    Private Sub CaricaChiusureCCG()


        ' With no project, site or account chosen nothing is loaded; a chosen currency alone is
        ' not enough here.
        If IsNt(C_Progetto) And IsNt(C_Sede) And IsNt(C_ContoF) Then
            DcProgettoL.Focus()
            Exit Sub
        End If


        If IsNt(DataFine.Text) Then Exit Sub
        On Error Resume Next

        Cursor = Cursors.WaitCursor
        Dim d_FineEs As Date
        ' Rebuilding through DateSerial keeps only the calendar day of the typed end date.
        d_FineEs = DateSerial(Year(DataFine.Text), Month(DataFine.Text), Day(DataFine.Text))
        Cursor = Cursors.AppStarting
        ' Emptying the table first makes every run start from scratch rather than adding to
        ' earlier results.
        sql = "Delete from " & NomeTabellaCCG
        cn.Execute(sql)


        On Error GoTo L0
        sql = "INSERT INTO " & NomeTabellaCCG & " ("
        sql = sql & vbCrLf & "   idgruppo"
        sql = sql & vbCrLf & "  , IDConto"
        sql = sql & vbCrLf & "  , IDContatto"
        sql = sql & vbCrLf & "  , IdValuta"
        sql = sql & vbCrLf & "  , SaldoValuta"
        sql = sql & vbCrLf & "  , SaldoEuro"
        sql = sql & vbCrLf & "  , SaldoEuroConv"
        sql = sql & vbCrLf & "  , SaldoDare"
        sql = sql & vbCrLf & "  , SaldoAvere"
        sql = sql & vbCrLf & "  , IdProgetto"
        sql = sql & vbCrLf & "  , Spunta"
        sql = sql & vbCrLf & "  , idprogettorendiconto"
        sql = sql & vbCrLf & "  , IdSedeAmm"
        sql = sql & vbCrLf & "  , IdSedeCompetenza"
        sql = sql & vbCrLf & "  , Badge"

        sql = sql & vbCrLf & ") "
        ' Gives one row per distinct combination of the GROUP BY columns, for example deposits of
        ' 100 and 40 and a withdrawal of 30 in one group give SaldoValuta 110. SaldoEuroConv,
        ' SaldoDare, SaldoAvere and Spunta start at 0, while TassoReport is not set and stays
        ' NULL.
        sql = sql & vbCrLf & "SELECT"
        sql = sql & vbCrLf & " partitadoppia.IDgruppo, "
        sql = sql & vbCrLf & " partitadoppia.IDConto, "
        sql = sql & vbCrLf & " partitadoppia.IDContatto, "
        sql = sql & vbCrLf & " partitadoppia.IDValuta, "
        sql = sql & vbCrLf & " SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) AS [SaldoValuta], "
        sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi) AS [SaldoEuro],"
        sql = sql & vbCrLf & " 0, "
        sql = sql & vbCrLf & " 0, "
        sql = sql & vbCrLf & " 0, "
        sql = sql & vbCrLf & " partitadoppia.IdProgetto, "
        sql = sql & vbCrLf & " 0, "
        sql = sql & vbCrLf & " partitadoppia.IdProgettorendiconto, "
        sql = sql & vbCrLf & " partitadoppia.IDsedeamm, "
        sql = sql & vbCrLf & " partitadoppia.IDsedecompetenza, "
        sql = sql & vbCrLf & " partitadoppia.badge "

        sql = sql & vbCrLf & " from partitadoppia inner join conti on conti.idconto = partitadoppia.idconto "

        Val_Data = dateserial(Year(d_FineEs), Month(d_FineEs), Day(d_FineEs))
        ' BETWEEN includes both the start day and the end day.
        sql = sql & vbCrLf & " where   datatransazione between " & StringaData(DataInizio.Text) & " and " & StringaData(d_FineEs)

        sql = sql & vbCrLf & " and Conti.IdMastro between 2 and 3"


        ' Each optional filter is added only when its value is set, and all of them are joined
        ' with AND.
        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and "

            sql = sql & vbCrLf & " (idprogettorendiconto = " & C_Progetto
            sql = sql & vbCrLf & " )"
        End If

        If Not IsNt(C_Sede) Then

            sql = sql & vbCrLf & " and (idsedecompetenza=" & C_Sede
            sql = sql & vbCrLf & " )"
        End If

        If Not IsNt(C_valuta) Then

            sql = sql & vbCrLf & " and (idvaluta=" & C_valuta
            sql = sql & vbCrLf & " )"
        End If


        If Not IsNt(C_ContoF) Then

            sql = sql & vbCrLf & " and (partitadoppia.idconto=" & C_ContoF & " )"
        End If


        ' Movements on these special accounts are left out of the balances whatever the other
        ' filters are.
        sql = sql & vbCrLf & " and NOT ("
        sql = sql & vbCrLf & " partitadoppia.IDConto =  " & F_ContoInvii()
        sql = sql & vbCrLf & " OR partitadoppia.IDConto =  " & F_ContoTransfersDaLoco()
        sql = sql & vbCrLf & " OR partitadoppia.IDConto =  " & F_ContoTransfers()
        sql = sql & vbCrLf & " OR partitadoppia.IDConto =  " & Id_ContoCreditiDonor()
        sql = sql & vbCrLf & " OR partitadoppia.IDConto =  " & Id_ContoCreditiDonorLoco()
        sql = sql & vbCrLf & " OR partitadoppia.IDConto =  " & Id_ContoProventiDonor()
        sql = sql & vbCrLf & " OR partitadoppia.IDConto =  " & F_ContoPrestitiAProgetti()
        sql = sql & vbCrLf & " OR partitadoppia.IDConto =  " & F_ContoTransfersDaLoco()
        sql = sql & vbCrLf & " OR partitadoppia.IDConto =  " & F_ContoInviiDaloco()
        sql = sql & vbCrLf & " OR partitadoppia.IDConto =  " & F_ContoInviiTraloco()
        sql = sql & vbCrLf & " OR partitadoppia.IDConto =  " & Id_ContoIntroiti()
        sql = sql & vbCrLf & " OR partitadoppia.IDConto =  " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " OR partitadoppia.IDConto =  " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " OR partitadoppia.IDConto =  " & Id_contoApertura()
        sql = sql & vbCrLf & " ) "

        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " partitadoppia.IDgruppo, "
        sql = sql & vbCrLf & " partitadoppia.badge, "
        sql = sql & vbCrLf & " partitadoppia.IDConto, "
        sql = sql & vbCrLf & " partitadoppia.IDContatto, "
        sql = sql & vbCrLf & " partitadoppia.IDValuta, "
        sql = sql & vbCrLf & " partitadoppia.IDsedecompetenza, "
        sql = sql & vbCrLf & " partitadoppia.IDsedeamm, "
        sql = sql & vbCrLf & " partitadoppia.IdProgetto, "
        sql = sql & vbCrLf & " partitadoppia.IdProgettorendiconto "
        ' A group is kept when either its euro total or its currency total is non-zero, so a group
        ' with currency 50 and euro 0 survives.
        sql = sql & vbCrLf & " having not SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi) =0"
        sql = sql & vbCrLf & " OR not SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) =0"
        cn.Execute(sql)


        ProgressBar1.Visible = False
        ' After this no row has a NULL IDContatto.
        sql = "update  " & NomeTabellaCCG & " set idcontatto = 0 where"
        sql = sql & vbCrLf & " idcontatto is null "
        EseguiSqlComm(sql)


        sql = sql & vbCrLf & "  , SaldoValuta"
        sql = sql & vbCrLf & "  , SaldoEuro"
        sql = sql & vbCrLf & "  , SaldoEuroConv"
        sql = sql & vbCrLf & "  , SaldoDare"
        sql = sql & vbCrLf & "  , SaldoAvere"


        ' HAVING compares unrounded sums, but the columns hold two decimals, so a sum such as
        ' 0.004 is stored as 0.00 and is removed here.
        sql = "delete from " & NomeTabellaCCG & " where"
        sql = sql & vbCrLf & " SaldoValuta = 0 "
        sql = sql & vbCrLf & " and SaldoEuro = 0"

        EseguiSqlComm(sql)
        ' Currency 1001 gets rate 1, so its converted balance equals its currency balance.
        sql = "UPDATE  " & NomeTabellaCCG & "  SET TassoReport =  1"
        sql = sql & vbCrLf & "WHERE"

        sql = sql & vbCrLf & "IdValuta = 1001 "
        cn.Execute(sql)


        ' Every other currency gets the rate that F_TassoInforEuroP returns for its ISO code and
        ' the month and year of DataFine, or 1 when none is returned.
        sql = "Select * from " & NomeTabellaCCG
        sql = sql & vbCrLf & "WHERE NOT IdValuta = 1001 "

        Dim Idvaluta As String
        Dim datafin As Date
        With rrcd1
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Do While Not .EOF

                Idvaluta = F_ValutaIso(.Fields("Idvaluta").Value)

                datafin = CDate(DataFine.Text)


                C_tassoOr = F_TassoInforEuroP(Idvaluta, Month(datafin), Year(datafin))
                If IsNt(C_tassoOr) Then C_tassoOr = 1
                .Fields("TassoReport").Value = C_tassoOr
                .Update()

                .MoveNext()
            Loop
            .Close()
        End With


        On Error GoTo L0
        sql = "UPDATE  " & NomeTabellaCCG & "  SET"
        ' Converts by dividing by the rate, so SaldoValuta 1000 with TassoReport 1.25 gives
        ' 800.00.
        sql = sql & vbCrLf & " SaldoEuroConv = Round(SaldoValuta /TassoReport,2)"
        sql = sql & vbCrLf & " WHERE NOT (TassoReport =0 or TassoReport IS NULL)"
        cn.Execute(sql)

        ' Rows skipped by the update keep the 0 set at insert, so they are dropped too. Balances
        ' that round to 0 also go, such as 0.01 at a rate of 5.
        sql = "DELETE FROM " & NomeTabellaCCG & "  WHERE SaldoEuroConv = 0"
        cn.Execute(sql)


        ' Labels are reset first so they read 0.00 when a sum below is NULL.
        TDareCCG.Text = FormatNumber(0, 2)
        TDareEuroCCG.Text = FormatNumber(0, 2)
        SaldoCCG.Text = FormatNumber(0, 2)
        TDareConvCCG.Text = FormatNumber(0, 2)


        Dim tsaldo, Tdare, TDareEuro As Double


        tsaldo = 0
        Tdare = 0
        TDareEuro = 0

        ' Every row is inserted with Spunta 0, so straight after loading these sums are NULL and
        ' the labels stay at 0.00 until some rows get Spunta = 1.
        With rrcd1
            ' TDareCCG shows the total currency balance of the ticked rows.
            sql = "select sum(SaldoValuta) as dare from " & NomeTabellaCCG
            sql = sql & vbCrLf & " WHERE Spunta = 1 "
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsDBNull(.Fields("dare").Value) Then
                    TDareEuro = .Fields("dare").Value
                    Tdare = .Fields("dare").Value
                    TDareCCG.Text = FormatNumber(TDareEuro, 2)
                End If
            End If
            .Close()
        End With

        With rrcd1
            sql = "select sum(SaldoEuro) as Saldo from " & NomeTabellaCCG
            sql = sql & vbCrLf & " WHERE Spunta = 1 "
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsDBNull(.Fields("Saldo").Value) Then
                    TDareEuroCCG.Text = FormatNumber(.Fields("Saldo").Value, 2)
                End If
            End If
            .Close()
        End With

        With rrcd1
            sql = "select sum(SaldoEuroConv) as Saldo from " & NomeTabellaCCG
            sql = sql & vbCrLf & " WHERE Spunta = 1 "
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsDBNull(.Fields("Saldo").Value) Then
                    TDareConvCCG.Text = FormatNumber(.Fields("Saldo").Value, 2)
                End If
            End If
            .Close()
        End With


        Cursor = Cursors.Default
        Exit Sub

' Resume Next continues with the statement after the one that failed, so the routine still runs
' its remaining steps and restores the default cursor.
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Selecting all text on entry lets typing replace the whole description.
    ''' </summary>
    Private Sub DescrizioneCCG_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DescrizioneCCG.Enter
        With DescrizioneCCG
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DescrizioneCCG_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DescrizioneCCG.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Enter (13) and Tab (9) are consumed and move focus to DCBLineCCG, and any focus error is
        ' ignored.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            On Error Resume Next
            DCBLineCCG.Focus()
        End If

    End Sub

    Private Sub ButtonCCG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonCCG.Click

        ' Only when V_vellalor is set must at least one of project, site, account or currency be
        ' chosen.
        If Identificasede.V_vellalor = True Then
            ' If only a currency is chosen this check passes and the table is rebuilt empty, but
            ' CaricaChiusureCCG then stops at its own check, which ignores currency.
            If IsNt(C_Progetto) And IsNt(C_Sede) And IsNt(C_ContoF) And IsNt(C_valuta) Then
                DcProgettoL.Focus()
                Exit Sub
            End If
        End If

        ' From here to the end every error is ignored, including a drop of a table that does not
        ' exist yet.
        On Error Resume Next
        cn.Execute("drop table " & NomeTabellaCCG)

        ' The columns match the INSERT in CaricaChiusureCCG. IdTransazione numbers the rows by
        ' itself, and TassoReport keeps six decimals for rates while balances keep two.
        sql = "CREATE TABLE [" & NomeTabellaCCG & "] ("
        sql = sql & vbCrLf & "  [IdTransazione] [int] IDENTITY (1,1) NOT NULL "
        sql = sql & vbCrLf & " ,  [idgruppo] [int] NULL "

        sql = sql & vbCrLf & " ,  [IDConto] [int] NULL "
        sql = sql & vbCrLf & " ,  [IDContatto] [int] NULL "
        sql = sql & vbCrLf & " ,  [IdValuta] [int] NULL "

        sql = sql & vbCrLf & " ,  [SaldoValuta] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [SaldoEuro] [Decimal] (18,2)  NULL "

        sql = sql & vbCrLf & " ,  [SaldoEuroConv] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [SaldoDare] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [SaldoAvere] [Decimal] (18,2)  NULL "


        sql = sql & vbCrLf & " ,  [TassoReport] [Decimal] (18,6)  NULL "

        sql = sql & vbCrLf & " ,  [IdProgetto] [int] NULL "
        sql = sql & vbCrLf & " ,  [Spunta] [Bit] not NULL default '0' "
        sql = sql & vbCrLf & " ,  [idprogettorendiconto] [int] NULL "
        sql = sql & vbCrLf & " ,  [IdSedeAmm] [int] NULL"
        sql = sql & vbCrLf & " ,  [IdSedeCompetenza] [int] NULL"
        sql = sql & vbCrLf & " ,  [Badge] nvarchar(20) NULL"
        sql = sql & vbCrLf & ") "
        EseguiSqlComm(sql)

        ' The three combos get the display text for the current account, site and project ids
        ' before the load.
        DCBLineCCG.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoCCG)

        DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)

        DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)

        CaricaChiusureCCG()

        RidimensionaCCG()
    End Sub

    Private Sub Command8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command8.Click


        Dim DataGrid As DataGridView = DataGridCCG

        If DataGrid Is Nothing Then
            Exit Sub
        End If


        ' ************************************************ 
        'esporta in Excell
        ' ************************************************ 
        ' Openfile
        Dim NomeFile As String

        ' The grid is pasted into ExpForm.xlsx in the temp folder, and SalvaXls then saves it
        ' under GirocontiAContoEco.
        NomeFile = NomeFolderTemp & "\" & "ExpForm.xlsx"
        GetExcel(NomeFile)

        MyXl.Application.Visible = True

        NomeFile = "ExpForm"
        FocusSheet(NomeFile)


        ' Copying through the clipboard replaces whatever the user had on it.
        DataGrid.SelectAll()
        Clipboard.SetDataObject(DataGrid.GetClipboardContent())

        xlSheet.Range("A1").Activate()
        xlSheet.Paste()
        xlSheet.Cells.Select()
        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()

        ' Column A is deleted and the remaining columns shift left.
        xlSheet.Columns("A:A").Select
        MyXl.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToLeft)


        NomeFile = "GirocontiAContoEco"
        SalvaXls(NomeFile)
    End Sub


    ''' <summary>
    ''' Clicks outside the seleziona column, or on its header row, do nothing.
    ''' </summary>
    Private Sub DataGrid1_CellMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGrid1.CellMouseClick

        On Error Resume Next
        If DataGrid1 Is Nothing Then Exit Sub

        If IsNt(DataGrid1.Rows.Count) Then Exit Sub


        Dim NomeCol As String
        NomeCol = DataGrid1.Columns(e.ColumnIndex).Name
        If LCase(NomeCol) = "seleziona" Then
            If e.RowIndex < 0 Then Exit Sub

            Dim Valore As Integer


            ' ControllaCheckCell's result is negated before saving, so 1 becomes -1 and -1 becomes
            ' 1.
            Valore = ControllaCheckCell(DataGrid1, e.ColumnIndex)

            ' The scroll position and current row are kept in PosStart1 and PosDgv1 before the
            ' refresh.
            PosStart1 = Me.DataGrid1.FirstDisplayedScrollingRowIndex
            PosDgv1 = Me.DataGrid1.CurrentRow.Index

            Valore = Valore * -1

            ' The table name ends with NomePc, so each computer's value goes to its own table, and
            ' the row is found by the IdTransazione of the current row.
            sql = "update PartitaDoppiaDiffCambi" & NomePc & " set Seleziona = " & Valore
            sql = sql & vbCrLf & "  where "


            sql = sql & vbCrLf & "  IdTransazione=" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdTransazione").Value


            cn.Execute(sql)

            On Error Resume Next
            ' RidimensionaDCambi runs with errors ignored.
            RidimensionaDCambi()
        End If
    End Sub
End Class
