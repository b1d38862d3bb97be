' Copies project archive rows into the output database and realigns them with a synchronisation
' source, and separately refreshes four columns of partitadoppia rows for one project and date
' range. Import_progettiarchivio first inserts, in one set-based statement, the source rows whose
' idprogetto is not yet in the output. It then opens CnS, walks the matching synchro rows and
' upserts each one through cn, drives the ImportaParziale progress bar, and logs the run through
' AggiornaSynchro. Both methods share the variables sql, Ssql, cn, CnS, rrcd0, rrcd1,
' Id_SedeGlobale and Id_sede.
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Partial Module ImportaInHq1

    ''' <summary>
    ''' Runs four UPDATE statements on cn, each copying one column from the DbSource partitadoppia
    ''' into the DbOut partitadoppia. Output rows are matched by ComodoAutonumbersede, idsedelocale,
    ''' numerotransazione and idsede, and only rows of project C_PrT whose Datareport lies in the
    ''' range are touched. For example, C_DatT of 1 March and C_DatTR of 31 March runs all four
    ''' updates, while the dates swapped returns without changes.
    ''' </summary>
    Private Sub AggiornaLggReportLocked(C_PrT As Double, C_DatT As Date, C_DatTR As Date, DbOut As String, DbSource As String)
        ' Because of this, a failing statement does not stop the next ones, and any error is
        ' dropped without notice.
        On Error Resume Next
        ' Equal dates are accepted and give a one-day range; only a start later than the end stops
        ' here.
        If C_DatT = C_DatTR Then
        Else
            If C_DatT > C_DatTR Then
                Exit Sub
            End If
        End If
        ' Nothing is updated when IsNt returns True for the project id.
        If IsNt(C_PrT) = True Then
            Exit Sub
        End If

        ' GROUP BY folds source rows that share the key and the same ReportLocked value into one
        ' row, so the scalar subquery yields a single value. Under SQL rules, an output row with
        ' no matching source row gets ReportLocked set to NULL.
        sql = "update " &
                " [" & DbOut & "].[dbo].[partitadoppia] "
        sql = sql &
                vbCrLf & " set ReportLocked = (Select ReportLocked  "
        sql = sql &
        vbCrLf & " From  [" & DbSource & "].[dbo].[partitadoppia] P "
        sql = sql &
        vbCrLf & " Where"
        sql = sql &
        vbCrLf & " P.ComodoAutonumbersede = [" & DbOut & "].[dbo].[partitadoppia].ComodoAutonumbersede "
        sql = sql &
        vbCrLf & " And P.idsedelocale = [" & DbOut & "].[dbo].[partitadoppia].idsedelocale "
        sql = sql &
        vbCrLf & " And P.numerotransazione = [" & DbOut & "].[dbo].[partitadoppia].numerotransazione "
        sql = sql &
        vbCrLf & " And P.idsede = [" & DbOut & "].[dbo].[partitadoppia].idsede "
        sql = sql &
        vbCrLf & " Group By "
        sql = sql &
        vbCrLf & " ReportLocked )"
        sql = sql &
        vbCrLf & "where "
        ' Rows missing either key column are skipped, since a NULL key could never equal a source
        ' row in the subquery.
        sql = sql &
        vbCrLf & " Not ComodoAutonumbersede Is null And Not idsedelocale Is null"
        ' The project id and both dates are concatenated into the text. BETWEEN includes both ends
        ' of the range.
        sql = sql &
            vbCrLf & " and idprogettorendiconto = " & C_PrT
        sql = sql &
            vbCrLf & "and Datareport between  " & StringaData(C_DatT)
        sql = sql &
            " AND " & StringaData(C_DatTR)
        cn.Execute(sql)

        ' Same matching and filter as the ReportLocked update, applied to IsoValuta.
        sql = "update " &
                " [" & DbOut & "].[dbo].[partitadoppia] "
        sql = sql &
                vbCrLf & " set IsoValuta = (Select IsoValuta  "
        sql = sql &
        vbCrLf & " From  [" & DbSource & "].[dbo].[partitadoppia] P "
        sql = sql &
        vbCrLf & " Where"
        sql = sql &
        vbCrLf & " P.ComodoAutonumbersede = [" & DbOut & "].[dbo].[partitadoppia].ComodoAutonumbersede "
        sql = sql &
        vbCrLf & " And P.idsedelocale = [" & DbOut & "].[dbo].[partitadoppia].idsedelocale "
        sql = sql &
        vbCrLf & " And P.numerotransazione = [" & DbOut & "].[dbo].[partitadoppia].numerotransazione "
        sql = sql &
        vbCrLf & " And P.idsede = [" & DbOut & "].[dbo].[partitadoppia].idsede "
        sql = sql &
        vbCrLf & " Group By "
        sql = sql &
        vbCrLf & " IsoValuta )"
        sql = sql &
        vbCrLf & "where "
        sql = sql &
        vbCrLf & " Not ComodoAutonumbersede Is null And Not idsedelocale Is null"
        sql = sql &
            vbCrLf & " and idprogettorendiconto = " & C_PrT
        sql = sql &
            vbCrLf & "and Datareport between  " & StringaData(C_DatT)
        sql = sql &
            " AND " & StringaData(C_DatTR)
        cn.Execute(sql)

        ' DareRendiconto also requires equal Eurodepositi and EuroPrelievi, so an output row whose
        ' amounts differ from every source row, or are NULL, receives NULL.
        sql = "update " &
                " [" & DbOut & "].[dbo].[partitadoppia] "
        sql = sql &
                vbCrLf & " set DareRendiconto = (Select DareRendiconto  "
        sql = sql &
        vbCrLf & " From  [" & DbSource & "].[dbo].[partitadoppia] P "
        sql = sql &
        vbCrLf & " Where"
        sql = sql &
        vbCrLf & " P.ComodoAutonumbersede = [" & DbOut & "].[dbo].[partitadoppia].ComodoAutonumbersede "
        sql = sql &
        vbCrLf & " And P.idsedelocale = [" & DbOut & "].[dbo].[partitadoppia].idsedelocale "
        sql = sql &
        vbCrLf & " And P.numerotransazione = [" & DbOut & "].[dbo].[partitadoppia].numerotransazione "
        sql = sql &
        vbCrLf & " And P.idsede = [" & DbOut & "].[dbo].[partitadoppia].idsede "
        sql = sql &
        vbCrLf & " And P.Eurodepositi = [" & DbOut & "].[dbo].[partitadoppia].Eurodepositi "
        sql = sql &
        vbCrLf & " And P.EuroPrelievi = [" & DbOut & "].[dbo].[partitadoppia].EuroPrelievi "
        sql = sql &
        vbCrLf & " Group By "
        ' The two amount columns are already fixed by the WHERE, so adding them to GROUP BY does
        ' not split the groups further.
        sql = sql &
        vbCrLf & " DareRendiconto ,P.Eurodepositi, P.EuroPrelievi )"
        sql = sql &
        vbCrLf & "where "
        sql = sql &
        vbCrLf & " Not ComodoAutonumbersede Is null And Not idsedelocale Is null"
        sql = sql &
            vbCrLf & " and idprogettorendiconto = " & C_PrT
        sql = sql &
            vbCrLf & "and Datareport between  " & StringaData(C_DatT)
        sql = sql &
            " AND " & StringaData(C_DatTR)
        cn.Execute(sql)

        ' Same amount-aware matching as DareRendiconto, applied to AvereRendiconto.
        sql = "update " &
                " [" & DbOut & "].[dbo].[partitadoppia] "
        sql = sql &
                vbCrLf & " set AvereRendiconto = (Select AvereRendiconto  "
        sql = sql &
        vbCrLf & " From  [" & DbSource & "].[dbo].[partitadoppia] P "
        sql = sql &
        vbCrLf & " Where"
        sql = sql &
        vbCrLf & " P.ComodoAutonumbersede = [" & DbOut & "].[dbo].[partitadoppia].ComodoAutonumbersede "
        sql = sql &
        vbCrLf & " And P.idsedelocale = [" & DbOut & "].[dbo].[partitadoppia].idsedelocale "
        sql = sql &
        vbCrLf & " And P.numerotransazione = [" & DbOut & "].[dbo].[partitadoppia].numerotransazione "
        sql = sql &
        vbCrLf & " And P.idsede = [" & DbOut & "].[dbo].[partitadoppia].idsede "
        sql = sql &
        vbCrLf & " And P.Eurodepositi = [" & DbOut & "].[dbo].[partitadoppia].Eurodepositi "
        sql = sql &
        vbCrLf & " And P.EuroPrelievi = [" & DbOut & "].[dbo].[partitadoppia].EuroPrelievi "
        sql = sql &
        vbCrLf & " Group By "
        sql = sql &
        vbCrLf & " AvereRendiconto,P.Eurodepositi, P.EuroPrelievi )"
        sql = sql &
        vbCrLf & "where "
        sql = sql &
        vbCrLf & " Not ComodoAutonumbersede Is null And Not idsedelocale Is null"
        sql = sql &
            vbCrLf & " and idprogettorendiconto = " & C_PrT
        sql = sql &
            vbCrLf & "and Datareport between  " & StringaData(C_DatT)
        sql = sql &
            " AND " & StringaData(C_DatTR)
        cn.Execute(sql)

    End Sub
    ''' <summary>
    ''' DbOut and DbSource are only read here, although they are passed ByRef.
    ''' </summary>
    Public Sub Import_progettiarchivio(ByRef DbOut As String, ByRef DbSource As String)
        Dim Contatore As Double
        Dim Ctrl As Double

        ' Every error goes to gesterr, which shows the message and resumes at the following
        ' statement, so one bad row does not end the import.
        On Error GoTo gesterr

        Err.Clear()
        'identifico la sede
        'stringa di acquisizione dati
        Ssql = ""
        ' The INSERT column list and the SELECT list below must keep the same order, because
        ' values are matched by position.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[progettiarchivio] ("
        Ssql = Ssql & vbCrLf & "idFinanziatore"
        Ssql = Ssql & vbCrLf & " ,Type"
        Ssql = Ssql & vbCrLf & " ,Number"
        Ssql = Ssql & vbCrLf & " ,LineaFinanziaria"
        Ssql = Ssql & vbCrLf & " ,AmmontareTotale"
        Ssql = Ssql & vbCrLf & " ,ContributoEF"
        Ssql = Ssql & vbCrLf & " ,IdDatePresentazione"
        Ssql = Ssql & vbCrLf & " ,IdDateContratto"
        Ssql = Ssql & vbCrLf & " ,IdDateStart"
        Ssql = Ssql & vbCrLf & " ,IdDateEnd"
        Ssql = Ssql & vbCrLf & " ,ProjectLocation"
        Ssql = Ssql & vbCrLf & " ,idSottoSettore"
        Ssql = Ssql & vbCrLf & " ,TipoProgetto"
        Ssql = Ssql & vbCrLf & " ,Obiettivi"
        Ssql = Ssql & vbCrLf & " ,Risultati"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdStato"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IdSede1"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,titoloprogetto"
        Ssql = Ssql & vbCrLf & " ,PartnersContribution"
        Ssql = Ssql & vbCrLf & " ,PercOng"
        Ssql = Ssql & vbCrLf & " ,ContributoONG"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "idFinanziatore"
        Ssql = Ssql & vbCrLf & " ,Type"
        Ssql = Ssql & vbCrLf & " ,Number"
        Ssql = Ssql & vbCrLf & " ,LineaFinanziaria"
        Ssql = Ssql & vbCrLf & " ,AmmontareTotale"
        Ssql = Ssql & vbCrLf & " ,ContributoEF"
        Ssql = Ssql & vbCrLf & " ,IdDatePresentazione"
        Ssql = Ssql & vbCrLf & " ,IdDateContratto"
        Ssql = Ssql & vbCrLf & " ,IdDateStart"
        Ssql = Ssql & vbCrLf & " ,IdDateEnd"
        Ssql = Ssql & vbCrLf & " ,ProjectLocation"
        Ssql = Ssql & vbCrLf & " ,idSottoSettore"
        Ssql = Ssql & vbCrLf & " ,TipoProgetto"
        Ssql = Ssql & vbCrLf & " ,Obiettivi"
        Ssql = Ssql & vbCrLf & " ,Risultati"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdStato"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IdSede1"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,titoloprogetto"
        Ssql = Ssql & vbCrLf & " ,PartnersContribution"
        Ssql = Ssql & vbCrLf & " ,PercOng"
        Ssql = Ssql & vbCrLf & " ,ContributoONG"
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[progettiarchivio]"
        Ssql = Ssql & vbCrLf & " where "
        ' Each optional filter ends with "and", so the NOT EXISTS clause can always follow; with
        ' neither filter, the WHERE holds only NOT EXISTS. With Id_SedeGlobale 1, only rows with
        ' idsedelocale greater than 1 are taken.
        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 "
            Ssql = Ssql & vbCrLf & " and "
        End If
        ' With Id_SedeGlobale 3 on a coordination sede and Id_sede 1, the clause reads
        ' "idsedelocale > 1 and not idsedelocale = 3 and NOT Exists(...)".
        If F_Coordinamento(Id_SedeGlobale) And Id_SedeGlobale <> Id_sede Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            Ssql = Ssql & vbCrLf & " and "
        End If

        ' Skipping every idprogetto already present in the output lets the insert run again
        ' without duplicating projects.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select idprogetto  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[progettiarchivio]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " idprogetto = [" & DbSource & "].[dbo].[progettiarchivio].idprogetto"
        Ssql = Ssql & vbCrLf & ")"

        ' The built statement is handed to CreaEseguiSpImport for execution.
        CreaEseguiSpImport(Ssql)

        'imposto la stringa sql
        CnS.Open(StringaSynchro)

        ' The second pass reads the synchro source through CnS with the same sede filters, and
        ' then updates rows that already existed as well as inserting new ones.
        Ssql = "select * from progettiarchivio"
        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 "

        End If
        If F_Coordinamento(Id_SedeGlobale) And Id_SedeGlobale <> Id_sede Then
            ' The joining word depends on whether the Id_SedeGlobale = 1 branch already opened the
            ' WHERE.
            Ssql = Ssql & vbCrLf & If(Id_SedeGlobale = 1, " and", " where") & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale

        End If

        'apro il recordset
        rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        'imposto la progress bar
        If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "progettiarchivio"
            ImportaParziale.Refresh()

            ImportaParziale.ProgressBar1.Visible = True

            ' Moving to the last record before reading RecordCount gives the keyset cursor a
            ' complete count. Ctrl is the bar step per record, so a Maximum of 100 with 40 records
            ' gives 2.5.
            rrcd0.MoveLast()

            Ctrl = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount

            Contatore = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = Contatore
        End If

        ' Checking State stops the loop when the Open above failed and the error handler resumed
        ' past it.
        While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd0.EOF = False
            'controllo se esiste, altrimenti lo aggiungo
            'allineo
            Ssql = "select * from "
            Ssql = Ssql & vbCrLf & " progettiarchivio"
            Ssql = Ssql & vbCrLf & " where "
            ' idprogetto is concatenated unquoted, so it is treated as a numeric key.
            Ssql = Ssql & vbCrLf & " idprogetto = " & rrcd0.Fields("idprogetto").Value

            ' The target is opened on cn, the output connection, while rows are read from CnS. An
            ' empty result means the project is new and is added; otherwise the existing row is
            ' overwritten field by field.
            rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd1.EOF Then
                rrcd1.AddNew()
            End If
            rrcd1.Fields("Idfinanziatore").Value = rrcd0.Fields("Idfinanziatore").Value
            rrcd1.Fields("Type").Value = rrcd0.Fields("Type").Value
            rrcd1.Fields("Number").Value = rrcd0.Fields("Number").Value
            rrcd1.Fields("LineaFinanziaria").Value = rrcd0.Fields("LineaFinanziaria").Value
            rrcd1.Fields("AmmontareTotale").Value = rrcd0.Fields("AmmontareTotale").Value
            rrcd1.Fields("ContributoEF").Value = rrcd0.Fields("ContributoEF").Value
            rrcd1.Fields("IdDatePresentazione").Value = rrcd0.Fields("IdDatePresentazione").Value
            rrcd1.Fields("IdDateContratto").Value = rrcd0.Fields("IdDateContratto").Value
            rrcd1.Fields("iddatestart").Value = rrcd0.Fields("iddatestart").Value
            rrcd1.Fields("IdDateEnd").Value = rrcd0.Fields("IdDateEnd").Value
            rrcd1.Fields("ProjectLocation").Value = rrcd0.Fields("ProjectLocation").Value
            rrcd1.Fields("idSottoSettore").Value = rrcd0.Fields("idSottoSettore").Value
            rrcd1.Fields("TipoProgetto").Value = rrcd0.Fields("TipoProgetto").Value
            rrcd1.Fields("Obiettivi").Value = rrcd0.Fields("Obiettivi").Value
            rrcd1.Fields("Risultati").Value = rrcd0.Fields("Risultati").Value
            rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
            rrcd1.Fields("IdStato").Value = rrcd0.Fields("IdStato").Value
            rrcd1.Fields("NumeroTransazione").Value = rrcd0.Fields("NumeroTransazione").Value
            rrcd1.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
            rrcd1.Fields("IdSede1").Value = rrcd0.Fields("IdSede1").Value
            rrcd1.Fields("Description").Value = rrcd0.Fields("Description").Value

            rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
            rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
            rrcd1.Fields("titoloprogetto").Value = rrcd0.Fields("titoloprogetto").Value
            rrcd1.Fields("PartnersContribution").Value = rrcd0.Fields("PartnersContribution").Value

            rrcd1.Fields("PercOng").Value = rrcd0.Fields("PercOng").Value
            rrcd1.Fields("ContributoONG").Value = rrcd0.Fields("ContributoONG").Value

            rrcd1.Update()
            ' If Update failed and the handler resumed here, the pending edit is cancelled so that
            ' Close and the next row start from a clean recordset.
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()

            ' Restarts the bar at zero rather than letting Value pass Maximum through accumulated
            ' rounding of the Double step.
            If Contatore + Ctrl > ImportaParziale.ProgressBar1.Maximum Then
                Contatore = 0
            End If

            Contatore = Contatore + Ctrl

            ImportaParziale.ProgressBar1.Value = Contatore

            rrcd0.MoveNext()
        End While

        ' The recordset and CnS are closed before the log entry is written, so the next call can
        ' open CnS again.
        rrcd0.Close()
        CnS.Close()

        'qui chiudo i log dell'import
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Progetti - Archivio storico", "")

        ' Keeps the normal path out of the error handler below.
        Exit Sub

gesterr:
        MsgBox(Err.Description)
        ' Resume Next continues with the statement after the one that failed, so the import
        ' carries on after the message.
        Resume Next
    End Sub

End Module
