' Rebuilds a SQL view that totals budget and revision amounts per account from a caller-named
' table. The procedure drops the view, then recreates it through the shared connection cn,
' building the text in the shared sql variable. The project id and dates are written into the view
' as fixed values, so it reflects only what was current when last rebuilt.
Imports ADODB
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Data.Sql
Partial Module StampaRicevutaValuta

    ''' <summary>
    ''' Only element 0 of DateArray is read, as the start date, so the array needs at least one
    ''' element.
    ''' </summary>
    Public Sub StampaValutaBudgetRevision(ByRef Nome_tabella As String, ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date, ByRef DataFine As Date)
        'La tabella non è filtrata per attivo, panned o actual
        On Error Resume Next

        sql = "drop view PreparaStampaBudgetRevised"
        cn.Execute(sql)

        sql = " CREATE VIEW [PreparaStampaBudgetRevised] AS "
        sql = sql & vbCrLf & " SELECT TOP 100 PERCENT "
        ' The project id and formatted dates are literal constants, so every row carries the same
        ' project and period.
        sql = sql & Id_Progetto & " as IDprogetto, "
        sql = sql & StringaData(DateArray(0)) & " as DataInizio, "
        sql = sql & StringaData(DataFine) & " as datafine, "
        sql = sql & Nome_tabella & ".idconto, "
        sql = sql & vbCrLf & " tipi_di_conto.Category as BudgetItem,"
        sql = sql & vbCrLf & " conti.category,"
        sql = sql & vbCrLf & " conti.idtipoconto,"
        sql = sql & Nome_tabella & ".ContoReport, "
        sql = sql & Nome_tabella & ".NomeConto, "
        sql = sql & Nome_tabella & ".PContribution,  "
        sql = sql & Nome_tabella & ".O_Contribution,  "

        ' BudgetProposal is summed and exposed as BudgetApproved; each of the five revisions is
        ' paired with its revised total.
        sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetProposal) As BudgetApproved,"
        sql = sql & vbCrLf & " sum(" & Nome_tabella & ".Revision1) As Revision1,"
        sql = sql & vbCrLf & " Sum( " & Nome_tabella & ".BudgetRevised1) As BudgetRevised1, "
        sql = sql & vbCrLf & " sum(" & Nome_tabella & ".Revision2) As Revision2,"
        sql = sql & vbCrLf & " Sum( " & Nome_tabella & ".BudgetRevised2) As BudgetRevised2, "
        sql = sql & vbCrLf & " sum(" & Nome_tabella & ".Revision3) As Revision3,"
        sql = sql & vbCrLf & " Sum( " & Nome_tabella & ".BudgetRevised3) As BudgetRevised3, "
        sql = sql & vbCrLf & " sum(" & Nome_tabella & ".Revision4) As Revision4,"
        sql = sql & vbCrLf & " Sum( " & Nome_tabella & ".BudgetRevised4) As BudgetRevised4, "
        sql = sql & vbCrLf & " sum(" & Nome_tabella & ".Revision5) As Revision5,"
        sql = sql & vbCrLf & " Sum( " & Nome_tabella & ".BudgetRevised5) As BudgetRevised5 "
        sql = sql & vbCrLf & " FROM " & Nome_tabella & "  "
        ' Left joins keep rows with no matching account; their category columns come back NULL.
        sql = sql & vbCrLf & " left JOIN conti ON "
        sql = sql & Nome_tabella & ".idconto = conti.idconto"

        sql = sql & vbCrLf & " left JOIN tipi_di_conto ON "
        sql = sql & vbCrLf & " conti.IDTipoConto = tipi_di_conto.IDTipoConto"

        ' Every selected column that is neither a literal nor a sum must be listed here too.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " tipi_di_conto.Category,"
        sql = sql & vbCrLf & " conti.category,"
        sql = sql & vbCrLf & " conti.idtipoconto,"

        sql = sql & Nome_tabella & ".idconto, "
        sql = sql & Nome_tabella & ".ContoReport, "
        sql = sql & Nome_tabella & ".NomeConto, "
        sql = sql & Nome_tabella & ".PContribution,  "
        sql = sql & Nome_tabella & ".O_Contribution  "

        ' The view is created only if this runs after the drop.
        cn.Execute(sql)
    End Sub

End Module
