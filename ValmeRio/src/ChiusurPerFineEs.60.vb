' Runs the year-end closing screen's posting and export actions. One button prepares a per-machine
' work table of charges, a second posts the rows the user marked in it, and a third posts the
' marked rows of another closing table the same way. Both posting handlers use one sequence:
' validate the date boxes, promote Sel -1 rows to 1, aggregate those rows into an ADO recordset,
' then call a registration routine for each group. The handlers share form-level state such as
' sql, rrcd0, cn, the C_* account and currency fields, the transaction counters and the progress
' bar.
Imports Microsoft.Office.Interop

Partial Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    Private Sub Button35_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button35.Click
        ' Posting needs a debit account to be chosen first; without one nothing is validated or
        ' written.
        If IsNt(C_DebitCaOng) Then
            MsgBox(S_MancaCampoObbl())
            Exit Sub
        End If
        ' sel = -1 come selezionato per la transazione
        On Error Resume Next

        ' The three date boxes are checked in the order transaction, end, start. The first bad one
        ' sets the shared Errore flag, takes focus and stops the handler.
        If IsNt(DataTransazione.Text) Or Not IsDate(DataTransazione.Text) Then
            Errore = True
            MsgBox(S_WrongDate())
            DataTransazione.Focus()
            Exit Sub
        End If
        If IsNt(DataFine.Text) Or Not IsDate(DataFine.Text) Then
            Errore = True
            MsgBox(S_WrongDate())
            DataFine.Focus()
            Exit Sub
        End If
        If IsNt(DataInizio.Text) Or Not IsDate(DataInizio.Text) Then
            Errore = True
            MsgBox(S_WrongDate())
            DataInizio.Focus()
            Exit Sub
        End If

        ' The transaction date is passed as both bounds, so only that single date is checked
        ' against ControllaDate's rules for the current site.
        If Not ControllaDate(CDate(DataTransazione.Text), CDate(DataTransazione.Text), 9999999, Id_SedeGlobale) Then
            MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
            DataTransazione.Focus()
            Exit Sub
        End If

        ' Nothing is written to the database until the user confirms here.
        If MsgBox(S_SalvoPn(), vbQuestion + vbYesNo) = vbNo Then Exit Sub

        ' Rows the user marked with -1 become 1 so that the aggregate query below, which filters
        ' on Sel = 1, picks them up.
        sql = "UPDATE " & NomeTabellaCaONG & " Set Sel = 1 where Sel = -1 "
        cn.Execute(sql)

        ' Resetting the counter makes the final message report only this run's transactions.
        N_TransRR1 = 0
        'Routine per saldi spesa dei progetti
        'AL PRESENTE ESCLUDE IL PRIMO LEVEL
        On Error GoTo erroreRP4


        ' Sums are negated and grouped per project, currency, site and Loco flag. For example, two
        ' marked rows of one project in one currency with SaldoEnter 100 and 50 give one group
        ' with SaldoOneri -150.
        sql = "SELECT "
        sql &= vbCrLf & " Sum(P.SaldoEnter) *-1  AS SaldoOneri "
        sql &= vbCrLf & " ,Sum(P.SaldoEnterE) *-1  AS SaldoOneriE"
        sql &= vbCrLf & " ,PR.TitoloBreve  "
        sql &= vbCrLf & " ,P.IdProgetto  "
        sql &= vbCrLf & " ,P.IsoValuta  "
        sql &= vbCrLf & " ,P.Loco  "
        sql &= vbCrLf & " ,V.Id as IdValuta  "
        sql &= vbCrLf & " ,P.IdSedeCompetenza "
        sql &= vbCrLf & "  FROM " & NomeTabellaCaONG & " AS P"
        sql &= vbCrLf & "  INNER JOIN Valute V ON V.Descrizione Like P.IsoValuta"
        sql &= vbCrLf & "  INNER JOIN Progetti PR  ON PR.ID Like P.IdProgetto"
        sql &= vbCrLf & " WHERE Sel = 1 "
        sql &= vbCrLf & " GROUP BY   "
        sql &= vbCrLf & " P.IdProgetto  "
        sql &= vbCrLf & " ,P.Loco  "
        sql &= vbCrLf & " ,PR.TitoloBreve  "
        sql &= vbCrLf & " ,P.IsoValuta  "
        sql &= vbCrLf & " ,V.Id  "
        sql &= vbCrLf & " ,P.IdSedeCompetenza "
        sql &= vbCrLf & " order by P.IdProgetto"
        ' A keyset cursor is used so that MoveLast followed by RecordCount returns the real number
        ' of groups for sizing the progress steps.
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' With no marked groups, the handler returns before the progress bar or any registration.
        If rrcd0.EOF Then
            rrcd0.Close()
            Exit Sub
        End If
        rrcd0.MoveLast()

        ' PassiBarra is the size of each progress step. For example, a Maximum of 100 and 4 groups
        ' gives a step of 25.
        PassiBarra = ProgressBar1.Maximum / rrcd0.RecordCount
        ProgressBar1.Visible = True
        PosizioneBarra = 0
        rrcd0.MoveFirst()
        Do While Not rrcd0.EOF
            C_valuta1 = rrcd0!IdValuta
            C_Progetto1 = rrcd0!idprogetto
            C_Comp = rrcd0!IdSedeCompetenza
            ' Groups flagged Loco are administered by their competence site. All other groups are
            ' assigned administration site 1.
            If rrcd0!loco Then
                C_Amm = rrcd0!IdSedeCompetenza
            Else
                C_Amm = 1
            End If
            ' A group whose two sums are both empty is not registered, but the progress bar still
            ' advances for it.
            If IsNt(rrcd0!SaldoOneri) And IsNt(rrcd0!SaldoOneriE) Then
                GoTo SaltaRecordCaOng
            End If

            RegistraCaOng(C_Comp, C_Amm, C_Progetto1, C_valuta1, C_DebitCaOng, C_CreditCaOng)
SaltaRecordCaOng:
            ' The bar wraps instead of overflowing. With a step of 25 and a Maximum of 100 the
            ' positions run 25, 50, 75, and then 0, because 75 + 25 is not below 100.
            If PosizioneBarra + PassiBarra < ProgressBar1.Maximum Then
                PosizioneBarra += PassiBarra
            Else
                PosizioneBarra = 0
            End If
            ProgressBar1.Value = PosizioneBarra
            rrcd0.MoveNext()
        Loop

        ProgressBar1.Visible = False
        rrcd0.Close()

        MsgBox(S_InfoRegTra() & N_TransRR1 & S_InfoAnd() & N_TransRR2)
        ' The same two counters shown to the user are passed on to P_AggiornaLocoSerie for the
        ' current site.
        P_AggiornaLocoSerie(N_TransRR1, N_TransRR2, Id_SedeGlobale)
        Sede_Passaggio = 0
        ProgressBar1.Visible = False
        CaricaChiusureCaONG()
        ' Sel is cleared on every row only after the grid is reloaded, so the next run starts with
        ' nothing marked.
        cn.Execute("Update " & NomeTabellaCaONG & " Set Sel =0")
        CalcolaTotaliCaOng()
        RidimensionaCaONG()
        Cursor = System.Windows.Forms.Cursors.Default
        Exit Sub
' Shows the error, records the failing SQL text, and then resumes at the statement after the one
' that failed, so the loop continues with the next group.
erroreRP4:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub


    Private Sub Button39_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button39.Click

        ' Only users at site 1 or below who also hold insert rights may open this form.
        If Id_SedeGlobale > 1 Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If

        ' Opens the named form and hides this one, so the handler ends without closing this form.
        LoadForm("SitgenCaDC", True)
        Me.Hide()
    End Sub

    Private Sub Button40_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button40.Click
        If Id_SedeGlobale > 1 Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If

        LoadForm("ContiSpesoItalia", True)
        Me.Hide()
    End Sub


    Private Sub Button41_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button41.Click
        Dim NomeFileExcel As String
        ' Exports the charges grid to Excel through the clipboard.
        If DataGrGaOng1 Is Nothing Then
            Exit Sub
        End If
        DataGrGaOng1.Visible = True
        ' The workbook is opened from the temp folder and made visible before pasting.
        GetExcel(NomeFolderTemp & "\ExpForm.xlsx")
        MyXl.Application.Visible = True
        FocusSheet("ExpForm")

        DataGrGaOng1.SelectAll()

        ' The entire grid selection is copied and pasted from cell A1 of the ExpForm sheet.
        System.Windows.Forms.Clipboard.SetDataObject(DataGrGaOng1.GetClipboardContent)
        xlSheet.Range("A1").Activate()
        xlSheet.Paste()
        xlSheet.Cells.Select()
        ' A fixed row height is set first and then overridden by autofit on all rows and columns.
        xlSheet.Cells.RowHeight() = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()
        xlSheet.Columns("A:A").Select()
        ' Deletes the first pasted column and shifts the remaining columns left.
        MyXl.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)

        ' For example, project P1 and site S2 give the name ChiusuraAltriOneriAOng__P1_S2, because
        ' the prefix already ends with an underscore.
        NomeFileExcel = "ChiusuraAltriOneriAOng_"
        If Not IsNt(DcProgettoL.Text) Then NomeFileExcel = NomeFileExcel & "_" & DcProgettoL.Text
        If Not IsNt(DCSede.Text) Then NomeFileExcel = NomeFileExcel & "_" & DCSede.Text
        SalvaXls(NomeFileExcel)


    End Sub


    Private Sub Button42_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button42.Click
        Dim txtcomando As String
        If IsNt(C_DebitCaOng) Then
            MsgBox(S_MancaCampoObbl())
            Exit Sub
        End If
        ' sel = -1 come selezionato per la transazione
        On Error Resume Next
        If IsNt(DataTransazione.Text) Or Not IsDate(DataTransazione.Text) Then
            Errore = True
            MsgBox(S_WrongDate())
            DataTransazione.Focus()
            Exit Sub
        End If
        If IsNt(DataFine.Text) Or Not IsDate(DataFine.Text) Then
            Errore = True
            MsgBox(S_WrongDate())
            DataFine.Focus()
            Exit Sub
        End If
        If IsNt(DataInizio.Text) Or Not IsDate(DataInizio.Text) Then
            Errore = True
            MsgBox(S_WrongDate())
            DataInizio.Focus()
            Exit Sub
        End If

        If Not ControllaDate(CDate(DataTransazione.Text), CDate(DataTransazione.Text), 9999999, Id_SedeGlobale) Then
            MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
            DataTransazione.Focus()
            Exit Sub
        End If

        If MsgBox(S_SalvoPn(), vbQuestion + vbYesNo) = vbNo Then Exit Sub

        ' Rows marked with -1 are promoted to 1 here, in the same way as in the other posting
        ' handler.
        sql = "UPDATE " & NomeTabellaOneriaONG & " Set Sel = 1 where Sel = -1 "
        cn.Execute(sql)


        'Routine per saldi spesa dei progetti
        'AL PRESENTE ESCLUDE IL PRIMO LEVEL
        On Error GoTo erroreRP3


        ' The grouping includes P.ID, which is an identity column, so each group is a single table
        ' row. The sums are therefore that row's own values and, unlike the other handler, they
        ' are not negated.
        sql = "SELECT "
        sql &= vbCrLf & "  SUM(P.SaldoOneri)  AS SaldoOneri "
        sql &= vbCrLf & " ,SUM(P.SaldoOneriE)   AS SaldoOneriE"
        sql &= vbCrLf & " ,PR.TitoloBreve  "
        sql &= vbCrLf & " ,P.ID  "
        sql &= vbCrLf & " ,P.IdConto  "
        sql &= vbCrLf & " ,P.IdGruppo  "
        sql &= vbCrLf & " ,P.IdProgetto  "
        sql &= vbCrLf & " ,P.IsoValuta  "
        sql &= vbCrLf & " ,P.IdValuta  "
        sql &= vbCrLf & " ,P.IdSedeCompetenza "
        sql &= vbCrLf & "  FROM " & NomeTabellaOneriaONG & " AS P"
        sql &= vbCrLf & "  INNER JOIN Valute V ON V.Descrizione Like P.IsoValuta"
        sql &= vbCrLf & "  INNER JOIN Progetti PR  ON PR.ID Like P.IdProgetto"
        sql &= vbCrLf & " WHERE Sel = 1 "
        sql &= vbCrLf & " GROUP BY   "
        sql &= vbCrLf & " PR.TitoloBreve  "
        sql &= vbCrLf & " ,P.ID  "
        sql &= vbCrLf & " ,P.IdConto  "
        sql &= vbCrLf & " ,P.IdGruppo  "
        sql &= vbCrLf & " ,P.IdProgetto  "
        sql &= vbCrLf & " ,P.IsoValuta  "
        sql &= vbCrLf & " ,P.IdValuta  "
        sql &= vbCrLf & " ,P.IdSedeCompetenza "
        sql &= vbCrLf & " order by P.IdProgetto"
        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd0.EOF Then
            rrcd0.Close()
            Exit Sub
        End If
        rrcd0.MoveLast()
        PassiBarra = ProgressBar1.Maximum / rrcd0.RecordCount
        ProgressBar1.Visible = True
        PosizioneBarra = 0
        N_TransRR1 = 0
        rrcd0.MoveFirst()
        txtcomando = ""
        Do While Not rrcd0.EOF
            C_valuta1 = rrcd0!IdValuta
            C_Progetto1 = rrcd0!idprogetto
            C_Comp = rrcd0!IdSedeCompetenza
            ' Here the administration site is always the competence site; there is no Loco rule.
            C_Amm = rrcd0!IdSedeCompetenza
            ' Clearing the command on each row stops a skipped row from re-running the previous
            ' row's DELETE.
            txtcomando = ""

            If IsNt(rrcd0!SaldoOneri) And IsNt(rrcd0!SaldoOneriE) Then
                GoTo SaltaRecordOao
            End If

            ' A row that gets registered is then removed from the work table by its ID.
            If Not IsNt(rrcd0!ID) Then
                txtcomando = "DELETE FROM " & NomeTabellaOneriaONG & " WHERE Id = " & rrcd0!ID
            End If

            ' The credit account comes from C_CreditOaOng, which the table-building handler sets
            ' from the checkbox.
            RegistraOneriaOng(C_Comp, C_Amm, C_Progetto1, C_valuta1, C_CreditOaOng)
SaltaRecordOao:
            If PosizioneBarra + PassiBarra < ProgressBar1.Maximum Then
                PosizioneBarra += PassiBarra
            Else
                PosizioneBarra = 0
            End If
            ProgressBar1.Value = PosizioneBarra
            rrcd0.MoveNext()

            ' The DELETE runs only after the cursor has moved past the row it removes.
            If Not IsNt(txtcomando) Then cn.Execute(txtcomando)
        Loop


        ProgressBar1.Visible = False
        ' This repeats the last command built in the loop, if there was one.
        If Not IsNt(txtcomando) Then
            cn.Execute(txtcomando)
        End If
        rrcd0.Close()

        MsgBox(S_InfoRegTra() & N_TransRR1 & S_InfoAnd() & N_TransRR2)
        P_AggiornaLocoSerie(N_TransRR1, N_TransRR2, Id_SedeGlobale)
        Sede_Passaggio = 0
        ProgressBar1.Visible = False

        ' The grid is resized from the work table after posting.
        RidimensionaOneriaONG(DataGrGaOng1, RigheOaO, NomeTabellaOneriaONG)
        Cursor = System.Windows.Forms.Cursors.Default
        Exit Sub
erroreRP3:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub


    Private Sub Button43_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button43.Click
        ' The checkbox chooses which transit account is used as the credit account for later
        ' posting.
        If CheckOaO.CheckState = System.Windows.Forms.CheckState.Unchecked Then
            C_CreditOaOng = F_IdContoTransitorio()
        Else
            C_CreditOaOng = F_IdContoTransitorioE()
        End If
        C_valuta = 0

        DataValute.Text = ""

        ' The chosen account is displayed as its report code followed by its name.
        T_ContoOneriOng.Text = CaricaValore("conti", "ContoReport+' '+Nomeconto", "IdConto", C_CreditOaOng)

        If IsNt(DataTransazione.Text) Or Not IsDate(DataTransazione.Text) Then
            Errore = True
            MsgBox(S_WrongDate())
            DataTransazione.Focus()
            Exit Sub
        End If
        If IsNt(DataFine.Text) Or Not IsDate(DataFine.Text) Then
            Errore = True
            MsgBox(S_WrongDate())
            DataFine.Focus()
            Exit Sub
        End If
        If IsNt(DataInizio.Text) Or Not IsDate(DataInizio.Text) Then
            Errore = True
            MsgBox(S_WrongDate())
            DataInizio.Focus()
            Exit Sub
        End If
        On Error Resume Next
        Cursor = System.Windows.Forms.Cursors.AppStarting
        ' The work table's name ends with NomePc, so the name differs for each value of NomePc.
        NomeTabellaOneriaONG = "ChiusuraOneriAONG" & NomePc
        ' The drop runs under Resume Next, so a missing table does not stop the rebuild.
        cn.Execute("drop table " & NomeTabellaOneriaONG)

        On Error GoTo erroreRP2


        ' The table is rebuilt empty with Sel defaulting to 0, so no rows start out marked.
        sql = "CREATE TABLE [" & NomeTabellaOneriaONG & "] ("
        sql &= vbCrLf & "  [ID] [int] IDENTITY (1,1) NOT NULL "
        sql &= vbCrLf & ",  [Sel] [Bit] not NULL default '0' "
        sql &= vbCrLf & ",  [SaldoOneri] [Decimal] (18,2)  NULL "
        sql &= vbCrLf & ",  [SaldoOneriE] [Decimal] (18,2)  NULL "
        sql &= vbCrLf & ",  [GrandTot] [Decimal] (18,2)  NULL "
        sql &= vbCrLf & ",  [GrandTotE] [Decimal] (18,2)  NULL "
        sql &= vbCrLf & ",  [Badge] nvarchar(20)  NULL "
        sql &= vbCrLf & ",  [IsoValuta] nvarchar(5)  NULL "
        sql &= vbCrLf & ",  [IdConto] [int] NULL "
        sql &= vbCrLf & ",  [IdGruppo] [int] NULL "
        sql &= vbCrLf & ",  [IdProgetto] [int] NULL "
        sql &= vbCrLf & ",  [IdValuta] [int] NULL "
        sql &= vbCrLf & ",  [IdSedeCompetenza] [int] NULL"
        sql &= vbCrLf & ") "
        EseguiSqlComm(sql)

        ' The rebuilt table is filled, and the grid is then resized to match it.
        CaricaChiusureOneriaONG()
        RidimensionaOneriaONG(DataGrGaOng1, RigheOaO, NomeTabellaOneriaONG)
        Cursor = System.Windows.Forms.Cursors.Default
        Exit Sub
erroreRP2:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub
End Class
