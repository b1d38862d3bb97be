' Edits one payslip whose id is held in Id_Busta, and keeps its net and gross totals in step with
' the amounts typed in. On load the form resets the five charge slots, makes sure a scratch table
' named after NomePc exists with every expected column, and fills the lookup combos. It then reads
' the payslip's detail rows to set the project and the deposit total. Totale_busta depends on that
' deposit total: the Enter handler on IrpefLorda recomputes the totals from it, and C_Personalizza
' chooses which deductions apply.
Partial Friend Class GestioneBustePagaLoco_14
	Inherits System.Windows.Forms.Form


    Private Sub GestioneBustePagaLoco_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Errore_Dati = False
		Me.Text = F_Versione()
		percentualeprogetto = 100
		' From here on, a runtime error skips the failing statement and loading continues, so a
		' failed query or conversion leaves the earlier defaults in place.
		On Error Resume Next
        TraduciFormGestioneBustePagaLoco()
        C_SedeAmm = Identificasede.Id_SedeGlobale
        Cd_Progetto = 0
		Ripeti = False
		' The five charge slots start labelled as unavailable, at zero and disabled; Totale_busta
		' reads them only when C_Personalizza is True.
		LabelOneri0.Text = "Not Available"
		LabelOneri1.Text = "Not Available"
		LabelOneri2.Text = "Not Available"
		LabelOneri3.Text = "Not Available"
		LabelOneri4.Text = "Not Available"
		Oneri0.Text = "0,00"
		OneriOng0.Text = "0,00"
		Oneri1.Text = "0,00"
		OneriOng1.Text = "0,00"
		Oneri2.Text = "0,00"
		OneriOng2.Text = "0,00"
		Oneri3.Text = "0,00"
		OneriOng3.Text = "0,00"
		Oneri4.Text = "0,00"
		OneriOng4.Text = "0,00"
		IrpefLorda.Text = "0,00"
		OneriOng0.Enabled = False
		OneriOng1.Enabled = False
		OneriOng2.Enabled = False
		OneriOng3.Enabled = False
		OneriOng4.Enabled = False
		Oneri0.Enabled = False
		Oneri1.Enabled = False
		Oneri2.Enabled = False
		Oneri3.Enabled = False
		Oneri4.Enabled = False
		LabelOneri0.Visible = True
		LabelOneri1.Visible = True
		LabelOneri2.Visible = True
		LabelOneri3.Visible = True
		LabelOneri4.Visible = True
		Label24.Visible = True
		Azzera()
		C_Fornitore = 0
        ' The table name is "InserimentoProgetto" followed by the result of Controlla_stringa on
        ' NomePc, and it is created only when VerificaEsisteTabella reports that it is missing.
        NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)
        If Not VerificaEsisteTabella(NomeTabella) Then
            sql = "CREATE TABLE [" & NomeTabella & "] ("
            sql = sql & vbCrLf & "  [IDTransazione] [int] IDENTITY (1, 1) NOT NULL ,"
            sql = sql & vbCrLf & "  [NumeroTransazioneTemp] [nvarchar] (50)  NULL ,"
            sql = sql & vbCrLf & "  [NumeroTransazione] [int] NULL ,"
            sql = sql & vbCrLf & "  [DataTransazione] [datetime] NULL ,"
            sql = sql & vbCrLf & "  [IDConto] [int] NULL ,"
            sql = sql & vbCrLf & "  [IDContatto] [int] NULL ,"
            sql = sql & vbCrLf & "  [IdValuta] [int] NULL ,"
            sql = sql & vbCrLf & "  [ImportoDepositi] [Decimal] (18,2)  NULL ,"
            sql = sql & vbCrLf & "  [ImportoPrelievi] [Decimal] (18,2)  NULL ,"
            sql = sql & vbCrLf & "  [Description] [nvarchar] (60)  NULL ,"
            sql = sql & vbCrLf & "  [Ref_Nr] [nvarchar] (50)  NULL ,"
            sql = sql & vbCrLf & "  [EuroDepositi] [Decimal] (18,2)  NULL ,"
            sql = sql & vbCrLf & "  [EuroPrelievi] [Decimal] (18,2)  NULL ,"
            sql = sql & vbCrLf & "  [IdProgetto] [int] NULL ,"
            sql = sql & vbCrLf & "  [DataReport] [datetime] NULL ,"
            sql = sql & vbCrLf & "  [Spunta] [smallint] NULL ,"
            sql = sql & vbCrLf & "  [Correzione] [smallint] NULL ,"
            sql = sql & vbCrLf & "  [Definito] [smallint] NULL ,"
            sql = sql & vbCrLf & "  [IdSede] [int] NULL ,"
            sql = sql & vbCrLf & "  [IdProgettoAdmin] [int] NULL ,"
            sql = sql & vbCrLf & "  [idprogettorendiconto] [int] NULL ,"
            sql = sql & vbCrLf & "  [idgruppo] [int] NULL ,"
            sql = sql & vbCrLf & "  [IDContoCp] [int] NULL ,"
            sql = sql & vbCrLf & "  [IDContattoCp] [int] NULL ,"
            sql = sql & vbCrLf & "  [NumeroFattura] [int] NULL ,"
            sql = sql & vbCrLf & "  [NumeroFatturaAcquisto] [nvarchar] (15)  NULL ,"
            sql = sql & vbCrLf & "  [DataFattura] [datetime] NULL ,"
            sql = sql & vbCrLf & "  [IdSedeCompetenza] [int] NULL,"
            sql = sql & vbCrLf & "   [idsedelocale] [int] NULL"
            ' The current global site id is concatenated into the DDL as a literal, so rows
            ' inserted without IdSedeAmm get this site.
            sql = sql & vbCrLf & ",  [IdSedeAmm] [int] not NULL default " & Identificasede.Id_SedeGlobale
            sql = sql & vbCrLf & ",  [Badge] nvarchar(20) NULL"
            sql = sql & vbCrLf & ") "
            EseguiSqlComm(sql)
            Me.Cursor = Windows.Forms.Cursors.Default
        End If
        ' These ALTERs add columns that an existing table may lack; where the column already
        ' exists the statement fails, and under Resume Next an error raised there does not stop
        ' the load.
        On Error Resume Next
        sql = "alter TABLE [" & NomeTabella & "] add "
        sql = sql & vbCrLf & "   [idsedelocale] [int] NULL"
        EseguiSqlComm(sql)
        sql = "alter TABLE [" & NomeTabella & "] add "
        sql = sql & vbCrLf & "   [IdSedeAmm] [int] NULL"
        EseguiSqlComm(sql)
        sql = "alter TABLE [" & NomeTabella & "] add "
        sql = sql & vbCrLf & "   [Badge] nvarchar(20) NULL"
        EseguiSqlComm(sql)
        C_Fornitore = 0
		CaricaDcProgetti()
		CaricaDcSedi()
		CaricaDcBanca()
        ' DCSedeAmm is enabled in both branches; UsaSedeAmm only decides whether it and its label
        ' Label15 are shown.
        If UsaSedeAmm() Then
            DCSedeAmm.Enabled = True
            DCSedeAmm.Visible = True
            Label15.Visible = True
        Else
            DCSedeAmm.Enabled = True
            DCSedeAmm.Visible = False
            Label15.Visible = False
        End If
        C_Irpef = Id_ContoOneriLocali()
        ' Lists only contacts with IdTipoAnagrafica 7, sorted by company name, showing nomesocietà
        ' and keeping idcontatto as the value.
        CaricaCB(DcContatti, "SELECT  IdContatto, NomeSocietà, IdTipoAnagrafica From contatti Where (((IdTipoAnagrafica) = 7)) ORDER BY NomeSocietà", "nomesocietà", "idcontatto")
        On Error Resume Next
        percentualeprogetto = 100
		' Combo1 ends up with exactly two entries, Debito then Credito, and it starts on Debito.
		Combo1.Items.Clear()
        With Combo1
            .Items.Add("Debito")
        End With
        With Combo1
            .Items.Add("Credito")
        End With
        With Combo1
            .Text = "Debito"
        End With
        ' Takes the highest project id among the accounts used by this payslip's detail rows and
        ' writes it into bustetesta; for example, rows on accounts of projects 3 and 8 give
        ' Cd_Progetto 8. With no rows, MAX returns a single null row, so the update is skipped and
        ' Cd_Progetto stays 0.
        sql = "SELECT "
        sql = sql & vbCrLf & " max(conti.idprogetto) as Progettorendiconto"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " bustedettaglio AS T inner join conti on t.idconto = conti.idconto"
        sql = sql & vbCrLf & " where T.idbusta=" & Id_Busta
        rrcd30.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rrcd30.EOF Then
            rrcd30.MoveLast()
            If Not IsNt(rrcd30.Fields("Progettorendiconto").Value) Then
                Cd_Progetto = rrcd30.Fields("Progettorendiconto").Value
                TblOutput = "update bustetesta  set idprogetto =" & Cd_Progetto
                TblOutput = TblOutput & " where idbusta=" & Id_Busta
                EseguiSqlComm(TblOutput)
            End If
        End If
        rrcd30.Close()
        ' The sum of EuroDepositi over all detail rows becomes the deposit total. An aggregate
        ' returns one row even when nothing matches, so the "0,00" branch is reached only if no
        ' row comes back.
        sql = "SELECT "
        sql = sql & vbCrLf & " sum (EuroDepositi) as eurodepositi"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " bustedettaglio AS T "
        sql = sql & vbCrLf & " where T.idbusta=" & Id_Busta
        rrcd30.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rrcd30.EOF Then
            Eurodepositi.Text = FormatNumber(rrcd30.Fields("eurodepositi").Value, 2)
        Else
            Eurodepositi.Text = "0,00"
        End If
        rrcd30.Close()
        ' This joined query changes the deposit total only in two cases: with exactly one detail
        ' row it overwrites the sum with that row's amount, which is the same value, and with no
        ' rows it sets zero. With several rows the sum computed above stays.
        sql = "SELECT "
        sql = sql & vbCrLf & " T.idbusta, "
        sql = sql & vbCrLf & " T.IdProgetto,"
        sql = sql & vbCrLf & " P.titolobreve,"
        sql = sql & vbCrLf & " T.IDConto, "
        sql = sql & vbCrLf & " C.NomeConto, "
        sql = sql & vbCrLf & " T.PercentualeProgetto,"
        sql = sql & vbCrLf & " T.EuroDepositi,"
        sql = sql & vbCrLf & " T.Description,"
        sql = sql & vbCrLf & " T.Ref_Nr,"
        sql = sql & vbCrLf & " T.IDConto1,"
        sql = sql & vbCrLf & " gruppicoge.IDGruppo, "
        sql = sql & vbCrLf & " gruppicoge.BudgetItem,"
        sql = sql & vbCrLf & " gruppicoge.Dettagli, "
        sql = sql & vbCrLf & " T.id, "
        sql = sql & vbCrLf & " P.id as idprog"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " ((bustedettaglio AS T "
        sql = sql & vbCrLf & " LEFT JOIN "
        sql = sql & vbCrLf & " Conti AS C ON T.IDConto = C.IdConto)"
        sql = sql & vbCrLf & " LEFT JOIN "
        sql = sql & vbCrLf & " Progetti AS P ON T.IdProgetto = P.ID) "
        sql = sql & vbCrLf & " left JOIN "
        sql = sql & vbCrLf & " gruppicoge   ON C.idGruppoCoge = gruppicoge.IDGruppo "

        sql = sql & vbCrLf & " where T.idbusta=" & Id_Busta
        rrcd30.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' RecordCount is reliable here because the recordset is opened with a keyset cursor.
        If Not rrcd30.EOF AndAlso rrcd30.RecordCount = 1 Then
            Eurodepositi.Text = FormatNumber(rrcd30.Fields("eurodepositi").Value, 2)
        ElseIf rrcd30.EOF Then
            Eurodepositi.Text = "0,00"
        End If
        rrcd30.Close()
        ' The currency list depends on C_SedeCompetenza, so that value must already be set when
        ' the form loads.
        CaricaCB(DcValuta, StringaCaricaValute(C_SedeCompetenza), "descrizione", "id")
        CaricaDcBitem()
        ' The description combo uses the description text as both its display and its value.
        CaricaCB(CampoDes, "Select * from descrizione_buste_paga order by description", "description", "description")
        On Error Resume Next
        Frame2.Enabled = True
        Combo1.Enabled = True
        Errore_Dati = False
        DcContatti.Focus()
    End Sub


    ''' <summary>
    ''' Clears N_transizione before Back_Form runs; errors during the close are skipped.
    ''' </summary>
    Private Sub GestioneBustePagaLoco_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        N_transizione = 0
        Back_Form()
    End Sub

    ''' <summary>
    ''' Selecting all the text on entry lets a new amount replace the old one instead of being
    ''' appended to it.
    ''' </summary>
    Private Sub IrpefLorda_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles IrpefLorda.Enter
        With IrpefLorda
            Call .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Acts only on Enter (13). Marking the key handled stops its default processing, and a
    ''' non-numeric amount becomes "0,00" before the totals are recomputed and focus moves to
    ''' DcBanca.
    ''' </summary>
    Private Sub IrpefLorda_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles IrpefLorda.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNumeric(IrpefLorda.Text) Then
                ImportoConVirgola = IrpefLorda.Text
                ControllaVirgola(ImportoConVirgola)
                IrpefLorda.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                IrpefLorda.Text = "0,00"
            End If
            If IsNumeric(EmolumentoNetto.Text) Then EmolumentoNetto.Text = FormatNumber(EmolumentoNetto.Text, 2)
            If Not IsNumeric(EmolumentoNetto.Text) Then EmolumentoNetto.Text = "0,00"
            Totale_busta()
            DcBanca.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Formats the amount fields to two decimals, then derives the net pay from the deposit total
    ''' minus deductions. In customised mode the gross is the net plus every charge field; otherwise
    ''' the gross is simply the deposit total.
    ''' </summary>
    Private Sub Totale_busta()
        Dim Totale_bustepaga As Decimal
        EmolumentoLordo.Text = "0,00"
        If Not IsNumeric(EmolumentoNetto.Text) Then EmolumentoNetto.Text = "0,00"
        If Not IsNumeric(IrpefLorda.Text) Then IrpefLorda.Text = "0,00"
        If IsNumeric(EmolumentoNetto.Text) Then EmolumentoNetto.Text = FormatNumber(EmolumentoNetto.Text, 2)
        If IsNumeric(Loan.Text) Then Loan.Text = FormatNumber(Loan.Text, 2)
        If IsNumeric(Acconti.Text) Then Acconti.Text = FormatNumber(Acconti.Text, 2)
        If IsNumeric(IrpefLorda.Text) Then IrpefLorda.Text = FormatNumber(IrpefLorda.Text, 2)
        If IsNt(EmolumentoNetto.Text) Then EmolumentoNetto.Text = "0,00"
        If IsNt(Acconti.Text) Then Acconti.Text = "0,00"
        If IsNt(Loan.Text) Then Loan.Text = "0,00"

        ' Eurodepositi must hold a number, since CDbl on non-numeric text raises an error and this
        ' routine sets no error handling of its own.
        Totale_bustepaga = CDbl(Eurodepositi.Text) + 0

        ' Customised mode subtracts only Oneri0 to Oneri4 from the net. The OneriOng fields are
        ' formatted here but are counted only in the gross below.
        If C_Personalizza = True Then
            If IsNumeric(Oneri0.Text) Then Oneri0.Text = FormatNumber(Oneri0.Text, 2)
            If IsNumeric(OneriOng0.Text) Then OneriOng0.Text = FormatNumber(OneriOng0.Text, 2)
            If Not IsNt(Oneri0.Text) Then Totale_bustepaga = Totale_bustepaga - (CDbl(Oneri0.Text) + 0)

            If IsNumeric(Oneri1.Text) Then Oneri1.Text = FormatNumber(Oneri1.Text, 2)
            If IsNumeric(OneriOng1.Text) Then OneriOng1.Text = FormatNumber(OneriOng1.Text, 2)
            If Not IsNt(Oneri1.Text) Then Totale_bustepaga = Totale_bustepaga - (CDbl(Oneri1.Text) + 0)

            If IsNumeric(Oneri2.Text) Then Oneri2.Text = FormatNumber(Oneri2.Text, 2)
            If IsNumeric(OneriOng2.Text) Then OneriOng2.Text = FormatNumber(OneriOng2.Text, 2)
            If Not IsNt(Oneri2.Text) Then Totale_bustepaga = Totale_bustepaga - (CDbl(Oneri2.Text) + 0)

            If IsNumeric(Oneri3.Text) Then Oneri3.Text = FormatNumber(Oneri3.Text, 2)
            If IsNumeric(OneriOng3.Text) Then OneriOng3.Text = FormatNumber(OneriOng3.Text, 2)
            If Not IsNt(Oneri3.Text) Then Totale_bustepaga = Totale_bustepaga - (CDbl(Oneri3.Text) + 0)

            If IsNumeric(Oneri4.Text) Then Oneri4.Text = FormatNumber(Oneri4.Text, 2)
            If IsNumeric(OneriOng4.Text) Then OneriOng4.Text = FormatNumber(OneriOng4.Text, 2)
            If Not IsNt(Oneri4.Text) Then Totale_bustepaga = Totale_bustepaga - (CDbl(Oneri4.Text) + 0)
        Else
            ' Standard mode: net equals deposits minus IrpefLorda, and gross equals deposits; for
            ' example, 1.000,00 deposits and 150,00 IRPEF give a net of 850,00. The gross is
            ' assigned as a raw number, without FormatNumber.
            Totale_bustepaga = Totale_bustepaga - (CDbl(IrpefLorda.Text) + 0)
            EmolumentoLordo.Text = (CDbl(Eurodepositi.Text) + 0)
        End If

        ' Gross equals the net plus all ten charge fields. For example, 1000 deposits with Oneri0
        ' 100 and OneriOng0 50 give a net of 900 and a gross of 900 + 150 = 1050.
        If C_Personalizza = True Then
            Dim Totale_oneri As Decimal
            Totale_oneri = 0
            If Not IsNt(Oneri0.Text) Then Totale_oneri = Totale_oneri + (CDbl(Oneri0.Text) + 0)
            If Not IsNt(OneriOng0.Text) Then Totale_oneri = Totale_oneri + (CDbl(OneriOng0.Text) + 0)

            If Not IsNt(Oneri1.Text) Then Totale_oneri = Totale_oneri + (CDbl(Oneri1.Text) + 0)
            If Not IsNt(OneriOng1.Text) Then Totale_oneri = Totale_oneri + (CDbl(OneriOng1.Text) + 0)

            If Not IsNt(Oneri2.Text) Then Totale_oneri = Totale_oneri + (CDbl(Oneri2.Text) + 0)
            If Not IsNt(OneriOng2.Text) Then Totale_oneri = Totale_oneri + (CDbl(OneriOng2.Text) + 0)

            If Not IsNt(Oneri3.Text) Then Totale_oneri = Totale_oneri + (CDbl(Oneri3.Text) + 0)
            If Not IsNt(OneriOng3.Text) Then Totale_oneri = Totale_oneri + (CDbl(OneriOng3.Text) + 0)

            If Not IsNt(Oneri4.Text) Then Totale_oneri = Totale_oneri + (CDbl(Oneri4.Text) + 0)
            If Not IsNt(OneriOng4.Text) Then Totale_oneri = Totale_oneri + (CDbl(OneriOng4.Text) + 0)

            EmolumentoLordo.Text = FormatNumber(Totale_bustepaga + Totale_oneri, 2)
        End If
        ' The net is written in both modes, overwriting whatever the user typed in
        ' EmolumentoNetto.
        EmolumentoNetto.Text = FormatNumber(Totale_bustepaga, 2)
    End Sub


End Class
