' Runs a long, confirmation-gated repair pass over the accounting tables when Command18 is
' clicked. The phases run in a fixed order. First it reassigns duplicated contact badges, detaches
' some postings from their contacts and deletes zero-value postings. Next it rewrites account and
' group ids on partitadoppia, then pushes project-derived site ids into partitadoppia and several
' header tables. Last, it swaps apostrophes for backticks in name columns. Later phases read
' columns that earlier ones wrote, and every recordset loop shares the same progress-bar stepping
' pattern through the Avanza and misura (or Passi) variables.
Partial Friend Class Avvio_utilities
    Inherits System.Windows.Forms.Form
    Private Sub Command18_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command18.Click
        ' misura (or Passi in later phases) is the progress-bar step per record and Avanza is the
        ' running position; both are reset at the start of every phase.
        Dim misura As Double
        Dim Avanza As Double
        Dim rc, rs, rp, RCCO, rProD As ADODB.Recordset
        ' IdR holds the Conto_Collegato result in the last two posting loops, so that IdGruppo is
        ' only assigned when IsNt accepts it.
        Dim IdR As Double

        VariabiliComuni.sql = "Vuoi effettuare un controllo approfondito del database di contabilità?" & vbCrLf
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "L'elaborazione richiede molto tempo!!!"
        ' Any answer other than Yes exits before anything is touched; DefaultButton2 makes No the
        ' default, so pressing Enter cancels.
        If MsgBox(VariabiliComuni.sql, MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.DefaultButton2) <> MsgBoxResult.Yes Then Exit Sub
        ProgressBar1.Visible = True
        '****                RISISTEMO LE PARTITE VUOTE

        rs = New ADODB.Recordset
        ' Every phase closes its recordset before the next one is taken from
        ' ModuliUniversali.rrcd1 (or rrcd0), so the loops never overlap.
        rp = ModuliUniversali.rrcd1
        ' Clears Badge on contacts of the current global site whose badge value occurs more than
        ' once across the whole contatti table. The correlated COUNT is not limited to one site,
        ' and COUNT(Badge) skips NULLs. For example, two contacts sharing one badge both lose it.
        VariabiliComuni.sql = "UPDATE contatti Set Badge = NULL"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " Where "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "      (SELECT     COUNT(Badge) AS conta"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                          From contatti C"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "                          Where (Badge = contatti.Badge)) > 1"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " And idSedeLocale =" & Identificasede.Id_SedeGlobale
        ' SalvaInTxtComando receives the statement before it is executed, so what it gets matches
        ' exactly what runs.
        SalvaInTxtComando(VariabiliComuni.sql)
        cn.Execute(VariabiliComuni.sql)
        ' Picks up every contact with a NULL badge in any site: both those just cleared and any
        ' that were NULL before.
        rp.Open("select * from contatti where badge is null", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        Avanza = 0
        ' If the query is empty, misura stays 1 and the loop body never runs, so no division by a
        ' zero RecordCount happens.
        misura = 1
        If Not rp.EOF Then
            ProgressBar1.Visible = True
            misura = 0
            Avanza = 0
            ' MoveLast walks the keyset to the end so RecordCount covers all rows; MoveFirst then
            ' returns to the start for the loop.
            rp.MoveLast()
            ' "/" is floating division. For example, a Maximum of 100 over 400 rows gives 0.25 per
            ' row, and CInt rounds the accumulated value when it is shown.
            misura = CInt(ProgressBar1.Maximum) / CInt(rp.RecordCount)
            rp.MoveFirst()
        End If
        Do While Not rp.EOF


            ' A contact gets a new badge only when IsNt rejects neither Idtipoanagrafica nor
            ' idsede; otherwise it keeps the NULL badge.
            If Not IsNt(rp.Fields("Idtipoanagrafica").Value) And Not IsNt(rp.Fields("idsede").Value) Then

                ' The badge is built from the record's type and the global site, not from the
                ' row's own idsede.
                rp.Fields("Badge").Value = F_NewBadgeTemp(rp.Fields("Idtipoanagrafica").Value, Identificasede.Id_SedeGlobale)

                ' nomesocietà is passed through Apostrofo in the same rp.Update as the new badge.
                rp.Fields("nomesocietà").Value = Apostrofo(rp.Fields("nomesocietà").Value)
                rp.Update()
            End If

            ' Wraps the bar back to zero instead of letting Value pass Maximum, which ProgressBar
            ' rejects with an exception. For example, with a Maximum of 100 and a step of 30, the
            ' bar shows 30, 60, 90, then 0+30.
            If Avanza + misura > ProgressBar1.Maximum Then
                Avanza = 0
            End If
            Avanza = Avanza + misura
            ProgressBar1.Value = CInt(Avanza)
            rp.MoveNext()
        Loop

        rp.Close()
        rp = Nothing

        ' Rows where the string comparison badge > '0' is false have their badge cleared. NULL
        ' badges make the condition unknown, so those rows are not touched.
        EseguiSqlComm("update   partitadoppia set badge = null where not badge > '0'")


        ' Postings whose account appears in contibadge, that still carry a badge and that point to
        ' a contact with id above zero.
        rc = ModuliUniversali.rrcd1
        VariabiliComuni.sql = "select * from partitadoppia P"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where exists"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " (select idconto from contibadge B where p.idconto = b.idconto)"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and not p.badge is null and idcontatto > 0"

        rc.Open(VariabiliComuni.sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Avanza = 0
        misura = 1
        If Not rc.EOF Then
            ProgressBar1.Visible = True
            misura = 0
            Avanza = 0
            rc.MoveLast()
            misura = CInt(ProgressBar1.Maximum) / CInt(rc.RecordCount)
            rc.MoveFirst()
        End If
        Do While Not rc.EOF

            ' Setting idContatto to 0 takes each row out of this query's idcontatto > 0 filter.
            rc.Fields("idContatto").Value = 0
            rc.Update()
            If Avanza + misura > ProgressBar1.Maximum Then
                Avanza = 0
            End If
            Avanza = Avanza + misura
            ProgressBar1.Value = CInt(Avanza)
            rc.MoveNext()
        Loop
        rc.Close()
        rc = Nothing
        ModuliUniversali.Close_rrcd()

        ' Deletes accounts whose contoreport text ends in ".0", as matched by LIKE '%.0'.
        EseguiSqlComm("delete from conti WHERE contoreport like '%.0'")

        ' Removes postings whose six amount and currency columns are all exactly zero; a NULL in
        ' any of them keeps the row.
        EseguiSqlComm("delete from partitadoppia WHERE (ImportoDepositi = 0) AND (ImportoPrelievi = 0) AND (EuroDepositi = 0) AND (EuroPrelievi = 0)  AND (dValuta = 0) AND (aValuta = 0)")

        ' Only contacts referenced by at least one posting are visited, so contacts without
        ' postings generate no UPDATE statements.
        rs = ModuliUniversali.rrcd0
        VariabiliComuni.sql = "select * from contatti "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where exists"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " (select idcontatto from partitadoppia p where p.idcontatto = contatti.idcontatto)"
        rs.Open(VariabiliComuni.sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ProgressBar1.Visible = True
        Avanza = 0
        misura = 1
        If Not rs.EOF Then
            rs.MoveLast()
            misura = CInt(ProgressBar1.Maximum) / CInt(rs.RecordCount)
            Avanza = 0
            rs.MoveFirst()
        End If

        Do While Not rs.EOF
            ' No handler is active before this point, so an error in the earlier phases leaves the
            ' Sub. From here on, errors jump to misto.
            On Error GoTo misto
            ' IdContoRiLeggi is called twice per contact: once for idconto and once inside
            ' Conto_Collegato for IdGruppo. Only postings dated after F_DataBilancio's date are
            ' rewritten.
            VariabiliComuni.sql = " update partitadoppia set idconto =" & IdContoRiLeggi(rs.Fields("idContatto").Value)
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " , IdGruppo = " & Conto_Collegato(IdContoRiLeggi(rs.Fields("idContatto").Value))
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where idcontatto = " & rs.Fields("idContatto").Value
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and datatransazione > " & StringaData(F_DataBilancio())
            EseguiSqlComm(VariabiliComuni.sql)
            If Avanza + misura > ProgressBar1.Maximum Then
                Avanza = 0
            End If
            Avanza = Avanza + misura
            ProgressBar1.Value = CInt(Avanza)
            rs.MoveNext()
        Loop
        rs.Close()
        rs = Nothing

        ' Selects accounts that have at least one posting whose idgruppo differs from the
        ' account's IdGruppoCoge; rows where either value is NULL fail the comparison and do not
        ' count.
        VariabiliComuni.sql = "SELECT "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " * "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " from conti  "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " EXISTS    (SELECT     P.IdConto    FROM "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "           Partitadoppia P  "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "           WHERE (IdConto = Conti.IDConto) "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "           AND (NOT (IdGruppoCoge = P.idgruppo)))"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and  exists (select idconto from partitadoppia P  "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & "           where conti.idconto=p.idconto)"

        rc = ModuliUniversali.rrcd1
        On Error GoTo misto
        rc.Open(VariabiliComuni.sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ProgressBar1.Visible = True
        Avanza = 0
        ' Passi plays the same role as misura but is not declared in this method, so its value
        ' lives outside it.
        Passi = 1
        If Not rc.EOF Then
            Passi = 0
            Avanza = 0
            rc.MoveLast()
            Passi = CInt(ProgressBar1.Maximum) / CInt(rc.RecordCount)
            rc.MoveFirst()
        End If
        Do While Not rc.EOF

            ' Accounts with Idmastro 4 get two filtered updates; every other account gets one
            ' unfiltered update of its postings after LaDataDef.
            If rc.Fields("Idmastro").Value = 4 Then

                ' First pass: postings after the date that have no bustetesta header with the same
                ' transaction number and site.
                VariabiliComuni.sql = "update partitadoppia set idgruppo = " & rc.Fields("IdGruppoCoge").Value
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where "
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " idconto = " & rc.Fields("idconto").Value
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and datatransazione > " & StringaData(LaDataDef())
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and not exists (select numerotransazione from bustetesta P where p.numerotransazione = partitadoppia.numerotransazione"
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and p.idsedelocale=partitadoppia.idsede)"


                EseguiSqlComm(VariabiliComuni.sql)
                ' Second pass: postings whose current idgruppo is not the group of the gruppicoge
                ' row 'B.09.b'. Both passes write the same value, so a row matched by either one
                ' ends up with IdGruppoCoge, and only rows excluded by both keep their group.
                VariabiliComuni.sql = "update partitadoppia set idgruppo = " & rc.Fields("IdGruppoCoge").Value
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where "
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " idconto = " & rc.Fields("idconto").Value
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and datatransazione > " & StringaData(LaDataDef())
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and not exists "
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " (SELECT     IdGruppi"
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " FROM        gruppicoge AS T"
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " WHERE      (IdGruppi LIKE N'B.09.b') AND (Partitadoppia.idgruppo = IDGruppo))"

                EseguiSqlComm(VariabiliComuni.sql)

            Else

                ' For any other mastro, every posting of the account after LaDataDef takes the
                ' account's IdGruppoCoge.
                VariabiliComuni.sql = "update partitadoppia set idgruppo = " & rc.Fields("IdGruppoCoge").Value
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where "
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " datatransazione > " & StringaData(LaDataDef())
                VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and idconto = " & rc.Fields("idconto").Value
                EseguiSqlComm(VariabiliComuni.sql)
            End If

            If Avanza + Passi > ProgressBar1.Maximum Then
                Avanza = 0
            End If
            Avanza = Avanza + Passi
            ProgressBar1.Value = CInt(Avanza)
            rc.MoveNext()
        Loop
        rc.Close()
        rc = Nothing

        ' progetto rendiconto inserito sulle ridispedizioni spese ,e non sul partitadoppia
        ' si cambia la paritadoppia idem per ridispedizioni
        rProD = ModuliUniversali.rrcd1

        ' One row per distinct transaction, site and project, for accounts whose idprogetto is
        ' above 10000001 and postings after LaDataDef. A transaction that touches several such
        ' projects yields several rows, and the last one processed decides the values written
        ' below, since there is no ORDER BY.
        VariabiliComuni.sql = "select "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " partitadoppia.numerotransazione,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " partitadoppia.idsede, "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " conti.idprogetto "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " from "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " conti  "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " inner join partitadoppia on   conti.idconto= partitadoppia.idconto  "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " conti.idprogetto > 10000001"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and datatransazione > " & StringaData(LaDataDef())
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " group by"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " partitadoppia.numerotransazione,"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " partitadoppia.idsede, "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " conti.idprogetto "
        On Error GoTo misto
        rProD.Open(VariabiliComuni.sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Avanza = 0
        misura = 1
        If Not rProD.EOF Then
            ProgressBar1.Visible = True
            rProD.MoveLast()
            misura = CInt(ProgressBar1.Maximum) / CInt(rProD.RecordCount)
            Avanza = 0
            rProD.MoveFirst()
        End If
        Do While Not rProD.EOF

            ' Tags every line of the transaction at that site with the project, with no date
            ' filter, so lines on accounts without a project are tagged too.
            VariabiliComuni.sql = "update partitadoppia"
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " set idprogettorendiconto =" & rProD.Fields("idprogetto").Value
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " partitadoppia.numerotransazione =" & rProD.Fields("numerotransazione").Value
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and idsede=" & rProD.Fields("idsede").Value
            EseguiSqlComm(VariabiliComuni.sql)

            ' Transfershq is matched on Idsede1 equal to the posting's site, and its idsede is
            ' replaced with the site Sede_progetto returns for the project.
            VariabiliComuni.sql = " Update "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " Transfershq "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " set "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " idsede = " & Sede_progetto(rProD.Fields("idprogetto").Value)
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where numerotransazione = " & rProD.Fields("numerotransazione").Value
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and Idsede1 = " & rProD.Fields("idsede").Value
            EseguiSqlComm(VariabiliComuni.sql)


            ' bustetesta, bustetestapagamento and percipientitesta are matched on idsedelocale.
            ' Sede_progetto is called again for each table, four calls per row in all.
            VariabiliComuni.sql = " Update "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " bustetesta "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " set "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " idsede = " & Sede_progetto(rProD.Fields("idprogetto").Value)
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where numerotransazione = " & rProD.Fields("numerotransazione").Value
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and idsedelocale = " & rProD.Fields("idsede").Value
            EseguiSqlComm(VariabiliComuni.sql)

            VariabiliComuni.sql = " Update "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " bustetestapagamento "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " set "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " idsede = " & Sede_progetto(rProD.Fields("idprogetto").Value)
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where numerotransazione = " & rProD.Fields("numerotransazione").Value
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and idsedelocale = " & rProD.Fields("idsede").Value
            EseguiSqlComm(VariabiliComuni.sql)


            VariabiliComuni.sql = " Update "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " percipientitesta "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " set "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " idsede = " & Sede_progetto(rProD.Fields("idprogetto").Value)
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where numerotransazione = " & rProD.Fields("numerotransazione").Value
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and idsedelocale = " & rProD.Fields("idsede").Value
            EseguiSqlComm(VariabiliComuni.sql)

            If Avanza + misura > ProgressBar1.Maximum Then
                Avanza = 0
            End If
            Avanza = Avanza + misura
            ProgressBar1.Value = CInt(Avanza)
            rProD.MoveNext()
        Loop
        rProD.Close()
        rProD = Nothing

        ' Reads back the distinct idprogettorendiconto values, including the ones just written by
        ' the previous loop, which is why that loop must run first.
        VariabiliComuni.sql = "SELECT "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " idprogettorendiconto "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " from partitadoppia "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " idprogettorendiconto > 10000001"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and datatransazione > " & StringaData(LaDataDef())
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " group by "
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " idprogettorendiconto "
        rProD = ModuliUniversali.rrcd1
        On Error GoTo misto
        rProD.Open(VariabiliComuni.sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ProgressBar1.Visible = True
        Avanza = 0
        Passi = 1
        If Not rProD.EOF Then
            Passi = 0
            Avanza = 0
            rProD.MoveLast()
            Passi = CInt(ProgressBar1.Maximum) / CInt(rProD.RecordCount)
            rProD.MoveFirst()
        End If

        Do While Not rProD.EOF

            ' idsedecompetenza is overwritten for all of the project's postings after LaDataDef.
            VariabiliComuni.sql = "update partitadoppia set idsedecompetenza = " & Sede_progetto(rProD.Fields("idprogettorendiconto").Value)
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " datatransazione > " & StringaData(LaDataDef())
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and idprogettorendiconto = " & rProD.Fields("idprogettorendiconto").Value
            EseguiSqlComm(VariabiliComuni.sql)


            ' idsedeamm is filled only where it is 0 or NULL, so a site already set there is kept.
            VariabiliComuni.sql = "update partitadoppia set idsedeamm = " & Sede_progetto(rProD.Fields("idprogettorendiconto").Value)
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where "
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " datatransazione > " & StringaData(LaDataDef())
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and idprogettorendiconto = " & rProD.Fields("idprogettorendiconto").Value
            VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and (idsedeamm=0 or idsedeamm is null)  "
            EseguiSqlComm(VariabiliComuni.sql)

            If Avanza + Passi > ProgressBar1.Maximum Then
                Avanza = 0
            End If
            Avanza = Avanza + Passi
            ProgressBar1.Value = CInt(Avanza)
            rProD.MoveNext()
        Loop
        rProD.Close()
        rProD = Nothing


        ' Fallbacks run in this order on purpose: after the first statement idsedecompetenza is
        ' never 0 or NULL, so the copy into idsedeamm always gives a nonzero value.
        EseguiSqlComm("update partitadoppia set idsedecompetenza = 1 where idsedecompetenza is null or idsedecompetenza =0")
        EseguiSqlComm("update partitadoppia set idsedeamm = idsedecompetenza where idsedeamm is null or idsedeamm =0")

        rs = ModuliUniversali.rrcd1
        ' Postings after LaDataDef whose idgruppo matches no conti row for their account, and
        ' whose transaction number has no bustetesta header at any site; unlike the Idmastro 4
        ' filter, the site is not compared here.
        VariabiliComuni.sql = "select * from partitadoppia P"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where not exists (Select idgruppocoge from conti V where v.idconto = p.idconto and v.idgruppocoge=p.idgruppo)"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and not exists (Select idbusta from bustetesta B where B.numerotransazione = p.numerotransazione)"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and datatransazione > " & StringaData(LaDataDef())
        rs.Open(VariabiliComuni.sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Avanza = 0
        Passi = 1
        If Not rs.EOF Then
            Passi = 0
            Avanza = 0
            rs.MoveLast()
            Passi = CInt(ProgressBar1.Maximum) / CInt(rs.RecordCount)
            rs.MoveFirst()
        End If
        ProgressBar1.Visible = True
        Do While Not rs.EOF
            ' Conto_Collegato is called once for the check and again for the assignment; Update
            ' runs even when IdGruppo was left unchanged.
            IdR = Conto_Collegato(rs.Fields("idconto").Value)

            If Not IsNt(IdR) Then
                rs.Fields("IdGruppo").Value = Conto_Collegato(rs.Fields("idconto").Value)
            End If

            rs.Update()

            If Avanza + Passi > ProgressBar1.Maximum Then
                Avanza = 0
            End If
            Avanza = Avanza + Passi
            ProgressBar1.Value = CInt(Avanza)
            rs.MoveNext()
        Loop
        rs.Close()
        rs = Nothing

        RCCO = ModuliUniversali.rrcd1
        VariabiliComuni.sql = "select * from partitadoppia P"
        ' Postings on accounts with Idmastro from 1 to 3 get their group recomputed whatever their
        ' headers, covering rows the previous loop skipped because of a bustetesta match.
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " where  exists (Select idconto from conti V where v.idconto = p.idconto and v.idmastro between 1 and 3)"
        VariabiliComuni.sql = VariabiliComuni.sql & vbCrLf & " and datatransazione > " & StringaData(LaDataDef())
        RCCO.Open(VariabiliComuni.sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Avanza = 0
        Passi = 1
        If Not RCCO.EOF Then
            Passi = 0
            Avanza = 0
            RCCO.MoveLast()
            Passi = CInt(ProgressBar1.Maximum) / CInt(RCCO.RecordCount)
            RCCO.MoveFirst()
        End If
        ProgressBar1.Visible = True
        Do While Not RCCO.EOF

            IdR = Conto_Collegato(RCCO.Fields("idconto").Value)

            If Not IsNt(IdR) Then
                With RCCO
                    .Fields("IdGruppo").Value = Conto_Collegato(.Fields("idconto").Value)
                End With
            End If

            RCCO.Update()

            If Avanza + Passi > ProgressBar1.Maximum Then
                Avanza = 0
            End If
            Avanza = Avanza + Passi
            ProgressBar1.Value = CInt(Avanza)
            RCCO.MoveNext()
        Loop
        RCCO.Close()
        RCCO = Nothing

        rs = ModuliUniversali.rrcd1
        ' This loop does not move the progress bar, so it keeps the last value shown by the
        ' previous phase.
        rs.Open("select * from gruppicoge", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Avanza = 0
        Passi = 1
        If Not rs.EOF Then
            Passi = 0
            Avanza = 0
            rs.MoveLast()
            Passi = CInt(ProgressBar1.Maximum) / CInt(rs.RecordCount)
            rs.MoveFirst()
        End If
        ProgressBar1.Visible = True
        Do While Not rs.EOF

            ' Apostrophes become backticks in all three text columns of every gruppicoge row; each
            ' row is written back whether or not it contained any.
            rs.Fields("gruppi").Value = Replace(rs.Fields("gruppi").Value, "'", "`")
            rs.Fields("sottogruppi").Value = Replace(rs.Fields("sottogruppi").Value, "'", "`")
            rs.Fields("dettagli").Value = Replace(rs.Fields("dettagli").Value, "'", "`")

            rs.Update()
            rs.MoveNext()
        Loop
        rs.Close()
        rs = Nothing

        rs = ModuliUniversali.rrcd1
        rs.Open("select * from contatti", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Avanza = 0
        Passi = 1
        If Not rs.EOF Then
            Passi = 0
            Avanza = 0
            rs.MoveLast()
            Passi = CInt(ProgressBar1.Maximum) / CInt(rs.RecordCount)
            rs.MoveFirst()
        End If
        ProgressBar1.Visible = True
        Do While Not rs.EOF

            ' Applies to every contact, including those already passed through Apostrofo in the
            ' badge phase.
            rs.Fields("nomesocietà").Value = Replace(rs.Fields("nomesocietà").Value, "'", "`")


            rs.Update()
            If Avanza + Passi > ProgressBar1.Maximum Then
                Avanza = 0
            End If
            Avanza = Avanza + Passi
            ProgressBar1.Value = CInt(Avanza)
            rs.MoveNext()
        Loop
        rs.Close()
        rs = Nothing

        rs = ModuliUniversali.rrcd1
        rs.Open("select * from conti", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Avanza = 0
        Passi = 1
        If Not rs.EOF Then
            Passi = 0
            Avanza = 0
            rs.MoveLast()
            Passi = CInt(ProgressBar1.Maximum) / CInt(rs.RecordCount)
            rs.MoveFirst()
        End If
        ProgressBar1.Visible = True
        Do While Not rs.EOF

            ' Same replacement for account names; every conti row is updated.
            rs.Fields("nomeconto").Value = Replace(rs.Fields("nomeconto").Value, "'", "`")


            rs.Update()
            If Avanza + Passi > ProgressBar1.Maximum Then
                Avanza = 0
            End If
            Avanza = Avanza + Passi
            ProgressBar1.Value = CInt(Avanza)
            rs.MoveNext()
        Loop
        rs.Close()
        rs = Nothing

        ' The bar is hidden only on this path; S_Done supplies the closing message.
        ProgressBar1.Visible = False
        MsgBox(S_Done())
        ' Exit Sub keeps the normal flow from falling into the error handler below.
        Exit Sub
' When an error reaches here, its description is shown and Resume Next continues with the
' statement after the failing one. For example, a failed UPDATE for one contact moves on to the
' progress step and the next contact, so the pass runs to the end with the failures only reported.
misto:
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Class
