' Brings an existing database up to the schema the rest of the program expects, through the
' module's shared connection cn, recordset rrcd1 and SQL buffer sql. AlterTable4Ets first trims
' AreaBilProgetti to one row per Idprogetto. It then issues a long series of ALTER TABLE ADD
' statements and UPDATEs that set NULL flags to 0. Errors are suppressed for this schema part, so
' a statement that fails because its column already exists is skipped, and the routine can run
' again on a database that is already upgraded.
Partial Module ImportaInHq1
    Public Sub AlterTable4Ets()

        ' Selects only the rows whose Idprogetto occurs more than once, as the correlated COUNT
        ' must exceed 1, and orders them so each project's rows are adjacent with the lowest
        ' IdAreaBil first. For rows (5,1), (5,2), (5,3) and (7,4), only the three rows for 5 are
        ' returned, and Expr1 is 3 for each of them.
        sql = " SELECT     "
        sql = sql & vbCrLf & "Idprogetto, IdAreaBil"
        sql = sql & vbCrLf & ", (SELECT     COUNT(Idprogetto) AS Expr1"
        sql = sql & vbCrLf & "                            FROM         AreaBilProgetti AS P"
        sql = sql & vbCrLf & "                            WHERE      (Idprogetto =AreaBilProgetti.Idprogetto)) AS Expr1"
        sql = sql & vbCrLf & "FROM        AreaBilProgetti"
        sql = sql & vbCrLf & "WHERE     ((SELECT     COUNT(Idprogetto) AS Expr1"
        sql = sql & vbCrLf & "                         FROM         AreaBilProgetti AS P"
        sql = sql & vbCrLf & "                         WHERE     (Idprogetto = AreaBilProgetti.Idprogetto)) > 1)"
        sql = sql & vbCrLf & "ORDER BY IdProgetto, IdAreaBil"


        With rrcd1
            ' In ADO, 1 is a keyset cursor and 2 is pessimistic locking, which gives an updatable
            ' recordset so the loop below can delete rows in place.
            .Open(sql, cn, 1, 2)


            ' Until the first deletion no handler is active, so an error in Open or in the first
            ' MoveNext goes to the caller.
            If Not .EOF Then
                ' Holds the Idprogetto of the last row kept. The first row of each group is kept
                ' and every later row with the same value is deleted.
                Dim xIdProg As Double
                xIdProg = .Fields("idprogetto").Value
                .MoveNext()
                Do While Not .EOF
                    ' Tracing the example above, (5,1) is kept and (5,2) and (5,3) are each
                    ' deleted in turn. The table is left with one row per project, the one with
                    ' the lowest IdAreaBil.
                    If xIdProg = .Fields("idprogetto").Value Then
                        ' The argument 1 deletes only the current record.
                        .Delete(1)
                        If .EOF Then Exit Do
                        ' From here, an error while moving jumps to L0, which still closes the
                        ' recordset.
                        On Error GoTo L0
                        .MoveNext()
                    Else
                        xIdProg = .Fields("idprogetto").Value
                        .MoveNext()
                    End If
                Loop
            End If
L0:
            ' After a jump here the handler stays active, and the On Error Resume Next below would
            ' not take effect. On Error GoTo -1 ends it.
            On Error GoTo -1
            .Close()
        End With

        ' From here any failing statement is skipped, so a column that already exists does not
        ' stop the run and the remaining ALTERs still execute.
        On Error Resume Next
        sql = "Alter table partitadoppia add   [ReportLocked] [bit] NULL"
        cn.Execute(sql)
        '-----------------
        sql = "UPDATE PartitaDoppia set ReportLocked=0 where ReportLocked IS NULL "
        cn.Execute(sql)
        ' On a database where EtsLocked has not been added yet, these UPDATEs fail and are
        ' skipped. The same update is repeated after the column is added further down.
        sql = "UPDATE PartitaDoppia set EtsLocked=0 where EtsLocked IS NULL "
        cn.Execute(sql)
        sql = "UPDATE PartitaDoppiaExtra set EtsLocked=0 where EtsLocked IS NULL "
        cn.Execute(sql)
        sql = "Alter table Progetti add [DateReportLocked] [smalldatetime] NULL"
        cn.Execute(sql)

        ' numeric(3,1) stores three digits with one after the decimal point, so values range up to
        ' 99.9 (for example 12.5). The same type is used for every IdAreaEts and IdAreaBil column
        ' added here.
        sql = "Alter table Progetti add IdAreaBilEts numeric(3,1) NULL"
        cn.Execute(sql)

        sql = "Alter Table Conti ADD"
        sql = sql & vbCrLf & " IdBilETS int NULL "
        cn.Execute(sql)

        sql = "Alter Table Conti ADD"
        sql = sql & vbCrLf & " IDEcon int NULL "
        cn.Execute(sql)


        sql = "Alter table partitadoppia add  NrPr nvarchar(20) NULL"
        cn.Execute(sql)
        '---------------------------------------------------------------------------

        sql = "Alter TABLE Sede Add Id_Source INT NULL"
        cn.Execute(sql)


        sql = "Alter TABLE Banche Add IdSede INT NULL"
        cn.Execute(sql)
        sql = "Alter TABLE Banche Add IdValuta INT NULL"
        cn.Execute(sql)
        sql = "Alter TABLE Banche Add CIN nvarchar(3) NULL"
        cn.Execute(sql)
        ' Char(34) is fixed width, so shorter codes are padded with spaces. 34 is the maximum IBAN
        ' length under the standard.
        sql = "Alter TABLE Banche Add IBAN Char(34) NULL"
        cn.Execute(sql)
        sql = "Alter TABLE Banche Add SWIFT nvarchar(23) NULL"
        cn.Execute(sql)

        sql = "ALTER TABLE macroconticoge ADD IdMacroEts int NULL "
        cn.Execute(sql)
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' PartitaDoppia
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        sql = "Alter Table PartitaDoppia ADD"
        sql = sql & vbCrLf & "  IDMacroP int NULL "
        cn.Execute(sql)

        sql = "Alter Table PartitaDoppia ADD"
        sql = sql & vbCrLf & " IDModuloP int NULL "
        cn.Execute(sql)
        sql = "Alter Table PartitaDoppia ADD"
        sql = sql & vbCrLf & " IDAreaBilP Numeric(3,1) NULL "
        cn.Execute(sql)

        sql = "Alter Table PartitaDoppia ADD"
        sql = sql & vbCrLf & " IDQuadroP int NULL "
        cn.Execute(sql)
        sql = "Alter Table PartitaDoppia ADD"
        sql = sql & vbCrLf & " IdBilETSP int NULL "
        cn.Execute(sql)
        sql = "Alter Table PartitaDoppia ADD"
        sql = sql & vbCrLf & " IdEconP int NULL "
        cn.Execute(sql)
        sql = "Alter Table PartitaDoppia ADD"
        sql = sql & vbCrLf & " IDGruppiP nvarchar(25) NULL "
        cn.Execute(sql)

        sql = "Alter Table PartitaDoppia ADD"
        ' With NOT NULL and DEFAULT (0), SQL Server fills existing rows with 0 when the column is
        ' created. Once the column exists, this statement and the nullable variant below both fail
        ' and are skipped.
        sql = sql & vbCrLf & "  EtsLocked Bit Not NULL Default (0)"
        cn.Execute(sql)
        sql = "Alter Table PartitaDoppia ADD"
        sql = sql & vbCrLf & "  EtsLocked Bit  NULL "
        cn.Execute(sql)

        ' Sets any remaining NULL in EtsLocked to 0, for example in a column created by the
        ' nullable variant above.
        sql = "UPDATE PartitaDoppia set EtsLocked=0 where EtsLocked IS NULL "
        cn.Execute(sql)
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' PartitaDoppiaEXTRA
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        sql = "Alter Table PartitaDoppiaEXTRA ADD"
        sql = sql & vbCrLf & "  IDMacroP int NULL "
        sql = sql & vbCrLf & " , IDModuloP int NULL "
        sql = sql & vbCrLf & " , IDAreaBilP Numeric(3,1) NULL "
        sql = sql & vbCrLf & " , IDQuadroP int NULL "
        sql = sql & vbCrLf & " , IDGruppiP nvarchar(25) NULL "
        cn.Execute(sql)


        sql = "Alter Table PartitaDoppiaEXTRA ADD"
        sql = sql & vbCrLf & "  IDMacroP int NULL "
        sql = sql & vbCrLf & " , IDModuloP int NULL "
        sql = sql & vbCrLf & " , IDAreaBilP Numeric(3,1) NULL "
        sql = sql & vbCrLf & " , IDQuadroP int NULL "
        sql = sql & vbCrLf & " , IDGruppiP nvarchar(25) NULL "
        cn.Execute(sql)

        sql = "Alter Table PartitaDoppiaEXTRA ADD"
        sql = sql & vbCrLf & "  IDMacroP int NULL "
        cn.Execute(sql)

        sql = "Alter Table PartitaDoppiaEXTRA ADD"
        sql = sql & vbCrLf & " IDModuloP int NULL "
        cn.Execute(sql)
        sql = "Alter Table PartitaDoppiaEXTRA ADD"
        sql = sql & vbCrLf & " IdBilETSP int NULL "
        cn.Execute(sql)
        sql = "Alter Table PartitaDoppiaEXTRA ADD"
        sql = sql & vbCrLf & " IdEconP int NULL "
        cn.Execute(sql)

        sql = "Alter Table PartitaDoppiaEXTRA ADD"
        sql = sql & vbCrLf & " IDAreaBilP Numeric(3,1) NULL "
        cn.Execute(sql)


        sql = "Alter Table PartitaDoppiaEXTRA ADD"
        sql = sql & vbCrLf & " IDQuadroP int NULL "
        cn.Execute(sql)

        sql = "Alter Table PartitaDoppiaEXTRA ADD"
        sql = sql & vbCrLf & " IDGruppiP nvarchar(25) NULL "
        cn.Execute(sql)



        ' GRUPPICOGE
        sql = "ALTER TABLE GruppiCoge add IdQuadro int NULL"
        cn.Execute(sql)

        sql = "ALTER TABLE GruppiCoge add IdAreaBil int NULL"
        cn.Execute(sql)

        sql = "ALTER TABLE GruppiCoge add IDBilCee  int NULL"
        cn.Execute(sql)

        sql = "ALTER TABLE GruppiCoge add IdBilETS   int NULL"
        cn.Execute(sql)

        sql = "ALTER TABLE GruppiCoge add IDEcon   int NULL"
        cn.Execute(sql)
        ' This replaces Resume Next with a jump to L1. Since L1 only resumes at the statement
        ' after the one that failed, the statements below are skipped on error in the same way.
        On Error GoTo L1
        sql = "ALTER TABLE GruppiCoge add IDAreaOng  Numeric(3,1) NULL"
        cn.Execute(sql)

        '########################################################################################################################

        sql = "ALTER TABLE CONTI add IdAreaBil   INT NULL"
        cn.Execute(sql)

        sql = "ALTER TABLE CONTI add IdQuadro   INT NULL"
        cn.Execute(sql)


        sql = "ALTER TABLE CONTI add IdAreaEts   Numeric(3,1) NULL"
        cn.Execute(sql)


        sql = "ALTER TABLE CONTI add IdGruppiEts   nvarchar(25) NULL"
        cn.Execute(sql)

        sql = "ALTER TABLE CONTI add IdBilETS   INT NULL"
        cn.Execute(sql)

        sql = "ALTER TABLE CONTI add IdEcon  INT NULL"
        cn.Execute(sql)

        ' AREABILONG
        sql = "ALTER TABLE AreaBilOng add IdAreaEts   Numeric(3,1) NULL"
        cn.Execute(sql)

        ' AREABILPROGETTI

        sql = " ALTER TABLE   AreaBilProgetti ADD "
        sql = sql & vbCrLf & " IdAreaEts   Numeric(3,1) NULL"
        cn.Execute(sql)

        'GruppiCogeRiclCee
        sql = "ALTER TABLE GruppiCogeRiclCee add  Ledger nvarchar (255)  NULL"
        cn.Execute(sql)

        sql = "ALTER TABLE GruppiCogeRiclCee add  Master nvarchar (255)  NULL"
        cn.Execute(sql)

        sql = "ALTER TABLE GruppiCogeRiclCee add  IdGruppoC1 nvarchar(25) NULL"
        cn.Execute(sql)

        sql = "ALTER TABLE GruppiCogeRiclCee add  IdGruppoC2 nvarchar(25) NULL"
        cn.Execute(sql)

        sql = "ALTER TABLE GruppiCogeRiclCee add  IdGruppoC3 nvarchar(25) NULL"
        cn.Execute(sql)


        ' If IdAreaBilEts was already added to Progetti earlier in this run, this statement fails
        ' and L1 skips it.
        sql = "alter table progetti ADD   IdAreaBilEts numeric(3, 1) NULL"
        cn.Execute(sql)
        ' Exit Sub keeps the normal path from falling into L1. Resume outside an active error
        ' raises its own error.
        Exit Sub
L1:
        ' Resume Next clears the current error and continues after the failing Execute, so the
        ' handler can fire again for each later failure.
        Resume Next

    End Sub

End Module
