' Writes ledger and account header rows, and ledger total rows, into an Excel sheet through MyXl
' from the current rrcd1 record. Riga is the shared row cursor that each routine advances before
' writing, so calls must follow record order. Intestazione_BI starts each account and calls
' Intestazione_BIMastro when the record's gruppi differs from memoria_Mastro.
' Intestazione_BIMastro first closes the previous ledger with a totals row built from
' ArrayRigheTotaliMastri, then prints project, branch and ledger headers. Labels are Italian when
' Id_LinguaClient is "IT" and English otherwise.
Partial Module Per_Excel_Conti
    ''' <summary>
    ''' memoria_Mastro holds the ledger last printed and is compared with each record's gruppi; the
    ''' RigaInizio fields hold the first row under the latest ledger and account headers.
    ''' </summary>
    Dim RigaInizioMastro As Integer, RigaInizioConto As Integer, memoria_Mastro As String, memoria_Conto As String, _
         MemoriaValutaDes As String, MemoriaProgetto As Integer, MemoriaSede As Integer
    ''' <summary>
    ''' Riga and the loop counters are module-wide, so Intestazione_BIMastro moves the same cursor
    ''' that Intestazione_BI then writes to.
    ''' </summary>
    Dim N As Short, z1 As Short, i As Short, Riga As Integer, Stringa1 As String, _
        Stringa2 As String, Stringa3 As String, Stringa4 As String

    ''' <summary>
    ''' Prints one account header, opening a new ledger first when the group changed; on return Riga
    ''' and RigaInizioConto point at the first detail row.
    ''' </summary>
    Sub Intestazione_BI()

        MemoriaValutaDes = ""
        MemoriaProgetto = 0
        MemoriaSede = 0

        'stampa intestazione sede
        If Not IsNt(Id_SedeAmm) Then

            Riga = Riga + 1
            Select Case Id_LinguaClient
                Case "IT"
                    MyXl.Application.Cells(Riga, 1).Value = "Sede Amministrativa  " & rrcd1.Fields("sedeamministrativa").Value
                Case Else
                    MyXl.Application.Cells(Riga, 1).Value = "Field           " & rrcd1.Fields("sedeamministrativa").Value
            End Select

            ' Each cell is selected before formatting because font and fill are set through
            ' Selection; without the Select, the formatting would land on whatever was selected
            ' before.
            For N = 1 To rrcd1.Fields.Count - 1
                MyXl.Application.Cells(Riga, N).Select()
                MyXl.Application.Cells(Riga, N).Font.Bold = True
                With MyXl.Application.Selection.Font
                    .NAME = "Times New Roman"
                    .Size = 12
                End With
                With MyXl.Application.Selection.Interior
                    .ColorIndex = 22
                End With
            Next
            Riga = Riga + 2
        End If

        ' With a ledger already remembered, the account row is placed two rows lower and the
        ' account memory is prefixed with IdGruppi.
        If Not IsNt(memoria_Mastro) Then
            Riga = Riga + 2
            RigaInizioConto = Riga
            ' A changed gruppi closes the old ledger and prints the new ledger header, which
            ' advances Riga, so the account row is formatted below it.
            If memoria_Mastro <> rrcd1.Fields("gruppi").Value Or IsNt(memoria_Mastro) Then
                Intestazione_BIMastro()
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
                    .ColorIndex = 44
                End With
            Next
        Else
            ' No gap is added here, so the account row goes at the row Riga holds after any ledger
            ' header.
            If memoria_Mastro <> rrcd1.Fields("gruppi").Value Or IsNt(memoria_Mastro) Then
                Intestazione_BIMastro()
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
                MyXl.Application.Cells(Riga, 1).Value = "Account :"
        End Select

        With rrcd1
            MyXl.Application.Cells(Riga, 2).Value = rrcd1.Fields("Number").Value & "  " & rrcd1.Fields("sottogruppi").Value
        End With
        Riga = Riga + 1
        ' Replaces the value set above, so detail rows start right under the account line.
        RigaInizioConto = Riga

    End Sub

    Sub Intestazione_BIMastro()
        ' A failing Excel or field call is skipped, and the row cursor still advances.
        On Error Resume Next
        If Not IsNt(z1) Then
            Riga = Riga + 2
            For i = 1 To 16
                MyXl.Application.Cells(Riga, i).Select()
                MyXl.Application.Cells(Riga, i).Font.Bold = True
            Next

            Select Case Id_LinguaClient
                Case "IT"
                    ' memoria_Mastro still names the previous ledger here, since it is only
                    ' replaced further down.
                    MyXl.Application.Cells(Riga, 5).Value = "Totale  " & memoria_Mastro
                Case Else
                    MyXl.Application.Cells(Riga, 5).Value = "Total  " & memoria_Mastro
            End Select

            ' Each total sums one column over the subtotal rows in entries 1 to z1; for example,
            ' z1 = 3 with rows 10, 25 and 40 gives =H10+H25+H40, and likewise for I, K and L.
            Stringa1 = "=H" & ArrayRigheTotaliMastri(1)
            Stringa2 = "=I" & ArrayRigheTotaliMastri(1)
            Stringa3 = "=K" & ArrayRigheTotaliMastri(1)
            Stringa4 = "=L" & ArrayRigheTotaliMastri(1)
            If z1 > 1 Then
                For N = 2 To z1
                    Stringa1 = Stringa1 & "+H" & ArrayRigheTotaliMastri(N)
                    Stringa2 = Stringa2 & "+I" & ArrayRigheTotaliMastri(N)
                    Stringa3 = Stringa3 & "+K" & ArrayRigheTotaliMastri(N)
                    Stringa4 = Stringa4 & "+L" & ArrayRigheTotaliMastri(N)
                Next
            End If

            ' Assigning a string that starts with = to Value makes Excel store it as a formula.
            MyXl.Application.Cells(Riga, 8).Value = Stringa1
            MyXl.Application.Cells(Riga, 9).Value = Stringa2
            MyXl.Application.Cells(Riga, 11).Value = Stringa3
            MyXl.Application.Cells(Riga, 12).Value = Stringa4

            ' The next ledger collects its own subtotal rows from index 1, so entries 0 to 500 are
            ' cleared.
            z1 = 0
            For i = 0 To 500
                ArrayRigheTotaliMastri(i) = 0
            Next i
        End If

        Riga = Riga + 2
        'stampa intestazione progetto
        If Not IsNt(Id_Progetto) Then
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
                MyXl.Application.Cells(Riga, 2).Value = .Fields("idprogetto").Value
            End With
            Riga = Riga + 1
        End If

        'stampa intestazione sede
        If Not IsNt(Id_sede) Then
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
                    MyXl.Application.Cells(Riga, 1).Value = "Branch:"
            End Select
            With rrcd1
                MyXl.Application.Cells(Riga, 2).Value = .Fields("Città").Value
            End With
            Riga = Riga + 1
        End If
        ' Stored so that the next Intestazione_BI compares against this ledger, and the next
        ' totals row is labelled with it.
        memoria_Mastro = rrcd1.Fields("gruppi").Value
        Riga = Riga + 1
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
                MyXl.Application.Cells(Riga, 1).Value = "Ledger :"
        End Select
        With rrcd1
            MyXl.Application.Cells(Riga, 2).Value = .Fields("IdGruppi").Value & "  " & .Fields("category").Value & "  " & .Fields("gruppi").Value
        End With

        Riga = Riga + 1
        ' First row under the ledger header.
        RigaInizioMastro = Riga
    End Sub

End Module
