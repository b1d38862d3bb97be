' Looks up account and group identifiers stored by row id in the lookup tables TabellaContiUtili
' and TabellaContiUtiliTransfersHq. It also builds SQL WHERE fragments that select accounts by
' their IdGruppi code. Each lookup opens a recordset on the shared connection cn, reads idconto
' (the account) or idconto1 (its group) from one fixed id, and closes it. Most lookups return 0
' when the row is missing or IsNt flags the value, but those that call MoveFirst without an EOF
' test raise instead, unless On Error Resume Next is active. IdContoLeggiContiChiusura and
' IdgruppoLeggiCash collect several of these values at once through ByRef parameters, while the
' Stringa functions touch no database and return text for a caller's query.
Partial Module funzioni_leggi_conto_fornitori

    ' 11/12/2024-------------inizio inserimento dall'interfaccia
    Function Id_ContoRimanenze() As Double


        Dim rs1 As New ADODB.Recordset

        Dim Valore As Double = 0

        ' Row 7 holds both the account in idconto, returned here, and a group in idconto1,
        ' returned by Id_GruppoRimanenze; the keyset cursor with pessimistic locking is used
        ' although the row is only read.
        rs1.Open("SELECT  * From TabellaContiUtili where id = 7 ", cn, ADODB.CursorTypeEnum.adOpenKeyset,
                      ADODB.LockTypeEnum.adLockPessimistic)

        If Not rs1.EOF Then
            rs1.MoveFirst()
            ' A null or IsNt-flagged idconto leaves Valore at 0, so callers get the same 0 for a
            ' missing row and for an empty field.
            If Not IsNt(rs1.Fields("idconto").Value) Then Valore = rs1.Fields("idconto").Value
        End If

        rs1.Close()

        Id_ContoRimanenze = Valore
    End Function

    Function Id_CreditiProgettiRealizzati() As Double


        Dim rs1 As New ADODB.Recordset

        Dim Valore As Double = 0

        ' Reads idconto from row 7, the same field and row that Id_ContoRimanenze returns.
        rs1.Open("SELECT  * From TabellaContiUtili where id = 7 ", cn, ADODB.CursorTypeEnum.adOpenKeyset,
                      ADODB.LockTypeEnum.adLockPessimistic)

        If Not rs1.EOF Then
            rs1.MoveFirst()
            If Not IsNt(rs1.Fields("idconto").Value) Then Valore = rs1.Fields("idconto").Value
        End If

        rs1.Close()

        Id_CreditiProgettiRealizzati = Valore
    End Function

    Function Id_GruppoRimanenze() As Double


        Dim rs1 As New ADODB.Recordset

        Dim Valore As Double = 0

        ' Only IDConto1 is selected; the lookup below spells it idconto1, which works because ADO
        ' matches field names without regard to case.
        rs1.Open("SELECT  IDConto1 From TabellaContiUtili where id = 7 ", cn, ADODB.CursorTypeEnum.adOpenKeyset,
                      ADODB.LockTypeEnum.adLockPessimistic)

        If Not rs1.EOF Then
            rs1.MoveFirst()
            If Not IsNt(rs1.Fields("idconto1").Value) Then Valore = rs1.Fields("idconto1").Value
        End If

        rs1.Close()

        Id_GruppoRimanenze = Valore
    End Function

    Function Id_GruppoApertura() As Double


        Dim rs1 As New ADODB.Recordset

        Dim Valore As Double = 0

        ' Row 1 supplies its idconto1 here as a group, while Id_contoApertura and
        ' AperturaPatrimoniale read idconto from the same row.
        rs1.Open("SELECT  IDConto1 From TabellaContiUtili where id = 1 ", cn, ADODB.CursorTypeEnum.adOpenKeyset,
                      ADODB.LockTypeEnum.adLockPessimistic)

        If Not rs1.EOF Then
            rs1.MoveFirst()
            If Not IsNt(rs1.Fields("idconto1").Value) Then Valore = rs1.Fields("idconto1").Value
        End If

        rs1.Close()

        Id_GruppoApertura = Valore

    End Function

    Function AperturaPatrimoniale() As Integer

        Dim rs1 As New ADODB.Recordset
        Dim Valore As Integer
        Valore = 0
        ' The query goes into the shared sqll string, so whatever it held before is overwritten on
        ' every call.
        sqll = " select * from tabellacontiutili where id = 1"


        rs1.Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' A freshly opened recordset that is not EOF already sits on its first row, so skipping
        ' MoveFirst reads the same record the other lookups reach with it.
        If Not rs1.EOF Then
            ' Valore is an Integer here, unlike the Double that Id_contoApertura returns for the
            ' same field, so a value outside Integer range raises an overflow on this assignment.
            If Not IsNt(rs1.Fields("idconto").Value) Then Valore = rs1.Fields("idconto").Value
        End If
        rs1.Close()


        AperturaPatrimoniale = Valore
    End Function

    Function Id_contoDifferenzaCambio(ByRef importo As Decimal) As Double


        Dim rs1 As New ADODB.Recordset

        Dim Valore As Double = 0

        sqll = "SELECT  * From TabellaContiUtili "
        sqll += " where id = "
        ' The sign of importo picks the row: 150.00 reads row 19, while 0 or -150.00 read row 18;
        ' importo is passed ByRef but never changed.
        If importo > 0 Then
            sqll += " 19 "
        Else
            sqll += " 18"
        End If

        rs1.Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset,
                      ADODB.LockTypeEnum.adLockPessimistic)

        If Not rs1.EOF Then
            rs1.MoveFirst()
            If Not IsNt(rs1.Fields("idconto").Value) Then Valore = rs1.Fields("idconto").Value
        End If

        rs1.Close()

        Id_contoDifferenzaCambio = Valore
    End Function

    Function Id_contoDiffCambioA() As Double


        Dim rs1 As New ADODB.Recordset

        Dim Valore As Double = 0

        sqll = "SELECT  * From TabellaContiUtili "
        ' Fixed to row 18, the row Id_contoDifferenzaCambio picks for zero or negative amounts.
        sqll += " where id = 18"


        rs1.Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset,
                      ADODB.LockTypeEnum.adLockPessimistic)

        If Not rs1.EOF Then
            rs1.MoveFirst()
            If Not IsNt(rs1.Fields("idconto").Value) Then Valore = rs1.Fields("idconto").Value
        End If

        rs1.Close()

        Id_contoDiffCambioA = Valore
    End Function
    Function Id_contoDiffCambioP() As Double


        Dim rs1 As New ADODB.Recordset

        Dim Valore As Double = 0

        sqll = "SELECT  * From TabellaContiUtili "
        ' Fixed to row 19, the row Id_contoDifferenzaCambio picks for positive amounts.
        sqll += " where id =  19 "
        rs1.Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset,
                      ADODB.LockTypeEnum.adLockPessimistic)

        If Not rs1.EOF Then
            rs1.MoveFirst()
            If Not IsNt(rs1.Fields("idconto").Value) Then Valore = rs1.Fields("idconto").Value
        End If

        rs1.Close()

        Id_contoDiffCambioP = Valore
    End Function

    Function Id_contoFdoRischiCambioA() As Double

        Dim rs1 As New ADODB.Recordset

        Dim Valore As Double = 0
        ' Row 27 pairs with row 26 read by Id_contoFdoRischiCambioP; both return idconto or 0.
        rs1.Open("SELECT  * From TabellaContiUtili where id = 27 ", cn, ADODB.CursorTypeEnum.adOpenKeyset,
                      ADODB.LockTypeEnum.adLockPessimistic)

        If Not rs1.EOF Then
            rs1.MoveFirst()
            If Not IsNt(rs1.Fields("idconto").Value) Then Valore = rs1.Fields("idconto").Value
        End If

        rs1.Close()

        Id_contoFdoRischiCambioA = Valore
    End Function
    Function Id_contoFdoRischiCambioP() As Double

        Dim rs1 As New ADODB.Recordset

        Dim Valore As Double = 0
        rs1.Open("SELECT  * From TabellaContiUtili where id = 26 ", cn, ADODB.CursorTypeEnum.adOpenKeyset,
                      ADODB.LockTypeEnum.adLockPessimistic)

        If Not rs1.EOF Then
            rs1.MoveFirst()
            If Not IsNt(rs1.Fields("idconto").Value) Then Valore = rs1.Fields("idconto").Value
        End If

        rs1.Close()

        Id_contoFdoRischiCambioP = Valore
    End Function

    Function Id_contoSpravvRischiCambioA() As Double

        Dim rs1 As New ADODB.Recordset

        Dim Valore As Double = 0
        ' Row 29 here, row 28 in Id_contoSpravvRischiCambioP; both return idconto or 0.
        rs1.Open("SELECT  * From TabellaContiUtili where id = 29 ", cn, ADODB.CursorTypeEnum.adOpenKeyset,
                      ADODB.LockTypeEnum.adLockPessimistic)

        If Not rs1.EOF Then
            rs1.MoveFirst()
            If Not IsNt(rs1.Fields("idconto").Value) Then Valore = rs1.Fields("idconto").Value
        End If

        rs1.Close()

        Id_contoSpravvRischiCambioA = Valore
    End Function

    Function Id_contoSpravvRischiCambioP() As Double

        Dim rs1 As New ADODB.Recordset

        Dim Valore As Double = 0
        rs1.Open("SELECT  * From TabellaContiUtili where id = 28 ", cn, ADODB.CursorTypeEnum.adOpenKeyset,
                      ADODB.LockTypeEnum.adLockPessimistic)

        If Not rs1.EOF Then
            If Not IsNt(rs1.Fields("idconto").Value) Then Valore = rs1.Fields("idconto").Value
        End If

        rs1.Close()

        Id_contoSpravvRischiCambioP = Valore
    End Function

    Function Id_contoApertura() As Double


        Dim rs1 As New ADODB.Recordset

        Dim Valore As Double = 0

        rs1.Open("SELECT  * From TabellaContiUtili where id = 1 ", cn, ADODB.CursorTypeEnum.adOpenKeyset,
                      ADODB.LockTypeEnum.adLockPessimistic)

        If Not rs1.EOF Then
            If Not IsNt(rs1.Fields("idconto").Value) Then Valore = rs1.Fields("idconto").Value
        End If

        rs1.Close()

        Id_contoApertura = Valore
    End Function

    Function Id_contoChiusuraE() As Double


        Dim rs1 As New ADODB.Recordset

        Dim Valore As Double = 0

        ' Rows 1 to 7, read by Id_contoApertura, this function, F_ContoAvanzoEsercizioE,
        ' F_ContoAvanzoEsercizioP, Id_contoChiusuraP, Id_ContoAperturaMagazzinoIniziale and
        ' Id_ContoRimanenze, fill slots 0 to 6 of IdContoLeggiContiChiusura in that order.
        rs1.Open("SELECT  * From TabellaContiUtili where id = 2 ", cn, ADODB.CursorTypeEnum.adOpenKeyset,
                      ADODB.LockTypeEnum.adLockPessimistic)

        If Not rs1.EOF Then
            If Not IsNt(rs1.Fields("idconto").Value) Then Valore = rs1.Fields("idconto").Value
        End If

        rs1.Close()

        Id_contoChiusuraE = Valore
    End Function

    Function F_ContoAvanzoEsercizioE() As Double


        Dim rs1 As New ADODB.Recordset

        Dim Valore As Double = 0

        rs1.Open("SELECT  * From TabellaContiUtili where id = 3 ", cn, ADODB.CursorTypeEnum.adOpenKeyset,
                      ADODB.LockTypeEnum.adLockPessimistic)

        If Not rs1.EOF Then
            rs1.MoveFirst()
            If Not IsNt(rs1.Fields("idconto").Value) Then Valore = rs1.Fields("idconto").Value
        End If

        rs1.Close()

        F_ContoAvanzoEsercizioE = Valore
    End Function

    Function F_ContoAvanzoEsercizioP() As Double


        Dim rs1 As New ADODB.Recordset

        Dim Valore As Double = 0

        rs1.Open("SELECT  * From TabellaContiUtili where id = 4 ", cn, ADODB.CursorTypeEnum.adOpenKeyset,
                      ADODB.LockTypeEnum.adLockPessimistic)

        If Not rs1.EOF Then
            rs1.MoveFirst()
            If Not IsNt(rs1.Fields("idconto").Value) Then Valore = rs1.Fields("idconto").Value
        End If

        rs1.Close()

        F_ContoAvanzoEsercizioP = Valore
    End Function
    Function Id_contoChiusuraP() As Double


        Dim rs1 As New ADODB.Recordset

        Dim Valore As Double = 0

        rs1.Open("SELECT  * From TabellaContiUtili where id =5 ", cn, ADODB.CursorTypeEnum.adOpenKeyset,
                      ADODB.LockTypeEnum.adLockPessimistic)

        If Not rs1.EOF Then
            If Not IsNt(rs1.Fields("idconto").Value) Then Valore = rs1.Fields("idconto").Value
        End If

        rs1.Close()

        Id_contoChiusuraP = Valore
    End Function

    Function Id_ContoAperturaMagazzinoIniziale() As Double


        Dim rs1 As New ADODB.Recordset

        Dim Valore As Double = 0

        rs1.Open("SELECT  * From TabellaContiUtili where id = 6 ", cn, ADODB.CursorTypeEnum.adOpenKeyset,
                      ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs1.EOF Then
            rs1.MoveFirst()
            If Not IsNt(rs1.Fields("idconto").Value) Then Valore = rs1.Fields("idconto").Value
        End If

        rs1.Close()

        Id_ContoAperturaMagazzinoIniziale = Valore
    End Function

    Function Id_ContoCreditiOng() As Double


        Dim rs1 As New ADODB.Recordset

        Dim Valore As Double = 0

        ' Reads TabellaContiUtiliTransfersHq rather than TabellaContiUtili, so id 8 here is a
        ' different row from the id 8 IdContoUtiliRiga reads.
        rs1.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 8 ", cn, ADODB.CursorTypeEnum.adOpenKeyset,
                      ADODB.LockTypeEnum.adLockPessimistic)

        If Not rs1.EOF Then
            rs1.MoveFirst()
            If Not IsNt(rs1.Fields("idconto").Value) Then Valore = rs1.Fields("idconto").Value
        End If

        rs1.Close()

        Id_ContoCreditiOng = Valore
    End Function

    ''' <summary>
    ''' Returns a parenthesized filter matching IdGruppi codes starting C.IV. with a column value of
    ''' 3, or the code D.03.I with a value of 2; the column is IDMastro or IDMacro depending on
    ''' Tabella.
    ''' </summary>
    Function StringaIdGruppoCogeBanca(ByRef Tabella As String) As String
        Dim Valore As String = ""


        Dim Stringa As String = " ("
        ' Only IdGruppi is qualified with Tabella; IDMastro and IDMacro are written bare, so they
        ' must be unambiguous in the caller's FROM clause.
        Stringa = Stringa & "(" & Tabella & ".IdGruppi LIKE N'C.IV.%') "
        Stringa = Stringa & " AND ("
        ' LCase makes the test case-insensitive: "Conti" or "CONTI" picks IDMastro, and any other
        ' table name picks IDMacro.
        If LCase(Tabella) = "conti" Then
            Stringa = Stringa & " IDMastro "
        Else
            Stringa = Stringa & " IDMacro "
        End If
        ' SQL gives AND priority over OR, so the result means (A AND B) OR (C AND D); for Tabella
        ' "Conti" it reads " ((Conti.IdGruppi LIKE N'C.IV.%')  AND ( IDMastro = 3) OR
        ' (Conti.IdGruppi = N'D.03.I')  AND ( IDMastro  = 2) )".
        Stringa = Stringa & "= 3) OR"
        Stringa = Stringa & " (" & Tabella & ".IdGruppi = N'D.03.I') "
        Stringa = Stringa & " AND ("
        If LCase(Tabella) = "conti" Then
            Stringa = Stringa & " IDMastro "
        Else
            Stringa = Stringa & " IDMacro "
        End If
        Stringa = Stringa & " = 2) "
        Stringa = Stringa & ")"
        Valore = Stringa

        StringaIdGruppoCogeBanca = Valore
    End Function
    ' 15/12/2024-------------Transfer

    Function StringaCassaLoco() As String
        Dim Valore As String = ""
        ' Exact matches only, so just C.IV.2.2 and C.IV.3.2 qualify.
        Dim Stringa As String = " ((IdGruppi = N'C.IV.2.2') OR"
        Stringa = Stringa & " (IdGruppi = N'C.IV.3.2'))"


        Valore = Stringa

        StringaCassaLoco = Valore
    End Function

    Function StringaCassa() As String
        Dim Valore As String = ""
        ' The % wildcard lets any trailing code follow C.IV.2. or C.IV.3., so this covers the
        ' codes of both StringaCassaLoco and StringaCassaItalia.
        Dim Stringa As String = " ((IdGruppi Like N'C.IV.2.%')  OR"
        Stringa = Stringa & " (IdGruppi Like N'C.IV.3.%'))"

        Valore = Stringa

        StringaCassa = Valore
    End Function

    Function StringaCassaItalia() As String
        Dim Valore As String = ""
        ' LIKE with no wildcard behaves as equality, so only C.IV.2.1 and C.IV.3.1 match.
        Dim Stringa As String = " ((IdGruppi Like N'C.IV.2.1')  OR"
        Stringa = Stringa & " (IdGruppi Like N'C.IV.3.1'))"

        Valore = Stringa

        StringaCassaItalia = Valore
    End Function

    Function StringaBancaSoloLoco() As String
        Dim Valore As String = ""
        Dim Stringa As String = " ( IdGruppi = N'C.IV.1.2')  "

        Valore = Stringa

        StringaBancaSoloLoco = Valore
    End Function

    Function StringaFinCashLoco() As String
        Dim Valore As String = ""
        ' With % in the middle, any code starting C.IV. and ending .2 matches, such as C.IV.1.2 or
        ' C.IV.3.2; % can also span several segments, so C.IV.1.1.2 matches too.
        Dim Stringa As String = " (IdGruppi like N'C.IV.%.2')"

        Valore = Stringa

        StringaFinCashLoco = Valore
    End Function

    Function StringaFinCashItalia() As String
        Dim Valore As String = ""
        ' Same pattern as StringaFinCashLoco, for codes ending in .1.
        Dim Stringa As String = " (IdGruppi LIKE N'C.IV.%.1') "

        Valore = Stringa

        StringaFinCashItalia = Valore
    End Function

    Function StringaFinCash() As String
        Dim Valore As String = ""
        ' Any IdGruppi beginning C.IV. matches, so this covers everything the Loco and Italia
        ' filters select.
        Dim Stringa As String = " (IdGruppi like N'C.IV.%') "

        Valore = Stringa

        StringaFinCash = Valore
    End Function

    Function StringaBancaSede(ByVal AnnoCorrente As String, ByVal Codice As String) As String
        Dim Valore As String = ""

        ' Gives (codes under C.IV. ending .1 with IDMacro 3) OR (D.03.II with IDMacro 2) without
        ' outer parentheses, so a caller that appends it after another AND condition must wrap it
        ' to keep the OR from splitting that filter.
        Dim Stringa As String = " ((IdGruppi like N'C.IV.%.1') AND (IDMacro = 3)) OR"
        Stringa = Stringa & " ((IdGruppi = N'D.03.II') AND (IDMacro = 2)) "
        Valore = Stringa

        StringaBancaSede = Valore

    End Function

    Function IdgruppoLeggiCash(ByRef IdCassa As Integer, ByRef IdBanca As Integer, ByRef idTransf As Integer, ByRef idtrasf1 As Integer, ByRef IdTerzi As Integer, ByRef IdTerzi1 As Integer, ByRef IdDonor As Integer) As String
        ' With On Error Resume Next a failed open or read is skipped, so a missing row leaves that
        ' ByRef argument holding whatever the caller passed in.
        On Error Resume Next
        ' Rows above id 9 are taken by position: after ordering, the first goes to IdCassa and the
        ' second to IdBanca, whatever their ids are; IdContoLeggiTransf reads idconto from the
        ' same two rows.
        sSql = "select * from TabellaContiUtiliTransfersHq where id > 9 order by id"
        Dim Valore As String

        Dim rsTemp As New ADODB.Recordset

        rsTemp.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rsTemp.MoveFirst()
        If Not IsNt(rsTemp.Fields("idconto1").Value) Then IdCassa = rsTemp.Fields("idconto1").Value
        rsTemp.MoveNext()
        If Not IsNt(rsTemp.Fields("idconto1").Value) Then IdBanca = rsTemp.Fields("idconto1").Value
        rsTemp.Close()

        ' Rows 2, 1 and 21 supply idconto1 to idTransf, idtrasf1 and IdDonor in turn.
        sSql = "select * from TabellaContiUtiliTransfersHq where id =2 "
        rsTemp.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rsTemp.MoveFirst()
        If Not IsNt(rsTemp.Fields("idconto1").Value) Then idTransf = rsTemp.Fields("idconto1").Value
        rsTemp.Close()

        sSql = "select * from TabellaContiUtiliTransfersHq where id =1 "
        rsTemp.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rsTemp.MoveFirst()
        If Not IsNt(rsTemp.Fields("idconto1").Value) Then idtrasf1 = rsTemp.Fields("idconto1").Value
        rsTemp.Close()

        sSql = "select * from TabellaContiUtiliTransfersHq where id =21 "

        rsTemp.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rsTemp.MoveFirst()
        If Not IsNt(rsTemp.Fields("idconto1").Value) Then IdDonor = rsTemp.Fields("idconto1").Value
        rsTemp.Close()

        ' IdTerzi and IdTerzi1 are reset to 0 first, so unlike the other arguments they never keep
        ' the caller's value when a read fails.
        IdTerzi = 0
        IdTerzi1 = 0
        IdTerzi = F_ContoTransfers()
        sSql = "select * from TabellaContiUtiliTransfersHq where id =15 "
        rsTemp.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rsTemp.MoveFirst()
        ' IdTerzi1 comes from the idconto column of row 15, not from idconto1 like the values
        ' above.
        If Not IsNt(rsTemp.Fields("idconto").Value) Then IdTerzi1 = rsTemp.Fields("idconto").Value
        rsTemp.Close()
        Return Valore

    End Function

    ' -- lettura di recupero crediti verso università --
    Function IdGruppoLeggiRecupero() As Integer

        ' There is no EOF test and no error handler here, so if row 20 is absent MoveFirst raises
        ' and the error reaches the caller.
        sSql = "select * from TabellaContiUtiliTransfersHq where id =20"
        Dim Valore As Integer

        Dim rsTemp As New ADODB.Recordset

        rsTemp.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rsTemp.MoveFirst()
        If Not IsNt(rsTemp.Fields("idconto1").Value) Then Valore = rsTemp.Fields("idconto1").Value
        rsTemp.Close()

        Return Valore

    End Function
    Function IdContoLeggiRecupero() As Integer

        ' Same row 20 as IdGruppoLeggiRecupero, but this returns idconto instead of idconto1.
        sSql = "select * from TabellaContiUtiliTransfersHq where id =20"
        Dim Valore As Integer

        Dim rsTemp As New ADODB.Recordset

        rsTemp.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rsTemp.MoveFirst()
        If Not IsNt(rsTemp.Fields("idconto").Value) Then Valore = rsTemp.Fields("idconto").Value
        rsTemp.Close()

        Return Valore
    End Function
    Function IdContoTransfers() As Integer
        Dim Valore As Integer = 0
        Dim rsTemp As New ADODB.Recordset
        ' Returns idconto of row 2, while IdgruppoLeggiCash takes idconto1 of that row as
        ' idTransf.
        sSql = "select * from TabellaContiUtiliTransfersHq where id =2"
        rsTemp.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        rsTemp.MoveFirst()
        If Not IsNt(rsTemp.Fields("idconto").Value) Then Valore = rsTemp.Fields("idconto").Value
        rsTemp.Close()
        Return Valore
    End Function

    ''' <summary>
    ''' The parameters are untyped, so they are Object ByRef and receive whatever type the field
    ''' holds.
    ''' </summary>
    Sub IdContoLeggiTransf(ByRef CassaLoco, ByRef BancaLoco)

        Dim rsTemp As New ADODB.Recordset
        sSql = "select * from TabellaContiUtiliTransfersHq where id >9 order by id"
        rsTemp.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        rsTemp.MoveFirst()
        If Not IsNt(rsTemp.Fields("idconto").Value) Then CassaLoco = rsTemp.Fields("idconto").Value
        rsTemp.MoveNext()
        ' BancaLoco is assigned without the IsNt test that guards CassaLoco, so it gets the raw
        ' field value; with fewer than two rows above id 9, this read raises.
        BancaLoco = rsTemp.Fields("idconto").Value
        rsTemp.Close()


    End Sub

    Sub IdContoLeggiContiChiusura(ByRef arrConto() As Integer, ByRef arrGruppo() As Integer)

        ' A lookup that fails is skipped, leaving its slot at the 0 that ReDim set.
        On Error Resume Next
        Dim valore As Double = 0


        ' ReDim gives each array 9 elements, indexes 0 to 8, and discards whatever the caller
        ' passed in.
        ReDim arrConto(8)
        ReDim arrGruppo(8)

        ' Slots 0 to 8 map to TabellaContiUtili rows 1 to 9 in order; the Double results are
        ' narrowed to Integer on assignment.
        arrConto(0) = Id_contoApertura()
        arrConto(1) = Id_contoChiusuraE()
        arrConto(2) = F_ContoAvanzoEsercizioE()
        arrConto(3) = F_ContoAvanzoEsercizioP()
        arrConto(4) = Id_contoChiusuraP()
        arrConto(5) = Id_ContoAperturaMagazzinoIniziale()
        arrConto(6) = Id_ContoRimanenze()
        arrConto(7) = IdContoUtiliRiga(8)
        arrConto(8) = IdContoUtiliRiga(9)

        ' The counter is the shared field variabili.i, so it ends at 9 after the loop and any
        ' other code using it sees the change.
        For variabili.i = 0 To 8
            valore = 0

            If Not IsNt(arrConto(variabili.i)) Then valore = arrConto(variabili.i)
            ' Each group slot gets what Conto_Collegato returns for the account in the same slot;
            ' a slot holding 0 is still passed through.
            arrGruppo(variabili.i) = Conto_Collegato(valore)

        Next

    End Sub

    ''' <summary>
    ''' Generic form of the single-row lookups: Riga is appended to the query, so
    ''' IdContoUtiliRiga(8) reads row 8, and a missing row or empty field gives 0.
    ''' </summary>
    Private Function IdContoUtiliRiga(ByVal Riga As Integer) As Double
        Dim rs1 As New ADODB.Recordset
        Dim Valore As Double = 0
        rs1.Open("SELECT  * From TabellaContiUtili where id = " & Riga, cn, ADODB.CursorTypeEnum.adOpenKeyset,
                      ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs1.EOF Then
            If Not IsNt(rs1.Fields("idconto").Value) Then Valore = rs1.Fields("idconto").Value
        End If
        rs1.Close()
        Return Valore
    End Function

    Function Id_contoSopravvenienzeAttive() As Double


        Dim rs1 As New ADODB.Recordset

        Dim Valore As Double = 0
        Dim S As String = ""


        S = "SELECT  IDConto "
        S = S & "From TabellaContiUtili "
        S = S & " where id = "
        S = S & " 31 "

        ' Uses a dynamic cursor where the others use keyset; the read of row 31 is otherwise the
        ' same.
        rs1.Open(S, cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)

        If Not rs1.EOF Then
            rs1.MoveFirst()
            If Not IsNt(rs1.Fields("idconto").Value) Then Valore = rs1.Fields("idconto").Value
        End If
        rs1.Close()

        Id_contoSopravvenienzeAttive = Valore
    End Function

    ''' <summary>
    ''' Returns True only when the first flagfatto row whose Descrizione matches Stringa has SiNo
    ''' set; null input, no match or a false SiNo give False.
    ''' </summary>
    Function F_EseguitaSP(ByRef Stringa As Object) As Boolean
        Dim Valore As Boolean = False

        If IsNt(Stringa) Then
            Exit Function
        End If
        Dim rs As New ADODB.Recordset

        Dim r As ADODB.Recordset = rs
        ' Single quotes are doubled before embedding, so a'b becomes 'a''b'; because the test is
        ' LIKE, any % or _ inside Stringa still acts as a wildcard.
        r.Open("select * from flagfatto where Descrizione like '" & Replace(CStr(Stringa), "'", "''") & "'", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If r.EOF Then r.Close() : Exit Function


        ' Only the first matching row is checked, and the If converts its SiNo value to Boolean.
        If r.Fields("SiNo").Value Then Valore = True
        r.Close()
        r = Nothing

        F_EseguitaSP = Valore
    End Function

End Module
