''' <summary>
''' Builds the text of a SQL query that totals ledger movements per account, with each account
''' placed in its category, group and subgroup, for a date range and optional filters. It reads
''' module-level settings (the ledger table name, currency, project, site and administrative-site
''' ids, their grouping flags, and the account range), and the same settings decide the matching
''' SELECT columns, joins, WHERE conditions, GROUP BY and ORDER BY. Each dimension is either joined
''' and grouped, or replaced by an empty constant, so the result always has the same column names.
''' The function only returns the string and runs nothing, but it may overwrite NomeContabilità,
''' ContoInizio and ContoFine.
''' </summary>
Module Per_Excel_Conti
    ''' <summary>
    ''' Returns the query and also leaves it in the module-level sql variable; callers that read sql
    ''' afterwards get the same text.
    ''' </summary>
    Function F_StrSaldiMastriBI(ByRef DataComodo As Date, ByRef DateStart As Date, ByRef DateEnd As Date, ByRef Excl As Boolean) As String

        ' An empty ledger name falls back to Partitadoppia, and this value stays set for later
        ' calls too.
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        sql = ""

        sql = " SELECT  "
        sql &= vbCrLf & " gruppicoge.Category"
        sql &= vbCrLf & ",  gruppicoge.Gruppi "
        ' VB evaluates + before &, so the two lengths plus one are added first: with
        ' Mastro_lungo()=2 and Conto_lungo()=3 the text becomes Left(gruppicoge.BudgetItem,6).
        sql &= vbCrLf & ",  " & "Left(gruppicoge.BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ")" & "  As Number"
        sql &= vbCrLf & ",  gruppicoge.Sottogruppi"
        sql &= vbCrLf & ",  Conti.contoreport "
        sql &= vbCrLf & ",  Conti.nomeconto "

        ' The currency description comes from the joined Valute table only when currency is
        ' filtered or grouped; otherwise an empty literal keeps the Descrizione column present.
        If Not IsNt(Id_Valuta) Or Not IsNt(RaggruppaValuta) Then
            sql &= vbCrLf & ", Valute.Descrizione "
        Else
            sql &= vbCrLf & ", '' as Descrizione "
        End If

        ' Amounts in the transaction currency and in euro are summed separately; their difference
        ' per account is computed in SQL below.
        sql &= vbCrLf & ",  Sum(" & NomeContabilità & ".ImportoDepositi) As DareVal "
        sql &= vbCrLf & ",  Sum(" & NomeContabilità & ".ImportoPrelievi) as AvereVal"
        sql &= vbCrLf & ",  Sum(" & NomeContabilità & ".EuroDepositi) As DareEuro"
        sql &= vbCrLf & ",  Sum(" & NomeContabilità & ".EuroPrelievi) AS AvereEuro "
        sql &= vbCrLf & ",  Sum(" & NomeContabilità & ".EuroDepositi-" & NomeContabilità & ".EuroPrelievi) "
        sql &= vbCrLf & ",  MAX(" & NomeContabilità & ".IsoValuta)  as IsoValuta"
        sql &= vbCrLf & ",  Sum(" & NomeContabilità & ".DareRendiconto) AS DareRendiconto"
        sql &= vbCrLf & ",  SUM(" & NomeContabilità & ".AvereRendiconto)  AS AvereRendiconto"
        sql &= vbCrLf & ",  Sum(" & NomeContabilità & ".DareRendiconto-" & NomeContabilità & ".AvereRendiconto)  as Rendiconto"
        sql &= vbCrLf & ",  AVG(" & NomeContabilità & ".TassoCambio) as TassoCambio"
        sql &= vbCrLf & ",  gruppicoge.idgruppi"

        ' The project, site and administrative-site columns follow the same rule as currency: a
        ' real joined value, or a blank constant.
        If Not IsNt(Id_Progetto) Or Not IsNt(RaggruppaProgetto) Then
            sql &= vbCrLf & ", progetti.TitoloBreve"
        Else
            sql &= vbCrLf & ", '' as TitoloBreve "
        End If


        If Not IsNt(Id_sede) Or Not IsNt(RaggruppaSede) Then
            sql &= vbCrLf & ", C.Città"
        Else
            sql &= vbCrLf & ", '' as Città  "
        End If


        If Not IsNt(Id_SedeAmm) Or Not IsNt(RaggruppaSedeAmm) Then
            sql &= vbCrLf & " , B.città as SedeAmministrativa"
        Else
            sql &= vbCrLf & " , ' ' as SedeAmministrativa"
        End If

        sql &= vbCrLf & " FROM "
        sql &= vbCrLf & " Conti "
        '''''''''''''''''''''''''' CONTI - gruppicoge 
        sql &= vbCrLf & " INNER JOIN gruppicoge  ON conti.IdGruppoCoge = gruppicoge.IDGruppo"
        '''''''''''''''''''''''''' CONTO - partitadoppia
        sql &= vbCrLf & " INNER JOIN " & NomeContabilità & " ON Conti.IDconto = " & NomeContabilità & ".IDconto "
        '''''''''''''''''''''''''' left PARTITADOPPIA - PROGETTI
        If Not IsNt(Id_Progetto) Or Not IsNt(RaggruppaProgetto) Then
            sql &= vbCrLf & " left JOIN progetti  ON " & NomeContabilità & ".idprogettorendiconto = progetti.ID "
        End If

        '''''''''''''''''''''''''' PARTITADOPPIA - sedi
        If Not IsNt(Id_sede) Or Not IsNt(RaggruppaSede) Then
            sql &= vbCrLf & " left JOIN elencosedi C ON " & NomeContabilità & ".IdSedeCompetenza = C.IdSede"
        End If
        If Not IsNt(Id_SedeAmm) Or Not IsNt(RaggruppaSedeAmm) Then
            sql &= vbCrLf & " left JOIN elencosedi as B ON " & NomeContabilità & ".IdSedeAmm = B.IdSede "
        End If

        If Not IsNt(Id_Valuta) Or Not IsNt(RaggruppaValuta) Then
            sql &= vbCrLf & " INNER JOIN valute ON " & NomeContabilità & ".IDValuta = valute.id "
        End If

        '/////////WHERE/////////////////////////////
        sql &= vbCrLf & " WHERE"
        ' BETWEEN includes both boundary dates; the text of each date literal comes entirely from
        ' StringaData.
        sql &= vbCrLf & " (" & NomeContabilità & ".DataTransazione BETWEEN " & StringaData(DateStart) & vbCrLf & "  AND " & StringaData(DateEnd) & vbCrLf & ")"
        sql &= vbCrLf & " AND "
        ' Only movements with no contact, null or zero, are counted.
        sql &= vbCrLf & " (" & NomeContabilità & ".idcontatto is null"
        sql &= vbCrLf & " or "
        sql &= vbCrLf & " " & NomeContabilità & ".idcontatto =0)"

        ' With only a start account set, the range shrinks to that one account; if the ends are
        ' reversed they are swapped, e.g. 300 and 100 become 100 to 300. Both module variables are
        ' overwritten.
        If IsNt(ContoInizio) = False Then
            If IsNt(ContoFine) = True Then
                ContoFine = ContoInizio
            End If
            Stringa = ContoInizio
            If ContoInizio > ContoFine Then
                ContoInizio = ContoFine
                ContoFine = Stringa
            End If

            sql &= vbCrLf & " AND "
            ' Single quotes are doubled so the account codes stay inside the N'...' Unicode
            ' literals.
            sql &= vbCrLf & " (conti.contoreport BETWEEN N'" & Replace(ContoInizio, "'", "''") & "'"
            sql &= vbCrLf & " AND N'" & Replace(ContoFine, "'", "''") & "'"
            sql &= vbCrLf & " ) "
        End If


        If IsNt(Id_Valuta) = False Then
            sql &= vbCrLf & " AND"
            sql &= vbCrLf & " (" & NomeContabilità & ".IDValuta = "
            ' CLng turns the id into a number before it is written into the text, and it raises an
            ' error if the value cannot be converted.
            sql &= CLng(Id_Valuta)
            sql &= vbCrLf & ")"
        End If

        If IsNt(Id_Progetto) = False Then
            sql &= vbCrLf & " AND "
            sql &= vbCrLf & " (" & NomeContabilità & ".Idprogettorendiconto = "
            sql &= CLng(Id_Progetto)
            sql &= vbCrLf & ") "
        End If

        If IsNt(Id_sede) = False Then
            sql &= vbCrLf & " AND"
            sql &= vbCrLf & " (" & NomeContabilità & ".IdSedeCompetenza = "
            sql &= CLng(Id_sede)
            sql &= vbCrLf & ")"


        End If

        If IsNt(Id_SedeAmm) = False Then
            sql &= vbCrLf & " AND"
            sql &= vbCrLf & " (" & NomeContabilità & ".IdSedeamm = "
            sql &= CLng(Id_SedeAmm)
            sql &= vbCrLf & ")"
        End If


        ' When Excl is set, a transaction is dropped entirely if any of its rows on the same site
        ' posts to either closing account returned by Id_contoChiusuraE or Id_contoChiusuraP.
        If Excl Then '' solo sotto con il rendiconto gestionale
            sql &= vbCrLf & " and (NOT EXISTS"
            sql &= vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
            sql &= vbCrLf & "  WHERE"
            sql &= vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
            sql &= vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
            sql &= vbCrLf & " and ("
            sql &= vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql &= vbCrLf & " or"
            sql &= vbCrLf & " b.idconto = " & Id_contoChiusuraP() & vbCrLf & " )))"
        End If

        '/////////FINE WHERE///////////////////////////// 
        sql &= vbCrLf & "GROUP BY"

        ' Every column selected without an aggregate must appear here with the same conditions as
        ' in the SELECT; the blank constants need no entry.
        sql &= vbCrLf & " gruppicoge.Category"
        sql &= vbCrLf & ",  gruppicoge.Gruppi "
        ' This must be exactly the same Left expression as in the SELECT, or the query would group
        ' by a different column from the one it selects.
        sql &= vbCrLf & ",  " & "Left(gruppicoge.BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ")"
        sql &= vbCrLf & ",  gruppicoge.Sottogruppi"
        sql &= vbCrLf & ",  Conti.contoreport "
        sql &= vbCrLf & ",  Conti.nomeconto "

        If Not IsNt(Id_Valuta) Or Not IsNt(RaggruppaValuta) Then
            sql &= vbCrLf & ", Valute.Descrizione "
        End If

        If Not IsNt(Id_Progetto) Or Not IsNt(RaggruppaProgetto) Then
            sql &= vbCrLf & ", progetti.TitoloBreve"
        End If

        If Not IsNt(Id_sede) Or Not IsNt(RaggruppaSede) Then
            sql &= vbCrLf & ", C.Città"
        End If

        If Not IsNt(Id_SedeAmm) Or Not IsNt(RaggruppaSedeAmm) Then
            sql &= vbCrLf & " , B.città"
        End If


        sql &= vbCrLf & ",  gruppicoge.idgruppi"

        ' The sort order repeats the grouping columns, so rows come out by category, group, budget
        ' prefix and account, then by the optional dimensions.
        sql &= vbCrLf & " ORDER BY"
        sql &= vbCrLf & " gruppicoge.Category"
        sql &= vbCrLf & ",  gruppicoge.Gruppi "
        sql &= vbCrLf & ",  " & "Left(gruppicoge.BudgetItem," & Mastro_lungo() + Conto_lungo() + 1 & ")"
        sql &= vbCrLf & ",  gruppicoge.Sottogruppi"
        sql &= vbCrLf & ",  Conti.contoreport "
        sql &= vbCrLf & ",  Conti.nomeconto "

        If Not IsNt(Id_Valuta) Or Not IsNt(RaggruppaValuta) Then
            sql &= vbCrLf & ", Valute.Descrizione "
        End If

        If Not IsNt(Id_Progetto) Or Not IsNt(RaggruppaProgetto) Then
            sql &= vbCrLf & ", progetti.TitoloBreve"
        End If

        If Not IsNt(Id_sede) Or Not IsNt(RaggruppaSede) Then
            sql &= vbCrLf & ", C.Città"
        End If

        If Not IsNt(Id_SedeAmm) Or Not IsNt(RaggruppaSedeAmm) Then
            sql &= vbCrLf & " , B.città"
        End If

        sql &= vbCrLf & ",  gruppicoge.idgruppi"

        ' The string is only returned; running the query is left to the caller.
        F_StrSaldiMastriBI = sql
    End Function

End Module
