' Sets up a year-end closing form for debtors. On load it fills the project, contact and site
' combo boxes from tables joined to partitadoppia, and rebuilds a work table named after this PC.
' It sets a default closing date and checks that both transitory accounts exist before showing
' totals. CalcolaTotali splits the euro balance up to the date in Data into rows whose
' idprogettorendiconto is 10000001 and all other rows, optionally limited to one contact. The
' shared fields sql, C_Contatto, C_ProgettoComp and rrcd30 carry state between the two steps, and
' Data.Text must hold a date before CalcolaTotali runs.
Option Strict Off
Option Explicit On
Partial Friend Class ChiusuraDebitoriCAuto
    Inherits System.Windows.Forms.Form

    Private Sub ChiusuraDebitoriCAuto_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' These filters are reset on every load, and CalcolaTotali reads C_Contatto and
        ' C_ProgettoComp to decide which WHERE clauses to add.
        C_FiltraComp = 0
        C_ProgettoComp = 0
        C_Contatto = 0

        ' Only projects used as idprogettorendiconto by at least one partitadoppia row are listed,
        ' and the GROUP BY collapses the one-row-per-transaction duplicates that the join
        ' produces.
        sql = "SELECT ID, titolobreve "
        sql = sql & vbCrLf & " From progetti P"
        sql = sql & vbCrLf & " inner join partitadoppia PP on PP.idprogettorendiconto = p.id "
        sql = sql & vbCrLf & " group by ID, titolobreve "
        sql = sql & vbCrLf & " ORDER BY Titolobreve"
        CaricaCB(DcProgettoL, sql, "titolobreve", "id")

        ' From here on a failing statement is skipped and execution goes on, so an error in the
        ' contacts or sites query does not stop the load.
        On Error Resume Next
        ' Contacts are limited to those with at least one transaction dated after LaDataDef().
        sql = "SELECT     P.IdContatto, Nomesocietà AS nomeconto"
        sql = sql & vbCrLf & " FROM        contatti AS P"
        sql = sql & vbCrLf & " inner join partitadoppia PP on PP.idcontatto = p.idcontatto "
        sql = sql & vbCrLf & " where pp.datatransazione > " & StringaData(LaDataDef())
        sql = sql & vbCrLf & " GROUP BY P.IdContatto, Nomesocietà"
        sql = sql & vbCrLf & " order by  Nomesocietà "
        CaricaCB(DataCombo2, sql, "nomeconto", "idcontatto")
        On Error Resume Next
        ' Sites come through idsedecompetenza, with the same date limit as the contacts.
        sql = "SELECT  "
        sql = sql & vbCrLf & " E.Idsede, "
        sql = sql & vbCrLf & " E.città "
        sql = sql & vbCrLf & " From elencosedi E inner join partitadoppia P on P.idsedecompetenza= e.idsede"
        sql = sql & vbCrLf & " where p.datatransazione > " & StringaData(LaDataDef())
        sql = sql & vbCrLf & " GROUP BY E.Idsede,E.città"
        sql = sql & vbCrLf & " ORDER BY E.città"
        CaricaCB(DcSedi, sql, "città", "idsede")

        On Error Resume Next
        On Error Resume Next
        If F_UsaCaEconomico() = True Then
            Check2.CheckState = 1
        End If
        On Error Resume Next
        Check2.CheckState = 1

        ' The table name carries the PC name so each machine has its own copy. Dropping and
        ' recreating it on every load starts it empty, restarts IDENTITY at 1 and gives Spunta its
        ' 0 default.
        NomeTabella = "ChiusuraAutoOng" & NomePc
        If VerificaEsisteTabella(NomeTabella) = True Then
            sql = "drop TABLE [" & NomeTabella & "] "
            EseguiSqlComm(sql)
        End If

        sql = "CREATE TABLE [" & NomeTabella & "] ("
        sql = sql & vbCrLf & "  [IDTransazione] [int] IDENTITY (1, 1) NOT NULL ,"
        sql = sql & vbCrLf & "  [idgruppo] [int] NULL ,"
        sql = sql & vbCrLf & "  [IDConto] [int] NULL ,"
        sql = sql & vbCrLf & "  [IDContatto] [int] NULL ,"
        sql = sql & vbCrLf & "  [IdValuta] [int] NULL ,"
        sql = sql & vbCrLf & "  [ImportoDepositi] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [ImportoPrelievi] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [EuroDepositi] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [EuroPrelievi] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [DValuta] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [AValuta] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [IdProgetto] [int] NULL ,"
        sql = sql & vbCrLf & "  [Spunta] [Bit] not NULL default '0' ,"
        sql = sql & vbCrLf & "  [idprogettorendiconto] [int] NULL ,"
        sql = sql & vbCrLf & "  [IdSedeAmm] [int] NULL,"
        sql = sql & vbCrLf & "  [IdSedeCompetenza] [int] NULL,"
        sql = sql & vbCrLf & "  [C_Valuta] [int] NULL ,"
        sql = sql & vbCrLf & "  [C_Progetto] [int] NULL ,"
        sql = sql & vbCrLf & "  [C_Amm] [int] NULL,"
        sql = sql & vbCrLf & "  [C_Comp] [int] NULL,"
        sql = sql & vbCrLf & "  [Min_Valuta] [int] NULL ,"
        sql = sql & vbCrLf & "  [Min_Progetto] [int] NULL ,"
        sql = sql & vbCrLf & "  [Min_Comp] [int] NULL,"
        sql = sql & vbCrLf & "  [Min_Amm] [int] NULL"
        sql = sql & vbCrLf & ",  [Badge] nvarchar(20) NULL"
        sql = sql & vbCrLf & ") "
        EseguiSqlComm(sql)
        On Error Resume Next
        ' The hidden combo only holds the client language id, and it is set before the form's text
        ' is translated.
        ComboLingua.Visible = False
        ComboLingua.Text = Id_LinguaClient
        On Error Resume Next
        TraduciFormChiusuraDebitoriCAuto()
        C_Contatto = 0

        ' An empty date defaults to 31 December of the year after F_DataBilancio, so a balance
        ' date in 2023 gives 31/12/2024. CalcolaTotali needs this, since it applies CDate to
        ' Data.Text.
        If IsNt(Data.Text) = True Then
            Data.Text = DateSerial(Year(F_DataBilancio) + 1, 12, 31)
        End If
        ' The form closes without computing totals if either transitory account id is missing, and
        ' the economic one is checked first.
        If IsNt(F_IdContoTransitorioE()) = True Then
            MsgBox(S_WarnTransitorioEco)
            Me.Close()
            Exit Sub
        End If
        If IsNt(F_IdContoTransitorio()) = True Then
            MsgBox(S_WarnTransitorioPatr)
            Me.Close()
            Exit Sub
        End If
        Ridimensiona()
        CalcolaTotali()
        Data.Focus()
        Exit Sub
        On Error GoTo errore_caricamento
errore_caricamento:
        MsgBox(Err.Description)
    End Sub
    ''' <summary>
    ''' The grid and progress bar stay 29 px narrower than the form, and the grid grows down to 40
    ''' px above the bottom edge.
    ''' </summary>
    Private Sub ChiusuraDebitoriCAuto_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        On Error Resume Next
        DataGrid1.Width = Me.Width - 29
        ProgressBar1.Width = Me.Width - 29
        Label21.Width = Me.Width
        ' The Height argument of 0 is ignored because BoundsSpecified excludes Height, so only
        ' position and width change.
        Label21.SetBounds(0, 0, Me.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
        DataGrid1.Height = Me.Height - DataGrid1.Top - 40
    End Sub
    Private Sub ChiusuraDebitoriCAuto_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        Back_Form()
    End Sub
    ''' <summary>
    ''' Runs two similar SUM queries on rrcd30 over transactions between the bound derived from
    ''' F_DataBilancio and the date in Data.
    ''' </summary>
    Private Sub CalcolaTotali()

        sql = " SELECT"
        sql = sql & vbCrLf & " SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) AS [SaldoValuta], "
        sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi)AS [SaldoEuro]"
        sql = sql & vbCrLf & " from partitadoppia  "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " datatransazione between " & MinoreStringaData(F_DataBilancio)
        sql = sql & vbCrLf & " and " & StringaData(CDate(Data.Text))
        sql = sql & vbCrLf & " and "
        ' The first total covers only rows with idprogettorendiconto 10000001 and goes into
        ' SaldoOng.
        sql = sql & vbCrLf & " idprogettorendiconto = 10000001"
        ' With a contact selected only its rows count, and otherwise every row with a positive,
        ' non-NULL idcontatto counts.
        If IsNt(C_Contatto) = False Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( partitadoppia.idcontatto =" & C_Contatto
            sql = sql & vbCrLf & " ) "
        Else
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( partitadoppia.idcontatto > 0 and not  partitadoppia.idcontatto is null"
            sql = sql & vbCrLf & " ) "
        End If

        ' The field is preset to 0.00 because SUM over no matching rows returns one row holding
        ' NULL, which the check below leaves unformatted. Closing in Finally frees rrcd30 so it
        ' can be reopened for the second query.
        SaldoOng.Text = FormatNumber(0, 2, TriState.False)
        With rrcd30
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            Try
                If Not .EOF AndAlso Not IsDBNull(.Fields("saldoeuro").Value) Then
                    SaldoOng.Text = FormatNumber(.Fields("saldoeuro").Value, 2, TriState.False)
                End If
            Finally
                .Close()
            End Try
        End With

        ' The second total optionally narrows to the project in C_ProgettoComp and shows the
        ' result in saldoProgetti.
        sql = " SELECT"
        sql = sql & vbCrLf & " SUM(partitadoppia.ImportoDepositi - partitadoppia.ImportoPrelievi) AS [SaldoValuta], "
        sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi)AS [SaldoEuro]"
        sql = sql & vbCrLf & " from partitadoppia "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " datatransazione between " & MinoreStringaData(F_DataBilancio)
        sql = sql & vbCrLf & " and " & StringaData(CDate(Data.Text))
        If IsNt(C_ProgettoComp) = False Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " idprogettorendiconto = "
            sql = sql & C_ProgettoComp
        End If
        ' This excludes project 10000001, and because NOT (NULL = 10000001) is not true, rows with
        ' a NULL idprogettorendiconto are dropped as well.
        sql = sql & vbCrLf & " and not "
        sql = sql & vbCrLf & " idprogettorendiconto = 10000001"
        If IsNt(C_Contatto) = False Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( partitadoppia.idcontatto =" & C_Contatto
            sql = sql & vbCrLf & " ) "
        Else
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( partitadoppia.idcontatto > 0 and not  partitadoppia.idcontatto is null"
            sql = sql & vbCrLf & " ) "
        End If
        ' The same zero default covers the case of no matching rows.
        saldoProgetti.Text = FormatNumber(0, 2, TriState.False)
        With rrcd30
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            Try
                If Not .EOF AndAlso Not IsDBNull(.Fields("saldoeuro").Value) Then
                    saldoProgetti.Text = FormatNumber(.Fields("saldoeuro").Value, 2, TriState.False)
                End If
            Finally
                .Close()
            End Try
        End With
    End Sub
End Class
