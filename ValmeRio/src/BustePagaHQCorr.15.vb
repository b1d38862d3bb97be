' Builds the working rows for one pay slip in a SQL Server table named TempLggBusta plus NomePc,
' using SQL strings sent through cn.Execute. InizializzaBusta recreates the table and generates
' template rows from BustePagaStd2024 in blocks tagged by Ordine: 2, 9, 5, 3 and an optional 10.
' Each block is filtered by CheckLoco (which sets IdHq and the state), by C_TipoAnagrafica and by
' C_Stato, and every block is then stamped with IdProg 1. It then copies the saved Ordine 0–1 rows
' of transaction N_transizione, reloads saved deposit and withdrawal sums into matching rows,
' derives the payment balance rows and calls BPNCalcolaPrezzo. The form values it reads must be
' set before the call, and leaving CheckLoco unchecked overwrites C_Stato with 1.
Imports ADODB
Imports System.Math
Partial Friend Class BustePagaHQCorr
    Inherits System.Windows.Forms.Form

    Private Sub InizializzaBusta()
        ' Resume Next lets the DROP fail quietly when the table does not exist yet, so the CREATE
        ' still runs; a failing CREATE is also swallowed and only shows up later, when the inserts
        ' fall into the TEMPLBTC handler.
        On Error Resume Next
        ' Dropping first throws away the rows of any previous slip, so each run starts from an
        ' empty table; the NomePc suffix gives each NomePc value its own table.
        sql = "DROP TABLE [TempLggBusta" & NomePc & "] "
        cn.Execute(sql)

        ' The column order here does not matter to the inserts below, because each of them names
        ' its target columns explicitly.
        sql = "CREATE TABLE [TempLggBusta" & NomePc & "] ("
        ' The identity numbers rows in insertion order, restarting at 1 after each recreate; no
        ' insert supplies it.
        sql = sql + vbNewLine + " IDTransazione int  IDENTITY(1,1) NOT NULL"
        sql = sql + vbNewLine + ", NumeroTransazione int NULL"
        sql = sql + vbNewLine + ", IdSede int NULL"
        sql = sql + vbNewLine + ", IdProg int NULL"
        sql = sql + vbNewLine + ", IdTipoR int NULL"
        sql = sql + vbNewLine + ", IdStato Int Null"
        sql = sql + vbNewLine + ", Ordine int NULL"
        sql = sql + vbNewLine + ", DataTransazione smalldatetime NULL"
        sql = sql + vbNewLine + ", DataReport smalldatetime NULL"
        sql = sql + vbNewLine + ", DataFattura smalldatetime NULL"
        sql = sql + vbNewLine + ", IDConto int NULL"
        sql = sql + vbNewLine + ", IDContoCp int NULL"
        sql = sql + vbNewLine + ", IdProgetto int NULL"
        sql = sql + vbNewLine + ", IDContatto int NULL"
        sql = sql + vbNewLine + ", IdProgettoRendiconto int NULL"
        sql = sql + vbNewLine + ", Badge nvarchar(20) NULL"
        sql = sql + vbNewLine + ", IdValuta int NULL"
        sql = sql + vbNewLine + ", idGruppo int NULL"
        sql = sql + vbNewLine + ", IdSedeCompetenza int NULL"
        sql = sql + vbNewLine + ", idSedeAmm int NULL"
        sql = sql + vbNewLine + ", idPagamento int NULL"
        sql = sql + vbNewLine + ", Description nvarchar(255) NULL"
        sql = sql + vbNewLine + ", Ref_Nr nvarchar(255) NULL"
        ' The template inserts write 0 in these four amounts, and the later updates assign a sum
        ' only when it is not NULL, so rows with nothing saved keep 0.
        sql = sql + vbNewLine + ", ImportoDepositi decimal(18, 2) NOT NULL Default 0"
        sql = sql + vbNewLine + ", ImportoPrelievi decimal(18, 2) NOT NULL Default 0"
        sql = sql + vbNewLine + ", EuroDepositi decimal(18, 2) NOT NULL Default 0"
        sql = sql + vbNewLine + ", EuroPrelievi decimal(18, 2) NOT NULL Default 0"
        ' PercOneri is in no insert list of this method, so every row gets its default 0; Badge,
        ' Ref_Nr, Differenza, NrRes, Prezzo and NrPr are likewise never written here and stay
        ' NULL.
        sql = sql + vbNewLine + ", PercOneri decimal(18, 10) NOT NULL Default 0"
        sql = sql + vbNewLine + ", Dare decimal(18, 2) NULL"
        sql = sql + vbNewLine + ", Avere decimal(18, 2) NULL"
        sql = sql + vbNewLine + ", Differenza decimal(18, 2) NULL"
        sql = sql + vbNewLine + ", TassoCambio decimal(18, 2) NULL"
        sql = sql + vbNewLine + ", Spunta smallint NULL"
        sql = sql + vbNewLine + ", Correzione smallint NULL"
        sql = sql + vbNewLine + ", Definito smallint NULL"
        sql = sql + vbNewLine + ", QuotaOng Bit Not Null Default 0"
        sql = sql + vbNewLine + ", NrRes INT NULL"
        sql = sql + vbNewLine + ", Quantita Decimal(12, 2) NULL"
        sql = sql + vbNewLine + ", Prezzo Decimal(18, 2) NULL"
        sql = sql + vbNewLine + ", NrPr nvarchar(20) NULL"
        ' The Ordine 9 insert does not list Acconti and Pagamento, so its rows hold NULL here,
        ' while the other generated blocks write 0.
        sql = sql + vbNewLine + ", Acconti Decimal(18,2)  Null "
        sql = sql + vbNewLine + ", Pagamento Decimal(18,2)  Null "


        sql = sql + vbNewLine + " )"

        cn.Execute(sql)
        ' From here on, each failing statement jumps to TEMPLBTC, which reports it, logs the SQL
        ' and resumes at the next line, so later steps still run on whatever rows exist.
        On Error GoTo TEMPLBTC
        ' Block Ordine 2 adds one row per matching template row, posting IDContoD as the account
        ' and IDContoA as IDContoCp; the final update totals these rows by IDContoCp into the
        ' Ordine 5 balance rows.
        sql = "INSERT INTO TempLggBusta" & NomePc & " ("
        sql = sql + vbNewLine + " NumeroTransazione"
        sql = sql + vbNewLine + ", Ordine"
        sql = sql + vbNewLine + ", IdSede"
        sql = sql + vbNewLine + ", DataTransazione"
        sql = sql + vbNewLine + ", DataReport"
        sql = sql + vbNewLine + ", DataFattura"
        sql = sql + vbNewLine + ", IDConto"
        sql = sql + vbNewLine + ", IDContoCp"
        sql = sql + vbNewLine + ", IdProgetto"
        sql = sql + vbNewLine + ", IDContatto"
        sql = sql + vbNewLine + ", IdValuta"
        sql = sql + vbNewLine + ", IdProgettoRendiconto"
        sql = sql + vbNewLine + ", idGruppo"
        sql = sql + vbNewLine + ", IdSedeCompetenza"
        sql = sql + vbNewLine + ", idSedeAmm"
        sql = sql + vbNewLine + ", idPagamento"
        sql = sql + vbNewLine + ", Description"
        sql = sql + vbNewLine + ", ImportoDepositi"
        sql = sql + vbNewLine + ", ImportoPrelievi"
        sql = sql + vbNewLine + ", EuroDepositi"
        sql = sql + vbNewLine + ", EuroPrelievi"
        sql = sql + vbNewLine + ", Dare"
        sql = sql + vbNewLine + ", Avere"
        sql = sql + vbNewLine + ", TassoCambio"
        sql = sql + vbNewLine + ", Spunta"
        sql = sql + vbNewLine + ", Correzione"
        sql = sql + vbNewLine + ", Definito"
        sql = sql + vbNewLine + ", QuotaOng"
        sql = sql + vbNewLine + ", Quantita"
        sql = sql + vbNewLine + ", IdProg"
        sql = sql + vbNewLine + ", IdTipoR"
        sql = sql + vbNewLine + ", IdStato"
        sql = sql + vbNewLine + ", Acconti  "
        sql = sql + vbNewLine + ", Pagamento  "

        sql = sql + vbNewLine + " )"

        'Stipendio Lordo solo se importodepositi>0
        sql = sql + vbNewLine + "SELECT "
        ' NumeroTransazione starts at 0 on every generated row and is set to N_transizione by a
        ' later update.
        sql = sql + vbNewLine + " 0"
        ' The final balance update reads rows by this Ordine value, and the group update skips
        ' them because of it.
        sql = sql + vbNewLine + ", 2"
        sql = sql + vbNewLine + ", " & Sede_Passaggio
        ' DataTransazione comes from BPNData, and both DataReport and DataFattura come from
        ' BPNDataBusta, each turned into SQL text by StringaData.
        sql = sql + vbNewLine + ", " & StringaData(BPNData.Text)
        sql = sql + vbNewLine + ", " & StringaData(BPNDataBusta.Text)
        sql = sql + vbNewLine + ", " & StringaData(BPNDataBusta.Text)
        sql = sql + vbNewLine + ", IDContoD"
        sql = sql + vbNewLine + ", IDContoA"
        ' The same C_ProgettoRendiconto value fills both IdProgetto and IdProgettoRendiconto.
        sql = sql + vbNewLine + ", " & C_ProgettoRendiconto
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ",  " & C_Valuta
        sql = sql + vbNewLine + ", " & C_ProgettoRendiconto
        ' These rows keep the template's IdGruppoD, because the group update below excludes Ordine
        ' 2.
        sql = sql + vbNewLine + ", IdGruppoD"
        sql = sql + vbNewLine + ", " & C_SedeCompetenza
        sql = sql + vbNewLine + ",  " & C_SedeAmm
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", Description"
        ' Ten zeros, from ImportoDepositi through Definito in the column order above; the amounts
        ' are filled later from saved data.
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", 0"
        ' QuotaOng is copied and is always 1 because of the WHERE; Quantita is 1, and IdProg is 0
        ' until the blanket update sets it to 1.
        sql = sql + vbNewLine + ", QuotaOng"
        sql = sql + vbNewLine + ", 1"
        sql = sql + vbNewLine + ", 0"
        ' IdTipoR takes the template row's Id; together with Ordine, IdProg and QuotaOng it is the
        ' key the reload updates use to find this row's saved amounts.
        sql = sql + vbNewLine + ", Id"
        sql = sql + vbNewLine + ", IdStato"
        sql = sql + vbNewLine + ", 0 "
        sql = sql + vbNewLine + ", 0 "
        sql = sql + vbNewLine + "FROM BustePagaStd2024"
        ' Checked selects templates with IdHq=0 and the current C_Stato, and unchecked selects
        ' IdHq=1 with state 1; exactly one WHERE line is added, since Checked is either True or
        ' False.
        If CheckLoco.Checked = True Then sql = sql + vbNewLine + "WHERE IdHq=0"
        If CheckLoco.Checked = False Then sql = sql + vbNewLine + "WHERE IdHq=1"
        If CheckLoco.Checked = True Then
            sql = sql + vbNewLine + "AND IdStato=" & C_Stato
        Else
            ' This assignment changes the form-level C_Stato, not only this query, so the Ordine
            ' 10 row and any later reader of C_Stato see 1.
            C_Stato = 1
            sql = sql + vbNewLine + "AND IdStato=" & C_Stato
        End If
        sql = sql + vbNewLine + "And IDContoD > 0"
        ' Only QuotaOng = 1 templates reach Ordine 2; QuotaOng = 1 templates that fail the
        ' IdMastro test below fall into neither this block nor Ordine 9.
        sql = sql + vbNewLine + "AND QuotaOng = 1"
        sql = sql + vbNewLine + "AND IdTipoAnagrafica  = " & C_TipoAnagrafica
        ' The EXISTS test requires the debit account to be in Conti with IdMastro 4; a template
        ' whose IDContoD has no Conti row is left out.
        sql = sql + vbNewLine + "AND Exists (Select IdConto From conti where idconto =BustePagaStd2024.IdContoD and IdMastro =4)"

        cn.Execute(sql)
        'Imposte
        sql = "INSERT INTO TempLggBusta" & NomePc & " ("
        ' Block Ordine 9 takes the templates whose QuotaOng is not 1; its column list ends at
        ' IdStato, which leaves Acconti and Pagamento NULL.
        sql = sql + vbNewLine + " NumeroTransazione"
        sql = sql + vbNewLine + ", Ordine"
        sql = sql + vbNewLine + ", IdSede"
        sql = sql + vbNewLine + ", DataTransazione"
        sql = sql + vbNewLine + ", DataReport"
        sql = sql + vbNewLine + ", DataFattura"
        sql = sql + vbNewLine + ", IDConto"
        sql = sql + vbNewLine + ", IDContoCp"
        sql = sql + vbNewLine + ", IdProgetto"
        sql = sql + vbNewLine + ", IDContatto"
        sql = sql + vbNewLine + ", IdValuta"
        sql = sql + vbNewLine + ", IdProgettoRendiconto"
        sql = sql + vbNewLine + ", idGruppo"
        sql = sql + vbNewLine + ", IdSedeCompetenza"
        sql = sql + vbNewLine + ", idSedeAmm"
        sql = sql + vbNewLine + ", idPagamento"
        sql = sql + vbNewLine + ", Description"
        sql = sql + vbNewLine + ", ImportoDepositi"
        sql = sql + vbNewLine + ", ImportoPrelievi"
        sql = sql + vbNewLine + ", EuroDepositi"
        sql = sql + vbNewLine + ", EuroPrelievi"
        sql = sql + vbNewLine + ", Dare"
        sql = sql + vbNewLine + ", Avere"
        sql = sql + vbNewLine + ", TassoCambio"
        sql = sql + vbNewLine + ", Spunta"
        sql = sql + vbNewLine + ", Correzione"
        sql = sql + vbNewLine + ", Definito"
        sql = sql + vbNewLine + ", QuotaOng"
        sql = sql + vbNewLine + ", Quantita"
        sql = sql + vbNewLine + ", IdProg"
        sql = sql + vbNewLine + ", IdTipoR"
        sql = sql + vbNewLine + ", IdStato"
        sql = sql + vbNewLine + " )"

        'Stipendio Lordo
        sql = sql + vbNewLine + "SELECT "
        sql = sql + vbNewLine + " 0"
        ' Apart from the QuotaOng filter and the shorter column list, this SELECT matches the
        ' Ordine 2 block column for column.
        sql = sql + vbNewLine + ", 9"
        sql = sql + vbNewLine + ",  " & Sede_Passaggio
        sql = sql + vbNewLine + ", " & StringaData(BPNData.Text)
        sql = sql + vbNewLine + ", " & StringaData(BPNDataBusta.Text)
        sql = sql + vbNewLine + ", " & StringaData(BPNDataBusta.Text)
        sql = sql + vbNewLine + ", IDContoD"
        sql = sql + vbNewLine + ", IDContoA"
        sql = sql + vbNewLine + ", " & C_ProgettoRendiconto
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ",  " & C_Valuta
        sql = sql + vbNewLine + ", " & C_ProgettoRendiconto
        sql = sql + vbNewLine + ", IdGruppoD"
        sql = sql + vbNewLine + ", " & C_SedeCompetenza
        sql = sql + vbNewLine + ",  " & C_SedeAmm
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", Description"
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", QuotaOng"
        sql = sql + vbNewLine + ", 1"
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", Id"
        sql = sql + vbNewLine + ", IdStato"
        sql = sql + vbNewLine + "FROM BustePagaStd2024"
        If CheckLoco.Checked = True Then sql = sql + vbNewLine + "WHERE IdHq=0"
        If CheckLoco.Checked = False Then sql = sql + vbNewLine + "WHERE IdHq=1"

        If CheckLoco.Checked = True Then
            sql = sql + vbNewLine + "AND IdStato=" & C_Stato
        Else
            C_Stato = 1
            sql = sql + vbNewLine + "AND IdStato=" & C_Stato
        End If
        sql = sql + vbNewLine + "And IDContoD > 0"
        sql = sql + vbNewLine + "AND IdTipoAnagrafica  = " & C_TipoAnagrafica
        ' NOT QuotaOng = 1 also drops templates whose QuotaOng is NULL, because the comparison is
        ' unknown for them; there is no IdMastro test here, and these rows get their group from
        ' Conti later.
        sql = sql + vbNewLine + "AND NOT QuotaOng = 1"
        cn.Execute(sql)

        'SALDO PAGAMENTO
        sql = "INSERT INTO TempLggBusta" & NomePc & " ("
        ' Block Ordine 5 adds one balance row per distinct IDContoA, IdStato and Description among
        ' templates that have both accounts set; its ImportoPrelievi is filled at the end from the
        ' Ordine 2 rows.
        sql = sql + vbNewLine + " NumeroTransazione"
        sql = sql + vbNewLine + ", Ordine"
        sql = sql + vbNewLine + ", IdSede"
        sql = sql + vbNewLine + ", DataTransazione"
        sql = sql + vbNewLine + ", DataReport"
        sql = sql + vbNewLine + ", DataFattura"
        sql = sql + vbNewLine + ", IDConto"
        sql = sql + vbNewLine + ", IDContoCp"
        sql = sql + vbNewLine + ", IdProgetto"
        sql = sql + vbNewLine + ", IDContatto"
        sql = sql + vbNewLine + ", IdValuta"
        sql = sql + vbNewLine + ", IdProgettoRendiconto"
        sql = sql + vbNewLine + ", idGruppo"
        sql = sql + vbNewLine + ", IdSedeCompetenza"
        sql = sql + vbNewLine + ", idSedeAmm"
        sql = sql + vbNewLine + ", idPagamento"
        sql = sql + vbNewLine + ", Description"
        sql = sql + vbNewLine + ", ImportoDepositi"
        sql = sql + vbNewLine + ", ImportoPrelievi"
        sql = sql + vbNewLine + ", EuroDepositi"
        sql = sql + vbNewLine + ", EuroPrelievi"
        sql = sql + vbNewLine + ", Dare"
        sql = sql + vbNewLine + ", Avere"
        sql = sql + vbNewLine + ", TassoCambio"
        sql = sql + vbNewLine + ", Spunta"
        sql = sql + vbNewLine + ", Correzione"
        sql = sql + vbNewLine + ", Definito"
        sql = sql + vbNewLine + ", QuotaOng"
        sql = sql + vbNewLine + ", Quantita"
        sql = sql + vbNewLine + ", IdProg"
        sql = sql + vbNewLine + ", IdTipoR"
        sql = sql + vbNewLine + ", IdStato"
        sql = sql + vbNewLine + ", Acconti  "
        sql = sql + vbNewLine + ", Pagamento  "

        sql = sql + vbNewLine + " )"

        sql = sql + vbNewLine + "SELECT "
        sql = sql + vbNewLine + " 0"
        ' Ordine 5, together with IdTipoR 11 below, is how the last update of the method finds
        ' these rows.
        sql = sql + vbNewLine + ", 5"
        sql = sql + vbNewLine + ", " & Sede_Passaggio
        sql = sql + vbNewLine + ", " & StringaData(BPNData.Text)
        sql = sql + vbNewLine + ", " & StringaData(BPNDataBusta.Text)
        sql = sql + vbNewLine + ", " & StringaData(BPNDataBusta.Text)
        ' The row posts IDContoA with no counter-account, and the final update matches this
        ' IdConto against the IdContoCp of the Ordine 2 rows.
        sql = sql + vbNewLine + ", IDContoA"
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", " & C_ProgettoRendiconto
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ",  " & C_Valuta
        sql = sql + vbNewLine + ", " & C_ProgettoRendiconto
        ' idGruppo is 0 here, and the group update later fills it from Conti.
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", " & C_SedeCompetenza
        sql = sql + vbNewLine + ",  " & C_SedeAmm
        sql = sql + vbNewLine + ", 0"
        ' Description becomes 'Deb.' plus the template description, a space and NomeDip, cut to
        ' the 255-character column; each apostrophe in NomeDip is doubled so the literal stays
        ' closed, so a name with one apostrophe is written with two.
        sql = sql + vbNewLine + ", Left('Deb.'+Description +' '+ '" & Replace(NomeDip, "'", "''") & "',255)"
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", 0"
        ' These eleven zeros run from ImportoDepositi through QuotaOng, so the balance rows have
        ' QuotaOng 0.
        sql = sql + vbNewLine + ", 0"
        ' Quantita is 1 and IdProg 0, and IdTipoR is then the fixed 11 rather than a template Id,
        ' which a grouped row could not supply.
        sql = sql + vbNewLine + ", 1"
        sql = sql + vbNewLine + ", 0 "
        sql = sql + vbNewLine + ", 11"
        sql = sql + vbNewLine + ", IdStato"
        sql = sql + vbNewLine + ", 0 "
        sql = sql + vbNewLine + ", 0 "
        sql = sql + vbNewLine + "FROM BustePagaStd2024"
        If CheckLoco.Checked = True Then sql = sql + vbNewLine + "WHERE IdHq=0"
        If CheckLoco.Checked = False Then sql = sql + vbNewLine + "WHERE IdHq=1"
        If CheckLoco.Checked = True Then
            sql = sql + vbNewLine + "AND IdStato=" & C_Stato
        Else
            C_Stato = 1
            sql = sql + vbNewLine + "AND IdStato=" & C_Stato
        End If
        ' IDContoD > 0 keeps this block apart from Ordine 3, which takes only IDContoD = 0.
        sql = sql + vbNewLine + "And IDContoD > 0"
        sql = sql + vbNewLine + "AND IDContoA> 0"
        sql = sql + vbNewLine + "AND IdTipoAnagrafica  = " & C_TipoAnagrafica
        ' Every selected column that is not a constant must appear in GROUP BY, so only IDContoA,
        ' IdStato and Description come from the templates; templates sharing all three values
        ' become one row.
        sql = sql + vbNewLine + "GROUP BY "
        sql = sql + vbNewLine + "  IDContoA"
        sql = sql + vbNewLine + ", IdStato"
        sql = sql + vbNewLine + ", Description"
        cn.Execute(sql)

        'Spettanze prima solo se importovuto>0
        sql = "INSERT INTO TempLggBusta" & NomePc & " ("
        ' Block Ordine 3 takes templates with no debit account but a credit account and posts them
        ' on IDContoA; IDContoCp receives IDContoD, which the filter makes 0.
        sql = sql + vbNewLine + " NumeroTransazione"
        sql = sql + vbNewLine + ", Ordine"
        sql = sql + vbNewLine + ", IdSede"
        sql = sql + vbNewLine + ", DataTransazione"
        sql = sql + vbNewLine + ", DataReport"
        sql = sql + vbNewLine + ", DataFattura"
        sql = sql + vbNewLine + ", IDConto"
        sql = sql + vbNewLine + ", IDContoCp"
        sql = sql + vbNewLine + ", IdProgetto"
        sql = sql + vbNewLine + ", IDContatto"
        sql = sql + vbNewLine + ", IdValuta"
        sql = sql + vbNewLine + ", IdProgettoRendiconto"
        sql = sql + vbNewLine + ", idGruppo"
        sql = sql + vbNewLine + ", IdSedeCompetenza"
        sql = sql + vbNewLine + ", idSedeAmm"
        sql = sql + vbNewLine + ", idPagamento"
        sql = sql + vbNewLine + ", Description"
        sql = sql + vbNewLine + ", ImportoDepositi"
        sql = sql + vbNewLine + ", ImportoPrelievi"
        sql = sql + vbNewLine + ", EuroDepositi"
        sql = sql + vbNewLine + ", EuroPrelievi"
        sql = sql + vbNewLine + ", Dare"
        sql = sql + vbNewLine + ", Avere"
        sql = sql + vbNewLine + ", TassoCambio"
        sql = sql + vbNewLine + ", Spunta"
        sql = sql + vbNewLine + ", Correzione"
        sql = sql + vbNewLine + ", Definito"
        sql = sql + vbNewLine + ", QuotaOng"
        sql = sql + vbNewLine + ", Quantita"
        sql = sql + vbNewLine + ", IdProg "
        sql = sql + vbNewLine + ", IdTipoR"
        sql = sql + vbNewLine + ", IdStato"
        sql = sql + vbNewLine + ", Acconti  "
        sql = sql + vbNewLine + ", Pagamento  "

        sql = sql + vbNewLine + " )"

        sql = sql + vbNewLine + "SELECT "
        sql = sql + vbNewLine + " 0"
        ' Ordine 3 separates these rows from the other blocks in the reload key.
        sql = sql + vbNewLine + ", 3"
        sql = sql + vbNewLine + ", " & Sede_Passaggio
        sql = sql + vbNewLine + ", " & StringaData(BPNData.Text)
        sql = sql + vbNewLine + ", " & StringaData(BPNDataBusta.Text)
        sql = sql + vbNewLine + ", " & StringaData(BPNDataBusta.Text)
        sql = sql + vbNewLine + ", IDContoA"
        sql = sql + vbNewLine + ", IDContoD"
        sql = sql + vbNewLine + ", " & C_ProgettoRendiconto
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ",  " & C_Valuta
        sql = sql + vbNewLine + ", " & C_ProgettoRendiconto
        ' idGruppo 0 is overwritten by the group update from Conti.
        sql = sql + vbNewLine + ", 0 "
        sql = sql + vbNewLine + ", " & C_SedeCompetenza
        sql = sql + vbNewLine + ",  " & C_SedeAmm
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", Description"
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", 0"
        ' The eleven zeros again end at QuotaOng = 0, followed by Quantita 1, IdProg 0 and IdTipoR
        ' taken from the template Id.
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", 1"
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", Id"
        sql = sql + vbNewLine + ", IdStato"
        sql = sql + vbNewLine + ", 0"
        sql = sql + vbNewLine + ", 0 "
        sql = sql + vbNewLine + "FROM BustePagaStd2024"
        If CheckLoco.Checked = True Then sql = sql + vbNewLine + "WHERE IdHq=0"
        If CheckLoco.Checked = False Then sql = sql + vbNewLine + "WHERE IdHq=1"
        If CheckLoco.Checked = True Then
            sql = sql + vbNewLine + "AND IdStato=" & C_Stato
        Else
            C_Stato = 1
            sql = sql + vbNewLine + "AND IdStato=" & C_Stato
        End If
        ' The Ordine 2 and Ordine 9 blocks require IDContoD > 0, so these rows never overlap them
        ' either.
        sql = sql + vbNewLine + "And IDContoD = 0"
        sql = sql + vbNewLine + "AND IDContoA> 0"
        sql = sql + vbNewLine + "AND IdTipoAnagrafica  = " & C_TipoAnagrafica

        cn.Execute(sql)


        'COMMENTO PER SPOSTARE SOTTO IL CALCOLO PER SOMMA IMPONIBILI
        If Not IsNothing.IsNt(LeggiTabellaBustePaga.F_ContoArrotondamento()) Then
            ' The Ordine 10 rounding row is added only when the IsNothing.IsNt check on
            ' F_ContoArrotondamento() is False; it is a single VALUES row that does not depend on
            ' the template table.
            sql = "INSERT INTO TempLggBusta" & NomePc & " ("
            sql = sql + vbNewLine + " NumeroTransazione"
            sql = sql + vbNewLine + ", Ordine"
            sql = sql + vbNewLine + ", IdSede"
            sql = sql + vbNewLine + ", DataTransazione"
            sql = sql + vbNewLine + ", DataReport"
            sql = sql + vbNewLine + ", DataFattura"
            sql = sql + vbNewLine + ", IDConto"
            sql = sql + vbNewLine + ", IDContoCp"
            sql = sql + vbNewLine + ", IdProgetto"
            sql = sql + vbNewLine + ", IDContatto"
            sql = sql + vbNewLine + ", IdValuta"
            sql = sql + vbNewLine + ", IdProgettoRendiconto"
            sql = sql + vbNewLine + ", idGruppo"
            sql = sql + vbNewLine + ", IdSedeCompetenza"
            sql = sql + vbNewLine + ", idSedeAmm"
            sql = sql + vbNewLine + ", idPagamento"
            sql = sql + vbNewLine + ", Description"
            sql = sql + vbNewLine + ", ImportoDepositi"
            sql = sql + vbNewLine + ", ImportoPrelievi"
            sql = sql + vbNewLine + ", EuroDepositi"
            sql = sql + vbNewLine + ", EuroPrelievi"
            sql = sql + vbNewLine + ", Dare"
            sql = sql + vbNewLine + ", Avere"
            sql = sql + vbNewLine + ", TassoCambio"
            sql = sql + vbNewLine + ", Spunta"
            sql = sql + vbNewLine + ", Correzione"
            sql = sql + vbNewLine + ", Definito"
            sql = sql + vbNewLine + ", QuotaOng"
            sql = sql + vbNewLine + ", Quantita"
            sql = sql + vbNewLine + ", IdProg "
            sql = sql + vbNewLine + ", IdTipoR"
            sql = sql + vbNewLine + ", IdStato"
            sql = sql + vbNewLine + ", Acconti  "
            sql = sql + vbNewLine + ", Pagamento  "

            sql = sql + vbNewLine + " )"

            sql = sql + vbNewLine + "VALUES ( "
            sql = sql + vbNewLine + " 0"
            sql = sql + vbNewLine + ", 10"
            sql = sql + vbNewLine + ", " & Sede_Passaggio
            sql = sql + vbNewLine + ", " & StringaData(BPNData.Text)
            sql = sql + vbNewLine + ", " & StringaData(BPNDataBusta.Text)
            sql = sql + vbNewLine + ", " & StringaData(BPNDataBusta.Text)
            ' F_ContoArrotondamento() is called a second time here, and the account written is the
            ' value this call returns.
            sql = sql + vbNewLine + ", " & LeggiTabellaBustePaga.F_ContoArrotondamento()
            sql = sql + vbNewLine + ", 0"
            sql = sql + vbNewLine + ", " & C_ProgettoRendiconto
            sql = sql + vbNewLine + ", 0"
            sql = sql + vbNewLine + ",  " & C_Valuta
            sql = sql + vbNewLine + ", " & C_ProgettoRendiconto
            sql = sql + vbNewLine + ", 0 "
            sql = sql + vbNewLine + ", " & C_SedeCompetenza
            sql = sql + vbNewLine + ",  " & C_SedeAmm
            sql = sql + vbNewLine + ", 0"
            ' The rounding row has a fixed description and no counter-account or contact.
            sql = sql + vbNewLine + ", 'Arrotondamento busta paga'"
            sql = sql + vbNewLine + ", 0"
            sql = sql + vbNewLine + ", 0"
            sql = sql + vbNewLine + ", 0"
            sql = sql + vbNewLine + ", 0"
            sql = sql + vbNewLine + ", 0"
            sql = sql + vbNewLine + ", 0"
            sql = sql + vbNewLine + ", 0"
            sql = sql + vbNewLine + ", 0"
            sql = sql + vbNewLine + ", 0"
            sql = sql + vbNewLine + ", 0"
            sql = sql + vbNewLine + ", 0"
            ' After the eleven zeros (QuotaOng 0) come Quantita 1, IdProg 0 and IdTipoR 1; IdStato
            ' is C_Stato, which is already 1 here when CheckLoco is unchecked.
            sql = sql + vbNewLine + ", 1"
            sql = sql + vbNewLine + ", 0"
            sql = sql + vbNewLine + ", 1"
            sql = sql + vbNewLine + ", " & C_Stato
            sql = sql + vbNewLine + ", 0 "
            sql = sql + vbNewLine + ", 0 "
            sql = sql + vbNewLine + ")"
            cn.Execute(sql)

        End If


        ' This marks every row generated so far with IdProg 1; it runs before the saved rows are
        ' copied, and the reload updates then match saved rows on IdProg = 1.
        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql + vbNewLine + " SET IdProg = 1"
        cn.Execute(sql)

        ' legatura al gruppo 

        sql = "UPDATE TempLggBusta" & NomePc & " "
        ' Each row except those with Ordine 2 takes the IdGruppoCoge of its account from Conti; an
        ' account with no Conti row leaves IdGruppo NULL, because the subquery returns nothing.
        sql = sql + vbNewLine + " SET IdGruppo = (Select IdGruppoCoge from Conti where IdConto =TempLggBusta" & NomePc & ".idconto)"
        sql = sql + vbNewLine + "WHERE NOT Ordine  =2"
        cn.Execute(sql)


        'MODIFICA PER RECUPERARE SEMPRE IMPONIBILI ANCHE SE NULLI
        'INCLUYDENDO SENZA FILTRO PER TESTO DESCRIZIONE PER ESCLUDERE SU CRITERIO
        sql = "INSERT INTO TempLggBusta" & NomePc & " ("
        ' This copies the saved Ordine 0 and 1 rows of this transaction and site unchanged;
        ' because they are added after the IdProg and group updates, they keep their stored
        ' idGruppo.
        sql = sql + vbNewLine + " NumeroTransazione"
        sql = sql + vbNewLine + ", Ordine"
        sql = sql + vbNewLine + ", IdSede"
        sql = sql + vbNewLine + ", DataTransazione"
        sql = sql + vbNewLine + ", DataReport"
        sql = sql + vbNewLine + ", DataFattura"
        sql = sql + vbNewLine + ", IDConto"
        sql = sql + vbNewLine + ", IDContoCp"
        sql = sql + vbNewLine + ", IdProgetto"
        sql = sql + vbNewLine + ", IDContatto"
        sql = sql + vbNewLine + ", IdValuta"
        sql = sql + vbNewLine + ", IdProgettoRendiconto"
        sql = sql + vbNewLine + ", idGruppo"
        sql = sql + vbNewLine + ", IdSedeCompetenza"
        sql = sql + vbNewLine + ", idSedeAmm"
        sql = sql + vbNewLine + ", idPagamento"
        sql = sql + vbNewLine + ", Description"
        sql = sql + vbNewLine + ", ImportoDepositi"
        sql = sql + vbNewLine + ", ImportoPrelievi"
        sql = sql + vbNewLine + ", EuroDepositi"
        sql = sql + vbNewLine + ", EuroPrelievi"
        sql = sql + vbNewLine + ", Dare"
        sql = sql + vbNewLine + ", Avere"
        sql = sql + vbNewLine + ", TassoCambio"
        sql = sql + vbNewLine + ", Spunta"
        sql = sql + vbNewLine + ", Correzione"
        sql = sql + vbNewLine + ", Definito"
        sql = sql + vbNewLine + ", QuotaOng"
        sql = sql + vbNewLine + ", Quantita"
        sql = sql + vbNewLine + ", IdProg"
        sql = sql + vbNewLine + ", IdTipoR"
        sql = sql + vbNewLine + ", IdStato"
        sql = sql + vbNewLine + ", Acconti "
        sql = sql + vbNewLine + ", Pagamento  "

        sql = sql + vbNewLine + " )"
        sql = sql + vbNewLine + " SELECT"
        sql = sql + vbNewLine + " NumeroTransazione"
        sql = sql + vbNewLine + ", Ordine"
        sql = sql + vbNewLine + ", IdSede"
        sql = sql + vbNewLine + ", DataTransazione"
        sql = sql + vbNewLine + ", DataReport"
        sql = sql + vbNewLine + ", DataFattura"
        sql = sql + vbNewLine + ", IDConto"
        sql = sql + vbNewLine + ", IDContoCp"
        sql = sql + vbNewLine + ", IdProgetto"
        sql = sql + vbNewLine + ", IDContatto"
        sql = sql + vbNewLine + ", IdValuta"
        sql = sql + vbNewLine + ", IdProgettoRendiconto"
        sql = sql + vbNewLine + ", idGruppo"
        sql = sql + vbNewLine + ", IdSedeCompetenza"
        sql = sql + vbNewLine + ", idSedeAmm"
        sql = sql + vbNewLine + ", idPagamento"
        sql = sql + vbNewLine + ", Description"
        sql = sql + vbNewLine + ", ImportoDepositi"
        sql = sql + vbNewLine + ", ImportoPrelievi"
        sql = sql + vbNewLine + ", EuroDepositi"
        sql = sql + vbNewLine + ", EuroPrelievi"
        sql = sql + vbNewLine + ", Dare"
        sql = sql + vbNewLine + ", Avere"
        sql = sql + vbNewLine + ", TassoCambio"
        sql = sql + vbNewLine + ", Spunta"
        sql = sql + vbNewLine + ", Correzione"
        sql = sql + vbNewLine + ", Definito"
        sql = sql + vbNewLine + ", QuotaOng"
        sql = sql + vbNewLine + ", Quantita"
        sql = sql + vbNewLine + ", IdProg"
        sql = sql + vbNewLine + ", IdTipoR"
        sql = sql + vbNewLine + ", IdStato"
        sql = sql + vbNewLine + ", Acconti "
        sql = sql + vbNewLine + ", Pagamento  "


        sql = sql + vbNewLine + " FROM BUSTEPaga2024"
        sql = sql + vbNewLine + "WHERE"
        sql = sql + vbNewLine + " NumeroTransazione =" & N_transizione
        sql = sql + vbNewLine + " AND IdSede=" & Sede_Passaggio
        ' The generated blocks use Ordine 2, 3, 5, 9 and 10, so the copied rows never share an
        ' Ordine with them.
        sql = sql + vbNewLine + " AND Ordine between 0 and 1"
        sql = sql + vbNewLine + " AND IdProg = 1"
        cn.Execute(sql)

        sql = "UPDATE TempLggBusta" & NomePc
        ' Every generated row has IDContatto 0, so only copied rows with a positive contact are
        ' switched to C_Contatto.
        sql = sql + vbNewLine + "SET IdContatto=" & C_Contatto
        sql = sql + vbNewLine + " WHERE IdContatto > 0"
        cn.Execute(sql)

        'ASSEGNA CONTO E IDGRUPPO
        sql = "UPDATE TempLggBusta" & NomePc
        ' For those rows the account becomes the IDConto of the contact's tipoanagrafica; this
        ' runs after C_Contatto is set, so it follows the current contact, and a contact with no
        ' matching row leaves IdConto NULL.
        sql = sql + vbNewLine + " SET IdConto = "
        sql = sql + vbNewLine + " (SELECT   T.IDConto FROM   contatti C INNER JOIN tipoanagrafica T ON C.IdTipoAnagrafica = T.IdTipoAnagrafica "
        sql = sql + vbNewLine + "                         where C.IdContatto =TempLggBusta" & NomePc & ".idcontatto)"
        sql = sql + vbNewLine + "WHERE IdContatto >0"
        cn.Execute(sql)

        sql = "UPDATE TempLggBusta" & NomePc
        ' After this every row, generated or copied, carries N_transizione.
        sql = sql + vbNewLine + "SET NumeroTransazione=" & N_transizione
        cn.Execute(sql)

        sql = "UPDATE TempLggBusta" & NomePc
        ' Reload of saved deposits: each row gets the sum of ImportoDepositi over the
        ' BustePaga2024 rows of this transaction and site with the same Ordine, IdProg, IdTipoR
        ' and QuotaOng; for example, saved rows holding 1200 and 300 under one key give 1500 to
        ' the matching row.
        sql = sql + vbNewLine + "SET ImportoDepositi="
        sql = sql + vbNewLine + "  (SELECT  SUM(ImportoDepositi) FROM BustePaga2024 TM"
        sql = sql + vbNewLine + "              WHERE "
        sql = sql + vbNewLine + "              Ordine = TempLggBusta" & NomePc & ".Ordine"
        sql = sql + vbNewLine + "              AND NumeroTransazione =   " & N_transizione
        sql = sql + vbNewLine + "              AND IdSede =  " & Sede_Passaggio
        sql = sql + vbNewLine + "              AND IdProg = TempLggBusta" & NomePc & ".IdProg "
        sql = sql + vbNewLine + "              AND IdTipoR = TempLggBusta" & NomePc & ".IdTipoR "
        sql = sql + vbNewLine + "              AND QuotaOng = TempLggBusta" & NomePc & ".QuotaOng )"
        ' The repeated subquery in the WHERE skips rows whose sum is NULL because nothing is
        ' saved; they keep their 0 instead of receiving NULL, which the NOT NULL column would
        ' reject.
        sql = sql + vbNewLine + " WHERE NOT (SELECT  SUM(ImportoDepositi) FROM BustePaga2024 TM"
        sql = sql + vbNewLine + "              WHERE "
        sql = sql + vbNewLine + "              Ordine = TempLggBusta" & NomePc & ".Ordine"
        sql = sql + vbNewLine + "              AND NumeroTransazione =   " & N_transizione
        sql = sql + vbNewLine + "              AND IdSede =  " & Sede_Passaggio
        sql = sql + vbNewLine + "              AND IdProg = TempLggBusta" & NomePc & ".IdProg "
        sql = sql + vbNewLine + "              AND IdTipoR = TempLggBusta" & NomePc & ".IdTipoR "
        sql = sql + vbNewLine + "              AND QuotaOng = TempLggBusta" & NomePc & ".QuotaOng ) IS NULL"

        cn.Execute(sql)

        sql = "UPDATE TempLggBusta" & NomePc
        ' The same reload is done for ImportoPrelievi, with the same key and NULL guard; both must
        ' finish before the balance update, which reads both columns.
        sql = sql + vbNewLine + "SET ImportoPrelievi="
        sql = sql + vbNewLine + "  (SELECT  SUM(ImportoPrelievi) FROM BustePaga2024 TM"
        sql = sql + vbNewLine + "              WHERE "
        sql = sql + vbNewLine + "              Ordine = TempLggBusta" & NomePc & ".Ordine"
        sql = sql + vbNewLine + "              AND NumeroTransazione =   " & N_transizione
        sql = sql + vbNewLine + "              AND IdSede =  " & Sede_Passaggio
        sql = sql + vbNewLine + "              AND IdProg = TempLggBusta" & NomePc & ".IdProg "
        sql = sql + vbNewLine + "              AND IdTipoR = TempLggBusta" & NomePc & ".IdTipoR "
        sql = sql + vbNewLine + "              AND QuotaOng = TempLggBusta" & NomePc & ".QuotaOng )"
        sql = sql + vbNewLine + " WHERE NOT (SELECT  SUM(ImportoPrelievi) FROM BustePaga2024 TM"
        sql = sql + vbNewLine + "              WHERE "
        sql = sql + vbNewLine + "              Ordine = TempLggBusta" & NomePc & ".Ordine"
        sql = sql + vbNewLine + "              AND NumeroTransazione =   " & N_transizione
        sql = sql + vbNewLine + "              AND IdSede =  " & Sede_Passaggio
        sql = sql + vbNewLine + "              AND IdProg = TempLggBusta" & NomePc & ".IdProg "
        sql = sql + vbNewLine + "              AND IdTipoR = TempLggBusta" & NomePc & ".IdTipoR "
        sql = sql + vbNewLine + "              AND QuotaOng = TempLggBusta" & NomePc & ".QuotaOng ) IS NULL"
        cn.Execute(sql)



        sql = "UPDATE TempLggBusta" & NomePc & " "
        ' Each balance row takes, as ImportoPrelievi, the net ImportoDepositi minus
        ' ImportoPrelievi of the Ordine 2 rows whose IdContoCp equals its IdConto; for example,
        ' rows with IdContoCp 50 holding 1000/0 and 200/50 give 1000 + 150 = 1150 to the balance
        ' row on account 50.
        sql = sql + vbNewLine + " SET ImportoPrelievi = (Select Sum(ImportoDepositi-ImportoPrelievi) from TempLggBusta" & NomePc & " CP"
        sql = sql + vbNewLine + " where IdContoCp =TempLggBusta" & NomePc & ".idconto"
        sql = sql + vbNewLine + " AND IdContoCp > 0 "
        sql = sql + vbNewLine + " AND Ordine=2)"
        ' idTipoR = 11 together with Ordine = 5 selects the rows of the SALDO PAGAMENTO block.
        sql = sql + vbNewLine + " WHERE idTipoR = 11 and Ordine=5"
        ' When no Ordine 2 row points at the account, the sum is NULL and this guard leaves the
        ' reloaded value in place.
        sql = sql + vbNewLine + " AND NOT (Select Sum(ImportoDepositi-ImportoPrelievi) from TempLggBusta" & NomePc & " CP"
        sql = sql + vbNewLine + " where IdContoCp =TempLggBusta" & NomePc & ".idconto"
        sql = sql + vbNewLine + " AND IdContoCp > 0 "
        sql = sql + vbNewLine + " AND Ordine=2) IS NULL"
        cn.Execute(sql)


        ' This call is reached once the table is built and its amounts are set, including after
        ' statements that failed and were skipped through the handler.
        BPNCalcolaPrezzo()

        ' Exit Sub keeps the normal path from running into the handler.
        Exit Sub
' The handler shows the error text and saves the failing SQL through SalvaInTxtComando before
' going on.
TEMPLBTC:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        ' Resume Next continues with the line after the failing cn.Execute, so the next SQL string
        ' is still built and run.
        Resume Next

    End Sub
End Class
