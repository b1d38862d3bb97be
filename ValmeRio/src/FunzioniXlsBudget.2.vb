' Builds an Excel budget report for one project. After the workbook is prepared, it reads the
' per-machine DateReport row with up to twelve interim dates and writes them as paired column
' headers on the BudgetInterimAndExpenses sheet. It then queries the per-machine EstraiBudget
' table and pastes the rows from A3, where each interim contributes a budget column and a spent
' column whose date window starts the day after the previous interim's date. It relies on shared
' module state (rrcd1, cn, NomePc, MyXl, xlSheet, sql, Stringa, N_RigheRset, Id_Valuta), and every
' DateReport field must be read before rrcd1 is closed for the export. Excel's Subtotal then
' groups the pasted rows by their first column.
Imports ADODB
Imports Microsoft.Office.Interop

Partial Module FunzioniXlsBudget
    ''' <summary>
    ''' N_Interim sets how many date header pairs are written, and the code handles up to 12, while
    ''' the query always selects all twelve pairs. DataInizio and DataFine are passed by value, so
    ''' any default filled in below stays local to this call.
    ''' </summary>
    Sub Esporta_Budget_SpeseGestioneReport(ByVal C_progetto As Double, ByVal N_Interim As Integer, ByVal DataInizio As Date, ByVal DataFine As Date, ByVal DateArray() As Date)

        ' Stops before any workbook work when IsNt reports true for the project code.
        If IsNt(C_progetto) Then Exit Sub

        ' Runs before the error handler is armed, so a failure here is not caught by the errore
        ' label.
        PreparaReportBudgetXls(C_progetto, DateArray)

        On Error GoTo errore
        Close_rrcd()
        ' The table name is suffixed with NomePc, so each machine reads its own copy of the report
        ' dates; any previous recordset is closed just before.
        rrcd1.Open("select * from DateReport" & NomePc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' With no DateReport row there are no interim dates, so the recordset is closed and the
        ' sub returns without touching the sheet.
        If rrcd1.EOF Then
            rrcd1.Close()
            Exit Sub
        Else
            ' Project code 10000001 gets a fixed window from the F_DataEsercizio date through 31
            ' December of the following year, so a 2023 start gives an end of 31/12/2024. Other
            ' projects only fill a missing start or end from the project's own dates.
            If C_progetto = 10000001 Then
                DataInizio = F_DataEsercizio()
                DataFine = DateSerial(Year(DataInizio) + 1, 12, 31)
            Else
                If IsNt(DataInizio) Then DataInizio = F_DataMinProgetto(C_progetto)
                If IsNt(DataFine) Then DataFine = F_DataMaxDocProgetto(C_progetto)
            End If
            MyXl.Application.Visible = True
            Dim X, f, i, v_pos As Integer
            Dim s, s1 As String, SaldoPrec1, SaldoFin As Double, D_ini, D_fin, dDataInizio As Date
            Dim aggiunta As String, DataRif As Date
            Dim DataConteggio As Date, DataCat As Date, Saldo As Double, ValoreMese As Double, ValoreMeseP As Double, DataReport As Date
            Dim MesiPrec As Integer, TotPrec As Double, y_1_Row As Integer, CatPrec As String, curr As String, whereD As String
            Dim Tot_MA1 As String, Tot_MA3 As String, TotPrec_MA As String, TotPrec_MA3 As String, FormulaT As String
            Dim Row_pos1 As Integer, Row_pos3 As Integer, RowT As Integer, riga_spesa As Integer
            Dim Media3M As Double, RevFin As Boolean, Fine As Boolean, p As Integer, RangeSommaC As String
            Dim SommaC As String, RangeMassima As String, Matrice() As Integer


            s = "BudgetInterimAndExpenses"
            ' Focuses the target sheet, selects all cells and activates A1 before writing.
            FocusSheet(s)
            MyXl.Application.Cells.Select()
            xlSheet.Range("A1").Activate()
            ' Row 1, column B holds the report's short title.
            MyXl.Application.Cells(1, 2).Value = rrcd1.Fields("TitoloBreve").Value
            DataRif = rrcd1.Fields("DataFine").Value
            ' Headers start at row 2, column 11 (K), which lines up with Budget1, the 11th field
            ' selected by the query below.
            X = 2 : i = 11
            MyXl.Application.Cells(X, i).Select()
            ' Data1 is written once as read and once through CDate, filling K2 and L2, and each
            ' further interim adds two more cells with the same date. For N_Interim = 3 the
            ' headers end at P2: K and L hold Data1, M and N hold Data2, O and P hold Data3.
            MyXl.Application.Cells(X, i).Value = rrcd1.Fields("Data1").Value : i = i + 1
            MyXl.Application.Cells(X, i).Select()
            MyXl.Application.Cells(X, i).Value = CDate(rrcd1.Fields("Data1").Value)
            ' Each block below runs only when N_Interim exceeds its index, so a value above 12
            ' still writes no more than twelve pairs.
            If N_Interim > 1 Then
                i = i + 1
                MyXl.Application.Cells(X, i).Select()
                MyXl.Application.Cells(X, i).Value = CDate(rrcd1.Fields("Data2").Value) : i = i + 1
                MyXl.Application.Cells(X, i).Select()
                MyXl.Application.Cells(X, i).Value = CDate(rrcd1.Fields("Data2").Value)
            End If
            If N_Interim > 2 Then
                i = i + 1
                MyXl.Application.Cells(X, i).Select()
                MyXl.Application.Cells(X, i).Value = CDate(rrcd1.Fields("Data3").Value) : i = i + 1
                MyXl.Application.Cells(X, i).Select()
                MyXl.Application.Cells(X, i).Value = CDate(rrcd1.Fields("Data3").Value)
            End If
            If N_Interim > 3 Then
                i = i + 1
                MyXl.Application.Cells(X, i).Select()
                MyXl.Application.Cells(X, i).Value = CDate(rrcd1.Fields("Data4").Value) : i = i + 1
                MyXl.Application.Cells(X, i).Select()
                MyXl.Application.Cells(X, i).Value = CDate(rrcd1.Fields("Data4").Value)
            End If
            If N_Interim > 4 Then
                i = i + 1
                MyXl.Application.Cells(X, i).Select()
                MyXl.Application.Cells(X, i).Value = CDate(rrcd1.Fields("Data5").Value) : i = i + 1
                MyXl.Application.Cells(X, i).Select()
                MyXl.Application.Cells(X, i).Value = CDate(rrcd1.Fields("Data5").Value)
            End If
            If N_Interim > 5 Then
                i = i + 1
                MyXl.Application.Cells(X, i).Select()
                MyXl.Application.Cells(X, i).Value = CDate(rrcd1.Fields("Data6").Value) : i = i + 1
                MyXl.Application.Cells(X, i).Select()
                MyXl.Application.Cells(X, i).Value = CDate(rrcd1.Fields("Data6").Value)
            End If
            If N_Interim > 6 Then
                i = i + 1
                MyXl.Application.Cells(X, i).Select()
                MyXl.Application.Cells(X, i).Value = CDate(rrcd1.Fields("Data7").Value) : i = i + 1
                MyXl.Application.Cells(X, i).Select()
                MyXl.Application.Cells(X, i).Value = CDate(rrcd1.Fields("Data7").Value)
            End If
            If N_Interim > 7 Then
                i = i + 1
                MyXl.Application.Cells(X, i).Select()
                MyXl.Application.Cells(X, i).Value = CDate(rrcd1.Fields("Data8").Value) : i = i + 1
                MyXl.Application.Cells(X, i).Select()
                MyXl.Application.Cells(X, i).Value = CDate(rrcd1.Fields("Data8").Value)
            End If
            If N_Interim > 8 Then
                i = i + 1
                MyXl.Application.Cells(X, i).Select()
                MyXl.Application.Cells(X, i).Value = CDate(rrcd1.Fields("Data9").Value) : i = i + 1
                MyXl.Application.Cells(X, i).Select()
                MyXl.Application.Cells(X, i).Value = CDate(rrcd1.Fields("Data9").Value)
            End If
            If N_Interim > 9 Then
                i = i + 1
                MyXl.Application.Cells(X, i).Select()
                MyXl.Application.Cells(X, i).Value = CDate(rrcd1.Fields("Data10").Value) : i = i + 1
                MyXl.Application.Cells(X, i).Select()
                MyXl.Application.Cells(X, i).Value = CDate(rrcd1.Fields("Data10").Value)
            End If
            If N_Interim > 10 Then
                i = i + 1
                MyXl.Application.Cells(X, i).Select()
                MyXl.Application.Cells(X, i).Value = CDate(rrcd1.Fields("Data11").Value) : i = i + 1
                MyXl.Application.Cells(X, i).Select()
                MyXl.Application.Cells(X, i).Value = CDate(rrcd1.Fields("Data11").Value)
            End If
            If N_Interim > 11 Then
                i = i + 1
                MyXl.Application.Cells(X, i).Select()
                MyXl.Application.Cells(X, i).Value = CDate(rrcd1.Fields("Data12").Value) : i = i + 1
                MyXl.Application.Cells(X, i).Select()
                MyXl.Application.Cells(X, i).Value = CDate(rrcd1.Fields("Data12").Value)
            End If

            X = 2

Rif:
            On Error GoTo errore
            Dim MesiTot As Integer, EstraiBud As String, ValutaId As Double
            ' X was reset to 2, so this moves it to row 3, where column E receives the currency
            ' description.
            MesiTot = 0 : i = 0 : X = X + 1
            EstraiBud = "EstraiBudget" & NomePc
            ValutaId = Id_Valuta
            MyXl.Application.Cells(X, 5).Value = CaricaValore("valute", "descrizione", "id", ValutaId)
            ' DateSerial rebuilds the start date from its year, month and day, which drops any
            ' time part. This date opens the first interim's spend window.
            D_ini = DateSerial(Year(rrcd1.Fields("DataInizio").Value), Month(rrcd1.Fields("DataInizio").Value), (Day(rrcd1.Fields("DataInizio").Value)))
            curr = CaricaValore("valute", "descrizione", "id", ValutaId)
            sql = "Select "
            ' A dot is appended to every BudgetItem, so the column A labels that Subtotal groups
            ' by all end with it.
            sql = sql & vbCrLf & "BudgetItem +'.' as BudgetItem"
            sql = sql & vbCrLf & ", ContoReport"
            sql = sql & vbCrLf & ", nomeconto"
            ' The currency description is spliced in as a quoted literal, so every exported row
            ' carries it in column D.
            sql = sql & vbCrLf & ", '" & curr & "' as Curr"
            sql = sql & vbCrLf & ", FirstBudgetApproved "
            sql = sql & vbCrLf & ", Revision1 "
            sql = sql & vbCrLf & ", Revision2 "
            sql = sql & vbCrLf & ", Revision3 "
            sql = sql & vbCrLf & ", Revision4 "
            sql = sql & vbCrLf & ", Revision5 "
            sql = sql & vbCrLf & ", Budget1 " 'Budget approved 1° Interim
            ' F_StringaSpeso supplies a select-list fragment for the spend between D_ini and the
            ' interim date. It is placed right after its BudgetN, so each interim fills an
            ' adjacent pair of columns.
            sql = sql & vbCrLf & ", " & F_StringaSpeso(EstraiBud, D_ini, CDate(rrcd1.Fields("Data1").Value))
            ' The next window starts the day after Data1. DateSerial rolls an overflowing day into
            ' the next month, so 31 March + 1 becomes 1 April.
            D_ini = DateSerial(Year(rrcd1.Fields("Data1").Value), Month(rrcd1.Fields("Data1").Value), (Day(rrcd1.Fields("Data1").Value) + 1))

            ' The pattern repeats through Budget12. Budget n lands in column 9 + 2n and its spend
            ' in 10 + 2n, so the last column is 34 (AH).
            sql = sql & vbCrLf & ", Budget2 "
            sql = sql & vbCrLf & ", " & F_StringaSpeso(EstraiBud, D_ini, CDate(rrcd1.Fields("Data2").Value))
            D_ini = DateSerial(Year(rrcd1.Fields("Data2").Value), Month(rrcd1.Fields("Data2").Value), (Day(rrcd1.Fields("Data2").Value) + 1))

            sql = sql & vbCrLf & ", Budget3 "
            sql = sql & vbCrLf & ", " & F_StringaSpeso(EstraiBud, D_ini, CDate(rrcd1.Fields("Data3").Value))
            D_ini = DateSerial(Year(rrcd1.Fields("Data3").Value), Month(rrcd1.Fields("Data3").Value), (Day(rrcd1.Fields("Data3").Value) + 1))

            sql = sql & vbCrLf & ", Budget4 "
            sql = sql & vbCrLf & ", " & F_StringaSpeso(EstraiBud, D_ini, CDate(rrcd1.Fields("Data4").Value))
            D_ini = DateSerial(Year(rrcd1.Fields("Data4").Value), Month(rrcd1.Fields("Data4").Value), (Day(rrcd1.Fields("Data4").Value) + 1))

            sql = sql & vbCrLf & ", Budget5 "
            sql = sql & vbCrLf & ", " & F_StringaSpeso(EstraiBud, D_ini, CDate(rrcd1.Fields("Data5").Value))
            D_ini = DateSerial(Year(rrcd1.Fields("Data5").Value), Month(rrcd1.Fields("Data5").Value), (Day(rrcd1.Fields("Data5").Value) + 1))

            sql = sql & vbCrLf & ", Budget6 "
            sql = sql & vbCrLf & ", " & F_StringaSpeso(EstraiBud, D_ini, CDate(rrcd1.Fields("Data6").Value))
            D_ini = DateSerial(Year(rrcd1.Fields("Data6").Value), Month(rrcd1.Fields("Data6").Value), (Day(rrcd1.Fields("Data6").Value) + 1))

            sql = sql & vbCrLf & ", Budget7 "
            sql = sql & vbCrLf & ", " & F_StringaSpeso(EstraiBud, D_ini, CDate(rrcd1.Fields("Data7").Value))
            D_ini = DateSerial(Year(rrcd1.Fields("Data7").Value), Month(rrcd1.Fields("Data7").Value), (Day(rrcd1.Fields("Data7").Value) + 1))

            sql = sql & vbCrLf & ", Budget8 "
            sql = sql & vbCrLf & ", " & F_StringaSpeso(EstraiBud, D_ini, CDate(rrcd1.Fields("Data8").Value))
            D_ini = DateSerial(Year(rrcd1.Fields("Data8").Value), Month(rrcd1.Fields("Data8").Value), (Day(rrcd1.Fields("Data8").Value) + 1))

            sql = sql & vbCrLf & ", Budget9 "
            sql = sql & vbCrLf & ", " & F_StringaSpeso(EstraiBud, D_ini, CDate(rrcd1.Fields("Data9").Value))
            D_ini = DateSerial(Year(rrcd1.Fields("Data9").Value), Month(rrcd1.Fields("Data9").Value), (Day(rrcd1.Fields("Data9").Value) + 1))

            sql = sql & vbCrLf & ", Budget10 "
            sql = sql & vbCrLf & ", " & F_StringaSpeso(EstraiBud, D_ini, CDate(rrcd1.Fields("Data10").Value))
            D_ini = DateSerial(Year(rrcd1.Fields("Data10").Value), Month(rrcd1.Fields("Data10").Value), (Day(rrcd1.Fields("Data10").Value) + 1))

            sql = sql & vbCrLf & ", Budget11 "
            sql = sql & vbCrLf & ", " & F_StringaSpeso(EstraiBud, D_ini, CDate(rrcd1.Fields("Data11").Value))
            D_ini = DateSerial(Year(rrcd1.Fields("Data11").Value), Month(rrcd1.Fields("Data11").Value), (Day(rrcd1.Fields("Data11").Value) + 1))

            sql = sql & vbCrLf & ", Budget12 "
            ' The last window ends at Data12 and needs no further start date.
            sql = sql & vbCrLf & ", " & F_StringaSpeso(EstraiBud, D_ini, CDate(rrcd1.Fields("Data12").Value))


            sql = sql & vbCrLf & " FROM EstraiBudget" & NomePc
            sql = sql & vbCrLf & " ORDER BY"
            ' Rows come back ordered by ContoReport, and Subtotal groups consecutive rows sharing
            ' a column A value in this order.
            sql = sql & vbCrLf & " ContoReport"
            ' Every DateReport field needed is already in the query text, so the recordset can be
            ' closed before the export.
            rrcd1.Close()

            ' Places the query result starting at A3, under the row 2 date headers. N_RigheRset,
            ' checked next, then serves as the row count.
            ExportRsetInXls("A3", sql)

            ' These are column indexes, counted from column A, that Subtotal sums: E to L, N, P to
            ' R and T to AH. Columns A to D and columns 13 (M), 15 (O) and 19 (S) get no totals.
            Matrice = {5, 6, 7, 8, 9, 10, 11, 12, 14, 16, 17, 18, 20, 21, 22, 23, 24, 25, 26, 27, 28, 29, 30, 31, 32, 33, 34}
            ' When IsNt reports true for the row count, nothing is subtotalled and the routine
            ' goes on to hide Excel.
            If IsNt(N_RigheRset) Then
                'si e' verificato un errore successivo - nn posso fare nulla se nn uscire
            Else
                ' Addition binds tighter than &, so a row count of 20 gives "A2:AH23". The range
                ' starts at the row 2 date headers.
                Stringa = "A2:AH" & N_RigheRset + 3
                MyXl.Application.Visible = True
                MyXl.Application.Cells(2, 1).select()
                MyXl.Application.Range(Stringa).Select()
                ' Subtotal takes the first selected row as headings and groups by column 1. It
                ' replaces any existing subtotals, adds no page breaks and writes each sum below
                ' its group.
                MyXl.Application.Selection.Subtotal(GroupBy:=1, Function:=Excel.XlConsolidationFunction.xlSum, TotalList:=Matrice, Replace:=True, PageBreaks:=False, _
                    SummaryBelowData:=True)
            End If
            ' Hides Excel again once the report is built.
            MyXl.Application.Visible = False
            i = 0
            ' Keeps the normal path from falling into the handler.
            Exit Sub
        End If

errore:
        ' Any error after the handler is armed shows its description. Resume Next then continues
        ' at the statement after the one that failed, so the export carries on with whatever was
        ' already written.
        MsgBox(Err.Description)
        Resume Next

    End Sub


End Module
