' Classifies chart-of-accounts entries and looks up configured account ids, all by running ADODB
' queries over the shared connection cn. The F_ checks read idmastro, and sometimes IdGruppi, from
' conti for one idconto and test them against fixed codes and Like patterns. ContoEconomico and
' GruppoEconomico apply the same 1, 4 or above-4 rule to conti and gruppicoge. The remaining
' functions read one idconto or IDConto1 from a fixed row of TabellaContiUtiliTransfersHq or
' tipoanagrafica, falling back to 0 when the row or value is missing. cn must already be open
' before any of these is called, and several routines overwrite the module-level sqll or Ssql
' strings, so neither holds a stable value across calls.
Partial Module Funzioni_leggi_conto_fornitori

    ''' <summary>
    ''' Returns True when the account's idmastro is 1 or 4, so it is true exactly when F_Provento or
    ''' F_EconomicoCosto is true. For example, idmastro 4 gives True and idmastro 3 gives False.
    ''' </summary>
    Public Function F_Economico(ByRef C_Conto) As Boolean
        Dim rs1 As ADODB.Recordset
        Dim w As Boolean
        w = False
        ' Runtime errors in the query or field reads are skipped rather than raised, so callers
        ' only ever see a Boolean.
        On Error Resume Next
        ' Leaving here before w is assigned returns the Boolean default, False, without touching
        ' the database.
        If IsNt(C_Conto) Then Exit Function
        rs1 = New ADODB.Recordset
        ' The id is concatenated straight into the SQL text, so it must already be a plain number.
        rs1.Open("select idmastro from conti where idconto = " & C_Conto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs1.EOF Then
        Else
            If IsNt(rs1.Fields("Idmastro").Value) Then
            Else
                ' A missing row or a null idmastro skips this test, and w stays False.
                If rs1.Fields("Idmastro").Value = 1 Or rs1.Fields("Idmastro").Value = 4 Then
                    w = True
                End If
            End If
        End If
        rs1.Close()
        F_Economico = w
    End Function
    ''' <summary>
    ''' Banca test: idmastro must be 3 and IdGruppi must match "C.IV*". "C.IV.1" matches, while
    ''' "C.I" or a mastro-2 account does not.
    ''' </summary>
    Public Function F_Banca(ByRef C_Conto) As Boolean
        Dim rs1 As ADODB.Recordset
        Dim w As Boolean
        w = False
        On Error Resume Next
        If IsNt(C_Conto) Then Exit Function
        rs1 = New ADODB.Recordset
        rs1.Open("select * from conti where idconto = " & C_Conto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs1.EOF Then
        Else
            ' AndAlso short-circuits, so the two IsNt checks keep the numeric and Like comparisons
            ' from running on a null field.
            If IsNt(rs1.Fields("Idmastro").Value) = False AndAlso IsNt(rs1.Fields("IdGruppi").Value) = False AndAlso rs1.Fields("Idmastro").Value = 3 AndAlso rs1.Fields("IdGruppi").Value Like "C.IV*" Then
                w = True
            End If
        End If
        rs1.Close()
        F_Banca = w
    End Function
    ''' <summary>
    ''' A narrower form of F_Economico that accepts only idmastro 4; idmastro 1 gives False here.
    ''' </summary>
    Public Function F_EconomicoCosto(ByRef C_Conto) As Boolean
        Dim rs1 As ADODB.Recordset
        Dim w As Boolean
        w = False
        On Error Resume Next
        If IsNt(C_Conto) Then Exit Function
        rs1 = New ADODB.Recordset
        rs1.Open("select idmastro from conti where idconto = " & C_Conto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs1.EOF Then
        Else
            If IsNt(rs1.Fields("Idmastro").Value) Then
            Else
                If rs1.Fields("Idmastro").Value = 4 Then
                    w = True
                End If
            End If
        End If
        rs1.Close()
        F_EconomicoCosto = w
    End Function
    ''' <summary>
    ''' Two independent tests, either of which sets w: mastro 3 with a group starting "C." or mastro
    ''' 2 with a group starting "D.".
    ''' </summary>
    Public Function F_DebitoFin(ByRef C_Conto) As Boolean
        Dim rs1 As ADODB.Recordset
        Dim w As Boolean
        w = False
        On Error Resume Next
        If IsNt(C_Conto) Then Exit Function
        rs1 = New ADODB.Recordset
        rs1.Open("select * from conti where idconto = " & C_Conto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs1.EOF Then
        Else
            If IsNt(rs1.Fields("Idmastro").Value) Then
            Else
                ' "C.*" also covers the "C.IV*" groups that F_Banca accepts, so every account
                ' F_Banca flags is also flagged here.
                If rs1.Fields("Idmastro").Value = 3 AndAlso IsNt(rs1.Fields("IdGruppi").Value) = False AndAlso rs1.Fields("IdGruppi").Value Like "C.*" Then
                    w = True
                End If
                ' No ElseIf is needed, because an account cannot have idmastro both 3 and 2.
                If rs1.Fields("Idmastro").Value = 2 AndAlso IsNt(rs1.Fields("IdGruppi").Value) = False AndAlso rs1.Fields("IdGruppi").Value Like "D.*" Then
                    w = True
                End If
            End If
        End If
        rs1.Close()
        F_DebitoFin = w
    End Function
    ''' <summary>
    ''' Same shape as F_DebitoFin, with the patterns shifted: mastro 3 with a "D." group, or mastro
    ''' 2 with an "E." group. For example, mastro 2 with "E.1" gives True, and mastro 3 with "E.1"
    ''' gives False.
    ''' </summary>
    Public Function F_Risconto(ByRef C_Conto) As Boolean
        Dim rs1 As ADODB.Recordset
        Dim w As Boolean
        w = False
        On Error Resume Next
        If IsNt(C_Conto) Then Exit Function
        rs1 = New ADODB.Recordset
        rs1.Open("select * from conti where idconto = " & C_Conto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs1.EOF Then
        Else
            If IsNt(rs1.Fields("Idmastro").Value) Then
            Else
                If rs1.Fields("Idmastro").Value = 3 AndAlso IsNt(rs1.Fields("IdGruppi").Value) = False AndAlso rs1.Fields("IdGruppi").Value Like "D.*" Then
                    w = True
                End If
                If rs1.Fields("Idmastro").Value = 2 AndAlso IsNt(rs1.Fields("IdGruppi").Value) = False AndAlso rs1.Fields("IdGruppi").Value Like "E.*" Then
                    w = True
                End If
            End If
        End If
        rs1.Close()
        F_Risconto = w
    End Function
    ''' <summary>
    ''' Accepts only idmastro 1, which is the other half of the F_Economico rule.
    ''' </summary>
    Public Function F_Provento(ByRef C_Conto) As Boolean
        Dim rs1 As ADODB.Recordset
        Dim w As Boolean
        w = False
        On Error Resume Next
        If IsNt(C_Conto) Then Exit Function
        rs1 = New ADODB.Recordset
        rs1.Open("select idmastro from conti where idconto = " & C_Conto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs1.EOF Then
        Else
            If IsNt(rs1.Fields("Idmastro").Value) Then
            Else
                If rs1.Fields("Idmastro").Value = 1 Then
                    w = True
                End If
            End If
        End If
        rs1.Close()
        F_Provento = w
    End Function

    ''' <summary>
    ''' Takes no argument and reads the module-level Id_conto, so that variable must be set before
    ''' the call.
    ''' </summary>
    Public Function ContoEconomico() As Boolean
        Dim rs1 As ADODB.Recordset
        Dim w As Boolean
        w = False
        On Error Resume Next
        If IsNt(Id_conto) Then Exit Function
        rs1 = New ADODB.Recordset
        rs1.Open("select idmastro from conti where idconto = " & Id_conto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs1.EOF Then
        Else
            If IsNt(rs1.Fields("Idmastro").Value) Then
            Else
                ' The rule covers 1, 4 and anything above 4, so only 2, 3 and values below 1 give
                ' False. For example, idmastro 5 gives True and idmastro 3 gives False.
                If rs1.Fields("Idmastro").Value = 1 Or rs1.Fields("Idmastro").Value = 4 Or rs1.Fields("Idmastro").Value > 4 Then
                    w = True
                End If
            End If
        End If
        rs1.Close()
        ContoEconomico = w
    End Function
    ''' <summary>
    ''' Applies the ContoEconomico rule to IdMacro in gruppicoge, keyed by idgruppo instead of
    ''' idconto.
    ''' </summary>
    Public Function GruppoEconomico(ByRef IdGruppo) As Boolean
        Dim rs1 As ADODB.Recordset
        Dim w As Boolean
        w = False
        On Error Resume Next
        If IsNt(IdGruppo) Then Exit Function
        rs1 = New ADODB.Recordset
        rs1.Open("select * from gruppicoge where idgruppo = " & IdGruppo, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs1.EOF Then
        Else
            If IsNt(rs1.Fields("IdMacro").Value) Then
            Else
                If rs1.Fields("IdMacro").Value = 1 Or rs1.Fields("IdMacro").Value = 4 Or rs1.Fields("IdMacro").Value > 4 Then
                    w = True
                End If
            End If
        End If
        rs1.Close()
        GruppoEconomico = w
    End Function

    ''' <summary>
    ''' Reads the account configured in row 10 and returns it only if F_Economico accepts it;
    ''' otherwise it returns 0.
    ''' </summary>
    Public Function F_IdContoTransitorioE() As Double
        Dim rs As ADODB.Recordset
        Dim P As Boolean
        F_IdContoTransitorioE = 0

        rs = New ADODB.Recordset
        ' This routine has no On Error handler, so a failed query here raises to the caller.
        rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = " & 10 & " ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
        Else
            rs.MoveFirst()
            If IsNt(rs.Fields("idconto").Value) = False Then
                F_IdContoTransitorioE = rs.Fields("idconto").Value
            End If
        End If
        rs.Close()
        ' When the row was missing or its idconto was null, the value checked here is still 0.
        P = F_Economico(F_IdContoTransitorioE)
        ' An account that is not economic is discarded, so callers get 0 rather than an unusable
        ' id.
        If P = False Then F_IdContoTransitorioE = 0
    End Function
    ''' <summary>
    ''' Returns the idconto from row 5, or 0 when the row is absent or the value is null; no
    ''' validation follows.
    ''' </summary>
    Public Function F_ProgettiCreditiOng() As Double
        Dim rs As ADODB.Recordset
        F_ProgettiCreditiOng = 0
        rs = New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = " & 5 & " ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
        Else
            rs.MoveFirst()
            If IsNt(rs.Fields("idconto").Value) = False Then
                F_ProgettiCreditiOng = rs.Fields("idconto").Value
            End If
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Same lookup for row 6, with the same fallback to 0.
    ''' </summary>
    Public Function F_ProgettiDebiti_V_Ong() As Double
        Dim rs As ADODB.Recordset
        F_ProgettiDebiti_V_Ong = 0
        rs = New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = " & 6 & " ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
        Else
            rs.MoveFirst()
            If IsNt(rs.Fields("idconto").Value) = False Then
                F_ProgettiDebiti_V_Ong = rs.Fields("idconto").Value
            End If
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Same lookup for row 30; nothing checks the account's type.
    ''' </summary>
    Public Function F_DebitiSad() As Double
        Dim rs As ADODB.Recordset
        F_DebitiSad = 0
        rs = New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = " & 30 & " ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
        Else
            rs.MoveFirst()
            If IsNt(rs.Fields("idconto").Value) = False Then
                F_DebitiSad = rs.Fields("idconto").Value
            End If
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Same lookup for row 31.
    ''' </summary>
    Public Function F_CreditiSad() As Double
        Dim rs As ADODB.Recordset
        F_CreditiSad = 0
        rs = New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = " & 31 & " ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
        Else
            rs.MoveFirst()
            If IsNt(rs.Fields("idconto").Value) = False Then
                F_CreditiSad = rs.Fields("idconto").Value
            End If
        End If
        rs.Close()
    End Function

    ''' <summary>
    ''' Reads row 28 and, when IsNt reports the result, substitutes F_ContoTransfers instead.
    ''' </summary>
    Public Function F_ContoTransfersDaLoco() As Double
        Dim rs As ADODB.Recordset
        F_ContoTransfersDaLoco = 0
        rs = New ADODB.Recordset

        rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = " & 28 & " ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
        Else
            rs.MoveFirst()
            If IsNt(rs.Fields("idconto").Value) = False Then
                F_ContoTransfersDaLoco = rs.Fields("idconto").Value
            End If
        End If
        rs.Close()


        ' Runs after the recordset is closed, so the fallback function can open its own query.
        If IsNt(F_ContoTransfersDaLoco) Then
            F_ContoTransfersDaLoco = F_ContoTransfers()
        End If
    End Function

    ''' <summary>
    ''' Same lookup for row 29, with no fallback beyond 0.
    ''' </summary>
    Public Function F_ContoInviiDaloco() As Double
        Dim rs As ADODB.Recordset
        F_ContoInviiDaloco = 0
        rs = New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = " & 29 & " ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
        Else
            rs.MoveFirst()
            If IsNt(rs.Fields("idconto").Value) = False Then
                F_ContoInviiDaloco = rs.Fields("idconto").Value
            End If
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Reads row 32 and falls back to F_IdContoTransitorio when IsNt reports the value.
    ''' </summary>
    Public Function F_ContoInviiTraloco() As Double
        Dim rs As ADODB.Recordset
        F_ContoInviiTraloco = 0
        rs = New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = " & 32 & " ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
        Else
            rs.MoveFirst()
            If IsNt(rs.Fields("idconto").Value) = False Then
                F_ContoInviiTraloco = rs.Fields("idconto").Value
            End If
        End If
        rs.Close()

        If IsNt(F_ContoInviiTraloco) Then
            F_ContoInviiTraloco = F_IdContoTransitorio()
        End If
    End Function

    ''' <summary>
    ''' Same lookup for row 7, returning 0 when no usable value is found.
    ''' </summary>
    Public Function F_ContoPrestitiAProgetti() As Double
        Dim rs As ADODB.Recordset
        F_ContoPrestitiAProgetti = 0
        rs = New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = " & 7 & " ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
        Else
            rs.MoveFirst()
            If IsNt(rs.Fields("idconto").Value) = False Then
                F_ContoPrestitiAProgetti = rs.Fields("idconto").Value
            End If
        End If
        rs.Close()
    End Function

    ''' <summary>
    ''' Returns IDConto1 from tipoanagrafica row 1, or 0. The sibling functions below do the same
    ''' for rows 2 to 7.
    ''' </summary>
    Public Function Id_GruppoClienti() As Integer
        Id_GruppoClienti = 0
        Dim rs As ADODB.Recordset
        ' The query is stored in the shared sqll, so any earlier contents of sqll are lost.
        sqll = "SELECT IDConto1 From  tipoanagrafica where id = 1"
        rs = New ADODB.Recordset
        ' There is no error handler, so a missing table or a failed connection raises to the
        ' caller.
        rs.Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
        Else
            rs.MoveFirst()
            If IsNt(rs.Fields("idconto1").Value) = False Then
                ' The field is converted to Integer on assignment, so the result is limited to
                ' Integer range.
                Id_GruppoClienti = rs.Fields("idconto1").Value
            End If
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Reads row 2.
    ''' </summary>
    Public Function Id_GruppoFornitori() As Integer
        Id_GruppoFornitori = 0
        Dim rs As ADODB.Recordset
        sqll = "SELECT IDConto1 From  tipoanagrafica where id = 2"
        rs = New ADODB.Recordset
        rs.Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
        Else
            rs.MoveFirst()
            If IsNt(rs.Fields("idconto1").Value) = False Then
                Id_GruppoFornitori = rs.Fields("idconto1").Value
            End If
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Reads row 3.
    ''' </summary>
    Public Function Id_GruppoConsulente() As Integer
        Id_GruppoConsulente = 0
        Dim rs As ADODB.Recordset
        sqll = "SELECT IDConto1 From  tipoanagrafica where id = 3"
        rs = New ADODB.Recordset
        rs.Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
        Else
            rs.MoveFirst()
            If IsNt(rs.Fields("idconto1").Value) = False Then
                Id_GruppoConsulente = rs.Fields("idconto1").Value
            End If
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Reads row 4.
    ''' </summary>
    Public Function Id_GruppoDipendente() As Integer
        Id_GruppoDipendente = 0
        Dim rs As ADODB.Recordset
        sqll = "SELECT IDConto1 From  tipoanagrafica where id = 4"
        rs = New ADODB.Recordset
        rs.Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
        Else
            rs.MoveFirst()
            If IsNt(rs.Fields("idconto1").Value) = False Then
                Id_GruppoDipendente = rs.Fields("idconto1").Value
            End If
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Reads row 5.
    ''' </summary>
    Public Function Id_GruppoCollaboratore() As Integer
        Id_GruppoCollaboratore = 0
        Dim rs As ADODB.Recordset
        sqll = "SELECT IDConto1 From  tipoanagrafica where id = 5"
        rs = New ADODB.Recordset
        rs.Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
        Else
            rs.MoveFirst()
            If IsNt(rs.Fields("idconto1").Value) = False Then
                Id_GruppoCollaboratore = rs.Fields("idconto1").Value
            End If
        End If
        rs.Close()
    End Function

    ''' <summary>
    ''' Reads row 6.
    ''' </summary>
    Public Function Id_GruppoDonor() As Integer
        Id_GruppoDonor = 0
        Dim rs As ADODB.Recordset
        sqll = "SELECT IDConto1 From  tipoanagrafica where id = 6"
        rs = New ADODB.Recordset
        rs.Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
        Else
            rs.MoveFirst()
            If IsNt(rs.Fields("idconto1").Value) = False Then
                Id_GruppoDonor = rs.Fields("idconto1").Value
            End If
        End If
        rs.Close()
    End Function

    ''' <summary>
    ''' Reads row 7.
    ''' </summary>
    Public Function Id_GruppoLStaff() As Integer
        Id_GruppoLStaff = 0
        Dim rs As ADODB.Recordset
        sqll = "SELECT IDConto1 From  tipoanagrafica where id = 7"
        rs = New ADODB.Recordset
        rs.Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
        Else
            rs.MoveFirst()
            If IsNt(rs.Fields("idconto1").Value) = False Then
                Id_GruppoLStaff = rs.Fields("idconto1").Value
            End If
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Returns the IdMacro of the gruppicoge row whose idgruppo equals the argument. It returns 0
    ''' when IsNt reports the argument, when the argument is 0 or negative, or when no row exists.
    ''' </summary>
    Public Function MacroGruppo(ByRef idconto1) As Integer
        MacroGruppo = 0
        Dim RsS As ADODB.Recordset
        If IsNt(idconto1) Then Exit Function
        RsS = New ADODB.Recordset
        ' Non-positive ids skip the query entirely. For example, passing -1 returns 0 without
        ' opening the recordset.
        If idconto1 > 0 Then
            RsS.Open("SELECT idmacro From gruppicoge where idgruppo= " & idconto1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If RsS.EOF Then
                ' The recordset is closed before leaving, so the early exit does not leave it
                ' open.
                RsS.Close()
                Exit Function
            End If
            MacroGruppo = RsS.Fields("IdMacro").Value
            RsS.Close()
        End If
    End Function
    ''' <summary>
    ''' Returns True when idconto appears in tipoanagrafica.IDConto or idconto1 appears in
    ''' tipoanagrafica.IDConto1. One match is enough.
    ''' </summary>
    Public Function IdContoLeggi(ByRef idconto, ByRef idconto1) As Boolean
        Dim RsS As ADODB.Recordset
        Dim W As Boolean
        Dim W1 As Boolean
        W = False
        W1 = False
        ' Both flags and the result start False, so a failed match on both columns falls through
        ' to False.
        IdContoLeggi = False

        RsS = New ADODB.Recordset
        ' The SQL is built in the shared Ssql, so any earlier contents of Ssql are overwritten.
        Ssql = "SELECT tipoanagrafica.IDConto  "
        Ssql = Ssql & " From tipoanagrafica  "
        Ssql = Ssql & " where "
        Ssql = Ssql & " tipoanagrafica.IDConto= " & idconto
        RsS.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RsS.EOF Then
        Else
            W = True
        End If
        ' A closed ADODB recordset can be reopened, so the same object serves both queries.
        RsS.Close()

        Ssql = "SELECT tipoanagrafica.IDConto  "
        Ssql = Ssql & " From tipoanagrafica  "
        Ssql = Ssql & " where "
        ' The second query is independent of the first, so its result only sets W1.
        Ssql = Ssql & " tipoanagrafica.IDConto1= " & idconto1
        RsS.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RsS.EOF Then
        Else
            W1 = True
        End If
        RsS.Close()

        ' The function returns False only when neither column matched. For example, W True and W1
        ' False still gives True.
        If W = False And W1 = False Then Exit Function
        IdContoLeggi = True
    End Function
End Module
