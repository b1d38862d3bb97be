' Builds an Excel summary of each project's charges, revenue and set-aside amounts over a chosen
' date range, grouped by balance area and co-financing value. EsportaInExcel checks the two date
' boxes, opens a fixed workbook under the temp folder with GetExcel, focuses the RiepilogoAnno
' sheet, builds one UNION query in the shared sql variable, writes its rows from A3 with
' ExportRsetInXls, adds two nested levels of subtotals and saves with SalvaXls. The steps share
' module-level state (MyXl, xlSheet, sql, Stringa, N_RigheRset), so they are run in this order.
Partial Class ChiusuraProgettiiBilancio
    Inherits System.Windows.Forms.Form

    Public WithEvents DataInizio As TextBox
    Public WithEvents DataChiusura As TextBox

    Private Sub EsportaInExcel()

        ' Emptiness is checked here, and the text must also parse as a date, because CDate
        ' converts it in every subquery.
        If IsNothing.IsNt(DataInizio.Text) OrElse Not IsDate(DataInizio.Text) Then Exit Sub
        ' Same check for the closing date; an invalid date in either box ends the export without
        ' any message.
        If IsNothing.IsNt(DataChiusura.Text) OrElse Not IsDate(DataChiusura.Text) Then Exit Sub
        Dim wbarray() As Integer
        Dim Nome_File As String
        ' The path does not depend on the dates entered, so every run opens the same workbook
        ' name.
        Nome_File = NomeFolderTemp & "\ChiusuraProgettiiBilancio2018.xlsx"
        GetExcel(Nome_File)

        MyXl.Application.Visible = True

        FocusSheet("RiepilogoAnno")
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        ' First branch of the UNION. Each row carries three correlated sums over Partitadoppia,
        ' each restricted to the date range, so a project with no matching movements gets NULL in
        ' that column rather than zero.
        sql = " select"
        sql &= vbCrLf & " TOP (100) PERCENT "
        sql &= vbCrLf & " AreaBilProgetti.IdAreaBil"
        sql &= vbCrLf & " , AreeBilanci.Descrizione "
        sql &= vbCrLf & " ,AreaBilProgetti.CoFin "
        sql &= vbCrLf & " ,progetti.TitoloBreve "
        sql &= vbCrLf & " ,progetti.IdDateStart "
        sql &= vbCrLf & " ,progetti.IdDateProroga"
        ' Oneri is deposits minus withdrawals on movements linked through idprogetto.
        sql &= vbCrLf & " , (Select sum(Eurodepositi-Europrelievi) as Oneri from Partitadoppia P  where p.idprogetto= AreaBilProgetti.idprogetto"
        sql &= vbCrLf & "      and  ( datatransazione between " & StringaData(CDate(DataInizio.Text)) & " And " & StringaData(CDate(DataChiusura.Text)) & " )"
        sql &= vbCrLf & "  ) As Oneri"

        ' Proventi uses the opposite sign, withdrawals minus deposits, and links through
        ' idprogettorendiconto rather than idprogetto.
        sql &= vbCrLf & " , (Select sum(Europrelievi-Eurodepositi) as Ricavi from Partitadoppia P   where p.idprogettorendiconto= AreaBilProgetti.idprogetto"
        sql &= vbCrLf & "      and  ( datatransazione between " & StringaData(CDate(DataInizio.Text)) & " And " & StringaData(CDate(DataChiusura.Text)) & " )"
        sql &= vbCrLf & " and"
        sql &= vbCrLf & " ("
        ' When the company name contains EVDAREX, only the general revenue account counts. In that
        ' case Proventi and Accantonamento are built from the same filter.
        If Not ApriDbSede.Nome_Azienda Like "*EVDAREX*" Then
            sql &= vbCrLf & " P.idconto = " & Funzioni_leggi_conto_fornitori.Id_ContoProventiCParte()
            sql &= vbCrLf & " or"
            sql &= vbCrLf & " P.idconto = " & Funzioni_leggi_conto_fornitori.Id_ContoProventiOng()
            sql &= vbCrLf & " or"
            sql &= vbCrLf & " P.idconto = " & Funzioni_leggi_conto_fornitori.Id_ContoProventiOngValorizzati()
            sql &= vbCrLf & " or"
            sql &= vbCrLf & " P.idconto = " & Funzioni_leggi_conto_fornitori.Id_ContoProventiTerzi()
            sql &= vbCrLf & " or"
            sql &= vbCrLf & " P.idconto = " & Funzioni_leggi_conto_fornitori.Id_ContoContributiPrivatiVincolati()
            sql &= vbCrLf & " or"
            sql &= vbCrLf & " P.idconto = " & Funzioni_leggi_conto_fornitori.Id_ContoProventiDonor()
            sql &= vbCrLf & " or"
            sql &= vbCrLf & " P.idconto = " & Funzioni_leggi_conto_fornitori.Id_ContoProventi()
        Else
            sql &= vbCrLf & " P.IdConto = " & Funzioni_leggi_conto_fornitori.Id_ContoProventi()

        End If

        sql &= vbCrLf & " )"
        sql &= vbCrLf & "  ) As Proventi"
        ' Accantonamento uses only the general revenue account. Outside the EVDAREX case it is
        ' therefore a part of Proventi.
        sql &= vbCrLf & " , (Select sum(Europrelievi-Eurodepositi) as Ricavi from Partitadoppia P  where p.idprogettorendiconto= AreaBilProgetti.idprogetto "
        sql &= vbCrLf & "      and "
        sql &= vbCrLf & "      ( datatransazione between " & StringaData(CDate(DataInizio.Text)) & " and " & StringaData(CDate(DataChiusura.Text)) & " )"
        sql &= vbCrLf & "      and  (  P.idconto = " & Funzioni_leggi_conto_fornitori.Id_ContoProventi() & " )"
        sql &= vbCrLf & "   ) As Accantonamento"

        sql &= vbCrLf & " FROM  AreaBilProgetti "
        sql &= vbCrLf & "               INNER JOIN progetti ON AreaBilProgetti.Idprogetto = progetti.ID"
        sql &= vbCrLf & "               INNER JOIN AreeBilanci ON AreaBilProgetti.IdAreaBil = AreeBilanci.IdAreaBil"
        ' This branch keeps projects in areas 1 to 3 whose IdDateProroga is on or after the start
        ' date, even when they have no movements in the range.
        sql &= vbCrLf & " WHERE ( (AreaBilProgetti.IdAreaBil between 1 and 3)) " _
        & " AND ( progetti.IdDateProroga >= " & StringaData(CDate(DataInizio.Text)) & ")"
        ' UNION without ALL drops duplicate rows. A project that meets both branches therefore
        ' appears once, because both branches compute the same columns.
        sql &= vbCrLf & " UNION " _
        & "  select"
        sql &= vbCrLf & " TOP (100) PERCENT "
        sql &= vbCrLf & " AreaBilProgetti.IdAreaBil"
        sql &= vbCrLf & " , AreeBilanci.Descrizione "
        sql &= vbCrLf & " ,AreaBilProgetti.CoFin "
        sql &= vbCrLf & " ,progetti.TitoloBreve "
        sql &= vbCrLf & " ,progetti.IdDateStart "
        sql &= vbCrLf & " ,progetti.IdDateProroga"
        sql &= vbCrLf & " , (Select sum(Eurodepositi-Europrelievi) as Oneri from Partitadoppia P  where p.idprogetto= AreaBilProgetti.idprogetto"
        sql &= vbCrLf & "      and  ( datatransazione between " & StringaData(CDate(DataInizio.Text)) & " And " & StringaData(CDate(DataChiusura.Text)) & " )"
        sql &= vbCrLf & "  ) As Oneri"

        sql &= vbCrLf & " , (Select sum(Europrelievi-Eurodepositi) as Ricavi from Partitadoppia P   where p.idprogettorendiconto= AreaBilProgetti.idprogetto"
        sql &= vbCrLf & "      and  ( datatransazione between " & StringaData(CDate(DataInizio.Text)) & " And " & StringaData(CDate(DataChiusura.Text)) & " )"
        sql &= vbCrLf & " and"
        sql &= vbCrLf & " ("
        ' This account filter must stay identical to the first branch. If the two differ, a
        ' project that meets both branches gets two different rows, and both are kept.
        If Not ApriDbSede.Nome_Azienda Like "*EVDAREX*" Then
            sql &= vbCrLf & " P.idconto = " & Funzioni_leggi_conto_fornitori.Id_ContoProventiCParte()
            sql &= vbCrLf & " or"
            sql &= vbCrLf & " P.idconto = " & Funzioni_leggi_conto_fornitori.Id_ContoProventiOng()
            sql &= vbCrLf & " or"
            sql &= vbCrLf & " P.idconto = " & Funzioni_leggi_conto_fornitori.Id_ContoProventiOngValorizzati()
            sql &= vbCrLf & " or"
            sql &= vbCrLf & " P.idconto = " & Funzioni_leggi_conto_fornitori.Id_ContoProventiTerzi()
            sql &= vbCrLf & " or"
            sql &= vbCrLf & " P.idconto = " & Funzioni_leggi_conto_fornitori.Id_ContoContributiPrivatiVincolati()
            sql &= vbCrLf & " or"
            sql &= vbCrLf & " P.idconto = " & Funzioni_leggi_conto_fornitori.Id_ContoProventiDonor()
            sql &= vbCrLf & " or"
            sql &= vbCrLf & " P.idconto = " & Funzioni_leggi_conto_fornitori.Id_ContoProventi()
        Else
            sql &= vbCrLf & "  P.IdConto = " & Funzioni_leggi_conto_fornitori.Id_ContoProventi()

        End If

        sql &= vbCrLf & " )"
        sql &= vbCrLf & "  ) As Proventi"
        sql &= vbCrLf & " , (Select sum(Europrelievi-Eurodepositi) as Ricavi from Partitadoppia P  where p.idprogettorendiconto= AreaBilProgetti.idprogetto "
        sql &= vbCrLf & "      and "
        sql &= vbCrLf & "      ( datatransazione between " & StringaData(CDate(DataInizio.Text)) & " and " & StringaData(CDate(DataChiusura.Text)) & " )"
        sql &= vbCrLf & "      and  (  P.idconto = " & Funzioni_leggi_conto_fornitori.Id_ContoProventi() & " )"
        sql &= vbCrLf & "   ) As Accantonamento"

        sql &= vbCrLf & " FROM  AreaBilProgetti "
        sql &= vbCrLf & "               INNER JOIN progetti ON AreaBilProgetti.Idprogetto = progetti.ID"
        sql &= vbCrLf & "               INNER JOIN AreeBilanci ON AreaBilProgetti.IdAreaBil = AreeBilanci.IdAreaBil"
        ' Second branch: projects in areas 1 to 3 with at least one movement in the range, even if
        ' IdDateProroga is before the start date. EXISTS tests only IdProgetto, not
        ' idprogettorendiconto.
        sql &= vbCrLf & "  WHERE"
        sql &= vbCrLf & " ( AreaBilProgetti.IdAreaBil BETWEEN 1 AND 3) "
        sql &= vbCrLf & " AND EXISTS"
        sql &= vbCrLf & " (SELECT IdProgetto"
        sql &= vbCrLf & " FROM  partitadoppia"
        sql &= vbCrLf & " WHERE"
        sql &= vbCrLf & "         (IdProgetto =  AreaBilProgetti.Idprogetto) "
        sql &= vbCrLf & "         AND (DataTransazione BETWEEN " & StringaData(CDate(DataInizio.Text)) & " AND " & StringaData(CDate(DataChiusura.Text)) & ")"
        sql &= vbCrLf & "         ) "
        ' The ORDER BY sorts the whole union. Sorting by IdAreaBil first, then by CoFin within
        ' each area, keeps the rows for each group together, which the Subtotal calls rely on.
        sql &= vbCrLf & " ORDER BY "
        sql &= vbCrLf & " IdAreaBil"
        sql &= vbCrLf & " ,Descrizione "
        sql &= vbCrLf & " ,CoFin "
        sql &= vbCrLf & " ,IdDateStart "
        sql &= vbCrLf & " ,IdDateProroga"

        ExportRsetInXls("A3", sql)
        ' TotalList positions count from column A of the selected range. Columns 7, 8 and 9 are
        ' Oneri, Proventi and Accantonamento in the query's column order.
        wbarray = {7, 8, 9, 10}
        MyXl.Application.Visible = True

        MyXl.Application.Cells(1, 1).select

        ' Because + binds tighter than &, the count is added before concatenation. For example, 20
        ' rows give "A2:J23". The range starts at row 2, one row above the data, which Subtotal
        ' uses as the header row.
        Stringa = "A2:J" & N_RigheRset + 3


        ' Subtotals are added only when IsNothing.IsNt reports the row count as not empty.
        If Not IsNothing.IsNt(N_RigheRset) Then

            MyXl.Application.Range(Stringa).Select()

            ' Replace:=True removes any subtotals already in the range, then inserts a sum row at
            ' each change of IdAreaBil (column 1).
            MyXl.Application.Selection.Subtotal(GroupBy:=1, [Function]:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, _
                TotalList:=wbarray, _
                Replace:=True, PageBreaks:=False, SummaryBelowData:=True)



            ' Replace:=False keeps the area totals and nests a sum at each change of CoFin (column
            ' 3) inside them. Running this pass first, or with Replace:=True, would lose the area
            ' level.
            MyXl.Application.Selection.Subtotal(GroupBy:=3, [Function]:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, _
                TotalList:=wbarray, _
                Replace:=False, PageBreaks:=False, SummaryBelowData:=True)

        End If

        ' Excel was made visible while the sheet was filled and is hidden again before the
        ' workbook is saved under the form's name.
        MyXl.Application.Visible = False

        SalvaXls(Me.Name)


    End Sub

End Class
