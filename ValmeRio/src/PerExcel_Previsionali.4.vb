' Exports the current project's budget accounts and their forecast figures for one year into the
' "StandardPrevisionale" Excel sheet, using ADODB recordsets and Excel interop. The routine reads
' the project's budget rows into rrcd1, then for each account opens rrcd0 on previsionaleanno for
' AnnoPrev and writes one sheet row per forecast row. It relies on module-level state: the
' connection cn, the recordsets rrcd0 and rrcd1, the Excel objects MyXl and xlSheet, and the
' cursors Rig and Col. After the data rows it pastes the lists of currencies and cities into
' far-right columns starting at row 8.
Imports ADODB
Imports Microsoft.Office.Interop
Partial Module PerExcel_Previsionali

    ''' <summary>
    ''' Exits at once when Id_Progetto is null. Close_rrcd runs before anything is opened, so that
    ''' rrcd1 and rrcd0 can be reopened below.
    ''' </summary>
    Public Sub EsportaPrevProgetto()

        rrD = 0
        If IsNt(Id_Progetto) Then Exit Sub
        Col = 0
        Close_rrcd()
        FocusSheet("StandardPrevisionale")

        MyXl.Application.Cells.Select()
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


        ' After these two blocks the whole sheet is in 8-point Times New Roman. Only the title
        ' cells in row 1 are later raised to 18 points.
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

        ' Rows whose ContoReport ends in ".0" and rows with a null number are excluded. The loop
        ' compares each row's BudgetItem with the row before it, so this ordering decides where
        ' headings appear. A BudgetItem that the ordering splits gets a new heading each time it
        ' reappears.
        sql = "SELECT     "
        sql = sql & ControlChars.CrLf & " B.idprogetto,"
        sql = sql & ControlChars.CrLf & " B.idconto,"

        sql = sql & ControlChars.CrLf & " B.idValuta,"

        sql = sql & ControlChars.CrLf & " B.BudgetItem, "
        sql = sql & ControlChars.CrLf & " B.TipoConto, "


        sql = sql & ControlChars.CrLf & " B.DataInizio, "
        sql = sql & ControlChars.CrLf & " B.datafine, "
        sql = sql & ControlChars.CrLf & " B.category,"
        sql = sql & ControlChars.CrLf & " B.TipoConto,"
        sql = sql & ControlChars.CrLf & " B.ContoReport,"
        sql = sql & ControlChars.CrLf & " B.NomeConto, "
        sql = sql & ControlChars.CrLf & " B.FirstBudgetApproved, "
        sql = sql & ControlChars.CrLf & " B.revision, "
        sql = sql & ControlChars.CrLf & " B.BudgetApproved,"
        sql = sql & ControlChars.CrLf & " B.Revisione "

        sql = sql & ControlChars.CrLf & " FROM         "
        sql = sql & ControlChars.CrLf & " StampaBudgetVis B "
        sql = sql & ControlChars.CrLf & " Where "
        sql = sql & ControlChars.CrLf & "  (b.idprogetto = " & Id_Progetto & ") "
        sql = sql & ControlChars.CrLf & " and not B.contoreport like '%.0' and not B.number is null order by B.contoreport"

        ' From here on, a failing statement shows its message and execution resumes at the next
        ' statement, so the export carries on past errors instead of stopping.
        On Error GoTo Err_Renamed
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' An empty result leaves the sheet with only its font changes and no title.
        If rrcd1.EOF Then
            rrcd1.Close()
            Exit Sub
        End If

        Col = 1
        Rig = 1
        MyXl.Application.Cells(Rig, 2).Value = F_TitoloBreve(Id_Progetto)
        MyXl.Application.Cells(Rig, 8).Value = "Previsionale da importare"
        MyXl.Application.Cells(Rig, 8).Font.Bold = True
        MyXl.Application.Cells(Rig, 2).Font.Bold = True
        MyXl.Application.Cells(Rig, 8).Font.Size = 18
        MyXl.Application.Cells(Rig, 2).Font.Bold = True
        MyXl.Application.Cells(Rig, 2).Font.Size = 18

        ' Only the first budget row's dates are used. Its end date goes with the project id to
        ' Seleziona_InterimDef, whose result is stored in N_Interim, and its start and end dates
        ' fill the range text in row 1.
        Dim Data_Fine As Date
        Data_Fine = rrcd1.Fields("DataFine").Value
        N_Interim = Seleziona_InterimDef(Id_Progetto, Data_Fine)

        Col = 4
        Rig = 1
        MyXl.Application.Cells(Rig, Col).Value = "Budget dal  " & rrcd1.Fields("DataInizio").Value & " al " & rrcd1.Fields("DataFine").Value
        Col = 7
        Rig = 6
        MyXl.Application.Cells(6, 1).Value = "Budget Item"
        MyXl.Application.Cells(6, 2).Value = "Budget Item"
        MyXl.Application.Cells(6, 3).Value = "Budget"

        ' Rig starts at 7 because the loop adds 1 before writing. On the first record the heading
        ' goes on row 8 and the account goes on row 9, and RigaInizio records row 8.
        Rig = 7
        RigaInizio = Rig + 1
        ' The project's seat and report currency are default values for columns 5 and 6 of each
        ' account row.
        Dim Id_Sede As Double = F_SedeProgetto(Id_Progetto)
        Dim Valuta As Double = F_ValutaReport(Id_Progetto)

        Dim sqlCons As String
        Dim Risorsa As Double

        Memory = Nothing
        Do Until rrcd1.EOF
            On Error GoTo Err_Renamed
            i = 0

            Rig = Rig + 1
            Col = 0
            ' A heading row with BudgetItem and TipoConto is written only when BudgetItem differs
            ' from the previous row's. The account then goes on the next row. Memory is
            ' cleared before the loop, so each export starts with a heading.
            If IsNt(Memory) Or Not Memory = rrcd1.Fields("BudgetItem").Value Then
                Col = Col + 1
                MyXl.Application.Cells(Rig, Col).Value = rrcd1.Fields("BudgetItem").Value
                Col = Col + 1
                MyXl.Application.Cells(Rig, Col).Value = rrcd1.Fields("tipoconto").Value
                Memory = CStr(rrcd1.Fields("BudgetItem").Value)
                Rig = Rig + 1
                Col = 0
            End If
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Select()
            MyXl.Application.Cells(Rig, Col).Value = rrcd1.Fields("ContoReport").Value  '----1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value = rrcd1.Fields("nomeconto").Value    '--2
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value = rrcd1.Fields("BudgetApproved").Value  '--3
            Col = Col + 1

            Dim Idconto As Double

            Idconto = rrcd1.Fields("idconto").Value

            ' Columns 4 to 6 get defaults here: "Oneri progetto" plus the account's TipoConto, the
            ' project seat's city and the project currency. These values stay when the account has
            ' no forecast rows, and the first forecast row overwrites them.
            MyXl.Application.Cells(Rig, Col).Value = "Oneri progetto " & CaricaValore("tipi_di_conto INNER JOIN  conti ON tipi_di_conto.IDTipoConto = conti.IDTipoConto", "TipoConto", "idconto", Idconto)
            Col = 5
            MyXl.Application.Cells(Rig, Col).Value = CaricaValore("elencosedi", "città", "idsede", Id_Sede)

            Col = Col + 1   '6

            MyXl.Application.Cells(Rig, Col).Value = CaricaValore("valute", "descrizione", "id", Valuta)


            ' AnnoPrev and the account id are inserted as numbers, so only forecast rows of that
            ' one year and account are read.
            sqlCons = "select * from previsionaleanno"
            sqlCons = sqlCons & " where"
            sqlCons = sqlCons & " anno =" & AnnoPrev
            sqlCons = sqlCons & " and"
            sqlCons = sqlCons & " idconto=" & Idconto
            On Error GoTo Err_Renamed
            ' The first forecast row for this account and AnnoPrev is written onto the same sheet
            ' row as the account, and each further one onto the next sheet row.
            rrcd0.Open(sqlCons, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            ' If the Open fails, the handler resumes at this check with rrcd0 still closed. The
            ' account's forecast rows are then skipped instead of being read from a closed
            ' recordset.
            If rrcd0.State = ObjectStateEnum.adStateOpen Then
            Do Until rrcd0.EOF
                Dim SedeC As Double
                SedeC = rrcd0.Fields("IdSedeCompetenza").Value

                Risorsa = rrcd0.Fields("IdRisorsa").Value
                Dim IdValuta As Double = rrcd0.Fields("IdValuta").Value

                ' A null activity description falls back to the same "Oneri progetto" text that
                ' was written on the account line.
                Col = 4
                If Not IsNt(rrcd0.Fields("DescrizioneAttività").Value) Then
                    MyXl.Application.Cells(Rig, Col).Value = rrcd0.Fields("DescrizioneAttività").Value
                Else
                    MyXl.Application.Cells(Rig, Col).Value = "Oneri progetto " & CaricaValore("tipi_di_conto INNER JOIN  conti ON tipi_di_conto.IDTipoConto = conti.IDTipoConto", "TipoConto", "idconto", Idconto)
                End If

                ' Column 5 gets the city of the forecast row's competence seat, and column 6 gets
                ' the forecast row's own currency, replacing the project defaults.
                Col = Col + 1
                MyXl.Application.Cells(Rig, Col).Value = CaricaValore("elencosedi", "città", "idsede", SedeC)
                Col = Col + 1
                MyXl.Application.Cells(Rig, 6).Value = CaricaValore("valute", "descrizione", "id", IdValuta)

                ' Column 7 holds Precedente, columns 8 to 19 hold Mese1 to Mese12, and column 20
                ' holds Successivo.
                Col = Col + 1 '7
                MyXl.Application.Cells(Rig, Col).Value = rrcd0.Fields("Precedente").Value    '7

                Col = Col + 1 '8

                MyXl.Application.Cells(Rig, Col).Value = rrcd0.Fields("mese1").Value
                Col = Col + 1  '9

                MyXl.Application.Cells(Rig, Col).Value = rrcd0.Fields("mese2").Value
                Col = Col + 1    '10

                MyXl.Application.Cells(Rig, Col).Value = rrcd0.Fields("mese3").Value

                Col = Col + 1 'N 11

                MyXl.Application.Cells(Rig, Col).Value = rrcd0.Fields("mese4").Value

                Col = Col + 1

                MyXl.Application.Cells(Rig, Col).Value = rrcd0.Fields("Mese5").Value
                Col = Col + 1
                '13 N
                MyXl.Application.Cells(Rig, Col).Value = rrcd0.Fields("Mese6").Value
                Col = Col + 1
                '14 N
                MyXl.Application.Cells(Rig, Col).Value = rrcd0.Fields("Mese7").Value
                Col = Col + 1
                '15 N
                MyXl.Application.Cells(Rig, Col).Value = rrcd0.Fields("Mese8").Value
                Col = Col + 1
                '16 N
                MyXl.Application.Cells(Rig, Col).Value = rrcd0.Fields("Mese9").Value
                Col = Col + 1
                '17 N
                MyXl.Application.Cells(Rig, Col).Value = rrcd0.Fields("Mese10").Value
                Col = Col + 1
                '18 
                MyXl.Application.Cells(Rig, Col).Value = rrcd0.Fields("Mese11").Value
                Col = Col + 1
                '19
                MyXl.Application.Cells(Rig, Col).Value = rrcd0.Fields("Mese12").Value
                Col = Col + 1

                MyXl.Application.Cells(Rig, Col).Value = rrcd0.Fields("Successivo").Value  '20
                Col = Col + 1
                ' The sum covers Precedente, the twelve months and Successivo. For example, Rig =
                ' 9 gives "=SUM(G9:T9)" in column 21.
                Stringa = "=SUM(G" & Rig & ":T" & Rig & ")"
                MyXl.Application.Cells(Rig, Col).Value = Stringa     '21
                Col = Col + 1

                ' Column 22 shows the contribution type looked up through the row's IdRisorsa.
                MyXl.Application.Cells(Rig, Col).Value = CaricaValore("tipocontributo", "TipoContributo", "IdTipoContributo", Risorsa) '22

                ' Example: with two forecast rows, the first shares row 9 with the account, and
                ' the second goes to row 10 with the account code and name repeated. The next
                ' account then starts on row 11, or on row 12 if its BudgetItem needs a new
                ' heading.
                rrcd0.MoveNext()
                If Not rrcd0.EOF Then
                    Rig = Rig + 1
                    MyXl.Application.Cells(Rig, 1).Value = rrcd1.Fields("ContoReport").Value
                    MyXl.Application.Cells(Rig, 2).Value = rrcd1.Fields("nomeconto").Value
                End If

            Loop
            On Error GoTo Err_Renamed
            rrcd0.Close()
            End If
            rrcd1.MoveNext()
        Loop
        Rig = Rig + 1
        Col = 0

        Dim temp As Integer
        Dim Colonna As String
        Close_rrcd()
        ' Currency descriptions are pasted downward from row 8 in the column that Lettera returns
        ' for 32. City names are pasted the same way in the column for 31.
        rrcd1.Open("select descrizione from valute order by descrizione", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Rig = 8
        temp = 32
        Stringa = Lettera(temp)

        Stringa = Stringa & "8"
        MyXl.Application.Range(Stringa).Activate()
        MyXl.Application.Range(Stringa).CopyFromRecordset(rrcd1)
        rrcd1.Close()
        rrcd1.Open("select Città from elencosedi order by città", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Rig = 8
        Col = 31
        temp = Col
        Colonna = Lettera(temp)
        Col = temp
        Stringa = Colonna
        Stringa = Stringa & "8"
        MyXl.Application.Range(Stringa).Activate()
        MyXl.Application.Range(Stringa).CopyFromRecordset(rrcd1)

        rrcd1.Close()
        Close_rrcd()
        ' Leaves the selection on G6, the top of the Precedente column, when the export ends.
        MyXl.Application.Cells(6, 7).Select()
        Exit Sub
' Resume Next returns to the statement after the one that failed. An error inside the loop
' therefore skips only that statement, and the loop continues.
Err_Renamed:
        MsgBox(Err.Description)
        Resume Next

    End Sub

End Module
