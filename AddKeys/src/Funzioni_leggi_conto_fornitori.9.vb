' Reads configured account ids from lookup tables over the shared connection cn, records and
' checks named done-flags in flagfatto, and generates new contact badge codes. A badge is a prefix
' built from the contact type and branch, followed by a five-digit number one above the highest
' badge already in contatti with that prefix. The result is checked against, and then written to,
' the ContatoreBadge row for that prefix. F_BadgeOk and F_BadgeSave each open and close the same
' outer recordset rrcd3, so each must close it before the other opens it.
Partial Module Funzioni_leggi_conto_fornitori

    Public Function IdContoTransfers() As Integer
        IdContoTransfers = 0
        Dim rstransf As New ADODB.Recordset
        Ssql = "select * from TabellaContiUtiliTransfersHq where id =2"
        rstransf.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' There is no EOF check, so if no row has id 2, MoveFirst raises an error instead of
        ' leaving the result at 0.
        rstransf.MoveFirst()
        If Not IsNt(rstransf.Fields("idconto").Value) Then
            IdContoTransfers = rstransf.Fields("idconto").Value
        End If
        rstransf.Close()
    End Function

    Public Sub IdContoLeggiTransf(ByRef CassaLoco As Object, ByRef BancaLoco As Object)
        Dim rstransf As New ADODB.Recordset
        ' The query has no ORDER BY, so which of the rows with id above 9 becomes the cash account
        ' and which the bank account depends on the order the provider returns; at least two rows
        ' are needed.
        Ssql = "select * from TabellaContiUtiliTransfersHq where id >9"
        rstransf.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        rstransf.MoveFirst()
        If Not IsNt(rstransf.Fields("idconto").Value) Then
            CassaLoco = rstransf.Fields("idconto").Value
        End If
        rstransf.MoveNext()
        ' Unlike the cash value, this value is assigned without the IsNt check, so a null idconto
        ' reaches the caller unchanged.
        BancaLoco = rstransf.Fields("idconto").Value
        rstransf.Close()

    End Sub

    ''' <summary>
    ''' Slot 1 holds the E closing account, slot 4 the P closing account, and the other seven slots
    ''' the opening account; each slot is then mapped to its group with Conto_Collegato. Under On
    ''' Error Resume Next, a failing lookup leaves that group at 0.
    ''' </summary>
    Public Sub IdContoLeggiContiChiusura(ByRef arrConto() As Integer, ByRef arrGruppo() As Integer)
        On Error Resume Next
        ReDim arrConto(8)
        ReDim arrGruppo(8)
        arrConto(0) = Id_contoApertura
        arrConto(1) = Id_contoChiusuraE
        arrConto(2) = Id_contoApertura
        arrConto(3) = Id_contoApertura
        arrConto(4) = Id_contoChiusuraP
        arrConto(5) = Id_contoApertura
        arrConto(6) = Id_contoApertura
        arrConto(7) = Id_contoApertura
        arrConto(8) = Id_contoApertura

        ' i is not declared in this method, so the loop overwrites a variable held outside it.
        i = 0
        Do
            Dim conto As Double = 0
            If Not IsNt(arrConto(i)) Then
                conto = arrConto(i)
            End If
            arrGruppo(i) = Conto_Collegato(conto)
            i = i + 1
        Loop Until i > 8


    End Sub
    Public Function Id_contoSopravvenienzeAttive() As Double
        Dim rstClienti As New ADODB.Recordset
        Dim SQL As String
        ' Stays 0 when row 31 is missing or its idconto is null.
        Id_contoSopravvenienzeAttive = 0
        SQL = "SELECT  IDConto From TabellaContiUtili "
        SQL = SQL & " where id = "
        SQL = SQL & " 31 "


        rstClienti.Open(SQL, cn, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rstClienti.EOF Then
            rstClienti.MoveFirst()
            If Not IsNt(rstClienti.Fields("idconto").Value) Then
                Id_contoSopravvenienzeAttive = rstClienti.Fields("idconto").Value
            End If
        End If
        rstClienti.Close()

    End Function

    ''' <summary>
    ''' True only when a row matches and its SiNo is true. Doubling single quotes keeps the text
    ''' inside the literal, but % and _ in Stringa still act as LIKE wildcards.
    ''' </summary>
    Public Function F_EseguitaSP(ByRef Stringa As Object) As Boolean
        F_EseguitaSP = False
        If IsNt(Stringa) Then Exit Function
        Dim rs As New ADODB.Recordset
        With rs
            .Open("select * from flagfatto where Descrizione like '" & Replace(Stringa, "'", "''") & "'", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF Then
                .Close()
            Else
                If .Fields("SiNo").Value Then F_EseguitaSP = True
                .Close()
            End If
        End With

    End Function


    ''' <summary>
    ''' When nothing matches, a new row with this description is appended; SiNo is then set on that
    ''' row or on the first match. Afterwards F_EseguitaSP returns True for the same text.
    ''' </summary>
    Public Sub F_EseguoSP(ByRef Stringa As Object)

        If IsNt(Stringa) Then Exit Sub

        Dim rs As New ADODB.Recordset
        With rs
            .Open("select * from flagfatto where Descrizione like '" & Replace(Stringa, "'", "''") & "'", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF Then
                .AddNew()
                .Fields("descrizione").Value = Stringa
            End If
            .Fields("SiNo").Value = True
            .Update()
            .Close()
        End With


    End Sub

    Public Function F_ContoDebitoAanagrafica(ByVal C_Conto As Double) As Boolean
        Dim rs As New ADODB.Recordset

        F_ContoDebitoAanagrafica = False

        ' From here on, any runtime error moves to the next statement, so a failed query or field
        ' read does not stop the function.
        On Error Resume Next

        If IsNt(C_Conto) Then Exit Function

        rs.Open("select idconto from  TipoAnagrafica where idconto = " & C_Conto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            If rs.Fields("idmastro").Value = 4 Then
                F_ContoDebitoAanagrafica = True
            End If
        End If
        rs.Close()


    End Function
    ''' <summary>
    ''' Example: prefix "AB" and branch 3 give the base "AB03". If the highest badge is "AB0300041",
    ''' Right gives 41, and the result is "AB0300042". A null type or branch returns "".
    ''' </summary>
    Public Function F_NewBadgeTemp(ByVal C_tipo_contatto As Double, ByVal c_sede As Double) As String

        F_NewBadgeTemp = ""

        If IsNt(C_tipo_contatto) Then Exit Function
        If IsNt(c_sede) Then Exit Function

        Dim Badge As String = ""
        Dim contatore As New ADODB.Recordset
        Dim SSC As String  ' lettera descrivente tipo contatore
        Dim SN As Long 'numero progressivo
        Dim SS As String 'SS descritivo
        Dim SNT As String
        Dim NU As Long
        SSC = CaricaValoriControlli.CaricaValore("tipoanagrafica", "tipoanagrafe", "idtipoanagrafica", C_tipo_contatto)
        ' Left comes before Trim, so a name that starts with a space leaves a one-character
        ' prefix.
        SSC = Left(SSC, 2)
        SSC = Trim(SSC)
        If IsNt(SSC) Then SSC = "XX"
        Badge = SSC
        Badge = Trim(Badge)
        Badge = Badge & Format(c_sede, "00")
        Badge = Trim(Badge)
        SN = 0
        SS = Badge

        ' After the error number is shown, the function returns "" and no later steps run.
        On Error GoTo errori
        ' MAX compares strings, which matches numeric order only while every suffix for this base
        ' has five digits. The aggregate returns a single row, so the ORDER BY has no effect.
        contatore.Open("select max(badge) as Massimo from contatti where badge like '" & Replace(Badge, "'", "''") & "%' order by massimo desc", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Dim MessBadge As String = ""
        If Not contatore.EOF Then
            If Not IsDBNull(contatore.Fields("Massimo").Value) Then
                MessBadge = contatore.Fields("Massimo").Value
            Else
                ' With no matching badge the aggregate returns null, and "00000" makes numbering
                ' start at 1.
                MessBadge = "00000"
            End If
        End If


        If Not IsNt(MessBadge) Then
            ' The five-character tail is converted implicitly to Long; a non-numeric tail raises
            ' an error and jumps to errori.
            SN = Right(MessBadge, 5)
        Else
            SN = 0
        End If
        contatore.Close()
        SN = SN + 1
        NU = SN
        ' Above 99999 the number has six digits, and the next call's Right(…,5) reads only its
        ' last five.
        SNT = Format(NU, "00000")
        SNT = Trim(SNT)
        Badge = Badge & SNT
        Badge = Trim(Badge)
        F_NewBadgeTemp = ""
        ' When F_BadgeOk rejects the badge, the function returns "" and ContatoreBadge is left
        ' unchanged.
        If F_BadgeOk(SS, Badge) Then
            F_NewBadgeTemp = Badge
            F_BadgeSave(SS, Badge)
        End If
        Exit Function
errori:
        MsgBox(Err.Number)
        F_NewBadgeTemp = ""
    End Function
    ''' <summary>
    ''' Accepts when no record exists for the base, or when the candidate is greater than the stored
    ''' badge either as a string or by its last five digits. Example: stored "AB0300042" and
    ''' candidate "AB0300042" fail both tests, so the duplicate is rejected.
    ''' </summary>
    Private Function F_BadgeOk(ByVal C_Temcs As String, ByVal SSS As String) As Boolean
        F_BadgeOk = False

        Dim ApoS As String
        ApoS = "Select * FROM ContatoreBadge"
        ' LIKE without wildcards matches the same row as the = used in F_BadgeSave, unless the
        ' base itself contains % or _.
        ApoS = ApoS & " WHERE Base like '" & Replace(C_Temcs, "'", "''") & "'"

        rrcd3.Open(ApoS, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd3.EOF Then
            F_BadgeOk = True
            rrcd3.Close()
            Exit Function
        End If
        Dim Csss As String
        Csss = rrcd3.Fields("badge").Value
        rrcd3.Close()

        Dim NNN As Long, NSSS As Long
        NNN = Right(Csss, 5)
        NSSS = Right(SSS, 5)

        If Csss < SSS Then F_BadgeOk = True

        If NNN < NSSS Then F_BadgeOk = True

    End Function
    ''' <summary>
    ''' Updates the row for the base, or inserts one, and returns True. On error it closes rrcd3
    ''' with errors ignored, so the next Open on the shared recordset finds it closed.
    ''' </summary>
    Private Function F_BadgeSave(ByVal C_Temcs As String, ByVal SSS As String) As Boolean
        F_BadgeSave = False
        Dim ApoS As String

        ApoS = "Select * FROM ContatoreBadge"
        ApoS = ApoS & " WHERE Base = '" & Replace(C_Temcs, "'", "''") & "'"
        On Error GoTo Errori
        rrcd3.Open(ApoS, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd3.EOF Then
            rrcd3.AddNew()
        End If
        rrcd3.Fields("Base").Value = C_Temcs
        rrcd3.Fields("badge").Value = SSS
        rrcd3.Update()

        rrcd3.Close()
        F_BadgeSave = True
        Exit Function
Errori:
        On Error Resume Next
        rrcd3.Close()
    End Function
End Module
