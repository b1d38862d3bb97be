' Builds an Excel payment-authorisation workbook from database queries for a chosen issue date,
' currency and exchange rate, then saves it under a name made from that date. On load the form
' translates its labels, takes a default currency id and fills the currency list. The currency
' handlers write a rate into Tasso whenever DataEmissione holds a valid date. The OK handler fills
' the "Mep" sheet with one row per forecast record from PrevisionaleAnno and then
' PrevisionaleDebiti. It then fills the "PaymentAuthorization" sheet with balance rows, a
' carried-over amount, header cells and the issue month's forecast rows. Every query reuses the
' shared recordset rrcd1, so each Open must be matched by a Close before the next query runs.
Option Strict Off
Option Explicit On
Imports ADODB
Imports Excel = Microsoft.Office.Interop.Excel
Imports VB = Microsoft.VisualBasic
Friend Class PaymentAut
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Currency id chosen by the user. Load sets it from F_ValutaMain and a committed combo
    ''' selection replaces it. The OK handler exits at once when IsNt returns True for it.
    ''' </summary>
    Dim C_Valuta As Double
    ''' <summary>
    ''' Output name built just before saving: "PaymentAut" followed by the date text, with every "/"
    ''' turned into "_" so the name holds no path separators.
    ''' </summary>
    Dim NomeFile As String
    ''' <summary>
    ''' Working copy of the date text handed to FormatData together with valida. When valida comes
    ''' back True, this variable is copied into DataEmissione, so whatever FormatData leaves in it
    ''' becomes the shown date.
    ''' </summary>
    Dim Valore_Data As String
    ''' <summary>
    ''' Flag read right after FormatData. False keeps the focus in the date box with its text
    ''' selected, and True accepts Valore_Data.
    ''' </summary>
    Dim valida As Boolean
    ''' <summary>
    ''' OK handler. It checks the inputs, opens the template, and fills two sheets in a fixed order:
    ''' both forecast blocks on "Mep", then the balances, the carried-over row, the header and the
    ''' monthly rows on "PaymentAuthorization". After that it saves. Row and column positions are
    ''' fixed numbers that must match the template.
    ''' </summary>
    Private Sub Command21_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command21.Click
        'OK button

        If IsNt(C_Valuta) = True Then
            Exit Sub
        End If


        ' An empty date or rate ends the handler before Excel is opened. Nearly every later step
        ' calls Year or Month on the date text or CDbl on the rate.
        If IsNt(DataEmissione.Text) = True Then
            Exit Sub
        End If
        If IsNt(Tasso.Text) = True Then
            Exit Sub
        End If
        ' Must stay before the first Year(DataEmissione.Text). Text that is not a date would make
        ' every date function below fail.
        If Not IsDate(DataEmissione.Text) Then
            Exit Sub
        End If
        ' From here on any runtime error shows its message, and Resume Next continues with the
        ' statement after the one that failed. A failed cell write or query therefore does not
        ' stop the report; the remaining steps still run.
        On Error GoTo Err_Renamed
        Dim I, J, K As Integer
        Dim CE As String
        Dim Saldo As Double
        Dim DataDa, DataA As Date
        Dim Itmp As Integer

        ' The template path is NomeFolderTemp plus "\PaymentAuthorization.xlsx". Excel is made
        ' visible, and the "Mep" sheet gets focus so the first two loops write into it.
        GetExcel(CStr(NomeFolderTemp & "\" & "PaymentAuthorization" & ".xlsx"))
        MyXl.Application.Visible = True
        FocusSheet("Mep")

        ' Selecting every cell makes the Font settings below apply to the whole sheet, not just to
        ' one range.
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()


        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With


        ' Repeats the reset and adds Size 8, so every cell on the sheet ends up as 8-point Times
        ' New Roman.
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With

        I = 2
        J = 1

        J = 2
        'copio previsionale dallo stato anno
        sql = "select"
        sql = sql & vbCrLf & "  PrevisionaleAnno.IdProposta,"
        sql = sql & vbCrLf & "  PrevisionaleAnno.DescrizioneAttività, "
        sql = sql & vbCrLf & "  PrevisionaleAnno.IdValuta, "
        sql = sql & vbCrLf & "  PrevisionaleAnno.Mese1,"
        sql = sql & vbCrLf & "  PrevisionaleAnno.Mese2, "
        sql = sql & vbCrLf & "  PrevisionaleAnno.Mese3, "
        sql = sql & vbCrLf & "  PrevisionaleAnno.Mese4, "
        sql = sql & vbCrLf & "  PrevisionaleAnno.Mese5, "
        sql = sql & vbCrLf & "  PrevisionaleAnno.Mese6,"
        sql = sql & vbCrLf & "  PrevisionaleAnno.Mese7, "
        sql = sql & vbCrLf & "  PrevisionaleAnno.Mese8, "
        sql = sql & vbCrLf & "  PrevisionaleAnno.Mese9, "
        sql = sql & vbCrLf & "  PrevisionaleAnno.Mese10, "
        sql = sql & vbCrLf & "  PrevisionaleAnno.Mese11,"
        sql = sql & vbCrLf & "  PrevisionaleAnno.Mese12, "
        sql = sql & vbCrLf & "  PrevisionaleAnno.idsedecompetenza, "
        sql = sql & vbCrLf & "  PrevisionaleAnno.IdConto, "
        sql = sql & vbCrLf & "  gruppicoge.BudgetItem, "
        sql = sql & vbCrLf & "  gruppicoge.Dettagli,"
        sql = sql & vbCrLf & "  conti.contoreport,"
        sql = sql & vbCrLf & "  conti.nomeconto,"
        sql = sql & vbCrLf & "  PrevisionaleAnno.Anno"
        sql = sql & vbCrLf & "  From PrevisionaleAnno "
        sql = sql & vbCrLf & "  INNER JOIN  conti ON  PrevisionaleAnno.IdConto =  conti.IdConto"
        sql = sql & vbCrLf & "  Inner Join  gruppicoge ON  conti.IdGruppoCoge =   gruppicoge.IDGruppo"
        sql = sql & vbCrLf & "  where"
        sql = sql & vbCrLf & "  PrevisionaleAnno.Anno=" & Year(DataEmissione.Text)
        sql = sql & vbCrLf & "  and"
        sql = sql & vbCrLf & "  PrevisionaleAnno.idsedecompetenza=" & Id_SedeGlobale
        sql = sql & vbCrLf & "  and "
        sql = sql & vbCrLf & "  PrevisionaleAnno.IdRisorsa= 1"
        sql = sql & vbCrLf & " Order by"
        sql = sql & vbCrLf & "  PrevisionaleAnno.IdProposta,"
        sql = sql & vbCrLf & "  PrevisionaleAnno.DescrizioneAttività, "
        sql = sql & vbCrLf & "  gruppicoge.BudgetItem, "
        sql = sql & vbCrLf & "  conti.contoreport"
        On Error GoTo Err_Renamed
        ' The loop condition tests State before EOF. If Open failed and the error handler resumed,
        ' the recordset is still closed and the loop is skipped instead of reading it.
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


        CE = ""

        ' J is raised at the top of each pass, so the first record lands in row 3 and rows 1 and 2
        ' are left as the template has them.
        J = 2
        rrD = 0
        ' Column layout for each record: 1 project title, 2 budget item, 3 report account, 4
        ' account name, 5 blank, 6 currency description, 7 budget, 8 amount over the proposal's
        ' dates, 9 twelve-month total, 10 whole-year amount, 11 blank. Month n then fills columns
        ' 10+2n (forecast) and 11+2n (spent), so January uses 12 and 13 and December uses 34 and
        ' 35.
        Do While rrcd1.State <> ADODB.ObjectStateEnum.adStateClosed AndAlso rrcd1.EOF = False
            K = 0
            I = 0
            J = J + 1
            'IDPROGETTO
            I = I + 1
            ' Column 1 holds what CaricaValore returns from progetti.Titolobreve for the record's
            ' proposal id.
            MyXl.Application.Cells(J, I).Value = CaricaValore("progetti", "Titolobreve", "id", rrcd1.Fields("idproposta").Value)

            'budget item
            I = I + 1
            MyXl.Application.Cells(J, I).Value = rrcd1.Fields("BudgetItem").Value
            I = I + 1
            MyXl.Application.Cells(J, I).Value = rrcd1.Fields("ContoReport").Value
            I = I + 1
            MyXl.Application.Cells(J, I).Value = rrcd1.Fields("nomeconto").Value
            ' Column 5 is skipped on purpose. The currency description goes to column 6.
            I = I + 1
            I = I + 1
            MyXl.Application.Cells(J, I).Value = CaricaValore("valute", "descrizione", "id", rrcd1.Fields("IdValuta").Value)
            'valuta conto
            I = I + 1
            ' Column 7 gets F_BudgetConto for the account and proposal, with the year taken from
            ' the issue date.
            MyXl.Application.Cells(J, I).Value = F_BudgetConto(rrcd1.Fields("idconto").Value, rrcd1.Fields("idproposta").Value, CInt(Year(DataEmissione.Text)))
            'formazioni
            I = I + 1
            ' The range for column 8 runs from F_DateStart to F_DateProroga of the proposal, not
            ' over the calendar year.
            DataDa = F_DateStart(rrcd1.Fields("idproposta").Value)
            DataA = F_DateProroga(rrcd1.Fields("idproposta").Value)
            MyXl.Application.Cells(J, I).Select()
            MyXl.Application.Cells(J, I).Value = F_SpesoInterimDatTrans(rrcd1.Fields("idconto").Value, DataDa, DataA, rrcd1.Fields("idproposta").Value)
            'sommatoria dei mesi previsti
            I = I + 1
            MyXl.Application.Cells(J, I).Select()
            ' Column 9 sums the twelve month fields of the record, so it should equal the sum of
            ' the twelve forecast columns written further right.
            MyXl.Application.Cells(J, I).Value = rrcd1.Fields("mese1").Value + rrcd1.Fields("mese2").Value + rrcd1.Fields("mese3").Value + rrcd1.Fields("mese4").Value + rrcd1.Fields("Mese5").Value + rrcd1.Fields("Mese6").Value + rrcd1.Fields("Mese7").Value + rrcd1.Fields("Mese8").Value + rrcd1.Fields("Mese9").Value + rrcd1.Fields("Mese10").Value + rrcd1.Fields("Mese11").Value + rrcd1.Fields("Mese12").Value
            'spesi yier
            I = I + 1
            ' Column 10 covers the full calendar year of the issue date, from 1 January to 31
            ' December.
            DataDa = DateSerial(Year(DataEmissione.Text), 1, 1)
            DataA = DateSerial(Year(DataDa), 12, 31)
            MyXl.Application.Cells(J, I).Value = F_SpesoInterimDatTrans(rrcd1.Fields("idconto").Value, DataDa, DataA, rrcd1.Fields("idproposta").Value)

            ' Column 11 stays empty. The month pairs start at column 12.
            I = I + 1        ' saldo spesi gennaio
            I = I + 1
            MyXl.Application.Cells(J, I).Value = rrcd1.Fields("mese1").Value
            I = I + 1
            DataDa = DateSerial(Year(DataEmissione.Text), 1, 1)
            ' Day 0 of a month is the last day of the previous month. DateSerial(Y, 2, 0) is
            ' therefore 31 January of year Y, which closes January's range.
            DataA = DateSerial(Year(DataDa), Month(DataDa) + 1, 0)
            MyXl.Application.Cells(J, I).Value = F_SpesoInterimDatTrans(rrcd1.Fields("idconto").Value, DataDa, DataA, rrcd1.Fields("idproposta").Value)
            I = I + 1            ' saldo spese febbraio
            MyXl.Application.Cells(J, I).Value = rrcd1.Fields("mese2").Value
            ' DataDa must move to the 1st of the next month before DataA is computed, because
            ' DataA reads Month(DataDa). In a leap year the February range ends on 29 February,
            ' otherwise on 28 February.
            DataDa = DateSerial(Year(DataDa), Month(DataDa) + 1, 1)
            DataA = DateSerial(Year(DataDa), Month(DataDa) + 1, 0)

            I = I + 1
            ' Selecting the cell only moves the visible cursor; the Value written does not depend
            ' on it.
            MyXl.Application.Cells(J, I).Select()
            MyXl.Application.Cells(J, I).Value = F_SpesoInterimDatTrans(rrcd1.Fields("idconto").Value, DataDa, DataA, rrcd1.Fields("idproposta").Value)
            'MARZO
            I = I + 1            ' saldo spese marzo
            MyXl.Application.Cells(J, I).Value = rrcd1.Fields("mese3").Value
            DataDa = DateSerial(Year(DataDa), Month(DataDa) + 1, 1)
            DataA = DateSerial(Year(DataDa), Month(DataDa) + 1, 0)
            I = I + 1
            MyXl.Application.Cells(J, I).Value = F_SpesoInterimDatTrans(rrcd1.Fields("idconto").Value, DataDa, DataA, rrcd1.Fields("idproposta").Value)
            I = I + 1     ' Saldi spese aprile
            MyXl.Application.Cells(J, I).Value = rrcd1.Fields("mese4").Value
            DataDa = DateSerial(Year(DataDa), Month(DataDa) + 1, 1)
            DataA = DateSerial(Year(DataDa), Month(DataDa) + 1, 0)
            I = I + 1
            MyXl.Application.Cells(J, I).Value = F_SpesoInterimDatTrans(rrcd1.Fields("idconto").Value, DataDa, DataA, rrcd1.Fields("idproposta").Value)
            I = I + 1             ' saldo spese maggio
            MyXl.Application.Cells(J, I).Value = rrcd1.Fields("Mese5").Value
            DataDa = DateSerial(Year(DataDa), Month(DataDa) + 1, 1)
            DataA = DateSerial(Year(DataDa), Month(DataDa) + 1, 0)
            I = I + 1
            MyXl.Application.Cells(J, I).Value = F_SpesoInterimDatTrans(rrcd1.Fields("idconto").Value, DataDa, DataA, rrcd1.Fields("idproposta").Value)
            I = I + 1            ' saldo spese giugno
            MyXl.Application.Cells(J, I).Value = rrcd1.Fields("Mese6").Value
            DataDa = DateSerial(Year(DataDa), Month(DataDa) + 1, 1)
            DataA = DateSerial(Year(DataDa), Month(DataDa) + 1, 0)
            I = I + 1
            MyXl.Application.Cells(J, I).Value = F_SpesoInterimDatTrans(rrcd1.Fields("idconto").Value, DataDa, DataA, rrcd1.Fields("idproposta").Value)
            I = I + 1             ' saldo spese luglio
            MyXl.Application.Cells(J, I).Value = rrcd1.Fields("Mese7").Value
            DataDa = DateSerial(Year(DataDa), Month(DataDa) + 1, 1)
            DataA = DateSerial(Year(DataDa), Month(DataDa) + 1, 0)
            I = I + 1
            MyXl.Application.Cells(J, I).Value = F_SpesoInterimDatTrans(rrcd1.Fields("idconto").Value, DataDa, DataA, rrcd1.Fields("idproposta").Value)
            I = I + 1             ' saldo spese agosto
            MyXl.Application.Cells(J, I).Value = rrcd1.Fields("Mese8").Value
            DataDa = DateSerial(Year(DataDa), Month(DataDa) + 1, 1)
            DataA = DateSerial(Year(DataDa), Month(DataDa) + 1, 0)
            I = I + 1
            MyXl.Application.Cells(J, I).Value = F_SpesoInterimDatTrans(rrcd1.Fields("idconto").Value, DataDa, DataA, rrcd1.Fields("idproposta").Value)
            I = I + 1     ' saldo spese settembre
            MyXl.Application.Cells(J, I).Value = rrcd1.Fields("Mese9").Value
            DataDa = DateSerial(Year(DataDa), Month(DataDa) + 1, 1)
            DataA = DateSerial(Year(DataDa), Month(DataDa) + 1, 0)
            I = I + 1
            MyXl.Application.Cells(J, I).Value = F_SpesoInterimDatTrans(rrcd1.Fields("idconto").Value, DataDa, DataA, rrcd1.Fields("idproposta").Value)
            I = I + 1             ' saldo spese ottobre
            MyXl.Application.Cells(J, I).Value = rrcd1.Fields("Mese10").Value
            DataDa = DateSerial(Year(DataDa), Month(DataDa) + 1, 1)
            DataA = DateSerial(Year(DataDa), Month(DataDa) + 1, 0)
            I = I + 1
            MyXl.Application.Cells(J, I).Value = F_SpesoInterimDatTrans(rrcd1.Fields("idconto").Value, DataDa, DataA, rrcd1.Fields("idproposta").Value)
            I = I + 1            ' saldo spese novembre
            MyXl.Application.Cells(J, I).Value = rrcd1.Fields("Mese11").Value
            DataDa = DateSerial(Year(DataDa), Month(DataDa) + 1, 1)
            DataA = DateSerial(Year(DataDa), Month(DataDa) + 1, 0)
            I = I + 1
            MyXl.Application.Cells(J, I).Value = F_SpesoInterimDatTrans(rrcd1.Fields("idconto").Value, DataDa, DataA, rrcd1.Fields("idproposta").Value)
            I = I + 1             ' saldo spese dicembre
            MyXl.Application.Cells(J, I).Value = rrcd1.Fields("Mese12").Value
            ' For December, DataDa is 1 December and DataSerial(Y, 13, 0) rolls month 13 into
            ' January of the next year; day 0 then gives 31 December of Y.
            DataDa = DateSerial(Year(DataDa), Month(DataDa) + 1, 1)
            DataA = DateSerial(Year(DataDa), Month(DataDa) + 1, 0)
            I = I + 1
            MyXl.Application.Cells(J, I).Value = F_SpesoInterimDatTrans(rrcd1.Fields("idconto").Value, DataDa, DataA, rrcd1.Fields("idproposta").Value)
            rrcd1.MoveNext()



        Loop
        rrcd1.Close()

        'PREVISIONALE SULLO STATO DEBITI

        J = J + 1
        Itmp = J - 1

        ' Same columns, filters and ordering as the first query, but read from PrevisionaleDebiti.
        ' The loop below can therefore use the identical column layout.
        sql = "select"
        sql = sql & vbCrLf & "  PrevisionaleDebiti.IdProposta,"
        sql = sql & vbCrLf & "  PrevisionaleDebiti.DescrizioneAttività, "
        sql = sql & vbCrLf & "  PrevisionaleDebiti.IdValuta, "
        sql = sql & vbCrLf & "  PrevisionaleDebiti.Mese1,"
        sql = sql & vbCrLf & "  PrevisionaleDebiti.Mese2, "
        sql = sql & vbCrLf & "  PrevisionaleDebiti.Mese3, "
        sql = sql & vbCrLf & "  PrevisionaleDebiti.Mese4, "
        sql = sql & vbCrLf & "  PrevisionaleDebiti.Mese5, "
        sql = sql & vbCrLf & "  PrevisionaleDebiti.Mese6,"
        sql = sql & vbCrLf & "  PrevisionaleDebiti.Mese7, "
        sql = sql & vbCrLf & "  PrevisionaleDebiti.Mese8, "
        sql = sql & vbCrLf & "  PrevisionaleDebiti.Mese9, "
        sql = sql & vbCrLf & "  PrevisionaleDebiti.Mese10, "
        sql = sql & vbCrLf & "  PrevisionaleDebiti.Mese11,"
        sql = sql & vbCrLf & "  PrevisionaleDebiti.Mese12, "
        sql = sql & vbCrLf & "  PrevisionaleDebiti.idsedecompetenza, "
        sql = sql & vbCrLf & "  PrevisionaleDebiti.IdConto, "
        sql = sql & vbCrLf & "  gruppicoge.BudgetItem, "
        sql = sql & vbCrLf & "  gruppicoge.Dettagli,"
        sql = sql & vbCrLf & "  conti.contoreport,"
        sql = sql & vbCrLf & "  conti.nomeconto,"
        sql = sql & vbCrLf & "  PrevisionaleDebiti.Anno"
        sql = sql & vbCrLf & "  From PrevisionaleDebiti "
        sql = sql & vbCrLf & "  INNER JOIN  conti ON  PrevisionaleDebiti.IdConto =  conti.IdConto"
        sql = sql & vbCrLf & "  Inner Join  gruppicoge ON  conti.IdGruppoCoge =   gruppicoge.IDGruppo"
        sql = sql & vbCrLf & "  where"
        sql = sql & vbCrLf & "  PrevisionaleDebiti.Anno=" & Year(DataEmissione.Text)
        sql = sql & vbCrLf & "  and"
        sql = sql & vbCrLf & "  PrevisionaleDebiti.idsedecompetenza=" & Id_SedeGlobale
        sql = sql & vbCrLf & "  and "
        sql = sql & vbCrLf & "  PrevisionaleDebiti.IdRisorsa= 1"
        sql = sql & vbCrLf & " Order by"
        sql = sql & vbCrLf & "  PrevisionaleDebiti.IdProposta,"
        sql = sql & vbCrLf & "  PrevisionaleDebiti.DescrizioneAttività, "
        sql = sql & vbCrLf & "  gruppicoge.BudgetItem, "
        sql = sql & vbCrLf & "  conti.contoreport"
        On Error GoTo Err_Renamed
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


        CE = ""


        ' Continues down the "Mep" sheet from J, with exactly the same twelve month pairs and the
        ' same day-0 month-end arithmetic as the first block.
        Do While rrcd1.State <> ADODB.ObjectStateEnum.adStateClosed AndAlso rrcd1.EOF = False
            K = 0
            I = 0
            J = J + 1
            'IDPROGETTO
            I = I + 1
            MyXl.Application.Cells(J, I).Value = CaricaValore("progetti", "Titolobreve", "id", rrcd1.Fields("idproposta").Value)

            'budget item
            I = I + 1
            MyXl.Application.Cells(J, I).Value = rrcd1.Fields("BudgetItem").Value
            I = I + 1
            MyXl.Application.Cells(J, I).Value = rrcd1.Fields("ContoReport").Value
            I = I + 1
            MyXl.Application.Cells(J, I).Value = rrcd1.Fields("nomeconto").Value
            I = I + 1
            I = I + 1
            MyXl.Application.Cells(J, I).Value = CaricaValore("valute", "descrizione", "id", rrcd1.Fields("IdValuta").Value)
            'valuta conto
            I = I + 1
            MyXl.Application.Cells(J, I).Value = F_BudgetConto(rrcd1.Fields("idconto").Value, rrcd1.Fields("idproposta").Value, CInt(Year(DataEmissione.Text)))
            'formazioni
            I = I + 1
            DataDa = F_DateStart(rrcd1.Fields("idproposta").Value)
            DataA = F_DateProroga(rrcd1.Fields("idproposta").Value)
            MyXl.Application.Cells(J, I).Select()
            MyXl.Application.Cells(J, I).Value = F_SpesoInterimDatTrans(rrcd1.Fields("idconto").Value, DataDa, DataA, rrcd1.Fields("idproposta").Value)
            'sommatoria dei mesi previsti
            I = I + 1
            MyXl.Application.Cells(J, I).Select()
            MyXl.Application.Cells(J, I).Value = rrcd1.Fields("mese1").Value + rrcd1.Fields("mese2").Value + rrcd1.Fields("mese3").Value + rrcd1.Fields("mese4").Value + rrcd1.Fields("Mese5").Value + rrcd1.Fields("Mese6").Value + rrcd1.Fields("Mese7").Value + rrcd1.Fields("Mese8").Value + rrcd1.Fields("Mese9").Value + rrcd1.Fields("Mese10").Value + rrcd1.Fields("Mese11").Value + rrcd1.Fields("Mese12").Value
            'spesi yier
            I = I + 1
            DataDa = DateSerial(Year(DataEmissione.Text), 1, 1)
            DataA = DateSerial(Year(DataDa), 12, 31)
            MyXl.Application.Cells(J, I).Value = F_SpesoInterimDatTrans(rrcd1.Fields("idconto").Value, DataDa, DataA, rrcd1.Fields("idproposta").Value)

            I = I + 1        ' saldo spesi gennaio
            I = I + 1
            MyXl.Application.Cells(J, I).Value = rrcd1.Fields("mese1").Value
            I = I + 1

            DataDa = DateSerial(Year(DataEmissione.Text), 1, 1)
            DataA = DateSerial(Year(DataDa), Month(DataDa) + 1, 0)

            MyXl.Application.Cells(J, I).Value = F_SpesoInterimDatTrans(rrcd1.Fields("idconto").Value, DataDa, DataA, rrcd1.Fields("idproposta").Value)

            I = I + 1            ' saldo spese febbraio
            MyXl.Application.Cells(J, I).Value = rrcd1.Fields("mese2").Value
            DataDa = DateSerial(Year(DataDa), Month(DataDa) + 1, 1)
            DataA = DateSerial(Year(DataDa), Month(DataDa) + 1, 0)

            I = I + 1
            MyXl.Application.Cells(J, I).Select()
            MyXl.Application.Cells(J, I).Value = F_SpesoInterimDatTrans(rrcd1.Fields("idconto").Value, DataDa, DataA, rrcd1.Fields("idproposta").Value)

            I = I + 1            ' saldo spese marzo
            MyXl.Application.Cells(J, I).Value = rrcd1.Fields("mese3").Value
            DataDa = DateSerial(Year(DataDa), Month(DataDa) + 1, 1)
            DataA = DateSerial(Year(DataDa), Month(DataDa) + 1, 0)
            I = I + 1
            MyXl.Application.Cells(J, I).Value = F_SpesoInterimDatTrans(rrcd1.Fields("idconto").Value, DataDa, DataA, rrcd1.Fields("idproposta").Value)
            I = I + 1     ' Saldi spese aprile
            MyXl.Application.Cells(J, I).Value = rrcd1.Fields("mese4").Value
            DataDa = DateSerial(Year(DataDa), Month(DataDa) + 1, 1)
            DataA = DateSerial(Year(DataDa), Month(DataDa) + 1, 0)
            I = I + 1
            MyXl.Application.Cells(J, I).Value = F_SpesoInterimDatTrans(rrcd1.Fields("idconto").Value, DataDa, DataA, rrcd1.Fields("idproposta").Value)

            I = I + 1             ' saldo spese maggio
            MyXl.Application.Cells(J, I).Value = rrcd1.Fields("Mese5").Value
            DataDa = DateSerial(Year(DataDa), Month(DataDa) + 1, 1)
            DataA = DateSerial(Year(DataDa), Month(DataDa) + 1, 0)
            I = I + 1
            MyXl.Application.Cells(J, I).Value = F_SpesoInterimDatTrans(rrcd1.Fields("idconto").Value, DataDa, DataA, rrcd1.Fields("idproposta").Value)

            I = I + 1            ' saldo spese giugno
            MyXl.Application.Cells(J, I).Value = rrcd1.Fields("Mese6").Value
            DataDa = DateSerial(Year(DataDa), Month(DataDa) + 1, 1)
            DataA = DateSerial(Year(DataDa), Month(DataDa) + 1, 0)
            I = I + 1
            MyXl.Application.Cells(J, I).Value = F_SpesoInterimDatTrans(rrcd1.Fields("idconto").Value, DataDa, DataA, rrcd1.Fields("idproposta").Value)
            I = I + 1             ' saldo spese luglio
            MyXl.Application.Cells(J, I).Value = rrcd1.Fields("Mese7").Value
            DataDa = DateSerial(Year(DataDa), Month(DataDa) + 1, 1)
            DataA = DateSerial(Year(DataDa), Month(DataDa) + 1, 0)
            I = I + 1
            MyXl.Application.Cells(J, I).Value = F_SpesoInterimDatTrans(rrcd1.Fields("idconto").Value, DataDa, DataA, rrcd1.Fields("idproposta").Value)
            I = I + 1             ' saldo spese agosto
            MyXl.Application.Cells(J, I).Value = rrcd1.Fields("Mese8").Value
            DataDa = DateSerial(Year(DataDa), Month(DataDa) + 1, 1)
            DataA = DateSerial(Year(DataDa), Month(DataDa) + 1, 0)
            I = I + 1
            MyXl.Application.Cells(J, I).Value = F_SpesoInterimDatTrans(rrcd1.Fields("idconto").Value, DataDa, DataA, rrcd1.Fields("idproposta").Value)
            I = I + 1     ' saldo spese settembre
            MyXl.Application.Cells(J, I).Value = rrcd1.Fields("Mese9").Value
            DataDa = DateSerial(Year(DataDa), Month(DataDa) + 1, 1)
            DataA = DateSerial(Year(DataDa), Month(DataDa) + 1, 0)
            I = I + 1
            MyXl.Application.Cells(J, I).Value = F_SpesoInterimDatTrans(rrcd1.Fields("idconto").Value, DataDa, DataA, rrcd1.Fields("idproposta").Value)
            I = I + 1             ' saldo spese ottobre
            MyXl.Application.Cells(J, I).Value = rrcd1.Fields("Mese10").Value
            DataDa = DateSerial(Year(DataDa), Month(DataDa) + 1, 1)
            DataA = DateSerial(Year(DataDa), Month(DataDa) + 1, 0)
            I = I + 1
            MyXl.Application.Cells(J, I).Value = F_SpesoInterimDatTrans(rrcd1.Fields("idconto").Value, DataDa, DataA, rrcd1.Fields("idproposta").Value)
            I = I + 1            ' saldo spese novembre
            MyXl.Application.Cells(J, I).Value = rrcd1.Fields("Mese11").Value
            DataDa = DateSerial(Year(DataDa), Month(DataDa) + 1, 1)
            DataA = DateSerial(Year(DataDa), Month(DataDa) + 1, 0)
            I = I + 1
            MyXl.Application.Cells(J, I).Value = F_SpesoInterimDatTrans(rrcd1.Fields("idconto").Value, DataDa, DataA, rrcd1.Fields("idproposta").Value)
            I = I + 1             ' saldo spese dicembre
            MyXl.Application.Cells(J, I).Value = rrcd1.Fields("Mese12").Value
            DataDa = DateSerial(Year(DataDa), Month(DataDa) + 1, 1)
            DataA = DateSerial(Year(DataDa), Month(DataDa) + 1, 0)
            I = I + 1
            MyXl.Application.Cells(J, I).Value = F_SpesoInterimDatTrans(rrcd1.Fields("idconto").Value, DataDa, DataA, rrcd1.Fields("idproposta").Value)



            rrcd1.MoveNext()



        Loop
        rrcd1.Close()

        ' All writes from here on go to the "PaymentAuthorization" sheet.
        FocusSheet("PaymentAuthorization")
        MyXl.Application.Visible = True
        I = 0


        ' Sums deposits minus withdrawals, both in the transaction's own currency (Valuta) and in
        ' euro (Euro). Only groups whose code starts with C.IV.1 are included, one row per code
        ' and currency id.
        sql = "SELECT      "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.IdCodice, "
        sql = sql & vbCrLf & " SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) AS Valuta,"
        sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi) AS Euro, "
        sql = sql & vbCrLf & " partitadoppia.IdValuta"

        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " GruppiCogeRiclCee "

        sql = sql & vbCrLf & " INNER JOIN gruppicoge ON GruppiCogeRiclCee.IDMacroContiCoge = gruppicoge.IDMacro AND GruppiCogeRiclCee.IdCodice = gruppicoge.IdGruppi "

        sql = sql & vbCrLf & " INNER JOIN partitadoppia ON gruppicoge.IDGruppo = partitadoppia.idgruppo"

        sql = sql & vbCrLf & " WHERE     "
        sql = sql & vbCrLf & " (partitadoppia.IdSedeCompetenza = " & Id_SedeGlobale & ") "
        ' The cut-off is the 1st of the issue month and the comparison is strict. A date in March
        ' therefore counts transactions up to the last day of February.
        DataDa = DateSerial(Year(DataEmissione.Text), Month(DataEmissione.Text), 1)
        sql = sql & vbCrLf & " AND (partitadoppia.DataTransazione < " & StringaData(DataDa) & ") "
        sql = sql & vbCrLf & " AND (GruppiCogeRiclCee.IdCodice LIKE N'C.IV.1%')"

        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.IdCodice, "
        sql = sql & vbCrLf & " partitadoppia.IdValuta"

        ' Balance rows start at row 61, because J is raised before each write.
        J = 60

        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


        ' Column 6 shows the balance in the chosen currency. If the row's ISO code matches
        ' DCValute, the native amount is used; otherwise the euro amount is multiplied by the
        ' rate. Example with rate 1.25: euro 500 in another currency gives 625 in column 6.
        Do While rrcd1.State <> ADODB.ObjectStateEnum.adStateClosed AndAlso rrcd1.EOF = False

            J = J + 1
            MyXl.Application.Cells(J, 3).Select()
            MyXl.Application.Cells(J, 3).Value = "Bank Accounts"
            MyXl.Application.Cells(J, 4).Value = F_ValutaIso(rrcd1.Fields("IdValuta").Value)
            MyXl.Application.Cells(J, 5).Value = Math.Round(rrcd1.Fields("Valuta").Value, 2)
            If DCValute.Text = F_ValutaIso(rrcd1.Fields("IdValuta").Value) Then
                MyXl.Application.Cells(J, 6).Value = Math.Round(rrcd1.Fields("Valuta").Value, 2)
            Else
                MyXl.Application.Cells(J, 6).Value = Math.Round(rrcd1.Fields("Euro").Value * (CDbl(Tasso.Text) + 0), 2)
            End If

            ' Column 7 is the euro value. Currency id 1001 takes Euro directly. A row in the
            ' chosen currency is divided by the rate, so 1000 at 1.25 gives 800. Any other
            ' currency falls back to Euro.
            If rrcd1.Fields("IdValuta").Value = 1001 Then
                MyXl.Application.Cells(J, 7).Value = Math.Round(rrcd1.Fields("Euro").Value, 2)
            Else
                If DCValute.Text = F_ValutaIso(rrcd1.Fields("IdValuta").Value) Then
                    MyXl.Application.Cells(J, 7).Value = Math.Round(rrcd1.Fields("Valuta").Value / (CDbl(Tasso.Text) + 0), 2)
                Else
                    MyXl.Application.Cells(J, 7).Value = Math.Round(rrcd1.Fields("Euro").Value, 2)
                End If
            End If

            rrcd1.MoveNext()
        Loop
        rrcd1.Close()

        ' Same balance query for codes starting with C.IV.3. Sottogruppi is added to both the
        ' select list and the GROUP BY so it can label each row.
        sql = "SELECT      "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.IdCodice, "
        sql = sql & vbCrLf & " SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) AS Valuta,"


        sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi) AS Euro, "

        sql = sql & vbCrLf & " partitadoppia.IdValuta, GruppiCoge.Sottogruppi"

        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " GruppiCogeRiclCee "

        sql = sql & vbCrLf & " INNER JOIN gruppicoge ON GruppiCogeRiclCee.IDMacroContiCoge = gruppicoge.IDMacro AND GruppiCogeRiclCee.IdCodice = gruppicoge.IdGruppi  "

        sql = sql & vbCrLf & " INNER JOIN partitadoppia ON gruppicoge.IDGruppo = partitadoppia.idgruppo"

        sql = sql & vbCrLf & " WHERE     "
        sql = sql & vbCrLf & " (partitadoppia.IdSedeCompetenza = " & Id_SedeGlobale & ") "

        DataDa = DateSerial(Year(DataEmissione.Text), Month(DataEmissione.Text), 1)
        sql = sql & vbCrLf & " AND (partitadoppia.DataTransazione < " & StringaData(DataDa) & ") "
        sql = sql & vbCrLf & " AND (GruppiCogeRiclCee.IdCodice LIKE N'C.IV.3%')"

        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " GruppiCogeRiclCee.IdCodice, "
        sql = sql & vbCrLf & " partitadoppia.IdValuta, GruppiCoge.Sottogruppi"

        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


        ' These rows follow the bank rows from the current J. Row 71 is written after this loop,
        ' so a row that lands there is overwritten.
        Do While rrcd1.State <> ADODB.ObjectStateEnum.adStateClosed AndAlso rrcd1.EOF = False
            J = J + 1
            MyXl.Application.Cells(J, 3).Select()
            ' Column 3 takes the group's Sottogruppi text instead of the fixed "Bank Accounts"
            ' label.
            MyXl.Application.Cells(J, 3).Value = rrcd1.Fields("sottogruppi").Value
            MyXl.Application.Cells(J, 4).Value = F_ValutaIso(rrcd1.Fields("IdValuta").Value)
            MyXl.Application.Cells(J, 5).Value = Math.Round(rrcd1.Fields("Valuta").Value, 2)
            If DCValute.Text = F_ValutaIso(rrcd1.Fields("IdValuta").Value) Then
                MyXl.Application.Cells(J, 6).Value = Math.Round(rrcd1.Fields("Valuta").Value, 2)
            Else
                MyXl.Application.Cells(J, 6).Value = Math.Round(rrcd1.Fields("Euro").Value * (CDbl(Tasso.Text) + 0), 2)
            End If
            If DCValute.Text = F_ValutaIso(rrcd1.Fields("IdValuta").Value) Then
                MyXl.Application.Cells(J, 6).Value = Math.Round(rrcd1.Fields("Valuta").Value, 2)
            Else
                MyXl.Application.Cells(J, 6).Value = Math.Round(rrcd1.Fields("Euro").Value * (CDbl(Tasso.Text) + 0), 2)
            End If
            If rrcd1.Fields("IdValuta").Value = 1001 Then
                MyXl.Application.Cells(J, 7).Value = Math.Round(rrcd1.Fields("Euro").Value, 2)
            Else
                If DCValute.Text = F_ValutaIso(rrcd1.Fields("IdValuta").Value) Then
                    MyXl.Application.Cells(J, 7).Value = Math.Round(rrcd1.Fields("Valuta").Value / (CDbl(Tasso.Text) + 0), 2)
                Else
                    MyXl.Application.Cells(J, 7).Value = Math.Round(rrcd1.Fields("Euro").Value, 2)
                End If

            End If
            rrcd1.MoveNext()
        Loop
        rrcd1.Close()

        ' IN FONDO ALLE VARIE ESTRAGGO IL TOTAL DEI CARICHI SU ALTRI PROGETTI
        'modificato in target a dicembre 2006
        sql = "select SUM("
        'riporto a nuovo mesi precedenti
        If Month(DataEmissione.Text) = 1 Then
            sql = sql & vbCrLf & "  PrevisionaleAnno.Precedente+"
        Else
            For K = 1 To Month(DataEmissione.Text) - 1
                sql = sql & vbCrLf & "  PrevisionaleAnno.Mese" & K & "+"
            Next
        End If
        ' Drops the trailing "+" left by the last appended term so the SUM expression is valid.
        sql = VB.Left(sql, Len(sql) - 1)
        sql = sql & vbCrLf & "  ) as Prev "
        sql = sql & vbCrLf & "  From PrevisionaleAnno "
        sql = sql & vbCrLf & "  where"
        sql = sql & vbCrLf & "  PrevisionaleAnno.Anno=" & Year(DataEmissione.Text)
        sql = sql & vbCrLf & "  and"
        sql = sql & vbCrLf & "  PrevisionaleAnno.idsedecompetenza=" & Id_SedeGlobale
        sql = sql & vbCrLf & "  and "
        sql = sql & vbCrLf & "  PrevisionaleAnno.IdRisorsa= 1"

        Saldo = 0
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' An aggregate without GROUP BY returns one row whose value is NULL when no record
        ' matches. The DBNull check leaves Saldo at 0 in that case.
        If rrcd1.EOF = False And IsDBNull(rrcd1.Fields("prev").Value) = False Then
            Saldo = rrcd1.Fields("prev").Value
        End If
        rrcd1.Close()

        ' In January the range covers the whole previous year. Otherwise DataA is day 0 of the
        ' issue month, which is the last day of the previous month; for month 5 that is 30 April.
        If Month(DataEmissione.Text) = 1 Then
            DataDa = DateSerial(Year(DataEmissione.Text) - 1, 1, 1)
            DataA = DateSerial(Year(DataEmissione.Text) - 1, 12, 31)
        Else
            DataDa = DateSerial(Year(DataEmissione.Text), 1, 1)
            DataA = DateSerial(Year(DataEmissione.Text), Month(DataEmissione.Text), 0)
        End If
        ' Subtracts what F_SpesoPeriodoPrevisto returns for the site up to DataA from the summed
        ' forecast.
        Saldo = Saldo - PerExcel_Previsionali.F_SpesoPeriodoPrevisto(DataA, Id_SedeGlobale)

        ' A negative remainder is written as 0. A forecast of 1000 against 1200 returned shows 0,
        ' not -200.
        If Saldo < 0 Then
            Saldo = 0
        End If
        ' Row 71 is the fixed carried-over row. Example with rate 1.25 and Saldo 800: column 5
        ' shows 800, column 6 shows 1000 and column 7 shows 800.
        MyXl.Application.Cells(71, 4).Value = "Euro"
        MyXl.Application.Cells(71, 5).Value = Math.Round(Saldo, 2)

        MyXl.Application.Cells(71, 6).Value = Math.Round(Saldo * (CDbl(Tasso.Text) + 0), 2)
        MyXl.Application.Cells(71, 7).Value = Math.Round(Saldo, 2)

        ' Header cells: today's date in B5, the currency label in C5 and the rate text,
        ' unconverted, in E5.
        MyXl.Application.Cells(5, 2).Value = Today
        MyXl.Application.Cells(5, 3).Value = "Currency " & DCValute.Text
        '5 eflativo cambio
        MyXl.Application.Cells(5, 5).Value = Tasso.Text

        MyXl.Application.Cells(7, 2).Value = "Up to " & DataEmissione.Text
        ' Reads only the issue month's column, renamed Mese, and keeps rows where it is above
        ' zero. For month 3 the query selects "Mese3 As Mese" with "Mese3 >0". Joining progetti
        ' brings in the title directly, so no per-row lookup is needed.
        sql = "select"
        sql = sql & vbCrLf & "  PrevisionaleAnno.IdProposta,"
        sql = sql & vbCrLf & "  PrevisionaleAnno.DescrizioneAttività, "
        sql = sql & vbCrLf & "  PrevisionaleAnno.IdValuta, "
        sql = sql & vbCrLf & "  PrevisionaleAnno.Mese" & Month(DataEmissione.Text) & " As Mese,"
        sql = sql & vbCrLf & "  gruppicoge.BudgetItem, "
        sql = sql & vbCrLf & "  gruppicoge.Dettagli,"
        sql = sql & vbCrLf & "  conti.contoreport,"
        sql = sql & vbCrLf & "  conti.nomeconto,"
        sql = sql & vbCrLf & "  progetti.titolobreve,"
        sql = sql & vbCrLf & "  PrevisionaleAnno.Anno"

        sql = sql & vbCrLf & "  From PrevisionaleAnno "
        sql = sql & vbCrLf & "  INNER JOIN  progetti ON  PrevisionaleAnno.IdProposta =  progetti.ID "
        sql = sql & vbCrLf & "  INNER JOIN  conti ON  PrevisionaleAnno.IdConto =  conti.IdConto"
        sql = sql & vbCrLf & "  Inner Join  gruppicoge ON  conti.IdGruppoCoge =   gruppicoge.IDGruppo"
        sql = sql & vbCrLf & "  where"
        sql = sql & vbCrLf & "  PrevisionaleAnno.Anno=" & Year(DataEmissione.Text)
        sql = sql & vbCrLf & "  and"
        sql = sql & vbCrLf & "  PrevisionaleAnno.idsedecompetenza=" & Id_SedeGlobale
        sql = sql & vbCrLf & "  and "
        sql = sql & vbCrLf & "  PrevisionaleAnno.IdRisorsa= 1"
        '10/11/2006
        sql = sql & vbCrLf & "  and "
        sql = sql & vbCrLf & "  PrevisionaleAnno.Mese" & Month(DataEmissione.Text) & " >0"
        sql = sql & vbCrLf & " Order by"
        sql = sql & vbCrLf & "  gruppicoge.BudgetItem, "
        sql = sql & vbCrLf & "  gruppicoge.Dettagli,"
        sql = sql & vbCrLf & "  conti.contoreport"

        On Error GoTo Err_Renamed
        rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' Monthly rows start at row 10, again because J is raised before each write.
        J = 9
        rrD = 0
        ' Column layout: 1 report account, 2 project title plus details, 3 account name, 4 and 5
        ' blank, 6 the month's forecast, 7 that forecast times the rate, rounded to 2 decimals.
        Do While rrcd1.State <> ADODB.ObjectStateEnum.adStateClosed AndAlso rrcd1.EOF = False
            K = 0
            I = 0
            J = J + 1
            'conto based on Budget
            I = I + 1
            MyXl.Application.Cells(J, I).Value = rrcd1.Fields("ContoReport").Value
            'Progetto
            I = I + 1
            MyXl.Application.Cells(J, I).Value = rrcd1.Fields("titolobreve").Value & " " & rrcd1.Fields("dettagli").Value
            'valuta conto
            I = I + 1
            MyXl.Application.Cells(J, I).Value = rrcd1.Fields("nomeconto").Value
            I = I + 1
            'valuta progetto
            I = I + 1
            'formazioni

            I = I + 1
            MyXl.Application.Cells(J, I).Select()
            MyXl.Application.Cells(J, I).Value = rrcd1.Fields("Mese").Value
            I = I + 1
            'spesi mese in corso
            MyXl.Application.Cells(J, I).Value = Math.Round(rrcd1.Fields("Mese").Value * (CDbl(Tasso.Text) + 0), 2)
            rrcd1.MoveNext()
        Loop
        rrcd1.Close()
        Close_rrcd()
        ' A date text written with slashes becomes a name that uses underscores in their place, so
        ' it is valid as a file name.
        NomeFile = "PaymentAut" & Replace(DataEmissione.Text, "/", "_")
        SalvaXls(NomeFile)

        Close_rrcd()
        ' Keeps the normal path from falling through into the error handler.
        Exit Sub
' Shows the error text and resumes at the statement after the one that failed. It is reached only
' while On Error GoTo is in effect.
Err_Renamed:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Closes the form first, then calls Back_Form.
    ''' </summary>
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Close()
        Call Back_Form()

    End Sub
    ''' <summary>
    ''' Selects the whole date text on entry so that typing replaces it instead of appending.
    ''' </summary>
    Private Sub DataEmissione_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataEmissione.Enter
        With DataEmissione
            .Select(0, Len(.Text))
        End With

    End Sub

    ''' <summary>
    ''' Enter (13) and Tab (9) confirm the date. Text made only of digits goes through FormatData;
    ''' an invalid result selects the text and keeps the focus there. Text that is not numeric, such
    ''' as a date already typed with slashes, is left unchanged and the focus moves to the currency
    ''' box.
    ''' </summary>
    Private Sub DataEmissione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataEmissione.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        'gestione tasto invio (diventa tab)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNt(DataEmissione.Text) = True Then
                GoTo EventExitSub
            End If
            If IsNumeric(DataEmissione.Text) = True Then
                Valore_Data = DataEmissione.Text

                FormatData(Valore_Data, valida)
                If valida = False Then
                    DataEmissione.SelectionStart = 0
                    DataEmissione.SelectionLength = Len(DataEmissione.Text)
                    DataEmissione.Focus()
                    GoTo EventExitSub
                Else
                    DataEmissione.Text = Valore_Data
                End If
            End If
            DCValute.Focus()
        End If
' Writes KeyAscii back into the event. Only a value of 0 would mark the key as handled, and the
' branches above leave KeyAscii as typed.
EventExitSub:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub


    ''' <summary>
    ''' Resume Next lets every step run even if an earlier one fails. C_Valuta and C_SedeCompetenza
    ''' must be set before CaricaDcValute, which uses both.
    ''' </summary>
    Private Sub PaymentAut_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        TraduciFormPaymentAut()
        C_Valuta = F_ValutaMain()
        C_SedeCompetenza = Id_SedeGlobale

        CaricaDcValute()

    End Sub
    ''' <summary>
    ''' Stores the chosen id, then replaces the text with the description CaricaValore returns for
    ''' it. That same description is what TassoInforEuro receives when the rate is computed.
    ''' </summary>
    Private Sub DCValute_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCValute.SelectionChangeCommitted
        If DCValute.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_Valuta = DCValute.SelectedValue
        DCValute.Text = DCValute.GetItemText(DCValute.SelectedItem)

        If IsNt(C_Valuta) = False Then
            DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
            ' The rate is set only when DataEmissione holds a valid date. FormatNumber keeps four
            ' decimals, so 1.23456 becomes "1.2346", and that rounded rate is what the sheet uses.
            If IsDate(DataEmissione.Text) Then Tasso.Text = FormatNumber(TassoInforEuro(DCValute.Text, CDate(DataEmissione.Text)), 4)
            ' Moves the focus to OK once a currency is set, so Enter can run the report next.
            Command21.Focus()
        End If


    End Sub


    ''' <summary>
    ''' Refreshes the box with the description of the current C_Valuta and selects it, so typing
    ''' replaces it.
    ''' </summary>
    Private Sub DCValute_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCValute.Enter
        If IsDBNull(C_Valuta) = True Then
            C_Valuta = F_ValutaMain()
        End If
        DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)

        With DCValute
            DCValute.Select(0, Len(DCValute.Text))
        End With


    End Sub

    ''' <summary>
    ''' Return repeats what a committed selection does, using the last stored C_Valuta rather than
    ''' the typed text. It refreshes the description, sets the rate when the date is valid and moves
    ''' to OK.
    ''' </summary>
    Private Sub DCValute_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCValute.KeyPress
        If Asc(e.KeyChar) = Keys.Return Then


            If IsNt(C_Valuta) = False Then
                DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
                If IsDate(DataEmissione.Text) Then Tasso.Text = FormatNumber(TassoInforEuro(DCValute.Text, CDate(DataEmissione.Text)), 4)
                Command21.Focus()
            End If

        End If

    End Sub
    ''' <summary>
    ''' Fills the currency combo for the site in C_SedeCompetenza, then shows the description of the
    ''' current C_Valuta.
    ''' </summary>
    Private Sub CaricaDcValute()
        If IsDBNull(C_Valuta) = True Then
            C_Valuta = F_ValutaMain()
        End If
        sql = "select "
        sql = sql & vbCrLf & " valute.ID, "
        sql = sql & vbCrLf & " valute.descrizione "
        sql = sql & vbCrLf & " from valute "


        ' With a site set, the join keeps only currencies linked to it in valuteloco. GROUP BY
        ' collapses a currency linked more than once into one row.
        If IsNt(C_SedeCompetenza) = False Then
            sql = sql & vbCrLf & " inner join  valuteloco on  "
            sql = sql & vbCrLf & "  valute.id = valuteloco.id  "
            sql = sql & vbCrLf & " where  (valuteloco.idsede = " & C_SedeCompetenza & ")"
            sql = sql & vbCrLf & " Group BY "
            sql = sql & vbCrLf & " valute.ID, "
            sql = sql & vbCrLf & " valute.descrizione "
        End If
        sql = sql & vbCrLf & " order by valute.descrizione"
        CaricaCBValuteLoco(DCValute, C_SedeCompetenza)
        ' Runs after the list is filled so that the shown text matches the current id.
        DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
    End Sub

    ''' <summary>
    ''' Sets the four labels from Id_LinguaClient. Any code other than EN, ES, PO or FR, including
    ''' an empty one, gets the Italian texts, and Resume Next keeps one failing label from stopping
    ''' the rest.
    ''' </summary>
    Private Sub TraduciFormPaymentAut()

        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Me.Label1.Text = "Date"
                Me.Label2.Text = "Exchange Rate"
                Me.Label21.Text = "Payment Authorisation"
                Me.Label4.Text = "Currency"

            Case "ES"
                Me.Label1.Text = "Fecha"
                Me.Label2.Text = "T. de cambio"
                Me.Label21.Text = "Autorización de pago"
                Me.Label4.Text = "Divisa"

            Case "PO"
                Me.Label1.Text = "Data"
                Me.Label2.Text = "Taxa de câmbio"
                Me.Label21.Text = "Autorización de pago"
                Me.Label4.Text = "Moeda"

            Case "FR"
                Me.Label1.Text = "Date"

                Me.Label2.Text = "Taux de change"
                Me.Label21.Text = "Autorisation de paiement"
                Me.Label4.Text = "Devise"


            Case Else


                Me.Label1.Text = "Data"

                Me.Label2.Text = "Tasso di Cambio"
                Me.Label21.Text = "Autorizzazione Pagamento"
                Me.Label4.Text = "Valuta"



        End Select


    End Sub

End Class
