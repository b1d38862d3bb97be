' Produces Excel output and journal rows for a financial-statement view, using module-level state
' (sql, i, NCol, rrcd1, cn). Crea_Excel_PD sets the font on the MovimentiPD sheet and then exports
' a table starting at A7. View_StdFin finds the accounts with postings for a branch and date
' range, and stores account and currency ids in parallel 1-based arrays. It passes their count to
' CreaExpStdFin, writes one row of account ids and one of currencies to the Journal tables, and
' then calls CaricaSalFinJournal.
Imports ADODB
Imports Microsoft.Office.Interop

Partial Module FunzioniXlsBudget

  Sub Crea_Excel_PD(ByVal TblInput As String)
    Dim SheetStartCol As Short
    MyXl.Application.Visible = True
    wksSheetByName = MyXl.Application.Worksheets("MovimentiPD")
    FocusSheet("MovimentiPD")
    SheetStartCol = 0
    ' Selecting every cell makes the font settings below apply to the whole sheet.
    MyXl.Application.Cells.Select()
    xlSheet.Range("A1").Activate()
    With MyXl.Application.Selection.Font
      .NAME = "Times New Roman"
      .Strikethrough = False
      .Superscript = False
      .Subscript = False
      .OutlineFont = False
      .Shadow = False
      .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
    End With

    With MyXl.Application.Selection.Font
      .NAME = "Times New Roman"
      .Size = 8
      .Strikethrough = False
      .Superscript = False
      .Subscript = False
      .OutlineFont = False
      .Shadow = False
      .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
    End With

    ' The export starts at row 7, so rows 1 to 6 stay free above the data.
    ExportRsetInXls("A7", TblInput)
    Exit Sub

ErrorHandler:
    MsgBox(Err.Description)
    Resume Next
  End Sub


  Sub View_StdFin(ByVal C_Sede As Double, ByVal DataInizio As Date, ByVal DataFine As Date, ByRef NoHw As Boolean)
    Dim Messaggio As String
    Dim K As Integer, N_Cta() As Double, Valute() As Double

    Messaggio = ""
    NCol = 0
    On Error GoTo ErrorHandler
    sql = "select "
    sql = sql + vbCrLf & "  C.idMastro,"
    sql = sql + vbCrLf & "  C.idconto, IdValuta ,idgruppi, Contoreport"
    sql = sql + vbCrLf & "  from "
    sql = sql & NomeContabilità & " P "
    sql = sql & vbCrLf & "   inner join conti C on p.idconto=c.idconto"
    sql = sql & vbCrLf & "  where "
    sql = sql & vbCrLf & "  (p.idsedecompetenza=" & C_Sede & " )  "

    ' With NoHw set, only group codes ending in 2 are kept; otherwise every C.IV. code is kept.
    If NoHw Then
      sql = sql & vbCrLf & "  and idmastro = 3 and idgruppi like 'C.IV.%2'"
    Else
      sql = sql & vbCrLf & "  and idmastro = 3 and idgruppi like 'C.IV.%'"
    End If

    sql = sql & vbCrLf & "  and "
    sql = sql & vbCrLf & " (P.datatransazione  between " & StringaData(DataInizio) & "  and " & StringaData(DataFine) & ")"
    sql = sql & vbCrLf & "  group by"
    sql = sql & vbCrLf & "  C.idMastro,"
    sql = sql & vbCrLf & "  C.idconto,"
    sql = sql & vbCrLf & "  idValuta,"
    sql = sql & vbCrLf & "  idgruppi, Contoreport"

    ' This ordering fixes the column order shared by both journal rows.
    sql = sql & vbCrLf & "  order by  Contoreport,idValuta"

    i = 0
    ' Slot 0 is a placeholder, so the arrays are filled from index 1. With 3 accounts, i ends at 3
    ' and the arrays span 0..3.
    ReDim N_Cta(0)
    ReDim Valute(0)
    N_Cta(0) = 0
    Valute(0) = 0


    With rrcd1
      .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
      Do While Not .EOF

        i = i + 1
        ReDim Preserve N_Cta(i)
        ReDim Preserve Valute(i)

        N_Cta(i) = .Fields("idconto").Value

        Valute(i) = .Fields("IdValuta").Value

        .MoveNext()
      Loop
      .Close()
    End With

    K = i

    On Error GoTo ErrorHandler

    i = 0

    ' Above 1000 accounts the routine stops before writing anything.
    If K > 1000 Then
      MsgBox("To many c/account, it is impossible to fill the excel file!!!!")
      Exit Sub
    End If

    NCol = K

    CreaExpStdFin(K)


    sql = "Select * from"
    sql = sql & vbCrLf & "  Journal" & NomePc & "CP "

    With rrcd1
      .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
      .AddNew()

      ' Field i receives account i and field 0 is never set, so the columns follow the query
      ' order.
      For i = 1 To K
        .Fields(i).Value = N_Cta(i)
      Next i

      .Update()
      .Close()
    End With

    sql = "Select * from"
    sql = sql & vbCrLf & "  Journal" & NomePc & "Curr "

    With rrcd1
      .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
      .AddNew()
      For i = 1 To K
        .Fields(i).Value = Valute(i)
      Next i

      .Update()
      .Close()
    End With

    ' Receives the same K, so it relies on the column count just written.
    CaricaSalFinJournal(DataInizio, DataFine, C_Sede, K, NoHw)

    Exit Sub
ErrorHandler:
    MsgBox(Err.Description)
    ' Cancels any pending edit and closes rrcd1 so the next Open on it does not fail.
    If (rrcd1.State And ObjectStateEnum.adStateOpen) <> 0 Then rrcd1.CancelUpdate() : rrcd1.Close()
  End Sub
End Module
