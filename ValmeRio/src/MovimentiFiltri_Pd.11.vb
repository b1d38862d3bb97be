' Builds two optional SQL SELECT fragments for a movements listing, each giving one summary row
' dated on the period start that sits ahead of the detailed movements. F_RiportiBis sums the
' ledger named by NomeContabilità into a carry-forward row, with the rows picked by F_Filtra and
' F_FiltraDateRip, while F_Apertura sums the opening entries posted on the fiscal-year start date.
' Both read the form's date box and check boxes and reuse F_Filtra for the shared filter text.
' Each returns either an empty string or a SELECT ending in UNION, so the caller must append a
' SELECT with the same columns in the same order.
Partial Class MovimentiFiltri_Pd
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns an empty string whenever a carry-forward row is not wanted, otherwise one aggregated
    ''' SELECT whose sums cover the rows chosen by the filters below.
    ''' </summary>
    Private Function F_RiportiBis() As String
        F_RiportiBis = ""


        ' An empty start date is written back into the form as Id_DataEsercizio, so the next test
        ' always matches and the function returns an empty string.
        If IsNt(DataInizio.Text) Then DataInizio.Text = Id_DataEsercizio
        If CDate(DataInizio.Text) = Id_DataEsercizio Then Exit Function


        ' Any 1 January start ends here with an empty string, in any year. For example, a start of
        ' 15 March with both text boxes below empty goes on to build the row.
        If Day(DataInizio.Text) = 1 And Month(DataInizio.Text) = 1 And
       Year(DataInizio.Text) = Year(C_DataEsercizio) Then
            Exit Function
        End If


        If Day(DataInizio.Text) = 1 And Month(DataInizio.Text) = 1 Then
            Exit Function
        End If

        ' A value in AvereRendiconto or Text1 suppresses the carry-forward row entirely.
        If IsNt(AvereRendiconto.Text) = False Then Exit Function
        If IsNt(Text1.Text) = False Then Exit Function

        Dim Dataregistro As Date
        Dataregistro = DateSerial(Year(DataInizio.Text), 1, 1)


        Dim sqlLocale As String

        sqlLocale = "SELECT "


        sqlLocale = sqlLocale + vbNewLine + " 0 as IDTransazione, "
        ' Both date columns take the period start so the summary row carries the same date as the
        ' first movements shown.
        sqlLocale = sqlLocale + "" & StringaData(DataInizio.Text) & " AS DataTransazione,"

        sqlLocale = sqlLocale + "" & StringaData(DataInizio.Text) & " AS Datareport, "


        sqlLocale = sqlLocale + vbNewLine + " 0 As NumeroTransazione,"
        sqlLocale = sqlLocale + vbNewLine + " '' as Città,"


        sqlLocale = sqlLocale + vbNewLine + " CAST(0 AS BIT) as Spunta , "

        sqlLocale = sqlLocale + vbNewLine + " '' as contoreport, "
        sqlLocale = sqlLocale + vbNewLine + " '' as nomeconto,"
        sqlLocale = sqlLocale + vbNewLine + " '' as Badge,"

        sqlLocale = sqlLocale + vbNewLine + " 'Riporto dal periodo precedente' as Description,"
        sqlLocale = sqlLocale + vbNewLine + " ' ' as Ref_Nr,"
        sqlLocale = sqlLocale + vbNewLine + " '' as Descrizione, "


        sqlLocale = sqlLocale + vbNewLine + " Sum(P.ImportoDepositi) AS ImportoDepositi,"
        sqlLocale = sqlLocale + vbNewLine + " Sum(P.ImportoPrelievi) AS importoprelievi,"


        sqlLocale = sqlLocale + vbNewLine + " Sum(P.EuroDepositi)  AS eurodepositi,"
        sqlLocale = sqlLocale + vbNewLine + " Sum(P.EuroPrelievi)  AS EuroPrelievi,"

        sqlLocale = sqlLocale + vbNewLine + " 0 as Tasso,"

        sqlLocale = sqlLocale + vbNewLine + "  '' as Progetto, "


        ' Both branches emit the same four columns so the column count stays fixed; only the
        ' rendiconto sums change between real totals and zeros.
        If CheckBox2.CheckState = CheckState.Checked Then
            sqlLocale = sqlLocale + vbNewLine + " ' ' as IsoValuta, "
            sqlLocale = sqlLocale + vbNewLine + " Sum(P.DareRendiconto)  AS DareRendiconto, "
            sqlLocale = sqlLocale + vbNewLine + " Sum(P.AvereRendiconto)  AS AvereRendiconto, "
            sqlLocale = sqlLocale + vbNewLine + " 0 as TassoCambio, "
        Else
            sqlLocale = sqlLocale + vbNewLine + " ' ' as IsoValuta, "
            sqlLocale = sqlLocale + vbNewLine + " 0  AS DareRendiconto, "
            sqlLocale = sqlLocale + vbNewLine + " 0  AS AvereRendiconto, "
            sqlLocale = sqlLocale + vbNewLine + " 0 as TassoCambio, "
        End If


        sqlLocale = sqlLocale + vbNewLine + " '' as Comp,"
        sqlLocale = sqlLocale + vbNewLine + " '' as Amm,"

        sqlLocale = sqlLocale + vbNewLine + " CAST( 0  AS BIT) as Definito, "
        sqlLocale = sqlLocale + vbNewLine + " '' as DataFattura,"
        sqlLocale = sqlLocale + vbNewLine + " '' as tipoiva, "
        sqlLocale = sqlLocale + vbNewLine + " 0 as seziva, "

        sqlLocale = sqlLocale + vbNewLine + " '' as NumeroFatturaAcquisto,"
        sqlLocale = sqlLocale + vbNewLine + " '' as NrPr,"
        ' This condition must stay identical to the one guarding GROUP BY P.badge below, since a
        ' plain column beside the sums is valid only when grouped. With it, the query yields one
        ' carry-forward row per badge instead of a single row.
        If CheckBox1.CheckState <> CheckState.Checked And IsNt(C_Badge) = False Then
            sqlLocale = sqlLocale + vbNewLine + " P.badge,  "
        Else

        End If

        sqlLocale = sqlLocale + vbNewLine + " 0 as idprogettorendiconto,"

        sqlLocale = sqlLocale + vbNewLine + " 0 as IdSede, "
        sqlLocale = sqlLocale + vbNewLine + " 0 as IdSedeCompetenza, "
        sqlLocale = sqlLocale + vbNewLine + " 0 as IdSedeAmm, "
        sqlLocale = sqlLocale + vbNewLine + " 0 as IdGruppo, "
        sqlLocale = sqlLocale + vbNewLine + " 0 as IdConto, "
        sqlLocale = sqlLocale + vbNewLine + " 0 as IdValuta, "
        sqlLocale = sqlLocale + vbNewLine + " 0 as IdContatto "
        ' The two extra trailing columns must match what the rest of the UNION selects when
        ' CheckPdC is checked, or the UNION column counts differ.
        If CheckPdC.CheckState = CheckState.Checked Then
            sqlLocale = sqlLocale + vbNewLine + ",'' as BudgetItem "
            sqlLocale = sqlLocale + vbNewLine + ",'' as nomeconto"
        End If


        sqlLocale = sqlLocale + vbNewLine + " FROM "
        sqlLocale = sqlLocale + vbNewLine + " " & NomeContabilità & " AS P "


        ' The conti join supplies C.idmastro and the Gruppicoge join supplies G.idmacro for the
        ' account-range filter further down. When Check15 is unchecked the Gruppicoge join is
        ' added on both paths, so G is always present for that filter.
        If Check15.CheckState = CheckState.Checked Then
            sqlLocale = sqlLocale + vbNewLine + " LEFT JOIN conti AS C ON P.Idconto = C.idconto "
            If CheckCDir.CheckState = CheckState.Checked Or
           CheckInDir.CheckState = CheckState.Checked Or
           CheckOH.CheckState = CheckState.Checked Then
                sqlLocale = sqlLocale + vbNewLine + " LEFT JOIN Gruppicoge AS G ON P.IdGruppo = G.idGruppo "

            End If
        Else
            If CheckCDir.CheckState = CheckState.Checked Or
           CheckInDir.CheckState = CheckState.Checked Or
           CheckOH.CheckState = CheckState.Checked Then
                sqlLocale = sqlLocale + vbNewLine + " LEFT JOIN Gruppicoge AS G ON P.IdGruppo = G.idGruppo "

            Else
                sqlLocale = sqlLocale + vbNewLine + " LEFT JOIN Gruppicoge AS G ON P.IdGruppo = G.idGruppo "
            End If

        End If

        sqlLocale = sqlLocale + vbNewLine + " LEFT JOIN contatti CC ON P.Idcontatto = CC.idcontatto "

        ' The AND clauses appended after this point need the text from these two calls to have
        ' already opened a WHERE clause.
        sqlLocale = sqlLocale + F_Filtra()

        sqlLocale = sqlLocale + F_FiltraDateRip()


        ' Keeps only masters or macros 2, 3 and anything above 4; for example idmastro 1 or 4 is
        ' left out of the sums.
        If Check15.CheckState = CheckState.Checked Then
            sqlLocale = sqlLocale + vbNewLine & " AND (C.idmastro between  2 and 3 OR C.idmastro > 4)"
        Else
            sqlLocale = sqlLocale + vbNewLine & " AND (G.idmacro between  2 and 3 OR G.idmacro > 4)"

        End If

        ' Only when C_Conto is set, whole transactions are dropped from the sums, matched by
        ' NumeroTransazione and idsede, if any of their lines posts to C_ChiusuraP or C_ChiusuraE.
        If IsNt(C_Conto) = False Then
            sqlLocale = sqlLocale + vbNewLine + " AND "
            sqlLocale = sqlLocale + vbNewLine & " (NOT EXISTS"

            sqlLocale = sqlLocale + vbNewLine + " (SELECT idconto FROM  " & NomeContabilità & " AS B "
            sqlLocale = sqlLocale + vbNewLine & "  WHERE"
            sqlLocale = sqlLocale + vbNewLine & " (B.NumeroTransazione = P.NumeroTransazione"
            sqlLocale = sqlLocale + vbNewLine & " and B.idsede = P.idsede)"
            sqlLocale = sqlLocale + vbNewLine & " and ("
            sqlLocale = sqlLocale + vbNewLine & " b.idconto = " & C_ChiusuraP

            sqlLocale = sqlLocale + vbNewLine & " or"
            sqlLocale = sqlLocale + vbNewLine & " b.idconto = " & C_ChiusuraE


            sqlLocale = sqlLocale + ")))  "

        End If


        If CheckBox1.CheckState <> CheckState.Checked And IsNt(C_Badge) = False Then

            sqlLocale = sqlLocale + vbNewLine & " GROUP BY P.badge  "

        End If

        ' The trailing UNION means this text is never complete on its own.
        sqlLocale = sqlLocale + vbNewLine & " UNION "

        Return sqlLocale

    End Function

    ''' <summary>
    ''' Produces the opening row only when the start date equals C_DataEsercizio; an empty or
    ''' different date returns an empty string.
    ''' </summary>
    Private Function F_Apertura() As String
        F_Apertura = ""
        If IsNt(DataInizio.Text) Then Exit Function

        If CDate(DataInizio.Text) <> C_DataEsercizio Then Exit Function

        Dim sqlLocale As String

        sqlLocale = "SELECT "

        ' The columns mirror F_RiportiBis in order and type, so the UNION lines up. Without GROUP
        ' BY, every column is a constant or a sum, which gives exactly one row.
        sqlLocale = sqlLocale + vbNewLine + " 0 as IDTransazione, "
        sqlLocale = sqlLocale + "" & StringaData(DataInizio.Text) & " AS DataTransazione,"

        sqlLocale = sqlLocale + "" & StringaData(DataInizio.Text) & " AS Datareport, "

        sqlLocale = sqlLocale + vbNewLine + " 0 As NumeroTransazione,"
        sqlLocale = sqlLocale + vbNewLine + " '' as Città,"


        sqlLocale = sqlLocale + vbNewLine + " CAST(0 AS BIT) as Spunta , "
        sqlLocale = sqlLocale + vbNewLine + " '' as contoreport, "
        sqlLocale = sqlLocale + vbNewLine + " '' as nomeconto,"
        sqlLocale = sqlLocale + vbNewLine + " '' as Badge,"

        sqlLocale = sqlLocale + vbNewLine + " 'Apertura Periodo Contabile' as Description,"
        sqlLocale = sqlLocale + vbNewLine + " ' ' as Ref_Nr,"
        sqlLocale = sqlLocale + vbNewLine + " '' as Descrizione, "


        sqlLocale = sqlLocale + vbNewLine + " Sum(P.ImportoDepositi) AS ImportoDepositi,"
        sqlLocale = sqlLocale + vbNewLine + " Sum(P.ImportoPrelievi) AS importoprelievi,"


        sqlLocale = sqlLocale + vbNewLine + " Sum(P.EuroDepositi)  AS eurodepositi,"
        sqlLocale = sqlLocale + vbNewLine + " Sum(P.EuroPrelievi)  AS EuroPrelievi,"

        sqlLocale = sqlLocale + vbNewLine + " 0 as Tasso,"

        sqlLocale = sqlLocale + vbNewLine + "  '' as Progetto, "

        If CheckBox2.CheckState = CheckState.Checked Then
            sqlLocale = sqlLocale + vbNewLine + " ' ' as IsoValuta, "
            sqlLocale = sqlLocale + vbNewLine + " Sum(P.DareRendiconto)  AS DareRendiconto, "
            sqlLocale = sqlLocale + vbNewLine + " Sum(P.AvereRendiconto)  AS AvereRendiconto, "
            sqlLocale = sqlLocale + vbNewLine + " 0 as TassoCambio, "
        Else
            sqlLocale = sqlLocale + vbNewLine + " ' ' as IsoValuta, "
            sqlLocale = sqlLocale + vbNewLine + " 0  AS DareRendiconto, "
            sqlLocale = sqlLocale + vbNewLine + " 0  AS AvereRendiconto, "
            sqlLocale = sqlLocale + vbNewLine + " 0 as TassoCambio, "
        End If


        sqlLocale = sqlLocale + vbNewLine + " '' as Competenza,"
        sqlLocale = sqlLocale + vbNewLine + " '' as Amm,"

        sqlLocale = sqlLocale + vbNewLine + " CAST( 0  AS BIT) as Definito, "
        sqlLocale = sqlLocale + vbNewLine + " '' as DataFattura,"
        sqlLocale = sqlLocale + vbNewLine + " '' as tipoiva, "
        sqlLocale = sqlLocale + vbNewLine + " 0 as seziva, "

        sqlLocale = sqlLocale + vbNewLine + " '' as NumeroFatturaAcquisto,"
        sqlLocale = sqlLocale + vbNewLine + " '' as NrPr,"
        sqlLocale = sqlLocale + vbNewLine + " 0 as idprogettorendiconto,"

        sqlLocale = sqlLocale + vbNewLine + " 0 as IdSede, "
        sqlLocale = sqlLocale + vbNewLine + " 0 as IdSedeCompetenza, "
        sqlLocale = sqlLocale + vbNewLine + " 0 as IdSedeAmm, "
        sqlLocale = sqlLocale + vbNewLine + " 0 as IdGruppo, "
        sqlLocale = sqlLocale + vbNewLine + " 0 as IdConto, "
        sqlLocale = sqlLocale + vbNewLine + " 0 as IdValuta, "
        sqlLocale = sqlLocale + vbNewLine + " 0 as IdContatto "
        If CheckPdC.CheckState = CheckState.Checked Then
            sqlLocale = sqlLocale + vbNewLine + ",'' as BudgetItem "
            sqlLocale = sqlLocale + vbNewLine + ",'' as nomeconto"
        End If

        sqlLocale = sqlLocale + vbNewLine + " FROM "
        sqlLocale = sqlLocale + vbNewLine + " " & NomeContabilità & " AS P "

        sqlLocale = sqlLocale + F_Filtra()

        Dim posizione As Integer

        ' Chooses whether the date condition opens a new WHERE or extends an existing one. The
        ' search runs on sqlTemp, and the parenthesis opened on either path is closed after the
        ' date comparison.
        posizione = InStr(1, sqlTemp, "where")
        If posizione <> 0 Then
        Else
            sqlLocale = sqlLocale & vbNewLine & " where ("
            GoTo l1
        End If

        sqlLocale = sqlLocale + vbNewLine & " and ("

l1:
        ' Check2 selects which date column is compared with the fiscal-year start: the transaction
        ' date when checked, the report date otherwise.
        If Check2.CheckState = CheckState.Checked Then
            sqlLocale = sqlLocale & vbNewLine & " P.datatransazione "
        Else
            sqlLocale = sqlLocale + vbNewLine & " P.DataReport "
        End If
        sqlLocale = sqlLocale & vbNewLine & " = " & StringaData(Funzioni_datadefinitiva.F_DataEsercizio)


        sqlLocale = sqlLocale + vbNewLine & " )"


        ' Keeps only lines whose transaction, matched by NumeroTransazione and idsede, contains a
        ' line on the account returned by Id_contoApertura. The sums therefore cover opening
        ' entries only.
        sqlLocale = sqlLocale + vbNewLine & " AND "
        sqlLocale = sqlLocale + vbNewLine & " ( EXISTS"

        sqlLocale = sqlLocale + vbNewLine & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
        sqlLocale = sqlLocale + vbNewLine & "  WHERE"
        sqlLocale = sqlLocale + vbNewLine & " (B.NumeroTransazione = P.NumeroTransazione"
        sqlLocale = sqlLocale + vbNewLine & " and B.idsede = P.idsede)"
        sqlLocale = sqlLocale + vbNewLine & " and ("
        sqlLocale = sqlLocale + vbNewLine & " b.idconto = " & Id_contoApertura()
        sqlLocale = sqlLocale + ")))  "

        ' As in F_RiportiBis, the caller must follow this with another SELECT that has matching
        ' columns.
        sqlLocale = sqlLocale + vbNewLine & " UNION "

        Return sqlLocale

    End Function


End Class
