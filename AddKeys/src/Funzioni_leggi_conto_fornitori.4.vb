' Looks up single values in the accounting database through the shared ADODB connection cn: the
' beneficiary, project and account of a donation, contact-type filters, ledger groups, VAT and tax
' accounts, configured accounts, and two settings flags. Most functions open a keyset recordset
' with a pessimistic lock, read the first row if there is one, close it, and otherwise return a
' fixed default. Numeric arguments reach the SQL text through SqlNumero, and text arguments have
' their quotes doubled. The two settings readers insert their datiGenerali row when it is missing,
' so their first call writes to the database. The module-level sqll and Ssql strings are
' overwritten by each call that uses them.
Imports ADODB.CursorTypeEnum
Imports ADODB.LockTypeEnum

Partial Module Funzioni_leggi_conto_fornitori

    ''' <summary>
    ''' Parses the value under the current culture and writes it under the invariant culture, so the
    ''' SQL always gets a dot decimal separator. For example, "12,5" under an Italian culture
    ''' becomes "12.5". Nothing converts to 0, while DBNull or non-numeric text throws.
    ''' </summary>
    Private Function SqlNumero(ByVal valore As Object) As String
        Return Convert.ToDecimal(valore, Globalization.CultureInfo.CurrentCulture).ToString(Globalization.CultureInfo.InvariantCulture)
    End Function


    ''' <summary>
    ''' Returns IdBeneficiario for an open donation id, or 0 when the id is empty or has no matching
    ''' row.
    ''' </summary>
    Function F_Beneficiario(ByRef C_Contatto As Object) As Integer
        F_Beneficiario = 0
        If IsNt(C_Contatto) = True Then Exit Function
        Dim DG As New ADODB.Recordset
        DG.Open("SELECT * from donazioniaperte where idautonumber  = " & SqlNumero(C_Contatto), cn, adOpenKeyset, adLockPessimistic)
        If DG.EOF = False Then
            F_Beneficiario = DG.Fields("IdBeneficiario").Value
        End If
        DG.Close()

    End Function
    ''' <summary>
    ''' The key is a received-donation id. The join reaches the parent open donation, and idprogetto
    ''' is read from the joined row. When the id is empty or nothing matches, 10000001 is returned
    ''' instead of 0.
    ''' </summary>
    Function F_ProgettoDonazione(ByRef C_Donazione As Object) As Integer
        F_ProgettoDonazione = 10000001
        If IsNt(C_Donazione) = True Then Exit Function
        Dim DG As New ADODB.Recordset
        DG.Open("SELECT * from donazioniaperte inner join donazioniricevute on donazioniaperte.idautonumber = donazioniricevute.iddonazione where donazioniricevute.idautonumber  = " & SqlNumero(C_Donazione), cn, adOpenKeyset, adLockPessimistic)
        If DG.EOF = False Then
            F_ProgettoDonazione = DG.Fields("idprogetto").Value
        End If
        DG.Close()

    End Function

    ''' <summary>
    ''' Same join as F_ProgettoDonazione, but only donazioniricevute columns are selected, so
    ''' idconto comes from the received donation row. Returns 0 when nothing matches.
    ''' </summary>
    Function F_ContoProventoDonazione(ByRef C_Donazione As Object) As Integer
        F_ContoProventoDonazione = 0
        If IsNt(C_Donazione) = True Then Exit Function
        Dim DG As New ADODB.Recordset
        DG.Open("SELECT donazioniricevute.* from donazioniaperte inner join donazioniricevute on donazioniaperte.idautonumber = donazioniricevute.iddonazione where donazioniricevute.idautonumber  = " & SqlNumero(C_Donazione), cn, adOpenKeyset, adLockPessimistic)
        If DG.EOF = False Then
            F_ContoProventoDonazione = DG.Fields("idconto").Value
        End If
        DG.Close()

    End Function


    ''' <summary>
    ''' Builds a WHERE fragment from every tipoanagrafica row linked to the account. For example,
    ''' rows 3 and 5 give " where contatti.idtipoanagrafica = 3 or contatti.idtipoanagrafica = 5".
    ''' With no rows it stays "", so a caller can append it to a contatti query unconditionally.
    ''' </summary>
    Function F_IdTipo(ByRef C_Conto As Object) As String
        F_IdTipo = ""
        If IsNt(C_Conto) = True Then Exit Function
        Dim DG As New ADODB.Recordset
        DG.Open("SELECT * from tipoanagrafica where idconto  = " & SqlNumero(C_Conto), cn, adOpenKeyset, adLockPessimistic)
        If DG.EOF = False Then
            F_IdTipo = " where contatti.idtipoanagrafica = " & DG.Fields("Idtipoanagrafica").Value
            ' Steps past the first row before the loop, so that row is not added a second time
            ' with "or".
            DG.MoveNext()
        End If
        Do While Not DG.EOF
            F_IdTipo = F_IdTipo & " or contatti.idtipoanagrafica = " & DG.Fields("Idtipoanagrafica").Value
            DG.MoveNext()
        Loop
        DG.Close()

    End Function
    ''' <summary>
    ''' The Integer account id is concatenated without SqlNumero. Returns the account's Idmastro, or
    ''' 0 when the account is not found.
    ''' </summary>
    Function F_IdMastro(ByRef C_Conto As Integer) As Integer
        Dim DG As New ADODB.Recordset
        F_IdMastro = 0
        DG.Open("SELECT * from conti where idconto  = " & C_Conto, cn, adOpenKeyset, adLockPessimistic)
        If DG.EOF = False Then
            F_IdMastro = DG.Fields("Idmastro").Value
        End If
        DG.Close()
    End Function
    ''' <summary>
    ''' Runs the same query and reads the same Idmastro column as F_IdMastro, so both return the
    ''' same value for any account.
    ''' </summary>
    Function F_IdMacro(ByRef C_Conto As Integer) As Integer
        'mastro
        Dim DG As New ADODB.Recordset
        F_IdMacro = 0
        DG.Open("SELECT * from conti where idconto  = " & C_Conto, cn, adOpenKeyset, adLockPessimistic)
        If DG.EOF = False Then
            F_IdMacro = DG.Fields("Idmastro").Value
        End If
        DG.Close()
    End Function
#Region "Parametri"
    ''' <summary>
    ''' Reads setting row 9. If the row is missing, it is created with Contatore 0, so the first
    ''' call returns False. Later calls return whatever is stored, and any nonzero Contatore
    ''' converts to True.
    ''' </summary>
    Public Function F_UsaPrevisionali() As Boolean
        Dim DC As New ADODB.Recordset
        F_UsaPrevisionali = False
        DC.Open("select * from datiGenerali where id = 9", cn, adOpenKeyset, adLockPessimistic)


        If DC.EOF Then
            DC.AddNew()
            DC.Fields("descrizione").Value = "Usa Previsionali"
            DC.Fields("Contatore").Value = 0

            DC.Update()
        Else

        End If
        ' After AddNew and Update the recordset sits on the new row, so this read works on both
        ' branches.
        F_UsaPrevisionali = DC.Fields("Contatore").Value
        DC.Close()

    End Function
    ''' <summary>
    ''' Returns True on every call without reading the database.
    ''' </summary>
    Public Function F_Scadenziari() As Boolean

        Dim DC As New ADODB.Recordset
        Return True

    End Function
    ''' <summary>
    ''' Same pattern as F_UsaPrevisionali, for setting row 15, which is created with Contatore 0 on
    ''' first use.
    ''' </summary>
    Public Function F_UsaCaEconomico() As Boolean
        Dim DC As New ADODB.Recordset
        F_UsaCaEconomico = False
        DC.Open("select * from datiGenerali where id = 15", cn, adOpenKeyset, adLockPessimistic)
        If DC.EOF Then
            DC.AddNew()
            DC.Fields("descrizione").Value = "Usa C/Transitorio Economico"
            DC.Fields("Contatore").Value = 0
            DC.Update()
        Else

        End If
        F_UsaCaEconomico = DC.Fields("Contatore").Value
        DC.Close()
    End Function
#End Region
    ''' <summary>
    ''' category &amp; "" turns Nothing into an empty string. Doubled quotes keep text such as
    ''' O'Neil inside the literal as O''Neil. Because LIKE is used, % and _ in the category act as
    ''' wildcards. Returns the first matching IDTipoConto, or 0.
    ''' </summary>
    Function F_IdTipoConto(ByRef id As Object, ByRef category As Object) As Integer


        Dim DG As New ADODB.Recordset
        F_IdTipoConto = 0
        sqll = "select * from tipi_di_conto where idfinanziatore = " & SqlNumero(id) & " and BudgetItem like '" & Replace(category & "", "'", "''") & "'"
        DG.Open(sqll, cn, adOpenKeyset, adLockPessimistic)
        If DG.EOF = False Then
            F_IdTipoConto = DG.Fields("IDTipoConto").Value
        End If
        DG.Close()

    End Function

    ''' <summary>
    ''' Same matching as F_IdTipoConto, but against ContiTitoli filtered by project. Returns
    ''' IDTitolo, or 0 when nothing matches.
    ''' </summary>
    Function F_IdTitolo(ByRef id As Object, ByRef category As Object) As Integer
        Dim DG As New ADODB.Recordset
        F_IdTitolo = 0
        sqll = "select * from ContiTitoli where idprogetto = " & SqlNumero(id) & " and BudgetItem like '" & Replace(category & "", "'", "''") & "'"
        DG.Open(sqll, cn, adOpenKeyset, adLockPessimistic)
        If DG.EOF = False Then
            F_IdTitolo = DG.Fields("IDTitolo").Value
        End If
        DG.Close()

    End Function

    ''' <summary>
    ''' Returns the IdMacro of the given gruppicoge group, or 0 when the group is missing.
    ''' </summary>
    Function F_Mastro(ByRef IdGruppo As Integer) As Integer
        Dim DG As New ADODB.Recordset
        F_Mastro = 0
        sqll = "select * from gruppicoge where idgruppo = " & IdGruppo
        DG.Open(sqll, cn, adOpenKeyset, adLockPessimistic)
        If DG.EOF = False Then
            F_Mastro = DG.Fields("IdMacro").Value
        End If
        DG.Close()
    End Function
    ''' <summary>
    ''' Defaults to "A", which is kept both when the group is missing and when its IdGruppi is null.
    ''' </summary>
    Function F_IdGruppi(ByRef IdGruppo As Integer) As String
        Dim DG As New ADODB.Recordset
        F_IdGruppi = "A"
        sqll = "select * from gruppicoge where idgruppo = " & IdGruppo
        DG.Open(sqll, cn, adOpenKeyset, adLockPessimistic)
        If DG.EOF = False Then
            If IsNt(DG.Fields("IdGruppi").Value) = False Then F_IdGruppi = DG.Fields("IdGruppi").Value
        End If
        DG.Close()

    End Function
    ''' <summary>
    ''' Reads idconto1, not idconto, from row 32 of bustetabellacontiutili. Returns 0 when that row
    ''' is missing.
    ''' </summary>
    Private Function F_GruppoInpsLavAutonomi() As Integer
        Dim DG As New ADODB.Recordset
        F_GruppoInpsLavAutonomi = 0
        sqll = "select * from bustetabellacontiutili where id =32"
        DG.Open(sqll, cn, adOpenKeyset, adLockPessimistic)
        If DG.EOF = False Then
            F_GruppoInpsLavAutonomi = DG.Fields("idconto1").Value
        End If
        DG.Close()

    End Function



    ''' <summary>
    ''' Maps the VAT type code to a table row: A or AR gives row 1, V, VR or VD gives row 2, and C
    ''' or CR gives row 4. Any other code adds no WHERE, so the first row of the whole table
    ''' supplies idconto.
    ''' </summary>
    Function F_ContoIva(ByRef tipoiva As Object) As Double

        F_ContoIva = 0
        If IsNt(tipoiva) Then Exit Function

        Ssql = "SELECT * FROM ivaTabellaContiUtili"
        If tipoiva = "A" Or tipoiva = "AR" Then Ssql = Ssql & " where id = 1"
        If tipoiva = "V" Or tipoiva = "VR" Or tipoiva = "VD" Then Ssql = Ssql & " where id = 2"
        If tipoiva = "C" Or tipoiva = "CR" Then Ssql = Ssql & " where id = 4"
        Dim rs As New ADODB.Recordset

        rs.Open(Ssql, cn, adOpenKeyset, adLockPessimistic)
        If rs.EOF = False Then
            If IsNt(rs.Fields("idconto").Value) = False Then
                F_ContoIva = rs.Fields("idconto").Value
            End If
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' True only when the contact exists and its Idtipoanagrafica equals 7. A missing contact or a
    ''' null type gives False.
    ''' </summary>
    Function F_LocalStaff(ByRef idContatto As Object) As Boolean
        'vera se il conto appd è del sigolo 
        F_LocalStaff = False
        If IsNt(idContatto) Then Exit Function
        sqll = "SELECT * From  contatti where idcontatto = " & SqlNumero(idContatto)
        Dim rs As New ADODB.Recordset
        rs.Open(sqll, cn, adOpenKeyset, adLockPessimistic)


        If rs.EOF = False Then
            rs.MoveFirst()
            If IsNt(rs.Fields("Idtipoanagrafica").Value) = False Then
                If rs.Fields("Idtipoanagrafica").Value = 7 Then F_LocalStaff = True
            End If
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' C_Sede gets no IsNt check here. Nothing queries idsede = 0, and a value SqlNumero cannot
    ''' convert throws instead of returning 0.
    ''' </summary>
    Function F_StatoSede(ByRef C_Sede As Object) As Integer
        F_StatoSede = 0
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT  *  From elencosedi where idsede =  " & SqlNumero(C_Sede), cn, adOpenKeyset, adLockPessimistic)
        If rs.EOF = False Then
            rs.MoveFirst()
            If IsNt(rs.Fields("IdStato").Value) = False Then F_StatoSede = rs.Fields("IdStato").Value
        End If
        rs.Close()
    End Function
#Region "clienti banche fornitori"
    ''' <summary>
    ''' Each function in this region reads one fixed row of TabellaContiUtili and returns its
    ''' account as a Double. The result is 0 when the row is missing or the column is null; this one
    ''' uses row 31.
    ''' </summary>
    Function F_ContoProventiDonazioni() As Double

        F_ContoProventiDonazioni = 0
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtili where id = 31 ", cn, adOpenKeyset, adLockPessimistic)
        If rs.EOF = False Then
            rs.MoveFirst()
            If IsNt(rs.Fields("idconto").Value) = False Then F_ContoProventiDonazioni = rs.Fields("idconto").Value

        End If
        rs.Close()

    End Function


    ''' <summary>
    ''' Row 31 holds donation income and row 32 the NGO share. Both read the idconto column.
    ''' </summary>
    Function F_ContoQuoteOngDonazioni() As Double

        F_ContoQuoteOngDonazioni = 0
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtili where id = 32 ", cn, adOpenKeyset, adLockPessimistic)
        If rs.EOF = False Then
            rs.MoveFirst()
            If IsNt(rs.Fields("idconto").Value) = False Then F_ContoQuoteOngDonazioni = rs.Fields("idconto").Value

        End If
        rs.Close()

    End Function


    ''' <summary>
    ''' Rows 33 serves two functions: this one returns idconto1, while F_ContoIrapE returns idconto.
    ''' </summary>
    Function F_GruppoIrapE() As Double

        F_GruppoIrapE = 0
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtili where id = 33 ", cn, adOpenKeyset, adLockPessimistic)
        If rs.EOF = False Then
            rs.MoveFirst()
            If IsNt(rs.Fields("idconto1").Value) = False Then F_GruppoIrapE = rs.Fields("idconto1").Value

        End If
        rs.Close()

    End Function
    ''' <summary>
    ''' Same row 33 as F_GruppoIrapE, read from the idconto column instead.
    ''' </summary>
    Function F_ContoIrapE() As Double

        F_ContoIrapE = 0
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtili where id = 33 ", cn, adOpenKeyset, adLockPessimistic)
        If rs.EOF = False Then
            rs.MoveFirst()
            If IsNt(rs.Fields("idconto").Value) = False Then F_ContoIrapE = rs.Fields("idconto").Value

        End If
        rs.Close()

    End Function

    ''' <summary>
    ''' Reads row 35.
    ''' </summary>
    Function F_ContoIrpefLoco() As Double

        F_ContoIrpefLoco = 0
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtili where id = 35 ", cn, adOpenKeyset, adLockPessimistic)
        If rs.EOF = False Then
            rs.MoveFirst()
            If IsNt(rs.Fields("idconto").Value) = False Then F_ContoIrpefLoco = rs.Fields("idconto").Value

        End If
        rs.Close()

    End Function
    ''' <summary>
    ''' Reads row 34, the counterpart of row 33 used by F_ContoIrapE.
    ''' </summary>
    Function F_ContoIrapP() As Double

        F_ContoIrapP = 0

        Dim rs As New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtili where id = 34 ", cn, adOpenKeyset, adLockPessimistic)
        If rs.EOF = False Then
            rs.MoveFirst()
            If IsNt(rs.Fields("idconto").Value) = False Then F_ContoIrapP = rs.Fields("idconto").Value

        End If
        rs.Close()

    End Function

    ''' <summary>
    ''' Reads row 21.
    ''' </summary>
    Function Id_ContoInteressiMutui() As Double

        Id_ContoInteressiMutui = 0
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtili where id = 21 ", cn, adOpenKeyset, adLockPessimistic)
        If rs.EOF = False Then
            rs.MoveFirst()
            If IsNt(rs.Fields("idconto").Value) = False Then Id_ContoInteressiMutui = rs.Fields("idconto").Value

        End If
        rs.Close()

    End Function
    ''' <summary>
    ''' Reads row 25.
    ''' </summary>
    Function Id_ContoInteressi() As Double

        Id_ContoInteressi = 0


        Dim rs As New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtili where id = 25 ", cn, adOpenKeyset, adLockPessimistic)
        If rs.EOF = False Then
            rs.MoveFirst()
            If IsNt(rs.Fields("idconto").Value) = False Then Id_ContoInteressi = rs.Fields("idconto").Value

        End If
        rs.Close()


    End Function
    ''' <summary>
    ''' Reads row 22.
    ''' </summary>
    Function Id_ContoSpeseCC() As Double

        Id_ContoSpeseCC = 0
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtili where id = 22 ", cn, adOpenKeyset, adLockPessimistic)
        If rs.EOF = False Then
            rs.MoveFirst()
            If IsNt(rs.Fields("idconto").Value) = False Then Id_ContoSpeseCC = rs.Fields("idconto").Value

        End If
        rs.Close()

    End Function
    ''' <summary>
    ''' Reads the first datiazienda row. Defaults to 1 rather than 0 when the table is empty or
    ''' IDPagamento is null.
    ''' </summary>
    Function Id_PagamentoAzienda() As Double
        Id_PagamentoAzienda = 1
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT  idpagamento from datiazienda ", cn, adOpenKeyset, adLockPessimistic)
        If rs.EOF = False Then
            rs.MoveFirst()
            If IsNt(rs.Fields("IDPagamento").Value) = False Then
                Id_PagamentoAzienda = rs.Fields("IDPagamento").Value
            End If
        End If

        rs.Close()

    End Function
    ''' <summary>
    ''' Reads row 23.
    ''' </summary>
    Function Id_ContoSpeseIncasso() As Double
        Id_ContoSpeseIncasso = 0
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtili where id = 23 ", cn, adOpenKeyset, adLockPessimistic)
        If rs.EOF = False Then
            rs.MoveFirst()
            If IsNt(rs.Fields("idconto").Value) = False Then Id_ContoSpeseIncasso = rs.Fields("idconto").Value

        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Reads row 24.
    ''' </summary>
    Function Id_ContoSpeseInsolute() As Double

        Id_ContoSpeseInsolute = 0
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT  * From TabellaContiUtili where id = 24 ", cn, adOpenKeyset, adLockPessimistic)
        If rs.EOF = False Then
            rs.MoveFirst()
            If IsNt(rs.Fields("idconto").Value) = False Then Id_ContoSpeseInsolute = rs.Fields("idconto").Value

        End If
        rs.Close()

    End Function

#End Region

End Module
