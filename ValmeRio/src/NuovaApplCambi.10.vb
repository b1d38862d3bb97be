Partial Module NuovaApplCambi
    Public Sub EsportaCambiFissiPR()
        Dim a_Path As String
        ' The workbook path is built in the temp folder and passed to GetExcel, then a_Path is
        ' reused to hold the sheet name given to FocusSheet.
        a_Path = NomeFolderTemp & "\ExpForm.xlsx"
        GetExcel(a_Path)
        a_Path = "ExpForm"
        FocusSheet(a_Path)

        sql = " SELECT "
        sql = sql & vbCrLf & " PR.TitoloBreve AS Proj"
        sql = sql & vbCrLf & " , PR.IdDateStart AS BeginPro"
        sql = sql & vbCrLf & " , PR.IdDateProroga AS EndPro"
        sql = sql & vbCrLf & " , V2.Descrizione AS CurrReport"
        sql = sql & vbCrLf & " , V1.Descrizione AS Curr"
        sql = sql & vbCrLf & " , CF.Inizio"
        sql = sql & vbCrLf & " , CF.Fine"
        sql = sql & vbCrLf & " , CF.Tasso"
        sql = sql & vbCrLf & " , CF.Dividi"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " CambiFissi AS CF "
        sql = sql & vbCrLf & " INNER JOIN progetti AS PR ON CF.IdProgetto = PR.ID "
        sql = sql & vbCrLf & " INNER JOIN valute AS V1 ON CF.IdValuta = V1.Id "
        sql = sql & vbCrLf & " INNER JOIN valute AS V2 ON CF.IdValutaReport = V2.Id"
        sql = sql & vbCrLf & " WHERE "

        ' Rows qualify when the project's extended end date falls after Id_DataBilancio, or when
        ' partitadoppia holds any row for the project; the outer parentheses keep both branches
        ' together so a later AND applies to both.
        sql = sql & vbCrLf & " ((PR.IdDateProroga >" & StringaData(Id_DataBilancio) & " ) "
        sql = sql & vbCrLf & " OR"
        sql = sql & vbCrLf & " EXISTS"
        sql = sql & vbCrLf & "     (SELECT        IdProgetto"
        sql = sql & vbCrLf & "       FROM          partitadoppia"
        sql = sql & vbCrLf & "       WHERE        (IdProgetto = PR.ID)))"

        ' The single-project filter is appended only when IsNt returns False for Id_Progetto.
        If IsNt(Id_Progetto) = False Then
            sql = sql & vbCrLf & " AND PR.Id =" & Id_Progetto
        End If
        sql = sql & vbCrLf & " ORDER BY "
        sql = sql & vbCrLf & " BeginPro"
        sql = sql & vbCrLf & " , Proj"
        sql = sql & vbCrLf & " , CurrReport"
        sql = sql & vbCrLf & " , Curr"
        sql = sql & vbCrLf & " , CF.Inizio "

        With rrcd1
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' The query runs here only to copy its column aliases into row 1 as headers; with no
            ' rows, row 1 stays blank.
            If Not .EOF Then
                For i = 0 To .Fields.Count - 1
                    MyXl.Application.Cells(1, i + 1).Value = .Fields(i).Name
                Next
            End If
            .Close()
        End With
        ' ExportRsetInXls gets the same query text and is passed A2, so its output starts directly
        ' under the header row.
        ExportRsetInXls("A2", sql)
    End Sub
End Module
