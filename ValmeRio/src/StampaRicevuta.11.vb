' Builds SQL text against the double-entry ledger table named by NomeContabilità, for cash reports
' of a project or of one competence site. StampaSpesoNonLoco drops and recreates the
' PreparaStampaNonLoco view on the shared connection cn. The functions return fragments that start
' at " FROM " and carry the whole WHERE clause, so a caller puts its own SELECT list in front.
' They read shared module state (NomeContabilità, Id_Progetto, S_Unione with its union strings,
' DataRep and the StringaData formatter), so that state must be set before a call. Most builders
' come in pairs: the plain form filters by project, and the ...Sede form takes C_Sede and filters
' by idsedecompetenza instead.
Imports System.Data.OleDb
Imports ADODB
Imports System.Drawing.Printing
Imports System.Management
Partial Module StampaRicevuta

    ''' <summary>
    ''' Recreates PreparaStampaNonLoco with the period's ledger lines for the current project,
    ''' leaving out lines already in PreparaStampaLoco and whole opening or closing transactions.
    ''' SiNo picks the date column: True filters on DataReport, False on DataTransazione.
    ''' </summary>
    Public Sub StampaSpesoNonLoco(ByRef Nome_tabella As String, ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date, ByRef DataFine As Date, ByRef DataInizio As Date, Optional ByRef SiNo As Boolean = False)
        ' When IsNt holds for SiNo it is forced to True, which switches the date filter below to
        ' DataReport.
        If IsNt(SiNo) Then
            SiNo = True
        End If
        ' Errors are ignored from here until EH is armed, so dropping a view that does not exist
        ' yet does not stop the rebuild; the same holds for every step that builds the text.
        On Error Resume Next
        sql = "drop view PreparaStampaNonLoco"
        cn.Execute(sql)
        ' Falls back to the Partitadoppia table when IsNt holds for the ledger name; the fallback
        ' stays in the shared variable for later callers.
        If IsNt(NomeContabilità) Then
            NomeContabilità = "Partitadoppia"
        End If

        sql = " CREATE VIEW [PreparaStampaNonLoco] AS "
        sql = sql + vbNewLine + " SELECT TOP 100 PERCENT "
        sql = sql + vbNewLine + " a.IDConto, "
        sql = sql + vbNewLine + " a.idValuta, "
        ' The period bounds and the report currency are written into every row as constants, so
        ' readers of the view get them without being passed them again.
        sql = sql + StringaData(DataInizio) + " as DataInizio, "
        sql = sql + StringaData(DataFine) + " as datafine, "
        sql = sql & Id_Valuta & " as idValutaReport, "
        sql = sql + vbNewLine + " a.NumeroTransazione, "
        sql = sql + vbNewLine + " a.idprogettorendiconto, "
        sql = sql + vbNewLine + " a.idsedecompetenza, "
        sql = sql + vbNewLine + " a.datatransazione, "
        sql = sql + vbNewLine + " a.DataReport, "
        sql = sql + vbNewLine + " a.description, "
        sql = sql + vbNewLine + " a.Ref_Nr, "
        ' Net amount per line, rounded to two decimals: deposits minus withdrawals, and
        ' DareRendiconto minus AvereRendiconto for the report figure; e.g. 150.00 in and 40.50 out
        ' gives 109.50, and a pure withdrawal comes out negative. The aliases keep the
        ' importoDepositi and eurodepositi names for these net values.
        sql = sql + vbNewLine + " cast((a.importoDepositi-"
        sql = sql + vbNewLine + " a.importoprelievi)  AS decimal(18, 2)) as importoDepositi,"
        sql = sql + vbNewLine + " cast((a.DareRendiconto-"
        sql = sql + vbNewLine + " a.AvereRendiconto)  AS decimal(18, 2)) as eurodepositi,"
        sql = sql + vbNewLine + " a.idTransazione "
        sql = sql + vbNewLine + " FROM "
        ' The ledger gets the alias A, which every filter and subquery below relies on.
        sql = sql + vbNewLine + " " + NomeContabilità + " as A"
        sql = sql + vbNewLine + " where "
        sql = sql + vbNewLine + " (A."
        If SiNo = True Then
            sql = sql + vbNewLine + "DataReport"
        Else
            sql = sql + vbNewLine + "DataTransazione"
        End If

        sql = sql + vbNewLine + " Between "
        sql = sql + StringaData(DataInizio)
        sql = sql + vbNewLine + " and "
        sql = sql + StringaData(DataFine)
        sql = sql + vbNewLine + " And"
        sql = sql + vbNewLine + " ("
        ' Project filter; when S_Unione is set, Stringa_UnioneP is appended inside the same
        ' parentheses with its table name rewritten to the alias A, e.g. a fragment " or
        ' Partitadoppia.idprogetto = 7" becomes " or A.idprogetto = 7".
        sql = sql + vbNewLine + " idprogetto = " & Id_Progetto

        If S_Unione = True Then
            sql = sql & Replace(Stringa_UnioneP, "Partitadoppia", "A")
        End If

        sql = sql + vbNewLine + " )"
        ' Leaves out any transaction that PreparaStampaLoco already holds for the same site, so a
        ' line appears in at most one of the two views; PreparaStampaLoco must exist when this
        ' CREATE VIEW runs.
        sql = sql + vbNewLine + ") AND (NOT EXISTS"
        sql = sql + vbNewLine + " (SELECT  *"
        sql = sql + vbNewLine + " FROM  PreparaStampaLoco AS B "
        sql = sql + vbNewLine + " WHERE B.NumeroTransazione = A.NumeroTransazione and b.idsede = a.idsede "
        sql = sql + vbNewLine + "  ))  "

        ' Drops whole transactions, matched on NumeroTransazione and idsede, if any of their lines
        ' posts to the opening account or either closing account, so carry-over entries stay out
        ' of the view.
        sql = sql + vbNewLine + " and (NOT EXISTS"
        sql = sql + vbNewLine + " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql + vbNewLine + "  WHERE"
        sql = sql + vbNewLine + " B.NumeroTransazione = A.NumeroTransazione"
        sql = sql + vbNewLine + " and B.idsede = A.idsede"
        sql = sql + vbNewLine + " and ("
        sql = sql + vbNewLine + " b.idconto = " & Id_contoApertura()
        sql = sql + vbNewLine + " or"
        sql = sql + vbNewLine + " b.idconto = " & Id_contoChiusuraP()
        sql = sql + vbNewLine + " or"
        sql = sql + vbNewLine + " b.idconto = " & Id_contoChiusuraE()
        sql = sql + vbNewLine + " )))  "
        ' Only the CREATE is reported: a failure shows the database message, and Resume Next then
        ' lands on Exit Sub.
        On Error GoTo EH
        cn.Execute(sql)
        Exit Sub
EH:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Returns the FROM/WHERE tail for project lines in the period that carry a contact whose
    ''' idstato is above 1 and whose transaction also has a master-3 line in a group matching
    ''' C.IV.%.2; e.g. group 'C.IV.1.2' qualifies while 'C.IV.1.1' does not. The caller may refer to
    ''' the ledger as P and to contatti.
    ''' </summary>
    Function StringaPagatiLocoFornitori(ByRef DataInizio As Date, ByRef DataFine As Date) As String
        If IsNt(NomeContabilità) Then
            NomeContabilità = "Partitadoppia"
        End If

        Dim sqd = " FROM "
        sqd = sqd & " " & NomeContabilità & " P"
        sqd = sqd + vbNewLine + " inner join contatti on contatti.idcontatto = P.idcontatto"

        sqd += vbNewLine & " where "
        ' DataRep picks the date column; the fragment built so far is moved behind a leading line
        ' break, which leaves the SQL unchanged.
        If DataRep = False Then
            sqd = vbNewLine & sqd + " ( P.datatransazione "
        Else
            sqd = vbNewLine & sqd + " ( P.DataReport"
        End If

        ' Both bounds are inclusive, as Between is in SQL.
        sqd += "       Between " + StringaData(DataInizio) & " And " & StringaData(DataFine) & ") " '-- 20240523 chiusura aggiunta 21052024
        sqd = sqd & vbNewLine & " AND "
        sqd = sqd & " (idprogettorendiconto = " & Id_Progetto
        ' Stringa_Unione is appended unchanged inside the parentheses opened on
        ' idprogettorendiconto, so it extends the project test.
        If S_Unione Then
            sqd = sqd & Stringa_Unione
        End If
        sqd = sqd & vbNewLine & ") "
        sqd += vbNewLine + " AND ("
        ' The inner join already drops lines without a matching contact; this also needs
        ' idcontatto above zero and a contact state above 1, the opposite of the idstato = 1 test
        ' in StringaLocoExpSal.
        sqd += vbNewLine + " P.idcontatto >0 and contatti.idstato > 1"
        sqd += vbNewLine + ")"
        sqd += vbNewLine + " and "
        sqd += vbNewLine & " ( "
        sqd += vbNewLine + "EXISTS"
        sqd += vbNewLine & " ("
        ' The correlated check ties the cash line to P by NumeroTransazione and IdSede together,
        ' so a transaction number only matches within the same site.
        sqd = sqd + " SELECT  c.idconto FROM  " & NomeContabilità & " AS C "
        sqd += vbNewLine & " INNER JOIN conti ON c.IDConto = conti.IdConto"
        sqd += vbNewLine & " left JOIN contatti "
        sqd += vbNewLine & " ON C.IDcontatto = contatti.IDcontatto"
        sqd += vbNewLine & " where "
        sqd += vbNewLine & "("
        sqd += vbNewLine & " ((IdGruppi Like N'C.IV.%.2') AND (idmastro = 3)) "
        sqd += vbNewLine & " )"
        sqd += vbNewLine + " and  "
        sqd += vbNewLine + " ("
        sqd += vbNewLine + " P.NumeroTransazione = c.NumeroTransazione"
        sqd += vbNewLine + " AND P.IdSede = c.IdSede "
        sqd += vbNewLine + ")"
        sqd += vbNewLine + " ))"
        StringaPagatiLocoFornitori = sqd
    End Function
    ''' <summary>
    ''' Same fragment as StringaPagatiLocoFornitori, scoped to one competence site: C_Sede replaces
    ''' the project and union filters, e.g. C_Sede = 4 gives "(idsedecompetenza = 4)".
    ''' </summary>
    Function StringaPagatiLocoFornitoriSede(ByRef DataInizio As Date, ByRef DataFine As Date, ByVal C_Sede As Double) As String
        If IsNt(NomeContabilità) Then
            NomeContabilità = "Partitadoppia"
        End If

        Dim sqd = " FROM "
        sqd = sqd & " " & NomeContabilità & " P"
        sqd = sqd + vbNewLine + " inner join contatti on contatti.idcontatto = P.idcontatto"

        sqd += vbNewLine & " where "
        If DataRep = False Then
            sqd = vbNewLine & sqd + " ( P.datatransazione "
        Else
            sqd = vbNewLine & sqd + " ( P.DataReport"
        End If

        sqd += "       Between " + StringaData(DataInizio) & " And " & StringaData(DataFine) & ") " '-- 20240523 chiusura aggiunta 21052024
        sqd = sqd & vbNewLine & " AND "
        sqd = sqd & " (idsedecompetenza = " & C_Sede & ") "
        sqd += vbNewLine + " AND ("
        sqd += vbNewLine + " P.idcontatto >0 and contatti.idstato > 1"
        sqd += vbNewLine + ")"
        sqd += vbNewLine + " and "
        sqd += vbNewLine & " ( "
        sqd += vbNewLine + "EXISTS"
        sqd += vbNewLine & " ("
        sqd = sqd + " SELECT  c.idconto FROM  " & NomeContabilità & " AS C "
        sqd += vbNewLine & " INNER JOIN conti ON c.IDConto = conti.IdConto"
        sqd += vbNewLine & " left JOIN contatti "
        sqd += vbNewLine & " ON C.IDcontatto = contatti.IDcontatto"
        sqd += vbNewLine & " where "
        sqd += vbNewLine & "("
        sqd += vbNewLine & " ((IdGruppi Like N'C.IV.%.2') AND (idmastro = 3)) "
        sqd += vbNewLine & " )"
        sqd += vbNewLine + " and  "
        sqd += vbNewLine + " ("
        sqd += vbNewLine + " P.NumeroTransazione = c.NumeroTransazione"
        sqd += vbNewLine + " AND P.IdSede = c.IdSede "
        sqd += vbNewLine + ")"
        sqd += vbNewLine + " ))"
        StringaPagatiLocoFornitoriSede = sqd
    End Function
    ''' <summary>
    ''' Same cash-account test as StringaPagatiLocoFornitori, but for lines whose contact has
    ''' idstato exactly 1; S_Unione is not consulted, so only Id_Progetto is matched.
    ''' </summary>
    Function StringaLocoExpSal(ByRef DataInizio As Date, ByRef DataFine As Date) As String
        If IsNt(NomeContabilità) Then
            NomeContabilità = "Partitadoppia"
        End If

        Dim sqd = " FROM "
        sqd = sqd & " " & NomeContabilità & " P"
        sqd = sqd + vbNewLine + " inner join contatti on contatti.idcontatto = P.idcontatto"
        sqd += vbNewLine & " where "
        If DataRep = False Then
            sqd = vbNewLine & sqd + " ( P.datatransazione "
        Else
            sqd = vbNewLine & sqd + " ( P.DataReport"
        End If

        ' The bounds are spread over several lines; the layout has no effect on the query.
        sqd += vbNewLine + "       Between " & StringaData(DataInizio)
        sqd += vbNewLine + "       And" & StringaData(DataFine)
        sqd += vbNewLine & ") "
        sqd = sqd + vbNewLine + " AND "
        sqd = sqd + " ( idprogettorendiconto = " & Id_Progetto & " )"
        sqd += vbNewLine + " AND ("
        sqd += vbNewLine + "P.idcontatto >0 and contatti.idstato = 1"
        sqd += vbNewLine + ")"
        sqd += vbNewLine + " and "
        sqd += vbNewLine & " ( "
        sqd += vbNewLine + "EXISTS"
        sqd = sqd + vbNewLine & " ("
        sqd = sqd + " SELECT  c.idconto FROM  " & NomeContabilità & " AS C "
        sqd = sqd + vbNewLine & " INNER JOIN conti ON c.IDConto = conti.IdConto"
        sqd = sqd + vbNewLine & " left JOIN contatti "
        sqd = sqd + vbNewLine & " ON C.IDcontatto = contatti.IDcontatto"
        sqd += vbNewLine & " where "
        sqd += vbNewLine & " ((IdGruppi Like N'C.IV.%.2') AND (idmastro = 3)) "
        sqd += vbNewLine + " and  "
        sqd = sqd + vbNewLine + " ("
        sqd = sqd + vbNewLine + " P.NumeroTransazione = c.NumeroTransazione"
        sqd = sqd + vbNewLine + " AND P.IdSede = c.IdSede "
        sqd += vbNewLine + ")"
        sqd += vbNewLine + " ))"
        StringaLocoExpSal = sqd
    End Function
    ''' <summary>
    ''' Site form of StringaLocoExpSal: idsedecompetenza = C_Sede takes the place of the project
    ''' filter, and the contact and cash tests are the same.
    ''' </summary>
    Function StringaLocoExpSalSede(ByRef DataInizio As Date, ByRef DataFine As Date, ByVal C_Sede As Double) As String
        If IsNt(NomeContabilità) Then
            NomeContabilità = "Partitadoppia"
        End If

        Dim sqd = " FROM "
        sqd = sqd & " " & NomeContabilità & " P"
        sqd = sqd + vbNewLine + " inner join contatti on contatti.idcontatto = P.idcontatto"
        sqd += vbNewLine & " where "
        If DataRep = False Then
            sqd = vbNewLine & sqd + " ( P.datatransazione "
        Else
            sqd = vbNewLine & sqd + " ( P.DataReport"
        End If

        sqd += vbNewLine + "       Between " & StringaData(DataInizio)
        sqd += vbNewLine + "       And" & StringaData(DataFine)
        sqd += vbNewLine & ") "
        sqd = sqd + vbNewLine + " AND "
        sqd = sqd + " ( idsedecompetenza = " & C_Sede & " )"
        sqd += vbNewLine + " AND ("
        sqd += vbNewLine + "P.idcontatto >0 and contatti.idstato = 1"
        sqd += vbNewLine + ")"
        sqd += vbNewLine + " and "
        sqd += vbNewLine & " ( "
        sqd += vbNewLine + "EXISTS"
        sqd = sqd + vbNewLine & " ("
        sqd = sqd + " SELECT  c.idconto FROM  " & NomeContabilità & " AS C "
        sqd = sqd + vbNewLine & " INNER JOIN conti ON c.IDConto = conti.IdConto"
        sqd = sqd + vbNewLine & " left JOIN contatti "
        sqd = sqd + vbNewLine & " ON C.IDcontatto = contatti.IDcontatto"
        sqd += vbNewLine & " where "
        sqd += vbNewLine & " ((IdGruppi Like N'C.IV.%.2') AND (idmastro = 3)) "
        sqd += vbNewLine + " and  "
        sqd = sqd + vbNewLine + " ("
        sqd = sqd + vbNewLine + " P.NumeroTransazione = c.NumeroTransazione"
        sqd = sqd + vbNewLine + " AND P.IdSede = c.IdSede "
        sqd += vbNewLine + ")"
        sqd += vbNewLine + " ))"
        StringaLocoExpSalSede = sqd
    End Function
    ''' <summary>
    ''' Uses NomeContabilità as it stands, with no alias, so every column and correlation is
    ''' qualified by the table name itself. It keeps project lines in the period that pass the
    ''' supplier condition, belong to a transaction with a contact line, and are not part of an
    ''' opening or closing transaction.
    ''' </summary>
    Function StringaLocoFornitori(ByRef DataInizio As Date, ByRef DataFine As Date) As String
        Dim sqd As String

        sqd = " FROM "
        sqd += NomeContabilità
        ' The inner join keeps only lines whose idgruppo has a row in gruppicoge.
        sqd = sqd + " INNER JOIN gruppicoge ON gruppicoge.IDGruppo= " & NomeContabilità & ".idgruppo"
        sqd += vbNewLine & " where "
        If DataRep = False Then
            sqd = vbNewLine & sqd + " ( " & NomeContabilità & ".datatransazione "
        Else
            sqd = vbNewLine & sqd + " ( " & NomeContabilità & ".DataReport"
        End If
        sqd += vbNewLine & " Between " & StringaData(DataInizio)
        sqd += vbNewLine & " And" & StringaData(DataFine)
        sqd += vbNewLine & ") "

        sqd += vbNewLine & " AND "

        sqd += vbNewLine & " ("
        sqd = sqd + " idprogettorendiconto = " & Id_Progetto
        If S_Unione Then
            sqd = sqd + Stringa_Unione
        End If
        sqd += vbNewLine & " )"

        sqd += vbNewLine & " AND ("
        ' The supplier and cash condition comes from
        ' Funzioni_leggi_conto_fornitori.StringaFinCashLoco and is wrapped in its own parentheses,
        ' so it must be a complete boolean expression usable against the unaliased ledger.
        sqd += Funzioni_leggi_conto_fornitori.StringaFinCashLoco() '  09/12/2016
        sqd += vbNewLine + ")"
        ' 30/09/2016
        sqd += vbNewLine + "and "
        sqd += vbNewLine & " ( "
        ' The EXISTS also matches the current line, so a line with its own contact already passes;
        ' otherwise any line with a contact in the same transaction and site will do.
        sqd += vbNewLine + "EXISTS"
        sqd += vbNewLine & " ("
        sqd = sqd + "SELECT  * FROM  " & NomeContabilità & " AS C "
        sqd += vbNewLine & " where "
        sqd += vbNewLine & "(C.idcontatto >0 "
        sqd += vbNewLine & " )"
        sqd += vbNewLine + " and  "
        sqd += vbNewLine + " ("
        sqd = sqd + " " & NomeContabilità & ".NumeroTransazione = c.NumeroTransazione"
        sqd = sqd + " AND " & NomeContabilità & ".IdSede = c.IdSede "
        sqd += vbNewLine + ")"
        sqd += vbNewLine + " ))"


        ' Same exclusion of opening and closing transactions as in the PreparaStampaNonLoco view.
        sqd += vbNewLine + " and (NOT EXISTS"
        sqd = sqd + " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sqd += vbNewLine + "  WHERE"
        sqd = sqd + " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
        sqd = sqd + " and B.idsede = " & NomeContabilità & ".idsede"
        sqd += vbNewLine + " and ("
        sqd += " b.idconto = " & Id_contoApertura()
        sqd += vbNewLine + " or"
        sqd += " b.idconto = " & Id_contoChiusuraP()
        sqd += vbNewLine + " or"
        sqd += " b.idconto = " & Id_contoChiusuraE()
        sqd += vbNewLine + " )))  "
        StringaLocoFornitori = sqd
    End Function
    ''' <summary>
    ''' Keeps project cash lines (master 3, group like C.IV%.2) in the period whose transaction has
    ''' no contact above 1, no line on master 1 or 4, no second cash line and no account listed in
    ''' tabellacontiutiliTransfershq, which leaves local movements with no counterpart.
    ''' </summary>
    Function StringaLocoAltri(ByRef DataInizio As Date, ByRef DataFine As Date) As String
        If IsNt(NomeContabilità) Then
            NomeContabilità = "Partitadoppia"
        End If

        Dim sqd = " FROM "
        sqd = sqd + vbNewLine & NomeContabilità & " P"
        ' The inner join keeps only lines whose account exists in conti.
        sqd = sqd + vbNewLine & " INNER JOIN conti CC ON   CC.IDConto = P.IdConto"
        sqd += vbNewLine & " where "
        sqd += vbNewLine & " ("
        sqd = sqd & " idprogettorendiconto = " & Id_Progetto
        If S_Unione Then
            sqd = sqd + Stringa_Unione
        End If
        sqd += vbNewLine & " )"
        sqd += vbNewLine & " and "
        ' The pattern has no dot after IV, so any group that starts with C.IV and ends with .2
        ' qualifies, e.g. 'C.IV.3.2'.
        sqd += vbNewLine & " ((IdGruppi like N'C.IV%.2') AND (idmastro = 3))"
        sqd += vbNewLine & " And"
        If DataRep = False Then
            sqd += vbNewLine & " ( P.datatransazione "
        Else
            sqd += vbNewLine & " ( P.DataReport"
        End If
        sqd += vbNewLine & " Between " & vbNewLine & StringaData(DataInizio)
        sqd += vbNewLine & " And" & vbNewLine & StringaData(DataFine)
        sqd += vbNewLine & " ) "

        ' Drops the transaction if any of its lines has a contact id above 1; contacts 0 and 1 do
        ' not count here, unlike the > 0 tests elsewhere.
        sqd += vbNewLine & " and not (EXISTS"
        sqd = sqd + vbNewLine & "        (SELECT  B.idcontatto FROM  " & NomeContabilità & " AS B "
        sqd += vbNewLine & "        where "
        sqd += vbNewLine & "            (B.IDcontatto > 1)"
        sqd += vbNewLine & "            and  (P.NumeroTransazione = B.NumeroTransazione)"
        sqd += vbNewLine & "            AND (P.IdSede = B.IdSede) "
        sqd += vbNewLine & "        ))"
        ' Also drops it when a line sits on a master 1 or 4 account or on another C.IV line in
        ' master 3. The idtransazione test keeps P from matching itself, so a single cash line
        ' passes, while a transfer between two cash accounts, both lines being C.IV, is left out.
        sqd += vbNewLine & " and not (EXISTS"
        sqd = sqd + vbNewLine & "        (SELECT  c.idconto FROM  " & NomeContabilità & " AS BB "
        sqd += vbNewLine & "        INNER JOIN conti C ON c.IDConto = BB.IdConto"
        sqd += vbNewLine & "        where "
        sqd += vbNewLine & "        ((IDMastro  =1 )or (idmastro = 4) or (idmastro = 3 and idgruppi like 'C.IV%' and NOT idtransazione = P.idtransazione))"
        sqd += vbNewLine & "        and  (P.NumeroTransazione = BB.NumeroTransazione  AND P.IdSede = BB.IdSede) "
        sqd += vbNewLine & "        ))"

        ' Finally drops transactions that touch any account listed in
        ' tabellacontiutiliTransfershq.
        sqd += vbNewLine & " and  NOT (EXISTS"
        sqd = sqd + vbNewLine & "        (SELECT B1.NumeroTransazione, B1.idconto FROM  " & NomeContabilità & " AS B1 "
        sqd += vbNewLine & "        where "
        sqd += vbNewLine & "        EXISTS (select idconto from tabellacontiutiliTransfershq where idconto = b1.idconto) "
        sqd += vbNewLine & "         and   (P.NumeroTransazione = B1.NumeroTransazione AND P.IdSede = B1.IdSede) "
        sqd += vbNewLine & " ))"
        StringaLocoAltri = sqd
    End Function
    ''' <summary>
    ''' Site form of StringaLocoAltri: idsedecompetenza = C_Sede replaces the project and union
    ''' filters, and the three exclusions are the same.
    ''' </summary>
    Function StringaLocoAltriSede(ByRef DataInizio As Date, ByRef DataFine As Date, ByVal C_Sede As Double) As String
        If IsNt(NomeContabilità) Then
            NomeContabilità = "Partitadoppia"
        End If

        Dim sqd = " FROM "
        sqd = sqd + vbNewLine & NomeContabilità & " P"
        sqd = sqd + vbNewLine & " INNER JOIN conti CC ON   CC.IDConto = P.IdConto"
        sqd += vbNewLine & " where "
        sqd += vbNewLine & " ("
        sqd = sqd & "idsedecompetenza = " & C_Sede & " )"
        sqd += vbNewLine & " and "
        sqd += vbNewLine & " ((IdGruppi like N'C.IV%.2') AND (idmastro = 3))"
        sqd += vbNewLine & " And"
        If DataRep = False Then
            sqd += vbNewLine & " ( P.datatransazione "
        Else
            sqd += vbNewLine & " ( P.DataReport"
        End If
        sqd += vbNewLine & " Between " & vbNewLine & StringaData(DataInizio)
        sqd += vbNewLine & " And" & vbNewLine & StringaData(DataFine)
        sqd += vbNewLine & " ) "

        sqd += vbNewLine & " and not (EXISTS"
        sqd = sqd + vbNewLine & "        (SELECT  B.idcontatto FROM  " & NomeContabilità & " AS B "
        sqd += vbNewLine & "        where "
        sqd += vbNewLine & "            (B.IDcontatto > 1)"
        sqd += vbNewLine & "            and  (P.NumeroTransazione = B.NumeroTransazione)"
        sqd += vbNewLine & "            AND (P.IdSede = B.IdSede) "
        sqd += vbNewLine & "        ))"
        sqd += vbNewLine & " and not (EXISTS"
        sqd = sqd + vbNewLine & "        (SELECT  c.idconto FROM  " & NomeContabilità & " AS BB "
        sqd += vbNewLine & "        INNER JOIN conti C ON c.IDConto = BB.IdConto"
        sqd += vbNewLine & "        where "
        sqd += vbNewLine & "        ((IDMastro  =1 )or (idmastro = 4) or (idmastro = 3 and idgruppi like 'C.IV%' and NOT idtransazione = P.idtransazione))"
        sqd += vbNewLine & "        and  (P.NumeroTransazione = BB.NumeroTransazione  AND P.IdSede = BB.IdSede) "
        sqd += vbNewLine & "        ))"

        sqd += vbNewLine & " and  NOT (EXISTS"
        sqd = sqd + vbNewLine & "        (SELECT B1.NumeroTransazione, B1.idconto FROM  " & NomeContabilità & " AS B1 "
        sqd += vbNewLine & "        where "
        sqd += vbNewLine & "        EXISTS (select idconto from tabellacontiutiliTransfershq where idconto = b1.idconto) "
        sqd += vbNewLine & "         and   (P.NumeroTransazione = B1.NumeroTransazione AND P.IdSede = B1.IdSede) "
        sqd += vbNewLine & " ))"
        StringaLocoAltriSede = sqd
    End Function
    ''' <summary>
    ''' Keeps project lines in the period whose transaction has a line in a group matching C.IV.%.2.
    ''' Unlike the other builders, the cash line has no master or contact condition, and P itself
    ''' can be that line. The left join to contatti does not narrow the test, since no condition
    ''' reads it.
    ''' </summary>
    Function StringaPagatoLocoSal(ByRef DataInizio As Date, ByRef DataFine As Date) As String
        If IsNt(NomeContabilità) Then
            NomeContabilità = "Partitadoppia"
        End If

        Dim sqd = " FROM "
        sqd = sqd + vbNewLine & " " & NomeContabilità & " AS P"

        sqd += vbNewLine & " INNER JOIN CONTI CC on CC.IDCONTO=P.idconto"
        sqd += vbNewLine & " where "
        If DataRep = False Then
            sqd = vbNewLine & sqd + " ( P.datatransazione "
        Else
            sqd = vbNewLine & sqd + " ( P.DataReport"
        End If
        sqd += vbNewLine & " Between " & vbNewLine & StringaData(DataInizio)
        sqd += vbNewLine & " And" & vbNewLine & StringaData(DataFine)
        sqd += vbNewLine & ") "
        sqd += vbNewLine & " AND "
        sqd += vbNewLine & " ("
        ' The project is matched on IdProgetto rather than idprogettorendiconto, and the union
        ' fragment is Stringa_UnioneP with its table name replaced by the alias P.
        sqd = sqd & vbNewLine & "P.IdProgetto=" & Id_Progetto
        If S_Unione Then
            sqd = sqd + vbNewLine & Replace(Stringa_UnioneP, "Partitadoppia", "P")
        End If
        sqd += vbNewLine & " )"
        sqd += vbNewLine & " and "
        sqd += vbNewLine & "    (EXISTS"

        sqd = sqd + vbNewLine & "    ( SELECT  c.NumeroTransazione FROM  " & NomeContabilità & " AS C "
        sqd += vbNewLine & "    INNER JOIN conti ON c.IDConto = conti.IdConto"
        sqd += vbNewLine & "    left JOIN contatti "
        sqd += vbNewLine & "    ON C.IDcontatto = contatti.IDcontatto"
        sqd += vbNewLine & "    where "
        sqd += vbNewLine & "        (IdGruppi like N'C.IV.%.2')  "
        sqd += vbNewLine & "    and  "
        sqd += vbNewLine & "        (P.NumeroTransazione = c.NumeroTransazione AND P.IdSede = c.IdSede )"
        sqd += vbNewLine & "    )"
        sqd += vbNewLine & " )"
        StringaPagatoLocoSal = sqd
    End Function
    ''' <summary>
    ''' Site form of StringaPagatoLocoSal: P.Idsedecompetenza = C_Sede replaces the project and
    ''' union filters, e.g. C_Sede = 2 gives "(P.Idsedecompetenza=2 )".
    ''' </summary>
    Function StringaPagatoLocoSalSede(ByRef DataInizio As Date, ByRef DataFine As Date, ByVal C_Sede As Double) As String
        If IsNt(NomeContabilità) Then
            NomeContabilità = "Partitadoppia"
        End If

        Dim sqd = " FROM "
        sqd = sqd + vbNewLine & " " & NomeContabilità & " AS P"

        sqd += vbNewLine & " INNER JOIN CONTI CC on CC.IDCONTO=P.idconto"
        sqd += vbNewLine & " where "
        If DataRep = False Then
            sqd = vbNewLine & sqd + " ( P.datatransazione "
        Else
            sqd = vbNewLine & sqd + " ( P.DataReport"
        End If
        sqd += vbNewLine & " Between " & vbNewLine & StringaData(DataInizio)
        sqd += vbNewLine & " And" & vbNewLine & StringaData(DataFine)
        sqd += vbNewLine & ") "
        sqd += vbNewLine & " AND "
        sqd = sqd & vbNewLine & " (P.Idsedecompetenza=" & C_Sede & " )"
        sqd += vbNewLine & " and "
        sqd += vbNewLine & "    (EXISTS"

        sqd = sqd + vbNewLine & "    ( SELECT  c.NumeroTransazione FROM  " & NomeContabilità & " AS C "
        sqd += vbNewLine & "    INNER JOIN conti ON c.IDConto = conti.IdConto"
        sqd += vbNewLine & "    left JOIN contatti "
        sqd += vbNewLine & "    ON C.IDcontatto = contatti.IDcontatto"
        sqd += vbNewLine & "    where "
        sqd += vbNewLine & "        (IdGruppi like N'C.IV.%.2')  "
        sqd += vbNewLine & "    and  "
        sqd += vbNewLine & "        (P.NumeroTransazione = c.NumeroTransazione AND P.IdSede = c.IdSede )"
        sqd += vbNewLine & "    )"
        sqd += vbNewLine & " )"
        StringaPagatoLocoSalSede = sqd
    End Function
End Module
