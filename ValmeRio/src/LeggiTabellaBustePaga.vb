' Looks up numeric account ids (mostly idconto-style columns) for payroll postings, one row per
' call, over the shared ADODB connection cn. The FF_ functions take a contact id and turn it into
' a registry type id with F_IdTipoAnagrafica. Most then read one column of the
' TipoAnagraficaCPartite row with that id; FF_CAppoggio and FF_CNoteSpese instead pick a
' bustetabellacontiutili row by type. The F_Conto functions take no argument and read idconto from
' one fixed row, and each function starts its result at 0 and opens, reads and closes its own
' recordset. FF_IdAltriFondiE and FF_AltriFondiP fall back to FF_InpsE and FF_InpsP, and
' FF_IdGAltriFondiE passes the first of these through Conto_Collegato.
Imports ADODB.CursorTypeEnum
Imports ADODB.LockTypeEnum

''' <summary>
''' Every function here follows the same shape: a local recordset, a default of 0, one query, a
''' guarded read of the first row, then Close and release. None of them keeps state between calls,
''' so they can be called in any order; a call runs once per value needed, so repeated lookups cost
''' repeated queries.
''' </summary>
Module LeggiTabellaBustePaga
    ''' <summary>
    ''' Returns Idcontonpw from the first BustePagaVellalorTabellaBase row whose CampoNpw matches
    ''' the pattern, or 0 when no row matches or IsNt flags the value.
    ''' </summary>
    Public Function FF_L66(ByRef idContatto As Double) As Double
        Dim LeggiTabella As New ADODB.Recordset
        ' The query is assembled into the shared sql variable, one clause per line joined with
        ' vbCrLf, so any earlier content of sql is replaced by this call.
        sql = "Select "
        sql = sql & vbCrLf & " *"
        sql = sql & vbCrLf & " from BustePagaVellalorTabellaBase "
        ' In LIKE, % matches any run of characters, so the pattern needs a leading L, a 66
        ' somewhere after it and a trailing 2014; for example 'L-66-2014' and 'L66X2014' both
        ' match. With no ORDER BY, the row read when several match is whichever the provider
        ' returns first.
        sql = sql & vbCrLf & " where CampoNpw like 'L%66%2014'"

        ' Assigning the function name sets the return value up front, so every path that skips the
        ' read below still returns 0.
        FF_L66 = 0

        LeggiTabella.Open(sql, cn, adOpenKeyset, adLockPessimistic)
        ' AndAlso stops before touching Fields when EOF is True, because ADODB raises an error
        ' when a field is read with no current row.
        If LeggiTabella.EOF = False AndAlso IsNt(LeggiTabella.Fields("Idcontonpw").Value) = False Then
            FF_L66 = LeggiTabella.Fields("Idcontonpw").Value
        End If
        ' The recordset is closed before the reference is dropped so its cursor and locks on the
        ' table are released at this point rather than later.
        LeggiTabella.Close()
        LeggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns the IdIrpef column of the TipoAnagraficaCPartite row whose id is the contact's
    ''' registry type, or 0 when IsNt flags the contact or no such row exists.
    ''' </summary>
    Public Function FF_Irpef(ByRef idContatto As Double) As Double
        sql = "Select "
        sql = sql & vbCrLf & " *"
        sql = sql & vbCrLf & " from BustePagaVellalorTabellaBase "
        sql = sql & vbCrLf & " where CampoNpw like 'L%66%2014'"

        Dim leggiTabella As New ADODB.Recordset

        FF_Irpef = 0
        ' Leaving here returns the 0 already set, and no query is run for a contact IsNt rejects.
        If IsNt(idContatto) Then Exit Function

        Dim idTipo As Double

        ' The lookup goes in two steps: contact id to registry type id here, then type id to the
        ' TipoAnagraficaCPartite row below.
        idTipo = F_IdTipoAnagrafica(idContatto)

        ' The type id is concatenated straight into the SQL text, so a type of 19 gives the query
        ' "select * from TipoAnagraficaCPartite where id =19".
        leggiTabella.Open("select * from TipoAnagraficaCPartite where id =" & idTipo, cn, adOpenKeyset, adLockPessimistic)

        If leggiTabella.EOF = False Then
            ' Only the first row is read; the id filter is expected to match at most one row.
            FF_Irpef = leggiTabella.Fields("IdIrpef").Value
        End If
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Chooses one of two bustetabellacontiutili rows by the contact's registry type and returns
    ''' that row's idconto, or 0 when IsNt flags the contact, the row is missing or its idconto is
    ''' flagged.
    ''' </summary>
    Public Function FF_CAppoggio(ByRef idContatto As Double) As Double
        Dim leggiTabella As New ADODB.Recordset

        FF_CAppoggio = 0

        If IsNt(idContatto) Then Exit Function

        Dim idTipo As Double

        idTipo = F_IdTipoAnagrafica(idContatto)

        ' Types 19 and 7 select row 35, and every other type, including the explicit cases 4 and
        ' 5, selects row 34; for example a type 7 contact gets the idconto stored in row 35, a
        ' type 12 contact the one in row 34.
        Select Case idTipo
            Case 19
                sql = "select * from bustetabellacontiutili where id =35"
            Case 4
                sql = "select * from bustetabellacontiutili where id =34"
            Case 5
                sql = "select * from bustetabellacontiutili where id =34"
            Case 7
                sql = "select * from bustetabellacontiutili where id =35"
            Case Else
                sql = "select * from bustetabellacontiutili where id =34"
        End Select

        ' The query text left in the shared sql variable by the Select Case is what is opened
        ' here, so the Select Case must run first.
        leggiTabella.Open(sql, cn, adOpenKeyset, adLockPessimistic)

        If leggiTabella.EOF = False Then
            ' The field is checked with IsNt before being assigned to the Double result, so a
            ' flagged value leaves the result at 0.
            If IsNt(leggiTabella.Fields("idconto").Value) = False Then
                FF_CAppoggio = leggiTabella.Fields("idconto").Value
            End If

        End If
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Works like FF_CAppoggio but with row 36 in place of row 35: types 19 and 7 read idconto from
    ''' row 36 and all other types read row 34.
    ''' </summary>
    Public Function FF_CNoteSpese(ByRef idContatto As Double) As Double
        Dim leggiTabella As New ADODB.Recordset

        FF_CNoteSpese = 0


        Dim idTipo As Double

        ' The contact's type id is the only thing that decides which row is read.
        idTipo = F_IdTipoAnagrafica(idContatto)

        ' For example a type 19 contact gets the idconto of row 36, while a type 5 contact falls
        ' into the row 34 case.
        Select Case idTipo
            Case 19
                sql = "select * from bustetabellacontiutili where id =36"
            Case 4
                sql = "select * from bustetabellacontiutili where id =34"
            Case 5
                sql = "select * from bustetabellacontiutili where id =34"
            Case 7
                sql = "select * from bustetabellacontiutili where id =36"
            Case Else
                sql = "select * from bustetabellacontiutili where id =34"
        End Select

        leggiTabella.Open(sql, cn, adOpenKeyset, adLockPessimistic)

        If leggiTabella.EOF = False Then
            If IsNt(leggiTabella.Fields("idconto").Value) = False Then
                FF_CNoteSpese = leggiTabella.Fields("idconto").Value
            End If

        End If
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns the IdIrpefReg column of the TipoAnagraficaCPartite row for the contact's registry
    ''' type, using the same guard, two-step lookup and 0 default as FF_Irpef.
    ''' </summary>
    Public Function FF_IrpefReg(ByRef idContatto As Double) As Double
        Dim leggiTabella As New ADODB.Recordset

        FF_IrpefReg = 0
        If IsNt(idContatto) Then Exit Function

        Dim idTipo As Double

        idTipo = F_IdTipoAnagrafica(idContatto)

        leggiTabella.Open("select * from TipoAnagraficaCPartite where id =" & idTipo, cn, adOpenKeyset, adLockPessimistic)

        If leggiTabella.EOF = False Then
            FF_IrpefReg = leggiTabella.Fields("IdIrpefReg").Value
        End If
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns the IdIrpefCom column of the same TipoAnagraficaCPartite row; only the column name
    ''' differs from FF_IrpefReg.
    ''' </summary>
    Public Function FF_IrpefCom(ByRef idContatto As Double) As Double
        Dim leggiTabella As New ADODB.Recordset

        FF_IrpefCom = 0
        If IsNt(idContatto) Then Exit Function

        Dim idTipo As Double

        idTipo = F_IdTipoAnagrafica(idContatto)

        leggiTabella.Open("select * from TipoAnagraficaCPartite where id =" & idTipo, cn, adOpenKeyset, adLockPessimistic)

        If leggiTabella.EOF = False Then
            FF_IrpefCom = leggiTabella.Fields("IdIrpefCom").Value
        End If
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns the IdInpsP column of the contact's TipoAnagraficaCPartite row; FF_AltriFondiP falls
    ''' back to this value.
    ''' </summary>
    Public Function FF_InpsP(ByRef idContatto As Double) As Double
        Dim leggiTabella As New ADODB.Recordset

        FF_InpsP = 0
        If IsNt(idContatto) Then Exit Function

        Dim idTipo As Double

        idTipo = F_IdTipoAnagrafica(idContatto)

        leggiTabella.Open("select * from TipoAnagraficaCPartite where id =" & idTipo, cn, adOpenKeyset, adLockPessimistic)

        If leggiTabella.EOF = False Then
            FF_InpsP = leggiTabella.Fields("IdInpsP").Value
        End If
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns the IdInailP column of the contact's TipoAnagraficaCPartite row, or 0 when the
    ''' contact is flagged by IsNt or the row is missing.
    ''' </summary>
    Public Function FF_InailP(ByRef idContatto As Double) As Double
        Dim leggiTabella As New ADODB.Recordset

        FF_InailP = 0
        If IsNt(idContatto) Then Exit Function

        Dim idTipo As Double

        idTipo = F_IdTipoAnagrafica(idContatto)

        leggiTabella.Open("select * from TipoAnagraficaCPartite where id =" & idTipo, cn, adOpenKeyset, adLockPessimistic)

        If leggiTabella.EOF = False Then
            FF_InailP = leggiTabella.Fields("IdInailP").Value
        End If
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns the IdCInpsE column, with the C after Id, of the contact's TipoAnagraficaCPartite
    ''' row; FF_IdAltriFondiE falls back to this value.
    ''' </summary>
    Public Function FF_InpsE(ByRef idContatto As Double) As Double
        Dim leggiTabella As New ADODB.Recordset
        FF_InpsE = 0
        If IsNt(idContatto) Then Exit Function

        Dim idTipo As Double

        idTipo = F_IdTipoAnagrafica(idContatto)

        leggiTabella.Open("select * from TipoAnagraficaCPartite where id =" & idTipo, cn, adOpenKeyset, adLockPessimistic)

        If leggiTabella.EOF = False Then
            FF_InpsE = leggiTabella.Fields("IdCInpsE").Value
        End If
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns the IdGInpsE column of the contact's TipoAnagraficaCPartite row, or 0 when no row
    ''' exists for the type.
    ''' </summary>
    Public Function FF_GInpsE(ByRef idContatto As Double) As Double
        Dim leggiTabella As New ADODB.Recordset
        FF_GInpsE = 0
        If IsNt(idContatto) Then Exit Function

        Dim idTipo As Double

        idTipo = F_IdTipoAnagrafica(idContatto)

        leggiTabella.Open("select * from TipoAnagraficaCPartite where id =" & idTipo, cn, adOpenKeyset, adLockPessimistic)

        If leggiTabella.EOF = False Then
            FF_GInpsE = leggiTabella.Fields("IdGInpsE").Value
        End If
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns the IdCInailE column of the contact's TipoAnagraficaCPartite row; the column name
    ''' carries a C after Id, as IdCInpsE does.
    ''' </summary>
    Public Function FF_InailE(ByRef idContatto As Double) As Double
        Dim leggiTabella As New ADODB.Recordset
        FF_InailE = 0
        If IsNt(idContatto) Then Exit Function

        Dim idTipo As Double

        idTipo = F_IdTipoAnagrafica(idContatto)

        leggiTabella.Open("select * from TipoAnagraficaCPartite where id =" & idTipo, cn, adOpenKeyset, adLockPessimistic)

        If leggiTabella.EOF = False Then
            FF_InailE = leggiTabella.Fields("IdCInailE").Value
        End If
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns the IdGInailE column of the contact's TipoAnagraficaCPartite row, or 0 on a flagged
    ''' contact or missing row.
    ''' </summary>
    Public Function FF_GInailE(ByRef idContatto As Double) As Double
        Dim leggiTabella As New ADODB.Recordset
        FF_GInailE = 0
        If IsNt(idContatto) Then Exit Function

        Dim idTipo As Double

        idTipo = F_IdTipoAnagrafica(idContatto)

        leggiTabella.Open("select * from TipoAnagraficaCPartite where id =" & idTipo, cn, adOpenKeyset, adLockPessimistic)

        If leggiTabella.EOF = False Then
            FF_GInailE = leggiTabella.Fields("IdGInailE").Value
        End If
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns the IdCAltriFondiE column of the contact's TipoAnagraficaCPartite row, and uses
    ''' FF_InpsE as a second source when IsNt flags the value obtained from that column.
    ''' </summary>
    Public Function FF_IdAltriFondiE(ByRef idContatto As Double) As Double
        Dim leggiTabella As New ADODB.Recordset
        FF_IdAltriFondiE = 0
        If IsNt(idContatto) Then Exit Function

        Dim idTipo As Double

        idTipo = F_IdTipoAnagrafica(idContatto)

        leggiTabella.Open("select * from TipoAnagraficaCPartite where id =" & idTipo, cn, adOpenKeyset, adLockPessimistic)

        If leggiTabella.EOF = False Then
            ' Unlike most column reads above, this one is checked with IsNt first, so a flagged
            ' field leaves the result at 0 instead of being assigned.
            If IsNt(leggiTabella.Fields("IdCAltriFondiE").Value) = False Then
                FF_IdAltriFondiE = leggiTabella.Fields("IdCAltriFondiE").Value
            End If

        End If
        ' The recordset is closed before the fallback so that only one recordset from this
        ' function is open while FF_InpsE opens its own.
        leggiTabella.Close()
        leggiTabella = Nothing
        If IsNt(FF_IdAltriFondiE) Then
            ' FF_InpsE repeats the type lookup and queries the same TipoAnagraficaCPartite row
            ' again, this time reading IdCInpsE.
            FF_IdAltriFondiE = FF_InpsE(idContatto)
        End If
    End Function
    ''' <summary>
    ''' Resolves the account from FF_IdAltriFondiE, including its FF_InpsE fallback, and returns
    ''' whatever Conto_Collegato gives for it.
    ''' </summary>
    Public Function FF_IdGAltriFondiE(ByRef idContatto As Double) As Double
        Dim IdConto As Double
        FF_IdGAltriFondiE = 0
        If IsNt(idContatto) Then Exit Function

        ' idContatto is passed on ByRef, but neither this function nor the ones it calls assign to
        ' it, so the caller's variable is left unchanged.
        IdConto = FF_IdAltriFondiE(idContatto)

        ' When FF_IdAltriFondiE returns its 0 default, that 0 is what Conto_Collegato receives.
        FF_IdGAltriFondiE = Conto_Collegato(IdConto)

    End Function
    ''' <summary>
    ''' Returns the IdAltriFondiP column of the contact's TipoAnagraficaCPartite row, and uses
    ''' FF_InpsP when IsNt flags the value; it mirrors FF_IdAltriFondiE but reads the column without
    ''' the C.
    ''' </summary>
    Public Function FF_AltriFondiP(ByRef idContatto As Double) As Double
        Dim leggiTabella As New ADODB.Recordset
        FF_AltriFondiP = 0
        If IsNt(idContatto) Then Exit Function

        Dim idTipo As Double

        idTipo = F_IdTipoAnagrafica(idContatto)

        leggiTabella.Open("select * from TipoAnagraficaCPartite where id =" & idTipo, cn, adOpenKeyset, adLockPessimistic)

        If leggiTabella.EOF = False Then
            If IsNt(leggiTabella.Fields("IdAltriFondiP").Value) = False Then
                FF_AltriFondiP = leggiTabella.Fields("IdAltriFondiP").Value
            End If

        End If
        ' Closing first means the fallback query below does not run while this recordset still
        ' holds its lock on the row.
        leggiTabella.Close()
        leggiTabella = Nothing
        If IsNt(FF_AltriFondiP) Then
            ' FF_InpsP looks the type up again and reads IdInpsP from the same
            ' TipoAnagraficaCPartite row.
            FF_AltriFondiP = FF_InpsP(idContatto)
        End If
    End Function
    ''' <summary>
    ''' Returns the IdGIrapE column of the contact's TipoAnagraficaCPartite row, or 0 when the
    ''' contact is flagged or the row is missing.
    ''' </summary>
    Public Function FF_IdGIrapE(ByRef idContatto As Double) As Double
        Dim leggiTabella As New ADODB.Recordset
        FF_IdGIrapE = 0
        If IsNt(idContatto) Then Exit Function

        Dim idTipo As Double

        idTipo = F_IdTipoAnagrafica(idContatto)

        leggiTabella.Open("select * from TipoAnagraficaCPartite where id =" & idTipo, cn, adOpenKeyset, adLockPessimistic)

        If leggiTabella.EOF = False Then
            FF_IdGIrapE = leggiTabella.Fields("IdGIrapE").Value
        End If
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns the IdIrapP column of the contact's TipoAnagraficaCPartite row, with the same guard
    ''' and 0 default as the other column lookups.
    ''' </summary>
    Public Function FF_IdIrapP(ByRef idContatto As Double) As Double
        Dim leggiTabella As New ADODB.Recordset
        FF_IdIrapP = 0
        If IsNt(idContatto) Then Exit Function

        Dim idTipo As Double

        idTipo = F_IdTipoAnagrafica(idContatto)

        leggiTabella.Open("select * from TipoAnagraficaCPartite where id =" & idTipo, cn, adOpenKeyset, adLockPessimistic)

        If leggiTabella.EOF = False Then
            FF_IdIrapP = leggiTabella.Fields("IdIrapP").Value
        End If
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns idconto from row 1 of bustetabellacontiutili. Within that table the F_Conto
    ''' functions below read rows 1 to 33 and the Select Case functions above read rows 34 to 36, so
    ''' renumbering rows there changes which account each function returns.
    ''' </summary>
    Public Function F_ContoDipendenti() As Double
        Dim leggiTabella As New ADODB.Recordset

        F_ContoDipendenti = 0

        leggiTabella.Open("select * from bustetabellacontiutili where id = 1", cn, adOpenKeyset, adLockPessimistic)
        ' The single-line If folds both guards into one condition, so an absent row and a value
        ' flagged by IsNt both leave the result at 0.
        If leggiTabella.EOF = False AndAlso IsNt(leggiTabella.Fields("idconto").Value) = False Then F_ContoDipendenti = leggiTabella.Fields("idconto").Value
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns idconto from bustetabellacontiutili row 2, or 0.
    ''' </summary>
    Public Function F_ContoCoCoCo() As Double
        Dim leggiTabella As New ADODB.Recordset

        F_ContoCoCoCo = 0

        leggiTabella.Open("select * from bustetabellacontiutili where id = 2", cn, adOpenKeyset, adLockPessimistic)
        If leggiTabella.EOF = False AndAlso IsNt(leggiTabella.Fields("idconto").Value) = False Then F_ContoCoCoCo = leggiTabella.Fields("idconto").Value
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns idconto from bustetabellacontiutili row 3, or 0.
    ''' </summary>
    Public Function F_ContoInpsDebitoPersonale() As Double
        Dim leggiTabella As New ADODB.Recordset

        F_ContoInpsDebitoPersonale = 0

        leggiTabella.Open("select * from bustetabellacontiutili where id = 3", cn, adOpenKeyset, adLockPessimistic)
        If leggiTabella.EOF = False AndAlso IsNt(leggiTabella.Fields("idconto").Value) = False Then F_ContoInpsDebitoPersonale = leggiTabella.Fields("idconto").Value
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns idconto from bustetabellacontiutili row 4, or 0.
    ''' </summary>
    Public Function F_ContoIrpefDebitoPersonale() As Double
        Dim leggiTabella As New ADODB.Recordset

        F_ContoIrpefDebitoPersonale = 0

        leggiTabella.Open("select * from bustetabellacontiutili where id = 4", cn, adOpenKeyset, adLockPessimistic)
        If leggiTabella.EOF = False AndAlso IsNt(leggiTabella.Fields("idconto").Value) = False Then F_ContoIrpefDebitoPersonale = leggiTabella.Fields("idconto").Value
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns idconto from bustetabellacontiutili row 5, or 0.
    ''' </summary>
    Public Function F_ContoInailDebitoPersonale() As Double
        Dim leggiTabella As New ADODB.Recordset

        F_ContoInailDebitoPersonale = 0

        leggiTabella.Open("select * from bustetabellacontiutili where id = 5", cn, adOpenKeyset, adLockPessimistic)
        If leggiTabella.EOF = False AndAlso IsNt(leggiTabella.Fields("idconto").Value) = False Then F_ContoInailDebitoPersonale = leggiTabella.Fields("idconto").Value
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns idconto from bustetabellacontiutili row 6, or 0.
    ''' </summary>
    Public Function F_ContoPagamentiModellounico() As Double
        Dim leggiTabella As New ADODB.Recordset

        F_ContoPagamentiModellounico = 0

        leggiTabella.Open("select * from bustetabellacontiutili where id = 6", cn, adOpenKeyset, adLockPessimistic)
        If leggiTabella.EOF = False AndAlso IsNt(leggiTabella.Fields("idconto").Value) = False Then F_ContoPagamentiModellounico = leggiTabella.Fields("idconto").Value
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns idconto from bustetabellacontiutili row 7, or 0.
    ''' </summary>
    Public Function F_ContoInpsPersonaleEconomico() As Double
        Dim leggiTabella As New ADODB.Recordset

        F_ContoInpsPersonaleEconomico = 0

        leggiTabella.Open("select * from bustetabellacontiutili where id = 7", cn, adOpenKeyset, adLockPessimistic)
        If leggiTabella.EOF = False AndAlso IsNt(leggiTabella.Fields("idconto").Value) = False Then F_ContoInpsPersonaleEconomico = leggiTabella.Fields("idconto").Value
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns idconto from bustetabellacontiutili row 8, or 0.
    ''' </summary>
    Public Function F_ContoInailPersonaleEconomico() As Double
        Dim leggiTabella As New ADODB.Recordset

        F_ContoInailPersonaleEconomico = 0

        leggiTabella.Open("select * from bustetabellacontiutili where id = 8", cn, adOpenKeyset, adLockPessimistic)
        If leggiTabella.EOF = False AndAlso IsNt(leggiTabella.Fields("idconto").Value) = False Then F_ContoInailPersonaleEconomico = leggiTabella.Fields("idconto").Value
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns idconto from bustetabellacontiutili row 9, or 0.
    ''' </summary>
    Public Function F_ContoDonazione() As Double
        Dim leggiTabella As New ADODB.Recordset

        F_ContoDonazione = 0

        leggiTabella.Open("select * from bustetabellacontiutili where id = 9", cn, adOpenKeyset, adLockPessimistic)
        If leggiTabella.EOF = False AndAlso IsNt(leggiTabella.Fields("idconto").Value) = False Then F_ContoDonazione = leggiTabella.Fields("idconto").Value
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    Public Function F_ContoFdoGaranzia() As Double
        Dim leggiTabella As New ADODB.Recordset

        F_ContoFdoGaranzia = 0

        leggiTabella.Open("select * from bustetabellacontiutili where id = 9", cn, adOpenKeyset, adLockPessimistic)
        If leggiTabella.EOF = False AndAlso IsNt(leggiTabella.Fields("idconto").Value) = False Then F_ContoFdoGaranzia = leggiTabella.Fields("idconto").Value
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns idconto from bustetabellacontiutili row 10, or 0.
    ''' </summary>
    Public Function F_ContoIrpefAddizionaleComunale() As Double
        Dim leggiTabella As New ADODB.Recordset

        F_ContoIrpefAddizionaleComunale = 0

        leggiTabella.Open("select * from bustetabellacontiutili where id = 10", cn, adOpenKeyset, adLockPessimistic)
        If leggiTabella.EOF = False AndAlso IsNt(leggiTabella.Fields("idconto").Value) = False Then F_ContoIrpefAddizionaleComunale = leggiTabella.Fields("idconto").Value
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns idconto from bustetabellacontiutili row 11, or 0.
    ''' </summary>
    Public Function F_ContoIrpefAddizionaleRegionale() As Double
        Dim leggiTabella As New ADODB.Recordset

        F_ContoIrpefAddizionaleRegionale = 0

        leggiTabella.Open("select * from bustetabellacontiutili where id = 11", cn, adOpenKeyset, adLockPessimistic)
        If leggiTabella.EOF = False AndAlso IsNt(leggiTabella.Fields("idconto").Value) = False Then F_ContoIrpefAddizionaleRegionale = leggiTabella.Fields("idconto").Value
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns idconto from bustetabellacontiutili row 12, or 0.
    ''' </summary>
    Public Function F_ContoIrpefDebitoCoCoCo() As Double
        Dim leggiTabella As New ADODB.Recordset

        F_ContoIrpefDebitoCoCoCo = 0

        leggiTabella.Open("select * from bustetabellacontiutili where id = 12", cn, adOpenKeyset, adLockPessimistic)
        If leggiTabella.EOF = False AndAlso IsNt(leggiTabella.Fields("idconto").Value) = False Then F_ContoIrpefDebitoCoCoCo = leggiTabella.Fields("idconto").Value
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns idconto from bustetabellacontiutili row 13, or 0.
    ''' </summary>
    Public Function F_ContoInpsDebitoCoCoCo() As Double
        Dim leggiTabella As New ADODB.Recordset

        F_ContoInpsDebitoCoCoCo = 0

        leggiTabella.Open("select * from bustetabellacontiutili where id = 13", cn, adOpenKeyset, adLockPessimistic)
        If leggiTabella.EOF = False AndAlso IsNt(leggiTabella.Fields("idconto").Value) = False Then F_ContoInpsDebitoCoCoCo = leggiTabella.Fields("idconto").Value
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns idconto from bustetabellacontiutili row 14, or 0.
    ''' </summary>
    Public Function F_ContoInailDebitoCoCoCo() As Double
        Dim leggiTabella As New ADODB.Recordset

        F_ContoInailDebitoCoCoCo = 0

        leggiTabella.Open("select * from bustetabellacontiutili where id = 14", cn, adOpenKeyset, adLockPessimistic)
        If leggiTabella.EOF = False AndAlso IsNt(leggiTabella.Fields("idconto").Value) = False Then F_ContoInailDebitoCoCoCo = leggiTabella.Fields("idconto").Value
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns idconto from bustetabellacontiutili row 15, or 0.
    ''' </summary>
    Public Function F_ContoIrpefDebitoApprendisti() As Double
        Dim leggiTabella As New ADODB.Recordset

        F_ContoIrpefDebitoApprendisti = 0

        leggiTabella.Open("select * from bustetabellacontiutili where id = 15", cn, adOpenKeyset, adLockPessimistic)
        If leggiTabella.EOF = False AndAlso IsNt(leggiTabella.Fields("idconto").Value) = False Then F_ContoIrpefDebitoApprendisti = leggiTabella.Fields("idconto").Value
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns idconto from bustetabellacontiutili row 16, or 0.
    ''' </summary>
    Public Function F_ContoInpsEconomicoPERSONALEESPATRIATO() As Double
        Dim leggiTabella As New ADODB.Recordset

        F_ContoInpsEconomicoPERSONALEESPATRIATO = 0

        leggiTabella.Open("select * from bustetabellacontiutili where id = 16", cn, adOpenKeyset, adLockPessimistic)
        If leggiTabella.EOF = False AndAlso IsNt(leggiTabella.Fields("idconto").Value) = False Then F_ContoInpsEconomicoPERSONALEESPATRIATO = leggiTabella.Fields("idconto").Value
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns idconto from bustetabellacontiutili row 17, or 0.
    ''' </summary>
    Public Function F_ContoInailEconomicoPERSONALEESPATRIATO() As Double
        Dim leggiTabella As New ADODB.Recordset

        F_ContoInailEconomicoPERSONALEESPATRIATO = 0

        leggiTabella.Open("select * from bustetabellacontiutili where id = 17", cn, adOpenKeyset, adLockPessimistic)
        If leggiTabella.EOF = False AndAlso IsNt(leggiTabella.Fields("idconto").Value) = False Then F_ContoInailEconomicoPERSONALEESPATRIATO = leggiTabella.Fields("idconto").Value
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    Public Function F_ContoArrotondamento() As Double
        Dim leggiTabella As New ADODB.Recordset

        F_ContoArrotondamento = 0

        leggiTabella.Open("select * from tabellacontiutili where id = 17", cn, adOpenKeyset, adLockPessimistic)
        If leggiTabella.EOF = False AndAlso IsNt(leggiTabella.Fields("idconto").Value) = False Then F_ContoArrotondamento = leggiTabella.Fields("idconto").Value
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns idconto from bustetabellacontiutili row 18, or 0.
    ''' </summary>
    Public Function F_ContoOneriLocali() As Double
        Dim leggiTabella As New ADODB.Recordset

        F_ContoOneriLocali = 0

        leggiTabella.Open("select * from bustetabellacontiutili where id = 18", cn, adOpenKeyset, adLockPessimistic)
        If leggiTabella.EOF = False AndAlso IsNt(leggiTabella.Fields("idconto").Value) = False Then F_ContoOneriLocali = leggiTabella.Fields("idconto").Value
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns idconto from bustetabellacontiutili row 19, or 0.
    ''' </summary>
    Public Function F_ContoInpsDebitoPERSONALEESPATRIATO() As Double
        Dim leggiTabella As New ADODB.Recordset

        F_ContoInpsDebitoPERSONALEESPATRIATO = 0

        leggiTabella.Open("select * from bustetabellacontiutili where id = 19", cn, adOpenKeyset, adLockPessimistic)
        If leggiTabella.EOF = False AndAlso IsNt(leggiTabella.Fields("idconto").Value) = False Then F_ContoInpsDebitoPERSONALEESPATRIATO = leggiTabella.Fields("idconto").Value
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns idconto from bustetabellacontiutili row 20, or 0.
    ''' </summary>
    Public Function F_ContoIrpefDebitoPERSONALEESPATRIATO() As Double
        Dim leggiTabella As New ADODB.Recordset

        F_ContoIrpefDebitoPERSONALEESPATRIATO = 0

        leggiTabella.Open("select * from bustetabellacontiutili where id = 20", cn, adOpenKeyset, adLockPessimistic)
        If leggiTabella.EOF = False AndAlso IsNt(leggiTabella.Fields("idconto").Value) = False Then F_ContoIrpefDebitoPERSONALEESPATRIATO = leggiTabella.Fields("idconto").Value
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns idconto from bustetabellacontiutili row 21, or 0.
    ''' </summary>
    Public Function F_ContoInailDebitoPERSONALEESPATRIATO() As Double
        Dim leggiTabella As New ADODB.Recordset

        F_ContoInailDebitoPERSONALEESPATRIATO = 0

        leggiTabella.Open("select * from bustetabellacontiutili where id = 21", cn, adOpenKeyset, adLockPessimistic)
        If leggiTabella.EOF = False AndAlso IsNt(leggiTabella.Fields("idconto").Value) = False Then F_ContoInailDebitoPERSONALEESPATRIATO = leggiTabella.Fields("idconto").Value
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns idconto from bustetabellacontiutili row 22, or 0.
    ''' </summary>
    Public Function F_ContoInpsDebitoApprendisti() As Double
        Dim leggiTabella As New ADODB.Recordset

        F_ContoInpsDebitoApprendisti = 0

        leggiTabella.Open("select * from bustetabellacontiutili where id = 22", cn, adOpenKeyset, adLockPessimistic)
        If leggiTabella.EOF = False AndAlso IsNt(leggiTabella.Fields("idconto").Value) = False Then F_ContoInpsDebitoApprendisti = leggiTabella.Fields("idconto").Value
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns idconto from bustetabellacontiutili row 23, or 0.
    ''' </summary>
    Public Function F_ContoInailDebitoApprendisti() As Double
        Dim leggiTabella As New ADODB.Recordset

        F_ContoInailDebitoApprendisti = 0

        leggiTabella.Open("select * from bustetabellacontiutili where id = 23", cn, adOpenKeyset, adLockPessimistic)
        If leggiTabella.EOF = False AndAlso IsNt(leggiTabella.Fields("idconto").Value) = False Then F_ContoInailDebitoApprendisti = leggiTabella.Fields("idconto").Value
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns idconto from bustetabellacontiutili row 24, or 0.
    ''' </summary>
    Public Function F_ContoInpsApprendistiEconomico() As Double
        Dim leggiTabella As New ADODB.Recordset

        F_ContoInpsApprendistiEconomico = 0

        leggiTabella.Open("select * from bustetabellacontiutili where id = 24", cn, adOpenKeyset, adLockPessimistic)
        If leggiTabella.EOF = False AndAlso IsNt(leggiTabella.Fields("idconto").Value) = False Then F_ContoInpsApprendistiEconomico = leggiTabella.Fields("idconto").Value
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns idconto from bustetabellacontiutili row 25, or 0.
    ''' </summary>
    Public Function F_ContoInailApprendistiEconomico() As Double
        Dim leggiTabella As New ADODB.Recordset

        F_ContoInailApprendistiEconomico = 0

        leggiTabella.Open("select * from bustetabellacontiutili where id = 25", cn, adOpenKeyset, adLockPessimistic)
        If leggiTabella.EOF = False AndAlso IsNt(leggiTabella.Fields("idconto").Value) = False Then F_ContoInailApprendistiEconomico = leggiTabella.Fields("idconto").Value
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns idconto from bustetabellacontiutili row 26, or 0.
    ''' </summary>
    Public Function F_ContoOperai() As Double
        Dim leggiTabella As New ADODB.Recordset

        F_ContoOperai = 0

        leggiTabella.Open("select * from bustetabellacontiutili where id = 26", cn, adOpenKeyset, adLockPessimistic)
        If leggiTabella.EOF = False AndAlso IsNt(leggiTabella.Fields("idconto").Value) = False Then F_ContoOperai = leggiTabella.Fields("idconto").Value
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns idconto from bustetabellacontiutili row 27, or 0.
    ''' </summary>
    Public Function F_ContoInpsDebitoOperai() As Double
        Dim leggiTabella As New ADODB.Recordset

        F_ContoInpsDebitoOperai = 0

        leggiTabella.Open("select * from bustetabellacontiutili where id = 27", cn, adOpenKeyset, adLockPessimistic)
        If leggiTabella.EOF = False AndAlso IsNt(leggiTabella.Fields("idconto").Value) = False Then F_ContoInpsDebitoOperai = leggiTabella.Fields("idconto").Value
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns idconto from bustetabellacontiutili row 28, or 0.
    ''' </summary>
    Public Function F_ContoIrpefDebitoOperai() As Double
        Dim leggiTabella As New ADODB.Recordset

        F_ContoIrpefDebitoOperai = 0

        leggiTabella.Open("select * from bustetabellacontiutili where id = 28", cn, adOpenKeyset, adLockPessimistic)
        If leggiTabella.EOF = False AndAlso IsNt(leggiTabella.Fields("idconto").Value) = False Then F_ContoIrpefDebitoOperai = leggiTabella.Fields("idconto").Value
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns idconto from bustetabellacontiutili row 29, or 0.
    ''' </summary>
    Public Function F_ContoInailDebitoOperai() As Double
        Dim leggiTabella As New ADODB.Recordset

        F_ContoInailDebitoOperai = 0

        leggiTabella.Open("select * from bustetabellacontiutili where id = 29", cn, adOpenKeyset, adLockPessimistic)
        If leggiTabella.EOF = False AndAlso IsNt(leggiTabella.Fields("idconto").Value) = False Then F_ContoInailDebitoOperai = leggiTabella.Fields("idconto").Value
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns idconto from bustetabellacontiutili row 30, or 0.
    ''' </summary>
    Public Function F_ContoInpsOperaiEconomico() As Double
        Dim leggiTabella As New ADODB.Recordset

        F_ContoInpsOperaiEconomico = 0

        leggiTabella.Open("select * from bustetabellacontiutili where id = 30", cn, adOpenKeyset, adLockPessimistic)
        If leggiTabella.EOF = False AndAlso IsNt(leggiTabella.Fields("idconto").Value) = False Then F_ContoInpsOperaiEconomico = leggiTabella.Fields("idconto").Value
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns idconto from bustetabellacontiutili row 31, or 0.
    ''' </summary>
    Public Function F_ContoInailOperaiEconomico() As Double
        Dim leggiTabella As New ADODB.Recordset

        F_ContoInailOperaiEconomico = 0

        leggiTabella.Open("select * from bustetabellacontiutili where id = 31", cn, adOpenKeyset, adLockPessimistic)
        If leggiTabella.EOF = False AndAlso IsNt(leggiTabella.Fields("idconto").Value) = False Then F_ContoInailOperaiEconomico = leggiTabella.Fields("idconto").Value
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns idconto from bustetabellacontiutili row 32, or 0.
    ''' </summary>
    Public Function F_ContoInpsCoCoCo() As Double
        Dim leggiTabella As New ADODB.Recordset

        F_ContoInpsCoCoCo = 0

        leggiTabella.Open("select * from bustetabellacontiutili where id = 32", cn, adOpenKeyset, adLockPessimistic)
        If leggiTabella.EOF = False AndAlso IsNt(leggiTabella.Fields("idconto").Value) = False Then F_ContoInpsCoCoCo = leggiTabella.Fields("idconto").Value
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
    ''' <summary>
    ''' Returns idconto from bustetabellacontiutili row 33, the highest of the fixed rows read here;
    ''' rows 34 to 36 are reached only through FF_CAppoggio and FF_CNoteSpese.
    ''' </summary>
    Public Function F_ContoInailCoCoCo() As Double
        Dim leggiTabella As New ADODB.Recordset

        F_ContoInailCoCoCo = 0

        leggiTabella.Open("select * from bustetabellacontiutili where id = 33", cn, adOpenKeyset, adLockPessimistic)
        If leggiTabella.EOF = False AndAlso IsNt(leggiTabella.Fields("idconto").Value) = False Then F_ContoInailCoCoCo = leggiTabella.Fields("idconto").Value
        leggiTabella.Close()
        leggiTabella = Nothing
    End Function
End Module
