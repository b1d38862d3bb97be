' Filter form for accounting movements, split into event handlers that share state through
' module-level variables such as the C_* filter values, the selected transaction ids and the flags
' Errore and F_FiltraInroiti. The check boxes decide which of the five result grids is shown, and
' Command2 applies that choice before calling the matching Ridimensiona routine. VisualizzaFiltri
' turns the stored filter ids back into combo text, so those variables must be set or reset before
' it runs. Command1 and Command4 copy the current DataGrid1 row into shared variables, open
' another form through LoadForm and then hide this one.
Imports ADODB
Partial Friend Class MovimentiFiltri_Pd
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Checked in priority order: CheckAICS, then Check13, then CheckBoxAP, otherwise the plain
    ''' list. Exactly one of the five grids ends visible. Every branch makes the same labels
    ''' (Label31 to Label41) and check boxes (Check8 to Check17) visible, so those filter controls
    ''' show whichever grid is chosen.
    ''' </summary>
    Private Sub CheckAICS_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CheckAICS.Click
        If CheckAICS.CheckState = System.Windows.Forms.CheckState.Checked Then
            ' Clearing Check13 and CheckBoxAP matters because Command2 tests those two before
            ' CheckAICS; if they stayed checked, Command2 would never reach its AICS branch.
            Check13.CheckState = System.Windows.Forms.CheckState.Unchecked
            DataGrid1.Visible = False
            DataGrid2.Visible = False
            DataGrid3.Visible = False
            DataGridAICS.Visible = True
            DataGridAC.Visible = False
            CheckBoxAP.CheckState = System.Windows.Forms.CheckState.Unchecked
            Label31.Visible = True
            Label32.Visible = True
            Label34.Visible = True
            Label35.Visible = True
            Label36.Visible = True
            Label38.Visible = True
            Label39.Visible = True
            Label40.Visible = True
            Label41.Visible = True
            Check8.Visible = True
            Check9.Visible = True
            Check10.Visible = True
            Check11.Visible = True
            Check12.Visible = True
            Check14.Visible = True
            Check15.Visible = True
            Check16.Visible = True
            Check17.Visible = True
        ElseIf Check13.CheckState = System.Windows.Forms.CheckState.Checked Then 
            DataGrid1.Visible = False
            DataGrid2.Visible = True
            DataGrid3.Visible = False
            DataGridAICS.Visible = False
            DataGridAC.Visible = False
            CheckBoxAP.CheckState = System.Windows.Forms.CheckState.Unchecked
            Label31.Visible = True
            Label32.Visible = True
            Label34.Visible = True
            Label35.Visible = True
            Label36.Visible = True
            Label38.Visible = True
            Label39.Visible = True
            Label40.Visible = True
            Label41.Visible = True
            Check8.Visible = True
            Check9.Visible = True
            Check10.Visible = True
            Check11.Visible = True
            Check12.Visible = True
            Check14.Visible = True
            Check15.Visible = True
            Check16.Visible = True
            Check17.Visible = True
        ElseIf CheckBoxAP.CheckState = System.Windows.Forms.CheckState.Checked Then 
            Check13.CheckState = System.Windows.Forms.CheckState.Unchecked
            CheckAICS.CheckState = System.Windows.Forms.CheckState.Unchecked
            DataGrid1.Visible = False
            DataGrid2.Visible = False
            DataGrid3.Visible = False
            DataGridAICS.Visible = False
            DataGridAC.Visible = True
            Label31.Visible = True
            Label32.Visible = True
            Label34.Visible = True
            Label35.Visible = True
            Label36.Visible = True
            Label38.Visible = True
            Label39.Visible = True
            Label40.Visible = True
            Label41.Visible = True
            Check8.Visible = True
            Check9.Visible = True
            Check10.Visible = True
            Check11.Visible = True
            Check12.Visible = True
            Check14.Visible = True
            Check15.Visible = True
            Check16.Visible = True
            Check17.Visible = True
        Else
            DataGrid1.Visible = True
            DataGrid2.Visible = False
            DataGridAICS.Visible = False
            DataGrid3.Visible = False
            DataGridAC.Visible = False
            CheckBoxAP.CheckState = System.Windows.Forms.CheckState.Unchecked
            Label31.Visible = True
            Label32.Visible = True
            Label34.Visible = True
            Label35.Visible = True
            Label36.Visible = True
            Label38.Visible = True
            Label39.Visible = True
            Label40.Visible = True
            Label41.Visible = True
            Check8.Visible = True
            Check9.Visible = True
            Check10.Visible = True
            Check11.Visible = True
            Check12.Visible = True
            Check14.Visible = True
            Check15.Visible = True
            Check16.Visible = True
            Check17.Visible = True
        End If
    End Sub
	
	''' <summary>
	''' Makes Check17 depend on Check15. Any click on Check17, whether it checks or unchecks it,
	''' turns Check15 on if it was off (0 is Unchecked). Check15 is never cleared here.
	''' </summary>
	Private Sub Check17_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check17.Click
		If Check15.CheckState = 0 Then
			Check15.CheckState = System.Windows.Forms.CheckState.Checked
		End If
	End Sub
	
	''' <summary>
	''' Check3 and Check4 exclude each other: checking one (state 1) clears the other. Unchecking
	''' one leaves the other as it is.
	''' </summary>
	Private Sub Check3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check3.Click
		If Check3.CheckState = 1 Then
			Check4.CheckState = System.Windows.Forms.CheckState.Unchecked
		End If
	End Sub
	
	Private Sub Check4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check4.Click
		If Check4.CheckState = 1 Then
			Check3.CheckState = System.Windows.Forms.CheckState.Unchecked
		End If
	End Sub
	
	''' <summary>
	''' Distributes the selected DataGrid1 row. It checks that at least one account in master group
	''' 1 or 4 is involved, then opens a distribution form and hides this one unless Errore was
	''' raised while loading.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        ''MESSAGGIO DI ERRORE********************************************
        On Error GoTo Errore_Form_Load
        ''*****************************************************************

        If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value) Then Exit Sub
		' Cell 0 holds the row's transaction id, and its transaction number and site are kept as
		' well. These shared values stay set while the next form loads and are zeroed only when no
		' qualifying account is found.
		Id_Transazione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value
		N_transizioneRipartita = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
		Sede_PassaggioRipartita = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value

        ' Resetting Errore first means a True left over from an earlier action cannot keep this
        ' form visible. Only an Errore set during the LoadForm call below prevents the hide.
        Errore = False
        ' DefaultButton2 makes No the default answer. No works on the whole transaction by number
        ' and site; Yes works on the single row by its idTransazione.
        If MsgBox(S_AskDistrRiga, MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.DefaultButton2) = MsgBoxResult.No Then
            ' The query only tests whether a row exists; the idconto values are never read. The
            ' number and site are concatenated straight into the SQL text, so they must be
            ' numeric.
            sql = "Select P.idconto from Conti C inner JOIN partitadoppia P ON P.idconto = C.idconto"
            sql = sql & vbCrLf & " where P.numerotransazione  = " & N_transizioneRipartita
            sql = sql & vbCrLf & " AND P.idsede  = " & Sede_PassaggioRipartita
            sql = sql & vbCrLf & " AND (C.idmastro = 1 or C.idmastro = 4)"
            Dim rs As Recordset
            rs = New Recordset
            With rs
                ''MESSAGGIO DI ERRORE********************************************
                On Error GoTo Errore_Form_Load
                ''*****************************************************************
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' EOF right after opening means the transaction has no account in master 1 or 4.
                ' The three shared ids are zeroed so this selection does not carry over.
                If .EOF Then
                    MsgBox(S_NoRcd)
                    .Close()
                    Id_Transazione = 0
                    N_transizioneRipartita = 0
                    Sede_PassaggioRipartita = 0
                    Exit Sub
                End If
                .Close()
            End With

            ' The whole transaction passed the check, so the number-and-site distribution form
            ' opens.
            LoadForm("m_Ripartisci", True)
            If Not Errore Then Me.Hide()
        Else
            ' Same existence check as above, but keyed on the row's own idTransazione, which
            ' narrows it to the single selected line.
            sql = "Select P.idconto from Conti C inner JOIN partitadoppia P ON P.idconto = C.idconto"
            sql = sql & vbCrLf & " where P.idTransazione = " & Id_Transazione
            sql = sql & vbCrLf & " AND (C.idmastro = 1 or C.idmastro = 4)"

            Dim rs As Recordset
            rs = New Recordset
            With rs
                ''MESSAGGIO DI ERRORE********************************************
                On Error GoTo Errore_Form_Load
                ''*****************************************************************
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If .EOF Then
                    MsgBox(S_NoRcd)
                    .Close()
                    Id_Transazione = 0
                    N_transizioneRipartita = 0
                    Sede_PassaggioRipartita = 0
                    Exit Sub
                End If
                .Close()
            End With

            LoadForm("M_Partitadoppia_Ripartisci", True)
            If Not Errore Then Me.Hide()
        End If

        Errore = False
        Exit Sub

' Any runtime error in this handler lands here, including a missing current row. The statement in
' sql is handed to SalvaInTxtComando; it still holds an earlier statement if the failure came
' before a new one was built.
Errore_Form_Load:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)

    End Sub
	
	''' <summary>
	''' Closing by this button also clears F_FiltraInroiti.
	''' </summary>
	Private Sub Command18_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command18.Click
		F_FiltraInroiti = False
		Me.Close()
	End Sub
	
	''' <summary>
	''' Applies the filters: clears the CheckErr and CheckPartners options, refreshes the combo
	''' text, then picks the grid and its Ridimensiona routine.
	''' </summary>
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		CheckErrT.CheckState = System.Windows.Forms.CheckState.Unchecked
		CheckErr1.CheckState = System.Windows.Forms.CheckState.Unchecked
		CheckErr2.CheckState = System.Windows.Forms.CheckState.Unchecked
		CheckErr3.CheckState = System.Windows.Forms.CheckState.Unchecked
		CheckErr4.CheckState = System.Windows.Forms.CheckState.Unchecked
		CheckErr5.CheckState = System.Windows.Forms.CheckState.Unchecked
		CheckErr6.CheckState = System.Windows.Forms.CheckState.Unchecked
		CheckErr7.CheckState = System.Windows.Forms.CheckState.Unchecked
		CheckErr8.CheckState = System.Windows.Forms.CheckState.Unchecked
		CheckErr9.CheckState = System.Windows.Forms.CheckState.Unchecked
		CheckErr10.CheckState = System.Windows.Forms.CheckState.Unchecked
		CheckPartners.CheckState = System.Windows.Forms.CheckState.Unchecked

		VisualizzaFiltri()

		
		' An empty start date defaults to Id_DataEsercizio.
		If IsNt(DataInizio.Text) Then DataInizio.Text = Id_DataEsercizio
		' When IsNt finds both number bounds filled and C_Sede empty, focus moves to the site
		' combo and nothing else runs. For example, N_Inizio 10, N_Fine 20 and no site stops here
		' until a site is chosen.
		If Not IsNt(N_Inizio.Text) And Not IsNt(N_Fine.Text) And IsNt(C_Sede) Then
			DCSede.Focus()
		Else
            ' Priority: CheckBoxAP, then Check13, then CheckAICS, then CheckBox5 or CheckBox6,
            ' then the default. Each branch clears the competing boxes and shows one grid before
            ' resizing.
            If CheckBoxAP.Checked Then
                Check13.CheckState = System.Windows.Forms.CheckState.Unchecked
                CheckAICS.CheckState = System.Windows.Forms.CheckState.Unchecked
                CheckPdC.CheckState = System.Windows.Forms.CheckState.Unchecked
                DataGrid1.Visible = False
                DataGrid2.Visible = False
                DataGrid3.Visible = False
                DataGridAICS.Visible = False
                DataGridAC.Visible = True

                RidimensionaAnalisiPR()
            Else
                If Check13.CheckState = System.Windows.Forms.CheckState.Checked Then
                    CheckBoxAP.CheckState = System.Windows.Forms.CheckState.Unchecked
                    CheckAICS.CheckState = System.Windows.Forms.CheckState.Unchecked
                    CheckPdC.CheckState = System.Windows.Forms.CheckState.Unchecked
                    DataGrid1.Visible = False
                    DataGrid2.Visible = True
                    DataGrid3.Visible = False
                    DataGridAICS.Visible = False
                    DataGridAC.Visible = False
                    ' With CheckBox5 or CheckBox6 set, the balances view uses its Loco routine
                    ' instead of RidimensionaSaldi.
                    If CheckBox5.CheckState = System.Windows.Forms.CheckState.Checked Or CheckBox6.CheckState = System.Windows.Forms.CheckState.Checked Or CheckBox6.CheckState = System.Windows.Forms.CheckState.Checked Then
                        RidimensionaSaldiLoco()
                    Else
                        RidimensionaSaldi()
                    End If
                Else
                    If CheckAICS.CheckState = System.Windows.Forms.CheckState.Checked Then
                        CheckBoxAP.CheckState = System.Windows.Forms.CheckState.Unchecked
                        CheckPdC.CheckState = System.Windows.Forms.CheckState.Unchecked
                        DataGrid1.Visible = False
                        DataGrid2.Visible = False
                        DataGrid3.Visible = False
                        DataGridAICS.Visible = True
                        DataGridAC.Visible = False
                        RidimensionaAICS()
                    ElseIf CheckBox5.CheckState = System.Windows.Forms.CheckState.Checked Or CheckBox6.CheckState = System.Windows.Forms.CheckState.Checked Or CheckBox6.CheckState = System.Windows.Forms.CheckState.Checked Then 
                        CheckPdC.CheckState = System.Windows.Forms.CheckState.Unchecked
                        DataGrid1.Visible = True
                        DataGridAC.Visible = False
                        DataGrid2.Visible = False
                        DataGrid3.Visible = False
                        DataGridAICS.Visible = False
                        DataGridAC.Visible = False
                        RidimensionaLoco()
                    Else
                        DataGrid1.Visible = True
                        DataGrid2.Visible = False
                        DataGrid3.Visible = False
                        DataGridAICS.Visible = False
                        DataGridAC.Visible = False
                        ' With CheckPdC checked, Check15 is forced on before Ridimensiona, the
                        ' same dependency Check17_Click applies.
                        If CheckPdC.CheckState = System.Windows.Forms.CheckState.Checked Then Check15.CheckState = System.Windows.Forms.CheckState.Checked
                        Call Ridimensiona()
                    End If
                End If
            End If
		End If
	End Sub
	
	''' <summary>
	''' Rebuilds the display text of every filter combo from the shared C_* ids. On Error Resume
	''' Next lets a failing lookup skip its line and continue with the rest.
	''' </summary>
	Private Sub VisualizzaFiltri()
		''MESSAGGIO DI ERRORE********************************************
        On Error Resume Next
		''*****************************************************************
		
		DCSede.Text = ""
		DCSedeComp.Text = ""
		DCSedeAmm.Text = ""
		DCValute.Text = ""
		DataCombo1.Text = ""
		DcTipo1.Text = ""
		DataContatti.Text = ""
		DataBItem.Text = ""
		
		DCValute.Text = ""
		DataConti.Text = ""
		DataCombo1.Text = ""
		DcAreaBil.Text = ""
		DcTipo1.Text = ""
		DataContatti.Text = ""
		DataConti.Text = ""
		DataBItem.Text = ""
		DataCombo1.Text = ""
		DCSede.Text = ""
        DCSedeComp.Text = ""
        DCSedeAmm.Text = ""
		DCValute.Text = ""
		DataComboCee.Text = ""

		' DBNull ids are normalised to 0 before the lookups; C_Sede and C_Badge are not part of
		' this.
		If IsDBNull(C_SedeComp) Then C_SedeComp = 0
		If IsDBNull(C_SedeAmm) Then C_SedeAmm = 0
		If IsDBNull(C_Valuta) Then C_Valuta = 0
		If IsDBNull(C_Area) Then C_Area = 0
		If IsDBNull(C_Progetto) Then C_Progetto = 0
		If IsDBNull(C_tipo) Then C_tipo = 0
		If IsDBNull(C_Fornitore) Then C_Fornitore = 0
		If IsDBNull(C_Conto) Then C_Conto = 0
		If IsDBNull(C_gruppoMastro) Then C_gruppoMastro = 0
		If IsDBNull(C_GruppoCee) Then C_GruppoCee = 0

        ' Each CaricaValore call takes table, display expression, key column and key value. The
        ' display argument can be an SQL expression, as in the contatti and conti lookups.
        DcAreaBil.Text = CaricaValore("AreeBilanci", "Descrizione", "IdAreaBil", C_Area)
		DCSede.Text = CaricaValore("elencosedi", "Città", "idsede", C_Sede)
		DCSedeComp.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeComp)
		DCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
		DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
		DataCombo1.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
		DcTipo1.Text = CaricaValore("TipoAnagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_tipo)
		' If Badge is null the concatenation yields null, and coalesce falls back to the company
		' name alone.
		DataContatti.Text = CaricaValore("contatti", "coalesce(NomeSocietà + ' ' + Badge, NomeSocietà)", "idcontatto", C_Fornitore)
		' When a badge is stored but no supplier id is, the supplier text is looked up by badge
		' through CaricaLikeValore instead.
		If Not IsDBNull(C_Badge) And IsNt(C_Fornitore) Then
			DataContatti.Text = CaricaLikeValore("contatti", "NomeSocietà + ' ' + Badge", "badge", C_Badge)
		End If
        
        ' sql is reused here as a column expression. RadioButton0 puts the report code first;
        ' every other choice puts the account name first.
        If RadioButton2.Checked Then
            sql = " NomeConto + ' ' + ContoReport as nomeconto"
        ElseIf RadioButton0.Checked Then
            sql = " ContoReport + ' ' + NomeConto  as nomeconto"
        ElseIf RadioButton1.Checked Then
            sql = " NomeConto + ' ' + ContoReport  as nomeconto"
        Else
            sql = " NomeConto + ' ' + ContoReport  as nomeconto"
        End If

        DataBItem.Text = ""
		DataBItem.Text = CaricaValore("conti", sql, "idconto", C_Conto)
		
		'Piano dei conti
		Select Case True
			' RadioButton3 puts the budget item before the details; otherwise the details come
			' first.
			Case = RadioButton3.Checked
				sql = "budgetitem +'  '+ Dettagli"
			Case Else
				sql = "Dettagli +'  '+ budgetitem"
		End Select
        DataConti.Text = CaricaValore("gruppicoge", sql, "idgruppo", C_gruppoMastro)
		
		' After the normalisation above, C_GruppoCee is never DBNull here, so this lookup runs
		' every time with the current value.
		If Not IsDBNull(C_GruppoCee) Then
			sql = " select  "
			sql = sql & vbCrLf & "idcodice +' ' +  conto as conto, idcodice, IDMacroContiCoge "
			sql = sql & vbCrLf & " FROM "
			sql = sql & vbCrLf & " GruppiCogeRiclCee "
			sql = sql & vbCrLf & " where "
			sql = sql & vbCrLf & " ( idautonumber =" & C_GruppoCee & " ) "
			' rrcd30 is a shared recordset, opened and closed within this block. C_idCodice and
			' C_Mastro change only when a row matches; otherwise they keep their previous values.
			With rrcd30
				''MESSAGGIO DI ERRORE********************************************
				On Error Resume Next
				''*****************************************************************
				.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
				If Not .EOF Then
					C_idCodice = .Fields("idcodice").Value
					C_Mastro = .Fields("IDMacroContiCoge").Value
					DataComboCee.Text = .Fields("conto").Value
				End If
				.Close()
			End With
		End If
	End Sub
	
	''' <summary>
	''' Full reset: clears every filter variable, option and text field, then re-applies the ids the
	''' form was opened with and empties both grids.
	''' </summary>
	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
		Str_Filtri = ""
		Ripeti = False
		F_FiltraInroiti = False
		C_idCodice = ""
		C_Mastro = 0
		C_GruppoCee = 0
		C_Progetto = 0
		Pagato_locale = 0
		Ricevuto_locale = 0
		Saldo_locale = 0
		C_Valuta = 0
		C_gruppoMastro = 0
		C_SedeFiltra = 0
		C_Badge = ""
		C_Fornitore = 0
		C_Area = 0
		C_Conto = 0
		C_tipo = 0
		C_Sede = 0
		C_SedeAmm = 0
		C_Fornitore = 0
		C_SedeComp = 0
		C_SedeAmm = 0
		C_Progetto = 0
		C_Valuta = 0
		C_gruppoMastro = 0
		C_SedeFiltra = 0
		C_Fornitore = 0
		SVal = 0
		CheckBox1.CheckState = System.Windows.Forms.CheckState.Unchecked
		CheckBox2.CheckState = System.Windows.Forms.CheckState.Unchecked
		CheckBox5.CheckState = System.Windows.Forms.CheckState.Unchecked
		CheckBox6.CheckState = System.Windows.Forms.CheckState.Unchecked
		CheckBox7.CheckState = System.Windows.Forms.CheckState.Unchecked
		CheckBox8.CheckState = System.Windows.Forms.CheckState.Unchecked
		CheckBox10.CheckState = System.Windows.Forms.CheckState.Unchecked
		Check5.CheckState = System.Windows.Forms.CheckState.Unchecked
		Check6.CheckState = System.Windows.Forms.CheckState.Unchecked
		CheckBox3.CheckState = System.Windows.Forms.CheckState.Unchecked
		ComboBox1.Text = ""
		Text1.Text = ""
		N_Fine.Text = ""
		N_Inizio.Text = ""
        AvereRendiconto.Text = ""
        ' The context ids Id_conto, Id_Progetto and Id_Fornitore survive a reset, so the account,
        ' project or supplier the form was opened for stays filtered.
        If Not IsNt(Id_conto) Then C_Conto = Id_conto
        If Not IsNt(Id_Progetto) Then C_Progetto = Id_Progetto
        If Not IsNt(Id_Fornitore) Then C_Fornitore = Id_Fornitore
		' The balance is shown with a comma as decimal separator.
		SaldoR.Text = "0,00"
		
		' Runs after the reset so the combos show only the re-seeded ids; the ones set to 0
		' usually look up to empty text.
		VisualizzaFiltri()
		
		Dim dt2 As DataTable = New DataTable
		
		dt2.Clear()
		
		DataGrid1.InitializeLifetimeService()
        DataGrid1.ReadOnly = False
		DataGrid2.InitializeLifetimeService()
		DataGrid2.ReadOnly = False
        ' One BindingSource over an empty DataTable is bound to both grids, which clears the rows
        ' they show. DataGrid1 is left editable and DataGrid2 read-only.
        Dim Data0 As New BindingSource(dt2, Nothing)

        DataGrid1.DataSource = Data0
        DataGrid2.DataSource = Data0

        DataGrid1.ReadOnly = False
        DataGrid2.ReadOnly = True
		
	End Sub
		
	''' <summary>
	''' Partial reset. It keeps C_Area, C_Badge, C_SedeComp, the check boxes and the grids. Unlike
	''' Command3, it does not re-seed C_Conto or C_Fornitore from the context ids; only C_Progetto
	''' is re-seeded, when Id_Progetto is set.
	''' </summary>
	Private Sub AzzeraFiltriParz()
		Str_Filtri = ""
		Ripeti = False
		F_FiltraInroiti = False
		C_idCodice = ""
		C_Mastro = 0
		C_GruppoCee = 0
		C_Valuta = 0
		C_Conto = 0
		C_tipo = 0
		C_Sede = 0
		C_SedeAmm = 0
		N_Inizio.Text = ""
		N_Fine.Text = ""
		C_Valuta = 0
		C_gruppoMastro = 0
		C_SedeFiltra = 0
		C_Fornitore = 0
		SVal = 0
		If Not IsNt(Id_Progetto) Then C_Progetto = Id_Progetto
		SaldoR.Text = "0,00"
		VisualizzaFiltri()
	End Sub
	
	''' <summary>
	''' Opens the account view for the selected row's transaction, identified by number and site,
	''' and hides this form unless loading fails.
	''' </summary>
	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		If IsNt(DataGrid1.Rows.Count) Then Exit Sub
		On Error Resume Next
		' The scroll position and current row index are stored in shared variables before leaving
		' the form.
		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = DataGrid1.CurrentRow.Index
		
		If IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value) Then Exit Sub
		N_transizione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
		Sede_Passaggio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value
		' The ledger name is set together with the transaction number and site before Sm_Conti is
		' opened.
		NomeContabilità = "PartitaDoppia"
		
		
		' Repeating On Error Resume Next clears Err, so the test below sees only a failure from
		' LoadForm, not errors skipped earlier in this handler.
		On Error Resume Next
		LoadForm("Sm_Conti", True)
		If Err.Number <> 0 Then
			MsgBox(Err.Description)
		Else
			Me.Hide()
		End If
	End Sub
End Class
