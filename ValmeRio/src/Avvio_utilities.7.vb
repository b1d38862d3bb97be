' Imports and two event-level routines for a form that loads spreadsheet rows into a SQL Server
' staging table and shows a per-branch summary grid. The Button4 handler drops and recreates a
' staging table whose name ends in NomePc, loads a spreadsheet into it and drops rows with no
' amounts. It then fills each empty id column by matching the row's text against Progetti,
' Contatti, valute, elencosedi and Conti, and finally hands off to ContabilizzaPdSedeMe.
' Ridimensiona loads branch totals from partitadoppia into DataGridD. Both routines share the
' form-level sql string and connections, and the recordsets rrcd0, rrcd1 and rrcd2 are reopened
' and closed for each use.
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop
Imports excel = Microsoft.Office.Interop.Excel

Imports ADODB
Imports System.Data.OleDb
Partial Class Avvio_utilities
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Project ids must be resolved before accounts, because the Conti lookups further down join on
    ''' the row's idprogetto.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        ' Resume Next lets the DROP fail silently when the table does not exist yet. GoTo 0 then
        ' makes a failing CREATE raise normally.
        On Error Resume Next
        sql = "DROP TABLE ImportaDaXlsMe" & NomePc

        cn.Execute(sql)
        On Error GoTo 0

        ' Suffixing the table name with NomePc keeps runs with different NomePc values in separate
        ' tables.
        sql = "CREATE TABLE ImportaDaXlsMe" & NomePc & " ("
        sql = sql & vbCrLf & _
        "  IDAutonumber int NOT  NULL Identity (1,1) "

        sql = sql & vbCrLf & _
        " , Id Int NULL"

        sql = sql & vbCrLf & _
        " , Progetto nvarchar (25)  NULL"
        sql = sql & vbCrLf & _
                  " , DataTransazione [smalldatetime]  NULL"

        sql = sql & vbCrLf & _
                  " , DataReport [smalldatetime]  NULL"
        sql = sql & vbCrLf & _
                  " , DataDoc [smalldatetime]  NULL"
        sql = sql & vbCrLf & _
                  " , Conto nvarchar (25)  NULL"
        sql = sql & vbCrLf & _
                  " , Badge nvarchar (200)  NULL"
        sql = sql & vbCrLf & _
                                 " , Description [nvarchar](200) NULL"

        sql = sql & vbCrLf & _
                  " , Ref_Nr [nvarchar](200) NULL"

        sql = sql & vbCrLf & _
                  " , Curr [nvarchar](5) NULL"
        sql = sql & vbCrLf & _
                  " , Dare Decimal(18,2) NULL"

        sql = sql & vbCrLf & _
                  " , Avere Decimal(18,2) NULL"

        sql = sql & vbCrLf & _
             " , ContoCp nvarchar (255)  NULL"
        sql = sql & vbCrLf & _
                  " , BadgeCp nvarchar (255)  NULL"

        sql = sql & vbCrLf & _
                                 " , SedeC nvarchar (255)  NULL"

        sql = sql & vbCrLf & _
                                 " , SedeAdmin nvarchar (255)  NULL"


        ' These id columns start out null and are filled only by the UPDATE statements after the
        ' import.
        sql = sql & vbCrLf & _
        " ,  idConto int null"

        sql = sql & vbCrLf & _
                  " ,  idContatto int null"

        sql = sql & vbCrLf & _
        " ,  idContoCp int null"

        sql = sql & vbCrLf & _
                 " ,  idContattoCp int null"

        sql = sql & vbCrLf & _
        " ,  idValuta int null"
        sql = sql & vbCrLf & _
                  " ,  idProgetto int null"
        sql = sql & vbCrLf & _
    " ,  idSedeCompetenza int null"
        sql = sql & vbCrLf & _
" ,  idSedeAmm int null"

        sql = sql & vbCrLf & _
                  "  )"


        cn.Execute(sql)

        ' When IsNt flags NomeFile, the handler leaves with the freshly created table still empty.
        ApriFileExcel(CommonDialog1Open, NomeFile)
        If IsNt(NomeFile) Then Exit Sub
        importaRigheMe2018()

        CloseExcel()

        ' Rows with a null Dare or Avere survive, because a comparison with null is never true.
        cn.Execute("delete from ImportaDaXlsMe" & NomePc & " where Dare = 0 and Avere = 0 ")

        ' Makes sure a mapping row with key 'ONG' and id 10000001 exists, overwriting it with the
        ' same values if present. Project 10000001 is the fallback used for account matching
        ' below.
        sql = "select * from CollegamentoProgettiXls where titoloBreveXls = 'ONG'"
        With rrcd1
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If .EOF Then .AddNew()
            .Fields("id").Value = 10000001
            .Fields("titolobreve").Value = "ONG"
            .Fields("titoloBreveXls").Value = "ONG"
            .Update()
            .Close()
        End With

        ' Builds a mapping key for each project from the first six characters of its short title,
        ' stripped of hyphens, spaces and colons. For example, "AB-12 Progetto" gives "AB-12 ",
        ' which becomes "AB12". If two projects share a key, the later one in recordset order
        ' overwrites the mapping row's id.
        rrcd0.Open("select id, titolobreve from progetti", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Do Until rrcd0.EOF

            Stringa = Strings.Left(rrcd0.Fields("titolobreve").Value, 6)

            Stringa = Replace(Stringa, "-", "")
            Stringa = Replace(Stringa, " ", "")
            Stringa = Replace(Stringa, ":", "")
            Stringa = Trim(Stringa)

            ' Doubling single quotes keeps titles containing an apostrophe from breaking the
            ' literal.
            sql = "select * from CollegamentoProgettiXls where titoloBreveXls = '" & Replace(Stringa, "'", "''") & "'"
            With rrcd1
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                If .EOF Then .AddNew()
                .Fields("id").Value = rrcd0.Fields("id").Value
                .Fields("titolobreve").Value = rrcd0.Fields("titolobreve").Value
                .Fields("titoloBreveXls").Value = Stringa
                .Update()
                .Close()
            End With

            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        ' From here on, a failing statement jumps to L0, which resumes at the next line, so a
        ' failed step leaves its columns unchanged.
        On Error GoTo L0
        ' First pass: an exact match of the row's progetto against the mapping keys built above.
        sql = " UPDATE ImportaDaXlsMe" & NomePc & " set idprogetto = (Select id from CollegamentoProgettiXls where titoloBreveXls = ImportaDaXlsMe" & NomePc & ".progetto) where not progetto is null"

        cn.Execute(sql)

        ' This overwrites the previous match for every row whose project matches a short title. If any subquery returns
        ' more than one row, SQL Server rejects the whole statement, and the earlier result stays.
        sql = " UPDATE ImportaDaXlsMe" & NomePc & " set idprogetto = isnull((Select id from Progetti where titoloBreve like ImportaDaXlsMe" & NomePc & ".progetto), idprogetto) where not progetto is null "

        cn.Execute(sql)

        With rrcd1
            ' Only rows still without a project are picked up, one per distinct progetto text.
            ' Each is matched to the first Progetti row whose title starts with that text, and the
            ' id is applied to every row sharing that text.
            sql = "select idprogetto, progetto from ImportaDaXlsMe" & NomePc & " where idprogetto = 0 or idprogetto is null group by idprogetto, progetto"
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            Do Until .EOF
                sql = "select id from progetti where titolobreve like '" & Controlla_Likestringa(.Fields("progetto").Value) & "%'"
                rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If rrcd2.EOF = False Then
                    ' The project id and the text are passed as parameters, so a new Command is
                    ' built for each distinct value.
                    Dim cmdProgetto As New ADODB.Command
                    cmdProgetto.ActiveConnection = cn
                    cmdProgetto.CommandText = "update ImportaDaXlsMe" & NomePc & " set idprogetto = ? where (idprogetto = 0 or idprogetto is null) and progetto = ?"
                    cmdProgetto.Parameters.Append(cmdProgetto.CreateParameter("idprogetto", DataTypeEnum.adDouble, ParameterDirectionEnum.adParamInput, , rrcd2.Fields("id").Value))
                    cmdProgetto.Parameters.Append(cmdProgetto.CreateParameter("progetto", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, 25, .Fields("progetto").Value))
                    cmdProgetto.Execute()
                End If
                rrcd2.Close()
                .MoveNext()
            Loop
            .Close()
        End With
        On Error GoTo L0

        ' The UPDATE at 193 recomputes idContatto with max(), overwriting this result for every
        ' row with a Badge, including setting it to null when nothing matches.
        sql = "UPDATE ImportaDaXlsMe" & NomePc & _
         " set IdContatto = (Select IdContatto from Contatti where Nomesocietà like ImportaDaXlsMe" & NomePc & ".Badge)" & _
  " where not Badge is null "

        cn.Execute(sql)

        sql = "UPDATE ImportaDaXlsMe" & NomePc & " set idValuta = (Select id from valute where descrizione = ImportaDaXlsMe" & NomePc & ".Curr) where not Curr is null"

        cn.Execute(sql)

        sql = " UPDATE ImportaDaXlsMe" & NomePc & " set idsedecompetenza = (Select idsede from elencosedi where città = ImportaDaXlsMe" & NomePc & ".SedeC) where not SedeC is null"

        cn.Execute(sql)

        sql = " UPDATE ImportaDaXlsMe" & NomePc & " set idSedeAmm = (Select idsede from elencosedi where città = ImportaDaXlsMe" & NomePc & ".SedeAdmin) where not SedeAdmin is null"

        cn.Execute(sql)

        ' Normalizes company names in Contatti itself, not just in the staging table. Each
        ' statement makes a single pass, so four spaces become two, not one.
        sql = "UPDATE Contatti set NomeSocietà =Replace(NomeSocietà, '  ',' ') "
        cn.Execute(sql)
        ' Replaces a space followed by a non-breaking space (ChrW 160) with one ordinary space.
        sql = "Update contatti set Nomesocietà = Replace (NomeSocietà,' " & ChrW(160) & "', ' ') "
        cn.Execute(sql)

        ' max(idcontatto) picks the highest id when several contacts match, so the subquery
        ' returns one value instead of raising an error.
        sql = "UPDATE ImportaDaXlsMe" & NomePc & _
        " set idContatto  = (Select  max(idcontatto)  from Contatti where nomesocietà like ImportaDaXlsMe" & NomePc & ".Badge) where not Badge is null"
        cn.Execute(sql)
        sql = "UPDATE ImportaDaXlsMe" & NomePc & _
               " set idContattoCp = (Select  Max(idcontatto)  from Contatti where nomesocietà like ImportaDaXlsMe" & NomePc & ".BadgeCp) where not BadgeCp is null"
        cn.Execute(sql)

        ' Fallback that tries Contatti.Badge, only for rows that found no company-name match.
        sql = "UPDATE ImportaDaXlsMe" & NomePc & _
        " set idContatto  = (Select   max(idcontatto)   from Contatti where Badge like ImportaDaXlsMe" & NomePc & _
        ".Badge) where not Badge is null AND idContatto IS NULL"
        cn.Execute(sql)

        sql = "UPDATE ImportaDaXlsMe" & NomePc & _
        " set idContattoCp = (Select   max(idcontatto)  from Contatti where Badge like ImportaDaXlsMe" & NomePc & _
        ".BadgeCp) where not BadgeCp is null AND idContattoCp IS NULL"
        cn.Execute(sql)

        ' During the next statement, an error shows its message through L1 before execution
        ' continues.
        On Error GoTo L1

        ' Matches the account within the row's own project, using LIKE on Contoreport.
        sql = "UPDATE ImportaDaXlsMe" & NomePc & " set idConto = (Select idconto from Conti "

        sql = sql & vbCrLf & _
                  " where Contoreport like ImportaDaXlsMe" & NomePc & ".conto and idprogetto = ImportaDaXlsMe" & NomePc & ".idprogetto ) where not conto is null"



        cn.Execute(sql)

        On Error GoTo L0

        sql = "UPDATE ImportaDaXlsMe" & NomePc & " set idContocp = (Select idconto from Conti where Contoreport = ImportaDaXlsMe" & NomePc & ".contocp and idprogetto = ImportaDaXlsMe" & NomePc & ".idprogetto ) where not contocp is null"

        cn.Execute(sql)

        ' Fallback to the shared project 10000001. This statement only reaches ids equal to 0; the
        ' pair at 235 and 239 also covers nulls.
        sql = "UPDATE ImportaDaXlsMe" & NomePc & " set idConto = (Select idconto from Conti where Contoreport = ImportaDaXlsMe" & NomePc & ".conto and idprogetto = 10000001 ) where not conto is null and idconto = 0"

        cn.Execute(sql)

        sql = "UPDATE ImportaDaXlsMe" & NomePc & " set idContocp = (Select idconto from Conti where Contoreport = ImportaDaXlsMe" & NomePc & ".contocp and idprogetto = 10000001 ) where not contocp is null and idcontocp = 0"

        cn.Execute(sql)

        sql = "UPDATE ImportaDaXlsMe" & NomePc & " set idConto = (Select idconto from Conti where Contoreport = ImportaDaXlsMe" & NomePc & ".conto and idprogetto = 10000001 ) where not conto is null and (idconto = 0 or idconto is null)"

        cn.Execute(sql)

        sql = "UPDATE ImportaDaXlsMe" & NomePc & " set idContocp = (Select idconto from Conti where Contoreport = ImportaDaXlsMe" & NomePc & ".contocp and idprogetto = 10000001 ) where not contocp is null and (idcontocp = 0 or idcontocp is null)"

        cn.Execute(sql)

        ' Processing continues in ContabilizzaPdSedeMe, and this form is hidden, not closed.
        ContabilizzaPdSedeMe.Show()

        Me.Hide()

        Exit Sub
' Generic handler: the error is ignored and execution resumes after the failing statement.
L0:
        Resume Next
' Same as L0, but shows the error text first.
L1:
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Shows, per branch city, the latest transaction date, the highest transaction number and the
    ''' transaction count from partitadoppia, ordered by count descending, then branch, then date.
    ''' </summary>
    Private Sub Ridimensiona()

        sql = " SELECT"
        sql = sql & vbCrLf & _
        " E.Città AS Branch, MAX(P.DataTransazione) AS MaxDate, MAX(P.NumeroTransazione) AS MaxNumber, COUNT(P.IDTransazione) AS Quant"
        sql = sql & vbCrLf & _
        " FROM elencosedi AS E INNER JOIN partitadoppia AS P ON E.IdSede = P.IdSede"
        sql = sql & vbCrLf & _
                 "Group BY"
        sql = sql & vbCrLf & _
                 "  Città  "
        sql = sql & vbCrLf & _
                "Order BY"
        sql = sql & vbCrLf & _
                " Quant Desc" & ",  Branch  "
        sql = sql & vbCrLf & _
                 " , MaxDate "

        ' cs1 must be opened here before CreateCommand uses it, and it is released through
        ' Cs_close after loading.
        Call Apri_Cs1()
        On Error GoTo L0
        Dim DtD As New DataTable
        CommandD = cs1.CreateCommand
        CommandD.CommandText = sql
        DtD.Clear()
        ' The reader's rows are copied into DtD, so the grid no longer needs the connection once
        ' this line returns.
        DtD.Load(CommandD.ExecuteReader)
        CommandD.Dispose()
        DataGridD.InitializeLifetimeService()

        Dim bindingSourceD As New BindingSource(DtD, Nothing)
        DataGridD.ReadOnly = False
        DataGridD.DataSource = bindingSourceD
        If Not DataGridD.DataSource Is Nothing Then

            ' Every column gets an autofilter header cell and a fixed pixel-based font.
            For Each column As DataGridViewColumn In DataGridD.Columns

                ' Copy the DataGridView column HeaderCell into a new DataGridViewAutoFilterColumnHeaderCell to add the filter list button.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)

            Next
        End If
        DataGridD.AutoResizeColumns()
        DataGridD.RowTemplate.Height = 19
        CommandD.Cancel()
        Cs_close(cs1, CommandD)
        InitializeDataGridView(DataGridD)
        ' Going by the SELECT order, columns 2 and 3 are MaxNumber and Quant. They get thousands
        ' separators and right alignment.
        For i = 2 To 3

            DataGridD.Columns(i).DefaultCellStyle.Format = "#,##0"
            DataGridD.Columns(i).Width = 70
            DataGridD.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Next i
        ' Column 1 is MaxDate, centered at the same width.
        For i = 1 To 1

            DataGridD.Columns(i).Width = 70
            DataGridD.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        Next i

        Exit Sub
' On failure the message is shown, the query text is saved through SalvaInTxtComando, and
' execution resumes at the next statement.
L0:
        MsgBox(Err.Description)
        SalvaInTxtComando((sql))
        Resume Next

    End Sub

End Class
