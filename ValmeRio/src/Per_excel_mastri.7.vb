' Fills an Excel sheet with a ledger listing, one row per record of the query held in TblInput,
' under a project header block read from the progetti table. Crea_ListaData selects the sheet and
' sets one font for it. It then writes project data and date ranges into rows 1–6, labels row 7
' and writes records from row 9 on. Each record row carries running-total formulas, an
' exchange-rate formula and details from related partitadoppia transactions, and a final row sums
' two amount columns. The connection cn, the recordsets rrcd0 and rrcd5, and Id_Progetto and
' Id_Valuta are not declared here and must be ready before the call.
Partial Module Per_excel_mastri

    ''' <summary>
    ''' Stringa names the target sheet on entry, but it is ByRef and is reused for formula text, so
    ''' after a normal return the caller's variable holds the column-total SUM formula. DateArray
    ''' must reach index 19 and also hold index N_Interim - 1. DataInizio and DataFine are not read.
    ''' </summary>
    Public Sub Crea_ListaData(ByRef Stringa As String, ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date, Optional ByRef DataInizio As Date = #12:00:00 AM#, Optional ByRef DataFine As Date = #12:00:00 AM#)
        NumeroLivelli = 0

        Dim J As Integer
        Dim ImportoTotale, TotaleDareGenerale, TotaleAvereGenerale As Double
        Dim importo As Decimal
        Dim K, sottototale1, i, colonne, sottototale2, TotaleColonne, NN, Y, XX As Short
        Dim DataCreazione As String
        Dim ArrayLinee(500) As Integer

        K = 0
        Dim b As Short = 0
        Dim rs As ADODB.Recordset
        Dim rscon As ADODB.Recordset
        Dim ContaRigheImponibile As Integer
        Dim riga As Integer = 0
        sottototale1 = 0
        sottototale2 = 0
        Y = 0
        colonne = 0
        sottototale2 = 0
        i = 0
        ImportoTotale = 0
        Dim DataString As String
        Dim Numeroriga As Integer
        Dim Numerocolonna As Integer
        Dim numerofoglio As String = ""

        rs = New ADODB.Recordset

        ' Error trapping only starts at the On Error line further down, so a failure in FocusSheet
        ' or in the formatting reaches the caller.
        MyXl.Application.Visible = True
        FocusSheet(Stringa)
        ' Selecting every cell makes the two Font blocks apply to the whole sheet; only the second
        ' one sets the size, to 8.
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        'Devi formattare il foglio
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        TotaleDareGenerale = 0
        TotaleAvereGenerale = 0
        ImportoTotale = 0
        K = 0
        b = 0
        rs = New ADODB.Recordset

        ' From here any runtime error resumes at the next statement. A failed lookup or cell write
        ' therefore leaves gaps in the sheet instead of stopping the listing.
        On Error GoTo ErrHandler
        With rs
            .let_ActiveConnection(cn)
            .CursorType = ADODB.CursorTypeEnum.adOpenKeyset
            .LockType = ADODB.LockTypeEnum.adLockPessimistic
            .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            .Open(TblInput)
        End With
        ' If TblInput could not be opened, Resume Next lands here with rs still closed, and the
        ' sheet keeps only its formatting.
        If rs.State = ADODB.ObjectStateEnum.adStateClosed Then Exit Sub

        Dim Periodo As String = ""
        Dim dal As String = ""
        Dim al As String = ""
        Dim NumeroRevisione As Short = 0

        Dim numeroprogetto As String
        tblinput1 = "Select * from progetti where id = " & Id_Progetto
        ' rrcd0 must be closed on entry; it is closed again once the header rows are written.
        rrcd0.Open(tblinput1, cn, 1, 2)
        rrcd0.MoveFirst()
        numeroprogetto = rrcd0.Fields("number").Value

        If Not IsNt(rrcd0.Fields("titolobreve").Value) Then
            MyXl.Application.Cells(1, 2).Value = "Project :"
            MyXl.Application.Cells(1, 3).Value = rrcd0.Fields("titolobreve").Value
        End If

        If Not IsNt(rrcd0.Fields("kindofproject").Value) Then
            MyXl.Application.Cells(2, 2).Value = "Kind of Project"
            MyXl.Application.Cells(2, 3).Value = rrcd0.Fields("kindofproject").Value
        End If

        If Not IsNt(rrcd0.Fields("number").Value) Then
            MyXl.Application.Cells(4, 2).Value = "Project Number:"
            MyXl.Application.Cells(4, 3).Value = rrcd0.Fields("number").Value
        End If

        ' DateArray(17) and DateArray(18) are the project start and end. Column F gets an
        ' extension note only when DateArray(19) differs from the end date.
        MyXl.Application.Cells(5, 2).Value = "Project Duration: From" & DateArray(17) & " to " & DateArray(18)
        If CDate(DateArray(18)) <> CDate(DateArray(19)) Then
            MyXl.Application.Cells(5, 6).Value = "Extention to  " & DateArray(19)
        End If
        ' By default the reporting period ends at DateArray(N_Interim - 1). The next lines replace
        ' the whole text with the dates shown on whichever budget form is loaded; when both forms
        ' are loaded, the Extra form's dates win.
        MyXl.Application.Cells(5, 8).Value = "Reporting period: From " & DateArray(17) & " to " & DateArray(N_Interim - 1)
        If TreatForms.IsLd("gestione_budgettabun") Then
        End If
        If TreatForms.IsLd("Gestione_BudgetReportAndSAL") Then MyXl.Application.Cells(5, 8).Value = "Reporting period: From " & Gestione_BudgetReportAndSAL.DataInizio.Text & " to " & Gestione_BudgetReportAndSAL.DataFine.Text
        If TreatForms.IsLd("Gestione_BudgetReportAndSALExtra") Then MyXl.Application.Cells(5, 8).Value = "Reporting period: From " & Gestione_BudgetReportAndSALExtra.DataInizio.Text & " to " & Gestione_BudgetReportAndSALExtra.DataFine.Text

        If Not IsNt(N_revisione) Then
            MyXl.Application.Cells(6, 2).Value = "Revision of Budget Nr. " & N_revisione
        End If
        rrcd0.Close()

        'Intestazioni fisse 
        Dim xx2 As Integer = 0

        'intestazione
        xx2 = 0
        ' xx2 numbers the header columns consecutively from A, so the labels' positions depend on
        ' rs.Fields.Count. For example, with 20 fields the third loop covers fields 6 to 12 and
        ' ends at column 12.
        For b = 1 To 4
            xx2 = xx2 + 1
            MyXl.Application.Cells(7, xx2).Font.Bold = True
            MyXl.Application.Cells(7, xx2).Value = rs.Fields(b).Name
        Next
        For b = 5 To 5
            xx2 = xx2 + 1
            MyXl.Application.Cells(7, xx2).Font.Bold = True
            MyXl.Application.Cells(7, xx2).Value = rs.Fields(b).Name
        Next
        For b = 6 To rs.Fields.Count - 8
            xx2 = xx2 + 1
            MyXl.Application.Cells(7, xx2).Font.Bold = True
            MyXl.Application.Cells(7, xx2).Value = rs.Fields(b).Name
        Next

        ' xx2 is not advanced here, so "Progr." replaces the name the last loop wrote in that
        ' column. The labels that follow each step one column to the right.
        MyXl.Application.Cells(7, xx2).Font.Bold = True
        MyXl.Application.Cells(7, xx2).Value = "Progr."
        ' Field 9's name is written no matter which fields the loops covered.
        b = 9
        xx2 = xx2 + 1
        MyXl.Application.Cells(7, xx2).Font.Bold = True
        MyXl.Application.Cells(7, xx2).Value = rs.Fields(b).Name

        xx2 = xx2 + 1
        MyXl.Application.Cells(7, xx2).Font.Bold = True
        MyXl.Application.Cells(7, xx2).Value = "Progr. in " & CaricaValore("valute", "descrizione", "id", Id_Valuta)
        xx2 = xx2 + 1
        MyXl.Application.Cells(7, xx2).Font.Bold = True
        MyXl.Application.Cells(7, xx2).Value = "Exchange Rate"
        xx2 = xx2 + 1
        MyXl.Application.Cells(7, xx2).Font.Bold = True
        MyXl.Application.Cells(7, xx2).Value = "Sez.Iva"
        xx2 = xx2 + 1
        MyXl.Application.Cells(7, xx2).Font.Bold = True
        MyXl.Application.Cells(7, xx2).Value = "Tipo"
        xx2 = xx2 + 1
        MyXl.Application.Cells(7, xx2).Font.Bold = True
        MyXl.Application.Cells(7, xx2).Value = "Prot."
        xx2 = xx2 + 1
        MyXl.Application.Cells(7, xx2).Font.Bold = True
        MyXl.Application.Cells(7, xx2).Value = "Nr. Fattura"
        xx2 = xx2 + 1
        MyXl.Application.Cells(7, xx2).Font.Bold = True
        MyXl.Application.Cells(7, xx2).Value = "Data Fatt."

        xx2 = xx2 + 1
        MyXl.Application.Cells(7, xx2).Font.Bold = True
        MyXl.Application.Cells(7, xx2).Value = "Origine"

        MyXl.Application.Cells(5, 7).Font.Bold = True
        MyXl.Application.Cells(5, 7).Value = "Currency : " & CaricaValore("valute", "descrizione", "id", Id_Valuta)

        'valuta di conto
        xx2 = 0
        colonne = 0
        ' Y starts at 8 and grows before each write, so the first record lands on row 9. Row 8
        ' stays empty, and the first running-total formula reads that empty cell as zero.
        Y = 8
        TotaleColonne = 0
        While Not rs.EOF
            Y = Y + 1
            MyXl.Application.Cells(Y, 1).Select()
            xx2 = 0
            For b = 1 To 5
                xx2 = xx2 + 1
                MyXl.Application.Cells(Y, xx2).Value = rs.Fields(b).Value
                If b = 5 Then
                    ' Column E joins field 5 with the city of the record's idsede, looked up in
                    ' elencosedi.
                    MyXl.Application.Cells(Y, xx2).Value = rs.Fields(b).Value & " " & CaricaValore("elencosedi", "città", "Idsede", rs.Fields("idsede").Value)
                    XX = XX + 1
                End If
            Next
            For b = 6 To 8
                xx2 = xx2 + 1
                MyXl.Application.Cells(Y, xx2).Value = rs.Fields(b).Value
            Next
            xx2 = xx2 + 1
            MyXl.Application.Cells(Y, xx2).Value = rs.Fields("Amount").Value
            xx2 = xx2 + 1
            MyXl.Application.Cells(Y, xx2).Font.Bold = True
            MyXl.Application.Cells(Y, xx2).Interior.ColorIndex = 34
            ' In column J, the R1C1 formula adds the cell above to the cell on its left. With
            ' amounts 100, 50 and 25 in I9:I11, column J shows 100, 150 and 175.
            Stringa = "=R[-1]C+RC[-1]"
            MyXl.Application.Cells(Y, xx2).Value = Stringa

            For b = 10 To 10
                xx2 = xx2 + 1
                MyXl.Application.Cells(Y, xx2).Value = rs.Fields(b).Value
            Next
            xx2 = xx2 + 1
            ' Column L accumulates column K, which holds field 10, the same way.
            Stringa = "=R[-1]C+RC[-1]"
            MyXl.Application.Cells(Y, xx2).Value = Stringa
            MyXl.Application.Cells(Y, xx2).Font.Bold = True
            MyXl.Application.Cells(Y, xx2).Interior.ColorIndex = 34
            xx2 = xx2 + 1
            If Not IsNt(MyXl.Application.Cells(Y, xx2 - 2).Value) Then
                Stringa = "=RC[-4]/RC[-2]"
            Else
                Stringa = "1"
            End If
            If IsNt(MyXl.Application.Cells(Y, xx2 - 4).Value) Then
                Stringa = "1"
            End If

            MyXl.Application.Cells(Y, xx2).Value = Stringa

            MyXl.Application.Cells(Y, xx2).Font.Bold = True
            xx2 = xx2 + 1
            ' Columns N to R get the VAT section, the VAT type, the two invoice numbers and field
            ' 15.
            MyXl.Application.Cells(Y, xx2).Value = rs.Fields("SezIva").Value

            xx2 = xx2 + 1
            MyXl.Application.Cells(Y, xx2).Value = rs.Fields("tipoiva").Value

            xx2 = xx2 + 1
            MyXl.Application.Cells(Y, xx2).Value = rs.Fields("NumeroFattura").Value

            xx2 = xx2 + 1
            MyXl.Application.Cells(Y, xx2).Value = rs.Fields("NumerofatturaAcquisto").Value

            xx2 = xx2 + 1
            MyXl.Application.Cells(Y, xx2).Value = rs.Fields(15).Value

            ' Field 5 and idsede are concatenated into the SQL text unquoted, so both must be
            ' numeric for the query to parse.
            rrcd5.Open("select * from partitadoppia where numerotransazione =" & rs.Fields(5).Value & " and idsede =" & rs.Fields("idsede").Value, cn, 1, 2)

            ' The project column is filled only when a matching transaction exists; on rows
            ' without a match it is left empty.
            xx2 = xx2 + 1
            If Not rrcd5.EOF Then
                MyXl.Application.Cells(Y, xx2).Value = CaricaValore("progetti", "titolobreve", "id", rrcd5.Fields("idprogettorendiconto").Value)
            End If
            rrcd5.Close()

            ' Columns T and U are filled only when idorigine is non-null and the origin
            ' transaction exists. Column S is always stepped past first, so these two columns keep
            ' their place even when S is empty.
            If Not IsNt(rs.Fields("idorigine").Value) Then
                sql = "select * from partitadoppia where idtransazione =" & rs.Fields("idorigine").Value
                rrcd5.Open(sql, cn, 1, 2)
                If Not rrcd5.EOF Then
                    xx2 = xx2 + 1
                    MyXl.Application.Cells(Y, xx2).Value = CaricaValore("conti", "Contoreport + ' ' + nomeconto", "idconto", rrcd5.Fields("idconto").Value)

                    xx2 = xx2 + 1
                    MyXl.Application.Cells(Y, xx2).Value = CaricaValore("progetti", "titolobreve", "id", rrcd5.Fields("idprogettorendiconto").Value)
                End If
                rrcd5.Close()
            End If

            importo = 0
            rs.MoveNext()
        End While

        'Totale di colonna
        colonne = Y - sottototale1
        Stringa = "=SUM(R[-" & colonne & "]C:R[-1]C)"

        'Totale di riga
        Y = Y + 1

        MyXl.Application.Cells(Y, 6).Value = "Total Amount"
        MyXl.Application.Cells(Y, 6).Font.Bold = True
        MyXl.Application.Cells(Y, 9).Value = Stringa
        MyXl.Application.Cells(Y, 9).Font.Bold = True

        MyXl.Application.Cells(Y, 11).Value = Stringa
        MyXl.Application.Cells(Y, 11).Font.Bold = True
        ' rs is closed only on this path; the early exit above leaves it unopened.
        rs.Close()
        Exit Sub
ErrHandler:
        ' Resume Next continues with the statement after the one that failed, so the procedure
        ' always runs on to Exit Sub.
        Resume Next
    End Sub

End Module
