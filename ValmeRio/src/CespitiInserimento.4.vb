' Fills the "Cespite" sheet of an Excel workbook in the temp folder with one asset record read
' through the shared recordset rrcd1, plus text looked up from related tables and a purchase
' procedure picked from the form's fields. The export opens the workbook, formats all cells,
' writes fixed cell positions, then closes and replaces rrcd1 so the next call can reopen it.
' Salva hides Excel, saves the workbook under a name built from the asset title and releases the
' shared recordsets. The remaining handlers let the user confirm a date in the transaction-date
' box with Enter or Tab.
Imports ADODB

Partial Class CespitiInserimento
    Inherits System.Windows.Forms.Form

    Private Sub EsportaInExcel()

        Dim M_DataObbligoRegistrazione As Date
        ' The workbook path is the temp folder plus the fixed name Cespiti.xlsx, and every
        ' following cell write targets the sheet focused just after.
        GestisciExcel.GetExcel(NomeFolderTemp & "\" & "Cespiti.xlsx")
        GestisciExcel.MyXl.Application.Visible = True
        GestisciExcel.FocusSheet("Cespite")

        ' Selecting every cell first means the font settings below, applied to
        ' Application.Selection, reach the whole sheet and not a single cell.
        With GestisciExcel.MyXl.Application.Cells
            .Select()
            .WrapText = False
            .VerticalAlignment = Excel.Constants.xlCenter
        End With
        GestisciExcel.xlSheet.Range("A1", Reflection.Missing.Value).Activate()

        With GestisciExcel.MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With

        With GestisciExcel.MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With



        'Condizione Preliminare: il Cespite deve avere una data di ingresso o transazione originaria

        On Error Resume Next

        ' From the On Error Resume Next above onward, any failing step is skipped and execution
        ' continues with the next line, so one bad lookup or conversion leaves its cell unchanged
        ' and the rest is still written. The record is filtered by the form's Id_Cespite.
        rrcd1.Open("select * from cespiti where idcespite = " & Id_Cespite, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' When no asset matches, no cells are written and control goes straight to closing the
        ' recordset.
        If rrcd1.EOF Then

        Else
            'idcespite
            GestisciExcel.MyXl.Application.Cells(2, 2).Value = rrcd1.Fields("idcespite").Value
            'DataAggiornamento
            GestisciExcel.MyXl.Application.Cells(2, 6).Value = Today
            'titolo
            GestisciExcel.MyXl.Application.Cells(3, 2).Value = rrcd1.Fields("Titolo").Value
            'marca
            GestisciExcel.MyXl.Application.Cells(3, 6).Value = rrcd1.Fields("Marca").Value
            'descrizione
            GestisciExcel.MyXl.Application.Cells(4, 2).Value = rrcd1.Fields("descrizione").Value

            'sede
            GestisciExcel.MyXl.Application.Cells(5, 2).Value = CaricaValore("elencosedi", "città", "idsede", rrcd1.Fields("idsede").Value)

            'origine
            GestisciExcel.MyXl.Application.Cells(5, 5).Value = CaricaValore("Stati", "DescStato", "idStato", rrcd1.Fields("idorigine").Value)

            'progetto
            GestisciExcel.MyXl.Application.Cells(6, 2).Value = CaricaValore("progetti", "titolobreve", "id", rrcd1.Fields("idprogetto").Value)

            'IMPORTANTE SERVE PER ASSEGNARE LA PROCEDURA!!!
            If Not IsNt(DataInProcedura.Text) Then
                ' Dates are tried in the order procedure, transaction, installation, purchase, and
                ' the first non-empty box wins. DateSerial rebuilds the value from year, month and
                ' day, so any time part typed in the box is dropped.
                M_DataObbligoRegistrazione = DateSerial(Year(CDate(DataInProcedura.Text)), Month(CDate(DataInProcedura.Text)), Day(CDate(DataInProcedura.Text)))
            ElseIf (Not IsNt(DataTransazione.Text)) Then
                M_DataObbligoRegistrazione = DateSerial(Year(CDate(DataTransazione.Text)), Month(CDate(DataTransazione.Text)), Day(CDate(DataTransazione.Text)))
            ElseIf (Not IsNt(DataInstallazione.Text)) Then
                M_DataObbligoRegistrazione = DateSerial(Year(CDate(DataInstallazione.Text)), Month(CDate(DataInstallazione.Text)), Day(CDate(DataInstallazione.Text)))
            ElseIf (Not IsNt(DataAcquisto.Text)) Then
                M_DataObbligoRegistrazione = DateSerial(Year(CDate(DataAcquisto.Text)), Month(CDate(DataAcquisto.Text)), Day(CDate(DataAcquisto.Text)))
            End If

            ' If none of the four boxes held a date the variable keeps the default Date value.
            ' Whichever branch runs, F_Procedura receives the form's Euro amount, the currency
            ' "Euro", the chosen date (or Today in the Else branch), 1, and the funder reached
            ' from the record's project id.
            If Not IsNt(M_DataObbligoRegistrazione) Then
                C_Procedura = F_Procedura(CDbl(Euro.Text), "Euro", M_DataObbligoRegistrazione, 1, F_Finanziatore(F_IdFinanziatore(rrcd1.Fields("idprogetto").Value)))
            Else : C_Procedura = F_Procedura(CDbl(Euro.Text), "Euro", Today, 1, F_Finanziatore(F_IdFinanziatore(rrcd1.Fields("idprogetto").Value)))
            End If

            ' A procedure id is written as its description from CespitiProceduraAcquisti.
            ' Otherwise cell H6 gets an error text naming value, currency or date as the likely
            ' cause.
            If Not IsNt(C_Procedura) Then
                GestisciExcel.MyXl.Application.Cells(6, 8).Value = CaricaValore("CespitiProceduraAcquisti", "Descrizione", "ID", C_Procedura)
            Else : GestisciExcel.MyXl.Application.Cells(6, 8).Value = "Parametri valore, Valuta o data errati"
            End If

            'conto
            GestisciExcel.MyXl.Application.Cells(7, 2).Value = CaricaValore("conti", "contoreport + ' ' + nomeconto", "idconto", rrcd1.Fields("idconto").Value)

            'fondo
            GestisciExcel.MyXl.Application.Cells(8, 2).Value = CaricaValore("conti", "contoreport + ' ' + nomeconto", "idconto", rrcd1.Fields("idfondo").Value)

            'conto quota
            GestisciExcel.MyXl.Application.Cells(9, 2).Value = CaricaValore("conti", "contoreport + ' ' + nomeconto", "idconto", rrcd1.Fields("idcquota").Value)

            'DataInizioProcedura
            GestisciExcel.MyXl.Application.Cells(10, 2).Value = rrcd1.Fields("DataInizioProcedura").Value
            'DataPagamento
            GestisciExcel.MyXl.Application.Cells(10, 4).Value = rrcd1.Fields("DataAcquisto").Value
            'DataInstallazione
            GestisciExcel.MyXl.Application.Cells(10, 6).Value = rrcd1.Fields("DataInstallazione").Value

            'contatto
            GestisciExcel.MyXl.Application.Cells(10, 7).Value = CaricaValore("contatti", "BADGE + ' ' + nomesocietà", "idcontatto", rrcd1.Fields("idContatto").Value)

            'condizioni Dello Stato
            GestisciExcel.MyXl.Application.Cells(11, 2).Value = CaricaValore("CespitiConservazione", "Descrizione", "ID", rrcd1.Fields("idcondizioni").Value)

            'Numero Fattura 
            GestisciExcel.MyXl.Application.Cells(11, 6).Value = rrcd1.Fields("NumeroFattura").Value

            'Valuta
            GestisciExcel.MyXl.Application.Cells(13, 1).Value = CaricaValore("valute", "descrizione", "id", rrcd1.Fields("IdValuta").Value)
            'P = Prezzo Unitario
            GestisciExcel.MyXl.Application.Cells(13, 2).Value = rrcd1.Fields("PrezzoUnitario").Value
            'Q = Quantità
            GestisciExcel.MyXl.Application.Cells(13, 3).Value = rrcd1.Fields("quantità").Value
            'importo
            GestisciExcel.MyXl.Application.Cells(13, 4).Value = rrcd1.Fields("importo").Value
            'EuroCorrispondente
            GestisciExcel.MyXl.Application.Cells(13, 5).Value = rrcd1.Fields("Euro").Value

            'DataTransazione
            GestisciExcel.MyXl.Application.Cells(13, 6).Value = rrcd1.Fields("dataTransazione").Value
            'Numero Transazione
            GestisciExcel.MyXl.Application.Cells(13, 7).Value = rrcd1.Fields("numerotransazione").Value & " / " & CaricaValore("elencosedi", "città", "idsede", rrcd1.Fields("idsede").Value)

            'quota parte ammortizzabile
            GestisciExcel.MyXl.Application.Cells(13, 8).Value = rrcd1.Fields("QuotaAmm").Value

            'quota parte di accessorio
            GestisciExcel.MyXl.Application.Cells(13, 9).Value = rrcd1.Fields("QuotaAmmAcc").Value

        End If

        'chiusura Record Set
        rrcd1.Close()
        ' After Close the object is replaced by a new Recordset, leaving rrcd1 closed and ready
        ' for the next Open on the shared connection.
        rrcd1 = New Recordset

        ' Excel was shown while the cells were filled and is hidden again at the end.
        GestisciExcel.MyXl.Application.Visible = False
    End Sub

    ''' <summary>
    ''' Saves the workbook and then resets the cursor and calls Close_rrcd, so it is meant to run
    ''' after the export has finished writing.
    ''' </summary>
    Private Sub Salva()
        Dim NomeFile As String

        MyXl.Application.Visible = False
        ' The file name is "Cespite" followed by the title text as typed. For example, the title
        ' "PC01" gives "CespitePC01".
        NomeFile = "Cespite" & Titolo.Text

        SalvaXls(NomeFile)

        Me.Cursor = Cursors.Default
        Close_rrcd()
    End Sub

    ''' <summary>
    ''' Only Enter and Tab trigger validation, and their Keys values (13 and 9) match the ASCII
    ''' codes compared here. Every other key passes through unchanged.
    ''' </summary>
    Private Sub Datatransazione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataTransazione.KeyPress
        Dim Cancel As Boolean
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim appoggio As String

        If KeyAscii = System.Windows.Forms.Keys.Return Or KeyAscii = System.Windows.Forms.Keys.Tab Then
            appoggio = DataTransazione.Text
            ' The text is copied into appoggio so Formatta_data can work on the copy, and the box
            ' is only overwritten in the Cancel branch.
            Call Formatta_data(appoggio, Cancel)
            ' When no Cancel is reported and the text is not empty, the whole text is reselected
            ' and focus stays in the box.
            If Cancel = False And IsNt(appoggio) = False Then
                With DataTransazione
                    .Select(0, Len(.Text))
                End With
                DataTransazione.Focus()
            ElseIf Cancel = True Then
                DataTransazione.Text = appoggio
                ' A formatted date earlier than LaDataDef is rejected by clearing the box. An
                ' accepted date moves focus on to the project control DcProgettoL.
                If CDate(DataTransazione.Text) < LaDataDef Then
                    DataTransazione.Text = ""
                Else
                    DcProgettoL.Focus()
                End If
            End If
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Selecting the full text when the box gains focus lets a new date replace the old one instead
    ''' of being inserted into it.
    ''' </summary>
    Private Sub Datatransazione_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataTransazione.Enter
        With DataTransazione
            .Select(0, Len(.Text))
        End With
    End Sub

End Class
