' Finds year-end rounding leftovers and shows them on this form. DGACaricaChiusureDC1 rebuilds a
' work table, named by NomeTabellaArrDC, from partitadoppia, then DGACalcolaTotaliDC1 sums its
' Euro column into DGAsaldoProgetti. The button handlers check the filter fields C_Progetto,
' C_Sede, C_ContoF and C_valuta when V_vellalor is set, then call the loading, totals and resizing
' routines. DGACommand81_Click copies DataGridDif2 into Excel through the clipboard and saves the
' workbook. F_SaldoDareGV and F_SaldoAvereGV read the current row of rrcd1, and every query is
' built in the shared sql variable and run on cn.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

#Region "DcProgettoL"

#Region "Button1"
    ''' <summary>
    ''' When V_vellalor is set, at least one of project, office, account or currency must be chosen,
    ''' otherwise focus goes back to the project box.
    ''' </summary>
    Private Sub DGAButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DGAButton1.Click

        If V_vellalor = True Then
            If IsNt(C_Progetto) And IsNt(C_Sede) And IsNt(C_ContoF) And IsNt(C_valuta) Then

                DcProgettoL.Focus()
                Exit Sub
            End If

        End If

        ' C_valuta is cleared after the check above, so a currency alone lets the check pass but
        ' is not used as a filter by the calls below.
        C_valuta = Nothing 'salto il controllo
        DataValute.Text = ""

        DGACaricaChiusure()
        DGACalcolaTotali()
        DGARidimensiona()

    End Sub
    ''' <summary>
    ''' Sums Euro over the work table and shows it with two decimals. The label is set to 0.00
    ''' first, so it still shows zero if the query fails under Resume Next. SUM over no rows returns
    ''' one NULL row, and assigning that NULL to the Double fails, so the label is then rewritten
    ''' from saldo, which is still 0.
    ''' </summary>
    Private Sub DGACalcolaTotaliDC1()
        On Error Resume Next


        Dim rs2 As ADODB.Recordset
        rs2 = New ADODB.Recordset


        sql = " SELECT"
        sql = sql & vbCrLf & " SUM(Euro ) As Saldo"

        sql = sql & vbCrLf & " from " & NomeTabellaArrDC

        ' Rows inserted by DGACaricaChiusureDC1 already have Curr 0 because of its HAVING clause,
        ' so for that table this filter keeps every row.
        sql = sql & " Where  " & NomeTabellaArrDC & ".Curr  =0 "

        Dim saldo As Double = 0

        'Saldo
        DGAsaldoProgetti.Text = FormatNumber(0, 2)

        rs2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If rs2.EOF = False Then

            saldo = rs2.Fields("saldo").Value

            DGAsaldoProgetti.Text = FormatNumber(saldo, 2)
        End If
        rs2.Close()
        rs2 = Nothing
        Cursor = Cursors.Default
    End Sub
#End Region


    ''' <summary>
    ''' Rebuilds the work table for the year of DataFine. It needs an end date and at least one of
    ''' sede or project, and the user must confirm. It then drops and recreates the table, inserts
    ''' the grouped totals, fills Saldo and SaldoBadge, and removes rows where both totals are zero.
    ''' </summary>
    Private Sub DGACaricaChiusureDC1()
        If IsNt(DataFine.Text) Then Exit Sub

        If IsNt(C_Sede) And IsNt(C_Progetto) Then Exit Sub

        ' The cursor is reset before the prompt so the question is not shown with a busy cursor,
        ' and it is set to AppStarting only after the user answers Yes.
        Cursor = Cursors.Default
        If MsgBox(S_Ricalcolo, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = vbNo Then
            Exit Sub
        End If
        Cursor = Cursors.AppStarting

        ' Resume Next lets the drop go on when the table does not exist yet, as on the first run.
        On Error Resume Next


        sql = "drop TABLE [" & NomeTabellaArrDC & "] "
        EseguiSqlComm(sql)

        sql = "Create TABLE [" & NomeTabellaArrDC & "]"
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " Id int NOT NULL IDENTITY (1, 1)"

        sql = sql & vbCrLf & " , idgruppo Int NULL"
        sql = sql & vbCrLf & " , IDConto Int NULL"
        sql = sql & vbCrLf & " , IDContatto Int NULL"
        sql = sql & vbCrLf & " , Badge Nvarchar(25) NULL"
        sql = sql & vbCrLf & " , idprogettorendiconto Int NULL"
        sql = sql & vbCrLf & " , IdSedeCompetenza INT Null"
        sql = sql & vbCrLf & " , IdSedeAmm Int NULL"
        sql = sql & vbCrLf & " , IdValuta Int NULL"
        sql = sql & vbCrLf & " , Curr Decimal (18,2) NULL "

        sql = sql & vbCrLf & " , Euro Decimal (18,2) NULL "
        sql = sql & vbCrLf & " , Saldo Decimal (18,2) NULL "
        sql = sql & vbCrLf & " , SaldoBadge Decimal (18,2) NULL "

        ' Sel defaults to 0, but the insert below writes 1, so every loaded row starts selected.
        sql = sql & vbCrLf & " , Sel Bit Not NULL default '0'"
        sql = sql & vbCrLf & " ) "
        EseguiSqlComm(sql)

        sql = " INSERT INTO " & NomeTabellaArrDC & "("
        sql = sql & vbCrLf & "    idgruppo"
        sql = sql & vbCrLf & " , IDConto"
        sql = sql & vbCrLf & " , IDContatto"
        sql = sql & vbCrLf & " , Badge"
        sql = sql & vbCrLf & " , idprogettorendiconto"
        sql = sql & vbCrLf & " , IdSedeCompetenza"
        sql = sql & vbCrLf & " , IdSedeAmm"
        sql = sql & vbCrLf & " , IdValuta"
        sql = sql & vbCrLf & " , Curr"
        sql = sql & vbCrLf & " , Euro"
        sql = sql & vbCrLf & " , Saldo"
        sql = sql & vbCrLf & " , SaldoBadge"

        sql = sql & vbCrLf & " , Sel"
        sql = sql & vbCrLf & ")"

        sql = sql & vbCrLf & " SELECT"
        sql = sql & vbCrLf & "  idgruppo"
        sql = sql & vbCrLf & " , IDConto"
        sql = sql & vbCrLf & " , IDContatto"
        sql = sql & vbCrLf & " , Badge"
        sql = sql & vbCrLf & " , idprogettorendiconto"
        sql = sql & vbCrLf & " , IdSedeCompetenza"
        sql = sql & vbCrLf & " , IdSedeAmm"
        sql = sql & vbCrLf & " , IdValuta"
        ' Curr is the net amount in the entry currency and Euro the net amount in euro, for each
        ' distinct combination of the grouped keys.
        sql = sql & vbCrLf & " , Sum(ImportoDepositi - ImportoPrelievi) AS Curr"
        sql = sql & vbCrLf & " , Sum(EuroDepositi - EuroPrelievi) AS Euro"
        sql = sql & vbCrLf & " , 0 as saldo "
        sql = sql & vbCrLf & " , 0 as saldoBadge "

        sql = sql & vbCrLf & " ,1"
        sql = sql & vbCrLf & " FROM  partitadoppia"

        ' Only entries whose account has idMastro 2 or 3 (BETWEEN includes both ends) are counted.
        sql = sql & vbCrLf & " Where exists(select IdMastro from conti where conti.idconto = partitadoppia.idconto and conti.idMastro between 2 and 3)"
        ' Only the year of DataFine is used, so any end date in a year selects every entry of that
        ' calendar year, not just those up to the date.
        sql = sql & vbCrLf & " AND (  Year(DataTransazione) = " & Year(CDate(DataFine.Text)) & ") "


        ' Each filter is added only when its value is not empty, and the values are concatenated
        ' straight into the SQL text.
        If IsNt(C_Sede) = False Then
            sql = sql & vbCrLf & " and  idsedecompetenza = " & C_Sede

        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and  idprogettorendiconto = " & C_Progetto

        End If
        If IsNt(C_valuta) = False Then
            sql = sql & vbCrLf & " and  idValuta = " & C_valuta

        End If
        If IsNt(C_ContoF) = False Then
            sql = sql & vbCrLf & " and (idConto=" & C_ContoF & " )"

        End If
        ' A group is kept when its currency movements cancel out but its euro movements leave a
        ' remainder. For example, deposits of 100.00 and withdrawals of 100.00 in currency, worth
        ' 91.50 and 91.48 in euro, give Curr 0 and Euro 0.02, so the row is kept.
        sql = sql & vbCrLf & " GROUP BY idgruppo, IDConto, IDContatto, Badge, idprogettorendiconto, IdSedeCompetenza, IdSedeAmm, IdValuta"

        '----Sia avere che dare Pè ZERO ALLORA VA BENE E DEVE ESSERE IN COMSIDERAZIONE

        sql = sql & vbCrLf & " HAVING (SUM(ImportoDepositi - ImportoPrelievi) =0)"

        sql = sql & vbCrLf & " And (Not (SUM(EuroDepositi - EuroPrelievi) = 0)) "

        ' From here on, errors jump to Errore, which shows the message, saves the SQL text, and
        ' resumes at the statement after the one that failed. The later updates therefore still
        ' run.
        On Error GoTo Errore
        cn.Execute(sql)
        On Error GoTo 0

        ' Fill Saldo for rows without a Badge with the euro total for the year. The subquery does
        ' not match on project, so the total covers every project with the same keys. A NULL
        ' IDContatto is matched to a NULL IDContatto.
        sql = " UPDATE " & NomeTabellaArrDC & " SET Saldo ="
        sql = sql & vbCrLf & " (SELECT        SUM(EuroDepositi - EuroPrelievi) AS Expr1"
        sql = sql & vbCrLf & "      FROM           partitadoppia AS P"
        sql = sql & vbCrLf & "       WHERE     (  Year(DataTransazione) = " & Year(CDate(DataFine.Text)) & ") "

        sql = sql & vbCrLf & "      AND (idgruppo = " & NomeTabellaArrDC & ".idgruppo) "
        sql = sql & vbCrLf & "      AND (IDConto = " & NomeTabellaArrDC & ".IDConto) "
        sql = sql & vbCrLf & "      AND ((IDContatto = " & NomeTabellaArrDC & ".IDContatto) OR (IDContatto Is Null AND " & NomeTabellaArrDC & ".IDContatto Is Null))"
        sql = sql & vbCrLf & "      AND (IDSedeCompetenza = " & NomeTabellaArrDC & ".IDSedeCompetenza) "
        sql = sql & vbCrLf & "      AND (IdSedeAmm = " & NomeTabellaArrDC & ".IdSedeAmm) "
        sql = sql & vbCrLf & "      AND (IdValuta = " & NomeTabellaArrDC & ".IdValuta) "
        sql = sql & vbCrLf & "      AND (Badge Is Null)"

        ' These conditions refer to the outer work-table row, not to P. An outer row that does not
        ' match them gets an empty subquery, so SUM gives NULL, which is turned into 0 further
        ' down.
        If IsNt(C_Sede) = False Then
            sql = sql & vbCrLf & " and  " & NomeTabellaArrDC & ".idsedecompetenza = " & C_Sede

        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and " & NomeTabellaArrDC & ".idprogettorendiconto = " & C_Progetto

        End If
        If IsNt(C_valuta) = False Then
            sql = sql & vbCrLf & " and " & NomeTabellaArrDC & ".idValuta = " & C_valuta

        End If
        If IsNt(C_ContoF) = False Then
            sql = sql & vbCrLf & " and (" & NomeTabellaArrDC & ".idConto=" & C_ContoF & " )"

        End If
        sql = sql & vbCrLf & "      )  "
        sql = sql & vbCrLf & "     WHERE  (Badge Is Null)"

        cn.Execute(sql)

        ' Does the same for rows that have a Badge, matching on Badge equality. IDContatto is
        ' compared with plain equality here, so a badged row with a NULL IDContatto gets NULL and
        ' ends up with SaldoBadge 0.
        sql = " UPDATE " & NomeTabellaArrDC & " SET SaldoBadge ="
        sql = sql & vbCrLf & "  (SELECT        SUM(EuroDepositi - EuroPrelievi) AS Expr1"
        sql = sql & vbCrLf & "      FROM           partitadoppia AS P"
        sql = sql & vbCrLf & "       WHERE      ( Year(DataTransazione) = " & Year(CDate(DataFine.Text)) & ") "

        sql = sql & vbCrLf & "      AND (idgruppo = " & NomeTabellaArrDC & ".idgruppo) "
        sql = sql & vbCrLf & "      AND (IDConto = " & NomeTabellaArrDC & ".IDConto) "
        sql = sql & vbCrLf & "      AND (IDContatto = " & NomeTabellaArrDC & ".IDContatto)"

        sql = sql & vbCrLf & "      AND (IDSedeCompetenza = " & NomeTabellaArrDC & ".IDSedeCompetenza) "
        sql = sql & vbCrLf & "      AND (IdSedeAmm = " & NomeTabellaArrDC & ".IdSedeAmm) "
        sql = sql & vbCrLf & "      AND (IdValuta = " & NomeTabellaArrDC & ".IdValuta) "
        sql = sql & vbCrLf & "      AND (Badge = " & NomeTabellaArrDC & ".Badge)"

        If IsNt(C_Sede) = False Then
            sql = sql & vbCrLf & " and " & NomeTabellaArrDC & ".idsedecompetenza = " & C_Sede

        End If
        If IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & " and " & NomeTabellaArrDC & ".idprogettorendiconto = " & C_Progetto

        End If
        If IsNt(C_valuta) = False Then
            sql = sql & vbCrLf & " and " & NomeTabellaArrDC & ".idValuta = " & C_valuta

        End If
        If IsNt(C_ContoF) = False Then
            sql = sql & vbCrLf & " and (" & NomeTabellaArrDC & ".idConto=" & C_ContoF & " )"

        End If
        sql = sql & vbCrLf & "      )  "
        sql = sql & vbCrLf & "     WHERE NOT  (Badge Is Null)"

        cn.Execute(sql)

        ' NULLs become 0 so the comparisons in the next update are true or false rather than
        ' unknown.
        sql = " UPDATE " & NomeTabellaArrDC & " SET Saldo = 0 where  saldo IS NULL"
        cn.Execute(sql)

        sql = " UPDATE " & NomeTabellaArrDC & " SET SaldoBadge = 0 where  SaldoBadge IS NULL"
        cn.Execute(sql)


        ' Badged rows have Saldo 0 from the previous steps, so they take SaldoBadge here. For
        ' example, Saldo NULL→0 and SaldoBadge 0.02 give Saldo 0.02. Rows without a badge keep
        ' SaldoBadge 0 and are left unchanged.
        sql = " UPDATE " & NomeTabellaArrDC & " SET Saldo = saldoBadge where (saldo =0 ) and not (SaldoBadge =0 )"
        cn.Execute(sql)

        Cursor = Cursors.Default


        '-ELIMINO TUTTO IL CIO CHè NON SERVE A MIO PIACI
        '----Sia avere che dare Pè ZERO ALLORA VA BENE E DEVE ESSERE IN COMSIDERAZIONE

        sql = "delete from " & NomeTabellaArrDC
        sql = sql & vbCrLf & "  where"
        sql = sql & vbCrLf & "  (Curr =0)"
        sql = sql & vbCrLf & " and  (Euro =0)"
        EseguiSqlComm(sql)

        ' The grid layout is refreshed only after all the updates and the delete have run.
        DGARidimensiona1()
        Cursor = Cursors.Default

        Exit Sub
' Shared error handler for the insert and the updates. Resume Next continues the routine after
' each failure.
Errore:
        MsgBox(Err.Description)

        SalvaInTxtComando(sql)
        Cursor = Cursors.Default
        Resume Next

    End Sub

    ''' <summary>
    ''' Exports the grid to Excel. The workbook path goes to GetExcel, the sheet named ExpForm is
    ''' selected, the grid is pasted at A1 and formatted, and the file is saved under a name built
    ''' from the filters.
    ''' </summary>
    Private Sub DGACommand81_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DGACommand81.Click

        ' With no grid there is nothing to copy, so Excel is never opened.
        If DataGridDif2 Is Nothing Then Exit Sub
        Dim NomeFile As String

        GetExcel(NomeFolderTemp & "\ExpForm.xlsx")


        MyXl.Application.Visible = True


        FocusSheet("ExpForm")


        ' SelectAll and SetDataObject replace whatever the clipboard held before the paste into
        ' the sheet.
        DataGridDif2.SelectAll()
        Clipboard.SetDataObject(DataGridDif2.GetClipboardContent)

        'Incollo tutto nel foglio di Excel indicato


        xlSheet.Range("A1").Activate()
        xlSheet.Paste()

        xlSheet.Cells.Select()
        ' The fixed height is set first and then overridden by the row AutoFit, so rows end up
        ' sized to their content.
        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Cells.EntireColumn.AutoFit()
        xlSheet.Cells.EntireRow.AutoFit()
        xlSheet.Columns("A:A").Select()

        ' Deletes the first pasted column and shifts the remaining columns left.
        MyXl.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)

        ' For example, project text ABC and sede text XYZ give the name Arrotondamenti_ABC_XYZ.
        ' Empty fields are skipped together with their underscore.
        NomeFile = "Arrotondamenti"
        If IsNt(DcProgettoL.Text) = False Then
            NomeFile = NomeFile & "_" & DcProgettoL.Text

        End If
        If IsNt(DCSede.Text) = False Then
            NomeFile = NomeFile & "_" & DCSede.Text

        End If
        SalvaXls(NomeFile)

    End Sub

    ''' <summary>
    ''' Runs the same check as DGAButton1_Click but keeps C_valuta, so a chosen currency still
    ''' filters the load. It also resizes before computing the totals.
    ''' </summary>
    Private Sub DGAButton11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DGAButton11.Click

        If V_vellalor = True Then
            If IsNt(C_Progetto) And IsNt(C_Sede) And IsNt(C_ContoF) And IsNt(C_valuta) Then

                DcProgettoL.Focus()
                Exit Sub
            End If

        End If
        DGACaricaChiusure1()
        DGARidimensiona1()
        DGACalcolaTotali1()

    End Sub

    ''' <summary>
    ''' Returns the currency balance (deposits minus withdrawals) dated before DataFine for the keys
    ''' of the current rrcd1 row, limited to idprogettorendiconto 10000001. rrcd1 must be positioned
    ''' on a row. The result is 0 when DataFine is empty, there are no rows, or the sum is NULL.
    ''' </summary>
    Private Function F_SaldoDareGV() As Double

        F_SaldoDareGV = 0
        If IsNt(DataFine.Text) Then Exit Function

        sql = "Select sum(importodepositi-importoprelievi) as Valore from partitadoppia P"
        sql = sql & vbNewLine & "       where p.idconto = " & rrcd1.Fields("idconto").Value
        sql = sql & vbNewLine & "       and p.idprogettorendiconto = 10000001"
        sql = sql & vbNewLine & "       and p.idValuta = " & rrcd1.Fields("IdValuta").Value
        sql = sql & vbNewLine & "       and p.idgruppo = " & rrcd1.Fields("IdGruppo").Value

        sql = sql & vbNewLine & "       and p.idsedecompetenza = " & rrcd1.Fields("IdSedeCompetenza").Value
        sql = sql & vbNewLine & "       and p.idsedeamm = " & rrcd1.Fields("IdSedeAmm").Value

        ' Badge and contact filters are added only when the row has them, so a row without a badge
        ' sums the entries of every badge for the other keys.
        If IsNt(rrcd1.Fields("Badge").Value) = False Then
            ' Quotes are doubled so a badge containing an apostrophe stays inside the SQL string
            ' literal.
            sql = sql & vbNewLine & "       and p.badge = '" & Replace(rrcd1.Fields("Badge").Value & "", "'", "''") & "'"
        End If
        If IsNt(rrcd1.Fields("idContatto").Value) = False Then
            sql = sql & vbNewLine & "       and p.idcontatto = " & rrcd1.Fields("idContatto").Value


        End If

        ' The comparison is strictly earlier than the end date, so entries dated on DataFine
        ' itself are left out.
        sql = sql & vbNewLine & " and datatransazione < " & MinoreStringaData(CDate(DataFine.Text))

        Dim rs As New ADODB.Recordset
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If rs.EOF = False Then
            If IsNt(rs.Fields("Valore").Value) = False Then
                F_SaldoDareGV = rs.Fields("Valore").Value

            End If

        End If



        rs.Close()

    End Function

    ''' <summary>
    ''' Mirrors F_SaldoDareGV but on the euro columns. The two must keep the same filters so their
    ''' currency and euro results cover the same entries.
    ''' </summary>
    Private Function F_SaldoAvereGV() As Double

        F_SaldoAvereGV = 0
        If IsNt(DataFine.Text) Then Exit Function


        sql = " Select sum(Eurodepositi-Europrelievi) as Valore from partitadoppia P"

        sql = sql & vbNewLine & "       where p.idconto = " & rrcd1.Fields("idconto").Value
        sql = sql & vbNewLine & "       and p.idprogettorendiconto = 10000001"
        sql = sql & vbNewLine & "       and p.idValuta = " & rrcd1.Fields("IdValuta").Value

        sql = sql & vbNewLine & "       and p.idgruppo = " & rrcd1.Fields("IdGruppo").Value

        sql = sql & vbNewLine & "       and p.idsedecompetenza = " & rrcd1.Fields("IdSedeCompetenza").Value
        sql = sql & vbNewLine & "       and p.idsedeamm = " & rrcd1.Fields("IdSedeAmm").Value

        If IsNt(rrcd1.Fields("Badge").Value) = False Then
            sql = sql & vbNewLine & "       and p.badge = '" & Replace(rrcd1.Fields("Badge").Value & "", "'", "''") & "'"
        End If
        If IsNt(rrcd1.Fields("idContatto").Value) = False Then
            sql = sql & vbNewLine & "       and p.idcontatto = " & rrcd1.Fields("idContatto").Value
        End If

        ' Uses the same strict cutoff as the currency version, so both totals stop before
        ' DataFine.
        sql = sql & vbNewLine & " and datatransazione < " & MinoreStringaData(CDate(DataFine.Text))
        Dim rs As New ADODB.Recordset


        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
            If IsNt(rs.Fields("Valore").Value) = False Then

                F_SaldoAvereGV = rs.Fields("Valore").Value

            End If
        End If

        rs.Close()

    End Function

#End Region
End Class
