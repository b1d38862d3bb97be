' Prepares a local database (cn) and a per-PC synchronization database for a partial import, then
' offers two on-demand imports through its buttons. When the form is shown, it rebuilds a per-PC
' temp table with the latest transaction of each site from both databases. It then copies counter
' and balance-date settings from the synchronization side into the local one, prunes contacts of
' other sites that nothing references, and imports contacts only when regroup tables point to
' missing ones. Button1 clears old local partitadoppia rows month by month before importing
' balances, and Button2 imports sites, base tables and contacts. All handlers share module-level
' connections (cn, cn_Synchro, cnn) and recordsets (rrcd0, rrcd1, rrcd2), opening and closing them
' themselves, and mostly continue past errors either silently or after a message box.
Partial Friend Class ImportaParziale
	Inherits System.Windows.Forms.Form

	Private Sub ImportaParziale_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        On Error Resume Next
		TraduciFormImportaParziale()
        ' The synchronization database name depends on NomePc, so each PC works on its own copy;
        ' later queries name it both through NomeDbSynchro and through the literal CogeDatiSynchro
        ' prefix.
        NomeDbSynchro = "CogeDatiSynchro" & NomePc

        Id_DataEsercizio = F_DataEsercizio()

        cn_Synchro.Open(StringaSynchro)
        On Error Resume Next

        ' The table is dropped under Resume Next so a missing table does not stop the handler,
        ' then recreated empty with an identity id; its name also carries NomePc.
        sql = "drop table [TempDatePD" & NomePc & "]"
        cn.Execute(sql)
        sql = "CREATE TABLE [TempDatePD" & NomePc & "] ("
        sql = sql & vbNewLine & "  [id] int NOT NULL identity(1,1)"
        sql = sql & vbNewLine & " , [Source] Nvarchar(10)  NULL "
        sql = sql & vbNewLine & " , [idSede] int  NULL "
        sql = sql & vbNewLine & " , [NumeroTransazione] int  NULL "
        sql = sql & vbNewLine & " , [Data] DateTime Null "
        sql = sql & vbNewLine & " )"
        cn.Execute(sql)

        On Error Resume Next
		AlterTable4EtsSynchro()

		CaricaBudgetSynchro()
        On Error GoTo L1

        ' The checkbox starts unchecked and is checked if PrevaleLoco is true for IdSource in
        ' either the synchronization or the local ProgettiPrevalenza; the second query can only
        ' set it, never clear it.
        CheckBox1.CheckState = System.Windows.Forms.CheckState.Unchecked
        With rrcd1
            sql = "select * from ProgettiPrevalenza where idsede=" & IdSource
            .Open(sql, cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If .Fields("PrevaleLoco").Value Then
                    CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
                End If
            End If
            .Close()
        End With

        On Error GoTo L1

        With rrcd1
            sql = "select * from ProgettiPrevalenza where idsede=" & IdSource
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If .Fields("PrevaleLoco").Value Then
                    CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
                End If
            End If
            .Close()
        End With

        ' Removes AreaBilOng rows whose idconto has no Conti row, first on the synchronization
        ' connection and then on the local one.
        sql = " delete "
        sql = sql & vbNewLine & "FROM AreaBilOng"
        sql = sql & vbNewLine & "WHERE   not exists (select idconto FROM  Conti  where idconto=AreaBilOng.idconto)"
        cn_Synchro.Execute(sql)
        cn_Synchro.Close()

        sql = " delete "
        sql = sql & vbNewLine & "FROM AreaBilOng"
        sql = sql & vbNewLine & "WHERE   not exists (select idconto FROM  Conti  where idconto=AreaBilOng.idconto)"
        cn.Execute(sql)

        ' Two snapshots go into the temp table: rows tagged 'Source' come from the synchronization
        ' partitadoppia and rows tagged 'Output' from the local one. Each row holds one idSede,
        ' and the maximum transaction number and maximum date are computed independently, so they
        ' may come from different rows.
        sql = "INSERT INTO [TempDatePD" & NomePc & "] ("
        sql = sql & vbNewLine & "  Source "
        sql = sql & vbNewLine & " , idSede  "
        sql = sql & vbNewLine & " , NumeroTransazione  "
        sql = sql & vbNewLine & " , Data "
        sql = sql & vbNewLine & " )"
        sql = sql & vbNewLine & " SELECT"
        sql = sql & vbNewLine & " 'Source' as Source "
        sql = sql & vbNewLine & " , idSede  "
        sql = sql & vbNewLine & " , MAX(NumeroTransazione)  "
        sql = sql & vbNewLine & " , MAX(DataTransazione) as data "
        sql = sql & vbNewLine & " FROM "
        sql = sql & vbNewLine & " [CogeDatiSynchro" & NomePc & "].[dbo].[partitadoppia]"
        sql = sql & vbNewLine & " GROUP BY"
        sql = sql & vbNewLine & " idSede  "
        cn.Execute(sql)

        sql = "INSERT INTO [TempDatePD" & NomePc & "] ("
        sql = sql & vbNewLine & "  Source "
        sql = sql & vbNewLine & " , idSede  "
        sql = sql & vbNewLine & " , NumeroTransazione  "
        sql = sql & vbNewLine & " , Data "
        sql = sql & vbNewLine & " )"
        sql = sql & vbNewLine & " SELECT"
        sql = sql & vbNewLine & " 'Output' as Source "
        sql = sql & vbNewLine & " , idSede  "
        sql = sql & vbNewLine & " , MAX(NumeroTransazione)  "
        sql = sql & vbNewLine & " , MAX(DataTransazione) as data "
        sql = sql & vbNewLine & " FROM "
        sql = sql & vbNewLine & " partitadoppia"
        sql = sql & vbNewLine & " GROUP BY"
        sql = sql & vbNewLine & " idSede  "
        cn.Execute(sql)

        On Error Resume Next
        ' cnn reads from the synchronization side while rrcd2 runs the same query on cn; a value
        ' is copied only when the source value is not null and the local row already exists, since
        ' no row is ever inserted.
        cnn.Open(StringaSynchro)
        With rrcd0
            sql = "select * from contatorePd where id = 1"
            .Open(sql, cnn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsDBNull(.Fields("IdDate").Value) Then
                    rrcd2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    If Not rrcd2.EOF Then
                        rrcd2.Fields("IdDate").Value = .Fields("IdDate").Value
                        rrcd2.Update()
                    End If
                    rrcd2.Close()
                End If
            End If
            .Close()

            ' From here a failing statement shows its message and execution continues with the
            ' next one.
            On Error GoTo L0

            ' DateReportLocked falls back to the source IdDataBilancio when the source
            ' DateReportLocked is null.
            sql = "select * from Progetti where id = 10000001"
            .Open(sql, cnn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsDBNull(.Fields("IdDataBilancio").Value) Then
                    rrcd2.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    If Not rrcd2.EOF Then
                        rrcd2.Fields("IdDataBilancio").Value = .Fields("IdDataBilancio").Value
                        If Not IsDBNull(.Fields("DateReportLocked").Value) Then
                            rrcd2.Fields("DateReportLocked").Value = .Fields("DateReportLocked").Value
                        Else
                            rrcd2.Fields("DateReportLocked").Value = .Fields("IdDataBilancio").Value

                        End If
                        rrcd2.Update()
                    End If
                    rrcd2.Close()
                End If
            End If
            .Close()
        End With
        cnn.Close()

        ' Both values are read again after the contatorePd and Progetti fields have been copied
        ' into the local database.
        Id_DataEsercizio = F_DataEsercizio()
        Id_DataBilancio = F_DataBilancio()
        ' contattiSedi rows of other sites are deleted first, so the NOT EXISTS test on
        ' contattiSedi below can only keep a contact that is linked to the current site or
        ' referenced in Partitadoppia by id or badge.
        sql = " DELETE"
        sql = sql & vbNewLine & " FROM contattiSedi"
		sql = sql & vbNewLine & " WHERE (IdSede <> " & Id_SedeGlobale & ") "
        cn.Execute(sql)
        sql = " DELETE"
        sql = sql & vbNewLine & " FROM contatti"
		sql = sql & vbNewLine & " WHERE        (IdSede <> " & Id_SedeGlobale & ") "
        sql = sql & vbNewLine & " and not Exists (select idContatto From Partitadoppia where IdContatto = contatti.idcontatto)"
        sql = sql & vbNewLine & " and not Exists (select Badge From Partitadoppia where Badge = contatti.Badge )"
        sql = sql & vbNewLine & " and not Exists (select idContatto From contattiSedi where IdContatto = contatti.idcontatto)"

        cn.Execute(sql)

        ' The same two-step pruning runs on the synchronization database, with every table fully
        ' qualified by NomeDbSynchro.
        cn_Synchro.Open(StringaSynchro)
        sql = " DELETE"
        sql = sql & vbNewLine & " FROM [" & NomeDbSynchro & "].[dbo].[contattiSedi]"
		sql = sql & vbNewLine & " WHERE (IdSede <> " & Id_SedeGlobale & ") "
        cn_Synchro.Execute(sql)

        sql = " DELETE"
        sql = sql & vbNewLine & " FROM [" & NomeDbSynchro & "].[dbo].[contatti]"
		sql = sql & vbNewLine & " WHERE (IdSede <> " & Id_SedeGlobale & ") "
        sql = sql & vbNewLine & " and not Exists (select idContatto "
        sql = sql & vbNewLine & " From  [" & NomeDbSynchro & "].[dbo].[Partitadoppia] where IdContatto =  [" & NomeDbSynchro & "].[dbo].[contatti].idcontatto)"
        sql = sql & vbNewLine & " and not Exists (select Badge "
        sql = sql & vbNewLine & " From  [" & NomeDbSynchro & "].[dbo].[Partitadoppia] where Badge =  [" & NomeDbSynchro & "].[dbo].[contatti].Badge)"
        sql = sql & vbNewLine & " and not Exists (select idContatto "
        sql = sql & vbNewLine & " From  [" & NomeDbSynchro & "].[dbo].[contattiSedi] where IdContatto =  [" & NomeDbSynchro & "].[dbo].[contatti].IdContatto)"
        cn_Synchro.Execute(sql)

        Import_ContattiRaggruppa(Nome_Db, NomeDbSynchro)

        ' importaBadges becomes true when either regroup table has a target (IdNuovo or
        ' BadgeNuovo) missing from Contatti while its source (IdCancella or BadgeCancella) is
        ' still used in PartitaDoppia.
        Dim importaBadges As Boolean = False

        sql = "SELECT IdNuovo, IdCancella from Contattiraggruppa"
        sql = sql & vbNewLine & " Where Not Exists (Select IdContatto from Contatti where IdContatto = Contattiraggruppa.IdNuovo)"
        sql = sql & vbNewLine & " AND  Exists (Select IdContatto from PartitaDoppia where IdContatto = Contattiraggruppa.IdCancella)"

        Dim rs_contatti As ADODB.Recordset
        ' rs_contatti is rrcd1 itself, so Close closes the shared recordset, and setting the
        ' variable to Nothing only drops this local reference.
        rs_contatti = rrcd1
        rs_contatti.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs_contatti.EOF Then
            importaBadges = True
        End If
        rs_contatti.Close()
        rs_contatti = Nothing

        sql = "SELECT BadgeNuovo, BadgeCancella from ContattiraggruppaBadge"
        sql = sql & vbNewLine & " Where Not Exists (Select Badge from Contatti where Badge = ContattiraggruppaBadge.BadgeNuovo)"
        sql = sql & vbNewLine & " AND  Exists (Select Badge from PartitaDoppia where Badge = ContattiraggruppaBadge.BadgeCancella)"
        Dim rs_contattiB As ADODB.Recordset
        rs_contattiB = rrcd1
        rs_contattiB.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs_contattiB.EOF Then
            importaBadges = True
        End If
        rs_contattiB.Close()
        rs_contattiB = Nothing
        If importaBadges = True Then
            Comunica.Text = "IMPORT NOW Badges"
            Me.Refresh()
            Import_contatti(Nome_Db, NomeDbSynchro)
        End If
        PuliziaContatti()

        cn_Synchro.Close()

        ' After the import and cleanup, regroup rows whose target contact or badge is still absent
        ' from Contatti are removed.
        sql = "Delete from ContattiRaggruppa"
        sql = sql & vbNewLine & " Where Not Exists (Select IdContatto from Contatti where IdContatto = Contattiraggruppa.IdNuovo)"
        cn.Execute(sql)
        sql = "Delete from ContattiRaggruppaBadge"
        sql = sql & vbNewLine & " Where Not Exists (Select Badge from Contatti where Badge = ContattiraggruppaBadge.BadgeNuovo)"
        cn.Execute(sql)

        Ridimensiona()
        RidimensionaDT()
		' Exit Sub keeps normal flow out of the handlers; L0 and L1 both show the error and resume
		' at the statement after the failing one.
		Exit Sub
L0:
        MsgBox(Err.Description)
		Resume Next
L1:
        MsgBox(Err.Description)
		Resume Next
	End Sub


    Private Sub ImportaParziale_FormClosed(eventSender As Object, eventArgs As FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next

        ' Every connection is closed under Resume Next, so one that is already closed does not
        ' stop the others, and then cn is reopened on Nome_Db.
        cn_Synchro.Close()
        cn_temp.Close()
        cn_master.Close()
        cn.Close()
		cn.Open(ConnServer & "DATABase=" & Nome_Db)

        SostituisciPL()
        PuliziaContatti()


        SostituisciPL()
        cn.Close()
        cn.Open(ConnServer & "DATABase=" & Nome_Db)
        ' The three UPDATEs run as one batch and drop the time part of three date columns; the
        ' WHERE limits each to rows with a nonzero time, so a value at 14:30 becomes midnight of
        ' the same day.
        sql = " UPDATE  partitadoppia    SET     DataTransazione =cast(DataTransazione as date)"
        sql = sql & vbNewLine & " WHERE cast(DataTransazione as time) > '00:00'"
        sql = sql & vbNewLine & " UPDATE  partitadoppia    SET     DataReport =cast(DataReport as date)"
        sql = sql & vbNewLine & " WHERE cast(DataReport as time) > '00:00'"
        sql = sql & vbNewLine & " UPDATE  partitadoppia    SET     DataFattura=cast(DataFattura as date)"
        sql = sql & vbNewLine & " WHERE cast(DataFattura as time) > '00:00'"
        cn.Execute(sql)
        ' Back_Form runs with message-box error handling, after the silent section above.
        On Error GoTo L0
        Back_Form()

        Exit Sub
L0:
        MsgBox(Err.Description)
		Resume Next
	End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
		Dim linea As String


        ' The import stops when IsNt holds for the site id or for the synchronization database
        ' name.
        If IsNt(VariabiliComuni.Id_sede) Then Exit Sub
        If IsNt(NomeDbSynchro) Then Exit Sub

        If MsgBox("Importo i Bilanci precedenti? ", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub


		linea = ""


        Comunica.Visible = True
        Comunica.Text = "Importo i Bilanci precedenti!!!!"
        ProgressBar1.Visible = True

        On Error GoTo L0

        ' Rows dated before the value built by MinoreStringaData from F_DataBilancio are removed
        ' first, in a single statement.
        cn.Execute("delete from partitadoppia where datatransazione < " & MinoreStringaData(F_DataBilancio()))
        Dim DataInizioCancellazione, DataInizioCancellazioneAppoggio, DataFineCancellazioneAppoggio, DataFineCancellazione As Date
        DataFineCancellazione = F_DataBilancio()
        DataFineCancellazioneAppoggio = F_DataBilancio()
        ' This start date stays only when partitadoppia is empty or its minimum date is null.
        DataInizioCancellazione = CDate("01/01/2021")
        Dim rs_min_data As ADODB.Recordset
        rs_min_data = rrcd1
        rs_min_data.Open("Select MIN(datatransazione) as Data from  partitadoppia ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs_min_data.EOF Then
            If Not IsDBNull(rs_min_data.Fields("data").Value) Then
                DataInizioCancellazione = rs_min_data.Fields("data").Value

            End If
        End If
        rs_min_data.Close()
        rs_min_data = Nothing


        ' Deletion runs one calendar month per statement: day 0 of the next month in DateSerial is
        ' the last day of the current month, so a start on the 10th of a 31-day month ends that
        ' window on the 31st. The next window starts on the 1st of the following month, and its
        ' end is clamped to DataFineCancellazione.
        If DataInizioCancellazione <= DataFineCancellazioneAppoggio Then
            DataInizioCancellazioneAppoggio = DateSerial(Year(DataInizioCancellazione), Month(DataInizioCancellazione) + 1, 0)
            Do Until DataInizioCancellazioneAppoggio >= DataFineCancellazioneAppoggio

                sql = "delete from  partitadoppia "
                sql = sql & vbNewLine & " where "
                sql = sql & vbNewLine & " dataTransazione  between " & StringaData(DataInizioCancellazione) & " AND " & StringaData(DataInizioCancellazioneAppoggio)

                cn.Execute(sql)

                DataInizioCancellazione = DateSerial(Year(DataInizioCancellazioneAppoggio), Month(DataInizioCancellazioneAppoggio) + 1, 1)
                DataInizioCancellazioneAppoggio = DateSerial(Year(DataInizioCancellazione), Month(DataInizioCancellazione) + 1, 0)
                If DataFineCancellazione < DataInizioCancellazioneAppoggio Then
                    DataInizioCancellazioneAppoggio = DataFineCancellazione
                End If

            Loop
        End If

		' Here cn_Synchro is opened with ConnServer rather than StringaSynchro before the balance
		' import is called.
		cn_Synchro.Open(ConnServer)
		Comunica.Text = "partitadoppia"
		Me.Refresh()
        ImportaInHq1.Import_partitadoppiaBilancio(Nome_Db, NomeDbSynchro)
        cn_Synchro.Close()

        ProgressBar1.Visible = False

        Comunica.Visible = False

        Exit Sub
L0:
        MsgBox(Err.Description)
		Resume Next
	End Sub


    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        If IsNt(VariabiliComuni.Id_sede) Then Exit Sub
        If IsNt(NomeDbSynchro) Then Exit Sub
        If MsgBox("Importo Deb/Creditori? ", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        ' Importing debtors and creditors is refused when Id_SedeGlobale is 1.
        If Id_SedeGlobale = 1 Then
            MsgBox("Non è consentito importare in sede centrale questi dati!!!")
            Exit Sub
        End If

        ProgressBar1.Visible = True


        ' Closing under Resume Next keeps an already closed connection from raising before the
        ' reopen below.
        On Error Resume Next
        cn_Synchro.Close()

        On Error GoTo L0
		cn_Synchro.Open(ConnServer)
		ProgressBar1.Visible = True
		Comunica.Visible = True
		Comunica.Text = "Sedi"
		Me.Refresh()
		' Imports run in a fixed order: sites, TipoAnagrafica, Update_tabellacontiutili with 0,
		' contacts, then contact regrouping, followed by PuliziaContatti; Comunica shows each
		' stage.
		ImportaInHq1.Import_elencosedi(Nome_Db, NomeDbSynchro)
		Comunica.Text = "Basic Tables"
		Me.Refresh()
		ImportaInHq1.Import_TipoAnagrafica(Nome_Db, NomeDbSynchro)
		ImportaInHq1.Update_tabellacontiutili(Nome_Db, NomeDbSynchro, 0)
		Comunica.Text = "Anagrafica"
		Me.Refresh()
		ImportaInHq1.Import_contatti(Nome_Db, NomeDbSynchro)

		ImportaInHq1.Import_ContattiRaggruppa(Nome_Db, NomeDbSynchro)
		PuliziaContatti()

		cn_Synchro.Close()

		Me.Cursor = Cursors.Default
		ProgressBar1.Visible = False
		Comunica.Visible = False

		Exit Sub
L0:
		MsgBox(Err.Description)
		Resume Next
	End Sub


End Class
