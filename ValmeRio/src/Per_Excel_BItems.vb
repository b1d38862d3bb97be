' Writes the group header and closing-total rows of an Excel report through MyXl, reading the
' current record from rrcd1, in two layouts: PrIntestazione_MastroSaldi and PrIntestazione_Mastro.
' Each sub first closes the previous group when IsNt(z1) is False, writing a bold total row whose
' formulas add the rows listed in ArrayRigheTotaliMastri(1..z1), then clears that list. It then
' writes optional project and site banners and a "Mastro :" banner for the current record. Riga is
' the shared sheet cursor that every write advances, and memoria_Mastro carries the group name
' from one call's banner to the next call's total row.
Imports ADODB
Partial Module Per_Excel_BItems
    ''' <summary>
    ''' Set to the first row below the latest "Mastro :" banner.
    ''' </summary>
    Dim RigaInizioMastro As Integer
    Dim RigaInizioConto As Integer
    Dim RigaInizioSConto As Integer
    Dim RigaInizioProgetto As Integer
    Dim rigaInizioValuta As Integer
    Dim rigaInizioSede As Integer
    ''' <summary>
    ''' Row numbers whose E/F/H/I (or H/I/K/L) cells are summed in the group total; only indices 1
    ''' to z1 are read, and index 0 is only ever cleared.
    ''' </summary>
    Private ArrayRigheTotaliMastri(500) As Integer
    Private ArrayRigheTotaliConti(500) As Integer
    ''' <summary>
    ''' Group name saved when a banner is written and used to label the total row of the following
    ''' call.
    ''' </summary>
    Dim memoria_Mastro As String
    Dim memoria_Conto As String
    Dim memoria_SConto As String
    Dim MemoriaValuta As Integer
    Dim MemoriaProgetto As Integer
    Dim MemoriaSede As Integer
    Dim N As Integer
    Dim z2 As Integer
    Dim z1 As Integer
    Dim z3 As Integer
    Dim i As Integer
    ''' <summary>
    ''' Current sheet row; both subs only move it forward.
    ''' </summary>
    Dim Riga As Integer
    Dim Colonna As Integer
    ''' <summary>
    ''' Stringa1 to Stringa4 hold the four SUM-style formulas built for a total row.
    ''' </summary>
    Dim Stringa1 As String
    Dim Stringa2 As String
    Dim Stringa3 As String
    Dim Stringa4 As String

    ''' <summary>
    ''' Layout with the total label in column 2 and the formulas in columns E, F, H and I.
    ''' </summary>
    Public Sub PrIntestazione_MastroSaldi()
        ' Any failing cell write or missing field is skipped and the next statement runs, so a bad
        ' field leaves a blank cell instead of stopping the report.
        On Error Resume Next
        If IsNt(z1) = False Then
            ' Leaves one empty row before the total row of the group that just ended.
            Riga = Riga + 2
            For i = 1 To 16
                MyXl.Application.Cells(Riga, i).Select()
                MyXl.Application.Cells(Riga, i).Font.Bold = True
            Next i

            ' memoria_Mastro still holds the previous group's name here, because it is only
            ' overwritten further down.
            MyXl.Application.Cells(Riga, 2).Value = "Totale  " & memoria_Mastro
            ' Example: with z1 = 3 and rows 10, 25 and 40 stored, Stringa1 becomes "=E10+E25+E40",
            ' and the other three strings follow the same pattern for F, H and I.
            Stringa1 = "=E" & CStr(ArrayRigheTotaliMastri(1))
            Stringa2 = "=F" & CStr(ArrayRigheTotaliMastri(1))
            Stringa3 = "=H" & CStr(ArrayRigheTotaliMastri(1))
            Stringa4 = "=I" & CStr(ArrayRigheTotaliMastri(1))
            ' With z1 = 1 each formula refers to one row only.
            If z1 > 1 Then
                For N = 2 To z1
                    Stringa1 = Stringa1 & "+E" & CStr(ArrayRigheTotaliMastri(N))
                    Stringa2 = Stringa2 & "+F" & CStr(ArrayRigheTotaliMastri(N))
                    Stringa3 = Stringa3 & "+H" & CStr(ArrayRigheTotaliMastri(N))
                    Stringa4 = Stringa4 & "+I" & CStr(ArrayRigheTotaliMastri(N))
                Next N
            End If
            MyXl.Application.Cells(Riga, 5).Value = Stringa1
            MyXl.Application.Cells(Riga, 6).Value = Stringa2
            MyXl.Application.Cells(Riga, 8).Value = Stringa3
            MyXl.Application.Cells(Riga, 9).Value = Stringa4
            ' Resetting the count and all 501 slots means the next group's total uses only rows
            ' recorded after this call.
            z1 = 0
            For i = 0 To 500
                ArrayRigheTotaliMastri(i) = 0
            Next i

        End If
        ' Two-row gap before the banners, whether or not a total row was written.
        Riga = Riga + 2
        If IsNt(Id_Progetto) = False Then
            ' Each cell is selected so that the following With blocks on Selection format that
            ' same cell in 18-point Times New Roman with interior ColorIndex 41.
            For N = 1 To 16
                MyXl.Application.Cells(Riga, N).Select()
                MyXl.Application.Cells(Riga, N).Font.Bold = True
                With MyXl.Application.Selection.Font
                    .NAME = "Times New Roman"
                    .Size = 18
                End With
                With MyXl.Application.Selection.Interior
                    .ColorIndex = 41
                End With
            Next N
            MyXl.Application.Cells(Riga, 1).Value = "Progetto :"
            With rrcd1
                MyXl.Application.Cells(Riga, 2).Value = .Fields("titolobreve").Value
            End With
            Riga = Riga + 1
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
                    .ColorIndex = 41
                End With
            Next N
            MyXl.Application.Cells(Riga, 1).Value = "Sede :"
            With rrcd1
                MyXl.Application.Cells(Riga, 2).Value = .Fields("Città").Value
            End With
            Riga = Riga + 1
        End If
        ' The name is saved before the banner so that the next call can label its total row with
        ' it.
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
                .ColorIndex = 41
            End With
        Next N
        MyXl.Application.Cells(Riga, 1).Value = "Mastro :"
        With rrcd1
            MyXl.Application.Cells(Riga, 2).Value = .Fields("IdGruppi").Value & "  " & .Fields("category").Value & "  " & .Fields("gruppi").Value
        End With
        Riga = Riga + 1
        ' The group's detail rows start here, directly under the banner.
        RigaInizioMastro = Riga

    End Sub
    ''' <summary>
    ''' Same flow as PrIntestazione_MastroSaldi, but the total label goes in column 5, the formulas
    ''' in columns H, I, K and L, and the project title is read by position.
    ''' </summary>
    Public Sub PrIntestazione_Mastro()
        On Error Resume Next
        If IsNt(z1) = False Then
            Riga = Riga + 2

            For i = 1 To 16
                MyXl.Application.Cells(Riga, i).Select()
                MyXl.Application.Cells(Riga, i).Font.Bold = True
            Next i

            MyXl.Application.Cells(Riga, 5).Value = "Totale  " & memoria_Mastro
            ' Example: z1 = 2 with rows 12 and 30 stored gives "=H12+H30" for column 8.
            Stringa1 = "=H" & CStr(ArrayRigheTotaliMastri(1))
            Stringa2 = "=I" & CStr(ArrayRigheTotaliMastri(1))
            Stringa3 = "=K" & CStr(ArrayRigheTotaliMastri(1))
            Stringa4 = "=L" & CStr(ArrayRigheTotaliMastri(1))
            If z1 > 1 Then
                For N = 2 To z1
                    Stringa1 = Stringa1 & "+H" & CStr(ArrayRigheTotaliMastri(N))
                    Stringa2 = Stringa2 & "+I" & CStr(ArrayRigheTotaliMastri(N))
                    Stringa3 = Stringa3 & "+K" & CStr(ArrayRigheTotaliMastri(N))
                    Stringa4 = Stringa4 & "+L" & CStr(ArrayRigheTotaliMastri(N))
                Next N
            End If
            MyXl.Application.Cells(Riga, 8).Value = Stringa1
            MyXl.Application.Cells(Riga, 9).Value = Stringa2
            MyXl.Application.Cells(Riga, 11).Value = Stringa3
            MyXl.Application.Cells(Riga, 12).Value = Stringa4
            ' Clears the row list so that the next group starts with no rows to sum.
            z1 = 0
            For i = 0 To 500
                ArrayRigheTotaliMastri(i) = 0
            Next i

        End If
        Riga = Riga + 2

        'Progetto in uso
        If IsNt(Id_Progetto) = False Then
            For N = 1 To 16
                MyXl.Application.Cells(Riga, N).Select()
                MyXl.Application.Cells(Riga, N).Font.Bold = True
                With MyXl.Application.Selection.Font
                    .NAME = "Times New Roman"
                    .Size = 18
                End With
                With MyXl.Application.Selection.Interior
                    .ColorIndex = 41
                End With
            Next N
            MyXl.Application.Cells(Riga, 1).Value = "Progetto :"
            With rrcd1
                ' Reads the field at ordinal 18 instead of naming it, so this depends on the
                ' column order of the recordset.
                MyXl.Application.Cells(Riga, 2).Value = .Fields(18).Value
            End With

            Riga = Riga + 1
        End If
        'Sede in uso
        If IsNt(Id_sede) = False Then
            For N = 1 To 16
                MyXl.Application.Cells(Riga, N).Select()
                MyXl.Application.Cells(Riga, N).Font.Bold = True
                With MyXl.Application.Selection.Font
                    .NAME = "Times New Roman"
                    .Size = 18
                End With
                With MyXl.Application.Selection.Interior
                    .ColorIndex = 41
                End With
            Next N
            MyXl.Application.Cells(Riga, 1).Value = "Sede :"
            With rrcd1
                MyXl.Application.Cells(Riga, 2).Value = .Fields("Città").Value
            End With
            Riga = Riga + 1
        End If
        ' Saved before the banner so that it labels the next call's total row.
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
                .ColorIndex = 41
            End With
        Next N
        MyXl.Application.Cells(Riga, 1).Value = "Mastro :"
        With rrcd1
            MyXl.Application.Cells(Riga, 2).Value = .Fields("IdGruppi").Value & "  " & .Fields("category").Value & "  " & .Fields("gruppi").Value
        End With
        Riga = Riga + 1
        ' Points the group's start at the row just below the "Mastro :" banner.
        RigaInizioMastro = Riga

    End Sub

End Module
