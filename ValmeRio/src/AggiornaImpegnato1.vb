' Upgrades the schema and the code values of the database reached through the shared ADODB
' connection cn, each routine standing alone, since no routine here calls another. Statements are
' built in the shared sql string and run either through EseguiSqlComm or through recordsets opened
' with a keyset cursor and pessimistic locks, which lets rows be added or rewritten in place.
' Errors are trapped in every routine and execution resumes at the next statement, so a CREATE
' TABLE on an existing table or an ADD of an existing column fails without stopping the statements
' after it. The code rewriting touches gruppicogericlcee, gruppicoge and conti together with the
' same rules, so values that matched across those tables before a run still match after it. The
' recordset loops report progress on Avvio.ProgressBar1 through the shared Passi and passi_attuale
' counters.
Imports ADODB
Module AggiornaImpegnato1

    ''' <summary>
    ''' Ensures that gruppicogericlcee has a Z.99 row for IDMacroContiCoge 5 and for 6 and moves the
    ''' conti and gruppicoge rows of those two values onto Z.99. It then adds the IdGroup column and
    ''' fills it in two stages: a copy of idcodice into every row, then a long run of per-row
    ''' overrides keyed on IDMacroContiCoge and idcodice. The copy must come first, and where two
    ''' statements target the same row the later one decides its final IdGroup.
    ''' </summary>
    Public Sub AggiornamentiIdGroup()
        ' With errors resumed, a failing statement such as the ALTER TABLE on a database that
        ' already has IdGroup is skipped, and the copy and every override below still run,
        ' rewriting IdGroup from idcodice each time.
        On Error Resume Next
        Dim rs As ADODB.Recordset

        rs = rrcd1
        ' This select is the existence check for the insert below: it returns the Z.99 row for
        ' IDMacroContiCoge 5 if one is already there.
        sql = "select * from gruppicogericlcee "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idcodice = 'Z.99'"
        sql = sql & vbCrLf & " and IDMacroContiCoge = 5"
        ' A keyset cursor with pessimistic locking gives an updatable recordset, which AddNew and
        ' Update below need; a read-only or forward-only open would make those calls fail.
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' EOF straight after Open means no matching row, so the insert happens only on the first
        ' run; on later runs the existing row is left exactly as it is, even if its ordine or
        ' conto differ from the values written here.
        If rs.EOF Then
            rs.AddNew()
            rs.Fields("IdCodice").Value = "Z.99"
            ' IdMacro and IDMacroContiCoge both receive 5, the same value the select filtered on,
            ' so the next run's check finds this row and does not insert a second one.
            rs.Fields("IdMacro").Value = 5
            rs.Fields("ordine").Value = 3
            rs.Fields("IDMacroContiCoge").Value = 5
            ' The description is stored exactly as written, trailing spaces included.
            rs.Fields("conto").Value = "Conti d'ordine  "
            rs.Update()
        End If
        ' The recordset is closed before the next block reuses the rrcd1 pattern, so the two Z.99
        ' checks do not share an open cursor.
        rs.Close()

        rs = Nothing
        ' Every conti row with idmastro 5 gets idgruppi Z.99 regardless of the group it held
        ' before, so after this statement those rows all point to the code of the row ensured
        ' above.
        sql = "update conti "
        sql = sql & vbCrLf & " set"
        sql = sql & vbCrLf & " idgruppi = 'Z.99'"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & "  idmastro = 5"
        EseguiSqlComm(sql)
        ' The gruppicoge rows with idmacro 5 are moved to Z.99 in the same way, keeping conti and
        ' gruppicoge agreed on the group for that value.
        sql = "update gruppicoge "
        sql = sql & vbCrLf & " set"
        sql = sql & vbCrLf & " idgruppi = 'Z.99'"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & "  idmacro = 5"
        EseguiSqlComm(sql)

        ' The same check and insert are repeated for IDMacroContiCoge 6, this time with ordine 4
        ' and its own description, followed by the same pair of updates on conti and gruppicoge.
        Dim rs1 As ADODB.Recordset
        rs1 = rrcd1
        sql = "select * from gruppicogericlcee "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " idcodice = 'Z.99'"
        sql = sql & vbCrLf & " and IDMacroContiCoge = 6"
        rs1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' As above, the row is inserted only when the select for Z.99 with IDMacroContiCoge 6
        ' comes back empty.
        If rs1.EOF Then
            rs1.AddNew()
            rs1.Fields("IdCodice").Value = "Z.99"
            rs1.Fields("IdMacro").Value = 6
            rs1.Fields("ordine").Value = 4
            rs1.Fields("IDMacroContiCoge").Value = 6
            rs1.Fields("conto").Value = "Conti d'ordine - Chiusura e apertura "
            rs1.Update()
        End If
        rs1.Close()
        rs1 = Nothing
        ' Every conti row with idmastro 6 is pointed at Z.99, whatever its earlier idgruppi.
        sql = "update conti "
        sql = sql & vbCrLf & " set"
        sql = sql & vbCrLf & " idgruppi = 'Z.99'"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & "  idmastro = 6"
        EseguiSqlComm(sql)
        ' gruppicoge rows with idmacro 6 follow the conti rows onto Z.99.
        sql = "update gruppicoge "
        sql = sql & vbCrLf & " set"
        sql = sql & vbCrLf & " idgruppi = 'Z.99'"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & "  idmacro = 6"
        EseguiSqlComm(sql)
        ' IdGroup is added as a nullable nvarchar of up to 20 characters, so existing rows start
        ' with NULL until the copy below; the longest value written here, B.III.2.a.II, is 12
        ' characters long.
        sql = " ALTER TABLE GRUPPICOGERICLCEE ADD"
        sql = sql & vbCrLf & " IdGroup nvarchar(20) NULL"

        EseguiSqlComm(sql)
        ' This update has no WHERE clause, so every row, of every IDMacroContiCoge, gets IdGroup
        ' equal to its own idcodice; any row not matched by an override below keeps that copy. For
        ' example a row with idcodice B.IV and IDMacroContiCoge 3 ends with IdGroup B.IV.
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup =idcodice")
        ' Where the target equals the key, as here with A.I, the row keeps the value the copy has
        ' just written; only the entries whose target differs from the key change anything, such
        ' as C. becoming D. further down.
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='A.I' where IDMacroContiCoge=3  and idcodice ='A.I'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='A.II' where IDMacroContiCoge=3  and idcodice ='A.II'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='B.' where IDMacroContiCoge=3  and idcodice ='B.'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='B.I' where IDMacroContiCoge=3  and idcodice ='B.I'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='B.II' where IDMacroContiCoge=3  and idcodice ='B.II'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='B.III' where IDMacroContiCoge=3  and idcodice ='B.III'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='B.III.1' where IDMacroContiCoge=3  and idcodice ='B.III.1'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='B.III.1.a' where IDMacroContiCoge=3  and idcodice ='B.III.1.a'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='B.III.1.b' where IDMacroContiCoge=3  and idcodice ='B.III.1.b'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='B.III.1.c' where IDMacroContiCoge=3  and idcodice ='B.III.1.c'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='B.III.2' where IDMacroContiCoge=3  and idcodice ='B.III.2'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='B.III.2.a' where IDMacroContiCoge=3  and idcodice ='B.III.2.a'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='B.III.2.a.I' where IDMacroContiCoge=3  and idcodice ='B.III.2.a.I'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='B.III.2.a.II' where IDMacroContiCoge=3  and idcodice ='B.III.2.a.II'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='B.III.2.b' where IDMacroContiCoge=3  and idcodice ='B.III.2.b'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='B.III.2.b.I' where IDMacroContiCoge=3  and idcodice ='B.III.2.b.I'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='B.III.2.b.II' where IDMacroContiCoge=3  and idcodice ='B.III.2.b.II'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='B.III.2.c' where IDMacroContiCoge=3  and idcodice ='B.III.2.c'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='B.III.2.c.I' where IDMacroContiCoge=3  and idcodice ='B.III.2.c.I'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='B.III.2.c.II' where IDMacroContiCoge=3  and idcodice ='B.III.2.c.II'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='B.III.2.d' where IDMacroContiCoge=3  and idcodice ='B.III.2.d'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='B.III.2.d.I' where IDMacroContiCoge=3  and idcodice ='B.III.2.d.I'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='B.III.2.d.II' where IDMacroContiCoge=3  and idcodice ='B.III.2.d.II'")

        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='B.III.3' where IDMacroContiCoge=3  and idcodice ='B.III.3'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='B.III.4' where IDMacroContiCoge=3  and idcodice ='B.III.4'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='B.IV' where IDMacroContiCoge=3  and idcodice ='B.IV'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='C.I' where IDMacroContiCoge=3  and idcodice =''")
        ' For IDMacroContiCoge 3 the code CT is mapped to C.I, while the IDMacroContiCoge 2 block
        ' below leaves CT as CT.
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='C.I' where IDMacroContiCoge=3  and idcodice ='CT'")
        ' From here the IDMacroContiCoge 3 codes starting with C are moved into D groups. For
        ' example the row with idcodice C.I.3 first gets IdGroup C.I.3 from the copy and is then
        ' overwritten with D.I.II by the statements just below.
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.' where IDMacroContiCoge=3  and idcodice ='C.'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.I' where IDMacroContiCoge=3  and idcodice ='C.I'")
        ' Five different codes, C.I.1 to C.I.5, all land on D.I.II, so IdGroup is not unique
        ' within IDMacroContiCoge 3 and any code reading it must expect several rows per group.
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.I.II' where IDMacroContiCoge=3  and idcodice ='C.I.1'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.I.II' where IDMacroContiCoge=3  and idcodice ='C.I.2'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.I.II' where IDMacroContiCoge=3  and idcodice ='C.I.3'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.I.II' where IDMacroContiCoge=3  and idcodice ='C.I.4'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.I.II' where IDMacroContiCoge=3  and idcodice ='C.I.5'")
        ' C.II.5.I and C.II.5.II map to D.XIII.I and D.XIII.II here; the same pair is mapped again
        ' later for IDMacroContiCoge 0, while C.II.5 itself gets D.XIII further down.
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.XIII.I' where IDMacroContiCoge=3  and idcodice ='C.II.5.I'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.XIII.II' where IDMacroContiCoge=3  and idcodice ='C.II.5.II'")
        ' C.IV maps to D.III, and every C.IV sub-code listed, including C.IV.3.1 and C.IV.3.2
        ' further down, collapses onto D.III.I.
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.III' where IDMacroContiCoge=3  and idcodice ='C.IV'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.III.I' where IDMacroContiCoge=3  and idcodice ='C.IV.1.1'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.III.I' where IDMacroContiCoge=3  and idcodice ='C.IV.1.2'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.III.I' where IDMacroContiCoge=3  and idcodice ='C.IV.2.1'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.III.I' where IDMacroContiCoge=3  and idcodice ='C.IV.2.2'")
        'conto economico
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='A.I' where IDMacroContiCoge=2  and idcodice ='A.I'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='A.II' where IDMacroContiCoge=2  and idcodice ='A.II'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='A.III' where IDMacroContiCoge=2  and idcodice ='A.III'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='A.IV' where IDMacroContiCoge=2  and idcodice ='A.IV'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='A.IX' where IDMacroContiCoge=2  and idcodice ='A.IX'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='A.V' where IDMacroContiCoge=2  and idcodice ='A.V'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='A.VI' where IDMacroContiCoge=2  and idcodice ='A.VI'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='A.VII' where IDMacroContiCoge=2  and idcodice ='A.VII'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='A.VII.1' where IDMacroContiCoge=2  and idcodice ='A.VII.1'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='A.VII.2' where IDMacroContiCoge=2  and idcodice ='A.VII.2'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='A.VII.3' where IDMacroContiCoge=2  and idcodice ='A.VII.3'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='A.VIII' where IDMacroContiCoge=2  and idcodice ='A.VIII'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='B.' where IDMacroContiCoge=2  and idcodice ='B.'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='B.I' where IDMacroContiCoge=2  and idcodice ='B.I'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='B.II' where IDMacroContiCoge=2  and idcodice ='B.II'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='B.III' where IDMacroContiCoge=2  and idcodice ='B.III'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='B.IV' where IDMacroContiCoge=2  and idcodice ='B.IV'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='C.I' where IDMacroContiCoge=2  and idcodice ='C.I'")
        ' CT keeps its own code here, unlike the IDMacroContiCoge 3 row with the same idcodice,
        ' which was mapped to C.I.
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='CT' where IDMacroContiCoge=2  and idcodice ='CT'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.' where IDMacroContiCoge=2  and idcodice ='D.'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.I' where IDMacroContiCoge=2  and idcodice ='D.I'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.I.I' where IDMacroContiCoge=2  and idcodice ='D.I.I'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.I.II' where IDMacroContiCoge=2  and idcodice ='D.I.II'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.II' where IDMacroContiCoge=2  and idcodice ='D.II'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.II.I' where IDMacroContiCoge=2  and idcodice ='D.II.I'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.II.II' where IDMacroContiCoge=2  and idcodice ='D.II.II'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.III' where IDMacroContiCoge=2  and idcodice ='D.III'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.III.I' where IDMacroContiCoge=2  and idcodice ='D.III.I'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.III.II' where IDMacroContiCoge=2  and idcodice ='D.III.II'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.IV' where IDMacroContiCoge=2  and idcodice ='D.IV'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.IV.I' where IDMacroContiCoge=2  and idcodice ='D.IV.I'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.IV.II' where IDMacroContiCoge=2  and idcodice ='D.IV.II'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.IX' where IDMacroContiCoge=2  and idcodice ='D.IX'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.IX.I' where IDMacroContiCoge=2  and idcodice ='D.IX.I'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.IX.II' where IDMacroContiCoge=2  and idcodice ='D.IX.II'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.V' where IDMacroContiCoge=2  and idcodice ='D.V'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.V.I' where IDMacroContiCoge=2  and idcodice ='D.V.I'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.V.II' where IDMacroContiCoge=2  and idcodice ='D.V.II'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.VI' where IDMacroContiCoge=2  and idcodice ='D.VI'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.VI.I' where IDMacroContiCoge=2  and idcodice ='D.VI.I'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.VI.II' where IDMacroContiCoge=2  and idcodice ='D.VI.II'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.VII' where IDMacroContiCoge=2  and idcodice ='D.VII'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.VII.I' where IDMacroContiCoge=2  and idcodice ='D.VII.I'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.VII.II' where IDMacroContiCoge=2  and idcodice ='D.VII.II'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.VIII' where IDMacroContiCoge=2  and idcodice ='D.VIII'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.VIII.I' where IDMacroContiCoge=2  and idcodice ='D.VIII.I'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.VIII.II' where IDMacroContiCoge=2  and idcodice ='D.VIII.II'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.X' where IDMacroContiCoge=2  and idcodice ='D.X'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.X.I' where IDMacroContiCoge=2  and idcodice ='D.X.I'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.X.II' where IDMacroContiCoge=2  and idcodice ='D.X.II'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.XI' where IDMacroContiCoge=2  and idcodice ='D.XI'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.XI.I' where IDMacroContiCoge=2  and idcodice ='D.XI.I'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.XI.II' where IDMacroContiCoge=2  and idcodice ='D.XI.II'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.XII' where IDMacroContiCoge=2  and idcodice ='D.XII'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.XII.I' where IDMacroContiCoge=2  and idcodice ='D.XII.I'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.XII.II' where IDMacroContiCoge=2  and idcodice ='D.XII.II'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.XIII' where IDMacroContiCoge=2  and idcodice ='D.XIII'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.XIII.I' where IDMacroContiCoge=2  and idcodice ='D.XIII.I'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.XIII.II' where IDMacroContiCoge=2  and idcodice ='D.XIII.II'")
        'fine conto economico

        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='F' where IDMacroContiCoge=1  and idcodice ='A.'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='F.1' where IDMacroContiCoge=1  and idcodice ='A.1'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='F.1.01' where IDMacroContiCoge=1  and idcodice ='A.1.1'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='F.1.02' where IDMacroContiCoge=1  and idcodice ='A.1.2'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='F.1.03' where IDMacroContiCoge=1  and idcodice ='A.1.3'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='F.1.04' where IDMacroContiCoge=1  and idcodice ='A.1.4'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='F.1.05' where IDMacroContiCoge=1  and idcodice ='A.2'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='F.1.06' where IDMacroContiCoge=1  and idcodice ='A.3'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='F.1.07' where IDMacroContiCoge=1  and idcodice ='A.4'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='F.1.08' where IDMacroContiCoge=1  and idcodice ='A.5'")
        'FINE STATO PATRIMONIALE ATTIVO

        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.III.I' where IDMacroContiCoge=3  and idcodice ='C.IV.3.1'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.III.I' where IDMacroContiCoge=3  and idcodice ='C.IV.3.2'")

        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.IX' where IDMacroContiCoge=3  and idcodice ='C.II.3'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.IX.I' where IDMacroContiCoge=3  and idcodice ='C.II.3.I'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.IX.II' where IDMacroContiCoge=3  and idcodice ='C.II.3.II'")

        ' Both C.II and C.II.1 map to D.VI, while the two C.II.1 sub-codes keep their own level as
        ' D.VI.I and D.VI.II.
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.VI' where IDMacroContiCoge=3  and idcodice ='C.II'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.VI' where IDMacroContiCoge=3  and idcodice ='C.II.1'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.VI.I' where IDMacroContiCoge=3  and idcodice ='C.II.1.I'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.VI.II' where IDMacroContiCoge=3  and idcodice ='C.II.1.II'")

        ' C.III maps to D.VII and the five codes C.III.1 to C.III.5 all collapse onto D.VII.II, so
        ' no IdGroup value of D.VII.I is produced for IDMacroContiCoge 3 by this block.
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.VII' where IDMacroContiCoge=3  and idcodice ='C.III'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.VII.II' where IDMacroContiCoge=3  and idcodice ='C.III.1'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.VII.II' where IDMacroContiCoge=3  and idcodice ='C.III.2'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.VII.II' where IDMacroContiCoge=3  and idcodice ='C.III.3'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.VII.II' where IDMacroContiCoge=3  and idcodice ='C.III.4'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.VII.II' where IDMacroContiCoge=3  and idcodice ='C.III.5'")

        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.VIII' where IDMacroContiCoge=3  and idcodice ='C.II.2'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.VIII.I' where IDMacroContiCoge=3  and idcodice ='C.II.2.I'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.VIII.II' where IDMacroContiCoge=3  and idcodice ='C.II.2.II'")

        ' The C.II.4 family goes to D.X in the same way.
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.X' where IDMacroContiCoge=3  and idcodice ='C.II.4'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.X.I' where IDMacroContiCoge=3  and idcodice ='C.II.4.I'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.X.II' where IDMacroContiCoge=3  and idcodice ='C.II.4.II'")


        ' C.II.5 maps to D.XIII, and the next two statements apply the C.II.5.I and C.II.5.II
        ' mapping to rows with IDMacroContiCoge 0, which the earlier statements for
        ' IDMacroContiCoge 3 did not reach.
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.XIII' where IDMacroContiCoge=3  and idcodice ='C.II.5'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.XIII.I' where IDMacroContiCoge=0  and idcodice ='C.II.5.I'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='D.XIII.II' where IDMacroContiCoge=0  and idcodice ='C.II.5.II'")
        ' For IDMacroContiCoge 4, B. becomes F and B.01 becomes F.1. The codes from B.06 on,
        ' sub-letters included, are numbered F.1.01 to F.1.18 in the order listed. For example
        ' B.09.c ends as F.1.07, and a row whose code is not listed, such as B.02, keeps the copy
        ' of its own idcodice.
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='F' where IDMacroContiCoge=4  and idcodice ='B.'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='F.1' where IDMacroContiCoge=4  and idcodice ='B.01'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='F.1.01' where IDMacroContiCoge=4  and idcodice ='B.06'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='F.1.02' where IDMacroContiCoge=4  and idcodice ='B.07'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='F.1.03' where IDMacroContiCoge=4  and idcodice ='B.08'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='F.1.04' where IDMacroContiCoge=4  and idcodice ='B.09'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='F.1.05' where IDMacroContiCoge=4  and idcodice ='B.09.a'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='F.1.06' where IDMacroContiCoge=4  and idcodice ='B.09.b'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='F.1.07' where IDMacroContiCoge=4  and idcodice ='B.09.c'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='F.1.08' where IDMacroContiCoge=4  and idcodice ='B.09.d'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='F.1.09' where IDMacroContiCoge=4  and idcodice ='B.09.e'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='F.1.10' where IDMacroContiCoge=4  and idcodice ='B.10'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='F.1.11' where IDMacroContiCoge=4  and idcodice ='B.10.a'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='F.1.12' where IDMacroContiCoge=4  and idcodice ='B.10.b'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='F.1.13' where IDMacroContiCoge=4  and idcodice ='B.10.c'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='F.1.14' where IDMacroContiCoge=4  and idcodice ='B.10.d'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='F.1.15' where IDMacroContiCoge=4  and idcodice ='B.11'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='F.1.16' where IDMacroContiCoge=4  and idcodice ='B.12'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='F.1.17' where IDMacroContiCoge=4  and idcodice ='B.13'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='F.1.18' where IDMacroContiCoge=4  and idcodice ='B.14'")
        ' The C.15, C.16 and C.17 codes of IDMacroContiCoge 4 go to G. C.15 itself becomes G, and
        ' the sub-codes are numbered G.01 to G.20 in the order listed, so C.16.d.II ends as G.13.
        ' C.16 on its own is not listed and keeps its copied code.
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='G' where IDMacroContiCoge=4  and idcodice ='C.15'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='G.01' where IDMacroContiCoge=4  and idcodice ='C.15.a'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='G.02' where IDMacroContiCoge=4  and idcodice ='C.15.b'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='G.03' where IDMacroContiCoge=4  and idcodice ='C.15.c'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='G.04' where IDMacroContiCoge=4  and idcodice ='C.16.a'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='G.05' where IDMacroContiCoge=4  and idcodice ='C.16.a.I'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='G.06' where IDMacroContiCoge=4  and idcodice ='C.16.a.II'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='G.07' where IDMacroContiCoge=4  and idcodice ='C.16.a.III'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='G.08' where IDMacroContiCoge=4  and idcodice ='C.16.a.IIII'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='G.09' where IDMacroContiCoge=4  and idcodice ='C.16.b'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='G.10' where IDMacroContiCoge=4  and idcodice ='C.16.c'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='G.11' where IDMacroContiCoge=4  and idcodice ='C.16.d'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='G.12' where IDMacroContiCoge=4  and idcodice ='C.16.d.I'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='G.13' where IDMacroContiCoge=4  and idcodice ='C.16.d.II'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='G.14' where IDMacroContiCoge=4  and idcodice ='C.16.d.III'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='G.15' where IDMacroContiCoge=4  and idcodice ='C.16.d.IIII'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='G.16' where IDMacroContiCoge=4  and idcodice ='C.17'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='G.17' where IDMacroContiCoge=4  and idcodice ='C.17.a'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='G.18' where IDMacroContiCoge=4  and idcodice ='C.17.b'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='G.19' where IDMacroContiCoge=4  and idcodice ='C.17.c'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='G.20' where IDMacroContiCoge=4  and idcodice ='C.17.d'")
        ' The D.18 and D.19 codes become H with H.1 to H.7, and E.20 becomes I. The E.21 codes and
        ' E.G become J, J.1, J.2 and J.3. The single-letter codes E.H, E.I, E.K and E.Z become K,
        ' L, M and N.
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='H' where IDMacroContiCoge=4  and idcodice ='D.18'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='H.1' where IDMacroContiCoge=4  and idcodice ='D.18.a'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='H.2' where IDMacroContiCoge=4  and idcodice ='D.18.b'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='H.3' where IDMacroContiCoge=4  and idcodice ='D.18.c'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='H.4' where IDMacroContiCoge=4  and idcodice ='D.19'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='H.5' where IDMacroContiCoge=4  and idcodice ='D.19.a'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='H.6' where IDMacroContiCoge=4  and idcodice ='D.19.b'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='H.7' where IDMacroContiCoge=4  and idcodice ='D.19.c'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='I' where IDMacroContiCoge=4  and idcodice ='E.20'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='I.1' where IDMacroContiCoge=4  and idcodice ='E.20.a'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='I.2' where IDMacroContiCoge=4  and idcodice ='E.20.b'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='J' where IDMacroContiCoge=4  and idcodice ='E.21'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='J.1' where IDMacroContiCoge=4  and idcodice ='E.21.a'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='J.2' where IDMacroContiCoge=4  and idcodice ='E.21.b'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='J.3' where IDMacroContiCoge=4  and idcodice ='E.G'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='K' where IDMacroContiCoge=4  and idcodice ='E.H'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='L' where IDMacroContiCoge=4  and idcodice ='E.I'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='M' where IDMacroContiCoge=4  and idcodice ='E.K'")
        EseguiSqlComm("UPDATE GRUPPICOGERICLCEE SET IdGroup ='N' where IDMacroContiCoge=4  and idcodice ='E.Z'")

    End Sub

    ''' <summary>
    ''' Rewrites the classification codes held in gruppicogericlcee.IdCodice, gruppicoge.IdGruppi
    ''' and conti.IdGruppi for the values 2 and 3. It runs three passes, in this order, each over
    ''' the three tables: numbers become Roman numerals, D becomes E in the rows of value 3, and the
    ''' bare C. becomes C.I in the rows of value 2. Because the later passes select rows by the
    ''' result of the earlier ones, the order of the blocks is part of the result.
    ''' </summary>
    Public Sub AggiornaCee()
        ' With errors resumed, a failure on one row, in the Replace chain or in Update, skips only
        ' that statement, and the loop carries on with the remaining rows.
        On Error Resume Next
        Dim rs As ADODB.Recordset
        rs = rrcd1
        ' Only rows with IDMacroContiCoge 2 or 3 are rewritten; codes of other values, for example
        ' the two-digit B.09 codes of value 4, are left as they are.
        sql = "select * from gruppicogericlcee where (GruppiCogeRiclCee.IDMacroContiCoge = 2 OR GruppiCogeRiclCee.IDMacroContiCoge = 3) "
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            ' The cursor is moved to the last row before RecordCount is read so the count covers
            ' the whole result, and is then returned to the first row for the loop.
            rs.MoveLast()
            ' passi_attuale is reset for each recordset, so every pass fills the progress bar from
            ' zero.
            passi_attuale = 0
            On Error Resume Next
            Passi = rs.RecordCount
            ' Passi becomes the bar's Maximum divided by the row count, the amount each row adds.
            ' With a Maximum of 100 and 4 rows, each row adds 25 and the bar reaches 100 on the
            ' last row. The Not EOF test above means the count is never zero here.
            Passi = Avvio.ProgressBar1.Maximum / Passi
            rs.MoveFirst()
            Do Until rs.EOF

                ' The B.n patterns run before the two-digit ones and replace every occurrence in
                ' the string, matching case exactly, so B.3.1 becomes B.III.1 and B.2.a becomes
                ' B.II.a.
                rs.Fields("IdCodice").Value = Replace(rs.Fields("IdCodice").Value, "B.1", "B.I")
                rs.Fields("IdCodice").Value = Replace(rs.Fields("IdCodice").Value, "B.2", "B.II")
                rs.Fields("IdCodice").Value = Replace(rs.Fields("IdCodice").Value, "B.3", "B.III")
                rs.Fields("IdCodice").Value = Replace(rs.Fields("IdCodice").Value, "B.4", "B.IV")
                rs.Fields("IdCodice").Value = Replace(rs.Fields("IdCodice").Value, "B.5", "B.V")

                ' The zero-padded pairs 01 to 13 are then turned into Roman numerals one pattern
                ' at a time. For example D.05.01 first becomes D.05.I, through the 01 rule, and
                ' then D.V.I, through the 05 rule.
                rs.Fields("IdCodice").Value = Replace(rs.Fields("IdCodice").Value, "01", "I")
                rs.Fields("IdCodice").Value = Replace(rs.Fields("IdCodice").Value, "02", "II")
                rs.Fields("IdCodice").Value = Replace(rs.Fields("IdCodice").Value, "03", "III")
                rs.Fields("IdCodice").Value = Replace(rs.Fields("IdCodice").Value, "04", "IV")
                rs.Fields("IdCodice").Value = Replace(rs.Fields("IdCodice").Value, "05", "V")
                rs.Fields("IdCodice").Value = Replace(rs.Fields("IdCodice").Value, "06", "VI")
                rs.Fields("IdCodice").Value = Replace(rs.Fields("IdCodice").Value, "07", "VII")
                rs.Fields("IdCodice").Value = Replace(rs.Fields("IdCodice").Value, "08", "VIII")
                rs.Fields("IdCodice").Value = Replace(rs.Fields("IdCodice").Value, "09", "IX")
                rs.Fields("IdCodice").Value = Replace(rs.Fields("IdCodice").Value, "10", "X")
                rs.Fields("IdCodice").Value = Replace(rs.Fields("IdCodice").Value, "11", "XI")
                rs.Fields("IdCodice").Value = Replace(rs.Fields("IdCodice").Value, "12", "XII")
                rs.Fields("IdCodice").Value = Replace(rs.Fields("IdCodice").Value, "13", "XIII")
                ' Update writes the rewritten code back to the row under the pessimistic lock
                ' taken by the keyset cursor before the loop moves on.
                rs.Update()

                passi_attuale = passi_attuale + Passi
                ' Setting ProgressBar.Value above Maximum raises an error, so a total that
                ' overshoots through rounding is wrapped back to zero before it is assigned.
                If passi_attuale > Avvio.ProgressBar1.Maximum Then passi_attuale = 0
                Avvio.ProgressBar1.Value = passi_attuale


                rs.MoveNext()
            Loop
        End If
        rs.Close()
        rs = Nothing


        Dim rs1 As ADODB.Recordset
        rs1 = rrcd1
        ' The same replacement chain is applied to gruppicoge.IdGruppi for IDMacro 2 or 3, so a
        ' group code equal to a gruppicogericlcee code before this routine is still equal after
        ' it.
        sql = "select * from gruppicoge where (IDMacro= 2 OR IDMacro = 3) "
        rs1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs1.EOF Then
            rs1.MoveLast()
            passi_attuale = 0
            On Error Resume Next
            Passi = rs1.RecordCount
            Passi = Avvio.ProgressBar1.Maximum / Passi
            rs1.MoveFirst()
            Do Until rs1.EOF
                ' These replacements match the IdCodice chain above one for one and in the same
                ' order, which is what keeps the three tables consistent; a rule changed in one
                ' chain has to be changed in all three.
                rs1.Fields("IdGruppi").Value = Replace(rs1.Fields("IdGruppi").Value, "B.1", "B.I")
                rs1.Fields("IdGruppi").Value = Replace(rs1.Fields("IdGruppi").Value, "B.2", "B.II")
                rs1.Fields("IdGruppi").Value = Replace(rs1.Fields("IdGruppi").Value, "B.3", "B.III")
                rs1.Fields("IdGruppi").Value = Replace(rs1.Fields("IdGruppi").Value, "B.4", "B.IV")
                rs1.Fields("IdGruppi").Value = Replace(rs1.Fields("IdGruppi").Value, "B.5", "B.V")
                rs1.Fields("IdGruppi").Value = Replace(rs1.Fields("IdGruppi").Value, "01", "I")
                rs1.Fields("IdGruppi").Value = Replace(rs1.Fields("IdGruppi").Value, "02", "II")
                rs1.Fields("IdGruppi").Value = Replace(rs1.Fields("IdGruppi").Value, "03", "III")
                rs1.Fields("IdGruppi").Value = Replace(rs1.Fields("IdGruppi").Value, "04", "IV")
                rs1.Fields("IdGruppi").Value = Replace(rs1.Fields("IdGruppi").Value, "05", "V")
                rs1.Fields("IdGruppi").Value = Replace(rs1.Fields("IdGruppi").Value, "06", "VI")
                rs1.Fields("IdGruppi").Value = Replace(rs1.Fields("IdGruppi").Value, "07", "VII")
                rs1.Fields("IdGruppi").Value = Replace(rs1.Fields("IdGruppi").Value, "08", "VIII")
                rs1.Fields("IdGruppi").Value = Replace(rs1.Fields("IdGruppi").Value, "09", "IX")
                rs1.Fields("IdGruppi").Value = Replace(rs1.Fields("IdGruppi").Value, "10", "X")
                rs1.Fields("IdGruppi").Value = Replace(rs1.Fields("IdGruppi").Value, "11", "XI")
                rs1.Fields("IdGruppi").Value = Replace(rs1.Fields("IdGruppi").Value, "12", "XII")
                rs1.Fields("IdGruppi").Value = Replace(rs1.Fields("IdGruppi").Value, "13", "XIII")
                rs1.Update()
                passi_attuale = passi_attuale + Passi
                If passi_attuale > Avvio.ProgressBar1.Maximum Then passi_attuale = 0
                Avvio.ProgressBar1.Value = passi_attuale
                rs1.MoveNext()
            Loop
        End If
        rs1.Close()
        rs1 = Nothing
        Dim rs2 As ADODB.Recordset
        rs2 = rrcd1
        ' conti.IdGruppi gets the same chain for IDMastro 2 or 3, completing the first pass over
        ' the three tables.
        sql = "select * from conti where (IDMastro= 2 OR IDMastro = 3) "
        rs2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs2.EOF Then
            rs2.MoveLast()
            passi_attuale = 0
            On Error Resume Next
            Passi = rs2.RecordCount
            Passi = Avvio.ProgressBar1.Maximum / Passi
            rs2.MoveFirst()
            Do Until rs2.EOF

                ' Identical to the chains above, in the same order, so conti rows keep pointing to
                ' the rewritten group codes.
                rs2.Fields("IdGruppi").Value = Replace(rs2.Fields("IdGruppi").Value, "B.1", "B.I")
                rs2.Fields("IdGruppi").Value = Replace(rs2.Fields("IdGruppi").Value, "B.2", "B.II")
                rs2.Fields("IdGruppi").Value = Replace(rs2.Fields("IdGruppi").Value, "B.3", "B.III")
                rs2.Fields("IdGruppi").Value = Replace(rs2.Fields("IdGruppi").Value, "B.4", "B.IV")
                rs2.Fields("IdGruppi").Value = Replace(rs2.Fields("IdGruppi").Value, "B.5", "B.V")
                rs2.Fields("IdGruppi").Value = Replace(rs2.Fields("IdGruppi").Value, "01", "I")
                rs2.Fields("IdGruppi").Value = Replace(rs2.Fields("IdGruppi").Value, "02", "II")
                rs2.Fields("IdGruppi").Value = Replace(rs2.Fields("IdGruppi").Value, "03", "III")
                rs2.Fields("IdGruppi").Value = Replace(rs2.Fields("IdGruppi").Value, "04", "IV")
                rs2.Fields("IdGruppi").Value = Replace(rs2.Fields("IdGruppi").Value, "05", "V")
                rs2.Fields("IdGruppi").Value = Replace(rs2.Fields("IdGruppi").Value, "06", "VI")
                rs2.Fields("IdGruppi").Value = Replace(rs2.Fields("IdGruppi").Value, "07", "VII")
                rs2.Fields("IdGruppi").Value = Replace(rs2.Fields("IdGruppi").Value, "08", "VIII")
                rs2.Fields("IdGruppi").Value = Replace(rs2.Fields("IdGruppi").Value, "09", "IX")
                rs2.Fields("IdGruppi").Value = Replace(rs2.Fields("IdGruppi").Value, "10", "X")
                rs2.Fields("IdGruppi").Value = Replace(rs2.Fields("IdGruppi").Value, "11", "XI")
                rs2.Fields("IdGruppi").Value = Replace(rs2.Fields("IdGruppi").Value, "12", "XII")
                rs2.Fields("IdGruppi").Value = Replace(rs2.Fields("IdGruppi").Value, "13", "XIII")
                rs2.Update()

                passi_attuale = passi_attuale + Passi
                If passi_attuale > Avvio.ProgressBar1.Maximum Then passi_attuale = 0
                Avvio.ProgressBar1.Value = passi_attuale
                rs2.MoveNext()
            Loop
        End If
        rs2.Close()
        rs2 = Nothing
        Dim rsR As ADODB.Recordset
        rsR = rrcd1
        ' The second pass selects IDMacroContiCoge 3 codes starting with D; since it runs after
        ' the Roman step, a row that held D.05.01 now reads D.V.I and is caught here.
        sql = "select * from gruppicogericlcee where (GruppiCogeRiclCee.IDMacroContiCoge = 3)  and idcodice like 'D%' "
        rsR.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rsR.EOF Then
            rsR.MoveLast()
            passi_attuale = 0
            On Error Resume Next
            Passi = rsR.RecordCount
            Passi = Avvio.ProgressBar1.Maximum / Passi
            rsR.MoveFirst()
            Do Until rsR.EOF
                ' Replace changes every uppercase D in the code, not only the first character,
                ' while a lowercase d is left alone because the comparison is binary; D.V.I
                ' becomes E.V.I.
                rsR.Fields("IdCodice").Value = Replace(rsR.Fields("IdCodice").Value, "D", "E")
                rsR.Update()
                passi_attuale = passi_attuale + Passi
                If passi_attuale > Avvio.ProgressBar1.Maximum Then passi_attuale = 0
                Avvio.ProgressBar1.Value = passi_attuale
                rsR.MoveNext()
            Loop
        End If
        rsR.Close()
        rsR = Nothing

        Dim rsR1 As ADODB.Recordset
        rsR1 = rrcd1
        ' The same D to E move is applied to gruppicoge rows of IDMacro 3, keeping group codes
        ' aligned with the rows just renamed.
        sql = "select * from gruppicoge where (IDMacro = 3)  and idgruppi like 'D%' "
        rsR1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rsR1.EOF Then
            rsR1.MoveLast()
            passi_attuale = 0
            On Error Resume Next
            Passi = rsR1.RecordCount
            Passi = Avvio.ProgressBar1.Maximum / Passi
            rsR1.MoveFirst()
            Do Until rsR1.EOF
                ' Every uppercase D in IdGruppi becomes E, exactly as for IdCodice above.
                rsR1.Fields("IdGruppi").Value = Replace(rsR1.Fields("IdGruppi").Value, "D", "E")
                rsR1.Update()

                passi_attuale = passi_attuale + Passi
                If passi_attuale > Avvio.ProgressBar1.Maximum Then passi_attuale = 0
                Avvio.ProgressBar1.Value = passi_attuale
                rsR1.MoveNext()
            Loop
        End If
        rsR1.Close()
        rsR1 = Nothing

        Dim rsR2 As ADODB.Recordset
        rsR2 = rrcd1
        ' conti rows of IDMastro 3 whose group starts with D follow the same rename, so they match
        ' the renamed gruppicoge codes.
        sql = "select * from conti where (IDMastro = 3) and idgruppi like 'D%' "
        rsR2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rsR2.EOF Then
            rsR2.MoveLast()
            passi_attuale = 0
            On Error Resume Next
            Passi = rsR2.RecordCount
            Passi = Avvio.ProgressBar1.Maximum / Passi
            rsR2.MoveFirst()
            Do Until rsR2.EOF
                ' Same whole-string D to E replacement as in the two blocks above.
                rsR2.Fields("IdGruppi").Value = Replace(rsR2.Fields("IdGruppi").Value, "D", "E")
                rsR2.Update()
                passi_attuale = passi_attuale + Passi
                If passi_attuale > Avvio.ProgressBar1.Maximum Then passi_attuale = 0
                Avvio.ProgressBar1.Value = passi_attuale
                rsR2.MoveNext()
            Loop
        End If
        rsR2.Close()
        rsR2 = Nothing

        Dim rsRc As ADODB.Recordset
        rsRc = rrcd1
        ' LIKE with no wildcard matches only the value C. itself, so this pass touches only the
        ' bare C. code of IDMacroContiCoge 2 and leaves C.I or C.II untouched.
        sql = "select * from gruppicogericlcee where (GruppiCogeRiclCee.IDMacroContiCoge = 2)  and idcodice like 'C.' "
        rsRc.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rsRc.EOF Then
            rsRc.MoveLast()
            passi_attuale = 0
            On Error Resume Next
            Passi = rsRc.RecordCount
            Passi = Avvio.ProgressBar1.Maximum / Passi
            rsRc.MoveFirst()
            Do Until rsRc.EOF
                ' Replacing C. with C.I on the exact value C. gives C.I; on a second run no row
                ' still reads C., so nothing is rewritten twice.
                rsRc.Fields("IdCodice").Value = Replace(rsRc.Fields("IdCodice").Value, "C.", "C.I")
                rsRc.Update()
                passi_attuale = passi_attuale + Passi
                If passi_attuale > Avvio.ProgressBar1.Maximum Then passi_attuale = 0
                Avvio.ProgressBar1.Value = passi_attuale
                rsRc.MoveNext()
            Loop
        End If
        rsRc.Close()
        rsRc = Nothing

        Dim rsR1c As ADODB.Recordset
        rsR1c = rrcd1
        ' The same exact-match rename of C. to C.I is applied to gruppicoge rows with IDMacro 2.
        sql = "select * from gruppicoge where (IDMacro = 2)  and idgruppi like 'C.' "
        rsR1c.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rsR1c.EOF Then
            rsR1c.MoveLast()
            passi_attuale = 0
            On Error Resume Next
            Passi = rsR1c.RecordCount
            Passi = Avvio.ProgressBar1.Maximum / Passi
            rsR1c.MoveFirst()
            Do Until rsR1c.EOF
                rsR1c.Fields("IdGruppi").Value = Replace(rsR1c.Fields("IdGruppi").Value, "C.", "C.I")
                rsR1c.Update()
                passi_attuale = passi_attuale + Passi
                If passi_attuale > Avvio.ProgressBar1.Maximum Then passi_attuale = 0
                Avvio.ProgressBar1.Value = passi_attuale
                rsR1c.MoveNext()
            Loop
        End If
        rsR1c.Close()
        rsR1c = Nothing

        Dim rsR2c As ADODB.Recordset
        rsR2c = rrcd1
        ' conti rows with IDMastro 2 and group C. are moved to C.I, the last of the three tables
        ' for this pass.
        sql = "select * from conti where (IDMastro = 2) and idgruppi like 'C.' "
        rsR2c.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rsR2c.EOF Then
            rsR2c.MoveLast()
            passi_attuale = 0
            On Error Resume Next
            Passi = rsR2c.RecordCount
            Passi = Avvio.ProgressBar1.Maximum / Passi
            rsR2c.MoveFirst()
            Do Until rsR2c.EOF
                rsR2c.Fields("IdGruppi").Value = Replace(rsR2c.Fields("IdGruppi").Value, "C.", "C.I")
                rsR2c.Update()
                passi_attuale = passi_attuale + Passi
                If passi_attuale > Avvio.ProgressBar1.Maximum Then passi_attuale = 0
                Avvio.ProgressBar1.Value = passi_attuale
                rsR2c.MoveNext()
            Loop
        End If
        rsR2c.Close()
        rsR2c = Nothing
    End Sub


    ''' <summary>
    ''' Brings the supplier and customer commitment tables up to their current shape and fills
    ''' defaults in older rows. Each table is first created with its full column list, then each
    ''' column that older copies may lack is added on its own. On a new database the CREATE succeeds
    ''' and each ALTER fails because the column already exists. On an older one the CREATE fails and
    ''' the ALTERs add only the missing columns.
    ''' </summary>
    Public Sub AggiornaImpegnato()
        On Error Resume Next
        ' The second On Error replaces the first, so every error jumps to L0, whose Resume Next
        ' continues with the statement after the one that failed; a failing EseguiSqlComm call is
        ' skipped and the next statement runs.
        On Error GoTo L0
        ' partitadoppia gets a nullable IdImpegnoDettaglio; existing rows start with NULL.
        sql = "alter table partitadoppia add IdImpegnoDettaglio int null"
        EseguiSqlComm(sql)

        ' The counter table has an identity key starting at 1 and rising by 1, an Anno integer and
        ' a Contatore of Decimal(18,0), which holds whole numbers of up to 18 digits.
        sql = "CREATE TABLE [FornitoriImpegniContatore] ("
        sql = sql & vbCrLf & " [IDAutonumber] int NOT NULL identity(1,1),"
        sql = sql & vbCrLf & " [Anno] int NULL,"
        sql = sql & vbCrLf & " [Contatore] Decimal(18,0) NULL"
        sql = sql & vbCrLf & " )"
        EseguiSqlComm(sql)

        ' The head table's IDImpegno is also Decimal(18,0), matching Contatore, while the two
        ' amount columns are decimal(18,2), which is NOT NULL with default 0, so new rows get 0
        ' when no amount is given.
        sql = "CREATE TABLE [FornitoriImpegniProgettiTesta] ("
        sql = sql & vbCrLf & " [IDAutonumber] int NOT NULL identity(1,1),"
        sql = sql & vbCrLf & " [IDContatto] int NULL,"
        sql = sql & vbCrLf & " [IDImpegno] Decimal(18,0) NULL,"
        sql = sql & vbCrLf & " [IdTraIva] int NULL,"
        sql = sql & vbCrLf & " [IdValuta] int NULL,"
        sql = sql & vbCrLf & " [IdPagamento] int NULL,"
        sql = sql & vbCrLf & " [Descrizione] nvarchar(255) NULL,"
        sql = sql & vbCrLf & " [ImportoTotale] decimal(18,2) not NULL default 0,"
        sql = sql & vbCrLf & " [ImportoTotaleValuta] decimal(18,2) not NULL default 0,"
        sql = sql & vbCrLf & " [DataContratto] smalldatetime NULL,"
        sql = sql & vbCrLf & " [IDFisco] int NULL,"
        sql = sql & vbCrLf & " [IDPrevidenza] int NULL,"
        sql = sql & vbCrLf & " [NumeroContratto] nvarchar (30) NULL,"
        sql = sql & vbCrLf & " [NR_Ref] nvarchar (15) NULL"
        sql = sql & vbCrLf & " )"

        EseguiSqlComm(sql)

        ' On a table created just above, this ADD fails because Idpagamento already exists. On an
        ' older table the column is added as NOT NULL with default 1, and SQL Server fills every
        ' existing row with that default.
        sql = "alter TABLE FornitoriImpegniProgettiTesta add"
        sql = sql & vbCrLf & " [Idpagamento] int not NULL default 1"
        EseguiSqlComm(sql)
        ' Same pattern for ImportoTotaleValuta: added with default 0 only where the table predates
        ' the column.
        sql = "alter TABLE FornitoriImpegniProgettiTesta add"
        sql = sql & vbCrLf & " [ImportoTotaleValuta] decimal(18,2) not NULL default 0"
        EseguiSqlComm(sql)

        ' Backfills Idpagamento with 1 wherever it is still NULL, the same value the default
        ' gives; on a fresh table it matches no rows.
        sql = "update FornitoriImpegniProgettiTesta set"
        sql = sql & vbCrLf & " Idpagamento=1 where Idpagamento is null "
        EseguiSqlComm(sql)

        ' IdValuta, NumeroContratto and NR_Ref are added as nullable columns, so older rows simply
        ' get NULL in them.
        sql = "alter TABLE FornitoriImpegniProgettiTesta add"
        sql = sql & vbCrLf & " [IdValuta] int NULL"
        EseguiSqlComm(sql)
        sql = "alter TABLE FornitoriImpegniProgettiTesta add"
        sql = sql & vbCrLf & " [NumeroContratto] nvarchar (30) NULL"
        EseguiSqlComm(sql)
        sql = "alter TABLE FornitoriImpegniProgettiTesta add"
        sql = sql & vbCrLf & " [NR_Ref] nvarchar (15) NULL"
        EseguiSqlComm(sql)
        ' The detail table carries IDImpegno of the same Decimal(18,0) type as the head, plus its
        ' own due date, account, activity, origin, transaction number and site columns.
        sql = "CREATE TABLE [FornitoriImpegniProgetti] ("
        sql = sql & vbCrLf & " [IDAutonumber] int NOT NULL identity(1,1),"
        sql = sql & vbCrLf & " [IDImpegno] Decimal(18,0) NULL,"
        sql = sql & vbCrLf & " [DataScadenza] smalldatetime NULL,"
        sql = sql & vbCrLf & " [Descrizione] nvarchar(255) NULL,"
        sql = sql & vbCrLf & " [IdTraIva] int NULL,"
        sql = sql & vbCrLf & " [IDConto] int NULL,"
        sql = sql & vbCrLf & " [IdValuta] int NULL,"
        sql = sql & vbCrLf & " [IDAttivita] int NULL,"
        sql = sql & vbCrLf & " [IDGeoProvenienza] int NULL,"
        sql = sql & vbCrLf & " [Imponibile] decimal(18,2) not NULL default 0,"
        sql = sql & vbCrLf & " [ImponibileValuta] decimal(18,2) not NULL default 0,"
        sql = sql & vbCrLf & " [Numerotransazione] int NULL,"
        sql = sql & vbCrLf & " [IDSede] int NULL"
        sql = sql & vbCrLf & " )"

        EseguiSqlComm(sql)


        ' The ALTERs after the CREATE add each column of the detail table that an older copy may
        ' lack; each fails harmlessly on a table that already has the column.
        sql = "alter TABLE FornitoriImpegniProgetti add"
        sql = sql & vbCrLf & " [IdValuta] int NULL"
        EseguiSqlComm(sql)
        sql = "alter TABLE FornitoriImpegniProgetti add"
        sql = sql & vbCrLf & " [ImponibileValuta] decimal(18,2) not NULL default 0"
        EseguiSqlComm(sql)

        sql = "alter TABLE FornitoriImpegniProgetti add"
        sql = sql & vbCrLf & " [IdTraIva] int NULL"
        EseguiSqlComm(sql)
        sql = "alter TABLE FornitoriImpegniProgetti add"
        sql = sql & vbCrLf & " [DataScadenza] smalldatetime NULL"
        EseguiSqlComm(sql)
        sql = "alter TABLE FornitoriImpegniProgetti add"
        sql = sql & vbCrLf & " [Numerotransazione] int NULL"
        EseguiSqlComm(sql)
        sql = "alter TABLE FornitoriImpegniProgetti add"
        sql = sql & vbCrLf & " [IDSede] int NULL"
        EseguiSqlComm(sql)

        ' The spent table records, per IDImpegno and IDImpegnoDettaglio, the amounts tied to an
        ' IDTransazione, with taxable amount, foreign-currency taxable amount and Iva, all NOT
        ' NULL and defaulting to 0.
        sql = "CREATE TABLE [FornitoriImpegniSpesi] ("
        sql = sql & vbCrLf & " [IDAutonumber] int NOT NULL identity(1,1),"
        sql = sql & vbCrLf & " [IDImpegno] Decimal(18,0) NULL,"
        sql = sql & vbCrLf & " [IDImpegnoDettaglio] Decimal(18,0) NULL,"
        sql = sql & vbCrLf & " [IDTransazione] int  NULL,"
        sql = sql & vbCrLf & " [Descrizione] nvarchar(255) NULL,"
        sql = sql & vbCrLf & " [DataAcquisto] smalldatetime NULL,"
        sql = sql & vbCrLf & " [IDAttivita] int NULL,"
        sql = sql & vbCrLf & " [IDGeoProvenienza] int NULL,"
        sql = sql & vbCrLf & " [IDConto] int NULL,"
        sql = sql & vbCrLf & " [IDValuta] int NULL,"
        sql = sql & vbCrLf & " [IDFisco] int NULL,"
        sql = sql & vbCrLf & " [IDPrevidenza] int NULL,"
        sql = sql & vbCrLf & " [IdTraIva] int NULL,"
        sql = sql & vbCrLf & " [Imponibile] decimal(18,2) not NULL default 0,"
        sql = sql & vbCrLf & " [ImponibileValuta] decimal(18,2) not NULL default 0,"
        sql = sql & vbCrLf & " [Iva] decimal(18,2) not NULL default 0,"
        sql = sql & vbCrLf & " [NR_Ref] nvarchar (15) NULL"
        sql = sql & vbCrLf & " )"
        EseguiSqlComm(sql)
        ' The ALTERs below add the detail link, the foreign-currency amount, the currency and Iva
        ' to spent tables that predate those columns.
        sql = "alter TABLE FornitoriImpegniSpesi add"
        sql = sql & vbCrLf & " [IDImpegnoDettaglio] Decimal(18,0) NULL"
        EseguiSqlComm(sql)
        sql = "alter TABLE FornitoriImpegniSpesi add"
        sql = sql & vbCrLf & " [ImponibileValuta] decimal(18,2) not NULL default 0"
        EseguiSqlComm(sql)
        sql = "alter TABLE FornitoriImpegniSpesi add"
        sql = sql & vbCrLf & " [IDValuta] int NULL"
        EseguiSqlComm(sql)

        sql = "alter TABLE FornitoriImpegniSpesi add"
        sql = sql & vbCrLf & " [Iva] decimal(18,2) not NULL default 0"
        EseguiSqlComm(sql)
        ' Rows with no detail link get 0 in IDImpegnoDettaglio, so later queries comparing it with
        ' a number do not meet NULL there.
        sql = "update FornitoriImpegniSpesi set"
        sql = sql & vbCrLf & " IDImpegnoDettaglio=0 where IDImpegnoDettaglio is null "
        EseguiSqlComm(sql)
        ' Iva is set to 0 where NULL; when the column was added above as NOT NULL with default 0
        ' no such rows remain, so the statement finds nothing.
        sql = "update FornitoriImpegniSpesi set"
        sql = sql & vbCrLf & " Iva=0 where Iva is null "
        EseguiSqlComm(sql)
        ' Rows whose IDValuta is NULL or 0 all get 1001, so afterwards every spent row has a
        ' non-zero currency id.
        sql = "update FornitoriImpegniSpesi set"
        sql = sql & vbCrLf & " IdValuta=1001 where idValuta is null or idValuta=0"
        EseguiSqlComm(sql)

        ' The detail table receives the same currency backfill, NULL or 0 becoming 1001.
        sql = "update FornitoriImpegniProgetti set"
        sql = sql & vbCrLf & " IdValuta=1001 where idValuta is null or idValuta=0"
        EseguiSqlComm(sql)
        ' The two foreign-currency amount columns are set to 0 wherever they are still NULL,
        ' matching their NOT NULL default.
        sql = "update FornitoriImpegniProgettiTesta set"
        sql = sql & vbCrLf & " ImportoTotaleValuta=0 where ImportoTotaleValuta is null "
        EseguiSqlComm(sql)
        sql = "update FornitoriImpegniProgetti set"
        sql = sql & vbCrLf & " ImponibileValuta=0 where ImponibileValuta is null "
        EseguiSqlComm(sql)

        '*******************************CLIENTI*******************************************************


        sql = "CREATE TABLE [ClientiImpegniContatore] ("
        sql = sql & vbCrLf & " [IDAutonumber] int NOT NULL identity(1,1),"
        sql = sql & vbCrLf & " [Anno] int NULL,"
        sql = sql & vbCrLf & " [Contatore] Decimal(18,0) NULL"
        sql = sql & vbCrLf & " )"
        EseguiSqlComm(sql)
        ' Here Idpagamento is part of the CREATE itself, NOT NULL with default 1, so the ALTER
        ' below adds it only to older customer head tables.
        sql = "CREATE TABLE [ClientiImpegniProgettiTesta] ("
        sql = sql & vbCrLf & " [IDAutonumber] int NOT NULL identity(1,1),"
        sql = sql & vbCrLf & " [IDContatto] int NULL,"
        sql = sql & vbCrLf & " [IDImpegno] Decimal(18,0) NULL,"
        sql = sql & vbCrLf & " [Idpagamento] int not NULL default 1,"
        sql = sql & vbCrLf & " [IdTraIva] int NULL,"
        sql = sql & vbCrLf & " [Descrizione] nvarchar(255) NULL,"
        sql = sql & vbCrLf & " [ImportoTotale] decimal(18,2) not NULL default 0,"
        sql = sql & vbCrLf & " [DataContratto] smalldatetime NULL,"
        sql = sql & vbCrLf & " [NumeroContratto] nvarchar (30) NULL,"
        sql = sql & vbCrLf & " [NR_Ref] nvarchar (15) NULL"
        sql = sql & vbCrLf & " )"
        EseguiSqlComm(sql)

        sql = "alter TABLE ClientiImpegniProgettiTesta add"
        sql = sql & vbCrLf & " [Idpagamento] int not NULL default 1"
        EseguiSqlComm(sql)

        ' Any head row still holding a NULL Idpagamento gets 1, as on the supplier side.
        sql = "update ClientiImpegniProgettiTesta set"
        sql = sql & vbCrLf & " Idpagamento=1 where Idpagamento is null "
        EseguiSqlComm(sql)

        sql = "alter TABLE ClientiImpegniProgettiTesta add"
        sql = sql & vbCrLf & " [NumeroContratto] nvarchar (30) NULL"
        EseguiSqlComm(sql)
        ' The customer detail table is created with its full column list; the four ALTERs after it
        ' add IdTraIva, DataScadenza, Numerotransazione and IDSede where an older table lacks
        ' them.
        sql = "CREATE TABLE [ClientiImpegniProgetti] ("
        sql = sql & vbCrLf & " [IDAutonumber] int NOT NULL identity(1,1),"
        sql = sql & vbCrLf & " [IDImpegno] Decimal(18,0) NULL,"
        sql = sql & vbCrLf & " [Descrizione] nvarchar(255) NULL,"
        sql = sql & vbCrLf & " [IDConto] int NULL,"
        sql = sql & vbCrLf & " [IDAttivita] int NULL,"
        sql = sql & vbCrLf & " [IDGeoProvenienza] int NULL,"
        sql = sql & vbCrLf & " [Imponibile] decimal(18,2) not NULL default 0,"
        sql = sql & vbCrLf & " [IdTraIva] int NULL,"
        sql = sql & vbCrLf & " [DataScadenza] smalldatetime NULL,"
        sql = sql & vbCrLf & " [Numerotransazione] int NULL,"
        sql = sql & vbCrLf & " [IDSede] int NULL"
        sql = sql & vbCrLf & " )"
        EseguiSqlComm(sql)
        sql = "alter TABLE ClientiImpegniProgetti add"
        sql = sql & vbCrLf & " [IdTraIva] int NULL"
        EseguiSqlComm(sql)
        sql = "alter TABLE ClientiImpegniProgetti add"
        sql = sql & vbCrLf & " [DataScadenza] smalldatetime NULL"
        EseguiSqlComm(sql)
        sql = "alter TABLE ClientiImpegniProgetti add"
        sql = sql & vbCrLf & " [Numerotransazione] int NULL"
        EseguiSqlComm(sql)
        sql = "alter TABLE ClientiImpegniProgetti add"
        sql = sql & vbCrLf & " [IDSede] int NULL"
        EseguiSqlComm(sql)
        ' The customer spent table includes IdValuta and ImponibileValuta from the start; the
        ' ALTERs below cover older tables missing the detail link, Iva, the currency or the
        ' foreign-currency amount.
        sql = "CREATE TABLE [ClientiImpegniSpesi] ("
        sql = sql & vbCrLf & " [IDAutonumber] int NOT NULL identity(1,1),"
        sql = sql & vbCrLf & " [IDImpegno] Decimal(18,0) NULL,"
        sql = sql & vbCrLf & " [IDImpegnoDettaglio] Decimal(18,0) NULL,"
        sql = sql & vbCrLf & " [IDTransazione] int  NULL,"
        sql = sql & vbCrLf & " [Descrizione] nvarchar(255) NULL,"
        sql = sql & vbCrLf & " [DataAcquisto] smalldatetime NULL,"
        sql = sql & vbCrLf & " [IDAttivita] int NULL,"
        sql = sql & vbCrLf & " [IDGeoProvenienza] int NULL,"
        sql = sql & vbCrLf & " [IDConto] int NULL,"
        sql = sql & vbCrLf & " [IdTraIva] int NULL,"
        sql = sql & vbCrLf & " [IdValuta] int NULL,"
        sql = sql & vbCrLf & " [Imponibile] decimal(18,2) not NULL default 0,"
        sql = sql & vbCrLf & " [ImponibileValuta] decimal(18,2) not NULL default 0,"
        sql = sql & vbCrLf & " [Iva] decimal(18,2) not NULL default 0,"
        sql = sql & vbCrLf & " [NR_Ref] nvarchar (15) NULL"
        sql = sql & vbCrLf & " )"
        EseguiSqlComm(sql)
        sql = "alter TABLE ClientiImpegniSpesi add"
        sql = sql & vbCrLf & " [IDImpegnoDettaglio] Decimal(18,0) NULL"
        EseguiSqlComm(sql)

        sql = "alter TABLE ClientiImpegniSpesi add"
        sql = sql & vbCrLf & " [Iva] decimal(18,2) not NULL default 0"
        EseguiSqlComm(sql)

        sql = "alter TABLE ClientiImpegniSpesi add"
        sql = sql & vbCrLf & "[IdValuta] int NULL"
        EseguiSqlComm(sql)

        sql = "alter TABLE ClientiImpegniSpesi add"
        sql = sql & vbCrLf & " [ImponibileValuta] decimal(18,2) not NULL default 0"
        EseguiSqlComm(sql)
        ' As for suppliers, a missing detail link becomes 0 and a NULL Iva becomes 0; no currency
        ' backfill is run for the customer tables.
        sql = "update ClientiImpegniSpesi set"
        sql = sql & vbCrLf & " IDImpegnoDettaglio=0 where IDImpegnoDettaglio is null "
        EseguiSqlComm(sql)
        sql = "update ClientiImpegniSpesi set"
        sql = sql & vbCrLf & " Iva=0 where Iva is null "
        EseguiSqlComm(sql)

        ' Exit Sub keeps the normal path from falling into the L0 handler once every statement has
        ' run.
        Exit Sub
' Reached only through an error; Resume Next returns to the statement after the failing one, so
' one failed CREATE, ALTER or UPDATE never stops the rest of the upgrade.
L0:
        Resume Next
    End Sub

End Module
