' Builds SQL text for moving table rows into the database named by NomeArchivio, and purges
' archived rows through the connection cn. The identity helpers write SET IDENTITY_INSERT ON/OFF
' statements for a NomeArchivio table. They either store them in the shared s1/s2 strings or
' return them shaped to go before and after another statement. S_Da supplies a FROM/WHERE tail
' that picks Nome_Db rows whose key is not yet in the archive copy. EliminaArchiviato deletes
' partitadoppia rows in monthly cutoffs per sede, then runs row-by-row recordset passes. It
' removes header rows before their orphaned child rows in other tables, so its statement order
' matters.
Partial Module EsportaInArchivio1
    ''' <summary>
    ''' Only stores the OFF statement in the module-level s2; nothing is executed here.
    ''' </summary>
    Private Sub Spegni(ByRef nome As String)

        s2 = "set identity_insert  [" & NomeArchivio & "].[dbo].[" & nome & "] OFF"
    End Sub
    ''' <summary>
    ''' Shows the table name in Label0 and stores the ON statement in s1. Through Spegni it also
    ''' stores the matching OFF statement in s2, so after one call s1 and s2 refer to the same
    ''' table.
    ''' </summary>
    Private Sub Accendi(ByRef nome As String)
        Avvio_contabilita.Label0.Text = nome
        Avvio_contabilita.Label0.Refresh()

        s1 = "set identity_insert  [" & NomeArchivio & "].[dbo].[" & nome & "] ON"
        Spegni(nome)
    End Sub
    ''' <summary>
    ''' Returns the ON statement with a trailing CrLf, so appended text starts on a new line; unlike
    ''' Accendi it sets no shared string. On error it shows the message and resumes at the next
    ''' statement.
    ''' </summary>
    Private Function F_Accendi(ByRef nome As String) As String
        On Error GoTo ext
        Dim s As String

        Avvio_contabilita.Label0.Text = nome
        Avvio_contabilita.Label0.Refresh()


        s = "set identity_insert  [" & NomeArchivio & "].[dbo].[" & nome & "] ON"
        F_Accendi = s & vbCrLf
        Exit Function
ext:
        MsgBox(Err.Description & vbCrLf & s)
        Resume Next

    End Function
    ''' <summary>
    ''' Mirrors F_Accendi with a leading CrLf, so F_Accendi(t) &amp; body &amp; F_Spegni(t) gives
    ''' three separate lines.
    ''' </summary>
    Private Function F_Spegni(ByRef nome As String) As String
        On Error GoTo ext
        Dim s As String
        Avvio_contabilita.Label0.Text = nome
        Avvio_contabilita.Label0.Refresh()

        s = "set identity_insert  [" & NomeArchivio & "].[dbo].[" & nome & "] OFF"
        F_Spegni = vbCrLf & s
        Exit Function
ext:
        MsgBox(Err.Description & vbCrLf & s)
        Resume Next


    End Function
    ''' <summary>
    ''' Starts with a CrLf and has no column list. It takes rows of table nome in Nome_Db whose
    ''' Chiave value has no equal in the same table of NomeArchivio. Example: nome Acquisti, Chiave
    ''' IdAcquisto gives "from [Nome_Db].[dbo].[Acquisti] where not exists(select [IdAcquisto] from
    ''' the archive Acquisti where archive IdAcquisto = source IdAcquisto)". A row already present
    ''' in the archive is therefore never picked again, and both databases need that table with that
    ''' key column.
    ''' </summary>
    Public Function S_Da(ByRef nome As String, ByRef Chiave As String) As String
        S_Da = ""

        S_Da = S_Da & vbCrLf & " from [" & Nome_Db & "].[dbo].[" & nome & "]"
        S_Da = S_Da & vbCrLf & " where not exists(select"
        S_Da = S_Da & vbCrLf & "   [" & Chiave & "]"
        S_Da = S_Da & vbCrLf & " from [" & NomeArchivio & "].[dbo].[" & nome & "]"
        S_Da = S_Da & vbCrLf & " where [" & NomeArchivio & "].[dbo].[" & nome & "].[" & Chiave & "]="
        S_Da = S_Da & vbCrLf & " [" & Nome_Db & "].[dbo].[" & nome & "].[" & Chiave & "])"
    End Function


    ''' <summary>
    ''' Purges rows dated before DataArchivia, except that partitadoppia rows with
    ''' idprogettorendiconto 10000001 are kept one year longer, until DCorrente. Relies on the
    ''' module values AnnoIn, DataArchivia, c_sedeExp and cn.
    ''' </summary>
    Public Sub EliminaArchiviato()

        On Error GoTo ext
        Avvio_contabilita.Label0.Text = " Cancello i dati"
        Avvio_contabilita.Label0.Refresh()

        Dim Dd, DCorrente As Date
        ' DCorrente is DataArchivia one year earlier, e.g. 31/12/2023 gives 31/12/2022.
        Dd = DateSerial(AnnoIn, 1, 1)
        DCorrente = DateSerial(Year(DataArchivia) - 1, Month(DataArchivia), Day(DataArchivia))
        ' Each pass moves Dd to the 1st of the next month and stops if that is past DataArchivia.
        ' Otherwise it sets Dd to that month's last day (day 0 of the following month). With
        ' AnnoIn 2020: 01/01 -> 01/02 -> 29/02/2020, then 01/03 -> 31/03. Each cutoff is a growing
        ' "<" bound, so every step removes about one more month of rows.
        Do While Dd <= DataArchivia
            On Error GoTo L1
            Dd = DateSerial(Year(Dd), Month(Dd) + 1, 1)
            If Dd > DataArchivia Then Exit Do


            Dd = DateSerial(Year(Dd), Month(Dd) + 1, 0)
            Avvio_contabilita.Label0.Text = " Cancello i dati sino al " & Dd
            Avvio_contabilita.Label0.Refresh()
' An error in the month step or in a delete jumps here and reruns the per-sede deletes with the
' current Dd.
L1:
            ' Sedes are numbered 1 to c_sedeExp; a count of zero runs no delete.
            For i = 1 To c_sedeExp
                sql = "delete from partitadoppia "
                sql = sql & vbCrLf & " where datatransazione < " & MinoreStringaData(Dd)
                sql = sql & vbCrLf & " and idsede = " & i.ToString
                ' Only project rows (id above 10000001) go, and only when their project has no
                ' IdDateProroga on or after DataArchivia, so projects still open at the archive
                ' date keep all their rows.
                sql = sql & vbCrLf & " and Idprogettorendiconto> 10000001"
                sql = sql & vbCrLf & " AND NOT EXISTS (SELECT id From progetti"
                sql = sql & vbCrLf & " WHERE id = partitadoppia.idprogettorendiconto"
                sql = sql & vbCrLf & " and  IdDateProroga  >=" & StringaData(DataArchivia)

                sql = sql & vbCrLf & ")"
                On Error GoTo L1
                EseguiSqlComm(sql)
            Next

        Loop
        Dd = DateSerial(AnnoIn, 1, 1)
        ' Same monthly stepping, but only up to DCorrente and only for idprogettorendiconto
        ' 10000001, which gives those rows the extra year.
        Do While Dd <= DCorrente
            On Error GoTo L1
            Dd = DateSerial(Year(Dd), Month(Dd) + 1, 1)
            If Dd > DCorrente Then Exit Do

            Dd = DateSerial(Year(Dd), Month(Dd) + 1, 0)
            Avvio_contabilita.Label0.Text = " Cancello i dati sino al " & Dd
            Avvio_contabilita.Label0.Refresh()

            For i = 1 To c_sedeExp
                sql = "delete from partitadoppia "
                sql = sql & vbCrLf & " where datatransazione < " & MinoreStringaData(Dd)
                sql = sql & vbCrLf & " and idsede = " & i.ToString
                sql = sql & vbCrLf & " and Idprogettorendiconto =10000001"
                On Error GoTo L1
                EseguiSqlComm(sql)
                sql = "delete from partitadoppia "
                sql = sql & vbCrLf & " where datatransazione < " & MinoreStringaData(Dd)
                sql = sql & vbCrLf & " and idsede = " & i.ToString
                sql = sql & vbCrLf & " and Idprogettorendiconto =10000001"
                On Error GoTo L1
                EseguiSqlComm(sql)
            Next

        Loop

        On Error GoTo ext
        Dim ricp As ADODB.Recordset
        ricp = rrcd1
        sql = "select * from partitadoppia "
        sql = sql & vbCrLf & " where (datatransazione < " & MinoreStringaData(DataArchivia) & ")"
        sql = sql & vbCrLf & " and ((Idprogettorendiconto> 10000001)"
        sql = sql & vbCrLf & " AND NOT EXISTS (SELECT id From progetti"
        sql = sql & vbCrLf & " WHERE id = partitadoppia.idprogettorendiconto"
        sql = sql & vbCrLf & " and  IdDateProroga  >=" & StringaData(DataArchivia)
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & ")"
        ' Cursor type 1 and lock type 2 are ADO's keyset cursor and pessimistic lock, which make
        ' the recordset updatable so each matching row before DataArchivia is deleted in place.
        ricp.Open(sql, cn, 1, 2)
        Do While Not ricp.EOF
            ricp.Delete()
            ricp.MoveNext()
        Loop
        ricp.Close()
        ricp = Nothing

        ricp = rrcd1
        sql = "select * from partitadoppia "
        sql = sql & vbCrLf & " where (datatransazione < " & MinoreStringaData(DCorrente) & ")"
        ' Project entries older than DCorrente go, unless the project's IdDateProroga reaches the
        ' archive date.
        sql = sql & vbCrLf & " and ((Idprogettorendiconto> 10000001)"
        sql = sql & vbCrLf & " AND NOT EXISTS (SELECT id From progetti"
        sql = sql & vbCrLf & " WHERE id = partitadoppia.idprogettorendiconto"
        sql = sql & vbCrLf & " and  IdDateProroga  >=" & StringaData(DataArchivia)
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & ")"

        ricp.Open(sql, cn, 1, 2)
        Do While Not ricp.EOF
            ricp.Delete()
            ricp.MoveNext()
        Loop
        ricp.Close()
        ricp = Nothing


        ' From here a failing statement is skipped and the next one runs, so one failed delete
        ' does not stop the cleanup.
        On Error Resume Next

        Avvio_contabilita.Label0.Text = " Cancello i dati - Altre Tabelle"
        Avvio_contabilita.Label0.Refresh()

        ' Header rows go first because the orphan deletes that follow remove child rows whose
        ' IdAcquisto, idBusta or idPercipienti no longer matches any header.
        sql = "delete from Acquisti"
        sql = sql & vbCrLf & " where datatransazione < " & MinoreStringaData(DataArchivia)
        EseguiSqlComm(sql)

        sql = "delete from AcquistiPagamenti"
        sql = sql & vbCrLf & " where not  exists (select IdAcquisto from "
        sql = sql & vbCrLf & "  Acquisti"
        sql = sql & vbCrLf & " where   AcquistiPagamenti.IdAcquisto"
        sql = sql & vbCrLf & "     =   Acquisti.IdAcquisto"
        sql = sql & vbCrLf & " )"
        EseguiSqlComm(sql)

        ' This table is cut by datafattura rather than a transaction date.
        sql = "delete from BustePaga2024"
        sql = sql & vbCrLf & "   where  datafattura < " & MinoreStringaData(DataArchivia)
        EseguiSqlComm(sql)

        sql = "delete from bustetesta"
        sql = sql & vbCrLf & " where databusta < " & MinoreStringaData(DataArchivia)
        EseguiSqlComm(sql)


        sql = "delete from bustedettaglio"
        sql = sql & vbCrLf & " where not  exists (select idBusta from "
        sql = sql & vbCrLf & "  BusteTesta"
        sql = sql & vbCrLf & " where   bustedettaglio.idBusta"
        sql = sql & vbCrLf & "     =   BusteTesta.idBusta"
        sql = sql & vbCrLf & " )"
        EseguiSqlComm(sql)

        sql = "delete from BusteTestaPagamento"
        sql = sql & vbCrLf & " where not exists (select idBusta from "
        sql = sql & vbCrLf & "  BusteTesta"
        sql = sql & vbCrLf & " where   BusteTestaPagamento.idBusta"
        sql = sql & vbCrLf & "     =   BusteTesta.idBusta"
        sql = sql & vbCrLf & " )"
        EseguiSqlComm(sql)


        sql = "delete from PercipientiTesta"
        sql = sql & vbCrLf & " where datapercipienti < " & MinoreStringaData(DataArchivia)
        EseguiSqlComm(sql)


        sql = "delete from PercipientiTestaPagamento"
        sql = sql & vbCrLf & " where not exists (select idPercipienti from "
        sql = sql & vbCrLf & "  PercipientiTesta"
        sql = sql & vbCrLf & " where   PercipientiTestaPagamento.idPercipienti"
        sql = sql & vbCrLf & "     =   PercipientiTesta.idPercipienti"
        sql = sql & vbCrLf & " )"
        EseguiSqlComm(sql)


        sql = "delete from PercipientiIrpef"
        sql = sql & vbCrLf & " where not exists (select idPercipienti from "
        sql = sql & vbCrLf & "  PercipientiTesta"
        sql = sql & vbCrLf & " where   PercipientiIrpef.idPercipienti"
        sql = sql & vbCrLf & "     =   PercipientiTesta.idPercipienti"
        sql = sql & vbCrLf & " )"
        EseguiSqlComm(sql)

        sql = "delete from PercipientiDettaglio"
        sql = sql & vbCrLf & " where not exists (select idPercipienti from "
        sql = sql & vbCrLf & "  PercipientiTesta"
        sql = sql & vbCrLf & " where   PercipientiDettaglio.idPercipienti"
        sql = sql & vbCrLf & "     =   PercipientiTesta.idPercipienti"
        sql = sql & vbCrLf & " )"
        EseguiSqlComm(sql)




        ' Must run after all partitadoppia deletes. Matching on both NumeroTransazione and idsede
        ' means the same number under another sede does not keep a split row alive.
        sql = "delete from PartitaDoppiaRipartizioni"
        sql = sql & vbCrLf & " where not exists (select numerotransazione from "
        sql = sql & vbCrLf & "  PartitaDoppia"
        sql = sql & vbCrLf & " where   PartitaDoppiaRipartizioni.NumeroTransazione"
        sql = sql & vbCrLf & "     =   PartitaDoppia.NumeroTransazione"
        sql = sql & vbCrLf & " and     PartitaDoppiaRipartizioni.idsede"
        sql = sql & vbCrLf & "     =   PartitaDoppia.idsede)"
        EseguiSqlComm(sql)

        ' Closed projects that no transaction references any longer are removed; other projects
        ' are handled by the IdDateProroga rule further down.
        EseguiSqlComm("delete from progetti where chiuso = 1 and not exists (select idprogettorendiconto from partitadoppia  where idprogettorendiconto= progetti.id)")



        On Error GoTo L2
        ' Adding a day gives 01/02/2000, so the first cutoff is 29/02/2000 and each later one is a
        ' month's last day. An error jumps to L2 and repeats the delete with the current Dd.
        Dd = "31/01/2000"
        Do While Dd <= DataArchivia
            Dd = DateSerial(Year(Dd), Month(Dd), Day(Dd) + 1)

            If Dd > DataArchivia Then Exit Do


            Dd = DateSerial(Year(Dd), Month(Dd) + 1, 0)
L2:
            sql = "delete from partitadoppiaextra"
            sql = sql & vbCrLf & " where datatransazione < " & MinoreStringaData(Dd)
            ' Unlike partitadoppia, rows with idprogettorendiconto 10000001 go up to the same
            ' cutoff here, with no extra year.
            sql = sql & vbCrLf & " and ((Idprogettorendiconto> 10000001)"
            sql = sql & vbCrLf & " AND NOT EXISTS (SELECT id From progetti"
            sql = sql & vbCrLf & " WHERE id = partitadoppiaExtra.idprogettorendiconto"
            sql = sql & vbCrLf & " and  IdDateProroga  >=" & StringaData(DataArchivia)
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " OR (Idprogettorendiconto= 10000001)"
            sql = sql & vbCrLf & ")"
            EseguiSqlComm(sql)
        Loop

        ' Same stepping for partitadoppiaValuta, which is cut by date alone.
        On Error GoTo L3
        Dd = "31/01/2000"
        Do While Dd <= DataArchivia
            Dd = DateSerial(Year(Dd), Month(Dd), Day(Dd) + 1)

            If Dd > DataArchivia Then Exit Do


            Dd = DateSerial(Year(Dd), Month(Dd) + 1, 0)
L3:
            sql = "delete from partitadoppiaValuta"
            sql = sql & vbCrLf & " where datatransazione < " & MinoreStringaData(Dd)
            EseguiSqlComm(sql)
        Loop

        ' These recordset passes delete the Valuta and extra rows still dated before DataArchivia
        ' one at a time, using the same filters as their loops.
        ricp = rrcd1
        sql = "select * from partitadoppiaValuta "
        sql = sql & vbCrLf & " where datatransazione < " & MinoreStringaData(DataArchivia)
        ricp.Open(sql, cn, 1, 2)
        Do While Not ricp.EOF
            ricp.Delete()
            ricp.MoveNext()
        Loop
        ricp.Close()
        ricp = Nothing

        ricp = rrcd1
        sql = "select * from partitadoppiaextra "
        sql = sql & vbCrLf & " where datatransazione < " & MinoreStringaData(DataArchivia)
        sql = sql & vbCrLf & " and ((Idprogettorendiconto> 10000001)"
        sql = sql & vbCrLf & " AND NOT EXISTS (SELECT id From progetti"
        sql = sql & vbCrLf & " WHERE id = partitadoppiaExtra.idprogettorendiconto"
        sql = sql & vbCrLf & " and  IdDateProroga  >=" & StringaData(DataArchivia)
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " OR (Idprogettorendiconto= 10000001)"
        sql = sql & vbCrLf & ")"
        ricp.Open(sql, cn, 1, 2)
        Do While Not ricp.EOF
            ricp.Delete()
            ricp.MoveNext()
        Loop
        ricp.Close()
        ricp = Nothing
        ' Donations are kept, but NumeroTransazione becomes -2 when no transaction with that
        ' number and sede remains, so they no longer point at deleted rows.
        sql = "Update Donazioniincassi set numerotransazione = -2"
        sql = sql & vbCrLf & " where not exists (select numerotransazione from "
        sql = sql & vbCrLf & "  PartitaDoppia"
        sql = sql & vbCrLf & " where   DonazioniIncassi.NumeroTransazione"
        sql = sql & vbCrLf & "     =   PartitaDoppia.NumeroTransazione"
        sql = sql & vbCrLf & " and     DonazioniIncassi.idsede"
        sql = sql & vbCrLf & "     =   PartitaDoppia.idsede)"
        EseguiSqlComm(sql)


        ' Transfers are matched on IdSede1 rather than idsede, and are deleted rather than marked.
        sql = "delete from Transfershq"
        sql = sql & vbCrLf & " where not exists (select numerotransazione from "
        sql = sql & vbCrLf & "  PartitaDoppia"
        sql = sql & vbCrLf & " where   Transfershq.NumeroTransazione"
        sql = sql & vbCrLf & "     =   PartitaDoppia.NumeroTransazione"
        sql = sql & vbCrLf & " and     Transfershq.IdSede1"
        sql = sql & vbCrLf & "     =   PartitaDoppia.idsede)"
        EseguiSqlComm(sql)


        ' Projects ending before the cutoff and referenced by no transaction go first, then
        ' accounts whose idprogetto matches no project. A conti row with a NULL idprogetto matches
        ' nothing and is deleted as well.
        sql = "delete from progetti"
        sql = sql & vbCrLf & " where IdDateProroga < " & MinoreStringaData(DataArchivia)
        sql = sql & vbCrLf & " and not exists (select idprogettorendiconto from partitadoppia where progetti.id = partitadoppia.idprogettorendiconto ) "
        EseguiSqlComm(sql)
        sql = "delete from conti"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " not exists (select id from progetti where progetti.id = conti.idprogetto ) "
        EseguiSqlComm(sql)

        ' Called last, after every table above has been purged.
        Call AggiornaScadCanc()
        Exit Sub
' Shows the error and resumes at the statement after the failing one, so the purge carries on.
ext:
        MsgBox(Err.Description)
        Resume Next
    End Sub


End Module
