' Runs setup steps when the accounting data is opened. It creates a Version table in the temporary
' database if missing and adds row id 1 with Version 3 when absent. It then calls a series of
' routines, deletes descrizione_buste_paga rows with a null description, and calls
' CreaQueryBilanci only when BilancioHQ cannot be opened.
Partial Module CreaViewes_14
    Dim Ssql As String
    Public Sub AggiornaApertura()
        NomeContabilità = "Partitadoppia"
        On Error Resume Next
        Apri_SCTemp()
        ' Under On Error Resume Next, a failed create is ignored when the table already exists.
        sql = "Create table Version (id int null, Version int not null default 1 )"
        EseguiSqlCommTmp(sql)
        With rrcd1
            .Open("select * from Version where id = 1", cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF Then
                .AddNew()
                .Fields("id").Value = 1
                .Fields("Version").Value = 3
                .Update()
            End If
            .Close()
        End With
        cn_temp.Close()
        Call CreaStampaSerieRegistrazionePd(1, 1, True, 1, 0, "Partitadoppia")
        Call Genera_Sp()
        Call Amend_Sp()
        On Error Resume Next
        UpdateTables()
        cn.Execute("delete from descrizione_buste_paga where description is null")
        Call CreaEstrattoContoClienti(F_DataEsercizio, "31/12/2025")
        Call CreaEstrattoContoFornitori(F_DataEsercizio, "31/12/2025")
        Call CreaEstrattoContoClienti(F_DataEsercizio, "31/12/2025")
        CreaTutte()

        ' Opening BilancioHQ successfully exits the Sub; an error jumps to L1.
        On Error GoTo L1
        rrcd1.Open("Select TOP 1 * from BilancioHQ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        On Error Resume Next
        rrcd1.Close()
        Exit Sub
L1:
        On Error Resume Next

        CreaQueryBilanci()

    End Sub
End Module
