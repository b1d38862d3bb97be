' Reads configured account ids from the TabellaContiUtili and TabellaContiUtiliTransfersHq tables
' by fixed row id, builds SQL WHERE fragments that select cash and bank groups by their IdGruppi
' code, generates badge codes and registration numbers, and advances numbering counters stored in
' tabellariba. Every query runs on the connection cn. The single-value lookups start from 0 and
' keep it when the row is missing or its column is null. The counter functions read a value, add
' one, write it back under a pessimistic lock and return the new value.
Imports ADODB

Imports VB = Microsoft.VisualBasic

Partial Module Funzioni_leggi_conto_fornitori
    ''' <summary>
    ''' Returns idconto of TabellaContiUtili row 4. The result stays 0 when that row is absent or
    ''' its idconto is null.
    ''' </summary>
    Public Function F_ContoAvanzoEsercizioP() As Double


        'codice univoco verifica ok
        Dim rs As New ADODB.Recordset

        F_ContoAvanzoEsercizioP = 0
        rs.Open("SELECT  * From TabellaContiUtili where id = 4 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
            rs.MoveFirst()

            If IsNothing.IsNt(rs.Fields("idconto").Value) = False Then
                F_ContoAvanzoEsercizioP = rs.Fields("idconto").Value
            End If
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Reads row 5. It skips MoveFirst, which is harmless because a freshly opened non-empty
    ''' recordset already sits on its first row.
    ''' </summary>
    Public Function Id_contoChiusuraP() As Double
        Dim rs As New ADODB.Recordset
        Id_contoChiusuraP = 0
        rs.Open("SELECT  * From TabellaContiUtili where id =5 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
            If IsNothing.IsNt(rs.Fields("idconto").Value) = False Then
                Id_contoChiusuraP = rs.Fields("idconto").Value
            End If
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Reads idconto of TabellaContiUtili row 6 and returns 0 if the row is missing or the value is
    ''' null.
    ''' </summary>
    Public Function Id_ContoAperturaMagazzinoIniziale() As Double
        'codice univoco verificato ok
        Dim rs As New ADODB.Recordset
        Id_ContoAperturaMagazzinoIniziale = 0
        rs.Open("SELECT  * From TabellaContiUtili where id = 6 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
            rs.MoveFirst()
            If Not IsNt(rs.Fields("idconto").Value) Then Id_ContoAperturaMagazzinoIniziale = rs.Fields("idconto").Value

        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Unlike the lookups above, this reads TabellaContiUtliTransfersHq rather than
    ''' TabellaContiUtili, at row 8.
    ''' </summary>
    Public Function Id_ContoCreditiOng() As Double
        'codice univoco verificato ok
        Dim rs As New ADODB.Recordset
        Id_ContoCreditiOng = 0
        rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 8 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
            rs.MoveFirst()
            If IsNothing.IsNt(rs.Fields("idconto").Value) = False Then
                Id_ContoCreditiOng = rs.Fields("idconto").Value
            End If

        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' The returned fragment is "(C.IV.* group AND column = 3) OR (D.03.I group AND column = 2)",
    ''' wrapped in outer parentheses. SQL evaluates AND before OR, which gives exactly that pairing.
    ''' For Tabella "Conti" the result is " ((Conti.IdGruppi LIKE N'C.IV.%')  AND ( IDMastro = 3) OR
    ''' (Conti.IdGruppi = N'D.03.I')  AND ( IDMastro  = 2) )". Only IdGruppi carries the table
    ''' prefix.
    ''' </summary>
    Public Function StringaIdGruppoCogeBanca(ByRef Tabella As String) As String
        StringaIdGruppoCogeBanca = " ("
        StringaIdGruppoCogeBanca = StringaIdGruppoCogeBanca & "(" & Tabella & ".IdGruppi LIKE N'C.IV.%') "
        StringaIdGruppoCogeBanca = StringaIdGruppoCogeBanca & " AND ("
        ' The comparison is case-insensitive, so "Conti" and "CONTI" both select IDMastro. Any
        ' other table name selects IDMacro.
        If LCase(Tabella) = "conti" Then
            StringaIdGruppoCogeBanca = StringaIdGruppoCogeBanca & " IDMastro "
        Else
            StringaIdGruppoCogeBanca = StringaIdGruppoCogeBanca & " IDMacro "
        End If


        StringaIdGruppoCogeBanca = StringaIdGruppoCogeBanca & "= 3) OR"
        StringaIdGruppoCogeBanca = StringaIdGruppoCogeBanca & " (" & Tabella & ".IdGruppi = N'D.03.I') "
        StringaIdGruppoCogeBanca = StringaIdGruppoCogeBanca & " AND ("
        If LCase(Tabella) = "conti" Then
            StringaIdGruppoCogeBanca = StringaIdGruppoCogeBanca & " IDMastro "
        Else
            StringaIdGruppoCogeBanca = StringaIdGruppoCogeBanca & " IDMacro "
        End If

        StringaIdGruppoCogeBanca = StringaIdGruppoCogeBanca & " = 2) "
        StringaIdGruppoCogeBanca = StringaIdGruppoCogeBanca & ")"


    End Function
    ''' <summary>
    ''' Matches only the two exact codes C.IV.2.2 and C.IV.3.2, whereas StringaCassa matches every
    ''' code under C.IV.2. and C.IV.3.
    ''' </summary>
    Public Function StringaCassaLoco() As String
        StringaCassaLoco = " ((IdGruppi = N'C.IV.2.2') OR"
        StringaCassaLoco = StringaCassaLoco & " (IdGruppi = N'C.IV.3.2'))"
    End Function
    Public Function StringaCassa() As String
        StringaCassa = " ((IdGruppi Like N'C.IV.2.%')  OR"
        StringaCassa = StringaCassa & " (IdGruppi Like N'C.IV.3.%'))"
    End Function
    ''' <summary>
    ''' These patterns contain no wildcard and '.' is literal in LIKE, so they match the same rows
    ''' as equality on C.IV.2.1 and C.IV.3.1.
    ''' </summary>
    Public Function StringaCassaItalia() As String
        StringaCassaItalia = " ((IdGruppi Like N'C.IV.2.1')  OR"
        StringaCassaItalia = StringaCassaItalia & " (IdGruppi Like N'C.IV.3.1'))"
    End Function
    Public Function StringaBancaSoloLoco() As String
        StringaBancaSoloLoco = " ( IdGruppi = N'C.IV.1.2')  "
    End Function
    ''' <summary>
    ''' The % can match any text between "C.IV." and the final ".2", so codes such as C.IV.1.2 and
    ''' C.IV.3.2 both match. StringaFinCashItalia selects the ".1" endings in the same way.
    ''' </summary>
    Public Function StringaFinCashLoco() As String
        StringaFinCashLoco = " (IdGruppi like N'C.IV.%.2')"
    End Function
    Public Function StringaFinCashItalia() As String
        StringaFinCashItalia = " (IdGruppi LIKE N'C.IV.%.1') "
    End Function
    Public Function StringaFinCash() As String
        StringaFinCash = " (IdGruppi like N'C.IV.%') "
    End Function
    ''' <summary>
    ''' The two alternatives are joined by OR with no enclosing parentheses. A caller that adds
    ''' further AND conditions must wrap this fragment itself. This fragment uses D.03.II, while
    ''' StringaIdGruppoCogeBanca uses D.03.I.
    ''' </summary>
    Public Function StringaBancaSede() As String
        StringaBancaSede = " ((IdGruppi like N'C.IV.%.1') AND (IDMacro = 3)) OR"
        StringaBancaSede = StringaBancaSede & " ((IdGruppi = N'D.03.II') AND (IDMacro = 2)) "
    End Function
    ''' <summary>
    ''' Fills the ByRef outputs from TabellaContiUtliTransfersHq. IdCassa and IdBanca come from
    ''' idconto1 of the first two rows with id above 9. idTransf comes from row 2, idtrasf1 from row
    ''' 1 and IdDonor from row 21. IdTerzi comes from F_ContoTransfers, and IdTerzi1 from idconto of
    ''' row 15. With Resume Next, a failing read does not stop the later ones.
    ''' </summary>
    Public Function IdgruppoLeggiCash(ByRef IdCassa As Object, ByRef IdBanca As Object, ByRef idTransf As Object, ByRef idtrasf1 As Object, ByRef IdTerzi As Object, ByRef IdTerzi1 As Object, ByRef IdDonor As Integer) As String
        'codice univoco verificato ok

        On Error Resume Next
        Ssql = "select * from TabellaContiUtiliTransfersHq where id > 9 order by id"
        Dim Rs As New ADODB.Recordset
        Rs.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Rs.MoveFirst()
        If IsNothing.IsNt(Rs.Fields("idconto1").Value) = False Then
            IdCassa = Rs.Fields("idconto1").Value
        End If
        ' The second row in id order is taken as the bank. This relies on the ORDER BY in the
        ' query.
        Rs.MoveNext()
        If IsNothing.IsNt(Rs.Fields("idconto1").Value) = False Then
            IdBanca = Rs.Fields("idconto1").Value
        End If

        Rs.Close()
        Ssql = "select * from TabellaContiUtiliTransfersHq where id =2 "
        Rs.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Rs.MoveFirst()
        If IsNothing.IsNt(Rs.Fields("idconto1").Value) = False Then
            idTransf = Rs.Fields("idconto1").Value
        End If
        Rs.Close()
        Ssql = "select * from TabellaContiUtiliTransfersHq where id =1 "
        Rs.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Rs.MoveFirst()
        If IsNothing.IsNt(Rs.Fields("idconto1").Value) = False Then
            idtrasf1 = Rs.Fields("idconto1").Value
        End If
        Rs.Close()
        Ssql = "select * from TabellaContiUtiliTransfersHq where id =21 "
        Rs.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Rs.MoveFirst()
        If IsNothing.IsNt(Rs.Fields("idconto1").Value) = False Then
            ' IdDonor is typed Integer, so the value is converted explicitly, unlike the Object
            ' outputs.
            IdDonor = CInt(Rs.Fields("idconto1").Value)
        End If

        Rs.Close()
        ' Both are reset here, so a null idconto in row 15 leaves IdTerzi1 at 0. The outputs
        ' assigned earlier keep the caller's value when their column is null.
        IdTerzi = 0
        IdTerzi1 = 0
        IdTerzi = F_ContoTransfers()

        Ssql = "select * from TabellaContiUtiliTransfersHq where id =15 "
        Rs.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Rs.MoveFirst()
        If IsNothing.IsNt(Rs.Fields("idconto").Value) = False Then
            IdTerzi1 = Rs.Fields("idconto").Value
        End If
        Rs.Close()

    End Function
    ''' <summary>
    ''' Returns idconto1 of row 20, while IdContoLeggiRecupero returns idconto of the same row.
    ''' There is no EOF check, so a missing row makes MoveFirst raise an error to the caller. A null
    ''' value returns 0.
    ''' </summary>
    Public Function IdGruppoLeggiRecupero() As Integer
        'codice univoco verificato ok
        Ssql = "select * from TabellaContiUtiliTransfersHq where id =20"
        Dim rs As New ADODB.Recordset
        rs.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rs.MoveFirst()
        If IsNothing.IsNt(rs.Fields("idconto1").Value) = False Then
            IdGruppoLeggiRecupero = rs.Fields("idconto1").Value
        End If
        rs.Close()
    End Function
    Public Function IdContoLeggiRecupero() As Integer
        Ssql = "select * from TabellaContiUtiliTransfersHq where id =20"
        Dim rs As New ADODB.Recordset
        rs.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rs.MoveFirst()
        If IsNothing.IsNt(rs.Fields("idconto").Value) = False Then
            IdContoLeggiRecupero = rs.Fields("idconto").Value
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Uses the idconto column of row 2. IdgruppoLeggiCash takes idconto1 of that same row for
    ''' idTransf.
    ''' </summary>
    Public Function IdContoTransfers() As Integer
        'codice univoco verificato ok
        IdContoTransfers = 0
        Dim rs As New ADODB.Recordset
        Ssql = "select * from TabellaContiUtiliTransfersHq where id =2"
        rs.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rs.MoveFirst()
        If IsNothing.IsNt(rs.Fields("idconto").Value) = False Then
            IdContoTransfers = rs.Fields("idconto").Value
        End If
        rs.Close()
    End Function
    Public Sub IdContoLeggiTransf(ByRef CassaLoco As Object, ByRef BancaLoco As Object)
        'codice univoco verificato ok
        Dim rs As New ADODB.Recordset
        Ssql = "select * from TabellaContiUtiliTransfersHq where id >9 order by id"
        rs.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' As in IdgruppoLeggiCash, the first row with id above 9 is taken as local cash and the
        ' next as local bank. Rows are ordered by id.
        rs.MoveFirst()
        If IsNothing.IsNt(rs.Fields("idconto").Value) = False Then
            CassaLoco = rs.Fields("idconto").Value
        End If
        rs.MoveNext()
        ' There is no null check here, so a null idconto in the second row is passed to BancaLoco
        ' as is.
        BancaLoco = rs.Fields("idconto").Value
        rs.Close()

    End Sub
    ''' <summary>
    ''' ReDim replaces whatever arrays the caller passed with nine-slot arrays (0 to 8). Slot 1
    ''' holds Id_contoChiusuraE, slot 4 holds Id_contoChiusuraP (row 5), and every other slot holds
    ''' Id_contoApertura.
    ''' </summary>
    Public Sub IdContoLeggiContiChiusura(ByRef arrConto() As Integer, ByRef arrGruppo() As Integer)
        'codice univoco verificato OK
        On Error Resume Next
        ReDim arrConto(8)
        ReDim arrGruppo(8)
        arrConto(0) = Id_contoApertura()
        arrConto(1) = Id_contoChiusuraE()
        arrConto(2) = Id_contoApertura()
        arrConto(3) = Id_contoApertura()
        arrConto(4) = Id_contoChiusuraP()
        arrConto(5) = Id_contoApertura()
        arrConto(6) = Id_contoApertura()
        arrConto(7) = Id_contoApertura()
        arrConto(8) = Id_contoApertura()

        For i = 0 To 8
            Dim Mastro As Double
            Mastro = 0
            If IsNothing.IsNt(arrConto(i)) = False Then
                Mastro = arrConto(i)
            End If

            ' Each group is derived from its account through Conto_Collegato, so arrGruppo(i)
            ' always corresponds to arrConto(i).
            arrGruppo(i) = Conto_Collegato(Mastro)
        Next
    End Sub

    ''' <summary>
    ''' Returns IDConto of TabellaContiUtili row 31, or 0 when the row is missing or the value is
    ''' null.
    ''' </summary>
    Public Function Id_contoSopravvenienzeAttive() As Double
        'codice univoco verificato ok
        Dim rs As New ADODB.Recordset
        Dim sql As String
        Id_contoSopravvenienzeAttive = 0
        sql = "SELECT  IDConto From TabellaContiUtili "
        sql = sql & " where id = "
        sql = sql & " 31 "

        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
            rs.MoveFirst()

            If IsNothing.IsNt(rs.Fields("idconto").Value) = False Then
                Id_contoSopravvenienzeAttive = rs.Fields("idconto").Value
            End If

        End If
        rs.Close()

    End Function


    ''' <summary>
    ''' Returns True when a TipoAnagrafica row matches C_Conto and its idmastro equals 4. The result
    ''' is False for a null C_Conto and when there is no match.
    ''' </summary>
    Public Function F_ContoDebitoAanagrafica(C_Conto As Double) As Boolean
        'codice univoco controllato ok
        F_ContoDebitoAanagrafica = False

        On Error Resume Next
        If IsNothing.IsNt(C_Conto) Then
            Exit Function
        End If

        Dim rs As New ADODB.Recordset
        rs.Open("select idconto from  TipoAnagrafica where idconto = " & C_Conto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If rs.EOF = False Then

            If rs.Fields("idmastro").Value = 4 Then
                F_ContoDebitoAanagrafica = True
            End If


        End If

        rs.Close()
        rs = Nothing
    End Function

    ''' <summary>
    ''' Builds a badge as two leading characters of the contact type's tipoanagrafe, then the site
    ''' as at least two digits, then a five-wide sequence. For example, prefix "XY" with site 3
    ''' gives "XY03". If the highest existing badge is "XY0300041", its last five characters give
    ''' 41, so the next number is 42. When no badge has the prefix, the sequence starts at 1.
    ''' </summary>
    Public Function F_NewBadgeTemp(C_tipo_contatto As Double, c_sede As Double) As String

        F_NewBadgeTemp = ""

        If IsNothing.IsNt(C_tipo_contatto) Then
            Exit Function
        End If

        If IsNothing.IsNt(c_sede) Then
            Exit Function
        End If
        Dim Prefisso As String
        Prefisso = ""
        Dim rs As New ADODB.Recordset
        Prefisso = Left(CaricaValore("tipoanagrafica", "tipoanagrafe", "idtipoanagrafica", C_tipo_contatto), 2)
        Prefisso = Prefisso & Format(c_sede, "00")
        ' Single quotes in the prefix are doubled so that it stays inside the SQL literal. MAX
        ' compares strings, which orders the badges correctly only because the sequence part has a
        ' fixed width.
        rs.Open("select max(badge) as Massimo from contatti where badge like '" & Replace(Prefisso, "'", "''") & "%'", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If rs.EOF = False Then
            Dim NuovoMassimo As Integer
            NuovoMassimo = 0
            If IsNothing.IsNt(rs.Fields("Massimo").Value) = False Then
                ' Trim runs before taking the rightmost five characters, so trailing spaces in the
                ' stored badge do not enter the number.
                NuovoMassimo = CDbl(VB.Right(Trim(rs.Fields("Massimo").Value), 5)) + 1
            Else
                NuovoMassimo = CInt(CStr(1))
            End If

            Prefisso = Prefisso & FormatIntZero(NuovoMassimo, 5, "0")
        End If

        rs.Close()
        rs = Nothing

        F_NewBadgeTemp = Prefisso

    End Function

    ''' <summary>
    ''' Returns the highest NrPr among PartitaDoppia rows with this transaction number and site, or
    ''' "" when none has one. The shared recordset rrcd30 is opened and closed within this call.
    ''' </summary>
    Public Function F_NrPr(N_RegPnd As Double, Sede_Pn As Double) As String
        'codice univoco verificato ok
        F_NrPr = ""
        sql = "SELECT Max(NrPr) as NrPr"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " PartitaDoppia "
        sql = sql & vbCrLf & " where ("
        sql = sql & vbCrLf & " numerotransazione = " & N_RegPnd
        sql = sql & vbCrLf & " ) and idsede = " & Sede_Pn
        With rrcd30
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF = False Then
                If IsDBNull(.Fields("NrPr").Value) = False Then
                    F_NrPr = .Fields("NrPr").Value
                End If
            End If
            .Close()
        End With
    End Function

    ''' <summary>
    ''' Copies a transaction's highest non-empty NrPr onto its rows at the same site whose NrPr is
    ''' null or empty. For example, rows holding "A5", "" and NULL all end up with "A5". The NOT ...
    ''' IS NULL guard skips the update when no row has a number yet. The inner P alias keeps the
    ''' correlated subquery tied to the row being updated.
    ''' </summary>
    Public Sub P_AggiornaNrPr(N_RegPnd As Double, Sede_Pn As Double)
        If IsNothing.IsNt(N_RegPnd) Then
            Exit Sub
        End If

        If IsNothing.IsNt(Sede_Pn) Then
            Exit Sub
        End If
        'codice univoco verificato ok
        On Error Resume Next
        sql = "Update PartitaDoppia Set NrPr = (SELECT Max(NrPr) as NrPr"
        sql = sql & vbCrLf & "                   FROM  PartitaDoppia P "
        sql = sql & vbCrLf & "                   where not NrPr IS NULL  and NrPr > '' "
        sql = sql & vbCrLf & "                   AND  numerotransazione = PartitaDoppia.numerotransazione  "
        sql = sql & vbCrLf & "                   And idsede = PartitaDoppia.idsede)"
        sql = sql & vbCrLf & " where  "
        sql = sql & vbCrLf & " NOT (SELECT Max(NrPr) as NrPr"
        sql = sql & vbCrLf & "                   FROM  PartitaDoppia P "
        sql = sql & vbCrLf & "                   where not NrPr IS NULL  and NrPr > '' "
        sql = sql & vbCrLf & "                   AND  numerotransazione = PartitaDoppia.numerotransazione  "
        sql = sql & vbCrLf & "                   And idsede = PartitaDoppia.idsede) IS NULL"
        sql = sql & vbCrLf & " AND numerotransazione = " & N_RegPnd
        sql = sql & vbCrLf & " and idsede = " & Sede_Pn
        sql = sql & vbCrLf & " and (NrPr IS NULL OR NrPr = '')"
        cn.Execute(sql)

    End Sub
    ''' <summary>
    ''' Reads idconto of TabellaContiUtliTransfersHq row 36 and returns 0 if the row is missing or
    ''' the value is null.
    ''' </summary>
    Public Function F_ContoPartners() As Double
        'codice univoco verificato ok
        Dim rs As New ADODB.Recordset
        F_ContoPartners = 0
        rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 36 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
            rs.MoveFirst()


            If IsNothing.IsNt(rs.Fields("idconto").Value) = False Then
                F_ContoPartners = rs.Fields("idconto").Value
            End If
        End If
        rs.Close()

    End Function

    ''' <summary>
    ''' Counter in tabellariba row 1. If Valore is 41, it is written back as 42 and 42 is returned.
    ''' The pessimistic keyset lock holds the row between the read and the Update. A missing row
    ''' raises an error.
    ''' </summary>
    Public Function F_NumeroRiba() As Integer
        Dim rrcd As New  ADODB.Recordset
        sql = "select * from tabellariba where id = 1"
        With rrcd
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            .Fields("Valore").Value = .Fields("Valore").Value + 1
            .Update()
            F_NumeroRiba = .Fields("Valore").Value

            .Close()
        End With
    End Function

    ''' <summary>
    ''' Same increment-and-return pattern as F_NumeroRiba, on tabellariba row 2.
    ''' </summary>
    Public Function F_NumeroPagamento() As Integer
        Dim rrcd As New  ADODB.Recordset
        sql = "select * from tabellariba where id = 2"
        With rrcd
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            .Fields("Valore").Value = .Fields("Valore").Value + 1
            .Update()
            F_NumeroPagamento = .Fields("Valore").Value

            .Close()
        End With
    End Function

    ''' <summary>
    ''' Same pattern on row 3. Each of rows 1 to 6 keeps an independent sequence.
    ''' </summary>
    Public Function F_NumeroDistintaRiba() As Integer
        Dim rrcd As New  ADODB.Recordset
        sql = "select * from tabellariba where id = 3"
        With rrcd
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            .Fields("Valore").Value = .Fields("Valore").Value + 1
            .Update()
            F_NumeroDistintaRiba = .Fields("Valore").Value

            .Close()
        End With
    End Function

    ''' <summary>
    ''' Same pattern on tabellariba row 4.
    ''' </summary>
    Public Function F_NumeroDistintaPagamento() As Integer
        Dim rrcd As New  ADODB.Recordset
        sql = "select * from tabellariba where id = 4"
        With rrcd
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            .Fields("Valore").Value = .Fields("Valore").Value + 1
            .Update()
            F_NumeroDistintaPagamento = .Fields("Valore").Value

            .Close()
        End With
    End Function
    ''' <summary>
    ''' Same pattern on tabellariba row 5.
    ''' </summary>
    Public Function F_NumeroSAD() As Integer
        Dim rrcd As New  ADODB.Recordset
        sql = "select * from tabellariba where id = 5"
        With rrcd
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            .Fields("Valore").Value = .Fields("Valore").Value + 1
            .Update()
            F_NumeroSAD = .Fields("Valore").Value

            .Close()
        End With
    End Function
    ''' <summary>
    ''' Row 6. Unlike its siblings, errors here do not propagate. If the row cannot be read, the
    ''' result stays at its default of 0.
    ''' </summary>
    Public Function F_NumeroRID() As Integer
        On Error Resume Next
        Dim rrcd As New  ADODB.Recordset
        sql = "select * from tabellariba where id = 6"
        With rrcd
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            .Fields("Valore").Value = .Fields("Valore").Value + 1
            .Update()
            F_NumeroRID = .Fields("Valore").Value

            .Close()
        End With
    End Function

End Module
