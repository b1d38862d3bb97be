' The form builds scratch tables whose names end in NomePc, fills them through loader routines and
' shows them in grids, then posts checked rows and can copy a grid into Excel. Button1GV_Click and
' Button1_Click each drop and recreate their tables, check that two account lookups return values,
' then call a loader and a resize routine. Command7C_Trasf_Click validates its inputs, copies
' Spunta flags from one scratch table to the other, and posts each checked grid row.
' ChiusuraValuteDisp then walks the flagged rows of the second table, posting each one and
' deleting it. The currency combos fill C_ValutaOr and C_ValutaDest, which the first button
' handler reads.
Partial Friend Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    Private Sub Button1GV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1GV.Click
        ' When V_vellalor is set, at least one of project, office, account or currency must be
        ' chosen. Otherwise focus goes back to DcProgettoL and nothing is built.
        If V_vellalor Then
            'Chiusure da progetti
            If IsNt(C_Progetto) And IsNt(C_Sede) And IsNt(C_ContoF) And IsNt(C_valuta) Then
                DcProgettoL.Focus()
                Exit Sub
            End If
        End If
        ' The combo texts are refilled from the stored ids before building, so the descriptions
        ' shown match C_ValutaOr and C_ValutaDest even if the user typed over the boxes.
        DCOr.Text = CaricaValore("valute", "descrizione", "id", C_ValutaOr)
        DcDest.Text = CaricaValore("valute", "descrizione", "id", C_ValutaDest)
        ' Suffixing the name with NomePc gives each workstation its own scratch table, so two
        ' machines running this at once work on separate tables.
        NomeTabellaGv = "ChiusuraOng" & NomePc
        ' Errors are passed over from here to the end of the handler, so the drop does not stop
        ' the build when the table does not exist yet, as on a first run.
        On Error Resume Next
        cn.Execute("drop table " & NomeTabellaGv)
        sql = "CREATE TABLE [" & NomeTabellaGv & "] ("
        'Id movimento
        sql += vbCrLf & "  [IdTransazione] [int] IDENTITY (1,1) NOT NULL "
        'idgruppo
        sql += vbCrLf & " ,  [idgruppo] [int] NULL "
        'IDConto
        sql += vbCrLf & " ,  [IDConto] [int] NULL "
        'IDcontatto
        sql += vbCrLf & " ,  [IDContatto] [int] NULL "
        'idvaluta
        sql += vbCrLf & " ,  [IdValuta] [int] NULL "
        'ImportoDepositi
        sql += vbCrLf & " ,  [ImportoDepositi] [Decimal] (18,2)  NULL "
        'ImportoPrelievi
        sql += vbCrLf & " ,  [ImportoPrelievi] [Decimal] (18,2)  NULL "
        'EuroDepositi
        sql += vbCrLf & " ,  [EuroDepositi] [Decimal] (18,2)  NULL "
        'EuroPrelievi
        sql += vbCrLf & " ,  [EuroPrelievi] [Decimal] (18,2)  NULL "
        'DValuta in
        sql += vbCrLf & " ,  [DValuta] [Decimal] (18,2)  NULL "
        'AValuta in
        sql += vbCrLf & " ,  [AValuta] [Decimal] (18,2)  NULL "
        'SaldoDare
        sql += vbCrLf & " ,  [SaldoDare] [Decimal] (18,2)  NULL "
        'SaldoAvere
        sql += vbCrLf & " ,  [SaldoAvere] [Decimal] (18,2)  NULL "
        'Tasso report
        sql += vbCrLf & " ,  [TassoReport] [Decimal] (18,6)  NULL "
        'id progetto
        sql += vbCrLf & " ,  [IdProgetto] [int] NULL "
        'Spunta conto
        sql += vbCrLf & " ,  [Spunta] [Bit] not NULL default '0' "
        'idprogettorendiconto
        sql += vbCrLf & " ,  [idprogettorendiconto] [int] NULL "
        'idsede Amm
        sql += vbCrLf & " ,  [IdSedeAmm] [int] NULL"
        'IdSede Comp
        sql += vbCrLf & " ,  [IdSedeCompetenza] [int] NULL"
        'Badge
        sql += vbCrLf & " ,  [Badge] nvarchar(20) NULL"
        ' IdValutaDest[int]
        sql += vbCrLf & " ,  [IdValutaDest] [int] NULL "
        ' Only IdTransazione and Spunta are non-nullable; Spunta defaults to 0, so every new row
        ' starts unchecked.
        sql += vbCrLf & ") "
        EseguiSqlComm(sql)
        ' Both lookups are checked after the table is created; if either returns nothing, the form
        ' closes without loading, leaving the empty table in place.
        If IsNt(F_IdContoTransitorioE()) Then
            MsgBox(S_WarnTransitorioEco)
            Me.Close()
            Exit Sub
        End If
        If IsNt(F_IdContoTransitorio()) Then
            MsgBox(S_WarnTransitorioPatr)
            Me.Close()
            Exit Sub
        End If
        ' Loading comes before resizing, so the grid already holds its columns when RidimensionaGV
        ' runs.
        CaricaChiusureNEWGV()
        RidimensionaGV()
    End Sub

    Private Sub DCOr_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DCOr.KeyUp
        Dim KeyCode As Integer = e.KeyValue
        ' Delete resets the stored id to 0 and blanks the box; any other key leaves both
        ' untouched.
        If KeyCode = System.Windows.Forms.Keys.Delete Then
            C_ValutaOr = 0
            DCOr.Text = ""
        Else

        End If
    End Sub
    Private Sub DcDest_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DcDest.KeyUp
        Dim KeyCode As Integer = e.KeyValue
        If KeyCode = System.Windows.Forms.Keys.Delete Then
            C_ValutaDest = 0
            DcDest.Text = ""
        Else

        End If
    End Sub

    Private Sub DcDest_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcDest.SelectionChangeCommitted
        ' A commit with no selected value keeps the previously stored id.
        If DcDest.SelectedValue Is Nothing Then Exit Sub

        On Error GoTo WrongData
WrongData:
        ' The shared id takes the selected value, and the box shows that item's display text.
        C_ValutaDest = DcDest.SelectedValue
        DcDest.Text = DcDest.GetItemText(DcDest.SelectedItem)
        ' Focus moves on to the rate box only when an origin currency is also set.
        If IsNt(C_ValutaOr) Then Exit Sub
        TassoCambio.Focus()

    End Sub

    Private Sub DCOr_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCOr.SelectionChangeCommitted
        If DCOr.SelectedValue Is Nothing Then Exit Sub

        On Error GoTo WrongData
WrongData:
        C_ValutaOr = DCOr.SelectedValue
        DCOr.Text = DCOr.GetItemText(DCOr.SelectedItem)
        If IsNt(C_ValutaOr) Then Exit Sub
        ' Focus moves to the destination combo, leading entry from origin to destination to rate.
        DcDest.Focus()

    End Sub

    Private Sub Button8GV_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8GV.Click
        If Information.IsNothing(DataGridGV) Then Exit Sub
        ' GetExcel opens the workbook from the temp folder, and the grid is pasted into its
        ' ExpForm sheet.
        GetExcel(NomeFolderTemp & "\ExpForm.xlsx")
        MyXl.Application.Visible = True
        FocusSheet("ExpForm")
        DataGridGV.SelectAll()
        ' The grid reaches Excel through the clipboard; the paste at A1 below reads back what is
        ' placed here.
        Clipboard.SetDataObject(DataGridGV.GetClipboardContent())

        xlSheet.Range("A1").Activate()
        xlSheet.Paste()
        xlSheet.Cells.Select()

        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()
        xlSheet.Columns("A:A").Select()
        ' Deleting column A shifts the sheet left, removing the first pasted column.
        MyXl.Selection.Delete(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlToLeft)
        Dim NF As String
        NF = "GirocontiChiusureValuta"
        SalvaXls(NF)
    End Sub

    Private Sub Button1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button1.Click
        On Error Resume Next
        ' Clears the currency filter before the tables are rebuilt.
        C_valuta = 0
        DataValute.Text = ""

        ' NomeTabellaC_Trasf holds sent and received amounts with IdProgetto and a Spunta flag;
        ' NomeTabellaDareC_Trasf holds sent amounts with project, currency and both office ids.
        ' Both are dropped first, and errors are ignored because of the Resume Next above.
        sql = "DROP TABLE [" & NomeTabellaC_Trasf & "] "
        EseguiSqlComm(sql)
        sql = "CREATE TABLE [" & NomeTabellaC_Trasf & "] ("

        sql += vbCrLf & "  [ID] [int] IDENTITY (1, 1) NOT NULL ,"

        sql += vbCrLf & "  [Inviato] [Decimal] (18,2)  NULL ,"

        sql += vbCrLf & "  [Ricevuto] [Decimal] (18,2)  NULL ,"

        sql += vbCrLf & "  [IdProgetto] [int] NULL ,"

        sql += vbCrLf & "  [Spunta] [Bit] not NULL default '0' "
        sql += vbCrLf & ") "
        EseguiSqlComm(sql)

        sql = "DROP TABLE [" & NomeTabellaDareC_Trasf & "] "
        EseguiSqlComm(sql)
        sql = "CREATE TABLE [" & NomeTabellaDareC_Trasf & "] ("

        sql += vbCrLf & "  [ID] [int] IDENTITY (1, 1) NOT NULL ,"

        sql += vbCrLf & "  [InviatoVal] [Decimal] (18,2)  NULL ,"

        sql += vbCrLf & "  [InviatoEuro] [Decimal] (18,2)  NULL ,"

        sql += vbCrLf & "  [IdProgetto] [int] NULL ,"

        sql += vbCrLf & "  [IdValuta] [int] NULL ,"

        sql += vbCrLf & "  [IdSedeCompetenza] [int] NULL ,"

        sql += vbCrLf & "  [IdSedeAmm] [int] NULL ,"

        sql += vbCrLf & "  [Spunta] [Bit] not NULL default '0' "
        sql += vbCrLf & ") "
        EseguiSqlComm(sql)
        If IsNt(F_IdContoTransitorioE()) Then
            MsgBox(S_WarnTransitorioEco)
            Me.Close()
            Exit Sub
        End If
        If IsNt(F_IdContoTransitorio()) Then
            MsgBox(S_WarnTransitorioPatr)
            Me.Close()
            Exit Sub
        End If
        CaricaChiusureNewC_Trasf()
        RidimensionaC_Trasf(DataGridC_Trasf)
    End Sub

    Private Sub Command7C_Trasf_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7C_Trasf.Click
        'Registra le Trasf tra sedi in ling,comp e eliminazone dalla lista temporaneaC_Trasf
        If IsNt(DataFine.Text) Then
            MsgBox(S_WrongData)
            Exit Sub
        End If
        If IsNt(DataTransazione.Text) Then
            MsgBox(S_WrongData)
            Exit Sub
        End If
        If Not IsDate(DataTransazione.Text) Then
            MsgBox(S_WrongData)

            Exit Sub
        End If
        If Not IsDate(DataFine.Text) Then
            MsgBox(S_WrongData)
            Exit Sub
        End If
        If IsNt(DescrizioneC_Trasf.Text) Then
            DescrizioneC_Trasf.Focus()
            Exit Sub
        End If
        ' The transaction date is passed as both range ends, so only that single date is checked
        ' for Id_SedeGlobale.
        If Not ControllaDate(DataTransazione.Text, DataTransazione.Text, 10000001, Id_SedeGlobale) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            DataTransazione.Focus()
            Exit Sub
        End If
        If MsgBox(S_Sicuro, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then Exit Sub

        On Error Resume Next
        RidimensionaC_Trasf(DataGridC_Trasf)
        ' This correlated update copies each project's Spunta from the grid's table into the
        ' second table, so ChiusuraValuteDisp later picks up the projects checked here.
        sql = "Update " & NomeTabellaDareC_Trasf & " Set Spunta= (Select Spunta FROM " & NomeTabellaC_Trasf & " B where IdProgetto =" & NomeTabellaDareC_Trasf & ".IdProgetto)"
        cn.Execute(sql)
        ProgressBar1.Visible = True

        C_rig = 0

        Dim Passo, PosizioneBarra As Double
        PosizioneBarra = 0
        ' Step per row: a Maximum of 100 with 8 rows gives 12.5. With zero rows the loop body
        ' never runs.
        Passo = ProgressBar1.Maximum / DataGridC_Trasf.Rows.Count

        Do Until C_rig = DataGridC_Trasf.Rows.Count
            EuroInviatiC_Trasf = 0
            DataGridC_Trasf.Rows(C_rig).Selected = True
            ' A row is posted only when it is checked and both inviato and Ricevuto hold values.
            ' The two update routines run with 1001, and rrcd1 and rrcd2 are closed before the
            ' next row.
            If DataGridC_Trasf.Rows(C_rig).Cells("Spunta").Value And Not IsNt(DataGridC_Trasf.Rows(C_rig).Cells("inviato").Value) And Not IsNt(DataGridC_Trasf.Rows(C_rig).Cells("Ricevuto").Value) Then

                AggiornaLggTrasf(DataGridC_Trasf, C_rig, 1001)

                AggiornaLggRicevuti(DataGridC_Trasf, C_rig, 1001)
                rrcd1.Close()
                rrcd2.Close()
                EuroInviatiC_Trasf = 0
                EuroGiratiC_Trasf = 0
            End If
            DataGridC_Trasf.FirstDisplayedScrollingRowIndex = C_rig
            DataGridC_Trasf.Rows(C_rig).Selected = True


            EuroRicevutiC_Trasf = 0

            ' The position is clamped because a Value above Maximum would raise an error;
            ' accumulated fractions such as 12.5 × 8 can round past the limit.
            If PosizioneBarra + Passo > ProgressBar1.Maximum Then
                PosizioneBarra = ProgressBar1.Maximum
            Else
                PosizioneBarra = PosizioneBarra + Passo
            End If
            ProgressBar1.Value = PosizioneBarra
            C_rig = C_rig + 1
        Loop
        On Error Resume Next
        ProgressBar1.Visible = False
        ' The table name is reset to the per-machine one before the loaders run again.
        NomeTabellaC_Trasf = "ChiusuraTrasf" & NomePc
        Close_rrcd()
        ' CaricaChiusuraDareFondi runs before ChiusuraValuteDisp, which reads the flagged rows of
        ' NomeTabellaDareC_Trasf; the grid is reloaded afterwards.
        CaricaChiusuraDareFondi()
        ChiusuraValuteDisp()
        CaricaChiusureNewC_Trasf()
        On Error Resume Next
        RidimensionaC_Trasf(DataGridC_Trasf)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub ChiusuraValuteDisp()
        On Error GoTo Err_
        ' Only flagged rows are read; when there are none, DGAPrepara_inserimento1 runs and
        ' nothing is posted.
        sql = "SELECT * FROM " & NomeTabellaDareC_Trasf & " WHERE Not Spunta =0"
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd0.EOF Then
            Close_rrcd()
            DGAPrepara_inserimento1()
            Exit Sub
        End If
        ' MoveLast comes before RecordCount so the keyset cursor reports the full count; MoveFirst
        ' then returns to the start.
        rrcd0.MoveLast()
        PassiBarra = ProgressBar1.Maximum / rrcd0.RecordCount
        ProgressBar1.Visible = True
        PosizioneBarra = 0
        rrcd0.MoveFirst()
        Do Until rrcd0.EOF
            sql += vbCrLf & "  [InviatoVal] [Decimal] (18,2)  NULL ,"

            sql += vbCrLf & "  [InviatoEuro] [Decimal] (18,2)  NULL ,"

            sql += vbCrLf & "  [IdProgetto] [int] NULL ,"

            sql += vbCrLf & "  [IdValuta] [int] NULL ,"

            sql += vbCrLf & "  [IdSedeCompetenza] [int] NULL ,"

            sql += vbCrLf & "  [IdSedeAmm] [int] NULL ,"

            C_valuta1 = rrcd0.Fields("IdValuta").Value
            C_Progetto1 = rrcd0.Fields("idprogetto").Value
            C_Comp = rrcd0.Fields("IdSedeCompetenza").Value
            C_Amm = rrcd0.Fields("IdSedeAMM").Value
            ' Rows with both amounts null are not posted, but they are still deleted below.
            If IsNt(rrcd0.Fields("InviatoVal").Value) And IsNt(rrcd0.Fields("InviatoEuro").Value) Then
            Else
                Importo = rrcd0.Fields("InviatoVal").Value
                Euro = rrcd0.Fields("InviatoEuro").Value
                ' Both amounts are negated before posting: an InviatoVal of 250 becomes -250.
                Importo = Importo * (-1)
                Euro = Euro * (-1)
                Tbloutput1 = "select * from partitadoppia where idtransazione =0"
                ' rrcd4 is opened on partitadoppia, filtered to idtransazione 0, before
                ' ChiudiSaldiValDisp is called with this row's project, offices and currency.
                rrcd4.Open(Tbloutput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                ChiudiSaldiValDisp(C_Progetto1, C_Comp, C_Amm, C_valuta1)
            End If

            ' Unlike the posting loop above, this bar wraps back to 0 instead of stopping at
            ' Maximum.
            If PosizioneBarra + PassiBarra < ProgressBar1.Maximum Then
                PosizioneBarra = PosizioneBarra + PassiBarra
            Else
                PosizioneBarra = 0
            End If
            ProgressBar1.Value = PosizioneBarra
            ' Each processed row is removed from the scratch table, so a later run does not post
            ' it again.
            rrcd0.Delete()
            rrcd0.MoveNext()
        Loop

        ProgressBar1.Visible = False

        Close_rrcd()
        ' The message reports the counters N_Trans1 and N_Trans2.
        MsgBox(S_InfoRegTra & N_Trans1 & S_InfoAnd & N_Trans2)
        Exit Sub
' Any error shows its description, writes the current sql text through SalvaInTxtComando, and
' resumes at the following statement.
Err_:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

End Class
