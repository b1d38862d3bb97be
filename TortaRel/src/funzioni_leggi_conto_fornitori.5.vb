' Answers date-range and account-classification questions for the ledger by running one-off ADODB
' queries on the shared connection cn against partitadoppia, conti, gruppicoge and a few settings
' tables. The date functions scope their queries by the module-level selections Id_progetto,
' Id_conto and Id_gruppoMastro, so those must be set before calling. Each date function combines
' the transaction date and report date columns, keeping the earlier or later one, before falling
' back to a default date. The classification functions look up one account or group row and test
' its Idmastro or IdMacro code and IdGruppi prefix, returning False when the id is missing or no
' row matches. The TabellaContiUtiliTransfersHq readers return the idconto stored at a fixed row
' id, or 0.
Partial Module funzioni_leggi_conto_fornitori
    ''' <summary>
    ''' Earliest date of the selected project: the minimum of datatransazione and the minimum of
    ''' datareport are read in two queries and the earlier one wins, so a transaction minimum in
    ''' March and a report minimum in February return the February value.
    ''' </summary>
    Function DataMinimaProgetto() As Date
        ' Without a project the fiscal-year date from F_DataEsercizio is returned and no query
        ' runs.
        If IsNt(Id_progetto) Then
            DataMinimaProgetto = F_DataEsercizio()
            Exit Function
        End If
        Dim Rec As New ADODB.Recordset
        Dim StrSql As String
        ' Any query or conversion error jumps to errore, which closes the recordset and still
        ' returns a date.
        On Error GoTo errore
salta:
        ' Id_progetto is concatenated into the SQL text, so it has to be a numeric id.
        StrSql = "Select min(datatransazione) as DataRegistrazione from partitadoppia where idprogettorendiconto = " & Id_progetto
        Rec.Open(StrSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' An aggregate query returns one row even when the project has no entries, but MIN is then
        ' null, hence the null check before assigning.
        If Not Rec.EOF Then
            If Not IsNt(Rec.Fields("DataRegistrazione").Value) Then
                DataMinimaProgetto = Rec.Fields("DataRegistrazione").Value
            End If
        End If
        Rec.Close()

        '16/11/2013
        StrSql = "Select min(datareport) as datareport from partitadoppia where idprogettorendiconto = " & Id_progetto
        Rec.Open(StrSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rec.EOF Then
            If Not IsNt(Rec.Fields("datareport").Value) Then
                ' The report minimum replaces the transaction minimum only when it is earlier, or
                ' when no transaction date was found.
                If IsNt(DataMinimaProgetto) OrElse CDate(Rec.Fields("datareport").Value) < CDate(DataMinimaProgetto) Then
                    DataMinimaProgetto = Rec.Fields("datareport").Value
                End If
            End If
        End If
        Rec.Close()
        ' With no dates in either column the result falls back to 1 January of the current year.
        If IsNt(DataMinimaProgetto) Then DataMinimaProgetto = DateSerial(Year(Today), 1, 1)
        Exit Function
errore:
        ' The failure may have happened between Open and Close, so the recordset is closed only if
        ' it is still open before the fallback is applied.
        If Rec.State = ADODB.ObjectStateEnum.adStateOpen Then Rec.Close()
        If IsNt(DataMinimaProgetto) Then DataMinimaProgetto = DateSerial(Year(Today), 1, 1)

    End Function
    ''' <summary>
    ''' Latest date of the selected project, mirroring DataMinimaProgetto: each column is sorted
    ''' descending and only the first row is read, so that row holds the maximum.
    ''' </summary>
    Function DataMaxProgetto() As Date
        If IsNt(Id_progetto) Then
            DataMaxProgetto = F_DataEsercizio()
            Exit Function
        End If
        Dim Rec As New ADODB.Recordset
        Dim StrSql As String
        On Error GoTo errore
salta:
        StrSql = "Select datatransazione as DataRegistrazione from partitadoppia where idprogettorendiconto = " & Id_progetto
        StrSql = StrSql & " order by datatransazione desc"
        Rec.Open(StrSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rec.EOF Then
            If Not IsNt(Rec.Fields("DataRegistrazione").Value) Then
                DataMaxProgetto = Rec.Fields("DataRegistrazione").Value
            End If
        End If
        Rec.Close()
        ' The latest report date replaces the value kept above only when it is later than that
        ' transaction date.
        StrSql = "Select datareport from partitadoppia where idprogettorendiconto = " & Id_progetto
        StrSql = StrSql & " order by datareport desc"
        Rec.Open(StrSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rec.EOF Then
            If Not IsNt(Rec.Fields("datareport").Value) Then
                If CDate(Rec.Fields("datareport").Value) > CDate(DataMaxProgetto) Then
                    DataMaxProgetto = Rec.Fields("datareport").Value
                End If
            End If
        End If
        Rec.Close()
        ' Unlike the minimum functions, the fallback here is F_DataEsercizio rather than the start
        ' of the current year.
        If IsNt(DataMaxProgetto) Then DataMaxProgetto = F_DataEsercizio()
        Exit Function
errore:
        If Rec.State = ADODB.ObjectStateEnum.adStateOpen Then Rec.Close()
        If IsNt(DataMaxProgetto) Then DataMaxProgetto = F_DataEsercizio()
    End Function
    ''' <summary>
    ''' Earliest date across the whole partitadoppia table with no project or account filter; both
    ''' minimums come from one query and the earlier one is kept.
    ''' </summary>
    Function DataMinima() As Date
        Dim Rec As New ADODB.Recordset
        Dim StrSql As String
        StrSql = "Select min(datatransazione) as DataRegistrazione, min(datareport) as datareport from partitadoppia "
        Rec.Open(StrSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rec.EOF Then
            If Not IsNt(Rec.Fields("DataRegistrazione").Value) Then
                DataMinima = Rec.Fields("DataRegistrazione").Value
            End If

            If Not IsNt(Rec.Fields("datareport").Value) Then
                If IsNt(Rec.Fields("DataRegistrazione").Value) OrElse Rec.Fields("datareport").Value < Rec.Fields("DataRegistrazione").Value Then
                    DataMinima = Rec.Fields("datareport").Value
                End If
            End If

        End If
        Rec.Close()
        ' An empty table yields the fixed DateSerial(2000, 1, 1) lower bound.
        If IsNt(DataMinima) Then DataMinima = DateSerial(2000, 1, 1)

    End Function
    Function DataMinimaConto() As Date
        ' Without a selected account the function exits with the default Date value, not the
        ' current-year fallback applied at the end.
        If IsNt(Id_conto) Then Exit Function
        Dim Rec As New ADODB.Recordset
        Dim StrSql As String
        ' Rows are restricted to Id_conto and, when a project is selected, also to that project,
        ' so the same account can give a different minimum per project.
        StrSql = "Select min(datatransazione) as DataRegistrazione, min(datareport) as datareport from partitadoppia where idconto = " & Id_conto
        If Not IsNt(Id_progetto) Then
            StrSql = StrSql & " and idprogettorendiconto = " & Id_progetto
        End If
        Rec.Open(StrSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rec.EOF Then
            If Not IsNt(Rec.Fields("DataRegistrazione").Value) Then
                DataMinimaConto = Rec.Fields("DataRegistrazione").Value
            End If

            If Not IsNt(Rec.Fields("datareport").Value) Then
                If IsNt(Rec.Fields("DataRegistrazione").Value) OrElse Rec.Fields("datareport").Value < Rec.Fields("DataRegistrazione").Value Then
                    DataMinimaConto = Rec.Fields("datareport").Value
                End If
            End If

        End If
        Rec.Close()
        If IsNt(DataMinimaConto) Then DataMinimaConto = DateSerial(Year(Today), 1, 1)
    End Function
    ''' <summary>
    ''' Start date for group reports: a non-empty F_DataBilancio takes precedence over any ledger
    ''' data and skips both queries.
    ''' </summary>
    Function DataMinimaGruppo() As Date
        ' 21/06/08
        Dim Rec As New ADODB.Recordset
        Dim StrSql As String

        If Not IsNt(F_DataBilancio()) Then
            DataMinimaGruppo = F_DataBilancio()
        Else
            ' The global earliest date is computed first and is what remains when no group is
            ' selected.
            StrSql = "Select min(datatransazione) as DataRegistrazione, min(datareport) as datareport from partitadoppia "
            Rec.Open(StrSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not Rec.EOF Then
                If Not IsNt(Rec.Fields("DataRegistrazione").Value) Then
                    DataMinimaGruppo = Rec.Fields("DataRegistrazione").Value
                End If

                If Not IsNt(Rec.Fields("datareport").Value) Then
                    '15/03/2009
                    If IsNt(Rec.Fields("DataRegistrazione").Value) OrElse CDate(Rec.Fields("datareport").Value) < CDate(Rec.Fields("DataRegistrazione").Value) Then
                        DataMinimaGruppo = Rec.Fields("datareport").Value
                    End If
                End If

            End If
            Rec.Close()

            'metto la data minima chiusura anno fiscale
            '2/05/2011
            If Not IsNt(Id_gruppoMastro) Then
                ' When a group is selected, its own minimums overwrite the global result instead
                ' of being compared with it; if both group columns are null the global value
                ' stays.
                StrSql = "Select min(datatransazione) as DataRegistrazione, min(datareport) as datareport from partitadoppia where idgruppo = " & Id_gruppoMastro
                If Not IsNt(Id_progetto) Then
                    StrSql = StrSql & " and idprogettorendiconto = " & Id_progetto
                End If

                Rec.Open(StrSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If Not Rec.EOF Then
                    If Not IsNt(Rec.Fields("DataRegistrazione").Value) Then
                        DataMinimaGruppo = Rec.Fields("DataRegistrazione").Value
                    End If

                    If Not IsNt(Rec.Fields("datareport").Value) Then
                        If IsNt(Rec.Fields("DataRegistrazione").Value) OrElse CDate(Rec.Fields("datareport").Value) < CDate(Rec.Fields("DataRegistrazione").Value) Then
                            DataMinimaGruppo = Rec.Fields("datareport").Value
                        End If
                    End If

                End If
                Rec.Close()

                ' The current-year fallback applies only inside this group branch.
                If IsNt(DataMinimaGruppo) Then DataMinimaGruppo = DateSerial(Year(Today), 1, 1)
            End If

        End If
    End Function

    ''' <summary>
    ''' Builds a one-line bank description from the first row of datiazienda, in the form holder c/o
    ''' bank ABI n CAB n c/c account-Cin; an empty table gives an empty string.
    ''' </summary>
    Function LeggiBanca() As String
        ' Errors are skipped rather than raised to the caller.
        On Error Resume Next
        Dim Rec_Banca As New ADODB.Recordset
        Rec_Banca.Open("datiazienda", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Rec_Banca.EOF Then
            LeggiBanca = ""
        Else
            LeggiBanca = Rec_Banca.Fields("Intestatario").Value & " c/o " & Rec_Banca.Fields("Banca").Value & " ABI " & Rec_Banca.Fields("Abi").Value & " CAB " & Rec_Banca.Fields("Cab").Value & " c/c " & Rec_Banca.Fields("ccorrente").Value & "-" & Rec_Banca.Fields("Cin").Value
        End If
        Rec_Banca.Close()
    End Function
    ''' <summary>
    ''' True only for accounts with Idmastro 3 whose IdGruppi begins with C.IV; these are a subset
    ''' of the Idmastro 3 accounts that F_DebitoFin accepts.
    ''' </summary>
    Function F_Finanziario(ByRef C_Conto) As Boolean
        F_Finanziario = False
        On Error Resume Next

        If IsNt(C_Conto) Then Exit Function
        Dim Rec_DareAvere As New ADODB.Recordset
        Rec_DareAvere.Open("select * from conti where idconto = " & C_Conto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rec_DareAvere.EOF Then
            If Not IsNt(Rec_DareAvere.Fields("IdGruppi").Value) Then
                If Rec_DareAvere.Fields("Idmastro").Value = 3 And Rec_DareAvere.Fields("IdGruppi").Value Like "C.IV*" Then
                    F_Finanziario = True
                End If
            End If
        End If
        Rec_DareAvere.Close()
    End Function
    ''' <summary>
    ''' True once the COUNT over DonazioniAperte comes back non-null; the count value itself is not
    ''' compared with zero.
    ''' </summary>
    Function F_EsisteSAD() As Boolean
        Dim Rec As New ADODB.Recordset
        F_EsisteSAD = False
        On Error Resume Next
        Rec.Open("SELECT COUNT(idAutonumber) AS NumeroR FROM  " & "DonazioniAperte", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rec.EOF Then
            If Not IsNt(Rec.Fields("NumeroR").Value) Then
                F_EsisteSAD = True
            End If
        End If
        Rec.Close()

    End Function

    ''' <summary>
    ''' True for Idmastro 1 or 4, which is exactly the set of accounts for which F_Provento or
    ''' F_EconomicoCosto is True.
    ''' </summary>
    Function F_Economico(ByRef C_Conto) As Boolean
        F_Economico = False
        On Error Resume Next

        If IsNt(C_Conto) Then Exit Function
        Dim Rec_DareAvere As New ADODB.Recordset
        Rec_DareAvere.Open("select idmastro from conti where idconto = " & C_Conto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If Not Rec_DareAvere.EOF Then
            If Not IsNt(Rec_DareAvere.Fields("Idmastro").Value) Then
                If Rec_DareAvere.Fields("Idmastro").Value = 1 Or Rec_DareAvere.Fields("Idmastro").Value = 4 Then
                    F_Economico = True
                End If
            End If
        End If
        Rec_DareAvere.Close()
    End Function
    ''' <summary>
    ''' Narrower than F_Economico: only Idmastro 4 qualifies.
    ''' </summary>
    Function F_EconomicoCosto(ByRef C_Conto) As Boolean
        F_EconomicoCosto = False
        On Error Resume Next

        If IsNt(C_Conto) Then Exit Function
        Dim Rec_DareAvere As New ADODB.Recordset
        Rec_DareAvere.Open("select idmastro from conti where idconto = " & C_Conto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rec_DareAvere.EOF Then
            If Not IsNt(Rec_DareAvere.Fields("Idmastro").Value) Then
                If Rec_DareAvere.Fields("Idmastro").Value = 4 Then
                    F_EconomicoCosto = True
                End If
            End If
        End If
        Rec_DareAvere.Close()
    End Function
    ''' <summary>
    ''' Accepts two combinations: Idmastro 3 with an IdGruppi starting C., or Idmastro 2 with one
    ''' starting D. Both checks run, so either one can set True.
    ''' </summary>
    Function F_DebitoFin(ByRef C_Conto) As Boolean
        F_DebitoFin = False
        On Error Resume Next

        If IsNt(C_Conto) Then Exit Function
        Dim Rec As New ADODB.Recordset
        Rec.Open("select * from conti where idconto = " & C_Conto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rec.EOF Then
            If Not IsNt(Rec.Fields("Idmastro").Value) Then
                If Rec.Fields("Idmastro").Value = 3 And Rec.Fields("IdGruppi").Value Like "C.*" Then
                    F_DebitoFin = True
                End If
                If Rec.Fields("Idmastro").Value = 2 And Rec.Fields("IdGruppi").Value Like "D.*" Then
                    F_DebitoFin = True
                End If
            End If
        End If
        Rec.Close()
    End Function
    ''' <summary>
    ''' Same shape as F_DebitoFin, shifted one letter: Idmastro 3 with D. or Idmastro 2 with E. An
    ''' Idmastro 3 account starting D. is therefore never also accepted by F_DebitoFin.
    ''' </summary>
    Function F_Risconto(ByRef C_Conto) As Boolean
        F_Risconto = False
        On Error Resume Next

        If IsNt(C_Conto) Then Exit Function
        Dim Rec As New ADODB.Recordset
        Rec.Open("select * from conti where idconto = " & C_Conto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rec.EOF Then
            If Not IsNt(Rec.Fields("Idmastro").Value) Then
                If Rec.Fields("Idmastro").Value = 3 And Rec.Fields("IdGruppi").Value Like "D.*" Then
                    F_Risconto = True
                End If
                If Rec.Fields("Idmastro").Value = 2 And Rec.Fields("IdGruppi").Value Like "E.*" Then
                    F_Risconto = True
                End If

            End If
        End If
        Rec.Close()
    End Function
    ''' <summary>
    ''' Only Idmastro 1 counts; this is the other half of F_Economico alongside F_EconomicoCosto.
    ''' </summary>
    Function F_Provento(ByRef C_Conto) As Boolean
        F_Provento = False
        On Error Resume Next

        If IsNt(C_Conto) Then Exit Function
        Dim Rec As New ADODB.Recordset
        Rec.Open("select idmastro from conti where idconto = " & C_Conto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rec.EOF Then
            If Not IsNt(Rec.Fields("Idmastro").Value) Then
                If Rec.Fields("Idmastro").Value = 1 Then
                    F_Provento = True
                End If
            End If
        End If
        Rec.Close()
    End Function
    ''' <summary>
    ''' Works on the selected Id_conto rather than a parameter and accepts Idmastro 1, 4 or anything
    ''' above 4, so it is wider than F_Economico; for example Idmastro 5 is True here and False
    ''' there.
    ''' </summary>
    Function ContoEconomico() As Boolean
        ContoEconomico = False
        On Error Resume Next
        If IsNt(Id_conto) Then Exit Function
        Dim Rec_DareAvere As New ADODB.Recordset
        Rec_DareAvere.Open("select idmastro from conti where idconto = " & Id_conto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rec_DareAvere.EOF Then
            If Not IsNt(Rec_DareAvere.Fields("Idmastro").Value) Then
                If Rec_DareAvere.Fields("Idmastro").Value = 1 Or Rec_DareAvere.Fields("Idmastro").Value = 4 Or Rec_DareAvere.Fields("Idmastro").Value > 4 Then
                    ContoEconomico = True
                End If
            End If
        End If
        Rec_DareAvere.Close()
    End Function
    ''' <summary>
    ''' Group counterpart of ContoEconomico, applying the same 1, 4 or above-4 rule to the IdMacro
    ''' of the gruppicoge row.
    ''' </summary>
    Function GruppoEconomico(ByRef IdGruppo) As Boolean
        GruppoEconomico = False
        On Error Resume Next

        If IsNt(IdGruppo) Then Exit Function
        Dim Rec_DareAvere As New ADODB.Recordset
        Rec_DareAvere.Open("select * from gruppicoge where idgruppo = " & IdGruppo, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rec_DareAvere.EOF Then
            If Not IsNt(Rec_DareAvere.Fields("IdMacro").Value) Then
                If Rec_DareAvere.Fields("IdMacro").Value = 1 Or Rec_DareAvere.Fields("IdMacro").Value = 4 Or Rec_DareAvere.Fields("IdMacro").Value > 4 Then
                    GruppoEconomico = True
                End If
            End If
        End If
        Rec_DareAvere.Close()
    End Function

    'in F_ContoInvii c'è il conto cassa del più alto dei subdepositi
    'dove vanno a finire le rimesse internazionali
    'continua la rimessa
    Function F_ContoInvii() As Double
        ' Reads the idconto stored in row id 1; 0 means the row is missing or its idconto is null.
        Dim Rs As New ADODB.Recordset
        F_ContoInvii = 0
        Rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 1 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rs.EOF Then
            Rs.MoveFirst()
            If Not IsNt(Rs.Fields("idconto").Value) Then
                F_ContoInvii = Rs.Fields("idconto").Value
            End If

        End If
        Rs.Close()
    End Function
    ''' <summary>
    ''' Reads row id 10 and then passes its idconto through the F_Economico check below; 0 covers a
    ''' missing row, a null idconto and a rejected account alike.
    ''' </summary>
    Function F_IdContoTransitorioE() As Double
        Dim Rs As New ADODB.Recordset
        F_IdContoTransitorioE = 0
        Rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 10 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rs.EOF Then
            Rs.MoveFirst()
            If Not IsNt(Rs.Fields("idconto").Value) Then
                F_IdContoTransitorioE = Rs.Fields("idconto").Value
            End If

        End If
        Rs.Close()
        'invio rimessa intern solo su conto economico
        If F_Economico(F_IdContoTransitorioE) = False Then
            F_IdContoTransitorioE = 0
        End If

    End Function

    ''' <summary>
    ''' Reads row id 5 of the same settings table; 0 when the row is absent or its idconto is null.
    ''' </summary>
    Function F_ProgettiCreditiOng() As Double
        Dim Rs As New ADODB.Recordset
        F_ProgettiCreditiOng = 0
        Rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 5 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rs.EOF Then
            Rs.MoveFirst()
            If Not IsNt(Rs.Fields("idconto").Value) Then
                F_ProgettiCreditiOng = Rs.Fields("idconto").Value
            End If

        End If
        Rs.Close()
    End Function

    ''' <summary>
    ''' Reads row id 6 with the same pattern and the same 0 default.
    ''' </summary>
    Function F_ProgettiDebiti_V_Ong() As Double
        Dim Rs As New ADODB.Recordset
        F_ProgettiDebiti_V_Ong = 0
        Rs.Open("SELECT  * From TabellaContiUtiliTransfersHq where id = 6 ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not Rs.EOF Then
            Rs.MoveFirst()
            If Not IsNt(Rs.Fields("idconto").Value) Then
                F_ProgettiDebiti_V_Ong = Rs.Fields("idconto").Value
            End If

        End If
        Rs.Close()
    End Function

End Module
