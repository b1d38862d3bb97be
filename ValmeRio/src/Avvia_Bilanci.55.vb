' Builds and exports year-end project summaries from form buttons. Button8 recreates a work table
' named TmpChiusura plus NomePc and seeds it with one row per project and balance-area link. It
' calls CaricaProjPropri and CaricaProjCofin to fill the amounts, then turns nulls into zeros and
' deletes rows whose amounts are all zero. Finally it runs a summary query into the
' RiepilogoProgetti sheet of an Excel workbook and saves it under the year. The other handlers
' hand off to routines held elsewhere in the class, and all of them share the state Anno, sql, cn,
' NomePc, MyXl and xlSheet.
Imports ADODB

Partial Class Avvia_Bilanci
    Inherits System.Windows.Forms.Form

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles Button8.Click
        ' Errors are ignored from here on, so a failing prompt or conversion carries on silently
        ' rather than raising.
        On Error Resume Next
        Dim AnnoInput As String = InputBox("Progetti movimentati nell'Anno", "Anno", CStr(Year(Today)))
        ' Cancel returns an empty string, which is not numeric, so cancelling exits here, as does
        ' any non-numeric entry.
        If Not IsNumeric(AnnoInput) Then Exit Sub
        Anno = AnnoInput
        If IsNt(Anno) Then Exit Sub
        If Not IsNumeric(Anno) And Not IsNt(Anno) Then Exit Sub

        ' Dropping the table fails when it does not exist yet, and Resume Next lets that failure
        ' pass so the CREATE below always runs on a fresh table.
        On Error Resume Next
        '-----------------------------------
        sql = "DROP TABLE [TmpChiusura" & NomePc & "]"
        cn.Execute(sql)
        '-----------------------------------
        sql = "CREATE TABLE [TmpChiusura" & NomePc & "] ("
        ' The identity ID numbers rows in insert order, which the ORDER BY on the seeding INSERT
        ' below decides.
        sql = sql & vbCrLf & " [ID] int NOT NULL identity(1,1)"
        sql = sql & vbCrLf & " , IdProgetto  Int Not Null"
        sql = sql & vbCrLf & " , IdAreaBil  Int Null"
        sql = sql & vbCrLf & " , IdDateStart DateTime  Null"
        sql = sql & vbCrLf & " , IdDateProroga DateTime Null"
        ' CoFin defaults to 0, so rows that never get the flag set count as not co-financed.
        sql = sql & vbCrLf & " , CoFin bit NOT Null Default 0"
        sql = sql & vbCrLf & " , Budget Decimal(18,2) Null"
        sql = sql & vbCrLf & " , BudgetSpeso Decimal(18,2) Null"
        '-----------------------------
        sql = sql & vbCrLf & " , FondoInizialeAP Decimal(18,2) Null"
        sql = sql & vbCrLf & " , FondoIncrementiAP Decimal(18,2) Null"
        sql = sql & vbCrLf & " , FondoDecrementiAP Decimal(18,2) Null"
        sql = sql & vbCrLf & " , SaldoFondo Decimal(18,2) Null"
        sql = sql & vbCrLf & " , CreditoProgetti Decimal(18,2) Null"
        sql = sql & vbCrLf & " , CreditoVariazioni Decimal(18,2) Null"
        sql = sql & vbCrLf & " , CreditoRicevuti Decimal(18,2) Null"
        '-----------------------------
        sql = sql & vbCrLf & " , FondoIniziale Decimal(18,2) Null"
        sql = sql & vbCrLf & " , FondoIncrementi Decimal(18,2) Null"
        sql = sql & vbCrLf & " , FondoDecrementi Decimal(18,2) Null"

        sql = sql & vbCrLf & " , ricavi Decimal(18,2) Null"
        sql = sql & vbCrLf & " , Oneri Decimal(18,2) Null"
        sql = sql & vbCrLf & " , RicaviAltri Decimal(18,2) Null"
        sql = sql & vbCrLf & " , OneriOng Decimal(18,2) Null"
        sql = sql & vbCrLf & " , Invii Decimal(18,2) Null"

        sql = sql & vbCrLf & " , AccantonamentoEs Decimal(18,2) Null"
        sql = sql & vbCrLf & " , FondiPrecedenti Decimal(18,2) Null"
        sql = sql & vbCrLf & " )"
        ' From here a failing statement jumps to L0, which shows the message and resumes at the
        ' next statement, so later steps still run.
        On Error GoTo L0
        '-----------------------------------
        cn.Execute(sql)
        '-----------------------------------
        sql = "Insert Into TmpChiusura" & NomePc
        ' Only the key, area, CoFin and date columns are filled here; every amount column stays
        ' null until the loader calls and the null-to-zero updates. A project linked to two areas
        ' gets two rows.
        sql = sql & vbCrLf & "(IdProgetto "
        sql = sql & vbCrLf & " , IdAreaBil "

        sql = sql & vbCrLf & " , CoFin"
        sql = sql & vbCrLf & " , IdDateStart"
        sql = sql & vbCrLf & " , IdDateProroga"
        sql = sql & vbCrLf & " )"
        '---------------------------------------------------
        sql = sql & vbCrLf & " SELECT     "
        sql = sql & vbCrLf & " progetti.ID"
        sql = sql & vbCrLf & " , AreaBilProgetti.IdAreaBil"

        sql = sql & vbCrLf & " , AreaBilProgetti.CoFin"
        sql = sql & vbCrLf & " , progetti.IdDateStart"
        sql = sql & vbCrLf & " , progetti.IdDateProroga"

        sql = sql & vbCrLf & "  FROM         "
        sql = sql & vbCrLf & "  progetti INNER JOIN AreaBilProgetti ON progetti.ID = AreaBilProgetti.Idprogetto"
        sql = sql & vbCrLf & "  ORDER BY "
        sql = sql & vbCrLf & "  AreaBilProgetti.IdAreaBil "
        sql = sql & vbCrLf & " , AreaBilProgetti.CoFin"
        sql = sql & vbCrLf & " , progetti.ID"
        cn.Execute(sql)
        '-----------------------------
        Dim DataChiusura As Date, DataVariazioni As Date, DataPrec As Date
        ' DataVariazioni keeps the F_DataEsercizio value, while DataChiusura is replaced just
        ' below by the year end of Anno.
        DataChiusura = F_DataEsercizio()
        DataVariazioni = F_DataEsercizio()


        ' For year Y, DataPrec is 1 January Y and DataChiusura is 31 December Y.
        DataPrec = DateSerial(Anno, 1, 1)
        DataChiusura = DateSerial(Anno, 12, 31)

        ' Both loaders run after the seed rows exist and before the cleanup, so they operate on
        ' the rows inserted above.
        CaricaProjPropri(Anno, DataChiusura, DataVariazioni, DataPrec)
        CaricaProjCofin(Anno, DataChiusura, DataVariazioni, DataPrec)

        ' The workbook is opened and its sheet focused before the export, because ExportRsetInXls
        ' writes into the active workbook at a cell address.
        GetExcel(NomeFolderTemp & "\Tabella2B.xlsx")
        MyXl.Application.Visible = True

        FocusSheet("RiepilogoProgetti")
        xlSheet.Range("A1").Activate()

        ' Nulls become 0 so that the sums in the summary query do not come out null and the "= 0"
        ' tests in the DELETE below match.
        cn.Execute("UPDATE TmpChiusura" & NomePc & " SET SaldoFondo=0 where SaldoFondo is null ")
        cn.Execute("UPDATE TmpChiusura" & NomePc & " SET Budget=0 where Budget is null ")
        cn.Execute("UPDATE TmpChiusura" & NomePc & " SET BudgetSpeso=0 where BudgetSpeso is null ")
        ' When Budget is 0 it takes BudgetSpeso. For example, null Budget with BudgetSpeso 500
        ' becomes 0 on the line above and then 500 here.
        cn.Execute("UPDATE TmpChiusura" & NomePc & " SET Budget=BudgetSpeso where Budget=0")

        cn.Execute("UPDATE TmpChiusura" & NomePc & " SET FondoInizialeAP=0 where FondoInizialeAP is null ")
        cn.Execute("UPDATE TmpChiusura" & NomePc & " SET FondoIncrementiAP=0 where FondoIncrementiAP is null ")
        cn.Execute("UPDATE TmpChiusura" & NomePc & " SET FondoDecrementiAP=0 where FondoDecrementiAP is null ")
        cn.Execute("UPDATE TmpChiusura" & NomePc & " SET FondoIniziale=0 where FondoIniziale is null ")
        cn.Execute("UPDATE TmpChiusura" & NomePc & " SET FondoIncrementi=0 where FondoIncrementi is null ")
        cn.Execute("UPDATE TmpChiusura" & NomePc & " SET FondoDecrementi=0 where FondoDecrementi is null ")
        cn.Execute("UPDATE TmpChiusura" & NomePc & " SET ricavi=0 where ricavi is null ")
        cn.Execute("UPDATE TmpChiusura" & NomePc & " SET Oneri=0 where Oneri is null ")

        cn.Execute("UPDATE TmpChiusura" & NomePc & " SET RicaviAltri=0 where RicaviAltri is null ")
        cn.Execute("UPDATE TmpChiusura" & NomePc & " SET OneriOng=0 where OneriOng is null ")
        cn.Execute("UPDATE TmpChiusura" & NomePc & " SET Invii=0 where Invii is null ")

        cn.Execute("UPDATE TmpChiusura" & NomePc & " SET AccantonamentoEs=0 where AccantonamentoEs is null ")

        cn.Execute("UPDATE TmpChiusura" & NomePc & " SET CreditoProgetti=0 where CreditoProgetti is null ")
        cn.Execute("UPDATE TmpChiusura" & NomePc & " SET CreditoVariazioni=0 where CreditoVariazioni is null ")
        cn.Execute("UPDATE TmpChiusura" & NomePc & " SET CreditoRicevuti=0 where CreditoRicevuti is null ")

        ' A row is removed only when every listed amount is zero. Invii, Budget and BudgetSpeso
        ' are not tested, so a row with only Invii nonzero is still deleted.
        sql = "Delete From TmpChiusura" & NomePc & " Where "
        sql = sql & vbCrLf & "   (FondoInizialeAP = 0) "
        sql = sql & vbCrLf & "  AND (FondoIncrementiAP = 0) "
        sql = sql & vbCrLf & "  AND (FondoDecrementiAP = 0) "
        sql = sql & vbCrLf & "  AND (SaldoFondo = 0) "
        sql = sql & vbCrLf & "  AND (CreditoProgetti = 0) "
        sql = sql & vbCrLf & "  AND (CreditoVariazioni = 0) "
        sql = sql & vbCrLf & "  AND (CreditoRicevuti = 0) "
        sql = sql & vbCrLf & "  AND (FondoIniziale = 0) "
        sql = sql & vbCrLf & "  AND (FondoIncrementi = 0) "
        sql = sql & vbCrLf & "  AND (FondoDecrementi = 0) "
        sql = sql & vbCrLf & "  AND (ricavi = 0) "
        sql = sql & vbCrLf & "  AND (Oneri = 0) "
        sql = sql & vbCrLf & "  AND (RicaviAltri = 0) "
        sql = sql & vbCrLf & "  AND (OneriOng = 0) "
        sql = sql & vbCrLf & "  AND (AccantonamentoEs = 0)"

        cn.Execute(sql)
        '----------------------------------------
        sql = "Select"
        sql = sql & vbCrLf & "  AreeBilanci.Descrizione"
        sql = sql & vbCrLf & " , TitoloBreve"
        sql = sql & vbCrLf & " , CoFin "
        sql = sql & vbCrLf & " , TmpChiusura" & NomePc & ".IdDateStart "
        sql = sql & vbCrLf & " , TmpChiusura" & NomePc & ".IdDateProroga"

        sql = sql & vbCrLf & " , FondoIniziale "
        ' This is the net movement of the fund, and the next column adds it to FondoIniziale to
        ' give the closing fund.
        sql = sql & vbCrLf & " , FondoIncrementi-FondoDecrementi "
        sql = sql & vbCrLf & " , FondoIniziale+ FondoIncrementi-FondoDecrementi "
        sql = sql & vbCrLf & " , ricavi+RicaviAltri "
        sql = sql & vbCrLf & " , Oneri "
        ' Only area 1 gets a final balance, and other areas show 0. For example, fund 100,
        ' increases 30, decreases 10, ricavi 50, RicaviAltri 5 and Oneri 40 give 120 + 55 - 40 =
        ' 135.
        sql = sql & vbCrLf & " , CASE WHEN TmpChiusura" & NomePc & ".IdAreaBil = 1 then FondoIniziale+ FondoIncrementi-FondoDecrementi + ricavi+RicaviAltri-Oneri ELSE 0 END "
        sql = sql & vbCrLf & " , CASE WHEN TmpChiusura" & NomePc & ".IdAreaBil = 1  then ricavi+RicaviAltri-Oneri ELSE 0   END "

        sql = sql & vbCrLf & " , Invii "
        ' The single-space literal produces an empty spacer column in the sheet.
        sql = sql & vbCrLf & " , ' ' "
        sql = sql & vbCrLf & " ,FondoInizialeAP "
        sql = sql & vbCrLf & " , FondoIncrementiAP - FondoDecrementiAP"

        sql = sql & vbCrLf & " ,  SaldoFondo "
        sql = sql & vbCrLf & " , FondoInizialeAP +  FondoIncrementiAP - FondoDecrementiAP"
        sql = sql & vbCrLf & " , CreditoProgetti"
        sql = sql & vbCrLf & " , CreditoVariazioni"
        sql = sql & vbCrLf & " , CreditoRicevuti"
        ' Outstanding credit is the credit from projects plus the credit changes, minus the credit
        ' already received.
        sql = sql & vbCrLf & " , CreditoProgetti + CreditoVariazioni - CreditoRicevuti "

        sql = sql & vbCrLf & " , Budget"
        sql = sql & vbCrLf & " , BudgetSpeso"

        sql = sql & vbCrLf & "  FROM         "
        sql = sql & vbCrLf & "  TmpChiusura" & NomePc & ""
        sql = sql & vbCrLf & "  INNER JOIN progetti ON progetti.ID = TmpChiusura" & NomePc & ".IDProgetto"
        sql = sql & vbCrLf & "  INNER JOIN AreeBilanci ON AreeBilanci.IdAreaBil = TmpChiusura" & NomePc & ".IdAreaBil"

        sql = sql & vbCrLf & "  ORDER BY "
        sql = sql & vbCrLf & "  AreeBilanci.Descrizione"
        sql = sql & vbCrLf & " , TmpChiusura" & NomePc & ".CoFin"
        sql = sql & vbCrLf & " , TitoloBreve"

        MyXl.Application.Visible = True
        ' The query rows are written starting at A3, which leaves the top rows of the sheet
        ' untouched.
        ExportRsetInXls("A3", sql)
        ' The saved name carries the chosen year, so exports for different years are saved
        ' separately.
        SalvaXls("RiepilogoProgetti _" & Anno)
        Exit Sub
' The message is shown and execution resumes at the statement after the failing one, so one bad
' step does not abandon the whole export.
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    Private Sub Command41_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles Command41.Click

        On Error Resume Next
        ' Same year prompt as Button8. A cancelled or non-numeric entry exits before the analysis
        ' routine is called.
        Dim AnnoInput As String = InputBox("Progetti movimentati nell'Anno", "Anno", CStr(Year(Today)))
        If Not IsNumeric(AnnoInput) Then Exit Sub
        Anno = AnnoInput
        If IsNt(Anno) Then Exit Sub
        If Not IsNumeric(Anno) And Not IsNt(Anno) Then Exit Sub
        Crea_ExcelAnalisiProgettiAnnoMae(Anno)
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles Button3.Click
        ControllaBudgets()

    End Sub


    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles Button9.Click
        ' Id_Progetto is cleared before the call, so whatever that shared value held earlier is
        ' not in effect when CreaQueryBilanci runs.
        Id_Progetto = Nothing
        CreaQueryBilanci()


    End Sub


End Class
