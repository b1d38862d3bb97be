' Builds the query for a cash reconciliation over a ledger group, exports its rows to Excel, and
' shows grid contents in a print form. The filter values (C_gruppoMastro, C_SedeCompetenza,
' C_SedeAmm, C_Sede, C_Valuta) and the sql field are shared form state set elsewhere.
' RSet_Conciliazione composes the query text from those filters, and Button3_Click passes it to
' the Excel export, writing headers around the rows and the balance typed into SaldoFinale.
' SaldoFinale_KeyPress formats that balance to two decimals on Enter, and PrintDgBotton_Click
' binds one of two grids, chosen by Check13, into PrintDG.
Imports System.Text.RegularExpressions
Partial Class MovimentiFiltri_PdExtra
    Inherits System.Windows.Forms.Form

#Region "Variabili e funzioni"

    ''' <summary>
    ''' Returns, and also leaves in the shared sql field, a query over partitadoppiaExtra for the
    ''' group between DateStart and DateEnd. With SiNo True an opening row may come first. DataIni
    ''' starts at DataCo but drops back to 1 January of DateStart's year when DateStart precedes
    ''' DataCo. So a March DateStart earlier than DataCo sums movements from 1 January of that year
    ''' up to DateStart. If DataIni ends up equal to DateStart, no opening row or UNION is written.
    ''' </summary>
    Private Function RSet_Conciliazione(ByVal SiNo As Boolean, ByVal DateStart As DateTime, ByVal DateEnd As DateTime, ByVal DataCo As DateTime) As String
        sql = ""
        If SiNo Then
            Dim DataIni As DateTime
            DataIni = DataCo
            If DateStart < DataIni Then
                DataIni = DateSerial(Year(DateStart), 1, 1)
            End If

            If Not DataIni = DateStart Then
                ' The opening row mirrors the eight columns of the detail select below, as UNION
                ' ALL needs matching column counts. It carries DateStart as its date, a fixed
                ' description and an unticked Spunta, giving one row per currency description.
                sql = "SELECT  "
                sql = sql & StringaData(DateStart) & " as DataTransazione "
                sql = sql & vbCrLf & ",' '  "
                sql = sql & vbCrLf & ", 'From previous period'"
                sql = sql & vbCrLf & ",'' "
                sql = sql & vbCrLf & ", CAST(0 AS BIT) as Spunta "
                sql = sql & vbCrLf & ", Valute.Descrizione "
                sql = sql & vbCrLf & ", Sum(P.ImportoDepositi) AS Debit"
                sql = sql & vbCrLf & ", Sum(P.ImportoPrelievi) AS Credit"
                sql = sql & vbCrLf & " FROM "
                sql = sql & vbCrLf & " partitadoppiaExtra AS P   "
                sql = sql & vbCrLf & " left JOIN elencosedi ON P.IdSede = elencosedi.IdSede"
                sql = sql & vbCrLf & " INNER JOIN valute ON P.IDValuta = valute.id "
                sql = sql & vbCrLf & " WHERE "
                sql = sql & vbCrLf & " (P.idgruppo=" & C_gruppoMastro & ")"
                sql = sql & vbCrLf & "  and  "
                sql = sql & vbCrLf & " (P.DataTransazione Between " & StringaData(DataIni) & " And " & MaggioreStringaData(DateStart) & ")"
                ' Uses the same optional filters as the detail part, so the carried-forward totals
                ' cover the same scope as the listed movements.
                If Not IsNt(C_SedeCompetenza) Then
                    sql = sql & vbCrLf & "  and  " & "(idsedecompetenza =" & C_SedeCompetenza & ")"
                End If
                If Not IsNt(C_SedeAmm) Then
                    sql = sql & vbCrLf & "  and  " & "(idsedeamm =" & C_SedeAmm & ")"
                End If
                If Not IsNt(C_Sede) Then
                    sql = sql & vbCrLf & "  and  " & "(idsede =" & C_Sede & ")"
                End If
                If Not IsNt(C_Valuta) Then
                    sql = sql & vbCrLf & "  and  " & "(idValuta =" & C_Valuta & ")"
                End If
                sql = sql & vbCrLf & " GROUP BY  Valute.Descrizione  "
                sql = sql & vbCrLf & " union all "
            End If
        End If

        sql = sql & vbCrLf & " SELECT  "
        sql = sql & vbCrLf & "  P.DataTransazione "
        sql = sql & vbCrLf & ",  Cast(P.NumeroTransazione AS Char(8)) +' ' + COALESCE(elencosedi.Città, '') As NumeroTransazione"
        sql = sql & vbCrLf & ",  P.Description "
        sql = sql & vbCrLf & ",  P.Ref_Nr "
        sql = sql & vbCrLf & ",  CAST(P.Spunta AS BIT) as Spunta "
        sql = sql & vbCrLf & ",  Valute.Descrizione "
        sql = sql & vbCrLf & ",  P.ImportoDepositi"
        sql = sql & vbCrLf & ",  P.ImportoPrelievi"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " partitadoppiaExtra AS P   "
        sql = sql & vbCrLf & " left JOIN elencosedi ON P.IdSede = elencosedi.IdSede"
        sql = sql & vbCrLf & " INNER JOIN valute ON P.IDValuta = valute.id "

        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " (P.idgruppo=" & C_gruppoMastro & ")"
        sql = sql & vbCrLf & "  and  "
        sql = sql & vbCrLf & " (P.DataTransazione Between " & StringaData(DateStart) & " And " & StringaData(DateEnd) & ")"
        ' Without the opening balance only unticked movements are listed; both 1 and -1 are tested
        ' because a true flag may be stored either way.
        If Not (SiNo) Then
            sql = sql & vbCrLf & " AND NOT (P.Spunta = 1 or P.spunta = -1)"
        End If
        If Not IsNt(C_SedeCompetenza) Then
            sql = sql & vbCrLf & "  and  " & "(idsedecompetenza =" & C_SedeCompetenza & ")"
        End If
        If Not IsNt(C_SedeAmm) Then
            sql = sql & vbCrLf & "  and  " & "(idsedeamm =" & C_SedeAmm & ")"
        End If
        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & "  and  " & "(idsede =" & C_Sede & ")"
        End If
        If Not IsNt(C_Valuta) Then
            sql = sql & vbCrLf & "  and  " & "(idValuta =" & C_Valuta & ")"
        End If


        ' ORDER BY applies to the whole UNION, so the opening row sorts with movements of its
        ' date; its place among rows on that same date is not fixed by this clause.
        sql = sql & " order by datatransazione"

        Return sql
    End Function


    Private Sub SaldoFinale_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SaldoFinale.KeyPress
        ' Only Enter triggers formatting; every other key passes through unchanged, and a null
        ' character is marked handled.
        Dim [cChar] As Short = Asc(e.KeyChar)
        If [cChar] = 13 Then
            If IsNumeric(SaldoFinale.Text) Then
                Dim V As String = SaldoFinale.Text
                ControllaVirgola(V)
                SaldoFinale.Text = FormatNumber(V, 2)
            Else
                ' Non-numeric text is replaced by 0 rather than rejected.
                SaldoFinale.Text = FormatNumber(0, 2)
            End If
        End If
        e.KeyChar = Chr([cChar])
        If [cChar] = 0 Then e.Handled = True
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Excel
        On Error GoTo ErrExport
        ' The export works from copies of the filter texts in Conto, DataInizio1, DataFine1 and
        ' ValutaEc; a missing account, date or group ends it with no message.
        Conto.Text = DataConti.Text
        DataInizio1.Text = DataInizio.Text
        DataFine1.Text = DataFine.Text
        ValutaEc.Text = DCValute.Text
        SedeEc.Text = ""

        If IsNt(Conto.Text) Then Exit Sub
        If IsNt(DataInizio1.Text) Then Exit Sub
        If IsNt(DataFine1.Text) Then Exit Sub
        If IsNt(C_gruppoMastro) Then Exit Sub

        If Not IsNt(C_SedeCompetenza) Then
            SedeEc.Text = DCSedeComp.Text
        End If

        If Not IsNt(C_SedeAmm) Then
            SedeEc.Text = SedeEc.Text & " " & DCSedeAmm.Text
        End If

        ' A specific site replaces the competence and administrative text built above rather than
        ' appending to it.
        If Not IsNt(C_Sede) Then
            SedeEc.Text = DCSede.Text
        End If

        If Not IsNt(C_Valuta) Then
            ' With a currency filter, ValutaEc holds the site text followed by the currency name.
            ValutaEc.Text = SedeEc.Text & " " & DCValute.Text
        End If

        ' The financial-year date becomes DataCo for RSet_Conciliazione and decides whether an
        ' opening row appears.
        Dim AnnoG As DateTime = F_DataEsercizio()

        Dim D1 As DateTime
        Dim D2 As DateTime


        D1 = CDate(DataInizio1.Text)
        D2 = CDate(DataFine1.Text)

        Dim Sql1 As String
        Dim Nomefile As String

        Dim NomeFileXls As String = NomeFolderTemp & "\ConciliazioneCasse.xlsx"

        GetExcel(NomeFileXls)

        MyXl.Application.Visible = True

        MyXl.Application.Worksheets("Movimenti").select()

        sql = ""

        ' Header cells on Movimenti take the group fields from gruppicoge and the period, and the
        ' query rows then start at A5, below them.
        MyXl.Application.Cells(1, 2).Value = CaricaValore("gruppicoge", "Budgetitem", "Idgruppo", C_gruppoMastro)
        MyXl.Application.Cells(1, 3).Value = CaricaValore("gruppicoge", "Dettagli", "Idgruppo", C_gruppoMastro)
        MyXl.Application.Cells(2, 3).Value = "From " & DataInizio1.Text & " to " & DataFine1.Text

        Sql1 = RSet_Conciliazione(True, D1, D2, AnnoG)


        ExportRsetInXls("A5", Sql1)

        ' After the rows are exported, the Conciliazione sheet receives the account, end date,
        ' currency, site and, at row 10 column 4, the balance typed in SaldoFinale.
        FocusSheet("Conciliazione")


        MyXl.Application.Cells(2, 2).Value = Conto.Text

        MyXl.Application.Cells(4, 2).Value = DataFine1.Text

        MyXl.Application.Cells(4, 2).Value = DataFine1.Text

        MyXl.Application.Cells(5, 2).Value = ValutaEc.Text

        MyXl.Application.Cells(6, 2).Value = SedeEc.Text
        MyXl.Application.Cells(10, 4).Value = SaldoFinale.Text

        MyXl.Application.Visible = False


        Nomefile = "Reconciliation_"

        ' The file name is the prefix plus at most 40 characters of the account text passed
        ' through Controlla_stringa, followed by the currency text when present.
        Nomefile = Nomefile & Controlla_stringa(Mid(Conto.Text, 1, 40))

        If Not IsNt(ValutaEc.Text) Then
            Nomefile = Nomefile & ValutaEc.Text
        End If


        SalvaXls(Nomefile)
        Exit Sub

' Any error raised after On Error lands here and reports Err.Description; SalvaXls is skipped when
' the error comes before it.
ErrExport:
        MsgBox("Export not completed: " & Err.Description)
    End Sub

    Private Sub PrintDgBotton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintDgBotton.Click

        Dim Title As String

        ' Unchecked Check13 prints DataGrid1 under an "Account Balances" title, capped at 65000
        ' rows; checked prints DataGrid2 as a ledger, capped at 80000.
        If Not Check13.CheckState = CheckState.Checked Then

            If DataGrid1 Is Nothing Then
                MsgBox("Error - Datagrid is Nothing")
                Exit Sub
            End If

            If IsNt(StringaExportDataGrid1) Then
                Exit Sub
            End If

            If DataGrid1.RowCount > 65000 Then
                MsgBox("Rows exceed max allowed by excel, please apply some filters")
                Exit Sub
            End If

            ' Today's date goes into the title; the date range follows only when a start date is
            ' entered.
            Title = "Account Balances" & " - " & Today & vbCrLf

            If Not IsNt(DataInizio.Text) Then
                Title = Title & " Between " & DataInizio.Text & " And " & DataFine.Text
            End If

            PrintDG.Show()
            PrintDG.Titolo.Text = Title
            PrintDG.DGridPrint.InitializeLifetimeService()
            PrintDG.DGridPrint.ReadOnly = False


            ' The print grid binds to the same data source object as DataGrid1. Fonts are then set
            ' column by column, and that step is skipped when the source is Nothing.
            PrintDG.DGridPrint.DataSource = DataGrid1.DataSource

            If Not PrintDG.DGridPrint.DataSource Is Nothing Then


                For Each dv As DataGridViewColumn In PrintDG.DGridPrint.Columns

                    dv.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)

                Next
            End If
            PrintDG.DGridPrint.AutoResizeColumns()
            PrintDG.DGridPrint.AutoResizeRows()
        Else

            ' For the ledger, an empty export string or a missing grid exits without a message,
            ' unlike the balances branch.
            If IsNt(StringaExportDataGrid2) Then
                Exit Sub
            End If

            If DataGrid2 Is Nothing Then
                Exit Sub
            End If

            If DataGrid2.RowCount > 80000 Then
                MsgBox("Rows exceed max allowed by excel, please apply some filters")
                Exit Sub
            End If

            Title = "Ledger of Account " & " - " & Today & vbCrLf

            If Not IsNt(DataInizio.Text) Then
                Title = Title & " Between " & DataInizio.Text & " And " & DataFine.Text
            End If

            PrintDG.Show()
            PrintDG.Titolo.Text = Title
            PrintDG.DGridPrint.InitializeLifetimeService()
            PrintDG.DGridPrint.ReadOnly = False

            PrintDG.DGridPrint.DataSource = DataGrid2.DataSource

            If Not PrintDG.DGridPrint.DataSource Is Nothing Then


                For Each dv As DataGridViewColumn In PrintDG.DGridPrint.Columns

                    dv.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)

                Next
            End If
            PrintDG.DGridPrint.AutoResizeColumns()
            PrintDG.DGridPrint.AutoResizeRows()
        End If

    End Sub

#End Region

End Class
