' Fills the "Cespite" sheet of an Excel workbook in the temp folder with one asset's data, read
' from the database connection `cn`. It sets a font on the whole sheet, then writes a header block
' in rows 2–13 from the asset's `cespiti` record, looking up related descriptions with
' `CaricaValore`. It then writes the detail rows from the query in `StringaExportDataGrid1`,
' starting at row 16 with two rows per record. Form text boxes supply the reference date and the
' totals used for the percentages, and the class field `C_rig` counts the detail records written.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Interop

Partial Friend Class CespitiCorrezione
    Inherits System.Windows.Forms.Form
#Region "Variabili Campi Form"
#End Region
#Region "Variabili Private"
#End Region
    Private Sub EsportaInExcel()
        ' The workbook must be opened before `FocusSheet` and the cell writes, because everything
        ' below goes through `MyXl` and `xlSheet`.
        GetExcel(NomeFolderTemp & "\Cespiti.xlsx")
        MyXl.Application.Visible = True
        FocusSheet("Cespite")
        With MyXl
            ' Selects every cell so the font settings below apply to the whole sheet before any
            ' value is written.
            .Application.Cells.Select()
            xlSheet.Range("A1", System.Reflection.Missing.Value).Activate()
            With .Application.Selection.Font
                .Name = "Times New Roman"
                .Strikethrough = False
                .Superscript = False
                .Subscript = False
                .OutlineFont = False
                .Shadow = False
                .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
            End With
            With .Application.Selection.Font
                .Name = "Times New Roman"
                .Size = 8
                .Strikethrough = False
                .Superscript = False
                .Subscript = False
                .OutlineFont = False
                .Shadow = False
                .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
            End With
        End With
        ' From here on, any runtime error is skipped and execution goes on with the next
        ' statement, so a missing field or a failed lookup leaves that cell unchanged instead of
        ' stopping the export.
        On Error Resume Next
        'Popolo Testata (valori singoli)
        rrcd1.Open("select * from cespiti where idcespite = " & Id_Cespite, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rrcd1.EOF Then
            With MyXl
                .Application.Cells(2, 2).Value = rrcd1.Fields("idcespite").Value
                .Application.Cells(2, 6).Value = Today
                .Application.Cells(3, 2).Value = rrcd1.Fields("Titolo").Value
                .Application.Cells(3, 6).Value = rrcd1.Fields("Marca").Value
                .Application.Cells(4, 2).Value = rrcd1.Fields("descrizione").Value
                ' Each `CaricaValore` call passes a table, the expression to return, the key
                ' column and the key value, so the sheet shows descriptions instead of raw ids.
                .Application.Cells(5, 2).Value = CaricaValore("elencosedi", "città", "idsede", rrcd1.Fields("IdField").Value)
                .Application.Cells(5, 5).Value = CaricaValore("Stati", "DescStato", "idStato", rrcd1.Fields("Idorigine").Value)
                .Application.Cells(6, 2).Value = CaricaValore("progetti", "titolobreve", "id", rrcd1.Fields("idprogetto").Value)
                Dim DataProcedura As Date
                ' Takes the first date box that is not empty, in this order: procedure start,
                ' transaction, installation, purchase. `DateSerial` rebuilds the date from its
                ' year, month and day, which drops any time part.
                If Not IsNt(DataInProcedura.Text) Then
                    DataProcedura = DateSerial(Year(DataInProcedura.Text), Month(DataInProcedura.Text), Microsoft.VisualBasic.Day(DataInProcedura.Text))
                ElseIf Not IsNt(DataTransazione.Text) Then
                    DataProcedura = DateSerial(Year(DataTransazione.Text), Month(DataTransazione.Text), Microsoft.VisualBasic.Day(DataTransazione.Text))
                ElseIf Not IsNt(DataInstallazione.Text) Then
                    DataProcedura = DateSerial(Year(DataInstallazione.Text), Month(DataInstallazione.Text), Microsoft.VisualBasic.Day(DataInstallazione.Text))
                ElseIf Not IsNt(DataAcquisto.Text) Then
                    DataProcedura = DateSerial(Year(DataAcquisto.Text), Month(DataAcquisto.Text), Microsoft.VisualBasic.Day(DataAcquisto.Text))
                End If
                ' When no reference date was found, `F_Procedura` is called with today's date
                ' instead.
                If Not IsNt(DataProcedura) Then
                    C_Procedura = F_Procedura(CDbl(Euro.Text), "Euro", DataProcedura, 1, F_Finanziatore(F_IdFinanziatore(rrcd1.Fields("idprogetto").Value)))
                Else
                    C_Procedura = F_Procedura(CDbl(Euro.Text), "Euro", Today, 1, F_Finanziatore(F_IdFinanziatore(rrcd1.Fields("idprogetto").Value)))
                End If
                ' An empty procedure id means `F_Procedura` found no match for the value, currency
                ' or date, so the cell shows an error message instead of a description.
                If Not IsNt(C_Procedura) Then
                    MyXl.Application.Cells(6, 8).Value = CaricaValore("CespitiProceduraAcquisti", "Descrizione", "ID", C_Procedura)
                Else
                    MyXl.Application.Cells(6, 8).Value = "Parametri valore, Valuta o data errati"
                End If
                ' Rows 7–9 show three accounts (main account, fund and quota) as report code and
                ' name, all looked up in the same `conti` table.
                MyXl.Application.Cells(7, 2).Value = CaricaValore("conti", "contoreport + ' ' + nomeconto", "idconto", rrcd1.Fields("idconto").Value)
                MyXl.Application.Cells(8, 2).Value = CaricaValore("conti", "contoreport + ' ' + nomeconto", "idconto", rrcd1.Fields("idfondo").Value)
                MyXl.Application.Cells(9, 2).Value = CaricaValore("conti", "contoreport + ' ' + nomeconto", "idconto", rrcd1.Fields("idcquota").Value)
                MyXl.Application.Cells(10, 2).Value = rrcd1.Fields("DataInizioProcedura").Value
                MyXl.Application.Cells(10, 4).Value = rrcd1.Fields("DataAcquisto").Value
                MyXl.Application.Cells(10, 6).Value = rrcd1.Fields("DataInstallazione").Value
                MyXl.Application.Cells(10, 7).Value = CaricaValore("contatti", "BADGE + ' ' + nomesocietà", "idcontatto", rrcd1.Fields("idContatto").Value)
                MyXl.Application.Cells(11, 2).Value = CaricaValore("CespitiConservazione", "Descrizione", "ID", rrcd1.Fields("idcondizioni").Value)
                MyXl.Application.Cells(11, 6).Value = rrcd1.Fields("NumeroFattura").Value
                MyXl.Application.Cells(13, 1).Value = CaricaValore("valute", "descrizione", "id", rrcd1.Fields("IdValuta").Value)
                MyXl.Application.Cells(13, 2).Value = rrcd1.Fields("PrezzoUnitario").Value
                MyXl.Application.Cells(13, 3).Value = rrcd1.Fields("quantità").Value
                MyXl.Application.Cells(13, 4).Value = rrcd1.Fields("importo").Value
                MyXl.Application.Cells(13, 5).Value = rrcd1.Fields("Euro").Value
                MyXl.Application.Cells(13, 6).Value = rrcd1.Fields("dataTransazione").Value
                MyXl.Application.Cells(13, 7).Value = rrcd1.Fields("numerotransazione").Value & " / " & CaricaValore("elencosedi", "città", "idsede", rrcd1.Fields("idsede").Value)
                MyXl.Application.Cells(13, 8).Value = rrcd1.Fields("QuotaAmm").Value
                MyXl.Application.Cells(13, 9).Value = rrcd1.Fields("QuotaAmmAcc").Value
            End With
        End If
        rrcd1.Close()

        'popolo dettaglio cespiti
        On Error Resume Next
        ' The row counter is incremented before each write, so the first detail record starts at
        ' row 16.
        Dim rig As Integer = 15
        On Error Resume Next
        Dim Rs1 As ADODB.Recordset = New ADODB.Recordset
        Dim colonna As Integer
        Rs1.Open(StringaExportDataGrid1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        While Not Rs1.EOF
            ' `C_rig` is a class-level counter that keeps growing across calls, because it is
            ' never reset here.
            C_rig = C_rig + 1
            colonna = 0
            rig = rig + 1
            With Rs1
                MyXl.Application.Cells(rig, 1).Value = .Fields("Datainizio").Value & " al " & .Fields("DataFine").Value
                ' Gives the year's residual as a percentage of the total amount, rounded to two
                ' decimals. For example, a residual of 250 against an amount of 1000 writes 25.
                If Not IsNt(Importo.Text) Then MyXl.Application.Cells(rig, 2).Value = System.Math.Round(((.Fields("residuoanno").Value / CDbl(Importo.Text)) * 100), 2)
                ' Gives the same percentage in euro, using `residuoannoeuro` against the euro
                ' total.
                If Not IsNt(Euro.Text) Then MyXl.Application.Cells(rig, 3).Value = System.Math.Round(((.Fields("residuoannoeuro").Value / CDbl(Euro.Text)) * 100), 2)
                MyXl.Application.Cells(rig, 4).Value = .Fields("residuoanno").Value
                MyXl.Application.Cells(rig, 5).Value = .Fields("residuoannoeuro").Value
                MyXl.Application.Cells(rig, 6).Value = .Fields("dataTransazione").Value
                MyXl.Application.Cells(rig, 7).Value = .Fields("numerotransazione").Value & "/" & CaricaValore("elencosedi", "città", "idsede", .Fields("idsede").Value)
                MyXl.Application.Cells(rig, 8).Value = CaricaValore("progetti", "titolobreve", "id", .Fields("idprogetto").Value)
                ' Each record takes two rows: the first row holds the period, amounts and
                ' transaction; the second holds the quota and fund accounts. A record that starts
                ' on row 16 therefore ends on row 17, and the next record starts on row 18.
                rig = rig + 1
                MyXl.Application.Cells(rig, 3).Value = CaricaValore("conti", "contoreport + ' ' + nomeconto", "idconto", .Fields("idcquota").Value)
                MyXl.Application.Cells(rig, 7).Value = CaricaValore("conti", "contoreport + ' ' + nomeconto", "idconto", .Fields("idfondo").Value)
                ' Formats the cells from the second row of the pair. The extra parentheses pass
                ' `rig` by value, so `FormattaCelleCespite` cannot change the row counter.
                FormattaCelleCespite((rig))
            End With
            Rs1.MoveNext()
        End While
        Rs1.Close()
        ' Hides Excel again once all the rows are written.
        MyXl.Application.Visible = False
    End Sub
End Class
