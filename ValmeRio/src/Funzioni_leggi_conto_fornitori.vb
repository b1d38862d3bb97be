' Provides lookup helpers that each open an ADODB recordset, read the first matching row and
' return a single value, falling back to a fixed default such as 0, 1, an empty string or 10000001
' when the input is null or no row matches. Every lookup but one uses the shared connection cn;
' F_BilancioMdbNo uses cn_temp. Numeric keys go into the SQL text through NumeroSql, and text keys
' have their single quotes doubled. Agg_F_BilancioNo is the one procedure that writes. It relies
' on F_BilancioNo and F_DataBilancio to decide whether to purge transactions older than the
' balance date, then removes rows left orphaned by that purge.
Partial Module Funzioni_leggi_conto_fornitori
    Dim C_Temp1 As Double
    Dim C_Temp2 As Double
    Public ArraySediStati() As Integer
    Public NumArrS As Integer
    Public FiltroConto As String
''' <summary>
''' Converts through Decimal and formats with the invariant culture, so the SQL literal always uses
''' a dot and no grouping: 1234,5 under an Italian culture becomes "1234.5". Input that CDec cannot
''' convert raises an exception, so callers test IsNt first.
''' </summary>
Private Function NumeroSql(ByVal valore As Object) As String
    Return CDec(valore).ToString(System.Globalization.CultureInfo.InvariantCulture)
End Function
''' <summary>
''' Returns the idconto stored in row id 1 of TabellaContiUtiliTransfersHq, or 0 when that row is
''' missing or its idconto is null.
''' </summary>
Public Function F_ContoInvii() As Double
Dim aa As ADODB.Recordset
F_ContoInvii = 0
aa = New ADODB.Recordset
        aa.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 1 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If aa.EOF = False Then
        aa.MoveFirst()

        If IsNt(aa.Fields("idconto").Value) = False Then
        F_ContoInvii = aa.Fields("idconto").Value
        End If

        End If
        aa.Close()
End Function
''' <summary>
''' Same lookup as F_ContoInvii, but for row id 2.
''' </summary>
Public Function F_ContoTransfers() As Double
Dim aa As ADODB.Recordset
F_ContoTransfers = 0
aa = New ADODB.Recordset
        aa.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 2 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If aa.EOF = False Then
        aa.MoveFirst()

        If IsNt(aa.Fields("idconto").Value) = False Then
        F_ContoTransfers = aa.Fields("idconto").Value
        End If

        End If
        aa.Close()
End Function
''' <summary>
''' Purges data older than the balance date for the current site. It does nothing for site 1, a null
''' site, a site whose ElencoSediBilanci flag is not set, or when F_DataBilancio is null.
''' </summary>
Public Sub Agg_F_BilancioNo()
Dim AppoId As Double

If Id_SedeGlobale = 1 Then Exit Sub
If IsNt(Id_SedeGlobale) = True Then Exit Sub

AppoId = Id_SedeGlobale

If F_BilancioNo(AppoId) = False Then Exit Sub
If IsNt(F_DataBilancio) = True Then Exit Sub

' Resets the shared StringaImportPd array to indexes 0 and 1 before any delete runs.
ReDim StringaImportPd(1)
Dim Sql As String
Dim Data2 As Date
Dim DataF As Date
' DataF keeps only the date part of F_DataBilancio, dropping any time of day.
DataF = DateSerial(Year(F_DataBilancio), Month(F_DataBilancio), Day(F_DataBilancio))

' A failed yearly delete is skipped; the next pass, with a later cutoff, covers the same rows.
salta:
' Yearly cutoffs start at 1 January 2000, so rows dated earlier are removed by the first pass.
Data2 = DateSerial(2000, 1, 1)

' Deletes in growing yearly slices, so each statement has about one more year of rows to remove.
' For DataF 15 June 2003 the cutoffs are 1 January of 2000, 2001, 2002 and 2003; the loop stops
' when Data2 reaches 2004.
Do Until Data2 > DataF

Sql = "delete from partitadoppia where "
Sql = Sql & " datatransazione < " & StringaData(Data2)
' From here on, errors are ignored for the rest of the procedure, so a failing statement does not
' stop the later deletes.
On Error Resume Next
EseguiSqlComm(Sql)

Data2 = DateSerial(Year(Data2) + 1, 1, 1)
Loop

' Final pass up to the balance date itself, with the cutoff built by MinoreStringaData instead of
' StringaData.
Sql = "delete from partitadoppia where "
Sql = Sql & " datatransazione < " & MinoreStringaData(DataF)
On Error Resume Next
EseguiSqlComm(Sql)
On Error Resume Next
EseguiSqlComm("delete from partitadoppia where datatransazione < " & MinoreStringaData(F_DataBilancio))
' Purchases and envelope headers older than the balance date go next, using the same cutoff.
EseguiSqlComm("delete from acquisti where datatransazione < " & MinoreStringaData(F_DataBilancio))
EseguiSqlComm("delete from bustetesta where databusta < " & MinoreStringaData(F_DataBilancio))
' Removes envelope headers that have no remaining partitadoppia row for the same transaction
' number and site. This must run before the three child cleanups below, which look for their
' parent in bustetesta.
Sql = "delete from bustetesta where not exists"
Sql = Sql & " (select numerotransazione from Partitadoppia B where"
Sql = Sql & " b.numerotransazione= bustetesta.numerotransazione and bustetesta.idsedelocale = b.idsede"
Sql = Sql & " )"
EseguiSqlComm(Sql)

' Payment, detail and bustepagairpef rows are removed once their idbusta no longer exists in
' bustetesta.
Sql = "delete from bustetestapagamento where "
Sql = Sql & " not exists (select idbusta from bustetesta where bustetesta.idbusta = bustetestapagamento.idbusta)"
EseguiSqlComm(Sql)

Sql = "delete from bustedettaglio where "
Sql = Sql & " not exists (select idbusta from bustetesta where bustetesta.idbusta = bustedettaglio.idbusta)"
EseguiSqlComm(Sql)

Sql = "delete from bustepagairpef where not exists"
Sql = Sql & " (select idbusta from bustetesta where bustetesta.idbusta = bustepagairpef.idbusta)"
EseguiSqlComm(Sql)

' Purchase payments are removed when their idacquisto no longer exists in acquisti, which runs
' after the dated purchase delete above.
Sql = "delete from acquistipagamenti where not exists (select idacquisto from acquisti where acquistipagamenti.idacquisto = acquisti.idacquisto)    "
EseguiSqlComm(Sql)
End Sub
''' <summary>
''' Returns the idconto of the first conti row in project 10000001 whose idgruppocoge equals
''' C_Conto, or 0 when C_Conto is null or nothing matches.
''' </summary>
Public Function FId_contoOng(ByRef C_Conto As Object) As Double
FId_contoOng = 0
If IsNt(C_Conto) = True Then
Exit Function
End If
    Dim RR As ADODB.Recordset
    RR = New ADODB.Recordset
    RR.Open("select * from conti where idprogetto= 10000001 and idgruppocoge=" & NumeroSql(C_Conto), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
    If RR.EOF = False Then
        FId_contoOng = RR.Fields("idconto").Value
    End If
    RR.Close()
    RR = Nothing

End Function
''' <summary>
''' True only when the ElencoSediBilanci row with this id exists and its flag is True; a missing row
''' or a null id gives False. Overwrites the shared Ssql string.
''' </summary>
Public Function F_BilancioNo(ByRef id As Object) As Boolean
F_BilancioNo = False
If IsNt(id) = True Then
Exit Function
End If
    Dim rd1 As ADODB.Recordset
    Ssql = "select * from ElencoSediBilanci"
    Ssql = Ssql & " where"
    Ssql = Ssql & " id=" & NumeroSql(id)
    rd1 = New ADODB.Recordset
    rd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
    If rd1.EOF = False Then
    If rd1.Fields("flag").Value = True Then F_BilancioNo = True
    End If
    rd1.Close()
    rd1 = Nothing
End Function
''' <summary>
''' Same check as F_BilancioNo but run against the cn_temp connection, so the two results can differ
''' when the databases hold different flags.
''' </summary>
Public Function F_BilancioMdbNo(ByRef id As Object) As Boolean
F_BilancioMdbNo = False
If IsNt(id) = True Then
Exit Function
End If
    Dim rd1 As ADODB.Recordset
    Ssql = "select * from ElencoSediBilanci"
    Ssql = Ssql & " where"
    Ssql = Ssql & " id=" & NumeroSql(id)
    rd1 = New ADODB.Recordset
    rd1.Open(Ssql, cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

    If rd1.EOF = False Then
    If rd1.Fields("flag").Value = True Then F_BilancioMdbNo = True
    End If
    rd1.Close()
    rd1 = Nothing
End Function
''' <summary>
''' Finds the first gruppicogericlcee row for the macro account whose idcodice starts with IdGruppi,
''' ordered by idcodice, and returns its conto. For IdGruppi "12", the codes "12" and "1205" both
''' match and "12" wins. Returns "" on null input, no match or a null conto.
''' </summary>
Public Function F_Cee(ByRef IdGruppi As Object, ByRef IdMacro As Object) As String
F_Cee = ""
    Dim RR As ADODB.Recordset

If IsNt(IdGruppi) = True Then Exit Function
If IsNt(IdMacro) = True Then Exit Function
Ssql = "select * from gruppicogericlcee"
Ssql = Ssql & " where"
Ssql = Ssql & " idmacroconticoge=" & NumeroSql(IdMacro)
Ssql = Ssql & " and idcodice like '" & Replace(CStr(IdGruppi), "'", "''") & "%'"
Ssql = Ssql & " order by idcodice"
    RR = New ADODB.Recordset
    RR.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
    If RR.EOF = False Then
        If IsNt(RR.Fields("conto").Value) = False Then F_Cee = RR.Fields("conto").Value
    End If
    RR.Close()
    RR = Nothing

End Function
''' <summary>
''' Builds the next receipt number for a year. The first number of a year is the year times one
''' million plus 1, so 2024 with no receipts gives 2024000001. Otherwise the result is the year's
''' highest number plus 1, so 2024000017 leads to 2024000018.
''' </summary>
Public Function F_NumeroRicevuta(ByRef Anno As Object) As Double
On Error Resume Next
F_NumeroRicevuta = 0
If IsNt(Anno) = True Then Exit Function
Dim rRsc As ADODB.Recordset
    rRsc = New ADODB.Recordset
    rRsc.Open("select max(NrRicevuta) as Numero from donazioniincassi where year(datadonazione) = " & NumeroSql(Anno), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
    ' Leaves with 0 when the query could not be opened, because On Error Resume Next lets
    ' execution reach this check.
    If Err.Number <> 0 Then Exit Function
            If rRsc.EOF = True Then
                F_NumeroRicevuta = (Anno * 1000000) + 1

            Else
                ' MAX over no rows returns a single row holding null, so this branch, not the EOF
                ' one, handles a year without receipts.
                If IsNt(rRsc.Fields("numero").Value) = True Then
                F_NumeroRicevuta = (Anno * 1000000) + 1
                Else
                F_NumeroRicevuta = rRsc.Fields("numero").Value + 1

                End If

            End If
         rRsc.Close()
    rRsc = Nothing

End Function
''' <summary>
''' Tests the last character of the value's text form: 14 and "1238" give True, while 7 gives False.
''' Null, empty text and text ending in any other character give False, and errors are swallowed.
''' </summary>
Public Function F_Pari(ByRef numero As Object) As Boolean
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
''' Returns the IdSedeCompetenza recorded on the partitadoppia rows of this transaction and site,
''' defaulting to 1. The query groups by that column, so if the rows disagree the first group
''' returned is used.
''' </summary>
Public Function F_sedeCompetenza(ByRef N_Transazione As Object, ByRef idsede As Object) As Double
F_sedeCompetenza = 1
Dim rs As ADODB.Recordset
If IsNt(N_Transazione) = True Then Exit Function
If IsNt(idsede) = True Then Exit Function

rs = New ADODB.Recordset
    rs.Open("select idSedeCompetenza from partitadoppia where idsede = " & NumeroSql(idsede) & " and numerotransazione = " & NumeroSql(N_Transazione) & " group by idsedecompetenza", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
        F_sedeCompetenza = rs.Fields("IdSedeCompetenza").Value
        End If
        rs.Close()
    rs = Nothing
End Function
''' <summary>
''' Same pattern for IdSedeAmm, defaulting to 1.
''' </summary>
Public Function F_sedeAmm(ByRef N_Transazione As Object, ByRef idsede As Object) As Double
F_sedeAmm = 1
Dim rs As ADODB.Recordset
If IsNt(N_Transazione) = True Then Exit Function
If IsNt(idsede) = True Then Exit Function

rs = New ADODB.Recordset
    rs.Open("select idSedeamm from partitadoppia where idsede = " & NumeroSql(idsede) & " and numerotransazione = " & NumeroSql(N_Transazione) & " group by idsedeamm", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
        F_sedeAmm = rs.Fields("IdSedeAmm").Value
        End If
        rs.Close()
    rs = Nothing
End Function
''' <summary>
''' Same pattern for idProgettoRendiconto, defaulting to 10000001, the same project value
''' FId_contoOng filters on.
''' </summary>
Public Function F_ProgettoRendiconto(ByRef N_Transazione As Object, ByRef idsede As Object) As Double
F_ProgettoRendiconto = 10000001
Dim rs As ADODB.Recordset
If IsNt(N_Transazione) = True Then Exit Function
If IsNt(idsede) = True Then Exit Function

rs = New ADODB.Recordset
    rs.Open("select idProgettoRendiconto from partitadoppia where idsede = " & NumeroSql(idsede) & " and numerotransazione = " & NumeroSql(N_Transazione) & " group by idProgettoRendiconto", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
        F_ProgettoRendiconto = rs.Fields("idprogettorendiconto").Value
        End If
        rs.Close()
    rs = Nothing
End Function
''' <summary>
''' Returns the contact's nomesocietà, or "" when the id is null, no contact matches or the field is
''' null.
''' </summary>
Public Function RagioneSociale(ByRef idContatto As Object) As String
RagioneSociale = ""
If IsNt(idContatto) = True Then Exit Function
    Dim RR As ADODB.Recordset
    RR = New ADODB.Recordset
        RR.Open("select * from contatti where idcontatto = " & NumeroSql(idContatto), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RR.EOF = False Then
        If IsNt(RR.Fields("nomesocietà").Value) = False Then RagioneSociale = RR.Fields("nomesocietà").Value
        End If

        RR.Close()
    RR = Nothing
End Function
''' <summary>
''' Returns the contact's Badge text, with "" for a null id, a missing contact or a null badge.
''' </summary>
Public Function F_Badge(ByRef idContatto As Object) As String
F_Badge = ""
If IsNt(idContatto) = True Then Exit Function
    Dim RR As ADODB.Recordset
    RR = New ADODB.Recordset
        RR.Open("select * from contatti where idcontatto = " & NumeroSql(idContatto), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RR.EOF = False Then
        If IsNt(RR.Fields("Badge").Value) = False Then F_Badge = RR.Fields("Badge").Value
        End If
        RR.Close()
    RR = Nothing

End Function
''' <summary>
''' Reverse of F_Badge: returns the idContatto of the first contact carrying this badge, or 0.
''' Quotes in the badge are doubled so they match literally.
''' </summary>
Public Function F_IdBadge(ByRef Badge As Object) As Double
F_IdBadge = 0
If IsNt(Badge) = True Then Exit Function
    Dim RR As ADODB.Recordset
    RR = New ADODB.Recordset
        RR.Open("select * from contatti where badge = '" & Replace(CStr(Badge), "'", "''") & "'", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RR.EOF = False Then
        F_IdBadge = RR.Fields("idContatto").Value
        End If
        RR.Close()
    RR = Nothing

End Function
''' <summary>
''' Returns -1 when the site is the IdSedePrincipale of at least one AreeGeografiche row. Otherwise,
''' including for a null site, it returns the current value of CondividiSedi.
''' </summary>
Public Function F_Coordinamento(ByRef C_Sede As Object) As Double

F_Coordinamento = CondividiSedi
If IsNt(C_Sede) = True Then Exit Function

Dim Rs As ADODB.Recordset
Dim S As String

Rs = New ADODB.Recordset
    S = "select * from AreeGeografiche "
    S = S & " where IdSedePrincipale=" & NumeroSql(C_Sede)

    Rs.Open(S, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

If Rs.EOF = False Then
F_Coordinamento = -1
End If
    Rs.Close()


End Function
''' <summary>
''' Returns the IdSedePrincipale of the AreeGeografiche row for this site, or 0 when the site is
''' null or has no row.
''' </summary>
Public Function F_IdeSedePrincipale(ByRef C_Sede As Object) As Double
F_IdeSedePrincipale = 0
If IsNt(C_Sede) = True Then Exit Function
    Dim RR As ADODB.Recordset

    RR = New ADODB.Recordset
    Ssql = "select * from AreeGeografiche "
    Ssql = Ssql & " where IdSede =" & NumeroSql(C_Sede)

    RR.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RR.EOF = False Then
    F_IdeSedePrincipale = RR.Fields("IdSedePrincipale").Value
    End If
    RR.Close()

End Function
''' <summary>
''' Returns the IdStato of the progettitermine row, defaulting to 1 when the project is null or
''' absent, or when its state is null.
''' </summary>
Public Function F_Stato(ByRef C_Progetto As Object) As Double
Dim RR As ADODB.Recordset
    RR = New ADODB.Recordset

F_Stato = 1
If IsNt(C_Progetto) = True Then Exit Function
    Ssql = "select * from progettitermine "
    Ssql = Ssql & " where id =" & NumeroSql(C_Progetto)

    RR.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RR.EOF = False Then
            If IsNt(RR.Fields("IdStato").Value) = False Then F_Stato = RR.Fields("IdStato").Value
        End If
    RR.Close()

End Function
''' <summary>
''' Contact counterpart of F_Stato: returns IdStato from contatti, defaulting to 1 in the same
''' cases.
''' </summary>
Public Function F_StatoContatto(ByRef C_Contatto As Object) As Double
Dim RR As ADODB.Recordset
    RR = New ADODB.Recordset

F_StatoContatto = 1
If IsNt(C_Contatto) = True Then Exit Function
    Ssql = "select * from contatti"
    Ssql = Ssql & " where idcontatto =" & NumeroSql(C_Contatto)

    RR.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RR.EOF = False Then
        If IsNt(RR.Fields("IdStato").Value) = False Then F_StatoContatto = RR.Fields("IdStato").Value
        End If
    RR.Close()

End Function
''' <summary>
''' Reads the IdMacro column of the OrdineBilancio row whose IDMacroContiCoge matches and returns it
''' as text. A null input or a missing row returns "0".
''' </summary>
Public Function F_OrdineBilancio(ByRef IdMacro As Object) As String
F_OrdineBilancio = 0
If IsNt(IdMacro) = True Then Exit Function
    Dim RR As ADODB.Recordset
    RR = New ADODB.Recordset
        RR.Open("select * from OrdineBilancio where IDMacroContiCoge= " & NumeroSql(IdMacro), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RR.EOF = False Then
        If IsNt(RR.Fields("IdMacro").Value) = False Then F_OrdineBilancio = RR.Fields("IdMacro").Value
        End If

        RR.Close()
    RR = Nothing

End Function
''' <summary>
''' Returns conto from the gruppicogericlcee row for this macro account whose idcodice matches the
''' LIKE pattern produced by Controlla_Likestringa. Unlike F_Cee, no % is appended here and no
''' ordering is applied. Returns "" on null input or no match.
''' </summary>
Public Function F_ContoBilancio(ByRef IdMacro As Object, ByRef IdCodice As Object) As String
F_ContoBilancio = ""
If IsNt(IdMacro) = True Then Exit Function
If IsNt(IdCodice) = True Then Exit Function
    Dim RR As ADODB.Recordset
    RR = New ADODB.Recordset
        RR.Open("select * from gruppicogericlcee where idmacroconticoge= " & NumeroSql(IdMacro) & " and idcodice like '" & Controlla_Likestringa(IdCodice) & "'", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RR.EOF = False Then
        If IsNt(RR.Fields("conto").Value) = False Then F_ContoBilancio = RR.Fields("conto").Value
        End If

        RR.Close()
    RR = Nothing

End Function
End Module
