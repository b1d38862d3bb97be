' Handles two tasks for the allocation form: loading rows from an Excel workbook into a temporary
' import table, and saving one validated entry into a temporary ledger table whose name ends with
' NomePc. Importa_Xls opens the workbook through GetExcel, copies the sheet's columns into the
' recordset rrcd1, and then closes both rrcd1 and Excel. Salvataggio checks the form's shared C_
' values in a fixed order, then adds a row or edits an existing one depending on N_riga. Both
' routines share the module-level recordset rrcd1 and the connection cn. Closing the form resets
' the shared badge, project and transaction values.
#Region "Imports"
Imports Microsoft.Office.Interop
#End Region

Partial Friend Class M_Partitadoppia_Ripartisci
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' The text in this box picks the currency when C_Valuta is empty: "euro" in any letter case
    ''' maps to 1001, and any other text is looked up through F_Valuta.
    ''' </summary>
    Public WithEvents ValutaOrigine As System.Windows.Forms.TextBox
    Public WithEvents Riga As System.Windows.Forms.TextBox
    Public Sub Importa_Xls(ByRef txtFile As String)
        Dim C_Totali As Double
        verofalso = True
        On Error GoTo Errore_colonna
        iTries = 0 ' Initialize counter.
        On Error GoTo Errori_Apertura
        ' Open Excel file.
        Call GetExcel(txtFile)
        FocusSheet("") ' If first use with instance, use Index as needed.
        GoTo Trasferimento
Errori_Apertura:
        ' Error 440 is retried up to 24 times. After that the user is told the file is locked and
        ' Excel is released. Error 361 leaves the Select without exiting, so the code falls
        ' through into Trasferimento. Any other error shows its message and ends the import.
        Stringa = CStr(Err.Number)
        Select Case Err.Number
            Case 440
                iTries = iTries + 1
                If iTries < 25 Then
                    On Error Resume Next
                    xlBook = MyXl.Workbooks.Open(txtFile)
                    Resume
                End If
                On Error Resume Next
                MsgBox("File locked ???")
                CloseExcel()
                xlBook = Nothing
                MyXl = Nothing
                Exit Sub
            Case 361
            Case Else
                MsgBox(Err.Description)
                On Error Resume Next
                CloseExcel()
                Exit Sub
        End Select
Trasferimento:
        Dim j As Short
        On Error GoTo Errore_riga
        ' The sheet stays visible while rows are read. Selecting every cell lets the two font
        ' blocks below restyle the whole sheet.
        MyXl.Application.Visible = True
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

        j = 1
        ' The ledger table is emptied before each import, but the rows are appended to the import
        ' table opened on the next line.
        EseguiSqlComm("delete from templgg" & NomePc)
        rrcd1.Open("tempImportazione" & NomePc, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' Reads rows 2 to 10000, so row 1 is treated as a header. A row counts as empty when
        ' column 1 or column 2 holds a single space or fails IsNt. Empty rows raise C_Totali and
        ' are skipped. Other rows become a new record.
        For i = 2 To 10000

            If MyXl.Application.Cells(i, 1).Value = " " Or IsNt(MyXl.Application.Cells(i, 1).Value) Then
                ' C_Totali counts every empty row since the start of the loop, not only
                ' consecutive ones. The 501st empty row ends the import.
                C_Totali = C_Totali + 1
            Else
                If MyXl.Application.Cells(i, 2).Value = " " Or IsNt(MyXl.Application.Cells(i, 2).Value) Then
                    C_Totali = C_Totali + 1
                Else
                    ' From here on, a failing field shows its row and column and the loop moves
                    ' on.
                    On Error GoTo Errore_colonna
                    rrcd1.AddNew()
                    ' Defaults are set before copying, so rows with an empty column 13 still store
                    ' an amount of 0.
                    rrcd1.Fields("Importo").Value = 0
                    rrcd1.Fields("idprogetto").Value = 0
                    rrcd1.Fields("idbadge").Value = 0
                    rrcd1.Fields("idsedecompetenza").Value = 0
                    MyXl.Application.Cells(i, 1).Select()
                    For j = 1 To 13
                        ' Columns 3, 9 and 10 are read but ignored, and columns 11 and 12 match no
                        ' case. Only columns 1, 2, 4 to 8 and 13 reach the record. For example, a
                        ' cell in column 13 holding 120 becomes Importo 120.
                        Select Case j
                            Case 1
                                rrcd1.Fields("Progetto").Value = MyXl.Application.Cells(i, j).Value
                            Case 2
                                rrcd1.Fields("sede").Value = MyXl.Application.Cells(i, j).Value
                            Case 3
                            Case 4
                                rrcd1.Fields("Bline").Value = MyXl.Application.Cells(i, j).Value
                            Case 5
                                rrcd1.Fields("Badge").Value = MyXl.Application.Cells(i, j).Value
                            Case 6
                                rrcd1.Fields("data").Value = MyXl.Application.Cells(i, j).Value
                            Case 7
                                rrcd1.Fields("DataReport").Value = MyXl.Application.Cells(i, j).Value
                            Case 8
                                rrcd1.Fields("descrizione").Value = MyXl.Application.Cells(i, j).Value
                            Case 9
                            Case 10
                            Case 13
                                rrcd1.Fields("Importo").Value = MyXl.Application.Cells(i, j).Value
                        End Select
                    Next
                    MyXl.Application.Cells(i, 1).Select()
                    rrcd1.Update()
                End If
            End If

            If C_Totali > 500 Then Exit For
        Next
        On Error Resume Next
        rrcd1.Close()
        On Error GoTo Chiudi
' After closing the records, execution runs on into Errore_riga, so Excel is hidden and closed on
' the normal path as well as after a row error.
Chiudi:
        Call Close_rrcd()

Errore_riga:
        MyXl.Application.Visible = False
        Call CloseExcel()
        On Error Resume Next

        Exit Sub
Errore_colonna:
        MsgBox(Err.Description & " Riga " & i & " Colonna " & j)
        Resume Next
Errori_Import:
        MsgBox(Err.Description & " Riga " & i & " Colonna " & j)
        Resume Next
    End Sub
    Private Sub Salvataggio()
        Dim Conto_Riga As Double
        Dim ConvMim As Double
        Dim C_DataDef As Date, c_DataRep As Date

        ' Each check below sets Errore, moves focus to the control at fault, and leaves without
        ' touching the table. The first missing value found is the one reported.
        If IsNt(C_SedeC) Then
            Errore = True
            ComboSede.Focus()
            Exit Sub
        End If
        ' An empty administrative site is filled from C_sedeAmmOrigine and shown in the combo. The
        ' routine still exits, so the user must save again.
        If IsNt(C_SedeAmm) And Not IsNt(C_sedeAmmOrigine) Then
            Errore = True
            C_SedeAmm = C_sedeAmmOrigine
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            If UsaSedeAmm() Then
                ComboSedeAmm.Focus()
            End If
            Exit Sub
        End If
        If IsNt(C_SedeAmm) Then
            Errore = True
            If UsaSedeAmm() Then
                ComboSedeAmm.Focus()
            Else
                ComboSede.Focus()
            End If
            Exit Sub
        End If
        If IsNt(C_Conto) Then
            Errore = True
            DcBItem.Focus()
            Exit Sub
        End If
        ' For accounts that use badges, the badge comes from the selected contact. If none can be
        ' derived, saving stops with a warning.
        If F_UsaBadge(C_Conto) And Not IsNt(C_Contatto) Then
            N_Badge = F_Badge(C_Contatto)
        End If
        If F_UsaBadge(C_Conto) And IsNt(N_Badge) Then
            Errore = True
            MsgBox(S_WarnBadge)
            DataCombo2.Focus()
            Exit Sub
        End If
        If IsNt(C_descrizione) Then
            Errore = True
            Description.Focus()
            Exit Sub
        End If
        If IsNt(C_IdGruppo) Then
            Errore = True
            MsgBox(S_WarnNonCompatibile)
            DcBItem.Focus()
            Exit Sub
        End If
        If Not IsDate(Data.Text) Then
            Errore = True
            Exit Sub
        End If
        If Not IsDate(Data_report.Text) Then
            Errore = True
            Exit Sub
        End If
        If IsNt(C_Conto) Then
            Errore = True
            MsgBox(S_MancaConto)
            Exit Sub
        End If
        ' Project ids above 10000001 carry their own site, which replaces the one chosen on the
        ' form.
        If Not IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001.0# Then
            C_SedeC = Sede_progetto(C_ProgettoRendiconto)
        End If
        C_DataDef = Data.Text
        c_DataRep = Data_report.Text

        If Not ControllaDate(C_DataDef, c_DataRep, C_ProgettoRendiconto, Id_SedeGlobale) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Errore = True
            Data.Focus()
            Exit Sub
        End If

        If IsNt(C_Valuta) Then
            If LCase(ValutaOrigine.Text) <> "euro" Then
                C_Valuta = F_Valuta(ValutaOrigine.Text)
            Else
                C_Valuta = 1001
            End If
        End If
        ' With no N_riga a new row is appended. Otherwise the row whose IDTransazione equals
        ' N_riga is opened and overwritten.
        If IsNt(N_riga) Then
            TblInput = "Select * from TempLgg" & NomePc & " "
            rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            rrcd1.AddNew()
        Else
            TblInput = "Select * from TempLgg" & NomePc & " where IDTransazione=" & N_riga
            rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        End If
        rrcd1.Fields("idsedeamm").Value = C_SedeAmm
        rrcd1.Fields("idsedecompetenza").Value = C_SedeC
        rrcd1.Fields("numerotransazione").Value = 0
        rrcd1.Fields("dataTransazione").Value = Data.Text
        rrcd1.Fields("idconto").Value = C_Conto
        rrcd1.Fields("idContatto").Value = 0
        rrcd1.Fields("idprogettoadmin").Value = C_Contatto
        Conto_Riga = rrcd1.Fields("idconto").Value
        ' An account linked to a project id above 10000001 reports against that project instead of
        ' C_ProgettoRendiconto.
        If Progetto_Collegato(Conto_Riga) > 10000001.0# Then
            rrcd1.Fields("idprogettorendiconto").Value = Progetto_Collegato(Conto_Riga)
        Else
            rrcd1.Fields("idprogettorendiconto").Value = C_ProgettoRendiconto
        End If
        rrcd1.Fields("idprogetto").Value = Progetto_Collegato(Conto_Riga)
        rrcd1.Fields("idsede").Value = Sede_PassaggioRipartita
        rrcd1.Fields("IdValuta").Value = C_Valuta
        ' Importo.Text must convert to Double. Both currency branches first store the same amount
        ' as a deposit in euro and original currency.
        ConvMim = Importo.Text
        If C_Valuta = 1001 Then
            rrcd1.Fields("importodepositi").Value = ConvMim
            rrcd1.Fields("importoprelievi").Value = 0
            rrcd1.Fields("eurodepositi").Value = ConvMim
            rrcd1.Fields("europrelievi").Value = 0
        Else
            rrcd1.Fields("eurodepositi").Value = ConvMim
            rrcd1.Fields("europrelievi").Value = 0
            rrcd1.Fields("importodepositi").Value = ConvMim
            rrcd1.Fields("importoprelievi").Value = 0
        End If
        ' Negative amounts are moved to the withdrawal column as positive values. For example,
        ' Importo -50 gives eurodepositi 0 and europrelievi 50, and the same for the importo pair.
        If rrcd1.Fields("europrelievi").Value < 0 Then
            rrcd1.Fields("eurodepositi").Value = rrcd1.Fields("europrelievi").Value * -1
            rrcd1.Fields("europrelievi").Value = 0
        End If
        If rrcd1.Fields("eurodepositi").Value < 0 Then
            rrcd1.Fields("europrelievi").Value = rrcd1.Fields("eurodepositi").Value * -1
            rrcd1.Fields("eurodepositi").Value = 0
        End If
        If rrcd1.Fields("importoprelievi").Value < 0 Then
            rrcd1.Fields("importodepositi").Value = rrcd1.Fields("importoprelievi").Value * -1
            rrcd1.Fields("importoprelievi").Value = 0
        End If
        If rrcd1.Fields("importodepositi").Value < 0 Then
            rrcd1.Fields("importoprelievi").Value = rrcd1.Fields("importodepositi").Value * -1
            rrcd1.Fields("importodepositi").Value = 0
        End If
        ' For euro rows the original-currency columns are forced to equal the euro columns.
        If rrcd1.Fields("idvaluta").Value = 1001 Then
            rrcd1.Fields("importoprelievi").Value = rrcd1.Fields("europrelievi").Value
            rrcd1.Fields("importodepositi").Value = rrcd1.Fields("eurodepositi").Value
        End If
        If Not IsNt(Text1.Text) Then
            rrcd1.Fields("Description").Value = Text1.Text
        Else
            rrcd1.Fields("Description").Value = C_descrizione
        End If
        rrcd1.Fields("DataReport").Value = Data_report.Text
        rrcd1.Fields("IdGruppo").Value = C_IdGruppo
        ' Badge is written with errors ignored, so a failure on this field does not block the
        ' update.
        On Error Resume Next
        rrcd1.Fields("Badge").Value = N_Badge
        On Error GoTo Errori_Gestione
        rrcd1.Update()
        rrcd1.Close()
        Call Close_rrcd()
        Exit Sub
Errori_Gestione:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    Private Sub M_Partitadoppia_Ripartisci_FormClosed(eventSender As Object, eventArgs As FormClosedEventArgs) Handles Me.FormClosed
        ' Clears the shared badge, project and transaction values so the next form opened does not
        ' inherit them, and closes the badge picker before returning to the previous form.
        On Error Resume Next
        N_Badge = ""
        Id_Progetto = 0
        C_Progetto = 0
        Id_Transazione = 0
        Scegli_Badge.Close()
        Call Back_Form()
    End Sub
End Class
