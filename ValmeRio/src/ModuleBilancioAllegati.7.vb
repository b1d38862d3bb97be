' Builds a stock ("rimanenze") sheet in the Excel instance held by MyXl. Rows 1 to 5 of column 1
' get the company header from the first datiazienda record. Each project then gets one row from
' row 10 down, showing its stock account and its current and prior-year amounts summed from
' TmpBilancio for the group given by Id_GruppoRimanenze. A bold total row of SUM formulas closes
' the list. The recordsets rrcd0 and rrcd1 and the counter Riga are shared module state, and the
' sub sets or opens them itself before use.
Imports ADODB
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports System.Management
Partial Module ModuleBilancioAllegati
   ''' <summary>
   ''' Datainizio is never read. DataFine is only written as the heading of the current-year column,
   ''' and neither argument is changed despite ByRef.
   ''' </summary>
   Sub Excel_Rimanenze(ByRef Datainizio As Date, ByRef DataFine As Date)
      Riga = 0
      Dim numero2 As String = ""
      Dim numero1 As String = ""
      Dim numero3 As String = ""


      MyXl.Application.Visible = True


      ' Only the first record of datiazienda is used. If the table is empty, the header rows stay
      ' blank.
      TblInput = "select * from datiazienda"
      rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

      If rrcd0.EOF = False Then
         MyXl.Application.Cells(1, 1).Value = rrcd0.Fields("nome").Value
         MyXl.Application.Cells(2, 1).Value = rrcd0.Fields("Via").Value
         MyXl.Application.Cells(3, 1).Value = rrcd0.Fields("cap").Value & " " &
                                              rrcd0.Fields("città").Value

         ' The fiscal code and VAT lines are written only when IsNt returns False for the field.
         ' Otherwise rows 4 and 5 are left untouched.
         If IsNt(rrcd0.Fields("Codicefiscale").Value) = False Then
            MyXl.Application.Cells(4, 1).Value = "Codice Fiscale " &
                                                rrcd0.Fields("Codicefiscale").Value
         End If
         If IsNt(rrcd0.Fields("PartitaIva").Value) = False Then
            MyXl.Application.Cells(5, 1).Value = "Partita Iva " &
                                                rrcd0.Fields("PartitaIva").Value
         End If
      End If

      rrcd0.Close()


      sql = " SELECT"
      sql = sql & vbCrLf & " progetti.Id, "
      sql = sql & vbCrLf & " progetti.titolobreve as Dettagli, "
      ' This subquery returns one account name of the stock group for each project.
      sql = sql & vbCrLf & " (select max(Nomeconto) "
      sql = sql & vbCrLf & " from TmpBilancio "
      sql = sql & vbCrLf & " where "
      sql = sql & vbCrLf & " TmpBilancio.idgruppocoge=" & Id_GruppoRimanenze()
      sql = sql & vbCrLf & " and TmpBilancio.idprogettorendiconto = progetti.Id "
      sql = sql & vbCrLf & " ) as Nomeconto,"
      ' A project with no rows in the stock group gets 0 instead of null. It still appears in the
      ' list, and the SUM formulas see a number.
      sql = sql & vbCrLf & " case when (select sum(ParzialeEuroConto) as expr1 "
      sql = sql & vbCrLf & " from TmpBilancio "
      sql = sql & vbCrLf & " where "
      sql = sql & vbCrLf & " TmpBilancio.idgruppocoge=" & Id_GruppoRimanenze()
      sql = sql & vbCrLf & " and TmpBilancio.idprogettorendiconto = progetti.Id "
      sql = sql & vbCrLf & ") is null then 0 else "
      sql = sql & vbCrLf & " cast((select sum(ParzialeEuroConto) as expr1 "
      sql = sql & vbCrLf & " from TmpBilancio "
      sql = sql & vbCrLf & " where "
      sql = sql & vbCrLf & " TmpBilancio.idgruppocoge=" & Id_GruppoRimanenze()
      sql = sql & vbCrLf & " and TmpBilancio.idprogettorendiconto = progetti.Id "
      sql = sql & vbCrLf & ")  AS decimal(18, 2)) "
      sql = sql & vbCrLf & " end "
      sql = sql & vbCrLf & " as ParzialeEuroConto"

      ' Same null-to-0 rule and decimal(18,2) cast, applied to the prior-year column.
      sql = sql & vbCrLf & ",  case when (select sum(annoprecedente) as expr1 "
      sql = sql & vbCrLf & " from TmpBilancio "
      sql = sql & vbCrLf & " where "
      sql = sql & vbCrLf & " TmpBilancio.idgruppocoge=" & Id_GruppoRimanenze()

      sql = sql & vbCrLf & " and TmpBilancio.idprogettorendiconto = progetti.Id "
      sql = sql & vbCrLf & ") is null then 0 else "
      sql = sql & vbCrLf & " cast((select sum(annoprecedente) as expr1 "
      sql = sql & vbCrLf & " from TmpBilancio "
      sql = sql & vbCrLf & " where "
      sql = sql & vbCrLf & " TmpBilancio.idgruppocoge=" & Id_GruppoRimanenze()

      sql = sql & vbCrLf & " and TmpBilancio.idprogettorendiconto = progetti.Id "
      sql = sql & vbCrLf & ")  AS decimal(18, 2)) "
      sql = sql & vbCrLf & " end "
      sql = sql & vbCrLf & " as annoprecedente "


      sql = sql & vbCrLf & " FROM "
      sql = sql & vbCrLf & " progetti "
      sql = sql & vbCrLf & " where "

      sql = sql & vbCrLf & " not "
      sql = sql & vbCrLf & "  progetti.id=10000001"


      sql = sql & vbCrLf & " group BY "
      sql = sql & vbCrLf & " progetti.Id, "
      sql = sql & vbCrLf & " progetti.titolobreve "
      ' Rows are ordered by short title first. The amount, descending, only orders projects that
      ' share a title.
      sql = sql & vbCrLf & " ORDER BY "
      sql = sql & vbCrLf & " progetti.titolobreve, "
      sql = sql & vbCrLf & " ParzialeEuroConto desc "

      rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
      If rrcd1.EOF = True Then

      Else
         ' Row 7 is the heading row. Column 4 shows DataFine, column 5 the prior year, and row 8
         ' is left empty.
         Riga = 7
         MyXl.Application.Cells(Riga, 2).Value = "Progetto"

         MyXl.Application.Cells(Riga, 4).Value = DataFine

         MyXl.Application.Cells(Riga, 5).Value = "Es. Prec."

         numero1 = " "
         numero3 = " "
         numero2 = " "
         ' Riga is incremented before each write, so the first project lands on row 10.
         Riga = 9

         While rrcd1.EOF = False

            With rrcd1
               Riga = Riga + 1
               ' Fields 1 and 2 (title, account name) go to columns 2 and 3. Field 0, the Id, is
               ' not written.
               For N = 1 To 2
                  MyXl.Application.Cells(Riga, N + 1).Value = rrcd1.Fields(N).Value
               Next N

               MyXl.Application.Cells(Riga, 4).Value = rrcd1.Fields(3).Value
               MyXl.Application.Cells(Riga, 5).Value = rrcd1.Fields(4).Value


               .MoveNext()
            End With
         End While

         ' Riga exceeds 9 only if at least one project row was written. Otherwise no total row
         ' appears.
         If Riga > 9 Then

            ' One blank row is left before the total. Example: three projects fill rows 10 to 12,
            ' the total goes on row 14, and the formula is =sum(D8:D13).
            Riga = Riga + 2

            Stringa = "=sum(D8:D" & Riga - 1 & ") "

            MyXl.Application.Cells(Riga, 4).Value = Stringa
            MyXl.Application.Cells(Riga, 2).Value = "Totale  "
            Stringa = "=sum(E8:E" & Riga - 1 & ") "

            MyXl.Application.Cells(Riga, 5).Value = Stringa

            ' Bold is set across columns 1 to 9 of the total row, wider than the five columns
            ' filled.
            For N = 1 To 9
               MyXl.Application.Cells(Riga, N).Font.Bold = True
            Next N
         End If
         rrcd1.Close()
      End If

      Close_rrcd()
      MyXl.Application.Visible = False
   End Sub


End Module
