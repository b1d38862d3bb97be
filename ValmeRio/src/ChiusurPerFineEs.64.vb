' Keeps a closing table for this workstation (ChiusuraFE followed by NomePc) and shows it in an
' editable grid. AggiornaSaldiChiusuraEvdarex recomputes the derived amounts directly in the
' database through a series of UPDATE statements on cn. RidimensionaChiusuraEvdarex then reads
' that table joined with Progetti into a DataTable and binds it to DataGridChiusuraEvdarex. Both
' methods address the same table through the NomePc suffix, so the grid shows recomputed values
' only if the recompute has already run. The grid is styled by column position, so the SELECT list
' order and the index ranges used for styling must change together.
Partial Friend Class ChiusurPerFineEs
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Recomputes every row of this workstation's closing table. NULL totals and donor quotas are
	''' set to 0 before the derived columns are computed; the other NULL-to-zero defaults run
	''' afterwards.
	''' </summary>
	Private Sub AggiornaSaldiChiusuraEvdarex()
		' A failing UPDATE stops the recompute and the error is raised to the caller.
		On Error GoTo errAggiornaSaldiChiusuraEvdarex
		cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  OneriTotali=0 WHERE OneriTotali   IS NULL")
		cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  QuotaDonor=0 WHERE QuotaDonor   IS NULL")
		cn.Execute("UPDATE ChiusuraFE" & NomePc & " SET DebitoDonor = OneriTotali")
		' The donor share is a percentage rounded to two decimals; for example, OneriTotali 1000
		' and QuotaDonor 60 give ProventiDonor 600.
		cn.Execute("UPDATE ChiusuraFE" & NomePc & " SET ProventiDonor = Round(OneriTotali*QuotaDonor/100,2)")
		' Continuing the example, CreditoOng is 1000 - 600 = 400.
		cn.Execute("UPDATE ChiusuraFE" & NomePc & " SET CreditoOng =  OneriTotali-ProventiDonor")
		' Because DebitoDonor equals OneriTotali and CreditoOng is OneriTotali minus
		' ProventiDonor, this works out to zero for every row. In the example it is 1000 - 400 -
		' 600 = 0.
		cn.Execute("UPDATE ChiusuraFE" & NomePc & " SET Saldo = DebitoDonor-CreditoOng-ProventiDonor")
		' Under SQL NULL rules, a NULL operand makes the result NULL, and the defaulting pass
		' further down then turns that result into 0.
		cn.Execute("UPDATE ChiusuraFE" & NomePc & " SET RisultatoEsercizio=SaldoCEconomico-NuoviOneriCofin-RecuperoQuoteStruttura")
        sql = sql & vbCrLf & " , SCSaldoProventiAC "
		sql = sql & vbCrLf & " , SCSaldoOneriProgetto "
		' These reset statements must run after the derived columns are computed, because they
		' override those results for rows with negative totals. For example, OneriTotali -100 ends
		' with DebitoDonor, CreditoOng and ProventiDonor all at 0.
		cn.Execute("UPDATE ChiusuraFE" & NomePc & " SET DebitoDonor = 0 Where OneriTotali < 0")
		cn.Execute("UPDATE ChiusuraFE" & NomePc & " SET CreditoOng = 0 Where OneriTotali < 0")
		cn.Execute("UPDATE ChiusuraFE" & NomePc & " SET ProventiDonor = 0 Where OneriTotali < 0")
		cn.Execute("UPDATE ChiusuraFE" & NomePc & " SET ProventiDonor = 0 Where OneriTotali < 0")
		cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  OneriTotali=0 WHERE OneriTotali   IS NULL")
		cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  QuotaDonor=0 WHERE QuotaDonor   IS NULL")
		cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  QuotaOng =0 WHERE QuotaOng   IS NULL")
		cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  QuotaTerzi =0 WHERE QuotaTerzi   IS NULL")
		cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  DebitoDonor=0 WHERE DebitoDonor  IS NULL")
		cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  CreditoDonor=0 WHERE CreditoDonor  IS NULL")
		cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  CreditoOng=0 WHERE CreditoOng  IS NULL")
		cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  ProventiDonor=0 WHERE ProventiDonor  IS NULL")
		cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  SCDebitoDonor=0 WHERE SCDebitoDonor  IS NULL")
		cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  SCCreditoDonor=0 WHERE SCCreditoDonor  IS NULL")
		cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  SCCreditoOng=0 WHERE SCCreditoOng  IS NULL")
		cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  SCProventiDonor=0 WHERE SCProventiDonor  IS NULL")
		cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  SCProventiOngForfait=0 WHERE SCProventiOngForfait  IS NULL")
		cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  ProventiCofin=0 WHERE ProventiCofin  IS NULL")
		cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  NuoviOneriCofin=0 WHERE NuoviOneriCofin  IS NULL")
		cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  ProventiOngForfait=0 WHERE ProventiOngForfait  IS NULL")
		cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  RisultatoEsercizio=0 WHERE RisultatoEsercizio  IS NULL")
		cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  Saldo=0 WHERE Saldo  IS NULL")
		cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  SaldoCEconomico=0 WHERE SaldoCEconomico  IS NULL")
		cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET  SCProventiNoDonor=0 WHERE SCProventiNoDonor  IS NULL")
		' Marks a row for closing only when there is a positive donor share and a zero balance;
		' rows that do not match keep whatever Chiudi value they already had. Negative-total rows
		' have ProventiDonor reset to 0, so they are never marked here.
		cn.Execute(" UPDATE ChiusuraFE" & NomePc & " SET Chiudi=1 WHERE  ProventiDonor>0 And Saldo =0")
		Exit Sub
errAggiornaSaldiChiusuraEvdarex:
		Err.Raise(Err.Number, Err.Source, Err.Description)
	End Sub

    ''' <summary>
    ''' Loads the closing table joined with Progetti, binds it to the grid, then sets colours,
    ''' editability, widths, formats and headers by column position, and finally restores the scroll
    ''' and selection position.
    ''' </summary>
    Private Sub RidimensionaChiusuraEvdarex()
        ' Any failing statement is skipped rather than raised. For example, an empty result makes
        ' the Rows(0) access fail silently.
        On Error Resume Next
        sql = " SELECT"
        sql = sql & vbCrLf & "   CC.Description  "
        sql = sql & vbCrLf & " , PR.TitoloBreve "
        sql = sql & vbCrLf & " , PR.IdDateProroga "
        sql = sql & vbCrLf & " , Cofin "
        sql = sql & vbCrLf & " , OneriTotaliRegistrati"
        sql = sql & vbCrLf & " , OneriTotali "
        sql = sql & vbCrLf & " , QuotaDonor "
        sql = sql & vbCrLf & " , PR.QuotaOng  "
        sql = sql & vbCrLf & " , PR.QuotaTerzi  "
        sql = sql & vbCrLf & " , DebitoDonor "
        sql = sql & vbCrLf & " , CreditoOng "
        sql = sql & vbCrLf & " , ProventiDonor "
        sql = sql & vbCrLf & " , Saldo "
        sql = sql & vbCrLf & " , Chiudi "
        sql = sql & vbCrLf & " , SCDebitoDonor "
        sql = sql & vbCrLf & " , SCCreditoDonor "
        sql = sql & vbCrLf & " , SCCreditoOng "
        sql = sql & vbCrLf & " , SCProventiNoDonor "
        sql = sql & vbCrLf & " , SaldoCEconomico "
        sql = sql & vbCrLf & " , SCProventiDonor "
        sql = sql & vbCrLf & " , SCProventiOngForfait "
        sql = sql & vbCrLf & " , ProventiCofin "
        sql = sql & vbCrLf & " , ProventiOngForfait "
        sql = sql & vbCrLf & " , SCProventiOngValorizzati "
        sql = sql & vbCrLf & " , NuoviOneriCofin "
        sql = sql & vbCrLf & " , RecuperoQuoteStruttura "
        sql = sql & vbCrLf & " , RisultatoEsercizio "
        ' This computed column sits at ordinal 27. Every column after it, from IDNum onward, gets
        ' hidden by the loop that starts at index 28.
        sql = sql & vbCrLf & " , SaldoCEconomico-ProventiDonor-NuoviOneriCofin+RecuperoQuoteStruttura "
        sql = sql & vbCrLf & " , IDNum "
        sql = sql & vbCrLf & " , CC.IDProgetto "

        sql = sql & vbCrLf & " , IdDebitoDonor "
        sql = sql & vbCrLf & " , IdCreditoDonor "
        sql = sql & vbCrLf & " , IdCreditoOng "
        sql = sql & vbCrLf & " , IdProventiDonor "
        sql = sql & vbCrLf & " , IdProventiCofin "
        sql = sql & vbCrLf & " , IdProventiRealizzati "
        sql = sql & vbCrLf & " , IdProventiOngForfait "
        sql = sql & vbCrLf & " , IdRisultatoEsercizio "

        ' Ordering by TitoloBreve keeps row positions stable between reloads, which the selection
        ' restore at the end depends on.
        sql = sql & vbCrLf & " FROM  ChiusuraFE" & NomePc & " CC "
        sql = sql & vbCrLf & " INNER Join Progetti PR on PR.Id = CC.IdProgetto "
        sql = sql & vbCrLf & " ORDER BY PR.TitoloBreve "
        Apri_Cs()
        ' The command is created from cs just after Apri_Cs, so cs must be ready at that point.
        Dim Dt As New DataTable
        CommandCEvdarex = cs.CreateCommand
        CommandCEvdarex.CommandText = sql
        ' A copy of the query text is kept in a form-level field, separate from the command that
        ' is disposed below.
        StringaExportEvdarex = CommandCEvdarex.CommandText

        Dt.Clear()
        ' Load reads every row into memory before the command is disposed and the connection
        ' closed. The grid is bound to this in-memory table, so it stays filled after Cs_close.
        Dt.Load(CommandCEvdarex.ExecuteReader())
        CommandCEvdarex.Dispose()
        DataGridChiusuraEvdarex.InitializeLifetimeService()
        ' Binding through a BindingSource lets the auto-filter header cells filter the rows
        ' without touching the DataTable.
        Dim BS As New BindingSource With {
            .DataSource = Dt
        }
        DataGridChiusuraEvdarex.ReadOnly = False
        DataGridChiusuraEvdarex.DataSource = BS
        If DataGridChiusuraEvdarex.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In DataGridChiusuraEvdarex.Columns
                ' Each header cell is wrapped in an auto-filter header built from the existing
                ' cell, so the header keeps its appearance.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 12.2F, GraphicsUnit.Pixel)
            Next
        End If
        DataGridChiusuraEvdarex.AutoResizeColumns()
        DataGridChiusuraEvdarex.RowTemplate.Height = 18
        Cs_close(cs, CommandCEvdarex)
        DataGridChiusuraEvdarex.ReadOnly = False
        On Error Resume Next
        With DataGridChiusuraEvdarex
            ' Every column gets light yellow first, and the ranges below override specific
            ' columns. Because of this, the order of these loops matters.
            For i = 0 To .Columns.Count - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next

            ' White marks the columns that stay editable further down: the quotas, the debit,
            ' credit and donor income (6-11), Chiudi (13), and the two manual inputs
            ' NuoviOneriCofin and RecuperoQuoteStruttura (24-25).
            For i = 6 To 11
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next

            For i = 12 To 12
                .Columns(i).DefaultCellStyle.BackColor = Color.BlanchedAlmond
            Next
            For i = 13 To 13
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next
            For i = 14 To 14
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next
            For i = 15 To 23
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next
            For i = 24 To 25
                .Columns(i).DefaultCellStyle.BackColor = Color.White
            Next
            ' Light grey marks the two read-only result columns: RisultatoEsercizio and the
            ' computed expression.
            For i = 26 To 27
                .Columns(i).DefaultCellStyle.BackColor = Color.LightGray
            Next
            ' Ordinals 28 and up are IDNum, IDProgetto and the Id account columns. They stay in
            ' the DataTable but are hidden here.
            For i = 28 To .Columns.Count - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next
            For i = 28 To .Columns.Count - 1
                .Columns(i).Visible = False
            Next
            ' Ordinals 0-5 cover the description, title, date, Cofin and the two totals, and all
            ' of them are read-only.
            For i = 0 To 5
                .Columns(i).ReadOnly = True
            Next
            For i = 6 To 11
                .Columns(i).ReadOnly = False
            Next
            For i = 12 To 12
                .Columns(i).ReadOnly = True
            Next
            For i = 13 To 13
                .Columns(i).ReadOnly = False
            Next
            For i = 14 To 23
                .Columns(i).ReadOnly = True
            Next
            For i = 24 To 25
                .Columns(i).ReadOnly = False
            Next
            ' Starting at 26 makes both result columns read-only, along with all the hidden Id
            ' columns.
            For i = 26 To .Columns.Count - 1
                .Columns(i).ReadOnly = True
            Next
        End With

        DataGridChiusuraEvdarex.Columns(0).Width = 180
        DataGridChiusuraEvdarex.Columns(1).Width = 150
        DataGridChiusuraEvdarex.Columns(2).Width = 70
        DataGridChiusuraEvdarex.Columns(3).Width = 50
        ' Description gets a width set on the line above, but it is then hidden, so the project
        ' title becomes the first visible column.
        DataGridChiusuraEvdarex.Columns(0).Visible = False
        DataGridChiusuraEvdarex.Columns(13).Width = 50
        DataGridChiusuraEvdarex.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGridChiusuraEvdarex.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGridChiusuraEvdarex.Columns(13).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        ' This loop gives ordinals 4-12 two-decimal formatting at width 80. The later loop over
        ' 6-8 narrows the three quota columns to 50, so it must come after this one.
        For i = 4 To 12
            DataGridChiusuraEvdarex.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGridChiusuraEvdarex.Columns(i).Width = 80
            DataGridChiusuraEvdarex.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        ' Chiudi (13) sits between the two numeric ranges and is skipped, so it keeps the centred
        ' alignment set above.
        For i = 14 To 27
            DataGridChiusuraEvdarex.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGridChiusuraEvdarex.Columns(i).Width = 80
            DataGridChiusuraEvdarex.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        For i = 6 To 8
            DataGridChiusuraEvdarex.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGridChiusuraEvdarex.Columns(i).Width = 50
            DataGridChiusuraEvdarex.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        DataGridChiusuraEvdarex.Columns(2).HeaderText = "Data Chiusura"
        DataGridChiusuraEvdarex.Columns(4).HeaderText = "Oneri Totali già Chiusi per FE"
        ' The letters in the headers, such as (A), (B), (C) and (F), tie the columns to the
        ' formulas shown in other headers. For example, column 12 is labelled B-C-F.
        DataGridChiusuraEvdarex.Columns(5).HeaderText = "(A)" & vbCrLf & "Oneri Totali"
        DataGridChiusuraEvdarex.Columns(6).HeaderText = "Quota Donor  "
        DataGridChiusuraEvdarex.Columns(7).HeaderText = "Quota Ong   "
        DataGridChiusuraEvdarex.Columns(8).HeaderText = "Quota Terzi   "
        DataGridChiusuraEvdarex.Columns(9).HeaderText = "(B)" & vbCrLf & "Debito V/Donor"
        DataGridChiusuraEvdarex.Columns(10).HeaderText = "(C)" & vbCrLf & "Credito V/Ong"
        DataGridChiusuraEvdarex.Columns(11).HeaderText = "(F)" & vbCrLf & "Proventi Donor"
        DataGridChiusuraEvdarex.Columns(12).HeaderText = "Saldo " & vbCrLf & "B-C-F"
        DataGridChiusuraEvdarex.Columns(14).HeaderText = "Saldo Cont." & vbCrLf & "Debito V/Donor"
        DataGridChiusuraEvdarex.Columns(13).HeaderText = "Chiudi"
        DataGridChiusuraEvdarex.Columns(15).HeaderText = "Saldo Cont." & vbCrLf & "Credito V/Donor"
        DataGridChiusuraEvdarex.Columns(16).HeaderText = "Saldo Cont." & vbCrLf & "Credito V/Ong"
        DataGridChiusuraEvdarex.Columns(17).HeaderText = "(D)" & vbCrLf & "Saldo C. Proventi NO Donor"
        DataGridChiusuraEvdarex.Columns(18).HeaderText = "(K)" & vbCrLf & "Saldo C/Economico Progetto"
        DataGridChiusuraEvdarex.Columns(19).HeaderText = "Saldo C. Proventi Donor"
        DataGridChiusuraEvdarex.Columns(20).HeaderText = "Saldo Proventi Ong Forfait"
        DataGridChiusuraEvdarex.Columns(21).HeaderText = "Saldo Proventi Cofin"
        DataGridChiusuraEvdarex.Columns(22).HeaderText = "Saldo C. Prov.Forfait"
        DataGridChiusuraEvdarex.Columns(23).HeaderText = "(E)" & vbCrLf & "Saldo C. Oneri Valorizzati"
        DataGridChiusuraEvdarex.Columns(24).HeaderText = "(H)" & vbCrLf & "Nuovi Oneri Cofin" & vbCrLf & "C"
        DataGridChiusuraEvdarex.Columns(25).HeaderText = "(G)" & vbCrLf & "Recupero Quote Struttura" & vbCrLf & "E"
        DataGridChiusuraEvdarex.Columns(26).HeaderText = "(I)" & vbCrLf & "Risultato Esercizio" & vbCrLf & "K-G"
        DataGridChiusuraEvdarex.Columns(27).HeaderText = "Saldo C/Economico Progetti" & vbCrLf & "K-F-H-G"

        ' Binding selects the first row automatically, so it is cleared here. This keeps the sheet
        ' from showing a highlighted row that the user never chose.
        DataGridChiusuraEvdarex.Rows(0).Selected = False

        PosDgvEvdarex = x
        PosStartEvdarex = y

        ' The scroll position is restored first, and any row highlighted by that scroll or by
        ' binding is cleared before the stored row is reselected.
        If IsNothing.IsNt(PosDgvEvdarex) = False Then
            DataGridChiusuraEvdarex.FirstDisplayedScrollingRowIndex = PosStartEvdarex
            DataGridChiusuraEvdarex.Rows(DataGridChiusuraEvdarex.FirstDisplayedScrollingRowIndex).Selected = False
            DataGridChiusuraEvdarex.Rows(0).Selected = False
            DataGridChiusuraEvdarex.Rows(PosDgvEvdarex).Selected = True
        End If
    End Sub

End Class
