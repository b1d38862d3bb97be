' Reads configured account and group ids from the TabellaContiUtili and
' TabellaContiUtiliTransfersHq lookup tables by fixed row id, computes the next contact id within
' a per-sede block, and builds SQL WHERE fragments that filter accounts by their IdGruppi code.
' Each reader opens a keyset, pessimistic-lock ADODB recordset on the shared connection cn, copies
' one column when the row exists and the value passes IsNt, and closes it. Most readers return 0
' when the row or value is absent. Several methods overwrite the module-level Ssql, sqll or
' C_Temp1, so a caller relying on those after a call sees new contents. The Stringa functions
' touch no database and only return text for callers to splice into queries.
Partial Module Funzioni_leggi_conto_fornitori

    ''' <summary>
    ''' Returns the next contact id inside the block reserved for the current sede, which runs from
    ''' Id_sedeGlobale*100000 to that base plus 99999. Example: sede 3 gives base 300000. If the
    ''' highest contact in 300000..399999 is 300042, the offset is 42 and the result is 300043. With
    ''' no contacts in the block the offset stays 0 and the result is 300001.
    ''' </summary>
    Public Function Id_NuovoContatto() As Double
        Id_NuovoContatto = 0
        ' The sede id must be available before the base is computed, so IdSedeGlobal is called
        ' first when IsNt flags it.
        If IsNt(Id_sedeGlobale) Then IdSedeGlobal()
        Dim IdAzienda As Long
        ' Int drops any fraction left after scaling, and the Long holds bases beyond the Integer
        ' range.
        IdAzienda = Int(Id_sedeGlobale * 100000)
        Dim rs As New ADODB.Recordset
        ' MAX over an empty range still yields one row whose value is NULL, so it is the IsNt
        ' check below, not the EOF check, that handles an empty block.
        Ssql = "Select Max(idcontatto) as Massimo " & _
                " from contatti " & _
                " where Idcontatto between " & IdAzienda & " and " & IdAzienda + 99999
        rs.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            If Not IsNt(rs("Massimo").Value) Then
                Dim C_Temp1 As Integer
                ' C_Temp1 is local here and shadows the module-level one that F_IdContoTransitorio
                ' writes. The BETWEEN range keeps the offset below 100000, so it fits in an
                ' Integer.
                C_Temp1 = rs("Massimo").Value - IdAzienda
                If Not IsNt(C_Temp1) Then
                    If C_Temp1 > 0 Then
                        Id_NuovoContatto = C_Temp1
                    Else
                        Id_NuovoContatto = 0
                    End If
                Else
                    Id_NuovoContatto = 0
                End If
            Else
                Id_NuovoContatto = 0
            End If
        Else
            Id_NuovoContatto = 0
        End If
        rs.Close()
        rs = Nothing
        ' Adds the base back and steps one past the highest offset found, giving base plus 1 in
        ' every fallback case.
        Id_NuovoContatto = IdAzienda + Id_NuovoContatto + 1
    End Function
    ''' <summary>
    ''' Unlike its neighbours this reads row 18 of bustetabellacontiutili rather than
    ''' TabellaContiUtili. It returns 0 when the row is missing or its idconto fails IsNt.
    ''' </summary>
    Public Function Id_ContoOneriLocali() As Double
        Id_ContoOneriLocali = 0
        Dim rs As New ADODB.Recordset
        rs.Open("Select * from bustetabellacontiutili where id = 18", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            ' MoveFirst is reached only after the EOF check, so an empty result never calls it.
            ' The readers that omit it read the same first row.
            rs.MoveFirst()
            If Not IsNt(rs("idconto").Value) Then Id_ContoOneriLocali = rs("idconto").Value
        End If
        rs.Close()
    End Function
    Public Function Id_ContoOneriNonRendicontabili() As Double
        Id_ContoOneriNonRendicontabili = 0
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtili where id = 20 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            rs.MoveFirst()
            If Not IsNt(rs("idconto").Value) Then Id_ContoOneriNonRendicontabili = rs("idconto").Value
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Reads transfers row 20, the same row IdContoLeggiRecupero reads. It checks EOF first and
    ''' returns 0 instead of raising on an empty result.
    ''' </summary>
    Public Function Id_ContoRecupero() As Double
        Id_ContoRecupero = 0
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 20 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            rs.MoveFirst()
            If Not IsNt(rs("idconto").Value) Then Id_ContoRecupero = rs("idconto").Value
        End If
        rs.Close()
    End Function
    Public Function F_IdContoTransitorio() As Double
        F_IdContoTransitorio = 0
        ' Writes the shared module-level C_Temp1 rather than a local. Resetting it to 0 first
        ' keeps a missing value from carrying over an earlier number.
        C_Temp1 = 0
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtili where id = 16 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            rs.MoveFirst()
            If Not IsNt(rs("idconto").Value) Then C_Temp1 = rs("idconto").Value
            F_IdContoTransitorio = C_Temp1
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Reads idconto of row 7. Id_CreditiProgettiRealizzati reads the same row and column, and
    ''' Id_GruppoRimanenze reads IDConto1 of it.
    ''' </summary>
    Public Function Id_ContoRimanenze() As Double
        Id_ContoRimanenze = 0
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtili where id = 7 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            rs.MoveFirst()
            If Not IsNt(rs("idconto").Value) Then Id_ContoRimanenze = rs("idconto").Value
        End If
        rs.Close()
    End Function
    Public Function Id_CreditiProgettiRealizzati() As Double
        Id_CreditiProgettiRealizzati = 0
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtili where id = 7 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            rs.MoveFirst()
            If Not IsNt(rs("idconto").Value) Then Id_CreditiProgettiRealizzati = rs("idconto").Value
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Only IDConto1 is selected, and ADO matches field names without regard to case, so idconto1
    ''' finds it.
    ''' </summary>
    Public Function Id_GruppoRimanenze() As Double
        Id_GruppoRimanenze = 0
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT  IDConto1 From TabellaContiUtili where id = 7 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            rs.MoveFirst()
            If Not IsNt(rs("idconto1").Value) Then Id_GruppoRimanenze = rs("idconto1").Value
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Group counterpart of Id_contoApertura and AperturaPatrimoniale: same row 1, but the IDConto1
    ''' column.
    ''' </summary>
    Public Function Id_GruppoApertura() As Double
        Id_GruppoApertura = 0
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT  IDConto1 From TabellaContiUtili where id = 1 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            rs.MoveFirst()
            If Not IsNt(rs("idconto1").Value) Then Id_GruppoApertura = rs("idconto1").Value
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Reads the same row 1 idconto as Id_contoApertura but returns Integer. The value is converted
    ''' on assignment, and one outside the Integer range raises an overflow.
    ''' </summary>
    Public Function AperturaPatrimoniale() As Integer
        Dim rs As New ADODB.Recordset
        AperturaPatrimoniale = 0
        sqll = " select * from tabellacontiutili where id = 1"
        rs.Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            If Not IsNt(rs("idconto").Value) Then
                AperturaPatrimoniale = rs("idconto").Value
            End If
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Picks the row by the sign of importo: a strictly positive amount uses row 19, while zero or
    ''' a negative amount uses row 18. Example: 150.00 reads row 19 as Id_contoDiffCambioP does, and
    ''' 0 or -150.00 reads row 18 as Id_contoDiffCambioA does. importo is passed ByRef but only
    ''' read.
    ''' </summary>
    Public Function Id_contoDifferenzaCambio(ByRef importo As Decimal) As Double
        Id_contoDifferenzaCambio = 0
        Dim rs As New ADODB.Recordset
        sqll = "SELECT  * From TabellaContiUtili "
        sqll = sqll & " where id = "
        If importo > 0 Then
            sqll = sqll & " 19 "
        Else
            sqll = sqll & " 18"
        End If
        rs.Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            rs.MoveFirst()
            If Not IsNt(rs("idconto").Value) Then Id_contoDifferenzaCambio = rs("idconto").Value
        End If
        rs.Close()
    End Function
    Public Function Id_contoDiffCambioA() As Double
        Id_contoDiffCambioA = 0
        Dim rs As New ADODB.Recordset
        sqll = "SELECT  * From TabellaContiUtili "
        sqll = sqll & " where id = 18"
        rs.Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            rs.MoveFirst()
            If Not IsNt(rs("idconto").Value) Then Id_contoDiffCambioA = rs("idconto").Value
        End If
        rs.Close()
    End Function
    Public Function Id_contoDiffCambioP() As Double
        Id_contoDiffCambioP = 0
        Dim rs As New ADODB.Recordset
        sqll = "SELECT  * From TabellaContiUtili "
        sqll = sqll & " where id =  19 "
        rs.Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            rs.MoveFirst()
            If Not IsNt(rs("idconto").Value) Then Id_contoDiffCambioP = rs("idconto").Value
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Rows 26 to 29 pair up by suffix: the A variants read rows 27 and 29, and the P variants read
    ''' rows 26 and 28.
    ''' </summary>
    Public Function Id_contoFdoRischiCambioA() As Double
        Dim rs As New ADODB.Recordset
        Id_contoFdoRischiCambioA = 0
        rs.Open("SELECT  * From TabellaContiUtili where id = 27 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            rs.MoveFirst()
            If Not IsNt(rs("idconto").Value) Then Id_contoFdoRischiCambioA = rs("idconto").Value
        End If
        rs.Close()
    End Function
    Public Function Id_contoFdoRischiCambioP() As Double
        Dim rs As New ADODB.Recordset
        Id_contoFdoRischiCambioP = 0
        rs.Open("SELECT  * From TabellaContiUtili where id = 26 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            rs.MoveFirst()
            If Not IsNt(rs("idconto").Value) Then Id_contoFdoRischiCambioP = rs("idconto").Value
        End If
        rs.Close()
    End Function
    Public Function Id_contoSpravvRischiCambioA() As Double
        Dim rs As New ADODB.Recordset
        Id_contoSpravvRischiCambioA = 0
        rs.Open("SELECT  * From TabellaContiUtili where id = 29 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            rs.MoveFirst()
            If Not IsNt(rs("idconto").Value) Then Id_contoSpravvRischiCambioA = rs("idconto").Value
        End If
        rs.Close()
    End Function
    Public Function Id_contoSpravvRischiCambioP() As Double
        Dim rs As New ADODB.Recordset
        Id_contoSpravvRischiCambioP = 0
        rs.Open("SELECT  * From TabellaContiUtili where id = 28 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            If Not IsNt(rs("idconto").Value) Then Id_contoSpravvRischiCambioP = rs("idconto").Value
        End If
        rs.Close()
    End Function
    Public Function Id_contoApertura() As Double
        Id_contoApertura = 0
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtili where id = 1 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            If Not IsNt(rs("idconto").Value) Then Id_contoApertura = rs("idconto").Value
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' The closing accounts use row 2 for this E variant and row 5 for Id_contoChiusuraP. The
    ''' surplus accounts between them use rows 3 and 4.
    ''' </summary>
    Public Function Id_contoChiusuraE() As Double
        Id_contoChiusuraE = 0
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtili where id = 2 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            If Not IsNt(rs("idconto").Value) Then Id_contoChiusuraE = rs("idconto").Value
        End If
        rs.Close()
    End Function
    Public Function F_ContoAvanzoEsercizioE() As Double
        F_ContoAvanzoEsercizioE = 0
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtili where id = 3 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            rs.MoveFirst()
            If Not IsNt(rs("idconto").Value) Then F_ContoAvanzoEsercizioE = rs("idconto").Value
        End If
        rs.Close()
    End Function
    Public Function F_ContoAvanzoEsercizioP() As Double
        F_ContoAvanzoEsercizioP = 0
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtili where id = 4 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            rs.MoveFirst()
            If Not IsNt(rs("idconto").Value) Then F_ContoAvanzoEsercizioP = rs("idconto").Value
        End If
        rs.Close()
    End Function
    Public Function Id_contoChiusuraP() As Double
        Id_contoChiusuraP = 0
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtili where id =5 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            If Not IsNt(rs("idconto").Value) Then Id_contoChiusuraP = rs("idconto").Value
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Row 6. With this reader, each of TabellaContiUtili rows 1 to 7 is read by some function in
    ''' this module.
    ''' </summary>
    Public Function Id_ContoAperturaMagazzinoIniziale() As Double
        Id_ContoAperturaMagazzinoIniziale = 0
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtili where id = 6 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            rs.MoveFirst()
            If Not IsNt(rs("idconto").Value) Then Id_ContoAperturaMagazzinoIniziale = rs("idconto").Value
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Reads row 8 of TabellaContiUtiliTransfersHq, not of TabellaContiUtili.
    ''' </summary>
    Public Function Id_ContoCreditiOng() As Double
        Id_ContoCreditiOng = 0
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 8 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            rs.MoveFirst()
            If Not IsNt(rs("idconto").Value) Then Id_ContoCreditiOng = rs("idconto").Value
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Builds a WHERE fragment matching C.IV.* groups at level 3 or group D.03.I at level 2.
    ''' IdGruppi is qualified with Tabella, which is spliced in as given and so must be a name or
    ''' alias in the caller's query. The level column is IDMastro when Tabella is conti in any
    ''' letter case and IDMacro otherwise, and it is left unqualified. Example: Conti yields (
    ''' (Conti.IdGruppi LIKE N'C.IV.%') AND ( IDMastro = 3) OR (Conti.IdGruppi = N'D.03.I') AND (
    ''' IDMastro = 2) ).
    ''' </summary>
    Public Function StringaIdGruppoCogeBanca(ByRef Tabella As String) As String
        Dim Stringa As String = ""
        StringaIdGruppoCogeBanca = Stringa
        Dim sSqll As String = " ("
        sSqll = sSqll & "(" & Tabella & ".IdGruppi LIKE N'C.IV.%') "
        sSqll = sSqll & " AND ("
        If LCase(Tabella) = "conti" Then
            sSqll = sSqll & " IDMastro "
        Else
            sSqll = sSqll & " IDMacro "
        End If
        ' No parentheses enclose each AND pair, but SQL gives AND precedence over OR. The text
        ' therefore still means (C.IV and level 3) or (D.03.I and level 2). The outer parenthesis
        ' keeps the whole OR together when a caller appends further conditions.
        sSqll = sSqll & "= 3) OR"
        sSqll = sSqll & " (" & Tabella & ".IdGruppi = N'D.03.I') "
        sSqll = sSqll & " AND ("
        If LCase(Tabella) = "conti" Then
            sSqll = sSqll & " IDMastro "
        Else
            sSqll = sSqll & " IDMacro "
        End If
        sSqll = sSqll & " = 2) "
        sSqll = sSqll & ")"
        Stringa = sSqll
        StringaIdGruppoCogeBanca = Stringa
    End Function
    ''' <summary>
    ''' Each fragment starts with a space and is parenthesised, so it can follow WHERE or AND
    ''' directly. IdGruppi is unqualified, so only one table in the caller's query may expose it.
    ''' This fragment matches the two exact codes ending in .2.
    ''' </summary>
    Public Function StringaCassaLoco() As String
        Dim Stringa As String = ""
        StringaCassaLoco = Stringa
        Dim sSqll As String = " ((IdGruppi = N'C.IV.2.2') OR"
        sSqll = sSqll & " (IdGruppi = N'C.IV.3.2'))"
        Stringa = sSqll
        StringaCassaLoco = Stringa
    End Function
    ''' <summary>
    ''' The % matches any tail, so N'C.IV.2.%' takes every code under C.IV.2., including the .1 and
    ''' .2 codes that StringaCassaItalia and StringaCassaLoco match separately.
    ''' </summary>
    Public Function StringaCassa() As String
        Dim Stringa As String = ""
        StringaCassa = Stringa
        Dim sSqll As String = " ((IdGruppi Like N'C.IV.2.%')  OR"
        sSqll = sSqll & " (IdGruppi Like N'C.IV.3.%'))"
        Stringa = sSqll
        StringaCassa = Stringa
    End Function


    ''' <summary>
    ''' Without a wildcard these LIKE patterns match only the exact codes C.IV.2.1 and C.IV.3.1, the
    ''' .1 counterparts of StringaCassaLoco.
    ''' </summary>
    Public Function StringaCassaItalia() As String
        Dim Stringa As String = ""
        StringaCassaItalia = Stringa
        'in italia
        Dim sSqll As String = " ((IdGruppi Like N'C.IV.2.1')  OR"
        sSqll = sSqll & " (IdGruppi Like N'C.IV.3.1'))"
        Stringa = sSqll
        StringaCassaItalia = Stringa
    End Function

    Public Function StringaBancaSoloLoco() As String
        Dim Stringa As String = ""
        StringaBancaSoloLoco = Stringa
        Dim sSqll As String = " ( IdGruppi = N'C.IV.1.2')  "
        Stringa = sSqll
        StringaBancaSoloLoco = Stringa
    End Function
    ''' <summary>
    ''' The % sits in the middle, so any C.IV. code ending in .2 matches, for example C.IV.1.2,
    ''' C.IV.2.2 and C.IV.3.2. StringaFinCashItalia does the same for the .1 ending, and
    ''' StringaFinCash takes every C.IV. code.
    ''' </summary>
    Public Function StringaFinCashLoco() As String
        Dim Stringa As String = ""
        StringaFinCashLoco = Stringa
        Dim sSqll As String = " (IdGruppi like N'C.IV.%.2')"
        Stringa = sSqll
        StringaFinCashLoco = Stringa
    End Function
    Public Function StringaFinCashItalia() As String
        Dim Stringa As String = ""
        StringaFinCashItalia = Stringa
        Dim sSqll As String = " (IdGruppi LIKE N'C.IV.%.1') "
        Stringa = sSqll
        StringaFinCashItalia = Stringa
    End Function
    Public Function StringaFinCash() As String
        Dim Stringa As String = ""
        StringaFinCash = Stringa
        Dim sSqll As String = " (IdGruppi like N'C.IV.%') "
        Stringa = sSqll
        StringaFinCash = Stringa
    End Function
    ''' <summary>
    ''' The result has a top-level OR and no enclosing parentheses. A caller combining it with other
    ''' AND conditions must wrap it, or the OR splits the filter.
    ''' </summary>
    Public Function StringaBancaSede(ByVal Parametro1 As String, ByVal Parametro2 As String) As String
        Dim Stringa As String = ""
        StringaBancaSede = Stringa
        Dim sSqll As String = " ((IdGruppi like N'C.IV.%.1') AND (IDMacro = 3)) OR"
        sSqll = sSqll & " ((IdGruppi = N'D.03.II') AND (IDMacro = 2)) "
        Stringa = sSqll
        StringaBancaSede = Stringa
    End Function
    ''' <summary>
    ''' Legge TabellaContiUtiliTransfersHq
    ''' </summary>
    Public Function IdgruppoLeggiCash(ByRef IdCassa As Object, ByRef IdBanca As Object, _
                                      ByRef idTransf As Object, ByRef idtrasf1 As Object, _
                                      ByRef IdTerzi As Object, ByRef IdTerzi1 As Object, _
                                      ByRef IdDonor As Integer) As String
        ' Fills the ByRef outputs from several rows. The first two rows with id above 9, in id
        ' order, give IdCassa and IdBanca, and rows 2, 1 and 21 give idTransf, idtrasf1 and
        ' IdDonor from IDConto1. IdTerzi comes from F_ContoTransfers and IdTerzi1 from the idconto
        ' column of row 15. Under On Error Resume Next, a missing row or failing read skips that
        ' assignment, so the output keeps whatever value the caller passed.
        On Error Resume Next
        Ssql = "select * from TabellaContiUtiliTransfersHq where id > 9 order by id"
        Dim rs As New ADODB.Recordset
        rs.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rs.MoveFirst()
        If Not IsNt(rs("idconto1").Value) Then IdCassa = rs("idconto1").Value
        ' Position matters here: IdBanca comes from whichever row follows the cassa row. Adding a
        ' row with an id between them changes which account is returned.
        rs.MoveNext()
        If Not IsNt(rs("idconto1").Value) Then IdBanca = rs("idconto1").Value
        rs.Close()

        Ssql = "select * from TabellaContiUtiliTransfersHq where id =2 "
        rs.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rs.MoveFirst()
        If Not IsNt(rs("idconto1").Value) Then idTransf = rs("idconto1").Value
        rs.Close()

        Ssql = "select * from TabellaContiUtiliTransfersHq where id =1 "
        rs.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rs.MoveFirst()
        If Not IsNt(rs("idconto1").Value) Then idtrasf1 = rs("idconto1").Value
        rs.Close()

        Ssql = "select * from TabellaContiUtiliTransfersHq where id =21 "
        rs.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rs.MoveFirst()
        ' IdDonor is an Integer, so the value is converted on assignment. A failing conversion is
        ' passed over by On Error Resume Next, and IdDonor keeps its previous value.
        If Not IsNt(rs("idconto1").Value) Then IdDonor = rs("idconto1").Value
        rs.Close()

        ' Both are zeroed before being read, so unlike the other outputs they never keep the
        ' caller's value when their source fails.
        IdTerzi = 0
        IdTerzi1 = 0
        IdTerzi = F_ContoTransfers()

        Ssql = "select * from TabellaContiUtiliTransfersHq where id =15 "
        rs.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rs.MoveFirst()
        If Not IsNt(rs("idconto").Value) Then IdTerzi1 = rs("idconto").Value
        rs.Close()

    End Function

    ''' <summary>
    ''' Returns IDConto1 of transfers row 20 without an EOF check, so an empty result makes
    ''' MoveFirst raise and the error reaches the caller. When the value fails IsNt the function
    ''' returns the Integer default, 0.
    ''' </summary>
    Public Function IdGruppoLeggiRecupero() As Integer
        Ssql = "select * from TabellaContiUtiliTransfersHq where id =20"
        Dim rs As New ADODB.Recordset
        rs.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rs.MoveFirst()
        If Not IsNt(rs("idconto1").Value) Then IdGruppoLeggiRecupero = rs("idconto1").Value
        rs.Close()
    End Function

    ''' <summary>
    ''' Reads the same row 20 as IdGruppoLeggiRecupero and Id_ContoRecupero. It returns the idconto
    ''' column as an Integer and behaves on an empty result as IdGruppoLeggiRecupero does.
    ''' </summary>
    Public Function IdContoLeggiRecupero() As Integer
        Ssql = "select * from TabellaContiUtiliTransfersHq where id =20"
        Dim rs As New ADODB.Recordset
        rs.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rs.MoveFirst()
        If Not IsNt(rs("idconto").Value) Then IdContoLeggiRecupero = rs("idconto").Value
        rs.Close()
    End Function

End Module
