' Sets null totals and check marks in the double-entry table to zero, then builds the export query
' for the form. The method first runs three UPDATE statements, each narrowed by the same optional
' project, account and group filters, so the SELECT that follows reads zeros instead of nulls. It
' then puts F_Riporti's text in front, joins the lookup tables, appends F_Filtra and F_FiltraDate,
' and orders the rows by date. The finished text is left in the shared sql variable.
Imports ADODB

Partial Friend Class EsportaInExcel
    Inherits System.Windows.Forms.Form

    Private Sub Ridimensiona()
        ' Any failing statement is skipped and execution moves on, so one failed UPDATE does not
        ' stop the query from being built.
        On Error Resume Next


        sql = "Update partitadoppia set darerendiconto = 0 where Darerendiconto is null "

        ' Each filter is optional: when IsNt is true for a value, the GoTo jumps past its AND
        ' clause, so with no value set every null row in the table is updated.
        If IsNt(Id_Progetto) Then GoTo Campo_avere_rendiconto
        sql = sql & vbCrLf & " and idprogettorendiconto = " & Id_Progetto

Campo_avere_rendiconto:
        If IsNt(C_Conto) Then GoTo Campo_dare_rendiconto
        sql = sql & vbCrLf & " and idconto = " & C_Conto

Campo_dare_rendiconto:
        If IsNt(Id_gruppoMastro) Then GoTo Campo_Descrizione
        sql = sql & vbCrLf & " and idgruppo = " & Id_gruppoMastro

Campo_Descrizione:
        EseguiSqlComm(sql)

        ' The credit column is normalized the same way, with its own set of labels.
        sql = "Update partitadoppia set avererendiconto = 0 where avererendiconto is null "
        If IsNt(Id_Progetto) Then GoTo Campo_avere_rendiconto1
        sql = sql & vbCrLf & " and idprogettorendiconto = " & Id_Progetto

Campo_avere_rendiconto1:
        If IsNt(C_Conto) Then GoTo Campo_dare_rendiconto2
        sql = sql & vbCrLf & " and idconto = " & C_Conto

Campo_dare_rendiconto2:
        If IsNt(Id_gruppoMastro) Then GoTo Campo_Descrizione3
        sql = sql & vbCrLf & " and idgruppo = " & Id_gruppoMastro

Campo_Descrizione3:
        EseguiSqlComm(sql)


        ' The check-mark reset is sent through cn.Execute directly, not through EseguiSqlComm like
        ' the two updates above.
        sql = "update partitadoppia set spunta = 0 where spunta is null "
        If IsNt(Id_Progetto) Then GoTo Campo_avere_rendiconto3
        sql = sql & vbCrLf & " and idprogettorendiconto = " & Id_Progetto

Campo_avere_rendiconto3:
        If IsNt(C_Conto) Then GoTo Campo_dare_rendiconto4
        sql = sql & vbCrLf & " and idconto = " & C_Conto

Campo_dare_rendiconto4:
        If IsNt(Id_gruppoMastro) Then GoTo Campo_Descrizione5
        sql = sql & vbCrLf & " and idgruppo = " & Id_gruppoMastro

Campo_Descrizione5:
        cn.Execute(sql)

        sql = ""

        ' F_Riporti's output comes before SELECT in the same command text.
        sql = F_Riporti() & vbCrLf & "SELECT "
        sql = sql & vbCrLf & " P.IDTransazione,"
        sql = sql & vbCrLf & " P.DataTransazione, "
        sql = sql & vbCrLf & " P.Datareport,"
        sql = sql & vbCrLf & " P.NumeroTransazione, "
        sql = sql & vbCrLf & " E.Città, "
        ' Both 1 and -1 count as checked, since -1 is how VB stores True; the result is cast to
        ' BIT.
        sql = sql & vbCrLf & " CAST(CASE WHEN P.Spunta=1 or P.Spunta=-1 THEN 1 ELSE 0 END AS BIT) as Spunta, "
        sql = sql & vbCrLf & " C.contoreport, "
        ' Rows linked to a contact show the company name instead of the account name.
        sql = sql & vbCrLf & " case when P.idcontatto > 0 then CC.nomesocietà else C.nomeconto end as nomeconto, "
        sql = sql & vbCrLf & " P.badge,  "
        sql = sql & vbCrLf & " P.Description,"
        sql = sql & vbCrLf & " P.Ref_Nr, "
        sql = sql & vbCrLf & " V.Descrizione, "
        sql = sql & vbCrLf & " P.ImportoDepositi, "
        sql = sql & vbCrLf & " P.ImportoPrelievi, "
        sql = sql & vbCrLf & " P.EuroDepositi, "
        sql = sql & vbCrLf & " P.EuroPrelievi, "
        ' The rate is local amounts divided by euro amounts, e.g. ImportoDepositi 150 and
        ' EuroDepositi 100 give 1.5; a zero euro total yields 1, which avoids division by zero.
        sql = sql & vbCrLf & " case when (P.EuroDepositi+P.EuroPrelievi) =0 then 1 else (P.ImportoDepositi+ P.ImportoPrelievi)/ (P.EuroDepositi+P.EuroPrelievi) end as Tasso, "
        sql = sql & vbCrLf & " P.IsoValuta, "
        sql = sql & vbCrLf & " P.DareRendiconto, "
        sql = sql & vbCrLf & " P.AvereRendiconto, "
        sql = sql & vbCrLf & " P.TassoCambio, "
        sql = sql & vbCrLf & " P.tipoiva, "
        sql = sql & vbCrLf & " P.seziva, "
        sql = sql & vbCrLf & " P.NumeroFatturaAcquisto, "
        sql = sql & vbCrLf & " P.DataFattura, "
        sql = sql & vbCrLf & " Progetti.TitoloBreve as Progetto, "
        sql = sql & vbCrLf & " EE.Città, "
        sql = sql & vbCrLf & " EEE.Città, "
        sql = sql & vbCrLf & " P.IdProgettorendiconto, "
        sql = sql & vbCrLf & " P.IdSede, "
        sql = sql & vbCrLf & " P.IdSedeCompetenza, "
        sql = sql & vbCrLf & " P.IdSedeAmm, "
        sql = sql & vbCrLf & " P.IdGruppo, "
        sql = sql & vbCrLf & " P.IdConto, "
        sql = sql & vbCrLf & " P.IdValuta "
        sql = sql & vbCrLf & " FROM "

        ' The source table name comes from NomeContabilità. Every join is LEFT, so transactions
        ' with no match still appear, with nulls in the joined columns.
        sql = sql & vbCrLf & " " & NomeContabilità & "  AS P "
        sql = sql & vbCrLf & " LEFT JOIN Valute AS V ON P.IdValuta = V.Id "
        sql = sql & vbCrLf & " LEFT JOIN Progetti  ON P.IdProgettorendiconto = Progetti.ID "
        sql = sql & vbCrLf & " LEFT JOIN ElencoSedi AS E ON P.IdSede = E.IdSede "
        sql = sql & vbCrLf & " LEFT JOIN ElencoSedi AS EE ON P.IdSedecompetenza = EE.IdSede "
        sql = sql & vbCrLf & " LEFT JOIN ElencoSedi AS EEE ON P.IdSedeamm = EEE.IdSede "
        sql = sql & vbCrLf & " LEFT JOIN conti AS C ON P.Idconto = C.idconto "
        sql = sql & vbCrLf & " LEFT JOIN contatti CC ON P.Idcontatto = CC.idcontatto "
        ' Nothing is inserted between the joins and the filter texts, so any keyword or spacing
        ' must come from what F_Filtra and F_FiltraDate return.
        sql = sql & F_Filtra()

        sql = sql & F_FiltraDate()

        sql = sql & vbCrLf & " ORDER BY "
        ' When Check2 is checked, rows sort by transaction date first, otherwise by report date;
        ' NumeroTransazione breaks ties in both cases.
        If Check2.CheckState = CheckState.Checked Then
            sql = sql & vbCrLf & " DataTransazione, "
            sql = sql & vbCrLf & " Datareport,"
        Else
            sql = sql & vbCrLf & " Datareport,"
            sql = sql & vbCrLf & " DataTransazione, "
        End If
        sql = sql & vbCrLf & " NumeroTransazione"

        ' The finished query stays in sql; this method does not execute it.
        Exit Sub
        Resume Next
    End Sub

End Class
