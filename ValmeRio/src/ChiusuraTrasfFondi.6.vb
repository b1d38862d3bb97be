' Rebuilds the GridTrasferimentoFondi table from the table named in NomeTabellaC_Trasf, joined to
' progetti for each row's short title. It then refreshes linked tables and opens the matching
' report through GestioneAccess.AccessReport. The steps must run in order: drop, create, fill,
' link, report.
Partial Class ChiusuraTrasfFondi
    Inherits System.Windows.Forms.Form

    Private Sub PrintDgBotton_Click(sender As Object, e As EventArgs) Handles PrintDgBotton.Click
        If DataGridC_Trasf Is Nothing Then
            MsgBox("Error - Datagrid is Nothing")
            Exit Sub
        End If

        ' A failing DROP is skipped, so the table is still built when it does not exist yet.
        On Error Resume Next

        sql = "DROP TABLE GridTrasferimentoFondi "
        EseguiSqlComm(sql)
        ' From here, a failing CREATE or INSERT jumps to ErroreStampa, shows the message and skips
        ' the report.
        On Error GoTo ErroreStampa


        sql = "CREATE TABLE GridTrasferimentoFondi ("
        sql += vbCrLf & "  ID int IDENTITY (1, 1) NOT NULL "
        sql += vbCrLf & ",  Progetto Nvarchar(30) NULL "
        sql += vbCrLf & ",  Inviato Decimal (18,2)  NULL "
        sql += vbCrLf & ",  Ricevuto Decimal (18,2)  NULL "
        ' Spunta and Chiuso reject nulls, so copied null flags make the INSERT fail.
        sql += vbCrLf & ",  Spunta Bit not NULL default '0' "
        sql += vbCrLf & ",  Chiuso Bit not NULL default '0' "
        sql += vbCrLf & ") "
        cn.Execute(sql)

        sql = "INSERT INTO GridTrasferimentoFondi ("
        sql += vbCrLf & "  Progetto"
        sql += vbCrLf & ",  Inviato"
        sql += vbCrLf & ",  Ricevuto "
        sql += vbCrLf & ",  Spunta  "
        sql += vbCrLf & ",  Chiuso  "
        sql += vbCrLf & ") "
        sql += vbCrLf & "SELECT "
        sql += vbCrLf & "  titolobreve"
        sql += vbCrLf & ", Inviato  "
        sql += vbCrLf & ", Ricevuto  "
        sql += vbCrLf & ", Spunta "
        sql += vbCrLf & ", Chiuso  "
        sql += vbCrLf & " from "
        sql += NomeTabellaC_Trasf
        ' The inner join drops rows whose IdProgetto has no match in progetti.
        sql += vbCrLf & "  inner join progetti on " & NomeTabellaC_Trasf & ".IdProgetto = progetti.id"

        sql += vbCrLf & " order by "
        sql += vbCrLf & "  Titolobreve "

        cn.Execute(sql)


        ' CREA COLLEGAMENTO
        On Error Resume Next

        ' Errors are ignored again, so link or report failures stay silent.
        CollegaTabelleLinked.RefreshLinksNew()

        GestioneAccess.AccessReport(Percorso_db, "GridTrasferimentoFondi", 2)
        Exit Sub

ErroreStampa:
        MsgBox("Error - " & Err.Description)

    End Sub

End Class
