' Drops and recreates empty SQL Server tables: fifteen lookup tables, plus six tables whose
' columns lay out fixed-width records A, M, V_A, V_B, V_C and Z. Every sub follows one pattern. It
' drops the table while ignoring errors, builds a CREATE statement in the sql variable, runs it
' through cn.Execute, and passes the text of any CREATE that fails to SalvaInTxtComando.
' CreaTabelleAdE runs the fifteen lookup builders one after another, and CreaRkd_F24 is a separate
' entry point that it does not call. No sub here inserts rows, so every table is empty after a
' run, and any data it held before is gone.
Imports ADODB
''' <summary>
''' Every sub writes the same sql variable rather than a local one. After any call, sql holds the
''' last statement built, and that text is what SalvaInTxtComando receives when a CREATE fails.
''' </summary>
Module AgenziaDelleEntrateBase
    ''' <summary>
    ''' No table built here references another, so the order of these calls does not matter for
    ''' creation. Each builder handles its own errors and returns normally, so one failed table does
    ''' not stop the ones after it.
    ''' </summary>
    Public Sub CreaTabelleAdE()
        CreaTabellaVersamenti()
        CreaTabellaRegioni()
        CreaTabellaProvince()
        CreaTabellaF24Codici()
        CreaTabellaEntiRiscossione()
        CreaTabellaCodiciSediRiscossione()
        CreaTabellaAltriEntiPreviEdAss()
        CreaTabellaT1CodTerritorio()
        CreaTabellaElide_TipiVer()
        CreaTabellaFE_Stati()
        CreaTabellaFE_RegimeFiscale()
        CreaTabellaFE_TipoDoc()
        CreaTabellaFE_Traiva()
        CreaTabellaFE_NaturaGiuridica()
        CreaTabellaFE_CodiciDiCarica()
    End Sub

    ''' <summary>
    ''' Serves as the template for every single-table builder below: drop, build, execute, and log
    ''' on failure. Calling it on a live database deletes the existing F24_TabVersamenti rows and
    ''' restarts the ID numbering.
    ''' </summary>
    Public Sub CreaTabellaVersamenti()
        ' The DROP fails whenever the table does not exist yet, as on a first run. Resume Next
        ' lets the sub go on to the CREATE. A DROP that fails for any other reason is also ignored
        ' here. The CREATE then fails because the table still exists, and that failure is what
        ' reaches L0.
        On Error Resume Next
        cn.Execute("DROP Table F24_TabVersamenti ")
        ' From here on an error jumps to L0 instead of being skipped, so a bad CREATE is logged
        ' rather than silently ignored.
        On Error GoTo L0
        sql = "Create Table F24_TabVersamenti ("
        ' IDENTITY(1,1) numbers rows from 1 in steps of 1. Because the table is dropped first,
        ' numbering starts again at 1 after every call.
        sql = sql & vbNewLine & "  ID [int] IDENTITY(1,1) NOT NULL"
        ' The tab inside this literal, like those on the following lines, is plain whitespace to
        ' SQL Server and does not change the column definition.
        sql = sql & vbNewLine & ", Tributo Char(4) NULL	"
        sql = sql & vbNewLine & ", TipoTributo NvarChar(20) NULL	"
        ' Char(4) pads shorter text with trailing spaces, so '24' is stored and read back as '24'
        ' followed by two spaces. AnnoMax below is an Int and holds a number instead.
        sql = sql & vbNewLine & ", AnnoRif Char(4) NULL	"
        ' The string '0' converts to bit 0. Because the column is NOT NULL with a default, an
        ' INSERT that omits it stores 0, and an explicit NULL is rejected.
        sql = sql & vbNewLine & ", CodUff_SiNo Bit not null Default '0'	"
        sql = sql & vbNewLine & ", CodAtto_SiNo Bit not null Default '0'	"
        sql = sql & vbNewLine & ", ELEMENTI_IDENTIFICATIVI NvarChar(30) NULL	"
        sql = sql & vbNewLine & ", AnnoMax Int NULL	"
        sql = sql & vbNewLine & ", Descrizione Nvarchar(350) null 	"
        sql = sql & vbNewLine & ") ON [PRIMARY]"
        ' On success control falls to Exit Sub. On failure the handler set above sends it to L0
        ' with sql still holding this CREATE.
        cn.Execute (sql)
        ' Without this exit, a successful run would fall through into L0 and log a statement that
        ' worked.
        Exit Sub
L0:
        ' The full multi-line CREATE text is passed, with its vbNewLine separators and tabs,
        ' exactly as it was sent.
        SalvaInTxtComando(sql)
        ' Resume Next continues with the statement after the failed cn.Execute, which is Exit Sub.
        ' The sub therefore ends normally, and the caller gets no sign that the table is missing.
        Resume Next
    End Sub

    ''' <summary>
    ''' Same pattern as CreaTabellaVersamenti. No constraint is declared, so IdReg and Regione
    ''' accept duplicates and NULLs.
    ''' </summary>
    Public Sub CreaTabellaRegioni()
        On Error Resume Next
        cn.Execute("DROP Table F24_Regioni ")
        On Error GoTo L0
        sql = "Create Table F24_Regioni ("
        sql = sql & vbNewLine & "  ID [int] IDENTITY(1,1) NOT NULL"
        sql = sql & vbNewLine & ",  Regione Nvarchar(25) NULL	"
        sql = sql & vbNewLine & ", IdReg Int NULL"
        sql = sql & vbNewLine & ") ON [PRIMARY]"
        cn.Execute (sql)
        Exit Sub
L0:
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Same pattern. TipoSoggetto and CodiceId state neither NULL nor NOT NULL, so their
    ''' nullability follows the connection's ANSI null default setting at the moment the CREATE
    ''' runs.
    ''' </summary>
    Public Sub CreaTabellaF24Codici()
        On Error Resume Next
        cn.Execute("DROP Table F24_Codici ")
        On Error GoTo L0
        sql = "Create Table F24_Codici ("
        sql = sql & vbNewLine & "  ID [int] IDENTITY(1,1) NOT NULL"
        sql = sql & vbNewLine & " , Causale Char(6) NULL	"
        sql = sql & vbNewLine & " , TipoSoggetto Nvarchar(180)	"
        sql = sql & vbNewLine & " , CodiceId Nvarchar(50)	"
        ' FormatoRif is fixed at seven characters and Formato at one. Shorter values are
        ' space-padded, and longer ones raise a truncation error under SQL Server's default ANSI
        ' warnings.
        sql = sql & vbNewLine & " , FormatoRif Char(7) NULL	"
        sql = sql & vbNewLine & " , Formato Char(1) NULL"
        sql = sql & vbNewLine & ") ON [PRIMARY]"
        cn.Execute (sql)
        Exit Sub
L0:
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Same pattern. The column name Città contains an accented letter, so queries against this
    ''' table must use that exact spelling.
    ''' </summary>
    Public Sub CreaTabellaProvince()
        On Error Resume Next
        cn.Execute("DROP Table F24_Province ")
        On Error GoTo L0
        sql = "Create Table F24_Province ("
        sql = sql & vbNewLine & "  ID [int] IDENTITY(1,1) NOT NULL"
        sql = sql & vbNewLine & ",  Prov char(2) NULL	"
        sql = sql & vbNewLine & ", Città nvarchar(25) NULL"
        sql = sql & vbNewLine & ") ON [PRIMARY]"
        cn.Execute (sql)
        Exit Sub
L0:
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Same pattern. Prov here is nvarchar(30), not the Char(2) used in F24_Province, and no
    ''' constraint links the two tables, so matching values between them is left to the queries that
    ''' join them.
    ''' </summary>
    Public Sub CreaTabellaEntiRiscossione()
        On Error Resume Next
        cn.Execute("DROP Table F24_EntiRiscossione ")
        On Error GoTo L0
        sql = "Create Table F24_EntiRiscossione ("
        sql = sql & vbNewLine & "  ID [int] IDENTITY(1,1) NOT NULL"
        sql = sql & vbNewLine & " , Codice Int Null	"
        sql = sql & vbNewLine & " , EnteRiscossione Nvarchar(50) NULL	"
        sql = sql & vbNewLine & " , Ente Nvarchar(50) NULL		"
        sql = sql & vbNewLine & " , Prov nvarchar(30) NULL"
        sql = sql & vbNewLine & ") ON [PRIMARY]"
        cn.Execute (sql)
        Exit Sub
L0:
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Same pattern. The three Bit flags are NOT NULL and default to 0, so a row inserted with only
    ''' Codice and Sede has all three flags cleared.
    ''' </summary>
    Public Sub CreaTabellaCodiciSediRiscossione()
        On Error Resume Next
        cn.Execute("DROP Table F24_CodiciSediRiscossione ")
        On Error GoTo L0
        sql = "Create Table F24_CodiciSediRiscossione ("
        sql = sql & vbNewLine & "  ID [int] IDENTITY(1,1) NOT NULL"
        sql = sql & vbNewLine & " , Codice Int NULL"
        sql = sql & vbNewLine & " , Sede nvarchar(50) NULL "
        sql = sql & vbNewLine & " , ContrVMediceContr Bit not null default '0'"
        sql = sql & vbNewLine & " , ContrG_artComm Bit not null default '0'"
        sql = sql & vbNewLine & " , ContrAltri Bit not null default '0'"
        sql = sql & vbNewLine & ") ON [PRIMARY]"
        cn.Execute (sql)
        Exit Sub
L0:
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Same pattern. Codice is text here, so leading zeros survive: '0012' is stored as written.
    ''' The Int Codice columns in other tables would store it as 12.
    ''' </summary>
    Public Sub CreaTabellaAltriEntiPreviEdAss()
        On Error Resume Next
        cn.Execute("DROP Table F24_AltriEntiPreviEdAss ")
        On Error GoTo L0
        sql = "Create Table F24_AltriEntiPreviEdAss ("
        sql = sql & vbNewLine & "  ID [int] IDENTITY(1,1) NOT NULL"
        sql = sql & vbNewLine & " , Codice nvarchar(4) NULL"
        sql = sql & vbNewLine & " , Descrizione nvarchar(50) NULL "
        sql = sql & vbNewLine & ") ON [PRIMARY]"
        cn.Execute (sql)
        Exit Sub
L0:
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Same pattern. Codice is an Int, so a code given as '0012' is stored as 12, and any zero
    ''' padding must be restored by whoever formats it.
    ''' </summary>
    Public Sub CreaTabellaT1CodTerritorio()
        On Error Resume Next
        cn.Execute("DROP Table F24_T1CodTerritorio ")
        On Error GoTo L0
        sql = "Create Table F24_T1CodTerritorio ("
        sql = sql & vbNewLine & "  ID [int] IDENTITY(1,1) NOT NULL"
        sql = sql & vbNewLine & " , Codice Int NULL"
        sql = sql & vbNewLine & " , Territorio nvarchar(50) NULL "
        sql = sql & vbNewLine & ") ON [PRIMARY]"
        cn.Execute (sql)
        Exit Sub
L0:
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Same pattern. The table name has no underscore after F24, unlike the other F24 tables, so
    ''' queries must use F24Elide_TipiVer exactly. Codice holds a single character.
    ''' </summary>
    Public Sub CreaTabellaElide_TipiVer()
        On Error Resume Next
        cn.Execute("DROP Table F24Elide_TipiVer ")
        On Error GoTo L0
        sql = "Create Table F24Elide_TipiVer ("
        sql = sql & vbNewLine & "  ID [int] IDENTITY(1,1) NOT NULL"
        sql = sql & vbNewLine & " , Codice nvarchar(1) NULL"
        sql = sql & vbNewLine & " , Descrizione nvarchar(50) NULL "
        sql = sql & vbNewLine & ") ON [PRIMARY]"
        cn.Execute (sql)
        Exit Sub
L0:
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Same pattern. Code is fixed at two characters, and a one-character value is stored with a
    ''' trailing space.
    ''' </summary>
    Public Sub CreaTabellaFE_Stati()
        On Error Resume Next
        cn.Execute("DROP Table FE_Stati ")
        On Error GoTo L0
        sql = "Create Table FE_Stati ("
        sql = sql & vbNewLine & "  ID [int] IDENTITY(1,1) NOT NULL"
        sql = sql & vbNewLine & " , Code char(2) NULL"
        sql = sql & vbNewLine & " , Nome nvarchar(50) NULL "
        sql = sql & vbNewLine & ") ON [PRIMARY]"
        cn.Execute (sql)
        Exit Sub
L0:
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Same pattern. Code is Char(4), so every stored code reads back four characters wide.
    ''' </summary>
    Public Sub CreaTabellaFE_RegimeFiscale()
        On Error Resume Next
        cn.Execute("DROP Table FE_RegimeFiscale ")
        On Error GoTo L0
        sql = "Create Table FE_RegimeFiscale ("
        sql = sql & vbNewLine & "  ID [int] IDENTITY(1,1) NOT NULL"
        sql = sql & vbNewLine & " , Code Char(4)  NULL"
        sql = sql & vbNewLine & " , Nome nVarChar(110) NULL "
        sql = sql & vbNewLine & ") ON [PRIMARY]"
        cn.Execute (sql)
        Exit Sub
L0:
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Same pattern. FE, FES and Esterometro each default to 0, so a newly inserted document type
    ''' has none of the three flags set until they are written explicitly.
    ''' </summary>
    Public Sub CreaTabellaFE_TipoDoc()
        On Error Resume Next
        cn.Execute("DROP Table FE_TipoDoc ")
        On Error GoTo L0
        sql = "Create Table FE_TipoDoc ("
        sql = sql & vbNewLine & "  ID [int] IDENTITY(1,1) NOT NULL"
        sql = sql & vbNewLine & " , Codice char(4) NULL"
        sql = sql & vbNewLine & " , Descrizione nvarchar(150) NULL "
        sql = sql & vbNewLine & " , FE Bit not NULL default '0' "
        sql = sql & vbNewLine & " , FES Bit not NULL default '0' "
        sql = sql & vbNewLine & " , Esterometro Bit not NULL default '0' "
        sql = sql & vbNewLine & ") ON [PRIMARY]"
        cn.Execute (sql)
        Exit Sub
L0:
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Same pattern. Without an ON [PRIMARY] clause the table goes to the database's default
    ''' filegroup, whereas the earlier tables name the PRIMARY filegroup explicitly.
    ''' </summary>
    Public Sub CreaTabellaFE_Traiva()
        On Error Resume Next
        cn.Execute("DROP Table FE_Traiva ")
        On Error GoTo L0
        sql = "Create Table FE_Traiva ("
        sql = sql & vbNewLine & "  ID [int] IDENTITY(1,1) NOT NULL"
        sql = sql & vbNewLine & " , Codice nvarchar(4) NULL"
        sql = sql & vbNewLine & " , Descrizione nvarchar(100) NULL"
        sql = sql & vbNewLine & ")"
        cn.Execute (sql)
        Exit Sub
L0:
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Same pattern. Residente is the only Bit column in this file whose default is '1', so rows
    ''' inserted without it count as set, not cleared.
    ''' </summary>
    Public Sub CreaTabellaFE_NaturaGiuridica()
        On Error Resume Next
        cn.Execute("DROP Table FE_NaturaGiuridica ")
        On Error GoTo L0
        sql = "Create Table FE_NaturaGiuridica ("
        sql = sql & vbNewLine & "  ID [int] IDENTITY(1,1) NOT NULL"
        sql = sql & vbNewLine & " , Codice Int  NULL"
        sql = sql & vbNewLine & " , Descrizione nvarchar(120) NULL"
        sql = sql & vbNewLine & " , Residente Bit Not Null Default '1'"
        sql = sql & vbNewLine & ")"
        cn.Execute (sql)
        Exit Sub
L0:
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Same pattern. At 500 characters this Descrizione is the widest description column among the
    ''' lookup tables built here.
    ''' </summary>
    Public Sub CreaTabellaFE_CodiciDiCarica()
        On Error Resume Next
        cn.Execute("DROP Table FE_CodiciDiCarica ")
        On Error GoTo L0
        sql = "Create Table FE_CodiciDiCarica ("
        sql = sql & vbNewLine & "  ID [int] IDENTITY(1,1) NOT NULL"
        sql = sql & vbNewLine & " , Codice Int  NULL"
        sql = sql & vbNewLine & " , Descrizione nvarchar(500) NULL"
        sql = sql & vbNewLine & ")"
        cn.Execute (sql)
        Exit Sub
L0:
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Builds one table per F24 record type: A, M, the V variants A, B and C, and Z. After ID, each
    ''' column is one fixed-width field of the record, numbered from 1 in file order. Resume Next
    ''' covers only the DROPs. A failing CREATE is logged through SalvaInTxtComando, and the next
    ''' statement still runs. No error reaches the caller.
    ''' </summary>
    Public Sub CreaRkd_F24()
        ' All six DROPs run before any CREATE, so a failure partway through the CREATEs leaves the
        ' earlier record tables rebuilt and the later ones absent.
        On Error Resume Next
        cn.Execute("DROP Table F24_recordA ")
        cn.Execute("DROP Table F24_recordM ")
        cn.Execute("DROP Table F24_recordV_A ")
        cn.Execute("DROP Table F24_recordV_B ")
        cn.Execute("DROP Table F24_recordV_C ")
        cn.Execute("DROP Table F24_recordZ ")
        ' From here every failing CREATE jumps to L0. Because each block reassigns sql before its
        ' Execute, the logged text is always the statement that failed.
        On Error GoTo L0
        ' Record A. Its declared widths add up to 1900 when each Decimal(p,0) column counts as p
        ' digits: 1+14+5+2+16+24+20+1+8 reaches 91, and the remaining fields bring it to 1900.
        ' Records M, V_A, V_B, V_C and Z also total 1900, so changing one width means offsetting
        ' it elsewhere to keep that total.
        sql = "Create Table F24_recordA ("
        sql = sql & vbNewLine & "  ID [int] IDENTITY(1,1) NOT NULL"
        ' Every record table starts with a one-character column whose default is its record
        ' letter, so position 1 of a row always identifies the record type.
        sql = sql & vbNewLine & " , A1 Char(1) NOT NULL DEFAULT 'A'"
        ' DEFAULT '              ' Significa Che riempe con 14 spazi !!!!!!!!!!!!!!!!!
        sql = sql & vbNewLine & " , A2 Char(14) NOT NULL DEFAULT '              '"
        ' Positions 16 to 20. The default 'F24A0' is exactly five characters, so it fills the
        ' column with no padding.
        sql = sql & vbNewLine & " , A3 Char(5) NOT NULL DEFAULT 'F24A0'"

        sql = sql & vbNewLine & " , A4 Char(2) NULL"
        ' A4 and A5 follow at positions 21-22 and 23-38. Nullable Char columns left unset hold
        ' NULL, not blanks, so anything reading the row must handle NULL there.
        sql = sql & vbNewLine & " , A5 Char(16) NULL"
        sql = sql & vbNewLine & " , A6 Char(24) NULL"
        sql = sql & vbNewLine & " , A7 Char(20) NULL"
        sql = sql & vbNewLine & " , A8 Char(1) NULL"
        sql = sql & vbNewLine & " , A9 Char(8) NULL"

        sql = sql & vbNewLine & " , A10 Char(40) NULL"
        sql = sql & vbNewLine & " , A11 Char(2) NULL"
        sql = sql & vbNewLine & " , A12 Char(40) NULL"
        sql = sql & vbNewLine & " , A13 Char(2) NULL"
        sql = sql & vbNewLine & " , A14 Char(35) NULL"
        ' Decimal(5,0) holds whole numbers from -99999 to 99999. Fractions are rounded on insert
        ' and larger values raise an overflow error. Being numeric, it keeps no leading zeros, so
        ' 42 reads back as 42, not 00042, and must be padded when written out.
        sql = sql & vbNewLine & " , A15 Decimal(5,0) NULL"
        sql = sql & vbNewLine & " , A16 Char(60) NULL"
        sql = sql & vbNewLine & " , A17 Char(40) NULL"
        sql = sql & vbNewLine & " , A18 Char(2) NULL"
        sql = sql & vbNewLine & " , A19 Char(35) NULL"
        sql = sql & vbNewLine & " , A20 Char(5) NULL"
        sql = sql & vbNewLine & " , A21 Char(40) NULL"
        sql = sql & vbNewLine & " , A22 Char(2) NULL"
        sql = sql & vbNewLine & " , A23 Char(35) NULL"
        ' Same numeric type as A15, at positions 435-439 when counted as five digits. The same
        ' padding rule applies.
        sql = sql & vbNewLine & " , A24 Decimal(5,0) NULL"
        sql = sql & vbNewLine & " , A25 Char(1) NULL"
        sql = sql & vbNewLine & " , A26 Char(81) NULL"
        ' Each default '001' is zero-padded to the full three characters, so A27 and A28 fill
        ' positions 522-527 exactly without trailing spaces.
        sql = sql & vbNewLine & " , A27 Char(3) NOT NULL Default '001'"
        sql = sql & vbNewLine & " , A28 Char(3) NOT NULL Default '001'"
        sql = sql & vbNewLine & " , A29 Char(100) NULL"
        ' At 1270 characters this is the widest field of record A, spanning positions 628 to 1897.
        sql = sql & vbNewLine & " , A30 Char(1270) NULL"
        ' A31 (position 1898) and A32 (positions 1899-1900) are the last three characters. Every
        ' record here ends with the same Char(1) default 'A' followed by a nullable Char(2).
        sql = sql & vbNewLine & " , A31 Char(1) NOT NULL DEFAULT 'A'"
        sql = sql & vbNewLine & " , A32 Char(2) NULL"
        ' The closing parenthesis is appended without vbNewLine. Line breaks inside the statement
        ' are only whitespace, so this does not change the DDL.
        sql = sql & ") ON [PRIMARY]"
        ' If this CREATE fails, execution returns at the next line, and record M is still built
        ' from a fresh sql string.
        cn.Execute (sql)

        ' Record M. Fields M1-M7 have widths 1, 16, 8, 3, 25, 20 and 16, which end at position 89.
        ' The three V records open with these same seven widths.
        sql = "Create Table F24_recordM ("
        sql = sql & vbNewLine & "  ID [int] IDENTITY(1,1) NOT NULL"
        sql = sql & vbNewLine & " , M1 Char(1)  NOT  NULL DEFAULT  'M'"
        sql = sql & vbNewLine & " , M2 Char(16) NULL"
        ' Default '00000001' is eight characters and fills the column completely, zero-padded on
        ' the left.
        sql = sql & vbNewLine & " , M3 Char(8) NOT  NULL DEFAULT  '00000001'"
        sql = sql & vbNewLine & " , M4 Char(3) NULL"
        sql = sql & vbNewLine & " , M5 Char(25) NULL"
        sql = sql & vbNewLine & " , M6 Char(20) NULL"
        sql = sql & vbNewLine & " , M7 Char(16) NULL"
        sql = sql & vbNewLine & " , M8 Char(1) NULL"
        ' M9 sits at position 91 and defaults to 'E' when an INSERT omits it.
        sql = sql & vbNewLine & " , M9 Char(1) NOT NULL DEFAULT  'E'"
        sql = sql & vbNewLine & " , M10 Char(1) NULL"
        sql = sql & vbNewLine & " , M11 Char(1) NULL"
        sql = sql & vbNewLine & " , M12 Char(16) NULL"
        sql = sql & vbNewLine & " , M13 Char(1) NULL"
        sql = sql & vbNewLine & " , M14 Char(24) NULL"
        sql = sql & vbNewLine & " , M15 Char(20) NULL"
        sql = sql & vbNewLine & " , M16 Char(1) NULL"
        sql = sql & vbNewLine & " , M17 Char(8) NULL"
        sql = sql & vbNewLine & " , M18 Char(40) NULL"
        sql = sql & vbNewLine & " , M19 Char(2) NULL"
        sql = sql & vbNewLine & " , M20 Char(40) NULL"
        sql = sql & vbNewLine & " , M21 Char(2) NULL"
        sql = sql & vbNewLine & " , M22 Char(5) NULL"
        sql = sql & vbNewLine & " , M23 Char(35) NULL"
        sql = sql & vbNewLine & " , M24 Char(40) NULL"
        sql = sql & vbNewLine & " , M25 Char(2) NULL"
        sql = sql & vbNewLine & " , M26 Char(5) NULL"
        sql = sql & vbNewLine & " , M27 Char(35) NULL"
        sql = sql & vbNewLine & " , M28 Char(12) NULL"
        sql = sql & vbNewLine & " , M29 Char(56) NULL"
        sql = sql & vbNewLine & " , M30 Char(24) NULL"
        sql = sql & vbNewLine & " , M31 Char(20) NULL"
        sql = sql & vbNewLine & " , M32 Char(8) NULL"
        sql = sql & vbNewLine & " , M33 Char(1) NULL"
        sql = sql & vbNewLine & " , M34 Char(25) NULL"
        sql = sql & vbNewLine & " , M35 Char(2) NULL"
        sql = sql & vbNewLine & " , M36 Char(55) NULL"
        sql = sql & vbNewLine & " , M37 Char(2) NULL"
        sql = sql & vbNewLine & " , M38 Char(16) NULL"
        ' The widest field of record M, spanning positions 591 to 1808.
        sql = sql & vbNewLine & " , M39 Char(1218) NULL"
        sql = sql & vbNewLine & " , M40 Char(60) NULL"
        ' 'EURO' is exactly four characters, so the default fills M41 at positions 1869-1872 with
        ' no padding.
        sql = sql & vbNewLine & " , M41 Char(4) NOT NULL DEFAULT  'EURO'"
        sql = sql & vbNewLine & " , M42 Char(15) NULL"
        sql = sql & vbNewLine & " , M43 Char(10) NULL"
        ' Position 1898. Together with M45 this gives the same trailing three-character layout as
        ' record A, and the total stays 1900.
        sql = sql & vbNewLine & " , M44 Char(1) NOT NULL DEFAULT  'A'"
        sql = sql & vbNewLine & " , M45 Char(2) NULL"
        sql = sql & ") ON [PRIMARY]"
        cn.Execute (sql)

        ' Record V_A. The first seven fields repeat M1-M7's widths, so field 8 lands at position
        ' 90. That single character is the only default that tells V_A, V_B and V_C apart.
        sql = "Create Table F24_recordV_A ("
        sql = sql & vbNewLine & "  ID [int] IDENTITY(1,1) NOT NULL"
        sql = sql & vbNewLine & " , V_A1 Char(1) NOT NULL DEFAULT  'V'"
        sql = sql & vbNewLine & " , V_A2 Char(16) NULL"
        sql = sql & vbNewLine & " , V_A3 Char(8) NULL"
        sql = sql & vbNewLine & " , V_A4 Char(3) NULL"
        sql = sql & vbNewLine & " , V_A5 Char(25) NULL"
        sql = sql & vbNewLine & " , V_A6 Char(20) NULL"
        sql = sql & vbNewLine & " , V_A7 Char(16) NULL"
        ' Defaults to 'A' at position 90. V_B8 defaults to 'B' and V_C8 to '8', so a reader can
        ' select the matching table from that one character.
        sql = sql & vbNewLine & " , V_A8 Char(1) NOT NULL DEFAULT  'A'"
        sql = sql & vbNewLine & " , V_A9 Char(3) NULL"
        sql = sql & vbNewLine & " , V_A10 Char(11) NULL"
        ' V_A11 to V_A46 are six repeats of the widths 4, 16, 4, 4, 15, 15, or 58 characters each.
        ' They cover positions 105 to 452.
        sql = sql & vbNewLine & " , V_A11 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A12 Char(16) NULL"
        sql = sql & vbNewLine & " , V_A13 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A14 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A15 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A16 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A17 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A18 Char(16) NULL"
        sql = sql & vbNewLine & " , V_A19 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A20 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A21 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A22 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A23 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A24 Char(16) NULL"
        sql = sql & vbNewLine & " , V_A25 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A26 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A27 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A28 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A29 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A30 Char(16) NULL"
        sql = sql & vbNewLine & " , V_A31 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A32 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A33 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A34 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A35 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A36 Char(16) NULL"
        sql = sql & vbNewLine & " , V_A37 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A38 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A39 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A40 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A41 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A42 Char(16) NULL"
        sql = sql & vbNewLine & " , V_A43 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A44 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A45 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A46 Char(15) NULL"
        ' The widths 15, 15, 1, 15 (46 characters) recur after each block of groups: at V_A47,
        ' V_A79, V_A107, V_A160, V_A185 and V_A204.
        sql = sql & vbNewLine & " , V_A47 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A48 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A49 Char(1) NULL"
        sql = sql & vbNewLine & " , V_A50 Char(15) NULL"
        ' V_A51 to V_A78 are four repeats of 4, 4, 17, 6, 6, 15, 15, or 67 characters each,
        ' covering positions 499 to 766.
        sql = sql & vbNewLine & " , V_A51 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A52 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A53 Char(17) NULL"
        sql = sql & vbNewLine & " , V_A54 Char(6) NULL"
        sql = sql & vbNewLine & " , V_A55 Char(6) NULL"
        sql = sql & vbNewLine & " , V_A56 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A57 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A58 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A59 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A60 Char(17) NULL"
        sql = sql & vbNewLine & " , V_A61 Char(6) NULL"
        sql = sql & vbNewLine & " , V_A62 Char(6) NULL"
        sql = sql & vbNewLine & " , V_A63 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A64 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A65 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A66 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A67 Char(17) NULL"
        sql = sql & vbNewLine & " , V_A68 Char(6) NULL"
        sql = sql & vbNewLine & " , V_A69 Char(6) NULL"
        sql = sql & vbNewLine & " , V_A70 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A71 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A72 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A73 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A74 Char(17) NULL"
        sql = sql & vbNewLine & " , V_A75 Char(6) NULL"
        sql = sql & vbNewLine & " , V_A76 Char(6) NULL"
        sql = sql & vbNewLine & " , V_A77 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A78 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A79 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A80 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A81 Char(1) NULL"
        sql = sql & vbNewLine & " , V_A82 Char(15) NULL"
        ' V_A83 to V_A106 are four repeats of 2, 4, 4, 4, 15, 15, or 44 characters each, covering
        ' positions 813 to 988.
        sql = sql & vbNewLine & " , V_A83 Char(2) NULL"
        sql = sql & vbNewLine & " , V_A84 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A85 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A86 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A87 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A88 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A89 Char(2) NULL"
        sql = sql & vbNewLine & " , V_A90 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A91 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A92 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A93 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A94 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A95 Char(2) NULL"
        sql = sql & vbNewLine & " , V_A96 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A97 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A98 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A99 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A100 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A101 Char(2) NULL"
        sql = sql & vbNewLine & " , V_A102 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A103 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A104 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A105 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A106 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A107 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A108 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A109 Char(1) NULL"
        sql = sql & vbNewLine & " , V_A110 Char(15) NULL"
        ' V_A111 (18 characters) and V_A112 (4) take positions 1035 to 1056, between two repeating
        ' blocks.
        sql = sql & vbNewLine & " , V_A111 Char(18) NULL"
        sql = sql & vbNewLine & " , V_A112 Char(4) NULL"
        ' V_A113 to V_A148 are three repeats of the twelve widths 1, 1, 1, 1, 3, 15, 4, 4, 4, 15,
        ' 15, 4 (68 each). V_A149 to V_A159 repeat the first eleven of them (64 characters),
        ' ending at position 1324.
        sql = sql & vbNewLine & " , V_A113 Char(1) NULL"
        sql = sql & vbNewLine & " , V_A114 Char(1) NULL"
        sql = sql & vbNewLine & " , V_A115 Char(1) NULL"
        sql = sql & vbNewLine & " , V_A116 Char(1) NULL"
        sql = sql & vbNewLine & " , V_A117 Char(3) NULL"
        sql = sql & vbNewLine & " , V_A118 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A119 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A120 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A121 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A122 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A123 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A124 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A125 Char(1) NULL"
        sql = sql & vbNewLine & " , V_A126 Char(1) NULL"
        sql = sql & vbNewLine & " , V_A127 Char(1) NULL"
        sql = sql & vbNewLine & " , V_A128 Char(1) NULL"
        sql = sql & vbNewLine & " , V_A129 Char(3) NULL"
        sql = sql & vbNewLine & " , V_A130 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A131 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A132 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A133 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A134 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A135 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A136 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A137 Char(1) NULL"
        sql = sql & vbNewLine & " , V_A138 Char(1) NULL"
        sql = sql & vbNewLine & " , V_A139 Char(1) NULL"
        sql = sql & vbNewLine & " , V_A140 Char(1) NULL"
        sql = sql & vbNewLine & " , V_A141 Char(3) NULL"
        sql = sql & vbNewLine & " , V_A142 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A143 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A144 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A145 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A146 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A147 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A148 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A149 Char(1) NULL"
        sql = sql & vbNewLine & " , V_A150 Char(1) NULL"
        sql = sql & vbNewLine & " , V_A151 Char(1) NULL"
        sql = sql & vbNewLine & " , V_A152 Char(1) NULL"
        sql = sql & vbNewLine & " , V_A153 Char(3) NULL"
        sql = sql & vbNewLine & " , V_A154 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A155 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A156 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A157 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A158 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A159 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A160 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A161 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A162 Char(1) NULL"
        sql = sql & vbNewLine & " , V_A163 Char(15) NULL"
        ' V_A164 to V_A184 are three repeats of 5, 8, 2, 6, 1, 15, 15, or 52 characters each,
        ' covering positions 1371 to 1526.
        sql = sql & vbNewLine & " , V_A164 Char(5) NULL"
        sql = sql & vbNewLine & " , V_A165 Char(8) NULL"
        sql = sql & vbNewLine & " , V_A166 Char(2) NULL"
        sql = sql & vbNewLine & " , V_A167 Char(6) NULL"
        sql = sql & vbNewLine & " , V_A168 Char(1) NULL"
        sql = sql & vbNewLine & " , V_A169 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A170 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A171 Char(5) NULL"
        sql = sql & vbNewLine & " , V_A172 Char(8) NULL"
        sql = sql & vbNewLine & " , V_A173 Char(2) NULL"
        sql = sql & vbNewLine & " , V_A174 Char(6) NULL"
        sql = sql & vbNewLine & " , V_A175 Char(1) NULL"
        sql = sql & vbNewLine & " , V_A176 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A177 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A178 Char(5) NULL"
        sql = sql & vbNewLine & " , V_A179 Char(8) NULL"
        sql = sql & vbNewLine & " , V_A180 Char(2) NULL"
        sql = sql & vbNewLine & " , V_A181 Char(6) NULL"
        sql = sql & vbNewLine & " , V_A182 Char(1) NULL"
        sql = sql & vbNewLine & " , V_A183 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A184 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A185 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A186 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A187 Char(1) NULL"
        sql = sql & vbNewLine & " , V_A188 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A189 Char(4) NULL"
        ' V_A190 to V_A203 are two repeats of 5, 4, 9, 6, 6, 15, 15, or 60 characters each,
        ' covering positions 1577 to 1696.
        sql = sql & vbNewLine & " , V_A190 Char(5) NULL"
        sql = sql & vbNewLine & " , V_A191 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A192 Char(9) NULL"
        sql = sql & vbNewLine & " , V_A193 Char(6) NULL"
        sql = sql & vbNewLine & " , V_A194 Char(6) NULL"
        sql = sql & vbNewLine & " , V_A195 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A196 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A197 Char(5) NULL"
        sql = sql & vbNewLine & " , V_A198 Char(4) NULL"
        sql = sql & vbNewLine & " , V_A199 Char(9) NULL"
        sql = sql & vbNewLine & " , V_A200 Char(6) NULL"
        sql = sql & vbNewLine & " , V_A201 Char(6) NULL"
        sql = sql & vbNewLine & " , V_A202 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A203 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A204 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A205 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A206 Char(1) NULL"
        sql = sql & vbNewLine & " , V_A207 Char(15) NULL"
        ' 50 characters at positions 1743 to 1792. From position 1793 on, V_A209 (15), V_A210 (8)
        ' and V_A211 (82) match the tail of V_B and V_C exactly.
        sql = sql & vbNewLine & " , V_A208 Char(50) NULL"
        sql = sql & vbNewLine & " , V_A209 Char(15) NULL"
        sql = sql & vbNewLine & " , V_A210 Char(8) NULL"
        sql = sql & vbNewLine & " , V_A211 Char(82) NULL"
        ' Position 1898. After V_A213 the record ends at 1900, like every other record built here.
        sql = sql & vbNewLine & " , V_A212 Char(1) NOT NULL DEFAULT  'A'"
        sql = sql & vbNewLine & " , V_A213 Char(2) NULL"
        sql = sql & ") ON [PRIMARY]"
        ' A failure here is logged, and control returns to the next line, so V_B is still
        ' attempted.
        cn.Execute (sql)

        ' Record V_B. Fields 1 to 163 have the same widths as V_A1 to V_A163 and end at position
        ' 1370. Only field 8's default differs. The two layouts diverge from field 164 on.
        sql = "Create Table F24_recordV_B ("
        sql = sql & vbNewLine & "  ID [int] IDENTITY(1,1) NOT NULL"
        sql = sql & vbNewLine & " , V_B1 Char(1) NOT NULL DEFAULT  'V'"
        sql = sql & vbNewLine & " , V_B2 Char(16) NULL"
        sql = sql & vbNewLine & " , V_B3 Char(8) NULL"
        sql = sql & vbNewLine & " , V_B4 Char(3) NULL"
        sql = sql & vbNewLine & " , V_B5 Char(25) NULL"
        sql = sql & vbNewLine & " , V_B6 Char(20) NULL"
        sql = sql & vbNewLine & " , V_B7 Char(16) NULL"
        ' 'B' at position 90 marks this variant.
        sql = sql & vbNewLine & " , V_B8 Char(1) NOT NULL DEFAULT  'B'"
        sql = sql & vbNewLine & " , V_B9 Char(3) NULL"
        sql = sql & vbNewLine & " , V_B10 Char(11) NULL"
        sql = sql & vbNewLine & " , V_B11 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B12 Char(16) NULL"
        sql = sql & vbNewLine & " , V_B13 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B14 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B15 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B16 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B17 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B18 Char(16) NULL"
        sql = sql & vbNewLine & " , V_B19 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B20 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B21 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B22 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B23 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B24 Char(16) NULL"
        sql = sql & vbNewLine & " , V_B25 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B26 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B27 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B28 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B29 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B30 Char(16) NULL"
        sql = sql & vbNewLine & " , V_B31 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B32 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B33 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B34 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B35 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B36 Char(16) NULL"
        sql = sql & vbNewLine & " , V_B37 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B38 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B39 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B40 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B41 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B42 Char(16) NULL"
        sql = sql & vbNewLine & " , V_B43 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B44 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B45 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B46 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B47 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B48 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B49 Char(1) NULL"
        sql = sql & vbNewLine & " , V_B50 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B51 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B52 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B53 Char(17) NULL"
        sql = sql & vbNewLine & " , V_B54 Char(6) NULL"
        sql = sql & vbNewLine & " , V_B55 Char(6) NULL"
        sql = sql & vbNewLine & " , V_B56 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B57 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B58 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B59 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B60 Char(17) NULL"
        sql = sql & vbNewLine & " , V_B61 Char(6) NULL"
        sql = sql & vbNewLine & " , V_B62 Char(6) NULL"
        sql = sql & vbNewLine & " , V_B63 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B64 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B65 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B66 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B67 Char(17) NULL"
        sql = sql & vbNewLine & " , V_B68 Char(6) NULL"
        sql = sql & vbNewLine & " , V_B69 Char(6) NULL"
        sql = sql & vbNewLine & " , V_B70 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B71 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B72 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B73 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B74 Char(17) NULL"
        sql = sql & vbNewLine & " , V_B75 Char(6) NULL"
        sql = sql & vbNewLine & " , V_B76 Char(6) NULL"
        sql = sql & vbNewLine & " , V_B77 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B78 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B79 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B80 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B81 Char(1) NULL"
        sql = sql & vbNewLine & " , V_B82 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B83 Char(2) NULL"
        sql = sql & vbNewLine & " , V_B84 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B85 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B86 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B87 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B88 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B89 Char(2) NULL"
        sql = sql & vbNewLine & " , V_B90 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B91 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B92 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B93 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B94 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B95 Char(2) NULL"
        sql = sql & vbNewLine & " , V_B96 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B97 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B98 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B99 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B100 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B101 Char(2) NULL"
        sql = sql & vbNewLine & " , V_B102 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B103 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B104 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B105 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B106 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B107 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B108 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B109 Char(1) NULL"
        sql = sql & vbNewLine & " , V_B110 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B111 Char(18) NULL"
        sql = sql & vbNewLine & " , V_B112 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B113 Char(1) NULL"
        sql = sql & vbNewLine & " , V_B114 Char(1) NULL"
        sql = sql & vbNewLine & " , V_B115 Char(1) NULL"
        sql = sql & vbNewLine & " , V_B116 Char(1) NULL"
        sql = sql & vbNewLine & " , V_B117 Char(3) NULL"
        sql = sql & vbNewLine & " , V_B118 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B119 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B120 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B121 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B122 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B123 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B124 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B125 Char(1) NULL"
        sql = sql & vbNewLine & " , V_B126 Char(1) NULL"
        sql = sql & vbNewLine & " , V_B127 Char(1) NULL"
        sql = sql & vbNewLine & " , V_B128 Char(1) NULL"
        sql = sql & vbNewLine & " , V_B129 Char(3) NULL"
        sql = sql & vbNewLine & " , V_B130 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B131 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B132 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B133 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B134 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B135 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B136 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B137 Char(1) NULL"
        sql = sql & vbNewLine & " , V_B138 Char(1) NULL"
        sql = sql & vbNewLine & " , V_B139 Char(1) NULL"
        sql = sql & vbNewLine & " , V_B140 Char(1) NULL"
        sql = sql & vbNewLine & " , V_B141 Char(3) NULL"
        sql = sql & vbNewLine & " , V_B142 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B143 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B144 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B145 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B146 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B147 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B148 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B149 Char(1) NULL"
        sql = sql & vbNewLine & " , V_B150 Char(1) NULL"
        sql = sql & vbNewLine & " , V_B151 Char(1) NULL"
        sql = sql & vbNewLine & " , V_B152 Char(1) NULL"
        sql = sql & vbNewLine & " , V_B153 Char(3) NULL"
        sql = sql & vbNewLine & " , V_B154 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B155 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B156 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B157 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B158 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B159 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B160 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B161 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B162 Char(1) NULL"
        sql = sql & vbNewLine & " , V_B163 Char(15) NULL"
        ' V_B164 (3 characters) and V_B165 (11) take positions 1371 to 1384, where V_A has its
        ' first 52-character group instead.
        sql = sql & vbNewLine & " , V_B164 Char(3) NULL"
        sql = sql & vbNewLine & " , V_B165 Char(11) NULL"
        ' V_B166 to V_B214 are seven repeats of 2, 2, 4, 14, 4, 6, 15, or 47 characters each,
        ' covering positions 1385 to 1713.
        sql = sql & vbNewLine & " , V_B166 Char(2) NULL"
        sql = sql & vbNewLine & " , V_B167 Char(2) NULL"
        sql = sql & vbNewLine & " , V_B168 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B169 Char(14) NULL"
        sql = sql & vbNewLine & " , V_B170 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B171 Char(6) NULL"
        sql = sql & vbNewLine & " , V_B172 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B173 Char(2) NULL"
        sql = sql & vbNewLine & " , V_B174 Char(2) NULL"
        sql = sql & vbNewLine & " , V_B175 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B176 Char(14) NULL"
        sql = sql & vbNewLine & " , V_B177 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B178 Char(6) NULL"
        sql = sql & vbNewLine & " , V_B179 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B180 Char(2) NULL"
        sql = sql & vbNewLine & " , V_B181 Char(2) NULL"
        sql = sql & vbNewLine & " , V_B182 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B183 Char(14) NULL"
        sql = sql & vbNewLine & " , V_B184 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B185 Char(6) NULL"
        sql = sql & vbNewLine & " , V_B186 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B187 Char(2) NULL"
        sql = sql & vbNewLine & " , V_B188 Char(2) NULL"
        sql = sql & vbNewLine & " , V_B189 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B190 Char(14) NULL"
        sql = sql & vbNewLine & " , V_B191 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B192 Char(6) NULL"
        sql = sql & vbNewLine & " , V_B193 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B194 Char(2) NULL"
        sql = sql & vbNewLine & " , V_B195 Char(2) NULL"
        sql = sql & vbNewLine & " , V_B196 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B197 Char(14) NULL"
        sql = sql & vbNewLine & " , V_B198 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B199 Char(6) NULL"
        sql = sql & vbNewLine & " , V_B200 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B201 Char(2) NULL"
        sql = sql & vbNewLine & " , V_B202 Char(2) NULL"
        sql = sql & vbNewLine & " , V_B203 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B204 Char(14) NULL"
        sql = sql & vbNewLine & " , V_B205 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B206 Char(6) NULL"
        sql = sql & vbNewLine & " , V_B207 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B208 Char(2) NULL"
        sql = sql & vbNewLine & " , V_B209 Char(2) NULL"
        sql = sql & vbNewLine & " , V_B210 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B211 Char(14) NULL"
        sql = sql & vbNewLine & " , V_B212 Char(4) NULL"
        sql = sql & vbNewLine & " , V_B213 Char(6) NULL"
        sql = sql & vbNewLine & " , V_B214 Char(15) NULL"
        ' V_B215 to V_B217 (15, 1, 15) end at position 1744. That is why V_B218 is 48 wide, not
        ' V_A208's 50: both fillers stop at 1792.
        sql = sql & vbNewLine & " , V_B215 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B216 Char(1) NULL"
        sql = sql & vbNewLine & " , V_B217 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B218 Char(48) NULL"
        sql = sql & vbNewLine & " , V_B219 Char(15) NULL"
        sql = sql & vbNewLine & " , V_B220 Char(8) NULL"
        sql = sql & vbNewLine & " , V_B221 Char(82) NULL"
        ' Ultimi tre caratteri di controllo
        sql = sql & vbNewLine & " , V_B222 Char(1) NOT NULL DEFAULT  'A'"
        sql = sql & vbNewLine & " , V_B223 Char(2) NULL"
        sql = sql & ") ON [PRIMARY]"
        ' Record V_C is then built with a fresh sql string whether or not V_B was created.
        cn.Execute (sql)
        ' Record V_C. Fields 1 to 7 again match M1 to M7, so V_C8 is at position 90. From V_C11
        ' onward the record is 28 identical rows followed by totals.
        sql = "Create Table F24_recordV_C ("
        sql = sql & vbNewLine & "  ID [int] IDENTITY(1,1) NOT NULL"
        sql = sql & vbNewLine & " , V_C1 Char(1)  NOT NULL DEFAULT  'V'"
        sql = sql & vbNewLine & " , V_C2 Char(16) NULL"
        sql = sql & vbNewLine & " , V_C3 Char(8) NULL"
        sql = sql & vbNewLine & " , V_C4 Char(3) NULL"
        sql = sql & vbNewLine & " , V_C5 Char(25) NULL"
        sql = sql & vbNewLine & " , V_C6 Char(20) NULL"
        sql = sql & vbNewLine & " , V_C7 Char(16) NULL"
        ' Identificazione modello
        sql = sql & vbNewLine & " , V_C8 Char(1)  NOT NULL DEFAULT  '8'"
        ' Sezione Erario
        ' CAMPO CONFIGURAZIONE
        sql = sql & vbNewLine & " , V_C9 Char(3) NULL"
        ' V_C9 and V_C10 take positions 91 to 104, the same span as field 9 and field 10 in V_A
        ' and V_B.
        sql = sql & vbNewLine & " , V_C10 Char(11) NULL"
        ' Starts row 1. Each row is five fields of widths 1, 17, 4, 4, 15 (41 characters). Row k
        ' starts at field V_C(5k+6) and character 105+41(k-1). Row 2, for example, starts at V_C16
        ' and character 146.
        sql = sql & vbNewLine & " , V_C11 Char(1) NULL"
        sql = sql & vbNewLine & " , V_C12 Char(17) NULL"
        sql = sql & vbNewLine & " , V_C13 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C14 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C15 Char(15) NULL"
        ' Riga 2
        sql = sql & vbNewLine & " , V_C16 Char(1) NULL"
        ' Same five-field row shape as row 1, at positions 146 to 186. Every later row follows
        ' this shape without change.
        sql = sql & vbNewLine & " , V_C17 Char(17) NULL"
        sql = sql & vbNewLine & " , V_C18 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C19 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C20 Char(15) NULL"
        ' Riga 3
        sql = sql & vbNewLine & " , V_C21 Char(1) NULL"
        sql = sql & vbNewLine & " , V_C22 Char(17) NULL"
        sql = sql & vbNewLine & " , V_C23 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C24 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C25 Char(15) NULL"
        ' Riga 4
        sql = sql & vbNewLine & " , V_C26 Char(1) NULL"
        sql = sql & vbNewLine & " , V_C27 Char(17) NULL"
        sql = sql & vbNewLine & " , V_C28 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C29 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C30 Char(15) NULL"
        ' Riga 5
        sql = sql & vbNewLine & " , V_C31 Char(1) NULL"
        sql = sql & vbNewLine & " , V_C32 Char(17) NULL"
        sql = sql & vbNewLine & " , V_C33 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C34 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C35 Char(15) NULL"
        ' Riga 6
        sql = sql & vbNewLine & " , V_C36 Char(1) NULL"
        sql = sql & vbNewLine & " , V_C37 Char(17) NULL"
        sql = sql & vbNewLine & " , V_C38 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C39 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C40 Char(15) NULL"
        ' Riga 7
        sql = sql & vbNewLine & " , V_C41 Char(1) NULL"
        sql = sql & vbNewLine & " , V_C42 Char(17) NULL"
        sql = sql & vbNewLine & " , V_C43 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C44 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C45 Char(15) NULL"
        ' Riga 8
        sql = sql & vbNewLine & " , V_C46 Char(1) NULL"
        sql = sql & vbNewLine & " , V_C47 Char(17) NULL"
        sql = sql & vbNewLine & " , V_C48 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C49 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C50 Char(15) NULL"
        ' Riga 9
        sql = sql & vbNewLine & " , V_C51 Char(1) NULL"
        sql = sql & vbNewLine & " , V_C52 Char(17) NULL"
        sql = sql & vbNewLine & " , V_C53 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C54 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C55 Char(15) NULL"
        ' Riga 10
        sql = sql & vbNewLine & " , V_C56 Char(1) NULL"
        sql = sql & vbNewLine & " , V_C57 Char(17) NULL"
        sql = sql & vbNewLine & " , V_C58 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C59 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C60 Char(15) NULL"
        ' Riga 11
        sql = sql & vbNewLine & " , V_C61 Char(1) NULL"
        sql = sql & vbNewLine & " , V_C62 Char(17) NULL"
        sql = sql & vbNewLine & " , V_C63 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C64 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C65 Char(15) NULL"
        ' Riga 12
        sql = sql & vbNewLine & " , V_C66 Char(1) NULL"
        sql = sql & vbNewLine & " , V_C67 Char(17) NULL"
        sql = sql & vbNewLine & " , V_C68 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C69 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C70 Char(15) NULL"
        ' Riga 13
        sql = sql & vbNewLine & " , V_C71 Char(1) NULL"
        sql = sql & vbNewLine & " , V_C72 Char(17) NULL"
        sql = sql & vbNewLine & " , V_C73 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C74 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C75 Char(15) NULL"
        ' Riga 14
        sql = sql & vbNewLine & " , V_C76 Char(1) NULL"
        sql = sql & vbNewLine & " , V_C77 Char(17) NULL"
        sql = sql & vbNewLine & " , V_C78 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C79 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C80 Char(15) NULL"
        ' Riga 15
        sql = sql & vbNewLine & " , V_C81 Char(1) NULL"
        sql = sql & vbNewLine & " , V_C82 Char(17) NULL"
        sql = sql & vbNewLine & " , V_C83 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C84 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C85 Char(15) NULL"
        ' Riga 16
        sql = sql & vbNewLine & " , V_C86 Char(1) NULL"
        sql = sql & vbNewLine & " , V_C87 Char(17) NULL"
        sql = sql & vbNewLine & " , V_C88 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C89 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C90 Char(15) NULL"
        ' Riga 17
        sql = sql & vbNewLine & " , V_C91 Char(1) NULL"
        sql = sql & vbNewLine & " , V_C92 Char(17) NULL"
        sql = sql & vbNewLine & " , V_C93 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C94 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C95 Char(15) NULL"
        ' Riga 18
        sql = sql & vbNewLine & " , V_C96 Char(1) NULL"
        sql = sql & vbNewLine & " , V_C97 Char(17) NULL"
        sql = sql & vbNewLine & " , V_C98 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C99 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C100 Char(15) NULL"
        ' Riga 19
        sql = sql & vbNewLine & " , V_C101 Char(1) NULL"
        sql = sql & vbNewLine & " , V_C102 Char(17) NULL"
        sql = sql & vbNewLine & " , V_C103 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C104 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C105 Char(15) NULL"
        ' Riga 20
        sql = sql & vbNewLine & " , V_C106 Char(1) NULL"
        sql = sql & vbNewLine & " , V_C107 Char(17) NULL"
        sql = sql & vbNewLine & " , V_C108 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C109 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C110 Char(15) NULL"
        ' Riga 21
        sql = sql & vbNewLine & " , V_C111 Char(1) NULL"
        sql = sql & vbNewLine & " , V_C112 Char(17) NULL"
        sql = sql & vbNewLine & " , V_C113 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C114 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C115 Char(15) NULL"
        ' Riga 22
        sql = sql & vbNewLine & " , V_C116 Char(1) NULL"
        sql = sql & vbNewLine & " , V_C117 Char(17) NULL"
        sql = sql & vbNewLine & " , V_C118 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C119 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C120 Char(15) NULL"
        ' Riga 23
        sql = sql & vbNewLine & " , V_C121 Char(1) NULL"
        sql = sql & vbNewLine & " , V_C122 Char(17) NULL"
        sql = sql & vbNewLine & " , V_C123 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C124 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C125 Char(15) NULL"
        ' Riga 24
        sql = sql & vbNewLine & " , V_C126 Char(1) NULL"
        sql = sql & vbNewLine & " , V_C127 Char(17) NULL"
        sql = sql & vbNewLine & " , V_C128 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C129 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C130 Char(15) NULL"
        ' Riga 25
        sql = sql & vbNewLine & " , V_C131 Char(1) NULL"
        sql = sql & vbNewLine & " , V_C132 Char(17) NULL"
        sql = sql & vbNewLine & " , V_C133 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C134 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C135 Char(15) NULL"
        ' Riga 26
        sql = sql & vbNewLine & " , V_C136 Char(1) NULL"
        sql = sql & vbNewLine & " , V_C137 Char(17) NULL"
        sql = sql & vbNewLine & " , V_C138 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C139 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C140 Char(15) NULL"
        ' Riga 27
        sql = sql & vbNewLine & " , V_C141 Char(1) NULL"
        sql = sql & vbNewLine & " , V_C142 Char(17) NULL"
        sql = sql & vbNewLine & " , V_C143 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C144 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C145 Char(15) NULL"
        ' Riga 28
        sql = sql & vbNewLine & " , V_C146 Char(1) NULL"
        ' Row 28 is the last. It starts at field V_C146 (5×28+6) and character 1212 (105+41×27),
        ' and ends at 1252. Adding a row would push the total past 1900 unless V_C155 were reduced
        ' by 41.
        sql = sql & vbNewLine & " , V_C147 Char(17) NULL"
        sql = sql & vbNewLine & " , V_C148 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C149 Char(4) NULL"
        sql = sql & vbNewLine & " , V_C150 Char(15) NULL"
        ' Totali di Sezione
        sql = sql & vbNewLine & " , V_C151 Char(15) NULL"
        sql = sql & vbNewLine & " , V_C152 Char(15) NULL"
        ' Position 1283. Unlike every other fixed default in the record tables, this one is 'P'.
        sql = sql & vbNewLine & " , V_C153 Char(1) NOT NULL DEFAULT  'P'"
        sql = sql & vbNewLine & " , V_C154 Char(15) NULL"
        ' Spazio non utilizzato
        ' V_C155 is the widest field of record V_C, at 494 characters.
        sql = sql & vbNewLine & " , V_C155 Char(494) NULL"
        ' Saldo Finale
        sql = sql & vbNewLine & " , V_C156 Char(15) NULL"
        ' Estremi del versamento
        sql = sql & vbNewLine & " , V_C157 Char(8) NULL"
        ' Spazio non utilizzato
        sql = sql & vbNewLine & " , V_C158 Char(82) NULL"
        ' Ultimi tre caratteri di controllo
        sql = sql & vbNewLine & " , V_C159 Char(1) NOT NULL DEFAULT  'A'"
        ' V_C159 and V_C160 close the record at positions 1898 to 1900:
        ' 89+1+15+28×41+15+15+1+15+494+15+8+82+1+2 = 1900.
        sql = sql & vbNewLine & " , V_C160 Char(2) NULL"
        sql = sql & ") ON [PRIMARY]"
        ' Record Z is still attempted after a failure here, because the handler resumes at the
        ' next line.
        cn.Execute (sql)

        ' Record Z. Its widths are 1+14+9+9+1864+1+2 = 1900, with Z3 counted as nine digits, the
        ' same total as record A.
        sql = "Create Table F24_recordZ ("
        sql = sql & vbNewLine & "  ID [int] IDENTITY(1,1) NOT NULL"
        sql = sql & vbNewLine & " , Z1 Char(1)  NOT NULL DEFAULT  'Z'"
        ' Positions 2 to 15, the same span as A2 in record A. Here it is nullable with no default,
        ' whereas A2 defaults to blanks.
        sql = sql & vbNewLine & " , Z2 Char(14) NULL"
        ' Decimal(9,0) holds whole numbers up to 999999999. Like A15, it keeps no leading zeros,
        ' so the stored value must be padded to nine places when a line is produced.
        sql = sql & vbNewLine & " , Z3 Decimal(9,0) NULL"
        ' The default is eight spaces followed by '1': the number right-aligned and space-padded
        ' to nine characters, held as text, unlike the numeric Z3.
        sql = sql & vbNewLine & " , Z4 Char(9)  NOT NULL DEFAULT  '        1'"
        ' Filler of 1864 characters at positions 34 to 1897. It is the widest column of all the
        ' record tables.
        sql = sql & vbNewLine & " , Z5 Char(1864) NULL"
        ' Position 1898. Z6 and Z7 repeat the same closing three-character layout as every other
        ' record.
        sql = sql & vbNewLine & " , Z6 Char(1) NOT NULL DEFAULT  'A'"
        sql = sql & vbNewLine & " , Z7 Char(2) NULL"
        sql = sql & ") ON [PRIMARY]"
        ' If this last CREATE fails, the handler resumes at Exit Sub, so the sub still returns
        ' normally.
        cn.Execute (sql)
        ' Keeps the success path from falling into L0 and logging record Z's statement a second
        ' time.
        Exit Sub
L0:
        ' All six CREATEs share this handler. Each block sets sql before its Execute, so the text
        ' logged is always the one that failed and never an earlier table's statement.
        SalvaInTxtComando(sql)
        ' Resume Next continues with the statement after the failed cn.Execute. For records A
        ' through V_C that is the next table's CREATE. For record Z it is Exit Sub.
        Resume Next
    End Sub

End Module
