' Prepares a per-contact closing of balance-sheet balances. On load the form fills the project and
' office combos, recreates two work tables whose names end in NomePc, and closes itself if either
' transitory account id is empty. Choosing, confirming or clearing an office runs CaricaContatti,
' which refills the list table with net sums from partitadoppia and loads the contact combo from
' it. The Enter handlers move focus to the first empty field and validate the registration date
' before reaching Command1. All state passes through shared fields such as C_Sede, C_Contatto,
' Stringa, NomeTabella and sql.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Class ChiusuraPatrimonialiC
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Reacts only to Enter. Focus goes to the contact combo if no contact is set, then to Data if
	''' it is empty; only when both are filled is DataReg checked, and an empty DataReg leaves focus
	''' where it is.
	''' </summary>
	Private Sub Datareg_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataReg.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then 
			If IsNothing.IsNt(C_Contatto) Then 
				DataCombo2.Focus()
			Else
				If IsNothing.IsNt(Data.Text) Then 
					Data.Focus()
				Else 
					If IsNothing.IsNt(DataReg.Text) = False Then 
						Val_Data = DataReg.Text
						' valida and Val_Data are read after this call: a False valida rejects the
						' entry, otherwise Val_Data becomes the field text.
						Formatta_data(Val_Data, valida)
						If valida = False Then 
							With DataReg
								' Selects the whole rejected text so the next typing replaces it.
								.Select(0, Len(.Text))
							End With 
							DataReg.Focus()
							Exit Sub
						Else 
							DataReg.Text = Val_Data
							Id_Progetto = 10000001
							' The registration date is passed as both bounds of the range, with
							' project 10000001 and 0; a False result shows the wrong-date message
							' and keeps focus on DataReg.
							If ControllaDate(CType(DataReg.Text, Date), CType(DataReg.Text, Date), Id_Progetto, 0) = False Then 
								MsgBox((S_WrongDate()))
								DataReg.Focus()
								Exit Sub
							End If 
						End If 
						Command1.Focus()
					End If 
				End If 
			End If 
		End If 
		' KeyAscii is never changed above, so the key passes through and Handled is set only for a
		' character code of 0.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then eventArgs.Handled = True
	End Sub
	''' <summary>
	''' Same focus and date chain as the DataReg handler, but it also fires on Tab (code 9).
	''' </summary>
	Private Sub DcProgettoL_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgettoL.KeyPress
		If (Asc(e.KeyChar) = 13) Or (Asc(e.KeyChar) = 9) Then 
			If IsNothing.IsNt(C_Contatto) Then 
				DataCombo2.Focus()
			Else
				If IsNothing.IsNt(Data.Text) Then 
					Data.Focus()
				Else 
					If IsNothing.IsNt(DataReg.Text) = False Then 
						Val_Data = DataReg.Text
						Formatta_data(Val_Data, valida)
						If valida = False Then 
							With DataReg
								.Select(0, Len(.Text))
							End With 
							DataReg.Focus()
							Exit Sub
						Else 
							DataReg.Text = Val_Data
							Id_Progetto = 10000001
							If ControllaDate(CType(DataReg.Text, Date), CType(DataReg.Text, Date), Id_Progetto, 0) = False Then 
								MsgBox((S_WrongDate()))
								DataReg.Focus()
								Exit Sub
							End If 
						End If 
						Command1.Focus()
					End If 
				End If 
			End If 
		End If 
	End Sub
	
	Private Sub DcProgettoL_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgettoL.KeyUp
		' Delete without Shift clears the project filter and reloads through CaricaChiusure.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then 
			C_Progetto = 0
			CaricaChiusure()
		End If 
	End Sub
	Private Sub DCSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCSede.SelectionChangeCommitted
		
		' Exits when the commit leaves nothing selected, so C_Sede keeps its previous value.
		If DCSede.SelectedValue Is Nothing Then Exit Sub
		C_Sede = DCSede.SelectedValue
		DCSede.Text = DCSede.GetItemText(DCSede.SelectedItem)
		If IsNothing.IsNt(C_Sede) = False Then 
			CaricaContatti()
		End If 
		
	End Sub
	
	Private Sub DCSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCSede.Enter
		With DCSede
			DCSede.Select(0, Len(DCSede.Text))
		End With 
	End Sub
	
	Private Sub DCSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCSede.KeyPress
		' Enter reloads the displayed city for the current C_Sede from elencosedi before
		' rebuilding the contact list.
		If Asc(e.KeyChar) = 13 Then 
			If IsNothing.IsNt(C_Sede) = False Then 
				DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
				CaricaContatti()
			End If 
		End If 
	End Sub
	
	Private Sub DCSede_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCSede.KeyUp
		' Delete resets the office to 0 and blanks the text; CaricaContatti then adds the office
		' filter only if IsNt reports C_Sede as set.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then 
			C_Sede = 0
			DCSede.Text = ""
			CaricaContatti()
		End If 
	End Sub
	
	Private Sub Descrizione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Descrizione.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then 
			' Errors from here to the end of the handler, such as a focus failure, are ignored.
			On Error Resume Next
			If IsNothing.IsNt(Descrizione) = False Then 
				Command1.Focus()
			End If 
		End If 
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then 
			eventArgs.Handled = True
		End If 
	End Sub
	
	
	
	''' <summary>
	''' Rebuilds the list table and the contact combo for the current office. The two SQL steps
	''' depend on order: the aggregate insert must finish before zero rows are pruned, and the combo
	''' query reads what remains.
	''' </summary>
	Private Sub CaricaContatti()
		On Error GoTo Errore
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		NomeTabella = "ChiusuraOng" & NomePc
		Stringa = "ElencoChiusuraOng" & NomePc
		' Both work tables are emptied so sums from an earlier office are never mixed in.
		EseguiSqlComm("delete from " & Stringa)
		EseguiSqlComm("delete from " & NomeTabella)

		' Proposed closing date is 31 December of the year after LaDataDef; a date in 2023 gives
		' 31/12/2024.
		Data.Text = (DateSerial(VB.Year(LaDataDef()) + 1, 12, 31))
		sql = "INSERT INTO " & Stringa & " ("
		sql = sql & vbCrLf & "  IDConto,"
		sql = sql & vbCrLf & "  IDContatto,"
		sql = sql & vbCrLf & "  ImportoDepositi ,"
		sql = sql & vbCrLf & "  ImportoPrelievi ,"
		sql = sql & vbCrLf & "  EuroDepositi ,"
		sql = sql & vbCrLf & "  EuroPrelievi ,"
		sql = sql & vbCrLf & "  IdValuta,"
		
		sql = sql & vbCrLf & "  idprogettorendiconto,"
		sql = sql & vbCrLf & "  IdSedeCompetenza,"
		sql = sql & vbCrLf & "  IdSedeamm"
		sql = sql & vbCrLf & ") "
		
		sql = sql & vbCrLf & " select"
		sql = sql & vbCrLf & "  0,"
		sql = sql & vbCrLf & "  PP.IDContatto, "
		' Net amount goes into ImportoDepositi and ImportoPrelievi gets 0; deposits 500 and
		' withdrawals 200 give 300, and a negative net stays negative.
		sql = sql & vbCrLf & "  SUM(ImportoDepositi - ImportoPrelievi) AS Valuta, "
		sql = sql & vbCrLf & "  0 ,"
		sql = sql & vbCrLf & "  SUM(EuroDepositi - EuroPrelievi) AS Euro, "
		sql = sql & vbCrLf & "  0  ,"
		sql = sql & vbCrLf & "  PP.IdValuta, "
		
		sql = sql & vbCrLf & "  PP.idprogettorendiconto,"
		sql = sql & vbCrLf & "  PP.IdSedeCompetenza , "
		sql = sql & vbCrLf & "  PP.IdSedeAmm"
		sql = sql & vbCrLf & " FROM  partitadoppia PP "
		
		sql = sql & vbCrLf & " where "

		' Only transactions strictly after the balance date are summed.
		sql = sql & vbCrLf & " datatransazione > " & StringaData(F_DataBilancio())
		
		' A row matches the office through any of its three office columns.
		If IsNothing.IsNt(C_Sede) = False Then 
			sql = sql & vbCrLf & " and  (pp.Idsede = " & C_Sede
			sql = sql & vbCrLf & " or  pp.Idsedecompetenza = " & C_Sede
			sql = sql & vbCrLf & " or  pp.Idsedeamm = " & C_Sede & ")"
		End If 
		
		' One row per contact, currency, reporting project, competence office and administering
		' office.
		sql = sql & vbCrLf & " GROUP BY "
		sql = sql & vbCrLf & "  pp.IDContatto,"
		sql = sql & vbCrLf & "  IdValuta,"
		
		sql = sql & vbCrLf & "  idprogettorendiconto,"
		sql = sql & vbCrLf & "  IdSedeCompetenza,"
		sql = sql & vbCrLf & "  IdSedeamm"
		
		EseguiSqlComm(sql)
		
		
		' Rows whose net sums are all zero are dropped, so contacts with balanced movements do not
		' appear.
		sql = "delete from " & Stringa
		sql = sql & vbCrLf & "  where"
		sql = sql & vbCrLf & "  ImportoDepositi =0"
		sql = sql & vbCrLf & " and  ImportoPrelievi =0"
		sql = sql & vbCrLf & " and  EuroDepositi =0"
		sql = sql & vbCrLf & " and  EuroPrelievi =0"
		
		EseguiSqlComm(sql)
		
		' Lists a contact once, by name, when the table holds more than one row for it; joined
		' rows of project 10000001 are excluded.
		sql = "SELECT     P.IdContatto, Nomesocietà AS nomeconto"
		sql = sql & vbCrLf & " FROM        contatti AS P"
		sql = sql & vbCrLf & " inner join " & Stringa & " PP on PP.idcontatto = p.idcontatto "
		sql = sql & vbCrLf & " where "

		sql = sql & vbCrLf & " not IdProgettorendiconto = 10000001"
		sql = sql & vbCrLf & " and exists (Select count(idcontatto) from " & Stringa & " C "
		sql = sql & vbCrLf & " where c.idcontatto =P.IdContatto "
		sql = sql & vbCrLf & " HAVING count(idcontatto) > 1)"
		sql = sql & vbCrLf & " GROUP BY P.IdContatto, Nomesocietà"
		sql = sql & vbCrLf & " order by  Nomesocietà "
		CaricaCB(DataCombo2, sql, "nomeconto", "IdContatto")
		
		
		' From here errors are ignored, so resetting the cursor cannot raise.
		On Error Resume Next
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Exit Sub
		
' Any failure shows the error text, skips the remaining steps and restores the cursor.
Errore: 
		MsgBox(Err.Description)
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	''' <summary>
	''' Loads every office sorted by city; C_Sede always ends as 1, and the combo text shows that
	''' office's city.
	''' </summary>
	Private Sub CaricaDcSedi()
		
		If IsNothing.IsNt(C_Sede) Then 
			C_Sede = 0
		End If 
		sql = "SELECT  "
		sql = sql & vbCrLf & " Idsede, "
		sql = sql & vbCrLf & " città "
		sql = sql & vbCrLf & " From elencosedi "
		sql = sql & vbCrLf & " ORDER BY città"
		C_Sede = 1
		CaricaCB(DCSede, sql, "Città", "idsede")
		On Error Resume Next
		DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
		
	End Sub
	
	''' <summary>
	''' Order matters: combos and translation come first, then the work tables are recreated, and
	''' the transitory account check runs last.
	''' </summary>
	Private Sub ChiusuraPatrimonialiC_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		C_Progetto = 0
		CaricaCB(DcProgettoL, "SELECT ID, titolobreve  From progetti ORDER BY Titolobreve", "TitoloBreve", "id")
		On Error Resume Next
		If F_UsaCaEconomico() Then 
			Check2.CheckState = System.Windows.Forms.CheckState.Checked
		End If 
		On Error Resume Next
		ComboLingua.Visible = False
		ComboLingua.Text = Id_LinguaClient
		
		TraduciFormChiusuraPatrimonialiC()
		
		CaricaDcSedi()
		
		NomeTabella = "ChiusuraOng" & NomePc
		
		' Runs under Resume Next, so a missing table's drop error is ignored and the create still
		' runs.
		cn.Execute("drop table " & NomeTabella)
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
		sql = sql & vbCrLf & "  [IdProgetto] [int] NULL ,"
		' Spunta defaults to 0, so inserted rows start unticked.
		sql = sql & vbCrLf & "  [Spunta] [Bit] not NULL default '0' ,"
		sql = sql & vbCrLf & "  [idprogettorendiconto] [int] NULL ,"
		sql = sql & vbCrLf & "  [IdSedeCompetenza] [int] NULL,"
		sql = sql & vbCrLf & "  [IdSedeamm] [int] NULL"
		sql = sql & vbCrLf & ",  [badge] nvarchar (20) NULL"
		sql = sql & vbCrLf & ") "
		EseguiSqlComm(sql)
		
		Stringa = "ElencoChiusuraOng" & NomePc
		cn.Execute("drop table " & Stringa)
		
		sql = "CREATE TABLE [" & Stringa & "] ("
		sql = sql & vbCrLf & "  [IDTransazione] [int] IDENTITY (1, 1) NOT NULL ,"
		sql = sql & vbCrLf & "  [idgruppo] [int] NULL ,"
		sql = sql & vbCrLf & "  [IDConto] [int] NULL ,"
		sql = sql & vbCrLf & "  [IDContatto] [int] NULL ,"
		sql = sql & vbCrLf & "  [IdValuta] [int] NULL ,"
		sql = sql & vbCrLf & "  [ImportoDepositi] [Decimal] (18,2)  NULL ,"
		sql = sql & vbCrLf & "  [ImportoPrelievi] [Decimal] (18,2)  NULL ,"
		sql = sql & vbCrLf & "  [EuroDepositi] [Decimal] (18,2)  NULL ,"
		sql = sql & vbCrLf & "  [EuroPrelievi] [Decimal] (18,2)  NULL ,"
		sql = sql & vbCrLf & "  [IdProgetto] [int] NULL ,"
		sql = sql & vbCrLf & "  [Spunta] [Bit] not NULL default '0' ,"
		sql = sql & vbCrLf & "  [idprogettorendiconto] [int] NULL ,"
		sql = sql & vbCrLf & "  [IdSedeCompetenza] [int] NULL,"
		sql = sql & vbCrLf & "  [IdSedeamm] [int] NULL"
		sql = sql & vbCrLf & ",  [badge] nvarchar (20) NULL"
		sql = sql & vbCrLf & ") "

		EseguiSqlComm(sql)
		EseguiSqlComm("delete from " & Stringa)
		EseguiSqlComm("delete from " & NomeTabella)
		
		' The economic transitory account is checked before the patrimonial one; an empty id shows
		' its warning and closes the form.
		If IsNothing.IsNt(F_IdContoTransitorioE()) Then 
			MsgBox((S_WarnTransitorioEco()))
			Me.Close()
		Else 
			If IsNothing.IsNt(F_IdContoTransitorio()) Then 
				MsgBox((S_WarnTransitorioPatr()))
				Me.Close()
			Else 
				
			End If 
		End If 
	End Sub
	Private Sub ChiusuraPatrimonialiC_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
		
		' The grid tracks the form width less 29 pixels, and the header label spans the full width
		' at the top.
		DataGrid1.Width = Me.Width - 29
		Label21.Width = Me.Width
		' Only X, Y and Width are applied, so the label height stays as it is.
		Label21.SetBounds(0, 0, Me.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
		
	End Sub
	Private Sub ChiusuraPatrimonialiC_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		
		
		' Errors from Back_Form are ignored so closing always completes.
		On Error Resume Next
		Back_Form()
		
	End Sub
	
End Class
