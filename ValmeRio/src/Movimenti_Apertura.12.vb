' Shows the rows of partitadoppiaApertureCanc that are not on the opening account in an editable
' grid, where the user ticks whole transactions and sees a running total of the ticked
' opening-account amounts. RidimensionaR builds the filtered query from the account, contact and
' project IDs and from the amount and text boxes, binds the result to DataGridR, then restores the
' saved scroll position and selected row. The click and key handlers write the Seleziona flag
' straight to the database and save that position in PosStartr and PosDgvr. They then call
' Calcola_totaliR and RidimensionaR to reload. Button4 checks the selected balance before calling
' RipristinaA and rebuilding the filter combo boxes.
Imports ADODB

Partial Friend Class Movimenti_Apertura
    Inherits System.Windows.Forms.Form

    Private Sub RidimensionaR()
        ' errHandler only covers the statements before the later On Error Resume Next. From that
        ' point on, errors are skipped silently.
        On Error GoTo errHandler

        sql = " SELECT "
        sql = sql & vbCrLf & " P.IDTransazione "
        sql = sql & vbCrLf & " , CAST(CASE WHEN P.Seleziona=1  THEN 1 ELSE 0 END AS BIT) as Seleziona "
        sql = sql & vbCrLf & " , P.NumeroTransazione"
        sql = sql & vbCrLf & " , P.DataTransazione "
        sql = sql & vbCrLf & " , C.Contoreport "
        sql = sql & vbCrLf & " , C.NomeConto "
        sql = sql & vbCrLf & " , cc.nomesocietà as nome"
        sql = sql & vbCrLf & " , Progetti.TitoloBreve as Progetto  "
        sql = sql & vbCrLf & " , EE.Città AS Competenza"
        sql = sql & vbCrLf & " , EEE.Città AS Field"
        sql = sql & vbCrLf & " , P.Badge "
        sql = sql & vbCrLf & " , V.Descrizione As Curr "
        sql = sql & vbCrLf & " , P.ImportoDepositi "
        sql = sql & vbCrLf & " , P.ImportoPrelievi"
        sql = sql & vbCrLf & " , P.EuroDepositi"
        sql = sql & vbCrLf & " , P.Europrelievi "
        sql = sql & vbCrLf & " , P.IdSede "
        sql = sql & vbCrLf & " , P.IdConto "
        sql = sql & vbCrLf & " , P.IdContatto"
        sql = sql & vbCrLf & " , P.idprogettorendiconto"
        sql = sql & vbCrLf & " , P.IdSedeCompetenza "
        sql = sql & vbCrLf & " , P.IdSedeAmm "
        sql = sql & vbCrLf & " , P.IdValuta "
        sql = sql & vbCrLf & " FROM  partitadoppiaApertureCanc AS P "
        sql = sql & vbCrLf & " LEFT JOIN Valute AS V ON P.IdValuta = V.Id"
        sql = sql & vbCrLf & " LEFT JOIN Progetti  ON P.idprogettorendiconto = Progetti.ID "
        sql = sql & vbCrLf & " LEFT JOIN ElencoSedi AS E ON P.IdSede = E.IdSede "
        sql = sql & vbCrLf & " LEFT JOIN ElencoSedi AS EE ON P.IdSedecompetenza = EE.IdSede "
        sql = sql & vbCrLf & " LEFT JOIN ElencoSedi AS EEE ON P.IdSedeAmm = EEE.IdSede "
        sql = sql & vbCrLf & " LEFT JOIN contatti CC  ON cc.IdContatto = P.IdContatto "
        sql = sql & vbCrLf & " LEFT JOIN conti AS C ON P.idconto = C.Idconto"
        sql = sql & vbCrLf & " where "
        ' Lines on the opening account never reach the grid. Their amounts are read only by
        ' Calcola_totaliR, through the flags shared with the other lines of the same transaction.
        sql = sql & vbCrLf & " Not (P.idconto = " & Id_contoApertura() & ")"

        ' The base query already contains "where", so in this method every filter that is set is
        ' joined with " And ". The jump to L0 would run only if that text were missing.
        If IsNt(C_ContoR) = False Then
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo L0
            End If
            sql = sql & vbCrLf & " And "

L0:
            sql = sql & vbCrLf & " P.idconto = " & C_ContoR
        End If
        If IsNt(C_ContattoR) = False Then
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo L1
            End If
            sql = sql & vbCrLf & " And "
L1:
            sql = sql & vbCrLf & " P.idcontatto = " & C_ContattoR
        End If
        If IsNt(C_progettoR) = False Then
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo L2
            End If
            sql = sql & vbCrLf & " And "
L2:
            sql = sql & vbCrLf & " (P.idprogettorendiconto = " & C_progettoR & " )"
        End If

        If IsNt(EuroprelieviR.Text) = False Then
            ' Worked example: entering 12.5 gives SVal 1250. That matches rows where any of the
            ' four amount columns times 100 equals 1250, so one box searches local and euro
            ' amounts on both the deposit and the withdrawal side.
            SVal = (CDbl(EuroprelieviR.Text) + 0) * 100
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo L3
            End If
            sql = sql & vbCrLf & " And "
L3:
            sql = sql & vbCrLf & "  (P.eurodepositi *100 = " & SVal & " Or P.Europrelievi  *100 = " & SVal & ""
            sql = sql & vbCrLf & "  Or P.importodepositi  *100 = " & SVal & " Or P.importoprelievi  *100 = " & SVal & ")"
        End If


        If IsNt(Text1R.Text) = False Then
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo L4
            End If
            sql = sql & vbCrLf & " And "
L4:
            ' The typed text goes in as the @Filtro parameter, not as concatenated text. It is
            ' matched as a substring in nine columns.
            sql = sql & vbCrLf & "    (C.ContoReport Like '%' + @Filtro + '%'"
            sql = sql & vbCrLf & "  Or C.NomeConto Like '%' + @Filtro + '%'"
            sql = sql & vbCrLf & "  Or Progetti.titolobreve Like '%' + @Filtro + '%'"
            sql = sql & vbCrLf & "  Or V.descrizione Like '%' + @Filtro + '%'"

            sql = sql & vbCrLf & "  Or cc.badge  like '%' + @Filtro + '%'"
            sql = sql & vbCrLf & "  Or P.badge like '%' + @Filtro + '%'"
            sql = sql & vbCrLf & "  Or cc.nomesocietà like '%' + @Filtro + '%'"
            sql = sql & vbCrLf & "  OR EE.Città like '%' + @Filtro + '%'"
            sql = sql & vbCrLf & "  OR EEE.Città like '%' + @Filtro + '%'"
            sql = sql & vbCrLf & " )"
        End If


        ' The sort keys are account report code, company, project, the two site cities, currency
        ' and badge.
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " C.Contoreport "
        sql = sql & vbCrLf & " , cc.nomesocietà"
        sql = sql & vbCrLf & " , Progetti.TitoloBreve   "
        sql = sql & vbCrLf & " , EE.Città "
        sql = sql & vbCrLf & " , EEE.Città"
        sql = sql & vbCrLf & " , V.Descrizione "
        sql = sql & vbCrLf & " , P.Badge "


        Apri_Cs()
        Elenco = New DataTable
        Command01 = cs.CreateCommand

        Command01.CommandText = sql
        ' The parameter is added even when the text box is empty. In that case the query does not
        ' reference it.
        Command01.Parameters.AddWithValue("@Filtro", Text1R.Text)

        Elenco.Clear()
        ' Elenco is a new table on each call, so earlier rows are dropped before the reader is
        ' loaded.
        Elenco.Load(Command01.ExecuteReader())
        Command01.Dispose()

        With DataGridR
            .InitializeLifetimeService()
            Dim source1 As New BindingSource(Elenco, Nothing)
            .ReadOnly = False
            .DataSource = source1

            Dim dgvc As DataGridViewColumn
            If .DataSource IsNot Nothing Then
                For Each dgvc In .Columns
                    ' Each existing header cell is wrapped in an auto-filter header cell, which
                    ' adds per-column filtering on the bound data.
                    dgvc.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(dgvc.HeaderCell)

                    dgvc.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
                Next
            End If
        End With

        ' The connection can be closed here because the rows are already held in Elenco.
        Cs_close(cs, Command01)

        ' Column indexes follow the order of the select list: 0 IDTransazione, 1 Seleziona, 12 to
        ' 15 the four amounts, and 16 onward the ID columns. Reordering the select list breaks the
        ' styling below.
        With DataGridR


            For i = 0 To 0
                .Columns(i).DefaultCellStyle.BackColor = System.Drawing.Color.LightYellow
            Next

            For i = 1 To 1
                .Columns(i).DefaultCellStyle.BackColor = System.Drawing.Color.White
            Next

            For i = 2 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = System.Drawing.Color.LightYellow
            Next

        End With

        ' Every column except 1 (Seleziona) is made read-only, so the white column is the only one
        ' the user can edit.
        For i = 0 To 0
            DataGridR.Columns(i).ReadOnly = True
        Next

        For i = 2 To DataGridR.Columns.Count - 1
            DataGridR.Columns(i).ReadOnly = True
        Next

        ' This hides the seven ID columns. They stay readable by name, as the click handler does
        ' with IdSede.
        For i = 16 To DataGridR.Columns.Count - 1

            DataGridR.Columns(i).Visible = False
        Next


        DataGridR.Columns(0).Visible = False

        DataGridR.Columns(1).Width = 50
        DataGridR.Columns(2).Width = 80
        DataGridR.Columns(3).Width = 80
        DataGridR.Columns(4).Width = 80


        DataGridR.Columns(5).Width = 250
        DataGridR.Columns(6).Width = 200
        DataGridR.Columns(7).Width = 200

        DataGridR.Columns(8).Width = 110
        DataGridR.Columns(9).Width = 110

        DataGridR.Columns(10).Width = 80
        DataGridR.Columns(11).Width = 70

        For i = 12 To 15
            DataGridR.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGridR.Columns(i).Width = 100
            DataGridR.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        ' Restoring the position fails on an empty grid or on a saved index past the new row
        ' count. Resume Next lets the code still reach the totals.
        On Error Resume Next
        DataGridR.Rows(0).Selected = False
        If IsNt(PosDgvr) = False Then

            ' PosStartr and PosDgvr are saved by the click and key handlers before they reload, so
            ' the user stays at the same place.
            DataGridR.FirstDisplayedScrollingRowIndex = PosStartr
            DataGridR.Rows(DataGridR.FirstDisplayedScrollingRowIndex).Selected = False

            DataGridR.Rows(0).Selected = False
            DataGridR.Rows(PosDgvr).Selected = True

        End If

        Calcola_totaliR()
        Exit Sub
errHandler:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ' The totals are refreshed first so that the check reads the current value.
        Calcola_totaliR()
        Dim Stot As Double

        ' The label text is converted implicitly to Double. Calcola_totaliR always writes a
        ' formatted number there.
        Stot = S_EuroSelR.Text
        ' The code goes on only when IsNt treats the selected balance as empty. Otherwise it shows
        ' S_WrongBalance and changes nothing.
        If IsNt(Stot) = False Then
            MsgBox(S_WrongBalance())
            Exit Sub
        End If

        RipristinaA()
        Calcola_totaliR()

        ' The project list holds projects with rows dated Datac whose transaction (same number and
        ' site) also has a line on the opening account. Grouping removes duplicates.
        sql = "SELECT id, titolobreve from progetti as V "
        sql = sql & vbCrLf & " inner join partitadoppiaApertureCanc as P  ON P.Idprogettorendiconto  = V.Id "
        sql = sql & vbCrLf & " WHERE DataTransazione = " & StringaData(Datac)
        sql = sql & vbCrLf & " AND ( EXISTS"
        sql = sql & vbCrLf & "           (SELECT NumeroTransazione FROM  partitadoppiaApertureCanc AS B "
        sql = sql & vbCrLf & "               WHERE"
        sql = sql & vbCrLf & "              (B.NumeroTransazione = P.NumeroTransazione"
        sql = sql & vbCrLf & "                   and B.idsede = P.idsede)"
        sql = sql & vbCrLf & "              and (b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & "          )))   "
        sql = sql & vbCrLf & " group by id, titolobreve "
        sql = sql & vbCrLf & " order by titolobreve "
        CaricaCB(DCProgettoR, sql, "titolobreve", "id")

        ' The contact list holds contacts with at least one row dated Datac.
        sql = "SELECT  "
        sql = sql & vbCrLf & "C.IdContatto"
        sql = sql & vbCrLf & ", NomeSocietà "
        sql = sql & vbCrLf & " From "
        sql = sql & vbCrLf & " contatti AS C "
        sql = sql & vbCrLf & " INNER JOIN partitadoppiaApertureCanc AS P ON P.IdContatto = C.IdContatto"
        sql = sql & vbCrLf & " WHERE DataTransazione = " & StringaData(Datac)
        sql = sql & vbCrLf & " GROUP BY C.IdContatto , NomeSocietà "
        sql = sql & vbCrLf & " ORDER BY NomeSocietà"
        CaricaCB(DcContattoR, sql, "nomesocietà", "idcontatto")

        ' The account list excludes the opening account. Its text is the name plus the report
        ' code, the same expression CaricaValore uses below to show the current account.
        sql = "SELECT P.IdConto, (C.NomeConto + ' ' + C.ContoReport) AS NomeConto "
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " partitadoppiaApertureCanc AS P "
        sql = sql & vbCrLf & " inner JOIN conti  C ON P.idconto = C.Idconto"
        sql = sql & vbCrLf & "  WHERE NOT (P.idconto = " & Id_contoApertura() & ")"
        sql = sql & vbCrLf & " group by P.IdConto, (C.NomeConto + ' ' + C.ContoReport)"
        sql = sql & vbCrLf & " order by nomeconto"
        CaricaCB(DcContoR, sql, "nomeconto", "idconto")

        ' After reloading, the combos show the current filter IDs again, so the filters used by
        ' RidimensionaR stay visible.
        DCProgettoR.Text = CaricaValore("progetti", "titolobreve", "id", C_progettoR)
        DcContoR.Text = CaricaValore("conti", "Nomeconto + ' ' + contoreport", "idconto", C_ContoR)
        DcContattoR.Text = CaricaValore("Contatti", "NomeSocietà", "idContatto", C_ContattoR)

        RidimensionaR()

        MsgBox("Done")

    End Sub

    Private Sub DataGridR_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles DataGridR.DataError
        Dim ss As String
        ss = e.ToString

        ' Setting ThrowException to False swallows grid data errors, for example a value a bound
        ' column cannot show, instead of raising them.
        e.ThrowException = False
    End Sub

    Private Sub DataGridR_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridR.CellMouseClick
        Dim NomeColonna As String
        Dim valcheck As Integer

        On Error Resume Next
        If DataGridR Is Nothing Then Exit Sub
        ' The handler leaves when IsNt treats the row count as empty.
        If IsNt(DataGridR.Rows.Count) Then Exit Sub

        NomeColonna = DataGridR.Columns(e.ColumnIndex).Name
        If LCase(NomeColonna) <> "seleziona" Then
            Exit Sub
        End If

        ' Whatever ControllaCheckCell returns is written as the new flag, except that a negative
        ' result is stored as 1.
        valcheck = ControllaCheckCell(DataGridR, e.ColumnIndex)
        ' The position is saved so that RidimensionaR can scroll back after the reload.
        PosStartr = DataGridR.FirstDisplayedScrollingRowIndex
        PosDgvr = DataGridR.CurrentRow.Index

        If valcheck < 0 Then
            valcheck = 1
        End If

        sql = "update partitadoppiaApertureCanc set   Seleziona = " & valcheck
        ' The flag is set by transaction number and site, so every line of that transaction gets the same
        ' value, not just the clicked row.
        sql = sql & vbCrLf & " where  NumeroTransazione=" & DataGridR.Rows(DataGridR.CurrentRow.Index).Cells("NumeroTransazione").Value
        sql = sql & vbCrLf & " and  IdSede=" & DataGridR.Rows(DataGridR.CurrentRow.Index).Cells("IdSede").Value
        cn.Execute(sql)

        ' Any -1 anywhere in the table becomes 1. The grid's CAST and Calcola_totaliR both test
        ' Seleziona = 1 exactly, so a -1 would show unticked and not be summed.
        sql = "update partitadoppiaApertureCanc set   Seleziona = 1 where  Seleziona = -1"
        cn.Execute(sql)

        ' Errors during the reload are ignored.
        On Error Resume Next
        Calcola_totaliR()
        RidimensionaR()

    End Sub

    Private Sub DataGridR_KeyUp(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles DataGridR.KeyUp
        On Error GoTo errHandler

        If DataGridR Is Nothing Then Exit Sub
        If IsNt(DataGridR.Rows.Count) Then Exit Sub

        PosStartr = DataGridR.FirstDisplayedScrollingRowIndex
        PosDgvr = DataGridR.CurrentRow.Index

        ' The Oem4 key only shows the help text for the X and Z keys.
        If eventArgs.KeyCode = Keys.Oem4 Then
            MsgBox(S_InfoCtrlX_UnFlagAll() & vbCrLf & S_InfoCtrlZ_FlagtAll() & vbCrLf)
            Exit Sub
        End If

        ' Only KeyCode is tested, so the key triggers with or without Ctrl. It clears the flag on
        ' every row of the table, whatever filters are set.
        If eventArgs.KeyCode = Keys.X Then
            If MsgBox(S_Ask_UnFlagtAll(), vbYesNo + vbQuestion) = vbNo Then Exit Sub
            sql = "update partitadoppiaApertureCanc  set Seleziona=0"
            cn.Execute(sql)
            Calcola_totaliR()
            RidimensionaR()
        End If

        ' Z first clears everything, then flags the rows matching the account, contact and project
        ' filters. The amount and text boxes are ignored here.
        If eventArgs.KeyCode = Keys.Z Then
            If MsgBox(S_Ask_FlagAll(), vbYesNo + vbQuestion) = vbNo Then Exit Sub
            sql = "update partitadoppiaApertureCanc  set Seleziona=0"
            cn.Execute(sql)

            sql = "update partitadoppiaApertureCanc  set Seleziona=1"

            ' Unlike RidimensionaR, this statement starts without "where". The first filter adds "
            ' where " and jumps past " and ", and later filters are joined with " and ". Example:
            ' contact 7 and project 3 give "set Seleziona=1 where idcontatto = 7 and (
            ' idprogettorendiconto = 3 )". With no filter set, every row is flagged.
            If IsNt(C_ContoR) = False Then
                If InStr(1, sql, "where") <> 0 Then
                Else
                    sql = sql & vbCrLf & " where "
                    GoTo L0
                End If
                sql = sql & vbCrLf & " and "
L0:
                sql = sql & vbCrLf & " idconto = " & C_ContoR
            End If

            If IsNt(C_ContattoR) = False Then
                If InStr(1, sql, "where") <> 0 Then
                Else
                    sql = sql & vbCrLf & " where "
                    GoTo L1
                End If
                sql = sql & vbCrLf & " and "
L1:
                sql = sql & vbCrLf & " idcontatto = " & C_ContattoR
            End If

            If IsNt(C_progettoR) = False Then
                If InStr(1, sql, "where") <> 0 Then
                Else
                    sql = sql & vbCrLf & " where "
                    GoTo L2
                End If
                sql = sql & vbCrLf & " and "
L2:
                sql = sql & vbCrLf & " ( idprogettorendiconto = " & C_progettoR & " )"
            End If

            cn.Execute(sql)

            ' This extends the flag to every line of a transaction (same number and site) that has
            ' any flagged line, keeping transactions whole as the click handler does. That
            ' includes the opening-account lines summed by Calcola_totaliR.
            sql = "update partitadoppiaApertureCanc  set Seleziona=1"
            sql = sql & vbCrLf & "where exists "
            sql = sql & vbCrLf & "           (Select NumeroTransazione from partitadoppiaApertureCanc T "
            sql = sql & vbCrLf & "           where numeroTransazione=partitadoppiaApertureCanc.NumeroTransazione "
            sql = sql & vbCrLf & "           and T.IdSede=partitadoppiaApertureCanc.IdSede "
            sql = sql & vbCrLf & "           and seleziona =1)"
            cn.Execute(sql)

            Calcola_totaliR()
            RidimensionaR()
        End If
        Exit Sub
errHandler:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        ' After showing and saving the failing statement, execution carries on with the next one.
        Resume Next

    End Sub


    Private Sub Calcola_totaliR()
        Dim Somma As Double
        Dim rs As ADODB.Recordset
        On Error Resume Next

        ' The label shows zero first. Because of Resume Next, a failed query leaves Somma at 0, so
        ' the label ends as zero too.
        S_EuroSelR.Text = FormatNumber(0, 2)

        ' The sum is deposits minus withdrawals over flagged opening-account lines dated
        ' Id_DataEsercizio. Those lines are hidden from the grid but flagged along with their
        ' transaction. Example: flagged lines of +100 and -100 give 0.
        sql = "select SUM (EuroDepositi-EuroPrelievi)  FROM  partitadoppiaApertureCanc"
        sql = sql & vbCrLf & " where idconto =" & Id_contoApertura()
        sql = sql & vbCrLf & " And DataTransazione  =" & StringaData(Id_DataEsercizio)
        sql = sql & vbCrLf & " And Seleziona =1"

        Somma = 0

        rs = rrcd0
        rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' SUM over no matching rows returns NULL, and that case leaves Somma at 0.
        If rs.EOF = False Then
            If IsDBNull(rs.Fields(0).Value) = False Then
                Somma = rs.Fields(0).Value
            End If
        End If
        rs.Close()
        rs = Nothing

        ' The result is shown with four decimals, against two for the initial zero.
        S_EuroSelR.Text = FormatNumber(Somma, 4)
    End Sub

End Class
