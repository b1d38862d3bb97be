' Looks up single values in the database for the donation, donor, contact and period tables, and
' computes totals of sent donations over a date window. Every function builds a SQL string on the
' shared connection cn, opens an ADODB recordset, reads the first row's field if there is one, and
' closes it. Numeric keys pass through NumeroSql, so the text goes into the query the same way
' under any regional setting. On null input or no matching row, functions return a fixed default:
' 0, 1, an empty string or the default Date. F_Invii and F_InviiTotale each reuse one recordset
' for two queries in sequence, and add a prorated share onto the first query's total.
Partial Module Funzioni_leggi_conto_fornitori


    ''' <summary>
    ''' Converts to Decimal and formats with the invariant culture, so the decimal separator is
    ''' always a dot: 12.5 becomes "12.5" even where the locale writes "12,5", which would break the
    ''' SQL. Input that CDec cannot convert raises an exception to the caller.
    ''' </summary>
    Private Function NumeroSql(ByVal valore As Object) As String
        Return CDec(valore).ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Maps a donazioniricevute autonumber to its idDonazione. Returns 0 when id is null or no row
    ''' matches; only the first row is read.
    ''' </summary>
    Public Function F_IdDonazione(ByRef id) As Double
        F_IdDonazione = 0
        If IsNt(id) Then Exit Function
        Dim rs1 As New ADODB.Recordset
        sqll = "select * from donazioniricevute where idautonumber = " & NumeroSql(id)
        With rs1
            .Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                F_IdDonazione = .Fields("idDonazione").Value
            End If
            .Close()
        End With
    End Function

    ''' <summary>
    ''' Reads IdBeneficiario from donazioniaperte by autonumber. F_IdBeneficiarioDR below reads the
    ''' same column from donazioniricevute instead, so callers must pick the function matching the
    ''' table their id belongs to.
    ''' </summary>
    Public Function F_IdBeneficiario(ByRef id) As Double
        F_IdBeneficiario = 0
        If IsNt(id) Then Exit Function
        Dim rs1 As New ADODB.Recordset
        sqll = "select * from donazioniaperte where idautonumber = " & NumeroSql(id)
        With rs1
            .Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                F_IdBeneficiario = .Fields("IdBeneficiario").Value
            End If
            .Close()
        End With
    End Function
    Public Function F_IdBeneficiarioDR(ByRef id) As Double
        F_IdBeneficiarioDR = 0
        If IsNt(id) Then Exit Function
        Dim rs1 As New ADODB.Recordset
        sqll = "select * from donazioniricevute where idautonumber = " & NumeroSql(id)
        With rs1
            .Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                F_IdBeneficiarioDR = .Fields("IdBeneficiario").Value
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Finds the received-donation autonumber for a donor and beneficiary pair. Both ids must be
    ''' non-null, or the result is 0. If several rows share the pair, the first one returned by the
    ''' database wins, since there is no ORDER BY.
    ''' </summary>
    Public Function F_IdDonazioneRicevuta(ByRef idDonatore, ByRef IdBeneficiario) As Double
        F_IdDonazioneRicevuta = 0
        If IsNt(idDonatore) Then Exit Function
        If IsNt(IdBeneficiario) Then Exit Function
        Dim rs1 As New ADODB.Recordset
        sqll = "select * from donazioniricevute where idcontatto = " & NumeroSql(idDonatore) & " and idbeneficiario = " & NumeroSql(IdBeneficiario)
        With rs1
            .Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                F_IdDonazioneRicevuta = .Fields("IdAutonumber").Value
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Totals donazione for one donation row over the window Iddate to IdFine, in two passes. The
    ''' first pass sums rows lying fully inside the window. The second pass adds a prorated share of
    ''' rows that started before the window but end inside it. Any null argument returns 0.
    ''' </summary>
    Public Function F_Invii(ByRef idRigaDonazione, ByRef Iddate, ByRef IdFine) As Decimal
        Dim Mesi As Integer
        Dim MesiCalcolo As Integer
        F_Invii = 0
        If IsNt(idRigaDonazione) Then Exit Function
        If IsNt(Iddate) Then Exit Function
        If IsNt(IdFine) Then Exit Function

        Dim rs1 As New ADODB.Recordset
        ' First pass: both DataInizio and datafine must fall between Iddate and IdFine inclusive,
        ' so each amount is counted whole.
        sqll = "select sum(donazione) as donazione from donazioniinviate"

        sqll = sqll & " where "
        sqll = sqll & " idDonazione = " & NumeroSql(idRigaDonazione)

        sqll = sqll & "  and"
        sqll = sqll & " DataInizio between "
        sqll = sqll & StringaData(Iddate)
        sqll = sqll & " and"
        sqll = sqll & StringaData(IdFine)
        sqll = sqll & " and"
        sqll = sqll & " datafine between"
        sqll = sqll & StringaData(Iddate)
        sqll = sqll & " and"
        sqll = sqll & StringaData(IdFine)


        With rs1
            .Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                ' SUM yields one row with a null value when nothing matches, so the null check
                ' keeps the result at 0 in that case.
                If Not IsNt(.Fields("Donazione").Value) Then F_Invii = .Fields("Donazione").Value
            End If
            .Close()
        End With

        ' Second pass: rows that started before Iddate and end within the window. They are grouped
        ' by their start/end pair, so each distinct period is prorated once on its summed amount.
        sqll = "select sum(donazione) as donazione, DataInizio, datafine  from donazioniinviate"
        sqll = sqll & " where "
        sqll = sqll & " idDonazione = " & NumeroSql(idRigaDonazione)

        sqll = sqll & "  and"
        sqll = sqll & " DataInizio < "
        sqll = sqll & StringaData(Iddate)
        sqll = sqll & " and"

        sqll = sqll & " datafine between"
        sqll = sqll & StringaData(Iddate)
        sqll = sqll & " and"
        sqll = sqll & StringaData(IdFine)
        sqll = sqll & " group by DataInizio, datafine "
        With rs1
            .Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            While Not .EOF
                ' 6 is the fallback period length used when either date of the group is null.
                Mesi = 6
                If Not IsNt(.Fields("DataInizio").Value) And Not IsNt(.Fields("DataFine").Value) Then
                    Mesi = DateDiff(DateInterval.Month, .Fields("DataInizio").Value, .Fields("DataFine").Value)
                    ' Counts whole calendar-month boundaries from the window start to the period
                    ' end, i.e. the part of the period that lies inside the window.
                    MesiCalcolo = DateDiff(DateInterval.Month, Iddate, .Fields("DataFine").Value)
                End If
                If Not IsNt(.Fields("Donazione").Value) Then
                    If Not IsNt(Mesi) Then
                        ' Share = amount / period months × months inside the window. Example:
                        ' period 1 Jan to 1 Jul gives Mesi 6; with Iddate 1 Apr, MesiCalcolo is 3;
                        ' an amount of 600 adds 600 / 6 × 3 = 300.
                        F_Invii = F_Invii + (.Fields("Donazione").Value / Mesi) * MesiCalcolo
                    End If
                End If
                .MoveNext()
            End While
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Same two-pass total as F_Invii, except the full-period pass adds dono to donazione. The
    ''' prorated pass uses donazione only and selects rows starting before Iddate whose datafine is
    ''' on or after Iddate and before the value from MinoreStringaData.
    ''' </summary>
    Public Function F_InviiTotale(ByRef idRigaDonazione, ByRef Iddate, ByRef IdFine) As Decimal
        Dim Mesi As Integer
        Dim Data1 As Date
        Dim data2 As Date
        Dim importo As Double
        Dim MesiCalcolo As Integer

        ' Importo totale delle donazioni nel periodo dato 
        F_InviiTotale = 0
        ' Any null argument returns 0 before a query runs.
        If IsNt(idRigaDonazione) Then Exit Function
        If IsNt(Iddate) Then Exit Function
        If IsNt(IdFine) Then Exit Function

        Dim rs1 As New ADODB.Recordset
        ' Here the full-period pass counts dono together with donazione for each row.
        sqll = "select sum(donazione+dono) as donazione from donazioniinviate"
        sqll = sqll & " where "
        sqll = sqll & " idDonazione = " & NumeroSql(idRigaDonazione)
        sqll = sqll & "  and"
        sqll = sqll & " DataInizio between "
        sqll = sqll & StringaData(Iddate)
        sqll = sqll & " and"
        sqll = sqll & StringaData(IdFine)
        sqll = sqll & " and"
        sqll = sqll & " datafine between"
        sqll = sqll & StringaData(Iddate)
        sqll = sqll & " and"
        sqll = sqll & StringaData(IdFine)

        With rs1
            ' From here on, any runtime error jumps to errori, which resumes at the next
            ' statement. A failing query or field read is skipped, and the function returns
            ' whatever total has built up so far.
            On Error GoTo errori
            ' Read-only lock: this function only reads, unlike the pessimistic locks used
            ' elsewhere in the module.
            .Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            If Not .EOF Then
                If Not IsNt(.Fields("Donazione").Value) Then F_InviiTotale = .Fields("Donazione").Value
            End If
            .Close()
        End With
        sqll = "select sum(donazione) as donazione, DataInizio, datafine  from donazioniinviate"
        sqll = sqll & " where "
        sqll = sqll & " idDonazione = " & NumeroSql(idRigaDonazione)
        sqll = sqll & "  and"
        sqll = sqll & " DataInizio < "
        sqll = sqll & StringaData(Iddate)
        sqll = sqll & " and"
        sqll = sqll & " datafine >= "
        sqll = sqll & StringaData(Iddate)
        sqll = sqll & " and"
        sqll = sqll & " datafine < "
        ' The upper bound comes from MinoreStringaData rather than StringaData, and is compared
        ' with a strict less-than instead of BETWEEN.
        sqll = sqll & MinoreStringaData(IdFine)
        sqll = sqll & " group by DataInizio, datafine "
        With rs1
            .Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
            While Not .EOF
                Mesi = 6
                If Not IsNt(.Fields("DataInizio").Value) And Not IsNt(.Fields("DataFine").Value) Then
                    Data1 = .Fields("DataInizio").Value
                    data2 = .Fields("DataFine").Value
                    Mesi = DateDiff(DateInterval.Month, Data1, data2)
                    MesiCalcolo = DateDiff(DateInterval.Month, Iddate, data2)
                End If
                If Not IsNt(.Fields("Donazione").Value) Then
                    ' The amount is held as Double for the division. Each share is then converted
                    ' back with CDec before it is added to the Decimal total.
                    importo = .Fields("Donazione").Value
                    If Not IsNt(Mesi) Then
                        F_InviiTotale = F_InviiTotale + CDec((importo / Mesi) * MesiCalcolo)
                    End If
                End If
                .MoveNext()
            End While
            .Close()
        End With
        ' Leaves before the error label, so a normal run does not fall into the handler.
        Exit Function
errori:
        Resume Next
    End Function
    ''' <summary>
    ''' Returns the Multipli column of a periodi row. Defaults to 1 when id is null or not found, so
    ''' callers that multiply by it keep the value unchanged.
    ''' </summary>
    Public Function F_Multipli(ByRef id) As Double
        F_Multipli = 1
        If IsNt(id) Then Exit Function
        Dim rs1 As New ADODB.Recordset
        sqll = "select * from periodi where id = " & NumeroSql(id)
        With rs1
            .Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                F_Multipli = .Fields("Multipli").Value
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Approximate months per period, derived from how many times the period fits in a year. Int
    ''' drops the fraction. Multipli 12 gives 365/12/30 ≈ 1.01, so 1. Multipli 4 gives ≈ 3.04, so 3.
    ''' Multipli 2 gives 6, and Multipli 1 gives 12. Defaults to 1 when id is null or not found.
    ''' </summary>
    Public Function F_Mesi(ByRef id) As Double
        F_Mesi = 1
        If IsNt(id) Then Exit Function
        Dim rs1 As New ADODB.Recordset
        sqll = "select * from periodi where id = " & NumeroSql(id)
        With rs1
            .Open(sqll, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                F_Mesi = Int(365 / .Fields("Multipli").Value / 30)
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' True only when row 7 of TabellaUilityConti exists and its Lunghezza is not null; otherwise
    ''' False. On Error Resume Next lets execution move past any statement that fails.
    ''' </summary>
    Public Function F_SoloLoco() As Boolean
        On Error Resume Next
        Dim rs As New ADODB.Recordset
        rs.Open("select * from TabellaUilityConti where id = 7", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs.EOF Then
            rs.MoveFirst()
            If Not IsNt(rs.Fields("Lunghezza").Value) Then
                F_SoloLoco = True
            End If
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Returns the description of a stato id. An empty string is returned for a null id, a missing
    ''' row or a null DescStato.
    ''' </summary>
    Public Function F_DescStato(ByRef C_Stato) As String
        Dim rs2 As New ADODB.Recordset

        F_DescStato = ""
        If IsNt(C_Stato) Then Exit Function

        Ssql = "select *"
        Ssql = Ssql & " from stati"
        Ssql = Ssql & " where idstato =" & NumeroSql(C_Stato)
        rs2.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs2.EOF Then
            If Not IsNt(rs2.Fields("DescStato").Value) Then
                F_DescStato = rs2.Fields("DescStato").Value
            End If
        End If
        rs2.Close()
    End Function

    ''' <summary>
    ''' Takes no arguments: it keys on the shared N_transizione and Sede_Passaggio values, so these
    ''' must be set before the call. If either is null or no partitadoppia row matches, the result
    ''' is the default Date value.
    ''' </summary>
    Public Function F_DataReport() As Date
        If IsNt(N_transizione) Or IsNt(Sede_Passaggio) Then
            Exit Function
        End If

        Dim rs As New ADODB.Recordset
        With rs
            .Open("select * from partitadoppia where numerotransazione = " &
                             NumeroSql(N_transizione) & " and idsede = " & NumeroSql(Sede_Passaggio), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                F_DataReport = .Fields("DataReport").Value
            End If
            .Close()
        End With
    End Function

    ''' <summary>
    ''' Reads NumeroLineaFinanziaria for a funder id. The Integer id goes straight into the SQL text
    ''' without NumeroSql. The local Ssql hides the shared variable of the same name.
    ''' </summary>
    Public Function F_NumeroLineaFinanziaria(ByRef C_finanziatore As Integer, Optional ByRef Codice As String = "") As String
        Dim Ssql As String
        F_NumeroLineaFinanziaria = ""
        If IsNt(C_finanziatore) Then Exit Function

        Dim rs1 As New ADODB.Recordset
        Ssql = "select * from finanziatore where idfinanziatore = " & C_finanziatore
        With rs1
            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                F_NumeroLineaFinanziaria = .Fields("NumeroLineaFinanziaria").Value
            End If
            .Close()
        End With
    End Function

    ''' <summary>
    ''' Returns the tipo of the donor's category through the DonatoreCategoria link table. A donor
    ''' in several categories yields whichever joined row comes first.
    ''' </summary>
    Public Function F_GruppoDonatore(ByRef C_Contatto) As String
        Dim rs1 As New ADODB.Recordset
        F_GruppoDonatore = ""
        If IsNt(C_Contatto) Then Exit Function
        Dim Ssql As String
        Ssql = "SELECT "
        Ssql = Ssql & " DonatoriCategoria.tipo "
        Ssql = Ssql & " FROM "
        Ssql = Ssql & " DonatoreCategoria  "
        Ssql = Ssql & " inner join DonatoriCategoria on DonatoriCategoria.idcategoria= DonatoreCategoria.idcategoria "
        Ssql = Ssql & " where iddonatore = " & NumeroSql(C_Contatto)

        With rs1
            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                F_GruppoDonatore = .Fields("tipo").Value
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Looks up a donor autonumber from name parts, also accepting the two parts swapped. Returns 0
    ''' only when both parts are null or nothing matches.
    ''' </summary>
    Public Function F_IdDonatore(ByRef nome, ByRef cognome) As Integer
        Dim Ssql As String
        F_IdDonatore = 0
        If IsNt(nome) And IsNt(cognome) Then Exit Function

        Dim rs1 As New ADODB.Recordset
        With rs1
            ' The condition has the shape (nome = A and cognome = B) Or (nome = B and cognome =
            ' A). With only one part given, say A, it becomes (nome like 'A') Or (cognome like
            ' 'A'). Values are trimmed and single quotes doubled so they stay inside the SQL
            ' literals. No % is added, so LIKE matches the whole field.
            Ssql = "SELECT * from donatori "
            Ssql = Ssql & " where ("
            If Not IsNt(nome) Then Ssql = Ssql & " nome like  '" & Replace(Trim(nome), "'", "''") & "'"
            If Not IsNt(cognome) Then
                If Not IsNt(nome) Then Ssql = Ssql & " and   "
                Ssql = Ssql & " cognome like  '" & Replace(Trim(cognome), "'", "''") & "'"
            End If
            Ssql = Ssql & ") Or ("
            If Not IsNt(cognome) Then Ssql = Ssql & " nome like  '" & Replace(Trim(cognome), "'", "''") & "'"
            If Not IsNt(nome) Then
                If Not IsNt(cognome) Then Ssql = Ssql & " and   "
                Ssql = Ssql & " cognome like  '" & Replace(Trim(nome), "'", "''") & "'"
            End If
            Ssql = Ssql & ")"
            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                F_IdDonatore = .Fields("IdAutonumber").Value
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Substring search on the contact's company name, returning the linked donatori autonumber.
    ''' Controlla_Likestringa prepares the text before it is wrapped in % wildcards. The first
    ''' matching row wins.
    ''' </summary>
    Public Function F_IdDonatoreDaNome(ByRef Testo) As Integer
        Dim Ssql As String
        F_IdDonatoreDaNome = 0
        If IsNt(Testo) Then Exit Function

        Dim rs1 As New ADODB.Recordset
        With rs1
            Ssql = "SELECT donatori.idautonumber from contatti inner join donatori on donatori.idcontatto = contatti.idcontatto"
            Ssql = Ssql & " where "
            Ssql = Ssql & " nomesocietà like  '%" & Controlla_Likestringa(Testo) & "%'"
            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If Not .EOF Then
                F_IdDonatoreDaNome = .Fields("IdAutonumber").Value
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Same substring search as F_IdDonatoreDaNome, but it returns the contatti id directly, with
    ''' no requirement that the contact is a donor.
    ''' </summary>
    Public Function F_IdContattoDaNome(ByRef Testo) As Integer
        Dim Ssql As String
        F_IdContattoDaNome = 0
        If IsNt(Testo) Then Exit Function

        Dim rs1 As New ADODB.Recordset
        With rs1
            Ssql = "SELECT * from contatti "
            Ssql = Ssql & " where "
            Ssql = Ssql & " nomesocietà like  '%" & Controlla_Likestringa(Testo) & "%'"
            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                F_IdContattoDaNome = .Fields("idContatto").Value
            End If
            .Close()
        End With
    End Function

    ''' <summary>
    ''' Contact id to donor autonumber. F_Donatore below does the reverse, so the two functions
    ''' convert between the contatti and donatori keys.
    ''' </summary>
    Public Function F_DonatoreContatto(ByRef C_Contatto) As Integer
        Dim Ssql As String
        F_DonatoreContatto = 0
        If IsNt(C_Contatto) Then Exit Function

        Dim rs1 As New ADODB.Recordset
        With rs1
            Ssql = "SELECT * from donatori where idcontatto  = " & NumeroSql(C_Contatto)

            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                F_DonatoreContatto = .Fields("IdAutonumber").Value
            End If
            .Close()
        End With
    End Function

    ''' <summary>
    ''' Takes a donor autonumber, despite the parameter name, and returns that donor's idContatto,
    ''' or 0.
    ''' </summary>
    Public Function F_Donatore(ByRef C_Contatto) As Integer
        Dim Ssql As String
        F_Donatore = 0
        If IsNt(C_Contatto) Then Exit Function

        Dim rs1 As New ADODB.Recordset
        With rs1
            Ssql = "SELECT * from donatori where idautonumber  = " & NumeroSql(C_Contatto)

            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                F_Donatore = .Fields("idContatto").Value
            End If
            .Close()
        End With
    End Function
    ''' <summary>
    ''' Resolves a contact's account id through its anagrafica type: contatti.IdTipoAnagrafica joins
    ''' to tipoanagrafica.idconto. Errors resume at the next statement, so a failed query leaves the
    ''' result at 0.
    ''' </summary>
    Public Function F_IdContoContatti(ByRef C_Contatto) As Integer
        Dim Ssql As String
        F_IdContoContatti = 0
        If IsNt(C_Contatto) Then Exit Function

        Dim rs1 As New ADODB.Recordset
        On Error GoTo Errori
        With rs1
            Ssql = "SELECT tipoanagrafica.idconto from contatti INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica  where contatti.idcontatto  = " & NumeroSql(C_Contatto)

            .Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                F_IdContoContatti = .Fields("idconto").Value
            End If
            .Close()
        End With
        Exit Function
Errori:
        Resume Next
    End Function
End Module
