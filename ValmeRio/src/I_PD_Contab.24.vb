' Turns the active rows of the BustePagaStd2024 template into draft journal lines in a per-machine
' work table, TempLggBusta plus NomePc, for one registry type (BP24_tipoAnafragifa). Four INSERT
' ... SELECT statements each tag their rows with a fixed Ordine value (2, 9, 5, 3), and an
' optional fifth statement adds a single rounding line (Ordine 10). Dates, office, currency and
' project come from the I_PD form and the shared PD_* values. UPDATE statements then rewrite the
' account, IdProg, group and quantity columns of the whole table, so they must run after all the
' inserts. Every statement is built in the shared sql variable and run on the shared connection
' cn.
Partial Module I_PD_Contab


    Public Sub BP24BCaricaBusta()
        ' On any error, control jumps to the handler at the end, which reports it and then resumes
        ' at the next statement, so a failed step does not stop the later ones.
        On Error GoTo Errore_
        ' Each machine writes to its own table because NomePc is appended to the name. This
        ' routine only appends rows and never empties the table first.
        sql = "INSERT INTO TempLggBusta" & NomePc & " ("
        sql = sql & vbNewLine & " NumeroTransazione"
        sql = sql & vbNewLine & ", Ordine"
        sql = sql & vbNewLine & ", IdSede"
        sql = sql & vbNewLine & ", DataTransazione"
        sql = sql & vbNewLine & ", DataReport"
        sql = sql & vbNewLine & ", DataFattura"
        sql = sql & vbNewLine & ", IDConto"
        sql = sql & vbNewLine & ", IDContoCp"
        sql = sql & vbNewLine & ", IdProgetto"
        sql = sql & vbNewLine & ", IDContatto"
        sql = sql & vbNewLine & ", IdValuta"
        sql = sql & vbNewLine & ", IdProgettoRendiconto"
        sql = sql & vbNewLine & ", idGruppo"
        sql = sql & vbNewLine & ", IdSedeCompetenza"
        sql = sql & vbNewLine & ", idSedeAmm"
        sql = sql & vbNewLine & ", idPagamento"
        sql = sql & vbNewLine & ", Description"
        sql = sql & vbNewLine & ", ImportoDepositi"
        sql = sql & vbNewLine & ", ImportoPrelievi"
        sql = sql & vbNewLine & ", EuroDepositi"
        sql = sql & vbNewLine & ", EuroPrelievi"
        sql = sql & vbNewLine & ", Dare"
        sql = sql & vbNewLine & ", Avere"
        sql = sql & vbNewLine & ", TassoCambio"
        sql = sql & vbNewLine & ", Spunta"
        sql = sql & vbNewLine & ", Correzione"
        sql = sql & vbNewLine & ", Definito"
        sql = sql & vbNewLine & ", QuotaOng"
        sql = sql & vbNewLine & ", Quantita"
        sql = sql & vbNewLine & ", IdProg"
        sql = sql & vbNewLine & ", IdTipoR"
        sql = sql & vbNewLine & ", IdStato"
        sql = sql & vbNewLine & " )"
        'inserisco la quota ong ckm nel debitore se presente
        sql = sql & vbNewLine & "SELECT "
        ' Every insert writes NumeroTransazione as 0. The Ordine value (2 here) marks which step
        ' made the row, and the group update further down skips Ordine 2 rows.
        sql = sql & vbNewLine & " 0"
        sql = sql & vbNewLine & ", 2"
        sql = sql & vbNewLine & ", " & Id_SedeGlobale
        sql = sql & vbNewLine & ", " & StringaData(I_PD.BP24Data.Text)
        sql = sql & vbNewLine & ", " & StringaData(I_PD.BP24DataBusta.Text)
        sql = sql & vbNewLine & ", " & StringaData(I_PD.BP24DataBusta.Text)
        ' The template's debit account becomes the line's account and its credit account becomes
        ' the counterpart (IDContoCp).
        sql = sql & vbNewLine & ", IDContoD"
        sql = sql & vbNewLine & ", IDContoA"
        sql = sql & vbNewLine & ", " & PD_ProgR
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ",  " & PD_Val
        sql = sql & vbNewLine & ", " & PD_ProgR
        ' The group is taken from the template's IdGruppoD. It survives because the later IdGruppo
        ' update excludes Ordine 2.
        sql = sql & vbNewLine & ", IdGruppoD"
        sql = sql & vbNewLine & ", " & PD_SedeCom
        sql = sql & vbNewLine & ",  " & PD_SedeAmm
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", Description"
        ' All amount columns, plus TassoCambio, Spunta, Correzione and Definito, are inserted as
        ' zero; only QuotaOng is copied from the template.
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", QuotaOng"
        ' Quantita starts at 1 and is later reset to 0 for any row whose account is not under
        ' IdMastro 4.
        sql = sql & vbNewLine & ", 1"
        sql = sql & vbNewLine & ", 0"
        ' IdTipoR stores the template row's Id, which links each generated line back to its source
        ' row.
        sql = sql & vbNewLine & ", Id"
        sql = sql & vbNewLine & ", IdStato"
        sql = sql & vbNewLine & "FROM BustePagaStd2024"
        sql = sql & vbNewLine & "WHERE IdHq = 1 "
        sql = sql & vbNewLine & "And IDContoD > 0"
        sql = sql & vbNewLine & "AND IdStato=1"
        sql = sql & vbNewLine & "AND QuotaOng = 1"
        sql = sql & vbNewLine & "AND IdTipoAnagrafica  = " & BP24_tipoAnafragifa
        ' Only templates whose debit account belongs to IdMastro 4 qualify for this step, so these
        ' rows normally keep Quantita = 1 after the final update.
        sql = sql & vbNewLine & "AND Exists (Select IdConto From conti where idconto =BustePagaStd2024.IdContoD and IdMastro =4)"
        cn.Execute(sql)
        ' seleziono i dipendenti ed i collaboratori
        sql = "INSERT INTO TempLggBusta" & NomePc & " ("
        sql = sql & vbNewLine & " NumeroTransazione"
        sql = sql & vbNewLine & ", Ordine"
        sql = sql & vbNewLine & ", IdSede"
        sql = sql & vbNewLine & ", DataTransazione"
        sql = sql & vbNewLine & ", DataReport"
        sql = sql & vbNewLine & ", DataFattura"
        sql = sql & vbNewLine & ", IDConto"
        sql = sql & vbNewLine & ", IDContoCp"
        sql = sql & vbNewLine & ", IdProgetto"
        sql = sql & vbNewLine & ", IDContatto"
        sql = sql & vbNewLine & ", IdValuta"
        sql = sql & vbNewLine & ", IdProgettoRendiconto"
        sql = sql & vbNewLine & ", idGruppo"
        sql = sql & vbNewLine & ", IdSedeCompetenza"
        sql = sql & vbNewLine & ", idSedeAmm"
        sql = sql & vbNewLine & ", idPagamento"
        sql = sql & vbNewLine & ", Description"
        sql = sql & vbNewLine & ", ImportoDepositi"
        sql = sql & vbNewLine & ", ImportoPrelievi"
        sql = sql & vbNewLine & ", EuroDepositi"
        sql = sql & vbNewLine & ", EuroPrelievi"
        sql = sql & vbNewLine & ", Dare"
        sql = sql & vbNewLine & ", Avere"
        sql = sql & vbNewLine & ", TassoCambio"
        sql = sql & vbNewLine & ", Spunta"
        sql = sql & vbNewLine & ", Correzione"
        sql = sql & vbNewLine & ", Definito"
        sql = sql & vbNewLine & ", QuotaOng"
        sql = sql & vbNewLine & ", Quantita"
        sql = sql & vbNewLine & ", IdProg"
        sql = sql & vbNewLine & ", IdTipoR"
        sql = sql & vbNewLine & ", IdStato"
        sql = sql & vbNewLine & " )"
        sql = sql & vbNewLine & "SELECT "
        sql = sql & vbNewLine & " 0"
        sql = sql & vbNewLine & ", 9"
        sql = sql & vbNewLine & ", " & Id_SedeGlobale
        sql = sql & vbNewLine & ", " & StringaData(I_PD.BP24Data.Text)
        sql = sql & vbNewLine & ", " & StringaData(I_PD.BP24DataBusta.Text)
        sql = sql & vbNewLine & ", " & StringaData(I_PD.BP24DataBusta.Text)
        sql = sql & vbNewLine & ", IDContoD"
        sql = sql & vbNewLine & ", IDContoA"
        sql = sql & vbNewLine & ", " & PD_ProgR
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ",  " & PD_Val
        sql = sql & vbNewLine & ", " & PD_ProgR
        sql = sql & vbNewLine & ", IdGruppoD"
        sql = sql & vbNewLine & ", " & PD_SedeCom
        sql = sql & vbNewLine & ",  " & PD_SedeAmm
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", Description"
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", QuotaOng"
        sql = sql & vbNewLine & ", 1"
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", Id"
        sql = sql & vbNewLine & ", IdStato"
        sql = sql & vbNewLine & "FROM BustePagaStd2024"
        sql = sql & vbNewLine & "WHERE IdHq = 1 "
        sql = sql & vbNewLine & "And IDContoD > 0"
        sql = sql & vbNewLine & "AND IdStato=1"
        ' Under SQL comparison rules, NOT (NULL = 1) is not true, so a template with a NULL
        ' QuotaOng is picked up by neither this step nor the Ordine 2 step. A template with
        ' QuotaOng = 1 whose debit account is outside IdMastro 4 is also skipped by both.
        sql = sql & vbNewLine & "AND NOT QuotaOng = 1"
        sql = sql & vbNewLine & "AND IdTipoAnagrafica  = " & BP24_tipoAnafragifa
        cn.Execute(sql)
        ' nominativo dipendente            
        sql = "INSERT INTO TempLggBusta" & NomePc & " ("
        sql = sql & vbNewLine & " NumeroTransazione"
        sql = sql & vbNewLine & ", Ordine"
        sql = sql & vbNewLine & ", IdSede"
        sql = sql & vbNewLine & ", DataTransazione"
        sql = sql & vbNewLine & ", DataReport"
        sql = sql & vbNewLine & ", DataFattura"
        sql = sql & vbNewLine & ", IDConto"
        sql = sql & vbNewLine & ", IDContoCp"
        sql = sql & vbNewLine & ", IdProgetto"
        sql = sql & vbNewLine & ", IDContatto"
        sql = sql & vbNewLine & ", IdValuta"
        sql = sql & vbNewLine & ", IdProgettoRendiconto"
        sql = sql & vbNewLine & ", idGruppo"
        sql = sql & vbNewLine & ", IdSedeCompetenza"
        sql = sql & vbNewLine & ", idSedeAmm"
        sql = sql & vbNewLine & ", idPagamento"
        sql = sql & vbNewLine & ", Description"
        sql = sql & vbNewLine & ", ImportoDepositi"
        sql = sql & vbNewLine & ", ImportoPrelievi"
        sql = sql & vbNewLine & ", EuroDepositi"
        sql = sql & vbNewLine & ", EuroPrelievi"
        sql = sql & vbNewLine & ", Dare"
        sql = sql & vbNewLine & ", Avere"
        sql = sql & vbNewLine & ", TassoCambio"
        sql = sql & vbNewLine & ", Spunta"
        sql = sql & vbNewLine & ", Correzione"
        sql = sql & vbNewLine & ", Definito"
        sql = sql & vbNewLine & ", QuotaOng"
        sql = sql & vbNewLine & ", Quantita"
        sql = sql & vbNewLine & ", IdProg"
        sql = sql & vbNewLine & ", IdTipoR"
        sql = sql & vbNewLine & ", IdStato"
        sql = sql & vbNewLine & " )"
        sql = sql & vbNewLine & "SELECT "
        sql = sql & vbNewLine & " 0"
        sql = sql & vbNewLine & ", 5"
        sql = sql & vbNewLine & ", " & Id_SedeGlobale
        sql = sql & vbNewLine & ", " & StringaData(I_PD.BP24Data.Text)
        sql = sql & vbNewLine & ", " & StringaData(I_PD.BP24DataBusta.Text)
        sql = sql & vbNewLine & ", " & StringaData(I_PD.BP24DataBusta.Text)
        ' The credit account becomes the line's own account, with no counterpart account. The
        ' group is written as 0 and filled in later from Conti.
        sql = sql & vbNewLine & ", IDContoA"
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", " & PD_ProgR
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ",  " & PD_Val
        sql = sql & vbNewLine & ", " & PD_ProgR
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", " & PD_SedeCom
        sql = sql & vbNewLine & ",  " & PD_SedeAmm
        sql = sql & vbNewLine & ", 0"
        ' Apostrophes in BP24NomeDip are doubled so the quoted literal stays closed; for example,
        ' O'Neil is written as O''Neil. The text is 'Deb.' followed by the description, a space
        ' and the name, cut to 255 characters by Left.
        sql = sql & vbNewLine & ", Left('Deb.'+Description +' '+ '" & Replace(BP24NomeDip, "'", "''") & "',255)"
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", 0"
        ' Unlike the first two steps, QuotaOng is written as 0 rather than copied from the
        ' template.
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", 1"
        sql = sql & vbNewLine & ", 0 "
        ' A constant 11 is stored in IdTipoR instead of a template Id, because grouping can merge
        ' several template rows into one line.
        sql = sql & vbNewLine & ", 11"
        sql = sql & vbNewLine & ", IdStato"
        sql = sql & vbNewLine & "FROM BustePagaStd2024"
        sql = sql & vbNewLine & "WHERE IdHq = 1 "
        sql = sql & vbNewLine & "And IDContoD > 0"
        sql = sql & vbNewLine & "AND IdStato=1"
        ' Together with the IDContoD > 0 test above, only templates that have both accounts set
        ' contribute here.
        sql = sql & vbNewLine & "AND IDContoA> 0"
        sql = sql & vbNewLine & "AND IdTipoAnagrafica  = " & BP24_tipoAnafragifa
        ' Grouping collapses rows. For example, three templates on the same credit account, two
        ' described 'Stipendio' and one 'Tredicesima', produce two lines.
        sql = sql & vbNewLine & "GROUP BY "
        sql = sql & vbNewLine & "  IDContoA"
        sql = sql & vbNewLine & ", IdStato"
        sql = sql & vbNewLine & ", Description "
        cn.Execute(sql)

        ' nominativo collaboratore           
        sql = "INSERT INTO TempLggBusta" & NomePc & " ("
        sql = sql & vbNewLine & " NumeroTransazione"
        sql = sql & vbNewLine & ", Ordine"
        sql = sql & vbNewLine & ", IdSede"
        sql = sql & vbNewLine & ", DataTransazione"
        sql = sql & vbNewLine & ", DataReport"
        sql = sql & vbNewLine & ", DataFattura"
        sql = sql & vbNewLine & ", IDConto"
        sql = sql & vbNewLine & ", IDContoCp"
        sql = sql & vbNewLine & ", IdProgetto"
        sql = sql & vbNewLine & ", IDContatto"
        sql = sql & vbNewLine & ", IdValuta"
        sql = sql & vbNewLine & ", IdProgettoRendiconto"
        sql = sql & vbNewLine & ", idGruppo"
        sql = sql & vbNewLine & ", IdSedeCompetenza"
        sql = sql & vbNewLine & ", idSedeAmm"
        sql = sql & vbNewLine & ", idPagamento"
        sql = sql & vbNewLine & ", Description"
        sql = sql & vbNewLine & ", ImportoDepositi"
        sql = sql & vbNewLine & ", ImportoPrelievi"
        sql = sql & vbNewLine & ", EuroDepositi"
        sql = sql & vbNewLine & ", EuroPrelievi"
        sql = sql & vbNewLine & ", Dare"
        sql = sql & vbNewLine & ", Avere"
        sql = sql & vbNewLine & ", TassoCambio"
        sql = sql & vbNewLine & ", Spunta"
        sql = sql & vbNewLine & ", Correzione"
        sql = sql & vbNewLine & ", Definito"
        sql = sql & vbNewLine & ", QuotaOng"
        sql = sql & vbNewLine & ", Quantita"
        sql = sql & vbNewLine & ", IdProg "
        sql = sql & vbNewLine & ", IdTipoR"
        sql = sql & vbNewLine & ", IdStato"
        sql = sql & vbNewLine & " )"
        sql = sql & vbNewLine & "SELECT "
        sql = sql & vbNewLine & " 0"
        sql = sql & vbNewLine & ", 3"
        sql = sql & vbNewLine & ", " & Id_SedeGlobale
        sql = sql & vbNewLine & ", " & StringaData(I_PD.BP24Data.Text)
        sql = sql & vbNewLine & ", " & StringaData(I_PD.BP24DataBusta.Text)
        sql = sql & vbNewLine & ", " & StringaData(I_PD.BP24DataBusta.Text)
        sql = sql & vbNewLine & ", IDContoA"
        ' The WHERE clause fixes IDContoD at 0, so the counterpart account on these lines is
        ' always 0.
        sql = sql & vbNewLine & ", IDContoD"
        sql = sql & vbNewLine & ", " & PD_ProgR
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ",  " & PD_Val
        sql = sql & vbNewLine & ", " & PD_ProgR
        sql = sql & vbNewLine & ", 0 "
        sql = sql & vbNewLine & ", " & PD_SedeCom
        sql = sql & vbNewLine & ",  " & PD_SedeAmm
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", Description"
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", 1"
        sql = sql & vbNewLine & ", 0"
        sql = sql & vbNewLine & ", Id"
        sql = sql & vbNewLine & ", IdStato"
        sql = sql & vbNewLine & "FROM BustePagaStd2024"
        sql = sql & vbNewLine & "WHERE IdHq = 1 "
        ' IDContoD = 0 makes this step disjoint from the Ordine 5 step, which requires IDContoD >
        ' 0. This means a template feeds at most one of the two.
        sql = sql & vbNewLine & "And IDContoD = 0"
        sql = sql & vbNewLine & "AND IdStato = 1"
        sql = sql & vbNewLine & "AND IDContoA> 0"
        sql = sql & vbNewLine & "AND IdTipoAnagrafica  = " & BP24_tipoAnafragifa

        cn.Execute(sql)
        ' The rounding line is added only when the IsNt check on F_ContoArrotondamento fails. The
        ' function is called a second time to supply the account value.
        If Not IsNt(F_ContoArrotondamento) Then
            ' inserisco il conto di arrotondamento 
            sql = "INSERT INTO TempLggBusta" & NomePc & " ("
            sql = sql & vbNewLine & " NumeroTransazione"
            sql = sql & vbNewLine & ", Ordine"
            sql = sql & vbNewLine & ", IdSede"
            sql = sql & vbNewLine & ", DataTransazione"
            sql = sql & vbNewLine & ", DataReport"
            sql = sql & vbNewLine & ", DataFattura"
            sql = sql & vbNewLine & ", IDConto"
            sql = sql & vbNewLine & ", IDContoCp"
            sql = sql & vbNewLine & ", IdProgetto"
            sql = sql & vbNewLine & ", IDContatto"
            sql = sql & vbNewLine & ", IdValuta"
            sql = sql & vbNewLine & ", IdProgettoRendiconto"
            sql = sql & vbNewLine & ", idGruppo"
            sql = sql & vbNewLine & ", IdSedeCompetenza"
            sql = sql & vbNewLine & ", idSedeAmm"
            sql = sql & vbNewLine & ", idPagamento"
            sql = sql & vbNewLine & ", Description"
            sql = sql & vbNewLine & ", ImportoDepositi"
            sql = sql & vbNewLine & ", ImportoPrelievi"
            sql = sql & vbNewLine & ", EuroDepositi"
            sql = sql & vbNewLine & ", EuroPrelievi"
            sql = sql & vbNewLine & ", Dare"
            sql = sql & vbNewLine & ", Avere"
            sql = sql & vbNewLine & ", TassoCambio"
            sql = sql & vbNewLine & ", Spunta"
            sql = sql & vbNewLine & ", Correzione"
            sql = sql & vbNewLine & ", Definito"
            sql = sql & vbNewLine & ", QuotaOng"
            sql = sql & vbNewLine & ", Quantita"
            sql = sql & vbNewLine & ", IdProg "
            sql = sql & vbNewLine & ", IdTipoR"
            sql = sql & vbNewLine & ", IdStato"
            sql = sql & vbNewLine & " )"
            ' A literal VALUES list inserts exactly one row, however many templates matched above.
            sql = sql & vbNewLine & "VALUES ( "
            sql = sql & vbNewLine & " 0"
            sql = sql & vbNewLine & ", 10"
            sql = sql & vbNewLine & ", " & Id_SedeGlobale
            sql = sql & vbNewLine & ", " & StringaData(I_PD.BP24Data.Text)
            sql = sql & vbNewLine & ", " & StringaData(I_PD.BP24DataBusta.Text)
            sql = sql & vbNewLine & ", " & StringaData(I_PD.BP24DataBusta.Text)
            sql = sql & vbNewLine & ", " & F_ContoArrotondamento()
            sql = sql & vbNewLine & ", 0"
            sql = sql & vbNewLine & ", " & PD_ProgR
            sql = sql & vbNewLine & ", 0"
            sql = sql & vbNewLine & ",  " & PD_Val
            sql = sql & vbNewLine & ", " & PD_ProgR
            sql = sql & vbNewLine & ", 0 "
            sql = sql & vbNewLine & ", " & PD_SedeCom
            sql = sql & vbNewLine & ",  " & PD_SedeAmm
            sql = sql & vbNewLine & ", 0"
            sql = sql & vbNewLine & ", 'Arrotondamento busta paga'"
            sql = sql & vbNewLine & ", 0"
            sql = sql & vbNewLine & ", 0"
            sql = sql & vbNewLine & ", 0"
            sql = sql & vbNewLine & ", 0"
            sql = sql & vbNewLine & ", 0"
            sql = sql & vbNewLine & ", 0"
            sql = sql & vbNewLine & ", 0"
            sql = sql & vbNewLine & ", 0"
            sql = sql & vbNewLine & ", 0"
            sql = sql & vbNewLine & ", 0"
            sql = sql & vbNewLine & ", 0"
            sql = sql & vbNewLine & ", 1"
            sql = sql & vbNewLine & ", 0"
            ' IdTipoR and IdStato are fixed at 1 for the rounding line.
            sql = sql & vbNewLine & ", 1"
            sql = sql & vbNewLine & ", 1"
            sql = sql & vbNewLine & ")"
            cn.Execute(sql)
        End If

        ' For rows with a contact, this replaces the account with the account of the contact's
        ' registry type, found through contatti and tipoanagrafica. Rows with IdContatto = 0,
        ' which is what every insert above writes, keep their account.
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbNewLine & " SET IdConto = "
        sql = sql & vbNewLine & " (SELECT   T.IDConto FROM   contatti C INNER JOIN tipoanagrafica T ON C.IdTipoAnagrafica = T.IdTipoAnagrafica "
        sql = sql & vbNewLine & "                         where C.IdContatto =TempLggBusta" & NomePc & ".idcontatto)"
        sql = sql & vbNewLine & "WHERE IdContatto >0"
        cn.Execute(sql)
        ' devo cambiare idprog per averr primalf etichett clienti 
        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbNewLine & " SET IdProg = 1"
        cn.Execute(sql)

        ' For every row except Ordine 2, the group is taken from Conti.IdGruppoCoge of the row's
        ' current account. This must run after the contact update, because that update can change
        ' IdConto.
        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbNewLine & " SET IdGruppo = (Select IdGruppoCoge from Conti where IdConto =TempLggBusta" & NomePc & ".idconto)"
        sql = sql & vbNewLine & "WHERE NOT Ordine  =2"
        cn.Execute(sql)

        ' Runs last so it sees the final accounts. Only lines whose account is under IdMastro 4
        ' keep Quantita = 1; all others get 0.
        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbNewLine & " SET Quantita = 0"
        sql = sql & vbNewLine & "WHERE "
        sql = sql & vbNewLine & "NOT Exists (Select IdConto From conti where idconto =TempLggBusta" & NomePc & ".IdConto and IdMastro =4)"
        cn.Execute(sql)
        ' Leaves the routine before the handler so that a successful run does not fall into the
        ' error code.
        Exit Sub
Errore_:
        MsgBox(Err.Description)
        ' Saves the text of the statement that failed, because sql still holds it when the handler
        ' runs.
        SalvaInTxtComando(sql)
        ' Resumes at the statement after the one that failed, so the remaining statements are
        ' still built and executed.
        Resume Next
    End Sub
End Module
