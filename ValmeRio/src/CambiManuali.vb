' Maintenance routines that run SQL through the shared ADO connection cn, building each statement
' in the shared string sql and passing failed ones to SalvaInTxtComando. They strip time-of-day
' from the dates in partitadoppia, rebuild the TassoCambio columns as Numeric(19,6), and recreate
' the per-machine CambiaDiretto tables named with the NomePc suffix. They also mark rows definito
' and refresh invoice dates, and read one transaction's rate. Manual rates are applied in a fixed
' order: UsaCambiMPManuale reads the project and its rates, then calls Applica_MPManuale once per
' rate, which calls ApplicaTassoCalcolatoX with the reciprocal rate.
Imports ADODB

Module CambiManuali
    ''' <summary>
    ''' Each statement runs under Resume Next, so a failing UPDATE or DELETE is skipped silently and
    ''' the next one still runs.
    ''' </summary>
    Public Sub AggiornaDateTime()
        On Error Resume Next
        ' Casting to Date drops the time, so a value at 14:30 is stored back as midnight of the
        ' same day; the WHERE keeps rows already at midnight out of the update.
        sql = " UPDATE  partitadoppia SET  DataTransazione =cast(DataTransazione as Date)"
        sql = sql & vbCrLf & " WHERE cast(DataTransazione as time) > '00:00'"
        cn.Execute(sql)
        sql = " UPDATE  partitadoppia SET  DataReport =cast(DataReport as Date)"
        sql = sql & vbCrLf & " WHERE cast(DataReport as time) > '00:00'"
        cn.Execute(sql)
        sql = " UPDATE  partitadoppia SET  DataFattura=cast(DataFattura as Date)"
        sql = sql & vbCrLf & " WHERE cast(DataFattura as time) > '00:00'"
        cn.Execute(sql)
        ' The trailing wildcard removes every CambiInfoEuro row whose IsoValuta starts with Eur,
        ' not only an exact match.
        sql = "Delete FROM CambiInfoEuro where IsoValuta like 'Eur%'"
        cn.Execute(sql)
    End Sub
    ''' <summary>
    ''' Rounds TassoCambio to 6 decimals into the helper column TassoS, recreates TassoCambio as
    ''' Numeric(19,6) and copies the values back, so 1.23456789 ends up as 1.234568. TassoS is kept
    ''' afterwards. In PartitaDoppiaExtra the column is dropped and re-added with no copy, so every
    ''' row there ends up with NULL.
    ''' </summary>
    Public Sub RipristinaColonnaTasso()
        On Error GoTo Trappola
        sql = "ALTER TABLE PartitaDoppia ADD  TassoS Numeric (19,6) NULL"
        cn.Execute(sql)
        sql = "UPDATE PartitaDoppia SET TassoS=Round(TassoCambio, 6)"
        ' This handler is active only around the copy because the next statement drops
        ' TassoCambio, and TassoS is then the only place the values remain.
        On Error GoTo TrappolaCopia
        cn.Execute(sql)
        On Error GoTo Trappola
        sql = "ALTER TABLE PartitaDoppia DROP Column TassoCambio"
        cn.Execute(sql)
        sql = "ALTER TABLE PartitaDoppia ADD  TassoCambio Numeric (19,6) NULL"
        cn.Execute(sql)
        sql = "UPDATE PartitaDoppia SET TassoCambio=TassoS"
        cn.Execute(sql)
        sql = "ALTER TABLE PartitaDoppiaExtra DROP Column TassoCambio"
        cn.Execute(sql)
        sql = "ALTER TABLE PartitaDoppiaExtra ADD  TassoCambio Numeric (19,6) NULL"
        cn.Execute(sql)
        Exit Sub
' A failed statement is logged and execution resumes at the next one, except a failed copy into
' TassoS, which is logged and ends the sub before the drop. If TassoS already exists,
' the ADD fails but the copy and rebuild still run.
Trappola:
        Call SalvaInTxtComando(sql)
        Resume Next
TrappolaCopia:
        Call SalvaInTxtComando(sql)
        Exit Sub
    End Sub
    ''' <summary>
    ''' Drops and recreates the two per-machine tables CambiaDiretto and CambiaDirettoReport,
    ''' suffixed with NomePc, so each machine name gets its own empty pair with identical columns.
    ''' </summary>
    Public Sub CreaNewTabellaCambi()
        On Error Resume Next
        ' The DROP runs under Resume Next because the table may not exist yet on a first run.
        sql = "DROP TABLE  CambiaDiretto" & NomePc
        cn.Execute(sql)
        On Error GoTo Trappola
        sql = "CREATE TABLE  CambiaDiretto" & NomePc & "("
        sql = sql & vbCrLf & " ID int NOT NULL  IDENTITY(1,1) "
        sql = sql & vbCrLf & " ,IdProgetto int NOT NULL  DEFAULT (0)"
        sql = sql & vbCrLf & " ,IdSede int NOT NULL  DEFAULT (0)"
        sql = sql & vbCrLf & " ,Inizio smalldatetime NULL"
        sql = sql & vbCrLf & " ,Fine smalldatetime NULL"
        sql = sql & vbCrLf & " ,IsoValuta nvarchar (10)  NULL"
        sql = sql & vbCrLf & " ,IsoValutaR nvarchar (10)  NULL"
        sql = sql & vbCrLf & " ,IdValuta int NULL"
        sql = sql & vbCrLf & " ,IdValutaR int NULL"
        sql = sql & vbCrLf & " ,Tasso Float NULL"
        sql = sql & vbCrLf & " ,TassoBase Float  NOT NULL  DEFAULT (0)"
        sql = sql & vbCrLf & " ,Dividi bit Not NULL  DEFAULT (1)"
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)

        ' From here failures are silent: a failed CREATE of the report table or the DELETE is not
        ' passed to SalvaInTxtComando.
        On Error Resume Next
        sql = "DROP TABLE   CambiaDirettoReport" & NomePc & ""
        cn.Execute(sql)
        sql = "CREATE TABLE   CambiaDirettoReport" & NomePc & "("
        sql = sql & vbCrLf & " ID int NOT NULL  IDENTITY(1,1) "
        sql = sql & vbCrLf & " ,IdProgetto int NOT NULL  DEFAULT (0)"
        sql = sql & vbCrLf & " ,IdSede int NOT NULL  DEFAULT (0)"
        sql = sql & vbCrLf & " ,Inizio smalldatetime NULL"
        sql = sql & vbCrLf & " ,Fine smalldatetime NULL"
        sql = sql & vbCrLf & " ,IsoValuta nvarchar (10)  NULL"
        sql = sql & vbCrLf & " ,IsoValutaR nvarchar (10)  NULL"
        sql = sql & vbCrLf & " ,IdValuta int NULL"
        sql = sql & vbCrLf & " ,IdValutaR int NULL"
        sql = sql & vbCrLf & " ,Tasso Float NULL"
        sql = sql & vbCrLf & " ,TassoBase Float  NOT NULL  DEFAULT (0)"
        sql = sql & vbCrLf & " ,Dividi bit Not NULL  DEFAULT (1)"
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)
        ' Without a wildcard, LIKE matches IsoValuta equal to Euro only. Rows whose Tasso is NULL
        ' are kept, because NOT (NULL = 1) is not true.
        sql = "Delete FROM CambiInfoEuro Where IsoValuta Like 'Euro' and NOT Tasso = 1"
        cn.Execute(sql)
        Exit Sub
' Shared by the first CREATE only; the failing statement is passed on and execution goes on with
' the next line.
Trappola:
        Call SalvaInTxtComando(sql)
        Resume Next
    End Sub
    ''' <summary>
    ''' Same rebuild as CreaNewTabellaCambi, plus the UseDDoc and UseDReport flags (default 1) on
    ''' both tables and on PartitaDoppia.
    ''' </summary>
    Public Sub CreaNewTabellaCambiPC()
        On Error Resume Next
        sql = "DROP TABLE  CambiaDiretto" & NomePc & ""
        cn.Execute(sql)
        On Error GoTo Trappola
        sql = "CREATE TABLE  CambiaDiretto" & NomePc & "("
        sql = sql & vbCrLf & " ID int NOT NULL  IDENTITY(1,1) "
        sql = sql & vbCrLf & " ,IdProgetto int NOT NULL  DEFAULT (0)"
        sql = sql & vbCrLf & " ,IdSede int NOT NULL  DEFAULT (0)"
        sql = sql & vbCrLf & " ,Inizio smalldatetime NULL"
        sql = sql & vbCrLf & " ,Fine smalldatetime NULL"
        sql = sql & vbCrLf & " ,IsoValuta nvarchar (10)  NULL"
        sql = sql & vbCrLf & " ,IsoValutaR nvarchar (10)  NULL"
        sql = sql & vbCrLf & " ,IdValuta int NULL"
        sql = sql & vbCrLf & " ,IdValutaR int NULL"
        sql = sql & vbCrLf & " ,Tasso Float NULL"
        sql = sql & vbCrLf & " ,TassoBase Float  NOT NULL  DEFAULT (0)"
        sql = sql & vbCrLf & " ,Dividi bit Not NULL  DEFAULT (1)"
        sql = sql & vbCrLf & " ,UseDDoc bit Not NULL  DEFAULT (1)"
        sql = sql & vbCrLf & " ,UseDReport  bit Not NULL  DEFAULT (1)"
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)

        ' The report table's DROP and CREATE and the DELETE below all run under Resume Next, so
        ' their failures are not passed to SalvaInTxtComando.
        On Error Resume Next
        sql = "DROP TABLE  CambiaDirettoReport" & NomePc & ""
        cn.Execute(sql)
        On Error Resume Next
        sql = "CREATE TABLE  CambiaDirettoReport" & NomePc & "("
        sql = sql & vbCrLf & " ID int NOT NULL  IDENTITY(1,1) "
        sql = sql & vbCrLf & " ,IdProgetto int NOT NULL  DEFAULT (0)"
        sql = sql & vbCrLf & " ,IdSede int NOT NULL  DEFAULT (0)"
        sql = sql & vbCrLf & " ,Inizio smalldatetime NULL"
        sql = sql & vbCrLf & " ,Fine smalldatetime NULL"
        sql = sql & vbCrLf & " ,IsoValuta nvarchar (10)  NULL"
        sql = sql & vbCrLf & " ,IsoValutaR nvarchar (10)  NULL"
        sql = sql & vbCrLf & " ,IdValuta int NULL"
        sql = sql & vbCrLf & " ,IdValutaR int NULL"
        sql = sql & vbCrLf & " ,Tasso Float NULL"
        sql = sql & vbCrLf & " ,TassoBase Float  NOT NULL  DEFAULT (0)"
        sql = sql & vbCrLf & " ,Dividi bit Not NULL  DEFAULT (1)"
        sql = sql & vbCrLf & " ,UseDDoc bit Not NULL  DEFAULT (1)"
        sql = sql & vbCrLf & " ,UseDReport  bit Not NULL  DEFAULT (1)"
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)
        sql = "Delete FROM CambiInfoEuro Where IsoValuta Like 'Euro' and NOT Tasso = 1"
        cn.Execute(sql)

        ' Adding a column that already exists fails and is skipped here, so the sub can be run
        ' again on a database that already has both columns.
        On Error Resume Next
        sql = "ALTER Table PartitaDoppia ADD "
        sql = sql & vbCrLf & " UseDDoc bit Not NULL  DEFAULT (1)"
        cn.Execute(sql)
        sql = "ALTER Table PartitaDoppia ADD "
        sql = sql & vbCrLf & " UseDReport  bit Not NULL  DEFAULT (1)"
        cn.Execute(sql)

        Exit Sub
Trappola:
        Call SalvaInTxtComando(sql)
        Resume Next
    End Sub


    ''' <summary>
    ''' Sets definito to 1 on every row whose transaction, matched by numerotransazione and idsede,
    ''' has any row with definito -1 or 1, then calls E_UpdateDataFattura.
    ''' </summary>
    Public Sub AggiornaDataFattura(C_Progetto As Double)
        On Error Resume Next
        sql = "update     partitadoppia set definito = 1 where exists (select definito from partitadoppia PP"
        sql = sql & vbCrLf & " where numerotransazione = partitadoppia.numerotransazione and idsede= partitadoppia.idsede and (definito = -1 OR  definito = 1))"
        ' The project filter is added only when IsNt reports C_Progetto as not empty. Otherwise rows
        ' of every project are updated.
        If IsNt(C_Progetto) = False Then
            ' These filters come after the closing parenthesis of EXISTS, so they limit the outer
            ' rows being updated, not the rows inside the subquery.
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " idprogettorendiconto = " & C_Progetto & ""
        End If
        sql = sql & vbCrLf & " and  "
        ' The comparison is strict, so rows dated exactly LaDataDef are left unchanged.
        sql = sql & vbCrLf & " datatransazione > " & StringaData(LaDataDef)
        Call EseguiSqlComm(sql)
        Call E_UpdateDataFattura()
    End Sub
    ''' <summary>
    ''' Runs only the E_UpdateDataFattura step, with no change to definito.
    ''' </summary>
    Public Sub AggiornaDataFatturaNull()
        On Error Resume Next
        Call E_UpdateDataFattura()
    End Sub
    ''' <summary>
    ''' Returns the TassoCambio of the first row matching the shared N_transizione and
    ''' Sede_Passaggio. It returns 1 when IsNt reports both keys, when no row matches, or when the
    ''' rate is NULL. If IsNt reports only one key, the query still runs with it.
    ''' </summary>
    Public Function F_Tasso() As Decimal
        Dim Jtasso As Decimal = 1
        If IsNt(N_transizione) And IsNt(Sede_Passaggio) Then
            F_Tasso = Jtasso
            Exit Function
        End If
        Dim rst As New Recordset
        With rst
            .Open("select * from partitadoppia where numerotransazione = " & N_transizione & " and idsede = " & Sede_Passaggio, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If IsNt(.Fields("TassoCambio").Value) = False Then Jtasso = .Fields("TassoCambio").Value
            End If
            .Close()
        End With
        F_Tasso = Jtasso
    End Function

    ''' <summary>
    ''' Resets Passo_attuale and hands one rate window to ApplicaTassoCalcolatoX as a reciprocal, so
    ''' a Tasso of 0.8 is passed as 1.25. The dates are passed twice, both as the window and as the
    ''' range.
    ''' </summary>
    Public Sub Applica_MPManuale(ByRef C_Valuta As Object, ByRef DataInizio As Object, ByRef DataFine As Object, ByRef Tasso As Object, ByRef Option5 As Boolean, ByRef DataF As Boolean, C_ValR As Boolean)
        Dim Testo As String
        Dim Data_F As Date
        Dim Data_I As Date
        Dim I As Integer
        Dim num_elementi As Integer
        Dim Ultima_Data As Date
        Dim rst10 As Boolean
        Dim TrovatoBVT As Boolean
        Dim OraInizio As Single
        Dim OraFine As Single

        Dim wTasso As Double
        Dim rst13 As Boolean
        Dim Errore As Boolean
        Dim Jtasso As Double
        Dim Multy As Boolean

        Passo_attuale = 0
        If IsNt(Tasso) = False Then Jtasso = 1 / Tasso
        ' When IsNt reports Jtasso, a rate of 1 is passed on instead.
        If IsNt(Jtasso) Then Jtasso = 1

        On Error GoTo errore_cambi_mpa_buon   'attento che se muore qui non esce piu'
        Call ApplicaTassoCalcolatoX(Id_Progetto, Jtasso, C_Valuta, DataInizio, DataFine, DataF, Option5, DataInizio, DataFine, C_ValR)
        'chiudo i rst rimasti aperti se mplich uccide una sub o function
        On Error Resume Next
        ' Under Resume Next, closing a recordset that is already closed does not stop the sub.
        rrcd13.Close()
        rrcd10.Close()
        rrcd30.Close()
        Exit Sub
        Resume Next
' The error is shown and execution resumes after the failing statement, so a failure inside
' ApplicaTassoCalcolatoX still reaches the closing lines.
errore_cambi_mpa_buon:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Reads the project's settings and report dates, then applies each of its exchange-rate
    ''' windows through Applica_MPManuale.
    ''' </summary>
    Public Sub UsaCambiMPManuale(ByRef Option5 As Boolean, ByRef DataF As Boolean)
        Dim DataNull(0) As Date
        Dim Ultima_Data As Date
        Dim Sede_Passaggio As Integer
        Dim Data_I As Date
        Dim Data_F As Date
        Dim num_elementi As Integer
        Dim i_i As Integer
        Call DataInizioElaborazione()
        On Error GoTo errore_CambiMPManuale
        rrcd0.Open("select * from progetti where id = " & Id_Progetto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' A NULL InfoEuro is written back as 0 so later reads see a value. This needs the
        ' pessimistic, updatable cursor opened above.
        If IsNt(rrcd0.Fields("InfoEuro").Value) = False Then
            InfoEuro = rrcd0.Fields("InfoEuro").Value
        Else
            rrcd0.Fields("InfoEuro").Value = 0
            rrcd0.Update()
            InfoEuro = False
        End If
        Sede_Passaggio = rrcd0.Fields("idsede").Value
        Data_I = rrcd0.Fields("IdDateStart").Value
        Data_F = rrcd0.Fields("IdDateProroga").Value
        Dim wUltimaDataReport As Date
        If IsNt(rrcd0.Fields("IdDataBilancio").Value) = False Then
            wUltimaDataReport = rrcd0.Fields("IdDataBilancio").Value
            ' DataDef is only moved later, never earlier: it takes IdDataBilancio when that date
            ' is after the current DataDef.
            If DataDef < wUltimaDataReport Then DataDef = rrcd0.Fields("IdDataBilancio").Value
        End If
        Tbloutput1 = "select IdData from datereport where id = " & Id_Progetto
        Tbloutput1 = Tbloutput1 & " and "
        Tbloutput1 = Tbloutput1 & " kindofreport like 'report'  "
        Tbloutput1 = Tbloutput1 & " and "
        Tbloutput1 = Tbloutput1 & " IdData  "
        Tbloutput1 = Tbloutput1 & " BETWEEN "
        Tbloutput1 = Tbloutput1 & StringaData(Data_I)
        Tbloutput1 = Tbloutput1 & " AND "
        Tbloutput1 = Tbloutput1 & StringaData(Data_F)
        Tbloutput1 = Tbloutput1 & " order by "
        Tbloutput1 = Tbloutput1 & " IdData "
        rrcd1.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd1.EOF Then
            ' The cursor goes to the last row so RecordCount covers every row, then MoveFirst goes
            ' back to read them in date order.
            rrcd1.MoveLast()
            num_elementi = rrcd1.RecordCount
            ' Slot 0 holds a fixed placeholder and slots 1 to n hold the report dates. For 3
            ' report dates, the array runs from 0 to 3.
            ReDim DataNull(num_elementi)
            DataNull(num_elementi) = Date.FromOADate(0)
            rrcd1.MoveFirst()
            num_elementi = 0
            DataNull(0) = DateSerial(2000, 1, 1)
            Do While Not rrcd1.EOF
                num_elementi = num_elementi + 1
                DataNull(num_elementi) = Date.FromOADate(0)
                DataNull(num_elementi) = rrcd1.Fields("iddata").Value
                rrcd1.MoveNext()
            Loop
        Else
            ' With no report dates, slots 0 and 1 both get the placeholder, slot 2 gets the zero
            ' date, and the count is treated as 1.
            num_elementi = 1
            ReDim DataNull(2)
            DataNull(2) = Date.FromOADate(0)
            DataNull(0) = DateSerial(2000, 1, 1)
            DataNull(1) = DateSerial(2000, 1, 1)
        End If
        i_i = num_elementi
        rrcd1.Close()
        If IsLd("cambi_applica") Then
            Cambi_applica.ProgressBar1.Visible = True
            Cambi_applica.ProgressBar1.Value = 0
        End If
        ' rrcd0 must be closed here because it is reopened below with the rate query, and an open
        ' recordset cannot be opened again.
        rrcd0.Close()
        'qui pianto il discorso tutto valute allineate
        'aggiorno solo le valute estere prorogando le date e valutando le partite per data,
        'per questo non devo lasciare le valute aperte agganciate
        sql = "select cambi.idValuta,inizio,fine,cambi.tasso"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " cambi "
        sql = sql & vbCrLf & " inner join partitadoppia"
        sql = sql & vbCrLf & " on partitadoppia.idprogettorendiconto = cambi.idprogetto"
        sql = sql & vbCrLf & " where partitadoppia.idprogettorendiconto = " & Id_Progetto
        ' The join matches on project only, so every cambi row of the project is returned as long
        ' as the project has any partitadoppia row with idValuta above 1001. GROUP BY collapses
        ' the duplicate rows the join produces, leaving one row per distinct rate window.
        sql = sql & vbCrLf & " and partitadoppia.idValuta> 1001"
        sql = sql & vbCrLf & " group by cambi.idValuta,inizio,fine,cambi.tasso "
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        On Error GoTo errore_CambiMPManuale
        Do While Not rrcd0.EOF
            Dim Der_valuta As Double
            Dim Data_iniziov As Date
            Dim Data_finev As Date
            Dim Tasso_Change As Double
            Der_valuta = rrcd0.Fields("IdValuta").Value
            Data_iniziov = rrcd0.Fields("Inizio").Value
            Data_finev = rrcd0.Fields("Fine").Value
            Tasso_Change = rrcd0.Fields("Tasso").Value
            ' Each window is applied with C_ValR set to True.
            Applica_MPManuale(Der_valuta, Data_iniziov, Data_finev, Tasso_Change, Option5, DataF, True)
            rrcd0.MoveNext()
        Loop
' Reached by falling out of the loop; closes the rate recordset and ends the sub.
errore_cambi_valore:
        On Error GoTo errore_CambiMPManuale
        rrcd0.Close()
        Exit Sub
        Resume errore_cambi_valore
' Any error shows its message and execution continues with the statement after the failing one.
errore_CambiMPManuale:
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Module
