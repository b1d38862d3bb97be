' Drives a reporting tab of the budget form and a yearly forecast export to Excel. The print
' button turns the number boxes and cover dates into a range and has
' CreaStampaSerieRegistrazionePdConto prepare the registration series for the current project,
' site and account. It then opens one of two Access reports. The TabPage5 handlers seed the cover
' dates from the main period fields and show the selected account's label. ExportPrevLocal writes
' a header, the forecast rows with nested subtotals and a totals row for one year into the
' workbook held in MyXl, while the methods share state such as Id_Progetto, C_sede, C_conto,
' N_Start and N_End.
Imports Microsoft.Office.Interop

Partial Class Gestione_BudgetReportAndSALExtra
    Inherits System.Windows.Forms.Form

    Private Sub Command1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command1.Click


        ' Nothing is printed without a project, and a missing site becomes 0 so the report builder
        ' always receives a number.
        If IsNt(Id_Progetto) Then Exit Sub
        If IsNt(C_sede) Then C_sede = 0

        ' When an upper bound is given, both bounds are taken as typed: TextBox1 "3" and TextBox2
        ' "9" give N_Start 3 and N_End 9, and an empty TextBox1 gives N_Start 0 through Val.
        If Not IsNt(TextBox2.Text) Then

            N_Start = Val(TextBox1.Text)
            ' Adding 0 converts the text to a number by late-bound conversion, so non-numeric text
            ' raises an error here instead of becoming 0 as Val would.
            N_End = TextBox2.Text + 0

        ElseIf Not IsNt(TextBox1.Text) Then

            ' With only a start number, N_Start is one less than typed and N_End is 0, so "5"
            ' gives 4 and 0; if both boxes are empty, N_Start and N_End keep the values they
            ' already held.
            N_Start = TextBox1.Text + 0 - 1
            N_End = 0
        End If

        ' Always True from this button.
        Dim RegistrazionePrimanota As Boolean = True

        Me.Cursor = Cursors.AppStarting

        Ridimensiona()

        ' An empty cover field leaves its date at the Date default, midnight of 1 January of year
        ' 1; a filled field is converted from text using the current culture.
        Dim DataStart As Date
        Dim DataEnd As Date

        If Not IsNt(DataInCover.Text) Then DataStart = DataInCover.Text

        If Not IsNt(DataFinCover.Text) Then DataEnd = DataFinCover.Text

        ' The account currently held in C_conto is passed along with the dates and number range.
        CreaStampaSerieRegistrazionePdConto(DataStart, DataEnd, N_Start, N_End, RegistrazionePrimanota, C_sede, Id_Progetto, C_conto)

        ' The site flag only picks which of two Access report names is opened; both use the same
        ' database path and mode argument 2.
        If Identificasede.V_vellalor = True Then

            AccessReport(Percorso_db, "dbo_StampaRicevutaTabellaVellalor", 2)
        Else

            AccessReport(Percorso_db, "dbo_StampaRicevutaTabella", 2)

        End If

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Unlike the other TabPage5 handlers, a mouse click overwrites the cover dates whenever
    ''' DataInizio has a value, even if the user had already changed them.
    ''' </summary>
    Private Sub TabPage5_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TabPage5.MouseClick
        If Not IsNt(DataInizio.Text) Then

            DataInCover.Text = DataInizio.Text
            DataFinCover.Text = DataFine.Text
        End If


    End Sub

    ''' <summary>
    ''' Seeds the cover dates only while DataInCover is empty, so dates the user typed survive later
    ''' clicks, then reloads the account label.
    ''' </summary>
    Private Sub TabPage5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage5.Click
        Dim check_RS As Boolean = IsNt(DataInCover.Text)
        If check_RS = True Then


            DataInCover.Text = DataInizio.Text
            DataFinCover.Text = DataFine.Text
        End If

        ' Cleared first so that, with no account selected, the label is blank instead of showing
        ' an earlier account.
        DCBItem.Text = ""

        ' Looks up the conti row whose idconto equals C_conto and shows its name followed by its
        ' report code.
        If Not IsNt(C_conto) Then DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_conto)
    End Sub

    ''' <summary>
    ''' Repeats the Click logic so the tab is prepared whenever it becomes active, not only when it
    ''' is clicked.
    ''' </summary>
    Private Sub TabPage5_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage5.Enter
        Dim check_RS As Boolean = IsNt(DataInCover.Text)
        If check_RS = True Then

            DataInCover.Text = DataInizio.Text
            DataFinCover.Text = DataFine.Text

        End If

        DCBItem.Text = ""

        If Not IsNt(C_conto) Then DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_conto)

    End Sub

    ''' <summary>
    ''' Only seeds empty cover dates; the account label is left as the other handlers set it.
    ''' </summary>
    Private Sub TabPage5_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage5.GotFocus

        Dim check_RS As Boolean = IsNt(DataInCover.Text)

        If check_RS = True Then

            DataInCover.Text = DataInizio.Text
            DataFinCover.Text = DataFine.Text

        End If

    End Sub

    Private Sub ExportPrevLocal(ByVal AnnoPrev As Integer)
        ' With Resume Next, a line that fails is skipped and the next one runs, so a failed cell
        ' write or query leaves the sheet partly filled without any message.
        On Error Resume Next

        MyXl.Application.Cells.Select()

        Dim ColAppoggio As Integer = 1
        Dim RigaAppoggio As Integer = 1
        ' Row 1 column A gets the project's short title in bold 18 point, and column H of row 1
        ' gets the same font.
        MyXl.Application.Cells(RigaAppoggio, ColAppoggio).Value = CaricaValore("progetti", "Titolobreve", "id", Id_Progetto)
        MyXl.Application.Cells(RigaAppoggio, 8).Font.Bold = True
        MyXl.Application.Cells(RigaAppoggio, ColAppoggio).Font.Bold = True
        MyXl.Application.Cells(RigaAppoggio, 8).Font.Size = 18
        MyXl.Application.Cells(RigaAppoggio, ColAppoggio).Font.Bold = True
        MyXl.Application.Cells(RigaAppoggio, ColAppoggio).Font.Size = 18
        ' H4 holds the year, and B3 a period text built from the project's start and extension
        ' dates.
        MyXl.Application.Cells(4, 8).Value = AnnoPrev
        ColAppoggio = 4
        RigaAppoggio = 1

        MyXl.Application.Cells(3, 2).Value = "Budget dal  " & F_DateStart(Id_Progetto) & " al " & F_DateProroga(Id_Progetto)

        ColAppoggio = 7


        RigaAppoggio = 6
        RigaAppoggio = 7


        Dim Tipoexcel As Integer
        ' Its value 1, 2 or 3 later decides how many nested subtotal levels are added; any other
        ' value adds none.
        Tipoexcel = F_ContaTitoli(Id_Progetto)

        ' One row per forecast line of the year; the title codes T1, T1.T2 and BudgetItem are
        ' selected first, matching the grouping columns 1 to 3 used by the subtotals, followed by
        ' account, place, contributor, currency and the budget, previous, monthly and Spese
        ' amounts.
        sql = "SELECT "
        sql += vbCrLf & "  CT.T1 "
        sql += vbCrLf & " , CT.T1 +'.'+CT.T2 As T2 "
        sql += vbCrLf & " , CT.BudgetItem "
        sql += vbCrLf & " , conti.ContoReport"
        sql += vbCrLf & " , conti.NomeConto"
        sql += vbCrLf & " , PrevisionaleAnno.DescrizioneAttività AS Attività"
        sql += vbCrLf & " , elencosedi.Città AS Dove"
        sql += vbCrLf & " , tipocontributo.TipoContributo AS Chi"
        sql += vbCrLf & " , valute.Descrizione AS Curr"
        sql += vbCrLf & " , PrevisionaleAnno.Tasso"
        sql += vbCrLf & " , conti.UnMisura "
        sql += vbCrLf & " , conti.Quant "
        sql += vbCrLf & " , conti.Price"
        sql += vbCrLf & " , C.ContoReport "

        sql += vbCrLf & " , PrevisionaleAnno.Budget "
        sql += vbCrLf & " , PrevisionaleAnno.Precedente"
        sql += vbCrLf & " , PrevisionaleAnno.SpeseP"

        sql += vbCrLf & " , PrevisionaleAnno.Mese1"
        sql += vbCrLf & " , PrevisionaleAnno.Spese1"
        sql += vbCrLf & " , PrevisionaleAnno.Mese2"
        sql += vbCrLf & " , PrevisionaleAnno.Spese2"
        sql += vbCrLf & " , PrevisionaleAnno.Mese3"
        sql += vbCrLf & " , PrevisionaleAnno.Spese3"
        sql += vbCrLf & " , PrevisionaleAnno.Mese4"
        sql += vbCrLf & " , PrevisionaleAnno.Spese4"
        sql += vbCrLf & " , PrevisionaleAnno.Mese5"
        sql += vbCrLf & " , PrevisionaleAnno.Spese5"
        sql += vbCrLf & " , PrevisionaleAnno.Mese6"
        sql += vbCrLf & " , PrevisionaleAnno.Spese6"
        sql += vbCrLf & " , PrevisionaleAnno.Mese7"
        sql += vbCrLf & " , PrevisionaleAnno.Spese7"
        sql += vbCrLf & " , PrevisionaleAnno.Mese8"
        sql += vbCrLf & " , PrevisionaleAnno.Spese8"
        sql += vbCrLf & " , PrevisionaleAnno.Mese9"
        sql += vbCrLf & " , PrevisionaleAnno.Spese9"
        sql += vbCrLf & " , PrevisionaleAnno.Mese10"
        sql += vbCrLf & " , PrevisionaleAnno.Spese10"
        sql += vbCrLf & " , PrevisionaleAnno.Mese11"
        sql += vbCrLf & " , PrevisionaleAnno.Spese11"
        sql += vbCrLf & " , PrevisionaleAnno.Mese12"
        sql += vbCrLf & " , PrevisionaleAnno.Spese12"
        sql += vbCrLf & " FROM  conti "
        sql += vbCrLf & " INNER JOIN               ContiTitoli CT  ON Conti.IdTitolo = CT.IdTitolo"
        sql += vbCrLf & " INNER JOIN               PrevisionaleAnno ON conti.IdConto = PrevisionaleAnno.IdConto "
        sql += vbCrLf & " INNER JOIN               elencosedi ON PrevisionaleAnno.idsedecompetenza = elencosedi.IdSede "
        sql += vbCrLf & " INNER JOIN               tipocontributo ON PrevisionaleAnno.IdRisorsa = tipocontributo.IdTipoContributo "
        sql += vbCrLf & " INNER JOIN               valute ON PrevisionaleAnno.IdValuta = valute.Id"
        ' The LEFT JOIN keeps lines with no IdContoRec, leaving the second ContoReport empty,
        ' while the INNER JOINs drop lines lacking a title, site, contributor type or currency.
        sql += vbCrLf & " LEFT JOIN                Conti C ON PrevisionaleAnno.IdContoRec = C.IdConto"

        sql += vbCrLf & " WHERE "
        sql += vbCrLf & " (Previsionaleanno.anno =" & AnnoPrev & ")"
        sql += vbCrLf & " AND"
        sql += vbCrLf & " (Previsionaleanno.idproposta =  " & Id_Progetto & ") "
        sql += vbCrLf & " ORDER BY"
        sql += vbCrLf & " conti.ContoReport"
        sql += vbCrLf & " , conti.NomeConto"
        sql += vbCrLf & " , PrevisionaleAnno.DescrizioneAttività"
        sql += vbCrLf & " , elencosedi.Città"
        sql += vbCrLf & " , tipocontributo.TipoContributo"
        sql += vbCrLf & " , valute.Descrizione"

        ExportRsetInXls("A8", sql)


        On Error Resume Next
        Select Case Tipoexcel
            Case 1

            Case 2
            Case 3

        End Select

        ' Subtotal column offsets within the selected range, which begins at column A, so 15 is
        ' column O, the same column where the totals row starts; offsets 43 and 46 are not summed.
        Dim VetGiustificativo() As Integer = {15, 16, 17, 18, 19, 20, 21, 22, 23, 24, 25, 26, 27, 28, 29, 30, 31, 32, 33, 34, 35, 36, 37, 38, 39, 40, 41, 42, 44, 45, 47, 48}

        If Not IsNt(N_RigheRset) Then

            ' & binds looser than +, so the row count is added first: N_RigheRset 20 gives
            ' A5:AW35.
            Stringa = "A5:AW" & N_RigheRset + 15


            ' The sheet is shown before selecting, and the Subtotal calls act on the current
            ' selection.
            MyXl.Application.Visible = True
            MyXl.Application.Cells(2, 1).select()

            MyXl.Application.Range(Stringa).Select()

            ' Outer levels come first: the first call uses Replace True to clear earlier
            ' subtotals, and each later call with Replace False nests a level inside it, grouping
            ' on columns 1, 2 and 3 in turn.
            Select Case Tipoexcel
                Case 1
                    MyXl.Application.Selection.Subtotal(GroupBy:=1, [Function]:=Excel.XlConsolidationFunction.xlSum, TotalList:=VetGiustificativo, Replace:=True, PageBreaks:=False, SummaryBelowData:=True)


                Case 2

                    MyXl.Application.Selection.Subtotal(GroupBy:=1, [Function]:=Excel.XlConsolidationFunction.xlSum, TotalList:=VetGiustificativo, Replace:=True, PageBreaks:=False, SummaryBelowData:=True)
                    MyXl.Application.Selection.Subtotal(GroupBy:=2, [Function]:=Excel.XlConsolidationFunction.xlSum, TotalList:=VetGiustificativo, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
                Case 3
                    MyXl.Application.Selection.Subtotal(GroupBy:=1, [Function]:=Excel.XlConsolidationFunction.xlSum, TotalList:=VetGiustificativo, Replace:=True, PageBreaks:=False, SummaryBelowData:=True)
                    MyXl.Application.Selection.Subtotal(GroupBy:=2, [Function]:=Excel.XlConsolidationFunction.xlSum, TotalList:=VetGiustificativo, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
                    MyXl.Application.Selection.Subtotal(GroupBy:=3, [Function]:=Excel.XlConsolidationFunction.xlSum, TotalList:=VetGiustificativo, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)

            End Select

        End If


        ' One aggregate row over the same joins and filter, so the totals cover the same lines as
        ' the detail rows; it also sums Successivo and SpeseD, which the detail query does not
        ' select.
        sql = "SELECT "
        sql += vbCrLf & "  Sum(PrevisionaleAnno.Budget) AS Budget"
        sql += vbCrLf & " , Sum(PrevisionaleAnno.Precedente) AS Precedente"
        sql += vbCrLf & " , Sum(PrevisionaleAnno.SpeseP) AS SpeseP"
        sql += vbCrLf & " , Sum(PrevisionaleAnno.Mese1) AS Mese1"
        sql += vbCrLf & " , Sum(PrevisionaleAnno.Spese1) AS Spese1"
        sql += vbCrLf & " , Sum(PrevisionaleAnno.Mese2) AS Mese2"
        sql += vbCrLf & " , Sum(PrevisionaleAnno.Spese2) AS Spese2"
        sql += vbCrLf & " , Sum(PrevisionaleAnno.Mese3) AS Mese3"
        sql += vbCrLf & " , Sum(PrevisionaleAnno.Spese3) AS Spese3"
        sql += vbCrLf & " , Sum(PrevisionaleAnno.Mese4) AS Mese4"
        sql += vbCrLf & " , Sum(PrevisionaleAnno.Spese4) AS Spese4"
        sql += vbCrLf & " , Sum(PrevisionaleAnno.Mese5) AS Mese5"
        sql += vbCrLf & " , Sum(PrevisionaleAnno.Spese5) AS Spese5"
        sql += vbCrLf & " , Sum(PrevisionaleAnno.Mese6) AS Mese6"
        sql += vbCrLf & " , Sum(PrevisionaleAnno.Spese6) AS Spese6"
        sql += vbCrLf & " , Sum(PrevisionaleAnno.Mese7) AS Mese7"
        sql += vbCrLf & " , Sum(PrevisionaleAnno.Spese7) AS Spese7"
        sql += vbCrLf & " , Sum(PrevisionaleAnno.Mese8) AS Mese8"
        sql += vbCrLf & " , Sum(PrevisionaleAnno.Spese8) AS Spese8"
        sql += vbCrLf & " , Sum(PrevisionaleAnno.Mese9) AS Mese9"
        sql += vbCrLf & " , Sum(PrevisionaleAnno.Spese9) AS Spese9"
        sql += vbCrLf & " , Sum(PrevisionaleAnno.Mese10) AS Mese10"
        sql += vbCrLf & " , Sum(PrevisionaleAnno.Spese10) AS Spese10"
        sql += vbCrLf & " , Sum(PrevisionaleAnno.Mese11) AS Mese11"
        sql += vbCrLf & " , Sum(PrevisionaleAnno.Spese11) AS Spese11"
        sql += vbCrLf & " , Sum(PrevisionaleAnno.Mese12) AS Mese12"
        sql += vbCrLf & " , Sum(PrevisionaleAnno.Spese12) AS Spese12"
        sql += vbCrLf & " , Sum(PrevisionaleAnno.Successivo) AS Successivo"
        sql += vbCrLf & " , Sum(PrevisionaleAnno.SpeseD) AS SpeseD"
        sql += vbCrLf & " FROM  conti "
        sql += vbCrLf & " INNER JOIN               ContiTitoli CT  ON Conti.IdTitolo = CT.IdTitolo"
        sql += vbCrLf & " INNER JOIN               PrevisionaleAnno ON conti.IdConto = PrevisionaleAnno.IdConto "
        sql += vbCrLf & " INNER JOIN               elencosedi ON PrevisionaleAnno.idsedecompetenza = elencosedi.IdSede "
        sql += vbCrLf & " INNER JOIN               tipocontributo ON PrevisionaleAnno.IdRisorsa = tipocontributo.IdTipoContributo "
        sql += vbCrLf & " INNER JOIN               valute ON PrevisionaleAnno.IdValuta = valute.Id"
        sql += vbCrLf & " LEFT JOIN                Conti C ON PrevisionaleAnno.IdContoRec = C.IdConto"

        sql += vbCrLf & " WHERE "
        sql += vbCrLf & " (Previsionaleanno.anno =" & AnnoPrev & ")"
        sql += vbCrLf & " AND"
        sql += vbCrLf & " (Previsionaleanno.idproposta =  " & Id_Progetto & ") "

        ' O4 lies above the detail block that starts at A8, so the 29 sums run along row 4 from
        ' column O onward.
        ExportRsetInXls("O4", sql)

        Exit Sub
AggiornaErr:

        MsgBox(Err.Description)

        Resume Next

    End Sub

End Class
