Partial Friend Class Movimenti_contoImport
    Inherits System.Windows.Forms.Form

    Private Sub CaricaDcBitem()
        ' carico il combo dei conti
        If Option11.Checked = True Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where "
            ' Accounts with a report code ending in ".0" are left out; a NULL ContoReport is also
            ' excluded, since NOT LIKE on NULL is not true.
            sql = sql & vbCrLf & " (idprogetto = " & Id_Progetto & " and not contoreport like '%.0')"
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        Else
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " (idprogetto = " & Id_Progetto & " and not contoreport like '%.0')"
            sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
        End If
        ' Both queries alias the shown text as NomeConto, so one call serves both orders.
        CaricaCB(DataCombo2, sql, "nomeconto", "idconto")
        ' carico il conto precedente
        On Error Resume Next
        ' The lookup builds the text in the same order as the list loaded above. On Error
        ' Resume Next ignores any lookup or assignment error and keeps the combo as loaded.
        DataCombo2.Text = CaricaValore("conti", If(Option11.Checked, "nomeconto + ' ' + contoreport", "contoreport + ' ' + nomeconto"), "idconto", C_Conto)

    End Sub
    Private Sub Check2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check2.Click
        Ridimensiona()
    End Sub
    Private Sub Check3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check3.Click
        Ridimensiona()
    End Sub
    Private Sub Check4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check4.Click
        Ridimensiona()
    End Sub

End Class
