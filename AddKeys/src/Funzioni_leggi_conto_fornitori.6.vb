' Looks up configured account and group ids from the database through the shared connection cn,
' with one small function per setting. Most functions read the idconto column from a fixed row of
' TabellaContiUtiliTransfersHq or TabellaContiUtiliContributi, or the IDConto1 column from a fixed
' tipoanagrafica row, and return 0 when the row or value is missing. Each function uses local
' recordsets and keeps no state between calls, except that some write the shared query strings
' sqll or Ssql. A few functions chain together: F_ContoTransfersDaLoco falls back to
' F_ContoTransfers, F_ContoInviiTraloco falls back to F_IdContoTransitorio, and IdContoRiLeggi and
' IdContoRiLeggi_1 first resolve a contact's type through F_IdTipoAnagrafica.
Partial Module Funzioni_leggi_conto_fornitori

    ''' <summary>
    ''' Returns the idconto of row id 1 of TabellaContiUtiliTransfersHq, or 0 when that row is
    ''' absent or IsNt flags the value; the later functions on the same table follow this pattern,
    ''' and only the row id changes.
    ''' </summary>
    Function F_ContoInvii() As Double
        F_ContoInvii = 0
        Dim rsc As New ADODB.Recordset
        rsc.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 1 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rsc.EOF = False Then
            rsc.MoveFirst()
            If IsNt(rsc!idconto.value) = False Then F_ContoInvii = rsc!idconto.value
        End If
        rsc.Close()
    End Function
    ''' <summary>
    ''' Reads row id 10 in the same way, then keeps the id only if F_Economico accepts it, so a
    ''' rejected id comes back as 0.
    ''' </summary>
    Function F_IdContoTransitorioE() As Double
        F_IdContoTransitorioE = 0
        Dim rsc As New ADODB.Recordset
        rsc.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 10 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rsc.EOF = False Then
            rsc.MoveFirst()
            If IsNt(rsc!idconto.value) = False Then F_IdContoTransitorioE = rsc!idconto.value
        End If
        rsc.Close()
        ' The check runs even when the lookup produced 0, so F_Economico is handed 0 in that case;
        ' for example, row 10 holding 512 that F_Economico rejects ends as 0.
        If F_Economico(F_IdContoTransitorioE) = False Then
            F_IdContoTransitorioE = 0
        End If
    End Function
    ''' <summary>
    ''' Reads row id 5; this function and F_ProgettiDebiti_V_Ong (row 6) return the configured id as
    ''' stored, without the F_Economico test used by F_IdContoTransitorioE.
    ''' </summary>
    Function F_ProgettiCreditiOng() As Double
        F_ProgettiCreditiOng = 0
        Dim rsc As New ADODB.Recordset
        rsc.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 5 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rsc.EOF = False Then
            rsc.MoveFirst()
            If IsNt(rsc!idconto.value) = False Then F_ProgettiCreditiOng = rsc!idconto.value
        End If
        rsc.Close()

    End Function
    Function F_ProgettiDebiti_V_Ong() As Double
        F_ProgettiDebiti_V_Ong = 0
        Dim rsc As New ADODB.Recordset
        rsc.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 6 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rsc.EOF = False Then
            rsc.MoveFirst()
            If IsNt(rsc!idconto.value) = False Then F_ProgettiDebiti_V_Ong = rsc!idconto.value
        End If
        rsc.Close()
    End Function
    ''' <summary>
    ''' Rows 30 and 31 (this function and F_CreditiSad) are separate settings, and each returns 0 on
    ''' its own when its row is missing.
    ''' </summary>
    Function F_DebitiSad() As Double
        F_DebitiSad = 0
        Dim rsc As New ADODB.Recordset
        rsc.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 30 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rsc.EOF = False Then
            rsc.MoveFirst()
            If IsNt(rsc!idconto.value) = False Then F_DebitiSad = rsc!idconto.value
        End If
        rsc.Close()

    End Function
    Function F_CreditiSad() As Double
        F_CreditiSad = 0
        Dim rsc As New ADODB.Recordset
        rsc.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 31 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rsc.EOF = False Then
            rsc.MoveFirst()
            If IsNt(rsc!idconto.value) = False Then F_CreditiSad = rsc!idconto.value
        End If
        rsc.Close()
    End Function
    ''' <summary>
    ''' Reads row id 28, with F_ContoTransfers (row id 2) as the fallback.
    ''' </summary>
    Function F_ContoTransfersDaLoco() As Double
        F_ContoTransfersDaLoco = 0
        Dim rsc As New ADODB.Recordset
        rsc.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 28 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rsc.EOF = False Then
            rsc.MoveFirst()
            If IsNt(rsc!idconto.value) = False Then F_ContoTransfersDaLoco = rsc!idconto.value
        End If
        rsc.Close()
        ' The fallback is decided by IsNt on the Double result, not on the recordset field; a
        ' missing row leaves 0 here, so whether row 2 is consulted in that case depends on how
        ' IsNt treats 0.
        If IsNt(F_ContoTransfersDaLoco) = True Then
            F_ContoTransfersDaLoco = F_ContoTransfers()
        End If
    End Function
    ''' <summary>
    ''' Reads row id 29; unlike F_ContoTransfersDaLoco it has no fallback, so an unset row gives 0.
    ''' </summary>
    Function F_ContoInviiDaloco() As Double
        F_ContoInviiDaloco = 0
        Dim rsc As New ADODB.Recordset
        rsc.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 29 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rsc.EOF = False Then
            rsc.MoveFirst()
            If IsNt(rsc!idconto.value) = False Then F_ContoInviiDaloco = rsc!idconto.value
        End If
        rsc.Close()
    End Function
    ''' <summary>
    ''' Reads row id 32 and falls back to F_IdContoTransitorio under the same IsNt test that
    ''' F_ContoTransfersDaLoco uses.
    ''' </summary>
    Function F_ContoInviiTraloco() As Double
        F_ContoInviiTraloco = 0
        Dim rsc As New ADODB.Recordset
        rsc.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 32 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rsc.EOF = False Then
            rsc.MoveFirst()
            If IsNt(rsc!idconto.value) = False Then F_ContoInviiTraloco = rsc!idconto.value
        End If
        rsc.Close()
        If IsNt(F_ContoInviiTraloco) = True Then
            F_ContoInviiTraloco = F_IdContoTransitorio()
        End If
    End Function
    Function F_ContoPrestitiAProgetti() As Double
        F_ContoPrestitiAProgetti = 0
        Dim rsc As New ADODB.Recordset
        rsc.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 7 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rsc.EOF = False Then
            rsc.MoveFirst()
            If IsNt(rsc!idconto.value) = False Then F_ContoPrestitiAProgetti = rsc!idconto.value
        End If
        rsc.Close()

    End Function
    ''' <summary>
    ''' Returns the state id of the current office Id_sedeGlobale from elencosedi; the default is 1
    ''' rather than 0, so a missing office row or a flagged idstato reads as state 1.
    ''' </summary>
    Function Id_StatoGlobale() As Integer
        Id_StatoGlobale = 1
        Dim rs As New ADODB.Recordset
        ' Builds the query in the shared sqll string by concatenating Id_sedeGlobale, so the text
        ' must form valid SQL, and any code relying on sqll sees it overwritten.
        sqll = "select idstato from elencosedi where idsede = " & Id_sedeGlobale
        rs.Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF = False AndAlso IsNt(rs!IdStato.value) = False Then
            Id_StatoGlobale = rs!IdStato.value
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Returns IDConto1 of tipoanagrafica row id 1; the next six functions do the same for rows 2
    ''' to 7. Each returns Integer, so the stored value is converted on assignment, and a value
    ''' outside the Integer range raises an overflow.
    ''' </summary>
    Function Id_GruppoClienti() As Integer
        Id_GruppoClienti = 0

        sqll = "SELECT IDConto1 From  tipoanagrafica where id = 1"
        Dim rs2 As New ADODB.Recordset
        rs2.Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs2.EOF = False Then
            rs2.MoveFirst()
            If IsNt(rs2!idconto1.value) = False Then Id_GruppoClienti = rs2!idconto1.value
        End If
        rs2.Close()

    End Function
    Function Id_GruppoFornitori() As Integer
        Id_GruppoFornitori = 0

        sqll = "SELECT IDConto1 From  tipoanagrafica where id = 2"
        Dim rs2 As New ADODB.Recordset
        rs2.Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs2.EOF = False Then
            rs2.MoveFirst()
            If IsNt(rs2!idconto1.value) = False Then Id_GruppoFornitori = rs2!idconto1.value
        End If
        rs2.Close()

    End Function
    Function Id_GruppoConsulente() As Integer
        Id_GruppoConsulente = 0

        sqll = "SELECT IDConto1 From  tipoanagrafica where id = 3"
        Dim rs2 As New ADODB.Recordset
        rs2.Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs2.EOF = False Then
            rs2.MoveFirst()
            If IsNt(rs2!idconto1.value) = False Then Id_GruppoConsulente = rs2!idconto1.value
        End If
        rs2.Close()

    End Function
    Function Id_GruppoDipendente() As Integer
        Id_GruppoDipendente = 0

        sqll = "SELECT IDConto1 From  tipoanagrafica where id = 4"
        Dim rs2 As New ADODB.Recordset
        rs2.Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs2.EOF = False Then
            rs2.MoveFirst()
            If IsNt(rs2!idconto1.value) = False Then Id_GruppoDipendente = rs2!idconto1.value
        End If
        rs2.Close()

    End Function
    Function Id_GruppoCollaboratore() As Integer
        Id_GruppoCollaboratore = 0

        sqll = "SELECT IDConto1 From  tipoanagrafica where id = 5"
        Dim rs2 As New ADODB.Recordset
        rs2.Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs2.EOF = False Then
            rs2.MoveFirst()
            If IsNt(rs2!idconto1.value) = False Then Id_GruppoCollaboratore = rs2!idconto1.value
        End If
        rs2.Close()

    End Function
    Function Id_GruppoDonor() As Integer
        Id_GruppoDonor = 0

        sqll = "SELECT IDConto1 From  tipoanagrafica where id = 6"
        Dim rs2 As New ADODB.Recordset
        rs2.Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs2.EOF = False Then
            rs2.MoveFirst()
            If IsNt(rs2!idconto1.value) = False Then Id_GruppoDonor = rs2!idconto1.value
        End If
        rs2.Close()

    End Function
    Function Id_GruppoLStaff() As Integer
        Id_GruppoLStaff = 0

        sqll = "SELECT IDConto1 From  tipoanagrafica where id = 7"
        Dim rs2 As New ADODB.Recordset
        rs2.Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs2.EOF = False Then
            rs2.MoveFirst()
            If IsNt(rs2!idconto1.value) = False Then Id_GruppoLStaff = rs2!idconto1.value
        End If
        rs2.Close()

    End Function
    ''' <summary>
    ''' Returns the idmacro of group idconto1 from gruppicoge, or 0 when IsNt flags idconto1, when
    ''' idconto1 is not positive, or when no row exists; for example, idconto1 = 12 with a row
    ''' holding idmacro 3 gives 3, while idconto1 = -4 gives 0 without any query.
    ''' </summary>
    Function MacroGruppo(ByRef idconto1) As Integer
        MacroGruppo = 0
        If IsNt(idconto1) = True Then Exit Function

        Dim rs2 As New ADODB.Recordset
        ' idconto1 is untyped and passed ByRef, so this comparison and the concatenation below use
        ' late-bound conversion of whatever the caller passed; the function never writes it back.
        If idconto1 > 0 Then

            rs2.Open("SELECT idmacro From gruppicoge where idgruppo= " & idconto1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rs2.EOF = True Then
            Else
                MacroGruppo = rs2!IdMacro.value
                rs2.Close()
                Exit Function
            End If
            rs2.Close()


            Exit Function
        End If
    End Function
    ''' <summary>
    ''' Returns True when idconto matches IDConto in any tipoanagrafica row or idconto1 matches
    ''' IDConto1 in any row; for example, an idconto with no match but an idconto1 found in one row
    ''' still gives True.
    ''' </summary>
    Function IdContoLeggi(ByRef idconto, ByRef idconto1) As Boolean
        Dim PASSA As Boolean = False
        Dim PASSA1 As Boolean = False

        IdContoLeggi = False
        Dim rs2 As New ADODB.Recordset
        Ssql = "SELECT tipoanagrafica.IDConto  "
        Ssql = Ssql & " From tipoanagrafica  "
        Ssql = Ssql & " where "
        ' CDbl converts the argument before concatenation, so a value that cannot become a number
        ' raises an error instead of producing SQL.
        Ssql = Ssql & " tipoanagrafica.IDConto= " & CDbl(idconto)
        rs2.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs2.EOF = True Then
        Else
            PASSA = True
        End If
        rs2.Close()

        Ssql = "SELECT tipoanagrafica.IDConto  "
        Ssql = Ssql & " From tipoanagrafica  "
        Ssql = Ssql & " where "
        Ssql = Ssql & " tipoanagrafica.IDConto1= " & CDbl(idconto1)
        ' Both queries always run, even when the first already matched, because the result is
        ' decided only after both flags are set.
        rs2.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs2.EOF = True Then
        Else
            PASSA1 = True
        End If
        rs2.Close()

        ' The False set at the start survives only when neither flag was set.
        If PASSA = False And PASSA1 = False Then
            Exit Function
        End If
        IdContoLeggi = True
    End Function
    ''' <summary>
    ''' Returns idconto of row id 1 of TabellaContiUtiliContributi, or 0; this function and the next
    ''' three (rows 2 to 4) skip MoveFirst and rely on ADO placing a freshly opened non-empty
    ''' recordset on its first row.
    ''' </summary>
    Function F_CreditoContratto() As Double

        F_CreditoContratto = 0
        sqll = "SELECT * From  TabellaContiUtiliContributi where id = 1"
        Dim rs2 As New ADODB.Recordset
        rs2.Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs2.EOF = False Then
            If IsNt(rs2!idconto.value) = False Then F_CreditoContratto = rs2!idconto.value
        End If
        rs2.Close()
    End Function
    Function F_CdoEf() As Double

        F_CdoEf = 0
        sqll = "SELECT * From  TabellaContiUtiliContributi where id = 2"
        Dim rs2 As New ADODB.Recordset
        rs2.Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs2.EOF = False Then
            If IsNt(rs2!idconto.value) = False Then F_CdoEf = rs2!idconto.value
        End If
        rs2.Close()
    End Function
    Function F_CdoOng() As Double

        F_CdoOng = 0
        sqll = "SELECT * From  TabellaContiUtiliContributi where id = 3"
        Dim rs2 As New ADODB.Recordset
        rs2.Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs2.EOF = False Then
            If IsNt(rs2!idconto.value) = False Then F_CdoOng = rs2!idconto.value
        End If
        rs2.Close()
    End Function
    Function F_CdoCp() As Double

        F_CdoCp = 0
        sqll = "SELECT * From  TabellaContiUtiliContributi where id = 4"
        Dim rs2 As New ADODB.Recordset
        rs2.Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs2.EOF = False Then
            If IsNt(rs2!idconto.value) = False Then F_CdoCp = rs2!idconto.value
        End If
        rs2.Close()
    End Function
    ''' <summary>
    ''' Returns the Idtipoanagrafica of contact idContatto, with 2 as the result whenever the lookup
    ''' does not succeed.
    ''' </summary>
    Function F_IdTipoAnagrafica(ByRef idContatto) As Double
        F_IdTipoAnagrafica = 2
        ' A contact that IsNt flags returns 2 without any query.
        If IsNt(idContatto) = True Then
            Exit Function
        End If

        Dim idt As Integer
        ' The conversion to Integer happens before the error handler is installed, so a value that
        ' cannot convert still raises an error to the caller.
        idt = idContatto
        sqll = "select Idtipoanagrafica from contatti where idcontatto = " & idt
        Dim rsf As New ADODB.Recordset

        ' From here, any error jumps to pinco0, whose Resume Next continues at the statement after
        ' the failing one. With no contact row, reading the field fails, the assignment is skipped
        ' and 2 is kept; a null Idtipoanagrafica fails the Double assignment in the same way.
        On Error GoTo pinco0
        rsf.Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockUnspecified)
        F_IdTipoAnagrafica = rsf!Idtipoanagrafica.value
        rsf.Close()
        Exit Function
pinco0:
        Resume Next
    End Function
    ''' <summary>
    ''' Returns True when any tipoanagrafica row has IDConto equal to idconto, and False when none
    ''' does or IsNt flags the argument; this is the first test of IdContoLeggi on its own.
    ''' </summary>
    Function F_Anagrafica(ByRef idconto) As Boolean
        F_Anagrafica = False
        Dim rs2 As New ADODB.Recordset
        If IsNt(idconto) = True Then
            Exit Function
        End If
        Ssql = "SELECT *  "
        Ssql = Ssql & " From tipoanagrafica  "
        Ssql = Ssql & " where "
        Ssql = Ssql & " tipoanagrafica.IDConto= " & CDbl(idconto)
        rs2.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs2.EOF = True Then
        Else
            F_Anagrafica = True
        End If
        rs2.Close()
    End Function
    ''' <summary>
    ''' Resolves the contact's type through F_IdTipoAnagrafica, then returns IDConto of the
    ''' TipoAnagrafica row with that IdTipoAnagrafica, or 0; an unknown contact therefore yields the
    ''' IDConto of type 2.
    ''' </summary>
    Function IdContoRiLeggi(ByRef idContatto) As Double
        Dim rs As New ADODB.Recordset
        ' Rows are matched here on the IdTipoAnagrafica column, not on the id column used by the
        ' Id_Gruppo functions; F_IdTipoAnagrafica runs its own query first and may write sqll,
        ' while Ssql is assigned only after that call returns.
        Ssql = "Select * from TipoAnagrafica where IdTipoAnagrafica = " & F_IdTipoAnagrafica(idContatto)
        rs.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF = False AndAlso IsNt(rs!idconto.value) = False Then
            IdContoRiLeggi = rs!idconto.value
        Else
            IdContoRiLeggi = 0
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Does the same lookup as IdContoRiLeggi but returns IDConto1; it sets no explicit default, so
    ''' a missing row or flagged value returns the Double function's default of 0.
    ''' </summary>
    Function IdContoRiLeggi_1(ByRef idContatto) As Double


        Dim rs2 As New ADODB.Recordset
        Ssql = "Select * from TipoAnagrafica where IdTipoAnagrafica = " & F_IdTipoAnagrafica(idContatto)
        rs2.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs2.EOF = False Then

            If IsNt(rs2!idconto1.value) = False Then IdContoRiLeggi_1 = rs2!idconto1.value
        End If
        rs2.Close()
    End Function
    ''' <summary>
    ''' Reads row id 27 of TabellaContiUtiliTransfersHq; F_AnticipiItalia below reads row 14 in the
    ''' same way.
    ''' </summary>
    Function F_AnticipiEspatriati() As Double
        F_AnticipiEspatriati = 0
        Dim rsc As New ADODB.Recordset
        rsc.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 27 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rsc.EOF = False Then
            rsc.MoveFirst()
            If IsNt(rsc!idconto.value) = False Then F_AnticipiEspatriati = rsc!idconto.value
        End If
        rsc.Close()

    End Function
    Function F_AnticipiItalia() As Double
        F_AnticipiItalia = 0
        Dim rsc As New ADODB.Recordset
        rsc.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 14 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rsc.EOF = False Then
            rsc.MoveFirst()
            If IsNt(rsc!idconto.value) = False Then F_AnticipiItalia = rsc!idconto.value
        End If
        rsc.Close()

    End Function
    ''' <summary>
    ''' Reads row id 2; besides its direct callers, F_ContoTransfersDaLoco uses it as a fallback, so
    ''' changing this row also changes that function's result whenever the fallback applies.
    ''' </summary>
    Function F_ContoTransfers() As Double
        F_ContoTransfers = 0
        Dim rsc As New ADODB.Recordset
        rsc.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 2 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rsc.EOF = False Then
            rsc.MoveFirst()
            If IsNt(rsc!idconto.value) = False Then F_ContoTransfers = rsc!idconto.value
        End If
        rsc.Close()

    End Function


End Module
