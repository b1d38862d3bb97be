' Exports a project's budget to an Excel workbook built from a template and saves it under a name
' derived from the project's short title. The handler first checks the project and that a budget
' exists, then calls PreparaBudgetXls before anything is read from the DateReport and EstraiBudget
' tables, whose names end with NomePc. One row of DateReport drives the whole export. It supplies
' the period end dates written in row 2, the date ranges of twelve spent columns in a UNION query,
' and the title written in B1. The shared recordset rrcd1 stays open from its Open until after B1
' is written, because every later step reads its current row. When V_vellalor is False, the
' forecast is updated and a second sheet is filled before the MEP data is loaded and the file is
' saved.
Imports System.Data.OleDb
Partial Class Avvio_budget
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Click handler for the budget export. Every step works on form-level state: Id_Progetto,
    ''' rrcd1, cn, sql, MyXl and xlSheet.
    ''' </summary>
    Private Sub Button25_Click(sender As Object, e As EventArgs) Handles Button25.Click
        ' When IsNt holds for the project id, the handler returns without any message.
        If IsNt(Id_Progetto) Then
            Exit Sub
        End If
        ' The export runs only for a project that already has a budget. Otherwise the user sees
        ' S_NoBudget and nothing is prepared.
        If VerificaEsistenzaBudget.VerificaBudget(Id_Progetto) = False Then
            MsgBox(S_NoBudget)
            Exit Sub
        End If
        ' ImportoBudget starts at 0 and is passed to PreparaBudgetXls. This method does not read
        ' it again afterwards.
        Dim ImportoBudget As Double = 0


        ' The busy cursor set here is reset to Default on each exit path that follows: the empty
        ' report exit, the errGen handler, and just before the save.
        Me.Cursor = Cursors.AppStarting
        PreparaBudgetXls(ImportoBudget)
        ' Called after the preparation step and before rrcd1 is reopened on the report table.
        Close_rrcd()

        ' From here on, any runtime error shows its description and stops the export. The save
        ' and setting Ripeti are skipped after a failure.
        On Error GoTo errGen
        ' Only the current (first) row of this recordset is used. It supplies DataInizio,
        ' DataFine, Data1 to Data12, idValutareport and Titolobreve.
        rrcd1.Open("select * from DateReport" & NomePc, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' With no report row, the recordset is closed and the handler exits before any workbook is
        ' opened.
        If rrcd1.EOF Then
            rrcd1.Close()
            Me.Cursor = Cursors.Default
            MsgBox(S_NoRcd)
            Exit Sub
        End If
        Dim InizioEsercizio As Date
        Dim DataFineEsercizio As Date
        ' For this one project id, the period starts at F_DataEsercizio and ends on 31 December of
        ' the following year. A start in 2023 gives an end of 31/12/2024. Every other project
        ' takes both dates from the report row. The two dates are used only by Aggiorna_MEP (year
        ' of the start) and CaricaMepTemp.
        If Id_Progetto = 10000001 Then
            InizioEsercizio = F_DataEsercizio()
            DataFineEsercizio = DateSerial(Year(InizioEsercizio) + 1, 12, 31)
        Else

            InizioEsercizio = rrcd1("DataInizio").Value
            DataFineEsercizio = rrcd1("DataFine").Value
        End If

        ' Opens the template from the temp folder. MyXl and xlSheet are used for all later cell
        ' writes.
        GetExcel(NomeFolderTemp + "\ImportaBudget2018.xlsx")


        ' Excel stays visible while row 2 is written. It is hidden after B1 is set and shown again
        ' before saving.
        MyXl.Application.Visible = True

        ' The period dates below are written on the Budget sheet, so it must have the focus first.
        FocusSheet("Budget")
        MyXl.Application.Cells.Select()
        xlSheet.Cells(1, 1).Select()
        Dim DataFineVecchioBudget As Date
        ' DataFineVecchioBudget holds DataFine only for the interim count. It is reused as the end
        ' of each period when the spent columns are built.
        DataFineVecchioBudget = rrcd1("DataFine").Value

        Dim NumInterim As Integer
        ' NumInterim decides how many of Data1 to Data12 go into row 2.
        NumInterim = Seleziona_InterimDef(Id_Progetto, DataFineVecchioBudget)
        ' NumInterim serve per aggiungere le colonne....
        Dim x, y As Integer
        ' Row 2, starting at column 16 (P). Each date is written twice, at column y and at y + 12.
        ' Data1 goes to P2 and AB2.
        x = 2
        y = 16
        MyXl.Application.Cells(x, y).Select()
        ' Data1 is always written, whatever NumInterim is. Its first copy is the raw field value
        ' and its second copy goes through CDate.
        MyXl.Application.Cells(x, y).Value = rrcd1("Data1").Value
        MyXl.Application.Cells(x, y).Select()
        MyXl.Application.Cells(x, y + 12).Value = CDate(rrcd1("Data1").Value)

        ' Each block adds one column only when NumInterim exceeds the previous block's count, so
        ' the dates fill adjacent columns. With NumInterim = 3, Data1 to Data3 land in P2:R2 and
        ' AB2:AD2. A value of 0 or 1 writes only Data1.
        If NumInterim > 1 Then
            y = y + 1
            MyXl.Application.Cells(x, y).Select()
            MyXl.Application.Cells(x, y).Value = CDate(rrcd1("Data2").Value)
            MyXl.Application.Cells(x, y).Select()
            MyXl.Application.Cells(x, y + 12).Value = CDate(rrcd1("Data2").Value)
        End If

        If NumInterim > 2 Then
            y = y + 1
            MyXl.Application.Cells(x, y).Select()
            MyXl.Application.Cells(x, y).Value = CDate(rrcd1("Data3").Value)
            MyXl.Application.Cells(x, y).Select()
            MyXl.Application.Cells(x, y + 12).Value = CDate(rrcd1("Data3").Value)
        End If
        If NumInterim > 3 Then
            y = y + 1
            MyXl.Application.Cells(x, y).Select()
            MyXl.Application.Cells(x, y).Value = CDate(rrcd1("Data4").Value)
            MyXl.Application.Cells(x, y).Select()
            MyXl.Application.Cells(x, y + 12).Value = CDate(rrcd1("Data4").Value)
        End If


        If NumInterim > 4 Then
            y = y + 1
            MyXl.Application.Cells(x, y).Select()
            MyXl.Application.Cells(x, y).Value = CDate(rrcd1("Data5").Value)
            MyXl.Application.Cells(x, y).Select()
            MyXl.Application.Cells(x, y + 12).Value = CDate(rrcd1("Data5").Value)
        End If
        If NumInterim > 5 Then
            y = y + 1
            MyXl.Application.Cells(x, y).Select()
            MyXl.Application.Cells(x, y).Value = CDate(rrcd1("Data6").Value)
            MyXl.Application.Cells(x, y).Select()
            MyXl.Application.Cells(x, y + 12).Value = CDate(rrcd1("Data6").Value)
        End If
        If NumInterim > 6 Then
            y = y + 1
            MyXl.Application.Cells(x, y).Select()
            MyXl.Application.Cells(x, y).Value = CDate(rrcd1("Data7").Value)
            MyXl.Application.Cells(x, y).Select()
            MyXl.Application.Cells(x, y + 12).Value = CDate(rrcd1("Data7").Value)
        End If
        If NumInterim > 7 Then
            y = y + 1
            MyXl.Application.Cells(x, y).Select()
            MyXl.Application.Cells(x, y).Value = CDate(rrcd1("Data8").Value)
            MyXl.Application.Cells(x, y).Select()
            MyXl.Application.Cells(x, y + 12).Value = CDate(rrcd1("Data8").Value)
        End If
        If NumInterim > 8 Then
            y = y + 1
            MyXl.Application.Cells(x, y).Select()
            MyXl.Application.Cells(x, y).Value = CDate(rrcd1("Data9").Value)
            MyXl.Application.Cells(x, y).Select()
            MyXl.Application.Cells(x, y + 12).Value = CDate(rrcd1("Data9").Value)
        End If
        If NumInterim > 9 Then
            y = y + 1
            MyXl.Application.Cells(x, y).Select()
            MyXl.Application.Cells(x, y).Value = CDate(rrcd1("Data10").Value)
            MyXl.Application.Cells(x, y).Select()
            MyXl.Application.Cells(x, y + 12).Value = CDate(rrcd1("Data10").Value)
        End If
        If NumInterim > 10 Then
            y = y + 1
            MyXl.Application.Cells(x, y).Select()
            MyXl.Application.Cells(x, y).Value = CDate(rrcd1("Data11").Value)
            MyXl.Application.Cells(x, y).Select()
            MyXl.Application.Cells(x, y + 12).Value = CDate(rrcd1("Data11").Value)
        End If
        ' With NumInterim of 12 or more, all twelve dates fill P2:AA2 and AB2:AM2.
        If NumInterim > 11 Then
            y = y + 1
            MyXl.Application.Cells(x, y).Select()
            MyXl.Application.Cells(x, y).Value = CDate(rrcd1("Data12").Value)
            MyXl.Application.Cells(x, y).Select()
            MyXl.Application.Cells(x, y + 12).Value = CDate(rrcd1("Data12").Value)
        End If
        Dim sqlLocale As String
        sqlLocale = ""


        x = 2

        rrD = 0
        On Error GoTo errGen
        Dim s As Integer
        s = 0
        y = 0
        x = x + 1
        Dim DataBil As Date
        Dim id_validita_bil As Double
        Dim DB_Spesa As String = "EstraiBudget" & NomePc
        ' The currency id from the report row selects a description in the valute table. Single
        ' quotes are doubled so the name can sit inside the SQL literals below: a'b becomes a''b.
        id_validita_bil = rrcd1("idValutareport").Value
        ' Start of the first spent period. DateSerial rebuilds DataInizio from year, month and
        ' day, which drops any time part.
        DataBil = DateSerial(Year(rrcd1("DataInizio").Value), Month(rrcd1("DataInizio").Value), Day(rrcd1("DataInizio").Value))

        Dim Curr As String = Replace(CaricaValore("valute", "descrizione", "id", id_validita_bil), "'", "''")
        sql = "Select "
        ' NumTitoli sets how many heading levels get a UNION branch: the first always, the second
        ' when it is above 1, the third when it is above 2.
        Dim NumTitoli As Integer = F_ContaTitoli(Id_Progetto)
        ' The first SELECT returns the detail lines. It has 27 named columns plus 12 spent
        ' columns, 39 in all. Each UNION branch below must keep that count and order, and its
        ' values land under the names given here.
        sql = "Select"
        sql = sql + vbCrLf + " Category +'.' as BudgetItem"
        sql = sql + vbCrLf + ", Number"
        sql = sql + vbCrLf + ", ContoReport"
        sql = sql + vbCrLf + ", nomeconto"
        sql = sql + vbCrLf + ", PdC"
        sql = sql + vbCrLf + ", UnMisura"
        sql = sql + vbCrLf + ", Quant"
        sql = sql + vbCrLf + ", Price "
        sql = sql + vbCrLf + ", '" & Curr & "' as Curr"
        sql = sql + vbCrLf + ", FirstBudgetApproved "
        sql = sql + vbCrLf + ", Revision1 "
        sql = sql + vbCrLf + ", Revision2 "
        sql = sql + vbCrLf + ", Revision3 "
        sql = sql + vbCrLf + ", Revision4 "
        sql = sql + vbCrLf + ", Revision5 "
        sql = sql + vbCrLf + ", Budget1 "
        sql = sql + vbCrLf + ", Budget2 "
        sql = sql + vbCrLf + ", Budget3 "
        sql = sql + vbCrLf + ", Budget4 "
        sql = sql + vbCrLf + ", Budget5 "
        sql = sql + vbCrLf + ", Budget6 "
        sql = sql + vbCrLf + ", Budget7 "
        sql = sql + vbCrLf + ", Budget8 "
        sql = sql + vbCrLf + ", Budget9 "
        sql = sql + vbCrLf + ", Budget10 "
        sql = sql + vbCrLf + ", Budget11 "
        sql = sql + vbCrLf + ", Budget12 "
        ' The twelve spent columns cover consecutive periods. The first runs from DataInizio to
        ' Data1, and each later one from the day after the previous date to the next date. All
        ' twelve Data fields are read here, whatever NumInterim is.
        DataFineVecchioBudget = rrcd1("Data1").Value
        sql = sql + vbCrLf + ", " + F_StringaSpeso(DB_Spesa, DataBil, DataFineVecchioBudget)
        ' Adding 1 to the day lets DateSerial roll over the month end: a Data1 of 31 March gives a
        ' start of 1 April.
        DataBil = DateSerial(Year(rrcd1("Data1").Value), Month(rrcd1("Data1").Value), Day(rrcd1("Data1").Value) + 1)
        DataFineVecchioBudget = rrcd1("Data2").Value
        sql = sql + vbCrLf + ", " + F_StringaSpeso(DB_Spesa, DataBil, DataFineVecchioBudget)

        DataBil = DateSerial(Year(rrcd1("Data2").Value), Month(rrcd1("Data2").Value), Day(rrcd1("Data2").Value) + 1)
        DataFineVecchioBudget = rrcd1("Data3").Value
        sql = sql + vbCrLf + ", " + F_StringaSpeso(DB_Spesa, DataBil, DataFineVecchioBudget)

        DataBil = DateSerial(Year(rrcd1("Data3").Value), Month(rrcd1("Data3").Value), Day(rrcd1("Data3").Value) + 1)
        DataFineVecchioBudget = rrcd1("Data4").Value
        sql = sql + vbCrLf + ", " + F_StringaSpeso(DB_Spesa, DataBil, DataFineVecchioBudget)

        DataBil = DateSerial(Year(rrcd1("Data4").Value), Month(rrcd1("Data4").Value), Day(rrcd1("Data4").Value) + 1)
        DataFineVecchioBudget = rrcd1("Data5").Value
        sql = sql + vbCrLf + ", " + F_StringaSpeso(DB_Spesa, DataBil, DataFineVecchioBudget)

        DataBil = DateSerial(Year(rrcd1("Data5").Value), Month(rrcd1("Data5").Value), Day(rrcd1("Data5").Value) + 1)
        DataFineVecchioBudget = rrcd1("Data6").Value
        sql = sql + vbCrLf + ", " + F_StringaSpeso(DB_Spesa, DataBil, DataFineVecchioBudget)

        DataBil = DateSerial(Year(rrcd1("Data6").Value), Month(rrcd1("Data6").Value), Day(rrcd1("Data6").Value) + 1)
        DataFineVecchioBudget = rrcd1("Data7").Value
        sql = sql + vbCrLf + ", " + F_StringaSpeso(DB_Spesa, DataBil, DataFineVecchioBudget)

        DataBil = DateSerial(Year(rrcd1("Data7").Value), Month(rrcd1("Data7").Value), Day(rrcd1("Data7").Value) + 1)
        DataFineVecchioBudget = rrcd1("Data8").Value
        sql = sql + vbCrLf + ", " + F_StringaSpeso(DB_Spesa, DataBil, DataFineVecchioBudget)

        DataBil = DateSerial(Year(rrcd1("Data8").Value), Month(rrcd1("Data8").Value), Day(rrcd1("Data8").Value) + 1)
        DataFineVecchioBudget = rrcd1("Data9").Value
        sql = sql + vbCrLf + ", " + F_StringaSpeso(DB_Spesa, DataBil, DataFineVecchioBudget)

        DataBil = DateSerial(Year(rrcd1("Data9").Value), Month(rrcd1("Data9").Value), Day(rrcd1("Data9").Value) + 1)
        DataFineVecchioBudget = rrcd1("Data10").Value
        sql = sql + vbCrLf + ", " + F_StringaSpeso(DB_Spesa, DataBil, DataFineVecchioBudget)

        DataBil = DateSerial(Year(rrcd1("Data10").Value), Month(rrcd1("Data10").Value), Day(rrcd1("Data10").Value) + 1)
        DataFineVecchioBudget = rrcd1("Data11").Value
        sql = sql + vbCrLf + ", " + F_StringaSpeso(DB_Spesa, DataBil, DataFineVecchioBudget)

        DataBil = DateSerial(Year(rrcd1("Data11").Value), Month(rrcd1("Data11").Value), Day(rrcd1("Data11").Value) + 1)
        DataFineVecchioBudget = rrcd1("Data12").Value
        sql = sql + vbCrLf + ", " + F_StringaSpeso(DB_Spesa, DataBil, DataFineVecchioBudget)


        sql = sql + vbCrLf + " FROM EstraiBudget" & NomePc

        ' UNION adds one heading row per distinct T1 and Dt1 pair. T1 fills the BudgetItem and
        ' ContoReport columns, and Dt1 gives the name. UNION also removes duplicate rows across
        ' the branches.
        sql = sql + vbCrLf + " UNION Select "
        sql = sql + vbCrLf + " T1"
        sql = sql + vbCrLf + ", '' as Number"
        sql = sql + vbCrLf + ", T1 as ContoReport"
        sql = sql + vbCrLf + ", Dt1 as nomeconto"
        sql = sql + vbCrLf + ", '' as PdC"
        sql = sql + vbCrLf + ", '' as UnMisura"
        sql = sql + vbCrLf + ", 0 as Quant"
        sql = sql + vbCrLf + ", 0 as Price "
        sql = sql + vbCrLf + ", '" & Curr & "' as Curr"

        sql = sql + vbCrLf + ", 0 as FirstBudgetApproved "
        sql = sql + vbCrLf + ", 0 as Revision1 "
        sql = sql + vbCrLf + ", 0 as Revision2 "
        sql = sql + vbCrLf + ", 0 as Revision3 "
        sql = sql + vbCrLf + ", 0 as Revision4 "
        sql = sql + vbCrLf + ", 0 as Revision5 "
        sql = sql + vbCrLf + ", 0 as Budget1 "
        sql = sql + vbCrLf + ", 0 as Budget2 "
        sql = sql + vbCrLf + ", 0 as Budget3 "
        sql = sql + vbCrLf + ", 0 as Budget4 "
        sql = sql + vbCrLf + ", 0 as Budget5 "
        sql = sql + vbCrLf + ", 0 as Budget6 "
        sql = sql + vbCrLf + ", 0 as Budget7 "
        sql = sql + vbCrLf + ", 0 as Budget8 "
        sql = sql + vbCrLf + ", 0 as Budget9 "
        sql = sql + vbCrLf + ", 0 as Budget10 "
        sql = sql + vbCrLf + ", 0 as Budget11 "
        sql = sql + vbCrLf + ", 0 as Budget12 "
        ' Twelve zeros take the place of the twelve spent columns of the first SELECT.
        sql = sql + vbCrLf + ", 0 "
        sql = sql + vbCrLf + ", 0 "
        sql = sql + vbCrLf + ", 0 "
        sql = sql + vbCrLf + ", 0 "
        sql = sql + vbCrLf + ", 0 "
        sql = sql + vbCrLf + ", 0 "
        sql = sql + vbCrLf + ", 0 "
        sql = sql + vbCrLf + ", 0 "
        sql = sql + vbCrLf + ", 0 "
        sql = sql + vbCrLf + ", 0 "
        sql = sql + vbCrLf + ", 0 "
        sql = sql + vbCrLf + ", 0 "
        sql = sql + vbCrLf + " FROM EstraiBudget" & NomePc
        sql = sql + vbCrLf + " GROUP BY"
        sql = sql + vbCrLf + " T1, Dt1"

        ' Second-level headings join T1 and T2 with a dot, so T1 "A" and T2 "3" give "A.3". HAVING
        ' drops groups whose joined code is NULL.
        If NumTitoli > 1 Then
            sql = sql + vbCrLf + " UNION Select "
            sql = sql + vbCrLf + " T1+'.'+T2 as T1"
            sql = sql + vbCrLf + ", '' as Number"
            sql = sql + vbCrLf + ", T1+'.'+T2 as ContoReport"
            sql = sql + vbCrLf + ", Dt2 as nomeconto"
            sql = sql + vbCrLf + ", '' as PdC"
            sql = sql + vbCrLf + ", '' as UnMisura"
            sql = sql + vbCrLf + ", 0 as Quant"
            sql = sql + vbCrLf + ", 0 as Price "
            sql = sql + vbCrLf + ", '" & Curr & "' as Curr"
            sql = sql + vbCrLf + ", 0 as FirstBudgetApproved "
            sql = sql + vbCrLf + ", 0 as Revision1 "
            sql = sql + vbCrLf + ", 0 as Revision2 "
            sql = sql + vbCrLf + ", 0 as Revision3 "
            sql = sql + vbCrLf + ", 0 as Revision4 "
            sql = sql + vbCrLf + ", 0 as Revision5 "
            sql = sql + vbCrLf + ", 0 as Budget1 "
            sql = sql + vbCrLf + ", 0 as Budget2 "
            sql = sql + vbCrLf + ", 0 as Budget3 "
            sql = sql + vbCrLf + ", 0 as Budget4 "
            sql = sql + vbCrLf + ", 0 as Budget5 "
            sql = sql + vbCrLf + ", 0 as Budget6 "
            sql = sql + vbCrLf + ", 0 as Budget7 "
            sql = sql + vbCrLf + ", 0 as Budget8 "
            sql = sql + vbCrLf + ", 0 as Budget9 "
            sql = sql + vbCrLf + ", 0 as Budget10 "
            sql = sql + vbCrLf + ", 0 as Budget11 "
            sql = sql + vbCrLf + ", 0 as Budget12 "

            sql = sql + vbCrLf + ", 0 "
            sql = sql + vbCrLf + ", 0 "
            sql = sql + vbCrLf + ", 0 "
            sql = sql + vbCrLf + ", 0 "
            sql = sql + vbCrLf + ", 0 "
            sql = sql + vbCrLf + ", 0 "
            sql = sql + vbCrLf + ", 0 "
            sql = sql + vbCrLf + ", 0 "
            sql = sql + vbCrLf + ", 0 "
            sql = sql + vbCrLf + ", 0 "
            sql = sql + vbCrLf + ", 0 "
            sql = sql + vbCrLf + ", 0 "
            sql = sql + vbCrLf + " FROM EstraiBudget" & NomePc

            sql = sql + vbCrLf + " GROUP BY"
            sql = sql + vbCrLf + " T1+'.'+T2"
            sql = sql + vbCrLf + ", Dt2"


            sql = sql + vbCrLf + " HAVING (NOT (T1 + '.' + T2 IS NULL))"
        End If
        ' Third-level headings work the same way with three parts, such as "A.3.2". Groups with a
        ' NULL code are dropped.
        If NumTitoli > 2 Then
            sql = sql + vbCrLf + " UNION Select "
            sql = sql + vbCrLf + " T1+'.'+T2+'.'+T3 as T1"
            sql = sql + vbCrLf + ", '' as Number"
            sql = sql + vbCrLf + ", T1+'.'+T2+'.'+T3 as ContoReport"
            sql = sql + vbCrLf + ", Dt3 as nomeconto"
            sql = sql + vbCrLf + ", '' as PdC"
            sql = sql + vbCrLf + ", '' as UnMisura"
            sql = sql + vbCrLf + ", 0 as Quant"
            sql = sql + vbCrLf + ", 0 as Price "
            sql = sql + vbCrLf + ", '" & Curr & "' as Curr"
            sql = sql + vbCrLf + ", 0 as FirstBudgetApproved "
            sql = sql + vbCrLf + ", 0 as Revision1 "
            sql = sql + vbCrLf + ", 0 as Revision2 "
            sql = sql + vbCrLf + ", 0 as Revision3 "
            sql = sql + vbCrLf + ", 0 as Revision4 "
            sql = sql + vbCrLf + ", 0 as Revision5 "
            sql = sql + vbCrLf + ", 0 as Budget1 "
            sql = sql + vbCrLf + ", 0 as Budget2 "
            sql = sql + vbCrLf + ", 0 as Budget3 "
            sql = sql + vbCrLf + ", 0 as Budget4 "
            sql = sql + vbCrLf + ", 0 as Budget5 "
            sql = sql + vbCrLf + ", 0 as Budget6 "
            sql = sql + vbCrLf + ", 0 as Budget7 "
            sql = sql + vbCrLf + ", 0 as Budget8 "
            sql = sql + vbCrLf + ", 0 as Budget9 "
            sql = sql + vbCrLf + ", 0 as Budget10 "
            sql = sql + vbCrLf + ", 0 as Budget11 "
            sql = sql + vbCrLf + ", 0 as Budget12 "
            sql = sql + vbCrLf + ", 0 "
            sql = sql + vbCrLf + ", 0 "
            sql = sql + vbCrLf + ", 0 "
            sql = sql + vbCrLf + ", 0 "
            sql = sql + vbCrLf + ", 0 "
            sql = sql + vbCrLf + ", 0 "
            sql = sql + vbCrLf + ", 0 "
            sql = sql + vbCrLf + ", 0 "
            sql = sql + vbCrLf + ", 0 "
            sql = sql + vbCrLf + ", 0 "
            sql = sql + vbCrLf + ", 0 "
            sql = sql + vbCrLf + ", 0 "

            sql = sql + vbCrLf + " FROM EstraiBudget" & NomePc
            sql = sql + vbCrLf + " GROUP BY"
            sql = sql + vbCrLf + " T1+'.'+T2+'.'+T3"
            sql = sql + vbCrLf + ", Dt3"

            sql = sql + vbCrLf + " HAVING (NOT (T1+'.'+T2+'.'+T3 IS NULL))"
        End If
        ' This ORDER BY applies to the whole UNION result. BudgetItem is the name set by the first
        ' SELECT.
        sql = sql + vbCrLf + " ORDER BY"
        sql = sql + vbCrLf + " BudgetItem"
        sql = sql + vbCrLf + ",ContoReport"
        ' Writes the combined result starting at A3 of the Budget sheet, which is still the
        ' focused sheet.
        ExportRsetInXls("A3", sql)
        y = 2
        x = 1
        ' B1 receives the project's short title from the report row. This is the last read of
        ' rrcd1, so the recordset is closed just after it.
        MyXl.Application.Cells(x, y).Value = rrcd1("Titolobreve").Value
        MyXl.Application.Visible = False
        y = 0
        rrcd1.Close()
        Dim AggiornaDirettoSuUser As Boolean = False

        ' The last argument of Aggiorna_MEP is True only when the year of DataMaxProgetto is the
        ' current year. The update uses the year in which the period starts.
        If V_vellalor = False Then
            If Year(DataMaxProgetto()) = Year(Today) Then
                Aggiorna_MEP(Year(InizioEsercizio), Id_Progetto, AggiornaDirettoSuUser, True)
            Else
                Aggiorna_MEP(Year(InizioEsercizio), Id_Progetto, AggiornaDirettoSuUser, False)

            End If

        End If
        ' The donor sheet is filled only when V_vellalor is False, the same condition as the
        ' forecast update.
        If V_vellalor = False Then

            ' The second sheet lists each account of the project with its quantity, price and
            ' budget. The budget is FirstBudget plus Revisions.
            FocusSheet("BudgetAICS")
            sql = " SELECT        "
            sql = sql + vbCrLf + " contiTitoli.BudgetItem"
            sql = sql + vbCrLf + " , C.ContoReport"
            sql = sql + vbCrLf + " , C.NomeConto"

            sql = sql + vbCrLf + " , ContiRes.CDiretto"

            sql = sql + vbCrLf + " , C.Quant"
            sql = sql + vbCrLf + " , C.Price"
            sql = sql + vbCrLf + " , C.FirstBudget + C.Revisions AS Budget"
            ' Adds the columns Res1 to Res20 from ContiRes. The counter s is reused for this.
            For s = 1 To 20
                sql = sql + vbCrLf + " , ContiRes.Res" & s
            Next
            sql = sql + vbCrLf + " , ContiRes.OtherRes"

            sql = sql + vbCrLf + " FROM            conti C "
            ' The inner join drops accounts whose IdTitolo has no row in contiTitoli. The left
            ' join keeps accounts with no ContiRes row, and their CDiretto and Res columns come
            ' back NULL.
            sql = sql + vbCrLf + " INNER JOIN contiTitoli ON C.IdTitolo = contiTitoli.IdTitolo "
            sql = sql + vbCrLf + " LEFT JOIN ContiRes ON C.IdConto = ContiRes.IdConto"
            sql = sql + vbCrLf + " Where c.IdProgetto=" & Id_Progetto

            sql = sql + vbCrLf + " ORDER BY"
            sql = sql + vbCrLf + " contiTitoli.BudgetItem"
            sql = sql + vbCrLf + " , C.ContoReport"


            ' Writes this result from A3 of BudgetAICS, the same starting cell as the Budget
            ' sheet.
            ExportRsetInXls("A3", sql)

        End If
        ' Runs whether or not V_vellalor is False. It uses the period chosen at the start, so for
        ' the special project the end is 31 December of the year after the start.
        CaricaMepTemp(Id_Progetto, 0, InizioEsercizio, DataFineEsercizio)
        ' Colons are not allowed in Windows file names, so they become hyphens. A short title X:Y
        ' gives "Agg_Budget_X-Y".
        NomeFile = "Agg_Budget_" + F_TitoloBreve(Id_Progetto)
        NomeFile = Replace(NomeFile, ":", "-")
        MyXl.Application.Visible = True
        Me.Cursor = Cursors.Default
        ' Excel is made visible and the cursor restored before this call, so the save happens with
        ' the workbook in view.
        SalvaXls(NomeFile)

        ' This line is reached only when no error was handled by errGen.
        Ripeti = True
        Exit Sub
' Shows the error and stops the export.
errGen:
        Me.Cursor = Cursors.Default
        MsgBox(Err.Description)
        ' rrcd1 can already be closed here, either because the error happened before or during
        ' Open or because it came after the close that follows B1. The state check avoids closing
        ' it twice.
        If rrcd1.State <> ADODB.ObjectStateEnum.adStateClosed Then rrcd1.Close()
        Exit Sub

    End Sub
End Class
