' Spreads the Ordine 2 rows of the per-machine work table TempLggBusta&NomePc over several IdProg
' copies, in proportion to the net amounts of the Ordine 1 rows, and shows a currency description
' in BP24DcValuta. BP24Ripartisci is a fixed chain of UPDATE and INSERT statements on that table
' through the shared connection cn, and each step reads columns written by earlier steps. It then
' calls BP24Ridimensiona and BP24Calcola_balance. Both methods use class-level state (sql, cn,
' NomePc, PD_Val, rrcd0) rather than parameters. BP24Visualizza_Valuta fills PD_Val from the table
' when it is not already set.
Partial Friend Class I_PD
    Inherits System.Windows.Forms.Form

	Private Sub BP24Ripartisci()
        Dim NumeroRighe As Integer
        On Error GoTo Errore

        ' Each Ordine 1 row gets its share of the Ordine 1 net total (deposits minus withdrawals).
        ' For example, nets of 300 and 700 give 0.3 and 0.7. Rows whose share works out to zero
        ' are left untouched here.
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET PercOneri="

        sql = sql & vbCrLf & " (ImportoDepositi-ImportoPrelievi)/" & "(SELECT SUM(ImportoDepositi-ImportoPrelievi) FROM TempLggBusta" & NomePc & " TM"
        sql = sql & vbCrLf & "              WHERE Ordine = 1 )"
        sql = sql & vbCrLf & "Where Ordine = 1"
        sql = sql & vbCrLf & "AND NOT  (ImportoDepositi-ImportoPrelievi)/" & "(SELECT SUM(ImportoDepositi-ImportoPrelievi) FROM TempLggBusta" & NomePc & " TM"
        sql = sql & vbCrLf & "              WHERE Ordine = 1 ) =0"
        cn.Execute(sql)

        ' Dare keeps the unscaled net amount of the row. It is captured before the Ordine 2
        ' amounts are scaled further down, so it can later serve as the target the split copies
        ' must add up to.
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET Dare= " & " ImportoDepositi-ImportoPrelievi"
        sql = sql & vbCrLf & "Where Ordine Between 1 and 2"
        cn.Execute(sql)

        ' Single quotes in the badge are doubled so the value stays a valid SQL string literal.
        N_Badge = F_Badge(PD_Contatto)
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET Badge='" & Replace(N_Badge, "'", "''") & "'"
        sql = sql & vbCrLf & "WHERE EXISTS (SELECT IdConto FROM ContiBadge Where IdConto = TempLggBusta" & NomePc & ".IdConto)"
        cn.Execute(sql)

        ' Rows skipped by the share update above, because their share was zero or they are not
        ' Ordine 1, get a share of 0 instead of NULL.
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET PercOneri=0 where PercOneri IS NULL"
        cn.Execute(sql)



        ' With fewer than two lines there is nothing to split, so the method returns before the
        ' resize and balance calls at the end.
        NumeroRighe = F_BP24NBlines()
        If NumeroRighe < 2 Then Exit Sub
        ' Clones the Ordine 2, IdProg 1 row once for each further line number. With NumeroRighe =
        ' 3, copies with IdProg 2 and 3 are added. Every other column, including Dare and the
        ' amounts, is copied unchanged.
        For i = 2 To NumeroRighe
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
            sql = sql & vbCrLf & ", PercOneri"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & "SELECT"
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
            sql = sql & vbCrLf & ", " & i
            sql = sql & vbCrLf & ", IdTipoR"
            sql = sql & vbCrLf & ", IdStato"
            sql = sql & vbCrLf & ", PercOneri"
            sql = sql & vbCrLf & "FROM TempLggBusta" & NomePc
            sql = sql & vbCrLf & "Where Ordine = 2"
            sql = sql & vbCrLf & "AND IdProg = 1"
            cn.Execute(sql)
        Next

        ' Each Ordine 2 row takes the share of the Ordine 1 row with the same IdProg. Where no
        ' such row exists, the copied share is kept.
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET PercOneri="
        sql = sql & vbCrLf & "  (SELECT PercOneri FROM TempLggBusta" & NomePc & " TM"
        sql = sql & vbCrLf & "              WHERE IdProg =   TempLggBusta" & NomePc & ".IdProg"
        sql = sql & vbCrLf & "              AND Ordine = 1 )"
        sql = sql & vbCrLf & "Where Ordine = 2"
        sql = sql & vbCrLf & " AND NOT  (SELECT PercOneri FROM TempLggBusta" & NomePc & " TM"
        sql = sql & vbCrLf & "              WHERE IdProg =   TempLggBusta" & NomePc & ".IdProg"
        sql = sql & vbCrLf & "              AND Ordine = 1 ) IS NULL"
        cn.Execute(sql)


        ' Unlike the share update, this has no NULL guard. An Ordine 2 row with no matching Ordine
        ' 1 IdProg gets a NULL IdConto.
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET IdConto="
        sql = sql & vbCrLf & "  (SELECT IdConto FROM TempLggBusta" & NomePc & " TM"
        sql = sql & vbCrLf & "              WHERE IdProg =   TempLggBusta" & NomePc & ".IdProg"
        sql = sql & vbCrLf & "              AND Ordine = 1 )"
        sql = sql & vbCrLf & "Where Ordine = 2"
        cn.Execute(sql)


        ' Applies only when some Ordine 1 row has IdProgetto above 10000001. The Ordine 10 rows
        ' then take the account of the IdProg 1 Ordine 1 row.
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET IdConto="
        sql = sql & vbCrLf & "  (SELECT IdConto FROM TempLggBusta" & NomePc & " TM"
        sql = sql & vbCrLf & "              WHERE IdProg =  1"
        sql = sql & vbCrLf & "              AND Ordine = 1 )"
        sql = sql & vbCrLf & "Where Ordine = 10"
        sql = sql & vbCrLf & "AND  (SELECT Max(IdProgetto) FROM TempLggBusta" & NomePc & " TM"
        sql = sql & vbCrLf & "              WHERE IdProgetto >  10000001"
        sql = sql & vbCrLf & "              AND  Ordine = 1 )> 10000001"
        cn.Execute(sql)

        ' When the largest Ordine 1 IdProgetto is exactly 10000001, this replaces the Ordine 2
        ' accounts set above with the smallest IdContoD in BustePagaStd2024 for the row's
        ' IdGruppo.
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET IdConto="
        sql = sql & vbCrLf & "  (SELECT Min(IdContoD) FROM  BustePagaStd2024 TM"
        sql = sql & vbCrLf & "              WHERE IdGruppoD =   TempLggBusta" & NomePc & ".IdGruppo"
        sql = sql & vbCrLf & "               )"
        sql = sql & vbCrLf & "Where Ordine = 2"
        sql = sql & vbCrLf & "AND  (SELECT Max(IdProgetto) FROM TempLggBusta" & NomePc & " TM"
        sql = sql & vbCrLf & "              WHERE  Ordine = 1 )= 10000001"
        cn.Execute(sql)

        ' In the same exactly-10000001 case, Ordine 10 rows are booked to the account returned by
        ' F_ContoArrotondamento.
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET IdConto=" & F_ContoArrotondamento()
        sql = sql & vbCrLf & "Where Ordine = 10"
        sql = sql & vbCrLf & "AND  (SELECT Max(IdProgetto) FROM TempLggBusta" & NomePc & " TM"
        sql = sql & vbCrLf & "              WHERE  Ordine = 1 )= 10000001"
        cn.Execute(sql)

        ' Must run after every IdConto change above, so that IdProgetto matches the account each
        ' row finally ends up with.
        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET IdProgetto = (SELECT IdProgetto from Conti where IdConto = TempLggBusta" & NomePc & ".IdConto)"
        cn.Execute(sql)

        ' Ordine 2 keeps its own IdGruppo, the value the BustePagaStd2024 lookup above matched on.
        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET IdGruppo = (Select IdGruppoCoge from Conti where IdConto =TempLggBusta" & NomePc & ".idconto)"
        sql = sql & vbCrLf & "WHERE NOT Ordine = 2"
        cn.Execute(sql)

        ' Scales each Ordine 2 copy by its share, rounded to cents. For example, 1000 at 0.3
        ' becomes 300.
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET ImportoDepositi=Round(ImportoDepositi*PercOneri,2)"
        sql = sql & vbCrLf & "Where Ordine =2"
        cn.Execute(sql)
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET ImportoPrelievi=Round(ImportoPrelievi*PercOneri,2)"
        sql = sql & vbCrLf & "Where Ordine =2"
        cn.Execute(sql)

        ' Avere totals the scaled nets of all Ordine 2 rows that share IdTipoR and QuotaOng, which
        ' is the sum of the copies of one source row.
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET Avere="
        sql = sql & vbCrLf & "  (SELECT Sum(ImportoDepositi-ImportoPrelievi) FROM TempLggBusta" & NomePc & " TM"
        sql = sql & vbCrLf & "              WHERE "
        sql = sql & vbCrLf & "              Ordine = TempLggBusta" & NomePc & ".Ordine"
        sql = sql & vbCrLf & "              AND IdTipoR = TempLggBusta" & NomePc & ".IdTipoR "
        sql = sql & vbCrLf & "              AND QuotaOng = TempLggBusta" & NomePc & ".QuotaOng )"
        sql = sql & vbCrLf & "Where Ordine =2 "
        cn.Execute(sql)
        ' Differenza is the rounding remainder between the unscaled net and the sum of its scaled
        ' copies. For example, 100 split by thirds gives 33.33 three times, so Differenza is 0.01.
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET Differenza=Dare-Avere"
        sql = sql & vbCrLf & "Where Ordine= 2"
        cn.Execute(sql)
        ' The remainder is added to the IdProg 1 copy only, so the copies add back up to Dare. In
        ' the example above, that copy becomes 33.34.
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET ImportoDepositi=ImportoDepositi+Differenza"
        sql = sql & vbCrLf & "Where Ordine = 2"
        sql = sql & vbCrLf & "AND IdProg = 1 "
        cn.Execute(sql)

		' Badges are set again because IdConto has changed since the first pass. The next
		' statement clears them on rows whose new account is not in ContiBadge.
		N_Badge = F_Badge(PD_Contatto)
		sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET Badge='" & Replace(N_Badge, "'", "''") & "'"
        sql = sql & vbCrLf & "WHERE EXISTS (SELECT IdConto FROM ContiBadge Where IdConto = TempLggBusta" & NomePc & ".IdConto)"
		cn.Execute(sql)
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET Badge=NULL"
        sql = sql & vbCrLf & "WHERE NOT EXISTS (SELECT IdConto FROM ContiBadge Where IdConto = TempLggBusta" & NomePc & ".IdConto)"
        cn.Execute(sql)


        BP24Ridimensiona()
		BP24Calcola_balance()
		Exit Sub
' Shows the error, saves the failing statement through SalvaInTxtComando, and then resumes at the
' statement after the one that failed. The remaining steps therefore still run on whatever state
' the table is left in.
Errore:
		MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
	End Sub

    Private Sub BP24Visualizza_Valuta()
        ' A currency already set in PD_Val is shown directly, without querying the work table.
        If Not IsNothing.IsNt(PD_Val) Then
            BP24DcValuta.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", PD_Val)
            Exit Sub
        End If

        ' Lists the distinct non-null currencies in the work table. Only the first one returned is
        ' used.
        TblInput = "Select idValuta from TempLggBusta" & NomePc & " where not idValuta is null group by idValuta"
        rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' From here on, errors while reading or closing the recordset are ignored, so PD_Val keeps
        ' whatever value it had reached.
        On Error Resume Next
        If Not rrcd0.EOF AndAlso Not IsDBNull(rrcd0.Fields("IdValuta").Value) Then
            PD_Val = rrcd0.Fields("IdValuta").Value
        Else
            ' When the table holds no currency, 1001 is used as the fallback currency id.
            PD_Val = 1001
        End If

        rrcd0.Close()
        BP24DcValuta.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", PD_Val)
    End Sub
End Class
