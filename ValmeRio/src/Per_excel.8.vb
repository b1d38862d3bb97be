' Fills a multi-sheet Excel balance workbook for a date range and saves it under a new name. The
' workbook is opened through GetExcel from Bilancio.xlsx in NomeFolderTemp. For each sheet the
' code focuses it with FocusSheet, sets every cell to Times New Roman 8, then calls a routine that
' fills it, picking the MSC or the default routine by IsLd keys. IsNt checks on the project, site
' and state arguments decide whether only the main Bilancio sheet is built or the whole chain of
' detail sheets follows. The called routines share state not declared here (MyXl, xlSheet,
' TblInput, NomeTabExc), and Close_rrcd runs between most sheets. Errors are shown in a message
' box and execution resumes, so the save is still reached after a failure.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop.Excel.XlUnderlineStyle



Partial Module Per_excel
    ''' <summary>
    ''' Builds the main Bilancio sheet for DataInizio to DataFine. The detail sheets are added only
    ''' when IsNt returns True for all three of C_Progetto, C_Sede and C_Stato, because each False
    ''' branch is empty. The sheet order is fixed: Bilancio, optional attachments, BilancioBItems,
    ''' Utility, OneriProventiProgetti, Anticipazioni, Introiti, SaldiFinanziariProgetti,
    ''' TrasferimentiAiProgetti, OneriNonRendicontabili, suppliers, Rimanenze.
    ''' </summary>
    Public Sub Crea_Excel_Bilancio(ByRef DataInizio As DateTime, ByRef DataFine As DateTime, ByRef C_Progetto As Double, ByRef C_Sede As Double, ByRef C_Stato As Double)

        Dim DirBase As String = ""
        Dim Msg As String
        Dim NomeFileBilancio As String = ""
        Msg = ""
        Dim nomefile As String = ""
        Dim NomeCartella As String
        ' NomeCartella first holds the full workbook path for GetExcel, and later is reused to
        ' hold each sheet name.
        NomeCartella = NomeFolderTemp & "\Bilancio.xlsx"

        GetExcel(NomeCartella)
        'apre una scheda del bilancio del progetto da 0 oppure apre un copia di un modello del bilancio.

        On Error GoTo MyErr

        ' The MyErr handler is only armed after GetExcel, so an error inside GetExcel goes to the
        ' caller instead of the message box. Excel stays hidden while the sheet is selected and is
        ' shown again before formatting.
        MyXl.Application.Visible = False

        NomeCartella = "Bilancio"
        FocusSheet(NomeCartella)
        ' NomeTabExc is set only here, so it still says "Bilancio" while every later sheet is
        ' filled.
        NomeTabExc = "Bilancio"
        MyXl.Application.Visible = True
        ' Selecting all cells makes the Selection.Font blocks below apply to the whole sheet
        ' rather than one range. Each later sheet repeats this select-then-format step before its
        ' filler runs.
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()

        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = xlUnderlineStyleNone
        End With
        ' Together with the block above, this leaves every cell in Times New Roman size 8 with no
        ' underline, shadow, outline, strikethrough or sub/superscript.
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = xlUnderlineStyleNone
        End With

        ' Both MSC keys use the MSC layout for the main sheet. Any other configuration falls back
        ' to Excel_Bilancio.
        If IsLd("preparabilancioMSC") = True Then
            Excel_BilancioMSC(DataInizio, DataFine, C_Progetto, C_Sede, C_Stato)
        Else
            If IsLd("preparabilancioMSCcertificatori") = True Then
                Excel_BilancioMSC(DataInizio, DataFine, C_Progetto, C_Sede, C_Stato)
            Else
                Excel_Bilancio(DataInizio, DataFine, C_Progetto, C_Sede, C_Stato)
            End If
        End If

        On Error GoTo MyErr

        ' The empty True-less branches mean nothing below runs unless IsNt returns True for the
        ' project, then the site, then the state value. In that case execution jumps straight to
        ' the final Close_rrcd and save.
        If IsNt(C_Progetto) = False Then
        Else

            If IsNt(C_Sede) = False Then
            Else
                If IsNt(C_Stato) = False Then
                Else

                    ' Only the plain MSC key exports balances and VAT-account attachments. The MSC
                    ' certifier key gets neither set of attachments here, because it matches none
                    ' of the three keys tested.
                    If IsLd("preparabilancioMSC") = True Then
                        Crea_Excel_EsportaSaldi(DataInizio, DataFine)
                        On Error GoTo MyErr

                        Crea_Excel_AllegatiBilancio(DataInizio, DataFine)  'esporta i dettagli dei conti iva
                        On Error GoTo MyErr

                    Else
                        ' The BI and Donor keys produce the same attachments. When none of the
                        ' keys match, no attachment is created and the run moves on to the fixed
                        ' sheets.
                        If IsLd("preparabilancioBI") = True Then
                            Crea_Excel_AllegatiBilancioBI(DataInizio, DataFine)  'esporta i casi rendicontabili
                            On Error GoTo MyErr

                        Else
                            If IsLd("preparabilancioDonor") = True Then
                                Crea_Excel_AllegatiBilancioBI(DataInizio, DataFine)  'esporta i casi rendicontabili
                                On Error GoTo MyErr

                            End If
                        End If
                    End If
                    'schede 1 e 3


                    On Error GoTo MyErr
                    ' TblInput and the Close_rrcd state are reset here, so the sheets that follow
                    ' do not start from what the attachment routines left behind.
                    TblInput = ""
                    Close_rrcd()
                    ' Every configuration that reaches this point fills BilancioBItems, not only
                    ' the BI one.
                    NomeCartella = "BilancioBItems"   'se è BI deve fare anche questo
                    FocusSheet(NomeCartella)
                    MyXl.Application.Cells.Select()
                    xlSheet.Range("A1").Activate()

                    With MyXl.Application.Selection.Font
                        .NAME = "Times New Roman"
                        .Strikethrough = False
                        .Superscript = False
                        .Subscript = False
                        .OutlineFont = False
                        .Shadow = False
                        .Underline = xlUnderlineStyleNone
                    End With
                    With MyXl.Application.Selection.Font
                        .NAME = "Times New Roman"
                        .Size = 8
                        .Strikethrough = False
                        .Superscript = False
                        .Subscript = False
                        .OutlineFont = False
                        .Shadow = False
                        .Underline = xlUnderlineStyleNone
                    End With


                    ' Excel_Progetti fills whatever sheet FocusSheet left active. It must run
                    ' after FocusSheet and the formatting, or it would write into the previous
                    ' sheet.
                    Excel_Progetti(DataInizio, DataFine)

                    On Error GoTo MyErr

                    Close_rrcd()
                    NomeCartella = "Utility"
                    FocusSheet(NomeCartella)
                    MyXl.Application.Cells.Select()
                    xlSheet.Range("A1").Activate()

                    With MyXl.Application.Selection.Font
                        .NAME = "Times New Roman"
                        .Strikethrough = False
                        .Superscript = False
                        .Subscript = False
                        .OutlineFont = False
                        .Shadow = False
                        .Underline = xlUnderlineStyleNone
                    End With
                    With MyXl.Application.Selection.Font
                        .NAME = "Times New Roman"
                        .Size = 8
                        .Strikethrough = False
                        .Superscript = False
                        .Subscript = False
                        .OutlineFont = False
                        .Shadow = False
                        .Underline = xlUnderlineStyleNone
                    End With

                    ' No Close_rrcd is called between this filler and the next sheet, unlike most
                    ' other transitions.
                    Excel_Oneri_BIProgetto(DataInizio, DataFine)
                    On Error GoTo MyErr

                    NomeCartella = "OneriProventiProgetti"
                    FocusSheet(NomeCartella)

                    MyXl.Application.Cells.Select()
                    xlSheet.Range("A1").Activate()

                    With MyXl.Application.Selection.Font
                        .NAME = "Times New Roman"
                        .Strikethrough = False
                        .Superscript = False
                        .Subscript = False
                        .OutlineFont = False
                        .Shadow = False
                        .Underline = xlUnderlineStyleNone
                    End With
                    With MyXl.Application.Selection.Font
                        .NAME = "Times New Roman"
                        .Size = 8
                        .Strikethrough = False
                        .Superscript = False
                        .Subscript = False
                        .OutlineFont = False
                        .Shadow = False
                        .Underline = xlUnderlineStyleNone
                    End With

                    ' The same two MSC keys that chose the MSC main sheet also choose the MSC
                    ' costs layout. All other configurations use Excel_Oneri_BI.
                    If IsLd("preparabilancioMSC") = True Then
                        ExcelOneriMSC(DataInizio, DataFine)
                    Else
                        If IsLd("preparabilancioMSCcertificatori") = True Then
                            ExcelOneriMSC(DataInizio, DataFine)
                        Else
                            Excel_Oneri_BI(DataInizio, DataFine)
                        End If
                    End If
                    On Error GoTo MyErr
                    'anticipazioni
                    NomeCartella = "Anticipazioni"
                    FocusSheet(NomeCartella)
                    MyXl.Application.Cells.Select()
                    xlSheet.Range("A1").Activate()

                    With MyXl.Application.Selection.Font
                        .NAME = "Times New Roman"
                        .Strikethrough = False
                        .Superscript = False
                        .Subscript = False
                        .OutlineFont = False
                        .Shadow = False
                        .Underline = xlUnderlineStyleNone
                    End With
                    With MyXl.Application.Selection.Font
                        .NAME = "Times New Roman"
                        .Size = 8
                        .Strikethrough = False
                        .Superscript = False
                        .Subscript = False
                        .OutlineFont = False
                        .Shadow = False
                        .Underline = xlUnderlineStyleNone
                    End With


                    Excel_Anticipazioni(DataInizio, DataFine)
                    On Error GoTo MyErr

                    Close_rrcd()
                    'introiti
                    NomeCartella = "Introiti"
                    FocusSheet(NomeCartella)

                    MyXl.Application.Cells.Select()
                    xlSheet.Range("A1").Activate()

                    With MyXl.Application.Selection.Font
                        .NAME = "Times New Roman"
                        .Strikethrough = False
                        .Superscript = False
                        .Subscript = False
                        .OutlineFont = False
                        .Shadow = False
                        .Underline = xlUnderlineStyleNone
                    End With
                    With MyXl.Application.Selection.Font
                        .NAME = "Times New Roman"
                        .Size = 8
                        .Strikethrough = False
                        .Superscript = False
                        .Subscript = False
                        .OutlineFont = False
                        .Shadow = False
                        .Underline = xlUnderlineStyleNone
                    End With
                    ' For one company name pattern, matched case-insensitively through LCase and
                    ' Like with wildcards on both sides, the Introiti sheet is shown under a
                    ' different title.
                    If LCase(Nome_Azienda) Like "*evdarex*" Then
                        If MyXl.Application.Sheets("Introiti").NAME = "Crediti Donors" Then
                        Else
                            ' The rename happens after FocusSheet has already activated the sheet,
                            ' so Excel_Intrioti still writes to the renamed sheet.
                            MyXl.Application.Sheets("Introiti").NAME = "Crediti Donors"
                        End If
                    End If
                    Excel_Intrioti(DataInizio, DataFine)
                    Close_rrcd()
                    'saldi finanziari


                    On Error GoTo MyErr
                    NomeCartella = "SaldiFinanziariProgetti"
                    FocusSheet(NomeCartella)

                    MyXl.Application.Cells.Select()
                    xlSheet.Range("A1").Activate()

                    With MyXl.Application.Selection.Font
                        .NAME = "Times New Roman"
                        .Strikethrough = False
                        .Superscript = False
                        .Subscript = False
                        .OutlineFont = False
                        .Shadow = False
                        .Underline = xlUnderlineStyleNone
                    End With
                    With MyXl.Application.Selection.Font
                        .NAME = "Times New Roman"
                        .Size = 8
                        .Strikethrough = False
                        .Superscript = False
                        .Subscript = False
                        .OutlineFont = False
                        .Shadow = False
                        .Underline = xlUnderlineStyleNone
                    End With


                    ' Excel_Fin runs without its own Close_rrcd beforehand, so it relies on the
                    ' call that follows Excel_Intrioti.
                    Excel_Fin(DataInizio, DataFine)
                    Close_rrcd()

                    'trasferimenti
                    NomeCartella = "TrasferimentiAiProgetti"
                    FocusSheet(NomeCartella)

                    MyXl.Application.Cells.Select()
                    xlSheet.Range("A1").Activate()

                    With MyXl.Application.Selection.Font
                        .NAME = "Times New Roman"
                        .Strikethrough = False
                        .Superscript = False
                        .Subscript = False
                        .OutlineFont = False
                        .Shadow = False
                        .Underline = xlUnderlineStyleNone
                    End With
                    With MyXl.Application.Selection.Font
                        .NAME = "Times New Roman"
                        .Size = 8
                        .Strikethrough = False
                        .Superscript = False
                        .Subscript = False
                        .OutlineFont = False
                        .Shadow = False
                        .Underline = xlUnderlineStyleNone
                    End With

                    Excel_Fondi(DataInizio, DataFine)
                    Close_rrcd()
                    'oneri non rendicontabili
                    NomeCartella = "OneriNonRendicontabili"
                    FocusSheet(NomeCartella)

                    MyXl.Application.Cells.Select()
                    xlSheet.Range("A1").Activate()

                    With MyXl.Application.Selection.Font
                        .NAME = "Times New Roman"
                        .Strikethrough = False
                        .Superscript = False
                        .Subscript = False
                        .OutlineFont = False
                        .Shadow = False
                        .Underline = xlUnderlineStyleNone
                    End With
                    With MyXl.Application.Selection.Font
                        .NAME = "Times New Roman"
                        .Size = 8
                        .Strikethrough = False
                        .Superscript = False
                        .Subscript = False
                        .OutlineFont = False
                        .Shadow = False
                        .Underline = xlUnderlineStyleNone
                    End With

                    Excel_OneriNonRendicontabili(DataInizio, DataFine)
                    Close_rrcd()


                    'fornitori
                    Estrai_fornitori(DataInizio, DataFine, False)

                    ' The Rimanenze sheet is focused and formatted before it is renamed, so
                    ' FocusSheet and the Sheets lookups still find it by its template name.
                    NomeCartella = "Rimanenze"
                    FocusSheet(NomeCartella)

                    MyXl.Application.Cells.Select()
                    xlSheet.Range("A1").Activate()

                    With MyXl.Application.Selection.Font
                        .NAME = "Times New Roman"
                        .Strikethrough = False
                        .Superscript = False
                        .Subscript = False
                        .OutlineFont = False
                        .Shadow = False
                        .Underline = xlUnderlineStyleNone
                    End With
                    With MyXl.Application.Selection.Font
                        .NAME = "Times New Roman"
                        .Size = 8
                        .Strikethrough = False
                        .Superscript = False
                        .Subscript = False
                        .OutlineFont = False
                        .Shadow = False
                        .Underline = xlUnderlineStyleNone
                    End With

                    ' The title depends on the company name. The matching pattern gets "Debiti
                    ' Donors", and every other company gets "Rendiconti Presentati". Each rename
                    ' is skipped when the name already matches.
                    If LCase(Nome_Azienda) Like "*evdarex*" Then
                        If MyXl.Application.Sheets("Rimanenze").NAME = "Debiti Donors" Then
                        Else
                            MyXl.Application.Sheets("Rimanenze").NAME = "Debiti Donors"
                        End If

                    Else
                        If MyXl.Application.Sheets("Rimanenze").NAME = "Rendiconti Presentati" Then
                        Else

                            MyXl.Application.Sheets("Rimanenze").NAME = "Rendiconti Presentati"

                        End If

                    End If

                    Excel_Rimanenze(DataInizio, DataFine)
                End If

            End If
        End If
        ' This Close_rrcd runs on both paths, after the full chain or right after the main sheet
        ' alone.
        Close_rrcd()


        ' Excel is hidden before SalvaXls runs, so the user does not see the window change while
        ' it saves.
        MyXl.Application.Visible = False
        ' Mid(Msg, 2) drops the first character, so the first character of Msg is replaced by "C".
        ' For example, "XAB" becomes "CAB", which gives the file name "CABBilancio.xlsx".
        Msg = "C" & Mid(Msg, 2)
        NomeFileBilancio = Msg & "Bilancio.xlsx"
        ' SalvaXls gets only a file name with no folder, so where the file lands depends on
        ' SalvaXls.
        SalvaXls(NomeFileBilancio)
        ' Exit Sub keeps the normal path from falling into the MyErr handler below.
        Exit Sub
' Reached from any statement after the handler was armed, including errors that come back
' unhandled from called fillers. The repeated On Error GoTo MyErr lines keep this label as the
' active handler.
MyErr:
        MsgBox(Err.Description)
        ' Resume Next continues at the statement after the one that failed. For example, if
        ' Excel_Fin raises an error, the message is shown, Close_rrcd runs and
        ' TrasferimentiAiProgetti is still built and the file still saved.
        Resume Next

    End Sub
End Module
