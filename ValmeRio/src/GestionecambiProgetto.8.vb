' Rebalances debit (Dare) and credit (Avere) rows per transaction and site by pushing any leftover
' difference onto one row, and the euro variant then copies the corrected euro amounts into the
' Rendiconto columns. Both routines first put 0.01 into a side that is zero when the row has an
' amount only on the other side. They then group rows by NumeroTransazione and idsede, keep the
' groups whose debit-minus-credit sum is not zero, and add that difference to the largest amount
' on the short side. They share the connection cn, the sql string, rrcd13, the table name in
' NomeContabilità and the optional project filter built from C_Progetto, S_Unione and
' Stringa_Unione.
Imports ADODB


Partial Module GestionecambiProgetto
   ''' <summary>
   ''' Works on the DareBLoco and AvereBLoco columns. The group query is limited to datatransazione
   ''' between DataInizio and DataFine, but the two one-cent updates are limited only by the project
   ''' filter, so they also touch rows outside that range. The ByRef arguments are only read.
   ''' </summary>
   Public Sub ControllaArrotondamentoBilLoco(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef C_Progetto As Double)
      Dim W_IdTransazione As Long
      Dim Num_transazione As Integer
      Dim Id_Sede As Integer
      Dim Diff As Decimal

      ' When IsNt reports the table name as unset, it falls back to Partitadoppia. The assignment
      ' goes to shared state, so later calls see it too.
      If IsNt(NomeContabilità) Then
         NomeContabilità = "Partitadoppia"
      End If

      Dim rs As New Recordset

      'qui do il minimo valore di arrotondamento
      On Error Resume Next

      'queste quando c'è solo l'avere o solo il dare non vanno in pareggio allora gli metto 1 cent
      sql = " Update " & NomeContabilità & "  set DareBLoco = .01 where (DareBLoco = 0 and importodepositi > 0 and not AvereBLoco > 0) "
      ' When C_Progetto passes IsNt, the update is restricted to that project. Stringa_Unione is
      ' appended before the closing parenthesis, so it extends the same condition.
      If Not IsNt(C_Progetto) Then
         sql = sql & vbCrLf & " and "
         sql = sql & vbCrLf & " ( IdProgettoRendiconto = " & C_Progetto
         If S_Unione Then
            sql = sql & Stringa_Unione
         End If
         sql = sql & vbCrLf & ")"
      End If
      ' Failures of both one-cent updates are ignored by the Resume Next set above. Example: a row
      ' with DareBLoco 0, importodepositi 5 and AvereBLoco 0 gets DareBLoco 0.01. A row whose
      ' AvereBLoco is NULL is left alone, because NOT (NULL > 0) is not true in SQL.
      cn.Execute(sql)


      'queste quando c'è solo l'avere o solo il dare non vanno in pareggio allora gli metto 1 cent
      sql = " Update " & NomeContabilità & "  set AvereBLoco = .01 where (AvereBLoco = 0 and importoPrelievi > 0 and not DareBLoco > 0) "
      If Not IsNt(C_Progetto) Then
         sql = sql & vbCrLf & " and "
         sql = sql & vbCrLf & " ( IdProgettoRendiconto = " & C_Progetto
         If S_Unione Then
            sql = sql & Stringa_Unione
         End If
         sql = sql & vbCrLf & ")"
      End If
      cn.Execute(sql)


      ' From here a failure jumps to the handler at the end, which resumes at the statement after
      ' the failing one.
      On Error GoTo Errore_ControllaArrotondamentoBilLoco


      sql = "SELECT "
      sql = sql & vbCrLf & " sum(DareBLoco-AvereBLoco) as differenza,"
      sql = sql & vbCrLf & " NumeroTransazione,"
      sql = sql & vbCrLf & " idsede"
      sql = sql & vbCrLf & " FROM " & NomeContabilità & " "
      sql = sql & vbCrLf & " where "
      sql = sql & vbCrLf & " ( "
      sql = sql & vbCrLf & "datatransazione "
      sql = sql & vbCrLf & " between "
      sql = sql & StringaData(DataInizio)
      sql = sql & vbCrLf & " AND "
      sql = sql & StringaData(DataFine)
      sql = sql & vbCrLf & ")   "
      If Not IsNt(C_Progetto) Then
         sql = sql & vbCrLf & " and "
         sql = sql & vbCrLf & " ( IdProgettoRendiconto = " & C_Progetto
         If S_Unione Then
            sql = sql & Stringa_Unione
         End If
         sql = sql & vbCrLf & ")"
      End If

      sql = sql & vbCrLf & " group BY "
      sql = sql & vbCrLf & " NumeroTransazione,"
      sql = sql & vbCrLf & " idsede"
      ' The HAVING keeps only groups with a nonzero sum. A group whose sum is NULL fails both
      ' comparisons and is dropped.
      sql = sql & vbCrLf & " having"
      sql = sql & vbCrLf & " sum(DareBLoco-AvereBLoco) > 0 "
      sql = sql & vbCrLf & " or "
      sql = sql & vbCrLf & " sum(DareBLoco-AvereBLoco) < 0 "
      sql = sql & vbCrLf & " ORDER BY "
      sql = sql & vbCrLf & " NumeroTransazione,"
      sql = sql & vbCrLf & " idsede"


      ' A keyset cursor is used so that RecordCount gives the real row count after MoveLast.
      rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

      P = 0 : PP = 0
      If Not rs.EOF Then

         ' The cursor moves to the end so RecordCount is complete, then moves back to the first
         ' row for the loop. Example: 4 unbalanced groups give P = 2500.
         rs.MoveLast()

         P = rs.RecordCount

         P = Math.Round(10000 / P, 6)
         rs.MoveFirst()
      End If
      On Error GoTo Errore_ControllaArrotondamentoBilLoco

      Diff = 0

      ' An empty result closes rs and jumps past the rs.Close below, so the recordset is not
      ' closed twice.
      If rs.EOF Then
         rs.Close()
         GoTo EndControllaArrotondamentoBilLoco
      Else
         While Not rs.EOF
            Num_transazione = rs("numerotransazione").Value
            Id_Sede = rs("idsede").Value
            Diff = rs("Differenza").Value
            If Not IsNt(Diff) Then
               sql = "select idtransazione, "
               ' Diff is sum(Dare - Avere). A negative value means credit exceeds debit, so -Diff
               ' is added to the largest positive DareBLoco of that transaction and site. Example:
               ' Dare 100.00 and Avere 100.02 give Diff -0.02, so the largest DareBLoco goes from
               ' 100.00 to 100.02. If no row qualifies, the group stays unbalanced.
               If Diff < 0 Then
                  sql = sql & vbCrLf & " DareBLoco"
                  sql = sql & vbCrLf & " from " & NomeContabilità
                  sql = sql & vbCrLf & " where "
                  sql = sql & vbCrLf & " NumeroTransazione = " & Num_transazione
                  sql = sql & vbCrLf & " and idsede = " & Id_Sede
                  sql = sql & vbCrLf & " and DareBLoco > 0 and not DareBLoco is null "
                  sql = sql & vbCrLf & " order by DareBLoco desc"

                  rrcd13.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                  If Not rrcd13.EOF Then
                     rrcd13.MoveFirst()
                     W_IdTransazione = rrcd13("idtransazione").Value.ToString
                     rrcd13.Fields("DareBLoco").Value = rrcd13("DareBLoco").Value + (Diff * -1)
                     Cn_rrcd1Update(rrcd13)
                  End If
               Else
                  ' A positive Diff means debit exceeds credit, so Diff is added to the nonzero
                  ' AvereBLoco that sorts first in descending order. Example: Dare 50.01 and Avere
                  ' 50.00 give Diff 0.01, so AvereBLoco 50.00 becomes 50.01.
                  sql = sql & vbCrLf & " AvereBLoco"
                  sql = sql & vbCrLf & " from " & NomeContabilità
                  sql = sql & vbCrLf & " where "
                  sql = sql & vbCrLf & " NumeroTransazione = " & Num_transazione
                  sql = sql & vbCrLf & " and idsede = " & Id_Sede
                  sql = sql & vbCrLf & " and AvereBLoco <> 0 and not AvereBLoco is null"
                  sql = sql & vbCrLf & " order by AvereBLoco desc "
                  rrcd13.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                  If Not rrcd13.EOF Then
                     rrcd13.MoveFirst()
                     W_IdTransazione = rrcd13("idtransazione").Value.ToString
                     rrcd13.Fields("AvereBLoco").Value = rrcd13("AvereBLoco").Value + Diff
                     Cn_rrcd1Update(rrcd13)
                  End If
               End If
               ' rrcd13 is reopened for every group, so it is closed here on both branches before
               ' the next row.
               rrcd13.Close()
            End If

            ' This Resume Next stays in force for every later iteration and the rest of the
            ' routine. Errors there are skipped without reaching the handler.
            On Error Resume Next

            ' PP grows by P for each group and drops back to P once it passes 10000. With 4 groups
            ' it reads 2500, 5000, 7500, 10000.
            PP = PP + P
            If PP > 10000 Then PP = P

            rs.MoveNext()
         End While
      End If
      rs.Close()

      Exit Sub

Errore_ControllaArrotondamentoBilLoco:
      ' Stop halts in the debugger when one is attached. Resume Next then continues with the
      ' statement after the one that failed.
      If System.Diagnostics.Debugger.IsAttached Then Stop
      Resume Next
EndControllaArrotondamentoBilLoco:
   End Sub
   ''' <summary>
   ''' Applies the same scheme to Eurodepositi and EuroPrelievi, where the group sum is eurodepositi
   ''' minus europrelievi. Option5 makes the date range apply to DataReport instead of
   ''' datatransazione. It then copies the euro columns into AvereRendiconto and DareRendiconto.
   ''' </summary>
   Public Sub ControllaArrotondamentoSoloDare_Avere(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef C_Progetto As Double, ByRef Option5 As Boolean)
      'quindi qui facciamo solo il controllo del dare e dell'avere in euro
      'quelli teorici hanno lo stesso risultato perchè sono raagguagliati alla valuta di contabilità che è l'euro
      Dim W_IdTransazione As Long
      Dim Num_transazione As Integer
      Dim Id_Sede As Integer
      Dim Diff As Decimal
      Dim datalimitecambio As String

      If IsNt(NomeContabilità) Then
         NomeContabilità = "Partitadoppia"
      End If
      ' This value is appended to the group query's WHERE clause as returned, without going
      ' through StringaData.
      datalimitecambio = DataStartElaborazioneCambi()

      Dim rs As New Recordset

      'qui do il minimo valore di arrotondamento
      On Error Resume Next

      'queste quando c'è solo l'avere o solo il dare non vanno in pareggio allora gli metto 1 cent
      sql = " Update " & NomeContabilità & "  set Eurodepositi = .01 where (eurodepositi = 0 and importodepositi > 0 and not EuroPrelievi > 0) "
      ' These one-cent updates are limited to rows dated after Id_DataBilancio and, when given, to
      ' the project filter. They ignore DataInizio, DataFine and Option5.
      sql = sql & vbCrLf & " and"
      sql = sql & vbCrLf & " ( datatransazione "
      sql = sql & vbCrLf & " > " & StringaData(Id_DataBilancio)
      sql = sql & vbCrLf & ") "
      If Not IsNt(C_Progetto) Then
         sql = sql & vbCrLf & " and "
         sql = sql & vbCrLf & " ( idprogettorendiconto = " & C_Progetto
         If S_Unione Then
            sql = sql & Stringa_Unione
         End If
         sql = sql & vbCrLf & ")"
      End If
      cn.Execute(sql)


      'queste quando c'è solo l'avere o solo il dare non vanno in pareggio allora gli metto 1 cent
      sql = " Update " & NomeContabilità & "  set EuroPrelievi = .01 where (euroPrelievi = 0 and importoPrelievi > 0 and not EuroDepositi > 0) "
      sql = sql & vbCrLf & " and"
      sql = sql & vbCrLf & " ( datatransazione "
      sql = sql & vbCrLf & " > " & StringaData(Id_DataBilancio)
      sql = sql & vbCrLf & ") "
      If Not IsNt(C_Progetto) Then
         sql = sql & vbCrLf & " and "
         sql = sql & vbCrLf & " ( idprogettorendiconto = " & C_Progetto
         If S_Unione Then
            sql = sql & Stringa_Unione
         End If
         sql = sql & vbCrLf & ")"
      End If
      cn.Execute(sql)


      On Error GoTo Errore_ControllaArrotondamentoBilLoco


      sql = "SELECT "
      sql = sql & vbCrLf & " sum(eurodepositi-europrelievi) as differenza,"
      sql = sql & vbCrLf & " NumeroTransazione,"
      sql = sql & vbCrLf & " idsede"
      sql = sql & vbCrLf & " FROM " & NomeContabilità & " "
      sql = sql & vbCrLf & " where "
      sql = sql & vbCrLf & " ( "
      If Option5 Then
         sql = sql & vbCrLf & "DataReport "
      Else
         sql = sql & vbCrLf & "datatransazione "
      End If
      sql = sql & vbCrLf & " between "
      sql = sql & StringaData(DataInizio)
      sql = sql & vbCrLf & " AND "
      sql = sql & StringaData(DataFine)
      ' The DataTransazione bound from DataStartElaborazioneCambi applies in addition to the
      ' chosen range, whatever Option5 is.
      sql = sql & vbCrLf & ") and ("
      sql = sql & vbCrLf & " DataTransazione "
      sql = sql & vbCrLf & " > " & datalimitecambio
      sql = sql & vbCrLf & " ) "
      If Not IsNt(C_Progetto) Then
         sql = sql & vbCrLf & " and "
         sql = sql & vbCrLf & " ( idprogettorendiconto = " & C_Progetto
         If S_Unione Then
            sql = sql & Stringa_Unione
         End If
         sql = sql & vbCrLf & ")"
      End If

      sql = sql & vbCrLf & " group BY "
      sql = sql & vbCrLf & " NumeroTransazione,"
      sql = sql & vbCrLf & " idsede"
      sql = sql & vbCrLf & " having"
      sql = sql & vbCrLf & " sum(eurodepositi-europrelievi) > 0 "
      sql = sql & vbCrLf & " or "
      sql = sql & vbCrLf & " sum(eurodepositi-europrelievi) < 0 "
      sql = sql & vbCrLf & " ORDER BY "
      sql = sql & vbCrLf & " NumeroTransazione,"
      sql = sql & vbCrLf & " idsede"
      rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

      P = 0 : PP = 0
      If Not rs.EOF Then

         rs.MoveLast()

         P = rs.RecordCount

         P = Math.Round(10000 / P, 6)
         rs.MoveFirst()
      End If
      ' Both bars are shown on the first form that IsLd reports as loaded, checked in this order.
      ' Only ProgressBar1 receives values in the loop.
      If IsLd("Gestione_BudgetReportAndSAL") Then

         Gestione_BudgetReportAndSAL.ProgressBar1.Visible = True
         Gestione_BudgetReportAndSAL.ProgressBar2.Visible = True
      Else

         If IsLd("Gestione_BudgetReportAndSALExtra") Then

            Gestione_BudgetReportAndSALExtra.ProgressBar1.Visible = True
            Gestione_BudgetReportAndSALExtra.ProgressBar2.Visible = True
         Else
            If IsLd("Gestione_AnalisiONG") Then

               Gestione_AnalisiONG.ProgressBar1.Visible = True
               Gestione_AnalisiONG.ProgressBar2.Visible = True
            End If
         End If
      End If
      On Error GoTo Errore_ControllaArrotondamentoBilLoco

      Diff = 0
      If rs.EOF Then
         ' With no unbalanced groups this skips the loop and goes on to close the recordset and
         ' run the two Rendiconto updates below.
         GoTo ChiusuraControllaArrotondamentoSoloDare_Avere
      Else
         While Not rs.EOF
            Num_transazione = rs("numerotransazione").Value
            Id_Sede = rs("idsede").Value
            Diff = rs("Differenza").Value
            If Not IsNt(Diff) Then
               sql = "select idtransazione, "
               ' This is the same correction as in the routine above, on the euro columns. A
               ' negative Diff is added as -Diff to the largest positive eurodepositi. A positive
               ' Diff is added to the europrelievi that sorts first among the nonzero ones.
               If Diff < 0 Then
                  sql = sql & vbCrLf & " eurodepositi"
                  sql = sql & vbCrLf & " from " & NomeContabilità
                  sql = sql & vbCrLf & " where "
                  sql = sql & vbCrLf & " NumeroTransazione = " & Num_transazione
                  sql = sql & vbCrLf & " and idsede = " & Id_Sede
                  sql = sql & vbCrLf & " and eurodepositi > 0 and not eurodepositi is null "
                  sql = sql & vbCrLf & " order by eurodepositi desc"

                  rrcd13.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                  If Not rrcd13.EOF Then
                     rrcd13.MoveFirst()
                     W_IdTransazione = rrcd13("idtransazione").Value.ToString
                     rrcd13.Fields("eurodepositi").Value = rrcd13("eurodepositi").Value + (Diff * -1)
                     Cn_rrcd1Update(rrcd13)
                  End If
               Else
                  sql = sql & vbCrLf & " EuroPrelievi"
                  sql = sql & vbCrLf & " from " & NomeContabilità
                  sql = sql & vbCrLf & " where "
                  sql = sql & vbCrLf & " NumeroTransazione = " & Num_transazione
                  sql = sql & vbCrLf & " and idsede = " & Id_Sede
                  sql = sql & vbCrLf & " and europrelievi <> 0 and not europrelievi is null"
                  sql = sql & vbCrLf & " order by europrelievi desc "
                  rrcd13.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                  If Not rrcd13.EOF Then
                     rrcd13.MoveFirst()
                     W_IdTransazione = rrcd13("idtransazione").Value.ToString
                     rrcd13.Fields("europrelievi").Value = rrcd13("europrelievi").Value + Diff
                     Cn_rrcd1Update(rrcd13)
                  End If
               End If
               rrcd13.Close()
            End If

            On Error Resume Next

            PP = PP + P
            If PP > 10000 Then PP = P

            ' When Gestione_BudgetTabUn is loaded, no bar is updated, even if another form is
            ' loaded too. Otherwise the first loaded form, in the same order as above, gets
            ' CInt(PP), for example 2500.
            If IsLd("Gestione_BudgetTabUn") Then
            Else
               If IsLd("Gestione_BudgetReportAndSAL") Then
                  Gestione_BudgetReportAndSAL.ProgressBar1.Value = CInt(PP)
               Else

                  If IsLd("Gestione_BudgetReportAndSALExtra") Then
                     Gestione_BudgetReportAndSALExtra.ProgressBar1.Value = CInt(PP)
                  Else
                     If IsLd("Gestione_AnalisiONG") Then
                        Gestione_AnalisiONG.ProgressBar1.Value = CInt(PP)
                     End If
                  End If
               End If
            End If

            rs.MoveNext()
         End While
      End If
' This label is reached both after the loop and from the empty-result jump, so the two Rendiconto
' updates run in either case.
ChiusuraControllaArrotondamentoSoloDare_Avere:
      rs.Close()

      ' These updates run after the corrections, so the Rendiconto columns take the adjusted euro
      ' amounts. Only rows whose Isovaluta matches 'euro', dated after F_DataBilancio() and not
      ' already equal are changed. A NULL on either side makes the inequality not true, so that
      ' row is skipped.
      sql = " Update " & NomeContabilità & "  set AvereRendiconto = EuroPrelievi where Isovaluta like 'euro' and not AvereRendiconto = EuroPrelievi "
      sql = sql & vbCrLf & " and"
      sql = sql & vbCrLf & " ( datatransazione "
      sql = sql & vbCrLf & " > " & StringaData(F_DataBilancio())
      sql = sql & vbCrLf & ") "
      If Not IsNt(C_Progetto) Then
         sql = sql & vbCrLf & " and "
         sql = sql & vbCrLf & " ( idprogettorendiconto = " & C_Progetto
         If S_Unione Then
            sql = sql & Stringa_Unione
         End If
         sql = sql & vbCrLf & ")"
      End If
      cn.Execute(sql)

      sql = " Update " & NomeContabilità & "  set DareRendiconto = EuroDepositi where Isovaluta like 'euro' and not DareRendiconto = EuroDepositi "
      sql = sql & vbCrLf & " and"
      sql = sql & vbCrLf & " ( datatransazione "
      sql = sql & vbCrLf & " > " & StringaData(F_DataBilancio())
      sql = sql & vbCrLf & ") "
      If Not IsNt(C_Progetto) Then
         sql = sql & vbCrLf & " and "
         sql = sql & vbCrLf & " ( idprogettorendiconto = " & C_Progetto
         If S_Unione Then
            sql = sql & Stringa_Unione
         End If
         sql = sql & vbCrLf & ")"
      End If
      cn.Execute(sql)
      Exit Sub

' Errors from the group loop before the first Resume Next, and from setup, land here and resume at
' the next statement.
Errore_ControllaArrotondamentoBilLoco:
      If System.Diagnostics.Debugger.IsAttached Then Stop
      Resume Next
EndControllaArrotondamentoBilLoco:
   End Sub

End Module
