' The form's button handlers run fixed sequences of import routines, each given Nome_Db and
' NomeDbSynchro, while the Comunica label names the current step and cn_Synchro stays open on
' ConnServer for the run. Command6 covers currencies, sites, account tables, projects and the
' dictionary; Command7 covers currencies, sites, states and towns; Command8 covers registry data.
' Command8 also briefly reopens cn_Synchro on StringaSynchro for the contacts step. Command9 runs
' the widest sequence and then rebuilds the 'Output' rows of the per-PC TempDatePD table from
' partitadoppia through cn. Double-clicking a DataGrid1 row imports that project's budget and
' moves the selection one row down.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports ADODB

Partial Friend Class ImportaParziale
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Index of the first visible grid row, captured when DataGrid1 is double-clicked.
    ''' </summary>
    Private PosStart1 As Double
    ''' <summary>
    ''' Index of the row that was double-clicked; after the budget import it is advanced by one so
    ''' the selection moves to the next row.
    ''' </summary>
    Private PosDgv1 As Double


    ''' <summary>
    ''' Imports budget lines and the tables the sequence places before them, ending with projects,
    ''' project links and the dictionary.
    ''' </summary>
    Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
        ' Returns silently, with no prompt and no connection opened, when IsNt reports true for
        ' Id_sede or for NomeDbSynchro; every button handler in this form starts with the same
        ' guard.
        If IsNothing.IsNt(VariabiliComuni.Id_sede) = True Then
            Exit Sub
        End If
        If IsNothing.IsNt(NomeDbSynchro) = True Then
            Exit Sub
        End If

        If VB.MsgBox("Importo le Budget Lines ? ", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Exit Sub
        End If
        ProgressBar1.Visible = True

        ' The handler is set only after the prompt, so cancelling opens nothing. From here, any
        ' runtime error shows its text and Resume Next continues after the failing statement, so
        ' one failed import does not stop the later ones, and Close is still reached.
        On Error GoTo Errore

        ' cn_Synchro is opened once on ConnServer and kept open across the whole chain of imports
        ' below.
        cn_Synchro.Open(ConnServer)

        ProgressBar1.Visible = True
        Comunica.Visible = True
        Comunica.Text = "Valute Obbligatoriamente per prime!!!"
        ' Refresh repaints the form so the new label text appears. The imports run synchronously
        ' on the UI thread, and the form would not repaint on its own until the handler returns.
        Me.Refresh()
        ' As the label says, currencies must come first. The currency, local-currency and site
        ' imports therefore lead the Command6, Command7 and Command9 sequences.
        Import_valute(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Valute Loco"
        Me.Refresh()
        Import_valuteLoco(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Sedi"
        Me.Refresh()
        Import_elencosedi(Nome_Db, NomeDbSynchro)


        Comunica.Text = "tipo_infoamministrative"
        Me.Refresh()
        Import_tipo_infoamministrative(Nome_Db, NomeDbSynchro)

        Comunica.Text = "finanziatore"
        Me.Refresh()
        Import_finanziatore(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Class CEE"
        Me.Refresh()
        Import_GruppiCogeRiclCee(Nome_Db, NomeDbSynchro)


        Comunica.Text = "gruppicoge"
        Me.Refresh()
        Import_gruppicoge(Nome_Db, NomeDbSynchro)

        Comunica.Text = "tipi_di_conto"
        Me.Refresh()


        Comunica.Text = "Titoli Budget Lines"
        Me.Refresh()
        Import_ContiTitoli(Nome_Db, NomeDbSynchro)

        Comunica.Text = "conti"
        Me.Refresh()


        Import_conti(Nome_Db, NomeDbSynchro)

        Comunica.Text = "ContiBadge"
        Me.Refresh()
        Import_ContiBadge(Nome_Db, NomeDbSynchro)

        Comunica.Text = "ContiDipendenze"
        Me.Refresh()
        Import_ContiDipendenze(Nome_Db, NomeDbSynchro)

        Comunica.Text = "ContiForfait"
        Me.Refresh()
        Import_ContiForfait(Nome_Db, NomeDbSynchro)

        Comunica.Text = "ContiOneriStruttura"
        Me.Refresh()
        Import_ContiOneriStruttura(Nome_Db, NomeDbSynchro)

        Comunica.Text = "progetti"
        Me.Refresh()

        ' The CheckBox1 state is read once, and the same flag goes to both Import_progetti and
        ' Import_datereport, so both get the same choice.
        Dim ChDel As Boolean = False
        If CheckBox1.CheckState = CheckState.Checked Then
            ChDel = True

        End If
        Import_progetti(Nome_Db, NomeDbSynchro, ChDel)

		Comunica.Text = "datereport"
		Me.Refresh()
		Import_datereport(Nome_Db, NomeDbSynchro, ChDel)

		Comunica.Text = "ProgettiDipendenze"
		Me.Refresh()
		Import_ProgettiDipendenze(Nome_Db, NomeDbSynchro)

        Comunica.Text = "ProgettiSedi"
        Me.Refresh()
        Import_ProgettiSedi(Nome_Db, NomeDbSynchro)
        
        Comunica.Text = "Dictionary"
		Me.Refresh()
        Import_dizionario(Nome_Db, NomeDbSynchro)

        ' Closed only after every step, including those that failed and were skipped by Resume
        ' Next.
        cn_Synchro.Close()


		Me.Cursor = Cursors.Default
		ProgressBar1.Visible = False
		ProgressBar1.Visible = False
		Comunica.Visible = False
		Exit Sub
Errore:
		' Resume Next returns to the statement after the one that failed, so the message box
		' appears once for each failing step.
		VB.MsgBox(Err.Description)
		Resume Next
	End Sub
	
	''' <summary>
	''' Imports states and towns, after currencies and sites have been brought in first.
	''' </summary>
	Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
        If IsNothing.IsNt(VariabiliComuni.Id_sede) = True Then
            Exit Sub
        End If
        If IsNothing.IsNt(NomeDbSynchro) = True Then
            Exit Sub
        End If

        If VB.MsgBox("Importo Stati e Città ? ", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
			Exit Sub
		End If
		ProgressBar1.Visible = True
		
		On Error GoTo Errore

		cn_Synchro.Open(ConnServer)
		
		Comunica.Visible = True
		
		Comunica.Text = "Valute Obbligatoriamente per prime!!!"
		Me.Refresh()
		Import_valute(Nome_Db, NomeDbSynchro)

		Comunica.Text = "Valute Loco"
		Me.Refresh()
		Import_valuteLoco(Nome_Db, NomeDbSynchro)
		
		Comunica.Text = "Sedi"
		Me.Refresh()
		Import_elencosedi(Nome_Db, NomeDbSynchro)
		
		Comunica.Text = "stati"
		Me.Refresh()
		Import_stati(Nome_Db, NomeDbSynchro)
		
		Comunica.Text = "comuni"
		Me.Refresh()
		Import_comuni(Nome_Db, NomeDbSynchro)
		
		cn_Synchro.Close()
		
		Me.Cursor = Cursors.Default
		ProgressBar1.Visible = False
		ProgressBar1.Visible = False
		Comunica.Visible = False
		Exit Sub
Errore: 
		VB.MsgBox(Err.Description)
		Resume Next
		
	End Sub
    ''' <summary>
    ''' Imports the debtor and creditor registry. Unlike the other handlers it runs no currency
    ''' import, and it switches connections partway through.
    ''' </summary>
    Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click

        If IsNothing.IsNt(VariabiliComuni.Id_sede) = True Then
            Exit Sub
        End If
        If IsNothing.IsNt(NomeDbSynchro) = True Then
            Exit Sub
        End If
        If VB.MsgBox("Importo le Aanagrafiche Debitori e Creditori dando prevalenza al File ricevuto? ", _
        MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Exit Sub
        End If
        ProgressBar1.Visible = True

        On Error GoTo Errore

        cn_Synchro.Open(ConnServer)
           
        ProgressBar1.Visible = True
        Comunica.Visible = True


        Comunica.Text = "stati"
        Me.Refresh()
        Import_stati(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Tipo Anagrafica"
        Me.Refresh()
        Import_TipoAnagrafica(Nome_Db, NomeDbSynchro)

        Comunica.Text = "contatti"
        Me.Refresh()

        ' The ConnServer connection is closed and cn_Synchro is reopened on StringaSynchro, so
        ' ImportaTabellaContattiPLoco runs with the connection open on that string.
        cn_Synchro.Close()
        cn_Synchro.Open(StringaSynchro)

       
        ' The table name "Contatti" is passed as a literal.
        ImportaTabellaContattiPLoco("Contatti")

        ' PuliziaContatti runs with cn_Synchro closed. The connection is reopened on ConnServer
        ' afterwards for towns and payment terms.
        cn_Synchro.Close()
        PuliziaContatti()

        cn_Synchro.Open(ConnServer)


        Comunica.Text = "comuni"
        Me.Refresh()
        Import_comuni(Nome_Db, NomeDbSynchro)

        Comunica.Text = "CondizioniPagamento"
        Me.Refresh()
        Import_CondizioniPagamento(Nome_Db, NomeDbSynchro)


        Comunica.Text = "CondizioniPagamentoDecorrenza"
        Me.Refresh()
        Import_CondizioniPagamentoDecorrenza(Nome_Db, NomeDbSynchro)
       

        cn_Synchro.Close()
        Me.Cursor = Cursors.Default
        ProgressBar1.Visible = False
        ProgressBar1.Visible = False
        Comunica.Visible = False
        Exit Sub
Errore:
        VB.MsgBox(Err.Description)
        Resume Next


    End Sub
   
	''' <summary>
	''' Imports every loaded table and then refreshes the synchro date data. This is the only
	''' handler here that sets Sostituisci, and it sets it to False before any import runs.
	''' </summary>
	Private Sub Command9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command9.Click
        If IsNothing.IsNt(VariabiliComuni.Id_sede) = True Then
            Exit Sub
        End If
        If IsNothing.IsNt(NomeDbSynchro) = True Then
            Exit Sub
        End If
        If VB.MsgBox("Importo TUTTI i dati caricati ? ", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
			Exit Sub
		End If
		ProgressBar1.Visible = True
		
		On Error GoTo Errore

		cn_Synchro.Open(ConnServer)
		Comunica.Text = ""
		
		' Set before the first import call, so every routine in this sequence sees False.
		Sostituisci = False
		
		ProgressBar1.Visible = True
		Comunica.Visible = True
		
		
		Comunica.Text = "Valute Obbligatoriamente per prime!!!"
		Me.Refresh()
		Import_valute(Nome_Db, NomeDbSynchro)

		Comunica.Text = "Valute Loco"
		Me.Refresh()
		Import_valuteLoco(Nome_Db, NomeDbSynchro)
		
		Comunica.Text = "Sedi"
		Me.Refresh()
		Import_elencosedi(Nome_Db, NomeDbSynchro)
		
		
		Comunica.Text = "AreeGeografiche"
		Me.Refresh()
		Import_AreeGeografiche(Nome_Db, NomeDbSynchro)
		
		Comunica.Text = "AreeGeograficheSede"
		Me.Refresh()
		
		
		Comunica.Text = "AreeStati"
		Me.Refresh()
		Import_AreeStati(Nome_Db, NomeDbSynchro)


		Comunica.Text = "cambi"
		Me.Refresh()
		Import_cambi(Nome_Db, NomeDbSynchro)
		
		Comunica.Text = "Cambi Diretti"
		Me.Refresh()
		Import_CambiDiretti(Nome_Db, NomeDbSynchro)
        
        Comunica.Text = "Cambi Fissi"
		Me.Refresh()
		Import_CambiFissi(Nome_Db, NomeDbSynchro)
        
        Comunica.Text = "Cambi InforEuro"
		Me.Refresh()
		Import_CambiInfoEuro(Nome_Db, NomeDbSynchro)

        Comunica.Text = "cambistati"
        Me.Refresh()
        Import_cambistati(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Cambi OER"
        Me.Refresh()
        Import_CambiUic(Nome_Db, NomeDbSynchro)
        

        Comunica.Text = "Cambi UN"
        Me.Refresh()
        Import_CambiUn(Nome_Db, NomeDbSynchro)
        
		
		Comunica.Text = "cashbalance"
		Me.Refresh()
		Import_cashbalance(Nome_Db, NomeDbSynchro)
		
		
		Comunica.Text = "descrizione_buste_paga"
		Me.Refresh()
		Import_descrizione_buste_paga(Nome_Db, NomeDbSynchro)
		
		
		
		Comunica.Text = "dizionario"
		Me.Refresh()
        Import_dizionario(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Elencocoordinamenti"
        Me.Refresh()
        Import_Elencocoordinamenti(Nome_Db, NomeDbSynchro)

		Comunica.Text = "finanziatore"
		Me.Refresh()
		Import_finanziatore(Nome_Db, NomeDbSynchro)
		
		Comunica.Text = "funzione"
		Me.Refresh()
		Import_funzione(Nome_Db, NomeDbSynchro)

        Comunica.Text = "indirizzomail"
        Me.Refresh()
        Import_indirizzomail(Nome_Db, NomeDbSynchro)

        Comunica.Text = "NoteDiDebito"
        Me.Refresh()
        Import_NoteDiDebito(Nome_Db, NomeDbSynchro)
		
		
		Comunica.Text = "banche"
		Me.Refresh()
		Import_banche(Nome_Db, NomeDbSynchro)

        Comunica.Text = "BancheSedi"
        Me.Refresh()
        Import_BancheSedi(Nome_Db, NomeDbSynchro)
		

		Comunica.Text = "partitadoppia"
		Me.Refresh()
		Import_partitadoppia(Nome_Db, NomeDbSynchro)

		Comunica.Text = "partitadoppiaCollegate"
		Me.Refresh()
		Import_partitadoppiaCollegate(Nome_Db, NomeDbSynchro)

		Comunica.Text = "PartitaDoppiaRipartizioni"
		Me.Refresh()
		Import_PartitaDoppiaRipartizioni(Nome_Db, NomeDbSynchro)


		
		Comunica.Text = "transfershq"
		Me.Refresh()
		Import_transfershq(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Acquisti"
		Me.Refresh()

		
		Comunica.Text = "bustetesta"
		Me.Refresh()
		Import_bustetesta(Nome_Db, NomeDbSynchro)
		
		Comunica.Text = "bustedettaglio"
		Me.Refresh()
		
		Comunica.Text = "BustePagaLocoLocalCharges"
		Me.Refresh()
		Import_BustePagaLocoLocalCharges(Nome_Db, NomeDbSynchro)
		
		If Identificasede.Id_SedeGlobale <> 1 Then
			
		End If
		
		
		Comunica.Text = "Cespiti"
		Me.Refresh()
		Comunica.Text = "CespitiConservazione"
		Me.Refresh()
		Import_CespitiConservazione(Nome_Db, NomeDbSynchro)
		
		Comunica.Text = "CespitiProceduraAcquisti"
		Me.Refresh()
		Import_CespitiProceduraAcquisti(Nome_Db, NomeDbSynchro)
		
		Comunica.Text = "CespitiTipoBene"
		Me.Refresh()
		Import_CespitiTipoBene(Nome_Db, NomeDbSynchro)
		
        Comunica.Text = "AreaBilOng"
        Me.Refresh()
        Import_AreaBilOng(Nome_Db, NomeDbSynchro)

        Comunica.Text = "AreaBilProgetti"
        Me.Refresh()
        Import_AreaBilProgetti(Nome_Db, NomeDbSynchro)
        

        Comunica.Text = "AreeBilanci"
        Me.Refresh()
        Import_AreeBilanci(Nome_Db, NomeDbSynchro)


        Comunica.Text = "AreeProgetti"
        Me.Refresh()
        Import_AreeProgetti(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Tipo Anagrafica"
        Me.Refresh()
        Import_TipoAnagrafica(Nome_Db, NomeDbSynchro)


        Comunica.Text = "contatti"
        Me.Refresh()
        Import_contatti(Nome_Db, NomeDbSynchro)
        
		
		Comunica.Text = "contattidaelenco"
		Me.Refresh()
		Import_contattidaelenco(Nome_Db, NomeDbSynchro)


        Comunica.Text = "ContattiSedi"
        Me.Refresh()
        Import_ContattiSedi(Nome_Db, NomeDbSynchro)
		
		Comunica.Text = "comuni"
		Me.Refresh()
		Import_comuni(Nome_Db, NomeDbSynchro)
        
        Comunica.Text = "CondizioniPagamento"
        Me.Refresh()
        Import_CondizioniPagamento(Nome_Db, NomeDbSynchro)
        

        Comunica.Text = "CondizioniPagamentoDecorrenza"
		Me.Refresh()
        Import_CondizioniPagamentoDecorrenza(Nome_Db, NomeDbSynchro)
        

		
		Comunica.Text = "Class CEE"
		Me.Refresh()
		Import_GruppiCogeRiclCee(Nome_Db, NomeDbSynchro)
		
		Comunica.Text = "gruppicoge"
		Me.Refresh()
		Import_gruppicoge(Nome_Db, NomeDbSynchro)
		
		
		
		Comunica.Text = "tipi_di_conto"
		Me.Refresh()
		
		
		Comunica.Text = "Titoli Budget Lines"
		Me.Refresh()
		Import_ContiTitoli(Nome_Db, NomeDbSynchro)
		
		
		Comunica.Text = "conti"
		Me.Refresh()
		Import_conti(Nome_Db, NomeDbSynchro)
		
		Comunica.Text = "ContiBadge"
		Me.Refresh()
		Import_ContiBadge(Nome_Db, NomeDbSynchro)
		
		Comunica.Text = "ContiDipendenze"
		Me.Refresh()
		Import_ContiDipendenze(Nome_Db, NomeDbSynchro)
		
        
		Comunica.Text = "ContiForfait"
		Me.Refresh()
		Import_ContiForfait(Nome_Db, NomeDbSynchro)
		
		Comunica.Text = "ContiOneriStruttura"
		Me.Refresh()
		Import_ContiOneriStruttura(Nome_Db, NomeDbSynchro)
		
		Comunica.Text = "countryrapresentative"
		Me.Refresh()
		Import_countryrapresentative(Nome_Db, NomeDbSynchro)
		
		Comunica.Text = "progetti"
		Me.Refresh()
		Dim ChDel As Boolean = False
		If CheckBox1.CheckState = CheckState.Checked Then
			ChDel = True
		End If
		' Same single reading of CheckBox1 as in Command6, shared by projects and report dates.
		Import_progetti(Nome_Db, NomeDbSynchro, ChDel)

		Comunica.Text = "datereport"
		Me.Refresh()
		Import_datereport(Nome_Db, NomeDbSynchro, ChDel)

		Comunica.Text = "info_amministrative"
		Me.Refresh()
		Import_info_amministrative(Nome_Db, NomeDbSynchro)
		
		
		Comunica.Text = "ProgettiDipendenze"
		Me.Refresh()
		Import_ProgettiDipendenze(Nome_Db, NomeDbSynchro)
		

    
		Comunica.Text = "ProgettiReports"
		Me.Refresh()
        Import_ProgettiReports(Nome_Db, NomeDbSynchro)


        Comunica.Text = "ProgettiSedi"
        Me.Refresh()
        Import_ProgettiSedi(Nome_Db, NomeDbSynchro)


       

		Comunica.Text = "stati"
		Me.Refresh()
		Import_stati(Nome_Db, NomeDbSynchro)
		
		Comunica.Text = "tipo_infoamministrative"
		Me.Refresh()
		Import_tipo_infoamministrative(Nome_Db, NomeDbSynchro)
		
		Comunica.Text = "tipocontributo"
		Me.Refresh()
		Import_tipocontributo(Nome_Db, NomeDbSynchro)
		
		
    ' This replaces the Errore handler. Errors in the closing steps are skipped with no message.
    ' Errors in the TempDatePD queries are shown and stop the handler before the synchro date.
    On Error Resume Next

    cn_Synchro.Close()
    cn_Synchro.Close()
        On Error GoTo ErroreDate
        ' The table name is built by appending NomePc, so each PC works on its own TempDatePD
        ' table. Only the 'Output' rows are cleared here; rows with other Source values stay.
        sql = "DELETE FROM TempDatePD" & NomePc
        sql = sql & vbCrLf & " WHERE Source = 'Output'"
        cn.Execute(sql)
		
		' Adds one 'Output' row per idSede from partitadoppia. The two MAX values are taken
		' independently. For example, site 3 with rows (10, 5 Jan) and (12, 2 Jan) gets
		' NumeroTransazione 12 and Data 5 Jan.
		sql = "INSERT INTO TempDatePD" & NomePc & " ("
		sql = sql & vbCrLf & "  Source "
		sql = sql & vbCrLf & " , idSede  "
		sql = sql & vbCrLf & " , NumeroTransazione  "
		sql = sql & vbCrLf & " , Data "
		sql = sql & vbCrLf & " )"
		sql = sql & vbCrLf & " SELECT"
		sql = sql & vbCrLf & " 'Output' as Source "
		sql = sql & vbCrLf & " , idSede  "
		sql = sql & vbCrLf & " , MAX(NumeroTransazione)  "
		sql = sql & vbCrLf & " , MAX(DataTransazione) as data "
		
		sql = sql & vbCrLf & " FROM "
		sql = sql & vbCrLf & " partitadoppia"
		sql = sql & vbCrLf & " GROUP BY"
		sql = sql & vbCrLf & " idSede  "
		
		
		cn.Execute(sql)


        ' Keeps an 'Output' row only if the same site also has a 'Source' row. In the subquery,
        ' IdSede is T's column and TempDatePD<NomePc>.idsede is the row being deleted. Example:
        ' Source rows for sites 1 and 2, Output rows for 1, 2 and 5, leaves Output rows for 1 and
        ' 2 only.
        sql = "DELETE FROM TempDatePD" & NomePc
		sql = sql & vbCrLf & " WHERE Source = 'Output'"
		sql = sql & vbCrLf & "AND NOT Exists (Select IdSede From TempDatePD" & NomePc & " T"
		sql = sql & vbCrLf & " WHERE Source = 'Source'"
		sql = sql & vbCrLf & " AND IdSede = TempDatePD" & NomePc & ".idsede)"


        cn.Execute(sql)


        ' These two calls are reached only if all three TempDatePD statements succeed, because
        ' ErroreDate ends the handler without resuming.
        RidimensionaDT()
        AggornaDataSynchro()

        Me.Cursor = Cursors.Default
		ProgressBar1.Visible = False
		ProgressBar1.Visible = False
		Comunica.Visible = False
		Exit Sub
' Errors raised during the imports, before the closing steps, arrive here and continue with the
' next step.
Errore: 
		VB.MsgBox(Err.Description)
		Resume Next
' Shows the error, restores the cursor, hides the progress controls and falls through to End Sub.
' RidimensionaDT and AggornaDataSynchro are skipped.
ErroreDate:
		VB.MsgBox(Err.Description)
		Me.Cursor = Cursors.Default
		ProgressBar1.Visible = False
		Comunica.Visible = False
	End Sub
	
	''' <summary>
	''' Offers to import the budget of the double-clicked project, then moves the selection to the
	''' next row.
	''' </summary>
	Private Sub DataGrid1_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles DataGrid1.DoubleClick
		If IsNothing.IsNt(NomeDbSynchro) = True Then
			Exit Sub
		End If
		
		
		' Row count check through IsNt before any cell is read.
		If IsNothing.IsNt(DataGrid1.Rows.Count) = True Then
			Exit Sub
		End If

        ' From here on errors are ignored, so reading a missing cell or the current row does not
        ' stop the handler.
        On Error Resume Next
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        PosDgv1 = DataGrid1.CurrentRow.Index
        ' The grid itself is stored in PosDaGrid together with the saved positions.
        PosDaGrid = DataGrid1
		On Error Resume Next


        Dim xidprogetto As Double
        ' The project id is captured before the import so that AggRiepBudget gets it even after
        ' the cell value is rewritten.
        xidprogetto = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("ID").Value

        Dim temp As Double
        ' Budget is read into a Double, and the prompt appears only when IsNt reports false for
        ' that value.
        temp = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Budget").Value
        If IsNothing.IsNt(temp) = False Then

            If MsgBox("Vuoi importare il budget del progetto " & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("descrizione").Value & " ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                ' Clearing Err here means the check after Close reflects only the open, import and
                ' close steps, not errors skipped earlier under Resume Next.
                Err.Clear()
                cn_Synchro.Open(StringaSynchro)


                ' The id is passed through xlng to ImportaTabBudegtInMainDb, and xlng is then
                ' written back into the id cell.
                With DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("id")
                    Dim xlng As Double
                    xlng = .Value
                    ImportaTabBudegtInMainDb(xlng, Nome_Db, NomeDbSynchro)
                    .Value = xlng
                End With
                cn_Synchro.Close()
                ' Any error in the open, import or close steps is shown, and the summary refresh
                ' is skipped. Without an error, AggRiepBudget runs for the captured project id and
                ' Ridimensiona follows.
                If Err.Number <> 0 Then
                    MsgBox(Err.Description)
                Else
                    AggRiepBudget(xidprogetto)
                    Ridimensiona()
                End If
            End If
        End If

        On Error Resume Next

        ' Moves the selection one row down. When the clicked row is the last one, selecting index
        ' PosDgv1 + 1 raises an error that Resume Next skips, so the old row is only deselected.
        DataGrid1.Rows(PosDgv1).Selected = False
        PosDgv1 = PosDgv1 + 1
        DataGrid1.Rows(PosDgv1).Selected = True
        On Error Resume Next
        Exit Sub
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub
	
End Class
