' Builds a yearly forecast sheet in Excel for one project. For each budget account it writes one
' row per site and currency, pairing every forecast value with the amount actually spent in the
' same period, and adds sum formulas to each row. Rows come from three sources in turn: the stored
' yearly forecast, bookkeeping entries when the account has no forecast, and bookkeeping site and
' currency pairs not yet written for the account. A per-machine table collects the account, site
' and currency triples already written, so the last source can skip them. Row and column cursors,
' recordsets, query text and the Excel objects live outside the procedure and are shared with
' helpers such as Close_rrcd.
Imports ADODB
Imports ADODB.CursorTypeEnum
Imports ADODB.LockTypeEnum
Imports Microsoft.Office.Interop.Excel
Partial Module PerExcel_Previsionali
    ''' <summary>
    ''' Fills the sheet "StdPrevisionaleSemplConto" for Id_Progetto and the year AnnoPrev. Each data
    ''' row holds the account code and name in columns 1 and 2, a description in 3, the site city in
    ''' 4, the currency in 5 and a conversion factor in 6. Columns 7 to 34 alternate a bold forecast
    ''' cell and a spent cell: 7/8 the Precedente pair, 9/10 to 31/32 January to December, and 33/34
    ''' the Successivo pair. Column 35 sums the forecast cells, 36 the spent cells, 37 names the
    ''' contribution type and 38 shows the approved budget.
    ''' </summary>
    Public Sub EsportaPrevSemplProgetto()
        ' Holds the account id of the last row written. Column 38 is filled only when the current
        ' account differs from it, so the approved budget appears once per account. It starts at
        ' 0.
        Dim s As Integer
        ' From here on errors are ignored and execution goes on with the next statement, so CREATE
        ' TABLE failing because the per-machine table already exists from an earlier run does not
        ' stop the export.
        On Error Resume Next
        ' The table name carries NomePc, so each machine works in its own table. The identity
        ' column numbers the rows, and the other three columns record every account, site and
        ' currency triple written to the sheet below.
        sql = "CREATE TABLE [tempValute" & NomePc & "] ("
        sql = sql & vbCrLf & " [IdAutonumber] int not NULL identity(1,1),"
        sql = sql & vbCrLf & " [IdConto] int NULL,"
        sql = sql & vbCrLf & " [idValuta] int NULL,"
        sql = sql & vbCrLf & " [IdSede] int NULL"
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)
        ' Empties the table so triples from an earlier export cannot hide bookkeeping rows in this
        ' run's last query. This runs before the project check, so the table is cleared even when
        ' the procedure returns straight away.
        sql = "delete from tempValute" & NomePc
        cn.Execute(sql)
        rrD = 0
        ' When IsNt flags the project id, nothing is written to the sheet and the procedure ends
        ' here.
        If IsNt(Id_Progetto) Then Exit Sub

        Dim Ultimogiorno As Double
        Dim s1 As String
        Dim ProgressivoRig As Double
        Dim IdConto As Double
        Dim IdValuta As Double
        Dim IdSedeA As Double
        Dim x As Double

        ' Close_rrcd releases the shared recordsets before rrcd0, rrcd1 and rrcd3 are opened again
        ' below; opening an ADO recordset that is already open raises an error.
        Col = 0
        Close_rrcd()
        ' Makes the target sheet active and selects every cell, so the font settings that follow
        ' reach the whole sheet; A1 becomes the active cell inside that selection.
        FocusSheet("StdPrevisionaleSemplConto")
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()

        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = XlUnderlineStyle.xlUnderlineStyleNone
        End With
        ' The second block sets the same properties and adds size 8. The whole sheet therefore
        ' ends up in Times New Roman 8 with no strikethrough, script, outline, shadow or
        ' underline.
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = XlUnderlineStyle.xlUnderlineStyleNone
        End With


        ' Reads the budget accounts of the project from StampaBudgetVis. Rows whose ContoReport
        ' ends in ".0" are dropped (for example "3.0" goes while "3.1" stays), and so are rows
        ' with a null number. Ordering by ContoReport fixes the order of accounts down the sheet.
        ' Id_Progetto is concatenated into the text, so it has to be numeric.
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
        sql = sql & vbCrLf & " and not B.contoreport like '%.0' and not B.number is null order by B.contoreport"

        ' The keyset cursor makes EOF reliable straight after opening. If the project has no
        ' qualifying account, rrcd1 is closed and the procedure returns, leaving a sheet with only
        ' its fonts reset and no header.
        rrcd1.Open(sql, cn, adOpenKeyset, adLockPessimistic)
        If rrcd1.EOF Then
            rrcd1.Close()
            Exit Sub
        Else

            ' rrcd3 stays open for the whole export. Each AddNew/Update below inserts a triple
            ' into the per-machine table, and the query at the end of each account's pass reads
            ' those triples back.
            sql = "select * from  tempValute" & NomePc
            rrcd3.Open(sql, cn, adOpenKeyset, adLockPessimistic)

            ' Row 1 header: the project short title goes in column 1 and the warning text in
            ' column 8, both bold at size 18.
            Col = 1
            Rig = 1
            MyXl.Application.Cells(Rig, Col).Value = CaricaValore("progetti", "Titolobreve", "id", Id_Progetto)
            MyXl.Application.Cells(Rig, 8).Value = "Previsionale che non verrà importato, valori in Valuta effettivamente spesa convertconvertiti nella Valuta di rendicntazione!!!!"
            MyXl.Application.Cells(Rig, 8).Font.Bold = True
            MyXl.Application.Cells(Rig, Col).Font.Bold = True
            MyXl.Application.Cells(Rig, 8).Font.Size = 18
            MyXl.Application.Cells(Rig, Col).Font.Bold = True
            MyXl.Application.Cells(Rig, Col).Font.Size = 18

            Ultimogiorno = Seleziona_InterimDef(rrcd1.Fields("idprogetto").Value, rrcd1.Fields("DataFine").Value)
            Col = 4
            Rig = 1
            ' The period text in row 1, column 4 uses the dates of the first budget row. Every row
            ' shares the project the query filtered on, so any row would give the same dates.
            MyXl.Application.Cells(Rig, Col).Value = "Budget dal  " & rrcd1.Fields("DataInizio").Value & " al " & rrcd1.Fields("DataFine").Value
            Col = 7
            Rig = 6
            ' Column headers go on row 6. Rig is set to 7 and every data row raises it before
            ' writing, so the first data row lands on row 8.
            MyXl.Application.Cells(6, 1).Value = "Budget Item"
            MyXl.Application.Cells(6, 2).Value = "Budget Item"
            Rig = 7
            ProgressivoRig = Rig + 1
            ' One pass per budget account. The account gets forecast rows when PrevisionaleAnno
            ' holds rows for it in AnnoPrev, and bookkeeping rows otherwise. It then gets extra
            ' rows for bookkeeping site and currency pairs still missing from the per-machine
            ' table. Last, the totals of the last row written are rewritten and recoloured.
            Do While Not rrcd1.EOF
                ' From here a runtime error jumps to the handler at the end of the procedure. Its
                ' Resume Next continues with the statement after the one that failed, so a failed
                ' cell write leaves that cell as it was and the export goes on.
                On Error GoTo ERR_EsportaPrevSemplProgetto
                IdConto = rrcd1.Fields("idconto").Value
                i = 0
                ' se tutti vuoti
                s1 = "SELECT     "
                ' Selects every stored forecast row of this account for AnnoPrev. Ordering by
                ' currency and then by site keeps the sites of one currency together on the sheet.
                ' AnnoPrev is concatenated into the text, so it must be a number.
                s1 = s1 & " * "
                s1 = s1 & " FROM         "
                s1 = s1 & " PrevisionaleAnno "
                s1 = s1 & " Where (idconto=" & IdConto & ")"
                s1 = s1 & " and"
                s1 = s1 & " PrevisionaleAnno.anno =" & AnnoPrev
                s1 = s1 & " ORDER BY "
                s1 = s1 & " PrevisionaleAnno.IdConto, "
                s1 = s1 & " IdValuta, "
                s1 = s1 & " IdSedeCompetenza  "
                s1 = s1 & " "
                rrcd0.Open(s1, cn, adOpenKeyset, adLockPessimistic)
                ' Forecast rows exist, so each becomes one sheet row. The Else branch builds rows
                ' from bookkeeping entries instead.
                If Not rrcd0.EOF Then
                    Do While Not rrcd0.EOF
                        Dim IdSede As Double
                        Dim idRisorsa As Double
                        ' idRisorsa decides which spend function feeds every spent column of the
                        ' row (ids 2 and 7 take the valued function, all others the cash
                        ' function). It is also the key for the contribution type written to
                        ' column 37.
                        idRisorsa = rrcd0.Fields("IdRisorsa").Value
                        IdSede = rrcd0.Fields("IdSedeCompetenza").Value
                        ' Records the account, site and currency before the row is written, so the
                        ' query after the branches will not add a second row for the same triple.
                        rrcd3.AddNew()
                        rrcd3.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                        rrcd3.Fields("idsede").Value = IdSede
                        rrcd3.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                        rrcd3.Update()
                        Rig = Rig + 1
                        ' Col is reset for every row. Columns are then filled left to right by
                        ' raising it, with fixed jumps to 3 and to 4.
                        Col = 0
                        Col = Col + 1

                        MyXl.Application.Cells(Rig, Col).Select()
                        MyXl.Application.Cells(Rig, Col).Value = rrcd1.Fields("ContoReport").Value
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = rrcd1.Fields("nomeconto").Value
                        Col = 3
                        MyXl.Application.Cells(Rig, Col).Value = rrcd0.Fields("DescrizioneAttività").Value
                        Col = 4
                        ' The city comes from elencosedi and the currency description from valute,
                        ' each through CaricaValore keyed by the forecast row's site or currency
                        ' id.
                        MyXl.Application.Cells(Rig, Col).Value = CaricaValore("elencosedi", "Città", "idsede", IdSede)
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = CaricaValore("valute", "descrizione", "id", rrcd0.Fields("IdValuta").Value)
                        Col = Col + 1
                        ' scrive tasso  a 1
                        IdSedeA = IdSede
                        IdValuta = rrcd0.Fields("IdValuta").Value
                        ' The conversion factor is the inverse of F_TassoRendiconto for the
                        ' currency's ISO code on 1 January of AnnoPrev, so a rate of 4 gives 0.25.
                        ' Day and month are both 1, so the date string reads the same under
                        ' day-month or month-day settings.
                        MyXl.Application.Cells(Rig, Col).Value = 1 / F_TassoRendiconto(F_ValutaIso(rrcd0.Fields("IdValuta").Value), CDate("01/01/" & AnnoPrev), Id_Progetto)
                        Col = Col + 1
                        ' Forecast cells are bold. Colour 36 marks the Precedente and Successivo
                        ' pair, and colour 37 marks the monthly forecasts. Each cell is selected
                        ' because the fill is set through the Selection's Interior.
                        MyXl.Application.Cells(Rig, Col).Value = rrcd0.Fields("Precedente").Value
                        MyXl.Application.Cells(Rig, Col).Font.Bold = True
                        MyXl.Application.Cells(Rig, Col).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 36
                        End With
                        ' 1- previsionale costo progetto
                        Col = Col + 1
                        ' Column 8 is the spent counterpart of Precedente. It is the only spend
                        ' call in this branch whose third argument is True; the month columns pass
                        ' False with the first day of their month. Both comparisons are evaluated,
                        ' and the test is false exactly for ids 2 and 7.
                        If idRisorsa <> 7 And idRisorsa <> 2 Then
                            MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(rrcd0.Fields("idconto").Value, DateSerial(AnnoPrev, 1, 1), True, False, False, IdValuta, IdSedeA, False)
                        Else
                            'Attivita della Sede valorizzate
                            MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileValorizzatoValuta(IdConto, DateSerial(AnnoPrev, 1, 1), True, False, IdValuta, IdSedeA, idRisorsa)
                        End If

                        ' The same pattern repeats for every month k from 1 to 12. Field "mesek"
                        ' goes to column 7+2k, bold with colour 37, and the spend for the first
                        ' day of month k goes to column 8+2k. January thus fills columns 9 and 10,
                        ' and December fills 31 and 32.
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = rrcd0.Fields("mese1").Value
                        MyXl.Application.Cells(Rig, Col).Font.Bold = True
                        MyXl.Application.Cells(Rig, Col).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 37
                        End With
                        ' 2- gennaio 1
                        Col = Col + 1
                        If idRisorsa <> 7 And idRisorsa <> 2 Then
                            ' January uses the same date as column 8 but passes False as the third
                            ' argument, which is what separates the January value from the
                            ' Precedente spend.
                            MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(rrcd0.Fields("idconto").Value, DateSerial(AnnoPrev, 1, 1), False, False, False, IdValuta, IdSedeA, False)
                        Else
                            'Attivita della Sede generiche non mappate
                            MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileValorizzatoValuta(IdConto, DateSerial(AnnoPrev, 1, 1), False, False, IdValuta, IdSedeA, idRisorsa)
                        End If
                        Col = Col + 1

                        MyXl.Application.Cells(Rig, Col).Value = rrcd0.Fields("mese2").Value
                        MyXl.Application.Cells(Rig, Col).Font.Bold = True
                        MyXl.Application.Cells(Rig, Col).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 37
                        End With
                        '3- febbraio 
                        Col = Col + 1


                        If idRisorsa <> 7 And idRisorsa <> 2 Then
                            ' From February on, only the month in DateSerial changes between
                            ' blocks; the flags stay False, False, False, as for January.
                            MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(rrcd0.Fields("idconto").Value, DateSerial(AnnoPrev, 2, 1), False, False, False, IdValuta, IdSedeA, False)
                        Else
                            'Attivita della Sede generiche non mappate
                            MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileValorizzatoValuta(IdConto, DateSerial(AnnoPrev, 2, 1), False, False, IdValuta, IdSedeA, idRisorsa)
                        End If
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = rrcd0.Fields("mese3").Value
                        MyXl.Application.Cells(Rig, Col).Font.Bold = True
                        MyXl.Application.Cells(Rig, Col).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 37
                        End With
                        '4- marzo 
                        Col = Col + 1
                        If idRisorsa <> 7 And idRisorsa <> 2 Then
                            MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(rrcd0.Fields("idconto").Value, DateSerial(AnnoPrev, 3, 1), False, False, False, IdValuta, IdSedeA, False)
                        Else
                            'Attivita della Sede generiche non mappate
                            MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileValorizzatoValuta(IdConto, DateSerial(AnnoPrev, 3, 1), False, False, IdValuta, IdSedeA, idRisorsa)
                        End If
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = rrcd0.Fields("mese4").Value
                        MyXl.Application.Cells(Rig, Col).Font.Bold = True
                        MyXl.Application.Cells(Rig, Col).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 37
                        End With
                        '5- aprile
                        Col = Col + 1
                        If idRisorsa <> 7 And idRisorsa <> 2 Then
                            MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(rrcd0.Fields("idconto").Value, DateSerial(AnnoPrev, 4, 1), False, False, False, IdValuta, IdSedeA, False)
                        Else
                            'Attivita della Sede generiche non mappate
                            MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileValorizzatoValuta(IdConto, DateSerial(AnnoPrev, 4, 1), False, False, IdValuta, IdSedeA, idRisorsa)
                        End If
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = rrcd0.Fields("Mese5").Value
                        MyXl.Application.Cells(Rig, Col).Font.Bold = True
                        MyXl.Application.Cells(Rig, Col).Select()

                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 37
                        End With
                        Col = Col + 1
                        '6- maggio 
                        If idRisorsa <> 7 And idRisorsa <> 2 Then
                            MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(rrcd0.Fields("idconto").Value, DateSerial(AnnoPrev, 5, 1), False, False, False, IdValuta, IdSedeA, False)
                        Else
                            'Attivita della Sede generiche non mappate
                            MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileValorizzatoValuta(IdConto, DateSerial(AnnoPrev, 5, 1), False, False, IdValuta, IdSedeA, idRisorsa)
                        End If
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = rrcd0.Fields("Mese6").Value
                        MyXl.Application.Cells(Rig, Col).Font.Bold = True
                        MyXl.Application.Cells(Rig, Col).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 37
                        End With
                        '7- giugno 
                        Col = Col + 1
                        If idRisorsa <> 7 And idRisorsa <> 2 Then

                            MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(rrcd0.Fields("idconto").Value, DateSerial(AnnoPrev, 6, 1), False, False, False, IdValuta, IdSedeA, False)
                        Else
                            'Attivita della Sede generiche non mappate
                            MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileValorizzatoValuta(IdConto, DateSerial(AnnoPrev, 6, 1), False, False, IdValuta, IdSedeA, idRisorsa)
                        End If
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = rrcd0.Fields("Mese7").Value
                        MyXl.Application.Cells(Rig, Col).Font.Bold = True
                        MyXl.Application.Cells(Rig, Col).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 37
                        End With
                        '8- luglio
                        Col = Col + 1
                        If idRisorsa <> 7 And idRisorsa <> 2 Then
                            MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(rrcd0.Fields("idconto").Value, DateSerial(AnnoPrev, 7, 1), False, False, False, IdValuta, IdSedeA, False)
                        Else
                            'Attivita della Sede generiche non mappate
                            MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileValorizzatoValuta(IdConto, DateSerial(AnnoPrev, 7, 1), False, False, IdValuta, IdSedeA, idRisorsa)
                        End If
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = rrcd0.Fields("Mese8").Value
                        MyXl.Application.Cells(Rig, Col).Font.Bold = True
                        MyXl.Application.Cells(Rig, Col).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 37
                        End With
                        '9- agosto 
                        Col = Col + 1
                        If idRisorsa <> 7 And idRisorsa <> 2 Then
                            MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(rrcd0.Fields("idconto").Value, DateSerial(AnnoPrev, 8, 1), False, False, False, IdValuta, IdSedeA, False)
                        Else
                            'Attivita della Sede generiche non mappate
                            MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileValorizzatoValuta(IdConto, DateSerial(AnnoPrev, 8, 1), False, False, IdValuta, IdSedeA, idRisorsa)
                        End If
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = rrcd0.Fields("Mese9").Value
                        MyXl.Application.Cells(Rig, Col).Font.Bold = True
                        MyXl.Application.Cells(Rig, Col).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 37
                        End With
                        '10- settembre 
                        Col = Col + 1
                        If idRisorsa <> 7 And idRisorsa <> 2 Then
                            MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(rrcd0.Fields("idconto").Value, DateSerial(AnnoPrev, 9, 1), False, False, False, IdValuta, IdSedeA, False)
                        Else
                            'Attivita della Sede generiche non mappate
                            MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileValorizzatoValuta(IdConto, DateSerial(AnnoPrev, 9, 1), False, False, IdValuta, IdSedeA, idRisorsa)
                        End If
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = rrcd0.Fields("Mese10").Value
                        MyXl.Application.Cells(Rig, Col).Font.Bold = True
                        MyXl.Application.Cells(Rig, Col).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 37
                        End With
                        '11- ottobre
                        Col = Col + 1
                        If idRisorsa <> 7 And idRisorsa <> 2 Then
                            MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(rrcd0.Fields("idconto").Value, DateSerial(AnnoPrev, 10, 1), False, False, False, IdValuta, IdSedeA, False)
                        Else
                            'Attivita della Sede generiche non mappate
                            MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileValorizzatoValuta(IdConto, DateSerial(AnnoPrev, 10, 1), False, False, IdValuta, IdSedeA, idRisorsa)
                        End If
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = rrcd0.Fields("Mese11").Value
                        MyXl.Application.Cells(Rig, Col).Font.Bold = True
                        MyXl.Application.Cells(Rig, Col).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 37
                        End With
                        '12- novembre
                        Col = Col + 1
                        If idRisorsa <> 7 And idRisorsa <> 2 Then
                            MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(rrcd0.Fields("idconto").Value, DateSerial(AnnoPrev, 11, 1), False, False, False, IdValuta, IdSedeA, False)
                        Else
                            'Attivita della Sede generiche non mappate
                            MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileValorizzatoValuta(IdConto, DateSerial(AnnoPrev, 11, 1), False, False, IdValuta, IdSedeA, idRisorsa)
                        End If
                        Col = Col + 1
                        ' December's forecast cell is column 31, and its spend follows in column
                        ' 32.
                        MyXl.Application.Cells(Rig, Col).Value = rrcd0.Fields("Mese12").Value
                        MyXl.Application.Cells(Rig, Col).Font.Bold = True
                        MyXl.Application.Cells(Rig, Col).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 37
                        End With
                        '13- dicembre 
                        Col = Col + 1
                        If idRisorsa <> 7 And idRisorsa <> 2 Then
                            MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(rrcd0.Fields("idconto").Value, DateSerial(AnnoPrev, 12, 1), False, False, False, IdValuta, IdSedeA, False)
                        Else
                            'Attivita della Sede generiche non mappate
                            MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileValorizzatoValuta(IdConto, DateSerial(AnnoPrev, 12, 1), False, False, IdValuta, IdSedeA, idRisorsa)
                        End If
                        Col = Col + 1
                        ' The Successivo forecast lands in column 33, coloured 36 like Precedente.
                        MyXl.Application.Cells(Rig, Col).Value = rrcd0.Fields("Successivo").Value
                        MyXl.Application.Cells(Rig, Col).Font.Bold = True
                        MyXl.Application.Cells(Rig, Col).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 36
                        End With
                        '14-  
                        Col = Col + 1
                        If idRisorsa <> 7 And idRisorsa <> 2 Then
                            ' Column 34 is the only cell of the row that passes True as the fourth
                            ' argument. For ordinary resources the result is multiplied by
                            ' F_TassoC for the ISO code of the project's report currency, with 0
                            ' as the second argument. For resources 2 and 7 the valued function's
                            ' result is written unscaled.
                            MyXl.Application.Cells(Rig, Col).Value = F_TassoC(F_ValutaIso(F_ValutaReport(Id_Progetto)), 0) * F_SpesoMensileCashValuta(rrcd0.Fields("idconto").Value, DateSerial(AnnoPrev, 1, 1), False, True, False, IdValuta, IdSedeA, False)
                        Else
                            MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileValorizzatoValuta(IdConto, DateSerial(AnnoPrev, 1, 1), False, True, IdValuta, IdSedeA, idRisorsa)
                        End If

                        ' Builds the forecast total. The body adds 1 to i and Next adds another 1,
                        ' so i takes the values 9, 11, …, 33. For row 8 the formula is G8 plus the
                        ' row-8 cells of columns 9, 11, …, 33: thirteen terms after G, namely the
                        ' twelve months and Successivo.
                        Stringa = "=G" & Rig
                        For i = 8 To 32
                            i = i + 1
                            Stringa = Stringa & "+" & Lettera(i) & Rig
                        Next i
                        Col = Col + 1
                        ' Columns 35 and 36 are written by number. Col is still raised alongside
                        ' so that the relative writes that follow land in 37 and 38.
                        MyXl.Application.Cells(Rig, 35).Value = Stringa
                        MyXl.Application.Cells(Rig, 35).Font.Bold = True

                        MyXl.Application.Cells(Rig, 35).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 36
                        End With

                        ' Same stepping, starting from H: i takes 10, 12, …, 34. Column 36
                        ' therefore adds column 8 and the thirteen even columns up to 34, which
                        ' are all the spent cells of the row.
                        Stringa = "=H" & Rig
                        For i = 9 To 33
                            i = i + 1
                            Stringa = Stringa & "+" & Lettera(i) & Rig
                        Next i
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, 36).Value = Stringa
                        Col = Col + 1
                        ' Column 37 gets the name of the contribution type whose id equals the
                        ' row's idRisorsa.
                        MyXl.Application.Cells(Rig, Col).Value = CaricaValore("tipocontributo", "TipoContributo", "IdTipoContributo", idRisorsa)
                        Col = Col + 1
                        ' The approved budget goes only on the first row of an account. For
                        ' account 12 with three forecast rows, the first row finds s different and
                        ' writes it, while the next two find s = 12 and leave column 38 empty.
                        If IsNt(s) Or s <> IdConto Then
                            MyXl.Application.Cells(Rig, Col).Value = rrcd1.Fields("BudgetApproved").Value
                        End If
                        ' s takes the forecast row's account, which is what the next row's
                        ' column-38 check compares against.
                        s = rrcd0.Fields("idconto").Value
                        rrcd0.MoveNext()
                    Loop
                Else

                    ' No forecast rows: the empty recordset is closed so rrcd0 can be reused for
                    ' the bookkeeping queries.
                    rrcd0.Close()
                    s1 = "SELECT     "
                    s1 = s1 & " Partitadoppia.IdConto, "
                    s1 = s1 & " partitadoppia.IdSedeAmm , "
                    s1 = s1 & " partitadoppia.IdValuta "
                    s1 = s1 & " FROM         "
                    s1 = s1 & " partitadoppia "
                    ' Selects bookkeeping entries of this account whose transaction number and
                    ' site have no match in the NomeContabilità table on an account of mastro 1.
                    ' Grouping gives one result per administrative site and currency.
                    ' NomeContabilità is spliced into the text as a table name.
                    s1 = s1 & " Where (partitadoppia.idconto=" & IdConto & ")"
                    s1 = s1 & " and not  exists"
                    s1 = s1 & " ("
                    s1 = s1 & "SELECT  C.idconto FROM  " & NomeContabilità & " AS C "
                    s1 = s1 & "inner join conti On C.idconto = conti.idconto "
                    s1 = s1 & " where ("
                    s1 = s1 & " conti.idmastro =1"
                    s1 = s1 & ")"
                    s1 = s1 & " and  "
                    s1 = s1 & " ("
                    s1 = s1 & " partitadoppia.NumeroTransazione = c.NumeroTransazione"
                    s1 = s1 & " AND partitadoppia.IdSede = c.IdSede "
                    s1 = s1 & ")"
                    s1 = s1 & " )"
                    s1 = s1 & " GROUP BY "
                    s1 = s1 & " Partitadoppia.IdConto, "
                    s1 = s1 & " partitadoppia.IdSedeAmm , "
                    s1 = s1 & " partitadoppia.IdValuta"
                    s1 = s1 & " ORDER BY "
                    s1 = s1 & " partitadoppia.IdSedeAmm , "
                    s1 = s1 & " partitadoppia.IdValuta"
                    ' deve cercarmi la sede che mi interessa
                    rrcd0.Open(s1, cn, adOpenKeyset, adLockPessimistic)
                    ' riga del conto Anno prev
                    If rrcd0.EOF And Not IsNt(rrcd1.Fields("BudgetApproved").Value) Then
                        rrcd3.AddNew()
                        rrcd3.Fields("idconto").Value = IdConto
                        rrcd3.Fields("idsede").Value = Sede_progetto(Id_Progetto)
                        rrcd3.Fields("IdValuta").Value = F_ValutaReport(Id_Progetto)
                        rrcd3.Update()
                        Rig = Rig + 1
                        Col = 0
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Select()
                        MyXl.Application.Cells(Rig, Col).Value = rrcd1.Fields("ContoReport").Value
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = rrcd1.Fields("nomeconto").Value
                        Col = 3
                        ' CaricaValore receives a join as its table, so the account type name is
                        ' reached through conti for this account id. The row is labelled "Oneri
                        ' progetto" followed by that name.
                        MyXl.Application.Cells(Rig, Col).Value = "Oneri progetto " & CaricaValore("tipi_di_conto INNER JOIN  conti ON tipi_di_conto.IDTipoConto = conti.IDTipoConto", "TipoConto", "idconto", IdConto)
                        Col = 4
                        MyXl.Application.Cells(Rig, Col).Value = CaricaValore("elencosedi", "città", "idsede", Sede_progetto(Id_Progetto))
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = CaricaValore("valute", "descrizione", "id", F_ValutaReport(Id_Progetto))
                        MyXl.Application.Cells(Rig, Col).Select()
                        Col = Col + 1
                        ' The factor is 1 because the row is already in the project's report
                        ' currency.
                        MyXl.Application.Cells(Rig, Col).Value = 1

                        ' Col is 6 here, so columns 7 to 34 are shaded with colour 26 and left
                        ' empty. After the loop i is 35, and Col takes that value.
                        For i = Col + 1 To 34
                            MyXl.Application.Cells(Rig, i).Select()
                            With MyXl.Application.Selection.Interior
                                .ColorIndex = 26
                            End With
                        Next i
                        Col = i
                        ' The totals are built as in the forecast branch; with empty value cells
                        ' they evaluate to zero. Column 35 uses colour 33 here.
                        Stringa = "=G" & Rig
                        For i = 8 To 32
                            i = i + 1
                            Stringa = Stringa & "+" & Lettera(i) & Rig
                        Next i
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, 35).Value = Stringa
                        MyXl.Application.Cells(Rig, 35).Font.Bold = True

                        MyXl.Application.Cells(Rig, 35).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 33
                        End With

                        Stringa = "=H" & Rig
                        For i = 9 To 33
                            i = i + 1
                            Stringa = Stringa & "+" & Lettera(i) & Rig
                        Next i
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, 36).Value = Stringa
                        Col = 37
                        ' Bookkeeping rows always show contribution type 1, unlike forecast rows,
                        ' which use their own resource id.
                        MyXl.Application.Cells(Rig, Col).Value = CaricaValore("tipocontributo", "TipoContributo", "IdTipoContributo", 1)
                        Col = Col + 1
                        If IsNt(s) Or s <> IdConto Then
                            MyXl.Application.Cells(Rig, Col).Value = rrcd1.Fields("BudgetApproved").Value
                        End If
                        s = IdConto

                    End If
                    ' One row per site and currency group, each triple stored in the per-machine
                    ' table first. Both cells of every pair hold the same spent value, so the
                    ' forecast cells mirror actual spend. Every cash call in this loop passes True
                    ' as the fifth argument.
                    Do While Not rrcd0.EOF
                        On Error GoTo ERR_EsportaPrevSemplProgetto
                        rrcd3.AddNew()
                        rrcd3.Fields("idconto").Value = IdConto
                        rrcd3.Fields("idsede").Value = rrcd0.Fields("IdSedeAmm").Value
                        rrcd3.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                        rrcd3.Update()
                        Rig = Rig + 1
                        ' IdSedeA and IdValuta carry the group's site and currency into every
                        ' spend call of the row.
                        IdSedeA = rrcd0.Fields("IdSedeAmm").Value
                        IdValuta = rrcd0.Fields("IdValuta").Value
                        Col = 0
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Select()
                        MyXl.Application.Cells(Rig, Col).Value = rrcd1.Fields("ContoReport").Value
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = rrcd1.Fields("nomeconto").Value
                        Col = 3
                        MyXl.Application.Cells(Rig, Col).Value = "Oneri progetto " & CaricaValore("tipi_di_conto INNER JOIN  conti ON tipi_di_conto.IDTipoConto = conti.IDTipoConto", "TipoConto", "idconto", IdConto)

                        Col = 4
                        ' The city and currency columns come from the group's own administrative
                        ' site and currency, not the project defaults.
                        MyXl.Application.Cells(Rig, Col).Value = CaricaValore("elencosedi", "città", "idsede", IdSedeA)
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = CaricaValore("valute", "descrizione", "id", IdValuta)
                        MyXl.Application.Cells(Rig, Col).Select()
                        Col = Col + 1
                        ' The cell holds the inverse of the average rate on 1 January. The
                        ' currency id is passed through F_ValutaIso, as in the valued and closing
                        ' rows.
                        MyXl.Application.Cells(Rig, Col).Value = 1 / F_TassoMedioRendiconto(F_ValutaIso(rrcd0.Fields("IdValuta").Value), CDate("01/01/" & AnnoPrev), Id_Progetto)
                        Col = Col + 1
                        ' Columns 7 and 8 both take the spend with the third argument True, the
                        ' Precedente-style value.
                        MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(IdConto, DateSerial(AnnoPrev, 1, 1), True, False, True, IdValuta, IdSedeA, False)
                        MyXl.Application.Cells(Rig, Col).Font.Bold = True
                        MyXl.Application.Cells(Rig, Col).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 36
                        End With
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(IdConto, DateSerial(AnnoPrev, 1, 1), True, False, True, IdValuta, IdSedeA, False)
                        Col = Col + 1
                        ' For month k, columns 7+2k and 8+2k both receive the spend for the first
                        ' day of month k, and the odd column is bold with colour 37.
                        MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(IdConto, DateSerial(AnnoPrev, 1, 1), False, False, True, IdValuta, IdSedeA, False)
                        MyXl.Application.Cells(Rig, Col).Font.Bold = True
                        MyXl.Application.Cells(Rig, Col).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 37
                        End With
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(IdConto, DateSerial(AnnoPrev, 1, 1), False, False, True, IdValuta, IdSedeA, False)
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(IdConto, DateSerial(AnnoPrev, 2, 1), False, False, True, IdValuta, IdSedeA, False)
                        MyXl.Application.Cells(Rig, Col).Font.Bold = True
                        MyXl.Application.Cells(Rig, Col).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 37
                        End With
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(IdConto, DateSerial(AnnoPrev, 2, 1), False, False, True, IdValuta, IdSedeA, False)
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(IdConto, DateSerial(AnnoPrev, 3, 1), False, False, True, IdValuta, IdSedeA, False)
                        MyXl.Application.Cells(Rig, Col).Font.Bold = True
                        MyXl.Application.Cells(Rig, Col).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 37
                        End With
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(IdConto, DateSerial(AnnoPrev, 3, 1), False, False, True, IdValuta, IdSedeA, False)
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(IdConto, DateSerial(AnnoPrev, 4, 1), False, False, True, IdValuta, IdSedeA, False)
                        MyXl.Application.Cells(Rig, Col).Font.Bold = True
                        MyXl.Application.Cells(Rig, Col).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 37
                        End With
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(IdConto, DateSerial(AnnoPrev, 4, 1), False, False, True, IdValuta, IdSedeA, False)
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(IdConto, DateSerial(AnnoPrev, 5, 1), False, False, True, IdValuta, IdSedeA, False)
                        MyXl.Application.Cells(Rig, Col).Font.Bold = True
                        MyXl.Application.Cells(Rig, Col).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 37
                        End With
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(IdConto, DateSerial(AnnoPrev, 5, 1), False, False, True, IdValuta, IdSedeA, False)
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(IdConto, DateSerial(AnnoPrev, 6, 1), False, False, True, IdValuta, IdSedeA, False)
                        MyXl.Application.Cells(Rig, Col).Font.Bold = True
                        MyXl.Application.Cells(Rig, Col).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 37
                        End With
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(IdConto, DateSerial(AnnoPrev, 6, 1), False, False, True, IdValuta, IdSedeA, False)
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(IdConto, DateSerial(AnnoPrev, 7, 1), False, False, True, IdValuta, IdSedeA, False)
                        MyXl.Application.Cells(Rig, Col).Font.Bold = True
                        MyXl.Application.Cells(Rig, Col).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 37
                        End With
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(IdConto, DateSerial(AnnoPrev, 7, 1), False, False, True, IdValuta, IdSedeA, False)
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(IdConto, DateSerial(AnnoPrev, 8, 1), False, False, True, IdValuta, IdSedeA, False)
                        MyXl.Application.Cells(Rig, Col).Font.Bold = True
                        MyXl.Application.Cells(Rig, Col).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 37
                        End With
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(IdConto, DateSerial(AnnoPrev, 8, 1), False, False, True, IdValuta, IdSedeA, False)
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(IdConto, DateSerial(AnnoPrev, 9, 1), False, False, True, IdValuta, IdSedeA, False)
                        MyXl.Application.Cells(Rig, Col).Font.Bold = True
                        MyXl.Application.Cells(Rig, Col).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 37
                        End With
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(IdConto, DateSerial(AnnoPrev, 9, 1), False, False, True, IdValuta, IdSedeA, False)
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(IdConto, DateSerial(AnnoPrev, 10, 1), False, False, True, IdValuta, IdSedeA, False)
                        MyXl.Application.Cells(Rig, Col).Font.Bold = True
                        MyXl.Application.Cells(Rig, Col).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 37
                        End With
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(IdConto, DateSerial(AnnoPrev, 10, 1), False, False, True, IdValuta, IdSedeA, False)
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(IdConto, DateSerial(AnnoPrev, 11, 1), False, False, True, IdValuta, IdSedeA, False)
                        MyXl.Application.Cells(Rig, Col).Font.Bold = True
                        MyXl.Application.Cells(Rig, Col).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 37
                        End With
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(IdConto, DateSerial(AnnoPrev, 11, 1), False, False, True, IdValuta, IdSedeA, False)
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(IdConto, DateSerial(AnnoPrev, 12, 1), False, False, True, IdValuta, IdSedeA, False)
                        MyXl.Application.Cells(Rig, Col).Font.Bold = True
                        MyXl.Application.Cells(Rig, Col).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 37
                        End With
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(IdConto, DateSerial(AnnoPrev, 12, 1), False, False, True, IdValuta, IdSedeA, False)
                        Col = Col + 1
                        ' Columns 33 and 34 both take the spend with the fourth argument True, the
                        ' same value as the Successivo-style cell of the forecast branch.
                        MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(IdConto, DateSerial(AnnoPrev, 1, 1), False, True, True, IdValuta, IdSedeA, False)
                        MyXl.Application.Cells(Rig, Col).Font.Bold = True
                        MyXl.Application.Cells(Rig, Col).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 36
                        End With
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(IdConto, DateSerial(AnnoPrev, 1, 1), False, True, True, IdValuta, IdSedeA, False)

                        ' Totals are built as in the forecast rows; since forecast and spent cells
                        ' match, columns 35 and 36 give equal sums.
                        Stringa = "=G" & Rig
                        For i = 8 To 32
                            i = i + 1
                            Stringa = Stringa & "+" & Lettera(i) & Rig
                        Next i
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, 35).Value = Stringa
                        MyXl.Application.Cells(Rig, 35).Font.Bold = True

                        MyXl.Application.Cells(Rig, 35).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 33
                        End With

                        Stringa = "=H" & Rig
                        For i = 9 To 33
                            i = i + 1
                            Stringa = Stringa & "+" & Lettera(i) & Rig
                        Next i
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, 36).Value = Stringa
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = CaricaValore("tipocontributo", "TipoContributo", "IdTipoContributo", 1)
                        Col = Col + 1
                        ' Same rule as in the forecast branch: the approved budget is written only
                        ' when this row starts a new account.
                        If IsNt(s) Or s <> IdConto Then
                            MyXl.Application.Cells(Rig, Col).Value = rrcd1.Fields("BudgetApproved").Value
                        End If
                        s = IdConto
                        rrcd0.MoveNext()
                    Loop
                    ' Errors are ignored again for the rest of this account's pass. The jump to
                    ' the handler comes back only when the next pass reaches the GoTo at its top.
                    On Error Resume Next
                    rrcd0.Close()
                    ' The opposite filter to the first bookkeeping query: entries whose
                    ' transaction does match a mastro-1 accounting record. These triples are not
                    ' stored in the per-machine table.
                    s1 = "select "
                    s1 = s1 & " idconto,"
                    s1 = s1 & " idValuta,"
                    s1 = s1 & " idsedeamm"
                    s1 = s1 & " from partitadoppia"
                    s1 = s1 & " where"
                    s1 = s1 & " idconto=" & IdConto & ""
                    s1 = s1 & " and  exists"
                    s1 = s1 & " ("
                    s1 = s1 & "SELECT  C.idconto FROM  " & NomeContabilità & " AS C "
                    s1 = s1 & "inner join conti On C.idconto = conti.idconto "
                    s1 = s1 & " where ("
                    s1 = s1 & " conti.idmastro =1"
                    s1 = s1 & ")"
                    s1 = s1 & " and  "
                    s1 = s1 & " ("
                    s1 = s1 & " partitadoppia.NumeroTransazione = c.NumeroTransazione"
                    s1 = s1 & " AND partitadoppia.IdSede = c.IdSede "
                    s1 = s1 & ")"
                    s1 = s1 & " )"
                    s1 = s1 & " group by "
                    s1 = s1 & " idconto,"
                    s1 = s1 & " idValuta,"
                    s1 = s1 & " idsedeamm"
                    rrcd0.Open(s1, cn, adOpenKeyset, adLockPessimistic)
                    Do While Not rrcd0.EOF
                        Rig = Rig + 1
                        Col = 0
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Select()
                        MyXl.Application.Cells(Rig, Col).Value = rrcd1.Fields("ContoReport").Value
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = rrcd1.Fields("nomeconto").Value
                        Col = 4
                        ' Columns 4 and 5 are first filled with the project's site and report
                        ' currency. The writes a few steps below then overwrite them with the
                        ' group's own site and currency.
                        MyXl.Application.Cells(Rig, Col).Value = CaricaValore("elencosedi", "città", "idsede", F_SedeProgetto(Id_Progetto))
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = CaricaValore("valute", "descrizione", "id", F_ValutaReport(Id_Progetto))
                        MyXl.Application.Cells(Rig, Col).Select()
                        MyXl.Application.Cells(Rig, Col).Select()
                        Col = 3
                        ' The label is "Oneri valorizzati" followed by the account type name.
                        MyXl.Application.Cells(Rig, Col).Value = "Oneri valorizzati " & CaricaValore("tipi_di_conto INNER JOIN  conti ON tipi_di_conto.IDTipoConto = conti.IDTipoConto", "TipoConto", "idconto", IdConto)
                        Col = 4
                        MyXl.Application.Cells(Rig, Col).Value = CaricaValore("elencosedi", "Città", "idsede", rrcd0.Fields("IdSedeAmm").Value)
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = CaricaValore("valute", "descrizione", "id", rrcd0.Fields("IdValuta").Value)
                        Col = Col + 1
                        ' The factor is the inverse of F_TassoMedioRendiconto on 1 January, as in
                        ' the other bookkeeping rows.
                        MyXl.Application.Cells(Rig, Col).Value = 1 / F_TassoMedioRendiconto(F_ValutaIso(rrcd0.Fields("IdValuta").Value), CDate("01/01/" & AnnoPrev), Id_Progetto)
                        IdSedeA = rrcd0.Fields("IdSedeAmm").Value
                        Col = Col + 1
                        ' Forecast cells are set to 0 in these rows. Only the spent cells carry
                        ' values, all from the valued function with resource 7.
                        MyXl.Application.Cells(Rig, Col).Value = 0
                        MyXl.Application.Cells(Rig, Col).Font.Bold = True
                        MyXl.Application.Cells(Rig, Col).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 36
                        End With
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileValorizzatoValuta(IdConto, DateSerial(AnnoPrev, 1, 1), True, False, rrcd0.Fields("IdValuta").Value, IdSedeA, 7)
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = 0
                        MyXl.Application.Cells(Rig, Col).Font.Bold = True
                        MyXl.Application.Cells(Rig, Col).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 37
                        End With
                        Col = Col + 1
                        ' x counts the month: 1 here for January in column 10, raised by one
                        ' before each later month, and reaching 12 for column 32. One call passes
                        ' 11 directly, at the point where x is also 11.
                        x = 1
                        MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileValorizzatoValuta(IdConto, DateSerial(AnnoPrev, x, 1), False, False, rrcd0.Fields("IdValuta").Value, IdSedeA, 7)
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = 0
                        MyXl.Application.Cells(Rig, Col).Font.Bold = True
                        MyXl.Application.Cells(Rig, Col).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 37
                        End With
                        Col = Col + 1
                        x = x + 1
                        MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileValorizzatoValuta(IdConto, DateSerial(AnnoPrev, x, 1), False, False, rrcd0.Fields("IdValuta").Value, IdSedeA, 7)
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = 0
                        MyXl.Application.Cells(Rig, Col).Font.Bold = True
                        MyXl.Application.Cells(Rig, Col).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 37
                        End With
                        Col = Col + 1
                        x = x + 1
                        MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileValorizzatoValuta(IdConto, DateSerial(AnnoPrev, x, 1), False, False, rrcd0.Fields("IdValuta").Value, IdSedeA, 7)
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = 0
                        MyXl.Application.Cells(Rig, Col).Font.Bold = True
                        MyXl.Application.Cells(Rig, Col).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 37
                        End With
                        Col = Col + 1
                        x = x + 1
                        MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileValorizzatoValuta(IdConto, DateSerial(AnnoPrev, x, 1), False, False, rrcd0.Fields("IdValuta").Value, IdSedeA, 7)
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = 0
                        MyXl.Application.Cells(Rig, Col).Font.Bold = True
                        MyXl.Application.Cells(Rig, Col).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 37
                        End With
                        Col = Col + 1
                        x = x + 1
                        MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileValorizzatoValuta(IdConto, DateSerial(AnnoPrev, x, 1), False, False, rrcd0.Fields("IdValuta").Value, IdSedeA, 7)
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = 0
                        MyXl.Application.Cells(Rig, Col).Font.Bold = True
                        MyXl.Application.Cells(Rig, Col).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 37
                        End With
                        Col = Col + 1
                        x = x + 1
                        MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileValorizzatoValuta(IdConto, DateSerial(AnnoPrev, x, 1), False, False, rrcd0.Fields("IdValuta").Value, IdSedeA, 7)
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = 0
                        MyXl.Application.Cells(Rig, Col).Font.Bold = True
                        MyXl.Application.Cells(Rig, Col).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 37
                        End With
                        Col = Col + 1
                        x = x + 1
                        MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileValorizzatoValuta(IdConto, DateSerial(AnnoPrev, x, 1), False, False, rrcd0.Fields("IdValuta").Value, IdSedeA, 7)
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = 0
                        MyXl.Application.Cells(Rig, Col).Font.Bold = True
                        MyXl.Application.Cells(Rig, Col).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 37
                        End With
                        Col = Col + 1
                        x = x + 1
                        MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileValorizzatoValuta(IdConto, DateSerial(AnnoPrev, x, 1), False, False, rrcd0.Fields("IdValuta").Value, IdSedeA, 7)
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = 0
                        MyXl.Application.Cells(Rig, Col).Font.Bold = True
                        MyXl.Application.Cells(Rig, Col).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 37
                        End With
                        Col = Col + 1
                        x = x + 1
                        MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileValorizzatoValuta(IdConto, DateSerial(AnnoPrev, x, 1), False, False, rrcd0.Fields("IdValuta").Value, IdSedeA, 7)
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = 0
                        MyXl.Application.Cells(Rig, Col).Font.Bold = True
                        MyXl.Application.Cells(Rig, Col).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 37
                        End With
                        Col = Col + 1
                        x = x + 1
                        MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileValorizzatoValuta(IdConto, DateSerial(AnnoPrev, x, 1), False, False, rrcd0.Fields("IdValuta").Value, IdSedeA, 7)
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = 0
                        MyXl.Application.Cells(Rig, Col).Font.Bold = True
                        MyXl.Application.Cells(Rig, Col).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 37
                        End With
                        Col = Col + 1
                        x = x + 1
                        MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileValorizzatoValuta(IdConto, DateSerial(AnnoPrev, 11, 1), False, False, rrcd0.Fields("IdValuta").Value, IdSedeA, 7)
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = 0
                        MyXl.Application.Cells(Rig, Col).Font.Bold = True
                        MyXl.Application.Cells(Rig, Col).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 37
                        End With
                        Col = Col + 1
                        x = x + 1
                        MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileValorizzatoValuta(IdConto, DateSerial(AnnoPrev, x, 1), False, False, rrcd0.Fields("IdValuta").Value, IdSedeA, 7)
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Value = 0
                        MyXl.Application.Cells(Rig, Col).Font.Bold = True
                        MyXl.Application.Cells(Rig, Col).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 36
                        End With
                        Col = Col + 1
                        ' Column 34 takes the valued spend with the fourth argument True.
                        MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileValorizzatoValuta(IdConto, DateSerial(AnnoPrev, 1, 1), False, True, rrcd0.Fields("IdValuta").Value, IdSedeA, 7)
                        ' attività della sede previsionali
                        Stringa = "=G" & Rig
                        For i = 8 To 32
                            i = i + 1
                            Stringa = Stringa & "+" & Lettera(i) & Rig
                        Next i
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, 35).Value = Stringa
                        MyXl.Application.Cells(Rig, 35).Font.Bold = True

                        MyXl.Application.Cells(Rig, 35).Select()
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 36
                        End With

                        Stringa = "=H" & Rig
                        For i = 9 To 33
                            i = i + 1
                            Stringa = Stringa & "+" & Lettera(i) & Rig
                        Next i
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, 36).Value = Stringa
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Select()
                        ' Valued rows show contribution type 7, matching the resource passed to
                        ' the spend calls.
                        MyXl.Application.Cells(Rig, Col).Value = CaricaValore("tipocontributo", "TipoContributo", "IdTipoContributo", 7)
                        Col = Col + 1
                        MyXl.Application.Cells(Rig, Col).Select()
                        If IsNt(s) Or s <> IdConto Then
                            MyXl.Application.Cells(Rig, Col).Value = rrcd1.Fields("BudgetApproved").Value
                        End If
                        s = IdConto
                        rrcd0.MoveNext()
                    Loop
                End If

                ' Closes whichever recordset the branch left in rrcd0, either the forecast rows or
                ' the valued groups.
                rrcd0.Close()
                s1 = "select "
                s1 = s1 & " idValuta,"
                s1 = s1 & " idsedeamm"
                s1 = s1 & " from partitadoppia P"
                s1 = s1 & " where"
                ' Selects bookkeeping sites and currencies of this account with no matching triple
                ' in the per-machine table. If the table holds account 12, site 3, currency 2,
                ' entries with site 3 and currency 2 are skipped, while site 3 with currency 5
                ' gives a new row. Triples from the valued loop were never recorded, so they can
                ' come back here.
                s1 = s1 & " idconto=" & IdConto & ""
                s1 = s1 & " and not exists"
                s1 = s1 & "         (select idValuta from tempValute" & NomePc
                s1 = s1 & "         where "
                s1 = s1 & "         idValuta=p.idValuta "
                s1 = s1 & "         and "
                s1 = s1 & "         idconto=p.idconto "
                s1 = s1 & "         and "
                s1 = s1 & "         idsede=p.idsedeamm) "

                s1 = s1 & " group by "
                s1 = s1 & " idValuta,"
                s1 = s1 & " idsedeamm"
                rrcd0.Open(s1, cn, adOpenKeyset, adLockPessimistic)
                ' Runs after either branch. A row is added for each site and currency the branch
                ' did not record.
                Do While Not rrcd0.EOF
                    Rig = Rig + 1
                    Col = 0
                    Col = Col + 1
                    MyXl.Application.Cells(Rig, Col).Select()
                    MyXl.Application.Cells(Rig, Col).Value = rrcd1.Fields("ContoReport").Value
                    Col = Col + 1
                    MyXl.Application.Cells(Rig, Col).Value = rrcd1.Fields("nomeconto").Value
                    Col = 4
                    MyXl.Application.Cells(Rig, Col).Value = CaricaValore("elencosedi", "città", "idsede", F_SedeProgetto(Id_Progetto))
                    Col = Col + 1
                    MyXl.Application.Cells(Rig, Col).Value = CaricaValore("valute", "descrizione", "id", F_ValutaReport(Id_Progetto))
                    MyXl.Application.Cells(Rig, Col).Select()
                    Col = 3
                    ' These rows carry the "Oneri progetto" label. Columns 4 and 5 are again first
                    ' set to project defaults and then replaced by the group's site and currency.
                    MyXl.Application.Cells(Rig, Col).Value = "Oneri progetto " & CaricaValore("tipi_di_conto INNER JOIN  conti ON tipi_di_conto.IDTipoConto = conti.IDTipoConto", "TipoConto", "idconto", IdConto)
                    Col = 4
                    MyXl.Application.Cells(Rig, Col).Value = CaricaValore("elencosedi", "Città", "idsede", rrcd0.Fields("IdSedeAmm").Value)
                    Col = Col + 1
                    MyXl.Application.Cells(Rig, Col).Value = CaricaValore("valute", "descrizione", "id", rrcd0.Fields("IdValuta").Value)
                    Col = Col + 1
                    IdSedeA = rrcd0.Fields("IdSedeAmm").Value
                    IdValuta = rrcd0.Fields("IdValuta").Value
                    MyXl.Application.Cells(Rig, Col).Value = 1 / F_TassoMedioRendiconto(F_ValutaIso(rrcd0.Fields("IdValuta").Value), CDate("01/01/" & AnnoPrev), Id_Progetto)
                    Col = Col + 1
                    ' Forecast cells are 0. The spent cells use the cash function with True as the
                    ' last argument, which no earlier cash call in this procedure passes.
                    MyXl.Application.Cells(Rig, Col).Value = 0
                    MyXl.Application.Cells(Rig, Col).Font.Bold = True
                    MyXl.Application.Cells(Rig, Col).Select()
                    With MyXl.Application.Selection.Interior
                        .ColorIndex = 36
                    End With
                    Col = Col + 1
                    MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(IdConto, DateSerial(AnnoPrev, 1, 1), True, False, False, IdValuta, IdSedeA, True)
                    Col = Col + 1
                    MyXl.Application.Cells(Rig, Col).Value = 0
                    MyXl.Application.Cells(Rig, Col).Font.Bold = True
                    MyXl.Application.Cells(Rig, Col).Select()
                    With MyXl.Application.Selection.Interior
                        .ColorIndex = 37
                    End With
                    Col = Col + 1
                    ' x again steps through the months, placing January's spend in column 10 and
                    ' December's in column 32.
                    x = 1
                    MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(IdConto, DateSerial(AnnoPrev, x, 1), False, False, False, IdValuta, IdSedeA, True)
                    Col = Col + 1
                    MyXl.Application.Cells(Rig, Col).Value = 0
                    MyXl.Application.Cells(Rig, Col).Font.Bold = True
                    MyXl.Application.Cells(Rig, Col).Select()
                    With MyXl.Application.Selection.Interior
                        .ColorIndex = 37
                    End With
                    Col = Col + 1
                    x = x + 1
                    MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(IdConto, DateSerial(AnnoPrev, x, 1), False, False, False, IdValuta, IdSedeA, True)
                    Col = Col + 1
                    MyXl.Application.Cells(Rig, Col).Value = 0
                    MyXl.Application.Cells(Rig, Col).Font.Bold = True
                    MyXl.Application.Cells(Rig, Col).Select()
                    With MyXl.Application.Selection.Interior
                        .ColorIndex = 37
                    End With
                    Col = Col + 1
                    x = x + 1
                    MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(IdConto, DateSerial(AnnoPrev, x, 1), False, False, False, IdValuta, IdSedeA, True)
                    Col = Col + 1
                    MyXl.Application.Cells(Rig, Col).Value = 0
                    MyXl.Application.Cells(Rig, Col).Font.Bold = True
                    MyXl.Application.Cells(Rig, Col).Select()
                    With MyXl.Application.Selection.Interior
                        .ColorIndex = 37
                    End With
                    Col = Col + 1
                    x = x + 1
                    MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(IdConto, DateSerial(AnnoPrev, x, 1), False, False, False, IdValuta, IdSedeA, True)
                    Col = Col + 1
                    MyXl.Application.Cells(Rig, Col).Value = 0
                    MyXl.Application.Cells(Rig, Col).Font.Bold = True
                    MyXl.Application.Cells(Rig, Col).Select()
                    With MyXl.Application.Selection.Interior
                        .ColorIndex = 37
                    End With
                    Col = Col + 1
                    x = x + 1
                    MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(IdConto, DateSerial(AnnoPrev, x, 1), False, False, False, IdValuta, IdSedeA, True)
                    Col = Col + 1
                    MyXl.Application.Cells(Rig, Col).Value = 0
                    MyXl.Application.Cells(Rig, Col).Font.Bold = True
                    MyXl.Application.Cells(Rig, Col).Select()
                    With MyXl.Application.Selection.Interior
                        .ColorIndex = 37
                    End With
                    Col = Col + 1
                    x = x + 1
                    MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(IdConto, DateSerial(AnnoPrev, x, 1), False, False, False, IdValuta, IdSedeA, True)
                    Col = Col + 1
                    MyXl.Application.Cells(Rig, Col).Value = 0
                    MyXl.Application.Cells(Rig, Col).Font.Bold = True
                    MyXl.Application.Cells(Rig, Col).Select()
                    With MyXl.Application.Selection.Interior
                        .ColorIndex = 37
                    End With
                    Col = Col + 1
                    x = x + 1
                    MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(IdConto, DateSerial(AnnoPrev, x, 1), False, False, False, IdValuta, IdSedeA, True)
                    Col = Col + 1
                    MyXl.Application.Cells(Rig, Col).Value = 0
                    MyXl.Application.Cells(Rig, Col).Font.Bold = True
                    MyXl.Application.Cells(Rig, Col).Select()
                    With MyXl.Application.Selection.Interior
                        .ColorIndex = 37
                    End With
                    Col = Col + 1
                    x = x + 1
                    MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(IdConto, DateSerial(AnnoPrev, x, 1), False, False, False, IdValuta, IdSedeA, True)
                    Col = Col + 1
                    MyXl.Application.Cells(Rig, Col).Value = 0
                    MyXl.Application.Cells(Rig, Col).Font.Bold = True
                    MyXl.Application.Cells(Rig, Col).Select()
                    With MyXl.Application.Selection.Interior
                        .ColorIndex = 37
                    End With
                    Col = Col + 1
                    x = x + 1
                    MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(IdConto, DateSerial(AnnoPrev, x, 1), False, False, False, IdValuta, IdSedeA, True)
                    Col = Col + 1
                    MyXl.Application.Cells(Rig, Col).Value = 0
                    MyXl.Application.Cells(Rig, Col).Font.Bold = True
                    MyXl.Application.Cells(Rig, Col).Select()
                    With MyXl.Application.Selection.Interior
                        .ColorIndex = 37
                    End With
                    Col = Col + 1
                    x = x + 1
                    MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(IdConto, DateSerial(AnnoPrev, x, 1), False, False, False, IdValuta, IdSedeA, True)
                    Col = Col + 1
                    MyXl.Application.Cells(Rig, Col).Value = 0
                    MyXl.Application.Cells(Rig, Col).Font.Bold = True
                    MyXl.Application.Cells(Rig, Col).Select()
                    With MyXl.Application.Selection.Interior
                        .ColorIndex = 37
                    End With
                    Col = Col + 1
                    x = x + 1
                    MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(IdConto, DateSerial(AnnoPrev, x, 1), False, False, False, IdValuta, IdSedeA, True)
                    Col = Col + 1
                    MyXl.Application.Cells(Rig, Col).Value = 0
                    MyXl.Application.Cells(Rig, Col).Font.Bold = True
                    MyXl.Application.Cells(Rig, Col).Select()
                    With MyXl.Application.Selection.Interior
                        .ColorIndex = 37
                    End With
                    Col = Col + 1
                    x = x + 1
                    MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(IdConto, DateSerial(AnnoPrev, x, 1), False, False, False, IdValuta, IdSedeA, True)
                    Col = Col + 1
                    MyXl.Application.Cells(Rig, Col).Value = 0
                    MyXl.Application.Cells(Rig, Col).Font.Bold = True
                    MyXl.Application.Cells(Rig, Col).Select()
                    With MyXl.Application.Selection.Interior
                        .ColorIndex = 36
                    End With
                    Col = Col + 1
                    ' attività della sede previsionali
                    MyXl.Application.Cells(Rig, Col).Value = F_SpesoMensileCashValuta(IdConto, DateSerial(AnnoPrev, 1, 1), False, True, False, IdValuta, IdSedeA, True)
                    Stringa = "=G" & Rig
                    For i = 8 To 32
                        i = i + 1
                        Stringa = Stringa & "+" & Lettera(i) & Rig
                    Next i
                    Col = Col + 1
                    MyXl.Application.Cells(Rig, 35).Value = Stringa
                    MyXl.Application.Cells(Rig, 35).Font.Bold = True

                    MyXl.Application.Cells(Rig, 35).Select()
                    With MyXl.Application.Selection.Interior
                        .ColorIndex = 33
                    End With

                    Stringa = "=H" & Rig
                    For i = 9 To 33
                        i = i + 1
                        Stringa = Stringa & "+" & Lettera(i) & Rig
                    Next i
                    Col = Col + 1
                    MyXl.Application.Cells(Rig, 36).Value = Stringa
                    Col = Col + 1
                    ' Contribution type 1, as in the other bookkeeping rows.
                    MyXl.Application.Cells(Rig, Col).Value = CaricaValore("tipocontributo", "TipoContributo", "IdTipoContributo", 1)
                    Col = Col + 1
                    ' The approved budget is written only when no earlier row of this account has
                    ' already shown it.
                    If IsNt(s) Or s <> IdConto Then
                        MyXl.Application.Cells(Rig, Col).Value = rrcd1.Fields("BudgetApproved").Value
                    End If
                    s = IdConto
                    rrcd0.MoveNext()
                Loop
                rrcd0.Close()
                ' After all of the account's rows, both totals are rebuilt on row Rig, the last
                ' row written so far, and its column 35 is recoloured 33. The formulas are the
                ' same as the ones already in that row.
                Stringa = "=G" & Rig
                For i = 8 To 32
                    i = i + 1
                    Stringa = Stringa & "+" & Lettera(i) & Rig
                Next i
                Col = 35
                MyXl.Application.Cells(Rig, 35).Value = Stringa
                MyXl.Application.Cells(Rig, 35).Font.Bold = True

                MyXl.Application.Cells(Rig, 35).Select()
                With MyXl.Application.Selection.Interior
                    .ColorIndex = 33
                End With

                Stringa = "=H" & Rig
                For i = 9 To 33
                    i = i + 1
                    Stringa = Stringa & "+" & Lettera(i) & Rig
                Next i
                Col = Col + 1
                MyXl.Application.Cells(Rig, 36).Value = Stringa
                Col = Col + 1
                Col = Col + 1
                ' Columns 37 and 38 keep what the account's own rows wrote, so nothing is
                ' written into an earlier row.
                s = IdConto
                rrcd1.MoveNext()
            Loop
            Rig = Rig + 1
            Col = 0
        End If
        ' Releases the recordsets before rrcd1 is reused for the two lists below.
        Close_rrcd()
        ' CopyFromRecordset pastes every currency description, in alphabetical order, from row 8
        ' of column 43 downwards, one per row.
        rrcd1.Open("select descrizione from valute order by descrizione", cn, adOpenKeyset, adLockPessimistic)
        Rig = 8
        Col = 43
        Stringa = Lettera(Col)
        Stringa = Stringa & Rig
        MyXl.Application.Range(Stringa).Activate()
        MyXl.Application.Range(Stringa).CopyFromRecordset(rrcd1)
        rrcd1.Close()

        ' Every site city, in alphabetical order, is pasted from row 8 of column 42 downwards,
        ' next to the currency list.
        rrcd1.Open("select Città from elencosedi order by città", cn, adOpenKeyset, adLockPessimistic)
        Rig = 8
        Col = 42
        Stringa = Lettera(Col)
        Stringa = Stringa & Rig
        MyXl.Application.Range(Stringa).Activate()
        MyXl.Application.Range(Stringa).CopyFromRecordset(rrcd1)
        rrcd1.Close()
        Rig = 8
        Close_rrcd()
        ' Leaves the selection on row 6, column 7, at the start of the value columns.
        MyXl.Application.Cells(6, 7).Select()
        Exit Sub

' Resume Next continues with the statement after the one that raised the error. A failing write,
' lookup or query therefore does not stop the export, and the cell or row involved stays as it
' was.
ERR_EsportaPrevSemplProgetto:
        Resume Next

    End Sub
End Module
