' Rebuilds the SQL Server view EstrazioneBilancioRpt from the ledger table named by
' NomeContabilità. It groups postings by balance order and account group, with Saldo as the sum of
' DValuta minus AValuta. The view is the UNION of two grouped selects with the same column list:
' one over accounts with idmastro 1 or 4 within the requested range, and one over the other
' idmastro values, whose lower bound is chosen between DataIni and F_DataEsercizio(). Both halves
' get the same optional filters in the same order. Module-level Escluso, Id_Area, NomeContabilità
' and cn are read, and StringaUtile is overwritten.
Imports System.Data.SqlClient
Imports System.Data.OleDb

Partial Module GestioneBilanci

    ''' <summary>
    ''' Each optional key (C_Progetto, C_Sede, C_Stato, C_Donor, and the module-level Id_Area) adds
    ''' its columns and filters only when IsNt is false for it. Check3, Check2 and Check7 choose
    ''' between filter variants further down.
    ''' </summary>
    Public Sub StampaBilancioPdCVerificaEasy(ByRef DataIni As Date, ByRef DataFin As Date, ByRef C_Progetto As Double, ByRef IsoValuta As String, ByRef C_Sede As Double, ByRef Check3 As Integer, ByRef C_Stato As Double, ByRef C_Donor As String, ByRef Check1 As Integer, ByRef Check2 As Integer, ByRef Check7 As Integer)

        ' Returning here happens before the drop, so without both bounds and the currency code the
        ' view that already exists is left untouched.
        If IsNt(DataIni) Then Exit Sub

        If IsNt(DataFin) Then Exit Sub

        If IsNt(IsoValuta) Then Exit Sub

        ' The handler is armed before the drop, so a failing drop (for instance when the view does
        ' not exist yet) still lets the create run. The handler is then disarmed, so every later
        ' error reaches the caller.
        On Error GoTo PROBLEMI

        Dim SQLString As String

        SQLString = "drop view EstrazioneBilancioRpt "
        EseguiSqlComm(SQLString)
        On Error GoTo 0

        ' The whole view definition is built as one string and sent in a single statement; this
        ' opening parenthesis is closed just before execution.
        SQLString = "Create view EstrazioneBilancioRpt as ("
        ' incollo il pd c ed elimino il group by non uso i conti aperture ed entrambe le chiusure per gestirle dopo , in alto uso solo il filtro numerotransazione
        SQLString = SQLString & vbCrLf & " SELECT  TOP (100) PERCENT "

        ' Apostrophes are doubled so a code containing one stays inside the SQL literal.
        SQLString = SQLString & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        ' Inizio and Fine hold the dates as text produced by VB's Date-to-String conversion in the
        ' current culture, while the WHERE clause formats the same dates through StringaData.
        SQLString = SQLString & vbCrLf & "'" & DataIni & "' as Inizio , "
        SQLString = SQLString & vbCrLf & "'" & DataFin & "' as Fine , "
        SQLString = SQLString & vbCrLf & " OrdineBilancio.Ordine, "
        SQLString = SQLString & vbCrLf & " OrdineBilancio.IDMacro, "
        SQLString = SQLString & vbCrLf & " gruppicoge.IdGruppi, "
        SQLString = SQLString & vbCrLf & " OrdineBilancio.Natura, "
        SQLString = SQLString & vbCrLf & "  GruppiCogeRiclCee.Conto, "
        SQLString = SQLString & vbCrLf & " gruppicoge.Gruppi, "
        SQLString = SQLString & vbCrLf & " gruppicoge.Sottogruppi, "
        SQLString = SQLString & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
        SQLString = SQLString & vbCrLf & " gruppicoge.Dettagli as NomeConto, "
        ' The cast rounds to two decimals, so a raw sum of 12.345 is shown as 12.35.
        SQLString = SQLString & vbCrLf & " cast(Sum((DValuta-AValuta)) AS decimal(18, 2)) As Saldo "
        ' UNION pairs columns by position, so every optional column added here must be added, in
        ' the same order and under the same condition, in the second half. The P columns must also
        ' be repeated in both GROUP BY lists.
        If Not IsNt(C_Progetto) Then

            SQLString = SQLString & vbCrLf & ", P.idprogettorendiconto"

        End If
        If Not IsNt(C_Sede) Then

            SQLString = SQLString & vbCrLf & ", P.idsedecompetenza"

        End If
        If Not IsNt(C_Sede) Then

            ' Id_Sede, Donor, IdStato and idAreaBil are constants that echo the filter values into
            ' each row, so they need no GROUP BY entry.
            SQLString = SQLString & vbCrLf & ", " & C_Sede & " as Id_Sede"


        End If
        If Not IsNt(C_Donor) Then

            SQLString = SQLString & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"


        End If
        If Not IsNt(C_Stato) Then

            SQLString = SQLString & vbCrLf & ", " & C_Stato & " as IdStato"

        End If
        If Not IsNt(Id_Area) Then

            SQLString = SQLString & vbCrLf & ", " & Id_Area & " as idAreaBil"


        End If

        SQLString = SQLString & vbCrLf & " FROM "
        SQLString = SQLString & vbCrLf & "        conti INNER JOIN"
        SQLString = SQLString & vbCrLf & "        OrdineBilancio INNER JOIN"
        SQLString = SQLString & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        SQLString = SQLString & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        ' The ledger table name is concatenated as given and aliased P; the inner join keeps only
        ' accounts that have postings in it.
        SQLString = SQLString & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  conti.IdConto =  P.IDConto "
        ' The LEFT join keeps groups that have no reclassification row; for those, Conto is NULL.
        SQLString = SQLString & vbCrLf & "         LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        SQLString = SQLString & vbCrLf & "         GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        SQLString = SQLString & vbCrLf & " WHERE "
        ' Only idmastro 1 and 4 are summed over exactly DataIni to DataFin here; the complementary
        ' idmastro values are handled by the second half.
        SQLString = SQLString & vbCrLf & " (conti.idmastro = 1 or conti.idmastro = 4) and  "
        SQLString = SQLString & vbCrLf & " P.DataTransazione Between "
        SQLString = SQLString & StringaData(DataIni)
        SQLString = SQLString & vbCrLf & " And "
        SQLString = SQLString & StringaData(DataFin)

        'questo perchè quando sono escluso devo vedere comunque cosa ho fatto prima, gestito anche allora piano dei conti vero
        'lo aggiungo qui perche qui non è visibile da escluso
        If Not IsNt(C_Stato) Then

            ' When C_Stato is given it overrides C_Sede for row filtering, although C_Sede still
            ' adds its columns. The fragment comes from SediBilAmm only when Check7 is 0 and
            ' Escluso is False; otherwise it comes from SediBilSoloAmm.
            If Check7 = 0 And Escluso = False Then
                'quando posso vedere anche in area bilancio

                If Not IsNt(C_Stato) Then


                    ' StringaUtile is not local, so its earlier content is replaced. Both fragment
                    ' builders receive the alias "P" so their conditions refer to this query's
                    ' ledger rows.
                    StringaUtile = StringheSedi.SediBilAmm("P", C_Stato)
                    SQLString = SQLString & vbCrLf & " and "
                    SQLString = SQLString & vbCrLf & StringaUtile
                End If
            Else
                'solo amministrativo
                If Not IsNt(C_Stato) Then

                    StringaUtile = StringheSedi.SediBilSoloAmm("P", C_Stato)
                    SQLString = SQLString & vbCrLf & " and "
                    SQLString = SQLString & vbCrLf & StringaUtile
                End If
            End If
            'viaggiava solo C_Sede quando faccio stampa bilancio passo comunque ID_Competenza quindi se non escluso i progetti filtrano con idSedecompetenza quando ero escluso idsedeamm
        ElseIf Not IsNt(C_Sede) Then

            ' With Escluso or Check7 = 1 only idsedeamm is matched. Otherwise, with C_Sede 5 and
            ' Check2 not 1, the text becomes "P.idsedecompetenza= 5 Or P.idsedeamm= 5". Check2 = 1
            ' leaves only the competenza test.
            If Escluso = True Or Check7 = 1 Then

                SQLString = SQLString & vbCrLf & " and ("
                SQLString = SQLString & vbCrLf & " P.idsedeamm= " & C_Sede
                SQLString = SQLString & vbCrLf & "   )"

            Else
                SQLString = SQLString & vbCrLf & " and ("
                SQLString = SQLString & vbCrLf & " P.idsedecompetenza= " & C_Sede
                If Not Check2 = 1 Then

                    SQLString = SQLString & vbCrLf & "  Or "
                    SQLString = SQLString & vbCrLf & " P.idsedeamm= " & C_Sede

                End If
                SQLString = SQLString & vbCrLf & "   )"

            End If
        End If

        If Escluso = True Then

            ' The returned fragment is appended with no line break or AND of its own, so it must
            ' supply its own leading operator.
            SQLString = SQLString & StampaRicevuta.ESoloLocoRifatta(C_Sede)

        End If
        ' A transaction is identified by NumeroTransazione together with idsede, so equal numbers
        ' in two sites are separate transactions. With Check3 = 1 only transactions containing a
        ' posting to the opening account are summed.
        If Check3 = 1 Then

            SQLString = SQLString & vbCrLf & " and ( EXISTS"
            SQLString = SQLString & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            SQLString = SQLString & vbCrLf & "  WHERE"
            SQLString = SQLString & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            SQLString = SQLString & vbCrLf & " and B.idsede =  P.idsede"
            SQLString = SQLString & vbCrLf & " and ("
            SQLString = SQLString & vbCrLf & " b.idconto = " & Id_contoApertura()
            SQLString = SQLString & vbCrLf & " )))  "

        Else

            ' Otherwise every transaction containing a posting to either closing account is left
            ' out entirely, including its postings on other accounts.
            SQLString = SQLString & vbCrLf & " and (NOT EXISTS"
            SQLString = SQLString & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            SQLString = SQLString & vbCrLf & "  WHERE"
            SQLString = SQLString & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            SQLString = SQLString & vbCrLf & " and B.idsede =  P.idsede"
            SQLString = SQLString & vbCrLf & " and ("
            SQLString = SQLString & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            SQLString = SQLString & vbCrLf & " or"
            SQLString = SQLString & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            SQLString = SQLString & vbCrLf & " )))  "


        End If

        If Not IsNt(C_Progetto) Then

            SQLString = SQLString & vbCrLf & " and ("
            ' C_Progetto is a Double concatenated into the SQL through VB's number-to-text
            ' conversion.
            SQLString = SQLString & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            SQLString = SQLString & vbCrLf & "   )"

        End If
        If Not IsNt(Id_Area) Then

            ' Keeps only rows whose reporting project is linked to the area in AreaBilProgetti;
            ' rows with a NULL idprogettorendiconto never match.
            SQLString = SQLString & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            SQLString = SQLString & vbCrLf & " where IdAreaBil =" & Id_Area
            SQLString = SQLString & vbCrLf & " and  "
            SQLString = SQLString & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            SQLString = SQLString & vbCrLf & "  ) "


        End If

        If Not IsNt(C_Donor) Then

            SQLString = SQLString & vbCrLf & " and ( EXISTS"
            SQLString = SQLString & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            SQLString = SQLString & vbCrLf & "    WHERE"
            SQLString = SQLString & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            SQLString = SQLString & vbCrLf & "       and ("
            ' LIKE honours % and _ typed into C_Donor, so a value without wildcards matches the
            ' financier name exactly, apart from collation rules.
            SQLString = SQLString & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            SQLString = SQLString & vbCrLf & "   )))  "

        End If

        ' Every selected column that is neither aggregated nor a constant must appear here. A
        ' column added to the SELECT without being added here makes the create fail.
        SQLString = SQLString & vbCrLf & " GROUP BY "
        SQLString = SQLString & vbCrLf & " OrdineBilancio.Ordine, "
        SQLString = SQLString & vbCrLf & " OrdineBilancio.IDMacro, "
        SQLString = SQLString & vbCrLf & " gruppicoge.IdGruppi, "
        SQLString = SQLString & vbCrLf & " OrdineBilancio.Natura, "
        SQLString = SQLString & vbCrLf & "  GruppiCogeRiclCee.Conto, "
        SQLString = SQLString & vbCrLf & " gruppicoge.Gruppi, "
        SQLString = SQLString & vbCrLf & " gruppicoge.Sottogruppi, "
        SQLString = SQLString & vbCrLf & " gruppicoge.BudgetItem, "
        SQLString = SQLString & vbCrLf & " gruppicoge.Dettagli "

        If Not IsNt(C_Progetto) Then

            SQLString = SQLString & vbCrLf & ", P.idprogettorendiconto"

        End If
        If Not IsNt(C_Sede) Then

            SQLString = SQLString & vbCrLf & ", P.idsedecompetenza"

        End If


        ' Groups that net to zero are dropped; for example, postings of D 150 and A 150 give a
        ' Saldo of 0, so that row disappears.
        SQLString = SQLString & vbCrLf & " having not Sum(DValuta-AValuta)=0 "

        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''CONTI
        SQLString = SQLString & vbCrLf & "  UNION SELECT  TOP (100) PERCENT  "


        ' This second half repeats the first column for column; a mismatch in count or order makes
        ' the UNION fail.
        SQLString = SQLString & vbCrLf & "'" & Replace(IsoValuta, "'", "''") & "' as IsoValuta , "
        SQLString = SQLString & vbCrLf & "'" & DataIni & "' as Inizio , "
        SQLString = SQLString & vbCrLf & "'" & DataFin & "' as Fine , "
        SQLString = SQLString & vbCrLf & " OrdineBilancio.Ordine, "
        SQLString = SQLString & vbCrLf & " OrdineBilancio.IDMacro, "
        SQLString = SQLString & vbCrLf & " gruppicoge.IdGruppi, "
        SQLString = SQLString & vbCrLf & " OrdineBilancio.Natura, "
        SQLString = SQLString & vbCrLf & "  GruppiCogeRiclCee.Conto, "
        SQLString = SQLString & vbCrLf & " gruppicoge.Gruppi, "
        SQLString = SQLString & vbCrLf & " gruppicoge.Sottogruppi, "
        SQLString = SQLString & vbCrLf & " gruppicoge.BudgetItem as Contoreport, "
        SQLString = SQLString & vbCrLf & " gruppicoge.Dettagli as NomeConto, "
        SQLString = SQLString & vbCrLf & " cast(Sum((DValuta-AValuta)) AS decimal(18, 2)) As Saldo "
        If Not IsNt(C_Progetto) Then

            SQLString = SQLString & vbCrLf & ", P.idprogettorendiconto"

        End If
        If Not IsNt(C_Sede) Then

            SQLString = SQLString & vbCrLf & ", P.idsedecompetenza"

        End If
        If Not IsNt(C_Sede) Then

            SQLString = SQLString & vbCrLf & ", " & C_Sede & " as Id_Sede"


        End If
        If Not IsNt(C_Donor) Then

            SQLString = SQLString & vbCrLf & ", '" & Replace(C_Donor, "'", "''") & "' as Donor"


        End If
        If Not IsNt(C_Stato) Then

            SQLString = SQLString & vbCrLf & ", " & C_Stato & " as IdStato"

        End If
        If Not IsNt(Id_Area) Then

            SQLString = SQLString & vbCrLf & ", " & Id_Area & " as idAreaBil"


        End If

        SQLString = SQLString & vbCrLf & " FROM "
        SQLString = SQLString & vbCrLf & "        conti INNER JOIN"
        SQLString = SQLString & vbCrLf & "        OrdineBilancio INNER JOIN"
        SQLString = SQLString & vbCrLf & "        gruppicoge ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro "
        SQLString = SQLString & vbCrLf & "        ON conti.IdGruppoCoge = gruppicoge.IDGruppo "
        SQLString = SQLString & vbCrLf & "        INNER JOIN " & NomeContabilità & " AS P  ON  conti.IdConto =  P.IDConto "
        SQLString = SQLString & vbCrLf & "         LEFT Join GruppiCogeRiclCee ON gruppicoge.IdGruppi = GruppiCogeRiclCee.IdCodice AND"
        SQLString = SQLString & vbCrLf & "         GruppiCoge.IDMacro = GruppiCogeRiclCee.IDMacroContiCoge"
        SQLString = SQLString & vbCrLf & " WHERE "
        ' These idmastro values complement the first half's 1 and 4. Together the halves cover
        ' every idmastro above 0, while 0, negative values and NULL are never selected.
        SQLString = SQLString & vbCrLf & " (conti.idmastro = 2 or conti.idmastro = 3 or conti.idmastro>4) and  "
        SQLString = SQLString & vbCrLf & " ( P.DataTransazione BETWEEN "
        ' If DataIni lies in an earlier year than F_DataEsercizio(), the sum starts at DataIni.
        ' Otherwise it starts at F_DataEsercizio(), which can move the start before or after
        ' DataIni within that year.
        If Year(DataIni) < Year(F_DataEsercizio()) Then
            SQLString = SQLString & StringaData(DataIni)

        Else
            SQLString = SQLString & StringaData(F_DataEsercizio())

        End If
        SQLString = SQLString & vbCrLf & " AND " & StringaData(DataFin)
        SQLString = SQLString & vbCrLf & " )"


        'questo perchè quando sono escluso devo vedere comunque cosa ho fatto prima, gestito anche allora piano dei conti vero
        'lo aggiungo qui perche qui non è visibile da escluso
        If Not IsNt(C_Stato) Then

            ' The filters from here to the GROUP BY repeat those of the first half exactly, so a
            ' change to one half should be made to both.
            If Check7 = 0 And Escluso = False Then
                'quando posso vedere anche in area bilancio

                If Not IsNt(C_Stato) Then


                    StringaUtile = StringheSedi.SediBilAmm("P", C_Stato)
                    SQLString = SQLString & vbCrLf & " and "
                    SQLString = SQLString & vbCrLf & StringaUtile
                End If
            Else
                'solo amministrativo
                If Not IsNt(C_Stato) Then

                    StringaUtile = StringheSedi.SediBilSoloAmm("P", C_Stato)
                    SQLString = SQLString & vbCrLf & " and "
                    SQLString = SQLString & vbCrLf & StringaUtile
                End If
            End If
            'viaggiava solo C_Sede quando faccio stampa bilancio passo comunque ID_Competenza quindi se non escluso i progetti filtrano con idSedecompetenza quando ero escluso idsedeamm
        ElseIf Not IsNt(C_Sede) Then

            If Escluso = True Or Check7 = 1 Then

                SQLString = SQLString & vbCrLf & " and ("
                SQLString = SQLString & vbCrLf & " P.idsedeamm= " & C_Sede
                SQLString = SQLString & vbCrLf & "   )"

            Else
                SQLString = SQLString & vbCrLf & " and ("
                SQLString = SQLString & vbCrLf & " P.idsedecompetenza= " & C_Sede
                If Not Check2 = 1 Then

                    SQLString = SQLString & vbCrLf & "  Or "
                    SQLString = SQLString & vbCrLf & " P.idsedeamm= " & C_Sede

                End If
                SQLString = SQLString & vbCrLf & "   )"

            End If
        End If

        If Escluso = True Then

            ' As in the first half, the fragment must begin with its own connector.
            SQLString = SQLString & StampaRicevuta.ESoloLocoRifatta(C_Sede)

        End If

        ' Same transaction test as the first half: opening transactions only when Check3 is 1,
        ' otherwise closing transactions are excluded.
        If Check3 = 1 Then

            SQLString = SQLString & vbCrLf & " and ( EXISTS"
            SQLString = SQLString & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            SQLString = SQLString & vbCrLf & "  WHERE"
            SQLString = SQLString & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            SQLString = SQLString & vbCrLf & " and B.idsede =  P.idsede"
            SQLString = SQLString & vbCrLf & " and ("
            SQLString = SQLString & vbCrLf & " b.idconto = " & Id_contoApertura()
            SQLString = SQLString & vbCrLf & " )))  "

        Else

            SQLString = SQLString & vbCrLf & " and (NOT EXISTS"
            SQLString = SQLString & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            SQLString = SQLString & vbCrLf & "  WHERE"
            SQLString = SQLString & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
            SQLString = SQLString & vbCrLf & " and B.idsede =  P.idsede"
            SQLString = SQLString & vbCrLf & " and ("
            SQLString = SQLString & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            SQLString = SQLString & vbCrLf & " or"
            SQLString = SQLString & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            SQLString = SQLString & vbCrLf & " )))  "


        End If

        If Not IsNt(C_Progetto) Then

            SQLString = SQLString & vbCrLf & " and ("
            SQLString = SQLString & vbCrLf & " P.idprogettorendiconto= " & C_Progetto
            SQLString = SQLString & vbCrLf & "   )"

        End If
        If Not IsNt(Id_Area) Then

            SQLString = SQLString & vbCrLf & " and exists ( Select idprogetto from AreaBilProgetti "
            SQLString = SQLString & vbCrLf & " where IdAreaBil =" & Id_Area
            SQLString = SQLString & vbCrLf & " and  "
            SQLString = SQLString & vbCrLf & " P.idprogettorendiconto= AreaBilProgetti.idprogetto"
            SQLString = SQLString & vbCrLf & "  ) "


        End If

        If Not IsNt(C_Donor) Then

            SQLString = SQLString & vbCrLf & " and ( EXISTS"
            SQLString = SQLString & vbCrLf & "   (SELECT  id FROM  progetti PR inner join finanziatore FN on PR.idFinanziatore = FN.idFinanziatore  "
            SQLString = SQLString & vbCrLf & "    WHERE"
            SQLString = SQLString & vbCrLf & "       (PR.id=  P.idprogettorendiconto)"
            SQLString = SQLString & vbCrLf & "       and ("
            SQLString = SQLString & vbCrLf & "        FN.finanziatore like '" & Replace(C_Donor, "'", "''") & "'"
            SQLString = SQLString & vbCrLf & "   )))  "

        End If

        ' The grouping keys match the first half, so rows with identical values in every column
        ' across the two halves are merged by UNION.
        SQLString = SQLString & vbCrLf & " GROUP BY "
        SQLString = SQLString & vbCrLf & " OrdineBilancio.Ordine, "
        SQLString = SQLString & vbCrLf & " OrdineBilancio.IDMacro, "
        SQLString = SQLString & vbCrLf & " gruppicoge.IdGruppi, "
        SQLString = SQLString & vbCrLf & " OrdineBilancio.Natura, "
        SQLString = SQLString & vbCrLf & "  GruppiCogeRiclCee.Conto, "
        SQLString = SQLString & vbCrLf & " gruppicoge.Gruppi, "
        SQLString = SQLString & vbCrLf & " gruppicoge.Sottogruppi, "
        SQLString = SQLString & vbCrLf & " gruppicoge.BudgetItem, "
        SQLString = SQLString & vbCrLf & " gruppicoge.Dettagli"


        If Not IsNt(C_Progetto) Then

            SQLString = SQLString & vbCrLf & ", P.idprogettorendiconto"

        End If
        If Not IsNt(C_Sede) Then

            SQLString = SQLString & vbCrLf & ", P.idsedecompetenza"

        End If
        SQLString = SQLString & vbCrLf & " having not Sum(DValuta-AValuta)=0 "

        ' Closes the parenthesis opened after "Create view EstrazioneBilancioRpt as".
        SQLString = SQLString & vbCrLf & " ) "

        On Error GoTo 0

        ' With the handler disarmed, a failing create, such as one with an unknown column or
        ' table, raises to the caller and the view stays dropped.
        cn.Execute(SQLString)
        ' Keeps normal flow from falling into the handler label below.
        Exit Sub

PROBLEMI:
        ' Resume Next continues after the failing statement, so a failed drop goes on to disarm
        ' the handler and build the create.
        Resume Next
    End Sub

End Module
