' Brings two databases, reached through cn and cn_Synchro, up to a newer schema. It first removes
' duplicate project rows from AreaBilProgetti on cn_Synchro. It then adds columns and sets NULL
' flags to 0 on both connections. Every schema step after the cleanup runs under On Error Resume
' Next, so a column that already exists makes its ALTER fail silently and the routine can run
' again on a database that is already partly or fully updated. Some statements go to one
' connection only, so the two schemas are not kept the same column by column.
Partial Module ModUpdateDb


    Public Sub AlterTable4EtsSynchro()

        ' Errors before the loop, such as a failed Open, are skipped rather than raised.
        On Error Resume Next
        ' Selects only the AreaBilProgetti rows whose Idprogetto occurs more than once, with Expr1
        ' as that count. Ordering by IdProgetto and then IdAreaBil keeps each project's rows
        ' together, lowest IdAreaBil first. Example: project 5 with areas 2.0 and 3.5 returns both
        ' rows, with 2.0 first.
        sql = " SELECT     "
        sql &= vbCrLf & "Idprogetto, IdAreaBil"
        sql &= vbCrLf & ", (SELECT     COUNT(Idprogetto) AS Expr1 "
        sql &= vbCrLf & "                            FROM         AreaBilProgetti AS P "
        sql &= vbCrLf & "                            WHERE      (Idprogetto =AreaBilProgetti.Idprogetto)) AS Expr1"
        sql &= vbCrLf & "FROM        AreaBilProgetti"
        sql &= vbCrLf & "WHERE     ((SELECT     COUNT(Idprogetto) AS Expr1 "
        sql &= vbCrLf & "                         FROM         AreaBilProgetti AS P "
        sql &= vbCrLf & "                         WHERE     (Idprogetto = AreaBilProgetti.Idprogetto)) > 1)"
        sql &= vbCrLf & "ORDER BY IdProgetto, IdAreaBil"

        With rrcd1
            ' A keyset cursor with pessimistic locking is used so rows can be deleted in place
            ' through the recordset.
            .Open(sql, cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            Dim prec As Double
            If Not .EOF Then
                ' prec holds the Idprogetto of the row being kept, so the first row of each
                ' project group survives.
                prec = .Fields("idprogetto").Value
                Call .MoveNext()
                Do While Not .EOF
                    ' A row with the same Idprogetto as the kept one is a duplicate and is
                    ' deleted. For project 5 above, the 3.5 row goes and the 2.0 row stays.
                    If prec = .Fields("idprogetto").Value Then
                        Call .Delete(ADODB.AffectEnum.adAffectCurrent)
                        ' After a delete the cursor still sits on the removed row, so MoveNext is
                        ' what moves it on. The EOF test keeps it from moving past the end.
                        If .EOF Then Exit Do
                        ' From the first delete on, any error in the loop jumps to L0 instead of
                        ' being skipped, which ends the cleanup and closes the recordset.
                        On Error GoTo L0
                        Call .MoveNext()
                    Else
                        ' A new Idprogetto starts a new group whose first row is kept.
                        prec = .Fields("idprogetto").Value : Call .MoveNext()
                    End If
                Loop
            End If
L0:
            ' After a jump here the handler stays active, and the On Error Resume Next below would
            ' not take effect. On Error GoTo -1 ends it.
            On Error GoTo -1
            .Close()
        End With

        ' From here each statement's error, typically a column that already exists, is ignored and
        ' execution goes on to the next statement.
        On Error Resume Next

        ' Where two Execute lines follow, the change goes to both connections. The UPDATE after
        ' the ALTER makes existing rows hold 0 instead of NULL.
        sql = "Alter table partitadoppia add   [ReportLocked] [bit] NULL"
        cn_Synchro.Execute(sql)
        cn.Execute(sql)
        sql = "UPDATE PartitaDoppia set ReportLocked=0 where ReportLocked IS NULL "
        cn_Synchro.Execute(sql)
        cn.Execute(sql)

        sql = "UPDATE PartitaDoppia set EtsLocked=0 where EtsLocked IS NULL "
        cn_Synchro.Execute(sql)
        cn.Execute(sql)
        sql = "UPDATE PartitaDoppiaExtra set EtsLocked=0 where EtsLocked IS NULL "
        cn_Synchro.Execute(sql)
        cn.Execute(sql)

        sql = "Alter table Progetti add [DateReportLocked] [smalldatetime] NULL"
        cn_Synchro.Execute(sql)
        cn.Execute(sql)

        ' numeric(3,1) holds values from -99.9 to 99.9 with one decimal place.
        sql = "Alter table Progetti add IdAreaBilEts numeric(3,1) NULL"
        cn_Synchro.Execute(sql)
        cn.Execute(sql)

        sql = "Alter Table Conti ADD"
        sql &= vbCrLf & " IdBilETS int NULL "
        cn.Execute(sql)
        cn_Synchro.Execute(sql)

        sql = "Alter Table Conti ADD"
        sql &= vbCrLf & " IDEcon int NULL "
        cn.Execute(sql)
        cn_Synchro.Execute(sql)

        sql = "Alter table partitadoppia add  NrPr nvarchar(20) NULL"
        cn_Synchro.Execute(sql)
        cn.Execute(sql)
        sql = "Alter table partitadoppiaExtra add  NrPr nvarchar(20) NULL"
        cn_Synchro.Execute(sql)
        cn.Execute(sql)
        sql = "Alter TABLE Sede Add Id_Source INT NULL"
        cn_Synchro.Execute(sql)
        cn.Execute(sql)
        sql = "ALTER TABLE macroconticoge ADD IdMacroEts int NULL "
        cn_Synchro.Execute(sql)

        sql = "Alter Table PartitaDoppia ADD"
        sql &= vbCrLf & "  IDMacroP int NULL "
        cn.Execute(sql)
        cn_Synchro.Execute(sql)
        sql = "Alter Table PartitaDoppia ADD"
        sql &= vbCrLf & " IDModuloP int NULL "
        cn.Execute(sql)
        cn_Synchro.Execute(sql)

        sql = "Alter Table PartitaDoppia ADD"
        sql &= vbCrLf & " IDAreaBilP Numeric(3,1) NULL "
        cn.Execute(sql)
        cn_Synchro.Execute(sql)

        sql = "Alter Table PartitaDoppia ADD"
        sql &= vbCrLf & " IDQuadroP int NULL "
        cn.Execute(sql)
        cn_Synchro.Execute(sql)

        sql = "Alter Table PartitaDoppia ADD"
        sql &= vbCrLf & " IdBilETSP int NULL "
        cn.Execute(sql)
        cn_Synchro.Execute(sql)

        sql = "Alter Table PartitaDoppia ADD"
        sql &= vbCrLf & " IdEconP int NULL "
        cn.Execute(sql)
        cn_Synchro.Execute(sql)

        sql = "Alter Table PartitaDoppia ADD"
        sql &= vbCrLf & " IDGruppiP nvarchar(25) NULL "
        cn.Execute(sql)
        cn_Synchro.Execute(sql)
        sql = "Alter Table PartitaDoppia ADD"
        ' On cn_Synchro, EtsLocked is first tried as NOT NULL with default 0, which fills existing
        ' rows with 0. If that fails, the nullable form is tried, and the UPDATE below sets any
        ' NULLs to 0 either way.
        sql &= vbCrLf & "  EtsLocked Bit Not NULL Default (0)"
        cn_Synchro.Execute(sql)
        sql = "Alter Table PartitaDoppia ADD"
        sql &= vbCrLf & "  EtsLocked Bit  NULL "
        cn_Synchro.Execute(sql)
        sql = "UPDATE PartitaDoppia set EtsLocked=0 where EtsLocked IS NULL "
        cn_Synchro.Execute(sql)

        sql = "Alter Table PartitaDoppiaEXTRA ADD"
        sql &= vbCrLf & "  IDMacroP int NULL "
        sql &= vbCrLf & " ,IDModuloP int NULL "
        sql &= vbCrLf & " ,IDAreaBilP Numeric(3,1) NULL "
        sql &= vbCrLf & " ,IDQuadroP int NULL "
        sql &= vbCrLf & " ,IDGruppiP nvarchar(25) NULL "
        ' cn_Synchro gets all five columns in one ALTER. A multi-column ADD fails as a whole if
        ' any of its columns already exists, and then it adds none of them.
        cn_Synchro.Execute(sql)


        sql = "Alter Table PartitaDoppiaEXTRA ADD"
        sql &= vbCrLf & "  IDMacroP int NULL "
        sql &= vbCrLf & " ,IDModuloP int NULL "
        sql &= vbCrLf & " ,IDAreaBilP Numeric(3,1) NULL "
        sql &= vbCrLf & " ,IDQuadroP int NULL "
        sql &= vbCrLf & " ,IDGruppiP nvarchar(25) NULL "
        ' On cn the same batch is tried first, and then each column is added on its own below, so
        ' a column that is already present does not stop the others. IdBilETSP and IdEconP are
        ' added only in this per-column way.
        cn.Execute(sql)


        sql = "Alter Table PartitaDoppiaEXTRA ADD"
        sql &= vbCrLf & "  IDMacroP int NULL "
        cn.Execute(sql)

        sql = "Alter Table PartitaDoppiaEXTRA ADD"
        sql &= vbCrLf & " IDModuloP int NULL "
        cn.Execute(sql)

        sql = "Alter Table PartitaDoppiaEXTRA ADD"
        sql &= vbCrLf & " IdBilETSP int NULL "
        cn.Execute(sql)

        sql = "Alter Table PartitaDoppiaEXTRA ADD"
        sql &= vbCrLf & " IdEconP int NULL "
        cn.Execute(sql)

        sql = "Alter Table PartitaDoppiaEXTRA ADD"
        sql &= vbCrLf & " IDAreaBilP Numeric(3,1) NULL "
        cn.Execute(sql)

        sql = "Alter Table PartitaDoppiaEXTRA ADD"
        sql &= vbCrLf & " IDQuadroP int NULL "
        cn.Execute(sql)

        sql = "Alter Table PartitaDoppiaEXTRA ADD"
        sql &= vbCrLf & " IDGruppiP nvarchar(25) NULL "
        cn.Execute(sql)

        ' The remaining columns go to cn_Synchro only. Where a column was already added above,
        ' such as IdBilETS and IdEcon on Conti or IdAreaBilEts on Progetti, the repeated ALTER
        ' fails and the error is ignored.
        sql = "ALTER TABLE GruppiCoge add IdQuadro int NULL"
        cn_Synchro.Execute(sql)

        sql = "ALTER TABLE GruppiCoge add IdAreaBil int NULL"
        cn_Synchro.Execute(sql)

        sql = "ALTER TABLE GruppiCoge add IDBilCee  int NULL"
        cn_Synchro.Execute(sql)

        sql = "ALTER TABLE GruppiCoge add IdBilETS   int NULL"
        cn_Synchro.Execute(sql)

        sql = "ALTER TABLE GruppiCoge add IDEcon   int NULL"
        cn_Synchro.Execute(sql)

        sql = "ALTER TABLE GruppiCoge add IDAreaOng  Numeric(3,1) NULL"
        cn_Synchro.Execute(sql)

        sql = "ALTER TABLE CONTI add IdAreaBil   INT NULL"
        cn_Synchro.Execute(sql)

        sql = "ALTER TABLE CONTI add IdQuadro   INT NULL"
        cn_Synchro.Execute(sql)

        sql = "ALTER TABLE CONTI add IdAreaEts   Numeric(3,1) NULL"
        cn_Synchro.Execute(sql)

        sql = "ALTER TABLE CONTI add IdGruppiEts   nvarchar(25) NULL"
        cn_Synchro.Execute(sql)

        sql = "ALTER TABLE CONTI add IdBilETS   INT NULL"
        cn_Synchro.Execute(sql)

        sql = "ALTER TABLE CONTI add IdEcon  INT NULL"
        cn_Synchro.Execute(sql)

        sql = "ALTER TABLE AreaBilOng add IdAreaEts   Numeric(3,1) NULL"
        cn_Synchro.Execute(sql)

        sql = " ALTER TABLE   AreaBilProgetti ADD "
        sql &= vbCrLf & "IdAreaEts   Numeric(3,1) NULL"
        cn_Synchro.Execute(sql)

        sql = "ALTER TABLE GruppiCogeRiclCee add  Ledger nvarchar (255)  NULL"
        cn_Synchro.Execute(sql)
        sql = "ALTER TABLE GruppiCogeRiclCee add  Master nvarchar (255)  NULL"
        cn_Synchro.Execute(sql)

        sql = "ALTER TABLE GruppiCogeRiclCee add  IdGruppoC1 nvarchar(25) NULL"
        cn_Synchro.Execute(sql)
        sql = "ALTER TABLE GruppiCogeRiclCee add  IdGruppoC2 nvarchar(25) NULL"
        cn_Synchro.Execute(sql)
        sql = "ALTER TABLE GruppiCogeRiclCee add  IdGruppoC3 nvarchar(25) NULL"
        cn_Synchro.Execute(sql)
        sql = "alter table progetti ADD   IdAreaBilEts numeric(3, 1) NULL"
        cn_Synchro.Execute(sql)

    End Sub

End Module
