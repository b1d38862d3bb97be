' Builds and splits the charge rows of a pay slip in a scratch table named TempLggBusta plus
' NomePc, through SQL text assembled in the shared sql field and run on the connection cn.
' CaricaOneri inserts one zero-amount row whose Ordine, description and IdProg depend on the
' CheckFC box, then fills in its group from Conti. BPNRipartisci works out each Ordine 1 row's
' share of the total and copies the Ordine 2 row once per line counted by F_NBlines. It prorates
' the copies by those shares, reassigns accounts, projects and groups, pushes the rounding residue
' onto the IdProg 1 copy, and then calls BPNRidimensiona and BPNCalcola_balance. Both methods
' report a failing statement the same way: they show the error, log the SQL and resume.
Partial Class BustePagaHQCorr
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds one charge row with all amounts at zero and Quantita 1, so it takes part in the later
    ''' grouping and updates without changing any sum.
    ''' </summary>
    Private Sub CaricaOneri()
        Dim N_Lines As Integer
        ' Set one past the line count, so an unchecked row's IdProg falls outside the range 1 to
        ' F_NBlines that BPNRipartisci copies and matches on. For example, 3 lines give IdProg 4.
        ' This runs before On Error is set, so an error raised here is not handled by
        ' errCreaCausale.
        N_Lines = F_NBlines() + 1
        On Error GoTo errCreaCausale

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
        sql = sql & vbCrLf & "VALUES ( "
        sql = sql & vbCrLf & " " & N_transizione
        ' An unchecked box puts the row in Ordine 1, the set whose nets BPNRipartisci uses as the
        ' base for the shares. A checked box uses Ordine 9, which none of its Ordine-filtered
        ' updates touch.
        If CheckFC.CheckState = CheckState.Unchecked Then
            sql = sql & vbCrLf & ", 1"
        Else
            sql = sql & vbCrLf & ", 9"
        End If

        sql = sql & vbCrLf & ",  " & Sede_Passaggio
        ' DataTransazione comes from BPNData, while DataReport and DataFattura both take
        ' BPNDataBusta.
        sql = sql & vbCrLf & ", " & StringaData(BPNData.Text)
        sql = sql & vbCrLf & ", " & StringaData(BPNDataBusta.Text)
        sql = sql & vbCrLf & ", " & StringaData(BPNDataBusta.Text)
        sql = sql & vbCrLf & ", " & C_Conto
        sql = sql & vbCrLf & ", 0"

        ' IdProgetto and IdProgettoRendiconto both receive C_ProgettoRendiconto, and IDContatto
        ' receives C_Creditore.
        sql = sql & vbCrLf & ", " & C_ProgettoRendiconto
        sql = sql & vbCrLf & ",  " & C_Creditore
        sql = sql & vbCrLf & ",  " & C_Valuta
        sql = sql & vbCrLf & ", " & C_ProgettoRendiconto
        ' idGruppo is inserted as 0 so that the UPDATE after the insert picks it up and replaces
        ' it with the group from Conti.
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & ", " & C_SedeCompetenza
        sql = sql & vbCrLf & ", " & C_SedeAmm
        sql = sql & vbCrLf & ", 0"
        If CheckFC.CheckState = CheckState.Unchecked Then
            ' NomeDip has its quotes doubled inline, while the checked branch passes Descrizione
            ' through Apostrofo and trims it.
            sql = sql & vbCrLf & ", 'Emolumento " & Replace(NomeDip, "'", "''") & "'"
        Else
            sql = sql & vbCrLf & ", '" & Trim(Apostrofo(Descrizione.Text)) & "'"
        End If
        ' With zero amounts, this row's share in BPNRipartisci computes to 0, so it is skipped
        ' there and its PercOneri is later forced to 0.
        sql = sql & vbCrLf & ", 0" '  ImportoDepositi
        sql = sql & vbCrLf & ", 0" '  ImportoPrelievi
        sql = sql & vbCrLf & ", 0" '  EuroDepositi
        sql = sql & vbCrLf & ", 0" '  EuroPrelievi
        sql = sql & vbCrLf & ", 0" '  Dare
        sql = sql & vbCrLf & ", 0" '  Avere
        sql = sql & vbCrLf & ", 0" '  TassoCambio
        sql = sql & vbCrLf & ", 0" '  Spunta
        sql = sql & vbCrLf & ", 0" '  Correzione
        sql = sql & vbCrLf & ", 0" '  Definito
        sql = sql & vbCrLf & ", 0" '  QuotaOng
        sql = sql & vbCrLf & ", 1" '  Quantita
        If CheckFC.CheckState = CheckState.Unchecked Then
            ' A checked row always gets IdProg 1, the value BPNRipartisci uses to find rows to
            ' copy and to receive the rounding residue.
            sql = sql & vbCrLf & ",  " & N_Lines  ' IdProg
        Else
            sql = sql & vbCrLf & ",  1"  ' IdProg
        End If
        ' IdTipoR is one of the keys BPNRipartisci groups on when it sums Avere.
        sql = sql & vbCrLf & ",99" ' IdTipoR
        sql = sql & vbCrLf & ", 1" ' IdStato
        sql = sql & vbCrLf & ")"

        cn.Execute(sql)


        ' This applies to every row still at IdGruppo 0, not only the row just inserted. If Conti
        ' has no matching account, the subquery leaves IdGruppo NULL.
        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET IdGruppo = (Select IdGruppoCoge from Conti where IdConto =TempLggBusta" & NomePc & ".idconto)"
        sql = sql & vbCrLf & "WHERE IdGruppo =0"
        cn.Execute(sql)
        Exit Sub

' Resume Next continues with the statement after the failing one, so a failed INSERT still lets
' the group UPDATE run.
errCreaCausale:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next

    End Sub

    ''' <summary>
    ''' Spreads each Ordine 2 row over the lines counted by F_NBlines, using the Ordine 1 shares.
    ''' The statement order matters, because later updates read values that earlier ones wrote.
    ''' </summary>
    Private Sub BPNRipartisci()


        On Error GoTo errBPNRipartisci
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET PercOneri="
        ' Each Ordine 1 row gets its net divided by the net of all Ordine 1 rows. For example,
        ' nets of 300 and 700 give shares of 0.3 and 0.7.
        sql = sql & vbCrLf & " (ImportoDepositi-ImportoPrelievi)/(SELECT SUM(ImportoDepositi-ImportoPrelievi) FROM TempLggBusta" & NomePc & " TM"
        sql = sql & vbCrLf & "              WHERE Ordine = 1 )"
        sql = sql & vbCrLf & "Where Ordine = 1"
        ' The guard leaves PercOneri NULL on rows whose share is zero, and the update at the reset
        ' below turns those NULLs into 0.
        sql = sql & vbCrLf & "AND NOT " & " (ImportoDepositi-ImportoPrelievi)/(SELECT SUM(ImportoDepositi-ImportoPrelievi) FROM TempLggBusta" & NomePc & " TM"
        sql = sql & vbCrLf & "              WHERE Ordine = 1 ) =0"

        cn.Execute(sql)

        sql = "UPDATE TempLggBusta" & NomePc
        ' Dare captures the net before any splitting. The copies inherit it, so it later acts as
        ' the target that the rounded parts must add up to.
        sql = sql & vbCrLf & "SET Dare= " & " ImportoDepositi-ImportoPrelievi"
        sql = sql & vbCrLf & "Where Ordine Between 1 and 2"

        cn.Execute(sql)

        ' Rows whose account appears in ContiBadge get the badge of C_Contatto. This is repeated
        ' after the accounts change further down.
        N_Badge = F_Badge(C_Contatto)
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET Badge='" & Replace(N_Badge, "'", "''") & "'"
        sql = sql & vbCrLf & "WHERE EXISTS (SELECT IdConto FROM ContiBadge Where IdConto = TempLggBusta" & NomePc & ".IdConto)"
        cn.Execute(sql)

        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET PercOneri=0 where PercOneri IS NULL"
        cn.Execute(sql)

        ' With fewer than two lines, the method returns here and skips the account reassignment,
        ' the proration, BPNRidimensiona and BPNCalcola_balance.
        If F_NBlines() < 2 Then Exit Sub

        ' The upper bound is evaluated once. For example, F_NBlines = 3 adds copies with IdProg 2
        ' and 3 next to the original IdProg 1.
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
            ' The copy keeps every column of its source except IdProg, which becomes the loop
            ' index.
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
        sql = sql & vbCrLf & "SET PercOneri="
        ' Each Ordine 2 row takes the share of the Ordine 1 row with the same IdProg. Rows without
        ' a match keep their current PercOneri, which is 0 at this point.
        sql = sql & vbCrLf & "  (SELECT PercOneri FROM TempLggBusta" & NomePc & " TM"
        sql = sql & vbCrLf & "              WHERE IdProg =   TempLggBusta" & NomePc & ".IdProg"
        sql = sql & vbCrLf & "              AND Ordine = 1 )"
        sql = sql & vbCrLf & "Where Ordine = 2"
        sql = sql & vbCrLf & " AND NOT " & " (SELECT PercOneri FROM TempLggBusta" & NomePc & " TM"
        sql = sql & vbCrLf & "              WHERE IdProg =   TempLggBusta" & NomePc & ".IdProg"
        sql = sql & vbCrLf & "              AND Ordine = 1 ) IS NULL"
        cn.Execute(sql)

        sql = "UPDATE TempLggBusta" & NomePc
        ' Unlike the share update, this has no guard, so an Ordine 2 row with no Ordine 1 row at
        ' the same IdProg gets IdConto NULL.
        sql = sql & vbCrLf & "SET IdConto="
        sql = sql & vbCrLf & "  (SELECT IdConto FROM TempLggBusta" & NomePc & " TM"
        sql = sql & vbCrLf & "              WHERE IdProg =   TempLggBusta" & NomePc & ".IdProg"
        sql = sql & vbCrLf & "              AND Ordine = 1 )"
        sql = sql & vbCrLf & "Where Ordine = 2"
        cn.Execute(sql)

        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET IdConto="
        sql = sql & vbCrLf & "  (SELECT IdConto FROM TempLggBusta" & NomePc & " TM"
        sql = sql & vbCrLf & "              WHERE IdProg =  1"
        sql = sql & vbCrLf & "              AND Ordine = 1 )"
        ' Ordine 10 rows take the account of the Ordine 1 row with IdProg 1, but only when some
        ' Ordine 1 row has an IdProgetto above 10000001.
        sql = sql & vbCrLf & "Where Ordine = 10"
        sql = sql & vbCrLf & "AND " & " (SELECT Max(IdProgetto) FROM TempLggBusta" & NomePc & " TM"
        sql = sql & vbCrLf & "              WHERE IdProgetto >  10000001"
        sql = sql & vbCrLf & "              AND " & " Ordine = 1 )> 10000001"
        cn.Execute(sql)

        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET IdConto="
        ' When the largest Ordine 1 IdProgetto equals 10000001, the per-line accounts set above
        ' are overwritten. Each Ordine 2 row instead gets the lowest IdContoD listed in
        ' BustePagaStd2024 for its own IdGruppo.
        sql = sql & vbCrLf & "  (SELECT Min(IdContoD) FROM " & " BustePagaStd2024 TM"
        sql = sql & vbCrLf & "              WHERE IdGruppoD =   TempLggBusta" & NomePc & ".IdGruppo"
        sql = sql & vbCrLf & "               )"
        sql = sql & vbCrLf & "Where Ordine = 2"
        sql = sql & vbCrLf & "AND " & " (SELECT Max(IdProgetto) FROM TempLggBusta" & NomePc & " TM"
        sql = sql & vbCrLf & "              WHERE  Ordine = 1 )= 10000001"
        cn.Execute(sql)

        sql = "UPDATE TempLggBusta" & NomePc
        ' This shares the condition of the previous update and puts Ordine 10 on the account
        ' returned by F_ContoArrotondamento.
        sql = sql & vbCrLf & "SET IdConto=" & F_ContoArrotondamento()
        sql = sql & vbCrLf & "Where Ordine = 10"
        sql = sql & vbCrLf & "AND " & " (SELECT Max(IdProgetto) FROM TempLggBusta" & NomePc & " TM"
        sql = sql & vbCrLf & "              WHERE  Ordine = 1 )= 10000001"
        cn.Execute(sql)

        sql = "UPDATE TempLggBusta" & NomePc & " "
        ' The project is refreshed on every row from the account it now holds, and becomes NULL if
        ' the account is missing from Conti.
        sql = sql & vbCrLf & " SET IdProgetto = (SELECT IdProgetto from Conti where IdConto = TempLggBusta" & NomePc & ".IdConto)"
        cn.Execute(sql)
        sql = "UPDATE TempLggBusta" & NomePc & " "
        sql = sql & vbCrLf & " SET IdGruppo = (Select IdGruppoCoge from Conti where IdConto =TempLggBusta" & NomePc & ".idconto)"
        ' Ordine 2 rows keep their group, because the BustePagaStd2024 lookup above keyed on it.
        sql = sql & vbCrLf & "WHERE NOT Ordine = 2"
        cn.Execute(sql)

        'RIPARTIZIONE
        sql = "UPDATE TempLggBusta" & NomePc
        ' Each copy keeps only its share of the original amount, rounded to two decimals.
        sql = sql & vbCrLf & "SET ImportoDepositi=Round(ImportoDepositi*PercOneri,2)"
        sql = sql & vbCrLf & "Where Ordine =2"
        cn.Execute(sql)

        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET ImportoPrelievi=Round(ImportoPrelievi*PercOneri,2)"
        sql = sql & vbCrLf & "Where Ordine =2"
        cn.Execute(sql)

        sql = "UPDATE TempLggBusta" & NomePc
        ' Avere is the rounded total across all Ordine 2 rows sharing IdTipoR and QuotaOng. Dare,
        ' by contrast, still holds the unsplit net.
        sql = sql & vbCrLf & "SET Avere="
        sql = sql & vbCrLf & "  (SELECT Sum(ImportoDepositi-ImportoPrelievi) FROM TempLggBusta" & NomePc & " TM"
        sql = sql & vbCrLf & "              WHERE "
        sql = sql & vbCrLf & "              Ordine = TempLggBusta" & NomePc & ".Ordine"
        sql = sql & vbCrLf & "              AND IdTipoR = TempLggBusta" & NomePc & ".IdTipoR "
        sql = sql & vbCrLf & "              AND QuotaOng = TempLggBusta" & NomePc & ".QuotaOng )"
        sql = sql & vbCrLf & "Where Ordine =2 "
        cn.Execute(sql)

        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET Differenza=Dare-Avere"
        sql = sql & vbCrLf & "Where Ordine= 2"
        cn.Execute(sql)


        sql = "UPDATE TempLggBusta" & NomePc
        ' The rounding residue goes to the IdProg 1 copy. For example, a net of 100.00 split into
        ' three shares of one third gives 33.33 each, Avere 99.99 and Differenza 0.01, so IdProg 1
        ' ends at 33.34.
        sql = sql & vbCrLf & "SET ImportoDepositi=ImportoDepositi+Differenza"
        sql = sql & vbCrLf & "Where Ordine = 2"
        sql = sql & vbCrLf & "AND IdProg = 1 "
        cn.Execute(sql)

        ' The badge is set again because IdConto has changed since the first pass.
        N_Badge = F_Badge(C_Contatto)
        sql = "UPDATE TempLggBusta" & NomePc
        sql = sql & vbCrLf & "SET Badge='" & Replace(N_Badge, "'", "''") & "'"
        sql = sql & vbCrLf & "WHERE EXISTS (SELECT IdConto FROM ContiBadge Where IdConto = TempLggBusta" & NomePc & ".IdConto)"
        cn.Execute(sql)

        sql = "UPDATE TempLggBusta" & NomePc
        ' Rows now on accounts outside ContiBadge lose any badge the first pass gave them.
        sql = sql & vbCrLf & "SET Badge=NULL"
        sql = sql & vbCrLf & "WHERE NOT EXISTS (SELECT IdConto FROM ContiBadge Where IdConto = TempLggBusta" & NomePc & ".IdConto)"
        cn.Execute(sql)

        BPNRidimensiona()
        BPNCalcola_balance()
        Exit Sub
' Each failing statement is shown and logged, and execution resumes at the next one, so later
' updates can run on partly updated rows.
errBPNRipartisci:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

End Class
