' Splits the net amounts of a temporary table named TempLggBusta plus NomePc across several lines
' numbered by IdProg, then puts the rounding residue back. The button handler sets unit prices and
' clears stray quantities, calls AggiornaBLines, then calls BPNRipartisci. BPNRipartisci runs a
' fixed chain of statements through the shared connection cn. Ordine 1 rows supply each line's
' share and account, Ordine 2 rows are copied once per line and scaled, and Ordine 10 rows get an
' account chosen by an IdProgetto test. Every statement is built in the shared sql variable, so
' each error handler can pass the statement that failed to SalvaInTxtComando.
Partial Friend Class BustePagaHQ
    Inherits System.Windows.Forms.Form

    Private Sub BPNButton8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BPNButton8.Click
        On Error GoTo errore

        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & " SET PREZZO = (importoDepositi-ImportoPrelievi)/ Quantita"
        ' The Quantita = 0 test keeps zero quantities out of the division, and such rows keep
        ' their old PREZZO. Example: a net of 300 with Quantita 4 gives PREZZO 75.
        sql = sql & vbCrLf & " WHERE Ordine Between 1 and 2 and not Quantita =0"
        cn.Execute(sql)


        ' After this, only Ordine 1 and 2 rows carry a quantity.
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & " SET   Quantita =0"
        sql = sql & vbCrLf & " WHERE NOT Ordine = 1 AND NOT Ordine = 2 "
        cn.Execute(sql)
        ' Prices and quantities are settled before AggiornaBLines and the split run.
        AggiornaBLines()
        BPNRipartisci()

        Exit Sub

errore:
        MsgBox(Err.Description)
        ' sql still holds the last statement built, which is the one that failed when cn.Execute
        ' raised the error.
        SalvaInTxtComando((sql))

        Exit Sub
    End Sub
    ''' <summary>
    ''' The order of steps matters: shares are set on Ordine 1 before the Ordine 2 rows are copied,
    ''' accounts are chosen before IdProgetto and IdGruppo are looked up again, and amounts are
    ''' scaled before the residue is measured.
    ''' </summary>
    Private Sub BPNRipartisci()
        On Error GoTo errore

        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET PercOneri="
        ' A share is an Ordine 1 row's net over the net total of all Ordine 1 rows. Example: nets
        ' 600 and 400 give 0.6 and 0.4. Rows whose share works out to 0 are skipped here and get 0
        ' from the cleanup below.
        sql = sql & vbCrLf & " (ImportoDepositi-ImportoPrelievi)/(SELECT SUM(ImportoDepositi-ImportoPrelievi) FROM TempLggBusta" & NomePc & " TM"
        sql = sql & vbCrLf & "              WHERE Ordine = 1 )"
        sql = sql & vbCrLf & "Where Ordine = 1"
        sql = sql & vbCrLf & "AND NOT  (ImportoDepositi-ImportoPrelievi)/(SELECT SUM(ImportoDepositi-ImportoPrelievi) FROM TempLggBusta" & NomePc & " TM"
        sql = sql & vbCrLf & "              WHERE Ordine = 1 ) =0"

        cn.Execute(sql)

        sql = "UPDATE TempLggBusta" & NomePc
        ' Dare keeps the unsplit net, and the copies inserted below carry it, so it later serves
        ' as the total that the scaled copies must reach.
        sql = sql & vbCrLf & "SET Dare=  ImportoDepositi-ImportoPrelievi"
        sql = sql & vbCrLf & "Where Ordine Between 1 and 2"

        cn.Execute(sql)
        N_Badge = F_Badge(C_Contatto)
        sql = "UPDATE TempLggBusta" & NomePc
        ' Doubling single quotes keeps the badge text from ending the SQL literal early.
        sql = sql & vbCrLf & "SET Badge='" & Replace(N_Badge, "'", "''") & "'"
        sql = sql & vbCrLf & "WHERE EXISTS (SELECT IdConto FROM ContiBadge Where IdConto = TempLggBusta" & NomePc & ".IdConto)"

        cn.Execute(sql)
        sql = "UPDATE TempLggBusta" & NomePc
        ' Scaling by NULL would give NULL amounts, so shares that were never set become 0.
        sql = sql & vbCrLf & "SET PercOneri=0 where PercOneri IS NULL"

        cn.Execute(sql)
        ' With fewer than two lines there is nothing to split. The method returns here and skips
        ' account selection, scaling, the badge refresh, BPNRidimensiona and BPNCalcola_balance.
        If F_NBlines() < 2 Then Exit Sub
        For i = 2 To F_NBlines()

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
            ' The loop counter takes the place of IdProg, so the copy lands on line i.
            sql = sql & vbCrLf & ", " & i
            sql = sql & vbCrLf & ", IdTipoR"
            sql = sql & vbCrLf & ", IdStato"
            sql = sql & vbCrLf & ", PercOneri"

            sql = sql & vbCrLf & "FROM TempLggBusta" & NomePc
            sql = sql & vbCrLf & "Where Ordine = 2"
            sql = sql & vbCrLf & "AND IdProg = 1"

            cn.Execute(sql)

        Next i
        sql = "UPDATE TempLggBusta" & NomePc
        ' Each Ordine 2 row takes the share of the Ordine 1 row on its line. The IS NULL test
        ' leaves rows with no such Ordine 1 row at their current value.
        sql = sql & vbCrLf & "SET PercOneri="
        sql = sql & vbCrLf & "  (SELECT PercOneri FROM TempLggBusta" & NomePc & " TM"
        sql = sql & vbCrLf & "              WHERE IdProg =   TempLggBusta" & NomePc & ".IdProg"
        sql = sql & vbCrLf & "              AND Ordine = 1 )"
        sql = sql & vbCrLf & "Where Ordine = 2"
        sql = sql & vbCrLf & " AND NOT  (SELECT PercOneri FROM TempLggBusta" & NomePc & " TM"
        sql = sql & vbCrLf & "              WHERE IdProg =   TempLggBusta" & NomePc & ".IdProg"
        sql = sql & vbCrLf & "              AND Ordine = 1 ) IS NULL"

        cn.Execute(sql)

        sql = "UPDATE TempLggBusta" & NomePc
        ' This has no null guard, so an Ordine 2 row with no Ordine 1 row on its line gets a NULL
        ' IdConto.
        sql = sql & vbCrLf & "SET IdConto="
        sql = sql & vbCrLf & "  (SELECT IdConto FROM TempLggBusta" & NomePc & " TM"
        sql = sql & vbCrLf & "              WHERE IdProg =   TempLggBusta" & NomePc & ".IdProg"
        sql = sql & vbCrLf & "              AND Ordine = 1 )"
        sql = sql & vbCrLf & "Where Ordine = 2"

        cn.Execute(sql)

        sql = "UPDATE TempLggBusta" & NomePc
        ' This branch applies only when the largest Ordine 1 IdProgetto exceeds 10000001. The next
        ' two updates need it to equal 10000001, so at most one branch runs.
        sql = sql & vbCrLf & "SET IdConto="
        sql = sql & vbCrLf & "  (SELECT IdConto FROM TempLggBusta" & NomePc & " TM"
        sql = sql & vbCrLf & "              WHERE IdProg =  1"
        sql = sql & vbCrLf & "              AND Ordine = 1 )"
        sql = sql & vbCrLf & "Where Ordine = 10"
        sql = sql & vbCrLf & "AND  (SELECT Max(IdProgetto) FROM TempLggBusta" & NomePc & " TM"
        sql = sql & vbCrLf & "              WHERE IdProgetto >  10000001"
        sql = sql & vbCrLf & "              AND  Ordine = 1 )> 10000001"

        cn.Execute(sql)
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET IdConto="
        ' In the equal case, each Ordine 2 row gets the smallest IdContoD that BustePagaStd2024
        ' lists for its IdGruppo. This replaces the same-line account set above.
        sql = sql & vbCrLf & "  (SELECT Min(IdContoD) FROM  BustePagaStd2024 TM"
        sql = sql & vbCrLf & "              WHERE IdGruppoD =   TempLggBusta" & NomePc & ".IdGruppo"
        sql = sql & vbCrLf & "               )"
        sql = sql & vbCrLf & "Where Ordine = 2"
        sql = sql & vbCrLf & "AND  (SELECT Max(IdProgetto) FROM TempLggBusta" & NomePc & " TM"

        sql = sql & vbCrLf & "              WHERE  Ordine = 1 )= 10000001"

        cn.Execute(sql)
        sql = "UPDATE TempLggBusta" & NomePc
        ' The account number from F_ContoArrotondamento is put into the statement as a literal.
        sql = sql & vbCrLf & "SET IdConto=" & F_ContoArrotondamento()
        sql = sql & vbCrLf & "Where Ordine = 10"
        sql = sql & vbCrLf & "AND  (SELECT Max(IdProgetto) FROM TempLggBusta" & NomePc & " TM"

        sql = sql & vbCrLf & "              WHERE  Ordine = 1 )= 10000001"

        cn.Execute(sql)

        sql = "UPDATE TempLggBusta" & NomePc & " "
        ' Accounts may have changed above, so IdProgetto is read again from Conti for every row. A
        ' row whose account isn't in Conti gets NULL.
        sql = sql & vbCrLf & " SET IdProgetto = (SELECT IdProgetto from Conti where IdConto = TempLggBusta" & NomePc & ".IdConto)"

        cn.Execute(sql)
        sql = "UPDATE TempLggBusta" & NomePc & " "
        ' Ordine 2 rows keep the IdGruppo they already had.
        sql = sql & vbCrLf & " SET IdGruppo = (Select IdGruppoCoge from Conti where IdConto =TempLggBusta" & NomePc & ".idconto)"
        sql = sql & vbCrLf & "WHERE NOT Ordine = 2"

        cn.Execute(sql)

        sql = "UPDATE TempLggBusta" & NomePc
        ' Each copy is scaled by its line's share and rounded to two decimals per row. So the
        ' copies can miss the original total by a few cents.
        sql = sql & vbCrLf & "SET ImportoDepositi=Round(ImportoDepositi*PercOneri,2)"
        sql = sql & vbCrLf & "Where Ordine =2"

        cn.Execute(sql)
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET ImportoPrelievi=Round(ImportoPrelievi*PercOneri,2)"
        sql = sql & vbCrLf & "Where Ordine =2"

        cn.Execute(sql)
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET Avere="
        ' Avere adds up all Ordine 2 rows with the same Ordine, IdTipoR and QuotaOng, across every
        ' line copy of that item.
        sql = sql & vbCrLf & "  (SELECT Sum(ImportoDepositi-ImportoPrelievi) FROM TempLggBusta" & NomePc & " TM"
        sql = sql & vbCrLf & "              WHERE "
        sql = sql & vbCrLf & "              Ordine = TempLggBusta" & NomePc & ".Ordine"
        sql = sql & vbCrLf & "              AND IdTipoR = TempLggBusta" & NomePc & ".IdTipoR "
        sql = sql & vbCrLf & "              AND QuotaOng = TempLggBusta" & NomePc & ".QuotaOng )"
        sql = sql & vbCrLf & "Where Ordine =2 "

        cn.Execute(sql)
        sql = "UPDATE TempLggBusta" & NomePc
        ' Differenza is the rounding residue. Example: Dare 1000 split into three equal shares
        ' gives 333.33 each, so Avere is 999.99 and Differenza is 0.01.
        sql = sql & vbCrLf & "SET Differenza=Dare-Avere"
        sql = sql & vbCrLf & "Where Ordine= 2"
        cn.Execute(sql)

        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET ImportoDepositi=ImportoDepositi+Differenza"
        sql = sql & vbCrLf & "Where Ordine = 2"
        sql = sql & vbCrLf & "AND IdProg = 1 "
        cn.Execute(sql)
        N_Badge = F_Badge(C_Contatto)
        ' The badges are set again because accounts changed after the first pass. The following
        ' update also clears Badge on rows whose new account is not in ContiBadge, which the first
        ' pass never did.
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET Badge='" & Replace(N_Badge, "'", "''") & "'"
        sql = sql & vbCrLf & "WHERE EXISTS (SELECT IdConto FROM ContiBadge Where IdConto = TempLggBusta" & NomePc & ".IdConto)"

        cn.Execute(sql)
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET Badge=NULL"
        sql = sql & vbCrLf & "WHERE NOT EXISTS (SELECT IdConto FROM ContiBadge Where IdConto = TempLggBusta" & NomePc & ".IdConto)"

        cn.Execute(sql)
        ' The closing recalculations run only after every row is split and its residue is
        ' corrected.
        BPNRidimensiona()
        BPNCalcola_balance()
        Exit Sub
errore:
        MsgBox(Err.Description)
        SalvaInTxtComando((sql))

        Exit Sub
    End Sub
End Class
