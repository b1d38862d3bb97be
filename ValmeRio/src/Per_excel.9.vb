' Builds the donor balance workbook from the Bilancio.xlsx template in the temp folder. It first
' formats the Bilancio sheet and fills it through Excel_Bilancio. When the project, site and state
' codes all pass the IsNt tests, it goes on to fill a fixed series of further sheets. Each sheet
' is handled in the same order: FocusSheet selects it, every cell is set to 8-point Times New
' Roman, a filler routine writes it, and Close_rrcd usually follows before the next sheet. The
' shared values MemoryConto, memoryMastro, NomeTabExc and TblInput are reset or set along the way,
' and the workbook is hidden and saved through SalvaXls at the end.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports VB = Microsoft.VisualBasic

Partial Module Per_excel

    ''' <summary>
    ''' All five parameters are ByRef and are passed on unchanged, so any change a callee makes
    ''' reaches the caller; the period goes to almost every filler, while the three codes go only to
    ''' Excel_Bilancio and the IsNt tests.
    ''' </summary>
    Public Sub Crea_Excel_BilancioDonor(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef C_Progetto As Double, _
                                        ByRef C_Sede As Double, ByRef C_Stato As Double)

        ' Both shared values are emptied before any filler runs, so values left from an earlier
        ' report are not carried into this one.
        MemoryConto = ""
        memoryMastro = ""
        Dim PathPerNumPag2, percorso1 As String
        Dim lettera As String = ""
        Dim lettera1 As String = ""

        ' The folder value is joined with a literal backslash, so a folder that already ends in a
        ' separator would give a doubled one in the path.
        percorso1 = VariabiliComuni.NomeFolderTemp & "\Bilancio.xlsx"
        Call GetExcel(percorso1)

        ' Excel stays hidden only while the first sheet is formatted and is shown again just
        ' before Excel_Bilancio writes its data.
        MyXl.Application.Visible = False ' non visualizzo il foglio
        ' NomeTabExc is set to the same name the sheet was focused by, so the two stay matched for
        ' the Bilancio sheet only; the later sheets do not update it.
        Call FocusSheet("Bilancio")
        NomeTabExc = "Bilancio"

        ' Selecting every cell makes the Selection.Font blocks below apply to the whole sheet, and
        ' activating A1 only moves the active cell inside that selection without shrinking it.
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

        ' This block repeats the previous one and adds size 8, so after both the sheet is 8-point
        ' Times New Roman with no underline, strikethrough, shadow, outline or super/subscript;
        ' the same select-and-format pair is repeated for every sheet below.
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

        MyXl.Application.Visible = True ' visualizzo excel

        ' Excel_Bilancio always runs, whatever the codes are, and it is the only filler that
        ' receives the three codes.
        Call Excel_Bilancio(DataInizio, DataFine, C_Progetto, C_Sede, C_Stato)

        ' The nested tests let the export branch run only when IsNt returns True for C_Progetto,
        ' C_Sede and C_Stato alike; if any test fails, control goes straight to the final
        ' Close_rrcd and save, with only the Bilancio sheet filled.
        If IsNt(C_Progetto) = True Then ' solo se non sono in presenza di C Progetto != da 0

            ' solo se C_Progetto, C_Sede e C_Stato sono tutti e 3 uguali a 0 si effettua l'esportazione dei saldi finanziari
            If IsNt(C_Sede) = False Then

            ElseIf IsNt(C_Stato) = False Then

            Else

                '@@@@ chiamo sub per l'esportazione dei saldi finanziari
                Call Crea_Excel_EsportaSaldi(DataInizio, DataFine)
                ' TblInput is emptied after the balance export and before the project sheets are
                ' built.
                TblInput = ""
                Call Close_rrcd()

                '@@@@ live0311/2021 stampa progetti
                ' ********************************************
                ' Stampa Progetti
                ' ********************************************
                '@@@@ live1207 chiamo il nuovo bilancio con le stampe per i progetti
                Call FocusSheet("BilancioBItems")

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

                ' The project sheet is written with the period only, and Close_rrcd runs before
                ' the Utility sheet is focused.
                Call Excel_Progetti(DataInizio, DataFine)
                Call Close_rrcd()

                ' The Utility sheet is filled by Excel_Oneri_BIProgetto, and unlike most steps no
                ' Close_rrcd follows before the next sheet is focused.
                Call FocusSheet("Utility")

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

                Call Excel_Oneri_BIProgetto(DataInizio, DataFine)

                Call FocusSheet("OneriProventiProgetti")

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

                ' Both settings are read through IsLD and lowercased, so any casing of "true"
                ' counts; both flags lead to the same ExcelOneriMSC call, and any other value,
                ' empty included, falls back to Excel_Oneri_BI.
                If LCase(IsLD("preparabilancioMSC")) = "true" Then
                    ' sono nella preparazione bilancio Msc
                    ' pertanto mi devo posizionare anche nella preparazione del bilancio collegato per vedere se qualcuno ha fatto il conto spesa/ricavo
                    ' ed escludere tali conti dal bilancio
                    Call ExcelOneriMSC(DataInizio, DataFine)

                ElseIf LCase(IsLD("preparabilancioMSCcertificatori")) = "true" Then
                    ' sono nella preparazione dei bilanci da presentare agli enti certificatori
                    ' pertanto mi devo posizionare ANCHE nella preparazione del bilancio collegato per vedere se qualcuno ha fatto il conto spesa/ricavo
                    ' ed escludere tali conti dal bilancio
                    Call ExcelOneriMSC(DataInizio, DataFine)
                Else
                    ' non sono nella preparazione del bilancio collegato pertanto non mi posiziono ma leggo solo gli oneri come se non ci fosse nessun BB
                    Call Excel_Oneri_BI(DataInizio, DataFine)
                End If

                Call FocusSheet("Anticipazioni")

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


                Call Excel_Anticipazioni(DataInizio, DataFine)
                ' Close_rrcd is called twice in a row at this point, once after the advances sheet
                ' and once more before the income sheet is focused.
                Call Close_rrcd()

                Call Close_rrcd()

                ' **************************************************
                ' Stampa introiti
                ' **************************************************
                Call FocusSheet("Introiti")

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

                '@@@@20076 modifico la nomemclatura sul foglio in questo modo posso ritrovarlo in excel allegati
                If LCase(ApriDbSede.Nome_Azienda) Like "*evdarex*" Then
                    If MyXl.Application.Sheets("Introiti").NAME = "Crediti Donors" Then

                    End If

                    ' After this rename the sheet can no longer be found as "Introiti", so the
                    ' block works only once per opened template.
                    MyXl.Application.Sheets("Introiti").NAME = "Crediti Donors" ' in questo modo posso ritrovarlo per i certificatori

                End If
                ' Excel_Intrioti runs after any rename, with the sheet already focused by its
                ' template name.
                Call Excel_Intrioti(DataInizio, DataFine)

                Call Close_rrcd()

                Call FocusSheet("SaldiFinanziariProgetti")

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
                ' The financial balances per project are written by Excel_Fin for the period,
                ' followed by Close_rrcd.
                Call Excel_Fin(DataInizio, DataFine)
                Call Close_rrcd()

                Call FocusSheet("TrasferimentiAiProgetti")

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

                ' The transfers sheet is filled by Excel_Fondi, again followed by Close_rrcd.
                Call Excel_Fondi(DataInizio, DataFine)
                Call Close_rrcd()


                ' OneriNonRendicontabili is only formatted here, and no filler is called while it
                ' is focused.
                Call FocusSheet("OneriNonRendicontabili")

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

                Call Close_rrcd()

                ' Estrai_fornitori is called with the period and False as its third argument,
                ' between two Close_rrcd calls.
                Call Estrai_fornitori(DataInizio, DataFine, False)
                Call Close_rrcd()

                ' Rimanenze is formatted and renamed, but no filler is called for it in this sub;
                ' its final name follows the same company-name test used for the income sheet.
                Call FocusSheet("Rimanenze")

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

                '@@@@20064 aggiunta la pagina dei fornitori
                If LCase(ApriDbSede.Nome_Azienda) Like "*evdarex*" Then

                    '@@@@ live0311/2021
                    '@@@@live modifica live1211 periche come intestazione sheet excel vado a prendermi nome del database convertendolo in minuscolo
                    '@@@@30010
                    If MyXl.Application.Sheets("Rimanenze").NAME = "Debiti Donors" Then

                    End If


                    ' On a match the sheet becomes "Debiti Donors", otherwise "Rendiconti
                    ' Presentati"; either way the name "Rimanenze" is gone after this step.
                    MyXl.Application.Sheets("Rimanenze").NAME = "Debiti Donors"
                Else

                    If MyXl.Application.Sheets("Rimanenze").NAME = "Rendiconti Presentati" Then

                    End If

                    MyXl.Application.Sheets("Rimanenze").NAME = "Rendiconti Presentati"
                End If

            End If
        End If

        ' This call runs on every path, including when the export branch was skipped.
        Call Close_rrcd()

        ' Excel is hidden again so that the save runs without the window shown.
        MyXl.Application.Visible = False ' nascondo excel

        ' mi preparo per salvare excel
        lettera = "C"

        ' With lettera fixed to "C", the name passed to SalvaXls is "CBilancio.xlsx", a bare file
        ' name with no folder, unlike the full temp path in percorso1 from which the template was
        ' opened.
        PathPerNumPag2 = lettera & "Bilancio.xlsx"
        SalvaXls(PathPerNumPag2)
        On Error GoTo 0
        Exit Sub
        Resume Next

    End Sub

End Module
