' Builds an Excel workbook of donor financial flows for a chosen period, currency and country,
' branch or project. The click handler checks the form inputs, sets shared flags and the ledger
' name, and calls CaricaDonorJ with the period and selections. It then opens the Flows.xlsx
' template from the temp folder, writes a header block and column titles, exports rows from the
' per-machine ExpStatoDonor table starting at A5, and subtotals them by donor. After saving, it
' drops that table and sets NomeContabilità back to "Partitadoppia", on both the success path and
' the error path.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports VB = Microsoft.VisualBasic
Imports Excel = Microsoft.Office.Interop.Excel

Partial Friend Class Avvia_Bilanci
	Inherits System.Windows.Forms.Form

	Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
		
		
		If IsNothing.IsNt(VariabiliComuni.Id_Valuta) Then
            MsgBox(S_NonCompleto)
            DCValute.Focus()
			Exit Sub
		End If
		
		' The check fails only when state, project and branch are all empty; C_Coord is not tested
		' here.
		If IsNothing.IsNt(C_Stato) And IsNothing.IsNt(C_Progetto) And IsNothing.IsNt(C_Sede) Then
            MsgBox(S_NonCompleto)
            DCStato.Focus()
			Exit Sub
		End If
		
		' A blank or non-date bound stops the run; the code does not check that the start comes
		' before the end.
		If IsNothing.IsNt(DataInizio.Text) Or (IsDate((DataInizio.Text)) = False) Or IsNothing.IsNt(DataFine.Text) Or (IsDate((DataFine.Text)) = False) Then
            MsgBox(S_SelPeriodo)
            DataFine.Focus()
			Exit Sub
		End If
		
		
		
		' The flags are reset on every click so that choices from an earlier run do not carry
		' over.
		DetField = False
		ConField = False
		DetProj = False
		
		If Check5.CheckState = CheckState.Checked Then
			DetField = True
		End If
		
		If Check6.CheckState = CheckState.Checked Then
			DetProj = True
		End If
		
		BCurr = True
		' Escluso chooses the ledger name used while loading; both exit paths restore it to
		' "Partitadoppia".
		If Escluso = True Then
			NomeContabilità = "PN_loco"
		Else
			NomeContabilità = "Partitadoppia"
		End If
		CaricaDonorJ(DataInizio.Text, DataFine.Text, C_Sede, C_Coord, C_Progetto)
		
		
		GetExcel(NomeFolderTemp & "\" & "Flows.xlsx")
		
		
		
		' The handler is installed only after loading and opening the workbook, so errors before
		' this point do not reach Errore or its cleanup.
		On Error GoTo Errore
		
L0: 
		
		Label5.Visible = False
		
		FocusSheet("ExpAudit")
		
		MyXl.Application.Cells.Select()
		
		xlSheet.Range("A1").Activate()
		With MyXl.Application.Selection.Font
			.Name = "Times New Roman"
			.Strikethrough = False
			.Superscript = False
			.Subscript = False
			.OutlineFont = False
			.Shadow = False
			.Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
		End With
		' This second block repeats the first and also sets the size to 8 points.
		With MyXl.Application.Selection.Font
			.Name = "Times New Roman"
			.Size = 8
			.Strikethrough = False
			.Superscript = False
			.Subscript = False
			.OutlineFont = False
			.Shadow = False
			.Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
		End With
		
		
		C_Donor = ""
		xlSheet.Range("A1:Z4").Select()
		xlSheet.Range("A1:Z4").Font.Bold = True
		
		Dim Riga As Integer
		
		Riga = 1
		' Only the first non-empty selection is written to row 1, checked in this order: country,
		' coordination branch, branch, project.
		If Not IsNothing.IsNt(C_Stato) Then
			MyXl.Application.Cells(Riga, 1).Value = "Country " & CaricaValore("stati", "DescStato", "idstato", C_Stato)
		ElseIf Not IsNothing.IsNt(C_Coord) Then 
			MyXl.Application.Cells(Riga, 1).Value = "Branch " & CaricaValore("elencosedi", "città", "idsede", C_Coord)
		ElseIf Not IsNothing.IsNt(C_Sede) Then 
			MyXl.Application.Cells(Riga, 1).Value = "Branch " & CaricaValore("elencosedi", "città", "idsede", C_Sede)
		ElseIf Not IsNothing.IsNt(C_Progetto) Then 
			MyXl.Application.Cells(Riga, 1).Value = "Project " & CaricaValore("progetti", "titolobreve", "id", C_Progetto)
		End If
		
		Riga = Riga + 1
		MyXl.Application.Cells(Riga, 1).Value = "Between " & DataInizio.Text & " al " & DataFine.Text
		' Id_Valuta was already required above, so the currency always goes on row 3 and the
		' column titles on row 4.
		If Not IsNothing.IsNt(VariabiliComuni.Id_Valuta) Then
			Riga = Riga + 1
			MyXl.Application.Cells(Riga, 1).Value = "Currency " & CaricaValore("valute", "descrizione", "id", Id_Valuta)
		End If
		
		
		Riga = Riga + 1
		
		' The 14 titles fill columns A to N in the same order as the 14 columns the query selects.
		Dim Colonne As Integer
		Colonne = 1
		MyXl.Application.Cells(Riga, 1).Value = "Donor"
		Colonne = Colonne + 1
		MyXl.Application.Cells(Riga, Colonne).Value = "Project"
		Colonne = Colonne + 1
		MyXl.Application.Cells(Riga, Colonne).Value = "Grants from Previous Period"
		Colonne = Colonne + 1
		MyXl.Application.Cells(Riga, Colonne).Value = "Grants in The Period"
		Colonne = Colonne + 1
		MyXl.Application.Cells(Riga, Colonne).Value = "Grants"
		Colonne = Colonne + 1
		MyXl.Application.Cells(Riga, Colonne).Value = "Expenditures"
		Colonne = Colonne + 1
		MyXl.Application.Cells(Riga, Colonne).Value = "Grants Forwarded Next Year"
		Colonne = Colonne + 1
		MyXl.Application.Cells(Riga, Colonne).Value = "Donor - Op. Balance"
		Colonne = Colonne + 1
		MyXl.Application.Cells(Riga, Colonne).Value = "Donor - Final Balance"
		Colonne = Colonne + 1
		MyXl.Application.Cells(Riga, Colonne).Value = "Cash from Donor"
		Colonne = Colonne + 1
		MyXl.Application.Cells(Riga, Colonne).Value = "Funds Received"
		Colonne = Colonne + 1
		MyXl.Application.Cells(Riga, Colonne).Value = "Funds to other Missions"
		Colonne = Colonne + 1
		MyXl.Application.Cells(Riga, Colonne).Value = "Funds to HQ"
		Colonne = Colonne + 1
		MyXl.Application.Cells(Riga, Colonne).Value = "Grants"
		
		
		sql = "Select"
		sql = sql & vbCrLf & " Finanziatore"
		sql = sql & vbCrLf & ", TitoloBreve"
		sql = sql & vbCrLf & ", ApProventi"
		sql = sql & vbCrLf & ", ProventiNoRatei"
		sql = sql & vbCrLf & ", Proventi"
		sql = sql & vbCrLf & ", Costs"
		sql = sql & vbCrLf & ", ChiusuraProventi"
		sql = sql & vbCrLf & ", DebitiDonorAp"
		sql = sql & vbCrLf & ", DebitiDonorChiusura"
		
		sql = sql & vbCrLf & ", CashDonor"
		sql = sql & vbCrLf & ", FundsReceived"
		sql = sql & vbCrLf & ", FundsTransferredOtherMissions"
		sql = sql & vbCrLf & ", FundsTransferredHQ"
		sql = sql & vbCrLf & ", GrantIncome"
		' The table name ends with NomePc, so each machine has its own table. Ordering by donor
		' keeps each donor's rows together, which the subtotal grouping needs.
		sql = sql & vbCrLf & " FROM  ExpStatoDonor" & NomePc & " E"
		sql = sql & vbCrLf & " inner join progetti PR on E.idprogettorendiconto = PR.id"
		sql = sql & vbCrLf & " inner join Finanziatore F on F.idfinanziatore = PR.idfinanziatore"
		sql = sql & vbCrLf & " ORDER BY"
		sql = sql & vbCrLf & " Finanziatore"
		sql = sql & vbCrLf & ", TitoloBreve"
		ExportRsetInXls("A5", sql)
		' The range runs from the title row 4 to the last exported row. For example, 10 rows give
		' "A4 :N14".
		ApriDbSede.Stringa = "A4 :N" & N_RigheRset + 4
		
		MyXl.Application.Visible = True
		
		MyXl.Application.Cells(2, 1).select()
		
		
		
		
		' When N_RigheRset is empty, no subtotals are added.
		If IsNothing.IsNt(N_RigheRset) Then
		Else
			
			MyXl.Application.Range(ApriDbSede.Stringa).Select()
			
			Dim ColonneSeguenti() As Integer
			' Columns C to N (3 to 14) are summed, grouping on column 1 (the donor), with a total
			' below each donor's rows.
			ColonneSeguenti = New Integer() {3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14}
			
			MyXl.Application.Selection.Subtotal(GroupBy:=1, [Function]:=Excel.XlConsolidationFunction.xlSum, TotalList:=ColonneSeguenti, _
				Replace:=True, PageBreaks:=False, SummaryBelowData:=True)
		End If
		
		xlBook.Application.Visible = False
		
		
		' The file name starts with "FinFlows" and adds the branch and project texts when they are
		' present.
		NomeFile = "FinFlows"
		If Not IsNothing.IsNt(DataSede.Text) Then
			NomeFile = NomeFile & DataSede.Text
		End If
		
		If Not IsNothing.IsNt(DataProgetto.Text) Then
			NomeFile = NomeFile & DataProgetto.Text
		End If
		
		SalvaXls(NomeFile)
		
		ConField = False
		cn.Execute("DROP Table ExpStatoDonor" & NomePc)
		NomeContabilità = "Partitadoppia"
		Exit Sub
Errore: 
		MsgBox(Err.Description)
		' Resume Pulizia clears the error state. With Resume Next in effect, a failed DROP of a
		' table that was never created does not raise another error.
		Resume Pulizia
Pulizia: 
		On Error Resume Next
		ConField = False
		cn.Execute("DROP Table ExpStatoDonor" & NomePc)
		NomeContabilità = "Partitadoppia"
	End Sub
End Class
