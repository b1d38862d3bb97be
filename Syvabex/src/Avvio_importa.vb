' Restores a SQL Server backup chosen by the user into a working database named CogeDatiSynchro
' plus the PC name, then prepares that database for a partial import. On Shown the form asks for
' the backup file, normalizes its path and checks the backup over a temporary remote connection.
' It then reads the backup's logical file names and latest backup-set position, and restores the
' backup through a stored procedure that it creates in master and drops afterwards. The import
' button is enabled only once a connection to the restored database opens. Command9 reopens that
' database, refuses sources whose office does not fit the current one, stamps local office ids,
' records a ProgettiPrevalenza row for the source office and opens ImportaParziale, sharing state
' through the module connections and globals such as NomeDbSynchro, IdSource and Errore.
Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports ADODB

Friend Class Avvio_importa
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Backup path after drive-letter rewriting; it is only shown in Label3, while the restore
	''' reads NomeFile.
	''' </summary>
	Private NomeFileBak As String
	''' <summary>
	''' Path exactly as filled in by LoadBakControl; the RESTORE ... FROM DISK clause uses it, with
	''' single quotes doubled.
	''' </summary>
	Private NomeFile As String
	Private sConnect As String
    ''' <summary>
    ''' Logical data-file name read from the backup; it feeds the MOVE clause that relocates the
    ''' .mdf.
    ''' </summary>
    Private SpostaMdfDa As String
    ''' <summary>
    ''' Logical log-file name from the backup, used for the .LDF MOVE clause; a restore is attempted
    ''' only when both names were found.
    ''' </summary>
    Private SpostaLdfDa As String

    ''' <summary>
    ''' Leaves without importing: close errors are ignored, and ApriDbSede.Errore is cleared so the
    ''' FormClosed handler does not act on it.
    ''' </summary>
    Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
        On Error Resume Next
        ApriDbSede.Errore = False
        cn_Synchro.Close()
        On Error GoTo Errore
        Me.Visible = True
        Me.Close()
        Exit Sub
Errore:
        Resume Next
    End Sub
    Private Sub Command9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command9.Click
        ' A flag left set by an earlier step makes this button only reset it and close the form.
        If ApriDbSede.Errore = True Then
            ApriDbSede.Errore = False
            Me.Close()
            Exit Sub
        End If
        ApriDbSede.Errore = False

        Dim rrcd As New ADODB.Recordset
        On Error Resume Next
        cn_Synchro.Close()
        ' Built the same way as in Shown, so the connection targets the database that Shown
        ' restored.
        NomeDbSynchro = "CogeDatiSynchro" & ApriDbSede.NomePc
        ' The options are appended straight after ConnServer, so that string has to end with a
        ' separator.
        StringaSynchro = ApriDbSede.ConnServer & "CommandTimeOut=30;Database=" & NomeDbSynchro
        On Error GoTo Errore
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        cn_Synchro.Open(StringaSynchro)
        PuliziaBudgetSynchro()
        AggiornaTabelle_Synchro()
        AlterTable4EtsSynchro()
        ' Defaults to the current office, so an empty Sede table falls into the rejection at the
        ' next check.
        IdSource = Identificasede.Id_SedeGlobale
        Dim rsg As New ADODB.Recordset
        rsg.Open("Select * from Sede", cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rsg.EOF Then
            IdSource = rsg.Fields("id_source").Value
        End If
        rsg.Close()
        rsg = Nothing
        ' Rejects a source that is the current office itself or has no id; for example, id_source
        ' 0 or equal to Id_SedeGlobale stops here.
        If IdSource = Identificasede.Id_SedeGlobale Or IdSource = 0 Then
            cn_Synchro.Close()
            MsgBox("Non è possibile importare da questo DataBase!!!!" & vbCr & "Sede non nota")
            Me.Close()
            Exit Sub
        End If

        ' With V_vellalor set, every account in 1180000000–1189999999 must belong to local office
        ' 118; any other row aborts, otherwise Finanziatore rows of offices other than 1 are
        ' removed.
        If Identificasede.V_vellalor = True Then
            sql = " SELECT   IdConto  "
            sql = sql & vbCr & " FROM            conti"
            sql = sql & vbCr & " WHERE        (IdConto BETWEEN 1180000000 AND 1189999999)"
            sql = sql & vbCr & " AND not idSedeLocale = 118"
            rrcd.Open(sql, cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not rrcd.EOF Then
                cn_Synchro.Close()
                MsgBox("Non è possibile importare da questo DataBase!!!!" & vbCr & "Aggiornare le Budget Lines")
                Me.Close()
                Exit Sub
            End If
            rrcd.Close()
            sql = "Delete from Finanziatore where not IdSedelocale =1"

            cn_Synchro.Execute(sql, , )
        End If


        Dim rs As New ADODB.Recordset
        ' Reads the source office id into ficotemp1; the field is read without an EOF test, so an
        ' empty Sede table raises an error into the handler, which then resumes.
        rs.Open("select * from sede", cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        Dim ficotemp1 As Double
        ficotemp1 = rs.Fields("idsede").Value
        ' Head office 1 accepts only a source whose idsede is at most 1; for example, importing
        ' idsede 5 into office 1 is refused.
        If Identificasede.Id_SedeGlobale = 1 And ficotemp1 > 1 Then
            rs.Close()
            cn_Synchro.Close()
            MsgBox("Non è possibile importare da questo DataBase!!!!")
            Me.Close()
            Exit Sub
        End If
        If Identificasede.Id_SedeGlobale <> 1 Then
            ' For a coordinating office importing a different office, the source must appear in
            ' the main database's AreeGeografiche under this principal office.
            If F_Coordinamento(Identificasede.Id_SedeGlobale) And ficotemp1 <> Identificasede.Id_SedeGlobale Then
                sql = "select * from AreeGeografiche"
                sql = sql & " where IdSedePrincipale=" & Identificasede.Id_SedeGlobale
                sql = sql & " and   IdSede =" & rs.Fields("idsede").Value
                rrcd.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd.EOF Then
                    rrcd.Close()
                    rs.Close()
                    cn_Synchro.Close()
                    MsgBox("Non è possibile importare da questo DataBase!!!!")
                    Me.Close()
                    Exit Sub
                End If
                rrcd.Close()
            End If
            ' Second check: the source must also belong to the geographic area whose id
            ' CaricaValore returns for this principal office.
            If F_Coordinamento(Identificasede.Id_SedeGlobale) And ficotemp1 <> Identificasede.Id_SedeGlobale Then
                sql = "select * from AreeGeografiche"
                sql = sql & " where IdAreaGeo=" & CaricaValore("areeGeografiche", "IdAreaGeo", "IdSedeprincipale", Identificasede.Id_SedeGlobale)
                sql = sql & " and   IdSede =" & rs.Fields("idsede").Value
                rrcd.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd.EOF Then
                    rrcd.Close()
                    rs.Close()
                    cn_Synchro.Close()
                    MsgBox("Non è possibile importare da questo DataBase!!!!")
                    Me.Close()
                    Exit Sub
                End If
                rrcd.Close()
            End If
        End If
        Id_sede = rs.Fields("idsede").Value
        rs.Close()
        rs = Nothing
        ' From here errors are ignored, so the CREATE TABLE statements below fail quietly when the
        ' table already exists.
        On Error Resume Next
        ' Rows with no local office get the source id; for example, with ficotemp1 = 7, null or 0
        ' becomes 7 in each of the four tables.
        sql = "Update Conti set idsedelocale = " & ficotemp1 & " where idsedelocale is null OR idsedelocale =0"

        cn_Synchro.Execute(sql, , )

        sql = "Update Gruppicoge set idsedelocale = " & ficotemp1 & " where idsedelocale is null OR idsedelocale =0"

        cn_Synchro.Execute(sql, , )

        sql = "Update Contititoli set idsedelocale = " & ficotemp1 & " where idsedelocale is null OR idsedelocale =0"

        cn_Synchro.Execute(sql, , )

        sql = "Update Progetti set idsedelocale = " & ficotemp1 & " where idsedelocale is null OR idsedelocale =0"

        cn_Synchro.Execute(sql, , )

        ' Ensures ProgettiPrevalenza exists in the main database before its row for IdSource is
        ' looked up.
        sql = "CREATE TABLE [ProgettiPrevalenza] ("
        sql = sql & vbCr & "  [id] int NOT NULL identity(1,1)"
        sql = sql & vbCr & " , [idSede] int  NULL "
        sql = sql & vbCr & " , [PrevaleLoco] Bit Not NULL DEfault '0' "
        sql = sql & vbCr & " )"

        cn.Execute(sql, , )

        Dim rsn As New ADODB.Recordset
        sql = "select * from ProgettiPrevalenza where idsede=" & IdSource
        rsn.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' A row with PrevaleLoco 0 is added only when none exists for IdSource; Update runs in
        ' either case and, on an existing row, commits nothing new.
        If rsn.EOF Then
            rsn.AddNew()
            rsn.Fields("idSede").Value = IdSource
            rsn.Fields("PrevaleLoco").Value = 0
        End If
        rsn.Update()
        rsn.Close()
        rsn = Nothing
        ' Same table and row are ensured in the synchro database, so both sides hold a PrevaleLoco
        ' setting for the source office.
        sql = "CREATE TABLE [ProgettiPrevalenza] ("
        sql = sql & vbCr & "  [id] int NOT NULL identity(1,1)"
        sql = sql & vbCr & " , [idSede] int  NULL "
        sql = sql & vbCr & " , [PrevaleLoco] Bit Not NULL DEfault '0' "
        sql = sql & vbCr & " )"

        cn_Synchro.Execute(sql, , )

        Dim rsnS As New ADODB.Recordset
        sql = "select * from ProgettiPrevalenza where idsede=" & IdSource
        rsnS.Open(sql, cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rsnS.EOF Then
            rsnS.AddNew()
            rsnS.Fields("idSede").Value = IdSource
            rsnS.Fields("PrevaleLoco").Value = 0
        End If
        rsnS.Update()
        rsnS.Close()
        rsnS = Nothing
        On Error Resume Next
        ' Synchro indexes are stored with the source office id while the connection is still open;
        ' the main database's follow after it closes.
        F_MemorizzaIndiciSynchro(ficotemp1)
        cn_Synchro.Close()
        F_MemorizzaIndici()

        Close_rrcd()
        TreatForms.LoadForm("ImportaParziale", True)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Close()
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Exit Sub
' Shows the error and continues with the next statement, so later steps still run after a failure.
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    Private Sub Avvio_importa_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        If ApriDbSede.Errore = True Then
            Me.Visible = True
        End If

    End Sub
    Private Sub Avvio_importa_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        TraduciFormAvvio_importa()
        Combo3.Text = Nome_Azienda
        ' Stays disabled until a connection to the restored database opens at the end of this
        ' handler.
        Command9.Enabled = False
        IdSedeGlobal()
        VerSql = F_SqlVersion()
        VerSqlTmp = F_SqlVersionTmp()

        ' The view joins areas to offices both by IdSede and by IdSedePrincipale; errors are
        ' ignored so an existing view is left as it is.
        On Error Resume Next
        sql = " Create view ElencoStatiSede as ("
        sql = sql & vbCr & " SELECT     AreeGeografiche.IdAreaGeo, AreeGeografiche.IdSede, elencosedi.IdStato"
        sql = sql & vbCr & " FROM       AreeGeografiche INNER JOIN"
        sql = sql & vbCr & "            elencosedi ON AreeGeografiche.IdSede = elencosedi.IdSede"
        sql = sql & vbCr & " Union"
        sql = sql & vbCr & " SELECT       AreeGeografiche.IdAreaGeo, AreeGeografiche.IdSede, elencosedi.IdStato"
        sql = sql & vbCr & " FROM         AreeGeografiche INNER JOIN"
        sql = sql & vbCr & "              elencosedi ON AreeGeografiche.IdSedePrincipale = elencosedi.IdSede"
        sql = sql & vbCr & " )"

        cn.Execute(sql, , )

        Errore = False

        If LoadBakControl(CommonDialog1, NomeFile) Then
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            NomeFileBak = NomeFile
            Dim va As Integer
            ' For a UNC path such as \\srv\bk\a.bak, va becomes 6 and vab 8, so the text kept is
            ' bk\a.bak and the result is C:\bk\a.bak.
            va = InStr(1, NomeFileBak, "\\")
            If Not IsNt(va) Then
                va = InStr(3, NomeFileBak, "\")
                Dim vab As Integer
                vab = Len(NomeFileBak) - va
                NomeFileBak = Microsoft.VisualBasic.Right(NomeFileBak, vab)
                NomeFileBak = "C:\" & NomeFileBak
            End If
            Dim VaC As Integer
            ' Any drive letter is replaced by C; for example, D:\x.bak has length 8, keeps :\x.bak
            ' and becomes C:\x.bak.
            VaC = InStr(1, NomeFileBak, ":\")
            If Not IsNt(VaC) Then
                Dim Vabc As Integer
                Vabc = Len(NomeFileBak) - 1
                NomeFileBak = Microsoft.VisualBasic.Right(NomeFileBak, Vabc)
                NomeFileBak = "C" & NomeFileBak
            End If

        Else
            ' Cancelling the file dialog asks for confirmation; Yes flags Errore and stops, No
            ' carries on with NomeFileBak as it was.
            If MsgBox("Se decidi di uscire dal programma di installazione i dati non" & vbCr & "sono presenti nel DB. Sei sicuro di voler uscire ?", vbYesNo) = vbYes Then
                Errore = True
                Me.Cursor = System.Windows.Forms.Cursors.Default
                Exit Sub
            End If
        End If
        NomeFileBak = Replace(NomeFileBak, "Z:\", "C:\")
        Label3.Text = NomeFileBak
        Label3.Refresh()
        Me.Refresh()

        ' Probe of the temporary remote server; if it cannot open, ErroreTemp only restores the
        ' cursor and the restore is not attempted.
        sConnect = ConnTempServerRemoto
        On Error GoTo ErroreTemp
        cn_Synchro.Open(sConnect)
        cn_Synchro.Close()


        sConnect = ConnServer
        Me.Refresh()
        ' The user name from NomeUserNpw overrides the PC name and thus changes the database name
        ' built on the next line.
        If Not IsNt(NomeUserNpw) Then
            NomePc = NomeUserNpw
            UserName = NomeUserNpw
        End If
        NomeDbSynchro = "CogeDatiSynchro" & ApriDbSede.NomePc
        Apri_DbTempRemoto()

        ' Verify_Backup and CmdStop_Click run before Errore is tested, so a problem they flag
        ' stops the restore here.
        Verify_Backup(NomeDbSynchro, NomeFileBak)

        CmdStop_Click(Me)

        If Errore = True Then
            MsgBox("Errore nel Database da importare!!!")
            cn_temp.Close()
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If
        SpostaMdfDa = F_OrigineMdfRemoto()
        SpostaLdfDa = F_OrigineLdfRemoto()
        If IsNt(SpostaMdfDa) Then
            Errore = True
            MsgBox("Errore nel Backup" & vbCr & "Manca il Nome del Db Origine!!!!")
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If
        If IsNt(SpostaLdfDa) Then
            Errore = True
            MsgBox("Errore nel Backup" & vbCr & "Manca il Nome del File Log Origine!!!!")
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        Dim rsComune As New ADODB.Recordset
        ' Sorting by position descending puts the last backup set in the file first; its number
        ' becomes the FILE option of RESTORE.
        rsComune.Open("select * from HeaderListOnly order by position desc", cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Dim Posizione As Integer
        Posizione = 0
        If Not rsComune.EOF Then
            Posizione = rsComune.Fields("Position").Value
        End If
        rsComune.Close()
        rsComune = Nothing
        ' A position that IsNt reports on is treated as an unusable backup.
        If IsNt(Posizione) Then
            cn_temp.Close()
            MsgBox("Errore nel Backup")
            Exit Sub
        End If

        cn_temp.Close()

        sConnect = ConnTempServerRemoto
        On Error GoTo ErroreTemp
        cn_temp.Open(sConnect)

        On Error Resume Next
        ' The database is toggled offline and online with errors ignored, before it is dropped.
        cn_temp.Execute("ALTER DATABASE " & NomeDbSynchro & " SET OFFLINE", , )
        cn_temp.Execute("ALTER DATABASE " & NomeDbSynchro & " SET ONLINE", , )

LeggiQuestoDb:
        On Error GoTo Errore

        ' Any existing database with this name is dropped so the restore creates it anew; a
        ' failure here goes to the Errore handler.
        cn_temp.Execute("IF EXISTS (SELECT name FROM master.dbo.sysdatabases WHERE name = N'" & NomeDbSynchro & "') DROP DATABASE [" & NomeDbSynchro & "]", , )

        On Error Resume Next
        cn_temp.Close()

        Dim pathFile As String
        Dim nomeFileDb As String
        pathFile = ""
        Dim pathDati As String
        pathDati = "C:\Coge\Sedi\"
        ' The data folder follows the server version, given either as a year or as a compatibility
        ' level; for example, "150" selects Sedi2019.
        If VerSql = "2016" Or VerSql = "130" Then
            pathDati = "C:\Coge\Sedi2016\"
        ElseIf VerSql = "2019" Or VerSql = "150" Then
            pathDati = "C:\Coge\Sedi2019\"
        ElseIf VerSql = "2022" Or VerSql = "160" Then
            pathDati = "C:\Coge\Sedi2022\"
        End If
        pathFile = pathDati & NomeDbSynchro
        nomeFileDb = ""
        nomeFileDb = pathDati & NomeDbSynchro


        ' cn_master opens on Cogedatitemp only to drop a leftover procedure, then reopens on
        ' Master where the new one is created.
        sConnect = ConnTempServerRemoto & ";CommandTimeout = 30;database =Cogedatitemp"

        cn_master.Open(sConnect)
        On Error Resume Next
        cn_temp.Close()
        sql = "USE [Master]"

        cn_master.Execute(sql, , )

        sql = "IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[LoadDbBackupAsDatabase]') AND type in (N'P', N'PC'))"
        sql = sql & vbCr & "DROP PROCEDURE [dbo].[LoadDbBackupAsDatabase]"

        cn_master.Execute(sql, , )

        cn_master.Close()
        cn_master.Open(ConnServer & ";Database=Master")
        sql = "USE [Master]"

        cn_master.Execute(sql, , )

        sql = "SET ANSI_NULLS ON"

        cn_master.Execute(sql, , )

        sql = "SET QUOTED_IDENTIFIER ON"

        cn_master.Execute(sql, , )

        ' The RESTORE is wrapped in a procedure that is created, executed and then dropped.
        sql = " create procedure [dbo].[LoadDbBackupAsDatabase] AS BEGIN     "
        pathDati = "C:\Coge\Sedi\"
        If VerSql = "2016" Or VerSql = "130" Then
            pathDati = "C:\Coge\Sedi2016\"
        ElseIf VerSql = "2019" Or VerSql = "150" Then
            pathDati = "C:\Coge\Sedi2019\"
        ElseIf VerSql = "2022" Or VerSql = "160" Then
            pathDati = "C:\Coge\Sedi2022\"
        End If

        ' An existing .mdf at the target only raises a warning; the restore still goes ahead.
        If Dir(pathFile & ".mdf", vbNormal) <> "" Then
            MsgBox("Esiste già un file, che bisogna cancellare")
        End If
        ' Both branches write the same target paths, because pathFile and nomeFileDb are both
        ' pathDati plus NomeDbSynchro.
        If Not IsNt(SpostaMdfDa) Then
            sql = sql & vbCr & "RESTORE DATABASE [" & NomeDbSynchro & "]"
            sql = sql & vbCr & " From DISK = N'" & Replace(NomeFile, "'", "''") & "' "
            sql = sql & vbCr & " WITH  "
            sql = sql & vbCr & " FILE = " & Posizione & ",  " & vbCr
            sql = sql & vbCr & " MOVE N'" & Replace(SpostaMdfDa, "'", "''") & "' "
            sql = sql & vbCr & " TO N'" & pathFile & ".mdf'  ," & vbCr
            sql = sql & vbCr & " MOVE N'" & Replace(SpostaLdfDa, "'", "''") & "' "
            sql = sql & vbCr & " TO N'" & nomeFileDb & ".LDF',   "
            sql = sql & vbCr & " NOUNLOAD, RECOVERY, STATS = 100 "
            sql = sql & vbCr & "END"
            On Error GoTo Errore
        Else
            sql = sql & vbCr & "RESTORE DATABASE [" & NomeDbSynchro & "]"
            sql = sql & vbCr & " From DISK = N'" & Replace(NomeFile, "'", "''") & "' "
            sql = sql & vbCr & " WITH  "
            sql = sql & vbCr & " FILE = " & Posizione & ",  " & vbCr
            sql = sql & vbCr & " MOVE N'" & Replace(SpostaMdfDa, "'", "''") & "' "
            sql = sql & vbCr & " TO N'" & pathDati & NomeDbSynchro & ".mdf'  ," & vbCr
            sql = sql & vbCr & " MOVE N'" & Replace(SpostaLdfDa, "'", "''") & "' "
            sql = sql & vbCr & " TO N'" & pathDati & NomeDbSynchro & ".LDF',   "
            sql = sql & vbCr & " NOUNLOAD, RECOVERY, STATS = 100 "
            sql = sql & vbCr & "END"
            On Error GoTo Errore
        End If

        On Error GoTo Errore

        cn_master.Execute(sql, , )

        On Error GoTo Errore

        ' Raised to 120 seconds before the procedure call, since the restore can take longer than
        ' the 30-second timeout in the connection string.
        cn_master.CommandTimeout = 120

        sql = " EXEC LoadDbBackupAsDatabase"

        cn_master.Execute(sql, , )

        On Error Resume Next
        sql = ConnServer
        sql = sql & ";DataBase=" & NomeDbSynchro

        ' A connection that opens on the restored database is the signal that enables the import
        ' button.
        cn_temp.Open(sql)
        If cn_temp.State = ADODB.ObjectStateEnum.adStateOpen Then Command9.Enabled = True

        On Error Resume Next
        sql = "drop procedure LoadDbBackupAsDatabase"

        cn_master.Execute(sql, , )

        cn_master.Close()
        cn_temp.Close()
        Close_rrcd()
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Errore = False
        Exit Sub
' Shows the error, flags Errore, saves the last SQL text through SalvaInTxtComando, then resumes
' at PulisciErrore.
Errore:
        MsgBox(Err.Description)
        Errore = True
        SalvaInTxtComando(sql)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Resume PulisciErrore
' Drops the restore procedure if it exists and closes both connections, ignoring errors, so a
' failed run leaves no procedure in master.
PulisciErrore:
        On Error Resume Next
        cn_master.Execute("IF  EXISTS (SELECT * FROM sys.objects WHERE object_id = OBJECT_ID(N'[dbo].[LoadDbBackupAsDatabase]') AND type in (N'P', N'PC')) DROP PROCEDURE [dbo].[LoadDbBackupAsDatabase]", , )
        cn_master.Close()
        cn_temp.Close()
        Exit Sub
' Reached when the probe or reconnection to the temporary server fails; it only restores the
' cursor.
ErroreTemp:
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Exit Sub
    End Sub

    Private Sub Sede_contabilita_aperta()
        Combo3.Text = Nome_Azienda
    End Sub
    ''' <summary>
    ''' Sets the button and title text from Id_LinguaClient; EN, ES, PO and FR have their own texts,
    ''' and any other code gets the Italian ones.
    ''' </summary>
    Private Sub TraduciFormAvvio_importa()

        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Command9.Text = "Import"
                Label21.Text = "Utilities Import"
                Exit Sub

            Case "ES"
                Command9.Text = "Importar"
                Label21.Text = "Importación"
                Exit Sub

            Case "PO"
                Command9.Text = "Importar"
                Label21.Text = "Importação"
                Exit Sub

            Case "FR"
                Command9.Text = "Importer"
                Label21.Text = "Importation d'utilitaires"
                Exit Sub

            Case Else
                Command9.Text = "Importazione"
                Label21.Text = "Utilities Importazione"
                Exit Sub
        End Select


    End Sub

    Private Sub Avvio_importa_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
