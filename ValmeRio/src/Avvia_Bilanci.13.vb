' Builds a project analysis workbook from a database view and shows it while it is being filled.
' The routine opens a workbook from the temp folder and selects sheet Foglio2, then reads a
' grouped query through ADODB. It writes one row per group starting at row 5, from column A to
' column Y, mixing raw values, percentages applied in code and live Excel formulas that refer to
' other columns of the same row. It then adds a grand-total row below and hands the workbook to
' SalvaXls. The form's close handler only delegates to TreatForms.Back_Form.
Imports Microsoft.Office.Interop.Excel

Partial Class Avvia_Bilanci
    Inherits System.Windows.Forms.Form

    Sub Crea_ExcelAnalisiProgettiVauta()
        Dim Done As Integer
        Dim myRow As Integer
        Dim myFcell As Short
        Dim myCol As Short
        Dim rrc1 As New ADODB.Recordset

        ' The workbook path is NomeFolderTemp joined to the file name. Every later Cells and Range
        ' call works on whatever MyXl and xlSheet point to once GetExcel and FocusSheet have run.
        GetExcel(NomeFolderTemp & "\" & "AnalisiProgetti.xlsx")
        MyXl.Application.Visible = True
        FocusSheet("Foglio2")


        ' Selecting every cell before the With blocks means the font settings below apply to the
        ' whole sheet, not just the used range.
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"

            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = XlUnderlineStyle.xlUnderlineStyleNone
        End With


        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Size = 8

            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = XlUnderlineStyle.xlUnderlineStyleNone
        End With

        ' Data rows start at row 5. The total formulas further down hard-code E5, F5 and so on, so
        ' this start row and those ranges must change together.
        myFcell = 2
        myRow = 5


        myFcell = CShort(myRow)

        ' Sums the money columns and averages the percentage columns. It groups by the descriptive
        ' fields plus idprogetto and id, so each distinct id pair gives one sheet row, sorted by
        ' titolobreve.
        sql = "SELECT     "


        sql = sql & vbCrLf & " Anno,"
        sql = sql & vbCrLf & "  IdStato,"
        sql = sql & vbCrLf & "  TitoloBreve,"
        sql = sql & vbCrLf & "  IdDateStart,"
        sql = sql & vbCrLf & "  IdDateEnd,"
        sql = sql & vbCrLf & "  IdDateProroga,"
        sql = sql & vbCrLf & "  descrizione,"
        sql = sql & vbCrLf & "  SUM(BudgetRealizzato) AS BudgetRealizzato,"
        sql = sql & vbCrLf & "  SUM(ImponibileForfait) AS ImponibileForfait,"
        sql = sql & vbCrLf & "  AVG(percForfait) AS percForfait, "
        sql = sql & vbCrLf & "  AVG(quotaong) AS quotaong, "
        sql = sql & vbCrLf & "  AVG(QuotaTerzi) AS QuotaTerzi, "
        sql = sql & vbCrLf & "  AVG(QuotaVal) AS QuotaVal, "
        sql = sql & vbCrLf & "  idprogetto, "
        sql = sql & vbCrLf & "  id, "
        sql = sql & vbCrLf & "  SUM(Budget) AS Budget,"
        sql = sql & vbCrLf & "  SUM(BudgetValuta) AS BudgetValuta,"
        sql = sql & vbCrLf & "  SUM(FondiInviati) AS FondiInviati,"
        sql = sql & vbCrLf & "  SUM(FondiRicevuti) AS FondiRicevuti,"
        sql = sql & vbCrLf & "  SUM(Introiti) AS Introiti,"
        sql = sql & vbCrLf & "  SUM(PagatoLoco) AS PagatoLoco"
        sql = sql & vbCrLf & " From VEstrazioneSpesoEBudgetTotaleAnno"
        sql = sql & vbCrLf & " GROUP BY Anno,"
        sql = sql & vbCrLf & "  IdStato,"
        sql = sql & vbCrLf & "  TitoloBreve,"
        sql = sql & vbCrLf & "  IdDateStart,"
        sql = sql & vbCrLf & "  IdDateEnd,"
        sql = sql & vbCrLf & "  IdDateProroga,"
        sql = sql & vbCrLf & "  descrizione,"
        sql = sql & vbCrLf & "  idprogetto,"
        sql = sql & vbCrLf & "  id"
        sql = sql & vbCrLf & "  order by titolobreve"


        ' Opened on the shared connection cn with a keyset cursor, so MoveFirst and forward
        ' scrolling below are supported.
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' From here on, a runtime error just moves on to the next statement. A failed field read
        ' or product therefore leaves that single cell as it was, and the rest of the row is still
        ' written.
        On Error Resume Next
        With rrcd1
            .MoveFirst()
            ' Cell D1 takes the year of the first record only, as a sheet header.
            MyXl.Application.Cells(1, 4).Value = .Fields("Anno").Value
            myFcell = CShort(myRow)
            Do While Not .EOF

                myCol = 1
                MyXl.Application.Cells(myFcell, myCol).Value = .Fields("titolobreve").Value
                myCol = CShort(myCol + 1)
                MyXl.Application.Cells(myFcell, myCol).Value = .Fields("IdDateStart").Value
                myCol = CShort(myCol + 1)
                MyXl.Application.Cells(myFcell, myCol).Value = .Fields("IdDateProroga").Value
                myCol = CShort(myCol + 1)
                MyXl.Application.Cells(myFcell, myCol).Value = .Fields("descrizione").Value
                myCol = CShort(myCol + 1)
                MyXl.Application.Cells(myFcell, myCol).Value = .Fields("Budget").Value
                myCol = CShort(myCol + 1)
                MyXl.Application.Cells(myFcell, myCol).Value = .Fields("BudgetValuta").Value
                myCol = CShort(myCol + 1)

                MyXl.Application.Cells(myFcell, myCol).Value = .Fields("BudgetRealizzato").Value
                myCol = CShort(myCol + 1)
                MyXl.Application.Cells(myFcell, myCol).Value = .Fields("ImponibileForfait").Value
                myCol = CShort(myCol + 1)
                MyXl.Application.Cells(myFcell, myCol).Value = .Fields("PercForfait").Value
                myCol = CShort(myCol + 1)
                ' Column J holds the flat-rate amount. For example, ImponibileForfait 2000 with
                ' PercForfait 7 gives 2000*7/100 = 140.
                MyXl.Application.Cells(myFcell, myCol).Value = .Fields("ImponibileForfait").Value * .Fields("PercForfait").Value / 100
                myCol = CShort(myCol + 1)


                MyXl.Application.Cells(myFcell, myCol).Value = .Fields("QuotaTerzi").Value
                myCol = CShort(myCol + 1)
                ' Column L is the third-party share of the realised budget. For example, 10000
                ' with QuotaTerzi 20 gives 2000. Column N below applies QuotaOng the same way.
                MyXl.Application.Cells(myFcell, myCol).Value = .Fields("BudgetRealizzato").Value * .Fields("QuotaTerzi").Value / 100
                myCol = CShort(myCol + 1)
                MyXl.Application.Cells(myFcell, myCol).Value = .Fields("QuotaOng").Value
                myCol = CShort(myCol + 1)
                MyXl.Application.Cells(myFcell, myCol).Value = .Fields("BudgetRealizzato").Value * .Fields("QuotaOng").Value / 100
                myCol = CShort(myCol + 1)

                ' Formulas are written as text with the current row number appended. On row 5,
                ' this gives =E5-G5, which is Budget minus BudgetRealizzato. Column P then
                ' subtracts the imponibile, the flat-rate amount and the third-party share from
                ' Budget.
                MyXl.Application.Cells(myFcell, myCol).Value = "=E" & myFcell & "-G" & myFcell
                myCol = CShort(myCol + 1)
                MyXl.Application.Cells(myFcell, myCol).Value = "=E" & myFcell & "-H" & myFcell & "-J" & myFcell & "-L" & myFcell


                myCol = CShort(myCol + 1)
                MyXl.Application.Cells(myFcell, myCol).Value = .Fields("FondiInviati").Value
                myCol = CShort(myCol + 1)
                MyXl.Application.Cells(myFcell, myCol).Value = .Fields("FondiRicevuti").Value
                myCol = CShort(myCol + 1)
                MyXl.Application.Cells(myFcell, myCol).Value = .Fields("PagatoLoco").Value
                myCol = CShort(myCol + 1)
                ' Column T is FondiRicevuti minus PagatoLoco, and column U is the flat-rate amount
                ' minus the ONG share.
                MyXl.Application.Cells(myFcell, myCol).Value = "=R" & myFcell & "-S" & myFcell
                myCol = CShort(myCol + 1)
                MyXl.Application.Cells(myFcell, myCol).Value = "=J" & myFcell & "-N" & myFcell

                myCol = CShort(myCol + 1)
                MyXl.Application.Cells(myFcell, myCol).Value = .Fields("Introiti").Value
                myCol = CShort(myCol + 1)
                ' Column W is Introiti minus BudgetRealizzato. Columns X and Y then subtract
                ' Introiti from Budget and from the imponibile respectively.
                MyXl.Application.Cells(myFcell, myCol).Value = "=V" & myFcell & "-G" & myFcell
                myCol = CShort(myCol + 1)

                MyXl.Application.Cells(myFcell, myCol).Value = "=E" & myFcell & "-V" & myFcell & "-N" & myFcell & "-L" & myFcell
                myCol = CShort(myCol + 1)
                MyXl.Application.Cells(myFcell, myCol).Value = "=H" & myFcell & "-V" & myFcell

                myFcell = CShort(myFcell + 1)
                .MoveNext()
            Loop
        End With


        ' After the loop, myFcell is one past the last data row. Two increments leave one blank
        ' row before the totals. With three records in rows 5 to 7, totals go on row 10 and sum
        ' rows 5 to 9.
        myFcell = CShort(myFcell + 1)
        myFcell = CShort(myFcell + 1)

        myCol = 1

        MyXl.Application.Cells(myFcell, myCol).Value = "Totale generale"
        myCol = CShort(myCol + 1)
        MyXl.Application.Cells(myFcell, myCol).Value = ""
        myCol = CShort(myCol + 1)
        MyXl.Application.Cells(myFcell, myCol).Value = ""
        myCol = CShort(myCol + 1)
        MyXl.Application.Cells(myFcell, myCol).Value = ""
        myCol = CShort(myCol + 1)
        ' Each total ranges from row 5 to the row above the totals, so it includes the blank
        ' separator row. That row is empty and adds nothing to the sums.
        MyXl.Application.Cells(myFcell, myCol).Value = "=SUM(E5:E" & myFcell - 1 & ")"
        myCol = CShort(myCol + 1)
        MyXl.Application.Cells(myFcell, myCol).Value = "=SUM(F5:F" & myFcell - 1 & ")"
        myCol = CShort(myCol + 1)
        MyXl.Application.Cells(myFcell, myCol).Value = "=SUM(G5:G" & myFcell - 1 & ")"
        myCol = CShort(myCol + 1)
        MyXl.Application.Cells(myFcell, myCol).Value = "=SUM(H5:H" & myFcell - 1 & ")"
        myCol = CShort(myCol + 1)
        MyXl.Application.Cells(myFcell, myCol).Value = "=AVERAGE(I5:I" & myFcell - 1 & ")"
        myCol = CShort(myCol + 1)
        MyXl.Application.Cells(myFcell, myCol).Value = "=SUM(J5:J" & myFcell - 1 & ")"
        myCol = CShort(myCol + 1)
        MyXl.Application.Cells(myFcell, myCol).Value = "=SUM(K5:K" & myFcell - 1 & ")"
        myCol = CShort(myCol + 1)
        MyXl.Application.Cells(myFcell, myCol).Value = "=SUM(L5:L" & myFcell - 1 & ")"
        myCol = CShort(myCol + 1)
        MyXl.Application.Cells(myFcell, myCol).Value = "=SUM(M5:M" & myFcell - 1 & ")"
        myCol = CShort(myCol + 1)
        MyXl.Application.Cells(myFcell, myCol).Value = "=SUM(N5:N" & myFcell - 1 & ")"
        myCol = CShort(myCol + 1)
        MyXl.Application.Cells(myFcell, myCol).Value = "=SUM(O5:O" & myFcell - 1 & ")"
        myCol = CShort(myCol + 1)
        MyXl.Application.Cells(myFcell, myCol).Value = "=SUM(P5:P" & myFcell - 1 & ")"
        myCol = CShort(myCol + 1)
        MyXl.Application.Cells(myFcell, myCol).Value = "=SUM(Q5:Q" & myFcell - 1 & ")"
        myCol = CShort(myCol + 1)
        MyXl.Application.Cells(myFcell, myCol).Value = "=SUM(R5:R" & myFcell - 1 & ")"
        myCol = CShort(myCol + 1)
        MyXl.Application.Cells(myFcell, myCol).Value = "=SUM(S5:S" & myFcell - 1 & ")"
        myCol = CShort(myCol + 1)
        MyXl.Application.Cells(myFcell, myCol).Value = "=SUM(T5:T" & myFcell - 1 & ")"
        myCol = CShort(myCol + 1)
        MyXl.Application.Cells(myFcell, myCol).Value = "=SUM(U5:U" & myFcell - 1 & ")"
        myCol = CShort(myCol + 1)
        MyXl.Application.Cells(myFcell, myCol).Value = "=SUM(V5:V" & myFcell - 1 & ")"
        myCol = CShort(myCol + 1)
        MyXl.Application.Cells(myFcell, myCol).Value = "=SUM(W5:W" & myFcell - 1 & ")"
        myCol = CShort(myCol + 1)
        MyXl.Application.Cells(myFcell, myCol).Value = "=SUM(X5:X" & myFcell - 1 & ")"
        myCol = CShort(myCol + 1)
        MyXl.Application.Cells(myFcell, myCol).Value = "=SUM(Y5:Y" & myFcell - 1 & ")"

        Done = myFcell

        ' The recordset is closed only once every row and total has been written, since the loop
        ' reads from it until EOF.
        rrcd1.Close()


        ' Excel is hidden again before the workbook is passed to SalvaXls under the base name
        ' AnalisiProgetti.
        MyXl.Application.Visible = False



        SalvaXls("AnalisiProgetti")
        ' The method returns here after a normal save.
        Exit Sub
        Resume Next

    End Sub

    ''' <summary>
    ''' Runs whenever this form closes, whatever the reason, and passes control to
    ''' TreatForms.Back_Form.
    ''' </summary>
    Private Sub Avvia_Bilanci_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        TreatForms.Back_Form()
    End Sub

End Class
