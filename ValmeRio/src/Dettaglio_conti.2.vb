' Handles resizing, closing and closed events for the account detail form. Resize keeps the tab
' control and both grids sized to the form. Closing first runs AggiornaConti and then a fixed
' sequence of SQL updates through cn. Those updates set TassoBudget on progettitermine, and the
' later BudgetEuro updates on Conti read that value, so the order matters. Closed then hands
' control to TreatForms.Back_Form.
Imports System.Data.Odbc
Imports System.Drawing.Color
Imports System.Threading.Thread
Imports System.ComponentModel
Imports System.Data.OleDb

Partial Friend Class Dettaglio_conti
    Inherits System.Windows.Forms.Form

    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Button1 As System.Windows.Forms.Button
    Public WithEvents Titolo As System.Windows.Forms.TextBox
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents UnMisura As System.Windows.Forms.TextBox
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Button2 As System.Windows.Forms.Button
    Public WithEvents Category1 As System.Windows.Forms.TextBox
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Category As System.Windows.Forms.TextBox
    Public WithEvents Button3 As System.Windows.Forms.Button
    Public WithEvents Button4 As System.Windows.Forms.Button
    Public WithEvents Button5 As System.Windows.Forms.Button
    Public WithEvents Button6 As System.Windows.Forms.Button
    Public WithEvents Button7 As System.Windows.Forms.Button
    Public WithEvents DataGrid2 As System.Windows.Forms.DataGridView
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Button8 As System.Windows.Forms.Button

    Private Sub Dettaglio_conti_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        ' Any statement below that raises an error is skipped and the remaining sizing still runs.
        On Error Resume Next
        DataGrid1.Width = Me.Width - 29

        Label25.Width = Me.Width
        ' BoundsSpecified leaves out Height, so the 0 passed as height is ignored and only X, Y
        ' and Width change.
        Label25.SetBounds(0, 0, Me.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)

        Me.TabControl1.Height = Me.Height - TabControl1.Top - 50
        Me.TabControl1.Width = Me.Width - 40

        ' Grid sizes are derived from the tab control, so the tab control must be resized first.
        ' For example, an 800-pixel-wide form gives a 760-pixel tab control and 720-pixel grids.
        Me.DataGrid1.Height = Me.TabControl1.Height - DataGrid1.Top - 39
        Me.DataGrid1.Width = Me.TabControl1.Width - 40

        Me.DataGrid2.Height = Me.TabControl1.Height - DataGrid2.Top - 39
        Me.DataGrid2.Width = Me.TabControl1.Width - 40

    End Sub
    Private Sub Dettaglio_conti_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Cursor = Cursors.AppStarting

        ' This call runs before On Error Resume Next, so an error raised inside it is not
        ' suppressed by that statement.
        AggiornaConti()

        Cursor = Cursors.WaitCursor
        On Error Resume Next

        ' This update has no Id_Progetto filter, so it sets the value to 1 for every
        ' progettitermine row whose project has idvalutaReport 1001.
        sql = "Update progettitermine Set TassoBudget = 1"
        sql = sql & vbCrLf & " WHERE (SELECT idvalutaReport FROM Progetti Where  Progetti.Id=progettitermine.Id)  = 1001 "
        cn.Execute(sql)


        ' For the current project, when idvalutaReport is not 1001 and TassoBudget is null or at
        ' most 1, this takes Tasso from the CambiInfoEuro row whose IsoValuta equals the
        ' currency's Valute.Descrizione and whose Inizio is the latest one not after the project's
        ' IdDateStart. With rates starting before and after that date, the earlier one is used.
        sql = "Update progettitermine Set TassoBudget = ( Select Tasso From CambiInfoEuro  CI"

        sql = sql & vbCrLf & "                            WHERE IsoValuta = (SELECT Descrizione from Valute V "
        sql = sql & vbCrLf & "                            Where id = (SELECT idvalutaReport FROM Progetti Where  Progetti.Id=progettitermine.Id) "
        sql = sql & vbCrLf & "                            And   Inizio =  "
        sql = sql & vbCrLf & "							       (SELECT Max(inizio) FROM CambiInfoEuro as CI1 Where  Inizio  <=  (SELECT IdDateStart FROM Progetti Where  Progetti.Id=progettitermine.Id) AND CI1.IsoValuta = CI.IsoValuta )"
        sql = sql & vbCrLf & "   ) )"

        sql = sql & vbCrLf & " WHERE Not (SELECT idvalutaReport FROM Progetti Where  Progetti.Id=progettitermine.Id)  = 1001 "
        sql = sql & vbCrLf & " AND  (TassoBudget<=1 OR TassoBudget IS NULL)"
        sql = sql & vbCrLf & " And id = " & Id_Progetto

        ' If no matching rate exists, the subquery is NULL and this guard leaves TassoBudget
        ' unchanged instead of setting it to NULL.
        sql = sql & vbCrLf & " And NOT ( Select Tasso From CambiInfoEuro  CI"

        sql = sql & vbCrLf & "                            WHERE IsoValuta = (SELECT Descrizione from Valute V "
        sql = sql & vbCrLf & "                            Where id = (SELECT idvalutaReport FROM Progetti Where  Progetti.Id=progettitermine.Id) "
        sql = sql & vbCrLf & "                            And   Inizio =  "
        sql = sql & vbCrLf & "	(SELECT Max(inizio) FROM CambiInfoEuro as CI1 Where  Inizio  <=  (SELECT IdDateStart FROM Progetti Where  Progetti.Id=progettitermine.Id) AND CI1.IsoValuta = CI.IsoValuta )"
        sql = sql & vbCrLf & "   ) ) IS NULL"

        cn.Execute(sql)
        '
        sql = "Update progettitermine Set TassoBudget = 1"
        sql = sql & vbCrLf & "WHERE (SELECT idvalutaReport FROM Progetti Where  Progetti.Id=progettitermine.Id) = 1001"
        sql = sql & vbCrLf & " And id = " & Id_Progetto
        cn.Execute(sql)
        '
        sql = " Update Conti  set FirstBudget = 0 WHERE FirstBudget IS NULL"
        cn.Execute(sql)
        sql = " Update Conti  set Revisions = 0 WHERE Revisions IS NULL"
        cn.Execute(sql)
        '
        sql = " Update Conti  set BudgetEuro = (conti.FirstBudget + conti.Revisions) "
        sql = sql & vbCrLf & " where (SELECT IdValutaReport From progetti  where ID = Conti.IdProgetto) = 1001"
        cn.Execute(sql)
        '
        sql = " Update Conti  set BudgetEuro = (FirstBudget+Revisions) / (SELECT TassoBudget from progettitermine  where id=Conti.IdProgetto)"
        sql = sql & vbCrLf & " where not (SELECT TassoBudget From progettitermine where ID = Conti.IdProgetto) IS NULL"
        sql = sql & vbCrLf & " AND not (SELECT TassoBudget From progettitermine where ID = Conti.IdProgetto) =0"
        sql = sql & vbCrLf & " And idProgetto = " & Id_Progetto

        cn.Execute(sql)

        ' Any BudgetEuro still NULL, such as rows skipped above, becomes 0.
        sql = " Update Conti  set BudgetEuro = 0 WHERE BudgetEuro IS NULL"
        cn.Execute(sql)

        Me.Cursor = Cursors.Default
    End Sub
    Private Sub Dettaglio_conti_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' This runs after FormClosing has finished its updates.
        TreatForms.Back_Form()
        Cursor = Cursors.Default
    End Sub

End Class
