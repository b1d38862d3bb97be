' Exports a bookkeeping journal for a date range from two form buttons. Button2 opens a workbook
' and writes header lines for the project, branch, field branch and currency filters that are set.
' It then rebuilds a per-machine SQL view filtered by date, macro group and branch or state. The
' view's rows go to the sheet, get subtotals per project, and the workbook is saved under a name
' built from the end date. Button4 checks the dates, prepares journal data in the chosen currency
' and opens an Access report picked by which filter is set; both share the filter fields, the
' connection cn and NomePc.
Imports ADODB
Imports Microsoft.Office.Interop.Excel
Partial Class PreparaMastri_AccesCurr
    Inherits System.Windows.Forms.Form

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        ' Errors while opening the workbook or filling the header are ignored, so a failed lookup
        ' just leaves its header cell empty.
        On Error Resume Next

        GetExcel(NomeFolderTemp & "\Mastri2018Curr.xlsx")
        MyXl.Application.Visible = True
        FocusSheet("Journal")
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        MyXl.Application.Cells(1, 1).Font.Bold = True
        MyXl.Application.Cells(1, 1).Value = "Bookkeeping between " & DataInizio1.Text & " And " & DataFine.Text
        If Not IsNt(Id_Progetto) Then
            MyXl.Application.Cells(2, 2).Value = "Project  :" + CaricaValore("Progetti", "Titolobreve", "id", Id_Progetto)
        End If
        If Not IsNt(Id_sede) Then
            MyXl.Application.Cells(2, 1).Value = "Branch  :" + CaricaValore("elencosedi", "città", "idsede", Id_sede)
        End If
        If Not IsNt(Id_SedeAmm) Then
            MyXl.Application.Cells(2, 5).Value = "Field  :" + CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)
        End If
        If Not IsNt(C_Valuta) Then
            MyXl.Application.Cells(3, 1).Value = "Curr.:" + CaricaValore("Valute", "descrizione", "id", C_Valuta)
        End If
        On Error Resume Next
        ' The view name carries NomePc, so each machine works on its own view; the error from
        ' dropping a view that does not exist is ignored by the Resume Next above.
        sql = "Drop view EstraiMastriJou" & NomePc
        cn.Execute(sql)
        ' From here any failure in building, querying or exporting jumps to L0.
        On Error GoTo L0
        sql = "CREATE view EstraiMastriJou" & NomePc & " AS ("
        sql = sql & vbCrLf & " SELECT  "
        sql = sql & vbCrLf & " progetti.TitoloBreve"
        sql = sql & vbCrLf & ",  P.DataTransazione "
        sql = sql & vbCrLf & ",  P.DataFattura"
        sql = sql & vbCrLf & ",  P.DataReport "
        ' BLine keeps the first Mastro_lungo()+Conto_lungo()+1 characters of BudgetItem; with
        ' lengths 2 and 3 that is the first 6 characters.
        sql = sql & vbCrLf & ",  Left(gruppicoge.BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ")  As BLine"
        sql = sql & vbCrLf & ",  gruppicoge.Sottogruppi"
        sql = sql & vbCrLf & ",  gruppicoge.BudgetItem "
        sql = sql & vbCrLf & ",  gruppicoge.Dettagli "
        sql = sql & vbCrLf & ",  contatti.nomesocietà "
        ' The number is cast to an eight-character text and followed by a space and the branch
        ' city, so this column and its sort order are text, not numeric.
        sql = sql & vbCrLf & ",  Cast(P.NumeroTransazione AS Char(8)) +' ' + elencosedi.Città As NumeroTransazione"
        sql = sql & vbCrLf & ",  P.Description "
        sql = sql & vbCrLf & ",  P.Ref_Nr "
        sql = sql & vbCrLf & ",  Valute.Descrizione "
        sql = sql & vbCrLf & ",  P.ImportoDepositi"
        sql = sql & vbCrLf & ",  P.ImportoPrelievi"
        sql = sql & vbCrLf & ",  P.DareBLoco"
        sql = sql & vbCrLf & ",  P.AvereBLoco "
        ' AmountEuro is debit minus credit, e.g. DareBLoco 100 and AvereBLoco 40 give 60.
        sql = sql & vbCrLf & ",  (P.DareBLoco-P.AvereBLoco) As AmountEuro "
        sql = sql & vbCrLf & ",  P.IsoValuta"
        sql = sql & vbCrLf & ",  P.DareRendiconto"
        sql = sql & vbCrLf & ",  P.AvereRendiconto "
        sql = sql & vbCrLf & ",  Conti.ContoReport"
        sql = sql & vbCrLf & ",  Conti.NomeConto "
        sql = sql & vbCrLf & ",  P.Badge "
        sql = sql & vbCrLf & ",  C.Città "
        sql = sql & vbCrLf & ",  B.città as SedeAmministrativa"
        sql = sql & vbCrLf & ",  gruppicoge.idgruppi"
        sql = sql & vbCrLf & ",  F.Finanziatore"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " gruppicoge INNER JOIN "
        sql = sql & vbCrLf & " Partitadoppia AS P  ON  gruppicoge.IDGruppo = P.idgruppo "
        sql = sql & vbCrLf & " left JOIN progetti  ON P.idprogettorendiconto = progetti.ID "
        sql = sql & vbCrLf & " left JOIN  finanziatore  F ON progetti.idFinanziatore = F.idFinanziatore "
        sql = sql & vbCrLf & " left JOIN elencosedi ON P.IdSede = elencosedi.IdSede"
        sql = sql & vbCrLf & " left JOIN elencosedi C ON P.IdSedeCompetenza = C.IdSede"
        sql = sql & vbCrLf & " left JOIN elencosedi as B ON P.IdSedeAmm = B.IdSede "
        sql = sql & vbCrLf & " INNER JOIN valute ON P.IDvaluta = valute.id "
        sql = sql & vbCrLf & " INNER JOIN Conti ON P.IDConto =Conti.idConto "
        sql = sql & vbCrLf & " LEFT JOIN Contatti ON P.IDContatto =Contatti.IDContatto "
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " (gruppicoge.idmacro between 1 and 6)   "
        sql = sql & vbCrLf & "  and  "
        sql = sql & vbCrLf & " (P.DataTransazione Between " + StringaData(DataInizio1.Text) + " And " + StringaData(DataFine.Text) + ")"
        ' When Escluso is set, only rows with loco=1 are kept.
        If Escluso Then
            sql = sql & vbCrLf & " and (P.loco=1)"
        End If
        ' A branch filter wins over a state filter. Check7 restricts to the administrative branch.
        ' Otherwise Escluso takes the competence branch when the administrative branch is not 1,
        ' or any row whose administrative branch matches. Otherwise only the competence branch
        ' counts.
        If Not IsNt(Id_sede) Then
            If Check7.CheckState = System.Windows.Forms.CheckState.Checked Then
                sql = sql & vbCrLf & " and  ("
                sql = sql & vbCrLf & " P.idsedeamm= " & Id_sede
                sql = sql & vbCrLf & "   )"
            ElseIf Escluso Then
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " (P.idsedecompetenza= " & Id_sede & " and not p.idsedeamm = 1)"
                sql = sql & vbCrLf & "  Or  ( P.idsedeamm= " & Id_sede & ")"
                sql = sql & vbCrLf & "   )"
            Else
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " P.idsedecompetenza= " & Id_sede
                sql = sql & vbCrLf & "   )"
            End If
        ElseIf Not IsNt(Id_Stato) Then
            ' With no branch chosen, the state condition text comes from SediBilAmm, or from
            ' SediBilSoloAmm when Check7 or Escluso is set.
            If Check7.CheckState <> System.Windows.Forms.CheckState.Checked And Escluso = False Then
                If Not IsNt(Id_Stato) Then
                    StringaUtile = SediBilAmm("P", Id_Stato)
                    sql = sql & vbCrLf & " and "
                    sql = sql & vbCrLf & StringaUtile
                End If
            Else
                If Not IsNt(Id_Stato) Then
                    StringaUtile = SediBilSoloAmm("P", Id_Stato)
                    sql = sql & vbCrLf & " and "
                    sql = sql & vbCrLf & StringaUtile
                End If
            End If
        End If
        ' Closes the parenthesis opened after AS in the CREATE VIEW text.
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)
        ' Rows are sorted by project first because the subtotals below group on column 1 and need
        ' each project's rows to be contiguous.
        sql = "select * from EstraiMastriJou" & NomePc
        sql = sql & vbCrLf & " ORDER BY"
        sql = sql & vbCrLf & "  TitoloBreve "
        sql = sql & vbCrLf & ",  DataTransazione "
        sql = sql & vbCrLf & ",  NumeroTransazione"
        Call ExportRsetInXls("A5", sql)
        ' Counting the view's columns from 1, these are ImportoDepositi through AmountEuro plus
        ' DareRendiconto and AvereRendiconto; 19, IsoValuta, is text and is left out.
        Dim miovett() As Integer = {14, 15, 16, 17, 18, 20, 21}
        ' The range runs from row 4 to column W and down to N_RigheRset+5, e.g. 100 rows give
        ' A4:W105.
        Stringa = "A4:W" & N_RigheRset + 5
        MyXl.Application.Visible = True
        MyXl.Application.Cells(2, 1).select()
        If Not IsNt(N_RigheRset) Then
            MyXl.Application.Range(Stringa).Select()
            With MyXl.Application.Selection
                ' Replace:=True removes any earlier subtotals before adding sums under each change
                ' of project.
                .Subtotal(GroupBy:=1, Function:=XlConsolidationFunction.xlSum, TotalList:=miovett, Replace:=True, PageBreaks:=False, SummaryBelowData:=True)
            End With
            MyXl.Application.Visible = False
        End If
        If IsNt(NomeFile) Then
            ' Day and month are zero-padded, so day 1 of month 12 and day 11 of month 2 differ.
            NomeFile = "Journal_" & Format(DateAndTime.Day(CDate(DataFine.Text)), "00") & Format(Month(CDate(DataFine.Text)), "00") & Year(CDate(DataFine.Text))
        Else
            NomeFile = "Journal_" & Format(DateAndTime.Day(CDate(DataFine.Text)), "00") & Format(Month(CDate(DataFine.Text)), "00") & Year(CDate(DataFine.Text))
        End If
        Call SalvaXls(NomeFile)
        ' The drop at the end is best effort; a failure here is ignored.
        On Error Resume Next
        sql = "Drop view EstraiMastriJou" & NomePc
        cn.Execute(sql)
        Exit Sub
' After the message the export stops; the view is dropped again at the start of the next run.
L0:
        MsgBox(Err.Description)
        Exit Sub
    End Sub
    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs) Handles Button4.Click
        On Error Resume Next

        ' Empty dates end the click silently, while text that is not a date shows a message.
        If IsNt(DataInizio1.Text) Or IsNt(DataFine.Text) Then Exit Sub
        If Not IsDate(DataInizio1.Text) Or Not IsDate(DataFine.Text) Then
            MsgBox(S_WrongDate())
            Exit Sub
        End If
        Call Carica_Date_Bilancio()

        ' DateSerial rebuilds each date from year, month and day, so any time part in the text is
        ' dropped.
        DateStart = DateSerial(Year(CDate(DataInizio0.Text)), Month(CDate(DataInizio0.Text)), Day(CDate(DataInizio0.Text)))
        DateEnd = DateSerial(Year(CDate(DataFine.Text)), Month(CDate(DataFine.Text)), Day(CDate(DataFine.Text)))

        Call PreparaJournalCurr(DateStart, DateEnd, CaricaValore("Valute", "descrizione", "id", C_Valuta))
        ' The report follows the first filter set, checked in the order branch, project, field
        ' branch; with none set the general report opens.
        If Not IsNt(Id_sede) Then
            AccessReport(Percorso_db, "PartitaDoppia2018Hq", 2)
        ElseIf Not IsNt(Id_Progetto) Then
            AccessReport(Percorso_db, "PartitaDoppia2018Pr", 2)
        ElseIf Not IsNt(Id_SedeAmm) Then
            AccessReport(Percorso_db, "PartitaDoppia2018Field", 2)
        Else
            AccessReport(Percorso_db, "PartitaDoppia2018", 2)
        End If
    End Sub
End Class
