' Imports a spreadsheet of transactions into a per-workstation staging table and resolves its text
' columns to database ids before handing off to the posting form. The button handler rebuilds the
' table named after NomePc, fills it from the chosen Excel file and drops all-zero rows. It then
' refreshes the CollegamentoProgettiXls lookup of short project keys and runs a fixed sequence of
' UPDATE statements that fill the id columns from projects, currencies, offices, contacts and
' accounts. Order matters: project ids must be set before account ids, since accounts are matched
' within a project. Three error handlers decide whether a failing step ends the import, is
' silently skipped, or is reported and skipped.
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports ADODB
Imports System.Drawing.Printing
Imports System.Data.SqlClient

Partial Friend Class Avvio_utilities
    Inherits System.Windows.Forms.Form

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Errors are ignored for the DROP, so it does not stop the run when
        ' this workstation's table does not exist yet.
        On Error Resume Next
        sql = "DROP TABLE ImportaDaXlsMe" & NomePc

        cn.Execute(sql)
        ' From here until the project mapping is done, any error shows its message, closes the
        ' open recordsets and ends the import.
        On Error GoTo erroreimport


        ' The table is rebuilt on each run, so no rows from an earlier import remain; the NomePc
        ' suffix gives each workstation its own copy.
        sql = "CREATE TABLE ImportaDaXlsMe" & NomePc & " ("
        sql = sql & vbCrLf & "  IDAutonumber int NOT  NULL Identity (1,1) "
        sql = sql & vbCrLf & " , Id Int NULL"
        sql = sql & vbCrLf & " , Progetto nvarchar (25)  NULL"

        sql = sql & vbCrLf & " , DataTransazione [smalldatetime]  NULL"
        sql = sql & vbCrLf & " , DataReport [smalldatetime]  NULL"
        sql = sql & vbCrLf & " , DataDoc [smalldatetime]  NULL"
        sql = sql & vbCrLf & " , Conto nvarchar (25)  NULL"
        sql = sql & vbCrLf & " , Badge nvarchar (200)  NULL"
        sql = sql & vbCrLf & " , Description [nvarchar](200) NULL"
        sql = sql & vbCrLf & " , Ref_Nr [nvarchar](200) NULL"
        sql = sql & vbCrLf & " , Curr [nvarchar](5) NULL"
        sql = sql & vbCrLf & " , Dare Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , Avere Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , DareE Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , AvereE Decimal(18,2) NULL"
        sql = sql & vbCrLf & " , ContoCp nvarchar (255)  NULL"

        sql = sql & vbCrLf & " , BadgeCp nvarchar (255)  NULL"
        sql = sql & vbCrLf & " , SedeC nvarchar (255)  NULL"
        sql = sql & vbCrLf & " , SedeAdmin nvarchar (255)  NULL"

        ' These id columns start null and are filled by the UPDATE statements after the import.
        sql = sql & vbCrLf & " ,  idConto int null"
        sql = sql & vbCrLf & " ,  idContatto int null"
        sql = sql & vbCrLf & " ,  idContoCp int null"
        sql = sql & vbCrLf & " ,  idContattoCp int null"
        sql = sql & vbCrLf & " ,  idValuta int null"
        sql = sql & vbCrLf & " ,  idProgetto int null"
        sql = sql & vbCrLf & " ,  idSedeCompetenza int null"
        sql = sql & vbCrLf & " ,  idSedeAmm int null"

        sql = sql & vbCrLf & "  )"

        cn.Execute(sql)

        GestisciExcel.ApriFileExcel(CommonDialog1Open, NomeFile)
        ' If IsNt holds for the file name, the handler ends with the new table still empty and no
        ' rows read.
        If IsNt(NomeFile) Then
            Exit Sub
        End If

        ImportaRigheMe2018ConEuro()
        CloseExcel()


        ' A row is removed only when all four amounts are zero; a row with any null amount makes
        ' the condition unknown, so it stays.
        cn.Execute("delete from ImportaDaXlsMe" & NomePc & " where Dare = 0 and Avere = 0 and DareE = 0 and AvereE = 0 ")

        'Faccio la tabella dei progetti 
        sql = "select * from CollegamentoProgettiXls where titoloBreveXls = 'ONG'"
        ' Guarantees a mapping row for the key 'ONG' with the fixed id 10000001, which the account
        ' fallbacks below rely on; an existing row is overwritten, otherwise one is added.
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd1.EOF Then
            rrcd1.AddNew()
        End If
        rrcd1!id = 10000001
        rrcd1!titolobreve = "ONG"
        rrcd1!titoloBreveXls = "ONG"
        rrcd1.Update()
        rrcd1.Close()

        rrcd0.Open("select id, titolobreve from progetti", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Do While Not rrcd0.EOF
            ' The key is the first six characters of the short title with dashes, spaces and
            ' colons removed; for example, 'AB-12 3:X' gives 'AB-12 ' and then 'AB12'.
            Stringa = Strings.Left(rrcd0!titolobreve, 6)
            Stringa = Replace(Stringa, "-", "")
            Stringa = Replace(Stringa, " ", "")
            Stringa = Replace(Stringa, ":", "")
            Stringa = Trim(Stringa)

            sql = "select * from CollegamentoProgettiXls where titoloBreveXls = '" & Replace(Stringa, "'", "''") & "'"
            ' This is an upsert by key: an existing row is rewritten, so when two projects share a
            ' key, the one read last wins.
            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd1.EOF Then
                rrcd1.AddNew()
            End If
            rrcd1!id = rrcd0!id
            rrcd1!titolobreve = rrcd0!titolobreve
            rrcd1!titoloBreveXls = Stringa
            rrcd1.Update()
            rrcd1.Close()
            rrcd0.MoveNext()

        Loop
        rrcd0.Close()

        ' From here a failing statement is skipped without a message, and the next one runs.
        On Error GoTo erroreupdate
        ' A row whose project text has no key match gets null; if the key matches more than one
        ' mapping row, the statement fails and is skipped.
        sql = "UPDATE ImportaDaXlsMe" & NomePc & " set idprogetto = (Select id from CollegamentoProgettiXls where titoloBreveXls = ImportaDaXlsMe" & NomePc & ".progetto) where not progetto is null"
        cn.Execute(sql)

        ' This covers every row with a project, so its result replaces the one above; a row whose
        ' project matches no title keeps the match above. If more than one title matches, the whole
        ' statement fails and is skipped.
        sql = "UPDATE ImportaDaXlsMe" & NomePc & " set idprogetto = isnull((Select id from Progetti where titoloBreve like ImportaDaXlsMe" & NomePc & ".progetto), idprogetto) where not progetto is null "
        cn.Execute(sql)

        ' Each distinct unresolved project text is tried once more as a prefix of a short title,
        ' taking the id of the first project returned.
        sql = "select idprogetto, progetto from ImportaDaXlsMe" & NomePc & " where idprogetto = 0 or idprogetto is null group by idprogetto, progetto"
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Do While Not rrcd1.EOF
            sql = "select id from progetti where titolobreve like '" & Controlla_Likestringa(rrcd1!progetto) & "%'"
            rrcd2.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not rrcd2.EOF Then
                Dim cmdProgetto As New ADODB.Command
                cmdProgetto.ActiveConnection = cn
                ' Parameters keep the project text out of the SQL, and the length of 25 matches
                ' the Progetto column. Rows with a null project never satisfy the equality and
                ' stay unresolved.
                cmdProgetto.CommandText = "UPDATE ImportaDaXlsMe" & NomePc & " set idprogetto = ? where progetto = ? and (idprogetto = 0 or idprogetto is null)"
                cmdProgetto.Parameters.Append(cmdProgetto.CreateParameter("idprogetto", DataTypeEnum.adDouble, ParameterDirectionEnum.adParamInput, , rrcd2.Fields("id").Value))
                cmdProgetto.Parameters.Append(cmdProgetto.CreateParameter("progetto", DataTypeEnum.adVarWChar, ParameterDirectionEnum.adParamInput, 25, rrcd1.Fields("progetto").Value))
                cmdProgetto.Execute()
            End If
            rrcd2.Close()
            rrcd1.MoveNext()
        Loop
        rrcd1.Close()

        ' Currency and office lookups use exact equality: no match leaves null, and several
        ' matches make the statement fail and be skipped.
        sql = "UPDATE ImportaDaXlsMe" & NomePc & " set idValuta = (Select id from valute where descrizione = ImportaDaXlsMe" & NomePc & ".Curr) where not Curr is null"
        cn.Execute(sql)

        sql = "UPDATE ImportaDaXlsMe" & NomePc & " set idsedecompetenza = (Select idsede from elencosedi where città = ImportaDaXlsMe" & NomePc & ".SedeC) where not SedeC is null"
        cn.Execute(sql)

        sql = "UPDATE ImportaDaXlsMe" & NomePc & " set idSedeAmm = (Select idsede from elencosedi where città = ImportaDaXlsMe" & NomePc & ".SedeAdmin) where not SedeAdmin is null"
        cn.Execute(sql)

        ' From here a failing statement shows its error, and the run continues with the next one.
        On Error GoTo erroremessaggio

        ' A single pass replaces each pair of spaces with one, so four spaces become two, not one.
        sql = "UPDATE ImportaDaXlsMe" & NomePc & " set BADGE =Replace(BADGE, '  ',' ') where not Badge is null"
        cn.Execute(sql)

        sql = "UPDATE ImportaDaXlsMe" & NomePc & " set BADGECP =Replace(BADGECP, '  ',' ') where not BadgeCP is null"
        cn.Execute(sql)

        ' MAX keeps the subquery to one value when several companies match. It yields null when
        ' none match, which lets the Badge lookup below try those rows.
        sql = "UPDATE ImportaDaXlsMe" & NomePc & " set idContatto  = (Select  max(idcontatto)  from Contatti where nomesocietà like ImportaDaXlsMe" & NomePc & ".Badge) where not Badge is null"
        cn.Execute(sql)
        sql = "UPDATE ImportaDaXlsMe" & NomePc & " set idContattoCp = (Select  Max(idcontatto)  from Contatti where nomesocietà like ImportaDaXlsMe" & NomePc & ".BadgeCp) where not BadgeCp is null"
        cn.Execute(sql)

        ' Without MAX, several matching badges raise an error that is shown, and the whole
        ' statement is skipped.
        sql = "UPDATE ImportaDaXlsMe" & NomePc & " set idContatto  = (Select   idcontatto   from Contatti where Badge like ImportaDaXlsMe" & NomePc & ".Badge) where not Badge is null AND idContatto is NULL"
        cn.Execute(sql)
        sql = "UPDATE ImportaDaXlsMe" & NomePc & " set idContattoCp = (Select   idcontatto  from Contatti where Badge like ImportaDaXlsMe" & NomePc & ".BadgeCp) where not BadgeCp is null AND idContattoCp IS NULL"
        cn.Execute(sql)

        ' Accounts are matched within the row's project, so this depends on idprogetto having been
        ' set above; a row with a null idprogetto gets null.
        sql = "UPDATE ImportaDaXlsMe" & NomePc & " set idConto = (Select idconto from Conti "
        sql = sql & vbCrLf & "  where Contoreport like ImportaDaXlsMe" & NomePc & ".conto and idprogetto = ImportaDaXlsMe" & NomePc & ".idprogetto ) where not conto is null"
        cn.Execute(sql)


        On Error GoTo erroreupdate
        sql = "UPDATE ImportaDaXlsMe" & NomePc & " set idContocp = (Select idconto from Conti where Contoreport = ImportaDaXlsMe" & NomePc & ".contocp and idprogetto = ImportaDaXlsMe" & NomePc & ".idprogetto ) where not contocp is null"
        cn.Execute(sql)

        ' Rows still without an account fall back to accounts of the 'ONG' project id 10000001.
        ' This pair only reaches rows set to zero, while the pair below also reaches null.
        sql = "UPDATE ImportaDaXlsMe" & NomePc & " set idConto = (Select idconto from Conti where Contoreport = ImportaDaXlsMe" & NomePc & ".conto and idprogetto = 10000001 ) where not conto is null and idconto = 0"
        cn.Execute(sql)

        sql = "UPDATE ImportaDaXlsMe" & NomePc & " set idContocp = (Select idconto from Conti where Contoreport = ImportaDaXlsMe" & NomePc & ".contocp and idprogetto = 10000001 ) where not contocp is null and idcontocp = 0"
        cn.Execute(sql)


        sql = "UPDATE ImportaDaXlsMe" & NomePc & " set idConto = (Select idconto from Conti where Contoreport = ImportaDaXlsMe" & NomePc & ".conto and idprogetto = 10000001 ) where not conto is null and (idconto = 0 or idconto is null)"
        cn.Execute(sql)

        sql = "UPDATE ImportaDaXlsMe" & NomePc & " set idContocp = (Select idconto from Conti where Contoreport = ImportaDaXlsMe" & NomePc & ".contocp and idprogetto = 10000001 ) where not contocp is null and (idcontocp = 0 or idcontocp is null)"
        cn.Execute(sql)

        ' Hands over to the ContabilizzaPdSedeValEuro form and hides this one; reaching this point
        ' means every step ran, although some may have been skipped.
        TreatForms.LoadForm("ContabilizzaPdSedeValEuro", True)
        Me.Hide()
        Exit Sub

erroreimport:
        MsgBox(Err.Description)
        ' Only rrcd0 and rrcd1 are closed here; the handler then ends, leaving the table in
        ' whatever state the failure left it.
        If rrcd0.State = ObjectStateEnum.adStateOpen Then rrcd0.Close()
        If rrcd1.State = ObjectStateEnum.adStateOpen Then rrcd1.Close()
        Exit Sub
erroreupdate:
        ' Resume Next continues with the statement after the one that failed.
        Resume Next
erroremessaggio:
        MsgBox(Err.Description)
        Resume Next

    End Sub
End Class
