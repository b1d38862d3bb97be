' Fills and totals the detail view of allocated movements on a Windows form. RidimensionaDett
' makes DataGridDett the visible grid and builds a SQL query that joins PartitaDoppiaRipartizioni
' to partitadoppia, filtered by the form's controls: origin transaction number, origin sede,
' dates, currency and project. It loads the result through the cs connection into a DataTable,
' formats the grid, calls Calcola_totaliDett, and restores the saved scroll and selection
' position. Calcola_totaliDett applies the same filters to a sum query run through an ADODB
' recordset on cn, and writes the euro and local balances to s_euro and s_locale. Both methods
' build their SQL in the shared sql variable and run under On Error Resume Next, so a failing
' statement is skipped and the rest still runs.
Imports System.Data.SqlClient

Partial Friend Class Movimenti_Ripartizione2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shows the detail grid and its button, hides the control and summary grids with their
    ''' buttons, then reloads DataGridDett from the current filters. If the previous view is to be
    ''' restored, PosDgv1Dett and PosStart1Dett must already hold the row to reselect and the first
    ''' row to scroll to.
    ''' </summary>
    Private Sub RidimensionaDett()
        On Error Resume Next
        DataGridContollo.Visible = False
        Command1.Visible = False

        DataGridDett.Visible = True
        Button2.Visible = True

        DataGridRiassunto.Visible = False
        Button3.Visible = False


        ' Each result row is one allocation row joined to its partitadoppia line. The first
        ' thirteen columns are the ones left visible, and the IDs and computed columns that follow
        ' are hidden further down.
        sql = "  SELECT"
        sql = sql & vbCrLf & "  TOP 100 PERCENT"
        sql = sql & vbCrLf & "  PartitaDoppiaRipartizioni.NumeroTransazioneOrigine,"
        sql = sql & vbCrLf & "  elencosedi_1.Città AS SedeOrigine,"
        sql = sql & vbCrLf & "  progetti.TitoloBreve as Progetto,"
        sql = sql & vbCrLf & "  partitadoppia.NumeroTransazione,"
        sql = sql & vbCrLf & "  elencosedi.Città as Sede,"
        sql = sql & vbCrLf & "  partitadoppia.DataTransazione,"
        sql = sql & vbCrLf & "  conti.NomeConto,"
        sql = sql & vbCrLf & "  valute.Descrizione as Curr,"
        sql = sql & vbCrLf & "  partitadoppia.Description,"
        sql = sql & vbCrLf & "  partitadoppia.ImportoDepositi,"
        sql = sql & vbCrLf & "  partitadoppia.ImportoPrelievi,"
        sql = sql & vbCrLf & "  partitadoppia.EuroDepositi,"
        sql = sql & vbCrLf & "  partitadoppia.EuroPrelievi,"
        sql = sql & vbCrLf & "  PartitaDoppiaRipartizioni.IdSedeOrigine,"
        sql = sql & vbCrLf & "  partitadoppia.IdProgetto,"
        sql = sql & vbCrLf & "  partitadoppia.idprogettorendiconto,"
        sql = sql & vbCrLf & "  PartitaDoppiaRipartizioni.IDAutonumber,"
        sql = sql & vbCrLf & "  partitadoppia.IDTransazione,"
        sql = sql & vbCrLf & "  PartitaDoppiaRipartizioni.IdSede,"
        sql = sql & vbCrLf & "  partitadoppia.IdValuta,"
        sql = sql & vbCrLf & "  partitadoppia.IDContatto,"
        sql = sql & vbCrLf & "  partitadoppia.IDConto,"
        sql = sql & vbCrLf & "  PartitaDoppiaRipartizioni.IdSedeOrigine,"
        sql = sql & vbCrLf & "  PartitaDoppiaRipartizioni.IdSede,"
        sql = sql & vbCrLf & "  partitadoppia.IdValuta,"
        ' ImportoOriginale sums deposits minus withdrawals over every partitadoppia line of the
        ' origin transaction at the origin sede, on accounts of mastro 1 or 4. A deposit of 500
        ' and a withdrawal of 200 give 300, repeated on every allocation row of that origin;
        ' EuroOriginale does the same in euro.
        sql = sql & vbCrLf & "      (SELECT     SUM(Importodepositi - importoprelievi) AS Saldo"
        sql = sql & vbCrLf & "        FROM          partitadoppia P INNER JOIN"
        sql = sql & vbCrLf & "         conti C ON C.idconto = P.idconto"
        sql = sql & vbCrLf & "       WHERE      P.numerotransazione = PartitaDoppiaRipartizioni.numerotransazioneorigine AND P.idsede = PartitaDoppiaRipartizioni.idsedeorigine and "
        sql = sql & vbCrLf & "        (c.idmastro = 1 OR"
        sql = sql & vbCrLf & "        c.idmastro = 4)) AS ImportoOriginale,"
        sql = sql & vbCrLf & "     (SELECT     SUM(eurodepositi - europrelievi) AS Saldo"
        sql = sql & vbCrLf & "       FROM          partitadoppia P INNER JOIN"
        sql = sql & vbCrLf & "        conti C ON C.idconto = P.idconto"
        sql = sql & vbCrLf & "       WHERE      P.numerotransazione = PartitaDoppiaRipartizioni.numerotransazioneorigine AND P.idsede = PartitaDoppiaRipartizioni.idsedeorigine and "
        sql = sql & vbCrLf & "        (c.idmastro = 1 OR"
        sql = sql & vbCrLf & "        c.idmastro = 4)) AS EuroOriginale,"
        sql = sql & vbCrLf & "  E.Città as Competenza"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & "  PartitaDoppiaRipartizioni"
        ' Matching on transaction number and sede together pairs each allocation row only with
        ' lines of its own sede.
        sql = sql & vbCrLf & " INNER JOIN partitadoppia ON PartitaDoppiaRipartizioni.NumeroTransazione = partitadoppia.NumeroTransazione and "
        sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.idsede = partitadoppia.idsede"
        ' These are inner joins, so a line whose sede, reporting project, competence sede,
        ' currency or account has no matching row is left out of the grid.
        sql = sql & vbCrLf & " INNER JOIN elencosedi ON partitadoppia.IdSede = elencosedi.IdSede"
        sql = sql & vbCrLf & " INNER JOIN progetti ON partitadoppia.idprogettorendiconto = progetti.ID"
        sql = sql & vbCrLf & " INNER JOIN elencosedi elencosedi_1 ON PartitaDoppiaRipartizioni.IdSedeOrigine = elencosedi_1.IdSede"
        sql = sql & vbCrLf & " INNER JOIN elencosedi E ON PartitaDoppia.IdSedeCompetenza = E.IdSede"
        sql = sql & vbCrLf & " INNER JOIN valute ON partitadoppia.IdValuta = valute.Id"
        sql = sql & vbCrLf & " INNER JOIN conti ON partitadoppia.IDConto = conti.IdConto"
        sql = sql & vbCrLf & " Where "
        ' Only lines on accounts of mastro 1 or 4 are listed, and every filter below is appended
        ' with "and" after this condition.
        sql = sql & vbCrLf & "  ( ( Conti.IdMastro=4 Or Conti.idMastro = 1))"


        ' Val reads the leading number of the text, so "12ab" filters on 12 and text with no
        ' leading digits filters on 0.
        If Not IsNt(Numerotransazione.Text) Then
            sql = sql & vbCrLf & "  and PartitaDoppiaRipartizioni.NumeroTransazioneOrigine=" & Val(Numerotransazione.Text)
        End If


        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & "  and PartitaDoppiaRipartizioni.idsedeorigine=" & C_Sede
        End If

        ' Both bounds are used only when the start text is a valid date and the end text is not
        ' empty; StringaData formats each one for the between clause.
        If IsDate(DataInizio.Text) And Not IsNt(DataFine.Text) Then
            sql = sql & vbCrLf & " and partitadoppia.DataTransazione between "
            sql = sql & StringaData(CDate(DataInizio.Text))
            sql = sql & vbCrLf & " and "
            sql = sql & StringaData(CDate(DataFine.Text))
        Else
            ' With only an end date, the bound is DataTransazione before the following day, so any
            ' time on the end day still matches; DateSerial rolls day 31 of a 31-day month over to
            ' day 1 of the next month.
            If Not IsNt(DataFine.Text) Then
                Dim W0 As Date = DateSerial(Year(CDate(DataFine.Text)), Month(CDate(DataFine.Text)), Day(CDate(DataFine.Text)))
                Dim D4 As String = DateSerial(Year(CDate(DataFine.Text)), Month(CDate(DataFine.Text)), Day(CDate(DataFine.Text)) + 1)
                ' The base query already contains "Where", so this test finds it and the condition
                ' is joined with "and".
                If InStr(1, sql, "Where") <> 0 Then
                    sql = sql & vbCrLf & " and "
                Else
                    sql = sql & vbCrLf & "  where "
                End If
                sql = sql & vbCrLf & " partitadoppia.DataTransazione < "
                sql = sql & vbCrLf & "  CONVERT(DATETIME, '"
                ' The bound is written as year, month and day numbers with no zero padding, and
                ' SQL Server reads it through CONVERT style 102.
                sql = sql & Year(CDate(D4)) & "-"
                sql = sql & Month(CDate(D4)) & "-"
                sql = sql & Day(CDate(D4)) & "', 102)"

            Else

                ' With only a start date, the bound is DataTransazione after the previous day;
                ' DateSerial turns day 1 into the last day of the previous month.
                If Not IsNt(DataInizio.Text) Then
                    Dim W0 As Date = DateSerial(Year(CDate(DataInizio.Text)), Month(CDate(DataInizio.Text)), Day(CDate(DataInizio.Text)))
                    Dim D4 As String = DateSerial(Year(CDate(DataInizio.Text)), Month(CDate(DataInizio.Text)), Day(CDate(DataInizio.Text)) - 1)
                    If InStr(1, sql, "Where") <> 0 Then
                        sql = sql & vbCrLf & " and "
                    Else
                        sql = sql & vbCrLf & "  where "
                    End If
                    sql = sql & vbCrLf & " partitadoppia.DataTransazione > "
                    sql = sql & vbCrLf & "  CONVERT(DATETIME, '"
                    sql = sql & Year(CDate(D4)) & "-"
                    sql = sql & Month(CDate(D4)) & "-"
                    sql = sql & Day(CDate(D4)) & "', 102)"
                End If
            End If


        End If
        If Not IsNt(C_Valuta) Then
            sql = sql & vbCrLf & " and  partitadoppia.idValuta = " & C_Valuta
        End If

        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and  partitadoppia.idprogettorendiconto = " & C_Progetto
        End If

        sql = sql & vbCrLf & " Order By"
        sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.NumeroTransazioneOrigine,"
        sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.IdSedeOrigine,"
        sql = sql & vbCrLf & " partitadoppia.NumeroTransazione,"
        sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.IdSede,"
        sql = sql & vbCrLf & " partitadoppia.DataTransazione"


        ' Apri_Cs opens the cs connection that the command is created on; Cs_close releases it
        ' after the grid is bound.
        Apri_Cs()

        Elenco = New DataTable

        CommandDett = cs.CreateCommand
        CommandDett.CommandText = sql
        ' The complete filtered query text is kept in StringaExportDataGridDett before it runs.
        StringaExportDataGridDett = CommandDett.CommandText

        Elenco.Clear()
        ' Load reads the whole result into Elenco and creates its columns from the result set,
        ' before the command is disposed.
        Elenco.Load(CommandDett.ExecuteReader())
        CommandDett.Dispose()
        DataGridDett.InitializeLifetimeService()
        Dim ElencoBind = New BindingSource(Elenco, Nothing)


        DataGridDett.ReadOnly = False
        ' The grid binds through a BindingSource over Elenco; each column then gets an auto-filter
        ' header cell wrapping its current header, and a 10.2-pixel font.
        DataGridDett.DataSource = ElencoBind
        If Not DataGridDett.DataSource Is Nothing Then
            For Each column As DataGridViewColumn In DataGridDett.Columns
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If
        DataGridDett.RowTemplate.Height = 19
        Cs_close(cs, CommandDett)

        ' Once binding is done, the grid and every one of its columns end up read-only.
        DataGridDett.ReadOnly = True
        On Error Resume Next
        For i = 0 To DataGridDett.Columns.Count - 1
            DataGridDett.Columns(i).ReadOnly = True
        Next i

        ' Widths follow the select-list order: origin transaction, origin sede, project,
        ' transaction, sede, date, account, currency, description, then the four amounts at 9 to
        ' 12.
        DataGridDett.Columns(0).Width = 100
        DataGridDett.Columns(1).Width = 100
        DataGridDett.Columns(2).Width = 150
        DataGridDett.Columns(3).Width = 100
        DataGridDett.Columns(4).Width = 100
        DataGridDett.Columns(5).Width = 100
        DataGridDett.Columns(6).Width = 330
        DataGridDett.Columns(7).Width = 70
        DataGridDett.Columns(8).Width = 250
        DataGridDett.Columns(9).Width = 120
        DataGridDett.Columns(10).Width = 120
        DataGridDett.Columns(11).Width = 120
        DataGridDett.Columns(12).Width = 120
        DataGridDett.Columns(13).Width = 120

        ' Columns 9 to 12 hold local and euro deposits and withdrawals, shown as Dare and Avere.
        DataGridDett.Columns(9).HeaderText = "Dare in Valuta"
        DataGridDett.Columns(10).HeaderText = "Avere in Valuta"
        DataGridDett.Columns(11).HeaderText = "Dare in €"
        DataGridDett.Columns(12).HeaderText = "Avere in €"


        ' Hides each column from index 13 up to the one before last. That covers the IDs and the
        ' two original-amount subquery columns, and leaves the last column, Competenza, visible.
        For i = 13 To DataGridDett.Columns.Count - 2
            DataGridDett.Columns(i).Visible = False
        Next i

        ' The amount columns take their final width of 100 here, after the earlier 120. They show
        ' two decimals with thousands separators, aligned right.
        For i = 9 To 12
            DataGridDett.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGridDett.Columns(i).Width = 100
            DataGridDett.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        ' Totals are recomputed after the grid is formatted, from the same filter controls.
        TraduciFormDataGrid_movimenti_Ripartizione()
        Calcola_totaliDett()

        On Error Resume Next
        ' When a saved row position exists, the grid scrolls to PosStart1Dett, clears the
        ' selection on the first shown row and on row 0, and selects row PosDgv1Dett. An
        ' out-of-range index is skipped under On Error Resume Next.
        If Not IsNt(PosDgv1Dett) Then
            DataGridDett.FirstDisplayedScrollingRowIndex = PosStart1Dett
            DataGridDett.Rows(DataGridDett.FirstDisplayedScrollingRowIndex).Selected = False
            DataGridDett.Rows(0).Selected = False
            DataGridDett.Rows(PosDgv1Dett).Selected = True
        End If

    End Sub

    ''' <summary>
    ''' Sums local and euro deposits and withdrawals of the filtered allocation lines and shows the
    ''' balances. The filters mirror RidimensionaDett, except that in place of the mastro 1 or 4
    ''' condition only the account C_F_IdContoTransitorio is excluded, so the totals are not limited
    ''' to the accounts the grid lists.
    ''' </summary>
    Private Sub Calcola_totaliDett()
        On Error Resume Next
        ' The totals are reset first, so a query with no rows, or with null sums, shows 0.00.
        Ricevuto_euro = 0
        Pagato_euro = 0
        Ricevuto_locale = 0
        Pagato_locale = 0
        Saldo_euro = 0
        Saldo_locale = 0


        sql = "SELECT"
        sql = sql & vbCrLf & " SUM(partitadoppia.ImportoDepositi) AS ImportoDepositi,"
        sql = sql & vbCrLf & " SUM(partitadoppia.ImportoPrelievi) AS ImportoPrelievi,"
        sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi) AS EuroDepositi,"
        sql = sql & vbCrLf & " SUM(partitadoppia.EuroPrelievi) AS EuroPrelievi"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & "  PartitaDoppiaRipartizioni"
        sql = sql & vbCrLf & " INNER JOIN partitadoppia ON PartitaDoppiaRipartizioni.NumeroTransazione = partitadoppia.NumeroTransazione and "
        sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.idsede = partitadoppia.idsede"
        sql = sql & vbCrLf & " Where "
        sql = sql & vbCrLf & "  (Not (partitadoppia.idconto = " & C_F_IdContoTransitorio & "))"

        If Not IsNt(Numerotransazione.Text) Then
            sql = sql & vbCrLf & "  and PartitaDoppiaRipartizioni.NumeroTransazioneOrigine=" & Val(Numerotransazione.Text)
        End If


        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & "  and PartitaDoppiaRipartizioni.idsedeorigine=" & C_Sede
        End If

        If IsDate(DataInizio.Text) And Not IsNt(DataFine.Text) Then
            sql = sql & vbCrLf & " and partitadoppia.DataTransazione between "
            sql = sql & StringaData(CDate(DataInizio.Text))
            sql = sql & vbCrLf & " and "
            sql = sql & StringaData(CDate(DataFine.Text))
        Else
            If Not IsNt(DataFine.Text) Then
                Dim W0 As Date = DateSerial(Year(CDate(DataFine.Text)), Month(CDate(DataFine.Text)), Day(CDate(DataFine.Text)))
                Dim D4 As String = DateSerial(Year(CDate(DataFine.Text)), Month(CDate(DataFine.Text)), Day(CDate(DataFine.Text)) + 1)
                If InStr(1, sql, "Where") <> 0 Then
                    sql = sql & vbCrLf & " and "
                Else
                    sql = sql & vbCrLf & "  where "
                End If
                sql = sql & vbCrLf & " partitadoppia.DataTransazione < "
                sql = sql & vbCrLf & "  CONVERT(DATETIME, '"
                sql = sql & Year(CDate(D4)) & "-"
                sql = sql & Month(CDate(D4)) & "-"
                sql = sql & Day(CDate(D4)) & "', 102)"

            Else

                If Not IsNt(DataInizio.Text) Then
                    Dim W0 As Date = DateSerial(Year(CDate(DataInizio.Text)), Month(CDate(DataInizio.Text)), Day(CDate(DataInizio.Text)))
                    Dim D4 As String = DateSerial(Year(CDate(DataInizio.Text)), Month(CDate(DataInizio.Text)), Day(CDate(DataInizio.Text)) - 1)
                    If InStr(1, sql, "Where") <> 0 Then
                        sql = sql & vbCrLf & " and "
                    Else
                        sql = sql & vbCrLf & "  where "
                    End If
                    sql = sql & vbCrLf & " partitadoppia.DataTransazione > "
                    sql = sql & vbCrLf & "  CONVERT(DATETIME, '"
                    sql = sql & Year(CDate(D4)) & "-"
                    sql = sql & Month(CDate(D4)) & "-"
                    sql = sql & Day(CDate(D4)) & "', 102)"
                End If
            End If


        End If
        If Not IsNt(C_Valuta) Then
            sql = sql & vbCrLf & " and  partitadoppia.idValuta = " & C_Valuta
        End If

        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " and  partitadoppia.idprogettorendiconto = " & C_Progetto
        End If

        ' The recordset runs on cn, not on the cs connection used for the grid. SUM without GROUP
        ' BY returns one row, with null sums when no line matches.
        With rrcd0
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
            If Not .EOF Then
                ' Deposits are assigned and withdrawals are added; since the totals were reset to
                ' zero above, both give the plain sum.
                If Not IsNt(.Fields("eurodepositi").Value) Then
                    Ricevuto_euro = .Fields("eurodepositi").Value
                End If
                If Not IsNt(.Fields("europrelievi").Value) Then
                    Pagato_euro += .Fields("europrelievi").Value
                End If
                If Not IsNt(.Fields("importodepositi").Value) Then
                    Ricevuto_locale = .Fields("importodepositi").Value
                End If
                If Not IsNt(.Fields("importoprelievi").Value) Then
                    Pagato_locale += .Fields("importoprelievi").Value
                End If
            End If
            .Close()
        End With
        ' The balance is received minus paid: for example, 1,000 deposited and 400 withdrawn give
        ' 600, shown as 600.00 after FormatNumber rounds to two decimals.
        Saldo_euro = Ricevuto_euro - Pagato_euro
        Saldo_locale = Ricevuto_locale - Pagato_locale

        s_euro.Text = FormatNumber(Saldo_euro, 2)
        s_locale.Text = FormatNumber(Saldo_locale, 2)
        Exit Sub
caricaerr:
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Class
