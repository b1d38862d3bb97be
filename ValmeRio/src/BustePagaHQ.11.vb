' Fills the staging table TempLggBusta plus NomePc with accounting lines for one pay slip, taken
' from BustePagaStd2024. Five INSERT statements do this, and each tags its rows with its own
' Ordine value: 2, 9, 5, 3 and 10. Every inserted row gets its site, dates, currency, project and
' competence values from form controls and shared fields, and all amount columns start at 0. A
' series of UPDATEs then rewrites status, progress flag, group and quantity across the whole
' table, so they must run after the inserts. CheckLoco chooses whether IdHq=0 or IdHq=1 source
' rows are read; when it is unchecked, it also forces the shared C_Stato to 1 for every later
' statement. Each statement is built in the shared sql field and run on cn; on error the text is
' shown, saved, and execution resumes.
Imports VB = Microsoft.VisualBasic
Imports ADODB

Partial Class BustePagaHQ

    Private Sub CaricaBusta()
        ' Errors jump to errori, which resumes after the failing statement, so one failed INSERT
        ' does not stop the blocks that follow. The sql field still holds the failing text when
        ' the handler saves it.
        On Error GoTo errori

        'Inserimento quota debiti uganda

        sql = "INSERT INTO TempLggBusta" & NomePc & " ("
        ' The same 32-column list is repeated in every INSERT below, and each SELECT or VALUES
        ' list must match it in count and order. Adding a column therefore means editing all five
        ' blocks.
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
        ' Ordine 2 marks these rows. The later IdGruppo update skips Ordine 2, so these rows keep
        ' the IdGruppoD copied from the source.
        sql = sql & vbCrLf & ", 2"
        sql = sql & vbCrLf & ", " & Identificasede.Id_SedeGlobale
        ' StringaData output is pasted in as SQL text. DataTransazione comes from BPNData, while
        ' DataReport and DataFattura both come from BPNDataBusta.
        sql = sql & vbCrLf & ", " & StringaData(BPNData.Text)
        sql = sql & vbCrLf & ", " & StringaData(BPNDataBusta.Text)
        sql = sql & vbCrLf & ", " & StringaData(BPNDataBusta.Text)
        ' IDConto takes the source row's debit account and IDContoCp its credit account.
        sql = sql & vbCrLf & ", IDContoD"
        sql = sql & vbCrLf & ", IDContoA"
        ' The shared C_ProgettoRendiconto fills both IdProgetto and IdProgettoRendiconto.
        sql = sql & vbCrLf & ", " & C_ProgettoRendiconto
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ",  " & C_Valuta
        sql = sql & vbCrLf & ", " & C_ProgettoRendiconto
        sql = sql & vbCrLf & ", IdGruppoD"
        sql = sql & vbCrLf & ", " & C_SedeCompetenza
        sql = sql & vbCrLf & ",  " & C_SedeAmm
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", Description"
        ' These ten zeros fill ImportoDepositi through Definito, so every row enters with no
        ' amounts.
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
        ' Quantita starts at 1. The final update resets it to 0 for accounts outside IdMastro 4,
        ' which this block's EXISTS filter has already excluded.
        sql = sql & vbCrLf & ", 1"
        sql = sql & vbCrLf & ", 0"
        ' IdTipoR carries the source row's Id, which links each staging row back to its
        ' BustePagaStd2024 row.
        sql = sql & vbCrLf & ", Id"
        sql = sql & vbCrLf & ", IdStato"
        sql = sql & vbCrLf & "FROM BustePagaStd2024"
        ' A checked CheckLoco selects IdHq=0 source rows; an unchecked one selects IdHq=1.
        If CheckLoco.Checked = True Then
            sql = sql & vbCrLf & "WHERE IdHq=0"
        Else
            sql = sql & vbCrLf & "WHERE IdHq=1"
        End If

        sql = sql & vbCrLf & "And IDContoD > 0"
        If CheckLoco.Checked = True Then
            sql = sql & vbCrLf & "AND IdStato=" & C_Stato
        Else
            ' Assigning C_Stato changes the shared field. In the unchecked case, the value 1 then
            ' drives the status filter of every following block, the rounding row and the final
            ' IdStato update.
            C_Stato = 1
            sql = sql & vbCrLf & "AND IdStato=" & C_Stato
        End If
        sql = sql & vbCrLf & "AND QuotaOng = 1"
        sql = sql & vbCrLf & "AND IdTipoAnagrafica  = " & C_TipoAnagrafica
        ' Only rows whose debit account belongs to IdMastro 4 qualify; the Ordine 9 block has no
        ' such test.
        sql = sql & vbCrLf & "AND Exists (Select IdConto From conti where idconto =BustePagaStd2024.IdContoD and IdMastro =4)"
        cn.Execute(sql)

        'Inserimento contributo sussidio da contabilizzare negli anni successivi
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
        ' Ordine 9 uses the same column mapping as Ordine 2, but for rows where QuotaOng is not 1.
        ' A row with NULL QuotaOng falls out of both blocks, because neither QuotaOng = 1 nor NOT
        ' QuotaOng = 1 is true for NULL.
        sql = sql & vbCrLf & ", 9"
        sql = sql & vbCrLf & ", " & Identificasede.Id_SedeGlobale
        sql = sql & vbCrLf & ", " & StringaData(BPNData.Text)
        sql = sql & vbCrLf & ", " & StringaData(BPNDataBusta.Text)
        sql = sql & vbCrLf & ", " & StringaData(BPNDataBusta.Text)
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
        ' QuotaOng is copied from the source, so these rows keep whatever value other than 1 they
        ' had.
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

        sql = sql & vbCrLf & "And IDContoD > 0"
        ' Both branches append the same filter. In the unchecked case, C_Stato was already set to
        ' 1 by the first block.
        If CheckLoco.Checked = True Then
            sql = sql & vbCrLf & "AND IdStato=" & C_Stato
        Else
            sql = sql & vbCrLf & "AND IdStato=" & C_Stato
        End If
        sql = sql & vbCrLf & "AND NOT QuotaOng = 1"
        sql = sql & vbCrLf & "AND IdTipoAnagrafica  = " & C_TipoAnagrafica
        cn.Execute(sql)


        'Inserimento detrazioni dipendente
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
        ' Ordine 5 books one row per distinct combination of IDContoA, IdStato and Description
        ' (see GROUP BY). Each row goes on the credit account, with IDContoCp and idGruppo left at
        ' 0.
        sql = sql & vbCrLf & ", 5"
        sql = sql & vbCrLf & ", " & Identificasede.Id_SedeGlobale
        sql = sql & vbCrLf & ", " & StringaData(BPNData.Text)
        sql = sql & vbCrLf & ", " & StringaData(BPNDataBusta.Text)
        sql = sql & vbCrLf & ", " & StringaData(BPNDataBusta.Text)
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
        ' Description becomes 'Deb.' followed by the source description, a space and NomeDip, cut
        ' to 255 characters. Single quotes in NomeDip are doubled so the literal stays valid: a
        ' name with one apostrophe appears in the SQL with two, and is stored with one.
        sql = sql & vbCrLf & ", Left('Deb.'+Description +' '+ '" & Replace(NomeDip, "'", "''") & "',255)"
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
        ' There are eleven zeros here: the ten amount and flag columns plus QuotaOng, which this
        ' block sets to 0 instead of copying.
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 1"
        sql = sql & vbCrLf & ", 0 "
        ' IdTipoR is the constant 11 instead of a source Id, since a grouped row can stand for
        ' several source rows.
        sql = sql & vbCrLf & ", 11"
        sql = sql & vbCrLf & ", IdStato"
        sql = sql & vbCrLf & "FROM BustePagaStd2024"
        If CheckLoco.Checked = True Then
            sql = sql & vbCrLf & "WHERE IdHq=0"
        Else
            sql = sql & vbCrLf & "WHERE IdHq=1"
        End If

        sql = sql & vbCrLf & "And IDContoD > 0"
        If CheckLoco.Checked = True Then
            sql = sql & vbCrLf & "AND IdStato=" & C_Stato
        Else
            sql = sql & vbCrLf & "AND IdStato=" & C_Stato
        End If
        ' Both accounts must be set: IDContoD > 0 above and IDContoA > 0 here.
        sql = sql & vbCrLf & "AND IDContoA> 0"
        sql = sql & vbCrLf & "AND IdTipoAnagrafica  = " & C_TipoAnagrafica
        ' Every non-constant expression in the SELECT list uses only these three columns, which
        ' the GROUP BY requires. Any new source column added to the SELECT must also be grouped
        ' here or aggregated.
        sql = sql & vbCrLf & "GROUP BY "
        sql = sql & vbCrLf & "  IDContoA"
        sql = sql & vbCrLf & ", IdStato"
        sql = sql & vbCrLf & ", Description "
        cn.Execute(sql)


        'Inserimento quote lud da contabilizzare negli anni successivi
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
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & "SELECT "
        sql = sql & vbCrLf & " 0"
        ' Ordine 3 takes rows with no debit account (IDContoD = 0) but a credit account, and books
        ' them on IDContoA. IDContoCp receives IDContoD, which the filter makes 0.
        sql = sql & vbCrLf & ", 3"
        sql = sql & vbCrLf & ", " & Identificasede.Id_SedeGlobale
        sql = sql & vbCrLf & ", " & StringaData(BPNData.Text)
        sql = sql & vbCrLf & ", " & StringaData(BPNDataBusta.Text)
        sql = sql & vbCrLf & ", " & StringaData(BPNDataBusta.Text)
        sql = sql & vbCrLf & ", IDContoA"
        sql = sql & vbCrLf & ", IDContoD"
        sql = sql & vbCrLf & ", " & C_ProgettoRendiconto
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ",  " & C_Valuta
        sql = sql & vbCrLf & ", " & C_ProgettoRendiconto
        ' idGruppo starts at 0; the later update fills it from the account's IdGruppoCoge.
        sql = sql & vbCrLf & ", 0 "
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
        sql = sql & vbCrLf & ", 0"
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

        ' IDContoD = 0 here is the complement of the IDContoD > 0 test in the three blocks above,
        ' so a source row with both accounts set never reaches Ordine 3.
        sql = sql & vbCrLf & "And IDContoD = 0"
        If CheckLoco.Checked = True Then
            sql = sql & vbCrLf & "AND IdStato=" & C_Stato
        Else
            sql = sql & vbCrLf & "AND IdStato=" & C_Stato
        End If
        sql = sql & vbCrLf & "AND IDContoA> 0"
        sql = sql & vbCrLf & "AND IdTipoAnagrafica  = " & C_TipoAnagrafica
        cn.Execute(sql)

        ' The rounding row is added only when IsNothing.IsNt returns False for
        ' F_ContoArrotondamento.
        If IsNothing.IsNt(LeggiTabellaBustePaga.F_ContoArrotondamento) = False Then
            'Inserimento arrotondamento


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
            sql = sql & vbCrLf & " )"
            ' This block inserts one fixed row with VALUES instead of a SELECT, so it is added
            ' once per call whatever the source rows are.
            sql = sql & vbCrLf & "VALUES ( "
            sql = sql & vbCrLf & " 0"
            sql = sql & vbCrLf & ", 10"
            sql = sql & vbCrLf & ", " & Identificasede.Id_SedeGlobale
            sql = sql & vbCrLf & ", " & StringaData(BPNData.Text)
            sql = sql & vbCrLf & ", " & StringaData(BPNDataBusta.Text)
            sql = sql & vbCrLf & ", " & StringaData(BPNDataBusta.Text)
            ' The rounding account is pasted in as SQL text and becomes IDConto, with no
            ' counterpart account.
            sql = sql & vbCrLf & ", " & LeggiTabellaBustePaga.F_ContoArrotondamento


            sql = sql & vbCrLf & ", 0"
            sql = sql & vbCrLf & ", " & C_ProgettoRendiconto
            sql = sql & vbCrLf & ", 0"
            sql = sql & vbCrLf & ",  " & C_Valuta
            sql = sql & vbCrLf & ", " & C_ProgettoRendiconto
            sql = sql & vbCrLf & ", 0 "
            sql = sql & vbCrLf & ", " & C_SedeCompetenza
            sql = sql & vbCrLf & ",  " & C_SedeAmm
            sql = sql & vbCrLf & ", 0"
            sql = sql & vbCrLf & ", 'Arrotondamento busta paga'"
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
            ' Quantita is 1 here as well; the final update sets it to 0 if the rounding account is
            ' not in IdMastro 4.
            sql = sql & vbCrLf & ", 1"
            sql = sql & vbCrLf & ", 0"
            ' IdTipoR is the constant 1, and IdStato is taken directly from C_Stato instead of a
            ' source column.
            sql = sql & vbCrLf & ", 1"
            sql = sql & vbCrLf & ", " & C_Stato
            sql = sql & vbCrLf & ")"
            cn.Execute(sql)
        End If



        If CheckLoco.Checked = True Then
            sql = sql & vbCrLf & "WHERE HQ=0"
        Else
            sql = sql & vbCrLf & "WHERE HQ=1"
        End If
        ' Sets IdStato on every staging row to C_Stato, overwriting the IdStato copied from the
        ' source rows.
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & " SET IdStato=" & C_Stato
        cn.Execute(sql)
        ' For rows with a contact, IdConto is replaced by the account of that contact's anagraphic
        ' type. Every row inserted by this method has IDContatto 0, so none of them is changed. A
        ' contact with no matching type yields NULL.
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & " SET IdConto = "
        sql = sql & vbCrLf & " (SELECT   T.IDConto FROM   contatti C INNER JOIN tipoanagrafica T ON C.IdTipoAnagrafica = T.IdTipoAnagrafica "
        sql = sql & vbCrLf & "                         where C.IdContatto =TempLggBusta" & NomePc & ".idcontatto)"
        sql = sql & vbCrLf & "WHERE IdContatto >0"
        cn.Execute(sql)
        ' Sets IdProg to 1 on every row, replacing the 0 written by each insert.
        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET IdProg = 1"
        cn.Execute(sql)
        ' Runs after the IdConto update, so it reads the final account. Each row except Ordine 2
        ' takes IdGruppoCoge from Conti, and gets NULL if its IdConto has no match.
        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET IdGruppo = (Select IdGruppoCoge from Conti where IdConto =TempLggBusta" & NomePc & ".idconto)"
        sql = sql & vbCrLf & "WHERE NOT Ordine  =2"
        cn.Execute(sql)
        ' Runs last, so it tests the final IdConto. Rows whose account is not in IdMastro 4 drop
        ' Quantita from 1 to 0, while Ordine 2 rows already passed this test on insert and keep 1.
        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET Quantita = 0"
        sql = sql & vbCrLf & "WHERE "
        sql = sql & vbCrLf & "NOT Exists (Select IdConto From conti where idconto =TempLggBusta" & NomePc & ".IdConto and IdMastro =4)"
        cn.Execute(sql)

        ' Exit Sub keeps normal flow from falling into the error handler.
        Exit Sub

errori:
        MsgBox(Err.Description)
        ' SalvaInTxtComando receives the SQL text that was being executed when the error occurred.
        SalvaInTxtComando(sql)
        ' Resume Next continues with the statement after the one that raised the error. A failed
        ' Execute is skipped, and the next block is still built and run.
        Resume Next
    End Sub

End Class
