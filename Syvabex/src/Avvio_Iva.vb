' Acts as the VAT menu. Each button checks the user's AbilitazioneUtente flags, then opens another
' form by name through TreatForms.LoadForm and hides this one. The invoice-entry paths (Command1,
' Button2) first scan ivatabellacontiutili through the shared recordset rrcd0 and stop unless
' every row has both idconto and idconto1. Those paths, plus Command2 and one branch of Command8,
' rebuild the per-machine scratch table named TempLgg plus NomePc before the target form opens. On
' load the form runs two setup calls, translates its captions and hides Command6, while Button22
' fills DataGrid2 with electronic invoices read through the separate connection cs2.
Imports System.Data.SqlClient
Friend Class Avvio_Iva
	Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' RidimensionaIntestazione replaces this with a command created from cs2 and disposes it right
    ''' after reading, so its value only matters inside that method.
    ''' </summary>
    Dim Command02 As New SqlCommand

    ''' <summary>
    ''' Needs both the VAT and the insert permission; if either is missing, the same message appears
    ''' and the handler stops before any database access.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        If AbilitazioneUtente.AB_Iva = False Then
            MsgBox("Utente non abilitato!" & vbCrLf & "Contattare l'amministratore di sistema")
            Exit Sub
        End If
        If AbilitazioneUtente.AB_Inserisci = False Then
            MsgBox("Utente non abilitato!" & vbCrLf & "Contattare l'amministratore di sistema")
            Exit Sub
        End If

        ' AppStarting signals work in progress; both the success exit and the ContiMancanti path
        ' restore Default.
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting

        TblInput = " select * from ivatabellacontiutili "
        ' Opens the shared rrcd0 with a keyset cursor and pessimistic locking; the recordset is
        ' closed by rrcd0.Close on success and by Close_rrcd on the ContiMancanti path.
        rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' An empty table counts as missing VAT accounts, the same as a row with a null account.
        If rrcd0.EOF Then
            GoTo ContiMancanti
        End If

        ' Each row must have both idconto and idconto1; the first row where IsNt reports either as
        ' empty jumps to ContiMancanti, which skips table creation and form opening.
        Do While rrcd0.EOF = False
            If IsNt(rrcd0.Fields("idconto").Value) = True Or IsNt(rrcd0.Fields("idconto1").Value) = True Then
                GoTo ContiMancanti
            End If
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()

        ' The scratch table must exist before I_Iva opens; CreaTabTmp drops and recreates it, so
        ' rows left from an earlier session on this machine are discarded.
        CreaTabTmp()

        TreatForms.LoadForm("I_Iva", True)
        Me.Hide()
        Me.Cursor = System.Windows.Forms.Cursors.Default

        ' Without this exit the success path would fall into ContiMancanti and show the
        ' missing-accounts message.
        Exit Sub

ContiMancanti:
        ' The jump arrives with rrcd0 still open, so it is closed before the message is shown.
        Close_rrcd()

        Me.Cursor = System.Windows.Forms.Cursors.Default
        MsgBox("Caricare i conti dell'Iva!!")
    End Sub

    ''' <summary>
    ''' Rebuilds the scratch table whose name is TempLgg followed by NomePc, so each workstation
    ''' gets its own copy; for a NomePc of PC01 the table is [TempLggPC01]. Under On Error Resume
    ''' Next a failing DROP, such as on a first run when the table does not exist yet, is skipped. A
    ''' failing CREATE is skipped as well, so callers are not told either way.
    ''' </summary>
    Private Sub CreaTabTmp()
        On Error Resume Next

        sql = "DROP TABLE [TempLgg" & NomePc & "] "
        cn.Execute(sql)

        sql = "CREATE TABLE [TempLgg" & NomePc & "] ("
        ' IDTransazione is an identity column starting at 1 and stepping by 1, so inserts normally
        ' leave it out and SQL Server numbers the rows.
        sql = sql & vbCrLf & "[IDTransazione] [int] IDENTITY(1,1) NOT NULL"
        sql = sql & vbCrLf & ",[NumeroTransazioneTemp] [nvarchar](50) NULL"
        sql = sql & vbCrLf & ",[NumeroTransazione] [int] NULL"
        sql = sql & vbCrLf & ",[DataTransazione] [smalldatetime] NULL"
        sql = sql & vbCrLf & ",[IDConto] [int] NULL"
        sql = sql & vbCrLf & ",[IDContatto] [int] NULL"
        sql = sql & vbCrLf & ",[IdValuta] [int] NULL"
        ' The four amount columns are NOT NULL with default 0, so an insert that omits them stores
        ' zero instead of failing.
        sql = sql & vbCrLf & ",[ImportoDepositi] [decimal](18, 2) NOT NULL Default 0"
        sql = sql & vbCrLf & ",[ImportoPrelievi] [decimal](18, 2) NOT NULL Default 0"
        sql = sql & vbCrLf & ",[Description] [nvarchar](255) NULL"
        sql = sql & vbCrLf & ",[Ref_Nr] [nvarchar](255) NULL"
        sql = sql & vbCrLf & ",[EuroDepositi] [decimal](18, 2) NOT NULL Default 0"
        sql = sql & vbCrLf & ",[EuroPrelievi] [decimal](18, 2) NOT NULL Default 0"
        sql = sql & vbCrLf & ",[IdProgetto] [int] NULL"
        sql = sql & vbCrLf & ",[DataReport] [smalldatetime] NULL"
        sql = sql & vbCrLf & ",[ID_CPartita] [int] NULL"
        sql = sql & vbCrLf & ",[IDContatto1] [int] NULL"
        sql = sql & vbCrLf & ",[IdAutoNumber] [int] NULL"
        sql = sql & vbCrLf & ",[IdSede] [int] NULL"
        sql = sql & vbCrLf & ",[IdProgettoAdmin] [int] NULL"

        sql = sql & vbCrLf & ",[ProgressivoEuro] [decimal](18, 2) NULL"
        sql = sql & vbCrLf & ",[ProgressivoLocal] [decimal](18, 2) NULL"
        sql = sql & vbCrLf & ",[IdProgettoRendiconto] [int] NULL"
        sql = sql & vbCrLf & ",[idGruppo] [int] NULL"


        ' TipoIva holds at most two characters and NumeroFatturaAcquisto at most fifteen; longer
        ' values do not fit these columns.
        sql = sql & vbCrLf & ",[SezIva] [int] NULL"
        sql = sql & vbCrLf & ",[TipoIva] [nvarchar](2) NULL"
        sql = sql & vbCrLf & ",[NumeroFattura] [int] NULL"
        sql = sql & vbCrLf & ",[NumeroFatturaAcquisto] [nvarchar](15) NULL"
        sql = sql & vbCrLf & ",[DataFattura] [smalldatetime] NULL"
        sql = sql & vbCrLf & ",[TraIva] [int] NULL"
        ' Aliquota and QuotaDeduzione are float, so they hold approximate values, unlike the
        ' decimal amounts; TassoCambio keeps only two decimal places.
        sql = sql & vbCrLf & ",[Aliquota] [float] NULL"
        sql = sql & vbCrLf & ",[QuotaDeduzione] [float] NULL"
        sql = sql & vbCrLf & ",[TassoCambio] [decimal](18, 2) NULL"
        sql = sql & vbCrLf & ",[IdSedeCompetenza] [int] NULL"
        sql = sql & vbCrLf & ",[Spunta] [smallint] NULL"
        sql = sql & vbCrLf & ",[Correzione] [smallint] NULL"
        sql = sql & vbCrLf & ",[Definito] [smallint] NULL"
        sql = sql & vbCrLf & ",[idSedeAmm] [int] NULL"
        sql = sql & vbCrLf & ",[idPagamento] [int] NULL"
        sql = sql & vbCrLf & ",[badge] [nvarchar](20) NULL"

        sql = sql & vbCrLf & ",[NrRes] INT NULL"
        sql = sql & vbCrLf & ",[Quantita] Decimal(12,2) NULL"
        sql = sql & vbCrLf & ",[Prezzo] Decimal(18,2) NULL"
        sql = sql & vbCrLf & ",[NrPr] nvarchar(20) NULL"
        sql = sql & vbCrLf & " )"

        ' The whole definition is sent as one statement; the vbCrLf separators only break the text
        ' into lines.
        cn.Execute(sql)
    End Sub

    ''' <summary>
    ''' Same two-permission gate as Command1, but it opens the error search form without checking
    ''' accounts or rebuilding the scratch table.
    ''' </summary>
    Private Sub Command10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command10.Click
        If AbilitazioneUtente.AB_Iva = False Then
            MsgBox("Utente non abilitato!" & vbCrLf & "Contattare l'amministratore di sistema")
            Exit Sub
        End If
        If AbilitazioneUtente.AB_Inserisci = False Then
            MsgBox("Utente non abilitato!" & vbCrLf & "Contattare l'amministratore di sistema")
            Exit Sub
        End If

        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        TreatForms.LoadForm("Find_error_Iva", True)
        Me.Hide()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Gated by both permissions; unlike Command10 it leaves the cursor unchanged.
    ''' </summary>
    Private Sub Command11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command11.Click
        If AbilitazioneUtente.AB_Iva = False Then
            MsgBox("Utente non abilitato!" & vbCrLf & "Contattare l'amministratore di sistema")
            Exit Sub
        End If
        If AbilitazioneUtente.AB_Inserisci = False Then
            MsgBox("Utente non abilitato!" & vbCrLf & "Contattare l'amministratore di sistema")
            Exit Sub
        End If

        TreatForms.LoadForm("Iva_VisualizzaSospesi", True)
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Rebuilds the scratch table before the invoice-edit form opens but, unlike Command1, does not
    ''' check the VAT account table first.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click

        If AbilitazioneUtente.AB_Iva = False Then
            MsgBox("Utente non abilitato!" & vbCrLf & "Contattare l'amministratore di sistema")
            Exit Sub
        End If
        If AbilitazioneUtente.AB_Inserisci = False Then
            MsgBox("Utente non abilitato!" & vbCrLf & "Contattare l'amministratore di sistema")
            Exit Sub
        End If

        CreaTabTmp()
        TreatForms.LoadForm("I_Iva_Modifica", True)
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Only the VAT permission is needed here, as for the other print and view buttons Command4,
    ''' Command5 and Command6; the insert check is skipped.
    ''' </summary>
    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        If AbilitazioneUtente.AB_Iva = False Then
            MsgBox("Utente non abilitato!" & vbCrLf & "Contattare l'amministratore di sistema")
            Exit Sub
        End If

        TreatForms.LoadForm("I_IvaPreparaStampe", True)
        Me.Hide()
    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        If AbilitazioneUtente.AB_Iva = False Then
            MsgBox("Utente non abilitato!" & vbCrLf & "Contattare l'amministratore di sistema")
            Exit Sub
        End If

        TreatForms.LoadForm("I_Iva_stamparegistri", True)
        Me.Hide()
    End Sub

    Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command5.Click
        If AbilitazioneUtente.AB_Iva = False Then
            MsgBox("Utente non abilitato!" & vbCrLf & "Contattare l'amministratore di sistema")
            Exit Sub
        End If

        TreatForms.LoadForm("Iva_Visualizza_Dettagli", True)
        Me.Hide()
    End Sub

    Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
        If AbilitazioneUtente.AB_Iva = False Then
            MsgBox("Utente non abilitato!" & vbCrLf & "Contattare l'amministratore di sistema")
            Exit Sub
        End If

        TreatForms.LoadForm("Frm_ElenchiIva", True)
        Me.Hide()


    End Sub

    ''' <summary>
    ''' Closing raises FormClosed, whose handler calls Back_Form.
    ''' </summary>
    Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click

        Me.Close()
    End Sub

    ''' <summary>
    ''' Needs only the insert permission and reports a refusal with S_NonAutorizzato instead of the
    ''' fixed message used by the other buttons.
    ''' </summary>
    Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click

        If AbilitazioneUtente.AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If

        ' When IsNt treats the result of F_TraivaCorr as empty, the user goes to
        ' TraivaCorrispettivi; only otherwise is the scratch table rebuilt and I_IvaCorrispettivi
        ' opened.
        If IsNt(F_TraivaCorr()) Then
            TreatForms.LoadForm("TraivaCorrispettivi", True)
            Me.Hide()
        Else
            CreaTabTmp()
            TreatForms.LoadForm("I_IvaCorrispettivi", True)
            Me.Hide()
        End If


    End Sub

    ''' <summary>
    ''' Opens the same form as the first branch of Command8, with no permission check.
    ''' </summary>
    Private Sub Command9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command9.Click
        TreatForms.LoadForm("TraivaCorrispettivi", True)
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only if attached with AddHandler; it opens the same form
    ''' as Button1.
    ''' </summary>
    Private Sub DataGrid2_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        TreatForms.LoadForm("I_TrattamentoIva", True)
        Me.Hide()
    End Sub

    Private Sub Avvio_Iva_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' Under On Error Resume Next, a failure in either setup call is skipped and loading
        ' continues.
        On Error Resume Next
        Controlla_correzione_Buste.CreaTemp()

        TraduciFormAvvio_Iva()

        '######  CARICAMENTO TRATTAMENTO IVA PER EVITARE DI PERDERE TEMPO PER ELENCHI IVA

        CreaRigaFattura(False, "", 0, "")

        ' Hidden at every load, so Command6_Click cannot be reached from the menu unless the
        ' button is made visible again.
        Command6.Visible = False

    End Sub


    ''' <summary>
    ''' Repeats the account check and scratch-table rebuild of Command1 but opens I_IvaIntra, so a
    ''' change to the check has to be made in both handlers.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If AbilitazioneUtente.AB_Iva = False Then
            MsgBox("Utente non abilitato!" & vbCrLf & "Contattare l'amministratore di sistema")
            Exit Sub
        End If

        If AbilitazioneUtente.AB_Inserisci = False Then
            MsgBox("Utente non abilitato!" & vbCrLf & "Contattare l'amministratore di sistema")
            Exit Sub
        End If

        Me.Cursor = System.Windows.Forms.Cursors.AppStarting

        TblInput = " select * from ivatabellacontiutili "
        rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If rrcd0.EOF Then
            GoTo ContiMancanti
        End If

        Do While rrcd0.EOF = False
            If IsNt(rrcd0.Fields("idconto").Value) = True Or IsNt(rrcd0.Fields("idconto1").Value) = True Then
                GoTo ContiMancanti
            End If
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()

        CreaTabTmp()

        TreatForms.LoadForm("I_IvaIntra", True)
        Me.Hide()
        Me.Cursor = System.Windows.Forms.Cursors.Default

        Exit Sub

ContiMancanti:
        Close_rrcd()

        Me.Cursor = System.Windows.Forms.Cursors.Default
        MsgBox("Caricare i conti dell'Iva!!")

    End Sub

    ''' <summary>
    ''' No permission check; the tax treatment form opens directly.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        TreatForms.LoadForm("I_TrattamentoIva", True)
        Me.Hide()
    End Sub


    ''' <summary>
    ''' Runs whether the form is closed by Command7 or by the window's close box, so Back_Form runs
    ''' whenever this menu closes.
    ''' </summary>
    Private Sub Avvio_Iva_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Back_Form()
    End Sub

    Private Sub Button20_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button20.Click
        ' The purchase and sales import buttons need only the insert permission.
        If AbilitazioneUtente.AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        TreatForms.LoadForm("ImportaFEIVA_ACQ", True)
        Me.Hide()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        If AbilitazioneUtente.AB_Inserisci = False Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        TreatForms.LoadForm("ImportaFEIVA_VEN", True)
        Me.Hide()
    End Sub
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

    ''' <summary>
    ''' Each click reloads the grid, replacing the earlier rows and column settings.
    ''' </summary>
    Private Sub Button22_Click(sender As Object, e As EventArgs) Handles Button22.Click
        RidimensionaIntestazione(DataGrid2)

    End Sub

    ''' <summary>
    ''' Reads electronic invoices registered after Id_DataBilancio, adds the contact name, project
    ''' title and document type description, and binds the result to the grid passed in. The
    ''' parameter is Object, so every member call is late-bound and only resolves at run time on a
    ''' grid-like control. An error before the column layout shows its description, and Resume Next
    ''' continues with the following statement.
    ''' </summary>
    Public Sub RidimensionaIntestazione(DataGrid2 As Object)
        On Error GoTo Errore

        sql = " SELECT        "
        sql = sql & vbCrLf & "  FE.SezIva"
        sql = sql & vbCrLf & " , FE.TipoIva"
        sql = sql & vbCrLf & " , C.NomeSocietà"
        sql = sql & vbCrLf & " , FE.NumeroTransazione"
        sql = sql & vbCrLf & " , FE.DataTransazione"
        sql = sql & vbCrLf & " , FE.Data"
        sql = sql & vbCrLf & " , FE.DataReport"
        sql = sql & vbCrLf & " , FE.Causale"
        sql = sql & vbCrLf & " , P.TitoloBreve"
        sql = sql & vbCrLf & " , FE.TipoDocumento"
        sql = sql & vbCrLf & " , TD.Descrizione"
        sql = sql & vbCrLf & " , FE.ISOVal"
        sql = sql & vbCrLf & " , FE.ImportoTotaleDocumento"
        ' Inner joins drop any invoice whose contact, project or document type has no matching
        ' row, so such invoices never reach the grid.
        sql = sql & vbCrLf & " FROM  FattureElettroniche AS FE"
        sql = sql & vbCrLf & " INNER JOIN   contatti AS C ON FE.IdContatto = C.IdContatto "
        sql = sql & vbCrLf & " INNER JOIN   progetti AS P ON FE.IdProgettoRendiconto = P.ID "
        sql = sql & vbCrLf & " INNER JOIN   FE_TipoDoc AS TD ON FE.TipoDocumento = TD.Codice"

        sql = sql & vbCrLf & " WHERE 1 = 1"

        ' The test is strictly greater than, so invoices dated exactly on the balance date are
        ' left out; the date text from StringaData is concatenated straight into the SQL.
        sql = sql & vbCrLf & " AND FE.DataTransazione > " & StringaData(Id_DataBilancio)

        sql = sql & vbCrLf & " ORDER BY"
        sql = sql & vbCrLf & "  FE.SezIva"
        sql = sql & vbCrLf & " , FE.TipoIva"
        sql = sql & vbCrLf & " , FE.Data"
        sql = sql & vbCrLf & " , C.NomeSocietà"
        sql = sql & vbCrLf & " , FE.NumeroTransazione"

        ' Apri_Cs2 opens cs2 before the command is created from it; the connection is closed again
        ' once the grid is bound.
        Apri_Cs2()
        Dim dt As New DataTable
        Command02 = cs2.CreateCommand()
        Command02.CommandText = sql
        dt.Clear()
        ' DataTable.Load reads the whole result set, so the command can be disposed before
        ' binding.
        dt.Load(Command02.ExecuteReader)

        Command02.Dispose()

        DataGrid2.InitializeLifetimeService()


        ' The table is wrapped in a BindingSource because the auto-filter header cells filter
        ' through the grid's binding source.
        Dim binder As New BindingSource(dt, Nothing)

        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = binder

        '--- auto filter
        If DataGrid2.DataSource IsNot Nothing Then
            For Each col As DataGridViewColumn In DataGrid2.Columns
                ' Each header cell is replaced by an auto-filter cell built from the existing one,
                ' which gives the column its drop-down filter.
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)

                col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)

            Next
        End If
        '--- end auto filter

        DataGrid2.RowTemplate.Height = 19
        cs2.Close()
        DataGrid2.Refresh()

        ' From here on errors are ignored, so if the query returns fewer columns than expected the
        ' remaining widths and captions are skipped without a message.
        FormattaIntestazione(DataGrid2)
        On Error Resume Next
        ' Indexes follow the SELECT order: 2 NomeSocietà, 3 NumeroTransazione, 4 DataTransazione,
        ' 5 Data, 6 DataReport (hidden), 7 Causale, 8 TitoloBreve, 9 TipoDocumento, 10
        ' Descrizione, 11 ISOVal and 12 ImportoTotaleDocumento, so reordering the query shifts
        ' every width and caption.
        DataGrid2.Columns(0).Width = 40
        DataGrid2.Columns(1).Width = 40

        DataGrid2.Columns(2).Width = 180
        DataGrid2.Columns(3).Width = 70
        DataGrid2.Columns(4).Width = 70
        DataGrid2.Columns(5).Width = 70
        DataGrid2.Columns(6).Visible = False
        DataGrid2.Columns(7).Width = 180
        DataGrid2.Columns(8).Width = 120
        DataGrid2.Columns(9).Width = 40
        DataGrid2.Columns(10).Width = 160
        DataGrid2.Columns(11).Width = 50

        DataGrid2.Columns(2).Headertext = "Intestatario"
        DataGrid2.Columns(3).Headertext = "Nr.Reg"
        DataGrid2.Columns(4).Headertext = "Data Reg."
        DataGrid2.Columns(6).Headertext = "Data Rep."
        DataGrid2.Columns(5).Headertext = "Data F."
        DataGrid2.Columns(7).Headertext = "Causale"
        DataGrid2.Columns(8).Headertext = "Progetto Comp."
        DataGrid2.Columns(9).Headertext = "Tipo"
        DataGrid2.Columns(10).Headertext = "Tipo Documento"
        DataGrid2.Columns(11).Headertext = "Val"


        ' A single pass over column 12, the total amount; the format shows 1234.5 as 1,234.50,
        ' right-aligned.
        For i = 12 To 12
            DataGrid2.Columns(i).DefaultCellStyle.Format = "#,##0.00"

            DataGrid2.Columns(i).Width = 90
            DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Next

        ' Keeps the success path out of the Errore handler.
        Exit Sub
Errore:
        MsgBox(Err.Description)

        ' Resume Next continues after the failing statement, so the later layout steps still run
        ' once the message is closed.
        Resume Next
    End Sub

    ''' <summary>
    ''' Colours every column light yellow and marks each one read-only while the grid's own ReadOnly
    ''' flag is left False, so individual cells cannot be edited.
    ''' </summary>
    Private Sub FormattaIntestazione(DataGrid2 As Object)
        On Error Resume Next

        With DataGrid2
            For i = 0 To .ColumnCount - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
            Next i
        End With

        DataGrid2.ReadOnly = False
        With DataGrid2
            For i = 0 To .ColumnCount - 1
                .Columns(i).ReadOnly = True
            Next i
        End With
    End Sub

    ''' <summary>
    ''' Chooses captions by Id_LinguaClient: EN, ES, PO and FR have their own texts, and any other
    ''' code gets the Italian captions; errors are skipped so a missing control does not stop
    ''' loading.
    ''' </summary>
    Private Sub TraduciFormAvvio_Iva()
        On Error Resume Next

        ' A new language needs its own Case that sets every caption listed here; a control left
        ' out keeps whatever text it already had.
        Select Case Id_LinguaClient
            Case "EN"
                _SSTab1_TabPage0.Text = "Data entry"
                _SSTab1_TabPage2.Text = "Prints and Views"
                Button1.Text = "Tax treatment"
                Button2.Text = "Auto-Invoice Insertion"
                Button20.Text = "Import Purchase Invoices"
                Button3.Text = "Import Sales Invoices"
                Command1.Text = "Entering Invoices"
                Command10.Text = "Find errors"
                Command11.Text = "Suspended VAT"
                Command2.Text = "Edit Invoices"
                Command3.Text = "Periodic settlement"
                Command4.Text = "Vat Journal"
                Command5.Text = "Sectional view VAT with C / account"
                Command6.Text = "List Customers / Suppliers"
                Command8.Text = "Insertion Corrispettivi"
                Command9.Text = "Treatment Corrispettivi"
                Label21.Text = "Manage VAT"
                TabPage1.Text = "Electronic Invoices - Import"
            Case "ES"
                _SSTab1_TabPage0.Text = "Introducción de datos"
                _SSTab1_TabPage2.Text = "Impresiones y vistas"
                Button1.Text = "Tratamiento fiscal"
                Button2.Text = "Inserción automática de facturas"
                Button20.Text = "Importar facturas de compra"
                Button3.Text = "Importar facturas de ventas"
                Command1.Text = "Entrando Facturas"
                Command10.Text = "Buscar Errores"
                Command11.Text = "IVA suspendido"
                Command2.Text = "Enmendarfaturas"
                Command3.Text = "Pago periódico"
                Command4.Text = "Diario Iva"
                Command5.Text = "Seccional vista Iva con C / Cuenta"
                Command6.Text = "Lista de Clientes / Proveedores"
                Command8.Text = "Inserción Corrispettivi"
                Command9.Text = "Tratamiento Corrispettivi"
                Label21.Text = "Administrar Iva"
                TabPage1.Text = "Facturas Electrónicas - Importación"
            Case "PO"
                _SSTab1_TabPage0.Text = "Entrada de Dados"
                _SSTab1_TabPage2.Text = "Impressões e Visualizações"
                Button1.Text = "Tratamento fiscal"
                Button2.Text = "Inserção automática de fatura"
                Button20.Text = "Importar faturas de compra"
                Button3.Text = "Importar faturas de vendas"
                Command1.Text = "Entrando Facturas"
                Command10.Text = "Pesquisar Erros"
                Command11.Text = "IVA suspenso"
                Command2.Text = "Correção facturas"
                Command3.Text = "Pagamento periódico"
                Command4.Text = "Jornal Iva"
                Command5.Text = "Iva vista seccional com C / Conto"
                Command6.Text = "Lista de clientes / fornecedores"
                Command8.Text = "Inserção Corrispettivi"
                Command9.Text = "Tratamento Corrispettivi"
                Label21.Text = "Gestão Iva"
                TabPage1.Text = "Faturas Eletrónicas - Importação"
            Case "FR"
                _SSTab1_TabPage0.Text = "Saisie de données"
                _SSTab1_TabPage2.Text = "Impressions et vues"
                Button1.Text = "Traitement fiscal"
                Button2.Text = "Insertion automatique de facture"
                Button20.Text = "Importer les factures d'achat"
                Button3.Text = "Importer les factures de vente"
                Command1.Text = "Saisie des factures"
                Command10.Text = "Recherche erreur"
                Command11.Text = "TVA suspendue"
                Command2.Text = "Correction les factures"
                Command3.Text = "Paiement périodique"
                Command4.Text = "Iva journal"
                Command5.Text = "Vue en coupe Iva avec C / cont"
                Command6.Text = "Liste clients / fournisseurs"
                Command8.Text = "Insertion Corrispettivi"
                Command9.Text = "Traitement Corrispettivi"
                Label21.Text = "Gestion Iva"
                TabPage1.Text = "Factures électroniques - Importation"
            Case Else
                _SSTab1_TabPage0.Text = "Inserimento Dati"
                _SSTab1_TabPage2.Text = "Stampe e Visualizzazioni"
                Button1.Text = "Trattamento Iva"
                Button2.Text = "Inserimento Auto-Fatture"
                Button20.Text = "Importa FattureAcquisti"
                Button3.Text = "Importa Fatture Vendite"
                Command1.Text = "Inserimento Fatture"
                Command10.Text = "Ricerca errori"
                Command11.Text = "Iva Sospesa"
                Command2.Text = "Correzione  Fatture"
                Command3.Text = "Liquidazione periodica"
                Command4.Text = "Giornale Iva"
                Command5.Text = "Visualizzazione Sezionali Iva con C/partite"
                Command6.Text = "Elenco Clienti/Fornitori"
                Command8.Text = "Inserimento Corrispettivi"
                Command9.Text = "Trattamento Corrispettivi"
                Label21.Text = "Gestione Iva"
                TabPage1.Text = "Fatture Elettroniche - Importazione"
        End Select
    End Sub

End Class
