' Looks up exchange rates for a currency and month, and rebuilds two SQL views of currency ledger
' movements over a period. The two rate functions try the rate for the exact month first. If that
' fails they fall back to the average for the whole year, and to 1 when neither exists. The two
' view builders follow the same order: check whether the view exists with TrovaVIEW, drop it,
' create it again from a query assembled in the module-level sql string, then call RefreshLinks
' only if the view was absent at the start. All four rely on the shared sql string and connection
' cn, and CaricaMastriValuta also relies on Id_Stato.
Partial Module GestioneBilanci
    ''' <summary>
    ''' Returns the Tasso from Cambistati, matched through valuteloco on the currency description,
    ''' whose inizio falls in month Mese of year Anno. If there is no such row or its Tasso is null,
    ''' it returns AVG(Tasso) over every row of that currency in year Anno.
    ''' </summary>
    Function CambioValutaStato(ByRef Mese As Integer, ByRef Anno As Integer, ByRef Valuta As String) As Decimal
        Dim rs1 As New ADODB.Recordset
        ' Stays 1 unless a monthly rate or a non-null yearly average is found, so an amount
        ' multiplied by the result is left unchanged.
        CambioValutaStato = 1
        sql = "SELECT   "
        sql = sql & vbCrLf & " *"
        sql = sql & vbCrLf & " FROM Cambistati inner join valuteloco on valuteloco.id = cambistati.idValuta where"
        ' Doubling single quotes keeps a description containing an apostrophe inside its SQL
        ' literal; Mese and Anno are integers appended as digits.
        sql = sql & vbCrLf & " (descrizione  = '" & Replace(Valuta, "'", "''") & "'"
        sql = sql & vbCrLf & ") and (month(inizio) = "
        sql = sql & Mese
        sql = sql & vbCrLf & ") and (year(inizio) = "
        sql = sql & Anno & ")"
        rs1.Open(Sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
        ' OrElse means Fields("Tasso") is read only when a row exists, because ADO raises an error
        ' when a field is read at EOF.
        If rs1.EOF OrElse IsNothing.IsNt(rs1.Fields("Tasso").Value) Then
            ' The same Recordset is reused for the fallback query, so it must be closed before
            ' Open is called again.
            rs1.Close()
            sql = "Select "
            ' With no matching rows AVG still returns one row whose Media is null, so the default
            ' of 1 survives; rows with a null Tasso are left out of the average.
            sql = sql & vbCrLf & " AVG(Tasso) AS Media"
            sql = sql & vbCrLf & " FROM Cambistati where"
            sql = sql & vbCrLf & " idValuta IN (SELECT id FROM valuteloco WHERE descrizione = '" & Replace(Valuta, "'", "''") & "')"
            sql = sql & vbCrLf & " and year(Inizio) =  " & Anno
            rs1.Open(Sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
            If Not rs1.EOF And Not rs1.BOF Then
                rs1.MoveFirst()
                If Not IsNothing.IsNt(rs1.Fields("media").Value) Then
                    CambioValutaStato = rs1.Fields("media").Value
                End If
            End If
        Else
            ' If more than one row matches the month, the first one returned is used, and the
            ' query sets no order.
            rs1.MoveFirst()
            CambioValutaStato = rs1.Fields("Tasso").Value
        End If
        ' Closes the recordset left open by either branch.
        rs1.Close()
    End Function
    ''' <summary>
    ''' Same two-step lookup as CambioValutaStato, but keyed on IsoValuta and reading the table that
    ''' F_UsaUic selects: CambiUIC when it returns True, CambiInfoEuro otherwise.
    ''' </summary>
    Function CambioValuta(ByRef Mese As Integer, ByRef Anno As Integer, ByRef Valuta As String) As Decimal
        Dim rs1 As New ADODB.Recordset
        CambioValuta = 1
        sql = "SELECT   "
        sql = sql & vbCrLf & " *"
        sql = sql & vbCrLf & " FROM "
        If F_UsaUic() = True Then
            sql = sql & vbCrLf & " CambiUIC  "
        Else
            sql = sql & vbCrLf & " CambiInfoEuro  "
        End If
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " (IsoValuta  = '" & Replace(Valuta, "'", "''") & "'"
        sql = sql & vbCrLf & ") and (month(inizio) = "
        sql = sql & Mese
        sql = sql & vbCrLf & ") and (year(inizio) = "
        sql = sql & Anno & ")"
        rs1.Open(Sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
        If rs1.EOF OrElse IsNothing.IsNt(rs1.Fields("Tasso").Value) Then
            rs1.Close()
            sql = "Select "
            sql = sql & vbCrLf & " AVG(Tasso) AS Media"
            sql = sql & vbCrLf & " FROM "
            ' Repeats the test from the first query so the yearly average comes from the same
            ' table as the monthly lookup.
            If F_UsaUic() = True Then
                sql = sql & vbCrLf & " CambiUIC  "
            Else
                sql = sql & vbCrLf & " CambiInfoEuro  "
            End If
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " IsoValuta  = '" & Replace(Valuta, "'", "''") & "'"
            sql = sql & vbCrLf & " and year(Inizio) =  " & Anno
            rs1.Open(Sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
            If Not rs1.EOF And Not rs1.BOF Then
                rs1.MoveFirst()
                If Not IsNothing.IsNt(rs1.Fields("media").Value) Then
                    CambioValuta = rs1.Fields("media").Value
                End If
            End If
        Else
            rs1.MoveFirst()
            CambioValuta = rs1.Fields("Tasso").Value
        End If
        rs1.Close()
    End Function
    ''' <summary>
    ''' Rebuilds view MastriFornitoriAccesValuta with one row per currency movement joined to its
    ''' contact between DataInizio and DataFine. When DataBilancio is earlier than DataInizio, the
    ''' view also gets one carry-forward row per grouping key that sums movements from DataBilancio
    ''' up to the day before DataInizio.
    ''' </summary>
    Sub CaricaFornitoriValuta(ByRef DataBilancio As Date, ByRef DataInizio As Date, ByRef DataFine As Date, _
   ByRef C_Progetto As Integer, ByRef C_Sede As Integer, ByRef MastroInizio As String, ByRef MastroFine As String)
        ' Any error, including the drop of a view that does not exist, moves on to the next
        ' statement for the rest of the sub.
        On Error Resume Next
        Dim DataPrimaInizio As Date
        Dim trovato As Boolean
        trovato = False
        ' Recorded before the drop, so trovato tells whether the view existed when this call
        ' started; it is read again only at the end.
        trovato = TrovaVIEW("MastriFornitoriAccesValuta")
        sql = "drop view MastriFornitoriAccesValuta"
        EseguiSqlComm(sql)
        sql = " CREATE VIEW [MastriFornitoriAccesValuta] AS "
        ' Day minus one is normalised by DateSerial, so a DataInizio on the 1st of a month gives
        ' the last day of the previous month.
        DataPrimaInizio = DateSerial(Year(DataInizio), Month(DataInizio), Day(DataInizio) - 1)

        ' The carry-forward part exists only when the opening date precedes the period; otherwise
        ' the view holds the period rows alone.
        If DataBilancio < DataInizio Then
            sql = sql & vbCrLf & "SELECT "
            sql = sql & vbCrLf & "contatti.IdTipoAnagrafica,"
            sql = sql & vbCrLf & "contatti.NomeSocietà,"
            ' This SELECT must match the detail SELECT column for column, because UNION ALL pairs
            ' columns by position. Here DataTransazione is fixed to DataInizio, Description is a
            ' fixed text, Ref_Nr is a blank, and numerotransazione and idsede are both 0.
            sql = sql & vbCrLf & StringaData(DataInizio) & " As DataInizio,"
            sql = sql & vbCrLf & StringaData(DataFine) & " As Datafine,"
            sql = sql & vbCrLf & "partitadoppiaValuta.IdProgetto, "
            sql = sql & vbCrLf & "partitadoppiaValuta.IDContatto, "
            sql = sql & vbCrLf & "partitadoppiaValuta.IdValuta,"
            sql = sql & vbCrLf & "partitadoppiaValuta.idsedecompetenza,"
            sql = sql & vbCrLf & "partitadoppiaValuta.idprogettorendiconto,"
            sql = sql & vbCrLf & StringaData(DataInizio) & " AS DataTransazione,"
            sql = sql & vbCrLf & "'Riporto dal periodo precedente' as Description,"
            sql = sql & vbCrLf & "' ' as Ref_Nr,"
            sql = sql & vbCrLf & "Sum(partitadoppiaValuta.ImportoDepositi) AS ImportoDepositi,"
            sql = sql & vbCrLf & "Sum(partitadoppiaValuta.ImportoPrelievi) AS importoprelievi,"
            sql = sql & vbCrLf & "Sum(partitadoppiaValuta.EuroDepositi) AS eurodepositi,"
            sql = sql & vbCrLf & "Sum(partitadoppiaValuta.EuroPrelievi) AS EuroPrelievi,"
            sql = sql & vbCrLf & "0 as numerotransazione,"
            sql = sql & vbCrLf & "0 as idsede"
            sql = sql & vbCrLf & "From partitadoppiaValuta inner join contatti on contatti.idcontatto = partitadoppiaValuta.idcontatto"
            sql = sql & vbCrLf & "where "
            sql = sql & vbCrLf & "( "
            ' BETWEEN includes both ends, so ending at the day before DataInizio keeps the
            ' carry-forward range apart from the period range that starts at DataInizio.
            sql = sql & vbCrLf & "partitadoppiaValuta.DataTransazione between "
            sql = sql & StringaData(DataBilancio)
            sql = sql & vbCrLf & "And "
            sql = sql & StringaData(DataPrimaInizio)
            sql = sql & vbCrLf & ") "
            ' The project and site filters are added only when IsNt is false for the integer
            ' passed in.
            If IsNothing.IsNt(C_Progetto) = False Then
                sql = sql & vbCrLf & "And "
                sql = sql & vbCrLf & "partitadoppiaValuta.idprogettorendiconto= " & C_Progetto
            End If
            If IsNothing.IsNt(C_Sede) = False Then
                sql = sql & vbCrLf & "And "
                sql = sql & vbCrLf & "partitadoppiaValuta.idsedecompetenza=" & C_Sede
            End If
            ' The name range on NomeSocietà is applied only when both bounds pass the IsNt test; a
            ' single bound alone adds no filter.
            If IsNothing.IsNt(MastroInizio) = False And IsNothing.IsNt(MastroFine) = False Then
                sql = sql & vbCrLf & "And "
                sql = sql & vbCrLf & "contatti.NomeSocietà between '"
                sql = sql & Replace(MastroInizio, "'", "''") & "' And '"
                sql = sql & Replace(MastroFine, "'", "''") & "' "
            End If

            ' Every non-aggregated column of the carry-forward SELECT is listed here; the constant
            ' columns need no grouping.
            sql = sql & vbCrLf & "GROUP BY "
            sql = sql & vbCrLf & "contatti.IdTipoAnagrafica,"
            sql = sql & vbCrLf & "contatti.NomeSocietà,"
            sql = sql & vbCrLf & "partitadoppiaValuta.idprogetto, "
            sql = sql & vbCrLf & "partitadoppiaValuta.IDContatto,"
            sql = sql & vbCrLf & "partitadoppiaValuta.idsedecompetenza,"
            sql = sql & vbCrLf & "partitadoppiaValuta.IdValuta,"
            sql = sql & vbCrLf & "partitadoppiaValuta.idprogettorendiconto"

            ' UNION ALL keeps every row, so a carry-forward row is never merged with a period row
            ' that has the same values.
            sql = sql & vbCrLf & "UNION ALL "
        End If

        ' Period part: one row per movement, without aggregation. The unqualified DataTransazione,
        ' Description and Ref_Nr resolve against the joined tables.
        sql = sql & vbCrLf & "SELECT "
        sql = sql & vbCrLf & "contatti.IdTipoAnagrafica,"
        sql = sql & vbCrLf & "contatti.NomeSocietà,"
        sql = sql & vbCrLf & StringaData(DataInizio) & " As DataInizio,"
        sql = sql & vbCrLf & StringaData(DataFine) & " As DataFine,"
        sql = sql & vbCrLf & "partitadoppiaValuta.IdProgetto, "
        sql = sql & vbCrLf & "partitadoppiaValuta.IDContatto, "
        sql = sql & vbCrLf & "partitadoppiaValuta.IdValuta,"
        sql = sql & vbCrLf & "partitadoppiaValuta.idsedecompetenza,"
        sql = sql & vbCrLf & "partitadoppiaValuta.idprogettorendiconto,"
        sql = sql & vbCrLf & "DataTransazione,"
        sql = sql & vbCrLf & "Description,"
        sql = sql & vbCrLf & "Ref_Nr,"

        sql = sql & vbCrLf & "partitadoppiaValuta.ImportoDepositi,"
        sql = sql & vbCrLf & "partitadoppiaValuta.ImportoPrelievi,"
        sql = sql & vbCrLf & "partitadoppiaValuta.EuroDepositi,"
        sql = sql & vbCrLf & "partitadoppiaValuta.EuroPrelievi,"
        sql = sql & vbCrLf & "partitadoppiaValuta.numerotransazione, "
        sql = sql & vbCrLf & "partitadoppiaValuta.Idsede"

        sql = sql & vbCrLf & "From partitadoppiaValuta inner join contatti on contatti.idcontatto = partitadoppiaValuta.idcontatto"
        sql = sql & vbCrLf & "where "
        sql = sql & vbCrLf & "( "
        sql = sql & vbCrLf & "partitadoppiaValuta.DataTransazione between "
        sql = sql & StringaData(DataInizio)
        sql = sql & vbCrLf & "And "
        sql = sql & StringaData(DataFine)
        sql = sql & vbCrLf & ") "
        ' Project, site and name filters repeat those of the carry-forward part, so both parts
        ' cover the same set of contacts.
        If IsNothing.IsNt(C_Progetto) = False Then
            sql = sql & vbCrLf & "And "
            sql = sql & vbCrLf & "partitadoppiaValuta.idprogettorendiconto= " & C_Progetto
        End If
        If IsNothing.IsNt(C_Sede) = False Then
            sql = sql & vbCrLf & "And "
            sql = sql & vbCrLf & "partitadoppiaValuta.idsedecompetenza=" & C_Sede
        End If

        If IsNothing.IsNt(MastroInizio) = False And IsNothing.IsNt(MastroFine) = False Then
            sql = sql & vbCrLf & "And "
            sql = sql & vbCrLf & "contatti.NomeSocietà between '"
            sql = sql & Replace(MastroInizio, "'", "''") & "' And '"
            sql = sql & Replace(MastroFine, "'", "''") & "' "
        End If
        ' Runs the CREATE VIEW; under Resume Next a failure here leaves no view and gives no
        ' signal to the caller.
        EseguiSqlComm(sql)
        ' RefreshLinks runs only when TrovaVIEW found no view before the drop.
        If trovato = False Then
            CollegaTabelleLinked.RefreshLinks()
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds view MastriAccesValute in the same two-part way, grouped by account group from
    ''' gruppicoge instead of by contact. Rows are kept only where both the movement's site and the
    ''' balance classification belong to state Id_Stato. C_Progetto and C_Sede are accepted but
    ''' never read, and the optional range filters on budgetitem.
    ''' </summary>
    Sub CaricaMastriValuta(ByRef DataBilancio As Date, ByRef DataInizio As Date, ByRef DataFine As Date, _
    ByRef C_Progetto As Integer, ByRef C_Sede As Integer, ByRef MastroInizio As String, ByRef MastroFine As String)
        On Error Resume Next
        Dim DataPrimaInizio As Date
        Dim trovato As Boolean
        trovato = False
        ' As in the supplier view, trovato keeps the state from before the drop for the decision
        ' at the end.
        trovato = TrovaVIEW("MastriAccesValute")
        sql = "drop view MastriAccesValute"
        EseguiSqlComm(sql)
        sql = " CREATE VIEW [MastriAccesValute] AS "
        DataPrimaInizio = DateSerial(Year(DataInizio), Month(DataInizio), Day(DataInizio) - 1)
        ' From here on, errors jump to gestioneerrore, which resumes at the next statement, so the
        ' net behaviour matches Resume Next.
        On Error GoTo gestioneerrore
        If DataBilancio < DataInizio Then
            sql = sql & vbCrLf & "SELECT "
            sql = sql & vbCrLf & "gruppicoge.idgruppo,"
            sql = sql & vbCrLf & "gruppicoge.budgetitem,"
            sql = sql & vbCrLf & "gruppicoge.Dettagli,"
            sql = sql & vbCrLf & "gruppicoge.IDMacro,"
            ' Both SELECTs of this view produce the same 19 columns in the same order; unlike the
            ' supplier view there is no idsede column.
            sql = sql & vbCrLf & StringaData(DataInizio) & " As DataInizio,"
            sql = sql & vbCrLf & StringaData(DataFine) & " As Datafine,"

            sql = sql & vbCrLf & "partitadoppiaValuta.IdProgetto, "
            sql = sql & vbCrLf & "partitadoppiaValuta.IDContatto, "
            sql = sql & vbCrLf & "partitadoppiaValuta.IdValuta,"
            sql = sql & vbCrLf & "partitadoppiaValuta.idsedecompetenza,"
            sql = sql & vbCrLf & "partitadoppiaValuta.idprogettorendiconto,"
            sql = sql & vbCrLf & StringaData(DataInizio) & " AS DataTransazione,"
            sql = sql & vbCrLf & "'Riporto dal periodo precedente' as Description,"
            sql = sql & vbCrLf & "' ' as Ref_Nr,"
            sql = sql & vbCrLf & "Sum(partitadoppiaValuta.ImportoDepositi) AS ImportoDepositi,"
            sql = sql & vbCrLf & "Sum(partitadoppiaValuta.ImportoPrelievi) AS importoprelievi,"
            sql = sql & vbCrLf & "Sum(partitadoppiaValuta.EuroDepositi) AS eurodepositi,"
            sql = sql & vbCrLf & "Sum(partitadoppiaValuta.EuroPrelievi) AS EuroPrelievi,"
            sql = sql & vbCrLf & "0 as numerotransazione"
            sql = sql & vbCrLf & "FROM "
            ' Join chain: classification state, then its linked accounts through IdCollega, then
            ' gruppicoge, then the currency movements, then elencosedi to reach the site's state.
            sql = sql & vbCrLf & "ClassificazioneBilancio_Stati "
            sql = sql & vbCrLf & "INNER JOIN ClassificazioneBilancio_StatiConti"
            sql = sql & vbCrLf & "ON  ClassificazioneBilancio_Stati.idautonumber"
            sql = sql & vbCrLf & "=ClassificazioneBilancio_StatiConti.IdCollega"
            sql = sql & vbCrLf & "inner JOIN"
            sql = sql & vbCrLf & "gruppicoge "
            sql = sql & vbCrLf & "ON GruppiCoge.Idgruppo = "
            sql = sql & vbCrLf & "ClassificazioneBilancio_StatiConti.Idgruppo "
            sql = sql & vbCrLf & "inner JOIN"
            sql = sql & vbCrLf & "partitadoppiaValuta "
            sql = sql & vbCrLf & "ON gruppicoge.IDGruppo = "
            sql = sql & vbCrLf & "partitadoppiaValuta.IDGruppo"
            sql = sql & vbCrLf & "inner  JOIN"
            sql = sql & vbCrLf & "elencosedi ON partitadoppiaValuta.IdSedecompetenza = elencosedi.IdSede "
            ' Id_Stato is a module-level value applied twice, once to the site through elencosedi
            ' and once to the classification, and both must match.
            sql = sql & vbCrLf & "where elencosedi.idstato = " & Id_Stato
            sql = sql & vbCrLf & "and "
            sql = sql & vbCrLf & "( "
            sql = sql & vbCrLf & "partitadoppiaValuta.DataTransazione between "
            sql = sql & StringaData(DataBilancio)
            sql = sql & vbCrLf & "And "
            ' Ends on the day before DataInizio, so the inclusive BETWEEN does not overlap the
            ' period part.
            sql = sql & StringaData(DataPrimaInizio)
            sql = sql & vbCrLf & ") "
            sql = sql & vbCrLf & "And"
            sql = sql & vbCrLf & "ClassificazioneBilancio_Stati.idstato = "
            sql = sql & Id_Stato
            If IsNothing.IsNt(MastroInizio) = False And IsNothing.IsNt(MastroFine) = False Then
                sql = sql & vbCrLf & "And "
                sql = sql & vbCrLf & "gruppicoge.budgetitem between '"
                sql = sql & Replace(MastroInizio, "'", "''") & "' And '"
                sql = sql & Replace(MastroFine, "'", "''") & "' "
            End If

            ' Dettagli and IDMacro are grouped too, so each account group still yields a single
            ' carry-forward row per project, contact, site, currency and reporting project.
            sql = sql & vbCrLf & "GROUP BY "
            sql = sql & vbCrLf & "gruppicoge.idgruppo,"
            sql = sql & vbCrLf & "gruppicoge.budgetitem,"
            sql = sql & vbCrLf & "gruppicoge.Dettagli,"
            sql = sql & vbCrLf & "gruppicoge.IDMacro,"
            sql = sql & vbCrLf & "partitadoppiaValuta.idprogetto, "
            sql = sql & vbCrLf & "partitadoppiaValuta.IDContatto,"
            sql = sql & vbCrLf & "partitadoppiaValuta.idsedecompetenza,"
            sql = sql & vbCrLf & "partitadoppiaValuta.IdValuta,"
            sql = sql & vbCrLf & "partitadoppiaValuta.idprogettorendiconto"
            sql = sql & vbCrLf & "UNION ALL "
        End If

        sql = sql & vbCrLf & "SELECT "
        sql = sql & vbCrLf & "gruppicoge.idgruppo,"
        sql = sql & vbCrLf & "gruppicoge.budgetitem,"
        sql = sql & vbCrLf & "gruppicoge.Dettagli,"
        sql = sql & vbCrLf & "gruppicoge.IDMacro,"
        sql = sql & vbCrLf & StringaData(DataInizio) & " As DataInizio,"
        sql = sql & vbCrLf & StringaData(DataFine) & " As DataFine,"

        sql = sql & vbCrLf & "partitadoppiaValuta.IdProgetto, "
        sql = sql & vbCrLf & "partitadoppiaValuta.IDContatto, "
        sql = sql & vbCrLf & "partitadoppiaValuta.IdValuta,"
        sql = sql & vbCrLf & "partitadoppiaValuta.idsedecompetenza,"
        sql = sql & vbCrLf & "partitadoppiaValuta.idprogettorendiconto,"
        sql = sql & vbCrLf & "DataTransazione,"
        sql = sql & vbCrLf & "Description,"
        sql = sql & vbCrLf & "Ref_Nr,"
        ' The aliases only restate names; the view's column names come from the first SELECT of
        ' the union when the carry-forward part is present.
        sql = sql & vbCrLf & "partitadoppiaValuta.ImportoDepositi AS ImportoDepositi,"
        sql = sql & vbCrLf & "partitadoppiaValuta.ImportoPrelievi AS importoprelievi,"
        sql = sql & vbCrLf & "partitadoppiaValuta.EuroDepositi AS eurodepositi,"
        sql = sql & vbCrLf & "partitadoppiaValuta.EuroPrelievi AS EuroPrelievi,"
        sql = sql & vbCrLf & "partitadoppiaValuta.numerotransazione "
        sql = sql & vbCrLf & "FROM "
        sql = sql & vbCrLf & "ClassificazioneBilancio_Stati "
        sql = sql & vbCrLf & "INNER JOIN ClassificazioneBilancio_StatiConti"
        sql = sql & vbCrLf & "ON  ClassificazioneBilancio_Stati.idautonumber"
        sql = sql & vbCrLf & "=ClassificazioneBilancio_StatiConti.IdCollega"
        sql = sql & vbCrLf & "inner JOIN"
        sql = sql & vbCrLf & "gruppicoge "
        sql = sql & vbCrLf & "ON GruppiCoge.Idgruppo = "
        sql = sql & vbCrLf & "ClassificazioneBilancio_StatiConti.Idgruppo "
        sql = sql & vbCrLf & "inner JOIN"
        sql = sql & vbCrLf & "partitadoppiaValuta "
        sql = sql & vbCrLf & "ON gruppicoge.IDGruppo = "
        sql = sql & vbCrLf & "partitadoppiaValuta.IDGruppo"
        sql = sql & vbCrLf & "inner  JOIN"
        sql = sql & vbCrLf & "elencosedi ON partitadoppiaValuta.IdSedecompetenza = elencosedi.IdSede "
        ' Same state and classification conditions as the carry-forward part, applied to the
        ' period range.
        sql = sql & vbCrLf & "where elencosedi.idstato = " & Id_Stato
        sql = sql & vbCrLf & "and "
        sql = sql & vbCrLf & "( "
        sql = sql & vbCrLf & "partitadoppiaValuta.DataTransazione between "
        sql = sql & StringaData(DataInizio)
        sql = sql & vbCrLf & "And "
        sql = sql & StringaData(DataFine)
        sql = sql & vbCrLf & ") "
        sql = sql & vbCrLf & "And"
        sql = sql & vbCrLf & "ClassificazioneBilancio_Stati.idstato = "
        sql = sql & Id_Stato
        If IsNothing.IsNt(MastroInizio) = False And IsNothing.IsNt(MastroFine) = False Then
            sql = sql & vbCrLf & "And "
            sql = sql & vbCrLf & "gruppicoge.budgetitem between '"
            sql = sql & Replace(MastroInizio, "'", "''") & "' And '"
            sql = sql & Replace(MastroFine, "'", "''") & "' "
        End If
        ' Creates the view from the assembled statement.
        EseguiSqlComm(sql)
        ' Links are refreshed only when the view was not found at the start of the call.
        If trovato = False Then
            CollegaTabelleLinked.RefreshLinks()
        End If
        Exit Sub
' Every error after the handler is set resumes at the statement after the one that failed, so the
' sub always runs through to its end.
gestioneerrore:
        Resume Next
    End Sub

End Module
