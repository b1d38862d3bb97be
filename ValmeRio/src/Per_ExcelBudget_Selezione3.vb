Imports ADODB
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Module Per_ExcelBudget_Selezione3
    Dim txtFile As String
    Dim C_Progetto As Double
    Dim iii, i, ii, ff As Short
    Dim numero As String
    Dim z As Integer
    Dim N As Short
    '-------------------------------(Variabili)
    Dim ColBudget As Integer
    Dim C_progetto_sede As Short
    Dim Col As Integer
    Dim Rig As Integer
    Dim f As Integer
    Dim titolobreve As String
    Dim Passi, Passo_attuale As Decimal
    '-------------------------------(SUBROUTINES)
    '-------------------------------(Crea_Excel_Budget)
    Private Sub Azzera()
        ' Clears every piece of module state the report uses. The row arrays are read with indexes
        ' up to 100, so they need at least 101 elements.
        txtFile = ""
        C_Progetto = 0                           'Codice del progetto
        Colonne1 = 0                             ' conta le colonne bianche che rimandano ai livelli BI
        Riga_InizioA = 0                         'Indica in quale riga parte il ciclo
        Riga_InizioB = 0                         'Indica in quale riga parte il ciclo
        Riga_InizioC = 0                         'Indica in quale riga parte il ciclo
        memoria_a = ""
        memoria_b = ""
        memoria_c = ""
        ContaLivelli = 0 : LivelloN = 0
        Residuo = 0
        i = 0 : ii = 0 : iii = 0 : ff = 0
        numero = ""
        arrayLivelli(3) = 0
        arrayColonne(20) = 0
        arrayRigheA(100) = 0
        arrayRigheB(100) = 0
        rrD = 0
        For rrD = 0 To 20                        'azzera array colonne
            arrayColonne(rrD) = 0
        Next rrD
        For rrD = 0 To 100                       'Azzera la memoria
            arrayRighe(rrD) = 0
            arrayRigheA(rrD) = 0
            arrayRigheB(rrD) = 0
            arrayRigheC(rrD) = 0
            arrayRigheD(rrD) = 0
        Next rrD
        rrD = 0 : rr = 0 : rrB = 0               'Azzera le variabili di contatore
        z = 0 : N = 0                            'indici
        ColBudget = 0                            'Numero della colonna del Budget
        rrcd30 = New ADODB.Recordset             'Recordset che legge la tabella Staff
        C_progetto_sede = 0                      'variabile per depositare Codice Progetto
        Rig = 0 : Col = 0 : f = 0                'indici
        titolobreve = ""
        Passi = 0 : Passo_attuale = 0
    End Sub
    '------------------------------------------(Crea_BudgetReport_Selezione3)
    Sub Crea_Excel_BudgetReport_Selezione3(ByRef Stringa As String, _
                                           ByRef N_revisione As Integer, _
                                           ByRef N_Interim As Integer, _
                                           ByRef DateArray() As Date)
        ' Module-level state lasts between calls, so counters, row arrays and the rrcd30 recordset
        ' are reset before each report. The report uses the sheet named by Stringa: titles in row
        ' 7, dates in row 6, grouped records with subtotal rows below, then a grand total and
        ' borders.
        Call Azzera()
        MyXl.Application.Visible = True
        Call FocusSheet(Stringa)
        ' Selecting every cell first makes the font settings below apply to the whole sheet.
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()         'Attiva la prima cella della pagina del foglio di lavoro
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"     'Applica il font a tutto il foglio
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = XlUnderlineStyle.xlUnderlineStyleNone
        End With
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"     'Applica il font a tutto il foglio
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = XlUnderlineStyle.xlUnderlineStyleNone
        End With
        'Stampa la prima riga di intestazione
        ContaLivelli = 0
        N = 0
        ' From here on any runtime error jumps to L0, whose Resume Next goes on with the statement
        ' after the one that failed. A failing cell write, query or field lookup leaves that cell
        ' or step out, and the report still runs to the end.
        On Error GoTo L0
        With rrcd30
            .Let_ActiveConnection(cn)
            .CursorType = CursorTypeEnum.adOpenKeyset
            .LockType = LockTypeEnum.adLockPessimistic
            .CursorLocation = CursorLocationEnum.adUseClient
            .Open(TblInput)
        End With

        Call Intesta_Progetto(DateArray, N_Interim)
        Col = 0 : N = 0
        '....................................................(Prima Colonna)---------------------------
        For N = 0 To 5   'Inserisce le prime 6 colonne
            Col = Col + 1
            MyXl.Application.Cells(7, Col).Font.Bold = True
            If LCase(rrcd30.Fields(N).Name) = LCase("category") Then
                MyXl.Application.Cells(7, Col).Value = "Category"
            End If
            If LCase(rrcd30.Fields(N).Name) = LCase("ContoReport") Then
                MyXl.Application.Cells(7, Col).Value = "Budget Item"
            End If
            If LCase(rrcd30.Fields(N).Name) = LCase("NomeConto") Then
                MyXl.Application.Cells(7, Col).Value = "Description "
            End If
            If LCase(rrcd30.Fields(N).Name) = LCase("PContribution") Then
                MyXl.Application.Cells(7, Col).Value = " "
            End If
            If LCase(rrcd30.Fields(N).Name) = LCase("O_Contribution") Then
                MyXl.Application.Cells(7, Col).Value = " "
            End If
            If N = 5 Then
                MyXl.Application.Cells(7, Col).Value = "First Budget Approved "
                MyXl.Application.Cells(6, Col).Value = DateArray(17)
                arrayColonne(0) = N
            End If
        Next N
        '.............................................................
        Colonne1 = 6
        ' Column layout, e.g. N_revisione = 2 and N_Interim = 3: columns 1 to 6 fixed, 7 to 10
        ' revision pairs, 11 to 16 interim pairs.
        Col = Colonne1
        If Not IsNt(N_revisione) Then
            For N = 0 To N_revisione - 1   'Inserisce le prossime colonne in base al numero delle revisioni
                Col = Col + 1
                MyXl.Application.Cells(7, Col).Font.Bold = True
                MyXl.Application.Cells(6, Col).Font.Bold = True
                MyXl.Application.Cells(7, Col).Value = " Revision "
                ' Revision dates start at DateArray(12), one per revision. Interim dates use
                ' indexes 0 to N_Interim-1, and 17 holds the first approved budget date.
                MyXl.Application.Cells(6, Col).Value = DateArray(11 + N + 1)
                Col = Col + 1
                MyXl.Application.Cells(7, Col).Font.Bold = True
                MyXl.Application.Cells(6, Col).Font.Bold = True
                MyXl.Application.Cells(7, Col).Value = "Budget Revised "
            Next N
        End If
        f = Col
        ii = 0                              'imposta il contatore al primo blocco BUDGET
        ' Each interim period takes two columns: Budget, with its date in row 6, then %.
        For N = 0 To N_Interim - 1          'Intesta BUDGET %
            Col = Col + 1
            MyXl.Application.Cells(7, Col).Font.Bold = True
            MyXl.Application.Cells(7, Col).Value = " Budget "
            MyXl.Application.Cells(6, Col).Value = DateArray(N)
            MyXl.Application.Cells(6, Col).Font.Bold = True
            Col = Col + 1
            MyXl.Application.Cells(7, Col).Value = " % "
            MyXl.Application.Cells(7, Col).Font.Bold = True
        Next N
        Col = 0 : z = 8       'Numero delle righe a partire dalla cella z1, l'indice Z può aumentare fino a 211
        'Azzera l'indice dell'array delle righe dei totali 
        rr = 0                                      'Numero di memoria da 0 a 99
        LivelloN = 0 : ContaLivelli = 0
        ' Intestazione_A cuts ContoReport to arrayLivelli(1) characters, so the level lengths must
        ' be known before the first heading.
        Call Controlla_Livelli_BI()         'Controlla quanti livelli sono stati scelti
        'Intestazione del Report BUDGET REPORT
        Call Intestazione_A(N_revisione, N_Interim, DateArray)
        ' Only three prefix lengths, arrayLivelli(1) to (3), are used, so a higher count is
        ' treated as three.
        If ContaLivelli > 3 Then ContaLivelli = 3
        ' The loop starts from the first record, the same one Intestazione_A used for the first
        ' level-A heading.
        rrcd30.MoveFirst()
        VeroC = False : veroD = False

        While (rrcd30.EOF = False)
            If rrcd30.EOF = True Then Exit While
            With rrcd30
                ' Level-A change: the first arrayLivelli(1) characters of ContoReport differ from
                ' the open group. Open groups are closed innermost first (D, C, B, then A) before
                ' the new headings, because each total's relative formula counts back from the
                ' current row into the group being closed.
                If Not IsNt(memoria_a) And memoria_a <> Mid(rrcd30!ContoReport.Value, 1, arrayLivelli(1)) Then
                    If Not IsNt(memoria_c) Then
                        Call Totali_D(N_revisione, N_Interim, DateArray)
                        Call Totali_C(N_revisione, N_Interim, DateArray)
                    End If
                    If Not IsNt(memoria_b) Then
                        Call Totali_B(N_revisione, N_Interim, DateArray)
                    End If
                    Call Totali_A(N_revisione, N_Interim, DateArray)
                    Call Intestazione_A(N_revisione, N_Interim, DateArray)
                    memoria_c = "" : memoria_b = "" : VeroC = False
                    If ContaLivelli > 1 Then
                        Call Intestazione_B(N_revisione, N_Interim, DateArray)
                        ' A level-C heading opens only when the character right after the level-3
                        ' prefix is "." (with arrayLivelli(3) = 5, character 6 of ContoReport).
                        If ContaLivelli = 3 And Mid(rrcd30!ContoReport.Value, arrayLivelli(3) + 1, 1) = "." Then
                            Call Intestazione_C(N_revisione, N_Interim, DateArray)
                        End If
                    End If
                    Riga_InizioD = z + 1
                    Riga_InizioC = z + 1
                    Riga_InizioB = z + 1
                    Riga_InizioA = z + 1
                Else    'If Not IsNt(memoria_a) And memoria_A <> Mid(rrcd30!ContoReport.Value, 1, arrayLivelli(1)) Then
                    If IsNt(memoria_a) Then
                        Call Intestazione_A(N_revisione, N_Interim, DateArray)
                        Riga_InizioA = z
                        Riga_InizioB = z + 1 : Riga_InizioC = z + 1 : Riga_InizioD = z + 1
                        If ContaLivelli > 1 Then
                            Call Intestazione_B(N_revisione, N_Interim, DateArray)
                            If ContaLivelli = 3 And Mid(rrcd30!ContoReport.Value, arrayLivelli(3) + 1, 1) = "." Then   'Inserisce il codice se verificata la condizione
                                Call Intestazione_C(N_revisione, N_Interim, DateArray)
                            End If
                        End If
                    End If
                End If    'If Not IsNt(memoria_a) And memoria_A <> Mid(rrcd30!ContoReport.Value, 1, arrayLivelli(1)) Then
                '-----------Tre livelli
                If ContaLivelli > 2 Then
                    ' Level-B prefix changed and the record has a level-C subsection: close D, C
                    ' and B, then open B and C headings and set VeroC so the C group gets closed
                    ' later.
                    If memoria_b <> Mid(rrcd30!ContoReport.Value, 1, arrayLivelli(2)) And Mid(rrcd30!ContoReport.Value, arrayLivelli(3) + 1, 1) = "." Then
                        If Not IsNt(memoria_c) Then
                            Call Totali_D(N_revisione, N_Interim, DateArray)
                        End If
                        If Not IsNt(memoria_b) Then
                            If Not IsNt(memoria_c) Then
                                Call Totali_C(N_revisione, N_Interim, DateArray)
                            End If
                            Call Totali_B(N_revisione, N_Interim, DateArray)
                        End If
                        Call Intestazione_B(N_revisione, N_Interim, DateArray)
                        If Mid(rrcd30!ContoReport.Value, arrayLivelli(3) + 1, 1) = "." Then
                            Call Intestazione_C(N_revisione, N_Interim, DateArray) : VeroC = True
                        End If
                        Riga_InizioB = z + 1 : Riga_InizioC = z + 1 : Riga_InizioD = z + 1
                    Else   'If memoria_b <> Mid(rrcd30!ContoReport.Value, 1, arrayLivelli(2)) And Mid(rrcd30!ContoReport.Value, arrayLivelli(3) + 1, 1) = "." Then()
                        ' Level-B prefix changed with no subsection: only a B heading opens and
                        ' VeroC is cleared, so no level-C total is expected for this group.
                        If memoria_b <> Mid(rrcd30!ContoReport.Value, 1, arrayLivelli(2)) And Mid(rrcd30!ContoReport.Value, arrayLivelli(3) + 1, 1) <> "." Then
                            If Not IsNt(memoria_c) Then
                                Call Totali_D(N_revisione, N_Interim, DateArray)
                            End If
                            If Not IsNt(memoria_b) Then
                                If Not IsNt(memoria_c) Then
                                    Call Totali_C(N_revisione, N_Interim, DateArray)
                                End If
                                Call Totali_B(N_revisione, N_Interim, DateArray)
                            End If
                            Call Intestazione_B(N_revisione, N_Interim, DateArray)
                            VeroC = False
                            Riga_InizioB = z + 1 : Riga_InizioC = z + 1 : Riga_InizioD = z + 1
                        Else   'If memoria_b <> Mid(rrcd30!ContoReport.Value, 1, arrayLivelli(2)) And Mid(rrcd30!ContoReport.Value, arrayLivelli(3) + 1, 1) <> "." Then()
                            If memoria_b <> Mid(rrcd30!ContoReport.Value, 1, arrayLivelli(2)) And VeroC = True Then       'Caso di Cateoria A.1.2 con sottosezione .
                                If Not IsNt(memoria_c) Then
                                    Call Totali_D(N_revisione, N_Interim, DateArray)
                                End If
                                If Not IsNt(memoria_b) Then
                                    If Not IsNt(memoria_c) Then
                                        Call Totali_C(N_revisione, N_Interim, DateArray)
                                    End If
                                    Call Totali_B(N_revisione, N_Interim, DateArray)
                                End If
                                Call Intestazione_B(N_revisione, N_Interim, DateArray)
                                memoria_c = "" : VeroC = False
                                Riga_InizioB = z + 1 : Riga_InizioC = z + 1 : Riga_InizioD = z + 1
                            Else  'If memoria_b <> Mid(rrcd30!ContoReport.Value, 1, arrayLivelli(2)) And VeroC = True Then
                                ' Same level-B group, new level-C prefix with a subsection: only
                                ' the level-D sum is closed before the new C heading. That D row
                                ' is recorded in arrayRigheD, so the later level-C total adds it
                                ' in.
                                If memoria_C <> Mid(rrcd30!ContoReport.Value, 1, arrayLivelli(3)) And Mid(rrcd30!ContoReport.Value, arrayLivelli(3) + 1, 1) = "." Then
                                    If Not IsNt(memoria_c) Then
                                        Call Totali_D(N_revisione, N_Interim, DateArray)
                                    End If
                                    Call Intestazione_C(N_revisione, N_Interim, DateArray)
                                    Riga_InizioC = z + 1 : Riga_InizioD = z + 1 : VeroC = True
                                Else 'If memoria_C <> Mid(rrcd30!ContoReport.Value, 1, arrayLivelli(3)) And Mid(rrcd30!ContoReport.Value, arrayLivelli(3) + 1, 1) = "." Then
                                    ' A record with no subsection after a C group (VeroC set)
                                    ' closes the D and C totals and writes a level-B heading row
                                    ' again.
                                    If memoria_C <> Mid(rrcd30!ContoReport.Value, 1, arrayLivelli(3)) And VeroC = True Then   'Caso di passaggio a una categoria B.1.3
                                        If Not IsNt(memoria_c) Then
                                            Call Totali_D(N_revisione, N_Interim, DateArray)
                                        End If
                                        If Not IsNt(memoria_c) Then
                                            Call Totali_C(N_revisione, N_Interim, DateArray)
                                        End If
                                        Call Intestazione_B(N_revisione, N_Interim, DateArray)
                                        Riga_InizioC = z + 1 : Riga_InizioD = z + 1 : VeroC = False
                                    End If       'If memoria_C <> Mid(rrcd30!ContoReport.Value, 1, arrayLivelli(3)) And VeroC = True Then 
                                End If 'If memoria_C <> Mid(rrcd30!ContoReport.Value, 1, arrayLivelli(3)) And Mid(rrcd30!ContoReport.Value, arrayLivelli(3) + 1, 1) = "." Then
                            End If 'If memoria_b <> Mid(rrcd30!ContoReport.Value, 1, arrayLivelli(2)) And VeroC = True Then
                        End If  'If memoria_b <> Mid(rrcd30!ContoReport.Value, 1, arrayLivelli(2)) And Mid(rrcd30!ContoReport.Value, arrayLivelli(3) + 1, 1) <> "." Then()
                    End If ' If memoria_b <> Mid(rrcd30!ContoReport.Value, 1, arrayLivelli(2)) And Mid(rrcd30!ContoReport.Value, arrayLivelli(3) + 1, 1) = "." Then
                Else   'If ContaLivelli > 2 Then
                    '----------------Due livelli
                    If ContaLivelli = 2 Then
                        ' Two-level reports close the previous group with a level-D SUM before the
                        ' new B heading. The test reads the character after the first
                        ' arrayLivelli(3) characters, as the three-level branches do.
                        If Not IsNt(memoria_b) And memoria_b <> Mid(rrcd30!ContoReport.Value, 1, arrayLivelli(2)) And Mid(rrcd30!ContoReport.Value, arrayLivelli(3) + 1, 1) = "." Then
                            Riga_InizioB = Riga_InizioD
                            Call Totali_D(N_revisione, N_Interim, DateArray)
                            Call Intestazione_B(N_revisione, N_Interim, DateArray)
                            Riga_InizioB = z
                        End If
                    End If
                End If     'Fine livello a due o tre punti

                '----------------------------------------------------------Inserisce prima colonna

                z = z + 1   'incrementa la riga
                ' z was just moved past the last heading or total row, because those routines
                ' leave z on the row they wrote.
                Col = 0 : N = 0                               'Azzera le colonne e le variabili
                Do
                    Col = Col + 1
                    ' Fields 0 to 6 go into columns 1 to 7. Column 7 is overwritten by the
                    ' revision columns when N_revisione is at least 1. With no revisions, the
                    ' budget loop writes field 6 there again.
                    MyXl.Application.Cells(z, Col).Value = rrcd30.Fields(N).Value

                    If LCase(rrcd30.Fields(N).Name) = LCase("PContribution") And Not IsNt(rrcd30.Fields(N).Value) Then
                        ' The contribution cells end up blank either way: one space when IsNt is
                        ' false for the value, two spaces when it is true.
                        MyXl.Application.Cells(z, Col).Value = " "
                        MyXl.Application.Cells(z, Col).Font.Bold = True
                    Else
                        If LCase(rrcd30.Fields(N).Name) = LCase("PContribution") And IsNt(rrcd30.Fields(N).Value) Then
                            MyXl.Application.Cells(z, Col).Value = "  "
                            MyXl.Application.Cells(z, Col).Font.Bold = True
                        End If
                    End If
                    If LCase(rrcd30.Fields(N).Name) = LCase("O_Contribution") And Not IsNt(rrcd30.Fields(N).Value) Then
                        MyXl.Application.Cells(z, Col).Value = " "
                        MyXl.Application.Cells(z, Col).Font.Bold = True
                    Else
                        If LCase(rrcd30.Fields(N).Name) = LCase("O_Contribution") And IsNt(rrcd30.Fields(N).Value) Then
                            MyXl.Application.Cells(z, Col).Value = "  "
                            MyXl.Application.Cells(z, Col).Font.Bold = True
                        End If
                    End If
                    N = N + 1
                Loop Until N > 6
                ' Col is 7 here, so column 6, the First Budget Approved value, is highlighted.
                MyXl.Application.Cells(z, Col - 1).Font.Bold = True           'Lettera in grassetto
                MyXl.Application.Cells(z, Col - 1).Interior.ColorIndex = 34   'Colore di sfondo
                'aggiunge le revisioni
                Col = Colonne1 : f = Colonne1
                If Not IsNt(N_revisione) Then
                    ' Only revisions 1 to 5 have field names here. A higher N matches no case and
                    ' writes nothing.
                    For N = 1 To CShort(N_revisione)
                        Select Case N
                            Case 1
                                Col = Col + 1
                                MyXl.Application.Cells(z, Col).Value = rrcd30.Fields("Revision1").Value
                                Col = Col + 1
                                MyXl.Application.Cells(z, Col).Value = rrcd30.Fields("BudgetRevised1").Value
                                MyXl.Application.Cells(z, Col).Font.Bold = True
                                MyXl.Application.Cells(z, Col).Interior.ColorIndex = 34
                            Case 2
                                Col = Col + 1
                                MyXl.Application.Cells(z, Col).Value = rrcd30.Fields("Revision2").Value
                                Col = Col + 1
                                MyXl.Application.Cells(z, Col).Value = rrcd30.Fields("BudgetRevised2").Value
                                MyXl.Application.Cells(z, Col).Font.Bold = True
                                MyXl.Application.Cells(z, Col).Interior.ColorIndex = 34
                            Case 3
                                Col = Col + 1
                                MyXl.Application.Cells(z, Col).Value = rrcd30.Fields("Revision3").Value
                                Col = Col + 1
                                MyXl.Application.Cells(z, Col).Value = rrcd30.Fields("BudgetRevised3").Value
                                MyXl.Application.Cells(z, Col).Font.Bold = True
                                MyXl.Application.Cells(z, Col).Interior.ColorIndex = 34
                            Case 4
                                Col = Col + 1
                                MyXl.Application.Cells(z, Col).Value = rrcd30.Fields("Revision4").Value
                                Col = Col + 1
                                MyXl.Application.Cells(z, Col).Value = rrcd30.Fields("BudgetRevised4").Value
                                MyXl.Application.Cells(z, Col).Font.Bold = True
                                MyXl.Application.Cells(z, Col).Interior.ColorIndex = 34
                            Case 5
                                Col = Col + 1
                                MyXl.Application.Cells(z, Col).Value = rrcd30.Fields("Revision5").Value
                                Col = Col + 1
                                MyXl.Application.Cells(z, Col).Value = rrcd30.Fields("BudgetRevised5").Value
                                MyXl.Application.Cells(z, Col).Font.Bold = True
                                MyXl.Application.Cells(z, Col).Interior.ColorIndex = 34
                        End Select
                    Next N
                End If
                f = Col - 1                                              'lancia il valore della riga
                ' Index of the first interim budget field: the 6 fixed fields (0 to 5) plus a
                ' Revision and a BudgetRevised field for each revision. For N_revisione = 2 it is
                ' 10, with fields 6 to 9 as the revision pairs.
                ColBudget = 5 + (N_revisione * 2) + 1
                ' Data columns follow the recordset's field count, not N_Interim, so the query
                ' must return exactly N_Interim interim fields after the revision fields for the
                ' values to sit under the Budget and % headers.
                For N = ColBudget To rrcd30.Fields.Count - 1
                    f = f + 1
                    Col = Col + 1
                    '..................................................................Inserisce l'intestazione
                    MyXl.Application.Cells(z, Col).Value = rrcd30.Fields(N).Value
                    MyXl.Application.Cells(z, Col).Font.Bold = True
                    MyXl.Application.Cells(z, Col).Interior.ColorIndex = 34
                    Col = Col + 1
                    '..................................................................
                    If Not IsNt(rrcd30.Fields(N).Value) Then   'Se il valore del budget non è nullo allora valorizza
                        ' The divisor is always field 5, the first approved budget: 500 against
                        ' 2000 gives 25. The value is written only when interim field N is not
                        ' IsNt.
                        MyXl.Application.Cells(z, Col).Value = (rrcd30.Fields(N).Value * 100) / rrcd30.Fields(5).Value
                    End If
                Next N
            End With    'rrcd30
            Residuo = 0
            'Totalizza solo se sono all'loEof
            If rrcd30.EOF = True Then Exit While
            rrcd30.MoveNext()
        End While
        'Totalizza solo se sono all'uscita dal loop principale
        If Not IsNt(memoria_c) Then
            Call Totali_D(N_revisione, N_Interim, DateArray)
            Call Totali_C(N_revisione, N_Interim, DateArray)
        End If
        If Not IsNt(memoria_b) Then
            Call Totali_B(N_revisione, N_Interim, DateArray)
        End If
        If Not IsNt(memoria_a) Then
            Call Totali_A(N_revisione, N_Interim, DateArray)
        End If
        '----------------------------------------------------------Inserisce riga TOTALI
        '---------------------------Procedura per ricavare i totali generali
        z = z + 2
        '-----------------------------------------------------
        ff = z - arrayRighe(0)    'Primo numero dell'array da sottrarre
        arrayRighe(0) = 0
        ' When IsNt(ff) holds, the first term points at the row directly above.
        If IsNt(ff) Then ff = 1   'Riparte da 1
        ' Stringa is the ByRef parameter, so from here the caller's variable holds the grand-total
        ' formula instead of the sheet name given to FocusSheet. Each term is an R1C1 offset from
        ' row z: level-A totals on rows 15 and 30 with z = 32 give "=(R[-17]C)+(R[-2]C)".
        Stringa = "=(R[-" & ff & "]C)"
        'a questo punto enumera l'array delle righe
        For i = 1 To rr
            If Not IsNt(arrayRighe(i)) Then
                ff = z - arrayRighe(i)
                arrayRighe(i) = 0
                Stringa = Stringa & "+(R[-" & ff & "]C)"
            End If
        Next i
        rr = 0
        Col = Colonne1
        MyXl.Application.Cells(z, Col).Value = Stringa        'Inserisce la colonna Interim 0
        MyXl.Application.Cells(z, Col).Font.Bold = True       'Carattere grassetto
        'aggiunge le revisioni
        If Not IsNt(N_revisione) Then
            ' Every case writes the same pair, so each pass adds one Revision and one Budget
            ' Revised column with the same formula. A value above 5 matches no case and adds none.
            For N = 1 To CShort(N_revisione)
                Select Case N_revisione
                    Case 1
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa         'Inserisce la colonna Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True        'Carattere grassetto
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa        'Inserisce la colonna Budget Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True       'Carattere grassetto
                    Case 2
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa         'Inserisce la colonna Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True        'Carattere grassetto
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa        'Inserisce la colonna Budget Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True       'Carattere grassetto
                    Case 3
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa         'Inserisce la colonna Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True        'Carattere grassetto
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa        'Inserisce la colonna Budget Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True       'Carattere grassetto
                    Case 4
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa         'Inserisce la colonna Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True        'Carattere grassetto
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa        'Inserisce la colonna Budget Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True       'Carattere grassetto
                    Case 5
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa         'Inserisce la colonna Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True        'Carattere grassetto
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa        'Inserisce la colonna Budget Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True       'Carattere grassetto
                End Select
            Next N
        End If                                               'Stampa le revisioni
        f = Col
        ' Only the Budget column of each interim pair gets the formula. The % column is stepped
        ' over and stays empty in total rows.
        For N = 0 To N_Interim - 1          'Intesta BUDGET %
            f = f + 1
            Col = Col + 1
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            Col = Col + 1
        Next N
        ' Grand total row: colour 41, white font, size 14, across every column written.
        For f = 1 To Col
            MyXl.Application.Cells(z, f).Interior.ColorIndex = 41
            MyXl.Application.Cells(z, f).Font.ColorIndex = 2
            MyXl.Application.Cells(z, f).Font.Size = 14
        Next f
        rrcd30.Close()
        ' Borders cover the block from the header row 7 down to the grand total row.
        xlSheet.Range("A7:" & Lettera(Col) & z).Select()   'lancia il valore della riga
        '............................................. Bordature
        MyXl.Application.Selection.Borders(XlBordersIndex.xlDiagonalDown).LineStyle = Constants.xlNone
        MyXl.Application.Selection.Borders(XlBordersIndex.xlDiagonalUp).LineStyle = Constants.xlNone
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlEdgeLeft)
            .LineStyle = XlLineStyle.xlContinuous
            .Weight = XlBorderWeight.xlThin
            .ColorIndex = Constants.xlAutomatic
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlEdgeTop)
            .LineStyle = XlLineStyle.xlContinuous
            .Weight = XlBorderWeight.xlThin
            .ColorIndex = Constants.xlAutomatic
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlEdgeBottom)
            .LineStyle = XlLineStyle.xlContinuous
            .Weight = XlBorderWeight.xlThin
            .ColorIndex = Constants.xlAutomatic
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlEdgeRight)
            .LineStyle = XlLineStyle.xlContinuous
            .Weight = XlBorderWeight.xlThin
            .ColorIndex = Constants.xlAutomatic
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlInsideVertical)
            .LineStyle = XlLineStyle.xlContinuous
            .Weight = XlBorderWeight.xlThin
            .ColorIndex = Constants.xlAutomatic
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlInsideHorizontal)
        End With
        Exit Sub
L0:
        Resume Next
    End Sub
    '------------------------------------------(Intesta_A)
    Private Sub Intestazione_A(ByRef N_revisione As Integer, _
                               ByRef N_Interim As Integer, _
                               ByRef DateArray() As Date)
        ' A level-A heading sits after one blank row. All group start rows restart below it, and
        ' memoria_b and memoria_c are cleared so the next record opens new lower groups.
        z = z + 1     'sale di una riga per l'intestazione
        z = z + 1     'lascia una riga bianca prima di inserire le intestazioni
        memoria_a = Mid(rrcd30!ContoReport.Value, 1, arrayLivelli(1))
        TblInput2 = " select category,idchiave, NomeConto from conti"                   'legge le intestazioni dei Budget Item
        TblInput2 = TblInput2 + " where "
        ' LIKE with a trailing % matches every category starting with the prefix, and the first
        ' row by idchiave supplies the description. Quotes in the prefix are doubled for the SQL
        ' text. Id_Progetto goes in unquoted, so it must be numeric.
        TblInput2 = TblInput2 + " Category like '" & Replace(memoria_a, "'", "''") & "%'"
        TblInput2 = TblInput2 + " and idprogetto = " & Id_Progetto
        TblInput2 = TblInput2 + " order by idchiave "
        rrcd2.Open(Source:=TblInput2, _
                   ActiveConnection:=cn, _
                   CursorType:=ADODB.CursorTypeEnum.adOpenKeyset, _
                   LockType:=ADODB.LockTypeEnum.adLockBatchOptimistic)
        ' The heading fill spans N_Interim*3+8 columns; for N_Interim = 3 that is 17.
        For N = 1 To CShort(N_Interim) * 3 + 8
            MyXl.Application.Cells(z, N).Select()
            MyXl.Application.Cells(z, N).Font.Bold = True           'Carattere grassetto
            With MyXl.Application.Selection.Font                          'Stampa carattere usato
                .NAME = "Times New Roman"                             'Applica il font a tutto il foglio
                .Size = 12
            End With
            With MyXl.Application.Selection.Interior                       'Stampa colore sfondo
                .ColorIndex = 33
            End With
        Next N
        If rrcd2.EOF = False Then
            MyXl.Application.Cells(z, 1).Font.Bold = True           'Carattere grassetto
            MyXl.Application.Cells(z, 1).Value = memoria_a          'Stampa la divisione principale del conto A. B. C ecc Budget Item
            MyXl.Application.Cells(z, 3).Font.Bold = True           'Carattere grassetto
            MyXl.Application.Cells(z, 3).Value = rrcd2.Fields("nomeconto").Value          'Stampa la divisione principale del conto A. B. C ecc Budget Item
        Else
            ' No matching row in conti: the description comes from the current record's NomeConto.
            MyXl.Application.Cells(z, 1).Font.Bold = True           'Carattere grassetto
            MyXl.Application.Cells(z, 1).Value = memoria_a          'Stampa la divisione principale del conto A. B. C ecc Budget Item
            MyXl.Application.Cells(z, 3).Font.Bold = True           'Carattere grassetto
            MyXl.Application.Cells(z, 3).Value = rrcd30.Fields("nomeconto").Value          'Stampa la divisione principale del conto A. B. C ecc Budget Item
        End If
        rrcd2.Close()
        Riga_InizioA = z + 1 : Riga_InizioB = z + 1 : Riga_InizioC = z + 1 : Riga_InizioD = z + 1
        veroC = False : memoria_b = "" : memoria_c = ""        'Azzera la memoria
        '.........................................................................
    End Sub
    '------------------------------------------(Intesta_B)
    Private Sub Intestazione_B(ByRef N_revisione As Integer, _
                               ByRef N_Interim As Integer, _
                               ByRef DateArray() As Date)
        ' A level-B heading goes directly below the previous row, with no blank row. It restarts
        ' the B, C and D start rows below itself but keeps memoria_c.
        z = z + 1       'sale di una riga per l'intestazione
        memoria_b = Mid(rrcd30!ContoReport.Value, 1, arrayLivelli(2))
        memoria_b = Mid(rrcd30!ContoReport.Value, 1, arrayLivelli(2))
        TblInput2 = " select idchiave, NomeConto from conti"                   'legge le intestazioni dei Budget Item
        TblInput2 = TblInput2 + " where "
        TblInput2 = TblInput2 + " Category like '" & Replace(memoria_b, "'", "''") & "%'"
        TblInput2 = TblInput2 + " and idprogetto = " & Id_Progetto
        TblInput2 = TblInput2 + " order by idchiave "
        rrcd2.Open(Source:=TblInput2, _
                   ActiveConnection:=cn, _
                   CursorType:=ADODB.CursorTypeEnum.adOpenKeyset, _
                   LockType:=ADODB.LockTypeEnum.adLockBatchOptimistic)
        For N = 1 To CShort(N_Interim) * 3 + 8
            MyXl.Application.Cells(z, N).Select()
            MyXl.Application.Cells(z, N).Font.Bold = True           'Carattere grassetto
            With MyXl.Application.Selection.Font                          'Stampa carattere usato
                .NAME = "Times New Roman"                             'Applica il font a tutto il foglio
                .Size = 12
            End With
            With MyXl.Application.Selection.Interior                       'Stampa colore sfondo
                .ColorIndex = 33
            End With
        Next N
        If rrcd2.EOF = False Then
            MyXl.Application.Cells(z, 1).Font.Bold = True           'Carattere grassetto
            MyXl.Application.Cells(z, 1).Value = memoria_b          'Stampa la divisione principale del conto A. B. C ecc Budget Item
            MyXl.Application.Cells(z, 3).Font.Bold = True           'Carattere grassetto
            MyXl.Application.Cells(z, 3).Value = rrcd2.Fields("nomeconto").Value          'Stampa la divisione principale del conto A. B. C ecc Budget Item
        Else
            MyXl.Application.Cells(z, 1).Font.Bold = True           'Carattere grassetto
            MyXl.Application.Cells(z, 1).Value = memoria_b          'Stampa la divisione principale del conto A. B. C ecc Budget Item
            MyXl.Application.Cells(z, 3).Font.Bold = True           'Carattere grassetto
            MyXl.Application.Cells(z, 3).Value = rrcd30.Fields("nomeconto").Value          'Stampa la divisione principale del conto A. B. C ecc Budget Item
        End If
        rrcd2.Close()
        Riga_InizioB = z + 1 : Riga_InizioC = z + 1 : Riga_InizioD = z + 1
    End Sub
    '------------------------------------------(Total_A)
    Private Sub Totali_A(ByRef N_revisione As Integer, _
                         ByRef N_Interim As Integer, _
                         ByRef DateArray() As Date)
        ' One level: a single SUM over the detail rows since Riga_InizioA. Either way the total's
        ' row is recorded in arrayRighe for the grand total.
        If IsNt(ContaLivelli) Or ContaLivelli = 1 Then
            z = z + 1
            Col = Colonne1
            ff = z - Riga_InizioA
            Stringa = "=SUM(R[-" & ff & "]C:R[-1]C)"
            arrayRighe(rr) = z
            ' The counter stops at 100, so beyond that each further total overwrites slot 100.
            If rr < 100 Then rr = rr + 1
        Else
            '--------------------------------------------------Inserisce Totale x B
            z = z + 1 : z = z + 1
            Totali_D(N_revisione, N_Interim, DateArray)
            ' Several levels: the formula adds up the level-B total rows recorded in arrayRigheA,
            ' each as a relative reference, and clears each slot once it is used.
            ff = z - arrayRigheA(0)    'Primo numero dell'array da sottrarre
            arrayRigheA(0) = 0
            Stringa = "=(R[-" & ff & "]C)"
            'a questo punto enumera l'array delle righe
            If rrA > 0 Then
                ' rrA counts recorded rows, so slot 0 is the first term and slots 1 to rrA-1
                ' follow.
                For i = 1 To rrA - 1
                    If Not IsNt(z - arrayRigheA(i)) Then
                        ff = z - arrayRigheA(i)
                        arrayRigheA(i) = 0
                        Stringa = Stringa & "+(R[-" & ff & "]C)"
                    End If
                Next i
            End If
            ' All lower-level counters restart for the next level-A group.
            rrA = 0 : rrB = 0 : rrc = 0 : rrD = 0
            arrayRighe(rr) = z
            If rr < 100 Then rr = rr + 1
        End If
        '.....................................................Inserisce Interim 0 Revisioni Budget
        Col = Colonne1
        MyXl.Application.Cells(z, Col).Value = Stringa        'Inserisce la colonna Interim 0
        MyXl.Application.Cells(z, Col).Font.Bold = True       'Carattere grassetto
        'aggiunge le revisioni
        If Not IsNt(N_revisione) Then
            For N = 1 To CShort(N_revisione)
                Select Case N_revisione
                    Case 1
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa         'Inserisce la colonna Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True        'Carattere grassetto
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa        'Inserisce la colonna Budget Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True       'Carattere grassetto
                    Case 2
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa         'Inserisce la colonna Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True        'Carattere grassetto
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa        'Inserisce la colonna Budget Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True       'Carattere grassetto
                    Case 3
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa         'Inserisce la colonna Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True        'Carattere grassetto
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa        'Inserisce la colonna Budget Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True       'Carattere grassetto
                    Case 4
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa         'Inserisce la colonna Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True        'Carattere grassetto
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa        'Inserisce la colonna Budget Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True       'Carattere grassetto
                    Case 5
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa         'Inserisce la colonna Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True        'Carattere grassetto
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa        'Inserisce la colonna Budget Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True       'Carattere grassetto
                End Select
            Next N
        End If                                               'Stampa le revisioni
        f = Col
        For N = 0 To N_Interim - 1          'Intesta BUDGET %
            f = f + 1
            Col = Col + 1
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True        'Carattere grassetto
            Col = Col + 1
        Next N
        ' Level-A totals: colour 41 with white font.
        For f = 1 To Col
            MyXl.Application.Cells(z, f).Interior.ColorIndex = 41
            MyXl.Application.Cells(z, f).Font.ColorIndex = 2
        Next f
    End Sub
    '------------------------------------------(Total_B)
    Private Sub Totali_B(ByRef N_revisione As Integer, _
                         ByRef N_Interim As Integer, _
                         ByRef DateArray() As Date)
        ' Level-B total: adds the level-C total rows from arrayRigheB when arrayRigheB(0) is not
        ' IsNt, otherwise a SUM over the rows since Riga_InizioB. Its own row goes into
        ' arrayRigheA for the level-A total.
        veroC = False
        z = z + 1
        If Not IsNt(arrayRigheB(0)) Then
            ff = z - arrayRigheB(0)    'Primo numero dell'array da sottrarre
            Stringa = "=(R[-" & ff & "]C)"
            arrayRigheB(0) = 0
        Else
            ' E.g. z = 20 and Riga_InizioB = 12 give "=sum(R[-8]C:R[-1]C)", rows 12 to 19.
            ff = z - Riga_InizioB
            Stringa = "=sum(R[-" & ff & "]C:R[-1]C)"
        End If
        If rrB > 0 Then
            For i = 1 To rrB - 1
                If Not IsNt(z - arrayRigheB(i)) Then
                    ff = z - arrayRigheB(i)
                    arrayRigheB(i) = 0
                    Stringa = Stringa & "+(R[-" & ff & "]C)"
                End If
            Next i
        End If
        arrayRigheA(rrA) = z
        ' Stops at 100 like the other counters, so later rows overwrite slot 100.
        If rrA < 100 Then rrA = rrA + 1
        rrB = 0 : rrc = 0 : rrD = 0
        Col = Colonne1
        MyXl.Application.Cells(z, Col).Value = Stringa        'Inserisce la colonna Interim 0
        MyXl.Application.Cells(z, Col).Font.Bold = True       'Carattere grassetto
        'aggiunge le revisioni
        If Not IsNt(N_revisione) Then
            For N = 1 To CShort(N_revisione)
                Select Case N_revisione
                    Case 1
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa         'Inserisce la colonna Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True        'Carattere grassetto
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa        'Inserisce la colonna Budget Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True       'Carattere grassetto
                    Case 2
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa         'Inserisce la colonna Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True        'Carattere grassetto
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa        'Inserisce la colonna Budget Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True       'Carattere grassetto
                    Case 3
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa         'Inserisce la colonna Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True        'Carattere grassetto
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa        'Inserisce la colonna Budget Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True       'Carattere grassetto
                    Case 4
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa         'Inserisce la colonna Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True        'Carattere grassetto
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa        'Inserisce la colonna Budget Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True       'Carattere grassetto
                    Case 5
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa         'Inserisce la colonna Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True        'Carattere grassetto
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa        'Inserisce la colonna Budget Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True       'Carattere grassetto
                End Select
            Next N
        End If                                               'Stampa le revisioni
        f = Col
        For N = 0 To N_Interim - 1          'Intesta BUDGET %
            f = f + 1
            Col = Col + 1
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True        'Carattere grassetto
            Col = Col + 1
        Next N
        ' Level-B totals: colour 40, font colour left as is.
        For f = 1 To Col
            MyXl.Application.Cells(z, f).Interior.ColorIndex = 40
        Next f
    End Sub
    '------------------------------------------(Total_C)
    Private Sub Totali_C(ByRef N_revisione As Integer, _
                         ByRef N_Interim As Integer, _
                         ByRef DateArray() As Date)
        ' Level-C total: built from the level-D rows in arrayRigheD, or a SUM since Riga_InizioC.
        ' Its row goes into arrayRigheB for the level-B total.
        z = z + 1
        If Not IsNt(arrayRigheD(0)) Then
            ff = z - arrayRigheD(0)    'Primo numero dell'array da sottrarre
            Stringa = "=(R[-" & ff & "]C)"
            arrayRigheD(0) = 0
        Else
            ff = z - Riga_InizioC
            Stringa = "=SUM(R[-" & ff & "]C:R[-1]C)"
        End If
        If rrD > 0 Then
            For i = 1 To rrD - 1
                If Not IsNt(z - arrayRigheD(i)) Then
                    ff = z - arrayRigheD(i)
                    arrayRigheD(i) = 0
                    Stringa = Stringa & "+(R[-" & ff & "]C)"
                End If
            Next i
        End If
        rrD = 0 : rrc = 0
        arrayRigheB(rrB) = z
        If rrB < 100 Then rrB = rrB + 1
        Col = Colonne1
        MyXl.Application.Cells(z, Col).Value = Stringa        'Inserisce la colonna Interim 0
        MyXl.Application.Cells(z, Col).Font.Bold = True       'Carattere grassetto
        'aggiunge le revisioni
        If Not IsNt(N_revisione) Then
            For N = 1 To CShort(N_revisione)
                Select Case N_revisione
                    Case 1
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa         'Inserisce la colonna Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True        'Carattere grassetto
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa        'Inserisce la colonna Budget Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True       'Carattere grassetto
                    Case 2
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa         'Inserisce la colonna Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True        'Carattere grassetto
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa        'Inserisce la colonna Budget Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True       'Carattere grassetto
                    Case 3
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa         'Inserisce la colonna Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True        'Carattere grassetto
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa        'Inserisce la colonna Budget Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True       'Carattere grassetto
                    Case 4
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa         'Inserisce la colonna Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True        'Carattere grassetto
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa        'Inserisce la colonna Budget Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True       'Carattere grassetto
                    Case 5
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa         'Inserisce la colonna Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True        'Carattere grassetto
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa        'Inserisce la colonna Budget Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True       'Carattere grassetto
                End Select
            Next N
        End If                                               'Stampa le revisioni
        f = Col
        For N = 0 To N_Interim - 1          'Intesta BUDGET %
            f = f + 1
            Col = Col + 1
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True        'Carattere grassetto
            Col = Col + 1
        Next N
        For f = 1 To Col
            ' Level-C totals: colour 44 with white font.
            MyXl.Application.Cells(z, f).Interior.ColorIndex = 44
            MyXl.Application.Cells(z, f).Font.ColorIndex = 2
        Next f
    End Sub
    '------------------------------------------(Total_D)
    Private Sub Totali_D(ByRef N_revisione As Integer, _
                         ByRef N_Interim As Integer, _
                         ByRef DateArray() As Date)
        ' Innermost subtotal, always a SUM over the detail rows since Riga_InizioD: z = 20 and
        ' Riga_InizioD = 15 give R[-5]C:R[-1]C, rows 15 to 19. The row is recorded in arrayRigheD
        ' for the level-C total, and no fill colour is applied.
        z = z + 1
        ff = z - Riga_InizioD
        Stringa = "=SUM(R[-" & ff & "]C:R[-1]C)"
        arrayRigheD(rrD) = z
        If rrD < 100 Then rrD = rrD + 1
        Col = Colonne1
        Col = Colonne1          'resetta la colonna
        MyXl.Application.Cells(z, Col).Value = Stringa        'Inserisce la colonna Interim 0
        MyXl.Application.Cells(z, Col).Font.Bold = True       'Carattere grassetto
        'aggiunge le revisioni
        If Not IsNt(N_revisione) Then
            For N = 1 To CShort(N_revisione)
                Select Case N_revisione
                    Case 1
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa         'Inserisce la colonna Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True        'Carattere grassetto
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa        'Inserisce la colonna Budget Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True       'Carattere grassetto
                    Case 2
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa         'Inserisce la colonna Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True        'Carattere grassetto
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa        'Inserisce la colonna Budget Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True       'Carattere grassetto
                    Case 3
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa         'Inserisce la colonna Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True        'Carattere grassetto
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa        'Inserisce la colonna Budget Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True       'Carattere grassetto
                    Case 4
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa         'Inserisce la colonna Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True        'Carattere grassetto
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa        'Inserisce la colonna Budget Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True       'Carattere grassetto
                    Case 5
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa         'Inserisce la colonna Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True        'Carattere grassetto
                        Col = Col + 1
                        MyXl.Application.Cells(z, Col).Value = Stringa        'Inserisce la colonna Budget Revisione
                        MyXl.Application.Cells(z, Col).Font.Bold = True       'Carattere grassetto
                End Select
            Next N
        End If                                               'Stampa le revisioni
        f = Col
        For N = 0 To N_Interim - 1          'Intesta BUDGET %
            f = f + 1
            Col = Col + 1
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True        'Carattere grassetto
            Col = Col + 1
        Next N
    End Sub
    '------------------------------------------(Intesta_C)
    Private Sub Intestazione_C(ByRef N_revisione As Integer, _
                               ByRef N_Interim As Integer, _
                               ByRef DateArray() As Date)
        ' A level-C heading is written like the B heading, and its fill spans the same
        ' N_Interim*3+8 columns. When conti has no match, column 3 stays empty.
        z = z + 1       'sale di una riga per l'intestazione
        memoria_c = Mid(rrcd30!ContoReport.Value, 1, arrayLivelli(3))
        TblInput2 = " select idchiave, NomeConto from conti"                   'legge le intestazioni dei Budget Item
        TblInput2 = TblInput2 + " where "
        TblInput2 = TblInput2 + " Category like '" & Replace(memoria_c, "'", "''") & "%'"
        TblInput2 = TblInput2 + " and idprogetto = " & Id_Progetto
        TblInput2 = TblInput2 + " order by idchiave "
        rrcd2.Open(Source:=TblInput2, _
                   ActiveConnection:=cn, _
                   CursorType:=ADODB.CursorTypeEnum.adOpenKeyset, _
                   LockType:=ADODB.LockTypeEnum.adLockBatchOptimistic)
        For N = 1 To CShort(N_Interim) * 3 + 8
            MyXl.Application.Cells(z, N).Select()
            MyXl.Application.Cells(z, N).Font.Bold = True           'Carattere grassetto
            With MyXl.Application.Selection.Font                          'Stampa carattere usato
                .NAME = "Times New Roman"                             'Applica il font a tutto il foglio
                .Size = 10
            End With
            With MyXl.Application.Selection.Interior                       'Stampa colore sfondo
                .ColorIndex = 33
            End With
        Next N
        If rrcd2.EOF = False Then
            MyXl.Application.Cells(z, 1).Font.Bold = True           'Carattere grassetto
            MyXl.Application.Cells(z, 1).Value = memoria_c          'Stampa la divisione principale del conto A. B. C ecc Budget Item
            MyXl.Application.Cells(z, 3).Font.Bold = True           'Carattere grassetto
            MyXl.Application.Cells(z, 3).Value = rrcd2.Fields("nomeconto").Value          'Stampa la divisione principale del conto A. B. C ecc Budget Item
        Else
            MyXl.Application.Cells(z, 1).Font.Bold = True           'Carattere grassetto
            MyXl.Application.Cells(z, 1).Value = memoria_c          'Stampa la divisione principale del conto A. B. C ecc Budget Item
        End If
        rrcd2.Close()
    End Sub
End Module
