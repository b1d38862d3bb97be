' Shows one fixed-asset row of the cespiti table, chosen by the shared Id_Cespite. The user can
' change only its conservation state, and the form can export the row to an Excel sheet. On load
' the form translates its labels, fills the purchase-procedure combo, reads the row in Visualizza
' into text boxes and the C_ fields, and only then fills the other combos, so their displayed text
' comes from those fields. Visualizza, Command2_Click and EsportaInExcel each compute C_Procedura
' from the Euro amount and the first non-empty date among procedure start, transaction,
' installation and purchase, falling back to today. Salvataggio writes only idcondizioni back, and
' Id_Cespite, Sede_Passaggio and N_transizione are cleared when the form closes.
Option Strict Off
Option Explicit On

Imports ADODB
Friend Class CespitiStatoConservazione
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Holds the row's idorigine, read by Visualizza.
    ''' </summary>
    Dim C_Stato As Double

    Dim C_ProgettoAmm As Double
    Dim C_ContoContatto As Double
    ''' <summary>
    ''' Holds the row's idContatto; CaricaDcFornitori and Visualizza show its company name in
    ''' DCContatti.
    ''' </summary>
    Dim C_Contatto As Double
    ''' <summary>
    ''' Holds the row's idprogetto; shown by title in DcProgettoL.
    ''' </summary>
    Dim C_Progetto As Double
    ''' <summary>
    ''' Holds the row's IdField (not idsede); CaricaDcSedi and Visualizza show its city in DCSede.
    ''' </summary>
    Dim C_SedeAmm As Double
    Dim C_ContoFondoAmm As Double
    ''' <summary>
    ''' Holds the row's idfondo account key.
    ''' </summary>
    Dim C_ContoFondo As Double
    ''' <summary>
    ''' Holds the row's idconto account key.
    ''' </summary>
    Dim C_Conto As Double
    ''' <summary>
    ''' Holds the row's idcquota account key.
    ''' </summary>
    Dim C_ContoQuota As Double
    Dim C_ContoQuotaAmm As Double
    Dim N_riga As Double
    ''' <summary>
    ''' Holds idcondizioni, the only column Salvataggio writes. Visualizza loads it from the row;
    ''' afterwards a commit in DCConservazione replaces it.
    ''' </summary>
    Dim C_Conservazione As Double
    ''' <summary>
    ''' Holds the row's IdValuta; CaricaDcValute replaces it with 1001 when IsNothing.IsNt reports
    ''' it empty.
    ''' </summary>
    Dim C_Valuta As Double
    ''' <summary>
    ''' Purchase-procedure ID returned by F_Procedura. It is recomputed in Visualizza,
    ''' Command2_Click and EsportaInExcel, or set directly by a commit in DcProcAcq.
    ''' </summary>
    Dim C_Procedura As Double


    Dim iii As Double
    ''' <summary>
    ''' Saves the conservation state for Id_Cespite. When no id is set it first derives one, then
    ''' opens that row with a pessimistic keyset cursor and updates only idcondizioni. If no row has
    ''' that id, EOF is true and nothing is written, so a freshly derived id does not create a row
    ''' here.
    ''' </summary>
    Private Sub Salvataggio()
        On Error GoTo ErrSalvataggio
        Dim rs As ADODB.Recordset

        ' The new id is the site's max(idcespite) + 1. When MAX returns Null (no rows for the
        ' site) the id starts the site's block instead: site 3 gives 3 * 100000 + 1 = 300001,
        ' while an existing max of 300017 gives 300018.
        If IsNothing.IsNt(Id_Cespite) Then
            rrcd2.Open("select max(idcespite) as Mas from cespiti where idsede = " & Id_SedeGlobale, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd2.EOF Then
                Id_Cespite = 1
            Else
                If IsNothing.IsNt(rrcd2.Fields("mas").Value) Then
                    Id_Cespite = (Id_SedeGlobale * 100000) + 1
                Else
                    Id_Cespite = 1 + rrcd2.Fields("mas").Value
                End If
            End If
            rrcd2.Close()
        End If

        ' rs points to the same Recordset object as rrcd1, so closing rs closes the shared rrcd1,
        ' and the handler below tests rrcd1 directly.
        rs = rrcd1
        rs.Open("select * from cespiti where idcespite = " & Id_Cespite, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            rs.Fields("idcondizioni").Value = C_Conservazione
            rs.Update()
        End If

        rs.Close()
        rs = Nothing

        Exit Sub
' Reports the error, then closes whichever shared recordset is still open and cancels a pending
' edit on rrcd1, because ADODB refuses to Open a recordset that is already open.
ErrSalvataggio:
        MsgBox(Err.Description)
        If rrcd2.State <> ObjectStateEnum.adStateClosed Then rrcd2.Close()
        If rrcd1.State <> ObjectStateEnum.adStateClosed Then
            If rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If

    End Sub

    ''' <summary>
    ''' Loads the row of Id_Cespite into text boxes and C_ fields, then turns each key into readable
    ''' text through CaricaValore and computes the purchase procedure. From the Open onward, On
    ''' Error Resume Next is in force for the whole method, so any field that fails to convert is
    ''' skipped and its control keeps its previous content.
    ''' </summary>
    Private Sub Visualizza()
        Dim DatTra As Date
        Dim rs As ADODB.Recordset

        rs = rrcd1
        rs.Open("select * from cespiti where idcespite = " & Id_Cespite, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        On Error Resume Next

        N_pn.Text = rs.Fields("numerotransazione").Value
        DataTransazione.Text = rs.Fields("dataTransazione").Value

        ' The branch site is taken from idsede only when the transaction number is positive;
        ' otherwise Sede_Passaggio is 0 and N_Sede is looked up with key 0.
        If N_pn.Text + 0 > 0 Then

            Sede_Passaggio = rs.Fields("idsede").Value
        Else
            Sede_Passaggio = 0
        End If
        C_Stato = rs.Fields("idorigine").Value

        C_SedeAmm = rs.Fields("IdField").Value
        DataInProcedura.Text = rs.Fields("DataInizioProcedura").Value
        DataAcquisto.Text = rs.Fields("DataAcquisto").Value
        DataInstallazione.Text = rs.Fields("DataInstallazione").Value
        NumeroFattura.Text = rs.Fields("NumeroFattura").Value
        C_Progetto = rs.Fields("idprogetto").Value
        C_Conto = rs.Fields("idconto").Value
        C_Contatto = rs.Fields("idContatto").Value
        Marca.Text = rs.Fields("Marca").Value
        C_Valuta = rs.Fields("IdValuta").Value
        ' FormatNumber gives two decimals with grouping from the regional settings, e.g. 1234.5
        ' becomes 1,234.50 under a comma-grouping locale.
        Prezzo.Text = FormatNumber(rs.Fields("PrezzoUnitario").Value, 2)
        Quantita.Text = FormatNumber(rs.Fields("quantità").Value, 2)
        QuotaAmm.Text = FormatNumber(rs.Fields("QuotaAmm").Value, 2)
        QuotaAmmAcc.Text = FormatNumber(rs.Fields("QuotaAmmAcc").Value, 2)
        C_ContoFondo = rs.Fields("idfondo").Value
        C_ContoQuota = rs.Fields("idcquota").Value
        C_Conservazione = rs.Fields("idcondizioni").Value

        Titolo.Text = rs.Fields("Titolo").Value
        ' The third argument drops the leading zero below 1, so 0.5 shows as .50, unlike the
        ' amounts formatted above.
        Importo.Text = FormatNumber(rs.Fields("importo").Value, 2, TriState.False)
        Euro.Text = FormatNumber(rs.Fields("Euro").Value, 2, TriState.False)

        rs.Close()
        rs = Nothing

        ' With all key fields now set, each box shows CaricaValore(table, display column, key
        ' column, key), i.e. the display column of the row whose key matches.
        DCContatti.Text = CaricaValoriControlli.CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)

        DCConservazione.Text = CaricaValoriControlli.CaricaValore("CespitiConservazione", "Descrizione", "ID", C_Conservazione)
        DcProgettoL.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        DCSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        N_Sede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", Sede_Passaggio)
        DCValute.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_Valuta)

        ' Reference date precedence: procedure start, then transaction date, then installation
        ' date, then purchase date. Rebuilding it with DateSerial from year, month and day keeps
        ' only the calendar date and drops any time part.
        If Not IsNothing.IsNt(Euro.Text) Then
            If Not IsNothing.IsNt(DataInProcedura.Text) Then
                DatTra = DateSerial(Year(CDate(DataInProcedura.Text)), Month(CDate(DataInProcedura.Text)), Microsoft.VisualBasic.DateAndTime.Day(CDate(DataInProcedura.Text)))
            Else
                If Not IsNothing.IsNt(DataTransazione.Text) Then
                    DatTra = DateSerial(Year(CDate(DataTransazione.Text)), Month(CDate(DataTransazione.Text)), Microsoft.VisualBasic.DateAndTime.Day(CDate(DataTransazione.Text)))
                Else
                    If Not IsNothing.IsNt(DataInstallazione.Text) Then
                        DatTra = DateSerial(Year(CDate(DataInstallazione.Text)), Month(CDate(DataInstallazione.Text)), Microsoft.VisualBasic.DateAndTime.Day(CDate(DataInstallazione.Text)))
                    Else
                        If Not IsNothing.IsNt(DataAcquisto.Text) Then
                            DatTra = DateSerial(Year(CDate(DataAcquisto.Text)), Month(CDate(DataAcquisto.Text)), Microsoft.VisualBasic.DateAndTime.Day(CDate(DataAcquisto.Text)))
                        End If
                    End If
                End If
            End If

            ' If no box held a date, DatTra keeps its default; when IsNothing.IsNt reports that as
            ' empty, F_Procedura gets today's date instead. The amount is the Euro box through
            ' CDbl, and the currency is always passed as "Euro".
            If Not IsNothing.IsNt(DatTra) Then
                C_Procedura = F_Procedura(CDbl(Euro.Text), "Euro", DatTra, 0, "")
            Else
                C_Procedura = F_Procedura(CDbl(Euro.Text), "Euro", Today, 0, "")
            End If
        End If

        ' An empty procedure result puts the fixed error text in the box in place of a
        ' description.
        If Not IsNothing.IsNt(C_Procedura) Then
            DcProcAcq.Text = CaricaValoriControlli.CaricaValore("CespitiProceduraAcquisti", "Descrizione", "ID", C_Procedura)
        Else
            DcProcAcq.Text = "Parametri valore, Valuta o data errati"
        End If

    End Sub


    ''' <summary>
    ''' Save button. It first recomputes the purchase procedure from the current box values, exactly
    ''' as Visualizza does. Then it requires a conservation state: if none is set, focus goes to
    ''' DCConservazione and nothing is saved.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click

        Dim DatTra As Date

        If Not IsNothing.IsNt(Euro.Text) Then
            If Not IsNothing.IsNt(DataInProcedura.Text) Then
                DatTra = DateSerial(Year(CDate(DataInProcedura.Text)), Month(CDate(DataInProcedura.Text)), Microsoft.VisualBasic.DateAndTime.Day(CDate(DataInProcedura.Text)))
            Else
                If Not IsNothing.IsNt(DataTransazione.Text) Then
                    DatTra = DateSerial(Year(CDate(DataTransazione.Text)), Month(CDate(DataTransazione.Text)), Microsoft.VisualBasic.DateAndTime.Day(CDate(DataTransazione.Text)))
                Else
                    If Not IsNothing.IsNt(DataInstallazione.Text) Then
                        DatTra = DateSerial(Year(CDate(DataInstallazione.Text)), Month(CDate(DataInstallazione.Text)), Microsoft.VisualBasic.DateAndTime.Day(CDate(DataInstallazione.Text)))
                    Else
                        If Not IsNothing.IsNt(DataAcquisto.Text) Then
                            DatTra = DateSerial(Year(CDate(DataAcquisto.Text)), Month(CDate(DataAcquisto.Text)), Microsoft.VisualBasic.DateAndTime.Day(CDate(DataAcquisto.Text)))
                        End If
                    End If
                End If
            End If

            If Not IsNothing.IsNt(DatTra) Then
                C_Procedura = F_Procedura(CDbl(Euro.Text), "Euro", DatTra, 0, "")
            Else
                C_Procedura = F_Procedura(CDbl(Euro.Text), "Euro", Today, 0, "")
            End If
        End If

        If Not IsNothing.IsNt(C_Procedura) Then
            DcProcAcq.Text = CaricaValoriControlli.CaricaValore("CespitiProceduraAcquisti", "Descrizione", "ID", C_Procedura)

        Else
            DcProcAcq.Text = "Parametri valore, Valuta o data errati"
        End If
        ' Only the conservation state is checked before saving; an empty procedure result does not
        ' stop the save.
        If IsNothing.IsNt(C_Conservazione) Then
            DCConservazione.Focus()
            Exit Sub
        End If

        Call Salvataggio()

    End Sub
    ''' <summary>
    ''' Fills DCConservazione with every conservation state ordered by description, with Descrizione
    ''' as display text and ID as value. It then shows the description of C_Conservazione, which is
    ''' set to 0 first when IsNothing.IsNt reports it empty.
    ''' </summary>
    Private Sub CaricaDcConservazione()

        If IsNothing.IsNt(C_Conservazione) Then
            C_Conservazione = 0
        End If
        sql = "SELECT  "
        sql = sql & vbCrLf & " ID, "
        sql = sql & vbCrLf & " Descrizione "
        sql = sql & vbCrLf & " From CespitiConservazione "
        sql = sql & vbCrLf & " ORDER BY Descrizione"
        CaricaValoriControlli.CaricaCB(DCConservazione, sql, "Descrizione", "ID")

        On Error GoTo L0
        ' With Resume Next active, a failing lookup leaves the combo text unchanged and the method
        ' ends normally.
        On Error Resume Next
        DCConservazione.Text = CaricaValoriControlli.CaricaValore("CespitiConservazione", "Descrizione", "ID", C_Conservazione)

        Exit Sub
L0:
        MsgBox(Err.Description)

    End Sub

    ''' <summary>
    ''' Export: fills the template, hides Excel, then saves the workbook under a title-based name
    ''' and releases the recordsets through Salva.
    ''' </summary>
    Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
        Call EsportaInExcel()
        MyXl.Application.Visible = False
        Call Salva()
    End Sub

    ''' <summary>
    ''' Opens the Cespiti.xlsx template from the temp folder, focuses its "Cespite" sheet and sets
    ''' Times New Roman 8 for every cell. It then writes the row of Id_Cespite into fixed cells
    ''' addressed as (row, column). Keys are written as looked-up descriptions rather than raw ids.
    ''' </summary>
    Private Sub EsportaInExcel()
        Dim DatTra As Date
        Dim rs As ADODB.Recordset
        GetExcel(NomeFolderTemp & "\Cespiti.xlsx")
        MyXl.Application.Visible = True
        FocusSheet("Cespite")
        ' Selecting all cells makes the Selection.Font settings below apply to the whole sheet.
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

        ' From here on errors are skipped, so a failed read or lookup leaves that cell as the
        ' template had it and the export continues.
        On Error Resume Next
        rs = rrcd1
        rs.Open("select * from cespiti where idcespite = " & Id_Cespite, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then

            ' Row 2 holds the asset id in column B and the export date in column F.
            MyXl.Application.Cells(2, 2).Value = rs.Fields("idcespite").Value
            MyXl.Application.Cells(2, 6).Value = Today

            MyXl.Application.Cells(3, 2).Value = rs.Fields("Titolo").Value
            MyXl.Application.Cells(3, 6).Value = rs.Fields("Marca").Value

            MyXl.Application.Cells(4, 2).Value = rs.Fields("descrizione").Value
            MyXl.Application.Cells(5, 2).Value = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", rs.Fields("IdField").Value)
            MyXl.Application.Cells(5, 5).Value = CaricaValoriControlli.CaricaValore("Stati", "DescStato", "idStato", rs.Fields("idorigine").Value)

            MyXl.Application.Cells(6, 2).Value = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", rs.Fields("idprogetto").Value)

            ' The procedure cell is computed from the form's date boxes and Euro box, not from the
            ' recordset, so it matches what Visualizza loaded or the user has since edited.
            If Not IsNothing.IsNt(DataInProcedura.Text) Then
                DatTra = DateSerial(Year(CDate(DataInProcedura.Text)), Month(CDate(DataInProcedura.Text)), Microsoft.VisualBasic.DateAndTime.Day(CDate(DataInProcedura.Text)))
            Else
                If Not IsNothing.IsNt(DataTransazione.Text) Then
                    DatTra = DateSerial(Year(CDate(DataTransazione.Text)), Month(CDate(DataTransazione.Text)), Microsoft.VisualBasic.DateAndTime.Day(CDate(DataTransazione.Text)))
                Else
                    If Not IsNothing.IsNt(DataInstallazione.Text) Then
                        DatTra = DateSerial(Year(CDate(DataInstallazione.Text)), Month(CDate(DataInstallazione.Text)), Microsoft.VisualBasic.DateAndTime.Day(CDate(DataInstallazione.Text)))
                    Else
                        If Not IsNothing.IsNt(DataAcquisto.Text) Then
                            DatTra = DateSerial(Year(CDate(DataAcquisto.Text)), Month(CDate(DataAcquisto.Text)), Microsoft.VisualBasic.DateAndTime.Day(CDate(DataAcquisto.Text)))
                        End If
                    End If
                End If
            End If

            If Not IsNothing.IsNt(DatTra) Then
                C_Procedura = F_Procedura(CDbl(Euro.Text), "Euro", DatTra, 0, "")
            Else
                C_Procedura = F_Procedura(CDbl(Euro.Text), "Euro", Today, 0, "")
            End If
            If Not IsNothing.IsNt(C_Procedura) Then
                MyXl.Application.Cells(6, 8).Value = CaricaValoriControlli.CaricaValore("CespitiProceduraAcquisti", "Descrizione", "ID", C_Procedura)
            Else
                MyXl.Application.Cells(6, 8).Value = "Parametri valore, Valuta o data errati"
            End If
            ' Account cells show contoreport followed by nomeconto. Rows 7, 8 and 9 use idconto,
            ' idfondo and idcquota respectively.
            MyXl.Application.Cells(7, 2).Value = CaricaValoriControlli.CaricaValore("conti", "contoreport + ' ' + nomeconto", "idconto", rs.Fields("idconto").Value)


            MyXl.Application.Cells(8, 2).Value = CaricaValoriControlli.CaricaValore("conti", "contoreport + ' ' + nomeconto", "idconto", rs.Fields("idfondo").Value)

            MyXl.Application.Cells(9, 2).Value = CaricaValoriControlli.CaricaValore("conti", "contoreport + ' ' + nomeconto", "idconto", rs.Fields("idcquota").Value)


            MyXl.Application.Cells(10, 2).Value = rs.Fields("DataInizioProcedura").Value
            MyXl.Application.Cells(10, 4).Value = rs.Fields("DataAcquisto").Value
            MyXl.Application.Cells(10, 6).Value = rs.Fields("DataInstallazione").Value

            ' The contact is written as badge then company name, the reverse order of the combo in
            ' CaricaDcFornitori.
            MyXl.Application.Cells(10, 7).Value = CaricaValoriControlli.CaricaValore("contatti", "BADGE + ' ' + nomesocietà", "idcontatto", rs.Fields("idContatto").Value)

            MyXl.Application.Cells(11, 2).Value = CaricaValoriControlli.CaricaValore("CespitiConservazione", "Descrizione", "ID", rs.Fields("idcondizioni").Value)

            MyXl.Application.Cells(11, 6).Value = rs.Fields("NumeroFattura").Value

            MyXl.Application.Cells(13, 1).Value = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", rs.Fields("IdValuta").Value)

            ' Row 13 holds the numbers: unit price, quantity, amount, Euro value, transaction date
            ' and number, then the two depreciation figures in columns H and I.
            MyXl.Application.Cells(13, 2).Value = rs.Fields("PrezzoUnitario").Value
            MyXl.Application.Cells(13, 3).Value = rs.Fields("quantità").Value
            MyXl.Application.Cells(13, 4).Value = rs.Fields("importo").Value
            MyXl.Application.Cells(13, 5).Value = rs.Fields("Euro").Value
            MyXl.Application.Cells(13, 6).Value = rs.Fields("dataTransazione").Value
            ' Joins the transaction number and the city of idsede with " / ", e.g. 45 and a city
            ' give "45 / city".
            MyXl.Application.Cells(13, 7).Value = rs.Fields("numerotransazione").Value & " / " & CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", rs.Fields("idsede").Value)
            MyXl.Application.Cells(13, 8).Value = rs.Fields("QuotaAmm").Value
            MyXl.Application.Cells(13, 9).Value = rs.Fields("QuotaAmmAcc").Value

        End If
        rs.Close()
        rs = Nothing

        On Error Resume Next
        ' Excel is hidden again whether or not the row was found.
        MyXl.Application.Visible = False

    End Sub

    ''' <summary>
    ''' Builds one caption row at sheet row Rig. It merges A:B with a light fill and the caption
    ''' "Quota ammortamento su", merges C:E, fills F with "Fondo su", merges G:I, then draws thin
    ''' borders around and inside the block from row 16 to Rig. For Rig = 20 the merges are A20:B20,
    ''' C20:E20 and G20:I20, and the borders cover A16:I20.
    ''' </summary>
    Private Sub FormattaCelleCespite(ByRef Rig As Integer)

        xlSheet.Range("A" & Rig & ":B" & Rig & "").Select()
        With MyXl.Application.Selection
            .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
            .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlBottom
            .WrapText = False
            .Orientation = 0
            .AddIndent = False
            .IndentLevel = 0
            .ShrinkToFit = False
            .ReadingOrder = Microsoft.Office.Interop.Excel.Constants.xlContext
            ' MergeCells is cleared before Merge, so any earlier merge touching the range is
            ' undone and the new merge covers exactly these cells.
            .MergeCells = False
        End With
        MyXl.Application.Selection.Merge()
        With MyXl.Application.Selection.Interior
            .Pattern = Microsoft.Office.Interop.Excel.Constants.xlBoth
            .PatternColorIndex = Microsoft.Office.Interop.Excel.Constants.xlAutomatic
            .TintAndShade = 0.799981688894314
            .PatternTintAndShade = 0
        End With
        ' Reselecting A:B makes A{Rig} the active cell, which receives the caption.
        xlSheet.Range("A" & Rig & ":B" & Rig & "").Select()

        MyXl.Application.ActiveCell.FormulaR1C1 = "Quota ammortamento su"

        xlSheet.Range("C" & Rig & ":E" & Rig & "").Select()
        With MyXl.Application.Selection
            .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
            .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlBottom
            .WrapText = False
            .Orientation = 0
            .AddIndent = False
            .IndentLevel = 0
            .ShrinkToFit = False
            .ReadingOrder = Microsoft.Office.Interop.Excel.Constants.xlContext
            .MergeCells = False
        End With
        MyXl.Application.Selection.Merge()

        ' Selecting the single cell F{Rig} makes it both the filled cell and the active cell for
        ' "Fondo su".
        xlSheet.Range("F" & Rig & "").Select()
        With MyXl.Application.Selection.Interior
            .Pattern = Microsoft.Office.Interop.Excel.Constants.xlBoth
            .PatternColorIndex = Microsoft.Office.Interop.Excel.Constants.xlAutomatic
            .TintAndShade = 0.799981688894314
            .PatternTintAndShade = 0
        End With
        MyXl.Application.ActiveCell.FormulaR1C1 = "Fondo su"
        xlSheet.Range("G" & Rig & ":I" & Rig & "").Select()
        With MyXl.Application.Selection
            .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlCenter
            .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlBottom
            .WrapText = False
            .Orientation = 0
            .AddIndent = False
            .IndentLevel = 0
            .ShrinkToFit = False
            .ReadingOrder = Microsoft.Office.Interop.Excel.Constants.xlContext
            .MergeCells = False
        End With
        MyXl.Application.Selection.Merge()
        ' The border block always starts at row 16; diagonals are removed, and every outer edge
        ' and inner line is set thin and continuous.
        xlSheet.Range("A16:I" & Rig & "").Select()
        xlSheet.Range("G" & Rig & "").Activate()
        With MyXl.Application
            .Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlDiagonalDown).LineStyle = Microsoft.Office.Interop.Excel.Constants.xlNone
        End With
        With MyXl.Application
            .Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlDiagonalUp).LineStyle = Microsoft.Office.Interop.Excel.Constants.xlNone
        End With

        With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft)
            .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            .ColorIndex = 0
            .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
        End With
        With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop)
            .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            .ColorIndex = 0
            .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
        End With

        With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom)
            .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            .ColorIndex = 0
            .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
        End With
        With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight)
            .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            .ColorIndex = 0
            .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
        End With
        With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideVertical)
            .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            .ColorIndex = 0
            .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
        End With
        With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideHorizontal)
            .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            .ColorIndex = 0
            .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
        End With

    End Sub

    ''' <summary>
    ''' Hides Excel, saves the workbook as "Cespite" followed by the title box text, releases the
    ''' shared recordsets with Close_rrcd, and restores the default cursor.
    ''' </summary>
    Private Sub Salva()

        MyXl.Application.Visible = False

        SalvaXls("Cespite" & Titolo.Text)
        Call Close_rrcd()

        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub
    ''' <summary>
    ''' Fills the currency combo ordered by description, then shows the description of C_Valuta,
    ''' which defaults to 1001 when IsNothing.IsNt reports it empty.
    ''' </summary>
    Private Sub CaricaDcValute()

        If IsNothing.IsNt(C_Valuta) Then
            C_Valuta = 1001
        End If

        sql = "select ID, descrizione from Valute order by descrizione"
        CaricaValoriControlli.CaricaCB(DCValute, sql, "Descrizione", "ID")

        DCValute.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_Valuta)

    End Sub
    ''' <summary>
    ''' Runs on load before Visualizza, so C_Procedura still holds its initial value here.
    ''' Visualizza later replaces the box text with the computed procedure's description.
    ''' </summary>
    Private Sub CaricaDcProcAcq()
        If IsNothing.IsNt(C_Procedura) Then
            C_Procedura = 0
        End If
        sql = "SELECT  "
        sql = sql & vbCrLf & " ID, "
        sql = sql & vbCrLf & " Descrizione "
        sql = sql & vbCrLf & " From CespitiProceduraAcquisti "
        sql = sql & vbCrLf & " ORDER BY Descrizione"
        CaricaValoriControlli.CaricaCB(DcProcAcq, sql, "Descrizione", "ID")
        If Not IsNothing.IsNt(C_Procedura) Then
            DcProcAcq.Text = CaricaValoriControlli.CaricaValore("CespitiProceduraAcquisti", "Descrizione", "ID", C_Procedura)
        Else
            DcProcAcq.Text = "Parametri valore, Valuta o data errati"
        End If

    End Sub

    ''' <summary>
    ''' A commit with no SelectedValue changes nothing. Otherwise the chosen ID replaces C_Procedura
    ''' and focus moves on to the project combo.
    ''' </summary>
    Private Sub DcProcAcq_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProcAcq.SelectionChangeCommitted
        If DcProcAcq.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_Procedura = DcProcAcq.SelectedValue
        DcProcAcq.Text = DcProcAcq.GetItemText(DcProcAcq.SelectedItem)
        If Not IsNothing.IsNt(C_Procedura) Then
            DcProgettoL.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Clears the shared asset, transaction and branch ids so later forms do not reuse this asset,
    ''' then hands control back through Back_Form.
    ''' </summary>
    Private Sub CespitiStatoConservazione_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Id_Cespite = 0
        N_transizione = 0
        Sede_Passaggio = 0
        Call Back_Form()
    End Sub

    ''' <summary>
    ''' Stores the committed conservation state in C_Conservazione and moves focus to Command2,
    ''' whose click saves it.
    ''' </summary>
    Private Sub DcConservazione_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCConservazione.SelectionChangeCommitted
        If DCConservazione.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_Conservazione = DCConservazione.SelectedValue
        DCConservazione.Text = DCConservazione.GetItemText(DCConservazione.SelectedItem)
        If Not IsNothing.IsNt(C_Conservazione) Then
            Command2.Focus()
        End If

    End Sub
    ''' <summary>
    ''' Selects the whole text on entry, so typing replaces it.
    ''' </summary>
    Private Sub DcConservazione_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCConservazione.Enter
        With DCConservazione
            .Select(0, Len(DCConservazione.Text))
        End With
    End Sub

    ''' <summary>
    ''' Enter does not look up typed text. It restores the description of the stored C_Conservazione
    ''' and moves focus to Command2. KeyChar is written back unchanged, and Handled is set only for
    ''' KeyAscii 0.
    ''' </summary>
    Private Sub DcConservazione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DCConservazione.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = System.Windows.Forms.Keys.Return Then
            If Not IsNothing.IsNt(C_Conservazione) Then
                DCConservazione.Text = CaricaValoriControlli.CaricaValore("CespitiConservazione", "Descrizione", "ID", C_Conservazione)
                Command2.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Fills the project combo ordered by short title and shows C_Progetto's title. C_ProgettoAmm
    ''' only gets its 0 default here.
    ''' </summary>
    Private Sub CaricaDcProgettiL()

        If IsNothing.IsNt(C_Progetto) Then
            C_Progetto = 0
        End If
        If IsNothing.IsNt(C_ProgettoAmm) Then
            C_ProgettoAmm = 0
        End If
        sql = "Select id,titolobreve from progetti order by titolobreve"
        CaricaValoriControlli.CaricaCB(DcProgettoL, sql, "TitoloBreve", "id")

        On Error Resume Next
        DcProgettoL.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_Progetto)

    End Sub
    ''' <summary>
    ''' Fills the site combo ordered by city and shows the city of C_SedeAmm, which Visualizza took
    ''' from IdField.
    ''' </summary>
    Private Sub CaricaDcSedi()
        If IsNothing.IsNt(C_SedeAmm) Then
            C_SedeAmm = 0
        End If
        sql = "SELECT  "
        sql = sql & vbCrLf & " Idsede, "
        sql = sql & vbCrLf & " città "
        sql = sql & vbCrLf & " From elencosedi "
        sql = sql & vbCrLf & " ORDER BY città"
        CaricaValoriControlli.CaricaCB(DCSede, sql, "Città", "idsede")
        On Error Resume Next
        DCSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
    End Sub
    ''' <summary>
    ''' Order matters here. Labels are translated first, the procedure combo is filled before
    ''' Visualizza sets its text, and the remaining combo loaders run after Visualizza because each
    ''' resets its text from the C_ fields it filled. Resume Next lets a failing step fall through
    ''' to the later ones.
    ''' </summary>
    Private Sub CespitiStatoConservazione_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        ComboLingua.Visible = False
        ComboLingua.Text = Id_LinguaClient
        Call TraduciFormCespitiStatoConservazione()

        Call CaricaDcProcAcq()

        Call Visualizza()

        Call CaricaDcFornitori()
        Call CaricaDcProgettiL()
        Call CaricaDcSedi()
        Call CaricaDcConservazione()
        Call CaricaDcValute()

    End Sub
    ''' <summary>
    ''' Lists only contacts with idtipoanagrafica 2 or 10. Company name and badge are joined under
    ''' the alias nomesocietà so CaricaCB finds its display column, while the text then shown comes
    ''' from the plain nomesocietà column.
    ''' </summary>
    Private Sub CaricaDcFornitori()
        sql = "SELECT  "
        sql = sql & vbCrLf & " IdContatto, "
        sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
        sql = sql & vbCrLf & " From contatti C "
        sql = sql & vbCrLf & " where c.idtipoanagrafica = 2 or  c.idtipoanagrafica = 10"
        sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
        CaricaValoriControlli.CaricaCB(DCContatti, sql, "nomesocietà", "idcontatto")
        On Error Resume Next
        DCContatti.Text = CaricaValoriControlli.CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
    End Sub

    ''' <summary>
    ''' Close button: clears the same shared ids as FormClosed, which runs again when Me.Close
    ''' completes.
    ''' </summary>
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click

        Id_Cespite = 0
        Sede_Passaggio = 0
        N_transizione = 0
        Me.Close()
    End Sub

    ''' <summary>
    ''' Empty text is ignored. The translation itself reads Id_LinguaClient, not the combo's text.
    ''' </summary>
    Private Sub ComboLingua_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.SelectedIndexChanged
        If ComboLingua.Text = "" Then
            Exit Sub
        End If
        ComboLingua.Visible = False
        Call TraduciFormCespitiStatoConservazione()
    End Sub

    ''' <summary>
    ''' Offers EN, ES and IT, preselects the value returned by F_Lingua(""), and highlights it.
    ''' </summary>
    Private Sub ComboLingua_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.Enter
        On Error Resume Next
        With ComboLingua
            .Items.Clear()
            .Items.Add("EN")
            .Items.Add("ES")
            .Items.Add("IT")
        End With

        ComboLingua.Text = F_Lingua("")
        With ComboLingua
            .Select(0, Len(.Text))
        End With

    End Sub

    ''' <summary>
    ''' Enter (13) or Tab (9) with a non-empty choice hides the combo and reapplies the translation.
    ''' </summary>
    Private Sub ComboLingua_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboLingua.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If ComboLingua.Text <> "" Then
                ComboLingua.Visible = False
                Call TraduciFormCespitiStatoConservazione()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Sets every caption from Id_LinguaClient for EN, ES, PO and FR. Any other value, including
    ''' the IT offered by ComboLingua, falls to Case Else and gets the Italian texts.
    ''' </summary>
    Private Sub TraduciFormCespitiStatoConservazione()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Label21.Text = "Fixed Assets - Operational Conditions"
                Label6.Text = "Purchase procedures"
                lblLabels0.Text = "Invoice Nr."
                lblLabels1.Text = "BK Date"
                lblLabels10.Text = "Quantity"
                lblLabels11.Text = "Currency"
                lblLabels12.Text = "Model"
                lblLabels13.Text = "Deb/Creditor"
                lblLabels14.Text = "Project"
                lblLabels15.Text = "Inv. Date"
                lblLabels16.Text = "Purchase Date"
                lblLabels17.Text = "Start Procedure"
                lblLabels18.Text = "Field"
                lblLabels19.Text = "Branch"

                lblLabels2.Text = "Short Name"
                lblLabels3.Text = "Depr. Rate"
                lblLabels4.Text = "Unit Price"
                lblLabels5.Text = "BK Number"
                lblLabels6.Text = "Operational Conditions"
                lblLabels7.Text = "Euro"
                lblLabels8.Text = "Amount"
                lblLabels9.Text = "Depreciation Fund"

            Case "ES"
                Label21.Text = "Activos Fijos - Estado de conservación"
                Label6.Text = "Procedimientos de compra"
                lblLabels0.Text = "Factura Nr."
                lblLabels1.Text = "BK Fecha"
                lblLabels10.Text = "Cantidad"
                lblLabels11.Text = "Moneda"
                lblLabels12.Text = "Marca:"
                lblLabels13.Text = "Deb/Acreedor"
                lblLabels14.Text = "Proyecto"
                lblLabels15.Text = "Fecha Fact."
                lblLabels16.Text = "Fecha de compra"
                lblLabels17.Text = "Inicio Procedimiento"
                lblLabels18.Text = "Oficina cargado"
                lblLabels19.Text = "Rama"

                lblLabels2.Text = "Título abreviado"
                lblLabels3.Text = "% amortización"
                lblLabels4.Text = "Precio Unitario"
                lblLabels5.Text = "Número De Reg"
                lblLabels6.Text = "Conservación"
                lblLabels7.Text = "Euro"
                lblLabels8.Text = "Importe"
                lblLabels9.Text = "Fondo de Amortización"

            Case "PO"
                Label21.Text = "Imobilizado - Conservação"
                Label6.Text = "Procedim. de Compra"
                lblLabels0.Text = "Factura Nr."
                lblLabels1.Text = "BK Data"
                lblLabels10.Text = "Quantidade"
                lblLabels11.Text = "Moeda"
                lblLabels12.Text = "Marca:"
                lblLabels13.Text = "Cre/Devedores"
                lblLabels14.Text = "Projeto"
                lblLabels15.Text = "Data Fatura"
                lblLabels16.Text = "Data De Compra"
                lblLabels17.Text = "Iniciar Processo"
                lblLabels18.Text = "Filial debitado"
                lblLabels19.Text = "Filial"

                lblLabels2.Text = "Título curto"
                lblLabels3.Text = "% amortização"
                lblLabels4.Text = "Preço Unitário"
                lblLabels5.Text = "Nº de registro"
                lblLabels6.Text = "Conservação"
                lblLabels7.Text = "Euro"
                lblLabels8.Text = "Valor"
                lblLabels9.Text = "Fundo de Depreciação"

            Case "FR"

                Label21.Text = "Immobilisations - Conservation"
                Label6.Text = "Procédures d'achat"
                lblLabels0.Text = "Facture Nr."
                lblLabels1.Text = "Date de BK"
                lblLabels10.Text = "Quantité"
                lblLabels11.Text = "Devise"
                lblLabels12.Text = "Marque"
                lblLabels13.Text = "Déb/Créancier"
                lblLabels14.Text = "Projet"
                lblLabels15.Text = "Date F."
                lblLabels16.Text = "Date D'Achat"
                lblLabels17.Text = "Démarrage Procédure"
                lblLabels18.Text = "Branche débité"
                lblLabels19.Text = "Branche"

                lblLabels2.Text = "Titre abrégé"
                lblLabels3.Text = "% amortissement"
                lblLabels4.Text = "Prix ​​Unitaire"
                lblLabels5.Text = "Numéro"

                lblLabels6.Text = "Préservation"
                lblLabels7.Text = "Euro"
                lblLabels8.Text = "Montant"
                lblLabels9.Text = "Fonds d'amortissement"

            Case Else
                Label21.Text = "Cespiti - Stato di conservazione"
                Label6.Text = "Proc.Acquisto"
                lblLabels0.Text = "Nr. Fattura"
                lblLabels1.Text = "Data Pn"
                lblLabels10.Text = "Quantità"
                lblLabels11.Text = "Valuta"
                lblLabels12.Text = "Marca:"
                lblLabels13.Text = "Fornitore"
                lblLabels14.Text = "Progetto"
                lblLabels15.Text = "Data Fattura"
                lblLabels16.Text = "Data Acquisto"
                lblLabels17.Text = "Inizio Procedura"
                lblLabels18.Text = "Field"
                lblLabels19.Text = "Sede"

                lblLabels2.Text = "Titolo breve"
                lblLabels3.Text = "Quota Amm."
                lblLabels4.Text = "Prezzo Unitario"
                lblLabels5.Text = "Numero PN"
                lblLabels6.Text = "Conservazione"
                lblLabels7.Text = "Euro"
                lblLabels8.Text = "Importo"
                lblLabels9.Text = "Quota Amm. Acc."

        End Select

    End Sub


End Class
