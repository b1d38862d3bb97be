' Schema and reference-data upgrade routines that change the database through the shared
' connection cn, building each statement in the shared string sql. Each routine either handles its
' own errors or ignores them, so that running it on a database that already has the change keeps
' going instead of stopping the upgrade. The two budget routines drop BudgetPFinONGDett and
' BudgetPFinONG and then recreate both tables, the second with a slightly different layout.
' CaricaSitgen10 adds or overwrites rows 91 to 106 of tabellacontiutili through the shared
' recordset rrcd1. It then recomputes IdConto1 from Conti and deletes any row without a
' description.
Imports Microsoft.VisualBasic.ControlChars
Imports ADODB
Imports System.Data.OleDb
Imports System.Math
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop

Partial Module ModUpdateDb


    ''' <summary>
    ''' Only drops TabellaContiUtiliChiusuraFE. With Resume Next, a table that is already gone
    ''' causes no error to surface.
    ''' </summary>
    Private Sub CreaTabellaChiusureFE()
        On Error Resume Next

        sql = " DROP TABLE TabellaContiUtiliChiusuraFE "
        cn.Execute(sql)

    End Sub
    Private Sub AggTabellaCostiDir()
        ' If a column already exists its ALTER fails and is skipped. The following UPDATEs still
        ' turn any NULLs to 0 in a column that was created earlier without this default.
        On Error Resume Next
        sql = " ALTER TABLE GruppiCoge Add CDir Bit Not Null Default 0 "
        cn.Execute(sql)
        sql = " ALTER TABLE GruppiCoge Add CFix Bit Not Null Default 0 "
        cn.Execute(sql)
        cn.Execute("UPDATE GruppiCoge Set CDir =0 WHERE CDir Is Null")
        cn.Execute("UPDATE GruppiCoge Set CFix =0 WHERE CFix Is Null")
        ' Flags as direct cost only the groups with IdMacro 4 whose IdGruppi falls between the
        ' text bounds, for example 'B.03' is in and 'B.08' is out. It never clears CDir on other
        ' rows.
        cn.Execute("UPDATE GruppiCoge Set CDir = 1 where  IdMacro = 4 And IdGruppi between 'B.01' and 'B.07'")
    End Sub

    ''' <summary>
    ''' All seven columns are added by one ALTER. If any one of them already exists, the whole
    ''' statement fails and none is added.
    ''' </summary>
    Private Sub CambiaAreeGeografiche()
        On Error GoTo errore
        sql = " ALTER TABLE areegeografiche add"
        sql += vbCrLf & " idstatoCoordinamento int NULL"
        sql += vbCrLf & " ,Coordinamento nvarchar(255) NULL"
        sql += vbCrLf & " ,idstatoSede int NULL"
        sql += vbCrLf & " ,Sede nvarchar(255) NULL"
        sql += vbCrLf & " ,idDipendenza int NULL"
        sql += vbCrLf & " ,Dipendenza nvarchar(255) NULL"
        sql += vbCrLf & " ,idstatoDipendenza int NULL"
        cn.Execute(sql)

        Exit Sub
errore:
        ' Resume Next goes back to the line after the failed Execute, which is Exit Sub, so the
        ' failure is silently dropped.
        Resume Next
    End Sub
    Private Sub CreaBudgetOng12()
        ' The drops run under Resume Next so that a missing table does not stop the routine. Any
        ' rows in these tables are lost, since both are rebuilt empty.
        On Error Resume Next
        sql = " DROP TABLE BudgetPFinONGDett "
        cn.Execute(sql)
        sql = " DROP TABLE BudgetPFinONG "
        cn.Execute(sql)

        ' From here on, a failing CREATE is shown and logged by the errore handler instead of
        ' being ignored.
        On Error GoTo errore

        ' Identity(1,1) is SQL Server syntax, so the IdNum of a fresh table starts at 1. Amount
        ' columns written without NULL or NOT NULL take the server's default nullability.
        sql = " CREATE TABLE BudgetPFinONGDett ("
        sql += vbCrLf & "IdNum INT Not NULL Identity(1,1)"
        sql += vbCrLf & " ,Anno Int NULL"
        sql += vbCrLf & " ,IsoVal nVarchar(5) NULL"
        sql += vbCrLf & " ,TassoIE Decimal (18,4) NULL"
        sql += vbCrLf & " ,IdProgetto INT NULL"
        sql += vbCrLf & " ,IdGruppo INT NULL"
        ' The default 0 lets inserts that leave out CDir still satisfy NOT NULL.
        sql += vbCrLf & " ,CDir Bit NOT NULL Default 0"
        sql += vbCrLf & " ,IdSede INT NULL"
        sql += vbCrLf & " ,Dare Decimal(18,2)"
        sql += vbCrLf & " ,Avere Decimal(18,2)"
        sql += vbCrLf & " ,Speso Decimal(18,2)"
        sql += vbCrLf & " ,SpesoCDONG Decimal(18,2)"
        sql += vbCrLf & " ,SpesoCIONG Decimal(18,2)"
        sql += vbCrLf & " ,SpesoONG Decimal(18,2)"
        sql += vbCrLf & " ,SpesoCDProgetti Decimal(18,2)"
        sql += vbCrLf & " ,SpesoCIProgetti Decimal(18,2)"
        sql += vbCrLf & " ,SpesoProgetti Decimal(18,2)"
        sql += vbCrLf & " ,SpesoOH Decimal (18,2) NULL"
        sql += vbCrLf & " ,SpesoOneriGiroConti Decimal (18,2) NULL"
        sql += vbCrLf & " ,BudgetCDProgettiRicevuti Decimal(18,2)"
        sql += vbCrLf & " ,BudgetCIProgettiRicevuti Decimal(18,2)"
        sql += vbCrLf & " ,BudgetOHRicevuti Decimal(18,2)"
        sql += vbCrLf & " ,Budget Decimal(18,2)"
        sql += vbCrLf & " ,BudgetONG Decimal(18,2)"
        sql += vbCrLf & " ,BudgetProgetti Decimal(18,2)"
        sql += vbCrLf & " ,BudgetOH Decimal(18,2)"
        sql += vbCrLf & " ,SpesoVal Decimal(18,2)"
        sql += vbCrLf & " ,SpesoCDONGVal Decimal(18,2)"
        sql += vbCrLf & " ,SpesoCIONGVal Decimal(18,2)"
        sql += vbCrLf & " ,SpesoONGVal Decimal(18,2)"
        sql += vbCrLf & " ,SpesoCDProgettiVal Decimal(18,2)"
        sql += vbCrLf & " ,SpesoCIProgettiVal Decimal(18,2)"
        sql += vbCrLf & " ,SpesoProgettiVal Decimal(18,2)"
        sql += vbCrLf & " ,SpesoOHVal Decimal (18,2) NULL"
        sql += vbCrLf & " ,SpesoOneriGiroContiVal Decimal (18,2) NULL"
        sql += vbCrLf & " ,BudgetCDProgettiRicevutiVal Decimal(18,2)"
        sql += vbCrLf & " ,BudgetCIProgettiRicevutiVal Decimal(18,2)"
        sql += vbCrLf & " ,BudgetOHRicevutiVal Decimal(18,2)"
        sql += vbCrLf & " ,BudgetVal Decimal(18,2)"
        sql += vbCrLf & " ,BudgetONGVal Decimal(18,2)"
        sql += vbCrLf & " ,BudgetProgettiVal Decimal(18,2)"
        sql += vbCrLf & " ,BudgetOHVal Decimal(18,2)"
        sql += vbCrLf & " )"
        cn.Execute(sql)
        ' The summary table has one numeric column per budget and spending total, with two
        ' exchange rates kept at 4 decimals and amounts at 2.
        sql = " CREATE TABLE BudgetPFinONG ("
        sql += vbCrLf & " IdNum Int Not NULL Identity(1,1)"
        sql += vbCrLf & " ,IdSede Int NULL"
        sql += vbCrLf & " ,IdProgetto Int NULL"
        sql += vbCrLf & " ,Anno Int NULL"
        sql += vbCrLf & " ,IsoVal nVarchar(5) NULL"
        sql += vbCrLf & " ,Budget Decimal (18,2) NULL"
        sql += vbCrLf & " ,BudgetONG Decimal (18,2) NULL"
        sql += vbCrLf & " ,BudgetPR Decimal (18,2) NULL"
        sql += vbCrLf & " ,BudgetOH Decimal (18,2) NULL"
        sql += vbCrLf & " ,BudgetCDRicevuti Decimal (18,2) NULL"
        sql += vbCrLf & " ,BudgetCIRicevuti Decimal (18,2) NULL"
        sql += vbCrLf & " ,BudgetOHRicevuti Decimal (18,2) NULL"
        sql += vbCrLf & " ,SpesoTotale Decimal (18,2) NULL"
        sql += vbCrLf & " ,SpesoDir Decimal (18,2) NULL"
        sql += vbCrLf & " ,SpesoIndir Decimal (18,2) NULL"
        sql += vbCrLf & " ,SpesoOh Decimal (18,2) NULL"
        sql += vbCrLf & " ,ProventiDonor Decimal (18,2) NULL"
        sql += vbCrLf & " ,ProventiOh Decimal (18,2) NULL"
        sql += vbCrLf & " ,ProventiDiversi Decimal (18,2) NULL"
        sql += vbCrLf & " ,TassoBudget Decimal (18,4) NULL"
        sql += vbCrLf & " ,TassoIE Decimal (18,4) NULL"
        sql += vbCrLf & " ,DifferenzeCambio Decimal (18,2) NULL"
        sql += vbCrLf & " ,BudgetTotalePrAttivi Decimal (18,2) NULL"
        sql += vbCrLf & " ,BudgetTotaleCDAttivi Decimal (18,2) NULL"
        sql += vbCrLf & " ,BudgetTotaleCIAttivi Decimal (18,2) NULL"
        sql += vbCrLf & " ,BudgetTotaleOHAttivi Decimal (18,2) NULL"
        sql += vbCrLf & " )"
        cn.Execute(sql)
        Exit Sub

' Shows the error, saves the failing SQL text through SalvaInTxtComando, then resumes at the next
' statement. So if the detail CREATE fails, the summary CREATE is still attempted.
errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next

    End Sub
    ''' <summary>
    ''' Same drop-and-recreate sequence as CreaBudgetOng12, but every amount column is declared NULL
    ''' explicitly, and the summary table gains BudgetRicevuti.
    ''' </summary>
    Private Sub CreaBudgetOng20()
        On Error Resume Next
        sql = " DROP TABLE BudgetPFinONGDett "
        cn.Execute(sql)
        sql = " DROP TABLE BudgetPFinONG "
        cn.Execute(sql)

        On Error GoTo errore

        sql = " CREATE TABLE BudgetPFinONGDett ("

        sql += vbCrLf & "  IdNum   int  IDENTITY(1,1) NOT NULL"
        sql += vbCrLf & " ,Anno   int  NULL"
        sql += vbCrLf & " ,IsoVal   nvarchar (5) NULL"
        sql += vbCrLf & " ,TassoIE   decimal (18,4) NULL"
        sql += vbCrLf & " ,IdProgetto   int  NULL"
        sql += vbCrLf & " ,IdGruppo   int  NULL"
        ' Unlike CreaBudgetOng12, CDir has no default here. Any insert into this table must
        ' therefore supply CDir, or it fails the NOT NULL rule.
        sql += vbCrLf & " ,CDir   bit  NOT NULL"
        sql += vbCrLf & " ,IdSede   int  NULL"
        sql += vbCrLf & " ,Dare   decimal (18,2) NULL"
        sql += vbCrLf & " ,Avere   decimal (18,2) NULL"
        sql += vbCrLf & " ,Speso   decimal (18,2) NULL"
        sql += vbCrLf & " ,SpesoCDONG   decimal (18,2) NULL"
        sql += vbCrLf & " ,SpesoCIONG   decimal (18,2) NULL"
        sql += vbCrLf & " ,SpesoONG   decimal (18,2) NULL"
        sql += vbCrLf & " ,SpesoCDProgetti   decimal (18,2) NULL"
        sql += vbCrLf & " ,SpesoCIProgetti   decimal (18,2) NULL"
        sql += vbCrLf & " ,SpesoProgetti   decimal (18,2) NULL"
        sql += vbCrLf & " ,SpesoOH   decimal (18,2) NULL"
        sql += vbCrLf & " ,SpesoOneriGiroConti   decimal (18,2) NULL"
        sql += vbCrLf & " ,BudgetCDProgettiRicevuti   decimal (18,2) NULL"
        sql += vbCrLf & " ,BudgetCIProgettiRicevuti   decimal (18,2) NULL"
        sql += vbCrLf & " ,BudgetOHRicevuti   decimal (18,2) NULL"
        sql += vbCrLf & " ,Budget   decimal (18,2) NULL"
        sql += vbCrLf & " ,BudgetONG   decimal (18,2) NULL"
        sql += vbCrLf & " ,BudgetProgetti   decimal (18,2) NULL"
        sql += vbCrLf & " ,BudgetOH   decimal (18,2) NULL"
        sql += vbCrLf & " ,SpesoVal   decimal (18,2) NULL"
        sql += vbCrLf & " ,SpesoCDONGVal   decimal (18,2) NULL"
        sql += vbCrLf & " ,SpesoCIONGVal   decimal (18,2) NULL"
        sql += vbCrLf & " ,SpesoONGVal   decimal (18,2) NULL"
        sql += vbCrLf & " ,SpesoCDProgettiVal   decimal (18,2) NULL"
        sql += vbCrLf & " ,SpesoCIProgettiVal   decimal (18,2) NULL"
        sql += vbCrLf & " ,SpesoProgettiVal   decimal (18,2) NULL"
        sql += vbCrLf & " ,SpesoOHVal   decimal (18,2) NULL"
        sql += vbCrLf & " ,SpesoOneriGiroContiVal   decimal (18,2) NULL"
        sql += vbCrLf & " ,BudgetCDProgettiRicevutiVal   decimal (18,2) NULL"
        sql += vbCrLf & " ,BudgetCIProgettiRicevutiVal   decimal (18,2) NULL"
        sql += vbCrLf & " ,BudgetOHRicevutiVal   decimal (18,2) NULL"
        sql += vbCrLf & " ,BudgetVal   decimal (18,2) NULL"
        sql += vbCrLf & " ,BudgetONGVal   decimal (18,2) NULL"
        sql += vbCrLf & " ,BudgetProgettiVal   decimal (18,2) NULL"
        sql += vbCrLf & " ,BudgetOHVal   decimal (18,2) NULL"
        sql += vbCrLf & " )"


        cn.Execute(sql)

        sql = " CREATE TABLE BudgetPFinONG ("
        sql += vbCrLf & " IdNum Int Not NULL Identity(1,1)"
        sql += vbCrLf & " ,IdSede Int NULL"
        sql += vbCrLf & " ,IdProgetto Int NULL"
        sql += vbCrLf & " ,Anno Int NULL"
        sql += vbCrLf & " ,IsoVal nVarchar(5) NULL"
        sql += vbCrLf & " ,Budget Decimal (18,2) NULL"
        sql += vbCrLf & " ,BudgetONG Decimal (18,2) NULL"
        sql += vbCrLf & " ,BudgetPR Decimal (18,2) NULL"
        sql += vbCrLf & " ,BudgetOH Decimal (18,2) NULL"
        sql += vbCrLf & " ,BudgetRicevuti Decimal (18,2) NULL"
        sql += vbCrLf & " ,BudgetCDRicevuti Decimal (18,2) NULL"
        sql += vbCrLf & " ,BudgetCIRicevuti Decimal (18,2) NULL"
        sql += vbCrLf & " ,BudgetOHRicevuti Decimal (18,2) NULL"
        sql += vbCrLf & " ,SpesoTotale Decimal (18,2) NULL"
        sql += vbCrLf & " ,SpesoDir Decimal (18,2) NULL"
        sql += vbCrLf & " ,SpesoIndir Decimal (18,2) NULL"
        sql += vbCrLf & " ,SpesoOh Decimal (18,2) NULL"
        sql += vbCrLf & " ,ProventiDonor Decimal (18,2) NULL"
        sql += vbCrLf & " ,ProventiOh Decimal (18,2) NULL"
        sql += vbCrLf & " ,ProventiDiversi Decimal (18,2) NULL"
        sql += vbCrLf & " ,TassoBudget Decimal (18,4) NULL"
        sql += vbCrLf & " ,TassoIE Decimal (18,4) NULL"
        sql += vbCrLf & " ,DifferenzeCambio Decimal (18,2) NULL"
        sql += vbCrLf & " ,BudgetTotalePrAttivi Decimal (18,2) NULL"
        sql += vbCrLf & " ,BudgetTotaleCDAttivi Decimal (18,2) NULL"
        sql += vbCrLf & " ,BudgetTotaleCIAttivi Decimal (18,2) NULL"
        sql += vbCrLf & " ,BudgetTotaleOHAttivi Decimal (18,2) NULL"
        sql += vbCrLf & " )"
        cn.Execute(sql)
        Exit Sub

errore:
        ' Same handling as in CreaBudgetOng12: message, saved SQL, then the next statement runs.
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next

    End Sub

    ''' <summary>
    ''' Each column is added in its own ALTER, so if one of them already exists, only that statement
    ''' fails and the other is still added.
    ''' </summary>
    Private Sub AggBudgetOng()
        On Error Resume Next
        sql = " ALTER TABLE BudgetPFinONG ADD"
        sql += vbCrLf & "  BudgetOH Decimal (18,2) NULL"
        cn.Execute(sql)
        sql = " ALTER TABLE BudgetPFinONG ADD"
        sql += vbCrLf & " DifferenzeCambio Decimal (18,2) NULL"
        cn.Execute(sql)
    End Sub

    Private Sub CaricaSitgen10()
        On Error Resume Next

        ' Each id from 91 to 106 is processed in turn, and its row is either created or
        ' overwritten.
        For i = 91 To 106
            With rrcd1

                ' A keyset cursor with pessimistic locking opens the single row for this id so
                ' that it can be edited in place.
                .Open("SELECT * FROM tabellacontiutili where id = " & i, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' EOF means no row has this id yet. A new row is appended and given the id
                ' explicitly.
                If .EOF Then
                    .AddNew()
                    .Fields("id").Value = i
                End If

                ' Both account fields are reset before the per-id values are applied. As a result,
                ' ids 93 to 95, which set only IdConto, end with IdConto1 = 0 until the UPDATE
                ' after the loop.
                .Fields("IdConto").Value = 0
                .Fields("IdConto1").Value = 0

                ' The tests are separate Ifs rather than ElseIf, but since each compares i to a
                ' different constant, at most one branch runs per row.
                If i = 91 Then
                    .Fields("Description").Value = "Costi LOCO da ripartire"
                    .Fields("IdConto").Value = 0
                    .Fields("IdConto1").Value = 499001
                End If


                If i = 92 Then
                    .Fields("Description").Value = "Costi Italia Da Ripartire"
                    .Fields("IdConto").Value = 0
                    .Fields("IdConto1").Value = 498001
                End If

                If i = 93 Then
                    .Fields("Description").Value = "Proventi Apporto Donor"
                    ' IdConto comes from Id_ContoIntroiti, and the same call is made for ids 93,
                    ' 94 and 95.
                    .Fields("IdConto").Value = Id_ContoIntroiti()
                End If

                If i = 94 Then
                    .Fields("Description").Value = "Proventi Apporto Cofin"
                    .Fields("IdConto").Value = Id_ContoIntroiti()
                End If

                If i = 95 Then
                    .Fields("Description").Value = "Proventi Progetti Realizzati"
                    .Fields("IdConto").Value = Id_ContoIntroiti()
                End If

                If i = 96 Then
                    .Fields("Description").Value = "Rec. Quote Str./Proventi Apporto Ong Forfait"
                    ' This row has a nonzero IdConto, so the IdConto1 set next is later replaced
                    ' by the UPDATE after the loop.
                    .Fields("IdConto").Value = 10004728
                    .Fields("IdConto1").Value = 782001
                End If


                If i = 97 Then
                    .Fields("Description").Value = "OH Recupero quote struttura"
                    .Fields("IdConto").Value = 10042050
                    .Fields("IdConto1").Value = 1281001
                End If

                If i = 98 Then
                    .Fields("Description").Value = "G/C Chiusure Pogetti"
                    .Fields("IdConto").Value = 10008407
                    .Fields("IdConto1").Value = 854001
                End If


                If i = 99 Then
                    .Fields("Description").Value = "CONTO TRANSITO G/C TRA PROGETTI"
                    .Fields("IdConto").Value = 10001082
                    .Fields("IdConto1").Value = 561001
                End If
                If i = 100 Then
                    .Fields("Description").Value = "Sopravvenienze attive"
                    .Fields("IdConto").Value = 0
                    .Fields("IdConto1").Value = 405001
                End If
                If i = 101 Then
                    .Fields("Description").Value = "Sopravvenienze passive"
                    .Fields("IdConto").Value = 0
                    .Fields("IdConto1").Value = 447001
                End If
                If i = 102 Then
                    .Fields("Description").Value = "Altre Sopravvenienze attive"
                    .Fields("IdConto").Value = 0
                    .Fields("IdConto1").Value = 452001
                End If
                If i = 103 Then
                    .Fields("Description").Value = "Abbuoni e arrotondamenti passivi"
                    .Fields("IdConto").Value = 0
                    .Fields("IdConto1").Value = 708001
                End If
                If i = 104 Then
                    .Fields("Description").Value = "Chiusura costi SC"
                    .Fields("IdConto").Value = 0
                    .Fields("IdConto1").Value = 870001
                End If
                If i = 105 Then
                    .Fields("Description").Value = "Spese da allocare"
                    .Fields("IdConto").Value = 0
                    .Fields("IdConto1").Value = 1496001
                End If
                If i = 106 Then
                    .Fields("Description").Value = "Prestito di personale a progetti"
                    .Fields("IdConto").Value = 0
                    .Fields("IdConto1").Value = 399001
                End If

                ' Update writes the new or changed row. Close is required before the next
                ' iteration calls Open again on the same rrcd1.
                .Update()
                .Close()
            End With
        Next
        ' For every row with IdConto > 0, not only ids 91 to 106, IdConto1 is replaced by the
        ' IdGruppoCoge of the matching Conti row. For example, id 96 loses 782001 and takes the
        ' group of account 10004728. If no Conti row matches, the subquery yields NULL. Rows with
        ' IdConto 0, such as 91, keep their fixed IdConto1.
        cn.Execute("UPDATE tabellacontiutili SET IdConto1 = (SELECT IdGruppoCoge from Conti where IdConto = tabellacontiutili.idConto) WHERE IdConto > 0 ")
        ' Removes any row that has no description. Rows 91 to 106 always receive one in the loop
        ' above, so only other rows in the table can be deleted here.
        cn.Execute("DELETE FROM tabellacontiutili where Description IS NULL")
    End Sub



End Module
