' Builds an Excel sheet of exchange rates for the projects active in the year of a given end date.
' Excel_Cambi composes a grouped SQL query over cambi, partitadoppia, progetti and valute, then
' renames and formats a worksheet through the shared MyXl and xlSheet objects. It then walks the
' ADODB recordset row by row, using memoria_b and memoria_c to notice when the project or the
' currency changes. Each project gets a title row, and each currency a shaded heading, its rate
' rows and a Media row holding AVERAGE formulas. The connection cn, the Excel objects and the
' memoria_b marker live outside this Sub and must be ready before the call.
Imports ADODB
Imports Microsoft.Office.Interop.Excel.XlUnderlineStyle
Imports Microsoft.Office.Interop.Excel.Constants

Partial Module ModuleBilancioAllegati

    ''' <summary>
    ''' Writes the rate sheet for the year that contains DataFine; DataFine is only read, even
    ''' though it is passed ByRef.
    ''' </summary>
    Public Sub Excel_Cambi(ByRef DataFine As Date)
        Dim cont1 As Integer
        Dim cont3 As Double
        Dim indice As Integer
        Dim indice1 As Short
        Dim Dim_excel(10) As Integer
        Dim indice_w As Short
        Dim contatore As Short
        Dim contatore1 As Integer
        Dim wI As Integer
        Dim ContCol As Short
        Dim ValMemo As String
        Dim Tbl As Recordset
        Dim conta1 As Integer
        Dim conta2 As Integer
        Dim inclusi1 As Short
        Dim esclusi1 As Short
        Dim contaEsclusi As Short
        Dim contaInclusi As Short
        Dim CTR As Integer
        Dim Totale As Double
        Dim memoria_c As String
        Dim CambioProgetto As Boolean
        Dim SP_Mastri_First As Integer
        Dim InizioAnno As Date
        Dim DataMassimale As Date
        Dim DataMassimale1 As Date
        Dim wvr As Object
        Dim NomeFoglioStampa As String
        Dim NomeFoglioStampa1 As String
        Dim xRiga As Integer
        Dim xPrimaRiga As Integer
        Dim DiffRiga As Integer
        Dim xCel As Object
        Dim xInt As Object
        Dim xBorder As Object
        indice1 = 0 : contatore = 0 : conta1 = 0
        esclusi1 = 0 : contaInclusi = 0 : inclusi1 = 0 : conta1 = 0 : indice = 0
        cont3 = 0 : wI = 0 : contatore1 = 0

        DataMassimale1 = DateSerial(Year(DataFine), Month(DataFine), Day(DataFine) + 1)

        ' The SELECT fixes six columns in an order the loop relies on: field 0 opens project
        ' groups, field 1 opens currency groups, and fields 2 to 5 are copied to columns B to E.
        TblInput = "SELECT "
        TblInput = TblInput & " progetti.titolobreve, "
        TblInput = TblInput & " valute.Descrizione, "
        TblInput = TblInput & " cambi.Inizio, "
        TblInput = TblInput & " cambi.Fine, "
        TblInput = TblInput & " cambi.Tasso, "
        TblInput = TblInput & " cambi.TassoCalcolato"


        TblInput = TblInput & " FROM         "

        TblInput = TblInput & " cambi "
        ' The join with partitadoppia keeps only rates whose currency and project appear in some
        ' partitadoppia row for that reporting project. Several such rows can match one rate, so
        ' the GROUP BY over every selected column collapses the repeats.
        TblInput = TblInput & " INNER JOIN partitadoppia ON cambi.IdValuta = partitadoppia.IdValuta AND cambi.IdProgetto = partitadoppia.idprogettorendiconto "
        TblInput = TblInput & " INNER JOIN progetti ON partitadoppia.idprogettorendiconto = progetti.ID "
        TblInput = TblInput & " INNER JOIN valute ON cambi.IdValuta = valute.Id"


        ' The filter keeps projects that overlap DataFine's year: IdDateStart before DataFine and
        ' IdDateProroga after the first day of that year, both compared through the helper-built
        ' literals.
        InizioAnno = DateSerial(Year(DataFine), 1, 1)
        sql = vbNewLine & " where           "

        sql = sql + vbNewLine & "   ( "
        sql = sql + vbNewLine & "    (progetti.IdDateStart < " & MinoreStringaData(DataFine) & ")"


        sql = sql + vbNewLine & "   and "
        sql = sql + vbNewLine & "   (progetti.IdDateProroga > " & MaggioreStringaData(InizioAnno) & " )"

        sql = sql + vbNewLine & "    )"
        TblInput = TblInput & sql


        TblInput = TblInput & " GROUP BY "
        TblInput = TblInput & " progetti.titolobreve, "
        TblInput = TblInput & " valute.Descrizione, "
        TblInput = TblInput & " cambi.Inizio, "
        TblInput = TblInput & " cambi.Fine, "
        TblInput = TblInput & " cambi.Tasso, "
        TblInput = TblInput & " cambi.TassoCalcolato"

        ' The loop's change detection needs this order: all rates of one currency must arrive
        ' together within a project, and within it they are sorted by start and end date.
        TblInput = TblInput & " order by "
        TblInput = TblInput & " progetti.titolobreve,"
        TblInput = TblInput & " valute.Descrizione, "
        TblInput = TblInput & " cambi.Inizio, "
        TblInput = TblInput & " cambi.Fine  "

        Tbl = New ADODB.Recordset


        MyXl.Application.Visible = True

        ' Target sheet name; Stringa carries it both to the rename and to the later FocusSheet
        ' calls.
        NomeFoglioStampa = "Cambi" 'Nome Foglio Stampa da Impostare
        MyXl.Application.Cells(1, 1).Select() 'Si posiziona sulla cella A1
        Stringa = "Mastri"
        FocusSheet(Stringa) 'Si Posiziona sul Foglio ""
        MyXl.Application.Cells.Select() 'Seleziona Tutto il Foglio  
        xlSheet.Range("A1").Activate() 'Inizio Stampa dalla Cella
        With MyXl.Application.Selection.Font 'Inizio Definizione Variabili d'ambiente
            .NAME = "Times New Roman" : .Strikethrough = False
            .Superscript = False : .Subscript = False
            .OutlineFont = False : .Shadow = False
            .Underline = xlUnderlineStyleNone
        End With
        'Seleziona Tutto 

        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman" : .Size = 8
            .Strikethrough = False : .Superscript = False : .Subscript = False
            .OutlineFont = False : .Shadow = False
            .Underline = xlUnderlineStyleNone
        End With
        NomeFoglioStampa1 = "Mastri"
        Stringa = NomeFoglioStampa
        ' From here until the On Error GoTo before the query opens, failures in focusing, renaming
        ' or formatting are ignored and execution goes on.
        On Error Resume Next
        FocusSheet(NomeFoglioStampa1) 'Si Posiziona sul Foglio ""
        MyXl.Application.Cells.Select() 'Seleziona Tutto il Foglio  
        xlSheet.Range("A1").Activate() 'Inizio Stampa dalla Cella
        With MyXl.Application.Selection.Font 'Inizio Definizione Variabili d'ambiente
            .NAME = "Times New Roman" : .Strikethrough = False
            .Superscript = False : .Subscript = False
            .OutlineFont = False : .Shadow = False
            .Underline = xlUnderlineStyleNone
        End With
        'Seleziona Tutto 

        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman" : .Size = 8
            .Strikethrough = False : .Superscript = False : .Subscript = False
            .OutlineFont = False : .Shadow = False
            .Underline = xlUnderlineStyleNone
        End With

        ' Renames whichever sheet is active after FocusSheet on Mastri to Cambi; Mid keeps at most
        ' 31 characters, the longest sheet name Excel accepts.
        MyXl.ActiveSheet.NAME = Mid(Stringa, 1, 31)


        ' All later formatting and every cell write go to the sheet that now carries the name in
        ' Stringa.
        FocusSheet(Stringa)  'Si Posiziona sul Foglio ""
        MyXl.Application.Cells.Select() 'Seleziona Tutto il Foglio  
        xlSheet.Range("A1").Activate() 'Inizio Stampa dalla Cella
        With MyXl.Application.Selection.Font 'Inizio Definizione Variabili d'ambiente
            .NAME = "Times New Roman" : .Strikethrough = False
            .Superscript = False : .Subscript = False
            .OutlineFont = False : .Shadow = False
            .Underline = xlUnderlineStyleNone
        End With
        'Seleziona Tutto 

        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman" : .Size = 8
            .Strikethrough = False : .Superscript = False : .Subscript = False
            .OutlineFont = False : .Shadow = False
            .Underline = xlUnderlineStyleNone
        End With
        'Scrittura delle intestazione generali
        '
        'Scrittura intestazioni di testa 
        '
        MyXl.Application.Cells.Select()
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman" : .Size = 8.5
            .Strikethrough = False : .Superscript = False : .Subscript = False
            .OutlineFont = False : .Shadow = False
            .Underline = xlUnderlineStyleNone : .ColorIndex = xlAutomatic
        End With
        ' Column A holds project and currency names, B and C the period dates, and D onward the
        ' rates shown with six decimals.
        MyXl.Application.Columns("A:A").ColumnWidth = 27
        '
        MyXl.Application.Columns("B:B").Select()
        MyXl.Application.Selection.ColumnWidth = 9.26
        MyXl.Application.Selection.NumberFormat = "dd/mm/yyyy" ' Format
        '
        MyXl.Application.Columns("C:C").Select()
        MyXl.Application.Selection.ColumnWidth = 9.26
        MyXl.Application.Selection.NumberFormat = "dd/mm/yyyy" ' Format
        MyXl.Application.Columns("D:K").Select()
        MyXl.Application.Columns("D:K").ColumnWidth = 12.11
        MyXl.Application.Selection.NumberFormat = "0.000000" ' Format
        '

        FocusSheet(Stringa)  'Si Posiziona sul Foglio ""
        MyXl.Application.Cells.Select() 'Seleziona Tutto il Foglio  
        xlSheet.Range("A1").Activate() 'Inizio Stampa dalla Cella
        With MyXl.Application.Selection.Font 'Inizio Definizione Variabili d'ambiente
            .NAME = "Times New Roman" : .Strikethrough = False
            .Superscript = False : .Subscript = False
            .OutlineFont = False : .Shadow = False
            .Underline = xlUnderlineStyleNone
        End With
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman" : .Size = 8
            .Strikethrough = False : .Superscript = False : .Subscript = False
            .OutlineFont = False : .Shadow = False
            .Underline = xlUnderlineStyleNone
        End With

        '
        contatore = 0
        Tbl = New ADODB.Recordset
        ' From here on, any error jumps to errprog, which shows the message and leaves the Sub.
        On Error GoTo errprog
        Tbl.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        memoria_c = ""

        '
        'Scrittura intestazioni di testa 
        '
        ContCol = 0
        contatore1 = 0

        ' Row 1 headers for columns A to E, matching where the loop puts the currency name and
        ' fields 2 to 5.
        contatore1 = contatore1 + 1
        MyXl.Application.Cells(1, contatore1).Font.Bold = True
        MyXl.Application.Cells(1, contatore1).Value = "Valuta"
        'intestazione
        contatore1 = contatore1 + 1
        MyXl.Application.Cells(1, contatore1).Font.Bold = True
        MyXl.Application.Cells(1, contatore1).Value = "Data Inizio"
        'intestazione

        contatore1 = contatore1 + 1
        MyXl.Application.Cells(1, contatore1).Font.Bold = True
        MyXl.Application.Cells(1, contatore1).Value = "Data Fine"
        'intestazione

        contatore1 = contatore1 + 1
        MyXl.Application.Cells(1, contatore1).Font.Bold = True
        MyXl.Application.Cells(1, contatore1).Value = "Cambio applicato"

        contatore1 = contatore1 + 1
        MyXl.Application.Cells(1, contatore1).Font.Bold = True
        MyXl.Application.Cells(1, contatore1).Value = "Cambio Calcolato"

        contatore1 = contatore1 + 1

        '
        contatore1 = 0

        ' ContCol is the current row, not a column. Starting at 3 and adding 1 before each record
        ' leaves rows 2 and 3 empty under the header.
        ContCol = 3
        cont1 = 0

        Do While Not Tbl.EOF
            With Tbl

                ContCol = ContCol + 1
                CambioProgetto = False
                '
                If IsNt(memoria_b) Or memoria_b <> Tbl.Fields(0).Value Then
                    memoria_b = Tbl.Fields(0).Value
                    CambioProgetto = True
                    ' Enlarges, bolds and shades cells A to E of the title row; the title text
                    ' itself is written after the shading.
                    MyXl.Application.Cells(ContCol, 1).Select()

                    MyXl.Application.Cells(ContCol, 1).Font.Bold = True
                    With MyXl.Application.Selection.Font
                        .NAME = "Times New Roman" : .Size = 10
                    End With

                    With MyXl.Application.Selection.Interior
                        .ColorIndex = 33
                    End With
                    MyXl.Application.Cells(ContCol, 2).Select()
                    '
                    '   inserito per coprire l'insieme delle prime colonne
                    '
                    MyXl.Application.Cells(ContCol, 2).Font.Bold = True
                    With MyXl.Application.Selection.Font
                        .NAME = "Times New Roman" : .Size = 10
                    End With
                    With MyXl.Application.Selection.Interior
                        .ColorIndex = 33
                    End With
                    MyXl.Application.Cells(ContCol, 3).Select()
                    MyXl.Application.Cells(ContCol, 3).Font.Bold = True
                    With MyXl.Application.Selection.Font
                        .NAME = "Times New Roman" : .Size = 10
                    End With
                    With MyXl.Application.Selection.Interior
                        .ColorIndex = 33
                    End With
                    MyXl.Application.Cells(ContCol, 4).Select()
                    MyXl.Application.Cells(ContCol, 4).Font.Bold = True
                    With MyXl.Application.Selection.Font
                        .NAME = "Times New Roman" : .Size = 10
                    End With
                    With MyXl.Application.Selection.Interior
                        .ColorIndex = 33
                    End With
                    MyXl.Application.Cells(ContCol, 5).Select()
                    MyXl.Application.Cells(ContCol, 5).Font.Bold = True
                    With MyXl.Application.Selection.Font
                        .NAME = "Times New Roman" : .Size = 10
                    End With
                    With MyXl.Application.Selection.Interior
                        .ColorIndex = 33
                    End With

                    MyXl.Application.Cells(ContCol, 1).Value = Tbl.Fields(0).Value
                    ' Moves past the title row so a currency heading or data row does not
                    ' overwrite it.
                    ContCol = ContCol + 1

                End If
                '
                '
                '
                If Not IsNt(memoria_c) And (memoria_c <> Tbl.Fields(1).Value Or CambioProgetto) Then

                    ' indice is the previous heading row. Example: heading on row 6, data on rows
                    ' 7 and 8, then the next record raises ContCol to 9, so inclusi1 is 3. The
                    ' Media row lands on row 10, and R[-3]C:R[-1]C covers rows 7 to 9, with row 9
                    ' left blank.
                    inclusi1 = ContCol - indice
                    Stringa = "=Average(R[-" & inclusi1 & "]C:R[-1]C)"
                    ContCol = ContCol + 1

                    '
                    'Se ci deve essere il totale in fondo alla tabella
                    '
                    MyXl.Application.Cells(ContCol, 2).Value = "Media" : MyXl.Application.Cells(ContCol, 2).Font.Bold = True
                    ' Only columns D and E, the two rates, get the AVERAGE formula; the date
                    ' columns are not averaged.
                    MyXl.Application.Cells(ContCol, 4).Value = Stringa : MyXl.Application.Cells(ContCol, 4).Font.Bold = True
                    MyXl.Application.Cells(ContCol, 5).Value = Stringa : MyXl.Application.Cells(ContCol, 5).Font.Bold = True
                    ' Leaves a blank row after the Media line. indice then marks the new heading
                    ' row, which is the base for the next group's formula range.
                    ContCol = ContCol + 2
                    indice = ContCol
                    ' Fields.Count - 1 is 5 for this six-column query, so the heading row is
                    ' shaded in columns B to E.
                    indice_w = Tbl.Fields.Count - 1

                    For contatore = 2 To indice_w
                        MyXl.Application.Cells(ContCol, contatore).Select()
                        MyXl.Application.Cells(ContCol, contatore).Font.Bold = True
                        With MyXl.Application.Selection.Font
                            .NAME = "Times New Roman" : .Size = 12
                        End With

                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 33
                        End With
                    Next contatore
                    '
                    '
                    '
                    memoria_c = Tbl.Fields(1).Value
                    MyXl.Application.Cells(ContCol, 1).Value = Tbl.Fields(1).Value
                    MyXl.Application.Cells(ContCol, 1).Font.Bold = True
                    ContCol = ContCol + 1
                End If
                ' The IsNt(memoria_c) case opens a currency heading with no Media row before it,
                ' using the same layout and the same update of indice as the closing branch.
                If IsNt(memoria_c) Then
                    ContCol = ContCol + 1
                    indice = ContCol
                    indice_w = Tbl.Fields.Count - 1
                    For contatore = 2 To indice_w
                        MyXl.Application.Cells(ContCol, contatore).Select()
                        MyXl.Application.Cells(ContCol, contatore).Font.Bold = True
                        With MyXl.Application.Selection.Font
                            .NAME = "Times New Roman" : .Size = 12
                        End With

                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 33
                        End With
                    Next contatore
                    memoria_c = Tbl.Fields(1).Value
                    MyXl.Application.Cells(ContCol, 1).Value = Tbl.Fields(1).Value
                    MyXl.Application.Cells(ContCol, 1).Font.Bold = True
                    ContCol = ContCol + 1
                End If


                '
                contatore1 = 1
                ' contatore1 moves in step with contatore, so field k lands in column k: start
                ' date in B, end date in C, applied rate in D and calculated rate in E. Project
                ' and currency are not repeated on data rows.
                indice_w = Tbl.Fields.Count - 1
                For contatore = 2 To indice_w
                    contatore1 = contatore1 + 1
                    MyXl.Application.Cells(ContCol, contatore1).Value = Tbl.Fields(contatore).Value
                Next contatore
            End With
            ' Advancing here, after all writes for the record, keeps the field reads above on the
            ' current row.
            Tbl.MoveNext()
        Loop
        '
        inclusi1 = ContCol - indice
        Stringa = "=Average(R[-" & inclusi1 & "]C:R[-1]C)"
        ContCol = ContCol + 1
        Dim_excel(cont1) = ContCol

        If cont1 < 100 Then
            cont1 = cont1 + 1
        End If


        MyXl.Application.Cells(ContCol, 2).Value = "Media" : MyXl.Application.Cells(ContCol, 2).Font.Bold = True
        MyXl.Application.Cells(ContCol, 4).Value = Stringa : MyXl.Application.Cells(ContCol, 4).Font.Bold = True
        MyXl.Application.Cells(ContCol, 5).Value = Stringa : MyXl.Application.Cells(ContCol, 5).Font.Bold = True


        Tbl.Close()
esci:
        Exit Sub
' Any error after the query opened lands here. Resume esci clears the error and leaves through
' Exit Sub.
errprog: 'errors
        MsgBox(Err.Description)
        Resume esci


    End Sub


End Module
