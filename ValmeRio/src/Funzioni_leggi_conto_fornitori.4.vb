''' <summary>
''' A set of lookup helpers that turn one key into another by querying the database on the shared
''' connection cn. Nearly every function has the same shape: set the return value to a fallback,
''' open a new keyset, pessimistic-lock ADODB recordset on a SQL string built by concatenation, read
''' one field from the first row if there is one, and close the recordset. Missing rows and, where
''' the function checks it, arguments that IsNt flags leave the fallback in place: 0, 10000001 or
''' "A", depending on the function. The module-level strings Ssql and sqll are overwritten by
''' whichever function runs, so none of them keeps a value between calls. Two of the functions also
''' insert a default settings row when theirs is missing, so even a read can write to the database.
''' </summary>
Module Funzioni_leggi_conto_fornitori
 Dim Ssql As String
    Dim sqll As String
    ''' <summary>
    ''' Maps a badge string to the donatori key by joining contatti, where Badge lives, to donatori
    ''' through idcontatto; if several contacts share the badge, the first returned row wins.
    ''' </summary>
    Public Function F_IdDonatoreDaBadge(ByRef Testo As Object) As Integer
        Dim SQl As String
        Dim Rs As ADODB.Recordset
        Dim Test As String
        F_IdDonatoreDaBadge = 0
        ' An argument that IsNt flags skips the query entirely and returns 0.
        If IsNt(Testo) Then
        Else

            Rs = New ADODB.Recordset
            With Rs
                SQl = "SELECT donatori.idautonumber from contatti inner join donatori on donatori.idcontatto = contatti.idcontatto"
                SQl = SQl & " where "
                ' Single quotes are doubled so a badge containing an apostrophe still forms a
                ' valid string literal, e.g. O'B becomes 'O''B'.
                SQl = SQl & " Badge =  '" & Replace(Convert.ToString(Testo), "'", "''") & "'"
                .Open(SQl, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If Not .EOF Then
                    F_IdDonatoreDaBadge = .Fields("IdAutonumber").Value
                End If
                .Close()
            End With

        End If
    End Function
    ''' <summary>
    ''' Goes from a contact key to the donatori key; F_Donatore below does the reverse lookup.
    ''' </summary>
    Public Function F_DonatoreContatto(ByRef C_Contatto As Object) As Integer
        Dim Rs As ADODB.Recordset
        F_DonatoreContatto = 0
        If IsNt(C_Contatto) Then Exit Function
        Rs = New ADODB.Recordset
        With Rs
            ' Val keeps only the leading number of the argument's text, so "12abc" queries id 12
            ' and non-numeric input queries id 0.
            .Open("SELECT * from donatori where idcontatto  = " & Val(C_Contatto), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then F_DonatoreContatto = .Fields("IdAutonumber").Value
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Takes a donatori idautonumber and returns that donor's idcontatto, or 0 when none matches.
    ''' </summary>
    Public Function F_Donatore(ByRef C_Contatto As Object) As Integer
        Dim Rs As ADODB.Recordset
        F_Donatore = 0
        If IsNt(C_Contatto) Then Exit Function
        Rs = New ADODB.Recordset
        With Rs
            .Open("SELECT * from donatori where idautonumber  = " & Val(C_Contatto), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then F_Donatore = .Fields("idContatto").Value
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Finds the account linked to a contact through its anagrafica type: contatti.IdTipoAnagrafica
    ''' selects the tipoanagrafica row whose idconto is returned.
    ''' </summary>
    Public Function F_IdContoContatti(ByRef C_Contatto As Object) As Integer
        Dim Rs As ADODB.Recordset
        F_IdContoContatti = 0
        If IsNt(C_Contatto) Then Exit Function
        Rs = New ADODB.Recordset
        With Rs
            ' With Resume Next, a failing Open makes the following EOF and Close calls fail and
            ' resume in turn, so the function ends returning 0 instead of raising.
            On Error GoTo Err_F
            .Open("SELECT tipoanagrafica.idconto from contatti INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica  where contatti.idcontatto  = " & Val(C_Contatto), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then F_IdContoContatti = .Fields("idconto").Value
            .Close()
        End With
        ' Needed so normal completion does not fall into the error label.
        Exit Function
Err_F:
        Resume Next
    End Function
    ''' <summary>
    ''' The argument is a donazioniaperte key; the result is that row's IdBeneficiario.
    ''' </summary>
    Public Function F_Beneficiario(ByRef C_Contatto As Object) As Integer
        Dim Rs As ADODB.Recordset
        F_Beneficiario = 0
        If IsNt(C_Contatto) Then Exit Function
        Rs = New ADODB.Recordset
        With Rs
            .Open("SELECT * from donazioniaperte where idautonumber  = " & Val(C_Contatto), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then F_Beneficiario = .Fields("IdBeneficiario").Value
            .Close()
        End With
    End Function
    ''' <summary>
    ''' The argument is a donazioniricevute key. The join climbs to the parent donazioniaperte row
    ''' through iddonazione to read idprogetto, and 10000001 is returned when there is no match.
    ''' </summary>
    Public Function F_ProgettoDonazione(ByRef C_Donazione As Object) As Integer
        Dim Rs As ADODB.Recordset
        F_ProgettoDonazione = 10000001
        If IsNt(C_Donazione) Then Exit Function
        Rs = New ADODB.Recordset
        With Rs
            .Open("SELECT * from donazioniaperte inner join donazioniricevute on donazioniaperte.idautonumber = donazioniricevute.iddonazione where donazioniricevute.idautonumber  = " & Val(C_Donazione), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then F_ProgettoDonazione = .Fields("idprogetto").Value
            .Close()
        End With
    End Function
    Public Function F_ContoProventoDonazione(ByRef C_Donazione As Object) As Integer
        Dim Rs As ADODB.Recordset
        F_ContoProventoDonazione = 0
        If IsNt(C_Donazione) Then Exit Function
        Rs = New ADODB.Recordset
        With Rs
            ' Only donazioniricevute columns are selected, so idconto is that table's field even
            ' though the join is the same as in F_ProgettoDonazione.
            .Open("SELECT donazioniricevute.* from donazioniaperte inner join donazioniricevute on donazioniaperte.idautonumber = donazioniricevute.iddonazione where donazioniricevute.idautonumber  = " & Val(C_Donazione), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then F_ContoProventoDonazione = .Fields("idconto").Value
            .Close()
        End With
    End Function

    ''' <summary>
    ''' Builds a filter clause for contatti from every tipoanagrafica row tied to the account. For
    ''' example, rows 3 and 5 give " where (contatti.idtipoanagrafica = 3 or
    ''' contatti.idtipoanagrafica = 5) AND NOT Chiuso = 1". When IsNt(C_Conto) is true, or no row
    ''' uses the account, it returns "" without the suffix.
    ''' </summary>
    Public Function F_IdTipo(ByRef C_Conto As Object) As String
        Dim Rs As ADODB.Recordset
        ' Starting empty is what the loop below tests to choose between opening the clause and
        ' appending an or term.
        F_IdTipo = ""
        If IsNt(C_Conto) Then Exit Function
        Rs = New ADODB.Recordset
        With Rs
            .Open("SELECT * from tipoanagrafica where idconto  = " & Val(C_Conto), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            Do While Not .EOF
                If F_IdTipo = "" Then
                    F_IdTipo = " where (contatti.idtipoanagrafica = " & .Fields("Idtipoanagrafica").Value
                Else
                    F_IdTipo = F_IdTipo & " or contatti.idtipoanagrafica = " & .Fields("Idtipoanagrafica").Value
                End If
                .MoveNext()
            Loop
            .Close()
        End With
        ' The string comparison is true for any non-empty text, so the closing parenthesis is
        ' added only when at least one term was written.
        If F_IdTipo > "" Then F_IdTipo = F_IdTipo & ") AND NOT Chiuso = 1"
    End Function
    ''' <summary>
    ''' Reads Idmastro from the conti row for the given account, or 0 if the account is absent.
    ''' C_Conto is a typed Integer, so there is no IsNt check.
    ''' </summary>
    Public Function F_IdMastro(ByRef C_Conto As Integer) As Integer
        Dim Rs As ADODB.Recordset
        F_IdMastro = 0
        Rs = New ADODB.Recordset
        With Rs
            .Open("SELECT * from conti where idconto  = " & C_Conto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then F_IdMastro = .Fields("Idmastro").Value
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Runs the same query and reads the same Idmastro field as F_IdMastro.
    ''' </summary>
    Public Function F_IdMacro(ByRef C_Conto As Integer) As Integer
        Dim Rs As ADODB.Recordset
        F_IdMacro = 0
        Rs = New ADODB.Recordset
        With Rs
            .Open("SELECT * from conti where idconto  = " & C_Conto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then F_IdMacro = .Fields("Idmastro").Value
            .Close()
        End With
    End Function

    ''' <summary>
    ''' Reads the flag kept in datiGenerali row 9 from its Contatore column, where a nonzero value
    ''' converts to True.
    ''' </summary>
    Public Function F_UsaPrevisionali() As Boolean
        Dim Rs As ADODB.Recordset
        Rs = New ADODB.Recordset
        F_UsaPrevisionali = False
        With Rs
            .Open("select * from datiGenerali where id = 9", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF Then
                ' When the settings row is missing, it is created with only descrizione and
                ' Contatore set. The new record stays current, so the read below returns False
                ' from Contatore 0.
                .AddNew()
                .Fields("descrizione").Value = "Usa Previsionali"
                .Fields("Contatore").Value = 0
                .Update()
            Else
            End If
            F_UsaPrevisionali = .Fields("Contatore").Value
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Returns True without reading any data.
    ''' </summary>
    Public Function F_Scadenziari() As Boolean
        Dim Rs As ADODB.Recordset = New ADODB.Recordset
        F_Scadenziari = True
    End Function
    ''' <summary>
    ''' Same pattern as F_UsaPrevisionali, but for datiGenerali row 15, which is also created with
    ''' Contatore 0 when absent.
    ''' </summary>
    Public Function F_UsaCaEconomico() As Boolean
        Dim Rs As ADODB.Recordset
        Rs = New ADODB.Recordset
        F_UsaCaEconomico = False
        With Rs
            .Open("select * from datiGenerali where id = 15", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF Then
                .AddNew()
                .Fields("descrizione").Value = "Usa C/Transitorio Economico"
                .Fields("Contatore").Value = 0
                .Update()
            Else
            End If
            F_UsaCaEconomico = .Fields("Contatore").Value
            .Close()
        End With
    End Function
    Public Function F_IdTipoConto(ByRef id As Object, ByRef category As Object) As Integer
        Dim Rs As ADODB.Recordset
        Rs = New ADODB.Recordset
        F_IdTipoConto = 0

        ' The category is matched with LIKE, so any % or _ in it acts as a wildcard and can match
        ' several rows, of which the first is used. Quotes are doubled as in the badge lookup.
        sqll = "select * from tipi_di_conto where idfinanziatore = " & Val(id) & " and BudgetItem like '" & Replace(Convert.ToString(category), "'", "''") & "'"
        With Rs
            .Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                F_IdTipoConto = .Fields("IDTipoConto").Value
            End If
            .Close()
        End With
    End Function
    Public Function F_IdTitolo(ByRef id As Object, ByRef category As Object) As Integer
        Dim Rs As ADODB.Recordset
        Rs = New ADODB.Recordset
        F_IdTitolo = 0

        ' Same construction as F_IdTipoConto, against ContiTitoli filtered by project, returning
        ' IDTitolo.
        sqll = "select * from ContiTitoli where idprogetto = " & Val(id) & " and BudgetItem like '" & Replace(Convert.ToString(category), "'", "''") & "'"
        With Rs
            .Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                F_IdTitolo = .Fields("IDTitolo").Value
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Reads the IdMacro column of the gruppicoge row for the given group, or 0 when the group is
    ''' absent.
    ''' </summary>
    Public Function F_Mastro(ByRef IdGruppo As Integer) As Integer
        Dim Rs As ADODB.Recordset
        Rs = New ADODB.Recordset
        F_Mastro = 0

        sqll = "select * from gruppicoge where idgruppo = " & IdGruppo
        With Rs
            .Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                F_Mastro = .Fields("IdMacro").Value
            End If
            .Close()
        End With
    End Function
    Public Function F_IdGruppi(ByRef IdGruppo As Integer) As String
        Dim Rs As ADODB.Recordset
        Rs = New ADODB.Recordset
        ' "A" is the fallback both when the group row is missing and when its IdGruppi field is
        ' flagged by IsNt.
        F_IdGruppi = "A"

        sqll = "select * from gruppicoge where idgruppo = " & IdGruppo
        With Rs
            .Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsNt(.Fields("IdGruppi").Value) Then
                    F_IdGruppi = .Fields("IdGruppi").Value
                End If
            End If
            .Close()
        End With
    End Function
    Public Function F_GruppoInpsLavAutonomi() As Integer
        Dim Rs As ADODB.Recordset
        Rs = New ADODB.Recordset
        F_GruppoInpsLavAutonomi = 0

        ' Reads idconto1 of row 32 in bustetabellacontiutili, which is a different table from the
        ' TabellaContiUtili used by the functions below.
        sqll = "select * from bustetabellacontiutili where id =32"
        With Rs
            .Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                F_GruppoInpsLavAutonomi = .Fields("idconto1").Value
            End If
            .Close()
        End With
    End Function

    ''' <summary>
    ''' Maps a VAT type code to a row of ivaTabellaContiUtili. A and AR use id 1; V, VR and VD use
    ''' id 2; C and CR use id 4.
    ''' </summary>
    Public Function F_ContoIva(ByRef tipoiva As Object) As Double
        Dim Rs As ADODB.Recordset
        F_ContoIva = 0
        If IsNt(tipoiva) Then Exit Function
        ' Any other code adds no where clause, so the value comes from whichever row of the whole
        ' table the query returns first.
        Ssql = "SELECT * FROM ivaTabellaContiUtili"
        If tipoiva = "A" Or tipoiva = "AR" Then
            Ssql = Ssql & " where id = 1"
        End If
        If tipoiva = "V" Or tipoiva = "VR" Or tipoiva = "VD" Then
            Ssql = Ssql & " where id = 2"
        End If
        If tipoiva = "C" Or tipoiva = "CR" Then
            Ssql = Ssql & " where id = 4"
        End If
        Rs = New ADODB.Recordset
        With Rs
            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsNt(.Fields("idconto").Value) Then
                    ' The result type is Double even though the value is an account key.
                    F_ContoIva = .Fields("idconto").Value
                End If
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' True only when the contact exists and its Idtipoanagrafica equals 7. A missing contact, a
    ''' flagged type, or any other type gives False.
    ''' </summary>
    Public Function F_LocalStaff(ByRef idContatto As Object) As Boolean
        Dim Rs As ADODB.Recordset
        Dim MsgTesto As String
        Dim rst_Appo As ADODB.Recordset
        F_LocalStaff = False
        If IsNt(idContatto) Then Exit Function
        sqll = "SELECT * From  contatti where idcontatto = " & Val(idContatto)
        rst_Appo = New ADODB.Recordset
        With rst_Appo
            .Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                .MoveFirst()

                If Not IsNt(.Fields("Idtipoanagrafica").Value) Then
                    If .Fields("Idtipoanagrafica").Value = 7 Then F_LocalStaff = True
                End If
            End If
            .Close()
        End With
    End Function
    Public Function F_StatoSede(ByRef C_Sede As Object) As Integer
        Dim rst_Appo As ADODB.Recordset
        rst_Appo = New ADODB.Recordset
        F_StatoSede = 0
        With rst_Appo
            ' Unlike most lookups here, there is no IsNt check; the argument goes straight through
            ' Val into the query, and 0 is returned when no sede matches.
            .Open("SELECT  *  From elencosedi where idsede =  " & Val(C_Sede), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                .MoveFirst()

                If Not IsNt(.Fields("IdStato").Value) Then
                    F_StatoSede = .Fields("IdStato").Value
                End If
            End If
            .Close()
        End With
    End Function

    ''' <summary>
    ''' Each of the following functions reads one fixed TabellaContiUtili row: 31 here, then 32, 33,
    ''' 35, 34 and 21. Each returns that row's idconto as a Double, or 0 when the row or the field
    ''' is missing.
    ''' </summary>
    Public Function F_ContoProventiDonazioni() As Double
        Dim Rs As ADODB.Recordset
        F_ContoProventiDonazioni = 0
        Rs = New ADODB.Recordset
        With Rs
            .Open("SELECT  * From TabellaContiUtili where id = 31 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                .MoveFirst()

                If Not IsNt(.Fields("idconto").Value) Then
                    F_ContoProventiDonazioni = .Fields("idconto").Value
                End If
            End If
            .Close()
        End With
    End Function
    Public Function F_ContoQuoteOngDonazioni() As Double
        Dim Rs As ADODB.Recordset
        F_ContoQuoteOngDonazioni = 0
        Rs = New ADODB.Recordset
        With Rs
            .Open("SELECT  * From TabellaContiUtili where id = 32 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                .MoveFirst()

                If Not IsNt(.Fields("idconto").Value) Then
                    F_ContoQuoteOngDonazioni = .Fields("idconto").Value
                End If
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Reads the same row 33 as F_ContoIrapE but takes the idconto1 column instead of idconto.
    ''' </summary>
    Public Function F_GruppoIrapE() As Double
        Dim Rs As ADODB.Recordset
        F_GruppoIrapE = 0
        Rs = New ADODB.Recordset
        With Rs
            .Open("SELECT  * From TabellaContiUtili where id = 33 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                .MoveFirst()

                If Not IsNt(.Fields("idconto1").Value) Then
                    F_GruppoIrapE = .Fields("idconto1").Value
                End If
            End If
            .Close()
        End With
    End Function
    Public Function F_ContoIrapE() As Double
        Dim Rs As ADODB.Recordset
        F_ContoIrapE = 0
        Rs = New ADODB.Recordset
        With Rs
            .Open("SELECT  * From TabellaContiUtili where id = 33 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                .MoveFirst()

                If Not IsNt(.Fields("idconto").Value) Then
                    F_ContoIrapE = .Fields("idconto").Value
                End If
            End If
            .Close()
        End With
    End Function
    Public Function F_ContoIrpefLoco() As Double
        Dim Rs As ADODB.Recordset
        F_ContoIrpefLoco = 0
        Rs = New ADODB.Recordset
        With Rs
            .Open("SELECT  * From TabellaContiUtili where id = 35 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                .MoveFirst()

                If Not IsNt(.Fields("idconto").Value) Then
                    F_ContoIrpefLoco = .Fields("idconto").Value
                End If
            End If
            .Close()
        End With
    End Function
    Public Function F_ContoIrapP() As Double
        Dim Rs As ADODB.Recordset
        F_ContoIrapP = 0
        Rs = New ADODB.Recordset
        With Rs
            .Open("SELECT  * From TabellaContiUtili where id = 34 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                .MoveFirst()

                If Not IsNt(.Fields("idconto").Value) Then
                    F_ContoIrapP = .Fields("idconto").Value
                End If
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Row 21 follows the same pattern as the other TabellaContiUtili lookups, but the function
    ''' name starts with Id_ instead of F_.
    ''' </summary>
    Public Function Id_ContoInteressiMutui() As Double
        Dim Rs As ADODB.Recordset
        Id_ContoInteressiMutui = 0
        Rs = New ADODB.Recordset
        With Rs
            .Open("SELECT  * From TabellaContiUtili where id = 21 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                .MoveFirst()

                If Not IsNt(.Fields("idconto").Value) Then
                    Id_ContoInteressiMutui = .Fields("idconto").Value
                End If
            End If
            .Close()
        End With
    End Function

End Module
