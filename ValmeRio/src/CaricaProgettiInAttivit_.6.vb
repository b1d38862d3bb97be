' Fills the shared DateArray with a project's report dates: slot 0 gets the start date, and later
' slots get IdData values read from DateReport in period order.
Option Strict Off
Option Explicit On
Partial Module CaricaProgettiInAttività
    ' riempimento array date
    Sub Carica_Date_Array(ByRef idprogetto As Double, ByRef iddatestart As Date)
        TblOutput = "SELECT DateReport.ID, DateReport.IdData, DateReport.KindOfReport, DateReport.Periodo"
        TblOutput = TblOutput & "  FROM DateReport where datereport.id = "
        TblOutput = TblOutput & CStr(idprogetto)
        ' Only rows of kind 'Report' for this project id are selected.
        TblOutput = TblOutput & " AND DateReport.KindOfReport = " & "'Report'"
        TblOutput = TblOutput & "  ORDER BY  DateReport.ID, DateReport.KindOfReport,  DateReport.Periodo, DateReport.IdData"
        rrcd22.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
        ReDim DateArray(0)
        DateArray(0) = iddatestart
        ' F = 13 gives 14 slots (0 to 13); the loop fills slots 1 to 12, so slot 13 keeps its
        ' default.
        F = 13
        On Error Resume Next
        ReDim Preserve DateArray(F)
        'ridimensiono l'array alle date ridotte
        If rrcd22.EOF Then
            rrcd22.Close()
            Exit Sub
        End If
        Dim CONSt4 As Integer
        CONSt4 = F - 1
        For i = 1 To CONSt4
            ' Stringa ends up holding the id of the last row read.
            ApriDbSede.Stringa = rrcd22.Fields("id").Value
            DateArray(i) = rrcd22.Fields("iddata").Value
            rrcd22.MoveNext()
        Next
        rrcd22.Close()
    End Sub
End Module
