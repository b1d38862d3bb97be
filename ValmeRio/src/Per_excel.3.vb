' Builds the "AvanzamentoContabilità" Excel sheet with one row per project, excluding one fixed
' id, in order of extension, start and end date. Each row shows the project's dates and booking
' number, the planned budget for its selected revision, and the realized amount from the
' double-entry ledger. Running totals and a balance follow, with grand totals in row 2. It works
' through module-level objects (MyXl, xlSheet, cn, rrcd0, rrcd2), which must be open before the
' call, and it selects the sheet through FocusSheet before writing. Projects without a budget
' table get a message and a row with no amounts.
Partial Module Per_excel
   Public Sub Crea_Excel_Gannt_contabilità()
      Dim rs As New ADODB.Recordset
      Dim i2 As Short
      Dim StatusC As Short
      Dim k2 As Short
      Dim k3 As Short
      Dim Statusstr As String
      Dim Tipologiastr As String
      Dim fineeffettiva As String
      Dim VarC As String
      Dim Budget As Decimal
      Dim BudgetRealizzato As Decimal
      rsconti = New ADODB.Recordset

      Statusstr = ""
      Tipologiastr = ""
      Tipologiastr = ""

      i2 = 0

      MyXl.Application.Visible = False
      VarC = "AvanzamentoContabilità"
      Call FocusSheet(VarC)
      NomeTabExc = "AvanzamentoContabilità"
      'inizializzazione foglio
      MyXl.Application.Cells.Select()
      'e di selezionare il primo foglio
      xlSheet.Range("A1").Activate()
      With MyXl.Application.Selection.Font
         .NAME = "Times New Roman"
         .Strikethrough = False
         .Superscript = False
         .Subscript = False
         .OutlineFont = False
         .Shadow = False
         .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
      End With
      ' The whole sheet was selected just before, so every cell gets this font at size 8.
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
      StatusC = 0
      ' Row 1 holds the headers, row 2 the grand totals written after the loop, and project rows
      ' start at row 3.
      MyXl.Application.Cells(1, 1).Value = "Località "
      MyXl.Application.Cells(1, 2).Value = "Tipo progetto "
      MyXl.Application.Cells(1, 3).Value = "Titolo Breve "
      MyXl.Application.Cells(1, 4).Value = "Data Inizio "
      MyXl.Application.Cells(1, 5).Value = "Data Fine "
      MyXl.Application.Cells(1, 6).Value = "Data estensione "
      MyXl.Application.Cells(1, 7).Value = "Nr.Booking"
      MyXl.Application.Cells(1, 8).Value = "Budget Previsto "
      MyXl.Application.Cells(1, 9).Value = "Budget Realizzato "

      MyXl.Application.Cells(1, 10).Value = "Progr Budget Previsto "
      MyXl.Application.Cells(1, 11).Value = "Progr Budget Realizzato "

      MyXl.Application.Cells(1, 12).Value = "Balance"
      StatusC = 0
      k2 = 7
      ' k3 is incremented before each write, so the first project lands in row 3.
      k3 = 2
      StatusC = 0
      TblInput = "SELECT * FROM progetti " _
               & " where not id = 10000001" _
               & " order by " _
               & " IdDateProroga, IdDateStart, IdDateend"

      rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

      Do While rrcd0.EOF = False
         fineeffettiva = DateSerial(Year(rrcd0!IdDateProroga.Value), Month(rrcd0!IdDateProroga.Value), Day(rrcd0!IdDateProroga.Value) + 1)
         k3 = k3 + 1
         MyXl.Application.Cells(k3, 1).Value = rrcd0!projectlocation.Value
         MyXl.Application.Cells(k3, 2).Value = rrcd0!kindofproject.Value
         MyXl.Application.Cells(k3, 3).Value = rrcd0!titolobreve.Value
         MyXl.Application.Cells(k3, 4).Value = rrcd0!IdDateStart.Value
         MyXl.Application.Cells(k3, 5).Value = rrcd0!IdDateEnd.Value
         MyXl.Application.Cells(k3, 6).Value = rrcd0!IdDateProroga.Value
         MyXl.Application.Cells(k3, 7).Value = rrcd0!id.Value
         Nome_tabella = rrcd0!Description.Value
         ' The budget table is named by the project's Description; if it is missing, only columns
         ' 1 to 7 are filled for that row.
         If VerificaEsisteTabella(Nome_tabella) = False Then
            MsgBox(S_NoBudget() & " " & rrcd0!titolobreve.Value)
            GoTo ultima1
         Else
            TblInput = "SELECT   "
            ' Seleziona_revisione is called once per test, up to six times, and picks which budget
            ' column is summed: 0 is approved, 1 to 5 are the revisions. Any other value adds no
            ' column, so the query text starts with a comma.
            If Seleziona_revisione(rrcd0!id.Value) = 0 Then
               TblInput = TblInput & " Sum(BudgetApproved) AS Budget "
            Else
               If Seleziona_revisione(rrcd0!id.Value) = 1 Then
                  TblInput = TblInput & " Sum(BudgetRevised1) AS Budget "
               Else
                  If Seleziona_revisione(rrcd0!id.Value) = 2 Then
                     TblInput = TblInput & " Sum(BudgetRevised2) AS Budget "
                  Else
                     If Seleziona_revisione(rrcd0!id.Value) = 3 Then
                        TblInput = TblInput & " Sum(BudgetRevised3) AS Budget "
                     Else
                        If Seleziona_revisione(rrcd0!id.Value) = 4 Then
                           TblInput = TblInput & " Sum(BudgetRevised4) AS Budget "
                        Else
                           If Seleziona_revisione(rrcd0!id.Value) = 5 Then
                              TblInput = TblInput & " Sum(BudgetRevised5) AS Budget "
                           End If
                        End If
                     End If
                  End If
               End If
            End If
            ' The subquery takes deposits minus withdrawals for this project but drops every
            ' transaction that has a line with the same NumeroTransazione and idsede on the
            ' opening or either closing account, so those entries are not counted as realized.
            TblInput = TblInput & ",(SELECT  Sum(eurodepositi-EuroPrelievi) AS Realizzato"
            TblInput = TblInput & " FROM partitadoppia "
            TblInput = TblInput & " where partitadoppia.IDprogetto = " & rrcd0!id.Value
            TblInput = TblInput & " and (NOT EXISTS"
            TblInput = TblInput & " (SELECT  IdConto FROM  Partitadoppia AS B"
            TblInput = TblInput & "  WHERE"
            TblInput = TblInput & " B.NumeroTransazione = partitadoppia.NumeroTransazione"
            TblInput = TblInput & " and B.idsede = partitadoppia.idsede"
            TblInput = TblInput & " and ("
            TblInput = TblInput & " b.idconto = " & Id_contoApertura()
            TblInput = TblInput & " or"
            TblInput = TblInput & " b.idconto = " & Id_contoChiusuraP()
            TblInput = TblInput & " or"
            TblInput = TblInput & " b.idconto = " & Id_contoChiusuraE()
            TblInput = TblInput & " )))  "
            TblInput = TblInput & "  ) as Budgetrealizzato"
            ' The subquery does not depend on rows of the budget table, so the single result row
            ' pairs the budget sum with the realized total.
            TblInput = TblInput & " FROM " & Nome_tabella
            ' If the query fails, control jumps to ultima1 and the row keeps empty amount columns.
            On Error GoTo ultima1
            rrcd2.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            Budget = 0
            BudgetRealizzato = 0
            ' After the open, errors are ignored; Null sums leave Budget and BudgetRealizzato at
            ' 0.
            On Error Resume Next
            If IsNt(rrcd2!Budget.Value) = False Then Budget = rrcd2!Budget.Value
            If IsNt(rrcd2!BudgetRealizzato.Value) = False Then BudgetRealizzato = rrcd2!BudgetRealizzato.Value
            MyXl.Application.Cells(k3, 8).Value = Budget
            MyXl.Application.Cells(k3, 9).Value = BudgetRealizzato
            ' The running totals always start at row 3; for example, with k3 = 5, J5 is
            ' =Sum(H3:H5) and L5 is J5 minus K5.
            MyXl.Application.Cells(k3, 10).Value = "=Sum(H3:H" & CStr(k3) & ")"
            MyXl.Application.Cells(k3, 11).Value = "=Sum(I3:I" & CStr(k3) & ")"
            MyXl.Application.Cells(k3, 12).Value = "=J" & CStr(k3) & "-K" & CStr(k3)
            rrcd2.Close()
         End If
ultima1:
         ' GoTo -1 clears the active error so that a new handler can take effect for the next
         ' project; Resume Next then keeps MoveNext going.
         On Error GoTo -1
         On Error Resume Next
         rrcd0.MoveNext()
      Loop
      ' The grand totals in row 2 cover every data row from 3 to the last k3.
      MyXl.Application.Cells(2, 8).Value = "=Sum(H3:H" & CStr(k3) & ")"
      MyXl.Application.Cells(2, 9).Value = "=Sum(I3:I" & CStr(k3) & ")"
ultima:
      MyXl.Application.Visible = False
      Call close_rrcd()
      Exit Sub
errore1:
      MsgBox(Err.Description)
      Resume ultima
   End Sub
End Module
