' Fills an Excel worksheet with a budget report read from the recordset rrcd30, which it opens on
' TblInput. Row 6 takes dates and row 7 takes column labels. Each record then becomes one row with
' seven fixed fields, an optional revision pair, four columns for each interim period and an R1C1
' balance formula. Records are grouped by prefixes of ContoReport whose lengths come from
' arrayLivelli; when a prefix changes, the Totali_ routines run for the groups being closed before
' the Intestazione_ routines open new ones. Row position and group state pass through variables
' not declared here, chiefly z, the Riga_Inizio start rows, the memoria_ prefixes, arrayColonne
' and arrayRighe. A final grand-total row adds the rows listed in arrayRighe, and the used block
' gets borders.
Imports Microsoft.Office.Interop

Partial Module Per_ExcelBudget
    ''' <summary>
    ''' Stringa names the sheet to focus and is then reused as scratch text, so, being ByRef, the
    ''' caller's variable ends up holding the grand-total formula built at the end. DateArray is
    ''' read by position: entries 0 to N_Interim-1 date the interim periods, entry 11+N_revisione
    ''' dates the revised budget and entry 17 dates the approved budget; for example, N_revisione 2
    ''' reads DateArray(13).
    ''' </summary>
    Public Sub Crea_Excel_BudgetReport_Selezione(ByRef Stringa As String, ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date)

        Azzera()

        GestisciExcel.MyXl.Application.Visible = True
        GestisciExcel.FocusSheet(Stringa)
        ' Selecting every cell makes the font settings below apply to the whole sheet; the second
        ' block repeats the first and adds size 8.
        GestisciExcel.MyXl.Application.Cells.Select()
        GestisciExcel.xlSheet.Range("A1").Activate()
        With GestisciExcel.MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        With GestisciExcel.MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With

        ' From here on, any runtime error skips to the next statement through L0, so a failed step
        ' leaves a partly built sheet instead of stopping; if the recordset is not open, the error
        ' is shown and the export stops.
        On Error GoTo L0
        ' A client-side keyset cursor can be rewound, which the MoveFirst before the data loop
        ' needs. Fields are read by position below, so TblInput must list seven fixed fields
        ' first, then Revision and budgetrevised when a revision is given, then three amount
        ' fields per interim period.
        With rrcd30
            .let_ActiveConnection(cn)
            .CursorType = ADODB.CursorTypeEnum.adOpenKeyset
            .LockType = ADODB.LockTypeEnum.adLockPessimistic
            .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            .Open(TblInput)
        End With

        Intesta_Progetto(DateArray, N_Interim)
        Col = 0
        N = 0
        ' Labels row 7 from the names of the first seven fields, one column per field in field
        ' order; a field name that matches none of the tests leaves its cell bold but empty.
        Do
            Col = Col + 1
            GestisciExcel.MyXl.Application.Cells.Item(7, Col).Font.Bold = True
            If LCase(rrcd30.Fields(N).Name) = LCase("category") Then GestisciExcel.MyXl.Application.Cells.Item(7, Col).Value = "Category"
            If LCase(rrcd30.Fields(N).Name) = LCase("ContoReport") Then GestisciExcel.MyXl.Application.Cells.Item(7, Col).Value = "Budget Item"
            If LCase(rrcd30.Fields(N).Name) = LCase("NomeConto") Then GestisciExcel.MyXl.Application.Cells.Item(7, Col).Value = "Description "
            If LCase(rrcd30.Fields(N).Name) = LCase("Descrizione") Then GestisciExcel.MyXl.Application.Cells.Item(7, Col).Value = "Currency"
            If LCase(rrcd30.Fields(N).Name) = LCase("PContribution") Then GestisciExcel.MyXl.Application.Cells.Item(7, Col).Value = " "
            If LCase(rrcd30.Fields(N).Name) = LCase("O_Contribution") Then GestisciExcel.MyXl.Application.Cells.Item(7, Col).Value = " "
            If LCase(rrcd30.Fields(N).Name) = LCase("BudgetApproved") Then
                GestisciExcel.MyXl.Application.Cells.Item(7, Col).Value = "First Budget Approved "
                GestisciExcel.MyXl.Application.Cells.Item(6, Col).Value = DateArray(17)
                ' Stores the field index, which is one less than the column number (field 6 lands
                ' in column 7); the balance formula later subtracts 1 to make up for this when no
                ' revision is present.
                arrayColonne(0) = N
            End If
            N = N + 1
        Loop Until N > 6
        ' Column 7 is the last fixed column, and every later column position counts on from here.
        Colonne1 = 7
        Col = Colonne1

        ' With a revision, two columns follow the fixed ones and arrayColonne(0) becomes the
        ' revised-budget column number itself, so the balance is measured from the revised budget
        ' instead of the approved one.
        If Not IsNt(N_revisione) Then
            GestisciExcel.MyXl.Application.Cells.Item(7, Col + 1).Font.Bold = True
            GestisciExcel.MyXl.Application.Cells.Item(7, Col + 2).Font.Bold = True
            GestisciExcel.MyXl.Application.Cells.Item(6, Col + 1).Font.Bold = True
            Col = Col + 1
            GestisciExcel.MyXl.Application.Cells.Item(7, Col).Value = " Revision "
            Col = Col + 1
            GestisciExcel.MyXl.Application.Cells.Item(7, Col).Value = "Last Budget Revised "
            GestisciExcel.MyXl.Application.Cells.Item(6, Col).Value = DateArray(11 + N_revisione)
            arrayColonne(0) = Col
        End If
        F = arrayColonne(0)
        ii = 0
        ' Each interim period takes four columns: budget, expenses, converted expenses (dated in
        ' row 6 from DateArray(N)) and percentage. arrayColonne(1) to arrayColonne(ii) keep the
        ' converted-expense columns that the balance formula subtracts.
        For N = 0 To N_Interim - 1
            Col = Col + 1
            GestisciExcel.MyXl.Application.Cells.Item(7, Col).Font.Bold = True
            GestisciExcel.MyXl.Application.Cells.Item(7, Col).Value = " Budget "

            Col = Col + 1
            GestisciExcel.MyXl.Application.Cells.Item(7, Col).Value = "Expenses "
            GestisciExcel.MyXl.Application.Cells.Item(7, Col).Font.Bold = True
            Col = Col + 1
            GestisciExcel.MyXl.Application.Cells.Item(6, Col).Value = DateArray(N)
            GestisciExcel.MyXl.Application.Cells.Item(6, Col).Font.Bold = True
            GestisciExcel.MyXl.Application.Cells.Item(7, Col).Value = " Expenses Converted to €"
            GestisciExcel.MyXl.Application.Cells.Item(7, Col).Font.Bold = True
            ii = ii + 1
            arrayColonne(ii) = Col
            Col = Col + 1
            GestisciExcel.MyXl.Application.Cells.Item(7, Col).Value = " % "
            GestisciExcel.MyXl.Application.Cells.Item(7, Col).Font.Bold = True
        Next

        ' The balance column comes right after the last percentage column.
        Col = Col + 1
        GestisciExcel.MyXl.Application.Cells.Item(7, Col).Value = " Balance in € "
        GestisciExcel.MyXl.Application.Cells.Item(7, Col).Font.Bold = True
        ' Resets the row cursor and group state before the data pass; z starts at 8, and each
        ' record is written at z after z has been advanced.
        Col = 0
        z = 8
        rr = 0
        LivelloN = 0
        ContaLivelli = 0
        Controlla_Livelli_BI()
        Intestazione_A(N_revisione, N_Interim, DateArray)
        ' The grouping branches below tell apart at most three levels, so a larger count is
        ' clamped to 3.
        If ContaLivelli > 3 Then ContaLivelli = 3
        rrcd30.MoveFirst()
        VeroC = False
        veroD = False
        Riga_InizioD = 10
        Riga_InizioC = 10
        Riga_InizioB = 10
        Riga_InizioA = 10
        ' Row 10 is the starting value of every group start row until a group header replaces it.
        arrayRigheA(0) = 10
        arrayRigheB(0) = 10
        arrayRigheC(0) = 10
        arrayRigheD(0) = 10
        Do While Not rrcd30.EOF
            If rrcd30.EOF Then Exit Do
            With rrcd30

                ' A change in the first arrayLivelli(1) characters of ContoReport starts a new
                ' top-level group. Open lower groups are totalled first (D and C, then B), then
                ' the top group, and new headers are written for every level present in this
                ' record.
                If Not IsNt(memoria_a) And memoria_a <> Mid(rrcd30.Fields.Item("ContoReport").Value, 1, arrayLivelli(1)) Then
                    If Not IsNt(memoria_c) Then
                        Totali_D(N_revisione, N_Interim, DateArray)
                        Totali_C(N_revisione, N_Interim, DateArray)
                    End If
                    If Not IsNt(memoria_b) Then
                        Totali_B(N_revisione, N_Interim, DateArray)
                    End If
                    ' When Riga_InizioD still holds its starting value 10, Totali_D and Totali_C
                    ' are called in place of Totali_A.
                    If Riga_InizioD = 10 Then
                        Totali_D(N_revisione, N_Interim, DateArray)
                        Totali_C(N_revisione, N_Interim, DateArray)
                    Else
                        Totali_A(N_revisione, N_Interim, DateArray)
                    End If
                    Intestazione_A(N_revisione, N_Interim, DateArray)
                    memoria_c = ""
                    memoria_b = ""
                    VeroC = False
                    If ContaLivelli > 1 Then
                        Intestazione_B(N_revisione, N_Interim, DateArray)
                        ' A "." just after the level-3 prefix means the code has a further
                        ' segment, so a level-C header is opened as well; for example, with
                        ' arrayLivelli(3) = 5 and ContoReport "01.02.03", character 6 is ".".
                        If ContaLivelli = 3 And Mid(rrcd30.Fields.Item("ContoReport").Value, arrayLivelli(3) + 1, 1) = "." Then
                            Intestazione_C(N_revisione, N_Interim, DateArray)
                        End If
                    End If
                    ' The start rows point to z + 1, the row this record is about to be written
                    ' to, so the next totals cover the new group from its first record.
                    Riga_InizioD = z + 1
                    Riga_InizioC = z + 1
                    Riga_InizioB = z + 1
                    Riga_InizioA = z + 1
                Else
                    ' On the first record no top-level prefix is stored yet, so headers are
                    ' written without any totals, since no group is open.
                    If IsNt(memoria_a) Then
                        Intestazione_A(N_revisione, N_Interim, DateArray)
                        Riga_InizioA = z
                        Riga_InizioB = z + 1
                        Riga_InizioC = z + 1
                        Riga_InizioD = z + 1
                        If ContaLivelli > 1 Then
                            Intestazione_B(N_revisione, N_Interim, DateArray)
                            If ContaLivelli = 3 And Mid(rrcd30.Fields.Item("ContoReport").Value, arrayLivelli(3) + 1, 1) = "." Then
                                Intestazione_C(N_revisione, N_Interim, DateArray)
                            End If
                        End If
                    End If

                End If
                ' For three levels the cases are tried in order: a new level-B prefix with a
                ' deeper segment, a new level-B prefix without one, then a new level-C prefix
                ' within the same B group. Each case closes the inner groups before writing the
                ' new header, so totals come out innermost first.
                If ContaLivelli > 2 Then
                    If memoria_b <> Mid(rrcd30.Fields.Item("ContoReport").Value, 1, arrayLivelli(2)) And Mid(rrcd30.Fields.Item("ContoReport").Value, arrayLivelli(3) + 1, 1) = "." Then
                        If Not IsNt(memoria_c) Then
                            Totali_D(N_revisione, N_Interim, DateArray)
                        End If
                        If Not IsNt(memoria_b) Then
                            If Not IsNt(memoria_c) Then
                                Totali_C(N_revisione, N_Interim, DateArray)
                            End If
                            Totali_B(N_revisione, N_Interim, DateArray)
                        End If
                        Intestazione_B(N_revisione, N_Interim, DateArray)
                        If Mid(rrcd30.Fields.Item("ContoReport").Value, arrayLivelli(3) + 1, 1) = "." Then
                            Intestazione_C(N_revisione, N_Interim, DateArray)
                            VeroC = True
                        End If
                        Riga_InizioB = z + 1
                        Riga_InizioC = z + 1
                        Riga_InizioD = z + 1
                    Else
                        If memoria_b <> Mid(rrcd30.Fields.Item("ContoReport").Value, 1, arrayLivelli(2)) And Mid(rrcd30.Fields.Item("ContoReport").Value, arrayLivelli(3) + 1, 1) <> "." Then
                            If Not IsNt(memoria_c) Then
                                Totali_D(N_revisione, N_Interim, DateArray)
                            End If
                            If Not IsNt(memoria_b) Then
                                If Not IsNt(memoria_c) Then
                                    Totali_C(N_revisione, N_Interim, DateArray)
                                End If
                                Totali_B(N_revisione, N_Interim, DateArray)
                            End If
                            Intestazione_B(N_revisione, N_Interim, DateArray)
                            VeroC = False
                            Riga_InizioB = z + 1
                            Riga_InizioC = z + 1
                            Riga_InizioD = z + 1
                        Else
                            If memoria_b <> Mid(rrcd30.Fields.Item("ContoReport").Value, 1, arrayLivelli(2)) And VeroC = True Then
                                If Not IsNt(memoria_c) Then
                                    Totali_D(N_revisione, N_Interim, DateArray)
                                End If
                                If Not IsNt(memoria_b) Then
                                    If Not IsNt(memoria_c) Then
                                        Totali_C(N_revisione, N_Interim, DateArray)
                                    End If
                                    Totali_B(N_revisione, N_Interim, DateArray)
                                End If
                                Intestazione_B(N_revisione, N_Interim, DateArray)
                                memoria_c = ""
                                VeroC = False
                                Riga_InizioB = z + 1
                                Riga_InizioC = z + 1
                                Riga_InizioD = z + 1
                            Else
                                ' Same level-B group but a new level-C prefix: only the D totals
                                ' are closed, and the C header and its start rows are renewed.
                                If memoria_c <> Mid(rrcd30.Fields.Item("ContoReport").Value, 1, arrayLivelli(3)) And Mid(rrcd30.Fields.Item("ContoReport").Value, arrayLivelli(3) + 1, 1) = "." Then
                                    If Not IsNt(memoria_c) Then
                                        Totali_D(N_revisione, N_Interim, DateArray)
                                    End If
                                    Intestazione_C(N_revisione, N_Interim, DateArray)
                                    Riga_InizioC = z + 1
                                    Riga_InizioD = z + 1
                                    VeroC = True
                                Else
                                    ' A level-C prefix change on a code without a deeper segment,
                                    ' while a C group is open, closes D and C, writes a B header
                                    ' and leaves VeroC False.
                                    If memoria_c <> Mid(rrcd30.Fields.Item("ContoReport").Value, 1, arrayLivelli(3)) And VeroC = True Then

                                        If Not IsNt(memoria_c) Then
                                            Totali_D(N_revisione, N_Interim, DateArray)
                                        End If
                                        If Not IsNt(memoria_c) Then
                                            Totali_C(N_revisione, N_Interim, DateArray)
                                        End If
                                        Intestazione_B(N_revisione, N_Interim, DateArray)
                                        Riga_InizioC = z + 1
                                        Riga_InizioD = z + 1
                                        VeroC = False
                                    End If
                                End If
                            End If
                        End If
                    End If
                Else
                    ' With two levels, only a new level-B prefix on a code with a deeper segment
                    ' is handled. Riga_InizioB takes Riga_InizioD's value for the Totali_D call
                    ' and is set to z once the new B header is written.
                    If ContaLivelli = 2 Then
                        If Not IsNt(memoria_b) And memoria_b <> Mid(rrcd30.Fields.Item("ContoReport").Value, 1, arrayLivelli(2)) And Mid(rrcd30.Fields.Item("ContoReport").Value, arrayLivelli(3) + 1, 1) = "." Then
                            Riga_InizioB = Riga_InizioD
                            Totali_D(N_revisione, N_Interim, DateArray)
                            Intestazione_B(N_revisione, N_Interim, DateArray)
                            Riga_InizioB = z

                        End If
                    End If

                End If

                ' One sheet row per record.
                z = z + 1
                Col = 0
                ' Copies the seven fixed fields into columns 1 to 7 and shades column 7. The
                ' PContribution and O_Contribution cells are then overwritten with blanks, one
                ' space when IsNt rejects the value and two when it accepts it, so their raw
                ' values never show.
                For N = 0 To Colonne1 - 1
                    Col = Col + 1
                    GestisciExcel.MyXl.Application.Cells.Item(z, Col).Value = rrcd30.Fields(N).Value
                    If Col = 7 Then GestisciExcel.MyXl.Application.Cells.Item(z, Col).Select() : GestisciExcel.MyXl.Application.Cells.Item(z, Col).Interior.ColorIndex = 34
                    If LCase(rrcd30.Fields(N).Name) = LCase("PContribution") And Not IsNt(rrcd30.Fields(N).Value) Then
                        GestisciExcel.MyXl.Application.Cells.Item(z, Col).Value = " "
                        GestisciExcel.MyXl.Application.Cells.Item(z, Col).Font.Bold = True
                    Else
                        If LCase(rrcd30.Fields(N).Name) = LCase("PContribution") And IsNt(rrcd30.Fields(N).Value) Then
                            GestisciExcel.MyXl.Application.Cells.Item(z, Col).Value = "  "
                            GestisciExcel.MyXl.Application.Cells.Item(z, Col).Font.Bold = True
                        End If
                    End If
                    If LCase(rrcd30.Fields(N).Name) = LCase("O_Contribution") And Not IsNt(rrcd30.Fields(N).Value) Then
                        GestisciExcel.MyXl.Application.Cells.Item(z, Col).Value = " "
                        GestisciExcel.MyXl.Application.Cells.Item(z, Col).Font.Bold = True
                    Else
                        If LCase(rrcd30.Fields(N).Name) = LCase("O_Contribution") And IsNt(rrcd30.Fields(N).Value) Then
                            GestisciExcel.MyXl.Application.Cells.Item(z, Col).Value = "  "
                            GestisciExcel.MyXl.Application.Cells.Item(z, Col).Font.Bold = True
                        End If
                    End If
                Next
                GestisciExcel.MyXl.Application.Cells.Item(z, Col).Font.Bold = True
                ' F is a field index: 6 is the last fixed field, and the revision pair moves it on
                ' by two.
                F = 6

                '' GRIGLIA
                If Not IsNt(N_revisione) Then
                    Col = Col + 1
                    GestisciExcel.MyXl.Application.Cells.Item(z, Col).Value = rrcd30.Fields.Item("Revision").Value
                    Col = Col + 1
                    GestisciExcel.MyXl.Application.Cells.Item(z, Col).Value = rrcd30.Fields.Item("budgetrevised").Value
                    GestisciExcel.MyXl.Application.Cells.Item(z, Col).Font.Bold = True
                    GestisciExcel.MyXl.Application.Cells.Item(z, Col).Interior.ColorIndex = 34
                    F = F + 2
                End If
                ' Each period reads three consecutive fields into the budget, expenses and
                ' converted columns, and the fourth column gets converted*100/budget; for example,
                ' budget 2000 and converted 500 give 25. The percentage is left empty when IsNt
                ' accepts the budget field. The Stringa assignments only read field names and the
                ' field count.
                For N = 0 To N_Interim - 1
                    F = F + 1
                    Stringa = rrcd30.Fields.Item(F).Name
                    Col = Col + 1
                    GestisciExcel.MyXl.Application.Cells.Item(z, Col).Value = rrcd30.Fields.Item(F).Value
                    GestisciExcel.MyXl.Application.Cells.Item(z, Col).Font.Bold = True
                    GestisciExcel.MyXl.Application.Cells.Item(z, Col).Interior.ColorIndex = 34
                    Stringa = rrcd30.Fields.Count
                    F = F + 1
                    Stringa = rrcd30.Fields.Item(F).Name
                    Col = Col + 1
                    GestisciExcel.MyXl.Application.Cells.Item(z, Col).Value = rrcd30.Fields.Item(F).Value
                    Col = Col + 1
                    ' Residuo sums the unconverted expense fields of this row and decides below
                    ' whether a balance formula is written; it is zeroed after each record.
                    Residuo = Residuo + rrcd30.Fields.Item(F).Value
                    F = F + 1
                    Stringa = rrcd30.Fields.Item(F).Name
                    GestisciExcel.MyXl.Application.Cells.Item(z, Col).Value = rrcd30.Fields.Item(F).Value
                    Col = Col + 1
                    Stringa = rrcd30.Fields.Item(F - 2).Name
                    If Not IsNt(rrcd30.Fields.Item(F - 2).Value) Then
                        GestisciExcel.MyXl.Application.Cells.Item(z, Col).Value = (rrcd30.Fields.Item(F).Value * 100) / rrcd30.Fields.Item(F - 2).Value
                    End If

                Next

            End With
            Col = Col + 1
            ' The balance is an R1C1 formula: the budget column minus every converted-expense
            ' column, all as offsets to the left. With no revision and one period, the balance is
            ' column 12, arrayColonne(0) is 6 and arrayColonne(1) is 10, giving "=RC[-5]-RC[-2]"
            ' (columns 7 and 10).
            If Not IsNt(Residuo) Then
                If IsNt(N_revisione) Then
                    F = Col - arrayColonne(0) - 1
                Else
                    F = Col - arrayColonne(0)
                End If

                Stringa = "=RC[-" & F & "]"
                For iii = 1 To ii
                    F = Col - arrayColonne(iii)
                    If Not IsNt(F) Then
                        Stringa = Stringa & "-RC[-" & F & "]"
                    End If
                Next
                GestisciExcel.MyXl.Application.Cells.Item(z, Col).Font.Bold = True
                GestisciExcel.MyXl.Application.Cells.Item(z, Col).Value = Stringa
                GestisciExcel.MyXl.Application.Cells.Item(z, Col).Interior.ColorIndex = 34


            End If

            Residuo = 0


            If rrcd30.EOF Then Exit Do
            rrcd30.MoveNext()
        Loop


        ' After the last record, groups still open are totalled from the innermost outward, each
        ' one row below the previous.
        If Not IsNt(memoria_c) Then
            z = z + 1
            Totali_D(N_revisione, N_Interim, DateArray)
            z = z + 1
            Totali_C(N_revisione, N_Interim, DateArray)
        End If
        If Not IsNt(memoria_b) Then
            z = z + 1
            Totali_B(N_revisione, N_Interim, DateArray)
        End If
        z = z + 1
        If Not IsNt(memoria_a) Then
            Totali_A(N_revisione, N_Interim, DateArray)
        End If


        ' Leaves one empty row before the grand-total row.
        z = z + 2
        ' arrayRighe(0) to arrayRighe(rr) hold rows to add, each turned into a relative row
        ' offset; for example, z 40 with rows 20 and 35 gives "=(R[-20]C)+(R[-5]C)". The entries
        ' and rr are zeroed after use, so the next report starts with an empty list.
        ff = z - arrayRighe(0)

        arrayRighe(0) = 0
        ' When IsNt accepts the offset, the formula falls back to the row just above.
        If IsNt(ff) Then ff = 1
        Stringa = "=(R[-" & ff & "]C)"
        For i = 1 To rr
            If Not IsNt(arrayRighe(i)) Then
                ff = z - arrayRighe(i)
                arrayRighe(i) = 0
                Stringa = Stringa & "+(R[-" & ff & "]C)"
            End If
        Next
        rr = 0
        ' The same formula goes into column 7, into both revision columns when present, into each
        ' period's budget and converted columns (expenses and percentage are skipped), and into
        ' the balance column.
        Col = Colonne1
        GestisciExcel.MyXl.Application.Cells.Item(z, Col).Value = Stringa
        GestisciExcel.MyXl.Application.Cells.Item(z, Col).Font.Bold = True
        If Not IsNt(N_revisione) Then
            Col = Col + 1
            GestisciExcel.MyXl.Application.Cells.Item(z, Col).Value = Stringa
            GestisciExcel.MyXl.Application.Cells.Item(z, Col).Font.Bold = True
            Col = Col + 1
            GestisciExcel.MyXl.Application.Cells.Item(z, Col).Value = Stringa
            GestisciExcel.MyXl.Application.Cells.Item(z, Col).Font.Bold = True
        End If
        F = Col
        For N = 0 To N_Interim - 1
            F = F + 1
            Col = Col + 1
            GestisciExcel.MyXl.Application.Cells.Item(z, Col).Value = Stringa
            GestisciExcel.MyXl.Application.Cells.Item(z, Col).Font.Bold = True
            F = F + 1
            Col = Col + 1
            F = F + 1
            Col = Col + 1
            GestisciExcel.MyXl.Application.Cells.Item(z, Col).Value = Stringa
            GestisciExcel.MyXl.Application.Cells.Item(z, Col).Font.Bold = True
            Col = Col + 1
        Next
        Col = Col + 1
        GestisciExcel.MyXl.Application.Cells.Item(z, Col).Value = Stringa
        GestisciExcel.MyXl.Application.Cells.Item(z, Col).Font.Bold = True
        ' The whole total row, from column 1 through the balance column, gets a coloured fill,
        ' font colour index 2 and size 14.
        For F = 1 To Col
            GestisciExcel.MyXl.Application.Cells.Item(z, F).Interior.ColorIndex = 41
            GestisciExcel.MyXl.Application.Cells.Item(z, F).Font.ColorIndex = 2
            GestisciExcel.MyXl.Application.Cells.Item(z, F).Font.Size = 14
        Next
        ' Once the recordset is closed, any later error reaches the handler with a closed state,
        ' so the message is shown and the routine stops instead of resuming.
        rrcd30.Close()
        ' Borders cover the block from the labels in row 7 down to the grand-total row and across
        ' to the balance column: no diagonals, and thin automatic-colour lines on the outer edges
        ' and between columns.
        GestisciExcel.xlSheet.Range("A7:" & Lettera(Col) & z).Select()
        GestisciExcel.MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlDiagonalDown).LineStyle = Excel.Constants.xlNone
        GestisciExcel.MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlDiagonalUp).LineStyle = Excel.Constants.xlNone
        With GestisciExcel.MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeLeft)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .Weight = Excel.XlBorderWeight.xlThin
            .ColorIndex = Excel.Constants.xlAutomatic
        End With
        With GestisciExcel.MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeTop)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .Weight = Excel.XlBorderWeight.xlThin
            .ColorIndex = Excel.Constants.xlAutomatic
        End With
        With GestisciExcel.MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeBottom)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .Weight = Excel.XlBorderWeight.xlThin
            .ColorIndex = Excel.Constants.xlAutomatic
        End With
        With GestisciExcel.MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeRight)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .Weight = Excel.XlBorderWeight.xlThin
            .ColorIndex = Excel.Constants.xlAutomatic
        End With

        With GestisciExcel.MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlInsideVertical)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .Weight = Excel.XlBorderWeight.xlThin
            .ColorIndex = Excel.Constants.xlAutomatic
        End With
        With GestisciExcel.MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlInsideHorizontal)
        End With
        Exit Sub
L0:
        If rrcd30.State = ADODB.ObjectStateEnum.adStateClosed Then MsgBox(Err.Description) : Exit Sub
        Resume Next
    End Sub

End Module
