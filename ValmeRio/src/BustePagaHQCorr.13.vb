' Fills a temporary ledger table, whose name ends in ApriDbSede.NomePc, with the lines of one
' payroll slip drawn from BustePagaStd2024. The rows to copy are limited to those with IdHq = 1,
' IdStato = 1 and the anagraphic type in C_TipoAnagrafica. Every row shares the transaction number
' N_transizione, the site Sede_Passaggio, the dates from BPNData and BPNDataBusta, and the
' currency, project and site codes held in the form's C_ fields, which must be set before
' CaricaBusta runs. After four inserts, each tagged with its own Ordine value, later UPDATEs
' rewrite state, account, IdProg and group on the whole table.
Partial Class BustePagaHQCorr
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs six to nine statements on cn in a fixed order; the final UPDATEs depend on the rows the
    ''' inserts have just written. All amount columns are written as 0 here, so the rows carry only
    ''' accounts, descriptions and keys.
    ''' </summary>
    Private Sub CaricaBusta()
        ' Any failing statement jumps to Errore_, which reports it and resumes, so one bad
        ' statement does not stop the statements after it.
        On Error GoTo Errore_

        ' Ordine 2: one row per source line that has a debit account. IDContoD becomes IDConto,
        ' IDContoA becomes the counter-account, and the source group IdGruppoD is kept.
        sql = "INSERT INTO TempLggBusta" & ApriDbSede.NomePc & " ("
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
        ' Transaction number, site and C_ values are joined into the SQL text as they are, so each
        ' must already be a valid SQL literal.
        sql = sql & vbCrLf & " " & N_transizione
        sql = sql & vbCrLf & ", 2"
        sql = sql & vbCrLf & ",  " & Sede_Passaggio
        ' DataTransazione comes from BPNData, and both DataReport and DataFattura come from
        ' BPNDataBusta.
        sql = sql & vbCrLf & ", " & ModuliUniversali.StringaData(BPNData.Text)
        sql = sql & vbCrLf & ", " & ModuliUniversali.StringaData(BPNDataBusta.Text)
        sql = sql & vbCrLf & ", " & ModuliUniversali.StringaData(BPNDataBusta.Text)
        sql = sql & vbCrLf & ", IDContoD"
        sql = sql & vbCrLf & ", IDContoA"
        sql = sql & vbCrLf & ", " & C_ProgettoRendiconto   'IdProgetto
        sql = sql & vbCrLf & ", 0" ' IDContatto
        sql = sql & vbCrLf & ",  " & C_Valuta
        sql = sql & vbCrLf & ", " & C_ProgettoRendiconto
        sql = sql & vbCrLf & ", IdGruppoD"
        sql = sql & vbCrLf & ", " & C_SedeCompetenza
        sql = sql & vbCrLf & ",  " & C_SedeAmm
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", Description"
        ' These ten zeros fill ImportoDepositi through Definito. The column list and the SELECT
        ' list are matched only by position, so adding a column means adding a value at the same
        ' place in both.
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
        ' QuotaOng is copied, Quantita is 1, IdProg is 0 until the later UPDATE sets it, and
        ' IdTipoR takes the source row's Id, linking each ledger line back to its source row.
        sql = sql & vbCrLf & ", QuotaOng"
        sql = sql & vbCrLf & ", 1"
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", Id"
        sql = sql & vbCrLf & ", IdStato"
        sql = sql & vbCrLf & "FROM BustePagaStd2024"
        ' Filter shared with the Ordine 5 insert, so both read the same set of source rows.
        sql = sql & vbCrLf & "WHERE IdHq = 1 "
        sql = sql & vbCrLf & "And IDContoD > 0"
        sql = sql & vbCrLf & "AND IdStato=1"
        sql = sql & vbCrLf & "AND IdTipoAnagrafica  = " & C_TipoAnagrafica
        cn.Execute(sql)

        sql = "INSERT INTO TempLggBusta" & ApriDbSede.NomePc & " ("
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
        sql = sql & vbCrLf & " " & N_transizione
        ' Ordine 5: one summary line per distinct IDContoA and IdStato pair. With three source
        ' rows posting to account A and two to account B, all in state 1, the GROUP BY yields two
        ' rows.
        sql = sql & vbCrLf & ", 5"
        sql = sql & vbCrLf & ",  " & Sede_Passaggio
        sql = sql & vbCrLf & ", " & ModuliUniversali.StringaData(BPNData.Text)
        sql = sql & vbCrLf & ", " & ModuliUniversali.StringaData(BPNDataBusta.Text)
        sql = sql & vbCrLf & ", " & ModuliUniversali.StringaData(BPNDataBusta.Text)
        sql = sql & vbCrLf & ", IDContoA"
        ' The counter-account and the group are 0 here. The group is filled later from Conti,
        ' because the final UPDATE skips only Ordine 2.
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", " & C_ProgettoRendiconto   'IdProgetto
        sql = sql & vbCrLf & ", 0" ' IDContatto
        sql = sql & vbCrLf & ",  " & C_Valuta
        sql = sql & vbCrLf & ", " & C_ProgettoRendiconto
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", " & C_SedeCompetenza
        sql = sql & vbCrLf & ",  " & C_SedeAmm
        sql = sql & vbCrLf & ", 0"
        ' The employee name is appended straight after "Prev." with no space, and quotes are
        ' doubled so that a name like O'Neil stays inside the SQL literal.
        sql = sql & vbCrLf & ", 'Debito Oneri Prev." & Replace(NomeDip, "'", "''") & "'"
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
        ' Here the zeros run through QuotaOng (eleven values), unlike Ordine 2, which copies
        ' QuotaOng from the source.
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", 1"
        sql = sql & vbCrLf & ", 0 "
        ' IdTipoR is the constant 11 rather than a source Id, because a grouped line has no single
        ' source row.
        sql = sql & vbCrLf & ", 11"
        sql = sql & vbCrLf & ", IdStato"
        sql = sql & vbCrLf & "FROM BustePagaStd2024"
        sql = sql & vbCrLf & "WHERE IdHq = 1 "
        sql = sql & vbCrLf & "And IDContoD > 0"
        sql = sql & vbCrLf & "AND IdStato=1"
        sql = sql & vbCrLf & "AND IdTipoAnagrafica  = " & C_TipoAnagrafica
        sql = sql & vbCrLf & "GROUP BY "
        sql = sql & vbCrLf & "  IDContoA"
        sql = sql & vbCrLf & ", IdStato"
        cn.Execute(sql)


        'CONTI DI ARRIVO A

        sql = "INSERT INTO TempLggBusta" & ApriDbSede.NomePc & " ("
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
        sql = sql & vbCrLf & " " & N_transizione
        ' Ordine 3 covers the source rows that Ordine 2 skips (IDContoD = 0). It posts to
        ' IDContoA, so IDContoCp ends up 0.
        sql = sql & vbCrLf & ", 3"
        sql = sql & vbCrLf & ", " & Sede_Passaggio
        sql = sql & vbCrLf & ", " & ModuliUniversali.StringaData(BPNData.Text)
        sql = sql & vbCrLf & ", " & ModuliUniversali.StringaData(BPNDataBusta.Text)
        sql = sql & vbCrLf & ", " & ModuliUniversali.StringaData(BPNDataBusta.Text)
        sql = sql & vbCrLf & ", IDContoA"
        sql = sql & vbCrLf & ", IDContoD"
        sql = sql & vbCrLf & ", " & C_ProgettoRendiconto
        sql = sql & vbCrLf & ", 0" ' IDContatto
        sql = sql & vbCrLf & ",  " & C_Valuta
        sql = sql & vbCrLf & ", " & C_ProgettoRendiconto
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
        sql = sql & vbCrLf & "WHERE IdHq = 1 "
        ' This condition is the exact complement of IDContoD > 0 above, so each filtered source
        ' row goes to either Ordine 2 or Ordine 3, never both; rows with a negative IDContoD go to
        ' neither.
        sql = sql & vbCrLf & "And IDContoD = 0"
        sql = sql & vbCrLf & "AND IdStato = 1"
        sql = sql & vbCrLf & "AND IdTipoAnagrafica  = " & C_TipoAnagrafica
        cn.Execute(sql)


        'ARROTONDAMENTO
        sql = "INSERT INTO TempLggBusta" & ApriDbSede.NomePc & " ("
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
        ' Ordine 10 is a single literal row, inserted once per call whatever the source holds.
        sql = sql & vbCrLf & "VALUES ( "
        sql = sql & vbCrLf & " " & N_transizione
        sql = sql & vbCrLf & ", 10"
        sql = sql & vbCrLf & ", " & Sede_Passaggio
        sql = sql & vbCrLf & ", " & ModuliUniversali.StringaData(BPNData.Text)
        sql = sql & vbCrLf & ", " & ModuliUniversali.StringaData(BPNDataBusta.Text)
        sql = sql & vbCrLf & ", " & ModuliUniversali.StringaData(BPNDataBusta.Text)
        ' The rounding account comes from LeggiTabellaBustePaga.F_ContoArrotondamento(), and its
        ' result is placed into the SQL unquoted.
        sql = sql & vbCrLf & ", " & LeggiTabellaBustePaga.F_ContoArrotondamento()
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", " & C_ProgettoRendiconto
        sql = sql & vbCrLf & ", 0" ' IDContatto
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
        sql = sql & vbCrLf & ", 1"
        sql = sql & vbCrLf & ", 0"
        ' IdTipoR and IdStato are both set to 1 for the rounding line.
        sql = sql & vbCrLf & ", 1"
        sql = sql & vbCrLf & ", 1"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        ' When C_Stato holds a value, the state of every row in the table is overwritten,
        ' including the rows just copied with IdStato = 1. When IsNt reports C_Stato as empty, the
        ' copied states stay.
        If IsNt(C_Stato) = False Then
            sql = "UPDATE TempLggBusta" & ApriDbSede.NomePc
            sql = sql & vbCrLf & " SET IdStato=" & C_Stato
            cn.Execute(sql)
        End If

        ' Replaces IdConto with the account of the contact's anagraphic type, found through
        ' contatti and tipoanagrafica. The four inserts above all write IDContatto 0, so rows from
        ' them are not changed by this step.
        sql = "UPDATE TempLggBusta" & ApriDbSede.NomePc
        sql = sql & vbCrLf & " SET IdConto = "
        sql = sql & vbCrLf & " (SELECT   T.IDConto FROM   contatti C INNER JOIN tipoanagrafica T ON C.IdTipoAnagrafica = T.IdTipoAnagrafica "
        sql = sql & vbCrLf & "                         where C.IdContatto =TempLggBusta" & ApriDbSede.NomePc & ".idcontatto)"
        sql = sql & vbCrLf & "WHERE IdContatto >0"
        cn.Execute(sql)


        ' IdProg is set to 1 on every row without a WHERE, replacing the 0 written by each insert.
        sql = "UPDATE TempLggBusta" & ApriDbSede.NomePc & " "
        sql = sql & vbCrLf & " SET IdProg = 1"
        cn.Execute(sql)

        sql = "UPDATE TempLggBusta" & ApriDbSede.NomePc & " "
        ' Looks up the group as Conti.IdGruppoCoge of the row's account. If no account matches,
        ' the subquery yields NULL for that row.
        sql = sql & vbCrLf & " SET IdGruppo = (Select IdGruppoCoge from Conti where IdConto =TempLggBusta" & ApriDbSede.NomePc & ".idconto)"
        ' Ordine 2 rows are excluded, so they keep the IdGruppoD copied from the source.
        sql = sql & vbCrLf & "WHERE NOT Ordine  =2"
        cn.Execute(sql)

        ' Leaves before the handler, so a successful run shows no message.
        Exit Sub
Errore_:
        ' Shows the error text and saves the failing statement through SalvaInTxtComando. Resume
        ' Next then continues with the line after the failed cn.Execute, so the table can be left
        ' with some steps applied and others not.
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub


End Class
