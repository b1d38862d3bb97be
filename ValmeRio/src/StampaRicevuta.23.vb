' Rebuilds the database view MastriFornitoriAcces on the shared connection cn as a per-contact
' ledger listing for a date range, with optional filters on project, seats and a range of company
' names. When the balance start date is earlier than the period start, the view first gets one
' aggregated carry-forward row per group, then UNIONs the detailed ledger rows of the period. The
' SQL is assembled in the module variable sql and executed once at the end. It relies on the
' module settings NomeContabilità, the Raggruppa flags, S_Unione and Stringa_Unione.
Imports ADODB


Partial Module StampaRicevuta


    Public Sub CaricaFornitoriDonor(ByRef DataBilancio As Date, ByRef DataInizio As Date,
 ByRef DataFine As Date, ByRef C_Progetto As Double, ByRef C_Sede As Integer,
 ByRef MastroInizio As String, ByRef MastroFine As String, ByRef C_SedeAmm As Integer)

        ' An absent view makes the drop fail, and this lets the routine go on; errors from the
        ' final Execute are passed over in the same way.
        On Error Resume Next

        ' The old view is dropped first so that CREATE VIEW can reuse the same name.
        sql = "drop view MastriFornitoriAcces"
        cn.Execute(sql)

        sql = " CREATE VIEW [MastriFornitoriAcces] AS "

        ' This is the day before DataInizio: DateSerial rolls day 0 back, so a period starting on
        ' the 1st of a month gives the last day of the previous month. The carry-forward range
        ' therefore ends where the detail range begins, and the two inclusive BETWEEN ranges never
        ' overlap.
        Dim DataFineBilancio As Date = DateSerial(Year(DataInizio), Month(DataInizio), Day(DataInizio) - 1)

        ' NomeContabilità is a shared module value used as the ledger table name. It is set to the
        ' default here, so later calls see the changed value.
        If IsNt(NomeContabilità) Then
            NomeContabilità = "Partitadoppia"
        End If

        '***************INIZIO UNION SE CI SONO TRANSAZIONI PRECEDENTI ************************************************
        If DataBilancio < DataInizio Then

            ' The carry-forward row is dated DataInizio and described as a carry-over, so it shows
            ' as the opening balance of the period.
            sql = sql & vbCrLf & " SELECT "
            sql = sql & vbCrLf & " contatti.IdTipoAnagrafica,"
            sql = sql & vbCrLf & " contatti.NomeSocietà,"
            sql = sql & StringaData(DataInizio) & " As DataInizio,"
            sql = sql & StringaData(DataFine) & " As Datafine,"
            sql = sql & vbCrLf & " " & NomeContabilità & ".IdProgetto, "
            sql = sql & vbCrLf & " " & NomeContabilità & ".IDContatto, "
            If RaggruppaValuta Then
                sql = sql & vbCrLf & " " & NomeContabilità & ".IdValuta,"
            Else
                sql = sql & vbCrLf & " 1001 as IdValuta,"
            End If
            ' A seat filter forces grouping by seat even when RaggruppaSede is off, since every
            ' summed row then shares that seat anyway.
            If RaggruppaSede Or Not IsNt(C_Sede) Then
                sql = sql & vbCrLf & " " & NomeContabilità & ".idsedecompetenza,"
            Else
                sql = sql & vbCrLf & " 0 as idsedecompetenza,"
            End If
            If RaggruppaSedeAmm Or Not IsNt(C_SedeAmm) Then
                sql = sql & vbCrLf & " " & NomeContabilità & ".idsedeamm,"
            Else
                sql = sql & vbCrLf & " 0 as idsedeamm,"
            End If
            If RaggruppaProgetto Or Not IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " " & NomeContabilità & ".idprogettorendiconto,"
            Else
                sql = sql & vbCrLf & " 0 as idprogettorendiconto,"
            End If
            sql = sql & StringaData(DataInizio) & " AS DataTransazione,"
            sql = sql & StringaData(DataInizio) & " As DataFattura, "
            sql = sql & vbCrLf & " '' as NumeroFatturaAcquisto, "
            sql = sql & vbCrLf & " 'Riporto dal periodo precedente' as Description,"
            sql = sql & vbCrLf & " ' ' as Ref_Nr,"
            ' The sums are cast to decimal(18,2). The Rendiconto sums take the same aliases as the
            ' detail part, because UNION matches columns by position.
            sql = sql & vbCrLf & " cast(Sum(" & NomeContabilità & ".ImportoDepositi)  AS decimal(18, 2)) AS ImportoDepositi,"
            sql = sql & vbCrLf & " cast(Sum(" & NomeContabilità & ".ImportoPrelievi)  AS decimal(18, 2)) AS importoprelievi,"
            sql = sql & vbCrLf & " cast(Sum(" & NomeContabilità & ".DareRendiconto)  AS decimal(18, 2)) AS eurodepositi,"
            sql = sql & vbCrLf & " cast(Sum(" & NomeContabilità & ".AvereRendiconto)  AS decimal(18, 2)) AS EuroPrelievi,"

            ' Aggregated rows have no single transaction, so these columns are zero.
            sql = sql & vbCrLf & " 0 as NumeroTransazione,"
            sql = sql & vbCrLf & " 0 as idsede,"
            sql = sql & vbCrLf & " 0 as IdTransazione"


            ' The inner join drops ledger rows whose idcontatto has no contact.
            sql = sql & vbCrLf & " From " & NomeContabilità & " inner join contatti on contatti.idcontatto = " & NomeContabilità & ".idcontatto"


            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " ( "
            sql = sql & vbCrLf & " " & NomeContabilità & ".DataReport between " & StringaData(DataBilancio)

            sql = sql & vbCrLf & " And "
            sql = sql & StringaData(DataFineBilancio)
            sql = sql & vbCrLf & " ) "

            If Not IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " And "
                sql = sql & vbCrLf & " " & NomeContabilità & ".idprogettorendiconto= " & C_Progetto
            End If

            If Not IsNt(C_SedeAmm) Then
                sql = sql & vbCrLf & " And "
                sql = sql & vbCrLf & " " & NomeContabilità & ".idsedeAmm=" & C_SedeAmm
            End If

            If Not IsNt(C_Sede) Then
                sql = sql & vbCrLf & " And "
                sql = sql & vbCrLf & " (" & NomeContabilità & ".idsedecompetenza=" & C_Sede
                sql = sql & vbCrLf & ") "
            End If

            ' The name range applies only when both bounds pass IsNt. Single quotes are doubled,
            ' so A'B becomes A''B inside the literal.
            If Not IsNt(MastroInizio) And Not IsNt(MastroFine) Then
                sql = sql & vbCrLf & " And "
                sql = sql & vbCrLf & " contatti.NomeSocietà between '"
                sql = sql & Replace(MastroInizio, "'", "''") & "' And '"
                sql = sql & Replace(MastroFine, "'", "''") & "' "
            End If
            sql = sql & vbCrLf & " GROUP BY "
            sql = sql & vbCrLf & " contatti.IdTipoAnagrafica,"
            sql = sql & vbCrLf & " contatti.NomeSocietà,"
            ' Conditional GROUP BY columns each end with a comma, so IDContatto must stay last,
            ' where it closes the list.
            sql = sql & vbCrLf & " " & NomeContabilità & ".idprogetto, "

            If RaggruppaValuta Then
                sql = sql & vbCrLf & " " & NomeContabilità & ".IdValuta,"
            End If

            If RaggruppaSede Or Not IsNt(C_Sede) Then
                sql = sql & vbCrLf & " " & NomeContabilità & ".idsedecompetenza,"
            End If
            If RaggruppaSedeAmm Or Not IsNt(C_SedeAmm) Then
                sql = sql & vbCrLf & " " & NomeContabilità & ".idsedeamm,"
            End If
            If RaggruppaProgetto Or Not IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " " & NomeContabilità & ".idprogettorendiconto,"
            End If
            sql = sql & vbCrLf & " " & NomeContabilità & ".IDContatto"
            ' UNION, not UNION ALL, so rows identical in every column appear once in the view.
            sql = sql & vbCrLf & " UNION "
        End If

        ' The detail part must list the same 22 columns in the same order as the carry-forward
        ' part. The view takes its column names from the first SELECT that appears.
        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & " contatti.IdTipoAnagrafica,"
        sql = sql & vbCrLf & " contatti.NomeSocietà,"
        sql = sql & StringaData(DataInizio) & " As DataInizio,"
        sql = sql & StringaData(DataFine) & " As DataFine,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".IdProgetto, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".IDContatto, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".IdValuta,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".idsedecompetenza,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".idsedeamm,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".idprogettorendiconto,"
        sql = sql & vbCrLf & " DataReport as DataTransazione,"
        sql = sql & vbCrLf & " DataFattura, "
        sql = sql & vbCrLf & " NumeroFatturaAcquisto, "
        sql = sql & vbCrLf & " Description,"
        sql = sql & vbCrLf & " Ref_Nr,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".ImportoDepositi,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".ImportoPrelievi,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".DareRendiconto As Eurodepositi,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".AvereRendiconto as EuroPrelievi,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".NumeroTransazione, "

        sql = sql & vbCrLf & " " & NomeContabilità & ".Idsede,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".IdTransazione"

        sql = sql & vbCrLf & " From " & NomeContabilità & " inner join contatti on contatti.idcontatto = " & NomeContabilità & ".idcontatto"


        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " ( "
        sql = sql & vbCrLf & " " & NomeContabilità & ".DataReport between " & StringaData(DataInizio)
        sql = sql & vbCrLf & " And "
        sql = sql & StringaData(DataFine)
        sql = sql & vbCrLf & " ) "

        If Not IsNt(C_Progetto) Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " ("
            ' The column is unqualified here. When S_Unione is set, Stringa_Unione is appended
            ' inside the same parentheses, extending this project condition for the detail rows
            ' only; the carry-forward filter does not use it.
            sql = sql & vbCrLf & " idprogettorendiconto = " & C_Progetto
            If S_Unione Then
                sql = sql & Stringa_Unione
            End If
            sql = sql & vbCrLf & " )"
        End If

        If Not IsNt(C_SedeAmm) Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " " & NomeContabilità & ".idsedeAmm=" & C_SedeAmm
        End If

        If Not IsNt(C_Sede) Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " (" & NomeContabilità & ".idsedecompetenza=" & C_Sede
            sql = sql & vbCrLf & ") "
        End If
        ' These filters repeat the carry-forward ones, so both parts cover the same contacts,
        ' seats and project.
        If Not IsNt(MastroInizio) And Not IsNt(MastroFine) Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " contatti.NomeSocietà between '"
            sql = sql & Replace(MastroInizio, "'", "''") & "' And '"
            sql = sql & Replace(MastroFine, "'", "''") & "' "
        End If

        'esegue e crea la view Mastri Terzi

        cn.Execute(sql)

    End Sub

End Module
