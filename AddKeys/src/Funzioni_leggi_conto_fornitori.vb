' Database lookups and a year-end purge, all run over the ADODB connection `cn` (plus `cn_temp` in
' one function). Each lookup builds its SQL by joining its arguments into the text, opens a keyset
' recordset, and reads a field from the first row. If the argument is null or no row comes back,
' it returns a fixed default. Agg_F_BilancioNo uses F_BilancioNo and F_DataBilancio to decide
' whether the current site's old transactions can be deleted. It then removes rows in dependent
' tables whose parent rows are gone, so the deletes must run in their current order.
Imports ADODB
Partial Module Funzioni_leggi_conto_fornitori
    ''' <summary>
    ''' Ssql is shared by F_BilancioNo, F_BilancioMdbNo, F_Cee, F_IdeSedePrincipale, F_Stato and
    ''' F_StatoContatto, so it only holds the query built by whichever of them ran last.
    ''' </summary>
    Dim Ssql, sqll As String
    Dim C_Temp1, C_Temp2 As Double
    Dim C_Temp3 As Double
    Public ArraySediStati() As Integer
    Public NumArrS As Integer
    Public FiltroConto As String

    ''' <summary>
    ''' Deletes transactions, purchases and pay envelopes dated before the balance date of the
    ''' current site, then deletes child rows left without a parent.
    ''' </summary>
    Public Sub Agg_F_BilancioNo()
        Dim Cc_Stringa As String

        ' Site 1 is never purged, and nothing runs when no current site is set.
        If Id_sedeGlobale = 1 Then Exit Sub
        If IsNt(Id_sedeGlobale) Then Exit Sub

        ' Continues only when ElencoSediBilanci marks this site with a true flag and a balance
        ' date exists.
        If F_BilancioNo(Id_sedeGlobale) = False Then Exit Sub
        If IsNt(F_DataBilancio()) Then Exit Sub

        ' Resets the global StringaImportPd to two empty elements (indices 0 and 1), dropping any
        ' earlier content.
        ReDim StringaImportPd(1)

        Dim FineData As Date
        ' Keeps only the year, month and day of the balance date.
        FineData = DateSerial(Year(F_DataBilancio()), Month(F_DataBilancio()), Day(F_DataBilancio()))
        Dim InizioData As Date
L0:
        ' The string is converted to a Date; because day and month are both 01, either day/month
        ' order gives the first of January.
        InizioData = "01/01/" & Year(FineData)
        ' InizioData starts on 1 January of FineData's own year, so it is never after FineData.
        ' For a balance date in year Y, the loop deletes rows before 1 January Y, moves to 1
        ' January Y+1, which is past FineData, and stops after a single pass.
        While InizioData <= FineData
            Cc_Stringa = "delete from partitadoppia where "
            Cc_Stringa = Cc_Stringa & " datatransazione < " & StringaData(InizioData)
            ' If the delete raises an error, control returns to L0, which resets InizioData to the
            ' start of the year and runs the deletes again.
            On Error GoTo L0
            EseguiSqlComm(Cc_Stringa)
            InizioData = DateSerial(Year(InizioData) + 1, 1, 1)
        End While
        ' Removes the remaining rows of year Y dated before FineData, using the comparison literal
        ' that MinoreStringaData builds.
        Cc_Stringa = "delete from partitadoppia where "
        Cc_Stringa = Cc_Stringa & " datatransazione < " & MinoreStringaData(FineData)
        On Error GoTo L0
        EseguiSqlComm(Cc_Stringa)
        ' From here on, errors are ignored, so each following delete still runs when an earlier
        ' one fails.
        On Error Resume Next
        EseguiSqlComm("delete from partitadoppia where " & "datatransazione < " & MinoreStringaData(F_DataBilancio()))
        ' Purchases are cut at the balance date, which leaves some payments without a parent; the
        ' statement at the end of the method removes them.
        EseguiSqlComm("delete from acquisti where " & "datatransazione < " & MinoreStringaData(F_DataBilancio()))
        EseguiSqlComm("delete from bustetesta where " & "databusta < " & MinoreStringaData(F_DataBilancio()))
        ' Drops envelope heads whose transaction number has no partitadoppia row for the same site
        ' (idsedelocale against idsede). It has to run after the partitadoppia deletes, so that
        ' the heads of purged transactions count as orphans.
        Cc_Stringa = "delete from bustetesta where not exists"
        Cc_Stringa = Cc_Stringa & " (select numerotransazione from Partitadoppia B where"
        Cc_Stringa = Cc_Stringa & " b.numerotransazione= bustetesta.numerotransazione and bustetesta.idsedelocale = b.idsede"
        Cc_Stringa = Cc_Stringa & " )"

        EseguiSqlComm(Cc_Stringa)
        ' Payments, details and IRPEF rows of envelopes are deleted once their idbusta is no
        ' longer in bustetesta, so these three statements depend on the bustetesta deletes above.
        Cc_Stringa = "delete from bustetestapagamento where "
        Cc_Stringa = Cc_Stringa & " not exists (select idbusta from bustetesta where bustetesta.idbusta = bustetestapagamento.idbusta)"
        EseguiSqlComm(Cc_Stringa)
        Cc_Stringa = "delete from bustedettaglio where "
        Cc_Stringa = Cc_Stringa & " not exists (select idbusta from bustetesta where bustetesta.idbusta = bustedettaglio.idbusta)"
        EseguiSqlComm(Cc_Stringa)
        Cc_Stringa = "delete from bustepagairpef where not exists"
        Cc_Stringa = Cc_Stringa & " (select idbusta from bustetesta where bustetesta.idbusta = bustepagairpef.idbusta)"

        EseguiSqlComm(Cc_Stringa)
        Cc_Stringa = "delete from acquistipagamenti where " & "not exists (select idacquisto from acquisti where acquistipagamenti.idacquisto = acquisti.idacquisto)    "
        EseguiSqlComm(Cc_Stringa)


    End Sub

    ''' <summary>
    ''' Returns the idconto of the first account in project 10000001 whose idgruppocoge equals
    ''' C_Conto, or 0 when there is none. C_Conto goes into the SQL unquoted, so it must be numeric.
    ''' </summary>
    Public Function FId_contoOng(ByRef C_Conto) As Double
        Dim Ts_Recordset As Recordset

        FId_contoOng = 0
        If IsNt(C_Conto) = True Then Exit Function

        Ts_Recordset = New Recordset
        With Ts_Recordset
            .Open("select * from conti where idprogetto= 10000001 and idgruppocoge=" & C_Conto,
               cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If .EOF = False Then
                FId_contoOng = .Fields!idconto.Value
            End If
            .Close()
        End With

    End Function

    ''' <summary>
    ''' True only when a row with this id exists and its flag is true; a missing row or a false flag
    ''' gives False.
    ''' </summary>
    Public Function F_BilancioNo(ByRef id) As Boolean
        Dim Ts_Recordset As Recordset

        F_BilancioNo = False
        If IsNt(id) = True Then Exit Function

        Ssql = "select * from ElencoSediBilanci"
        Ssql = Ssql & " where"
        Ssql = Ssql & " id=" & id

        Ts_Recordset = New Recordset

        With Ts_Recordset
            .Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If .EOF = False Then
                If .Fields!flag.Value = True Then
                    F_BilancioNo = True
                End If
            End If
            .Close()
        End With

    End Function


    ''' <summary>
    ''' Same test as F_BilancioNo, but it reads the table through the cn_temp connection instead of
    ''' cn.
    ''' </summary>
    Public Function F_BilancioMdbNo(ByRef id) As Boolean
        Dim Ts_Recordset As Recordset

        F_BilancioMdbNo = False
        If IsNt(id) = True Then Exit Function

        Ssql = "select * from ElencoSediBilanci"
        Ssql = Ssql & " where"
        Ssql = Ssql & " id=" & id

        Ts_Recordset = New Recordset

        With Ts_Recordset
            .Open(Ssql, cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If .EOF = False Then
                If .Fields!flag.Value = True Then
                    F_BilancioMdbNo = True
                End If
            End If
            .Close()
        End With

    End Function

    ''' <summary>
    ''' Matches codes that begin with IdGruppi, with single quotes doubled for SQL. The order by
    ''' idcodice makes the lowest matching code win: IdGruppi "12" matches "12" and "120" and
    ''' returns the conto of "12".
    ''' </summary>
    Public Function F_Cee(ByRef IdGruppi, ByRef IdMacro) As String
        Dim Ts_Recordset As Recordset

        F_Cee = ""
        If IsNt(IdGruppi) = True Then Exit Function
        If IsNt(IdMacro) = True Then Exit Function

        Ssql = "select * from gruppicogericlcee"
        Ssql = Ssql & " where"
        Ssql = Ssql & " idmacroconticoge=" & IdMacro
        Ssql = Ssql & " and idcodice like '" & Replace(IdGruppi, "'", "''") & "%'"
        Ssql = Ssql & " order by idcodice"

        Ts_Recordset = New Recordset

        With Ts_Recordset
            .Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If .EOF = False Then
                F_Cee = .Fields!conto.Value
            End If
            .Close()
        End With

    End Function
    'numero di entrate ricevute
    Public Function F_NumeroRicevuta(ByRef Anno) As Double
        On Error Resume Next
        Dim ts_recordset As Recordset

        F_NumeroRicevuta = 0
        If IsNt(Anno) = True Then Exit Function

        ts_recordset = New Recordset
        With ts_recordset

            .Open("select max(NrRicevuta) as Numero from donazioniincassi where year(datadonazione) = " & Anno,
           cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' With Resume Next active, a failed query leaves the result at 0 instead of raising.
            If Err.Number <> 0 Then Exit Function

            ' A MAX query returns one row even when nothing matches, so an empty year usually
            ' arrives as a null Numero, which the next check handles.
            If .EOF Then
                F_NumeroRicevuta = Anno * 1000000 + 1
                .Close()
                Exit Function
            End If

            If IsNt(.Fields!numero.Value) = True Then
                F_NumeroRicevuta = Anno * 1000000 + 1
                .Close()
                Exit Function
            End If
            ' A current maximum of 5000003 gives 5000004.
            F_NumeroRicevuta = .Fields!numero.Value + 1

            .Close()
        End With
    End Function
    ' F_NumeroRicevuta

    Public Function F_Pari(ByRef numero) As Boolean
        On Error Resume Next
        F_Pari = False
        If IsNt(numero) = True Then Exit Function

        If Right(numero, 1) = "0" Then F_Pari = True
        If Right(numero, 1) = "2" Then F_Pari = True
        If Right(numero, 1) = "4" Then F_Pari = True
        If Right(numero, 1) = "6" Then F_Pari = True
        If Right(numero, 1) = "8" Then F_Pari = True
    End Function

    ''' <summary>
    ''' Returns the idSedeCompetenza recorded for this transaction of the site, or 1 when the
    ''' arguments are null or no row matches. The group by reduces the rows to distinct values; when
    ''' several exist, the first one returned is used.
    ''' </summary>
    Public Function F_sedeCompetenza(ByRef N_Transazione, ByRef idsede) As Double
        Dim ts_recordset As Recordset
        F_sedeCompetenza = 1
        If IsNt(N_Transazione) Then Exit Function
        If IsNt(idsede) Then Exit Function

        ts_recordset = New Recordset
        With ts_recordset

            .Open("select idSedeCompetenza from partitadoppia where idsede = " & idsede _
              & " and numerotransazione = " & N_Transazione & " group by idsedecompetenza",
           cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If .EOF = False Then
                F_sedeCompetenza = .Fields!IdSedeCompetenza.Value
            End If

            .Close()
        End With


    End Function
    ''' <summary>
    ''' Same pattern as F_sedeCompetenza, reading idSedeAmm with 1 as the default.
    ''' </summary>
    Public Function F_sedeAmm(ByRef N_Transazione, ByRef idsede) As Double
        Dim ts_recordset As Recordset
        F_sedeAmm = 1
        If IsNt(N_Transazione) Then Exit Function
        If IsNt(idsede) Then Exit Function

        ts_recordset = New Recordset
        With ts_recordset

            .Open("select idSedeamm from partitadoppia where idsede = " & idsede _
              & " and numerotransazione = " & N_Transazione & " group by idsedeamm",
           cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If .EOF = False Then
                F_sedeAmm = .Fields!IdSedeAmm.Value
            End If

            .Close()
        End With


    End Function

    ''' <summary>
    ''' Same pattern, reading idProgettoRendiconto; the default 10000001 is the same project id that
    ''' FId_contoOng filters on.
    ''' </summary>
    Public Function F_ProgettoRendiconto(ByRef N_Transazione, ByRef idsede) As Double
        Dim ts_recordset As Recordset
        F_ProgettoRendiconto = 10000001
        If IsNt(N_Transazione) Then Exit Function
        If IsNt(idsede) Then Exit Function

        ts_recordset = New Recordset
        With ts_recordset

            .Open("select idProgettoRendiconto from partitadoppia where idsede = " & idsede _
              & " and numerotransazione = " & N_Transazione & " group by idProgettoRendiconto",
           cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If .EOF = False Then
                F_ProgettoRendiconto = .Fields!idprogettorendiconto.Value
            End If

            .Close()
        End With


    End Function
    ''' <summary>
    ''' Returns the company name field of the contact, or an empty string when the id is null or not
    ''' found.
    ''' </summary>
    Public Function RagioneSociale(ByRef idContatto) As String
        Dim ts_recordset As Recordset
        RagioneSociale = ""
        If IsNt(idContatto) Then Exit Function
        ts_recordset = New Recordset
        With ts_recordset

            .Open("select * from contatti where idcontatto = " & idContatto,
           cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If .EOF = False Then
                RagioneSociale = .Fields("nomesocietà").Value
            End If

            .Close()
        End With
    End Function

    ''' <summary>
    ''' A contact without a badge gives an empty string instead of a null.
    ''' </summary>
    Public Function F_Badge(ByRef idContatto) As String
        Dim ts_recordset As Recordset
        F_Badge = ""
        If IsNt(idContatto) Then Exit Function
        ts_recordset = New Recordset
        With ts_recordset

            .Open("select * from contatti where idcontatto = " & idContatto,
           cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If .EOF = False Then
                If IsNt(.Fields("Badge").Value) = False Then
                    F_Badge = .Fields("Badge").Value
                End If
            End If

            .Close()
        End With
    End Function
    ''' <summary>
    ''' Reverse of F_Badge, with quotes in the badge doubled for SQL. It returns the first contact
    ''' holding the badge, or 0 when none does.
    ''' </summary>
    Public Function F_IdBadge(ByRef Badge) As Double
        Dim ts_recordset As Recordset
        F_IdBadge = 0
        If IsNt(Badge) Then Exit Function
        ts_recordset = New Recordset
        With ts_recordset

            .Open("select * from contatti where badge = '" & Replace(Badge, "'", "''") & "'",
           cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If .EOF = False Then
                F_IdBadge = .Fields("idContatto").Value

            End If

            .Close()
        End With
    End Function

    ''' <summary>
    ''' Starts from the global CondividiSedi and returns -1 when the site has any row in
    ''' AreeGeograficheSede. A null site returns CondividiSedi unchanged.
    ''' </summary>
    Public Function F_Coordinamento(ByRef C_Sede) As Double
        Dim ts_recordset As Recordset
        Dim Cc_Sql As String

        F_Coordinamento = 0
        F_Coordinamento = CondividiSedi

        If IsNt(C_Sede) Then Exit Function

        ts_recordset = New Recordset

        Cc_Sql = "select * from AreeGeograficheSede "
        Cc_Sql = Cc_Sql & " where IdSede=" & C_Sede
        With ts_recordset
            .Open(Cc_Sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If .EOF = False Then
                F_Coordinamento = -1
            End If
            .Close()
        End With


    End Function

    ''' <summary>
    ''' Reads IdSedePrincipale from the AreeGeografiche row of the site, or returns 0 when the site
    ''' is null or has no row.
    ''' </summary>
    Public Function F_IdeSedePrincipale(ByRef C_Sede) As Double
        Dim ts_recordset As Recordset

        F_IdeSedePrincipale = 0

        If IsNt(C_Sede) Then Exit Function

        ts_recordset = New Recordset

        Ssql = "select * from AreeGeografiche "
        Ssql = Ssql & " where IdSede =" & C_Sede
        With ts_recordset
            .Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If .EOF = False Then F_IdeSedePrincipale = .Fields("IdSedePrincipale").Value
            .Close()
        End With

    End Function
    ''' <summary>
    ''' Returns the project's IdStato from progettitermine. A null project, a missing row or a null
    ''' IdStato all give 1.
    ''' </summary>
    Public Function F_Stato(ByRef C_Progetto) As Double
        Dim ts_recordset As Recordset
        ts_recordset = New Recordset
        F_Stato = 1


        If IsNt(C_Progetto) Then Exit Function

        Ssql = "select * from progettitermine "
        Ssql = Ssql & " where id =" & C_Progetto
        With ts_recordset
            .Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If .EOF = False Then
                If IsNt(.Fields("IdStato").Value) = False Then
                    F_Stato = .Fields("IdStato").Value
                End If
            End If
            .Close()
        End With

    End Function

    ''' <summary>
    ''' Same rule as F_Stato, applied to the contact's IdStato in contatti.
    ''' </summary>
    Public Function F_StatoContatto(ByRef C_Contatto) As Double
        Dim ts_recordset As Recordset
        ts_recordset = New Recordset
        F_StatoContatto = 1
        If IsNt(C_Contatto) Then Exit Function

        Ssql = "select * from contatti"
        Ssql = Ssql & " where idcontatto =" & C_Contatto
        With ts_recordset
            .Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If .EOF = False Then
                If IsNt(.Fields("IdStato").Value) = False Then
                    F_StatoContatto = .Fields("IdStato").Value
                End If
            End If
            .Close()
        End With
    End Function

    ''' <summary>
    ''' The function returns a String, so the default 0 is converted and comes back as "0". On a
    ''' match it returns the row's IdMacro field.
    ''' </summary>
    Public Function F_OrdineBilancio(ByRef IdMacro) As String

        Dim Ts_Recordset As Recordset

        F_OrdineBilancio = 0
        If IsNt(IdMacro) = True Then Exit Function

        Ts_Recordset = New Recordset
        With Ts_Recordset
            .Open("select * from OrdineBilancio where IDMacroContiCoge= " & IdMacro,
           cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If .EOF = False Then

                If IsNt(.Fields!IdMacro.Value) = False Then
                    F_OrdineBilancio = .Fields!IdMacro.Value
                End If

            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Unlike F_Cee, no % is appended here, so the match uses whatever pattern
    ''' Controlla_Likestringa returns for IdCodice. An empty string comes back when there is no row
    ''' or conto is null.
    ''' </summary>
    Public Function F_ContoBilancio(ByRef IdMacro, ByRef IdCodice) As String
        Dim Ts_Recordset As Recordset

        F_ContoBilancio = ""

        If IsNt(IdMacro) = True Then Exit Function
        If IsNt(IdCodice) = True Then Exit Function

        Ts_Recordset = New Recordset
        With Ts_Recordset
            .Open("select * from gruppicogericlcee where idmacroconticoge= " & IdMacro & " and idcodice like '" & Controlla_Likestringa(IdCodice) & "'",
            cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If .EOF = False Then

                If IsNt(.Fields!conto.Value) = False Then
                    F_ContoBilancio = .Fields!conto.Value
                End If

            End If
            .Close()
        End With
    End Function

    ''' <summary>
    ''' The argument is matched against conti.idconto, and the function returns that account's
    ''' ContoReport text or an empty string.
    ''' </summary>
    Public Function F_ContoReport(ByRef IdMacro) As String
        Dim Ts_Recordset As Recordset

        F_ContoReport = ""
        If IsNt(IdMacro) = True Then Exit Function

        Ts_Recordset = New Recordset
        With Ts_Recordset
            .Open("select * from conti where idconto= " & IdMacro,
           cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If .EOF = False Then

                If IsNt(.Fields!ContoReport.Value) = False Then F_ContoReport = .Fields!ContoReport.Value
            End If
            .Close()
        End With
    End Function

    ''' <summary>
    ''' Returns the first positive iddestinatario among the open donations of the project; the group
    ''' by reduces the list to distinct recipients. It returns 0 when there is none.
    ''' </summary>
    Public Function F_idDestinatario(ByRef C_Progetto) As Double
        Dim Ts_Recordset As Recordset
        F_idDestinatario = 0

        If IsNt(C_Progetto) = True Then Exit Function

        Ts_Recordset = New Recordset
        With Ts_Recordset
            .Open("select iddestinatario from donazioniaperte where iddestinatario > 0 and idprogetto = " & C_Progetto & " group by iddestinatario",
               cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If .EOF = False Then
                If IsNt(.Fields!iddestinatario.Value) = False Then
                    F_idDestinatario = .Fields!iddestinatario.Value
                End If

            End If
            .Close()
        End With

    End Function

End Module
