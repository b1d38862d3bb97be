' Builds an Excel import preview for one project's yearly forecast on the StdPrevisionaleConto
' sheet. For each budget line of the project it reads that account's forecast rows for AnnoPrev.
' Each forecast row becomes one sheet row that pairs every forecast figure with the amount already
' spent for the same period. An account with no forecast rows gets a single row in which the spent
' amount fills both columns of each pair. Two formula columns total the forecast and spent
' columns. Lists of all currency names and city names are then dumped at the right of the table.
' Results travel only through the active workbook, via MyXl, and through the connection and
' recordsets shared with the rest of the module.
Imports Microsoft.Office.Interop

Partial Module PerExcel_Previsionali


    ''' <summary>
    ''' Column layout per data row: 1 ContoReport, 2 account name, 3 description, 4 city, 5
    ''' currency, 6 rate, 7 "before" figure. Then 8+2k is spent and 7+2k is month k for k = 1..12,
    ''' 33 "after" figure, 34 spent, 35 and 36 totals, 37 contribution type, 38 approved budget. Odd
    ''' columns 7..33 hold forecast figures and even columns 8..34 hold spent figures. rig, Col, i,
    ''' Stringa, sql and the recordsets are not declared here, so this routine overwrites whatever
    ''' values they held.
    ''' </summary>
    Public Sub EsportaAggPrevProgettoSoloSpesoLoco()
        ' Until the loop sets its own handler, a failing setup step or query shows its error
        ' and ends the routine.
        On Error GoTo nosetup
        Dim s As Integer
        Dim IdSedeCompetenza As Double
        Dim Colonna As String
        Dim IdRisorsa As Double
        Dim ValutaReport As Double
        Dim f As Double
        Dim Sede1 As Double
        Dim ValutaPrevisionale As String
        Dim Idconto As Double
        Dim Condizione As String
        Dim PrimaRiga As Integer

        rrD = 0

        ' With no current project the routine returns before touching the workbook or opening any
        ' recordset.
        If IsNt(Id_Progetto) Then
            Exit Sub
        End If

        Col = 0
        ' Close_rrcd runs before the shared recordsets are reopened, because opening an ADO
        ' recordset that is still open raises an error.
        Close_rrcd()
        FocusSheet("StdPrevisionaleConto")


        ' Selecting every cell makes Selection the whole sheet, so the font settings that follow
        ' restyle the entire sheet, not just the data area.
        MyXl.Application.Cells.Select()

        xlSheet.Range("A1").Activate()


        MyXl.Application.Selection.Font.NAME = "Times New Roman"
        MyXl.Application.Selection.Font.Strikethrough = False
        MyXl.Application.Selection.Font.Superscript = False
        MyXl.Application.Selection.Font.Subscript = False
        MyXl.Application.Selection.Font.OutlineFont = False
        MyXl.Application.Selection.Font.Shadow = False
        MyXl.Application.Selection.Font.Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone


        ' The second block repeats the first and also sets size 8, which is the size every later
        ' cell keeps unless it is given one explicitly.
        MyXl.Application.Selection.Font.NAME = "Times New Roman"
        MyXl.Application.Selection.Font.Size = 8
        MyXl.Application.Selection.Font.Strikethrough = False
        MyXl.Application.Selection.Font.Superscript = False
        MyXl.Application.Selection.Font.Subscript = False
        MyXl.Application.Selection.Font.OutlineFont = False
        MyXl.Application.Selection.Font.Shadow = False
        MyXl.Application.Selection.Font.Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone

        ' Budget lines of the project come from the StampaBudgetVis view; rrcd1 drives the outer
        ' loop, one pass per line.
        sql = "SELECT     "
        sql = sql & vbCrLf & " B.idprogetto,"
        sql = sql & vbCrLf & " B.idconto,"
        sql = sql & vbCrLf & " B.idValuta,"

        sql = sql & vbCrLf & " B.BudgetItem, "
        sql = sql & vbCrLf & " B.DataInizio, "
        sql = sql & vbCrLf & " B.datafine, "

        sql = sql & vbCrLf & " B.category,"
        sql = sql & vbCrLf & " B.ContoReport,"

        sql = sql & vbCrLf & " B.NomeConto, "
        sql = sql & vbCrLf & " B.FirstBudgetApproved, "
        sql = sql & vbCrLf & " B.revision, "
        sql = sql & vbCrLf & " B.BudgetApproved,"
        sql = sql & vbCrLf & " B.Revisione "


        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " StampaBudgetVis B "
        sql = sql & vbCrLf & " Where "
        sql = sql & vbCrLf & "  (b.idprogetto = " & Id_Progetto & ") "

        ' Report codes ending in ".0" and lines whose number is null are excluded, and ordering by
        ' report code fixes the order of the sheet rows.
        sql = sql & vbCrLf & " and not B.contoreport like '%.0' and not B.number is null order by B.contoreport"


        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' A project with no qualifying budget lines leaves the sheet with only the new font
        ' formatting and no header.
        If rrcd1.EOF Then
            rrcd1.Close()
            Exit Sub
        End If


        sql = "select * from  tempValute" & NomePc


        rrcd3.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        Col = 1
        rig = 1


        ' Row 1 gets the project's short title in column 1 and a fixed heading in column 8, both
        ' bold at size 18.
        MyXl.Application.Cells(rig, Col).Value = CaricaValore("progetti", "Titolobreve", "id", Id_Progetto)

        MyXl.Application.Cells(rig, 8).Value = "Previsionale che verrà importato"
        MyXl.Application.Cells(rig, 8).Font.Bold = True
        MyXl.Application.Cells(rig, Col).Font.Bold = True


        MyXl.Application.Cells(rig, 8).Font.Size = 18
        MyXl.Application.Cells(rig, Col).Font.Bold = True
        MyXl.Application.Cells(rig, Col).Font.Size = 18

        Col = 4
        rig = 1

        ' rrcd1 has not moved yet, so the date range shown in D1 is taken from the first budget
        ' line returned.
        MyXl.Application.Cells(rig, Col).Value = "Budget dal  " & rrcd1.Fields("DataInizio").Value & " al " & rrcd1.Fields("DataFine").Value

        Col = 7
        ' rig ends at 7 before the loop, and each written row increments it first, so data starts
        ' on row 8. That is also the row where the currency and city lists are placed at the end.
        rig = 6
        rig = rig + 1
        PrimaRiga = rig + 1
        Do While Not rrcd1.EOF

            ' From here on a runtime error goes to noconto, which shows the message and resumes at
            ' the next statement. A failing lookup or cell write loses only that one value instead
            ' of ending the export. This handler stays active to the end of the routine.
            On Error GoTo noconto
            Idconto = rrcd1.Fields("idconto").Value
            i = 0

            ' The forecast rows for this account and year are read from previsionaleanno. Several
            ' rows can exist per account, each with its own site, currency and contribution type.
            Condizione = "select * from previsionaleanno"
            Condizione = Condizione & " where"
            Condizione = Condizione & " anno =" & AnnoPrev
            Condizione = Condizione & " and"
            Condizione = Condizione & " idconto=" & Idconto

            rrcd0.Open(Condizione, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            ' This choice decides the row shape: forecast rows are copied as they are, while an
            ' account without any gets a synthetic row built from spent amounts only.
            If Not rrcd0.EOF Then

                Do While Not rrcd0.EOF
                    ' IdSedeCompetenza and IdRisorsa come from the current forecast row and are
                    ' passed to every spent-amount lookup on this sheet row.
                    IdSedeCompetenza = rrcd0.Fields("IdSedeCompetenza").Value
                    IdRisorsa = rrcd0.Fields("IdRisorsa").Value

                    ' Each forecast row moves down one sheet row before writing, so rig always
                    ' points at the row being filled.
                    rig = rig + 1

                    Col = 0

                    Col = Col + 1
                    MyXl.Application.Cells(rig, Col).Select()
                    MyXl.Application.Cells(rig, Col).Value = rrcd1.Fields("ContoReport").Value

                    Col = Col + 1
                    MyXl.Application.Cells(rig, Col).Value = rrcd1.Fields("nomeconto").Value
                    Col = 4


                    MyXl.Application.Cells(rig, Col).Value = CaricaValore("elencosedi", "città", "idsede", F_SedeProgetto(Id_Progetto))

                    Col = Col + 1
                    MyXl.Application.Cells(rig, Col).Value = CaricaValore("valute", "descrizione", "id", F_ValutaReport(Id_Progetto))
                    MyXl.Application.Cells(rig, Col).Select()

                    Col = 3

                    ' Column 3 is written after 4 and 5 because Col was moved past it for the
                    ' project defaults; Col is reset explicitly before each block.
                    MyXl.Application.Cells(rig, Col).Value = rrcd0.Fields("DescrizioneAttività").Value


                    Col = 4

                    MyXl.Application.Cells(rig, Col).Value = CaricaValore("elencosedi", "Città", "idsede", IdSedeCompetenza)

                    Col = Col + 1

                    MyXl.Application.Cells(rig, Col).Value = CaricaValore("valute", "descrizione", "id", rrcd0.Fields("IdValuta").Value)

                    Col = Col + 1
                    ' Column 6 takes the rate stored on the forecast row, unlike the no-forecast
                    ' branch, which computes an average rate.
                    MyXl.Application.Cells(rig, Col).Value = rrcd0.Fields("Tasso").Value
                    Col = Col + 1
                    ' Column 7 holds the forecast's "Precedente" amount. Bold text and fill 36
                    ' mark the forecast columns that sit outside the twelve months.
                    MyXl.Application.Cells(rig, Col).Value = rrcd0.Fields("Precedente").Value
                    MyXl.Application.Cells(rig, Col).Font.Bold = True


                    ' The fill is set through Selection.Interior, so the target cell must be
                    ' selected first; without the Select the colour would land on whatever was
                    ' selected before.
                    MyXl.Application.Cells(rig, Col).Select()
                    MyXl.Application.Selection.Interior.ColorIndex = 36

                    Col = Col + 1
                    ' The spent figure comes from F_SpesoMensileValorizzatoValuta, which also
                    ' receives IdRisorsa, when IdRisorsa is 2 or 7. Every other resource uses
                    ' F_SpesoMensileCashValuta. Both receive the same account, date, currency and
                    ' site; the first flag is True only for this column beside Precedente.
                    If Not IdRisorsa = 7 And Not IdRisorsa = 2 Then
                        MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileCashValuta(rrcd0.Fields("idconto").Value, DateSerial(AnnoPrev, 1, 1), True, False, True, rrcd0.Fields("IdValuta").Value, IdSedeCompetenza, False)
                    Else
                        MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileValorizzatoValuta(rrcd0.Fields("idconto").Value, DateSerial(AnnoPrev, 1, 1), True, False, rrcd0.Fields("IdValuta").Value, IdSedeCompetenza, IdRisorsa)
                    End If

                    Col = Col + 1

                    ' From here the twelve months repeat one pattern: forecast mese k goes bold
                    ' with fill 37 in column 7+2k, then spent for day 1 of month k of AnnoPrev
                    ' goes in column 8+2k. For example, mese3 goes to column 13 and the March
                    ' spent amount to column 14.
                    MyXl.Application.Cells(rig, Col).Value = rrcd0.Fields("mese1").Value
                    MyXl.Application.Cells(rig, Col).Font.Bold = True


                    MyXl.Application.Cells(rig, Col).Select()
                    MyXl.Application.Selection.Interior.ColorIndex = 37

                    Col = Col + 1
                    If Not IdRisorsa = 7 And Not IdRisorsa = 2 Then
                        MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileCashValuta(rrcd0.Fields("idconto").Value, DateSerial(AnnoPrev, 1, 1), False, False, True, rrcd0.Fields("IdValuta").Value, IdSedeCompetenza, False)
                    Else
                        MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileValorizzatoValuta(rrcd0.Fields("idconto").Value, DateSerial(AnnoPrev, 1, 1), False, False, rrcd0.Fields("IdValuta").Value, IdSedeCompetenza, IdRisorsa)
                    End If
                    Col = Col + 1
                    MyXl.Application.Cells(rig, Col).Value = rrcd0.Fields("mese2").Value
                    MyXl.Application.Cells(rig, Col).Font.Bold = True


                    MyXl.Application.Cells(rig, Col).Select()
                    MyXl.Application.Selection.Interior.ColorIndex = 37

                    Col = Col + 1


                    If Not IdRisorsa = 7 And Not IdRisorsa = 2 Then
                        MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileCashValuta(rrcd0.Fields("idconto").Value, DateSerial(AnnoPrev, 2, 1), False, False, True, rrcd0.Fields("IdValuta").Value, IdSedeCompetenza, False)

                    Else
                        MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileValorizzatoValuta(rrcd0.Fields("idconto").Value, DateSerial(AnnoPrev, 2, 1), False, False, rrcd0.Fields("IdValuta").Value, IdSedeCompetenza, IdRisorsa)

                    End If

                    Col = Col + 1
                    MyXl.Application.Cells(rig, Col).Value = rrcd0.Fields("mese3").Value
                    MyXl.Application.Cells(rig, Col).Font.Bold = True


                    MyXl.Application.Cells(rig, Col).Select()
                    MyXl.Application.Selection.Interior.ColorIndex = 37


                    Col = Col + 1


                    If Not IdRisorsa = 7 And Not IdRisorsa = 2 Then

                        MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileCashValuta(rrcd0.Fields("idconto").Value, DateSerial(AnnoPrev, 3, 1), False, False, True, rrcd0.Fields("IdValuta").Value, IdSedeCompetenza, False)


                    Else
                        MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileValorizzatoValuta(rrcd0.Fields("idconto").Value, DateSerial(AnnoPrev, 3, 1), False, False, rrcd0.Fields("IdValuta").Value, IdSedeCompetenza, IdRisorsa)
                    End If

                    Col = Col + 1
                    MyXl.Application.Cells(rig, Col).Value = rrcd0.Fields("mese4").Value
                    MyXl.Application.Cells(rig, Col).Font.Bold = True


                    MyXl.Application.Cells(rig, Col).Select()
                    MyXl.Application.Selection.Interior.ColorIndex = 37

                    Col = Col + 1


                    If Not IdRisorsa = 7 And Not IdRisorsa = 2 Then

                        MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileCashValuta(rrcd0.Fields("idconto").Value, DateSerial(AnnoPrev, 4, 1), False, False, True, rrcd0.Fields("IdValuta").Value, IdSedeCompetenza, False)


                    Else
                        MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileValorizzatoValuta(rrcd0.Fields("idconto").Value, DateSerial(AnnoPrev, 4, 1), False, False, rrcd0.Fields("IdValuta").Value, IdSedeCompetenza, IdRisorsa)
                    End If


                    Col = Col + 1
                    MyXl.Application.Cells(rig, Col).Value = rrcd0.Fields("Mese5").Value
                    MyXl.Application.Cells(rig, Col).Font.Bold = True


                    MyXl.Application.Cells(rig, Col).Select()
                    MyXl.Application.Selection.Interior.ColorIndex = 37

                    Col = Col + 1


                    If Not IdRisorsa = 7 And Not IdRisorsa = 2 Then

                        MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileCashValuta(rrcd0.Fields("idconto").Value, DateSerial(AnnoPrev, 5, 1), False, False, True, rrcd0.Fields("IdValuta").Value, IdSedeCompetenza, False)


                    Else
                        MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileValorizzatoValuta(rrcd0.Fields("idconto").Value, DateSerial(AnnoPrev, 5, 1), False, False, rrcd0.Fields("IdValuta").Value, IdSedeCompetenza, IdRisorsa)
                    End If

                    Col = Col + 1
                    MyXl.Application.Cells(rig, Col).Value = rrcd0.Fields("Mese6").Value
                    MyXl.Application.Cells(rig, Col).Font.Bold = True


                    MyXl.Application.Cells(rig, Col).Select()
                    MyXl.Application.Selection.Interior.ColorIndex = 37

                    Col = Col + 1


                    If Not IdRisorsa = 7 And Not IdRisorsa = 2 Then

                        MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileCashValuta(rrcd0.Fields("idconto").Value, DateSerial(AnnoPrev, 6, 1), False, False, True, rrcd0.Fields("IdValuta").Value, IdSedeCompetenza, False)

                    Else

                        MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileValorizzatoValuta(rrcd0.Fields("idconto").Value, DateSerial(AnnoPrev, 6, 1), False, False, rrcd0.Fields("IdValuta").Value, IdSedeCompetenza, IdRisorsa)
                    End If


                    Col = Col + 1
                    MyXl.Application.Cells(rig, Col).Value = rrcd0.Fields("Mese7").Value
                    MyXl.Application.Cells(rig, Col).Font.Bold = True


                    MyXl.Application.Cells(rig, Col).Select()
                    MyXl.Application.Selection.Interior.ColorIndex = 37

                    Col = Col + 1


                    If Not IdRisorsa = 7 And Not IdRisorsa = 2 Then
                        MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileCashValuta(rrcd0.Fields("idconto").Value, DateSerial(AnnoPrev, 7, 1), False, False, True, rrcd0.Fields("IdValuta").Value, IdSedeCompetenza, False)


                    Else
                        MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileValorizzatoValuta(rrcd0.Fields("idconto").Value, DateSerial(AnnoPrev, 7, 1), False, False, rrcd0.Fields("IdValuta").Value, IdSedeCompetenza, IdRisorsa)


                    End If


                    Col = Col + 1
                    MyXl.Application.Cells(rig, Col).Value = rrcd0.Fields("Mese8").Value
                    MyXl.Application.Cells(rig, Col).Font.Bold = True


                    MyXl.Application.Cells(rig, Col).Select()
                    MyXl.Application.Selection.Interior.ColorIndex = 37

                    Col = Col + 1


                    If Not IdRisorsa = 7 And Not IdRisorsa = 2 Then

                        MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileCashValuta(rrcd0.Fields("idconto").Value, DateSerial(AnnoPrev, 8, 1), False, False, True, rrcd0.Fields("IdValuta").Value, IdSedeCompetenza, False)


                    Else
                        MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileValorizzatoValuta(rrcd0.Fields("idconto").Value, DateSerial(AnnoPrev, 8, 1), False, False, rrcd0.Fields("IdValuta").Value, IdSedeCompetenza, IdRisorsa)
                    End If


                    Col = Col + 1
                    MyXl.Application.Cells(rig, Col).Value = rrcd0.Fields("Mese9").Value
                    MyXl.Application.Cells(rig, Col).Font.Bold = True


                    MyXl.Application.Cells(rig, Col).Select()
                    MyXl.Application.Selection.Interior.ColorIndex = 37

                    Col = Col + 1


                    If Not IdRisorsa = 7 And Not IdRisorsa = 2 Then

                        MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileCashValuta(rrcd0.Fields("idconto").Value, DateSerial(AnnoPrev, 9, 1), False, False, True, rrcd0.Fields("IdValuta").Value, IdSedeCompetenza, False)


                    Else
                        MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileValorizzatoValuta(rrcd0.Fields("idconto").Value, DateSerial(AnnoPrev, 9, 1), False, False, rrcd0.Fields("IdValuta").Value, IdSedeCompetenza, IdRisorsa)
                    End If

                    Col = Col + 1
                    MyXl.Application.Cells(rig, Col).Value = rrcd0.Fields("Mese10").Value
                    MyXl.Application.Cells(rig, Col).Font.Bold = True

                    MyXl.Application.Cells(rig, Col).Select()
                    MyXl.Application.Selection.Interior.ColorIndex = 37

                    Col = Col + 1


                    If Not IdRisorsa = 7 And Not IdRisorsa = 2 Then

                        MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileCashValuta(rrcd0.Fields("idconto").Value, DateSerial(AnnoPrev, 10, 1), False, False, True, rrcd0.Fields("IdValuta").Value, IdSedeCompetenza, False)

                    Else
                        MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileValorizzatoValuta(rrcd0.Fields("idconto").Value, DateSerial(AnnoPrev, 10, 1), False, False, rrcd0.Fields("IdValuta").Value, IdSedeCompetenza, IdRisorsa)

                    End If


                    Col = Col + 1
                    MyXl.Application.Cells(rig, Col).Value = rrcd0.Fields("Mese11").Value
                    MyXl.Application.Cells(rig, Col).Font.Bold = True

                    MyXl.Application.Cells(rig, Col).Select()
                    MyXl.Application.Selection.Interior.ColorIndex = 37

                    Col = Col + 1

                    If Not IdRisorsa = 7 And Not IdRisorsa = 2 Then

                        MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileCashValuta(rrcd0.Fields("idconto").Value, DateSerial(AnnoPrev, 11, 1), False, False, True, rrcd0.Fields("IdValuta").Value, IdSedeCompetenza, False)


                    Else
                        MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileValorizzatoValuta(rrcd0.Fields("idconto").Value, DateSerial(AnnoPrev, 11, 1), False, False, rrcd0.Fields("IdValuta").Value, IdSedeCompetenza, IdRisorsa)
                    End If


                    Col = Col + 1
                    MyXl.Application.Cells(rig, Col).Value = rrcd0.Fields("Mese12").Value
                    MyXl.Application.Cells(rig, Col).Font.Bold = True


                    MyXl.Application.Cells(rig, Col).Select()
                    MyXl.Application.Selection.Interior.ColorIndex = 37

                    Col = Col + 1


                    If Not IdRisorsa = 7 And Not IdRisorsa = 2 Then

                        MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileCashValuta(rrcd0.Fields("idconto").Value, DateSerial(AnnoPrev, 12, 1), False, False, True, rrcd0.Fields("IdValuta").Value, IdSedeCompetenza, False)

                    Else

                        MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileValorizzatoValuta(rrcd0.Fields("idconto").Value, DateSerial(AnnoPrev, 12, 1), False, False, rrcd0.Fields("IdValuta").Value, IdSedeCompetenza, IdRisorsa)

                    End If

                    Col = Col + 1
                    ' Column 33 holds the forecast's "Successivo" amount, styled like Precedente
                    ' with fill 36.
                    MyXl.Application.Cells(rig, Col).Value = rrcd0.Fields("Successivo").Value
                    MyXl.Application.Cells(rig, Col).Font.Bold = True


                    MyXl.Application.Cells(rig, Col).Select()
                    MyXl.Application.Selection.Interior.ColorIndex = 36

                    Col = Col + 1


                    If Not IdRisorsa = 7 And Not IdRisorsa = 2 Then

                        ' Column 34 uses January 1 with the second flag True, the counterpart of
                        ' the column 8 call that sets the first flag.
                        MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileCashValuta(rrcd0.Fields("idconto").Value, DateSerial(AnnoPrev, 1, 1), False, True, True, rrcd0.Fields("IdValuta").Value, IdSedeCompetenza, False)


                    Else
                        MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileValorizzatoValuta(rrcd0.Fields("idconto").Value, DateSerial(AnnoPrev, 1, 1), False, True, rrcd0.Fields("IdValuta").Value, IdSedeCompetenza, IdRisorsa)
                    End If

                    ' Incrementing i inside the For body plus Next makes the loop step by 2.
                    ' Starting at 8, it appends columns 9, 11, ..., 33, so on row 8 the formula is
                    ' =G8+I8+K8+...+AG8. That sums the Precedente, twelve monthly and Successivo
                    ' forecast columns.
                    Stringa = "=G" & rig
                    For i = 8 To 32
                        i = i + 1
                        Stringa = Stringa & "+" & Lettera(i) & rig

                    Next
                    Col = Col + 1


                    ' The forecast total goes in column 35 (AI), addressed directly; Col is still
                    ' advanced to keep it in step for the columns after the totals.
                    MyXl.Application.Cells(rig, 35).Value = Stringa
                    MyXl.Application.Cells(rig, 35).Font.Bold = True


                    MyXl.Application.Cells(rig, 35).Select()
                    MyXl.Application.Selection.Interior.ColorIndex = 36

                    ' The same step-2 loop starting at 9 appends columns 10, 12, ..., 34, giving
                    ' =H8+J8+...+AH8 on row 8, the sum of all spent columns. It goes in column 36
                    ' (AJ).
                    Stringa = "=H" & rig
                    For i = 9 To 33
                        i = i + 1
                        Stringa = Stringa & "+" & Lettera(i) & rig

                    Next
                    Col = Col + 1


                    MyXl.Application.Cells(rig, 36).Value = Stringa
                    Col = Col + 1

                    ' Column 37 shows the contribution type whose id equals this row's IdRisorsa.
                    MyXl.Application.Cells(rig, Col).Value = CaricaValore("tipocontributo", "TipoContributo", "IdTipoContributo", IdRisorsa)


                    Col = Col + 1

                    ' s holds the account of the last row written, so the approved budget appears
                    ' only when the account changes. For example, forecast rows for account 12,
                    ' 12, 15 write it on the first and third rows only. This keeps the budget from
                    ' being counted once per forecast row.
                    If IsNt(s) Or s <> Idconto Then
                        MyXl.Application.Cells(rig, Col).Value = rrcd1.Fields("BudgetApproved").Value

                    End If

                    ' s is updated after the check, and it is not reset between budget lines, so
                    ' it also links the last row of one account to the first row of the next.
                    s = rrcd0.Fields("idconto").Value


                    rrcd0.movenext()

                Loop
            Else

                ' An account without forecast rows produces exactly one sheet row, built only from
                ' spent amounts.
                On Error GoTo noconto


                rig = rig + 1

                Col = 0

                Col = Col + 1
                MyXl.Application.Cells(rig, Col).Select()
                MyXl.Application.Cells(rig, Col).Value = rrcd1.Fields("ContoReport").Value

                Col = Col + 1
                MyXl.Application.Cells(rig, Col).Value = rrcd1.Fields("nomeconto").Value
                Col = 3

                ' Column 3 gets a fixed label followed by the account's type name, looked up
                ' through the join of tipi_di_conto and conti on the account id.
                MyXl.Application.Cells(rig, Col).Value = "Oneri progetto " & CaricaValore("tipi_di_conto INNER JOIN  conti ON tipi_di_conto.IDTipoConto = conti.IDTipoConto", "TipoConto", "idconto", Idconto)


                Col = 4

                MyXl.Application.Cells(rig, Col).Value = CaricaValore("elencosedi", "città", "idsede", F_SedeProgetto(Id_Progetto))

                Col = Col + 1
                MyXl.Application.Cells(rig, Col).Value = CaricaValore("valute", "descrizione", "id", F_ValutaReport(Id_Progetto))
                MyXl.Application.Cells(rig, Col).Select()
                Col = Col + 1
                ' Column 6 takes the project's report currency, converts it to its ISO code and
                ' stores the average exchange rate for AnnoPrev, in place of a stored forecast
                ' rate.
                ValutaReport = F_ValutaReport(Id_Progetto)
                ValutaPrevisionale = F_ValutaIso(ValutaReport)

                MyXl.Application.Cells(rig, Col).Value = F_CambioMedioInforEuro(AnnoPrev, ValutaPrevisionale)
                Col = Col + 1
                ' The site passed to the spent lookups is F_sede when that is set, and otherwise
                ' the project's own site.
                If IsNt(F_sede) Then
                    Sede1 = Sede_progetto(Id_Progetto)
                Else
                    Sede1 = F_sede
                End If
                ' f is passed as the currency argument of every spent lookup in this branch,
                ' always with value 0.
                f = 0
                ' Column 7 (Precedente) and column 8 get the same call with the first flag set.
                ' With no forecast available, the spent figure stands in on both sides of each
                ' pair, so the two totals come out equal.
                MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileCashValuta(Idconto, DateSerial(AnnoPrev, 1, 1), True, False, True, f, Sede1, False)
                MyXl.Application.Cells(rig, Col).Font.Bold = True


                MyXl.Application.Cells(rig, Col).Select()
                MyXl.Application.Selection.Interior.ColorIndex = 36
                Col = Col + 1

                MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileCashValuta(Idconto, DateSerial(AnnoPrev, 1, 1), True, False, True, f, Sede1, False)
                Col = Col + 1

                ' The months follow the same pattern as the forecast branch, except both columns
                ' of month k (7+2k and 8+2k) receive the spent amount for that month. Only the
                ' first of the pair is bold with fill 37.
                MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileCashValuta(Idconto, DateSerial(AnnoPrev, 1, 1), False, False, True, f, Sede1, False)

                MyXl.Application.Cells(rig, Col).Font.Bold = True


                MyXl.Application.Cells(rig, Col).Select()
                MyXl.Application.Selection.Interior.ColorIndex = 37
                Col = Col + 1

                MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileCashValuta(Idconto, DateSerial(AnnoPrev, 1, 1), False, False, True, f, Sede1, False)

                Col = Col + 1
                MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileCashValuta(Idconto, DateSerial(AnnoPrev, 2, 1), False, False, True, f, Sede1, False)
                MyXl.Application.Cells(rig, Col).Font.Bold = True


                MyXl.Application.Cells(rig, Col).Select()
                MyXl.Application.Selection.Interior.ColorIndex = 37

                Col = Col + 1

                MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileCashValuta(Idconto, DateSerial(AnnoPrev, 2, 1), False, False, True, f, Sede1, False)


                Col = Col + 1
                MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileCashValuta(Idconto, DateSerial(AnnoPrev, 3, 1), False, False, True, f, Sede1, False)
                MyXl.Application.Cells(rig, Col).Font.Bold = True


                MyXl.Application.Cells(rig, Col).Select()
                MyXl.Application.Selection.Interior.ColorIndex = 37

                Col = Col + 1

                MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileCashValuta(Idconto, DateSerial(AnnoPrev, 3, 1), False, False, True, f, Sede1, False)


                Col = Col + 1
                MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileCashValuta(Idconto, DateSerial(AnnoPrev, 4, 1), False, False, True, f, Sede1, False)
                MyXl.Application.Cells(rig, Col).Font.Bold = True


                MyXl.Application.Cells(rig, Col).Select()
                MyXl.Application.Selection.Interior.ColorIndex = 37

                Col = Col + 1

                MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileCashValuta(Idconto, DateSerial(AnnoPrev, 4, 1), False, False, True, f, Sede1, False)


                Col = Col + 1
                MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileCashValuta(Idconto, DateSerial(AnnoPrev, 5, 1), False, False, True, f, Sede1, False)
                MyXl.Application.Cells(rig, Col).Font.Bold = True


                MyXl.Application.Cells(rig, Col).Select()
                MyXl.Application.Selection.Interior.ColorIndex = 37

                Col = Col + 1

                MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileCashValuta(Idconto, DateSerial(AnnoPrev, 5, 1), False, False, True, f, Sede1, False)


                Col = Col + 1
                MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileCashValuta(Idconto, DateSerial(AnnoPrev, 6, 1), False, False, True, f, Sede1, False)
                MyXl.Application.Cells(rig, Col).Font.Bold = True


                MyXl.Application.Cells(rig, Col).Select()
                MyXl.Application.Selection.Interior.ColorIndex = 37

                Col = Col + 1

                MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileCashValuta(Idconto, DateSerial(AnnoPrev, 6, 1), False, False, True, f, Sede1, False)

                Col = Col + 1
                MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileCashValuta(Idconto, DateSerial(AnnoPrev, 7, 1), False, False, True, f, Sede1, False)
                MyXl.Application.Cells(rig, Col).Font.Bold = True


                MyXl.Application.Cells(rig, Col).Select()
                MyXl.Application.Selection.Interior.ColorIndex = 37

                Col = Col + 1

                MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileCashValuta(Idconto, DateSerial(AnnoPrev, 7, 1), False, False, True, f, Sede1, False)

                Col = Col + 1
                MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileCashValuta(Idconto, DateSerial(AnnoPrev, 8, 1), False, False, True, f, Sede1, False)
                MyXl.Application.Cells(rig, Col).Font.Bold = True


                MyXl.Application.Cells(rig, Col).Select()
                MyXl.Application.Selection.Interior.ColorIndex = 37
                Col = Col + 1

                MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileCashValuta(Idconto, DateSerial(AnnoPrev, 8, 1), False, False, True, f, Sede1, False)

                Col = Col + 1
                MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileCashValuta(Idconto, DateSerial(AnnoPrev, 9, 1), False, False, True, f, Sede1, False)
                MyXl.Application.Cells(rig, Col).Font.Bold = True


                MyXl.Application.Cells(rig, Col).Select()
                MyXl.Application.Selection.Interior.ColorIndex = 37

                Col = Col + 1

                MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileCashValuta(Idconto, DateSerial(AnnoPrev, 9, 1), False, False, True, f, Sede1, False)


                Col = Col + 1
                MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileCashValuta(Idconto, DateSerial(AnnoPrev, 10, 1), False, False, True, f, Sede1, False)
                MyXl.Application.Cells(rig, Col).Font.Bold = True

                MyXl.Application.Cells(rig, Col).Select()
                MyXl.Application.Selection.Interior.ColorIndex = 37
                Col = Col + 1

                MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileCashValuta(Idconto, DateSerial(AnnoPrev, 10, 1), False, False, True, f, Sede1, False)

                Col = Col + 1
                MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileCashValuta(Idconto, DateSerial(AnnoPrev, 11, 1), False, False, True, f, Sede1, False)
                MyXl.Application.Cells(rig, Col).Font.Bold = True

                MyXl.Application.Cells(rig, Col).Select()
                MyXl.Application.Selection.Interior.ColorIndex = 37

                Col = Col + 1

                MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileCashValuta(Idconto, DateSerial(AnnoPrev, 11, 1), False, False, True, f, Sede1, False)


                Col = Col + 1
                MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileCashValuta(Idconto, DateSerial(AnnoPrev, 12, 1), False, False, True, f, Sede1, False)
                MyXl.Application.Cells(rig, Col).Font.Bold = True


                MyXl.Application.Cells(rig, Col).Select()
                MyXl.Application.Selection.Interior.ColorIndex = 37

                Col = Col + 1

                MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileCashValuta(Idconto, DateSerial(AnnoPrev, 12, 1), False, False, True, f, Sede1, False)

                Col = Col + 1
                ' Columns 33 and 34 both get the call with the second flag set, mirroring columns
                ' 7 and 8.
                MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileCashValuta(Idconto, DateSerial(AnnoPrev, 1, 1), False, True, True, f, Sede1, False)


                MyXl.Application.Cells(rig, Col).Font.Bold = True
                MyXl.Application.Cells(rig, Col).Select()
                MyXl.Application.Selection.Interior.ColorIndex = 36

                Col = Col + 1


                MyXl.Application.Cells(rig, Col).Value = F_SpesoMensileCashValuta(Idconto, DateSerial(AnnoPrev, 1, 1), False, True, True, f, Sede1, False)


                ' This is the same step-2 loop as the forecast branch, giving =G+I+...+AG in
                ' column 35.
                Stringa = "=G" & rig
                For i = 8 To 32
                    i = i + 1
                    Stringa = Stringa & "+" & Lettera(i) & rig

                Next
                Col = Col + 1
                MyXl.Application.Cells(rig, 35).Value = Stringa
                MyXl.Application.Cells(rig, 35).Font.Bold = True


                MyXl.Application.Cells(rig, 35).Select()
                ' Fill 33 on the forecast total, instead of 36, marks rows that were built without
                ' forecast data.
                MyXl.Application.Selection.Interior.ColorIndex = 33

                Stringa = "=H" & rig
                For i = 9 To 33
                    i = i + 1
                    Stringa = Stringa & "+" & Lettera(i) & rig

                Next
                Col = Col + 1
                MyXl.Application.Cells(rig, 36).Value = Stringa

                Col = Col + 1



                ' With no forecast row to supply IdRisorsa, the contribution type shown is always
                ' the one with id 1.
                MyXl.Application.Cells(rig, Col).Value = CaricaValore("tipocontributo", "TipoContributo", "IdTipoContributo", 1)


                Col = Col + 1

                If IsNt(s) Or s <> Idconto Then
                    MyXl.Application.Cells(rig, Col).Value = rrcd1.Fields("BudgetApproved").Value

                End If
                s = Idconto


            End If

            ' rrcd0 is closed on every pass, whether or not it had rows, so the next account's
            ' Open does not fail on a recordset that is still open.
            rrcd0.Close()
            rrcd1.movenext()
        Loop


        ' These resets happen after the last data row and are followed by Close_rrcd, so rrcd1 can
        ' be reopened for the lists below.
        rig = rig + 1
        Sede1 = 0
        f = 0
        Col = 0
        Close_rrcd()

        ' All currency names, sorted, are dumped with CopyFromRecordset from AP8 downward, in
        ' column 42 starting at row 8, beside the data rows that show currency names in column 5.
        rrcd1.Open("select descrizione from valute order by descrizione", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rig = 8
        Col = 42
        Colonna = Lettera(Col)
        Stringa = Colonna
        Stringa = Stringa & rig
        MyXl.Application.Range(Stringa).Activate()

        MyXl.Application.Range(Stringa).CopyFromRecordset(rrcd1)

        rrcd1.Close()


        ' All city names, sorted, are dumped the same way from AO8 downward, in column 41, beside
        ' the data rows that show city names in column 4.
        rrcd1.Open("select città from elencosedi order by città", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rig = 8
        Col = 41
        Colonna = Lettera(Col)
        Stringa = Colonna
        Stringa = Stringa & rig
        MyXl.Application.Range(Stringa).Activate()

        MyXl.Application.Range(Stringa).CopyFromRecordset(rrcd1)

        rrcd1.Close()
        rig = 8
        Close_rrcd()
        ' Selecting G6 leaves the cursor near the top of the table. Exit Sub stops execution
        ' before it falls into the error handlers below.
        MyXl.Application.Cells(6, 7).Select()
        Exit Sub
' Resume Next returns to the statement after the failing one, so the loop carries on after each
' message; one bad account can raise several messages.
noconto:
        MsgBox(Err.Description)
        Resume Next
' Errors before the loop land here: the message is shown and the routine ends, leaving open
' whatever recordsets were already opened.
nosetup:
        MsgBox(Err.Description)
    End Sub

End Module
