Partial Friend Class Gestione_BudgetReportAndSALExtra
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Cash analysis of the project for the chosen interim: the figures that VisualizzaFinanziari
	''' works out into StampaSal and shows on the form (received, spent, cash and bank balances,
	''' shares) go to the ExpForm sheet, their names in row 1 and the values in row 2. Command39
	''' saves the workbook as the project's "CashA" file.
	''' </summary>
	Private Sub Analysis()
		Call VisualizzaFinanziari()
		Call GetExcel(NomeFolderTemp & "\ExpForm.xlsx")
		FocusSheet("ExpForm")
		Dim cmd As New ADODB.Command
		cmd.ActiveConnection = cn
		cmd.CommandText = "SELECT * FROM StampaSal WHERE idprogetto = ?"
		cmd.Parameters.Append(cmd.CreateParameter("idprogetto", DataTypeEnum.adDouble, ParameterDirectionEnum.adParamInput, , VariabiliComuni.Id_Progetto))
		Dim rs As ADODB.Recordset = cmd.Execute()
		For k As Integer = 0 To rs.Fields.Count - 1
			xlSheet.Cells(1, k + 1).Value = rs.Fields(k).Name
		Next
		xlSheet.Range("A2").CopyFromRecordset(rs)
		rs.Close()
	End Sub
End Class
