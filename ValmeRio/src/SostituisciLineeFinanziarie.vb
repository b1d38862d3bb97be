' Upgrades project and funder data in the database once, guarded by V_vellalor and a marker
' checked through F_EseguitaSP. RimpiazzaLF first calls RiparaTabellaFinanziatore to rebuild
' Finanziatore without duplicate rows, then copies each project's Description, Type and Number
' into new NomeOld, TypeOld and NumberOld columns. It then runs a fixed sequence of cleanup steps
' and passes each project's old Type_Number name and its Description to RinominaBudget. Projects
' whose old table still exists while no table carries their Description are passed to CreaBudget
' and EsportaBudget. Every statement runs on the shared connection cn through the shared sql
' variable, which the error handlers write out with SalvaInTxtComando.
#Region "Imports"

Imports System.Data.SqlClient

#End Region

Partial Module SostituisciLineeFinanziarie
    Sub RimpiazzaLF()


        ' When V_vellalor is False the whole upgrade is skipped.
        If V_vellalor = False Then GoTo u
        Dim stringa As String
        stringa = "SostituisciLineeFinanziarieBis"
        ' The block runs only while F_EseguitaSP reports the marker as not run, and F_EseguoSP is
        ' called with the same name before any of the work, so the marker is recorded even if
        ' later steps fail.
        If (F_EseguitaSP(stringa) = False) Then
            stringa = "SostituisciLineeFinanziarieBis"
            F_EseguoSP(stringa)

            RiparaTabellaFinanziatore()


            ' If a column already exists its ALTER fails silently, and the UPDATE after it still
            ' runs and overwrites the saved copy with the current value.
            On Error Resume Next

            sql = "alter table progetti ADD "
            sql = sql + " NomeOld   nvarchar(50) Null"
            cn.Execute(sql)

            sql = "Update progetti set NomeOld  =Description"
            cn.Execute(sql)

            sql = "alter table progetti ADD "
            sql = sql + " TypeOld   nvarchar(10) Null"
            cn.Execute(sql)
            sql = "Update progetti set TypeOld  =Type"
            cn.Execute(sql)

            sql = "alter table progetti ADD "
            sql = sql + " NumberOld   nvarchar(30) Null"
            cn.Execute(sql)
            sql = "Update progetti set NumberOld  =Number"
            cn.Execute(sql)


            ' From here each failing step jumps to L0, which shows the message, logs sql and
            ' resumes at the next step, so one failure does not stop the rest.
            On Error GoTo L0

            RimpiazzaLineeFinanziarie()
            ControllaNomiBudget()
            ControllaNomiBudgetPrivate()
            EliminaRigheFin1()
            EliminaRigheFin2()
            EliminaRigheFin3()
            EliminaRigheFin4()
            EliminaRigheFin5()
            EliminaRigheFin6()
            EliminaRigheFin7()
            EliminaRigheFin8()
            EliminaRigheFin9()
            EliminaRigheFin10()
            ApriTxtPerScrivere("C:\Coge\RinominaBudgetsErrors.txt")
            ' Resume Next replaces L0, so rename and rebuild errors are neither shown nor logged
            ' through sql.
            On Error Resume Next
            With rrcd1
                .Open("select * from Progetti where id > 10000001  order by Titolobreve", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                Dim budgName As String
                Dim budgDescription As String
                While .EOF = False
                    ' With TypeOld "AB" and NumberOld "12" the old budget name is "AB_12".
                    budgName = .Fields("TypeOld").Value & "_" & .Fields("NumberOld").Value
                    budgDescription = .Fields("Description").Value

                    sql = " EXECUTE sp_rename N'" + budgName + "', N'" + budgDescription + "', 'OBJECT'"
                    RinominaBudget(budgName, budgDescription)
                    .MoveNext()
                End While
                ChiudiTxtPerScrivere()
                .Close()
            End With

            ' Picks projects whose NomeOld table exists while no table is named after their
            ' Description yet, so only those are rebuilt.
            sql = "SELECT     TOP (100) PERCENT TitoloBreve, Type, Number, Description, TypeOld, NumberOld, NomeOld"
            sql = sql + vbCrLf + "FROM         progetti"
            sql = sql + vbCrLf + "WHERE     EXISTS"
            sql = sql + vbCrLf + "                          (SELECT     TABLE_NAME"
            sql = sql + vbCrLf + "                            FROM          INFORMATION_SCHEMA.TABLES"
            sql = sql + vbCrLf + "                            WHERE      (TABLE_NAME = progetti.NomeOld)) "
            sql = sql + vbCrLf + "AND (NOT EXISTS"
            sql = sql + vbCrLf + "                          (SELECT     TABLE_NAME"
            sql = sql + vbCrLf + "                            FROM          INFORMATION_SCHEMA.TABLES AS TABLES_1"
            sql = sql + vbCrLf + "                            WHERE      (TABLE_NAME = progetti.Description)))"
            sql = sql + vbCrLf + "AND id > 10000001"
            sql = sql + vbCrLf + "ORDER BY TitoloBreve, Description"
            With rrcd1
                .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                Dim vecchioNomeTabella As String
                Dim NuovoNome As String


                While .EOF = False
                    vecchioNomeTabella = .Fields("NomeOld").Value
                    NuovoNome = .Fields("Description").Value
                    ' The table named by Description is created first, then the old table named in
                    ' NomeOld is handed to EsportaBudget with it.
                    CreaBudget(NuovoNome)
                    EsportaBudget(NuovoNome, vecchioNomeTabella)
                    .MoveNext()
                End While
                .Close()
            End With
        End If


        ' Keeps the normal path from falling through into the handler.
        Exit Sub
L0:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        ' Continues with the statement after the one that failed.
        Resume Next
' Target of the early exit taken when V_vellalor is False.
u:
    End Sub

    ''' <summary>
    ''' The step that replaces the old financial lines is held by no file of the suite. It raises an
    ''' error instead of doing nothing, so RimpiazzaLF's handler shows it and goes on with the next step.
    ''' </summary>
    Private Sub RimpiazzaLineeFinanziarie()
        Err.Raise(5, "RimpiazzaLineeFinanziarie", "RimpiazzaLineeFinanziarie is missing: the financial lines were not replaced.")
    End Sub

    ''' <summary>
    ''' Sets idsedelocale for each funder, then rebuilds Finanziatore with one row per distinct
    ''' combination of its nine copied columns.
    ''' </summary>
    Sub RiparaTabellaFinanziatore()
        ' If both columns are integers, SQL Server truncates, so idFinanziatore 250003 gives
        ' idsedelocale 2.
        sql = "Update Finanziatore set idsedelocale = idFinanziatore /100000 where idFinanziatore >100000"
        cn.Execute(sql)
        sql = "Update Finanziatore set idsedelocale =1  where idsedelocale=0"
        cn.Execute(sql)


        ' idFinanziatoreComodo is not among the copied columns, so the IDENTITY gives the new rows
        ' fresh numbers 1, 2, 3 and so on.
        sql = " CREATE TABLE [dbo].[finanziatoreTMP]("
        sql = sql & vbCrLf & " [idFinanziatore] [int] NULL,"
        sql = sql & vbCrLf & " [Finanziatore] [nvarchar](20) NULL,"
        sql = sql & vbCrLf & " [Type] [nvarchar](20) NULL,"
        sql = sql & vbCrLf & " [LineaFinanziaria] [nvarchar](75) NULL,"
        sql = sql & vbCrLf & " [NumeroLineaFinanziaria] [nvarchar](50) NULL,"
        sql = sql & vbCrLf & " [idSottoSettore] [int] NULL,"
        sql = sql & vbCrLf & " [ComodoAutoNumber] [int] NULL,"
        sql = sql & vbCrLf & " [ComodoAutoNumberSede] [int] NULL,"
        sql = sql & vbCrLf & " [idSedeLocale] [int] NULL,"
        sql = sql & vbCrLf & " [idFinanziatoreComodo] [int] IDENTITY(1,1) NOT NULL"
        sql = sql & vbCrLf & " )"


        ' If finanziatoreTMP already exists the CREATE fails, is logged, and the insert below
        ' still runs into the existing table.
        On Error GoTo L0
        cn.Execute(sql)


        sql = "insert into finanziatoreTMP ("
        sql = sql & vbCrLf & "	idFinanziatore ,"
        sql = sql & vbCrLf & "	Finanziatore ,"
        sql = sql & vbCrLf & "	Type ,"
        sql = sql & vbCrLf & "	LineaFinanziaria, "
        sql = sql & vbCrLf & "	NumeroLineaFinanziaria, "
        sql = sql & vbCrLf & "	idSottoSettore, "
        sql = sql & vbCrLf & "	ComodoAutoNumber, "
        sql = sql & vbCrLf & "	ComodoAutoNumberSede,"
        sql = sql & vbCrLf & "	idSedeLocale"
        sql = sql & vbCrLf & "  )"
        sql = sql & vbCrLf & "  Select"
        sql = sql & vbCrLf & "	idFinanziatore ,"
        sql = sql & vbCrLf & "	Finanziatore ,"
        sql = sql & vbCrLf & "	Type ,"
        sql = sql & vbCrLf & "	LineaFinanziaria, "
        sql = sql & vbCrLf & "	NumeroLineaFinanziaria, "
        sql = sql & vbCrLf & "	idSottoSettore, "
        sql = sql & vbCrLf & "	ComodoAutoNumber, "
        sql = sql & vbCrLf & "	ComodoAutoNumberSede,"
        sql = sql & vbCrLf & "	idSedeLocale"
        sql = sql & vbCrLf & "	From Finanziatore"
        ' Grouping by every copied column merges identical rows, so two equal rows arrive as one.
        sql = sql & vbCrLf & "  Group By"
        sql = sql & vbCrLf & "	idFinanziatore ,"
        sql = sql & vbCrLf & "	Finanziatore ,"
        sql = sql & vbCrLf & "	Type ,"
        sql = sql & vbCrLf & "	LineaFinanziaria, "
        sql = sql & vbCrLf & "	NumeroLineaFinanziaria, "
        sql = sql & vbCrLf & "	idSottoSettore, "
        sql = sql & vbCrLf & "	ComodoAutoNumber, "
        sql = sql & vbCrLf & "	ComodoAutoNumberSede,"
        sql = sql & vbCrLf & "	idSedeLocale"
        cn.Execute(sql)

        ' Drop and rename go in one batch, after the insert has succeeded.
        sql = " drop table Finanziatore"
        sql = sql & " EXECUTE sp_rename N'finanziatoreTMP', N'Finanziatore', 'OBJECT'"
        cn.Execute(sql)
        Exit Sub
L0:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        ' A failed insert ends the routine before the drop, so Finanziatore keeps its data and
        ' finanziatoreTMP is left in place.
        If sql.StartsWith("insert into finanziatoreTMP") Then Exit Sub
        Resume Next
    End Sub
End Module
