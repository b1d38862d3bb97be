' Rebuilds the database view ViewInfo for the year passed in, first dropping it and then running a
' CREATE VIEW statement assembled into the shared sql string on the shared cn connection. The view
' has one row per project and administrative info type recorded in that year, limited to projects
' active in that year. It also has twelve month columns, each holding one matching entry's date
' and description. If the create fails, its SQL text is handed to SalvaInTxtComando.
Partial Module StampaRicevutaValuta
    Dim IdCassa,
        IdBanca,
        IdTerzi,
        IdTerzi1 As Double, IdDonor As Integer
    Dim idTransf As Double
    Dim idTransf1 As Double
    Dim C_Stato As Integer
    Public Sub ViewInfo(ByRef Anno As Integer)
        ' The drop fails when the view does not exist yet, and ignoring that error lets the create
        ' still run.
        On Error Resume Next
        sql = "drop view ViewInfo"
        cn.Execute(sql)
        sql = "create view [ViewInfo] as "
        sql = sql & vbCrLf & " SELECT  "
        ' The year goes in as a literal constant, so every row of the view carries the year it was
        ' built for.
        sql = sql & Anno & " as Anno,"
        sql = sql & vbCrLf & " H.id, I.IdInfo, I.idprogetto, "
        sql = sql & vbCrLf & " H.titolobreve,"
        sql = sql & vbCrLf & " H.idsede,"
        sql = sql & vbCrLf & " H.IdDateStart,"
        sql = sql & vbCrLf & " H.IdDateProroga,"
        sql = sql & vbCrLf & " C.audit"

        For K As Integer = 1 To 12
            sql = sql & vbCrLf & ", "
            ' Each month gets a correlated subquery on the same project and info type, dated in
            ' month K of Anno, formatted as mm/dd/yyyy (style 101) plus the type description; it
            ' yields NULL when no entry exists.
            sql = sql & vbCrLf & "( Select TOP (1)  CONVERT(nvarchar(30), Z.Data, 101) + ' ' + TI.Descrizione AS note"
            sql = sql & vbCrLf & " FROM   info_amministrative as Z   "
            sql = sql & vbCrLf & " INNER JOIN tipo_infoamministrative AS TI ON Z.IdInfo = TI.IdTipoInfoAmm"
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " (I.IdInfo = Z.IdInfo) AND (I.idprogetto =Z.idprogetto)"
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ("
            sql = sql & vbCrLf & " year(Z.data) = " & Anno
            sql = sql & vbCrLf & ") "
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " month(Z.Data) = " & K
            sql = sql & vbCrLf & ") "
            sql = sql & vbCrLf & " AS "
            ' The alias names the column after the month, so K = 3 produces the column Marzo.
            Select Case K
                Case 1
                    sql = sql & vbCrLf & "Gennaio"
                Case 2
                    sql = sql & vbCrLf & "Febbraio"
                Case 3
                    sql = sql & vbCrLf & "Marzo"
                Case 4
                    sql = sql & vbCrLf & "Aprile"
                Case 5
                    sql = sql & vbCrLf & "Maggio"
                Case 6
                    sql = sql & vbCrLf & "Giugno"
                Case 7
                    sql = sql & vbCrLf & "Luglio"
                Case 8
                    sql = sql & vbCrLf & "Agosto"
                Case 9
                    sql = sql & vbCrLf & "Settembre"
                Case 10
                    sql = sql & vbCrLf & "Ottobre"
                Case 11
                    sql = sql & vbCrLf & "Novembre"
                Case 12
                    sql = sql & vbCrLf & "Dicembre"
            End Select
        Next

        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " info_amministrative as I"
        sql = sql & vbCrLf & " inner join progetti as H on H.id = I.idprogetto"
        ' A left join keeps projects that have no progettitermine row, with audit NULL.
        sql = sql & vbCrLf & " left join progettitermine as C on H.id = C.id"
        sql = sql & vbCrLf & " where "
        ' -------------------- Debbo escludere i progetti Vecchi
        sql = sql & vbCrLf & " I.idprogetto > 10000001"

        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " ("
        ' The pair means start year <= Anno; for Anno 2020, starts in 2019 or 2020 are kept and
        ' 2021 is dropped.
        sql = sql & vbCrLf & " year(H.IdDateStart) < " & Anno
        sql = sql & vbCrLf & " or "
        sql = sql & vbCrLf & " year(H.IdDateStart) = " & Anno
        sql = sql & vbCrLf & ") "

        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " ("
        ' Likewise extension year >= Anno, so projects that ended before Anno are excluded.
        sql = sql & vbCrLf & " year(H.IdDateProroga) > " & Anno
        sql = sql & vbCrLf & " or "
        sql = sql & vbCrLf & " year(H.IdDateProroga) = " & Anno
        sql = sql & vbCrLf & ") "

        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " year(I.data) = " & Anno
        sql = sql & vbCrLf & ") "

        ' Grouping on every selected column collapses repeated entries of one project and info
        ' type into a single row.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " H.id, I.IdInfo,I.idprogetto,"
        sql = sql & vbCrLf & " H.titolobreve,"
        sql = sql & vbCrLf & " H.idsede,"
        sql = sql & vbCrLf & " H.IdDateStart,"
        sql = sql & vbCrLf & " H.IdDateProroga,"
        sql = sql & vbCrLf & " C.audit"

        ' From here errors jump to L0, so a failed create is recorded instead of silently skipped.
        On Error GoTo L0
        cn.Execute(sql)
        Exit Sub
L0:
        SalvaInTxtComando(sql)
        ' Resume Next continues at Exit Sub after saving the statement.
        Resume Next
    End Sub
End Module
