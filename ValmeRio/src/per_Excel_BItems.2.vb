' Writes an account header row into the Excel worksheet held by MyXl, taking its values from the
' current record of rrcd1. PrIntestazione_Conto is for the plain report and
' PrIntestazione_Conto_Saldi is for the balances report. The two subs differ only in which
' master-header sub they call. Each one clears the MemoriaValuta, MemoriaProgetto and MemoriaSede
' trackers and, when the group has changed, calls the master-header sub first. It then formats and
' fills the row at Riga and moves Riga and RigaInizioConto past it, so callers must position rrcd1
' on the account's record beforehand.
Partial Module Per_Excel_BItems

    Public Sub PrIntestazione_Conto()
        MemoriaValuta = 0
        MemoriaProgetto = 0
        MemoriaSede = 0
        'Stampa intestazioni bilancio
        If Not IsNt(memoria_Mastro) Then
            Riga = Riga + 2
            RigaInizioConto = Riga

            ' The master header is written before the account row, so any change it makes to Riga
            ' decides where this row lands.
            If memoria_Mastro <> rrcd1.Fields("gruppi").Value Or IsNt(memoria_Mastro) Then
                PrIntestazione_Mastro()
            End If

            ' The remembered account key takes the form "IdGruppi sottogruppi" here, but only
            ' sottogruppi in the other branch.
            memoria_Conto = rrcd1.Fields("IdGruppi").Value & " " & rrcd1.Fields("sottogruppi").Value

            For N = 1 To 16
                ' Each cell is selected first because the Font and Interior settings below act on
                ' Selection, not on the cell itself.
                MyXl.Application.Cells(Riga, N).Select()
                MyXl.Application.Cells(Riga, N).Font.Bold = True
                With MyXl.Application.Selection.Font
                    .NAME = "Times New Roman"
                    .Size = 12
                End With
                With MyXl.Application.Selection.Interior
                    .ColorIndex = 41
                End With
            Next

        Else
            If memoria_Mastro <> rrcd1.Fields("gruppi").Value Or IsNt(memoria_Mastro) Then
                PrIntestazione_Mastro()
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
                    .ColorIndex = 41
                End With
            Next


        End If

        MyXl.Application.Cells(Riga, 1).Value = "Conto :"
        With rrcd1
            ' Column 2 holds the account Number and its sottogruppi description, joined by two
            ' spaces.
            MyXl.Application.Cells(Riga, 2).Value = rrcd1.Fields("Number").Value & "  " & rrcd1.Fields("sottogruppi").Value
        End With

        ' The account's detail lines start on the row after the header, and RigaInizioConto
        ' records that row.
        Riga = Riga + 1
        RigaInizioConto = Riga

    End Sub



    Public Sub PrIntestazione_Conto_Saldi()
        'Stampa intestazioni bilancio Saldi
        MemoriaValuta = 0
        MemoriaProgetto = 0
        MemoriaSede = 0

        If Not IsNt(memoria_Mastro) Then
            Riga = Riga + 2
            RigaInizioConto = Riga

            If memoria_Mastro <> rrcd1.Fields("gruppi").Value Or IsNt(memoria_Mastro) Then
                PrIntestazione_MastroSaldi()
            End If

            memoria_Conto = rrcd1.Fields("IdGruppi").Value & " " & rrcd1.Fields("sottogruppi").Value


            For N = 1 To 16
                MyXl.Application.Cells(Riga, N).Select()
                MyXl.Application.Cells(Riga, N).Font.Bold = True
                With MyXl.Application.Selection.Font
                    .NAME = "Times New Roman"
                    .Size = 12
                End With

                With MyXl.Application.Selection.Interior
                    .ColorIndex = 41
                End With
            Next

        Else

            memoria_Conto = rrcd1.Fields("sottogruppi").Value

            ' This branch calls PrIntestazione_MastroSaldi instead of PrIntestazione_Mastro, and
            ' otherwise follows the same steps as PrIntestazione_Conto.
            If memoria_Mastro <> rrcd1.Fields("gruppi").Value Or IsNt(memoria_Mastro) Then
                PrIntestazione_MastroSaldi()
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
                    .ColorIndex = 41
                End With
            Next

        End If

        MyXl.Application.Cells(Riga, 1).Value = "Conto :"
        With rrcd1
            MyXl.Application.Cells(Riga, 2).Value = rrcd1.Fields("Number").Value & "  " & rrcd1.Fields("sottogruppi").Value
        End With
        Riga = Riga + 1
        RigaInizioConto = Riga

    End Sub

End Module
