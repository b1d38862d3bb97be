' Looks up single values from the accounting database through the shared connection cn. These
' include the parent ids of accounts and groups, account-type and title ids matched by budget
' item, VAT and other configured accounts from the useful-accounts tables, flags kept in
' datiGenerali, a contact or site attribute, and the earliest date recorded for the current
' project. Most functions open their own ADO recordset with a keyset cursor and pessimistic
' locking, read at most the first row, and fall back to a default (0, False, "A" or 1) when no row
' or a null value is found. Several functions build their SQL in the module-level variables sqll
' or sSql, so they share that scratch state. Two flag readers insert their datiGenerali row when
' it is missing, so calling them can write to the database.
Partial Module funzioni_leggi_conto_fornitori
#Region "Conti"
    ''' <summary>
    ''' Returns the Idmastro column of the conti row whose idconto equals C_Conto, or 0 when no such
    ''' row exists.
    ''' </summary>
    Public Function F_IdMastro(ByRef C_Conto As Integer) As Integer
        Dim rs As New ADODB.Recordset
        F_IdMastro = 0
        rs.Open("SELECT * from conti where idconto  = " & C_Conto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
            F_IdMastro = rs!Idmastro.Value
        End If
        rs.Close()
        rs = Nothing
    End Function
    ''' <summary>
    ''' Reads the same conti row as F_IdMastro and returns its Idmastro value, or 0 when the idconto
    ''' is not found.
    ''' </summary>
    Public Function F_IdMacro(ByRef C_Conto As Integer) As Integer
        Dim rs As New ADODB.Recordset
        F_IdMacro = 0
        rs.Open("SELECT * from conti where idconto  = " & C_Conto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
            F_IdMacro = rs!Idmastro.Value
        End If
        rs.Close()
        rs = Nothing
    End Function
    ''' <summary>
    ''' Reads the flag stored as Contatore in datiGenerali row id 9; a nonzero Contatore converts to
    ''' True and zero to False.
    ''' </summary>
    Public Function F_UsaPrevisionali() As Boolean
        Dim rs As New ADODB.Recordset
        F_UsaPrevisionali = False
        rs.Open("select * from datiGenerali where id = 9", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' When the row is missing a new one is added with Contatore 0, so the first call on such a
        ' database writes a row and returns False; the id of the inserted row is left to the
        ' table.
        If rs.EOF Then
            rs.AddNew()
            rs("descrizione").Value = "Usa Previsionali"
            rs("Contatore").Value = 0
            rs.Update()
        Else

        End If
        ' After AddNew and Update the recordset stays on the added row, so Contatore is read from
        ' the current row in both branches.
        F_UsaPrevisionali = rs!Contatore.Value
        rs.Close()

    End Function
    Public Function F_Scadenziari() As Boolean
        Dim rs As New ADODB.Recordset

        ' Reports True without reading the database.
        Return True
    End Function
    ''' <summary>
    ''' Same pattern as F_UsaPrevisionali for datiGenerali row id 15: a missing row is inserted with
    ''' Contatore 0 and the call yields False.
    ''' </summary>
    Public Function F_UsaCaEconomico() As Boolean
        Dim rs As New ADODB.Recordset
        F_UsaCaEconomico = False
        rs.Open("select * from datiGenerali where id = 15", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF Then
            rs.AddNew()
            rs("descrizione").Value = "Usa C/Transitorio Economico"
            rs("Contatore").Value = 0
            rs.Update()
        Else

        End If
        F_UsaCaEconomico = rs!Contatore.Value
        rs.Close()
    End Function

    ''' <summary>
    ''' Finds the tipi_di_conto row for the funder id whose BudgetItem matches category and returns
    ''' its IDTipoConto, or 0 if nothing matches; when several rows match, the first one returned
    ''' wins.
    ''' </summary>
    Public Function F_IdTipoConto(ByRef id As Object, ByRef category As Object) As Integer
        Dim rs As New ADODB.Recordset
        F_IdTipoConto = 0
        ' Appending an empty string turns a null category into empty text, and single quotes are
        ' doubled, so a category Staff's costs becomes 'Staff''s costs'; without % or _ in the
        ' value, LIKE acts as an equality match.
        sqll = "select * from tipi_di_conto " _
            & "where idfinanziatore = " & CLng(id) & " and BudgetItem like '" & Replace(category & "", "'", "''") & "'"
        rs.Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
            F_IdTipoConto = rs!IDTipoConto.Value
        End If

        rs.Close()
        rs = Nothing


    End Function
    ''' <summary>
    ''' Same lookup as F_IdTipoConto but against ContiTitoli, keyed by project id, returning
    ''' IDTitolo or 0.
    ''' </summary>
    Public Function F_IdTitolo(ByRef id As Object, ByRef category As Object) As Integer
        Dim rs As New ADODB.Recordset
        F_IdTitolo = 0
        sqll = "select * from ContiTitoli " _
            & "where idprogetto = " & CLng(id) & " and BudgetItem like '" & Replace(category & "", "'", "''") & "'"
        rs.Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
            F_IdTitolo = rs!IDTitolo.Value
        End If

        rs.Close()
        rs = Nothing


    End Function
    ''' <summary>
    ''' Returns the IdMacro of the gruppicoge row for IdGruppo, or 0 when the group does not exist.
    ''' </summary>
    Public Function F_Mastro(ByRef IdGruppo As Integer) As Integer
        Dim rs As New ADODB.Recordset
        F_Mastro = 0
        sqll = "select * from gruppicoge where idgruppo = " & IdGruppo
        rs.Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
            F_Mastro = rs!IdMacro.Value
        End If

        rs.Close()
        rs = Nothing

    End Function
    ''' <summary>
    ''' Returns the IdGruppi text of the group; "A" is returned both when the group is missing and
    ''' when IdGruppi is null, so callers cannot tell those two cases apart.
    ''' </summary>
    Public Function F_IdGruppi(ByRef IdGruppo As Integer) As String
        Dim rs As New ADODB.Recordset
        F_IdGruppi = "A"
        sqll = "select * from gruppicoge where idgruppo = " & IdGruppo
        rs.Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
            If IsNt(rs!IdGruppi.Value) = False Then
                F_IdGruppi = rs!IdGruppi.Value
            End If
        End If

        rs.Close()
        rs = Nothing

    End Function
    ''' <summary>
    ''' Reads idconto1 from row 32 of bustetabellacontiutili, returning 0 when that row is absent.
    ''' </summary>
    Private Function F_GruppoInpsLavAutonomi() As Integer
        Dim rs As New ADODB.Recordset
        F_GruppoInpsLavAutonomi = 0
        sqll = "select * from bustetabellacontiutili where id =32"
        rs.Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
            F_GruppoInpsLavAutonomi = rs!idconto1.Value
        End If
        rs.Close()
        rs = Nothing
    End Function
    ''' <summary>
    ''' Maps a VAT type code to a row of ivaTabellaContiUtili and returns that row's idconto: A or
    ''' AR select id 1, V, VR or VD select id 2, and C or CR select id 4; for example, "VD" appends
    ''' where id = 2.
    ''' </summary>
    Public Function F_ContoIva(ByRef tipoiva As Object) As Double
        F_ContoIva = 0
        ' A null type returns 0 before any query is built.
        If IsNt(tipoiva) Then Exit Function

        ' Any other code adds no filter, so the query reads the whole table and the first row
        ' returned supplies the account.
        sSql = "SELECT * FROM ivaTabellaContiUtili"
        If tipoiva = "A" Or tipoiva = "AR" Then
            sSql = sSql & " where id = 1"
        End If
        If tipoiva = "V" Or tipoiva = "VR" Or tipoiva = "VD" Then
            sSql = sSql & " where id = 2"
        End If
        If tipoiva = "C" Or tipoiva = "CR" Then
            sSql = sSql & " where id = 4"
        End If


        Dim rs As New ADODB.Recordset
        rs.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
            If IsNt(rs!idconto.Value) = False Then
                F_ContoIva = rs!idconto.Value
            End If
        End If
        rs.Close()
        rs = Nothing

    End Function


#End Region
    ''' <summary>
    ''' Returns True only when the contact exists and its Idtipoanagrafica is 7; a null idContatto,
    ''' a missing contact or a null type all give False.
    ''' </summary>
    Public Function F_LocalStaff(ByRef idContatto As Object) As Boolean
        Dim rs As New ADODB.Recordset
        F_LocalStaff = False
        If IsNt(idContatto) Then Exit Function


        '-----------------------------------------------------------------------------------------------
        '    Localstaff
        '-----------------------------------------------------------------------------------------------
        sqll = "SELECT * From  contatti where idcontatto = " & CLng(idContatto)

        rs.Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
            rs.MoveFirst()

            If IsNt(rs!Idtipoanagrafica.Value) = False Then
                If (rs!Idtipoanagrafica.Value = 7) Then
                    F_LocalStaff = True
                End If
            End If
        End If

        rs.Close()


    End Function


    ''' <summary>
    ''' Returns the IdStato of the elencosedi row for C_Sede, or 0 when the site is missing or has
    ''' no state.
    ''' </summary>
    Public Function F_StatoSede(ByRef C_Sede As Object) As Integer
        Dim Rs As New ADODB.Recordset
        F_StatoSede = 0
        Rs.Open("SELECT  *  From elencosedi where idsede =  " & CLng(C_Sede), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Rs.EOF = False Then
            Rs.MoveFirst()
            If IsNt(Rs!IdStato.Value) = False Then
                F_StatoSede = Rs!IdStato.Value
            End If
        End If
        Rs.Close()
    End Function

    ''' <summary>
    ''' Reads the configured account id from row 31 of TabellaContiUtili; this and the similar
    ''' readers below return 0 when the row or its idconto is missing.
    ''' </summary>
    Public Function F_ContoProventiDonazioni() As Double
        Dim Rs As New ADODB.Recordset
        F_ContoProventiDonazioni = 0
        Rs.Open("SELECT  * From TabellaContiUtili where id = 31 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If Rs.EOF = False Then

            Rs.MoveFirst()
            If IsNt(Rs!idconto.Value) = False Then
                F_ContoProventiDonazioni = Rs!idconto.Value
            End If
        End If
        Rs.Close()
    End Function
    Public Function F_ContoQuoteOngDonazioni() As Double
        Dim Rs As New ADODB.Recordset
        F_ContoQuoteOngDonazioni = 0
        Rs.Open("SELECT  * From TabellaContiUtili where id = 32 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If Rs.EOF = False Then

            Rs.MoveFirst()
            If IsNt(Rs!idconto.Value) = False Then
                F_ContoQuoteOngDonazioni = Rs!idconto.Value
            End If
        End If
        Rs.Close()
    End Function

    ''' <summary>
    ''' F_GruppoIrapE and F_ContoIrapE read the same row 33 but different columns: this one returns
    ''' idconto1 and the other returns idconto.
    ''' </summary>
    Public Function F_GruppoIrapE() As Double
        Dim Rs As New ADODB.Recordset
        F_GruppoIrapE = 0
        Rs.Open("SELECT  * From TabellaContiUtili where id = 33 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If Rs.EOF = False Then

            Rs.MoveFirst()
            If IsNt(Rs!idconto1.Value) = False Then
                F_GruppoIrapE = Rs!idconto1.Value
            End If
        End If
        Rs.Close()
    End Function

    Public Function F_ContoIrapE() As Double
        Dim Rs As New ADODB.Recordset
        F_ContoIrapE = 0
        Rs.Open("SELECT  * From TabellaContiUtili where id = 33 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If Rs.EOF = False Then

            Rs.MoveFirst()
            If IsNt(Rs!idconto.Value) = False Then
                F_ContoIrapE = Rs!idconto.Value
            End If
        End If
        Rs.Close()
    End Function
    Public Function F_ContoIrpefLoco() As Double
        Dim Rs As New ADODB.Recordset
        F_ContoIrpefLoco = 0
        Rs.Open("SELECT  * From TabellaContiUtili where id = 35 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If Rs.EOF = False Then

            Rs.MoveFirst()
            If IsNt(Rs!idconto.Value) = False Then
                F_ContoIrpefLoco = Rs!idconto.Value
            End If
        End If
        Rs.Close()
    End Function
    Public Function F_ContoIrapP() As Double
        Dim Rs As New ADODB.Recordset
        F_ContoIrapP = 0
        Rs.Open("SELECT  * From TabellaContiUtili where id = 34 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If Rs.EOF = False Then

            Rs.MoveFirst()
            If IsNt(Rs!idconto.Value) = False Then
                F_ContoIrapP = Rs!idconto.Value
            End If
        End If
        Rs.Close()
    End Function

    ''' <summary>
    ''' Id_ContoInteressiMutui, Id_ContoInteressi, Id_ContoSpeseCC, Id_ContoSpeseIncasso and
    ''' Id_ContoSpeseInsolute read rows 21, 25, 22, 23 and 24 respectively, and each returns 0 when
    ''' its value is missing.
    ''' </summary>
    Public Function Id_ContoInteressiMutui() As Double
        Dim Rs As New ADODB.Recordset
        Id_ContoInteressiMutui = 0
        Rs.Open("SELECT  * From TabellaContiUtili where id = 21 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If Rs.EOF = False Then

            Rs.MoveFirst()
            If IsNt(Rs!idconto.Value) = False Then
                Id_ContoInteressiMutui = Rs!idconto.Value
            End If
        End If
        Rs.Close()
    End Function
    Public Function Id_ContoInteressi() As Double
        Dim Rs As New ADODB.Recordset
        Id_ContoInteressi = 0
        Rs.Open("SELECT  * From TabellaContiUtili where id = 25 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If Rs.EOF = False Then

            Rs.MoveFirst()
            If IsNt(Rs!idconto.Value) = False Then
                Id_ContoInteressi = Rs!idconto.Value
            End If
        End If
        Rs.Close()
    End Function

    Public Function Id_ContoSpeseCC() As Double
        Dim Rs As New ADODB.Recordset
        Id_ContoSpeseCC = 0
        Rs.Open("SELECT  * From TabellaContiUtili where id = 22 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If Rs.EOF = False Then

            Rs.MoveFirst()
            If IsNt(Rs!idconto.Value) = False Then
                Id_ContoSpeseCC = Rs!idconto.Value
            End If
        End If
        Rs.Close()
    End Function

    ''' <summary>
    ''' Returns the IDPagamento of the first datiazienda row; unlike the account readers, the
    ''' fallback is 1, which is used when the table is empty or the value is null.
    ''' </summary>
    Public Function Id_PagamentoAzienda() As Double
        Dim Rs As New ADODB.Recordset
        Id_PagamentoAzienda = 1
        Rs.Open("SELECT  idpagamento from datiazienda ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If Rs.EOF = False Then

            Rs.MoveFirst()
            If IsNt(Rs!IDPagamento.Value) = False Then
                Id_PagamentoAzienda = Rs!IDPagamento.Value
            End If
        End If
        Rs.Close()
    End Function

    Public Function Id_ContoSpeseIncasso() As Double
        Dim Rs As New ADODB.Recordset
        Id_ContoSpeseIncasso = 0
        Rs.Open("SELECT  * From TabellaContiUtili where id = 23 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If Rs.EOF = False Then

            Rs.MoveFirst()
            If IsNt(Rs!idconto.Value) = False Then
                Id_ContoSpeseIncasso = Rs!idconto.Value
            End If
        End If
        Rs.Close()
    End Function
    Public Function Id_ContoSpeseInsolute() As Double
        Dim Rs As New ADODB.Recordset
        Id_ContoSpeseInsolute = 0
        Rs.Open("SELECT  * From TabellaContiUtili where id = 24 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If Rs.EOF = False Then

            Rs.MoveFirst()
            If IsNt(Rs!idconto.Value) = False Then
                Id_ContoSpeseInsolute = Rs!idconto.Value
            End If
        End If
        Rs.Close()
    End Function
    ''' <summary>
    ''' Finds the earliest date recorded in partitadoppia for the project held in the shared
    ''' Id_progetto, taking the smaller of the minimum transaction date and the minimum report date.
    ''' </summary>
    Public Function DataMinProgetto() As Date
        Dim rs As New ADODB.Recordset
        ' With no current project the function ends before any query and returns the default Date
        ' value.
        If IsNt(Id_progetto) Then Exit Function

        ' Both minima come from one aggregate row, so a project with no entries yields nulls in
        ' both columns and leaves the result unset in this pass.
        Dim sSql As String = "Select min(datatransazione) as DataRegistrazione, min(datareport) as datareport from partitadoppia where idprogettorendiconto=" & Id_progetto
        rs.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            If Not IsNt(rs!DataRegistrazione.Value) Then
                ' For example, if the earliest transaction falls on the 10th of a month and the
                ' earliest report on the 8th, this line first stores the 10th and the check below
                ' replaces it with the 8th.
                DataMinProgetto = rs!DataRegistrazione.Value
            End If
            If Not IsNt(rs!datareport.Value) Then
                ' The report date is used when there is no transaction date or when it is strictly earlier.
                ' On equal dates the transaction date is kept.
                If IsNt(rs!DataRegistrazione.Value) OrElse CDate(rs!datareport.Value) < CDate(rs!DataRegistrazione.Value) Then
                    DataMinProgetto = CDate(rs!datareport.Value)
                End If
            End If
        End If
        rs.Close()

        ' This block runs the same query again and recomputes the minimum with explicit CDate
        ' conversions; the start-of-year fallback is applied only here.
        If Not IsNt(Id_progetto) Then
            sSql = "Select min(datatransazione) as DataRegistrazione, min(datareport) as datareport from partitadoppia where idprogettorendiconto = " & Id_progetto
            rs.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not rs.EOF Then
                If Not IsNt(rs!DataRegistrazione.Value) Then
                    DataMinProgetto = CDate(rs!DataRegistrazione.Value)
                End If
                If Not IsNt(rs!datareport.Value) Then
                    If IsNt(rs!DataRegistrazione.Value) OrElse CDate(rs!datareport.Value) < CDate(rs!DataRegistrazione.Value) Then
                        DataMinProgetto = CDate(rs!datareport.Value)
                    End If
                End If
            End If
            rs.Close()
            ' When IsNt reports the result as empty, the first day of the current year is returned
            ' instead.
            If IsNt(DataMinProgetto) Then
                DataMinProgetto = DateSerial(Year(Today), 1, 1)
            End If
        End If
    End Function

End Module
