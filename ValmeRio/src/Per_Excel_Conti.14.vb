' Writes heading rows into an Excel sheet while a report walks the recordset rrcd1, one record per
' call to Intestazione_Excel. Module-level state carries across calls: Riga is the current sheet
' row, the memoria_* and Memoria* values hold the keys of the headings last written, and the
' RigaInizio* values mark rows recorded after each heading. When a key differs from the stored
' one, the totals for the levels being closed are written first, then new headings, and Riga
' advances. Intestazione_Mastro and Intestazione_Conto write the label text in columns 1 to 3 and
' format columns 1 to 26.
Imports System.Data.OleDb
Imports System.Math
Partial Module Per_Excel_Conti

    Public Sub Intestazione_Excel()

        On Error GoTo Err_Intestazione_Excel

        ' The row check runs before anything is written, so every heading in this call comes after
        ' Exp_saltoPagina.
        If Riga > 32699 Then
            Call Exp_saltoPagina()

        End If

        ' Riga restarts at 1 here. This gives heading rows 1, 2 and 3 with start rows 2, 3 and 4.
        If IsNt(memoria_Mastro) Then
            Riga = 1
            Call Intestazione_Mastro()
            memoria_Mastro = rrcd1.Fields("gruppi").Value
            RigaInizioMastro = Riga + 1
        End If

        If IsNt(memoria_Conto) Then
            Riga = Riga + 1
            Call Intestazione_Conto()
            memoria_Conto = rrcd1.Fields("sottogruppi").Value
            RigaInizioConto = Riga + 1
        End If

        If IsNt(memoria_SConto) Then
            Riga = Riga + 1
            Call Intestazione_SConto()
            memoria_SConto = rrcd1.Fields("dettagli").Value
            RigaInizioSConto = Riga + 1
        End If

        ' A ledger change closes all levels, innermost first. If the totals leave Riga at R, the
        ' headings go on rows R+1, R+2 and R+3, RigaInizioConto becomes R+4 and RigaInizioSConto
        ' becomes R+5.
        If memoria_Mastro <> rrcd1.Fields("gruppi").Value Then
            Call ParzialeSConto()
            Call TotaleSConto()
            Call TotaleConto()
            Call TotaleMastro()
            Riga = Riga + 1
            Call Intestazione_Mastro()
            Riga = Riga + 1
            Call Intestazione_Conto()
            Riga = Riga + 1
            Call Intestazione_SConto()
            memoria_Mastro = rrcd1.Fields("gruppi").Value
            ' All three keys now match the record, so the subgroup and detail checks below do not
            ' fire again for it.
            memoria_Conto = rrcd1.Fields("sottogruppi").Value
            memoria_SConto = rrcd1.Fields("dettagli").Value
            Riga = Riga + 1
            RigaInizioConto = Riga
            Riga = Riga + 1
            RigaInizioSConto = Riga
        End If

        ' A subgroup change leaves the ledger open. From R, the account heading goes on R+1,
        ' RigaInizioConto is R+2, and the detail heading and RigaInizioSConto are both R+3.
        If memoria_Conto <> rrcd1.Fields("sottogruppi").Value Then
            Call ParzialeSConto()
            Call TotaleSConto()
            Call TotaleConto()
            Riga = Riga + 1
            Call Intestazione_Conto()
            memoria_Conto = rrcd1.Fields("sottogruppi").Value
            Riga = Riga + 1
            RigaInizioConto = Riga
            Riga = Riga + 1
            Call Intestazione_SConto()
            memoria_SConto = rrcd1.Fields("dettagli").Value
            RigaInizioSConto = Riga
        End If

        ' From R, the new detail heading and RigaInizioSConto are both on row R+1.
        If memoria_SConto <> rrcd1.Fields("dettagli").Value Then
            Call ParzialeSConto()
            Call TotaleSConto()
            Riga = Riga + 1
            Call Intestazione_SConto()
            memoria_SConto = rrcd1.Fields("dettagli").Value
            RigaInizioSConto = Riga
        End If

        ' The grouping blocks write only a partial and a grouping heading, not the level totals.
        ' Each block refreshes all four Memoria keys, so one record produces at most one grouping
        ' heading even when several keys change.
        If RaggruppaProgetto = True Then
            If MemoriaProgetto <> rrcd1.Fields("idprogettorendiconto").Value Then
                Call ParzialeSConto()
                Riga = Riga + 1
                Call Intestazione_SContoRaggruppa()
                memoria_SConto = rrcd1.Fields("dettagli").Value
                RigaInizioSConto = Riga
                MemoriaValutaDes = rrcd1.Fields("descrizione").Value
                MemoriaProgetto = rrcd1.Fields("idprogettorendiconto").Value
                MemoriaSede = rrcd1.Fields("IdSedeCompetenza").Value
                MemoriaSedeAmm = rrcd1.Fields("IdSedeAmm").Value
                RigaInizioSConto = Riga
            End If
        End If

        If RaggruppaSede = True Then
            If MemoriaSede <> rrcd1.Fields("IdSedeCompetenza").Value Then
                Call ParzialeSConto()
                Riga = Riga + 1
                Call Intestazione_SContoRaggruppa()
                memoria_SConto = rrcd1.Fields("dettagli").Value
                RigaInizioSConto = Riga
                MemoriaValutaDes = rrcd1.Fields("descrizione").Value
                MemoriaProgetto = rrcd1.Fields("idprogettorendiconto").Value
                MemoriaSede = rrcd1.Fields("IdSedeCompetenza").Value
                MemoriaSedeAmm = rrcd1.Fields("IdSedeAmm").Value
                RigaInizioSConto = Riga
            End If
        End If

        If RaggruppaSedeAmm = True Then
            If MemoriaSedeAmm <> rrcd1.Fields("IdSedeAmm").Value Then
                Call ParzialeSConto()
                Riga = Riga + 1
                Call Intestazione_SContoRaggruppa()
                memoria_SConto = rrcd1.Fields("dettagli").Value
                RigaInizioSConto = Riga
                MemoriaValutaDes = rrcd1.Fields("descrizione").Value
                MemoriaProgetto = rrcd1.Fields("idprogettorendiconto").Value
                MemoriaSede = rrcd1.Fields("IdSedeCompetenza").Value
                MemoriaSedeAmm = rrcd1.Fields("IdSedeAmm").Value
                RigaInizioSConto = Riga
            End If
        End If

        If RaggruppaValuta = True Then
            If MemoriaValutaDes <> rrcd1.Fields("descrizione").Value Then
                Call ParzialeSConto()
                Riga = Riga + 1
                Call Intestazione_SContoRaggruppa()
                memoria_SConto = rrcd1.Fields("dettagli").Value
                RigaInizioSConto = Riga
                MemoriaValutaDes = rrcd1.Fields("descrizione").Value
                MemoriaProgetto = rrcd1.Fields("idprogettorendiconto").Value
                MemoriaSede = rrcd1.Fields("IdSedeCompetenza").Value
                MemoriaSedeAmm = rrcd1.Fields("IdSedeAmm").Value
                RigaInizioSConto = Riga
            End If
        End If

        Exit Sub

' Resume Next carries on after the failing statement, so one bad field or cell does not stop the
' report.
Err_Intestazione_Excel:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    Public Sub Intestazione_Mastro()
        'mastro
        On Error GoTo Err_Intestazione_Mastro
        ' The caller also stores gruppi after this call, so both assignments keep the same value.
        memoria_Mastro = rrcd1.Fields("gruppi").Value

        MyXl.Application.Cells(Riga, 1).Select()
        MyXl.Application.Cells(Riga, 1).Value = (rrcd1.Fields("BudgetItem").Value)
        ' Only "IT" gets Italian labels. Any other language code gets the English text.
        Select Case Id_LinguaClient
            Case "IT"
                MyXl.Application.Cells(Riga, 2).Value = ("Mastro :")
            Case Else
                MyXl.Application.Cells(Riga, 2).Value = ("Ledger :")
        End Select
        With rrcd1
            MyXl.Application.Cells(Riga, 3).Value = (.Fields("IdGruppi").Value & "  " & .Fields("category").Value & "  " & .Fields("gruppi").Value)

        End With
        ' Each cell is selected so that Selection.Font and Selection.Interior apply to that one
        ' cell. N is not declared here.
        For N = 1 To 26

            MyXl.Application.Cells(Riga, N).Select()
            MyXl.Application.Cells(Riga, N).Font.Bold = True 'setta l'evidenziazione dei font in grassetto
            With MyXl.Application.Selection.Font
                .NAME = "Times New Roman"
                .Size = 14
            End With
            With MyXl.Application.Selection.Interior
                .ColorIndex = 46
            End With
        Next N
        Exit Sub

Err_Intestazione_Mastro:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    Public Sub Intestazione_Conto()
        On Error GoTo Err_Intestazione_Conto
        ' Clearing these keys makes the grouping checks in Intestazione_Excel compare against ""/0
        ' after an account heading. A record whose values differ then gets a grouping heading too.
        ' MemoriaSedeAmm is not cleared.
        MemoriaValutaDes = ""
        MemoriaProgetto = 0
        MemoriaSede = 0
        ' Intestazione_Excel overwrites this with sottogruppi alone after each call, so the later
        ' comparisons use that value.
        memoria_Conto = rrcd1.Fields("IdGruppi").Value & " " & rrcd1.Fields("sottogruppi").Value
        MyXl.Application.Cells(Riga, 1).Select()
        MyXl.Application.Cells(Riga, 1).Value = (rrcd1.Fields("BudgetItem").Value) '1^ colonna
        Select Case Id_LinguaClient
            Case "IT"
                MyXl.Application.Cells(Riga, 2).Value = ("Conto :")
            Case Else
                MyXl.Application.Cells(Riga, 2).Value = ("Account:")
        End Select

        MyXl.Application.Cells(Riga, 3).Value = (rrcd1.Fields("Number").Value & "  " & rrcd1.Fields("sottogruppi").Value) '3^ colonna

        For N = 1 To 26

            MyXl.Application.Cells(Riga, N).Select()
            MyXl.Application.Cells(Riga, N).Font.Bold = True
            With MyXl.Application.Selection.Font
                .NAME = "Times New Roman"
                .Size = 12
            End With
            With MyXl.Application.Selection.Interior
                .ColorIndex = 45
            End With


        Next N
        Exit Sub

' With no Resume, the message is shown and the sub ends, leaving the remaining cells of the row
' unformatted.
Err_Intestazione_Conto:
        MsgBox(Err.Description)

    End Sub

End Module
