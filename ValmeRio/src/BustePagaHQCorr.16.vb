' Copies template rows from BustePagaStd2024 into the work table named TempLggBusta followed by
' NomePc. Each row is added only if the table does not already hold that entry.
' CaricaStdBustaMancanti runs four INSERT…SELECT statements in a fixed order, tagging their rows
' with Ordine 2, 9, 5 and 3, then runs three UPDATEs over the whole table that fill IdGruppo from
' Conti, stamp NumeroTransazione and overwrite IdStato. Each statement is built as text in sql
' from the form controls (CheckLoco, BPNData, BPNDataBusta) and class-level values such as
' C_Stato, C_Valuta and NomeDip, and is run through cn.
Partial Friend Class BustePagaHQCorr
    Inherits System.Windows.Forms.Form

    Private Sub CaricaStdBustaMancanti()
        ' The second On Error statement replaces the first, so any runtime error in the method
        ' jumps to Errore.
        On Error Resume Next
        On Error GoTo Errore

        ' First insert (Ordine 2) takes template rows with QuotaOng = 1 whose IdContoD account
        ' belongs to IdMastro 4 in conti. All amount columns are zero, Quantita is 1 and IdTipoR
        ' receives the template row's Id.
        sql = "INSERT INTO TempLggBusta" & NomePc & " ("
        sql = sql & vbCrLf & " NumeroTransazione"
        sql = sql & vbCrLf & ", Ordine"
        sql = sql & vbCrLf & ", IdSede"
        sql = sql & vbCrLf & ", DataTransazione"
        sql = sql & vbCrLf & ", DataReport"
        sql = sql & vbCrLf & ", DataFattura"
        sql = sql & vbCrLf & ", IDConto"
        sql = sql & vbCrLf & ", IDContoCp"
        sql = sql & vbCrLf & ", IdProgetto"
        sql = sql & vbCrLf & ", IDContatto"
        sql = sql & vbCrLf & ", IdValuta"
        sql = sql & vbCrLf & ", IdProgettoRendiconto"
        sql = sql & vbCrLf & ", idGruppo"
        sql = sql & vbCrLf & ", IdSedeCompetenza"
        sql = sql & vbCrLf & ", idSedeAmm"
        sql = sql & vbCrLf & ", idPagamento"
        sql = sql & vbCrLf & ", Description"
        sql = sql & vbCrLf & ", ImportoDepositi"
        sql = sql & vbCrLf & ", ImportoPrelievi"
        sql = sql & vbCrLf & ", EuroDepositi"
        sql = sql & vbCrLf & ", EuroPrelievi"
        sql = sql & vbCrLf & ", Dare"
        sql = sql & vbCrLf & ", Avere"
        sql = sql & vbCrLf & ", TassoCambio"
        sql = sql & vbCrLf & ", Spunta"
        sql = sql & vbCrLf & ", Correzione"
        sql = sql & vbCrLf & ", Definito"
        sql = sql & vbCrLf & ", QuotaOng"
        sql = sql & vbCrLf & ", Quantita"
        sql = sql & vbCrLf & ", IdProg"
        sql = sql & vbCrLf & ", IdTipoR"
        sql = sql & vbCrLf & ", IdStato"
        sql = sql & vbCrLf & ", Acconti  "
        sql = sql & vbCrLf & ", Pagamento  "
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & "SELECT "
        sql = sql & vbCrLf & " 0"
        sql = sql & vbCrLf & ", 2"
        ' IdSede takes Sede_Passaggio. DataTransazione comes from BPNData, while DataReport and
        ' DataFattura both come from BPNDataBusta; StringaData turns each into SQL text.
        sql = sql & vbCrLf & ", " & Sede_Passaggio
        sql = sql & vbCrLf & ", " + StringaData(BPNData.Text)
        sql = sql & vbCrLf & ", " + StringaData(BPNDataBusta.Text)
        sql = sql & vbCrLf & ", " + StringaData(BPNDataBusta.Text)
        ' IDConto gets the template's IdContoD and IDContoCp its IdContoA. C_ProgettoRendiconto
        ' fills both IdProgetto and IdProgettoRendiconto.
        sql = sql & vbCrLf & ", IDContoD"
        sql = sql & vbCrLf & ", IDContoA"
        sql = sql & vbCrLf & ", " & C_ProgettoRendiconto
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ",  " & C_Valuta
        sql = sql & vbCrLf & ", " & C_ProgettoRendiconto
        sql = sql & vbCrLf & ", IdGruppoD"
        sql = sql & vbCrLf & ", " & C_SedeCompetenza
        sql = sql & vbCrLf & ",  " & C_SedeAmm
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", Description"

        ' Ten zeros cover ImportoDepositi through Definito, so the rows start with no amounts,
        ' exchange rate or flags.
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        ' QuotaOng is copied, Quantita becomes 1, IdProg 0 and IdTipoR the template Id. IdStato is
        ' copied here but later overwritten by the final UPDATE.
        sql = sql & vbCrLf & ", QuotaOng"
        sql = sql & vbCrLf & ", 1"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", Id"
        sql = sql & vbCrLf & ", IdStato"
        sql = sql & vbCrLf & ", 0 "
        sql = sql & vbCrLf & ", 0 "
        sql = sql & vbCrLf & "FROM BustePagaStd2024"
        ' CheckLoco chooses the template set: checked reads IdHq = 0 rows, unchecked reads IdHq =
        ' 1 rows.
        If CheckLoco.Checked = True Then
            sql = sql & vbCrLf & "WHERE IdHq=0"
        Else
            sql = sql & vbCrLf & "WHERE IdHq=1"
        End If
        If CheckLoco.Checked = True Then
            sql = sql & vbCrLf & "AND IdStato=" & C_Stato
        Else
            ' When CheckLoco is unchecked, the class-level C_Stato is forced to 1. That value
            ' outlives this method and is also what the last UPDATE writes into IdStato. All four
            ' inserts repeat this branch.
            C_Stato = 1
            sql = sql & vbCrLf & "AND IdStato=" & C_Stato
        End If
        sql = sql & vbCrLf & "And IDContoD > 0"
        sql = sql & vbCrLf & "AND QuotaOng = 1"
        sql = sql & vbCrLf & "AND IdTipoAnagrafica  = " & C_TipoAnagrafica

        ' Only accounts listed in conti with IdMastro = 4 qualify for this insert.
        sql = sql & vbCrLf & "AND Exists (Select IdConto From conti where idconto =BustePagaStd2024.IdContoD and IdMastro =4)"
        ' Skips accounts already present in the work table as QuotaOng = 1 rows, so running the
        ' method again does not add them a second time.
        sql = sql & vbCrLf & "AND NOT Exists (Select IdConto From TempLggBusta" + NomePc + "  "
        sql = sql & vbCrLf & "               where idconto =BustePagaStd2024.IdContoD "
        sql = sql & vbCrLf & "               AND QuotaOng = 1"
        sql = sql & vbCrLf & "               )"


        cn.Execute(sql)


        ' Second insert (Ordine 9) takes template rows whose QuotaOng is not 1, with no IdMastro
        ' filter. Acconti and Pagamento are missing from the column list, so they receive whatever
        ' default the table defines.
        sql = "INSERT INTO TempLggBusta" & NomePc & " ("
        sql = sql & vbCrLf & " NumeroTransazione"
        sql = sql & vbCrLf & ", Ordine"
        sql = sql & vbCrLf & ", IdSede"
        sql = sql & vbCrLf & ", DataTransazione"
        sql = sql & vbCrLf & ", DataReport"
        sql = sql & vbCrLf & ", DataFattura"
        sql = sql & vbCrLf & ", IDConto"
        sql = sql & vbCrLf & ", IDContoCp"
        sql = sql & vbCrLf & ", IdProgetto"
        sql = sql & vbCrLf & ", IDContatto"
        sql = sql & vbCrLf & ", IdValuta"
        sql = sql & vbCrLf & ", IdProgettoRendiconto"
        sql = sql & vbCrLf & ", idGruppo"
        sql = sql & vbCrLf & ", IdSedeCompetenza"
        sql = sql & vbCrLf & ", idSedeAmm"
        sql = sql & vbCrLf & ", idPagamento"
        sql = sql & vbCrLf & ", Description"
        sql = sql & vbCrLf & ", ImportoDepositi"
        sql = sql & vbCrLf & ", ImportoPrelievi"
        sql = sql & vbCrLf & ", EuroDepositi"
        sql = sql & vbCrLf & ", EuroPrelievi"
        sql = sql & vbCrLf & ", Dare"
        sql = sql & vbCrLf & ", Avere"
        sql = sql & vbCrLf & ", TassoCambio"
        sql = sql & vbCrLf & ", Spunta"
        sql = sql & vbCrLf & ", Correzione"
        sql = sql & vbCrLf & ", Definito"
        sql = sql & vbCrLf & ", QuotaOng"
        sql = sql & vbCrLf & ", Quantita"
        sql = sql & vbCrLf & ", IdProg"
        sql = sql & vbCrLf & ", IdTipoR"
        sql = sql & vbCrLf & ", IdStato"

        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & "SELECT "
        sql = sql & vbCrLf & " 0"
        sql = sql & vbCrLf & ", 9"
        sql = sql & vbCrLf & ",  " & Sede_Passaggio
        sql = sql & vbCrLf & ", " + StringaData(BPNData.Text)
        sql = sql & vbCrLf & ", " + StringaData(BPNDataBusta.Text)
        sql = sql & vbCrLf & ", " + StringaData(BPNDataBusta.Text)
        sql = sql & vbCrLf & ", IDContoD"
        sql = sql & vbCrLf & ", IDContoA"
        sql = sql & vbCrLf & ", " & C_ProgettoRendiconto
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ",  " & C_Valuta
        sql = sql & vbCrLf & ", " & C_ProgettoRendiconto
        sql = sql & vbCrLf & ", IdGruppoD"
        sql = sql & vbCrLf & ", " & C_SedeCompetenza
        sql = sql & vbCrLf & ",  " & C_SedeAmm
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", Description"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", QuotaOng"
        sql = sql & vbCrLf & ", 1"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", Id"
        sql = sql & vbCrLf & ", IdStato"
        sql = sql & vbCrLf & "FROM BustePagaStd2024"
        If CheckLoco.Checked = True Then
            sql = sql & vbCrLf & "WHERE IdHq=0"
        Else
            sql = sql & vbCrLf & "WHERE IdHq=1"
        End If
        If CheckLoco.Checked = True Then
            sql = sql & vbCrLf & "AND IdStato=" & C_Stato
        Else
            C_Stato = 1
            sql = sql & vbCrLf & "AND IdStato=" & C_Stato
        End If
        sql = sql & vbCrLf & "And IDContoD > 0"
        sql = sql & vbCrLf & "AND IdTipoAnagrafica  = " & C_TipoAnagrafica
        ' Written as NOT QuotaOng = 1, the test also excludes rows whose QuotaOng is NULL, because
        ' the comparison yields unknown.
        sql = sql & vbCrLf & "AND NOT QuotaOng = 1"

        ' The duplicate check mirrors the filter. An account already present with QuotaOng other
        ' than 1 is skipped, but one present only as a QuotaOng = 1 row can still be added here.
        sql = sql & vbCrLf & "AND NOT Exists (Select IdConto From TempLggBusta" + NomePc + "  "
        sql = sql & vbCrLf & "               where idconto =BustePagaStd2024.IdContoD "
        sql = sql & vbCrLf & "               AND NOT QuotaOng = 1"
        sql = sql & vbCrLf & "               )"

        cn.Execute(sql)


        ' Third insert (Ordine 5) adds one row per distinct IdContoA, IdStato and Description
        ' among template rows where both accounts are above zero. IDConto is IdContoA, while the
        ' counterpart and group are 0.
        sql = "INSERT INTO TempLggBusta" & NomePc & " ("
        sql = sql & vbCrLf & " NumeroTransazione"
        sql = sql & vbCrLf & ", Ordine"
        sql = sql & vbCrLf & ", IdSede"
        sql = sql & vbCrLf & ", DataTransazione"
        sql = sql & vbCrLf & ", DataReport"
        sql = sql & vbCrLf & ", DataFattura"
        sql = sql & vbCrLf & ", IDConto"
        sql = sql & vbCrLf & ", IDContoCp"
        sql = sql & vbCrLf & ", IdProgetto"
        sql = sql & vbCrLf & ", IDContatto"
        sql = sql & vbCrLf & ", IdValuta"
        sql = sql & vbCrLf & ", IdProgettoRendiconto"
        sql = sql & vbCrLf & ", idGruppo"
        sql = sql & vbCrLf & ", IdSedeCompetenza"
        sql = sql & vbCrLf & ", idSedeAmm"
        sql = sql & vbCrLf & ", idPagamento"
        sql = sql & vbCrLf & ", Description"
        sql = sql & vbCrLf & ", ImportoDepositi"
        sql = sql & vbCrLf & ", ImportoPrelievi"
        sql = sql & vbCrLf & ", EuroDepositi"
        sql = sql & vbCrLf & ", EuroPrelievi"
        sql = sql & vbCrLf & ", Dare"
        sql = sql & vbCrLf & ", Avere"
        sql = sql & vbCrLf & ", TassoCambio"
        sql = sql & vbCrLf & ", Spunta"
        sql = sql & vbCrLf & ", Correzione"
        sql = sql & vbCrLf & ", Definito"
        sql = sql & vbCrLf & ", QuotaOng"
        sql = sql & vbCrLf & ", Quantita"
        sql = sql & vbCrLf & ", IdProg"
        sql = sql & vbCrLf & ", IdTipoR"
        sql = sql & vbCrLf & ", IdStato"

        sql = sql & vbCrLf & ", Acconti  "
        sql = sql & vbCrLf & ", Pagamento  "
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & "SELECT "
        sql = sql & vbCrLf & " 0"
        sql = sql & vbCrLf & ", 5"
        sql = sql & vbCrLf & ", " & Sede_Passaggio
        sql = sql & vbCrLf & ", " + StringaData(BPNData.Text)
        sql = sql & vbCrLf & ", " + StringaData(BPNDataBusta.Text)
        sql = sql & vbCrLf & ", " + StringaData(BPNDataBusta.Text)
        sql = sql & vbCrLf & ", IDContoA"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", " & C_ProgettoRendiconto
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ",  " & C_Valuta
        sql = sql & vbCrLf & ", " & C_ProgettoRendiconto
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", " & C_SedeCompetenza
        sql = sql & vbCrLf & ",  " & C_SedeAmm
        sql = sql & vbCrLf & ", 0"
        ' Description becomes 'Deb.' + template Description + a space + NomeDip, cut to 255
        ' characters. Doubling each single quote in NomeDip keeps the string literal intact, so a
        ' ' in the name becomes '' in the SQL.
        sql = sql & vbCrLf & ", Left('Deb.'+Description +' '+ '" & Replace(NomeDip, "'", "''") & "',255)"
        ' Eleven zeros here, one more than in the first two inserts, because QuotaOng is set to 0
        ' rather than copied.
        sql = sql & vbCrLf & ", 0"

        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 1"
        sql = sql & vbCrLf & ", 0 "
        ' The fixed IdTipoR 11 is what the NOT EXISTS below looks for; together with Ordine 5 it
        ' detects rows this step already added.
        sql = sql & vbCrLf & ", 11"
        sql = sql & vbCrLf & ", IdStato"
        sql = sql & vbCrLf & ", 0 "
        sql = sql & vbCrLf & ", 0 "
        sql = sql & vbCrLf & "FROM BustePagaStd2024"
        If CheckLoco.Checked = True Then
            sql = sql & vbCrLf & "WHERE IdHq=0"
        Else
            sql = sql & vbCrLf & "WHERE IdHq=1"
        End If
        If CheckLoco.Checked = True Then
            sql = sql & vbCrLf & "AND IdStato=" & C_Stato
        Else
            C_Stato = 1
            sql = sql & vbCrLf & "AND IdStato=" & C_Stato
        End If
        sql = sql & vbCrLf & "And IDContoD > 0"
        ' Requiring IdContoA > 0 keeps rows with no account out of the IDConto column.
        sql = sql & vbCrLf & "AND IDContoA> 0"
        sql = sql & vbCrLf & "AND IdTipoAnagrafica  = " & C_TipoAnagrafica

        sql = sql & vbCrLf & "AND NOT Exists (Select IdConto From TempLggBusta" + NomePc + "  "
        sql = sql & vbCrLf & "               where idconto =BustePagaStd2024.IdContoA "
        sql = sql & vbCrLf & "               AND Ordine = 5"
        sql = sql & vbCrLf & "               AND IdTipoR = 11"
        sql = sql & vbCrLf & "               )"
        ' Grouping collapses template rows that share IdContoA, IdStato and Description into one
        ' row. Every other selected column is a constant or built from grouped columns, which the
        ' GROUP BY requires.
        sql = sql & vbCrLf & "GROUP BY "
        sql = sql & vbCrLf & "  IDContoA"
        sql = sql & vbCrLf & ", IdStato"
        sql = sql & vbCrLf & ", Description "
        cn.Execute(sql)


        ' Fourth insert (Ordine 3) takes template rows with IdContoD = 0 and IdContoA > 0. These
        ' never overlap the rows of the other three inserts, which all require IdContoD > 0.
        sql = "INSERT INTO TempLggBusta" & NomePc & " ("
        sql = sql & vbCrLf & " NumeroTransazione"
        sql = sql & vbCrLf & ", Ordine"
        sql = sql & vbCrLf & ", IdSede"
        sql = sql & vbCrLf & ", DataTransazione"
        sql = sql & vbCrLf & ", DataReport"
        sql = sql & vbCrLf & ", DataFattura"
        sql = sql & vbCrLf & ", IDConto"
        sql = sql & vbCrLf & ", IDContoCp"
        sql = sql & vbCrLf & ", IdProgetto"
        sql = sql & vbCrLf & ", IDContatto"
        sql = sql & vbCrLf & ", IdValuta"
        sql = sql & vbCrLf & ", IdProgettoRendiconto"
        sql = sql & vbCrLf & ", idGruppo"
        sql = sql & vbCrLf & ", IdSedeCompetenza"
        sql = sql & vbCrLf & ", idSedeAmm"
        sql = sql & vbCrLf & ", idPagamento"
        sql = sql & vbCrLf & ", Description"
        sql = sql & vbCrLf & ", ImportoDepositi"
        sql = sql & vbCrLf & ", ImportoPrelievi"
        sql = sql & vbCrLf & ", EuroDepositi"
        sql = sql & vbCrLf & ", EuroPrelievi"
        sql = sql & vbCrLf & ", Dare"
        sql = sql & vbCrLf & ", Avere"
        sql = sql & vbCrLf & ", TassoCambio"
        sql = sql & vbCrLf & ", Spunta"
        sql = sql & vbCrLf & ", Correzione"
        sql = sql & vbCrLf & ", Definito"
        sql = sql & vbCrLf & ", QuotaOng"
        sql = sql & vbCrLf & ", Quantita"
        sql = sql & vbCrLf & ", IdProg "
        sql = sql & vbCrLf & ", IdTipoR"
        sql = sql & vbCrLf & ", IdStato"
        sql = sql & vbCrLf & ", Acconti  "
        sql = sql & vbCrLf & ", Pagamento  "
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & "SELECT "
        sql = sql & vbCrLf & " 0"
        sql = sql & vbCrLf & ", 3"
        sql = sql & vbCrLf & ", " & Sede_Passaggio
        sql = sql & vbCrLf & ", " + StringaData(BPNData.Text)
        sql = sql & vbCrLf & ", " + StringaData(BPNDataBusta.Text)
        sql = sql & vbCrLf & ", " + StringaData(BPNDataBusta.Text)
        ' IDConto is IdContoA, and IDContoCp receives IdContoD, which the filter below makes 0.
        sql = sql & vbCrLf & ", IDContoA"
        sql = sql & vbCrLf & ", IDContoD"
        sql = sql & vbCrLf & ", " & C_ProgettoRendiconto
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ",  " & C_Valuta
        sql = sql & vbCrLf & ", " & C_ProgettoRendiconto
        sql = sql & vbCrLf & ", 0 "
        sql = sql & vbCrLf & ", " & C_SedeCompetenza
        sql = sql & vbCrLf & ",  " & C_SedeAmm
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", Description"

        ' Eleven zeros, QuotaOng included, as in the Ordine 5 insert.
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 1"
        sql = sql & vbCrLf & ", 0"
        ' IdTipoR keeps the template Id, which the duplicate check below compares against.
        sql = sql & vbCrLf & ", Id"
        sql = sql & vbCrLf & ", IdStato"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 0 "
        sql = sql & vbCrLf & "FROM BustePagaStd2024"
        If CheckLoco.Checked = True Then
            sql = sql & vbCrLf & "WHERE IdHq=0"
        Else
            sql = sql & vbCrLf & "WHERE IdHq=1"
        End If
        If CheckLoco.Checked = True Then
            sql = sql & vbCrLf & "AND IdStato=" & C_Stato
        Else
            C_Stato = 1
            sql = sql & vbCrLf & "AND IdStato=" & C_Stato
        End If
        sql = sql & vbCrLf & "And IDContoD = 0"

        sql = sql & vbCrLf & "AND IDContoA> 0"
        sql = sql & vbCrLf & "AND IdTipoAnagrafica  = " & C_TipoAnagrafica

        ' The duplicate check is keyed on account, Ordine 3 and the template Id stored in IdTipoR,
        ' so one account can appear once for each distinct template row.
        sql = sql & vbCrLf & "AND NOT Exists (Select IdConto From TempLggBusta" + NomePc + "  "
        sql = sql & vbCrLf & "               where idconto =BustePagaStd2024.IdContoA "

        sql = sql & vbCrLf & "               AND Ordine = 3"
        sql = sql & vbCrLf & "               AND IdTipoR = BustePagaStd2024.Id"

        sql = sql & vbCrLf & "               )"
        cn.Execute(sql)

        ' Fills IdGruppo from Conti.IdGruppoCoge for every row except Ordine 2, which keeps
        ' IdGruppoD from the template. Rows that were in the table before this call are refreshed
        ' too. An account missing from Conti leaves IdGruppo NULL, since the subquery returns no
        ' row.
        sql = "UPDATE TempLggBusta" + NomePc + " "
        sql = sql & vbCrLf & " SET IdGruppo = (Select IdGruppoCoge from Conti where IdConto =TempLggBusta" + NomePc + ".idconto)"
        sql = sql & vbCrLf & "WHERE NOT Ordine  =2"
        cn.Execute(sql)

        ' With no WHERE clause, every row in the work table, old or new, gets N_transizione.
        sql = "UPDATE TempLggBusta" + NomePc
        sql = sql & vbCrLf & "SET NumeroTransazione=" & N_transizione
        cn.Execute(sql)

        ' Also unconditional: IdStato on all rows becomes C_Stato, which is 1 whenever CheckLoco
        ' was unchecked, whatever IdStato the template rows carried.
        sql = "UPDATE TempLggBusta" + NomePc
        sql = sql & vbCrLf & " SET IdStato=" & C_Stato
        cn.Execute(sql)

        ' Leaves before the handler so a normal run shows no message.
        Exit Sub
' On any failure the error text is shown and the failing SQL is passed to SalvaInTxtComando.
' Resume Next then continues after the failing statement, so the remaining inserts and updates
' still execute.
Errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub


End Class
