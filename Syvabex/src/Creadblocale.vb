' Builds a separate SQL Server database for one branch out of the head-office database open on cn.
' It creates the database and its tables, exports the branch's data, prunes and relinks it, then
' shrinks it and writes a .bak file. Command1_Click drives the whole sequence over shared
' connections: cn for the head office, cn_temp at server level, and cn_Synchro for the new
' database. It calls FineAggiornaDBase after the export, which relies on StringaSynchro already
' pointing at the new database. Most steps run under On Error Resume Next or under handlers that
' show the error and resume, so a failing step is reported or skipped and the run goes on.
Imports ADODB
Imports VB = Microsoft.VisualBasic
Friend Class Creadblocale
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Name of the database being built, set to "CoGeDatiLoco" by Command1_Click; AggiungiAzienda
	''' reads it, so it is empty until a build has started.
	''' </summary>
	Dim newDatabase As String
	''' <summary>
	''' Copy of Id_sede taken after the possible area substitution, handed to EsportaDatabase as a
	''' Double.
	''' </summary>
	Dim C_Sede As Double
	
	''' <summary>
	''' Runs the full build in a fixed order: create database, create tables, export data, add keys,
	''' fill ProgettiPrevalenza, prune and relink, shrink, back up. Each later step reopens
	''' cn_Synchro on newDatabase because earlier steps close it.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        
        ' Answering No skips the build, but control still falls through to the Close_rrcd and
        ' Me.Close after End If, so the form closes either way.
        If MsgBox("Sei sicuro di voler creare il DB?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
        Else
		Refresh()
		
		On Error Resume Next
		Close_rrcd()
		ProgressBar1.Visible = True

        Me.Refresh()
        CmdPlay_Click(Me)
		
		StringaSynchro = ""
		
		cn.Close()
		' cn is reopened on the head-office database Nome_Db; every later read of head-office rows
		' goes through it.
		cn.Open(ConnServer & "DATABase=" & Nome_Db)
		
		' A branch database is open (Id_Sede_Aperta above 1), so the build stops; it can only
		' start from the head office.
		If Id_Sede_Aperta > 1 Then
			MsgBox("Aprire prima il DB della Sede centrale")
			Exit Sub
		End If
		
		ProgressBar1.Enabled = True
		
		ProgressBar1.Visible = True
		
		ProgressBar1.Value = CInt(ProgressBar1.Maximum / 2)
		
		On Error Resume Next
		
		StringaSynchro = ConnServer
		
		cn_Synchro.Open(ConnServer)
		
		newDatabase = "CoGeDatiLoco"
		' cn_Synchro is still closed here, so this first StringaSynchro value is only replaced at
		' the lines that follow.
		StringaSynchro = ConnServer & "database=" & newDatabase & ";"
		
		On Error GoTo L1
		
		On Error Resume Next
		cn_Synchro.Close()
		cn_temp.Close()
		
		cn_temp.Open(ConnServer)
		' From here an error jumps to L1, which stops the progress animation, shows the message
		' and resumes at the next statement.
		On Error GoTo L1
		
		' When Leggi_IndirizzoMdf returns False, nothing is created and the server connection is
		' closed before leaving.
		If Leggi_IndirizzoMdf() Then
			CreaDataBase1(newDatabase)
		Else
			MsgBox("Impossibile creare il DataBase!!!!!")
			cn_temp.Close()
			Exit Sub
		End If
		
		' StringaSynchro now holds the connection string of the new database; FineAggiornaDBase
		' reopens cn_Synchro with it.
		StringaSynchro = ConnServer
		StringaSynchro = StringaSynchro & "database=" & newDatabase
		StringaSynchro = StringaSynchro & ";"
		
		cn_temp.Close()
		Sleep_Time(0.06666666666666667)
		
		' The first connection to the freshly created database, which Sp_CreaTabelle and
		' EsportaDatabase then fill.
		cn_Synchro.Open(ConnServer & "database=" & newDatabase)
		
		
		ProgressBar1.Value = ProgressBar1.Maximum
		cn_Synchro.Close()
		cn_Synchro.Open(ConnServer & "database=" & newDatabase)
		
		lblStep3.Text = "Creazionea Tabelle........."
		lblStep3.Refresh()
		
		Call Sp_CreaTabelle(newDatabase)
		
		On Error Resume Next
		cn_Synchro.Close()
		cn_temp.Close()
		cn_Synchro.Close()
		
		On Error GoTo L2
		
		On Error Resume Next
		Close_rrcd()
		cn_Synchro.Open(ConnServer & "database=" & newDatabase)
		
		' With area export on and IsNt(Id_sede) true, the export switches to the area's branch
		' IdSedeAreaGeo, and every later use of Id_sede sees the new value.
		If IsNt(Id_sede) And ExportArea Then Id_sede = IdSedeAreaGeo
		
		C_Sede = Id_sede
		lblStep3.Text = "Esporta Tabelle........."
		lblStep3.Refresh()
		Call EsportaDatabase(newDatabase, C_Sede)
		
		On Error Resume Next
		cn_Synchro.Close()
		cn_Synchro.Open(ConnServer & "database=" & newDatabase)
		
		lblStep3.Text = "Crea Indici Tabelle........."
		lblStep3.Refresh()
		
		lblStep3.Text = "Aggiorna Tabelle.........Carica gli Indici"
		lblStep3.Refresh()
		
		' Adds clustered keys and then reorganizes them on the new database after the bulk export.
		Call AggiungiClusteredSynchro()
		Call REORGANIZEKeysSynchro()
		
		On Error Resume Next
		cn_Synchro.Close()
		cn_temp.Close()
		cn_Synchro.Close()
		Sleep_Time(0.06666666666666667)
		cn_Synchro.Open(ConnServer & "database=" & newDatabase)
		
		On Error Resume Next
		
		' Creates the table on the head-office connection cn under Resume Next, so an already
		' existing table only raises an ignored error.
		sql = "CREATE TABLE [ProgettiPrevalenza] ("
		sql = sql & vbCrLf & "  [id] int NOT NULL identity(1,1)"
		sql = sql & vbCrLf & " , [idSede] int  NULL "
		sql = sql & vbCrLf & " , [PrevaleLoco] Bit Not NULL DEfault '0' "
		sql = sql & vbCrLf & " )"
		cn.Execute(sql)
		
		' Makes sure the head office holds a row for Id_sede, adding one with PrevaleLoco 0 when
		' none exists.
		With rrcd1
			sql = "select * from ProgettiPrevalenza where idsede=" & Id_sede
			.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			If .EOF Then
				.AddNew()
				.Fields("idSede").Value = Id_sede
				.Fields("PrevaleLoco").Value = 0
				.Update()
			End If
		End With
		' rrcd1 is still on the head-office row (found or just added), so its PrevaleLoco is
		' copied into the new database when that row is missing there.
		sql = "select * from ProgettiPrevalenza where idsede=" & Id_sede
		rrcd0.Open(sql, cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		If rrcd0.EOF Then
			rrcd0.AddNew()
			rrcd0.Fields("idSede").Value = Id_sede
			rrcd0.Fields("PrevaleLoco").Value = rrcd1.Fields("PrevaleLoco").Value
			rrcd0.Update()
		End If
		rrcd0.Close()
		rrcd1.Close()
		
		On Error GoTo L2
        ' Every Sede row in the new database gets Id_Source set to Id_SedeGlobale.
        sql = "UPDATE Sede Set Id_Source =" & Id_SedeGlobale
        cn_Synchro.Execute(sql)

        FineAggiornaDBase()
		
		Call REORGANIZEKeysSynchro()
		cn_Synchro.Close()
		
		Dim NomeBackup As String
		Dim stringa_backup As String
		
		' Country and area exports are named after the company and Stato_Db; any other export uses
		' the branch city from elencosedi. Every name starts with "CogeDati" and ends with "HQ".
		If ExportCountry Then
			NomeBackup = "CogeDati" & Controlla_stringa(Nome_Azienda) & Controlla_stringa(Stato_Db) & "HQ"
		Else
			If ExportArea Then
				NomeBackup = "CogeDati" & Controlla_stringa(Nome_Azienda) & Controlla_stringa(Stato_Db) & "HQ"
			Else
				Dim strtemp As String
				strtemp = CaricaValore("elencosedi", "Città", "idsede", Id_sede)
				Dim gg_temp As String
				gg_temp = Controlla_stringa(strtemp)
				NomeBackup = "CogeDati" & Controlla_stringa(Nome_Azienda) & gg_temp & "HQ"
				
			End If
		End If
		
		
		On Error Resume Next
		stringa_backup = NomeBackup
		stringa_backup = stringa_backup & ".bak"
		
		
		lblStep3.Text = "Compatta............."
		lblStep3.Refresh()
		
		' USE switches cn to the new database, so the shrink acts on it and not on head office, then back to Nome_Db.
		sql = "USE [" & newDatabase & "]"
		sql = sql & vbCrLf & " DBCC SHRINKDATABASE(N'" & newDatabase & "' )"
		sql = sql & vbCrLf & " USE [" & Nome_Db & "]"
		
		cn.Execute(sql)
		
		lblStep3.Text = "Backup............."
		lblStep3.Refresh()
		
		cn_Synchro.Close()
		cn_temp.Close()
		
		' The backup file goes into a fixed folder on the C: drive as NomeBackup plus ".bak".
		stringa_backup = "C:\coge\CogeDati\" & NomeBackup & ".bak"
		On Error GoTo L0
L0: 
		' INIT overwrites earlier backup sets in the same file, while NOFORMAT keeps its media
		' header and SKIP skips the expiration checks.
		sql = "BACKUP DATABASE [" & newDatabase & "] "
		sql = sql & vbCrLf & " TO  DISK = N'" & stringa_backup & "' "
		sql = sql & vbCrLf & " WITH NOFORMAT, INIT,  NAME = N'" & NomeBackup & "-Completo', SKIP, NOREWIND, NOUNLOAD"
		
		Call CreaEseguiSpBackupSynchro(sql)
		
		On Error Resume Next
	End If
	
	' Reached both after a finished build and after a No answer; it releases the shared recordsets
	' and closes the form.
	On Error Resume Next
	On Error GoTo L2
	
	Close_rrcd()
	Me.Close()
	
	Exit Sub
	
	
' Handler for the database-creation stage: stops the progress display, shows the error and resumes
' at the next statement.
L1: 
	Call CmdStop_Click(Me)
	MsgBox(Err.Description)
	Close_rrcd()
	Resume Next
	
' Shows the error, logs the failing sql text through SalvaInTxtComando, and resumes at the next
' statement.
L2: 
	MsgBox(Err.Description)
	SalvaInTxtComando(sql)
	Resume Next
	
	
	
End Sub
	
	''' <summary>
	''' Registers newDatabase in the link_programma table of the cogedatiazienda database, reusing a
	''' matching row or adding one, and then overwriting all its fields.
	''' </summary>
	Private Sub AggiungiAzienda()
        On Error Resume Next
        Dim cnn As New ADODB.Connection
        cnn.Close()
        Stringa = ConnServer
		Stringa = Stringa & "database=cogedatiazienda"
		cnn.Open(Stringa)
		' newDatabase holds no wildcard characters, so this LIKE matches the database name itself
		' under the column's collation.
		sql = " select * from link_programma where dbname like '" & newDatabase & "'"
		rrcd1.Open(sql, cnn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		If rrcd1.EOF Then
			rrcd1.AddNew()
		End If
		With rrcd1
			.Fields("DBname").Value = newDatabase
			.Fields("NomeAzienda").Value = "Training Sede"
            .Fields("Stringa_connessione_sql").Value = newDatabase
            .Fields("npw_access").Value = "Prireno_locale_sql.mdb"
            .Fields("npw_sql").Value = "Prireno_locale_sql.mdb"
            .Fields("Nserver").Value = Nome_Server
            .Fields("nRoot").Value = Leggi_UID
            .Fields("nPassw").Value = Leggi_PWD
            .Fields("Ultimo").Value = 0
        End With
        rrcd1.Update()
        Call Close_rrcd()
        cnn.Close()
    End Sub
    ''' <summary>
    ''' Closes the form without building anything.
    ''' </summary>
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Sets the title and translated labels, then refuses to stay open unless the head-office
    ''' database is open.
    ''' </summary>
    Private Sub Creadblocale_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Me.Text = "Contabilità Sedi - Esempio Srl"

        Call TraduciFormCreadblocale()

        If Id_Sede_Aperta > 1 Then

            MsgBox("Non è possibile esportare dal DB della sede che è aperta attualmente!!" & vbCrLf & "Aprire la sede centrale e ritentare.")
            Me.Close()
            Exit Sub
        End If

        ProgressBar1.Value = 0

        ' Creates the ElencoStatiSede view on the head office under Resume Next, so an existing
        ' view is left as is. The UNION pairs each area with the IdStato of both its member branch
        ' and its main branch, dropping duplicate rows.
        sql = " Create view ElencoStatiSede as ("
        sql = sql & vbCrLf & " SELECT     AreeGeografiche.IdAreaGeo, AreeGeografiche.IdSede, elencosedi.IdStato"
        sql = sql & vbCrLf & " FROM       AreeGeografiche INNER JOIN"
        sql = sql & vbCrLf & "            elencosedi ON AreeGeografiche.IdSede = elencosedi.IdSede"
        sql = sql & vbCrLf & " Union"
        sql = sql & vbCrLf & " SELECT       AreeGeografiche.IdAreaGeo, AreeGeografiche.IdSede, elencosedi.IdStato"
        sql = sql & vbCrLf & " FROM         AreeGeografiche INNER JOIN"
        sql = sql & vbCrLf & "              elencosedi ON AreeGeografiche.IdSedePrincipale = elencosedi.IdSede"
        sql = sql & vbCrLf & " )"
        On Error Resume Next
        cn.Execute(sql)
    End Sub
    ''' <summary>
    ''' Calls Back_Form whenever the form closes, however it was closed.
    ''' </summary>
    Private Sub Creadblocale_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Back_Form()

    End Sub
    ''' <summary>
    ''' Prunes and relinks the newly exported database on cn_Synchro. It copies branch and
    ''' head-office details from cn, resets the transaction counter and stamps the send date. It
    ''' expects StringaSynchro to point at the new database.
    ''' </summary>
    Private Sub FineAggiornaDBase()

        ' Each failing statement is shown and logged through L0, then skipped, so the remaining
        ' cleanup still runs.
        On Error GoTo L0

        lblStep3.Text = "Aggiorna Tabelle........."
        lblStep3.Refresh()

        Dim NResp As Integer
        
		' When F_BilancioNo(Id_sede) is true, transactions, purchases and envelopes dated before
		' the balance date are removed from the copy.
		If F_BilancioNo(Id_sede) Then
		    cn_Synchro.Execute("delete from partitadoppia where datatransazione < " & MinoreStringaData(F_DataBilancio()))
		    cn_Synchro.Execute("delete from acquisti where datatransazione < " & MinoreStringaData(F_DataBilancio()))
		    cn_Synchro.Execute("delete from bustetesta where databusta < " & MinoreStringaData(F_DataBilancio()))
		End If

        ' When only local data is wanted, head-office rows (branch 1) are removed from transfers,
        ' transactions, envelopes and purchases.
        If F_SoloLoco() Then
            sql = "delete from Transfershq where idsede1 = 1"
            cn_Synchro.Execute(sql)
            sql = "delete from partitadoppia where idsede = 1"
            cn_Synchro.Execute(sql)
            sql = "delete from bustetesta where idsedelocale = 1"
            cn_Synchro.Execute(sql)
            sql = "delete from acquisti where idsedelocale = 1"
            cn_Synchro.Execute(sql)
        End If


        ' Head-office transactions that belong to an envelope go first, then the head-office
        ' envelopes, then any envelope left without a matching transaction for its branch.
        If I_NonExportBuste Then

            sql = "delete from partitadoppia where idsede = 1 and exists"
            sql = sql & vbCrLf & " (select numerotransazione from bustetesta B where"
            sql = sql & vbCrLf & " b.numerotransazione= partitadoppia.numerotransazione and b.idsedelocale = partitadoppia.idsede"
            sql = sql & vbCrLf & " )"
            cn_Synchro.Execute(sql)

            sql = "delete from bustetesta where idsedelocale = 1"
            cn_Synchro.Execute(sql)

            sql = "delete from bustetesta where not exists"
            sql = sql & vbCrLf & " (select numerotransazione from Partitadoppia B where"
            sql = sql & vbCrLf & " b.numerotransazione= bustetesta.numerotransazione and bustetesta.idsedelocale = b.idsede"
            sql = sql & vbCrLf & " )"
            cn_Synchro.Execute(sql)

        End If

        ' The orphan deletes come after the envelope and purchase deletes, so child rows of the
        ' headers removed above are cleared too.
        sql = "delete FROM AreaBilOng WHERE   not exists (select idconto FROM conti where idconto= AreaBilOng.idconto)"
        cn_Synchro.Execute(sql)

        sql = "delete from bustetestapagamento where "
        sql = sql & vbCrLf & " not exists (select idbusta from bustetesta where bustetesta.idbusta = bustetestapagamento.idbusta)"
        cn_Synchro.Execute(sql)

        sql = "delete from bustedettaglio where "
        sql = sql & vbCrLf & " not exists (select idbusta from bustetesta where bustetesta.idbusta = bustedettaglio.idbusta)"
        cn_Synchro.Execute(sql)

        sql = "delete from bustepagairpef where "
        sql = sql & vbCrLf & " not exists (select idbusta from bustetesta where bustetesta.idbusta = bustepagairpef.idbusta)"
        cn_Synchro.Execute(sql)

        sql = "delete from acquistipagamenti where "
        sql = sql & vbCrLf & " not exists (select idacquisto from acquisti where acquisti.idacquisto = acquistipagamenti.idacquisto)"
        cn_Synchro.Execute(sql)

        ' The Sede table keeps one row describing this branch; its first row is overwritten, or a
        ' row is added when the table is empty.
        rrcd1.Open("Sede", cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then

            rrcd1.AddNew()

        Else

            rrcd1.MoveFirst()

        End If

        TblOutput = " select * from elencosedi where idsede = " & Id_sede

        rrcd0.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rrcd1("idsede").Value = rrcd0("idsede").Value

        rrcd1("idDataInvio").Value = rrcd0("idDataInvio").Value

        rrcd1("Città").Value = rrcd0("Città").Value
        rrcd1("indirizzo").Value = rrcd0("indirizzo").Value
        rrcd1("statooprovincia").Value = rrcd0("statooprovincia").Value
        rrcd1("cap").Value = rrcd0("cap").Value
        rrcd1("IdStato").Value = rrcd0("IdStato").Value

        rrcd1("TelefonoUfficio").Value = rrcd0("TelefonoUfficio").Value
        rrcd1("NumeroFax").Value = rrcd0("NumeroFax").Value
        rrcd1("IndirizzoPostaElettronica").Value = rrcd0("IndirizzoPostaElettronica").Value
        rrcd1("idsedelocale").Value = rrcd0("idsedelocale").Value
        rrcd1("ComodoAutoNumberSede").Value = rrcd0("ComodoAutoNumberSede").Value
        rrcd1("Note").Value = rrcd0("Note").Value

        rrcd1.Update()
        rrcd1.Close()
        rrcd0.Close()

        ' Row 1 of elencosedi is the head office; when it is missing, it is inserted with
        ' IDENTITY_INSERT so it keeps IdSede 1.
        rrcd1.Open("Select *  from  elencosedi where idsede=1", cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF Then

            ' IdSede is an identity column, so row 1 is written with IDENTITY_INSERT and read again.
            rrcd1.Close()
            cn_Synchro.Execute("SET IDENTITY_INSERT elencosedi ON; INSERT INTO elencosedi (IdSede) VALUES (1); SET IDENTITY_INSERT elencosedi OFF")
            rrcd1.Open("Select *  from  elencosedi where idsede=1", cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        Else

            rrcd1.MoveFirst()

        End If

        ' Copies the head-office details, including DataDefPSlip, from the head office's own row
        ' 1.
        TblOutput = " select * from elencosedi where idsede = 1"

        rrcd0.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rrcd1("Città").Value = rrcd0("Città").Value
        rrcd1("indirizzo").Value = rrcd0("indirizzo").Value
        rrcd1("statooprovincia").Value = rrcd0("statooprovincia").Value
        rrcd1("cap").Value = rrcd0("cap").Value
        rrcd1("IdStato").Value = rrcd0("IdStato").Value

        rrcd1("TelefonoUfficio").Value = rrcd0("TelefonoUfficio").Value
        rrcd1("NumeroFax").Value = rrcd0("NumeroFax").Value
        rrcd1("IndirizzoPostaElettronica").Value = rrcd0("IndirizzoPostaElettronica").Value
        rrcd1("Note").Value = rrcd0("Note").Value
        rrcd1("idDataInvio").Value = rrcd0("idDataInvio").Value
        rrcd1("DataDefPSlip").Value = rrcd0("DataDefPSlip").Value
        rrcd1("idsedelocale").Value = rrcd0("idsedelocale").Value
        rrcd1("ComodoAutoNumberSede").Value = rrcd0("ComodoAutoNumberSede").Value

        rrcd1.Update()
        rrcd1.Close()

        rrcd0.Close()

        ' Keeps branches 1 and Id_sede, and any branch still referenced by an area of Id_sede, by
        ' transactions, projects or contacts, or by ElencoSediDipendenze for Id_sede's IdStato;
        ' every other branch is deleted from the copy.
        sql = " delete from  "
        sql = sql & vbCrLf & " elencosedi  "
        sql = sql & vbCrLf & "  " & _
        "where (not idsede = 1  and not  IdSede =" & Id_sede & ")"
        sql = sql & vbCrLf & "  and NOT exists (select A.IdSedePrincipale from AreeGeografiche A " & _
        " where A.IdSedePrincipale = elencosedi.idsede  AND IdSede =" & Id_sede & ") "
        sql = sql & vbCrLf & "  and not exists  ( select idsedecompetenza from partitadoppia where partitadoppia.idsedecompetenza = elencosedi.idsede)"
        sql = sql & vbCrLf & "  and not exists  ( select idsede from partitadoppia where partitadoppia.idsede = elencosedi.idsede)"
        sql = sql & vbCrLf & "  and not exists  ( select idsedeamm from partitadoppia where partitadoppia.idsedeamm = elencosedi.idsede)"
        sql = sql & vbCrLf & "  and not exists  ( select idsede from progetti where progetti.idsede = elencosedi.idsede)"
        sql = sql & vbCrLf & "  and not exists  ( select idsede from Contatti where Contatti.idsede = elencosedi.idsede)"
        sql = sql & vbCrLf & "  and NOT exists (select IdSede from ElencoSediDipendenze WHERE IdSede = elencosedi.idsede and IdStato = "
        sql = sql & vbCrLf & "                                                              (SELECT IdStato From Elencosedi where idSede=" & Id_sede & "))"

        cn_Synchro.Execute(sql)

        ' With no counter row at the head office, the copy gets description "Contatore Lgg";
        ' otherwise Iddate and descrizione come from the head office. A new row always gets id 1.
        With rrcd0
            .Open("Contatorepd", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF Then

                rrcd1.Open("contatorepd", cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                If rrcd1.EOF Then
                    rrcd1.AddNew()
                    rrcd1("id").Value = 1
                End If

                rrcd1("Contatore").Value = 0
                rrcd1("descrizione").Value = "Contatore Lgg" : rrcd1.Update()
                rrcd1.Close()
            Else

                rrcd1.Open("contatorepd", cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                If rrcd1.EOF Then
                    rrcd1.AddNew()
                    rrcd1("id").Value = 1
                End If

                rrcd1("Contatore").Value = 0 : rrcd1("Iddate").Value = .Fields("Iddate").Value
                rrcd1("descrizione").Value = .Fields("descrizione").Value : rrcd1.Update()
                rrcd1.Close()

            End If
            .Close()
        End With

        TblInput = "update contatorePd set Contatore=0 "
        cn_Synchro.Execute(TblInput)

        ' Sorting NumeroTransazione descending makes the first row the highest; with 5, 12 and 40
        ' the counter becomes 40, and with no rows or a NULL it stays 0.
        sql = "SELECT NumeroTransazione AS massimo FROM  partitadoppia WHERE  IdSede = " & Id_sede & " Order by NumeroTransazione DESC"
        rrcd0.Open(sql, cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        NResp = 0

        If Not rrcd0.EOF Then

            If Not IsDBNull(rrcd0.Fields("Massimo").Value) Then

                NResp = rrcd0.Fields("Massimo").Value

            End If

        End If
        rrcd0.Close()
        cn_Synchro.Execute("update contatorepd set contatore = " & NResp)

        cn_Synchro.Close()

        ' Reopens on StringaSynchro, which Command1_Click pointed at the new database before
        ' calling this.
        cn_Synchro.Open(StringaSynchro)
        lblStep3.Text = "Ottimizzazione............."
        lblStep3.Refresh()
        ' These updates have no WHERE clause, so every link_programma row in the copy is pointed
        ' at the local server and "CogeDati".
        cn_Synchro.Execute(" update link_programma set Stringa_connessione_sql ='CogeDati'")
        cn_Synchro.Execute(" update link_programma set Nserver ='(Local)'")
        cn_Synchro.Execute(" update link_programma set dbname ='CogeDati'")
        cn_Synchro.Execute(" update link_programma set npw_sql ='prireno_locale_sql.mdb'")
        ' Single quotes in the company name are doubled so the SQL literal stays intact.
        cn_Synchro.Execute(" update link_programma set NomeAzienda ='" & Replace(Nome_Azienda, "'", "''") & "'")

        lblStep3.Text = "Setup data ........."
        lblStep3.Refresh()

        Dim appoggio As Date : appoggio = Today

        ' Unless this is a country export, rows of the exported branch still lacking a send date
        ' get today's date, in both the head office and the copy.
        If Not ExportCountry Then
            sql = "update  "
            sql = sql & vbCrLf & " elencosedi  "
            sql = sql & vbCrLf & " set IdDataInvio = " & StringaData(appoggio)
            sql = sql & vbCrLf & " where (idsede =  " & Id_sede

            ' Field exports add no extra condition. A branch export with shared branches adds
            ' StringaSedeExport, and an area export adds StringaOrSede.
            If ExportField Then
            Else
                If ExportBranch Then
                    If CondividiSedi Then
                        sql = sql & vbCrLf & StringaSedeExport("elencosedi", "idsede", Id_sede)
                    End If
                Else
                    If ExportArea Then
                        sql = sql & vbCrLf & StringaOrSede()
                    End If
                End If
            End If
            ' The extra clause sits inside the parenthesis opened after where, so the IdDataInvio
            ' is null test covers it too and dated rows keep their date.
            sql = sql & vbCrLf & ") and IdDataInvio is null"
            cn.Execute(sql)
            cn_Synchro.Execute(sql)

            sql = "update  "
            sql = sql & vbCrLf & " elencosedi  "
            sql = sql & vbCrLf & " set IdDataInvio = " & StringaData(appoggio)
            sql = sql & vbCrLf & "  " & _
            "where (idsede =  " & Id_sede

            If ExportField Then
            Else
                If ExportBranch Then
                    If CondividiSedi Then
                        sql = sql & vbCrLf & StringaSedeExport("elencosedi", "idsede", Id_sede)
                    End If
                Else
                    If ExportArea Then
                        sql = sql & vbCrLf & ""
                        sql = sql & vbCrLf & StringaOrSede()
                    End If
                End If
            End If
            sql = sql & vbCrLf & ") and IdDataInvio is null"
            cn.Execute(sql)
            cn_Synchro.Execute(sql)

        End If

        Exit Sub
L0: 
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next

    End Sub

	''' <summary>
	''' Sets the title label and the idle step text for Id_LinguaClient codes EN, ES, PO and FR,
	''' falling back to Italian for any other value.
	''' </summary>
	Private Sub TraduciFormCreadblocale()
		On Error Resume Next
		
		Select Case Id_LinguaClient
			
			Case "EN"
				
				Label21.Text = "Create Database"
				lblStep3.Text = "Pending...."
				
			Case "ES"
				
				Label21.Text = "Crear DataBase"
				lblStep3.Text = "Pendiente...."
				
			Case "PO"
				
				Label21.Text = "Criar DataBase"
				lblStep3.Text = "Pendente...."
				
			Case "FR"
				
				Label21.Text = "Créer une DataBase"
				lblStep3.Text = "En attente...."
			Case Else
				
				Label21.Text = "Crea DataBase"
				lblStep3.Text = "In attesa...."
		End Select
	End Sub
End Class
