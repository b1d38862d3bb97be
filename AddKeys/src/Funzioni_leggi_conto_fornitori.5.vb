' Reads date bounds and account classifications from the accounting database through the shared
' ADODB connection cn. The date functions query partitadoppia for the earliest or latest
' datatransazione and DataReport. They narrow the query by the module-level Id_Progetto, Id_conto
' or Id_gruppoMastro when IsNt does not flag them, keep the more extreme of the two columns, and
' fall back to a default date when nothing is found. The classification functions read one row of
' conti or gruppicoge and turn its Idmastro or IdMacro code, sometimes with an IdGruppi prefix,
' into a Boolean. Each function opens and closes its own Recordset, so the only shared state is
' the connection and the module-level ids, which callers set before calling.
Imports ADODB

Partial Module Funzioni_leggi_conto_fornitori
    ''' <summary>
    ''' Returns the earliest date of the current project, taking whichever of the minimum
    ''' transaction date and minimum report date is earlier. With no project it exits at once and
    ''' returns the Date default, not the current-year fallback used at the end.
    ''' </summary>
    Public Function DataMinProgetto() As Date
        Dim rsR As New ADODB.Recordset
        Dim sc As String
        If IsNt(Id_Progetto) = True Then
            Exit Function
        End If
        ' Id_Progetto is concatenated unquoted into the SQL, so its text must read as a number in
        ' the WHERE clause.
        sc = "Select min(datatransazione) as DataRegistrazione, min(DataReport) as DataReport from partitadoppia where idprogettorendiconto=" & Id_Progetto
        rsR.Open(sc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rsR.EOF = False Then
            If IsNt(rsR.Fields("DataRegistrazione").Value) = False Then
                DataMinProgetto = rsR.Fields("DataRegistrazione").Value
            End If
            If IsNt(rsR.Fields("DataReport").Value) = False Then
                ' The report date wins when there is no transaction date or when it is strictly
                ' earlier. For example, a report minimum three days before the transaction minimum
                ' is returned, while equal dates keep the transaction date.
                If IsNt(rsR.Fields("DataRegistrazione").Value) = True OrElse CDate(rsR.Fields("DataReport").Value) < CDate(rsR.Fields("DataRegistrazione").Value) Then
                    DataMinProgetto = rsR.Fields("DataReport").Value
                End If
            End If
        End If
        rsR.Close()


        ' The same lookup runs a second time, and its assignments replace those of the first pass.
        If IsNt(Id_Progetto) = True Then
            Exit Function
        End If
        sc = "Select min(datatransazione) as DataRegistrazione, min(DataReport) as DataReport from partitadoppia where idprogettorendiconto = " & Id_Progetto
        rsR.Open(sc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rsR.EOF = False Then
            If IsNt(rsR.Fields("DataRegistrazione").Value) = False Then
                DataMinProgetto = rsR.Fields("DataRegistrazione").Value
            End If
            If IsNt(rsR.Fields("DataReport").Value) = False Then
                If IsNt(rsR.Fields("DataRegistrazione").Value) = True OrElse CDate(rsR.Fields("DataReport").Value) < CDate(rsR.Fields("DataRegistrazione").Value) Then
                    DataMinProgetto = rsR.Fields("DataReport").Value
                End If
            End If
        End If
        rsR.Close()

        ' When IsNt flags the result as unset, because neither column had a value, the first of
        ' January of the current year is returned.
        If IsNt(DataMinProgetto) = True Then
            DataMinProgetto = DateSerial(Year(Today), 1, 1)
        End If
    End Function
    ''' <summary>
    ''' Applies the same earliest-date rule as DataMinProgetto but uses two separate queries, and
    ''' returns F_DataEsercizio when no project is selected.
    ''' </summary>
    Public Function DataMinimaProgetto() As Date

        If IsNt(Id_Progetto) = True Then
            DataMinimaProgetto = F_DataEsercizio()
            Exit Function
        End If

        Dim rs As New ADODB.Recordset
        Dim sc As String
        On Error GoTo 4

4:
        ' The first query sets the result only from a non-null transaction minimum; otherwise the
        ' result keeps the Date default.
        sc = "Select min(datatransazione) as DataRegistrazione from partitadoppia where idprogettorendiconto = " & Id_Progetto
        rs.Open(sc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
            If IsNt(rs.Fields("DataRegistrazione").Value) = False Then
                DataMinimaProgetto = rs.Fields("DataRegistrazione").Value
            End If
        End If
        rs.Close()

        sc = "Select min(DataReport) as DataReport from partitadoppia where idprogettorendiconto = " & Id_Progetto
        rs.Open(sc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
            If IsNt(rs.Fields("DataReport").Value) = False Then
                ' Date.MinValue here means the first query left the result unset, so any report
                ' date is taken. Otherwise only an earlier report date replaces it.
                If DataMinimaProgetto = Date.MinValue OrElse CDate(rs.Fields("DataReport").Value) < DataMinimaProgetto Then
                    DataMinimaProgetto = rs.Fields("DataReport").Value

                End If
            End If
        End If
        rs.Close()

        ' The fallback to the current year's first of January applies only if IsNt flags the
        ' combined result.
        If IsNt(DataMinimaProgetto) = True Then
            DataMinimaProgetto = DateSerial(Year(Today), 1, 1)
        End If

    End Function
    ''' <summary>
    ''' Returns the latest date of the current project, which is the larger of the newest
    ''' transaction date and the newest report date. F_DataEsercizio is both the no-project result
    ''' and the fallback.
    ''' </summary>
    Public Function DataMaxProgetto() As Date

        If IsNt(Id_Progetto) = True Then
            DataMaxProgetto = F_DataEsercizio()
            Exit Function
        End If

        Dim rs As New ADODB.Recordset
        Dim sc As String
        On Error GoTo 4
4:
        ' Sorting descending and reading only the first row gives the maximum without an
        ' aggregate; only that row is inspected.
        sc = "Select datatransazione as DataRegistrazione from partitadoppia where idprogettorendiconto = " & Id_Progetto & " order by datatransazione desc"
        rs.Open(sc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
            If IsNt(rs.Fields("DataRegistrazione").Value) = False Then
                DataMaxProgetto = rs.Fields("DataRegistrazione").Value
            End If
        End If
        rs.Close()

        sc = "Select DataReport from partitadoppia where idprogettorendiconto = " & Id_Progetto & " order by DataReport desc"
        rs.Open(sc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
            If IsNt(rs.Fields("DataReport").Value) = False Then
                ' If no transaction date was found, the result still holds the Date default, which
                ' any real report date exceeds, so the report date is taken.
                If CDate(rs.Fields("DataReport").Value) > DataMaxProgetto Then
                    DataMaxProgetto = rs.Fields("DataReport").Value

                End If
            End If
        End If
        rs.Close()

        If IsNt(DataMaxProgetto) = True Then
            DataMaxProgetto = F_DataEsercizio()
        End If

    End Function
    ''' <summary>
    ''' Returns the earliest date across all of partitadoppia, with no project, account or group
    ''' filter. Its fallback is a fixed DateSerial date rather than the current year.
    ''' </summary>
    Public Function DataMinima() As Date

        Dim rs As New ADODB.Recordset
        Dim sc As String
        sc = "Select min(datatransazione) as DataRegistrazione, min(DataReport) as DataReport from partitadoppia "
        rs.Open(sc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
            If IsNt(rs.Fields("DataRegistrazione").Value) = False Then
                DataMinima = rs.Fields("DataRegistrazione").Value
            End If
            If IsNt(rs.Fields("DataReport").Value) = False Then
                ' The report value replaces the transaction value only when it is strictly
                ' earlier.
                If rs.Fields("DataReport").Value < rs.Fields("DataRegistrazione").Value Then
                    DataMinima = rs.Fields("DataReport").Value
                End If
            End If
        End If
        rs.Close()

        If IsNt(DataMinima) = True Then
            DataMinima = DateSerial(2000, 1, 1)
        End If

    End Function
    ''' <summary>
    ''' Returns the earliest date for the account in Id_conto, narrowed to the current project when
    ''' one is set. With no account selected it returns the Date default without querying.
    ''' </summary>
    Public Function DataMinimaConto() As Date

        If IsNt(Id_conto) = True Then
            Exit Function
        End If

        Dim rs As New ADODB.Recordset
        Dim sc As String
        sc = "Select min(datatransazione) as DataRegistrazione, min(DataReport) as DataReport from partitadoppia where idconto = " & Id_conto
        ' The project filter is optional here, whereas the project functions above exit or fall
        ' back without a project.
        If IsNt(Id_Progetto) = False Then
            sc = sc & " and idprogettorendiconto = " & Id_Progetto
        End If

        rs.Open(sc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
            If IsNt(rs.Fields("DataRegistrazione").Value) = False Then
                DataMinimaConto = rs.Fields("DataRegistrazione").Value
            End If
            If IsNt(rs.Fields("DataReport").Value) = False Then
                If rs.Fields("DataReport").Value < rs.Fields("DataRegistrazione").Value Then
                    DataMinimaConto = rs.Fields("DataReport").Value
                End If
            End If
        End If
        rs.Close()

        If IsNt(DataMinimaConto) = True Then
            DataMinimaConto = DateSerial(Year(Today), 1, 1)
        End If

    End Function
    ''' <summary>
    ''' Returns F_DataBilancio directly whenever IsNt does not flag it, so partitadoppia is scanned
    ''' only when that value is missing.
    ''' </summary>
    Public Function DataMinimaGruppo() As Date

        Dim rs As New ADODB.Recordset
        Dim sc As String

        If IsNt(F_DataBilancio()) = False Then
            DataMinimaGruppo = F_DataBilancio()
        Else

            ' This first pass over the whole table sets a baseline minimum, which the group pass
            ' below may overwrite.
            sc = "Select min(datatransazione) as DataRegistrazione, min(DataReport) as DataReport from partitadoppia "
            rs.Open(sc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rs.EOF = False Then
                If IsNt(rs.Fields("DataRegistrazione").Value) = False Then
                    DataMinimaGruppo = rs.Fields("DataRegistrazione").Value
                End If
                If IsNt(rs.Fields("DataReport").Value) = False Then
                    If IsNt(rs.Fields("DataRegistrazione").Value) = True OrElse CDate(rs.Fields("DataReport").Value) < CDate(rs.Fields("DataRegistrazione").Value) Then
                        DataMinimaGruppo = rs.Fields("DataReport").Value
                    End If
                End If
            End If
            rs.Close()

            ' With no group selected, the whole-table minimum is returned as it stands, without
            ' the current-year fallback applied at the end.
            If IsNt(Id_gruppoMastro) = True Then
                Exit Function
            End If

            ' In this group-filtered pass, each value overwrites the baseline only when IsNt does
            ' not flag it. A group with no entries therefore keeps the whole-table minimum instead
            ' of reaching the fallback.
            sc = "Select min(datatransazione) as DataRegistrazione, min(DataReport) as DataReport from partitadoppia where idgruppo = " & Id_gruppoMastro
            If IsNt(Id_Progetto) = False Then
                sc = sc & " and idprogettorendiconto = " & Id_Progetto
            End If

            rs.Open(sc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rs.EOF = False Then
                If IsNt(rs.Fields("DataRegistrazione").Value) = False Then
                    DataMinimaGruppo = rs.Fields("DataRegistrazione").Value
                End If
                If IsNt(rs.Fields("DataReport").Value) = False Then
                    If IsNt(rs.Fields("DataRegistrazione").Value) = True OrElse CDate(rs.Fields("DataReport").Value) < CDate(rs.Fields("DataRegistrazione").Value) Then
                        DataMinimaGruppo = rs.Fields("DataReport").Value
                    End If
                End If
            End If
            rs.Close()
            If IsNt(DataMinimaGruppo) = True Then
                DataMinimaGruppo = DateSerial(Year(Today), 1, 1)
            End If
        End If
    End Function
    ''' <summary>
    ''' Builds one line of bank details from the first row of datiazienda, in the form holder c/o
    ''' bank ABI n CAB n c/c account-Cin.
    ''' </summary>
    Public Function LeggiBanca() As String
        On Error Resume Next
        Dim rs As New ADODB.Recordset
        ' The table name is passed as the source, so every column of the table is read and only
        ' the first row is used.
        rs.Open("datiazienda", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF = True Then
            LeggiBanca = ""
        Else
            ' The & operator joins the field values as text, with literal separators between them.
            LeggiBanca = rs.Fields("Intestatario").Value & " c/o " & rs.Fields("Banca").Value & " ABI " & rs.Fields("Abi").Value & " CAB " & rs.Fields("Cab").Value & " c/c " & rs.Fields("ccorrente").Value & "-" & rs.Fields("Cin").Value
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Returns True when the account's Idmastro is 3 and its IdGruppi starts with C.IV. In VB Like
    ''' the dot is literal, so C.IV.2 matches while C.II.1 and CXIV do not.
    ''' </summary>
    Public Function F_Finanziario(ByRef C_Conto) As Boolean

        F_Finanziario = False
        On Error Resume Next

        ' An account id that IsNt flags returns the preset False without touching the database.
        If IsNt(C_Conto) = True Then
            Exit Function
        End If
        Dim rs As New ADODB.Recordset


        rs.Open("select * from conti where idconto = " & C_Conto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
            If IsNt(rs.Fields("IdGruppi").Value) = False Then
                ' And evaluates both sides. IdGruppi has already passed the IsNt check above, but
                ' Idmastro has not.
                If rs.Fields("Idmastro").Value = 3 And rs.Fields("IdGruppi").Value Like "C.IV*" Then
                    F_Finanziario = True
                End If
            End If
        End If
        rs.Close()

5:
    End Function
    ''' <summary>
    ''' Reports whether the DonazioniAperte count query returns a row whose NumeroR IsNt does not
    ''' flag. The numeric value of the count is never compared with zero.
    ''' </summary>
    Public Function F_EsisteSAD() As Boolean
        F_EsisteSAD = False
        Dim rs As New ADODB.Recordset
        On Error Resume Next

        rs.Open("SELECT COUNT(idAutonumber) AS NumeroR FROM  DonazioniAperte", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
            If IsNt(rs.Fields("NumeroR").Value) = False Then
                F_EsisteSAD = True
            End If
        End If
        rs.Close()
    End Function

    ''' <summary>
    ''' Returns True for Idmastro 1 or 4, which is exactly the union of F_Provento (1) and
    ''' F_EconomicoCosto (4).
    ''' </summary>
    Public Function F_Economico(ByRef C_Conto) As Boolean

        F_Economico = False
        On Error Resume Next

        If IsNt(C_Conto) = True Then
            Exit Function
        End If
        Dim rs As New ADODB.Recordset


        rs.Open("select idmastro from conti where idconto = " & C_Conto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
            If IsNt(rs.Fields("Idmastro").Value) = False Then
                If rs.Fields("Idmastro").Value = 1 Or rs.Fields("Idmastro").Value = 4 Then
                    F_Economico = True
                End If
            End If
        End If
        rs.Close()

5:
    End Function
    ''' <summary>
    ''' A narrower form of F_Economico that returns True only for Idmastro 4.
    ''' </summary>
    Public Function F_EconomicoCosto(ByRef C_Conto) As Boolean

        F_EconomicoCosto = False
        On Error Resume Next

        If IsNt(C_Conto) = True Then
            Exit Function
        End If
        Dim rs As New ADODB.Recordset


        rs.Open("select idmastro from conti where idconto = " & C_Conto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
            If IsNt(rs.Fields("Idmastro").Value) = False Then
                If rs.Fields("Idmastro").Value = 4 Then
                    F_EconomicoCosto = True
                End If
            End If
        End If
        rs.Close()

    End Function
    ''' <summary>
    ''' Returns True for Idmastro 3 with an IdGruppi starting "C." or Idmastro 2 with one starting
    ''' "D.". Accounts accepted by F_Finanziario (3 with C.IV) fall inside the first case.
    ''' </summary>
    Public Function F_DebitoFin(ByRef C_Conto) As Boolean

        F_DebitoFin = False
        On Error Resume Next

        If IsNt(C_Conto) = True Then
            Exit Function
        End If
        Dim rs As New ADODB.Recordset


        rs.Open("select * from conti where idconto = " & C_Conto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
            If IsNt(rs.Fields("Idmastro").Value) = False Then
                ' This pattern also matches C.IV, so every financial account counts here too.
                If rs.Fields("Idmastro").Value = 3 And rs.Fields("IdGruppi").Value Like "C.*" Then
                    F_DebitoFin = True
                End If
                ' Both tests run and either can set True, and neither resets the result to False.
                ' A code of 3 with D.1 gives False here but True in F_Risconto.
                If rs.Fields("Idmastro").Value = 2 And rs.Fields("IdGruppi").Value Like "D.*" Then
                    F_DebitoFin = True
                End If
            End If
        End If
        rs.Close()

5:
    End Function
    ''' <summary>
    ''' Has the same shape as F_DebitoFin shifted one letter on: Idmastro 3 with "D." or Idmastro 2
    ''' with "E.". An account therefore cannot pass both F_Risconto and F_DebitoFin.
    ''' </summary>
    Public Function F_Risconto(ByRef C_Conto) As Boolean

        F_Risconto = False
        On Error Resume Next

        If IsNt(C_Conto) = True Then
            Exit Function
        End If
        Dim rs As New ADODB.Recordset


        rs.Open("select * from conti where idconto = " & C_Conto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
            If IsNt(rs.Fields("Idmastro").Value) = False Then
                If rs.Fields("Idmastro").Value = 3 And rs.Fields("IdGruppi").Value Like "D.*" Then
                    F_Risconto = True
                End If
                If rs.Fields("Idmastro").Value = 2 And rs.Fields("IdGruppi").Value Like "E.*" Then
                    F_Risconto = True
                End If
            End If
        End If
        rs.Close()

5:
    End Function
    ''' <summary>
    ''' The counterpart of F_EconomicoCosto, returning True only for Idmastro 1.
    ''' </summary>
    Public Function F_Provento(ByRef C_Conto) As Boolean

        F_Provento = False
        On Error Resume Next

        If IsNt(C_Conto) = True Then
            Exit Function
        End If
        Dim rs As New ADODB.Recordset


        rs.Open("select idmastro from conti where idconto = " & C_Conto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
            If IsNt(rs.Fields("Idmastro").Value) = False Then
                If rs.Fields("Idmastro").Value = 1 Then
                    F_Provento = True
                End If
            End If
        End If
        rs.Close()

5:
    End Function

    ''' <summary>
    ''' Reads the module-level Id_conto rather than taking a parameter. It accepts Idmastro 1, 4 or
    ''' anything above 4, so 5 gives True while 2 and 3 give False, which is wider than F_Economico.
    ''' </summary>
    Public Function ContoEconomico() As Boolean
        ContoEconomico = False
        On Error Resume Next

        If IsNt(Id_conto) = True Then
            Exit Function
        End If
        Dim rs As New ADODB.Recordset


        rs.Open("select idmastro from conti where idconto = " & Id_conto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
            If IsNt(rs.Fields("Idmastro").Value) = False Then
                ' Because each test is evaluated with Or, an Idmastro of 0 or a negative value
                ' also falls through to False.
                If rs.Fields("Idmastro").Value = 1 Or rs.Fields("Idmastro").Value = 4 Or rs.Fields("Idmastro").Value > 4 Then
                    ContoEconomico = True
                End If
            End If
        End If
        rs.Close()


    End Function
    ''' <summary>
    ''' Applies the ContoEconomico rule to the IdMacro of the gruppicoge row selected by the
    ''' IdGruppo argument, so IdMacro 6 gives True and 2 gives False.
    ''' </summary>
    Public Function GruppoEconomico(ByRef IdGruppo) As Boolean

        GruppoEconomico = False
        On Error Resume Next

        If IsNt(IdGruppo) = True Then
            Exit Function
        End If
        Dim rs As New ADODB.Recordset


        ' The argument is concatenated unquoted, like the account ids above, so it must read as a
        ' number.
        rs.Open("select * from gruppicoge where idgruppo = " & IdGruppo, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
            If IsNt(rs.Fields("IdMacro").Value) = False Then
                If rs.Fields("IdMacro").Value = 1 Or rs.Fields("IdMacro").Value = 4 Or rs.Fields("IdMacro").Value > 4 Then
                    GruppoEconomico = True
                End If
            End If
        End If
        rs.Close()

    End Function


End Module
