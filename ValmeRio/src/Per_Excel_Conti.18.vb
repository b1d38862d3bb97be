' Writes, into the Excel workbook held by MyXl, the heading block that opens one group of account
' entries, reading every value from the current record of the shared recordset rrcd1. For each
' active grouping flag (project, branch, administrative branch, currency) it adds one bold, shaded
' banner row. It then copies that record's grouping keys into module-level variables and writes a
' column header row in Italian or English. The shared row cursor Riga moves down one for each row
' written, and RigaInizioSConto is left pointing at the first row below the header.
Partial Module Per_Excel_Conti
    ''' <summary>
    ''' Each row is written after Riga is incremented, so on entry Riga must hold the last row
    ''' already used. For example, with Riga = 10 and only project and currency grouping active, the
    ''' banners go to rows 11 and 12, the header to row 13, and both Riga and RigaInizioSConto end
    ''' at 14.
    ''' </summary>
    Sub Intestazione_SContoRaggruppa()
        Dim rs As ADODB.Recordset

        ' The four flags are tested independently, so several banners can stack one below another,
        ' always in the order project, branch, administrative branch, currency.
        If IsNothing.IsNt(RaggruppaProgetto) = False Then  'Raggruppato Per Progetto
            Riga = Riga + 1
            For N = 1 To 26
                ' Select is needed because the Font and Interior blocks below act on
                ' MyXl.Application.Selection rather than on the cell itself. Without it the
                ' formatting would land on whatever cell was selected before.
                MyXl.Application.Cells(Riga, N).Select()
                MyXl.Application.Cells(Riga, N).Font.Bold = True
                With MyXl.Application.Selection.Font
                    .NAME = "Times New Roman"
                    .Size = 8
                End With
                With MyXl.Application.Selection.Interior
                    .ColorIndex = 36
                End With
            Next
            MyXl.Application.Cells(Riga, 1).Select()
            ' In every banner, column 1 holds BudgetItem, column 2 a label and column 3 the
            ' group's value.
            MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields("BudgetItem").Value 'sc. padre

            ' Any language code other than "IT" gets the English label.
            Select Case Id_LinguaClient
                Case "IT"
                    MyXl.Application.Cells(Riga, 2).Value = "Progetto :"
                Case Else
                    MyXl.Application.Cells(Riga, 2).Value = "Project  :"
            End Select


            rs = rrcd1
            ' The field is read by position, not by name. ADODB indexes are zero-based, so this is
            ' the 19th column of the query, and reordering the query's select list changes what
            ' appears here.
            MyXl.Application.Cells(Riga, 3).Value = rs.Fields(18).Value 'NomeDelProgetto
            ' rs is only a second reference to rrcd1, so clearing it does not close rrcd1 or move
            ' it off its current record.
            rs = Nothing
        End If

        If IsNothing.IsNt(RaggruppaSede) = False Then ' sede
            Riga = Riga + 1
            For N = 1 To 26
                MyXl.Application.Cells(Riga, N).Select()
                MyXl.Application.Cells(Riga, N).Font.Bold = True
                With MyXl.Application.Selection.Font
                    .NAME = "Times New Roman"
                    .Size = 8
                End With
                With MyXl.Application.Selection.Interior
                    .ColorIndex = 36
                End With
            Next

            MyXl.Application.Cells(Riga, 1).Select()
            MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields("BudgetItem").Value 'sc. padre

            Select Case Id_LinguaClient
                Case "IT"
                    MyXl.Application.Cells(Riga, 2).Value = "Sede :"
                Case Else
                    MyXl.Application.Cells(Riga, 2).Value = "Branch:"
            End Select
            rs = rrcd1
            MyXl.Application.Cells(Riga, 3).Value = rs.Fields("Città").Value
            rs = Nothing
        End If


        ' This banner writes its values before the formatting loop instead of after it. Its label
        ' is the same for both languages.
        If IsNothing.IsNt(RaggruppaSedeAmm) = False Then  'sede amm.
            Riga = Riga + 1
            MyXl.Application.Cells(Riga, 1).Select()
            MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields("BudgetItem").Value 'sc.padre

            MyXl.Application.Cells(Riga, 2).Value = "Field  "
            MyXl.Application.Cells(Riga, 3).Value = rrcd1.Fields("sedeamministrativa").Value
            For N = 1 To 26
                MyXl.Application.Cells(Riga, N).Select()
                MyXl.Application.Cells(Riga, N).Font.Bold = True
                With MyXl.Application.Selection.Font
                    .NAME = "Times New Roman"
                    .Size = 8
                End With
                With MyXl.Application.Selection.Interior
                    .ColorIndex = 36
                End With
            Next
        End If

        If IsNothing.IsNt(RaggruppaValuta) = False Then 'valuta
            Riga = Riga + 1
            For N = 1 To 26
                MyXl.Application.Cells(Riga, N).Select()
                MyXl.Application.Cells(Riga, N).Font.Bold = True
                With MyXl.Application.Selection.Font
                    .NAME = "Times New Roman"
                    .Size = 8
                End With
                With MyXl.Application.Selection.Interior
                    .ColorIndex = 36
                End With
            Next


            MyXl.Application.Cells(Riga, 1).Select()
            MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields("BudgetItem").Value 'sc. padre
            Select Case Id_LinguaClient
                Case "IT"
                    MyXl.Application.Cells(Riga, 2).Value = "Valuta :"
                Case Else
                    MyXl.Application.Cells(Riga, 2).Value = "Curr   :"
            End Select
            rs = rrcd1
            ' The same "descrizione" field is also cached in MemoriaValutaDes below.
            MyXl.Application.Cells(Riga, 3).Value = rs.Fields("descrizione").Value
            rs = Nothing
        End If
        ' The keys are copied whether or not the matching grouping is active. They always reflect
        ' the record this heading was built from.
        memoria_SConto = rrcd1.Fields("dettagli").Value
        memoria_SConto = rrcd1.Fields("dettagli").Value
        MemoriaValutaDes = rrcd1.Fields("descrizione").Value
        MemoriaProgetto = rrcd1.Fields("idprogettorendiconto").Value
        MemoriaSede = rrcd1.Fields("IdSedeCompetenza").Value
        MemoriaSedeAmm = rrcd1.Fields("IdSedeAmm").Value

        ' Column 1 of the header row stays empty, and the 20 labels fill columns 2 to 21. Both
        ' language branches write the same number of labels in the same order, so data rows
        ' written below line up whichever language is set.
        Riga = Riga + 1
        Select Case Id_LinguaClient
            Case "IT"
                ' The header text is written but not formatted here, unlike the banner rows above.
                i = 2
                MyXl.Application.Cells(Riga, i).Value = "Data reg."
                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "Report Date"
                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "Record Nr. "
                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "Description "
                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "Ref. "
                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "Valuta "
                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = " Dare"
                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = " Avere"
                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = " Saldo progr."
                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "Dare €"
                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "Avere € "
                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = " Saldo progr. €"  'deve essere sempre in euro
                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "Spunta"
                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "Progetto"
                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "Sede Competenza"
                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "Sez. Iva"
                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "Tipo Iva "
                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "Numero Rep."
                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "Numero Fattura"
                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "Data Fattura"

            ' The English branch mirrors the Italian one label for label, so adding a column means
            ' adding it to both branches at the same position.
            Case Else
                i = 2
                MyXl.Application.Cells(Riga, i).Value = "Date"
                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "Report Date"
                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "Record Nr. "
                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "Description "
                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "Ref. "
                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "Curr "
                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = " Debit"
                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = " Credit"
                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = " Balance"
                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "Debit €"
                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "Credit € "
                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = " Balance €"
                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "Checked "
                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "Project"
                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "Branch"
                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "Vat Journal"
                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "Vat Kind "
                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "Vat Nr."
                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "Invoice Nr."
                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "Invoice Date"
        End Select

        ' RigaInizioSConto records the first row available for entry lines, one below the header
        ' row.
        Riga = Riga + 1
        RigaInizioSConto = Riga
        Exit Sub
        Resume Next
    End Sub

End Module
