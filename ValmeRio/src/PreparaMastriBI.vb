' Collects a date range, a project and account or contact filters, then fills sheets of the
' Mastri2018.xlsx template with ledger and balance queries and saves the workbook with nested
' Excel subtotals. The date boxes are normalised when focus leaves them, and DataInizio0 is kept
' at 1 January of DataInizio1's year. The export buttons start disabled and are enabled once a
' date or combo entry is confirmed. Each export handler follows the same order: set the shared
' Raggruppa flags, often store the dates through Carica_Date_Bilancio, open the template and pick
' a sheet, write a caption header, export the query from A5, add subtotals, then call Salva.
' Choices such as Id_Progetto, ContoInizio/ContoFine and the grouping flags are kept in shared
' variables rather than passed to the query calls, and Azzera clears most of them after some
' exports.
Partial Friend Class PreparaMastriBI
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Scratch pair for FormatData: a date box's text is copied into Valore_Data, formatted, and
    ''' then copied back into the same box.
    ''' </summary>
    Dim Valore_Data As String
    Dim Risultato_Data As Boolean
    Dim TblOutput As String
    Dim tblinput1 As String
    ''' <summary>
    ''' Holds the most recent combo-loading query. Several handlers rebuild it, so its content only
    ''' matters up to the CaricaCB call that follows its construction.
    ''' </summary>
    Dim TblInput As String
    Dim TblInput3 As String
    Dim Risposta As String
    Dim stDocName As String
    Dim ContoMemoria As Integer
    Dim ContattoMemoria As Integer
    Dim ProgressivoEuro As Decimal
    Dim ProgressivoLocal As Decimal
    Dim Passi As Decimal
    Dim Passo_attuale As Decimal
    ''' <summary>
    ''' DateStart and DateEnd bound the exported period. DataComodo carries the year-start date from
    ''' DataInizio0 as the first argument of every query builder, and it is also used as a scratch
    ''' value when dates are stored or loaded.
    ''' </summary>
    Dim DateStart, DateEnd, DataComodo As Date
    Dim NomeFile As String

    ''' <summary>
    ''' Stores the three form dates in the single-row DateBilancio table, creating the table the
    ''' first time. It also pulls the stored start back into the current year, and the export
    ''' handlers read DataInizio0 again after calling it.
    ''' </summary>
    Private Sub Carica_Date_Bilancio()
        If Not IsDate(DataInizio1.Text) Then
            Risposta = MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
            DataInizio1.Focus()
        Else
            If Not IsDate(DataFine.Text) Then
                Risposta = MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
                DataFine.Focus()
            Else
                ' Errors are ignored from here on, so the CREATE TABLE fails quietly once
                ' DateBilancio exists, and the same statement can run on every export.
                On Error Resume Next
                sql = "create table DateBilancio"
                sql = sql & vbCrLf & " ("
                sql = sql & vbCrLf & " Id decimal(18, 0) NOT NULL IDENTITY (1, 1),"
                sql = sql & vbCrLf & " DataInizio smalldatetime NULL,"
                sql = sql & vbCrLf & " DataIntermedia smalldatetime NULL,"
                sql = sql & vbCrLf & " DataFine smalldatetime NULL"
                sql = sql & vbCrLf & " )"

                Dim CreadateBil As Integer
                EseguiSqlComm(sql)
                TblInput3 = "select * from DateBilancio"
                rrcd20.Open(TblInput3, cn, 3, 3)
                ' The table is treated as one record: an empty table gets a new row, otherwise the
                ' first row is overwritten.
                If rrcd20.EOF Then
                    rrcd20.AddNew()
                Else

                    rrcd20.MoveFirst()
                End If

                DataComodo = DataInizio0.Text
                rrcd20.Fields("Datainizio").Value = DataComodo
                DataComodo = DataInizio1.Text
                rrcd20.Fields("DataIntermedia").Value = DataComodo
                DataComodo = DataFine.Text
                rrcd20.Fields("DataFine").Value = DataComodo

                ' When the start year differs from the intermediate year, the start becomes 1
                ' January of the intermediate year. For example, a start of 15/06/2022 with an
                ' intermediate date of 01/03/2024 is stored as 01/01/2024.
                If Not Year(rrcd20.Fields("Datainizio").Value) = Year(rrcd20.Fields("DataIntermedia").Value) Then
                    rrcd20.Fields("Datainizio").Value = DateSerial(Year(rrcd20.Fields("DataIntermedia").Value), 1, 1)
                End If

                ' The adjusted start is written back to DataInizio0 as a short date, so the
                ' caller's later reads of DataInizio0.Text see the stored value.
                DataInizio0.Text = FormatDateTime(rrcd20.Fields("Datainizio").Value, 2)

                rrcd20.Update()
                Close_rrcd()
            End If
        End If
    End Sub

    ''' <summary>
    ''' All three checkbox handlers recompute both flags from Check2 and Check3 only. Check1's own
    ''' state feeds no flag, and project grouping is set by the export handlers instead.
    ''' </summary>
    Private Sub Check1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.Click
        RaggruppaSede = CBool(Check2.CheckState)
        RaggruppaValuta = CBool(Check3.CheckState)
    End Sub
    Private Sub Check2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check2.Click
        RaggruppaSede = CBool(Check2.CheckState)
        RaggruppaValuta = CBool(Check3.CheckState)
    End Sub
    Private Sub Check3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check3.Click
        RaggruppaSede = CBool(Check2.CheckState)
        RaggruppaValuta = CBool(Check3.CheckState)
    End Sub
    ''' <summary>
    ''' Exports debtor and creditor balances to the saldFornitori sheet, covering the period from
    ''' the year start to DataFine, then clears the filters.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        If IsNothing.IsNt(DataInizio1.Text) Or IsNothing.IsNt(DataFine.Text) Then Exit Sub
        ' verofalso is a shared flag. It is raised here before the dates are stored and lowered
        ' again before the query is built.
        verofalso = True
        If IsNothing.IsNt(DataInizio1.Text) Or IsNothing.IsNt(DataFine.Text) Then Exit Sub
        If IsNothing.IsNt(DataInizio0.Text) Or IsNothing.IsNt(DataFine.Text) Then Exit Sub
        RaggruppaProgetto = True
        RaggruppaSede = CBool(Check2.CheckState)
        RaggruppaValuta = CBool(Check3.CheckState)
        RaggruppaSedeAmm = False

        ' Dates are stored first because Carica_Date_Bilancio may move DataInizio0. All reads of
        ' DataInizio0 below happen after that possible change.
        Carica_Date_Bilancio()
        If Not IsDate(DataInizio1.Text) Or Not IsDate(DataFine.Text) Then Exit Sub
        ' DateSerial rebuilds each date from its year, month and day parts, so only the calendar
        ' day is kept.
        DataComodo = DateSerial(Year(CDate(DataInizio0.Text)), Month(CDate(DataInizio0.Text)), Day(CDate(DataInizio0.Text)))
        DateStart = DateSerial(Year(CDate(DataInizio0.Text)), Month(CDate(DataInizio0.Text)), Day(CDate(DataInizio0.Text)))
        DateEnd = DateSerial(Year(CDate(DataFine.Text)), Month(CDate(DataFine.Text)), Day(CDate(DataFine.Text)))


        ' GetExcel opens the template from the temp folder, and FocusSheet selects the sheet this
        ' export fills. Cells.Select and A1.Activate leave the cursor at the top before writing.
        GetExcel(NomeFolderTemp & "\" & "Mastri2018.xlsx")
        MyXl.Application.Visible = True
        FocusSheet("saldFornitori")
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()

        MyXl.Application.Visible = False
        ' Row 1 holds the period caption. It uses DataInizio0 because this export starts at the
        ' year start.
        MyXl.Application.Cells(1, 1).Value = "Bookkeeping between " & DataInizio0.Text & " And " & DataFine.Text
        MyXl.Application.Cells(1, 1).Font.Bold = True

        ' Each filter caption is written only when its id is set, and its text is looked up with
        ' CaricaValore in the matching table. All exports use the same cells: B2 for project, C2
        ' for branch, E2 for field, A3 for currency.
        If Not IsNothing.IsNt(Id_Progetto) Then
            MyXl.Application.Cells(2, 2).Value = "Project  :" & CaricaValore("Progetti", "Titolobreve", "id", Id_Progetto)
        End If
        If Not IsNothing.IsNt(Id_sede) Then
            MyXl.Application.Cells(2, 3).Value = "Branch  :" & CaricaValore("elencosedi", "città", "idsede", Id_sede)
        End If
        If Not IsNothing.IsNt(Id_SedeAmm) Then
            MyXl.Application.Cells(2, 5).Value = "Field  :" & CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)
        End If
        If Not IsNothing.IsNt(Id_Valuta) Then
            MyXl.Application.Cells(3, 1).Value = "Curr.:" & CaricaValore("Valute", "descrizione", "id", Id_Valuta)
        End If

        verofalso = False

        ' DateStart is also the year start here, not DataInizio1, so the balances cover the whole
        ' year up to DataFine.
        sql = F_StrSaldiDebXls(DataComodo, DateStart, DateEnd, False, 0)
        ExportRsetInXls("A5", sql)


        ' The list runs from row 4 down to row N_RigheRset + 4 in columns A to U. With 10 rows
        ' exported this gives A4:U14, and Excel's Subtotal takes row 4 as the header row.
        Stringa = "A4:U" & N_RigheRset + 4

        MyXl.Application.Visible = True
        MyXl.Application.Cells(2, 1).select()

        ' Subtotals are skipped when IsNt reports the row count as empty. In that case the sheet
        ' is saved with only its header.
        If Not IsNothing.IsNt((N_RigheRset)) Then
            MyXl.Application.Range(Stringa).Select()
            Dim CampiDaSommare = {9, 10, 11, 12, 13, 15, 16, 17}
            ' With Replace:=False, each call nests a new subtotal level inside the previous one:
            ' first breaking on column A, then on C, then on F. Each level's totals are placed
            ' below its group.
            MyXl.Application.Selection.Subtotal(GroupBy:=1, [Function]:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=CampiDaSommare, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
            MyXl.Application.Selection.Subtotal(GroupBy:=3, [Function]:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=CampiDaSommare, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
            ' RaggruppaProgetto was set True at the top of this handler, so in this handler the
            ' third level is always added.
            If RaggruppaProgetto Or RaggruppaSede Or RaggruppaValuta Or RaggruppaSedeAmm Then
                MyXl.Application.Selection.Subtotal(GroupBy:=6, [Function]:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=CampiDaSommare, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
            End If
        End If
        MyXl.Application.Visible = False
        ' Salva names and writes the workbook. Azzera then clears the filter boxes so the next
        ' export starts from defaults.
        Salva()
        Azzera()
    End Sub

    ''' <summary>
    ''' Resets the grouping checkboxes, the branch, the account or contact range and the five filter
    ''' combos, then closes the shared recordset. Id_Progetto, Id_SedeAmm and Id_Valuta are left as
    ''' they are, so the chosen project carries over to the next export.
    ''' </summary>
    Private Sub Azzera()
        Check2.CheckState = 0
        Check3.CheckState = 0
        RaggruppaProgetto = True
        ' These flags are recomputed from the checkboxes just cleared, which leaves both False.
        RaggruppaSede = CBool(Check2.CheckState)
        RaggruppaValuta = CBool(Check3.CheckState)
        Id_sede = 0
        ContoInizio = ""
        ContoFine = ""
        DataCombo1.Text = ""
        DataCombo2.Text = ""
        DataCombo3.Text = ""
        DataCombo5.Text = ""
        DataCombo6.Text = ""
        Close_rrcd()
    End Sub

    ''' <summary>
    ''' Exports debtor and creditor ledger movements to the Mastri sheet for the chosen project and
    ''' date range. The filters are not cleared afterwards.
    ''' </summary>
    Private Sub Command11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command11.Click
        ' A project must be chosen. Without Id_Progetto the handler returns before touching Excel.
        If IsNothing.IsNt(DataInizio1.Text) Or IsNothing.IsNt(DataFine.Text) Or IsNothing.IsNt(Id_Progetto) Then Exit Sub

        If IsNothing.IsNt(DataInizio1.Text) Or IsNothing.IsNt(DataFine.Text) Then Exit Sub

        RaggruppaProgetto = True
        RaggruppaSede = CBool(Check2.CheckState)
        RaggruppaValuta = CBool(Check3.CheckState)
        RaggruppaSedeAmm = False

        TblInput = ""
        Carica_Date_Bilancio()
        If Not IsDate(DataInizio1.Text) Or Not IsDate(DataFine.Text) Then Exit Sub
        DataComodo = DateSerial(Year(CDate(DataInizio0.Text)), Month(CDate(DataInizio0.Text)), Day(CDate(DataInizio0.Text)))
        ' The movement list starts at DataInizio1, while DataComodo still holds the year start
        ' from DataInizio0. The query builder therefore receives the year start and the chosen
        ' start as separate arguments.
        DateStart = DateSerial(Year(CDate(DataInizio1.Text)), Month(CDate(DataInizio1.Text)), Day(CDate(DataInizio1.Text)))
        DateEnd = DateSerial(Year(CDate(DataFine.Text)), Month(CDate(DataFine.Text)), Day(CDate(DataFine.Text)))


        Me.Cursor = Cursors.AppStarting
        TblInput = ""

        GetExcel(NomeFolderTemp & "\" & "Mastri2018.xlsx")
        MyXl.Application.Visible = True
        FocusSheet("Mastri")
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        MyXl.Application.Cells(1, 1).Font.Bold = True
        ' The caption uses DataInizio1 here, matching the movement period rather than the year
        ' start.
        MyXl.Application.Cells(1, 1).Value = "Bookkeeping between " & DataInizio1.Text & " And " & DataFine.Text

        If Not IsNothing.IsNt(Id_Progetto) Then
            MyXl.Application.Cells(2, 2).Value = "Project  :" & CaricaValore("Progetti", "Titolobreve", "id", Id_Progetto)

        End If
        If Not IsNothing.IsNt(Id_sede) Then
            MyXl.Application.Cells(2, 3).Value = "Branch  :" & CaricaValore("elencosedi", "città", "idsede", Id_sede)
        End If
        If Not IsNothing.IsNt(Id_SedeAmm) Then
            MyXl.Application.Cells(2, 5).Value = "Field  :" & CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)
        End If
        If Not IsNothing.IsNt(Id_Valuta) Then
            MyXl.Application.Cells(3, 1).Value = "Curr.:" & CaricaValore("Valute", "descrizione", "id", Id_Valuta)
        End If


        sql = F_StrMastriDebXls(DataComodo, DateStart, DateEnd, False, 0)

        ExportRsetInXls("A5", sql)


        ' Columns A to AJ cover 36 columns. With 250 rows exported the range is A4:AJ254.
        Stringa = "A4:AJ" & N_RigheRset + 4

        MyXl.Application.Visible = True
        MyXl.Application.Cells(2, 1).select()
        If Not IsNothing.IsNt((N_RigheRset)) Then
            MyXl.Application.Range(Stringa).Select()

            ' Sums columns O to S and U to W. Column 20 (T) is left out.
            Dim CampiDaSommare = {15, 16, 17, 18, 19, 21, 22, 23}
            ' From here, any Excel error jumps to Errore, which shows the message and resumes at
            ' the next statement. A failing subtotal level therefore does not stop the save.
            On Error GoTo Errore
            ' There are three nested levels, breaking on columns B, D and G.
            MyXl.Application.Selection.Subtotal(GroupBy:=2, [Function]:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=CampiDaSommare, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
            MyXl.Application.Selection.Subtotal(GroupBy:=4, [Function]:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=CampiDaSommare, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
            MyXl.Application.Selection.Subtotal(GroupBy:=7, [Function]:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=CampiDaSommare, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
        End If
        MyXl.Application.Visible = False
        ' Exit Sub keeps the normal path from running into the error handler below.
        Salva()
        Exit Sub
Errore:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Exports balances to the saldFornitori sheet like Command1, but over one more column, with
    ''' one more summed field and different break columns. The filters are cleared at the end.
    ''' </summary>
    Private Sub Command12_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command12.Click
        If IsNothing.IsNt(DataInizio1.Text) Or IsNothing.IsNt(DataFine.Text) Then Exit Sub
        ' Unlike Command1, the shared flag is lowered here before the dates are stored.
        verofalso = False
        If IsNothing.IsNt(DataInizio1.Text) Or IsNothing.IsNt(DataFine.Text) Then Exit Sub
        If IsNothing.IsNt(DataInizio0.Text) Or IsNothing.IsNt(DataFine.Text) Then Exit Sub
        RaggruppaProgetto = True
        RaggruppaSede = CBool(Check2.CheckState)
        RaggruppaValuta = CBool(Check3.CheckState)
        RaggruppaSedeAmm = False

        Carica_Date_Bilancio()
        If Not IsDate(DataInizio1.Text) Or Not IsDate(DataFine.Text) Then Exit Sub

        DataComodo = DateSerial(Year(CDate(DataInizio0.Text)), Month(CDate(DataInizio0.Text)), Day(CDate(DataInizio0.Text)))
        DateStart = DateSerial(Year(CDate(DataInizio0.Text)), Month(CDate(DataInizio0.Text)), Day(CDate(DataInizio0.Text)))
        DateEnd = DateSerial(Year(CDate(DataFine.Text)), Month(CDate(DataFine.Text)), Day(CDate(DataFine.Text)))

        GetExcel(NomeFolderTemp & "\" & "Mastri2018.xlsx")
        MyXl.Application.Visible = True
        FocusSheet("saldFornitori")
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        MyXl.Application.Visible = False
        MyXl.Application.Cells(1, 1).Value = "Bookkeeping between " & DataInizio0.Text & " And " & DataFine.Text
        MyXl.Application.Cells(1, 1).Font.Bold = True

        If Not IsNothing.IsNt(Id_Progetto) Then
            MyXl.Application.Cells(2, 2).Value = "Project  :" & CaricaValore("Progetti", "Titolobreve", "id", Id_Progetto)
        End If
        If Not IsNothing.IsNt(Id_sede) Then
            MyXl.Application.Cells(2, 3).Value = "Branch  :" & CaricaValore("elencosedi", "città", "idsede", Id_sede)
        End If
        If Not IsNothing.IsNt(Id_SedeAmm) Then
            MyXl.Application.Cells(2, 5).Value = "Field  :" & CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)
        End If

        If Not IsNothing.IsNt(Id_Valuta) Then
            MyXl.Application.Cells(3, 1).Value = "Curr.:" & CaricaValore("Valute", "descrizione", "id", Id_Valuta)
        End If

        sql = F_StrSaldiDebXls(DataComodo, DateStart, DateEnd, False, 0)
        ExportRsetInXls("A5", sql)

        ' The range is one column wider than Command1's (A4:V), matching the extra sum column 18
        ' below.
        Stringa = "A4:V" & N_RigheRset + 4

        MyXl.Application.Visible = True
        MyXl.Application.Cells(2, 1).select()
        If Not IsNothing.IsNt((N_RigheRset)) Then
            MyXl.Application.Range(Stringa).Select()
            Dim CampiDaSommare = {9, 10, 11, 12, 13, 15, 16, 17, 18}
            ' The break columns are B, D and G. The third level is again always added because
            ' RaggruppaProgetto was set True above.
            MyXl.Application.Selection.Subtotal(GroupBy:=2, [Function]:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=CampiDaSommare, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
            MyXl.Application.Selection.Subtotal(GroupBy:=4, [Function]:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=CampiDaSommare, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
            If RaggruppaProgetto Or RaggruppaSede Or RaggruppaValuta Or RaggruppaSedeAmm Then
                MyXl.Application.Selection.Subtotal(GroupBy:=7, [Function]:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=CampiDaSommare, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
            End If

        End If

        MyXl.Application.Visible = False
        Salva()
        Azzera()
    End Sub

    ''' <summary>
    ''' Exports budget-item movements for the chosen project to the Mastri sheet, using the query
    ''' from Per_Excel_Conti.
    ''' </summary>
    Private Sub Command24_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command24.Click
        If IsNothing.IsNt(DataInizio1.Text) Or IsNothing.IsNt(DataFine.Text) Or IsNothing.IsNt(Id_Progetto) Then Exit Sub
        RaggruppaProgetto = True
        RaggruppaSede = CBool(Check2.CheckState)
        RaggruppaValuta = CBool(Check3.CheckState)

        ' This handler does not call Carica_Date_Bilancio. The three dates are checked here
        ' instead, nothing is written to DateBilancio, and DataInizio0 is used exactly as shown on
        ' the form.
        If Not IsDate(DataInizio0.Text) Or Not IsDate(DataInizio1.Text) Or Not IsDate(DataFine.Text) Then MsgBox(S_WrongDate()) : Exit Sub
        DataComodo = DateSerial(Year(CDate(DataInizio0.Text)), Month(CDate(DataInizio0.Text)), Day(CDate(DataInizio0.Text)))
        DateStart = DateSerial(Year(CDate(DataInizio1.Text)), Month(CDate(DataInizio1.Text)), Day(CDate(DataInizio1.Text)))
        DateEnd = DateSerial(Year(CDate(DataFine.Text)), Month(CDate(DataFine.Text)), Day(CDate(DataFine.Text)))

        ' The busy cursor is switched back to the default on the very next line, so it is not
        ' shown while Excel works.
        Me.Cursor = Cursors.AppStarting

        Me.Cursor = Cursors.Default
        GetExcel(NomeFolderTemp & "\" & "Mastri2018.xlsx")
        MyXl.Application.Visible = True
        FocusSheet("Mastri")
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        MyXl.Application.Cells(1, 1).Font.Bold = True
        MyXl.Application.Cells(1, 1).Value = "Bookkeeping between " & DataInizio1.Text & " And " & DataFine.Text

        If Not IsNothing.IsNt(Id_Progetto) Then
            MyXl.Application.Cells(2, 2).Value = "Project  :" & CaricaValore("Progetti", "Titolobreve", "id", Id_Progetto)
        End If
        If Not IsNothing.IsNt(Id_sede) Then
            MyXl.Application.Cells(2, 3).Value = "Branch  :" & CaricaValore("elencosedi", "città", "idsede", Id_sede)
        End If
        If Not IsNothing.IsNt(Id_SedeAmm) Then
            MyXl.Application.Cells(2, 5).Value = "Field  :" & CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)
        End If
        If Not IsNothing.IsNt(Id_Valuta) Then
            MyXl.Application.Cells(3, 1).Value = "Curr.:" & CaricaValore("Valute", "descrizione", "id", Id_Valuta)
        End If

        ' The period starts at DataInizio1, with the year start passed separately in DataComodo.
        sql = Per_Excel_Conti.F_StrMastriBI(DataComodo, DateStart, DateEnd, False)
        ExportRsetInXls("A5", sql)

        Stringa = "A4:AJ" & N_RigheRset + 4

        MyXl.Application.Visible = True
        MyXl.Application.Cells(2, 1).select()
        If Not IsNothing.IsNt((N_RigheRset)) Then
            MyXl.Application.Range(Stringa).Select()

            ' Sums columns N to R and T to V. Column 19 (S) is left out.
            Dim CampiDaSommare = {14, 15, 16, 17, 18, 20, 21, 22}
            ' There are two nested levels, breaking on columns 25 (Y) and 26 (Z).
            MyXl.Application.Selection.Subtotal(GroupBy:=25, [Function]:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=CampiDaSommare, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
            MyXl.Application.Selection.Subtotal(GroupBy:=26, [Function]:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=CampiDaSommare, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)

        End If
        MyXl.Application.Visible = False
        ' Azzera is not called, so the filters stay set after this export.
        Salva()
    End Sub


    ''' <summary>
    ''' Exports budget-item balances to the saldiMastri sheet from the year start to DataFine, then
    ''' clears the filters.
    ''' </summary>
    Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
        If IsNothing.IsNt(DataInizio1.Text) Or IsNothing.IsNt(DataFine.Text) Then Exit Sub
        RaggruppaProgetto = True
        RaggruppaSede = CBool(Check2.CheckState)
        RaggruppaValuta = CBool(Check3.CheckState)

        ' All three dates are validated here because Carica_Date_Bilancio is not called. The year
        ' start is therefore not forced into the current year by this handler.
        If Not IsDate(DataInizio0.Text) Or Not IsDate(DataInizio1.Text) Or Not IsDate(DataFine.Text) Then MsgBox(S_WrongDate()) : Exit Sub
        DataComodo = DateSerial(Year(CDate(DataInizio0.Text)), Month(CDate(DataInizio0.Text)), Day(CDate(DataInizio0.Text)))
        DateStart = DateSerial(Year(CDate(DataInizio0.Text)), Month(CDate(DataInizio0.Text)), Day(CDate(DataInizio0.Text)))
        DateEnd = DateSerial(Year(CDate(DataFine.Text)), Month(CDate(DataFine.Text)), Day(CDate(DataFine.Text)))

        Me.Cursor = Cursors.AppStarting
        GetExcel(NomeFolderTemp & "\" & "Mastri2018.xlsx")
        MyXl.Application.Visible = True
        FocusSheet("saldiMastri")
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        MyXl.Application.Visible = False
        MyXl.Application.Cells(1, 1).Value = "Bookkeeping between " & DataInizio0.Text & " And " & DataFine.Text
        MyXl.Application.Cells(1, 1).Font.Bold = True

        If Not IsNothing.IsNt(Id_Progetto) Then
            MyXl.Application.Cells(2, 2).Value = "Project  :" & CaricaValore("Progetti", "Titolobreve", "id", Id_Progetto)
        End If
        If Not IsNothing.IsNt(Id_sede) Then
            MyXl.Application.Cells(2, 3).Value = "Branch  :" & CaricaValore("elencosedi", "città", "idsede", Id_sede)
        End If
        If Not IsNothing.IsNt(Id_SedeAmm) Then
            MyXl.Application.Cells(2, 5).Value = "Field  :" & CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)
        End If
        If Not IsNothing.IsNt(Id_Valuta) Then
            MyXl.Application.Cells(3, 1).Value = "Curr.:" & CaricaValore("Valute", "descrizione", "id", Id_Valuta)
        End If


        ' This is the only export call here that passes True as the last argument.
        sql = Per_Excel_Conti.F_StrSaldiMastriBI(DataComodo, DateStart, DateEnd, True)
        ExportRsetInXls("A5", sql)


        Stringa = "A4:U" & N_RigheRset + 4

        MyXl.Application.Visible = True
        MyXl.Application.Cells(2, 1).select()
        If Not IsNothing.IsNt((N_RigheRset)) Then
            MyXl.Application.Range(Stringa).Select()
            ' The summed columns sit one position to the left of Command1's: H to L and N to P,
            ' with column 13 (M) left out.
            Dim CampiDaSommare = {8, 9, 10, 11, 12, 14, 15, 16}
            ' The break columns are A, C and F, the same as in Command1.
            MyXl.Application.Selection.Subtotal(GroupBy:=1, [Function]:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=CampiDaSommare, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
            MyXl.Application.Selection.Subtotal(GroupBy:=3, [Function]:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=CampiDaSommare, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
            If RaggruppaProgetto Or RaggruppaSede Or RaggruppaValuta Or RaggruppaSedeAmm Then
                MyXl.Application.Selection.Subtotal(GroupBy:=6, [Function]:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=CampiDaSommare, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
            End If
        End If
        MyXl.Application.Visible = False
        Salva()
        Azzera()
        Exit Sub

Errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Picking a start account sets the whole range to that one account, enables the export buttons
    ''' and pre-fills the end box with the same text.
    ''' </summary>
    Private Sub DataCombo1_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo1.SelectionChangeCommitted
        If DataCombo1.SelectedValue Is Nothing Then Exit Sub

        ContoInizio = DataCombo1.Text
        ' The range stays one account wide until DataCombo2 commits a different end.
        ContoFine = ContoInizio
        DataCombo2.Enabled = True
        DataCombo3.Enabled = True
        DataCombo5.Enabled = True
        DataCombo6.Enabled = True

        Command24.Enabled = True
        Command2.Enabled = True
        Command1.Enabled = True
        Command8.Enabled = True
        Command11.Enabled = True
        Command12.Enabled = True
        DataCombo2.Focus()
        ' Setting Text from code does not raise DataCombo2's SelectionChangeCommitted, which is
        ' why ContoFine was assigned directly above.
        DataCombo2.Text = DataCombo1.Text
    End Sub
    ''' <summary>
    ''' Entering the start account box re-enables all filter combos and selects the existing text so
    ''' typing replaces it.
    ''' </summary>
    Private Sub DataCombo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo1.Enter
        DataCombo1.Enabled = True
        DataCombo2.Enabled = True
        DataCombo3.Enabled = True
        DataCombo5.Enabled = True
        DataCombo6.Enabled = True
        With DataCombo1
            .Select(0, Len(.Text))
        End With
    End Sub


    Private Sub DataCombo1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress
        ' Enter (13) or Tab (9) confirms the entry: focus moves to the end account box and the
        ' exports become available.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            On Error Resume Next
            DataCombo2.Focus()
            Command24.Enabled = True
            Command2.Enabled = True
            Command1.Enabled = True
            Command8.Enabled = True
            Command11.Enabled = True
            Command12.Enabled = True

        End If
    End Sub
    ''' <summary>
    ''' Committing an end account widens the range from ContoInizio to this account.
    ''' </summary>
    Private Sub DataCombo2_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo2.SelectionChangeCommitted
        If DataCombo2.SelectedValue Is Nothing Then Exit Sub
        On Error Resume Next
        ContoFine = DataCombo2.Text
        Command24.Enabled = True
        Command2.Enabled = True
        Command1.Enabled = True
        Command8.Enabled = True
        Command11.Enabled = True
        Command12.Enabled = True
    End Sub
    Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            On Error Resume Next
            Command24.Enabled = True
            Command2.Enabled = True
            Command1.Enabled = True
            Command8.Enabled = True
            Command11.Enabled = True
            Command12.Enabled = True
        End If
    End Sub


    ''' <summary>
    ''' Id_Progetto takes the combo's value member, progetti.id. The text is then reset to the
    ''' display title of the selected item.
    ''' </summary>
    Private Sub DataCombo3_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo3.SelectionChangeCommitted
        If DataCombo3.SelectedValue Is Nothing Then Exit Sub
        Id_Progetto = DataCombo3.SelectedValue
        DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)
        Command24.Enabled = True
        Command2.Enabled = True
        Command1.Enabled = True
        Command8.Enabled = True
        Command11.Enabled = True
        Command12.Enabled = True
        ' Moving focus to DataCombo1 raises DataCombo3's Leave handler, which reloads both account
        ' lists for this project.
        DataCombo1.Focus()

    End Sub
    Private Sub DataCombo3_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo3.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            DataCombo1.Focus()
            Command24.Enabled = True
            Command2.Enabled = True
            Command1.Enabled = True
            Command8.Enabled = True
            Command11.Enabled = True
            Command12.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Delete clears the chosen project. F8 reloads the list with open projects whose titles
    ''' contain the typed text. F9 reloads every project. Each key acts only when Shift is not held.
    ''' </summary>
    Private Sub DataCombo3_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo3.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            Id_Progetto = 0
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"

            ' The base query contains no 'where', so this test always takes the Else branch. That
            ' branch appends ' where ' and jumps past the ' and ' line.
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo seconda
            End If
            sql = sql & vbCrLf & " and "
seconda:
            ' The typed text goes through Controlla_Likestringa and is wrapped in %, so the search
            ' matches the text anywhere in the title.
            sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DataCombo3.Text) & "%' "

            ' Projects with chiuso set to 1 are excluded, while NULL counts as open.
            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"

            CaricaCB(DataCombo3, sql, "titolobreve", "id")
            On Error Resume Next
            ' After reloading, the box shows the title of the project already held in Id_Progetto.
            ' Errors from the lookup are ignored.
            DataCombo3.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)
            With DataCombo3
                .Select(0, Len(.Text))
            End With

        End If
        ' This list has no chiuso filter, so closed projects can be chosen through F9.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"

            sql = sql & vbCrLf & "    order by titolobreve"

            CaricaCB(DataCombo3, sql, "titolobreve", "id")
            On Error Resume Next
            DataCombo3.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)
            With DataCombo3
                .Select(0, Len(.Text))
            End With

        End If
    End Sub

    ''' <summary>
    ''' Rebuilds both account lists with only the accounts of the current project that have postings
    ''' in the accounting table. Each account appears once, shown as report code plus name.
    ''' </summary>
    Private Sub DataCombo3_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo3.Leave
        TblInput = "Select "
        TblInput &= " conti.contoreport,"
        TblInput &= " conti.contoreport + N'  ' + conti.nomeconto as Conto,"
        TblInput &= " conti.idprogetto"
        TblInput &= " from " & NomeContabilità & ""
        TblInput &= " inner join conti on conti.idconto = " & NomeContabilità & ".idconto"
        ' Id_Progetto is concatenated as a number. After Delete has set it to 0, the filter
        ' becomes idprogetto=0.
        TblInput &= " where  conti.idprogetto=" & Id_Progetto
        TblInput &= " group by "
        TblInput &= " conti.contoreport,conti.contoreport + N'  ' + conti.nomeconto,"
        TblInput &= " conti.idprogetto"
        TblInput &= " order by conto"
        ' Both combos show Conto and return ContoReport as their value, so the start and end boxes
        ' offer the same entries.
        CaricaCB(DataCombo1, TblInput, "Conto", "ContoReport")
        CaricaCB(DataCombo2, TblInput, "Conto", "ContoReport")
        On Error Resume Next
    End Sub
    ''' <summary>
    ''' Choosing a start contact limits the end list to names that sort at or after it. The range is
    ''' set to that one name, and focus moves to the end box.
    ''' </summary>
    Private Sub DataCombo5_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo5.SelectionChangeCommitted
        If DataCombo5.SelectedValue Is Nothing Then Exit Sub
        ContoInizio = DataCombo5.Text

        TblInput = "Select "
        TblInput &= " Contatti.NomeSocietà as budgetitem,"
        TblInput &= " Contatti.NomeSocietà as Conto"
        TblInput &= " from  contatti"
        ' Single quotes in the name are doubled so that a name such as O'Brien stays inside the
        ' SQL literal.
        TblInput &= " Where Contatti.NomeSocietà >='" & Replace(DataCombo5.Text, "'", "''") & "'"
        TblInput &= " group by "
        TblInput &= " Contatti.NomeSocietà, contatti.NomeSocietà"
        TblInput &= " order by conto"
        CaricaCB(DataCombo6, TblInput, "budgetitem", "Conto")
        DataCombo6.Text = DataCombo5.Text
        ContoFine = ContoInizio
        DataCombo6.Focus()
    End Sub

    ''' <summary>
    ''' Entering the start contact box clears any account or contact range and reloads the full
    ''' contact list. The exports are also enabled.
    ''' </summary>
    Private Sub DataCombo5_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo5.Enter
        ContoInizio = ""
        ContoFine = ""
        TblInput = "Select "
        TblInput &= " Contatti.NomeSocietà as budgetitem,"
        TblInput &= " Contatti.NomeSocietà as Conto"
        TblInput &= " from  contatti"
        TblInput &= " group by "
        TblInput &= " Contatti.NomeSocietà, contatti.NomeSocietà"
        TblInput &= " order by conto"
        CaricaCB(DataCombo5, TblInput, "budgetitem", "Conto")
        On Error Resume Next
        Command24.Enabled = True
        Command2.Enabled = True
        Command1.Enabled = True
        Command8.Enabled = True
        Command11.Enabled = True
        Command12.Enabled = True
        With DataCombo5
            .Select(0, Len(.Text))
        End With

    End Sub
    ''' <summary>
    ''' Enter or Tab moves focus to the end contact box.
    ''' </summary>
    Private Sub DataCombo5_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo5.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            DataCombo6.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Committing an end contact closes the contact range at this name.
    ''' </summary>
    Private Sub DataCombo6_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo6.SelectionChangeCommitted
        If DataCombo6.SelectedValue Is Nothing Then Exit Sub
        On Error Resume Next
        ContoFine = DataCombo6.Text
    End Sub
    ''' <summary>
    ''' Entering the end box resets ContoFine to the start, so leaving it without a new choice keeps
    ''' a one-name range.
    ''' </summary>
    Private Sub DataCombo6_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo6.Enter
        On Error Resume Next
        ContoFine = ContoInizio
        With DataCombo6
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DataCombo6_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo6.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            On Error Resume Next
        End If
    End Sub
    ''' <summary>
    ''' Enter or Tab in the end date box enables every export, combo and checkbox, then moves focus
    ''' to the project box.
    ''' </summary>
    Private Sub Datafine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            Command24.Enabled = True
            Command2.Enabled = True
            Command1.Enabled = True
            Command8.Enabled = True
            Command11.Enabled = True
            Command12.Enabled = True
            DataCombo2.Enabled = True
            DataCombo3.Enabled = True
            DataCombo5.Enabled = True
            DataCombo6.Enabled = True
            DataCombo1.Enabled = True
            Check1.Enabled = True
            Check2.Enabled = True
            Check3.Enabled = True
            DataCombo1.Enabled = True

            DataCombo3.Focus()
        End If
        ' The character is written back as it was read, so typing in the box is not altered.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Selecting all the text on entry lets a new date replace the old one by typing.
    ''' </summary>
    Private Sub DataInizio1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataInizio1.Enter
        With DataInizio1
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' On Enter or Tab, DataInizio0 is set to the year start of the typed date, and focus moves to
    ''' the end date.
    ''' </summary>
    Private Sub DataInizio1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataInizio1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            ' For example, 14/09/2024 sets DataInizio0 to 01/01/2024. An invalid date leaves
            ' DataInizio0 unchanged.
            If IsDate(DataInizio1.Text) Then DataInizio0.Text = DateSerial(Year(CDate(DataInizio1.Text)), 1, 1)

            DataFine.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Normalises both start boxes through FormatData, forces DataInizio0 to 1 January of
    ''' DataInizio1's year, and enables the end date box. Errors, such as text CDate cannot read,
    ''' are skipped.
    ''' </summary>
    Private Sub DataInizio1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataInizio1.Leave
        On Error Resume Next
        Valore_Data = DataInizio0.Text
        FormatData(Valore_Data, Risultato_Data)
        DataInizio0.Text = Valore_Data

        Valore_Data = DataInizio1.Text
        FormatData(Valore_Data, Risultato_Data)
        DataInizio1.Text = Valore_Data
        ' For example, 20/05/2023 in DataInizio1 gives 01/01/2023 in DataInizio0.
        DataInizio0.Text = DateSerial(Year(CDate(DataInizio1.Text)), 1, 1)

        ' DataInizio0 was just set to 1 January of DataInizio1's own year, so the comparison
        ' normally falls through to the Else branch. That branch fills an empty DataInizio1 from
        ' DataInizio0 and enables DataFine.
        If CDate(DataInizio0.Text) > CDate(DataInizio1.Text) Then
            Valore_Data = DataInizio0.Text
            FormatData(Valore_Data, Risultato_Data)
            DataInizio1.Text = Valore_Data

        Else
            If IsNothing.IsNt(DataInizio1.Text) Then DataInizio1.Text = DataInizio0.Text
            DataFine.Enabled = True
        End If
    End Sub
    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Selects the whole end date on entry so that typing replaces it.
    ''' </summary>
    Private Sub DataFine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFine.Enter
        With DataFine
            .Select(0, Len(.Text))
        End With

        DataFine.Focus()

    End Sub

    ''' <summary>
    ''' Tries to normalise an unreadable end date through FormatData, then checks it against
    ''' DataInizio1.
    ''' </summary>
    Private Sub DataFine_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFine.Leave
        If Not IsDate(DataFine.Text) Then
            Valore_Data = DataFine.Text
            FormatData(Valore_Data, Risultato_Data)
            DataFine.Text = Valore_Data

        End If
        ' If either date is empty, nothing is checked or enabled.
        If IsNothing.IsNt(DataFine.Text) Or IsNothing.IsNt(DataInizio1.Text) Then Exit Sub
        ' The end is compared with DataInizio1, not DataInizio0. An end before the chosen start
        ' shows a warning, keeps focus in the box and leaves the buttons as they were.
        If CDate(DataFine.Text) < CDate(DataInizio1.Text) Then
            MsgBox(S_WrongDate())
            DataFine.Focus()
        Else
            Command24.Enabled = True
            Command2.Enabled = True
            Command1.Enabled = True
            Command8.Enabled = True
            Command11.Enabled = True
            Command12.Enabled = True
            DataCombo2.Enabled = True
            DataCombo3.Enabled = True
            DataCombo5.Enabled = True
            DataCombo6.Enabled = True
            DataCombo1.Enabled = True
            Check1.Enabled = True
            Check2.Enabled = True
            Check3.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Translates the captions, disables the exports, clears the branch, field and currency ids,
    ''' and proposes a range from the earliest posting to today. It then loads the account and
    ''' project lists and focuses the start date.
    ''' </summary>
    Private Sub PreparaMastriBI_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormPreparaMastriBI()
        On Error Resume Next
        ' The exports stay disabled until a date or filter entry is confirmed by one of the key,
        ' leave or selection handlers.
        Command24.Enabled = False
        Command2.Enabled = False
        Command1.Enabled = False
        Command8.Enabled = False
        Command11.Enabled = False
        Command12.Enabled = False

        Id_sede = 0
        Id_SedeAmm = 0
        Id_Valuta = 0
        ' Prende la prima data dalla contabilità
        If IsNothing.IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        ' MIN without GROUP BY returns one row even on an empty table, with a NULL value. Errors
        ' from converting that value are passed over by On Error Resume Next.
        TblInput3 = "select min(datatransazione) as iddate from " & NomeContabilità & ""


        rrcd20.Open(TblInput3, cn, 3, 3)
        If rrcd20.EOF Then
            MsgBox(S_NoRcd())
            rrcd20.Close()
        Else
            rrcd20.MoveFirst()
            DataComodo = DateSerial(Year(CDate(rrcd20.Fields("iddate").Value)), Month(CDate(rrcd20.Fields("iddate").Value)), Day(CDate(rrcd20.Fields("iddate").Value)))
            ' Both start boxes get the earliest transaction date, and the end box gets today's
            ' date.
            DataInizio0.Text = DataComodo
            DataInizio1.Text = DataComodo
            DataFine.Text = Today
            rrcd20.Close()
        End If


        On Error Resume Next
        On Error Resume Next
        verofalso = False
        Me.Visible = True

        ' At load time the account lists are not limited to any project. DataCombo3's Leave
        ' narrows them later.
        TblInput = "Select "
        TblInput &= " conti.contoreport,"
        TblInput &= " conti.contoreport + N'  ' + conti.nomeconto as Conto,"
        TblInput &= " conti.idprogetto"
        TblInput &= " from " & NomeContabilità & ""
        TblInput &= " inner join conti on conti.idconto = " & NomeContabilità & ".idconto"
        TblInput &= " group by "
        TblInput &= " conti.contoreport,conti.contoreport + N'  ' + conti.nomeconto,"
        TblInput &= " conti.idprogetto"
        TblInput &= " order by conto"
        CaricaCB(DataCombo1, TblInput, "Conto", "ContoReport")
        CaricaCB(DataCombo2, TblInput, "Conto", "ContoReport")
        On Error Resume Next
        ' Only open projects are offered at first.
        CaricaCB(DataCombo3, "Select id, titolobreve,idsede from progetti  where chiuso=0 or chiuso is null  order by titolobreve", "titolobreve", "id")
        On Error Resume Next

        ' Azzera clears all filter combo texts, including the project box. The next line restores
        ' the title of the project already held in Id_Progetto.
        Azzera()
        DataCombo3.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)

' Nothing jumps to Errore here. These lines run by falling through at the end of every load: they
' focus the start date and tick Check1.
Errore:
        DataInizio1.Enabled = True
        DataInizio1.Enabled = True
        DataInizio1.Focus()

        Check1.CheckState = System.Windows.Forms.CheckState.Checked
        RaggruppaProgetto = True
        Exit Sub
        Resume Errore
    End Sub

    Private Sub PreparaMastriBI_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        On Error Resume Next
        'Riapre tutti i forms non modali (solo visibili)
        TreatForms.Back_Form()
    End Sub

    ''' <summary>
    ''' Called at the end of each export. It hides Excel, saves the workbook under a name built from
    ''' numero and DataFine, and closes the shared recordset.
    ''' </summary>
    Private Sub Salva()

        MyXl.Application.Visible = False
        Dim Titolo As String
        ' Day and month are zero-padded: numero "12" with end date 05/03/2024 gives
        ' "12Mastri05032024".
        Titolo = numero & "Mastri" & Format(Day(CDate(DataFine.Text)), "00") & Format(Month(CDate(DataFine.Text)), "00") & Year(CDate(DataFine.Text))
        ' Because the name depends only on numero and the end date, exports with the same end date
        ' get the same title.
        SalvaXls(Titolo)
        Me.Cursor = Cursors.Default

        Close_rrcd()
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Sets the button and label captions from Id_LinguaClient. Errors, such as a control missing
    ''' from the form, are ignored.
    ''' </summary>
    Private Sub TraduciFormPreparaMastriBI()

        'traduzioni
        On Error Resume Next
        ' EN, ES, PO and FR get their own captions, and any other code gets the Italian ones under
        ' Case Else.
        Select Case Id_LinguaClient
            Case "EN"
                Command1.Text = "Registries balances <> 0"
                Command11.Text = "Debitors/Creditors"
                Command12.Text = "Sales Master Data"
                Command2.Text = "Details Mov. with C/Account"
                Command24.Text = "Movement Details Budget Items"
                Command8.Text = "Balances  Budget Items"
                Frame2.Text = "Group:"
                Label1.Text = "From"
                Label10.Text = "To"
                Label11.Text = "From"
                Label12.Text = "Deb/Creditor"
                Label2.Text = "To"
                Label21.Text = "Print Mov. Budget Items"
                Label3.Text = "Until"
                Label4.Text = "From account"
                Label5.Text = "Branch"
                Label6.Text = "Project competence"
                Label7.Text = "Currency"
                Label8.Text = "Project"
            Case "ES"
                Command1.Text = "Registros saldos <> 0"
                Command11.Text = "Deu/Acreedore"
                Command12.Text = "Datos maestros de Ventas"
                Command2.Text = "Detalles Mov. con C/Cuenta"
                Command24.Text = "Detalles de movimiento Partidas presupuestarias"
                Command8.Text = "Saldos de artículos de presupuesto"
                Frame2.Text = "Grupo:"
                Label1.Text = "Del"
                Label10.Text = "La"
                Label11.Text = "Desde"
                Label12.Text = "Deu/Acreedore"
                Label2.Text = "A"
                Label21.Text = "Imprimir movimiento. Artículos presupuestarios"
                Label3.Text = "A Cuenta"
                Label4.Text = "De la cuenta"
                Label5.Text = "Rama Principal"
                Label6.Text = "Proyectos Competencia"
                Label7.Text = "Moneda"
                Label8.Text = "Proyecto"
            Case "PO"
                Command1.Text = "Registos saldos <> 0"
                Command11.Text = "Cre/Devedores"
                Command12.Text = "Despesas de dados mestre"
                Command2.Text = "Detalhes Mov. com C/Quentas"
                Command24.Text = "Detalhes do movimento, itens do orçamento"
                Command8.Text = "Saldos de itens de orçamento"
                Frame2.Text = "Grupo:"
                Label1.Text = "De"
                Label10.Text = "A"
                Label11.Text = "De"
                Label12.Text = "Cre/Devedores"
                Label2.Text = "A"
                Label21.Text = "Imprimir mov. Itens de orçamento"
                Label3.Text = "A Conta"
                Label4.Text = "A partir da"
                Label5.Text = "Filial Comp."
                Label6.Text = "Projeto Competência"
                Label7.Text = "Moeda"
                Label8.Text = "Projeto"
            Case "FR"
                Command1.Text = "Soldes Registres <> 0"
                Command11.Text = "Déb/Créanciers"
                Command12.Text = "SaMaster Data"
                Command2.Text = "Détails Mov. avec C/Comptes"
                Command24.Text = "Détails du mouvement Postes budgétaires"
                Command8.Text = "Soldes d'articles budgétaires"
                Frame2.Text = "Groupe:"
                Label1.Text = "De"
                Label10.Text = "Un"
                Label11.Text = "De"
                Label12.Text = "Déb/Créanciers"
                Label2.Text = "Un"
                Label21.Text = "Imprimer le film. Postes budgétaires"
                Label3.Text = "UN"
                Label4.Text = "Du compte"
                Label5.Text = "Branche Compétence"
                Label6.Text = "Projet compétence"
                Label7.Text = "Devise"
                Label8.Text = "Projet"
            ' This branch also covers an empty or unknown language code.
            Case Else
                Command1.Text = "Saldi Anagrafiche <> 0"
                Command11.Text = "Anagrafiche"
                Command12.Text = "Saldi Anagrafiche"
                Command2.Text = "Dettagli Mov. con C/Partite"
                Command24.Text = "Dettagli Mov. Budget Items"
                Command8.Text = "Saldi Budget Items"
                Frame2.Text = "Raggruppa :"
                Label1.Text = "Dal"
                Label10.Text = "A"
                Label11.Text = "Da"
                Label12.Text = "Contatti"
                Label2.Text = "Al"
                Label21.Text = "Stampa Mov. Budget Items"
                Label3.Text = "Al conto"
                Label4.Text = "Dal conto"
                Label5.Text = "Sede Competenza"
                Label6.Text = "Progetto competenza"
                Label7.Text = "Valuta"
                Label8.Text = "Progetto"
        End Select


    End Sub

End Class
