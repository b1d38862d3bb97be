' Works with one transaction in PartitaDoppia, identified by the shared values
' N_transizioneRipartita and Sede_PassaggioRipartita. VisualizzaOrigine loads that transaction's
' total, dates, description, currency and single account into the form and into shared C_
' variables. Entry order is enforced by focus: Text1 hands on to Importo, which sends focus back
' to Data or Data_report until both hold dates. Committing an amount runs saving, proportion
' display, balance recalculation and reset for the next line. Button2 rebuilds the scratch table
' TempLgg<NomePc> from its previous copy and then passes control to M_Ripartisci while this form
' is hidden.
Partial Friend Class M_RipartisciCor
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Shows the currency description of the original transaction; VisualizzaOrigine clears it and
    ''' refills it only when C_Valuta passes IsNt.
    ''' </summary>
    Public WithEvents ValutaOrigine As System.Windows.Forms.TextBox


    ''' <summary>
    ''' Acts as a gate on entering the amount: both date fields must hold valid dates first, checked
    ''' in screen order, so focus lands on the first bad one.
    ''' </summary>
    Private Sub Importo_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Importo.Enter
		Dim eventSender_Renamed As System.Windows.Forms.TextBox = Importo
        If Not IsDate(Data.Text) Then
            Data.Focus()
            Exit Sub
        End If
        If Not IsDate(Data_report.Text) Then
            Data_report.Focus()
            Exit Sub
        End If

        With eventSender_Renamed
            ' Selects the whole content so typing replaces the old amount instead of appending to
            ' it.
            .Select(0, Len(.Text))
        End With
        eventSender_Renamed = Nothing

    End Sub
	
	''' <summary>
	''' Commits the amount on Enter or Tab; marking the key handled keeps the textbox from
	''' processing it further.
	''' </summary>
	Private Sub Importo_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Importo.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
            ' A numeric entry is normalised and saved; anything else is replaced by zero and
            ' nothing is saved.
            If IsNumeric(Importo.Text) And Not IsNt(Importo.Text) Then
				ImportoConVirgola = Importo.Text
                ControllaVirgola(ImportoConVirgola)
                ' Shows two decimals with the current culture's separators, for example 12.5
                ' becomes 12.50.
                Importo.Text = FormatNumber(ImportoConVirgola, 2, , , )
                DcBItem.Focus()
                Close_rrcd()
                ' Errore is cleared first so that only a flag raised during Salvataggio or
                ' VisualizzaProporzione can stop the steps below.
                Errore = False
                Call Salvataggio()
                VisualizzaProporzione()
                ' On error the form is left as it is, so the entry is not reset and can be
                ' corrected.
                If Errore = True Then
                    Exit Sub

                End If
                Calcola_balance()
                Call Azzera()
                Prepara_inserimento()
                ' From here runtime errors are skipped, so a failure while resizing or resetting
                ' does not stop focus from reaching DcProgetto.
                On Error Resume Next
                On Error Resume Next
                Ridimensiona()

                Azzera()
                Prepara_inserimento()

                ' Focus goes back to the project selector to start the next line.
                DcProgetto.Focus()

            Else
                Importo.Text = FormatNumber(0, 2, , , )
            End If
		End If
	End Sub
	
	''' <summary>
	''' The three options behave as one exclusive group; each selected option unchecks the other two
	''' and reloads DcBItem.
	''' </summary>
	Private Sub Option10_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option10.CheckedChanged
        ' Unchecking the other options raises their CheckedChanged with Checked false, and this
        ' guard turns those calls into no-ops, so CaricaDcBItem runs once per selection.
        If eventSender.Checked Then
            Option11.Checked = False
            Option12.Checked = False
            CaricaDcBItem()
        End If
	End Sub
	
	''' <summary>
	''' This handler reacts to clicks, not to CheckedChanged, so Option11 being checked or unchecked
	''' from code does not run it.
	''' </summary>
	Private Sub Option11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option11.Click
		If eventSender.Checked Then
			Option10.Checked = False
			Option12.Checked = False
            CaricaDcBItem()
        End If
	End Sub
	
	Private Sub Option12_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option12.CheckedChanged
		If eventSender.Checked Then
			Option10.Checked = False
			Option11.Checked = False
            CaricaDcBItem()
        End If
	End Sub
    ''' <summary>
    ''' When IsNt holds for Text1's text, it is pre-filled with the original transaction's
    ''' description, then selected so typing replaces it.
    ''' </summary>
    Private Sub Text1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text1.Enter
        Dim eventSender_Renamed As System.Windows.Forms.TextBox = Text1
        If IsNt(eventSender_Renamed.Text) Then eventSender_Renamed.Text = DescrizioneOrigine.Text

        With eventSender_Renamed
            .Select(0, Len(.Text))
        End With
        eventSender_Renamed = Nothing

    End Sub

    Private Sub Text1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Enter moves focus to Importo, which then runs the date checks in Importo_Enter.
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			Importo.Focus()
		End If
	End Sub
    ''' <summary>
    ''' Reads the original transaction into the form: the first query gives the total and header
    ''' data, the second the account, then the currency text and the Dare/avere balance are filled
    ''' in.
    ''' </summary>
    Private Sub VisualizzaOrigine()
        Dim RsOrigine As ADODB.Recordset
        RsOrigine = New ADODB.Recordset

        Dim TotaleR As Double
        Dim m As Double
        TotaleR = 0
        ' Sums deposits minus withdrawals in euro per combination of project, reporting project,
        ' sedes, dates, currency and description.
        sql = "SELECT sum (EuroDepositi-europrelievi) as Totale,"
        sql = sql & vbCrLf & " PartitaDoppia.idProgettoRendiconto,"
        sql = sql & vbCrLf & " PartitaDoppia.idProgetto,"
        sql = sql & vbCrLf & " PartitaDoppia.idsedecompetenza,"
        sql = sql & vbCrLf & " PartitaDoppia.dataTransazione,"
        sql = sql & vbCrLf & " PartitaDoppia.DataReport,"
        sql = sql & vbCrLf & " PartitaDoppia.IdValuta,"
        sql = sql & vbCrLf & " PartitaDoppia.Description,"
        sql = sql & vbCrLf & " PartitaDoppia.idsedeamm"
        sql = sql & vbCrLf & " FROM PartitaDoppia   "
        sql = sql & vbCrLf & " inner join conti on conti.idconto = Partitadoppia.idconto"
        sql = sql & vbCrLf & "  where "
        ' Only rows whose account belongs to mastro 1 or 4 count towards the total.
        sql = sql & vbCrLf & "  (conti.idmastro = 1 Or conti.idmastro = 4) "

        sql = sql & vbCrLf & " And PartitaDoppia.numerotransazione = " & N_transizioneRipartita
        sql = sql & vbCrLf & " And PartitaDoppia.idsede = " & Sede_PassaggioRipartita
        sql = sql & vbCrLf & " group by"
        sql = sql & vbCrLf & " PartitaDoppia.idProgettoRendiconto,"
        sql = sql & vbCrLf & " PartitaDoppia.idProgetto,"
        sql = sql & vbCrLf & " PartitaDoppia.idsedecompetenza,"
        sql = sql & vbCrLf & " PartitaDoppia.dataTransazione,"
        sql = sql & vbCrLf & " PartitaDoppia.DataReport,"
        sql = sql & vbCrLf & " PartitaDoppia.Description,"
        sql = sql & vbCrLf & " PartitaDoppia.IdValuta,"
        sql = sql & vbCrLf & " PartitaDoppia.idsedeamm"


        On Error GoTo L0
        RsOrigine.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' Every group overwrites the header fields, so the last group read wins, while the totals
        ' of all groups are added up.
        Do While RsOrigine.EOF = False
            C_progettoOrigine = RsOrigine("idprogetto").Value
            C_progettorendicontoOrigine = RsOrigine("idprogettorendiconto").Value
            C_SedeCompetenzaOrigine = RsOrigine("idsedecompetenza").Value
            DataOrigine.Text = RsOrigine("dataTransazione").Value
            DatareportOrigine.Text = RsOrigine("DataReport").Value
            C_Valuta = RsOrigine("IdValuta").Value
            C_sedeAmmOrigine = RsOrigine("idsedeamm").Value
            ' C_SedeAmm is replaced only when the row's value passes IsNt, otherwise it keeps its
            ' earlier value.
            If Not IsNt(C_sedeAmmOrigine) Then
                C_SedeAmm = C_sedeAmmOrigine
            End If

            ' For example, groups totalling 300 and -50 give TotaleR 250, shown as 250.00 in
            ' TotaleOriginale.
            TotaleR = TotaleR + RsOrigine("Totale").Value
            Nrmov.Text = N_transizioneRipartita
            DescrizioneOrigine.Text = RsOrigine("Description").Value

            RsOrigine.MoveNext()


        Loop

        RsOrigine.Close()

        ImportoDaRipartire = TotaleR
        If Not IsNt(ImportoDaRipartire) Then
            TotaleOriginale.Text = FormatNumber(ImportoDaRipartire, 2, , , )
        Else
            TotaleOriginale.Text = FormatNumber(0, 2, , , )
        End If

        ValutaOrigine.Text = ""


        ' Same filter as above, grouped by account only, to find the account of the original
        ' transaction.
        sql = "SELECT sum (EuroDepositi-europrelievi) as Totale,"
        sql = sql & vbCrLf & " PartitaDoppia.idConto"
        sql = sql & vbCrLf & " FROM PartitaDoppia   "
        sql = sql & vbCrLf & " inner join conti on conti.idconto = Partitadoppia.idconto"
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & "  (conti.idmastro = 1 Or conti.idmastro = 4) "

        sql = sql & vbCrLf & " And PartitaDoppia.numerotransazione = " & N_transizioneRipartita

        sql = sql & vbCrLf & " And PartitaDoppia.idsede = "
        sql = sql & Sede_PassaggioRipartita
        sql = sql & vbCrLf & " group by"
        sql = sql & vbCrLf & " PartitaDoppia.idConto"

        On Error GoTo L0
        RsOrigine.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If RsOrigine.EOF = False Then
            ' RecordCount is usable here because of the keyset cursor; with two or more accounts
            ' C_ContoOrigine is not set and keeps its previous value.
            If RsOrigine.RecordCount = 1 Then
                C_ContoOrigine = RsOrigine("idconto").Value
            End If
        End If
        RsOrigine.Close()
        RsOrigine = Nothing

        If Not IsNt(C_Valuta) Then ValutaOrigine.Text = CaricaValore("Valute", "Descrizione", "id", C_Valuta)

        ' Both contact selections are reset to 0 for each original transaction loaded.
        C_Contatto = 0
        C_contattoOrigine = 0


        ' From here errors no longer jump to L0; a field that cannot be converted just leaves m
        ' without that part.
        On Error Resume Next
        m = 0
        ' The balance is Dare minus avere: Dare 100 and avere 40 give m = 60, shown as 60.00 in
        ' saldoeuro.
        If Not IsDBNull(CDbl(Dare.Text)) Then
            m = Dare.Text
        End If
        If Not IsDBNull(CDbl(avere.Text)) Then
            m = m - avere.Text
        End If

        saldoeuro.Text = FormatNumber((m), 2)


        Exit Sub
' Reached from a failure in either query: shows the message, closes the recordset if still open
' and releases it, skipping the currency and balance steps.
L0:
        MsgBox(Err.Description)
        If Not RsOrigine Is Nothing Then
            If RsOrigine.State = ADODB.ObjectStateEnum.adStateOpen Then RsOrigine.Close()
            RsOrigine = Nothing
        End If

    End Sub
	''' <summary>
	''' Prepares the scratch table for M_Ripartisci, keeping only the rows whose project is not yet
	''' recorded in PartitaDoppia for this transaction and sede.
	''' </summary>
	Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' With every error ignored, each step below runs even when an earlier one failed, for
        ' example dropping a copy that does not exist.
        On Error Resume Next
        ' Without a transaction number and sede the NOT EXISTS filter below could not be built, so
        ' nothing is touched.
        If IsNt(N_transizioneRipartita) Or IsNt(Sede_PassaggioRipartita) Then Exit Sub
        Errore = False
        ' Removes the previous copy so the rename below does not collide with an existing name.
        sql = "DROP Table TempLgg" & NomePc & "Old"
        cn.Execute(sql)
        sql = "EXECUTE sp_rename N'TempLgg" & NomePc & "', N'TempLgg" & NomePc & "Old', 'OBJECT'"
        ' Clearing Err just before the rename makes RinominaFallita reflect only the rename.
        Err.Clear()
        cn.Execute(sql)
        Dim RinominaFallita As Boolean = (Err.Number <> 0)

       
        ' Loads M_Ripartisci before the table is rebuilt.
        LoadForm("m_Ripartisci", True)

        'Prepara tabella

        Stringa = "TempLgg" & NomePc


        ' The drop runs only after a successful rename, so a table that could not be renamed
        ' keeps its rows.
        sql = " drop TABLE " & Stringa
        If Not RinominaFallita Then EseguiSqlComm((sql))

        ' The table name includes NomePc, so each NomePc value gets its own scratch table.
        sql = " CREATE TABLE " & Stringa + "("

        ' IDTransazione is not copied below, so the identity renumbers the kept rows from 1.
        sql = sql + vbCrLf + " [IDTransazione] int NOT NULL identity(1,1), "
        sql = sql + vbCrLf + " [NumeroTransazioneTemp] nvarchar (50) NULL, "
        sql = sql + vbCrLf + " [NumeroTransazione] int NULL, "
        sql = sql + vbCrLf + " [DataTransazione] smalldatetime NULL, "
        sql = sql + vbCrLf + " [IDConto] int NULL, "
        sql = sql + vbCrLf + " [IDContatto] int NULL, "
        sql = sql + vbCrLf + " [IdValuta] int NULL, "
        sql = sql + vbCrLf + " [ImportoDepositi] Decimal (18,2) NULL , "
        sql = sql + vbCrLf + " [ImportoPrelievi] Decimal (18,2) NULL , "
        sql = sql + vbCrLf + " [Description] nvarchar (255) NULL, "
        sql = sql + vbCrLf + " [Ref_Nr] nvarchar (255) NULL, "
        sql = sql + vbCrLf + " [EuroDepositi] Decimal (18,2) NULL , "
        sql = sql + vbCrLf + " [EuroPrelievi] Decimal (18,2) NULL , "
        sql = sql + vbCrLf + " [IdProgetto] int NULL, "
        sql = sql + vbCrLf + " [DataReport] smalldatetime NULL, "
        sql = sql + vbCrLf + " [ID_CPartita] int NULL, "
        sql = sql + vbCrLf + " [IDContatto1] int NULL, "
        sql = sql + vbCrLf + " [IdAutoNumber] int NULL, "
        sql = sql + vbCrLf + " [IdSede] int NULL, "
        sql = sql + vbCrLf + " [IdProgettoAdmin] int NULL, "
        sql = sql + vbCrLf + " [ProgressivoEuro] Decimal (18,2) NULL , "
        sql = sql + vbCrLf + " [ProgressivoLocal] Decimal (18,2) NULL , "
        sql = sql + vbCrLf + " [IdProgettoRendiconto] int NULL, "
        sql = sql + vbCrLf + " [idGruppo] int NULL, "
        sql = sql + vbCrLf + " [SezIva] int NULL, "
        sql = sql + vbCrLf + " [TipoIva] nvarchar (2) NULL, "
        sql = sql + vbCrLf + " [NumeroFattura] int NULL, "
        sql = sql + vbCrLf + " [NumeroFatturaAcquisto] nvarchar (15) NULL, "
        sql = sql + vbCrLf + " [DataFattura] smalldatetime NULL, "
        sql = sql + vbCrLf + " [TraIva] int NULL, "
        sql = sql + vbCrLf + " [Aliquota] float NULL, "
        sql = sql + vbCrLf + " [QuotaDeduzione] float NULL, "
        sql = sql + vbCrLf + " [TassoCambio] Decimal (18,2) NULL , "
        sql = sql + vbCrLf + " [IdSedeCompetenza] int NULL, "
        sql = sql + vbCrLf + " [Correzione] int NULL ,"
        sql = sql + vbCrLf + " [spunta] int NULL,"
        sql = sql + vbCrLf + " [definito] int NULL,"
        sql = sql + vbCrLf + " [IdImpegnoDettaglio] int NULL, "
        sql = sql + vbCrLf + " [IdSedeAmm] int NULL, "
        ' idpagamento is listed in the insert, so a NULL in an old row is copied as NULL instead
        ' of taking this default 1.
        sql = sql + vbCrLf + " [idpagamento] int null default 1, "
        sql = sql + vbCrLf + " [IdAttivita] int NULL, "
        sql = sql + vbCrLf + " [NumeroTransazioneOrigine] int NULL, "
        sql = sql + vbCrLf + " [IdSedeorigine] int NULL, "
        sql = sql + vbCrLf + " [NumeroTransazioneStorno] int NULL, "
        sql = sql + vbCrLf + " [IdSedeStorno] int NULL, "
        sql = sql + vbCrLf + " [Badge] nvarchar (20) NULL "
        sql = sql + vbCrLf + ",[NrRes] INT NULL"
        sql = sql + vbCrLf + ",[Quantita] Decimal(12,2) NULL"
        sql = sql + vbCrLf + ",[Prezzo] Decimal(18,2) NULL"
        sql = sql + vbCrLf + ",[NrPr] nvarchar(20) NULL"

        sql = sql + vbCrLf + " )"

        EseguiSqlComm(sql)

        ' Copies rows from the renamed copy; columns not in this list, such as IdAttivita and the
        ' origin and storno columns, start out NULL.
        sql = " INSERT INTO  TempLgg" & NomePc

        sql = sql & vbCrLf & "            ([NumeroTransazioneTemp]"
        sql = sql & vbCrLf & "            ,[NumeroTransazione]"
        sql = sql & vbCrLf & "            ,[DataTransazione]"
        sql = sql & vbCrLf & "            ,[IDConto]"
        sql = sql & vbCrLf & "            ,[IDContatto]"
        sql = sql & vbCrLf & "            ,[IdValuta]"
        sql = sql & vbCrLf & "            ,[ImportoDepositi]"
        sql = sql & vbCrLf & "            ,[ImportoPrelievi]"
        sql = sql & vbCrLf & "            ,[Description]"
        sql = sql & vbCrLf & "            ,[Ref_Nr]"
        sql = sql & vbCrLf & "            ,[EuroDepositi]"
        sql = sql & vbCrLf & "            ,[EuroPrelievi]"
        sql = sql & vbCrLf & "            ,[IdProgetto]"
        sql = sql & vbCrLf & "            ,[DataReport]"
        sql = sql & vbCrLf & "            ,[ID_CPartita]"
        sql = sql & vbCrLf & "            ,[IDContatto1]"
        sql = sql & vbCrLf & "            ,[IdAutoNumber]"
        sql = sql & vbCrLf & "            ,[IdSede]"
        sql = sql & vbCrLf & "            ,[IdProgettoAdmin]"
        sql = sql & vbCrLf & "            ,[ProgressivoEuro]"
        sql = sql & vbCrLf & "            ,[ProgressivoLocal]"
        sql = sql & vbCrLf & "            ,[IdProgettoRendiconto]"
        sql = sql & vbCrLf & "            ,[idGruppo]"
        sql = sql & vbCrLf & "            ,[SezIva]"
        sql = sql & vbCrLf & "            ,[TipoIva]"
        sql = sql & vbCrLf & "            ,[NumeroFattura]"
        sql = sql & vbCrLf & "            ,[NumeroFatturaAcquisto]"
        sql = sql & vbCrLf & "            ,[DataFattura]"
        sql = sql & vbCrLf & "            ,[TraIva]"
        sql = sql & vbCrLf & "            ,[Aliquota]"
        sql = sql & vbCrLf & "            ,[QuotaDeduzione]"
        sql = sql & vbCrLf & "            ,[TassoCambio]"
        sql = sql & vbCrLf & "            ,[IdSedeCompetenza]"
        sql = sql & vbCrLf & "            ,[Spunta]"
        sql = sql & vbCrLf & "            ,[Correzione]"
        sql = sql & vbCrLf & "            ,[Definito]"
        sql = sql & vbCrLf & "            ,[idSedeAmm]"
        sql = sql & vbCrLf & "            ,[idPagamento]"
        sql = sql & vbCrLf & "            ,[badge]"
        sql = sql & vbCrLf & "            ,[NrRes]"
        sql = sql & vbCrLf & "            ,[Quantita]"
        sql = sql & vbCrLf & "            ,[Prezzo]"
        sql = sql & vbCrLf & "            ,[NrPr])"
        sql = sql & vbCrLf & " Select"
        sql = sql & vbCrLf & "             [NumeroTransazioneTemp]"
        sql = sql & vbCrLf & "            ,[NumeroTransazione]"
        sql = sql & vbCrLf & "            ,[DataTransazione]"
        sql = sql & vbCrLf & "            ,[IDConto]"
        sql = sql & vbCrLf & "            ,[IDContatto]"
        sql = sql & vbCrLf & "            ,[IdValuta]"
        sql = sql & vbCrLf & "            ,[ImportoDepositi]"
        sql = sql & vbCrLf & "            ,[ImportoPrelievi]"
        sql = sql & vbCrLf & "            ,[Description]"
        sql = sql & vbCrLf & "            ,[Ref_Nr]"
        sql = sql & vbCrLf & "            ,[EuroDepositi]"
        sql = sql & vbCrLf & "            ,[EuroPrelievi]"
        sql = sql & vbCrLf & "            ,[IdProgetto]"
        sql = sql & vbCrLf & "            ,[DataReport]"
        sql = sql & vbCrLf & "            ,[ID_CPartita]"
        sql = sql & vbCrLf & "            ,[IDContatto1]"
        sql = sql & vbCrLf & "            ,[IdAutoNumber]"
        sql = sql & vbCrLf & "            ,[IdSede]"
        sql = sql & vbCrLf & "            ,[IdProgettoAdmin]"
        sql = sql & vbCrLf & "            ,[ProgressivoEuro]"
        sql = sql & vbCrLf & "            ,[ProgressivoLocal]"
        sql = sql & vbCrLf & "            ,[IdProgettoRendiconto]"
        sql = sql & vbCrLf & "            ,[idGruppo]"
        sql = sql & vbCrLf & "            ,[SezIva]"
        sql = sql & vbCrLf & "            ,[TipoIva]"
        sql = sql & vbCrLf & "            ,[NumeroFattura]"
        sql = sql & vbCrLf & "            ,[NumeroFatturaAcquisto]"
        sql = sql & vbCrLf & "            ,[DataFattura]"
        sql = sql & vbCrLf & "            ,[TraIva]"
        sql = sql & vbCrLf & "            ,[Aliquota]"
        sql = sql & vbCrLf & "            ,[QuotaDeduzione]"
        sql = sql & vbCrLf & "            ,[TassoCambio]"
        sql = sql & vbCrLf & "            ,[IdSedeCompetenza]"
        sql = sql & vbCrLf & "            ,[Spunta]"
        sql = sql & vbCrLf & "            ,[Correzione]"
        sql = sql & vbCrLf & "            ,[Definito]"
        sql = sql & vbCrLf & "            ,[idSedeAmm]"
        sql = sql & vbCrLf & "            ,[idPagamento]"
        sql = sql & vbCrLf & "            ,[badge]"
        sql = sql & vbCrLf & "            ,[NrRes]"
        sql = sql & vbCrLf & "            ,[Quantita]"
        sql = sql & vbCrLf & "            ,[Prezzo]"
        sql = sql & vbCrLf & "            ,[NrPr]"
        sql = sql & vbCrLf & "FROM TempLgg" & NomePc & "Old"
        ' A row is dropped when its IdProgetto already has a row in PartitaDoppia for this
        ' transaction and sede; a row with NULL IdProgetto never matches and is kept.
        sql = sql & vbCrLf & "WHERE NOT EXISTS (Select IdProgetto FROM PartitaDoppia"
        sql = sql & vbCrLf & "                    Where NumeroTransazione =" & N_transizioneRipartita
        sql = sql & vbCrLf & "                      AND IdSede =" & Sede_PassaggioRipartita
        sql = sql & vbCrLf & "                      AND IdProgetto =TempLgg" & NomePc & "Old.IdProgetto"

        sql = sql & vbCrLf & ")"
        cn.Execute(sql)


        ' Ripeti is true only for the duration of the Activate call and is cleared right after it.
        Ripeti = True
        M_Ripartisci.Activate()
        Ripeti = False
        ' The form is hidden rather than closed, so it and its fields stay loaded.
        Me.Hide()
    End Sub

End Class
