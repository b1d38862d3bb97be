' Looks up single values in the accounting database for the rest of the program: account and
' balance-sheet codes and flags, the next receipt number, the seat and project a transaction was
' posted to, contact details and states, and ids tied to a project's open donations. Most
' functions follow the same path. They pass the argument to IsNt and return a fixed default if it
' is flagged. Otherwise they build SQL with numeric arguments run through Val or text arguments
' with quotes doubled, open a keyset recordset on the global connection cn, read only the first
' row if there is one, and close the recordset. Several functions build their query in the shared
' module-level sSql string, so a call overwrites whatever the previous one left there.
Partial Module funzioni_leggi_conto_fornitori
    ''' <summary>
    ''' Scratch SQL text shared by several functions; each one rebuilds it from scratch before
    ''' opening, so no value carries over between calls.
    ''' </summary>
    Dim sSql As String
    Dim sqll As String
    '
    Dim C_Temp1 As Double
    Dim C_Temp2 As Double
    Dim C_Temp3 As Double
    '
    Public ArraySediStati() As Integer
    Public NumArrS As Integer
    '
    Public FiltroConto As String
    '
    Public Function FId_contoOng(ByRef C_Conto) As Double
        '
        Dim rsId As ADODB.Recordset
        '
        FId_contoOng = 0
        '
        If IsNt(C_Conto) = True Then Exit Function
        '
        rsId = New ADODB.Recordset
        '
        With rsId
            ' Finds the account whose idgruppocoge is the given group, only among accounts of
            ' project 10000001 (the same project id F_ProgettoRendiconto returns by default). Val
            ' turns the argument into a number, so "12abc" queries group 12 and non-numeric text
            ' queries group 0. Returns 0 when nothing matches.
            .Open("select * from conti where idprogetto= 10000001 and idgruppocoge=" & Val(C_Conto), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            '
            If .EOF = False Then 'VERIFICO SE LETTO qualcosa
                '
                FId_contoOng = .Fields("idconto").Value
                '
            End If
            '
            .Close()
            '
        End With
        '
        rsId = Nothing
        '
    End Function
    ''' <summary>
    ''' Returns True only when the ElencoSediBilanci row with this id exists and its flag is True; a
    ''' missing row or a False flag both give False.
    ''' </summary>
    Public Function F_BilancioNo(ByRef id) As Boolean
        '
        Dim rsConto As ADODB.Recordset
        '
        F_BilancioNo = False
        '
        If IsNt(id) = True Then Exit Function
        '
        sSql = "select * from ElencoSediBilanci"
        sSql = sSql & " where"
        sSql = sSql & " id=" & Val(id)
        '
        rsConto = New ADODB.Recordset
        ' Reads through the main connection cn; F_BilancioMdbNo runs the identical query on
        ' cn_temp.
        rsConto.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        '
        If rsConto.EOF = False Then 'VERIFICO SE LETTO qualcosa
            If rsConto.Fields("flag").Value = True Then
                F_BilancioNo = True
            End If
        End If
        '
        rsConto.Close()
        rsConto = Nothing
        '
    End Function
    ''' <summary>
    ''' Same check as F_BilancioNo, but against the ElencoSediBilanci table reached through cn_temp,
    ''' so the two can give different answers for the same id.
    ''' </summary>
    Public Function F_BilancioMdbNo(ByRef id) As Boolean
        '
        Dim rsConto As ADODB.Recordset
        '
        F_BilancioMdbNo = False
        '
        If IsNt(id) = True Then Exit Function
        '
        sSql = "select * from ElencoSediBilanci"
        sSql = sSql & " where"
        sSql = sSql & " id=" & Val(id)
        '
        rsConto = New ADODB.Recordset
        ' The only query in this module opened on cn_temp instead of cn.
        rsConto.Open(sSql, cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        '
        If rsConto.EOF = False Then 'VERIFICO SE LETTO qualcosa
            If rsConto.Fields("flag").Value = True Then
                F_BilancioMdbNo = True
            End If
        End If
        '
        rsConto.Close()
        rsConto = Nothing
        '
    End Function
    ''' <summary>
    ''' Returns the conto of the first gruppicogericlcee row for this macro account whose idcodice
    ''' starts with IdGruppi, or an empty string when either argument is flagged or nothing matches.
    ''' </summary>
    Public Function F_Cee(ByRef IdGruppi, ByRef IdMacro) As String
        '
        Dim rsC As ADODB.Recordset
        '
        rsC = Nothing
        '
        F_Cee = ""
        '
        If IsNt(IdGruppi) = True Then Exit Function
        '
        If IsNt(IdMacro) = True Then Exit Function 'idmacroconticoge
        '
        sSql = "select * from gruppicogericlcee"
        sSql = sSql & " where"
        sSql = sSql & " idmacroconticoge=" & Val(IdMacro)
        ' The trailing % makes this a prefix match, and doubling single quotes keeps a value such
        ' as ab'c inside the literal as 'ab''c%'.
        sSql = sSql & " and idcodice like '" & Replace(IdGruppi, "'", "''") & "%'"
        ' Sorting by idcodice decides which of several prefix matches wins: for prefix "12", the
        ' codes "12", "120" and "1234" sort with "12" first, so its conto is returned.
        sSql = sSql & " order by idcodice"
        '
        rsC = New ADODB.Recordset
        rsC.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        '
        If rsC.EOF = False Then 'VERIFICO SE LETTO qualcosa
            F_Cee = rsC.Fields("conto").Value
        End If
        '
        rsC.Close()
        rsC = Nothing
        '
    End Function
    ''' <summary>
    ''' Computes the next receipt number for a year from the highest NrRicevuta among that year's
    ''' donations. Numbers start at Anno * 1000000 + 1, so Anno 24 gives 24000001, and later
    ''' receipts follow the existing maximum, so 24000007 leads to 24000008.
    ''' </summary>
    Public Function F_NumeroRicevuta(ByRef Anno) As Double
        ' With errors suppressed, a failed Open is caught by the Err check below and the function
        ' returns 0 instead of a receipt number.
        On Error Resume Next
        '
        Dim rsConto As ADODB.Recordset
        '
        F_NumeroRicevuta = 0
        '
        If IsNt(Anno) = True Then Exit Function
        '
        rsConto = New ADODB.Recordset
        '
        rsConto.Open("select max(NrRicevuta) as Numero from donazioniincassi where year(datadonazione) = " & Val(Anno), cn, 3, 3)
        If Err.Number <> 0 Then Exit Function
        If rsConto.EOF = True Then
            F_NumeroRicevuta = (Anno * 1000000) + 1
        Else
            ' An aggregate over no rows still returns one row whose value is Null, so this branch,
            ' not the EOF one, normally starts the numbering for a new year.
            If IsNt(rsConto.Fields("numero").Value) = True Then
                F_NumeroRicevuta = (Anno * 1000000) + 1
            Else
                ' The increment follows the stored maximum and does not check that the result
                ' stays inside this year's million-wide block.
                F_NumeroRicevuta = rsConto.Fields("numero").Value + 1
            End If
        End If
        '
        rsConto.Close()
        rsConto = Nothing
        '
    End Function
    ''' <summary>
    ''' Decides evenness from the last character of the value's text form: 14 or "14" gives True, 13
    ''' gives False, and a flagged input returns False. Non-numeric text ending in an even digit,
    ''' such as "A2", also gives True.
    ''' </summary>
    Public Function F_Pari(ByRef numero) As Boolean
        On Error Resume Next
        '
        F_Pari = False
        '
        If IsNt(numero) = True Then Exit Function
        '
        If Right(numero, 1) = "0" Then F_Pari = True
        If Right(numero, 1) = "2" Then F_Pari = True
        If Right(numero, 1) = "4" Then F_Pari = True
        If Right(numero, 1) = "6" Then F_Pari = True
        If Right(numero, 1) = "8" Then F_Pari = True
        '
    End Function
    ''' <summary>
    ''' Returns the seat of competence recorded on the double-entry lines of one transaction in one
    ''' seat, or 1 when an input is flagged or nothing is found.
    ''' </summary>
    Public Function F_sedeCompetenza(ByRef N_Transazione, ByRef idsede) As Double
        '
        Dim rsConto As ADODB.Recordset
        '
        F_sedeCompetenza = 1
        '
        If IsNt(N_Transazione) = True Then Exit Function
        If IsNt(idsede) = True Then Exit Function 'ESCO SE è NULLO
        '
        rsConto = New ADODB.Recordset
        ' Grouping collapses the transaction's many lines to one row per distinct
        ' idSedeCompetenza; if there are several, only the first row the database returns is used,
        ' since no order is given.
        rsConto.Open("select idSedeCompetenza from partitadoppia where idsede = " & Val(idsede) & " and numerotransazione = " & Val(N_Transazione) & " group by idsedecompetenza", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        '
        If rsConto.EOF = False Then 'VERIFICO SE LETTO qualcosa
            F_sedeCompetenza = rsConto.Fields("IdSedeCompetenza").Value
        End If
        '
        rsConto.Close()
        rsConto = Nothing
        '
    End Function
    ''' <summary>
    ''' Same lookup as F_sedeCompetenza, returning the transaction's administrative seat idSedeAmm,
    ''' with 1 as the default.
    ''' </summary>
    Public Function F_sedeAmm(ByRef N_Transazione, ByRef idsede) As Double
        '
        Dim rsConto As ADODB.Recordset
        '
        F_sedeAmm = 1
        '
        If IsNt(N_Transazione) = True Then Exit Function
        If IsNt(idsede) = True Then Exit Function 'ESCO SE è NULLO
        '
        rsConto = New ADODB.Recordset
        rsConto.Open("select idSedeamm from partitadoppia where idsede = " & Val(idsede) & " and numerotransazione = " & Val(N_Transazione) & " group by idsedeamm", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        '
        If rsConto.EOF = False Then 'VERIFICO SE LETTO qualcosa
            F_sedeAmm = rsConto.Fields("IdSedeAmm").Value
        End If
        '
        rsConto.Close()
        rsConto = Nothing
        '
    End Function
    ''' <summary>
    ''' Same pattern for the reporting project of a transaction, defaulting to project 10000001 when
    ''' an input is flagged or no lines are found.
    ''' </summary>
    Public Function F_ProgettoRendiconto(ByRef N_Transazione, ByRef idsede) As Double
        '
        Dim rsConto As ADODB.Recordset
        '
        F_ProgettoRendiconto = 10000001
        '
        If IsNt(N_Transazione) = True Then Exit Function
        If IsNt(idsede) = True Then Exit Function 'ESCO SE è NULLO
        '
        rsConto = New ADODB.Recordset
        rsConto.Open("select idProgettoRendiconto from partitadoppia where idsede = " & Val(idsede) & " and numerotransazione = " & Val(N_Transazione) & " group by idProgettoRendiconto", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        '
        If rsConto.EOF = False Then 'VERIFICO SE LETTO qualcosa
            F_ProgettoRendiconto = rsConto.Fields("idprogettorendiconto").Value
        End If
        '
        rsConto.Close()
        rsConto = Nothing
        '
    End Function
    Public Function RagioneSociale(ByRef idContatto) As String
        '
        Dim rsR As ADODB.Recordset
        '
        RagioneSociale = ""
        '
        If IsNt(idContatto) = True Then Exit Function
        '
        rsR = New ADODB.Recordset
        rsR.Open("select * from contatti where idcontatto = " & Val(idContatto), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        '
        If rsR.EOF = False Then 'VERIFICO SE LETTO qualcosa
            ' An empty string means a Null idContatto, no matching contact or a Null company name.
            If IsNt(rsR.Fields("nomesocietà").Value) = False Then RagioneSociale = rsR.Fields("nomesocietà").Value
        End If
        '
        rsR.Close()
        rsR = Nothing
        '
    End Function
    ''' <summary>
    ''' Returns the badge text of the contact, or an empty string when the id is flagged, no contact
    ''' matches or the badge is Null.
    ''' </summary>
    Public Function F_Badge(ByRef idContatto) As String
        '
        Dim rsR As ADODB.Recordset
        '
        F_Badge = ""
        '
        If IsNt(idContatto) = True Then Exit Function
        '
        rsR = New ADODB.Recordset
        rsR.Open("select * from contatti where idcontatto = " & Val(idContatto), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        '
        If rsR.EOF = False Then 'VERIFICO SE LETTO qualcosa
            If IsNt(rsR.Fields("Badge").Value) = False Then F_Badge = rsR.Fields("Badge").Value
        End If
        '
        rsR.Close()
        rsR = Nothing
        '
    End Function
    ''' <summary>
    ''' Reverse of F_Badge: finds a contact by exact badge text and returns its idContatto, or 0
    ''' when the badge is flagged or unknown.
    ''' </summary>
    Public Function F_IdBadge(ByRef Badge) As Double
        '
        Dim rsR As ADODB.Recordset
        '
        F_IdBadge = 0
        '
        If IsNt(Badge) = True Then Exit Function
        '
        rsR = New ADODB.Recordset
        ' Quotes are doubled so a badge such as ab'c matches as 'ab''c'; when several contacts
        ' share a badge, the first row returned wins.
        rsR.Open("select * from contatti where badge = '" & Replace(Badge, "'", "''") & "'", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        '
        If rsR.EOF = False Then 'VERIFICO SE LETTO qualcosa
            F_IdBadge = rsR.Fields("idContatto").Value
        End If
        '
        rsR.Close()
        rsR = Nothing
        '
    End Function
    ''' <summary>
    ''' Starts from the global CondividiSedi value and replaces it only when the seat has at least
    ''' one AreeGeograficheSede row; a match sets the Double result to True, which VB converts to
    ''' -1.
    ''' </summary>
    Public Function F_Coordinamento(ByRef C_Sede) As Double
        '
        Dim rsCoor As ADODB.Recordset
        Dim Query As String
        '
        F_Coordinamento = CondividiSedi
        '
        If IsNt(C_Sede) = True Then Exit Function
        '
        rsCoor = New ADODB.Recordset
        '
        Query = "select * from AreeGeograficheSede "
        Query = Query & " where IdSede=" & Val(C_Sede)
        '
        rsCoor.Open(Query, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        '
        If rsCoor.EOF = False Then F_Coordinamento = True
        '
        rsCoor.Close()
        '
    End Function
    ''' <summary>
    ''' Returns the IdSedePrincipale of the seat's AreeGeografiche row, or 0 when the seat is
    ''' flagged or has no row.
    ''' </summary>
    Public Function F_IdeSedePrincipale(ByRef C_Sede) As Double
        '
        Dim rsCoor As ADODB.Recordset
        '
        F_IdeSedePrincipale = 0
        '
        If IsNt(C_Sede) = True Then Exit Function
        '
        rsCoor = New ADODB.Recordset
        '
        sSql = "select * from AreeGeografiche "
        sSql = sSql & " where IdSede =" & Val(C_Sede)
        '
        rsCoor.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        '
        If rsCoor.EOF = False Then F_IdeSedePrincipale = rsCoor.Fields("IdSedePrincipale").Value
        '
        rsCoor.Close()
        '
    End Function
    ''' <summary>
    ''' Returns the IdStato of the progettitermine row with this id, defaulting to 1 when the id is
    ''' flagged, the row is missing or its state is Null.
    ''' </summary>
    Public Function F_Stato(ByRef C_Progetto) As Double
        '
        Dim rsC As ADODB.Recordset
        '
        rsC = New ADODB.Recordset
        '
        F_Stato = 1
        '
        If IsNt(C_Progetto) = True Then Exit Function
        '
        sSql = "select * from progettitermine "
        sSql = sSql & " where id =" & Val(C_Progetto)
        '
        rsC.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        '
        If rsC.EOF = False Then If IsNt(rsC.Fields("IdStato").Value) = False Then F_Stato = rsC.Fields("IdStato").Value
        '
        rsC.Close()
        '
    End Function
    ''' <summary>
    ''' Same as F_Stato but reads IdStato from the contacts table, again with 1 as the default.
    ''' </summary>
    Public Function F_StatoContatto(ByRef C_Contatto) As Double
        '
        Dim rsC As ADODB.Recordset
        '
        rsC = New ADODB.Recordset
        '
        F_StatoContatto = 1
        '
        If IsNt(C_Contatto) = True Then Exit Function
        '
        sSql = "select * from contatti"
        sSql = sSql & " where idcontatto =" & Val(C_Contatto)
        '
        rsC.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        '
        If rsC.EOF = False Then If IsNt(rsC.Fields("IdStato").Value) = False Then F_StatoContatto = rsC.Fields("IdStato").Value
        '
        rsC.Close()
        '
    End Function
    ''' <summary>
    ''' Looks up IdMacro in OrdineBilancio for a macro account; the result is a String, so the
    ''' default 0 is returned as the text "0".
    ''' </summary>
    Public Function F_OrdineBilancio(ByRef IdMacro) As String
        Dim rsC As ADODB.Recordset
        '
        F_OrdineBilancio = 0
        '
        If IsNt(IdMacro) = True Then Exit Function
        'E' UNA TABELLA DI APPOGGIO NON SERVE INFO SU CHIAVE DI PROGETTO
        rsC = New ADODB.Recordset
        '
        rsC.Open("select * from OrdineBilancio where IDMacroContiCoge= " & Val(IdMacro), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        '
        If rsC.EOF = False Then If IsNt(rsC.Fields("IdMacro").Value) = False Then F_OrdineBilancio = rsC.Fields("IdMacro").Value
        '
        rsC.Close()
        rsC = Nothing
        '
    End Function
    ''' <summary>
    ''' Returns the conto of gruppicogericlcee for a macro account and code. No % is appended here,
    ''' unlike F_Cee, so which codes match depends on the pattern that Controlla_Likestringa
    ''' returns.
    ''' </summary>
    Public Function F_ContoBilancio(ByRef IdMacro, ByRef IdCodice) As String
        Dim rsC As ADODB.Recordset
        '
        F_ContoBilancio = ""
        '
        If IsNt(IdMacro) = True Then Exit Function
        If IsNt(IdCodice) = True Then Exit Function
        'E' UNA TABELLA DI APPOGGIO NON SERVE INFO SU CHIAVE DI PROGETTO
        rsC = New ADODB.Recordset
        '
        rsC.Open("select * from gruppicogericlcee where idmacroconticoge= " & Val(IdMacro) & " and idcodice like '" & Controlla_Likestringa(IdCodice) & "'", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        '
        If rsC.EOF = False Then If IsNt(rsC.Fields("conto").Value) = False Then F_ContoBilancio = rsC.Fields("conto").Value
        '
        rsC.Close()
        rsC = Nothing
        '
    End Function
    ''' <summary>
    ''' The argument is matched against conti.idconto, and the account's ContoReport is returned, or
    ''' an empty string when it is missing or Null.
    ''' </summary>
    Public Function F_ContoReport(ByRef IdMacro) As String
        Dim rsC As ADODB.Recordset
        '
        F_ContoReport = ""
        '
        If IsNt(IdMacro) = True Then Exit Function
        'E' UNA TABELLA DI APPOGGIO NON SERVE INFO SU CHIAVE DI PROGETTO
        rsC = New ADODB.Recordset
        '
        rsC.Open("select * from conti where idconto= " & Val(IdMacro), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        '
        If rsC.EOF = False Then If IsNt(rsC.Fields("ContoReport").Value) = False Then F_ContoReport = rsC.Fields("ContoReport").Value
        '
        rsC.Close()
        rsC = Nothing
        '
    End Function
    ''' <summary>
    ''' Returns the first positive iddestinatario among the project's open donations, or 0. Grouping
    ''' leaves one row per distinct recipient, and with no order given the first one the database
    ''' returns is used.
    ''' </summary>
    Public Function F_idDestinatario(ByRef C_Progetto) As Double
        Dim rsC As ADODB.Recordset
        '
        F_idDestinatario = 0
        '
        If IsNt(C_Progetto) = True Then Exit Function
        '
        rsC = New ADODB.Recordset
        '
        rsC.Open("select iddestinatario from donazioniaperte where iddestinatario > 0 and idprogetto = " & Val(C_Progetto) & " group by iddestinatario", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        '
        If rsC.EOF = False Then
            If IsNt(rsC.Fields("iddestinatario").Value) = False Then
                F_idDestinatario = rsC.Fields("iddestinatario").Value
            End If
        End If
        '
        rsC.Close()
        rsC = Nothing
        '
    End Function
    ''' <summary>
    ''' Same lookup as F_idDestinatario for the referent: the first positive idReferente on the
    ''' project's open donations, or 0.
    ''' </summary>
    Public Function F_idReferente(ByRef C_Progetto) As Double
        Dim rsC As ADODB.Recordset
        '
        F_idReferente = 0
        '
        If IsNt(C_Progetto) = True Then Exit Function
        '
        rsC = New ADODB.Recordset
        '
        rsC.Open("select idReferente from donazioniaperte where idReferente > 0 and idprogetto = " & Val(C_Progetto) & " group by idReferente", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        '
        If rsC.EOF = False Then
            If IsNt(rsC.Fields("idReferente").Value) = False Then
                F_idReferente = rsC.Fields("idReferente").Value
            End If
        End If
        '
        rsC.Close()
        rsC = Nothing
        '
    End Function
    ''' <summary>
    ''' Same lookup for the correspondent: the first positive idCorrispondente on the project's open
    ''' donations, or 0.
    ''' </summary>
    Public Function F_idCorrispondente(ByRef C_Progetto) As Double
        Dim rsC As ADODB.Recordset
        '
        F_idCorrispondente = 0
        '
        If IsNt(C_Progetto) = True Then Exit Function
        '
        rsC = New ADODB.Recordset
        '
        rsC.Open("select idCorrispondente from donazioniaperte where idcorrispondente > 0 and idprogetto = " & Val(C_Progetto) & " group by idcorrispondente", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        '
        If rsC.EOF = False Then
            If IsNt(rsC.Fields("IdCorrispondente").Value) = False Then
                F_idCorrispondente = rsC.Fields("IdCorrispondente").Value
            End If
        End If
        '
        rsC.Close()
        rsC = Nothing
        '
    End Function
    ''' <summary>
    ''' Same lookup for the account: the first positive idConto used by the project's open
    ''' donations, or 0 when there is none.
    ''' </summary>
    Public Function F_idProventiSad(ByRef C_Progetto) As Double
        Dim rsP As ADODB.Recordset
        '
        F_idProventiSad = 0
        '
        If IsNt(C_Progetto) = True Then Exit Function
        '
        rsP = New ADODB.Recordset
        '
        rsP.Open("select idConto from donazioniaperte where idConto > 0 and idprogetto = " & Val(C_Progetto) & " group by idConto", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        '
        If rsP.EOF = False Then
            If IsNt(rsP.Fields("idconto").Value) = False Then
                F_idProventiSad = rsP.Fields("idconto").Value
            End If
        End If
        '
        rsP.Close()
        rsP = Nothing
        '
    End Function
End Module
