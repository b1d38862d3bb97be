' Reads single configuration values and date bounds from the accounting database through the
' shared connection ModuliUniversali.cn, with every function opening its own ADODB recordset,
' reading the first row and closing it. Account and payment ids come from fixed rows of
' TabellaContiUtili or from datiazienda, and they fall back to a default when the row or the
' column is empty. The date functions take the earlier or later of transaction and report dates
' from partitadoppia, filtered by the externally held Id_Progetto, Id_conto or Id_gruppoMastro,
' and fall back to fixed or current-year dates. The company-data readers pull one text column from
' the first datiazienda row.
Partial Module Funzioni_leggi_conto_fornitori
    ''' <summary>
    ''' Looks up TabellaContiUtili row 25 and returns its idconto; the result stays 0 when that row
    ''' is missing or IsNt flags the column.
    ''' </summary>
    Public Function Id_ContoInteressi() As Double
        Id_ContoInteressi = 0
        Dim Rs As New ADODB.Recordset
        Rs.Open("SELECT  * From TabellaContiUtili where id = 25 ", ModuliUniversali.cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
        If Not Rs.EOF Then
            Rs.MoveFirst()
            If Not IsNt(Rs.Fields("idconto").Value) Then Id_ContoInteressi = Rs.Fields("idconto").Value
        End If
        Rs.Close()
    End Function
    ''' <summary>
    ''' Same lookup as Id_ContoInteressi but for TabellaContiUtili row 22, with 0 as the default.
    ''' </summary>
    Public Function Id_ContoSpeseCC() As Double
        Id_ContoSpeseCC = 0
        Dim Rs As New ADODB.Recordset
        Rs.Open("SELECT  * From TabellaContiUtili where id = 22 ", ModuliUniversali.cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
        If Not Rs.EOF Then
            Rs.MoveFirst()
            If Not IsNt(Rs.Fields("idconto").Value) Then Id_ContoSpeseCC = Rs.Fields("idconto").Value
        End If
        Rs.Close()
    End Function
    ''' <summary>
    ''' Unlike the account lookups, this one defaults to 1 rather than 0, and it takes IDPagamento
    ''' from the first datiazienda row with no filter, so with several rows only the first one
    ''' counts.
    ''' </summary>
    Public Function Id_PagamentoAzienda() As Double
        Id_PagamentoAzienda = 1
        Dim Rs As New ADODB.Recordset
        Rs.Open("SELECT  idpagamento from datiazienda ", ModuliUniversali.cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
        If Not Rs.EOF Then
            Rs.MoveFirst()
            If Not IsNt(Rs.Fields("IDPagamento").Value) Then Id_PagamentoAzienda = Rs.Fields("IDPagamento").Value
        End If
        Rs.Close()
    End Function
    ''' <summary>
    ''' Returns idconto of TabellaContiUtili row 23, or 0 when the row is absent or the column is
    ''' flagged by IsNt.
    ''' </summary>
    Public Function Id_ContoSpeseIncasso() As Double
        Id_ContoSpeseIncasso = 0
        Dim Rs As New ADODB.Recordset
        Rs.Open("SELECT  * From TabellaContiUtili where id = 23 ", ModuliUniversali.cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
        If Not Rs.EOF Then
            Rs.MoveFirst()
            If Not IsNt(Rs.Fields("idconto").Value) Then Id_ContoSpeseIncasso = Rs.Fields("idconto").Value
        End If
        Rs.Close()
    End Function
    ''' <summary>
    ''' Returns idconto of TabellaContiUtili row 24, or 0 when the row is absent or the column is
    ''' flagged by IsNt.
    ''' </summary>
    Public Function Id_ContoSpeseInsolute() As Double
        Id_ContoSpeseInsolute = 0
        Dim Rs As New ADODB.Recordset
        Rs.Open("SELECT  * From TabellaContiUtili where id = 24 ", ModuliUniversali.cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
        If Not Rs.EOF Then
            Rs.MoveFirst()
            If Not IsNt(Rs.Fields("idconto").Value) Then Id_ContoSpeseInsolute = Rs.Fields("idconto").Value
        End If
        Rs.Close()
    End Function
    Public Function DataMinProgetto() As Date
        Dim rs As New ADODB.Recordset
        ' With no project set, the function exits before any query and returns the default Date
        ' value of the function result.
        If IsNt(Id_Progetto) Then
            Exit Function
        End If
        ' Both minima come back in one aggregate row, which is why the EOF test is only a guard:
        ' MIN always yields one row, possibly with nulls.
        Dim SQL As String = "Select min(datatransazione) as DataRegistrazione, min(DataReport) as DataReport from partitadoppia where idprogettorendiconto=" & Id_Progetto
        rs.Open(SQL, ModuliUniversali.cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
        If Not rs.EOF = True Then
            If Not IsNt(rs.Fields("DataRegistrazione").Value) Then DataMinProgetto = rs.Fields("DataRegistrazione").Value
            If Not IsNt(rs.Fields("DataReport").Value) Then
                ' The report minimum replaces the transaction minimum when there is no transaction
                ' minimum or when it is earlier; for example, a report minimum in January beats a
                ' transaction minimum in March.
                If IsNt(rs.Fields("DataRegistrazione").Value) OrElse CDate(rs.Fields("DataReport").Value) < CDate(rs.Fields("DataRegistrazione").Value) Then
                    DataMinProgetto = (rs.Fields("DataReport").Value)
                End If
            End If
        End If
        rs.Close()
        ' This block reruns the same query with the same precedence, and after it a result still
        ' flagged by IsNt falls back to the first day of the current year.
        If Not IsNt(Id_Progetto) Then
            SQL = "Select min(datatransazione) as DataRegistrazione, min(DataReport) as DataReport from partitadoppia where idprogettorendiconto = " & Id_Progetto
            rs.Open(SQL, ModuliUniversali.cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
            If Not rs.EOF = True Then
                If Not IsNt(rs.Fields("DataRegistrazione").Value) Then DataMinProgetto = rs.Fields("DataRegistrazione").Value
                If Not IsNt(rs.Fields("DataReport").Value) Then
                    If IsNt(rs.Fields("DataRegistrazione").Value) OrElse CDate(rs.Fields("DataReport").Value) < CDate(rs.Fields("DataRegistrazione").Value) Then
                        DataMinProgetto = (rs.Fields("DataReport").Value)
                    End If
                End If
            End If
            rs.Close()
            If IsNt(DataMinProgetto) Then DataMinProgetto = DateSerial(Year(Today), 1, 1)
        End If
    End Function

    ''' <summary>
    ''' Unlike DataMinProgetto, with no project this returns F_DataEsercizio() instead of an empty
    ''' date, and any runtime error jumps to the handler, which closes the recordset and applies the
    ''' same current-year fallback.
    ''' </summary>
    Public Function DataMinimaProgetto() As Date
        Dim Rs As ADODB.Recordset
        If IsNt(Id_Progetto) Then
            DataMinimaProgetto = F_DataEsercizio()
            Exit Function
        End If

        Rs = New ADODB.Recordset

        On Error GoTo err_DataMinimaProgetto

        ' Transaction and report minima come from two separate queries. The report date wins when
        ' no transaction minimum was found or when it is earlier than that minimum.
        Dim Sql As String = "Select min(datatransazione) as DataRegistrazione from partitadoppia " _
                            & "where idprogettorendiconto = " & Id_Progetto
        Rs.Open(Sql, ModuliUniversali.cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
        If Not Rs.EOF Then
            If Not IsNt(Rs.Fields("DataRegistrazione").Value) Then
                DataMinimaProgetto = Rs.Fields("DataRegistrazione").Value
            End If
        End If
        Rs.Close()
        Sql = "Select min(DataReport) as DataReport from partitadoppia " _
                            & "where idprogettorendiconto = " & Id_Progetto
        Rs.Open(Sql, ModuliUniversali.cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
        If Not Rs.EOF Then
            If Not IsNt(Rs.Fields("DataReport").Value) Then
                ' Here the report date is compared with the already assigned result rather than
                ' with a field, so the first query must have run before this point.
                If IsNt(DataMinimaProgetto) OrElse CDate(Rs.Fields("DataReport").Value) < DataMinimaProgetto Then
                    DataMinimaProgetto = Rs.Fields("DataReport").Value
                End If
            End If
        End If
        Rs.Close()
        If IsNt(DataMinimaProgetto) Then
            DataMinimaProgetto = DateSerial(Year(Today), 1, 1)
        End If
        Exit Function
' The handler can be reached with the recordset open or closed, so it checks State before closing
' to avoid raising a second error.
err_DataMinimaProgetto:
        If Rs.State = ADODB.ObjectStateEnum.adStateOpen Then Rs.Close()
        If IsNt(DataMinimaProgetto) Then DataMinimaProgetto = DateSerial(Year(Today), 1, 1)
    End Function
    ''' <summary>
    ''' Finds the latest transaction date and the latest report date for the project and returns
    ''' whichever is later, falling back to F_DataEsercizio() when no project is set, when nothing
    ''' is found or when an error occurs.
    ''' </summary>
    Public Function DataMaxProgetto() As Date
        Dim Rs As ADODB.Recordset
        If IsNt(Id_Progetto) Then
            DataMaxProgetto = F_DataEsercizio()
            Exit Function
        End If
        Rs = New ADODB.Recordset

        On Error GoTo err_DataMaxProgetto

        Dim Sql As String = "Select datatransazione as DataRegistrazione from partitadoppia " _
                            & "where idprogettorendiconto = " & Id_Progetto
        ' The maximum is obtained by descending sort and reading only the first row, rather than
        ' with MAX, so the value used is whatever the database places first.
        Sql = Sql & " order by datatransazione desc"
        Rs.Open(Sql, ModuliUniversali.cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
        If Not Rs.EOF Then
            If Not IsNt(Rs.Fields("DataRegistrazione").Value) Then
                DataMaxProgetto = Rs.Fields("DataRegistrazione").Value
            End If
        End If
        Rs.Close()
        Sql = "Select DataReport from partitadoppia " _
                            & "where idprogettorendiconto = " & Id_Progetto
        Sql = Sql & " order by DataReport desc"
        Rs.Open(Sql, ModuliUniversali.cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
        If Not Rs.EOF Then
            If Not IsNt(Rs.Fields("DataReport").Value) Then
                ' There is no emptiness check on the result before comparing: if no transaction
                ' date was found the result still holds the default Date value, so any report date
                ' is later and wins.
                If CDate(Rs.Fields("DataReport").Value) > DataMaxProgetto Then
                    DataMaxProgetto = Rs.Fields("DataReport").Value
                End If
            End If
        End If
        Rs.Close()
        If IsNt(DataMaxProgetto) Then
            DataMaxProgetto = F_DataEsercizio()
        End If
        Exit Function
err_DataMaxProgetto:
        If Rs.State = ADODB.ObjectStateEnum.adStateOpen Then Rs.Close()
        If IsNt(DataMaxProgetto) Then DataMaxProgetto = F_DataEsercizio()
    End Function
    ''' <summary>
    ''' Scans the whole partitadoppia table without filters and applies the usual rule that an
    ''' earlier report date replaces the transaction date.
    ''' </summary>
    Public Function DataMinima() As Date
        Dim Rs As New ADODB.Recordset
        Dim SQL As String = "Select min(datatransazione) as DataRegistrazione, min(DataReport) as DataReport from partitadoppia "
        Rs.Open(SQL, ModuliUniversali.cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
        If Not Rs.EOF = True Then
            If Not IsNt(Rs.Fields("DataRegistrazione").Value) Then DataMinima = (Rs.Fields("DataRegistrazione").Value)
            If Not IsNt(Rs.Fields("DataReport").Value) Then
                If IsNt(Rs.Fields("DataRegistrazione").Value) OrElse Rs.Fields("DataReport").Value < Rs.Fields("DataRegistrazione").Value Then
                    DataMinima = (Rs.Fields("DataReport").Value)
                End If
            End If
        End If
        Rs.Close()
        ' The fallback here is a fixed date in 2000, not the current-year start used by the
        ' project and account variants.
        If IsNt(DataMinima) Then DataMinima = DateSerial(2000, 1, 1)
    End Function
    ''' <summary>
    ''' Restricts the minima to one account and, when a project is also set, to that project, so the
    ''' same account can give different dates per project.
    ''' </summary>
    Public Function DataMinimaConto() As Date
        ' With no account set, the function returns the default Date value without querying.
        If IsNt(Id_conto) Then
            Exit Function
        End If
        Dim Rs As New ADODB.Recordset

        Dim Sql As String = "Select min(datatransazione) as DataRegistrazione, min(DataReport) as DataReport from partitadoppia " _
                            & "where idconto = " & Id_conto
        If Not IsNt(Id_Progetto) Then
            Sql = Sql & " and idprogettorendiconto = " & Id_Progetto
        End If
        Rs.Open(Sql, ModuliUniversali.cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
        If Not Rs.EOF Then
            If Not IsNt(Rs.Fields("DataRegistrazione").Value) Then
                DataMinimaConto = Rs.Fields("DataRegistrazione").Value
            End If
            If Not IsNt(Rs.Fields("DataReport").Value) Then
                ' The two field values are compared as returned, without CDate, so the comparison
                ' relies on the provider returning date values.
                If IsNt(Rs.Fields("DataRegistrazione").Value) OrElse Rs.Fields("DataReport").Value < Rs.Fields("DataRegistrazione").Value Then
                    DataMinimaConto = Rs.Fields("DataReport").Value
                End If
            End If
        End If
        Rs.Close()
        If IsNt(DataMinimaConto) Then
            DataMinimaConto = DateSerial(Year(Today), 1, 1)
        End If
    End Function
    ''' <summary>
    ''' A set F_DataBilancio short-circuits everything and is returned as is; otherwise a global
    ''' minimum over partitadoppia is computed first and then may be refined by group.
    ''' </summary>
    Public Function DataMinimaGruppo() As Date
        Dim Rs As New ADODB.Recordset
        If Not IsNt(F_DataBilancio) Then
            DataMinimaGruppo = F_DataBilancio
        Else
            Dim SQL As String = "Select min(datatransazione) as DataRegistrazione, min(DataReport) as DataReport from partitadoppia "
            Rs.Open(SQL, ModuliUniversali.cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
            If Not Rs.EOF = True Then
                If Not IsNt(Rs.Fields("DataRegistrazione").Value) Then DataMinimaGruppo = (Rs.Fields("DataRegistrazione").Value)
                If Not IsNt(Rs.Fields("DataReport").Value) Then
                    If IsNt(Rs.Fields("DataRegistrazione").Value) OrElse CDate(Rs.Fields("DataReport").Value) < CDate(Rs.Fields("DataRegistrazione").Value) Then
                        DataMinimaGruppo = (Rs.Fields("DataReport").Value)
                    End If
                End If
            End If
            Rs.Close()
            ' The group query only overwrites the global minimum where it finds non-null values,
            ' so a group with no postings keeps the global date; the current-year fallback applies
            ' only inside this branch, which means without a group the result can stay empty.
            If Not IsNt(Id_gruppoMastro) Then
                SQL = "Select min(datatransazione) as DataRegistrazione, min(DataReport) as DataReport from partitadoppia where idgruppo = " & Id_gruppoMastro
                If Not IsNt(Id_Progetto) Then
                    SQL = SQL & " and idprogettorendiconto = " & Id_Progetto
                End If
                Rs.Open(SQL, ModuliUniversali.cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
                If Not Rs.EOF Then
                    If Not IsNt(Rs.Fields("DataRegistrazione").Value) Then
                        DataMinimaGruppo = Rs.Fields("DataRegistrazione").Value
                    End If
                    If Not IsNt(Rs.Fields("DataReport").Value) Then
                        If IsNt(Rs.Fields("DataRegistrazione").Value) OrElse CDate(Rs.Fields("DataReport").Value) < CDate(Rs.Fields("DataRegistrazione").Value) Then
                            DataMinimaGruppo = Rs.Fields("DataReport").Value
                        End If
                    End If
                End If
                Rs.Close()
                If IsNt(DataMinimaGruppo) Then
                    DataMinimaGruppo = DateSerial(Year(Today), 1, 1)
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Builds one text line of bank details from the first datiazienda row in the form holder c/o
    ''' bank ABI n CAB n c/c account-cin; On Error Resume Next lets a missing column or failed open
    ''' continue instead of stopping.
    ''' </summary>
    Public Function LeggiBanca() As String
        On Error Resume Next
        Dim Rs As New ADODB.Recordset
        ' The table name is passed as the recordset source instead of a SELECT, so the provider
        ' decides how to read it.
        Rs.Open("datiazienda", ModuliUniversali.cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
        If Rs.EOF Then
            LeggiBanca = ""
        Else
            LeggiBanca = Rs.Fields("Intestatario").Value & " c/o " & Rs.Fields("Banca").Value & " ABI " & Rs.Fields("Abi").Value & " CAB " & Rs.Fields("Cab").Value & " c/c " & Rs.Fields("ccorrente").Value & "-" & Rs.Fields("Cin").Value
        End If
        Rs.Close()
    End Function
    ''' <summary>
    ''' Returns CodiceSia from the first datiazienda row, or an empty string when it is DBNull; the
    ''' query text is written to a sql variable that is not declared in this method, so it changes a
    ''' value shared outside the function.
    ''' </summary>
    Public Function F_CodSia() As String

        Dim Rs As ADODB.Recordset
        F_CodSia = ""
        On Error GoTo errore_F_codSia
        Rs = New ADODB.Recordset
        sql = "select * from datiazienda"
        Rs.Open(sql, ModuliUniversali.cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)

        ' There is no EOF check, so an empty table raises an error here, which the handler reports
        ' in a message box before Resume Next continues with the following statement.
        If Not IsDBNull(Rs.Fields("CodiceSia").Value) Then
            F_CodSia = Rs.Fields("CodiceSia").Value
        End If
        Rs.Close()
        Exit Function
errore_F_codSia:
        MsgBox(Err.Description)
        Resume Next

    End Function
    ''' <summary>
    ''' Reads the IdentificativoCBI column, the same one F_IdentificativoCBI reads, so both
    ''' functions return the same value.
    ''' </summary>
    Public Function F_CodCbi() As String

        Dim Rs As ADODB.Recordset
        F_CodCbi = ""
        On Error GoTo errore_F_codSia
        Rs = New ADODB.Recordset
        sql = "select * from datiazienda"
        Rs.Open(sql, ModuliUniversali.cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)

        If Not IsDBNull(Rs.Fields("IdentificativoCBI").Value) Then
            F_CodCbi = Rs.Fields("IdentificativoCBI").Value
        End If
        Rs.Close()
        Exit Function
errore_F_codSia:
        MsgBox(Err.Description)
        Resume Next

    End Function
    ''' <summary>
    ''' Returns IdentificativoCBI from the first datiazienda row, with the same error handling and
    ''' shared sql variable as F_CodSia.
    ''' </summary>
    Public Function F_IdentificativoCBI() As String

        Dim Rs As ADODB.Recordset
        F_IdentificativoCBI = ""
        On Error GoTo errore_F_codSia
        Rs = New ADODB.Recordset
        sql = "select * from datiazienda"
        Rs.Open(sql, ModuliUniversali.cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)

        If Not IsDBNull(Rs.Fields("IdentificativoCBI").Value) Then
            F_IdentificativoCBI = Rs.Fields("IdentificativoCBI").Value
        End If
        Rs.Close()
        Exit Function
errore_F_codSia:
        MsgBox(Err.Description)
        Resume Next

    End Function
    ''' <summary>
    ''' Returns EnteCBI from the first datiazienda row, or an empty string when that column is
    ''' DBNull.
    ''' </summary>
    Public Function F_EnteCBI() As String

        Dim Rs As ADODB.Recordset
        F_EnteCBI = ""
        On Error GoTo errore_F_codSia
        Rs = New ADODB.Recordset
        sql = "select * from datiazienda"
        Rs.Open(sql, ModuliUniversali.cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)

        If Not IsDBNull(Rs.Fields("EnteCBI").Value) Then
            F_EnteCBI = Rs.Fields("EnteCBI").Value
        End If
        Rs.Close()
        Exit Function
errore_F_codSia:
        MsgBox(Err.Description)
        Resume Next

    End Function
    ''' <summary>
    ''' Returns the nome column of the first datiazienda row, or an empty string when that column is
    ''' DBNull.
    ''' </summary>
    Public Function F_Firma() As String

        Dim Rs As ADODB.Recordset
        F_Firma = ""
        On Error GoTo errore_F_codSia
        Rs = New ADODB.Recordset
        sql = "select * from datiazienda"
        Rs.Open(sql, ModuliUniversali.cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)

        If Not IsDBNull(Rs.Fields("nome").Value) Then
            F_Firma = Rs.Fields("nome").Value
        End If
        Rs.Close()
        Exit Function
errore_F_codSia:
        MsgBox(Err.Description)
        Resume Next

    End Function
    ''' <summary>
    ''' Decides whether an account counts as financial: its conti row must have Idmastro 3 and a
    ''' group code matching the Like pattern C.IV*, so C.IV.1 matches while C.III does not.
    ''' </summary>
    Public Function F_Finanziario(ByRef C_Conto) As Boolean
        Dim rs As New ADODB.Recordset

        F_Finanziario = False
        On Error Resume Next
        If IsNt(C_Conto) Then Exit Function
        rs.Open("select * from conti where idconto = " & CDbl(C_Conto), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
        If rs.EOF = False Then
            If Not IsNt(rs.Fields("IdGruppi").Value) Then
                If rs.Fields("Idmastro").Value = 3 And rs.Fields("IdGruppi").Value Like "C.IV*" Then
                    ' Under On Error Resume Next, a failing condition lets execution fall into the
                    ' If body, so checking Err.Number keeps an error from being reported as True.
                    If Err.Number = 0 Then F_Finanziario = True
                End If
            End If
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' COUNT always returns exactly one row, so the EOF test passes whenever the query succeeds;
    ''' the result then depends on how IsNt treats the returned count.
    ''' </summary>
    Public Function F_EsisteSAD() As Boolean
        Dim Rs As ADODB.Recordset
        Rs = New ADODB.Recordset

        F_EsisteSAD = False
        On Error Resume Next
        Rs.Open("SELECT COUNT(idAutonumber) AS NumeroR FROM  DonazioniAperte", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
        If Rs.EOF = False Then
            If Not IsNt(Rs.Fields("NumeroR").Value) Then
                F_EsisteSAD = True
            End If
        End If
        Rs.Close()
    End Function

End Module
