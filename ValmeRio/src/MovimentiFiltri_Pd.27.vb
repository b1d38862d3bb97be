' Switches the form to the DataGridAC view and fills it with one row per project, branch and
' currency. The row's ledger totals come from the joined rows, beside project-wide totals from
' correlated subqueries over the same ledger. A single SQL string is built step by step from the
' date boxes, the selected filters and the closing and transitory account ids, then run on cs1 and
' bound through a BindingSource. Columns are then addressed by position for headers, widths,
' formats and visibility. The saved scroll and selection positions are restored last.
Imports System.Data.SqlClient
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ProgressBar
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Menu
Imports System.ComponentModel
Imports System.Linq

Partial Friend Class MovimentiFiltri_Pd
    Inherits System.Windows.Forms.Form

    Private Sub RidimensionaAnalisiPR()
        ' Until the handler is set further down, a failing statement here is skipped and the SQL
        ' text keeps building.
        On Error Resume Next
        DataGrid1.Visible = False
        DataGrid2.Visible = False
        DataGrid3.Visible = False
        DataGridAICS.Visible = False
        DataGridAC.Visible = True

        sql = " SELECT  "
        sql += vbCrLf & "  PR.TitoloBreve"
        sql += vbCrLf & " , ES.Città"

        ' Summed over the joined ledger rows of each group, so it honours the group's branch and
        ' currency and every filter added after the FROM.
        sql += vbCrLf & " , SUM(P.EuroDepositi - P.EuroPrelievi) AS OneriBil"
        ' Correlated on idprogettorendiconto = PR.ID only, so it ignores the outer filters and
        ' uses its own date window. An empty DataInizio means after the balance date, an empty
        ' DataFine means after DataInizio, and otherwise the range is BETWEEN, inclusive at both
        ' ends. Transactions with a line on a closing account are left out. The times -1 flips the
        ' sign, so deposits 100 and withdrawals 250 give -150, shown as 150.
        sql += vbCrLf & " , (SELECT SUM(EuroDepositi - EuroPrelievi) AS RiepOS"
        sql += vbCrLf & "                FROM partitadoppia AS PS1"
        sql += vbCrLf & "                WHERE   (idprogettorendiconto = PR.ID) "
        If IsNt(DataInizio.Text) = False Then
            If IsNt(DataFine.Text) = True Then
                sql += vbCrLf & " and  (PS1.datatransazione >   " & StringaData(DataInizio.Text) & ")"
            Else
                sql += vbCrLf & " and  (PS1.datatransazione Between   " & StringaData(DataInizio.Text) & " AND " & StringaData(DataFine.Text) & ")"
            End If
        Else
            sql += vbCrLf & " and  (PS1.datatransazione >   " & StringaData(Id_DataBilancio) & ")"
        End If
        sql += vbCrLf & "                AND (NOT EXISTS"
        sql += vbCrLf & "                       (SELECT Numerotransazione FROM  Partitadoppia AS B "
        sql += vbCrLf & "                            WHERE  (B.NumeroTransazione = PS1.NumeroTransazione"
        sql += vbCrLf & "                              and B.idsede = PS1.idsede)"
        sql += vbCrLf & "                      and ("
        sql += vbCrLf & "                           b.idconto = " & Id_contoChiusuraP()
        sql += vbCrLf & "                           or"
        sql += vbCrLf & "                          b.idconto = " & Id_contoChiusuraE()
        sql += vbCrLf & "                      ))) "
        sql += vbCrLf & "                AND EXISTS(SELECT  idConto"
        sql += vbCrLf & "                          FROM  TabellaContiSpesoSede AS TCD"
        sql += vbCrLf & "                          WHERE   (idConto=PS1.IDConto))) * - 1 AS OneriEuroOng"
        sql += vbCrLf & " , P.IsoValuta"

        sql += vbCrLf & " ,  SUM(P.DareRendiconto - P.AvereRendiconto) AS OneriDonor"

        ' Same window and exclusions on the report amounts, except that the transitory account is
        ' also excluded when it has a value.
        sql += vbCrLf & " , (SELECT SUM(DareRendiconto - AvereRendiconto) AS RiepOS"
        sql += vbCrLf & "                FROM partitadoppia AS PS"
        sql += vbCrLf & "                WHERE   (idprogettorendiconto = PR.ID) "
        If IsNt(DataInizio.Text) = False Then
            If IsNt(DataFine.Text) = True Then
                sql += vbCrLf & " and  (PS.datatransazione >   " & StringaData(DataInizio.Text) & ")"
            Else
                sql += vbCrLf & " and  (PS.datatransazione Between   " & StringaData(DataInizio.Text) & " AND " & StringaData(DataFine.Text) & ")"
            End If
        Else
            sql += vbCrLf & " and  (PS.datatransazione >   " & StringaData(Id_DataBilancio) & ")"
        End If
        sql += vbCrLf & "                AND (NOT EXISTS"
        sql += vbCrLf & "                       (SELECT Numerotransazione FROM  Partitadoppia AS B "
        sql += vbCrLf & "                            WHERE  (B.NumeroTransazione = PS.NumeroTransazione"
        sql += vbCrLf & "                              and B.idsede = PS.idsede)"
        sql += vbCrLf & "                      and ("
        sql += vbCrLf & "                           b.idconto = " & Id_contoChiusuraP()
        sql += vbCrLf & "                           or"
        sql += vbCrLf & "                          b.idconto = " & Id_contoChiusuraE()
        If Not (IsNt(F_IdContoTransitorioE)) Then
            sql += vbCrLf & "                           or"
            sql += vbCrLf & "                          b.idconto = " & F_IdContoTransitorioE()
        End If
        sql += vbCrLf & "                      ))) "
        sql += vbCrLf & "               AND EXISTS(SELECT  idConto"
        sql += vbCrLf & "                          FROM  TabellaContiSpesoSede AS TCD"
        sql += vbCrLf & "                          WHERE   (idConto=PS.IDConto  ))) * - 1 AS OneriOng"

        sql += vbCrLf & " , PR.ID"

        sql += vbCrLf & " FROM  "
        sql += vbCrLf & " progetti PR"
        sql += vbCrLf & " INNER JOIN partitadoppia P ON  PR.ID = P.IdProgetto "
        sql += vbCrLf & " INNER JOIN elencosedi ES ON P.IdSedeCompetenza = ES.IdSede"
        ' The length is taken before the filters, so the searches below start past the subqueries'
        ' own WHERE clauses. Only text from F_FiltraDate or later decides between WHERE and AND.
        Dim Ip As Integer = Len(sql)

        sql += vbCrLf & F_FiltraDate()
        If InStr(Ip, sql, "where", CompareMethod.Text) Then
            sql += vbCrLf & " and "
        Else
            sql += vbCrLf & " WHERE "
        End If

        sql += vbCrLf & " Pr.Id > 10000001 "

        ' Either F_FiltraDate already held a WHERE or one was just added, so this test always
        ' finds one and joins with AND.
        If InStr(Ip, sql, "where", CompareMethod.Text) Then
            sql += vbCrLf & " and "
        Else
            sql += vbCrLf & " WHERE "
        End If

        ' Main rows drop any transaction, matched on number and branch, that has a line on a
        ' closing account or on the transitory account.
        sql += vbCrLf & " (NOT EXISTS"
        sql += vbCrLf & " (SELECT Numerotransazione FROM  Partitadoppia AS B "
        sql += vbCrLf & "  WHERE"
        sql += vbCrLf & " (B.NumeroTransazione = P.NumeroTransazione"
        sql += vbCrLf & " and B.idsede = P.idsede)"
        sql += vbCrLf & " and ("
        If (IsNt(F_IdContoTransitorioE)) = False Then
            sql += vbCrLf & " b.idconto = " & F_IdContoTransitorioE()
            sql += vbCrLf & " or"
        End If
        sql += vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql += vbCrLf & " or"
        sql += vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql += vbCrLf & "))) "
        ' Each optional filter is appended as a bare value, and only when its variable has a
        ' value.
        If IsNt(C_SedeComp) = False Then
            sql += vbCrLf & " and   p.idsedecompetenza = " & C_SedeComp
        End If
        If IsNt(C_SedeAmm) = False Then
            sql += vbCrLf & " and   p.idsedeamm = " & C_SedeAmm
        End If
        If IsNt(C_Sede) = False Then
            sql += vbCrLf & " and   p.idsede = " & C_Sede
        End If
        If IsNt(C_Progetto) = False Then
            sql += vbCrLf & " and   p.idprogetto = " & C_Progetto
        End If

        ' IsoValuta is in the grouping, so a project with two currencies at one branch yields two
        ' rows. The subquery columns depend only on PR.ID and repeat the same project total on
        ' each of them.
        sql += vbCrLf & " GROUP BY"
        sql += vbCrLf & "   PR.TitoloBreve"
        sql += vbCrLf & " , ES.Città"
        sql += vbCrLf & " , P.IsoValuta"
        sql += vbCrLf & " , PR.ID"
        sql += vbCrLf & " ORDER BY"
        sql += vbCrLf & "   PR.TitoloBreve"
        sql += vbCrLf & " , ES.Città"
        sql += vbCrLf & " , P.IsoValuta"

        ' From here a failure jumps to L3, which reports it and resumes at the next statement, so
        ' a failed load can still reach the formatting below.
        On Error GoTo L3
        Apri_Cs1()

        Dim cm = New SqlCommand
        Dim dt As DataTable
        dt = New DataTable
        cm = cs1.CreateCommand()

        cm.CommandText = sql
        dt.Clear()

        dt.Load(cm.ExecuteReader)
        cm.Dispose()

        With DataGridAC
            .InitializeLifetimeService()
            .ReadOnly = False
            .RowTemplate.ReadOnly = False
            .RowTemplate.Height = 19
        End With

        DataGridAC.RowTemplate.ReadOnly = False
        Dim bs1 As New BindingSource(dt, Nothing)

        DataGridAC.DataSource = bs1

        If DataGridAC.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In DataGridAC.Columns
                Dim j As Integer
                j = column.Index

                ' Every column gets the auto-filter header except those whose header text starts
                ' with Descri, Ref, Spunta or Check.
                If Not (DataGridAC.Columns(j).HeaderText Like "Descri*") And Not (DataGridAC.Columns(j).HeaderText Like "Ref*") And Not (DataGridAC.Columns(j).HeaderText Like "Spunta*") And Not (DataGridAC.Columns(j).HeaderText Like "Check*") Then
                    column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                End If
            Next
        End If

        'chiudo la connessione

        Cs_close(cs1, cm)

        With Me.DataGridAC
            .RowTemplate.Height = 19
        End With

        For i = 0 To DataGridAC.ColumnCount - 1
            DataGridAC.Columns(i).DefaultCellStyle.BackColor = Color.MistyRose
        Next

        ' Errors are ignored again, so a missing column index skips only that line.
        On Error Resume Next
        ' Positions follow the SELECT list: 0 title, 1 city, 2 OneriBil, 3 OneriEuroOng, 4
        ' IsoValuta, 5 OneriDonor, 6 OneriOng, 7 PR.ID. Any code other than EN gets the Italian
        ' headers.
        Select Case Id_LinguaClient
            Case "EN"
                DataGridAC.Columns(0).HeaderText = "Project"
                DataGridAC.Columns(1).HeaderText = "Branch"
                DataGridAC.Columns(2).HeaderText = "Fin Resume"
                DataGridAC.Columns(3).HeaderText = "Exp.To NGO"
                DataGridAC.Columns(4).HeaderText = "Iso Curr"
                DataGridAC.Columns(5).HeaderText = "Fin Resume"
                DataGridAC.Columns(6).HeaderText = "Exp.To NGO"
            Case Else
                DataGridAC.Columns(0).HeaderText = "Progetto"
                DataGridAC.Columns(1).HeaderText = "Sede Comp."
                DataGridAC.Columns(2).HeaderText = "Saldo Bil."
                DataGridAC.Columns(3).HeaderText = "Rimb. ONG"
                DataGridAC.Columns(4).HeaderText = "ISO"
                DataGridAC.Columns(5).HeaderText = "Saldo Bil."
                DataGridAC.Columns(6).HeaderText = "Rimb. ONG"
        End Select

        DataGridAC.ReadOnly = True
        On Error Resume Next
        DataGridAC.ReadOnly = False

        ' Hides PR.ID and anything after it, which keeps the id in the bound data for other code.
        For i = 7 To DataGridAC.ColumnCount - 1
            DataGridAC.Columns(i).Visible = False
        Next

        DataGridAC.Columns(0).Width = 180
        DataGridAC.Columns(1).Width = 120
        DataGridAC.Columns(2).Width = 90
        ' The width set here for column 3 is replaced by the loop below, which gives columns 2–3 a
        ' width of 100.
        DataGridAC.Columns(4).Width = 40

        ' Euro totals in 2–3 and report totals in 5–6 share the format that shows 1234.5 as
        ' 1,234.50, with separators from the current culture.
        For i = 2 To 3
            DataGridAC.Columns(i).Width = 100 'resize colums
            DataGridAC.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGridAC.Columns(i).DefaultCellStyle.Format = "#,##0.00"

        Next

        For i = 5 To 6
            DataGridAC.Columns(i).Width = 100 'resize colums
            DataGridAC.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGridAC.Columns(i).DefaultCellStyle.Format = "#,##0.00"
        Next
        ' Restores the earlier scroll position. An index past the new row count raises an error,
        ' which is ignored.
        DataGridAC.FirstDisplayedScrollingRowIndex = PosStartAC
        DataGridAC.Rows(DataGridAC.FirstDisplayedScrollingRowIndex).Selected = False

        ' The row is deselected and then selected again, so PosDgvAC ends up as the only restored
        ' selection.
        DataGridAC.Rows(PosDgvAC).Selected = False
        DataGridAC.Rows(PosDgvAC).Selected = True
        Exit Sub
' Reached only through an error, since Exit Sub comes first. The failing SQL is saved by
' SalvaInTxtComando before execution resumes.
L3:
        MsgBox(Err.Description, MsgBoxStyle.Exclamation)
        SalvaInTxtComando(sql)
        Resume Next

    End Sub

End Class
