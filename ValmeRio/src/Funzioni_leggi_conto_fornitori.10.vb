' Looks up account ids configured in TabellaContiUtili and hands out the next number from a
' counter row in tabellariba. Every function puts its query in the shared sql variable and opens
' it on the shared connection cn, so each call overwrites that text. The lookup functions each
' read one column, IdConto or IdConto1, of one fixed row. They swallow errors and return 0 when
' the value is null or cannot be read. Only the counter function lets errors reach its caller.
' Rows 91, 92, 97 and 98 each serve two functions, one reading IdConto and the other IdConto1.
Partial Module Funzioni_leggi_conto_fornitori

    ''' <summary>
    ''' Returns the next value of the counter in tabellariba row 7. The stored Valore is raised by
    ''' one and written back, and that new value is returned: for a stored 41 the row becomes 42 and
    ''' the caller gets 42. Each call uses up a number even if the caller never uses it.
    ''' </summary>
    Function F_NumeroDistAntF() As Integer

        Dim rs As New ADODB.Recordset

        sql = "select * from tabellariba where id = 7"

        ' The keyset cursor with a pessimistic lock lets this row be changed and written back
        ' through the recordset. A missing row 7, a failed open or a failed update still goes to
        ' the caller.
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        Try
            ' The read, the increment and the write all go through the same locked recordset row,
            ' so the new value is computed from the value that is then stored.
            rs!Valore = rs!Valore + 1
            rs.Update()

            ' The new Valore is converted to Integer on return. If the stored value is beyond the
            ' Integer range, this assignment fails after Update has already saved the row, and the
            ' caller gets that error.
            F_NumeroDistAntF = rs!Valore
        Catch
            ' An edit left pending after a failed Update is cancelled before the Finally block
            ' closes the recordset. The original error is then rethrown unchanged.
            If rs.EditMode <> ADODB.EditModeEnum.adEditNone Then rs.CancelUpdate()
            Throw
        Finally
            rs.Close()
        End Try
        ' Reached only when no exception escaped the Try block.
        rs = Nothing
    End Function

    ''' <summary>
    ''' Returns the IdConto of TabellaContiUtili row 90, or 0 when that column is null.
    ''' </summary>
    Function F_DebitoVDonor() As Double

        ' A missing row, a failed open or a failed read raises nothing here. The function result
        ' starts at 0 and no assignment to it succeeds, so the caller sees 0, the same value as
        ' for a null column.
        On Error Resume Next

        Dim rs As New ADODB.Recordset
        sql = "SELECT IdConto FROM TabellaContiUtili where id =90"
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' A null IdConto is reported as 0, so callers cannot tell an unset account from a missing
        ' row.
        If Not IsDBNull(rs!IdConto) Then
            F_DebitoVDonor = rs!IdConto
        Else
            F_DebitoVDonor = 0
        End If
        ' Close runs on every path. If Open failed, the error from Close is skipped as well.
        rs.Close()
        rs = Nothing
    End Function
    ''' <summary>
    ''' Same lookup as F_DebitoVDonor, on IdConto of row 91. F_CostiLocoDaRip reads IdConto1 of this
    ''' same row.
    ''' </summary>
    Function F_CreditoVDonor() As Double

        On Error Resume Next

        Dim rs As New ADODB.Recordset
        sql = "SELECT IdConto FROM TabellaContiUtili where id =91"
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not IsDBNull(rs!IdConto) Then
            F_CreditoVDonor = rs!IdConto
        Else
            F_CreditoVDonor = 0
        End If
        rs.Close()
        rs = Nothing
    End Function
    ''' <summary>
    ''' Reads IdConto of row 92. F_CostiItaliaDaRip reads IdConto1 of the same row.
    ''' </summary>
    Function F_CreditoVONG() As Double

        On Error Resume Next

        Dim rs As New ADODB.Recordset
        sql = "SELECT IdConto FROM TabellaContiUtili where id =92"
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not IsDBNull(rs!IdConto) Then
            F_CreditoVONG = rs!IdConto
        Else
            F_CreditoVONG = 0
        End If
        rs.Close()
        rs = Nothing
    End Function
    ''' <summary>
    ''' Reads IdConto of row 93. All the lookups on rows 90 to 96 use the IdConto column.
    ''' </summary>
    Function F_ProventiApportoDonor() As Double

        On Error Resume Next

        Dim rs As New ADODB.Recordset
        sql = "SELECT IdConto FROM TabellaContiUtili where id =93"
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not IsDBNull(rs!IdConto) Then
            F_ProventiApportoDonor = rs!IdConto
        Else
            F_ProventiApportoDonor = 0
        End If
        rs.Close()
        rs = Nothing
    End Function
    Function F_ProventiApportoCofin() As Double

        On Error Resume Next

        Dim rs As New ADODB.Recordset
        sql = "SELECT IdConto FROM TabellaContiUtili where id =94"
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not IsDBNull(rs!IdConto) Then
            F_ProventiApportoCofin = rs!IdConto
        Else
            F_ProventiApportoCofin = 0
        End If
        rs.Close()
        rs = Nothing
    End Function
    ''' <summary>
    ''' Reads IdConto of row 95 and returns 0 for a null value or any error.
    ''' </summary>
    Function F_ProventiPL() As Double

        On Error Resume Next

        Dim rs As New ADODB.Recordset
        sql = "SELECT IdConto FROM TabellaContiUtili where id =95"
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not IsDBNull(rs!IdConto) Then
            F_ProventiPL = rs!IdConto
        Else
            F_ProventiPL = 0
        End If
        rs.Close()
        rs = Nothing
    End Function
    Function F_ProventiApportoOngForfait() As Double

        On Error Resume Next

        Dim rs As New ADODB.Recordset
        sql = "SELECT IdConto FROM TabellaContiUtili where id =96"
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not IsDBNull(rs!IdConto) Then
            F_ProventiApportoOngForfait = rs!IdConto
        Else
            F_ProventiApportoOngForfait = 0
        End If
        rs.Close()
        rs = Nothing
    End Function
    ''' <summary>
    ''' From here on, most lookups read IdConto1 instead of IdConto. Row 97's IdConto is returned by
    ''' F_ProgettoRisultatoEsercizio, so each column of this row feeds a different function.
    ''' </summary>
    Function F_PdcOH() As Double

        On Error Resume Next

        Dim rs As New ADODB.Recordset
        sql = "SELECT IdConto1 FROM TabellaContiUtili where id =97"
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not IsDBNull(rs!IdConto1) Then
            F_PdcOH = rs!IdConto1
        Else
            F_PdcOH = 0
        End If
        rs.Close()
        rs = Nothing
    End Function
    ''' <summary>
    ''' Reads IdConto1 of row 98. The IdConto of the same row is returned by F_RecuperoDaProgetti.
    ''' </summary>
    Function F_PdcChiusureProgetti() As Double

        On Error Resume Next

        Dim rs As New ADODB.Recordset
        sql = "SELECT IdConto1 FROM TabellaContiUtili where id =98"
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not IsDBNull(rs!IdConto1) Then
            F_PdcChiusureProgetti = rs!IdConto1
        Else
            F_PdcChiusureProgetti = 0
        End If
        rs.Close()
        rs = Nothing
    End Function
    Function F_PdcGcTraProgetti() As Double

        On Error Resume Next

        Dim rs As New ADODB.Recordset
        sql = "SELECT IdConto1 FROM TabellaContiUtili where id =99"
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not IsDBNull(rs!IdConto1) Then
            F_PdcGcTraProgetti = rs!IdConto1
        Else
            F_PdcGcTraProgetti = 0
        End If
        rs.Close()
        rs = Nothing
    End Function
    ''' <summary>
    ''' Rows 100 to 106 are each read only through IdConto1, one function per row.
    ''' </summary>
    Function F_SopravvAttive() As Double

        On Error Resume Next

        Dim rs As New ADODB.Recordset
        sql = "SELECT IdConto1 FROM TabellaContiUtili where id =100"
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not IsDBNull(rs!IdConto1) Then
            F_SopravvAttive = rs!IdConto1
        Else
            F_SopravvAttive = 0
        End If
        rs.Close()
        rs = Nothing
    End Function
    Function F_PdCSopravvPassive() As Double

        On Error Resume Next

        Dim rs As New ADODB.Recordset
        sql = "SELECT IdConto1 FROM TabellaContiUtili where id =101"
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not IsDBNull(rs!IdConto1) Then
            F_PdCSopravvPassive = rs!IdConto1
        Else
            F_PdCSopravvPassive = 0
        End If
        rs.Close()
        rs = Nothing
    End Function
    ''' <summary>
    ''' Rows 17, 18, 19 and 27 are read out of numeric order by this and the next three lookups.
    ''' Only the id in each query links a function to its row.
    ''' </summary>
    Function F_PdcArrotondamento() As Double

        On Error Resume Next

        Dim rs As New ADODB.Recordset
        sql = "SELECT IdConto1 FROM TabellaContiUtili where id =17"
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not IsDBNull(rs!IdConto1) Then
            F_PdcArrotondamento = rs!IdConto1
        Else
            F_PdcArrotondamento = 0
        End If
        rs.Close()
        rs = Nothing
    End Function
    ''' <summary>
    ''' Reads IdConto1 of row 27.
    ''' </summary>
    Function F_PdcDiffCambioNR() As Double

        On Error Resume Next

        Dim rs As New ADODB.Recordset
        sql = "SELECT IdConto1 FROM TabellaContiUtili where id =27"
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not IsDBNull(rs!IdConto1) Then
            F_PdcDiffCambioNR = rs!IdConto1
        Else
            F_PdcDiffCambioNR = 0
        End If
        rs.Close()
        rs = Nothing
    End Function
    Function F_PdcDiffCambi() As Double

        On Error Resume Next

        Dim rs As New ADODB.Recordset
        sql = "SELECT IdConto1 FROM TabellaContiUtili where id =19"
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not IsDBNull(rs!IdConto1) Then
            F_PdcDiffCambi = rs!IdConto1
        Else
            F_PdcDiffCambi = 0
        End If
        rs.Close()
        rs = Nothing
    End Function
    ''' <summary>
    ''' Reads IdConto1 of row 18. Row 19 is read by F_PdcDiffCambi above.
    ''' </summary>
    Function F_PdcDiffCambiAttive() As Double

        On Error Resume Next

        Dim rs As New ADODB.Recordset
        sql = "SELECT IdConto1 FROM TabellaContiUtili where id =18"
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not IsDBNull(rs!IdConto1) Then
            F_PdcDiffCambiAttive = rs!IdConto1
        Else
            F_PdcDiffCambiAttive = 0
        End If
        rs.Close()
        rs = Nothing
    End Function
    Function F_PdCAltreSopravvAttive() As Double

        On Error Resume Next

        Dim rs As New ADODB.Recordset
        sql = "SELECT IdConto1 FROM TabellaContiUtili where id =102"
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not IsDBNull(rs!IdConto1) Then
            F_PdCAltreSopravvAttive = rs!IdConto1
        Else
            F_PdCAltreSopravvAttive = 0
        End If
        rs.Close()
        rs = Nothing
    End Function
    Function F_PdCArrotPassivi() As Double

        On Error Resume Next

        Dim rs As New ADODB.Recordset
        sql = "SELECT IdConto1 FROM TabellaContiUtili where id =103"
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not IsDBNull(rs!IdConto1) Then
            F_PdCArrotPassivi = rs!IdConto1
        Else
            F_PdCArrotPassivi = 0
        End If
        rs.Close()
        rs = Nothing
    End Function
    ''' <summary>
    ''' Row 106 is read here, before rows 104 and 105. The ids, not the order of the functions,
    ''' decide which row each one returns.
    ''' </summary>
    Function F_PdCPrestitoStaf() As Double

        On Error Resume Next

        Dim rs As New ADODB.Recordset
        sql = "SELECT IdConto1 FROM TabellaContiUtili where id =106"
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not IsDBNull(rs!IdConto1) Then
            F_PdCPrestitoStaf = rs!IdConto1
        Else
            F_PdCPrestitoStaf = 0
        End If
        rs.Close()
        rs = Nothing
    End Function
    Function F_PdCCostiSC() As Double

        On Error Resume Next

        Dim rs As New ADODB.Recordset
        sql = "SELECT IdConto1 FROM TabellaContiUtili where id =104"
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not IsDBNull(rs!IdConto1) Then
            F_PdCCostiSC = rs!IdConto1
        Else
            F_PdCCostiSC = 0
        End If
        rs.Close()
        rs = Nothing
    End Function
    Function F_PdCSpesedaAllocare() As Double

        On Error Resume Next

        Dim rs As New ADODB.Recordset
        sql = "SELECT IdConto1 FROM TabellaContiUtili where id =105"
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not IsDBNull(rs!IdConto1) Then
            F_PdCSpesedaAllocare = rs!IdConto1
        Else
            F_PdCSpesedaAllocare = 0
        End If
        rs.Close()
        rs = Nothing
    End Function
    ''' <summary>
    ''' Reads IdConto1 of row 91. Its IdConto column is returned by F_CreditoVDonor, so changing one
    ''' column does not affect the other function.
    ''' </summary>
    Function F_CostiLocoDaRip() As Double

        On Error Resume Next

        Dim rs As New ADODB.Recordset
        sql = "SELECT IdConto1 FROM TabellaContiUtili where id =91"
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not IsDBNull(rs!IdConto1) Then
            F_CostiLocoDaRip = rs!IdConto1
        Else
            F_CostiLocoDaRip = 0
        End If
        rs.Close()
        rs = Nothing
    End Function
    ''' <summary>
    ''' Reads IdConto1 of row 92, whose IdConto is returned by F_CreditoVONG.
    ''' </summary>
    Function F_CostiItaliaDaRip() As Double

        On Error Resume Next

        Dim rs As New ADODB.Recordset
        sql = "SELECT IdConto1 FROM TabellaContiUtili where id =92"
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not IsDBNull(rs!IdConto1) Then
            F_CostiItaliaDaRip = rs!IdConto1
        Else
            F_CostiItaliaDaRip = 0
        End If
        rs.Close()
        rs = Nothing
    End Function
    ''' <summary>
    ''' Reads IdConto of row 97, whose IdConto1 is returned by F_PdcOH.
    ''' </summary>
    Function F_ProgettoRisultatoEsercizio() As Double

        On Error Resume Next

        Dim rs As New ADODB.Recordset
        sql = "SELECT IdConto FROM TabellaContiUtili where id =97"
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not IsDBNull(rs!IdConto) Then
            F_ProgettoRisultatoEsercizio = rs!IdConto
        Else
            F_ProgettoRisultatoEsercizio = 0
        End If
        rs.Close()
        rs = Nothing
    End Function
    ''' <summary>
    ''' Reads IdConto of row 98, whose IdConto1 is returned by F_PdcChiusureProgetti. As with every
    ''' lookup here, an error or a null gives 0.
    ''' </summary>
    Function F_RecuperoDaProgetti() As Double

        On Error Resume Next

        Dim rs As New ADODB.Recordset
        sql = "SELECT IdConto FROM TabellaContiUtili where id =98"
        rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not IsDBNull(rs!IdConto) Then
            F_RecuperoDaProgetti = rs!IdConto
        Else
            F_RecuperoDaProgetti = 0
        End If
        rs.Close()
        rs = Nothing
    End Function
End Module
