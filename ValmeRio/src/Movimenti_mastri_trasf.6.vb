' Works as a launcher for the transfer entry forms and builds part of a transfer report that can
' be filtered by the kind of transfer. Each launch handler zeroes the shared globals
' Id_Transferhq, Id_Progetto, N_transizione and Sede_Passaggio. It then checks with IsNt that the
' accounts the target form needs are configured, and opens that form with LoadForm before hiding
' this one. If an account is missing, it shows a warning and opens nothing. SElab builds a
' carry-forward SELECT that ends in UNION, so another SELECT with the same columns must follow it.
' The radio buttons decide which source forms that SELECT keeps.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop

Partial Friend Class Movimenti_mastri_trasf
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Any error raised while returning to the previous form is ignored because of On Error Resume
    ''' Next.
    ''' </summary>
    Private Sub Movimenti_mastri_trasf_FormClosed(eventSender As Object, eventArgs As FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        Back_Form()
    End Sub

    Private Sub Command16_Click(sender As Object, e As EventArgs) Handles Command16.Click
        ' The five language variants are set just before S_Ask is shown in the Yes/No box.
        ITA = "Incasso in loco ?"
        ENG = "Cash on field ?"
        ESP = "¿Recolección en el lugar?"
        POR = "Coleta no local?"
        FRA = "Collecte sur place ?"
        ' Yes opens the on-site collection form and No opens the standard one. Both branches zero
        ' the same four globals first. No account check is made here.
        If MsgBox(S_Ask, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Id_Transferhq = 0
            Id_Progetto = 0
            N_transizione = 0
            Sede_Passaggio = 0
            LoadForm("TransferhqLocoIncassoDonor", True)
            Me.Hide()
        Else
            Id_Transferhq = 0
            Id_Progetto = 0
            N_transizione = 0
            Sede_Passaggio = 0
            LoadForm("TransferhqIncassoDonor", True)
            Me.Hide()
        End If

    End Sub

    Private Sub Command40_Click(sender As Object, e As EventArgs) Handles Command40.Click
        Id_Transferhq = 0
        Id_Progetto = 0
        N_transizione = 0
        Sede_Passaggio = 0
        ' The globals are already zeroed before this check. If the account is missing, the user
        ' sees the warning and no form opens.
        If IsNt(F_ContoPrestitiAProgetti()) Then MsgBox(S_WarnAccTransfers) : Exit Sub
        LoadForm("TransfersHQCambiaValutaIE", True)
        Me.Hide()
    End Sub

    Private Sub Command70_Click(sender As Object, e As EventArgs) Handles Command70.Click
        Id_Transferhq = 0
        Id_Progetto = 0
        N_transizione = 0
        Sede_Passaggio = 0
        ' Both accounts must be configured. Only the first missing one is reported, because each
        ' check exits on failure.
        If IsNt(F_ProgettiCreditiOng()) Then MsgBox(S_WarnAccNgosCredits) : Exit Sub
        If IsNt(F_ProgettiDebiti_V_Ong()) Then MsgBox(S_WarnAccDebitsToNgo) : Exit Sub
        LoadForm("TransfersProjToOng", True)
        Me.Hide()
    End Sub

    Private Sub Command21_Click(sender As Object, e As EventArgs) Handles Command21.Click
        Id_Transferhq = 0
        Id_Progetto = 0
        N_transizione = 0
        Sede_Passaggio = 0
        ' The check uses F_ContoTransfersDaLoco, but the message shown is S_WarnAccDebitsToNgo.
        If IsNt(F_ContoTransfersDaLoco()) Then MsgBox(S_WarnAccDebitsToNgo) : Exit Sub
        LoadForm("TransferhqToHq", True)
        Me.Hide()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Id_Transferhq = 0
        Id_Progetto = 0
        N_transizione = 0
        Sede_Passaggio = 0
        ' The compensation form needs both the transfers account and the compensations account.
        ' The transfers account is checked first.
        If IsNt(F_ContoTransfers()) Then MsgBox(S_WarnAccTransfers) : Exit Sub
        If IsNt(F_ContoCompensazioni()) Then MsgBox(S_WarnAccCompensazioni) : Exit Sub
        LoadForm("TransfersHQCompensazioni", True)
        Me.Hide()

    End Sub

    Private Sub Command28_Click(sender As Object, e As EventArgs) Handles Command28.Click
        ' Silently does nothing unless Id_SedeGlobale is 1. After that, the user also needs the
        ' AB_Inserisci right. Unlike the other handlers, this one resets only Id_Progetto and
        ' leaves the other three globals as they were.
        If Id_SedeGlobale <> 1 Then Exit Sub
        If AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato) : Exit Sub
        End If

        Id_Progetto = 0
        If IsNt(F_ContoTransfers()) Then MsgBox(S_WarnAccTransfers) : Exit Sub
        LoadForm("TransfersALocoCorrezione", True)
        Me.Hide()
    End Sub

    Private Sub Command41_Click(sender As Object, e As EventArgs) Handles Command41.Click
        Id_Transferhq = 0
        Id_Progetto = 0
        N_transizione = 0
        Sede_Passaggio = 0
        Dim ContoTransfers As Double
        ' The account id is held in a Double only so it can be tested with IsNt before
        ' Transferhq_IE opens.
        ContoTransfers = F_ContoTransfers()
        If IsNt(ContoTransfers) Then MsgBox(S_WarnAccTransfers) : Exit Sub
        LoadForm("Transferhq_IE", True)
        Me.Hide()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Id_Transferhq = 0
        Id_Progetto = 0
        N_transizione = 0
        Sede_Passaggio = 0
        Dim ContoTransfers As Double
        ContoTransfers = F_ContoTransfers()
        If IsNt(ContoTransfers) Then MsgBox(S_WarnAccTransfers) : Exit Sub
        ' The same variable is reused for a second check, so both the transfers account and the
        ' loans-to-projects account must be set. Command40 opens the same form and checks only the
        ' loans account. Button1 checks only the transfers account.
        ContoTransfers = F_ContoPrestitiAProgetti()
        If IsNt(ContoTransfers) Then MsgBox(S_WarnAccTransfers) : Exit Sub
        LoadForm("TransfersHQCambiaValutaIE", True)
        Me.Hide()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Id_Transferhq = 0
        Id_Progetto = 0
        N_transizione = 0
        Sede_Passaggio = 0
        Dim ContoTransfers As Double
        ContoTransfers = F_ContoTransfers()
        If IsNt(ContoTransfers) Then MsgBox(S_WarnAccTransfers) : Exit Sub
        LoadForm("TransfersHQCambiaValutaIE", True)
        Me.Hide()
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Id_Transferhq = 0
        Id_Progetto = 0
        N_transizione = 0
        Sede_Passaggio = 0
        Dim ContoTransfers As Double
        ContoTransfers = F_ContoTransfers()
        If IsNt(ContoTransfers) Then MsgBox(S_WarnAccTransfers) : Exit Sub
        ' TransfersInviaPR needs only the transfers account.
        LoadForm("TransfersInviaPR", True)
        Me.Hide()
    End Sub

    Private Sub Command42_Click(sender As Object, e As EventArgs) Handles Command42.Click
        Id_Transferhq = 0
        Id_Progetto = 0
        N_transizione = 0
        Sede_Passaggio = 0
        Dim ContoPrestito As Double
        ' The loan form depends on F_ContoInviiTraloco. If it is missing, the generic
        ' S_WarnAccMissing message is shown.
        ContoPrestito = F_ContoInviiTraloco()

        If IsNt(ContoPrestito) Then MsgBox(S_WarnAccMissing) : Exit Sub

        LoadForm("TransfersLoanHq", True)
        Me.Hide()
    End Sub

    Private Sub Text1_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles Text1.KeyPress
        ' Enter (code 13) calls Ridimensiona. The character is written back unchanged, so the key
        ' still reaches the text box unless its code is 0.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then Ridimensiona()
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Copies the whole grid through the clipboard into the ExpForm sheet of an Excel workbook in
    ''' the temp folder, then saves it under this form's name. Anything already on the clipboard is
    ''' replaced.
    ''' </summary>
    Private Sub EsportaInExcel()
        If DataGrid1 Is Nothing Then Exit Sub

        Dim NomeFoglio As String

        NomeFoglio = NomeFolderTemp & "\ExpForm.xlsx"
        GetExcel(NomeFoglio)

        MyXl.Application.Visible = True
        FocusSheet("ExpForm")
        DataGrid1.SelectAll()
        ' GetClipboardContent gives the selected cells in a form Excel can paste. Without
        ' SelectAll, only the current selection would be exported.
        Clipboard.SetDataObject(DataGrid1.GetClipboardContent())

        xlSheet.Range( _
            "A1", Type.Missing).Activate()
        xlSheet.Paste(Type.Missing, Type.Missing)
        xlSheet.Cells.Select()
        xlSheet.Cells.RowHeight = 14.4
        ' Columns and rows are auto-fitted to the pasted text after a fixed row height has been
        ' set.
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()
        xlSheet.Columns("A:A", Type.Missing).Select()
        ' The first pasted column is deleted and the rest shift left, so the data starts in column
        ' A.
        MyXl.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)
        NomeFoglio = Me.Name
        SalvaXls(NomeFoglio)
    End Sub

    ''' <summary>
    ''' Builds one aggregated "Riporto" row that carries forward the totals before DataInizio. It
    ''' returns an empty string when DataInizio is empty or equals F_DataEsercizio, so in those
    ''' cases no carry-forward row is added.
    ''' </summary>
    Private Function SElab() As String

        SElab = ""
        If IsNt(DataInizio.Text) Then Exit Function

        If (Not IsNt(DataInizio.Text) And DataInizio.Text = F_DataEsercizio()) = True Then Exit Function

        ' The column list and its order must match the SELECT this string is unioned with. Only
        ' the four amount columns hold real sums, cast to decimal(18,2). The other columns hold
        ' fixed placeholders.
        SElab = "SELECT "
        SElab = SElab & vbCrLf & " 0 as IDTransazione, "
        ' The report date and the transaction date are both set to DataInizio, using the literal
        ' built by StringaData.
        SElab = SElab & StringaData(CDate(DataInizio.Text)) & " As DataReport,"
        SElab = SElab & vbCrLf & " 0 as NumeroTransazione, "
        SElab = SElab & vbCrLf & " 'Riporto  ' as Description,"
        SElab = SElab & vbCrLf & " ' ' as Ref_Nr, "
        SElab = SElab & vbCrLf & " 0 as IdValuta, "
        SElab = SElab & vbCrLf & " '' as Descrizione, "
        SElab = SElab & vbCrLf & " cast( sum(P.ImportoDepositi)  AS decimal(18, 2) ) as ImportoDepositi, "
        SElab = SElab & vbCrLf & " cast( sum(P.ImportoPrelievi)  AS decimal(18, 2) ) as ImportoPrelievi, "
        SElab = SElab & vbCrLf & " cast( sum(P.EuroDepositi)  AS decimal(18, 2) ) as EuroDepositi, "
        SElab = SElab & vbCrLf & " cast( sum(P.EuroPrelievi)  AS decimal(18, 2) ) as EuroPrelievi, "
        SElab = SElab & vbCrLf & " 0 as tasso,"
        SElab = SElab & vbCrLf & " 0 as idprogettorendiconto,"
        SElab = SElab & vbCrLf & " ' ' as Progetto,"
        SElab = SElab & vbCrLf & " cast((0) as bit) as Spunta, "
        SElab = SElab & vbCrLf & " 0 As IdSede, "
        SElab = SElab & vbCrLf & " ' ' as Città,"
        SElab = SElab & vbCrLf & " ' ' as Competenza,"
        SElab = SElab & vbCrLf & " ' ' as Field,"
        SElab = SElab & vbCrLf & " ' ' as Conto,  "
        SElab = SElab & vbCrLf & " ' ' as Seziva,  "
        SElab = SElab & vbCrLf & StringaData(CDate(DataInizio.Text)) & " as DataTransazione  "
        SElab = SElab & vbCrLf & " FROM "
        SElab = SElab & vbCrLf & " Partitadoppia AS P "
        SElab = SElab & vbCrLf & " LEFT JOIN Valute AS V ON P.IdValuta = V.Id "
        ' Keeps a posting only if some row with the same IdSede and NumeroTransazione uses one of
        ' the transfer accounts. F_ContoTransfers and F_ContoInvii are always included. Each other
        ' account is added only when it is configured.
        Dim sql As String = ""
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " EXISTS (select NumeroTransazione from Partitadoppia B"
        sql = sql & vbCrLf & "          WHERE (IdSede= P.idSede) And (NumeroTransazione = P.numeroTransazione )"
        sql = sql & vbCrLf & "               And (   B.idconto = " & F_ContoTransfers()
        sql = sql & vbCrLf & "                       Or B.idconto = " & F_ContoInvii()
        If Not IsNt(F_DareIntroitiDonor()) Then
            sql = sql & vbCrLf & "                        Or  B.idconto = " & F_DareIntroitiDonor()
        End If
        If Not IsNt(F_ContoTransfersDaLoco()) Then
            sql = sql & vbCrLf & "                        Or  B.idconto = " & F_ContoTransfersDaLoco()
        End If
        If Not IsNt(F_ContoInviiDaloco()) Then
            sql = sql & vbCrLf & "                        Or  B.idconto = " & F_ContoInviiDaloco()
        End If
        If Not IsNt(F_ContoInviiTraloco()) Then
            sql = sql & vbCrLf & "                        Or  B.idconto = " & F_ContoInviiTraloco()
        End If
        If Not IsNt(F_ContoCompensazioni()) Then
            sql = sql & vbCrLf & "                        Or  B.idconto = " & F_ContoCompensazioni()
        End If
        If Not IsNt(F_ProgettiDebiti_V_Ong()) Then
            sql = sql & vbCrLf & "                        Or  B.idconto = " & F_ProgettiDebiti_V_Ong()
        End If
        If Not IsNt(F_ContoInvii()) Then
            sql = sql & vbCrLf & "                        Or  B.idconto = " & F_ContoInvii()
        End If
        ' This condition compares the outer row P's account, not B's.
        If Not IsNt(F_AvereIntroitiDonor()) Then
            sql = sql & vbCrLf & "                        or  p.idconto = " & F_AvereIntroitiDonor()
        End If
        sql = sql & vbCrLf & "))"
        ' The radio button limits the report to transactions linked in partitadoppiaCollegate from
        ' the chosen source forms. A transaction matches when its number appears in any of the
        ' four number columns for the same site. For example, with RadioButton2 checked, only
        ' transactions recorded by TransfersHQCambiaIE or TransfersHQCambiaValutaIE are summed.
        If RadioButton1.Checked = True Then
            sql = sql & vbCrLf & " and EXISTS (Select Numerotransazione from partitadoppiaCollegate "
            sql = sql & vbCrLf & "              WHERE (Form ='Transferhq_IE' OR Form ='TransfersALocoCorrezione' )"
            sql = sql & vbCrLf & "              AND (idsede = P.idsede)"
            sql = sql & vbCrLf & "              AND (Numerotransazione = P.numerotransazione"
            sql = sql & vbCrLf & "                      OR Numerotransazione1 = P.numerotransazione"
            sql = sql & vbCrLf & "                      OR Numerotransazione2 = P.numerotransazione"
            sql = sql & vbCrLf & "                      OR Numerotransazione3 = P.numerotransazione"
            sql = sql & vbCrLf & "                  )"
            sql = sql & vbCrLf & "              )"
        ElseIf RadioButton2.Checked = True Then
            sql = sql & vbCrLf & " and EXISTS (Select Numerotransazione from partitadoppiaCollegate "
            sql = sql & vbCrLf & "              WHERE (Form ='TransfersHQCambiaIE' OR Form ='TransfersHQCambiaValutaIE')"
            sql = sql & vbCrLf & "              AND (idsede = P.idsede)"
            sql = sql & vbCrLf & "              AND (Numerotransazione = P.numerotransazione"
            sql = sql & vbCrLf & "                      OR Numerotransazione1 = P.numerotransazione"
            sql = sql & vbCrLf & "                      OR Numerotransazione2 = P.numerotransazione"
            sql = sql & vbCrLf & "                      OR Numerotransazione3 = P.numerotransazione"
            sql = sql & vbCrLf & "                  )"
            sql = sql & vbCrLf & "              )"
        ElseIf RadioButton3.Checked = True Then
            sql = sql & vbCrLf & " and EXISTS (Select Numerotransazione from partitadoppiaCollegate "
            sql = sql & vbCrLf & "              WHERE (Form ='TransferhqIncassoDonor' OR Form ='TransferhqLocoIncassoDonor')"
            sql = sql & vbCrLf & "              AND (idsede = P.idsede)"
            sql = sql & vbCrLf & "              AND (Numerotransazione = P.numerotransazione"
            sql = sql & vbCrLf & "                      OR Numerotransazione1 = P.numerotransazione"
            sql = sql & vbCrLf & "                      OR Numerotransazione2 = P.numerotransazione"
            sql = sql & vbCrLf & "                      OR Numerotransazione3 = P.numerotransazione"
            sql = sql & vbCrLf & "                  )"
            sql = sql & vbCrLf & "              )"
        ElseIf RadioButton5.Checked = True Then
            sql = sql & vbCrLf & " and EXISTS (Select Numerotransazione from partitadoppiaCollegate "
            sql = sql & vbCrLf & "              WHERE (Form ='TransferhqToHq' ) "
            sql = sql & vbCrLf & "              AND (idsede = P.idsede)"
            sql = sql & vbCrLf & "              AND (Numerotransazione = P.numerotransazione"
            sql = sql & vbCrLf & "                      OR Numerotransazione1 = P.numerotransazione"
            sql = sql & vbCrLf & "                      OR Numerotransazione2 = P.numerotransazione"
            sql = sql & vbCrLf & "                      OR Numerotransazione3 = P.numerotransazione"
            sql = sql & vbCrLf & "                  )"
            sql = sql & vbCrLf & "              )"
        ElseIf RadioButton7.Checked = True Then
            sql = sql & vbCrLf & " and EXISTS (Select Numerotransazione from partitadoppiaCollegate "
            sql = sql & vbCrLf & "              WHERE (Form ='TransfersLoanHq' ) "
            sql = sql & vbCrLf & "              AND (idsede = P.idsede)"
            sql = sql & vbCrLf & "              AND (Numerotransazione = P.numerotransazione"
            sql = sql & vbCrLf & "                      OR Numerotransazione1 = P.numerotransazione"
            sql = sql & vbCrLf & "                      OR Numerotransazione2 = P.numerotransazione"
            sql = sql & vbCrLf & "                      OR Numerotransazione3 = P.numerotransazione"
            sql = sql & vbCrLf & "                  )"
            sql = sql & vbCrLf & "              )"
        ElseIf RadioButton8.Checked = True Then
            sql = sql & vbCrLf & " and EXISTS (Select Numerotransazione from partitadoppiaCollegate "
            sql = sql & vbCrLf & "              WHERE (Form ='TransfersProjToOng' ) "
            sql = sql & vbCrLf & "              AND (idsede = P.idsede)"
            sql = sql & vbCrLf & "              AND (Numerotransazione = P.numerotransazione"
            sql = sql & vbCrLf & "                      OR Numerotransazione1 = P.numerotransazione"
            sql = sql & vbCrLf & "                      OR Numerotransazione2 = P.numerotransazione"
            sql = sql & vbCrLf & "                      OR Numerotransazione3 = P.numerotransazione"
            sql = sql & vbCrLf & "                  )"
            sql = sql & vbCrLf & "              )"
        Else
            sql = sql & vbCrLf & " and EXISTS (Select Numerotransazione from partitadoppiaCollegate "
            sql = sql & vbCrLf & "              WHERE (Form ='Transferhq_IE' "
            sql = sql & vbCrLf & "              OR Form ='TransferhqIncassoDonor' "
            sql = sql & vbCrLf & "              OR Form ='TransferhqLocoIncassoDonor' "
            sql = sql & vbCrLf & "              OR Form ='TransferhqToHq' "
            sql = sql & vbCrLf & "              OR Form ='TransfersAcquistoValuta' "
            sql = sql & vbCrLf & "              OR Form ='TransfersHQCambiaIE' "
            sql = sql & vbCrLf & "              OR Form ='TransfersHQCambiaValutaIE' "
            sql = sql & vbCrLf & "              OR Form ='TransfersALocoCorrezione' "
            sql = sql & vbCrLf & "              OR Form ='TransfersHQCompensazioni' "
            sql = sql & vbCrLf & "              OR Form ='TransfersInviaPR' "
            sql = sql & vbCrLf & "              OR Form ='TransfersLoanHq' "
            sql = sql & vbCrLf & "              OR Form ='TransfersProjToOng' "
            sql = sql & vbCrLf & "              )"
            sql = sql & vbCrLf & "              AND (idsede = P.idsede)"
            sql = sql & vbCrLf & "              AND (Numerotransazione = P.numerotransazione"
            sql = sql & vbCrLf & "                      OR Numerotransazione1 = P.numerotransazione"
            sql = sql & vbCrLf & "                      OR Numerotransazione2 = P.numerotransazione"
            sql = sql & vbCrLf & "                      OR Numerotransazione3 = P.numerotransazione"
            sql = sql & vbCrLf & "                  )"
            sql = sql & vbCrLf & "              )"
        End If
        ' The WHERE text is attached to the SELECT only after the form filter is complete, so the
        ' date and optional filters below extend the same clause.
        SElab = SElab & sql
        ' The comparison is strict, so a posting dated on DataInizio itself is left out of the
        ' carry-forward.
        SElab = SElab & " and (DataReport <  " & StringaData(CDate(DataInizio.Text)) & ")"

        ' The project, competence site, administrative site and currency filters are added only
        ' when the matching value is set. Their values are concatenated into the SQL as bare
        ' numbers.
        If Not IsNt(C_Progetto) Then
            SElab = SElab & vbCrLf & " and  "
            SElab = SElab & " p.idprogettorendiconto = " & C_Progetto
        End If

        If Not IsNt(C_Sede) Then
            SElab = SElab & vbCrLf & " and  "
            SElab = SElab & " p.idsedecompetenza = " & C_Sede
        End If

        If Not IsNt(C_SedeAmm) Then
            SElab = SElab & vbCrLf & " and  "
            SElab = SElab & " p.idsedeamm = " & C_SedeAmm
        End If

        If Not IsNt(C_Valuta) Then
            SElab = SElab & vbCrLf & "  and P.idValuta = " & C_Valuta
        End If

        ' The trailing UNION means the caller must append a second SELECT with the same columns.
        ' Otherwise the query is incomplete.
        SElab = SElab & vbCrLf & " UNION "
    End Function


    ''' <summary>
    ''' Clears every radio button, so that SElab falls into its all-forms branch. It then redraws
    ''' and recalculates the totals, and any error is skipped.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        On Error Resume Next
        RadioButton1.Checked = False
        RadioButton2.Checked = False
        RadioButton3.Checked = False
        RadioButton4.Checked = False
        RadioButton5.Checked = False
        RadioButton6.Checked = False
        RadioButton7.Checked = False
        RadioButton8.Checked = False
        Ridimensiona()
        Calcola_totali()
    End Sub

End Class
