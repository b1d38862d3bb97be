' Writes the heading rows of a ledger-and-account balance report into an Excel worksheet through
' automation, reading the current record of rrcd1 and advancing the shared row cursor Riga.
' Intestazione_Conto_Saldi starts each account block and calls Intestazione_MastroSaldi whenever
' the ledger group in memoria_Mastro differs from the record's "gruppi". That call first closes
' the previous ledger with a total row, then writes optional project and branch rows and the new
' ledger row. Labels are Italian when Id_LinguaClient is "IT" and English otherwise.
Partial Module Per_Excel_Conti

    Sub Intestazione_MastroSaldi()

        ' Any failing statement is skipped and execution continues with the next one, so a bad
        ' cell or field access leaves the row partly written rather than stopping the report.
        On Error Resume Next

        ' The total row is written only when z1, the count of account total rows collected for the
        ' previous ledger, is set.
        If IsNt(z1) = False Then
            Riga = Riga + 2
            i = 1
            Do Until i > 16
                MyXl.Application.Cells(Riga, i).Select()
                MyXl.Application.Cells(Riga, i).Font.Bold = True
                i += 1
            Loop
            Select Case Id_LinguaClient
                Case "IT"
                    MyXl.Application.Cells(Riga, 1).Value = "Totale  " & memoria_Mastro
                Case Else
                    MyXl.Application.Cells(Riga, 1).Value = "Total  " & memoria_Mastro
            End Select
            ' Builds Excel formulas rather than values, so the ledger total follows later edits to
            ' the account totals; with z1 = 3 and rows 10, 25, 40 the E column gets
            ' "=E10+E25+E40".
            Stringa1 = "=E" & ArrayRigheTotaliMastri(1)
            Stringa2 = "=F" & ArrayRigheTotaliMastri(1)
            Stringa3 = "=H" & ArrayRigheTotaliMastri(1)
            Stringa4 = "=I" & ArrayRigheTotaliMastri(1)
            If z1 > 1 Then
                For N = 2 To z1
                    Stringa1 = Stringa1 & "+E" & ArrayRigheTotaliMastri(N)
                    Stringa2 = Stringa2 & "+F" & ArrayRigheTotaliMastri(N)
                    Stringa3 = Stringa3 & "+H" & ArrayRigheTotaliMastri(N)
                    Stringa4 = Stringa4 & "+I" & ArrayRigheTotaliMastri(N)
                Next
            End If
            MyXl.Application.Cells(Riga, 5).Value = Stringa1
            MyXl.Application.Cells(Riga, 6).Value = Stringa2
            MyXl.Application.Cells(Riga, 8).Value = Stringa3
            MyXl.Application.Cells(Riga, 9).Value = Stringa4
            ' Clearing the count and entries 0 to 500 lets the next ledger start summing from an
            ' empty list of rows.
            z1 = 0
            For i = 0 To 500
                ArrayRigheTotaliMastri(i) = 0
            Next
        End If

        ' Leaves a blank row between the previous ledger total and the new headings.
        Riga += 2

        ' The project and branch rows are added only when a project or branch filter is set, and
        ' take their text from the current record.
        If IsNt(Id_Progetto) = False Then
            For N = 1 To 16
                MyXl.Application.Cells(Riga, N).Select()
                MyXl.Application.Cells(Riga, N).Font.Bold = True
                With MyXl.Application.Selection.Font
                    .NAME = "Times New Roman"
                    .Size = 18
                End With
                With MyXl.Application.Selection.Interior
                    .ColorIndex = 46
                End With
            Next
            Select Case Id_LinguaClient
                Case "IT"
                    MyXl.Application.Cells(Riga, 1).Value = "Progetto :"
                Case Else
                    MyXl.Application.Cells(Riga, 1).Value = "Project  :"
            End Select
            With rrcd1
                MyXl.Application.Cells(Riga, 2).Value = .Fields("titolobreve").Value
            End With
            Riga += 1
        End If
        If IsNt(Id_sede) = False Then
            For N = 1 To 16
                MyXl.Application.Cells(Riga, N).Select()
                MyXl.Application.Cells(Riga, N).Font.Bold = True
                With MyXl.Application.Selection.Font
                    .NAME = "Times New Roman"
                    .Size = 18
                End With
                With MyXl.Application.Selection.Interior
                    .ColorIndex = 46
                End With
            Next
            Select Case Id_LinguaClient
                Case "IT"
                    MyXl.Application.Cells(Riga, 1).Value = "Sede :"
                Case Else
                    MyXl.Application.Cells(Riga, 1).Value = "Branch"
            End Select
            With rrcd1
                MyXl.Application.Cells(Riga, 2).Value = .Fields("Città").Value
            End With
            Riga += 1
        End If
        ' Stored before the ledger row is written, so the next account header can detect a group
        ' change and the next total row can label itself with this group.
        memoria_Mastro = rrcd1.Fields("gruppi").Value
        Riga += 1
        ' Ledger headings use 18 point text and fill colour 46, while account headings use 12
        ' point and colour 44, to set the two levels apart.
        For N = 1 To 16
            MyXl.Application.Cells(Riga, N).Select()
            MyXl.Application.Cells(Riga, N).Font.Bold = True
            With MyXl.Application.Selection.Font
                .NAME = "Times New Roman"
                .Size = 18
            End With
            With MyXl.Application.Selection.Interior
                .ColorIndex = 46
            End With
        Next
        Select Case Id_LinguaClient
            Case "IT"
                MyXl.Application.Cells(Riga, 1).Value = "Mastro :"
            Case Else
                MyXl.Application.Cells(Riga, 1).Value = "Ledger  :"
        End Select
        With rrcd1
            MyXl.Application.Cells(Riga, 2).Value = .Fields("IdGruppi").Value & "  " & .Fields("category").Value & "  " & .Fields("gruppi").Value
        End With

        Riga += 1
        ' The first row after the ledger heading.
        RigaInizioMastro = Riga


    End Sub

    Sub Intestazione_Conto_Saldi()


        ' Clears the per-account memories so each account block starts without carried-over
        ' currency, project or branch values.
        MemoriaValutaDes = ""
        MemoriaProgetto = 0
        MemoriaSede = 0


        ' When a ledger is already in progress, two rows are skipped before the new account; the
        ' first account of the report takes the Else branch without that gap.
        If IsNt(memoria_Mastro) = False Then
            Riga += 2
            RigaInizioConto = Riga

            If memoria_Mastro <> rrcd1.Fields("gruppi").Value Or IsNt(memoria_Mastro) Then
                Intestazione_MastroSaldi()
            End If

            ' The account key here joins group id and subgroup, while the Else branch keeps only
            ' the subgroup.
            memoria_Conto = rrcd1.Fields("IdGruppi").Value & " " & rrcd1.Fields("sottogruppi").Value

            For N = 1 To 16
                MyXl.Application.Cells(Riga, N).Select()
                MyXl.Application.Cells(Riga, N).Font.Bold = True
                With MyXl.Application.Selection.Font
                    .NAME = "Times New Roman"
                    .Size = 12
                End With
                With MyXl.Application.Selection.Interior
                    .ColorIndex = 44
                End With
            Next
        Else
            memoria_Conto = rrcd1.Fields("sottogruppi").Value
            ' memoria_Mastro is unset in this branch, so the IsNt test holds and the ledger
            ' heading is requested before the first account.
            If memoria_Mastro <> rrcd1.Fields("gruppi").Value Or IsNt(memoria_Mastro) Then
                Intestazione_MastroSaldi()
            End If

            memoria_Conto = rrcd1.Fields("sottogruppi").Value

            For N = 1 To 16
                MyXl.Application.Cells(Riga, N).Select()
                MyXl.Application.Cells(Riga, N).Font.Bold = True
                With MyXl.Application.Selection.Font
                    .NAME = "Times New Roman"
                    .Size = 12
                End With
                With MyXl.Application.Selection.Interior
                    .ColorIndex = 44
                End With
            Next
        End If
        Select Case Id_LinguaClient
            Case "IT"
                MyXl.Application.Cells(Riga, 1).Value = "Conto :"
            Case Else
                MyXl.Application.Cells(Riga, 1).Value = "Account"
        End Select
        With rrcd1
            MyXl.Application.Cells(Riga, 2).Value = .Fields("Number").Value & "  " & rrcd1.Fields("sottogruppi").Value
        End With
        Riga += 1
        ' Overwrites the earlier value so it marks the first detail row under the account heading.
        RigaInizioConto = Riga

    End Sub
End Module
