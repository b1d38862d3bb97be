' Looks up currency ids and descriptions through the shared connection cn, starting from a fixed
' settings row, a transaction, a state, an office (sede) or a project. Each lookup falls back to a
' default when its input is empty or no row matches: 1001 or 0 for ids, "Euro" for descriptions.
' F_UsaUic and F_UsaBadge read flag rows in TabellaUilityConti and create them on first use.
' Carica_DateIE and Aggiorna_DateIE write one rate row per calendar month into cambi for each
' local currency of a project; Carica_DateIE reads rates from CambiUIC or CambiInfoEuro, as chosen
' by F_UsaUic, matching them by the description from StringaValuta. The shared variables TblInput,
' sql and the rrcd recordsets are reused across these calls.
Imports ADODB
Module ValutaIdeale
    ''' <summary>
    ''' Scratch query text. Every function that reads it assigns it first, so no value carries over
    ''' between calls.
    ''' </summary>
    Private sSql As String
    ''' <summary>
    ''' Returns IdValutaMain from the valutamain row with id 1, or 1001 when that row is missing.
    ''' </summary>
    Public Function F_ValutaMain() As Double
        Dim rs As New ADODB.Recordset
        Dim IdValutaMain As Double
        IdValutaMain = 1001
        sSql = "select * from valutamain"
        sSql = sSql & " where"
        sSql = sSql & " id=1"
        With rs
            .Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then IdValutaMain = .Fields!IdValutaMain.Value
            .Close()
        End With

        Return IdValutaMain
    End Function
    ''' <summary>
    ''' Returns the highest valute id among rows with idsede 1, or 1001 if the query yields no row
    ''' at all.
    ''' </summary>
    Public Function F_MaxIdValuta() As Double
        Dim rs As New ADODB.Recordset
        Dim RisF_MaxIdValuta As Double
        RisF_MaxIdValuta = 1001
        With rs
            .Open("select max(id) as id from valute where idsede = 1", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' An aggregate without GROUP BY still returns one row when nothing matches, with a
            ' Null maximum. The `& ""` turns that Null into an empty string, and Val reads it as
            ' 0, so an empty set gives 0 rather than 1001.
            If Not .EOF Then RisF_MaxIdValuta = Val(.Fields!id.Value & "")
            .Close()
        End With

        Return RisF_MaxIdValuta
    End Function

    ''' <summary>
    ''' Returns True unless row id 1 of valutamain exists and its Ie field is 0. A missing row also
    ''' gives True.
    ''' </summary>
    Public Function F_ValutaMainIE() As Boolean
        Dim rs As New ADODB.Recordset
        F_ValutaMainIE = True
        sSql = "select * from valutamain"
        sSql = sSql & " where"
        sSql = sSql & " id=1"
        With rs
            .Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF AndAlso .Fields!Ie.Value = 0 Then F_ValutaMainIE = False
            .Close()
        End With

    End Function
    ''' <summary>
    ''' Works only from the shared N_transizione and Sede_passaggio values. It takes the currency id
    ''' from the first matching partitadoppia row, then returns that currency's description from
    ''' valute, or "" when either value is empty or nothing matches.
    ''' </summary>
    Public Function F_IsoValuta() As String
        Dim rs As ADODB.Recordset
        Dim id As Double
        F_IsoValuta = ""
        If IsNt(N_transizione) Or IsNt(Sede_passaggio) Then Exit Function
        rs = New ADODB.Recordset
        With rs
            ' The same recordset object is reused for both queries, so it must be closed before
            ' the second Open.
            .Open("select * from partitadoppia where numerotransazione = " & N_transizione & " and idsede = " & Sede_passaggio, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then id = .Fields!IdValuta.Value
            .Close()
            If Not IsNt(id) Then
                .Open("select * from valute where id = " & id, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not .EOF Then
                    F_IsoValuta = .Fields!descrizione.Value
                End If
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Returns the trimmed valute description for the given id, or "Euro" when the id is empty or
    ''' unknown.
    ''' </summary>
    Public Function F_ValutaIso(ByRef id As Object) As String
        Dim rs As New ADODB.Recordset
        F_ValutaIso = "Euro"
        If IsNt(id) Then Exit Function
        ' From here, any failing statement shows its error text in a message box and execution
        ' resumes after that statement. The function then returns whatever value it held at that
        ' point.
        On Error GoTo Errore
        With rs
            .Open("select * from valute where id = " & Val(id), cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            If Not .EOF Then
                F_ValutaIso = Trim(.Fields!descrizione.Value)
            End If
            .Close()
        End With

        Exit Function
Errore:
        MsgBox(Err.Description)

        Resume Next
    End Function
    ''' <summary>
    ''' Returns True when at least one tipoanagrafica row has this account id. Val keeps only the
    ''' leading number, so "12abc" queries idconto=12.
    ''' </summary>
    Public Function F_UsaContatto(ByRef C_Conto As Object) As Boolean
        Dim rs As New ADODB.Recordset
        F_UsaContatto = False
        If IsNt(C_Conto) Then Exit Function
        With rs
            .Open("select * from tipoanagrafica where idconto=" & Val(C_Conto), cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                F_UsaContatto = True
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Reads flag row 8. A missing row is created with Lunghezza 0 and the call returns False. An
    ''' existing row gives True only when Lunghezza is exactly -2.
    ''' </summary>
    Public Function F_UsaUic() As Boolean
        Dim rs As New ADODB.Recordset
        F_UsaUic = False
        With rs
            .Open("select * from TabellaUilityConti where id = 8", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' The row is inserted only on first use, so later calls find it and read the stored
            ' value.
            If .EOF Then
                .AddNew()
                .Fields!id.Value = 8
                .Fields!Lunghezza.Value = 0
                .Fields!descrizione.Value = "Usa InforEuro"
                .Update()
            Else
                If .Fields!Lunghezza.Value = -2 Then F_UsaUic = True
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' The flag row id 9 is created when missing, with Lunghezza 1 only when V_vellalor is set. The
    ''' call that creates it still returns False.
    ''' </summary>
    Public Function F_UsaBadge(ByRef C_Conto As Object) As Boolean
        Dim rs As New ADODB.Recordset
        F_UsaBadge = False
        With rs
            .Open("select * from TabellaUilityConti where id = 9", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If .EOF Then
                .AddNew()
                .Fields!id.Value = 9
                .Fields!Lunghezza.Value = 0
                If V_vellalor Then .Fields!Lunghezza.Value = 1
                .Fields!descrizione.Value = "Usa Badge"
                .Update()
            Else
                If .Fields!Lunghezza.Value = 1 Then F_UsaBadge = True
            End If
            .Close()
        End With
        ' The account check runs only when an account is given and the flag row enabled badges.
        ' Otherwise the flag result from above is returned as it is.
        If IsNt(C_Conto) Then Exit Function
        If Not F_UsaBadge Then Exit Function
        Dim sql_locale As String
        ' The result is reset so that from here it depends only on finding a ContiBadge row for
        ' the account.
        F_UsaBadge = False
        With rs
            sql_locale = "select * from ContiBadge"
            sql_locale = sql_locale & " where idconto = " & Val(C_Conto)
            sql_locale = sql_locale & " and (achi = 1 "
            ' A row with achi 1 matches in every case. A second achi value is accepted by office:
            ' 2 when Id_sedeglobale is 1, otherwise 3. For example, Id_sedeglobale 4 accepts achi
            ' 1 or 3.
            If Id_sedeglobale = 1 Then
                sql_locale = sql_locale & " or"
                sql_locale = sql_locale & " achi = 2)"
            Else
                sql_locale = sql_locale & " or"
                sql_locale = sql_locale & " achi = 3)"
            End If
            .Open(sql_locale, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsNt(.Fields!idconto.Value) Then F_UsaBadge = True
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' The Optional Double default of Nothing is 0. Exits at once when IsNt treats the project id
    ''' as empty, otherwise rebuilds the monthly rates in cambi for each of the project's local
    ''' currencies.
    ''' </summary>
    Public Sub Carica_DateIE(Optional ByRef C_Progetto As Double = Nothing)
        Dim DataI As Date
        Dim DataF As Date

        Close_rrcd()
        If IsNt(C_Progetto) Then Exit Sub
        sql = sql & vbCrLf & " where id = " & C_Progetto
        ' Builds one row per local currency of the project's office, carrying the project's start
        ' and extension dates. Descriptions equal to 'local' or to 'euro' in the three listed
        ' casings are excluded. GROUP BY removes duplicates produced by the join.
        TblInput = "select "
        TblInput = TblInput & " valuteloco.id as idvaluta, "
        TblInput = TblInput & " valuteloco.descrizione, "
        TblInput = TblInput & " progetti.id,"
        TblInput = TblInput & " progetti.idsede,"
        TblInput = TblInput & " progetti.IdDateStart AS DataInizio,"
        TblInput = TblInput & " progetti.IdDateProroga AS DataFine "
        TblInput = TblInput & " from "
        TblInput = TblInput & " progetti "
        TblInput = TblInput & " INNER JOIN valuteloco"
        TblInput = TblInput & " ON progetti.IdSede = valuteloco.IdSede "
        TblInput = TblInput & " Where "
        TblInput = TblInput & " progetti.id = " & C_Progetto
        TblInput = TblInput & " and "
        TblInput = TblInput & " ((  "
        TblInput = TblInput & " (valuteloco.Descrizione) Not Like 'local' "
        TblInput = TblInput & " And "
        TblInput = TblInput & " (valuteloco.Descrizione) Not Like 'euro' "
        TblInput = TblInput & " And "
        TblInput = TblInput & " (valuteloco.Descrizione) Not Like 'Euro' "
        TblInput = TblInput & " And "
        TblInput = TblInput & " (valuteloco.Descrizione) Not Like 'EURO' "
        TblInput = TblInput & " )) "
        TblInput = TblInput & " group by "
        TblInput = TblInput & " valuteloco.id, "
        TblInput = TblInput & " valuteloco.descrizione, "
        TblInput = TblInput & " progetti.id,"
        TblInput = TblInput & " progetti.idsede,"
        TblInput = TblInput & " progetti.IdDateStart,"
        TblInput = TblInput & " progetti.IdDateProroga "
        With rrcd2
            .Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                ' On a keyset cursor RecordCount is read after MoveLast. Passi is the currency
                ' count times the months between the two dates; for example, 3 currencies and a
                ' start in January with an end in December of the same year give 3 × 11 = 33.
                .MoveLast()
                Passi = .RecordCount
                Passi = Passi * DateDiff(DateInterval.Month, .Fields!DataInizio.Value, .Fields!DataFine.Value)
                Passo_attuale = 0
                .MoveFirst()
            End If
            Do While Not .EOF
                Passo_attuale = 0
                ' Only rows whose rate was not marked as computed (TassoCalcolato 0 or Null) are
                ' removed for this project and currency. Computed rows survive and are found and
                ' updated by the per-month lookup below.
                EseguiSqlComm("delete from cambi where idprogetto = " & C_Progetto & " and idvaluta = " & .Fields!IdValuta.Value & " and (tassocalcolato = 0 or tassocalcolato is null)")
                ' DataI is the first day of the start month. DataF uses day 0 of the following
                ' month, which DateSerial turns into the last day of this month: a start of 15
                ' March gives 1 March and 31 March. Month 13 rolls into January of the next year.
                DataI = DateSerial(Year(.Fields!DataInizio.Value), Month(.Fields!DataInizio.Value), 1)
                DataF = DateSerial(Year(.Fields!DataInizio.Value), Month(.Fields!DataInizio.Value) + 1, 0)
                ' One pass per calendar month, until the month start passes the project end date.
                Do While Not DataI > CDate(.Fields!DataFine.Value)
                    sql = "Select "
                    sql = sql & vbCrLf & " * from cambi"
                    sql = sql & vbCrLf & " where "
                    sql = sql & vbCrLf & " IdValuta = " & .Fields!IdValuta.Value
                    sql = sql & vbCrLf & " and"
                    ' AND binds tighter than OR, so a row matches when inizio equals the month
                    ' start exactly or falls in the same year and month. Both cases are then
                    ' limited to this project.
                    sql = sql & vbCrLf & " ((inizio = " & StringaData(DataI)
                    sql = sql & vbCrLf & ") or"
                    sql = sql & vbCrLf & " year(inizio) = " & Year(DataI)
                    sql = sql & vbCrLf & " and"
                    sql = sql & vbCrLf & " month(inizio) = " & Month(DataI)
                    sql = sql & vbCrLf & ") and"
                    sql = sql & vbCrLf & " idprogetto = " & C_Progetto
                    rrcd10.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    With rrcd10
                        ' When no row exists for the month, a new one starts with rate 1 and
                        ' TassoCalcolato 0. Otherwise the existing row is edited in place.
                        If .EOF Then
                            .AddNew()
                            .Fields!IdValuta.Value = rrcd2.Fields!IdValuta.Value
                            .Fields!idsede.Value = rrcd2.Fields!idsede.Value
                            .Fields!idprogetto.Value = C_Progetto
                            .Fields!TassoCalcolato.Value = 0
                            .Fields!Tasso.Value = 1
                            .Fields!Inizio.Value = DataI
                        End If
                        sql = "select * from "
                        ' The source table is chosen again for every month through F_UsaUic, which
                        ' reopens flag row 8 on each call.
                        If F_UsaUic() Then
                            sql = sql & vbCrLf & " CambiUIC  "
                        Else
                            sql = sql & vbCrLf & " CambiInfoEuro  "
                        End If
                        sql = sql & vbCrLf & " where "
                        ' Source rates are matched by the currency description from StringaValuta,
                        ' with single quotes doubled for the SQL literal, and by a start date
                        ' equal to the month start.
                        sql = sql & vbCrLf & " isovaluta like '" & Replace(StringaValuta(rrcd2.Fields!IdValuta.Value), "'", "''")
                        sql = sql & "'" & vbCrLf & " and"
                        sql = sql & vbCrLf & " inizio = " & StringaData(DataI)
                        rrcd20.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                        ' When the source has no rate for that month start, a new row keeps rate 1
                        ' and an existing row keeps its current rate.
                        If Not rrcd20.EOF Then
                            .Fields!Tasso.Value = rrcd20.Fields!Tasso.Value
                        End If
                        rrcd20.Close()
                        ' Fine is written and Update is called for new and existing rows alike.
                        .Fields!Fine.Value = DataF
                        .Update()
                    End With
                    rrcd10.Close()
                    ' Moves to the next month: the day after DataF, then the last day of that
                    ' month.
                    DataI = DateSerial(Year(DataF), Month(DataF) + 1, 1)
                    DataF = DateSerial(Year(DataI), Month(DataI) + 1, 0)
                    Passo_attuale = Passo_attuale + Passi
                Loop
                ' After the months are written, finds the latest Fine for this project and
                ' currency. The row ending on it gets its Fine moved to a fixed end date, which
                ' leaves the last period open.
                TblInput = "select "
                TblInput = TblInput & " max(fine) as maxFine "
                TblInput = TblInput & " from "
                TblInput = TblInput & " cambi "
                TblInput = TblInput & " where "
                TblInput = TblInput & " idprogetto = " & C_Progetto
                TblInput = TblInput & " and "
                TblInput = TblInput & " idvaluta = " & .Fields!IdValuta.Value
                rrcd11.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
                With rrcd11
                    ' A Null maximum means the currency has no cambi rows, so nothing is updated.
                    If Not IsNt(rrcd11.Fields!maxfine.Value) Then
                        TblInput = "update " & " cambi set " & "Fine = "
                        TblInput = TblInput & " CONVERT(DATETIME, '2025-12-31', 102) "
                        TblInput = TblInput & " where "
                        TblInput = TblInput & " idvaluta= " & rrcd2.Fields!IdValuta.Value
                        TblInput = TblInput & " and "
                        TblInput = TblInput & " idprogetto=" & C_Progetto
                        TblInput = TblInput & " and "
                        TblInput = TblInput & " fine = "
                        ' Style 102 in SQL Server CONVERT reads yyyy.mm.dd text. The parts are
                        ' joined with dashes and without zero padding, so month 3 is written as
                        ' "3".
                        TblInput = TblInput & " CONVERT(DATETIME, '"
                        TblInput = TblInput & Year(rrcd11.Fields!maxfine.Value)
                        TblInput = TblInput & "-"
                        TblInput = TblInput & Month(rrcd11.Fields!maxfine.Value)
                        TblInput = TblInput & "-"
                        TblInput = TblInput & Day(rrcd11.Fields!maxfine.Value)
                        TblInput = TblInput & "', 102) "
                        EseguiSqlComm(TblInput)
                    End If
                    .Close()
                End With
                .MoveNext()
            Loop
        End With
        Close_rrcd()
    End Sub
    ''' <summary>
    ''' Returns the trimmed IsoValuta text of the state, or "Euro" when the state id is empty or
    ''' unknown.
    ''' </summary>
    Public Function F_IsoValutaStato(ByRef C_Stato As Object) As String
        Dim rs As New ADODB.Recordset
        F_IsoValutaStato = "Euro"
        If IsNt(C_Stato) Then Exit Function
        With rs
            .Open("select * from stati where idstato = " & Val(C_Stato), cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                F_IsoValutaStato = Trim(.Fields!IsoValuta.Value)
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Takes two steps: it reads the state's IsoValuta, then finds the valute row whose description
    ''' matches it. Returns 1001 when the state id is empty, the state is unknown or no currency
    ''' matches.
    ''' </summary>
    Public Function F_IdValutaStato(ByRef C_Stato As Object) As Double
        Dim rs As New ADODB.Recordset
        Dim IsoValuta As String
        F_IdValutaStato = 1001
        If IsNt(C_Stato) Then Exit Function
        With rs
            IsoValuta = ""
            .Open("select * from stati where idstato = " & Val(C_Stato), cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                IsoValuta = .Fields!IsoValuta.Value
            End If
            .Close()
            If IsNt(IsoValuta) Then Exit Function
            ' LIKE without added wildcards compares the whole text, but any % or _ inside
            ' IsoValuta would still act as a wildcard.
            .Open("select * from valute where descrizione like '" & Replace(Trim(IsoValuta), "'", "''") & "'", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                F_IdValutaStato = .Fields!id.Value
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Same two-step lookup as F_IdValutaStato, reaching the state through the office's elencosedi
    ''' row.
    ''' </summary>
    Public Function F_IdValutaSede(ByRef C_Sede As Object) As Double
        Dim rs As New ADODB.Recordset
        Dim IsoValuta As String
        F_IdValutaSede = 1001
        If IsNt(C_Sede) Then Exit Function
        With rs
            IsoValuta = ""
            .Open("select IsoValuta from stati inner join elencosedi on elencosedi.idstato= stati.idstato where elencosedi.idsede = " & Val(C_Sede), cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                IsoValuta = .Fields!IsoValuta.Value
            End If
            .Close()
            If IsNt(IsoValuta) Then Exit Function
            .Open("select * from valute where descrizione like '" & Replace(Trim(IsoValuta), "'", "''") & "'", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                F_IdValutaSede = .Fields!id.Value
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Same two-step lookup, starting from the project and going through its office and that
    ''' office's state. Returns 1001 when any link is missing.
    ''' </summary>
    Public Function Valuta_Ideale(ByRef C_Progetto As Object) As Double
        Dim rs As New ADODB.Recordset
        Dim IsoValuta As String
        Valuta_Ideale = 1001
        If IsNt(C_Progetto) Then Exit Function
        With rs
            IsoValuta = ""
            .Open("select stati.* from stati inner join elencosedi on elencosedi.idstato= stati.idstato inner join progetti on elencosedi.idsede= progetti.idsede where progetti.ID  = " & Val(C_Progetto), cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                IsoValuta = .Fields!IsoValuta.Value
            End If
            .Close()
            If IsNt(IsoValuta) Then Exit Function
            .Open("select * from valute where descrizione like '" & Replace(Trim(IsoValuta), "'", "''") & "'", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                Valuta_Ideale = .Fields!id.Value
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Builds query text only and runs nothing. For an office id above 1 it lists that office's
    ''' local currencies plus id 1001, which the OR always includes; GROUP BY collapses duplicate
    ''' join rows. An id of 0 or 1 lists every currency.
    ''' </summary>
    Public Function StringaCaricaValute(Optional ByRef C_Sede As Double = 0) As String
        StringaCaricaValute = "select valute.id, valute.descrizione from "
        If C_Sede > 1 Then
            StringaCaricaValute = StringaCaricaValute & " valute left join valuteloco on valuteloco.id=valute.id"
            StringaCaricaValute = StringaCaricaValute & " where"
            StringaCaricaValute = StringaCaricaValute & " valuteloco.idsede = " & C_Sede
            StringaCaricaValute = StringaCaricaValute & " or valute.id = 1001"
            StringaCaricaValute = StringaCaricaValute & " group by valute.id, valute.descrizione"
            StringaCaricaValute = StringaCaricaValute & " order by valute.descrizione"
        Else
            StringaCaricaValute = StringaCaricaValute & " valute "
            StringaCaricaValute = StringaCaricaValute & " order by valute.descrizione"
        End If
    End Function

    ''' <summary>
    ''' Returns the same query text as StringaCaricaValute with an office id of 0 or 1: every
    ''' currency, ordered by description.
    ''' </summary>
    Public Function StringaCaricaValuteHQ() As String
        StringaCaricaValuteHQ = "select valute.id, valute.descrizione from "

        StringaCaricaValuteHQ = StringaCaricaValuteHQ & " valute "
        StringaCaricaValuteHQ = StringaCaricaValuteHQ & " order by valute.descrizione"

    End Function


    ''' <summary>
    ''' Returns the untrimmed valute description for the id, or "Euro" when the id is empty or
    ''' unknown. Carica_DateIE uses this text to match rows in the rate tables.
    ''' </summary>
    Public Function StringaValuta(ByRef C_valuta As Object) As String
        Dim rs As New ADODB.Recordset
        StringaValuta = "Euro"
        If IsNt(C_valuta) Then Exit Function
        sSql = "select * from valute where id = "
        sSql = sSql & Val(C_valuta)
        With rs
            .Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                StringaValuta = .Fields!descrizione.Value
            End If
            .Close()
        End With

    End Function
    ''' <summary>
    ''' Returns the project's idsede, or 1 when the project is missing.
    ''' </summary>
    Public Function F_SedeProgetto(ByRef CC_progetto As Object) As Double
        F_SedeProgetto = 1
        ' The conversion to Double runs before the error handler is set, so an argument that
        ' cannot convert raises out of the function.
        Dim id As Double = CC_progetto
        TblInput = "select * from progetti where id = " & id
        ' Later failures are skipped without a message, and the function returns the value it held
        ' at that point.
        On Error GoTo Errore
        With New ADODB.Recordset
            .Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then

                F_SedeProgetto = .Fields!idsede.Value
            End If
            .Close()
        End With
        Exit Function
Errore:
        Resume Next
    End Function
    ''' <summary>
    ''' Returns the project's IdValutaReport, or 1001 when the project is missing or the field is
    ''' Null. A failure shows its message and returns the value held so far.
    ''' </summary>
    Public Function F_ValutaReport(ByRef C_Progetto As Object) As Double
        Dim rs As New ADODB.Recordset
        Dim rs1 As ADODB.Recordset
        F_ValutaReport = 1001
        If IsNt(C_Progetto) Then Exit Function
        On Error GoTo Errore
        sSql = "select * from progetti where id =" & Val(C_Progetto)
        rs1 = New ADODB.Recordset
        With rs
            .Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            If Not .EOF Then
                If Not IsNt(.Fields!IdValutaReport.Value) Then
                    F_ValutaReport = .Fields!IdValutaReport.Value
                End If
            End If
            .Close()
        End With
        Exit Function
Errore:
        MsgBox(Err.Description)
        Exit Function
    End Function
    ''' <summary>
    ''' Looks up the project's IdValutaReport, then that currency's trimmed description. The Integer
    ''' IdValuta stays 0 when the project or field is missing, and the result stays "Euro" when no
    ''' currency is found.
    ''' </summary>
    Public Function F_IsoValutaReport(ByRef C_Progetto As Object) As String
        Dim IdValuta As Integer
        Dim rs As New ADODB.Recordset
        Dim rs1 As ADODB.Recordset
        F_IsoValutaReport = "Euro"
        If IsNt(C_Progetto) Then Exit Function
        On Error GoTo Errore
        sSql = "select * from progetti where id =" & Val(C_Progetto)
        rs1 = New ADODB.Recordset
        With rs
            .Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            If Not .EOF Then
                If Not IsNt(.Fields!IdValutaReport.Value) Then
                    IdValuta = .Fields!IdValutaReport.Value
                End If
            End If
            .Close()
        End With
        If IsNt(IdValuta) Then Exit Function
        With rs
            On Error GoTo Errore
            .Open("select * from valute where id = " & IdValuta, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockReadOnly)
            If Not .EOF Then
                F_IsoValutaReport = Trim(.Fields!descrizione.Value)
            End If
            .Close()
        End With
        Exit Function
Errore:
        MsgBox(Err.Description)
        Exit Function
    End Function
    ''' <summary>
    ''' Prefix match: the trailing % means "US" matches any description starting with US. The first
    ''' row the query returns wins, and 0 means no input or no match.
    ''' </summary>
    Public Function F_Valuta(ByRef IsoValuta As String) As Integer
        Dim rs As New ADODB.Recordset
        F_Valuta = 0
        If IsNt(IsoValuta) Then Exit Function
        sSql = "select * from valute where "
        sSql = sSql & "  descrizione like '" & Replace(Trim(IsoValuta), "'", "''") & "%'"
        With rs
            .Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                F_Valuta = .Fields!id.Value
            End If
            .Close()
        End With
    End Function

    ''' <summary>
    ''' Extends cambi for every local currency of the shared project Id_progetto whose description
    ''' is not 'euro'. Each currency is filled from the month after its latest Fine up to the
    ''' project end date, with rate 1 and TassoCalcolato 0.
    ''' </summary>
    Public Sub Aggiorna_DateIE()
        Dim rs As New ADODB.Recordset
        Dim rs1 As New ADODB.Recordset
        Dim rs2 As New ADODB.Recordset
        Dim DataI As Date
        Dim DataF As Date
        On Error GoTo Errore
        TblInput = "select "
        TblInput = TblInput & " valuteloco.id as idvaluta, "
        TblInput = TblInput & " valuteloco.descrizione, "
        TblInput = TblInput & " progetti.id,"
        TblInput = TblInput & " progetti.idsede,"
        TblInput = TblInput & " progetti.IdDateStart AS DataInizio,"
        TblInput = TblInput & " progetti.IdDateProroga AS DataFine "
        TblInput = TblInput & " from "
        TblInput = TblInput & " progetti "
        TblInput = TblInput & " INNER JOIN valuteloco"
        TblInput = TblInput & " ON progetti.IdSede = valuteloco.IdSede "
        TblInput = TblInput & " Where "
        TblInput = TblInput & " progetti.id = " & Id_progetto
        TblInput = TblInput & " and "
        TblInput = TblInput & " Not (valuteloco.Descrizione)  Like 'euro' "
        With rs
            .Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            TblInput = "select "
            TblInput = TblInput & " max(fine) as datainizio "
            TblInput = TblInput & " from "
            TblInput = TblInput & " cambi "
            TblInput = TblInput & " Where "
            TblInput = TblInput & " idprogetto = " & Id_progetto
            TblInput = TblInput & " and "
            TblInput = TblInput & " IdValuta=  " & rs.Fields!IdValuta.Value
            rs1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' The new start is the first day of the month after the latest Fine: a latest Fine of
            ' 31 March gives 1 April.
            DataI = DateSerial(Year(rs1.Fields!DataInizio.Value), Month(rs1.Fields!DataInizio.Value) + 1, 1)
            rs1.Close()
            Do While Not .EOF
                ' Opening the table name cambi gives an updatable recordset that the loop below
                ' appends to.
                rs2.Open("cambi", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' DataF is set here for the first month and advanced together with DataI at the
                ' end of each pass.
                DataF = DateSerial(Year(DataI), Month(DataI) + 1, 0)
                Do While Not DataI > CDate(.Fields!DataFine.Value)
                    With rs2
                        .AddNew()
                        .Fields!IdValuta.Value = rs.Fields!IdValuta.Value
                        .Fields!idsede.Value = rs.Fields!idsede.Value
                        .Fields!idprogetto.Value = Id_progetto
                        .Fields!TassoCalcolato.Value = 0
                        .Fields!Tasso.Value = 1
                        .Fields!Inizio.Value = DataI
                        .Fields!Fine.Value = DataF
                        .Update()
                    End With
                    DataI = DateSerial(Year(DataF), Month(DataF) + 1, 1)
                    DataF = DateSerial(Year(DataI), Month(DataI) + 1, 0)
                Loop
                rs2.Close()
                .MoveNext()
                ' Stops once the last currency is done. Otherwise it recomputes the start month
                ' for the next currency before the loop repeats.
                If .EOF Then Exit Do
                TblInput = "select "
                TblInput = TblInput & " max(fine) as datainizio "
                TblInput = TblInput & " from "
                TblInput = TblInput & " cambi "
                TblInput = TblInput & " Where "
                TblInput = TblInput & " idprogetto = " & Id_progetto
                TblInput = TblInput & " and "
                TblInput = TblInput & " IdValuta=  " & .Fields!IdValuta.Value
                rs1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                DataI = DateSerial(Year(rs1.Fields!DataInizio.Value), Month(rs1.Fields!DataInizio.Value) + 1, 1)
                rs1.Close()
            Loop
        End With


' Reached both after the normal end and after an error. Errors from Close are ignored here.
Errore:
        On Error Resume Next
        rs.Close()
    End Sub
End Module
