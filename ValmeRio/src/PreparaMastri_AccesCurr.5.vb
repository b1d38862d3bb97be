' Exports every ledger line tied to a contact within a chosen date range into an Excel workbook,
' with nested subtotals, and saves it under a name built from the end date. The handler reads the
' date fields and writes a header block on the "Deb-Creditors" sheet. It then builds one SQL
' statement whose filters depend on branch, state, the Escluso flag and two checkboxes, and hands
' it to ExportRsetInXls. It works through shared module state (sql, NomeFile, N_RigheRset, MyXl,
' xlSheet, the date variables), so the workbook must be opened by GetExcel before any cell is
' written.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Interop

Partial Friend Class PreparaMastri_AccesCurr
	Inherits System.Windows.Forms.Form
	
	Private Sub Command11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command11.Click
        ' Nothing happens unless both the start and end date fields pass the IsNt check.
        If IsNt(DataInizio1.Text) Or IsNt(DataFine.Text) Then Exit Sub
        TblInput = ""

		Carica_Date_Bilancio()

        ' DateSerial rebuilds each field from its parsed year, month and day, storing real Date
        ' values in shared variables rather than text.
        DataComodo = DateSerial(Year(DataInizio0.Text), Month(DataInizio0.Text), Day(DataInizio0.Text))


        DateStart = DateSerial(Year(DataInizio1.Text), Month(DataInizio1.Text), Day(DataInizio1.Text))

        DateEnd = DateSerial(Year(DataFine.Text), Month(DataFine.Text), Day(DataFine.Text))


        Me.Cursor = System.Windows.Forms.Cursors.AppStarting

        TblInput = ""

        If IsNt(C_TipoAnagrafe) Then
            C_TipoAnagrafe = 0
        End If
		

		' The template workbook comes from the temp folder; rows 1 to 3 take the header, row 4 the
		' column titles and data starts at A5.
		GetExcel(NomeFolderTemp & "\Mastri2018Curr.xlsx")
		MyXl.Application.Visible = True
        FocusSheet("Deb-Creditors")
		MyXl.Application.Cells.Select()
		xlSheet.Range("A1").Activate()
		MyXl.Application.Cells(1, 1).Font.Bold = True
        MyXl.Application.Cells(1, 1).Value = "Bookkeeping between " & DataInizio1.Text & " And " & DataFine.Text
        ' Each descriptive header line is written only when its filter value is set, looking up a
        ' readable name for the stored id.
        If IsNt(Id_Progetto) = False Then
            MyXl.Application.Cells(2, 2).Value = "Project  :" & CaricaValore("Progetti", "Titolobreve", "id", Id_Progetto)
        End If
        If IsNt(Id_sede) = False Then
            MyXl.Application.Cells(2, 1).Value = "Branch  :" & CaricaValore("elencosedi", "città", "idsede", Id_sede)
        End If

        If IsNt(Id_SedeAmm) = False Then
            MyXl.Application.Cells(2, 5).Value = "Field  :" & CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)
        End If

        If IsNt(C_Valuta) = False Then
            MyXl.Application.Cells(3, 1).Value = "Curr.:" & CaricaValore("Valute", "descrizione", "id", C_Valuta)
        End If


        ' Any error from here on, in building the query or exporting, shows a message and ends the procedure.
        On Error GoTo estrazioneFallita

        sql = " SELECT  "
        sql = sql & vbCrLf & " gruppicoge.Category"
        sql = sql & vbCrLf & ",  gruppicoge.Gruppi "
        ' BLine keeps the leading part of BudgetItem; if Mastro_lungo returned 2 and Conto_lungo
        ' 3, Left takes 6 characters.
        sql = sql & vbCrLf & ",  Left(gruppicoge.BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ")  As BLine"
        sql = sql & vbCrLf & ",  gruppicoge.Sottogruppi"
        sql = sql & vbCrLf & ",  gruppicoge.BudgetItem "
        sql = sql & vbCrLf & ",  contatti.Badge "
        sql = sql & vbCrLf & ",  contatti.nomesocietà "
        sql = sql & vbCrLf & ",  P.DataTransazione "
        sql = sql & vbCrLf & ",  P.DataFattura"
        sql = sql & vbCrLf & ",  P.DataReport "
        ' Char(8) pads the number to eight characters before the space and city, so numbers of
        ' different lengths line up.
        sql = sql & vbCrLf & ",  Cast(P.NumeroTransazione AS Char(8)) +' ' + elencosedi.Città As NumeroTransazione"
        sql = sql & vbCrLf & ",  P.Description "
        sql = sql & vbCrLf & ",  P.Ref_Nr "

        sql = sql & vbCrLf & ",  Valute.Descrizione "
        sql = sql & vbCrLf & ",  P.ImportoDepositi"
        sql = sql & vbCrLf & ",  P.ImportoPrelievi"
        sql = sql & vbCrLf & ",  P.DareBLoco"
        sql = sql & vbCrLf & ",  P.AvereBLoco "
        ' For a row with 100 debit and 30 credit, AmountEuro is 70.
        sql = sql & vbCrLf & ",  (P.DareBLoco-P.AvereBLoco) As AmountEuro "
        sql = sql & vbCrLf & ",  P.IsoValuta"
        sql = sql & vbCrLf & ",  P.DareRendiconto"
        sql = sql & vbCrLf & ",  P.AvereRendiconto "
        sql = sql & vbCrLf & ",  progetti.TitoloBreve"
        sql = sql & vbCrLf & ",  F.Finanziatore"
        sql = sql & vbCrLf & ",  Conti.ContoReport"
        sql = sql & vbCrLf & ",  Conti.NomeConto "
        sql = sql & vbCrLf & ",  C.Città "
        sql = sql & vbCrLf & ",  B.città as SedeAmministrativa"
        sql = sql & vbCrLf & ",  gruppicoge.idgruppi"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " gruppicoge INNER JOIN "
        ' Rows lacking a group, currency or account are dropped by the inner joins, while the left
        ' joins keep rows with no project, funder, branch or contact; elencosedi is joined three
        ' times for the recording, competence (C) and administrative (B) branch.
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
        ' Only lines posted against a contact are exported, even though Contatti is left-joined.
        sql = sql & vbCrLf & " (P.IdContatto > 0)"

        sql = sql & vbCrLf & "  and  "
        ' Between includes both end dates; StringaData formats each date for the SQL text.
        sql = sql & vbCrLf & " (P.DataTransazione Between " & StringaData(DataInizio1.Text) & " And " & StringaData(DataFine.Text) & ")"

        If Escluso = True Then
            sql = sql & vbCrLf & " and (P.loco=1)"
        End If


        ' A branch id takes precedence over a state id; with Check7 the branch filter matches only
        ' the administrative branch, otherwise the competence branch, and with Escluso also the
        ' administrative branch unless the admin branch is 1.
        If IsNt(Id_sede) = False Then

            If Check7.CheckState = System.Windows.Forms.CheckState.Checked Then
                sql = sql & vbCrLf & " and  ("
                sql = sql & vbCrLf & " P.idsedeamm= " & Id_sede
                sql = sql & vbCrLf & "   )"
            Else
                If Escluso = True Then
                    sql = sql & vbCrLf & " and ("
                    sql = sql & vbCrLf & " (P.idsedecompetenza= " & Id_sede & " and not p.idsedeamm = 1)"

                    sql = sql & vbCrLf & "  Or  ( P.idsedeamm= " & Id_sede & ")"

                    sql = sql & vbCrLf & "   )"

                Else
                    sql = sql & vbCrLf & " and ("

                    sql = sql & vbCrLf & " P.idsedecompetenza= " & Id_sede

                    sql = sql & vbCrLf & "   )"

                End If
            End If
        ElseIf IsNt(Id_Stato) = False Then

            ' The comparison reads as (CheckState = Checked) = False, so SediBilAmm is used only
            ' when Check7 is unchecked and Escluso is off; every other case uses SediBilSoloAmm.
            If Check7.CheckState = System.Windows.Forms.CheckState.Checked = False And Escluso = False Then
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

        ' Inside these subqueries B names Partitadoppia, not the outer administrative-branch join;
        ' a transaction is matched by number and recording branch.
        If Check3.CheckState = System.Windows.Forms.CheckState.Checked Then
            ' With Check3 checked only transactions that include an opening-account line are kept.
            sql = sql & vbCrLf & " and ( EXISTS"
            sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  Partitadoppia AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = P.idsede"
            sql = sql & vbCrLf & " and ("

            sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & " )))  "
        Else
            ' Otherwise transactions containing a line on either closing account are left out.
            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  Partitadoppia AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = P.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = P.idsede"
            sql = sql & vbCrLf & " and ("

            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " )))  "

        End If
        sql = sql & vbCrLf & " ORDER BY"
        sql = sql & vbCrLf & " gruppicoge.Category"
        sql = sql & vbCrLf & ",  gruppicoge.BudgetItem "
        sql = sql & vbCrLf & ",  contatti.nomesocietà "
        sql = sql & vbCrLf & ",  P.DataTransazione "
        sql = sql & vbCrLf & ",  P.NumeroTransazione"

        ' Results land from A5 and N_RigheRset is read afterwards to size the range; with 100 rows
        ' it becomes A4:Y104, so row 4 acts as the header Subtotal needs.
        ExportRsetInXls("A5", sql)
        Stringa = "A4:Y" & (N_RigheRset + 4)
        MyXl.Application.Visible = True
        MyXl.Application.Cells(2, 1).select

        If IsNt(N_RigheRset) = False Then
            MyXl.Application.Range(Stringa).Select()
            ' Within the range these positions are DareBLoco, AvereBLoco, AmountEuro,
            ' DareRendiconto and AvereRendiconto, the columns summed at each break.
            Dim colonne() As Integer = New Integer() {17, 18, 19, 21, 22}
            ' A failing subtotal shows its message and continues with the next statement instead
            ' of ending the export.
            On Error GoTo problemi

            ' With Replace set to False each pass adds a deeper level, giving totals by column 2,
            ' then 4, then 7, each inserted when that column's value changes between adjacent
            ' rows.
            MyXl.Application.Selection.Subtotal(GroupBy:=2, Function:=Excel.XlConsolidationFunction.xlSum, TotalList:=colonne, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
            MyXl.Application.Selection.Subtotal(GroupBy:=4, Function:=Excel.XlConsolidationFunction.xlSum, TotalList:=colonne, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
            MyXl.Application.Selection.Subtotal(GroupBy:=7, Function:=Excel.XlConsolidationFunction.xlSum, TotalList:=colonne, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)
        End If

        MyXl.Application.Visible = 0

        ' An unset NomeFile gets a hyphenated name, a set one an underscored name; day 5 and month
        ' 3 yield 0503 followed by the four-digit year.
        If IsNt(NomeFile) Then
            ' Day and month are zero-padded, so day 1 month 12 and day 11 month 2 give different names.
            NomeFile = "Deb-Creditors" & Format(Day(DataFine.Text), "00") & Format(Month(DataFine.Text), "00") & Year(DataFine.Text)
        Else
            NomeFile = "Deb_Creditors" & Format(Day(DataFine.Text), "00") & Format(Month(DataFine.Text), "00") & Year(DataFine.Text)
        End If

        SalvaXls(NomeFile)

        ' From here errors are ignored, so dropping a view that may not exist does not interrupt
        ' the end of the export.
        On Error Resume Next

        sql = "Drop view EstraiMastri" & NomePc
        cn.Execute(sql)

        Exit Sub
' Reached only from the subtotal steps; Resume Next returns to the statement after the failing
' one.
problemi:
        MsgBox((Err.Description))
        Resume Next
' Query or export failures land here and end the procedure after showing the error text.
estrazioneFallita:
        MsgBox((Err.Description))
        Exit Sub

    End Sub

End Class
