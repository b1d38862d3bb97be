' Code-behind for a form that records double-entry transactions with a currency. On load it resets
' the default values and rebuilds a per-workstation scratch table `TempLgg<NomePc>`. It then fills
' the lookup combos, prepares data entry and enables only what the current site may use. On
' activation, if the shared `Ripeti` flag is set, it reloads the contact list once. On resize it
' stacks the grid, panel and tab control vertically, and on close it fills null flag columns in
' `Partitadoppia` before calling `Back_Form`.
Imports VB = Microsoft.VisualBasic
Partial Friend Class I_partita_doppia_ConValuta
    Inherits System.Windows.Forms.Form

    Private Sub I_partita_doppia_ConValuta_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' `Ripeti` is cleared before reloading, so the reload runs only on the first activation
        ' after the flag is raised. This query has no `Chiuso` filter, unlike the one in Load.
        If Ripeti Then
            Ripeti = False
            On Error Resume Next
            CaricaCB2(DataCombo2, "SELECT  IdContatto, NomeSocietà + ' ' + ISNULL(Badge, '') as nomesocietà From contatti ORDER BY NomeSocietà + ' ' + ISNULL(Badge, '')", "nomesocietà", "idcontatto")
        End If
    End Sub
    Private Sub I_partita_doppia_ConValuta_Resize(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        On Error Resume Next
        DataGrid2.Width = Me.Width - 25
        ' The grid takes whatever height is left after its top, a 55-pixel margin, the tab control
        ' and the panel. For example, a form 600 high with the grid top at 80, the tab control at
        ' 150 and the panel at 40 gives 600-80-55-150-40 = 275.
        DataGrid2.Height = Me.Height - DataGrid2.Top - 55 - TabControl1.Height - Panel1.Height
        TabControl1.Width = DataGrid2.Width
        Label21.Width = Me.Width
        ' The height argument of 0 is ignored because `BoundsSpecified` omits `Height`, so the
        ' label keeps its own height. The same applies to the panel and tab control calls below.
        Label21.SetBounds(0, 0, Me.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
        Dim topposition As Integer = DataGrid2.Top + DataGrid2.Height + 12
        Panel1.SetBounds(12, topposition, DataGrid2.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
        ' The tab control is placed 12 pixels below the grid plus the panel's height, so it sits
        ' directly under the panel.
        topposition = DataGrid2.Top + DataGrid2.Height + 12 + Panel1.Height
        TabControl1.SetBounds(12, topposition, DataGrid2.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
    End Sub
    Private Sub I_partita_doppia_ConValuta_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        C_Valuta = 0
        ' In this single-line If, all four statements after Then depend on V_vellalor.
        If V_vellalor = True Then NrRes.Visible = False : Label17.Visible = False : Quantita.Visible = False : Label33.Visible = False
        Ripeti = False


        Data.Text = DateAndTime.Today
        Data_report.Text = DateAndTime.Today
        saldoeuro.Text = "0,00"
        Saldo1.Text = "0,00"
        Command5.Visible = False
        ' From here on, any failing statement is skipped. This lets the DROP below pass silently
        ' when the table does not exist yet.
        On Error Resume Next
        ' Appending `NomePc` to the table name gives each workstation its own scratch table. This
        ' is the table that `delete from templgg` empties later in Load.
        sql = "DROP TABLE [TempLgg" & NomePc & "] "
        cn.Execute(sql)
        ' The scratch table is recreated with every column it needs, including identity
        ' `IDTransazione` and amount columns that default to 0.
        sql = "CREATE TABLE [TempLgg" & NomePc & "] ("
        sql = sql & vbCrLf & "[IDTransazione] [int] IDENTITY(1,1) NOT NULL"
        sql = sql & vbCrLf & ",[NumeroTransazioneTemp] [nvarchar](50) NULL"
        sql = sql & vbCrLf & ",[NumeroTransazione] [int] NULL"
        sql = sql & vbCrLf & ",[DataTransazione] [smalldatetime] NULL"
        sql = sql & vbCrLf & ",[IDConto] [int] NULL"
        sql = sql & vbCrLf & ",[IDContatto] [int] NULL"
        sql = sql & vbCrLf & ",[IdValuta] [int] NULL"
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
        sql = sql & vbCrLf & ",[SezIva] [int] NULL"
        sql = sql & vbCrLf & ",[TipoIva] [nvarchar](2) NULL"
        sql = sql & vbCrLf & ",[NumeroFattura] [int] NULL"
        sql = sql & vbCrLf & ",[NumeroFatturaAcquisto] [nvarchar](15) NULL"
        sql = sql & vbCrLf & ",[DataFattura] [smalldatetime] NULL"
        sql = sql & vbCrLf & ",[TraIva] [int] NULL"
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
        cn.Execute(sql)

        ' The load-time contact list excludes contacts with `Chiuso = 1`.
        CaricaCB2(DataCombo2, "SELECT  IdContatto, NomeSocietà + ' ' + ISNULL(Badge, '') as nomesocietà From contatti WHERE NOT Chiuso = 1 ORDER BY NomeSocietà + ' ' + ISNULL(Badge, '')", "nomesocietà", "idcontatto")
        CaricaCB2(DcProgetto, "SELECT ID,TitoloBreve From progetti ORDER BY Titolobreve", "TitoloBreve", "id")
        CaricaCB2(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaCB2(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")

        CaricaCBValute2(DataCombo3)
        C_SedeCompetenza = Id_SedeGlobale
        C_SedeAmm = Id_SedeGlobale

        DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
        DataCombo2.Text = CaricaValore("contatti", "NomeSocietà + ' ' + ISNULL(Badge, '')", "idcontatto", C_Contatto)

        ' Empties the scratch table. If the DROP or CREATE above failed under Resume Next, this
        ' still clears any rows left in an existing table.
        sql = "delete  from templgg" & NomePc
        cn.Execute(sql)
        Prepara_inserimento()
        ' `Frame2` starts disabled and the `Dare`/`avere` totals start at zero.
        Frame2.Enabled = False
        Dare.Text = "0,00"
        avere.Text = "0,00"
        ' The administrative-site combo and its label are shown only when `UsaSedeAmm()` returns
        ' True.
        If UsaSedeAmm() = True Then
            ComboSedeAmm.Visible = True
            Label1.Visible = True
        Else
            ComboSedeAmm.Visible = False
            Label1.Visible = False
        End If
        On Error Resume Next
        ComboLingua.Visible = False
        ComboLingua.Text = Id_LinguaClient
        ' When `Id_SedeGlobale` is above 1, `Button2`, `Command8` and `Command28` stay disabled.
        If Id_SedeGlobale > 1 Then Button2.Enabled = False
        If Id_SedeGlobale > 1 Then Command8.Enabled = False
        If Id_SedeGlobale > 1 Then Command28.Enabled = False
        TraduciFormI_partita_doppia_ConValuta()
        Command5.Visible = True
        Check3.CheckState = System.Windows.Forms.CheckState.Unchecked
        C_Contatto = 0
        DcProgetto.Focus()
        Exit Sub
ErrHand:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)

        Resume Next
    End Sub

    Private Sub I_partita_doppia_ConValuta_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        On Error Resume Next
        ' Fills null `Correzione`, `Spunta`, `ReportLocked` and `definito` with 0 across the whole
        ' table, not just this session's rows. Each UPDATE runs under Resume Next, so one failure
        ' does not stop the rest.
        sql = "Update Partitadoppia set Correzione = 0 where Correzione IS NULL"
        cn.Execute(sql)
        sql = "Update Partitadoppia set Spunta = 0 where Spunta IS NULL"
        cn.Execute(sql)
        sql = "Update Partitadoppia set ReportLocked = 0 where ReportLocked IS NULL"
        cn.Execute(sql)
        sql = "Update Partitadoppia set definito = 0 where definito IS NULL"
        cn.Execute(sql)
        ' A `definito` stored as -1, which is VB's True value, is normalised to 1.
        sql = "Update Partitadoppia set definito = 1 where definito = -1"
        cn.Execute(sql)
        Back_Form()
    End Sub

End Class
