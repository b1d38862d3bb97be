' Prepares ledger and supplier balance data for a chosen period and account range, then opens a
' matching Access report. Each report button first checks both date boxes. If either is not a
' valid date, it calls Carica_Date_Bilancio, which shows an error, focuses the bad field and
' stops. Otherwise ElaboraMastriAcces or ElaboraFornitoriAcces derives the opening date, orders
' the account range and fills the data through StampeBilanci1_14. It then refreshes the linked
' tables before AccessReport runs. The form shares its state through globals such as C_Valuta,
' ContoInizio/ContoFine, DateStart/DateEnd and Escluso, which Load initialises and FormClosed
' partly clears.
Partial Friend Class PreparaMastri_AccesCurr
	Inherits System.Windows.Forms.Form
	Public WithEvents _SSTab1_TabPage0 As System.Windows.Forms.TabPage
	Public WithEvents Button2 As System.Windows.Forms.Button
	Public WithEvents Button1 As System.Windows.Forms.Button
	Public WithEvents Command24 As System.Windows.Forms.Button
	Public WithEvents Command9 As System.Windows.Forms.Button
	Public WithEvents Command11 As System.Windows.Forms.Button
	Public WithEvents Command12 As System.Windows.Forms.Button
	Public WithEvents Command8 As System.Windows.Forms.Button
	Public WithEvents _SSTab1_TabPage1 As System.Windows.Forms.TabPage
	Public WithEvents Command30 As System.Windows.Forms.Button
	Public WithEvents Command27 As System.Windows.Forms.Button
	Public WithEvents Command7 As System.Windows.Forms.Button
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents Button4 As System.Windows.Forms.Button
	Public WithEvents Button3 As System.Windows.Forms.Button
	Public WithEvents Check3 As System.Windows.Forms.CheckBox
	Public WithEvents LblSoloLoco As System.Windows.Forms.Label
	Public WithEvents Label10 As System.Windows.Forms.Label
	Public WithEvents Check1 As System.Windows.Forms.CheckBox
	Public WithEvents Check7 As System.Windows.Forms.CheckBox
	Public WithEvents Label3 As System.Windows.Forms.Label

	''' <summary>
	''' Clears the project, currency and anagraphic-type codes and every mastro/badge range marker
	''' to zero or empty; Load calls it, so C_Valuta must be set again afterwards.
	''' </summary>
	Private Sub Azzera()
		C_TipoAnagrafe = 0
		C_Progetto = 0
		C_Valuta = 0
		Nr = 0
		FoglioNr = 0

		MastroIn = ""
		MastroFin = ""

		MastroInNext = ""
		MastroEnd = ""
		BadgeEnd = ""

		BadgeIn = ""
		BadgeFin = ""

		BadgeInNext = ""

	End Sub
	''' <summary>
	''' Counts the rows of the per-machine table EstraiMastri plus NomePc. It reads RecordCount
	''' after moving to the last record, and an empty table leaves the result at 0. On error it
	''' shows the message and resumes at the next statement, so the count can stay 0.
	''' </summary>
	Private Function ContaRigheExpPd() As Integer
		On Error GoTo ErrorHandler
		ContaRigheExpPd = 0
		MastroEnd = ""
		BadgeEnd = ""
		With rrcd10
			.Open("Select * from EstraiMastri" & NomePc, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			If Not .EOF Then
				.MoveLast()
				ContaRigheExpPd = .RecordCount
			End If
			.Close()
		End With
ExitP:
		Exit Function
ErrorHandler:
		MsgBox(Err.Description)
		Resume Next
	End Function
	''' <summary>
	''' Gets the row count and the highest Budgetitem in a single aggregate query instead of walking
	''' the recordset. The highest Budgetitem goes into MastroEnd; BadgeEnd is only cleared.
	''' </summary>
	Private Function ContaRigheExp() As Integer
		On Error GoTo ErrorHandler
		ContaRigheExp = 0
		MastroEnd = ""
		BadgeEnd = ""
		Close_rrcd()
		Dim ContaMastri As New ADODB.Recordset
		With ContaMastri
			.Open("Select Count(idTransazione) as Conta, Max(Budgetitem) as Budgetitem from EstraiMastri" & NomePc, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			If Not .EOF Then
				ContaRigheExp = .Fields("Conta").Value
				MastroEnd = .Fields("Budgetitem").Value
			End If
			.Close()
		End With
ExitP:
		Exit Function
ErrorHandler:
		MsgBox(Err.Description)
		Resume Next
	End Function
	''' <summary>
	''' Only rows with a badge are counted, ordered by Badge, so after MoveLast the current row
	''' holds the highest badge, which is stored in BadgeEnd.
	''' </summary>
	Private Function ContaRigheExpDC() As Integer
		On Error GoTo ErrorHandler
		ContaRigheExpDC = 0
		MastroEnd = ""
		BadgeEnd = ""

		With rrcd10
			.Open("Select * from EstraiMastri" & NomePc & " where not badge is null order by Badge", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			If Not .EOF Then
				.MoveLast()
				ContaRigheExpDC = .RecordCount
				If Not IsNt(.Fields("Badge").Value) Then BadgeEnd = .Fields("Badge").Value
			End If
			.Close()
		End With
ExitP:
		Exit Function
ErrorHandler:
		MsgBox(Err.Description)
		Resume Next
	End Function

	''' <summary>
	''' Validates both period boxes, then sets DataInizio0 to the opening date used for the
	''' balances.
	''' </summary>
	Private Sub Carica_Date_Bilancio()
		If Not IsDate(DataInizio1.Text) Then
			Risposta = MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
			DataInizio1.Focus()
			Exit Sub
		End If
		If Not IsDate(DataFine.Text) Then
			Risposta = MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
			DataFine.Focus()
			Exit Sub
		End If
		' Adds one day to the balance date through DateSerial, which rolls over, so a month's last
		' day becomes the first day of the next month.
		DataComodo = DateSerial(Year(F_DataBilancio()), Month(F_DataBilancio()), Day(F_DataBilancio()) + 1)
		' If that day falls after the period start, the opening date is instead the
		' accounting-year start that F_DataInizioContab gives for the period start.
		If DataComodo > CDate(DataInizio1.Text) Then DataComodo = F_DataInizioContab(CDate(DataInizio1.Text))
		DataInizio0.Text = DataComodo
	End Sub
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		' An invalid date is reported through Carica_Date_Bilancio and no report is prepared.
		If Not IsDate(DataInizio1.Text) OrElse Not IsDate(DataFine.Text) Then Carica_Date_Bilancio() : Exit Sub
		ElaboraMastriAcces()
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		AccessReport(Percorso_db, "ContiSottocontiBaseSaldi5Cur", 2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	Private Sub Command27_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command27.Click
		If Not IsDate(DataInizio1.Text) OrElse Not IsDate(DataFine.Text) Then Carica_Date_Bilancio() : Exit Sub
		ElaboraFornitoriAcces()
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		AccessReport(Percorso_db, "ContiSottocontiFornitori48Cur", 2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub

	Private Sub Check1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check1.CheckedChanged
		' Keeps the global Escluso in step with the checkbox; Load sets it to True whatever the
		' box shows.
		Escluso = (Check1.CheckState = System.Windows.Forms.CheckState.Checked)

	End Sub
	Private Sub Command30_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command30.Click
		If Not IsDate(DataInizio1.Text) OrElse Not IsDate(DataFine.Text) Then Carica_Date_Bilancio() : Exit Sub
		ElaboraMastriAcces()
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		AccessReport(Percorso_db, "ContiSottocontiBase8Cur", 2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
		If Not IsDate(DataInizio1.Text) OrElse Not IsDate(DataFine.Text) Then Carica_Date_Bilancio() : Exit Sub
		ElaboraFornitoriAcces()
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		AccessReport(Percorso_db, "ContiSottocontiBaseSaldiFornitori5Cur", 2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub

	Private Sub PreparaMastri_AccesEasyCur_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Escluso = True
		C_Valuta = Id_Valuta
		TblInput = "Select "
		On Error Resume Next
		' On Error Resume Next lets loading go on if LaDataDef fails; DataComodo is recomputed
		' anyway before any report.
		DataComodo = DateSerial(Year(LaDataDef()), Month(LaDataDef()), Day(LaDataDef()) + 1)
		On Error Resume Next

		ComboLingua.Visible = False
		ComboLingua.Text = Id_LinguaClient

		TraduciFormPreparaMastri_AccesCurr()
		verofalso = False
		Me.Visible = True
		On Error Resume Next
		Azzera()
		' Azzera zeroed C_Valuta, so it is restored to the client currency here.
		C_Valuta = Id_Valuta
Invalid:
	End Sub
	''' <summary>
	''' Builds the ledger report data. It needs Carica_Date_Bilancio first so that DataInizio0 holds
	''' the opening date read below.
	''' </summary>
	Private Sub ElaboraMastriAcces()
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		On Error Resume Next
		Carica_Date_Bilancio()
		DataComodo = DateSerial(Year(DataInizio0.Text), Month(DataInizio0.Text), Day(DataInizio0.Text))
		DateStart = DateSerial(Year(DataInizio1.Text), Month(DataInizio1.Text), Day(DataInizio1.Text))
		DateEnd = DateSerial(Year(DataFine.Text), Month(DataFine.Text), Day(DataFine.Text))
		Dim Merid As Integer = Id_sede
		' If only a start account is given, the range becomes that single account. If the start is
		' greater than the end, the two are swapped through Stringa, so the range is always
		' ascending.
		If Not IsNt(ContoInizio) Then
			If IsNt(ContoFine) Then ContoFine = ContoInizio
			Stringa = ContoInizio
			If ContoInizio > ContoFine Then ContoInizio = ContoFine : ContoFine = Stringa
		End If
		If Not IsNt(ContoInizio) Then
			If IsNt(ContoFine) Then ContoFine = ContoInizio
			Stringa = ContoInizio
			If ContoInizio > ContoFine Then ContoInizio = ContoFine : ContoFine = Stringa
		End If
		Dim TuttiMeno As Boolean = False
		' These locals shadow the MastroIn/MastroFin that Azzera clears, so the ordered range
		' reaches the loader without changing those fields.
		Dim MastroIn As String = ContoInizio
		Dim MastroFin As String = ContoFine
		' The loader takes the currency description from the Valute table, looked up by the id in
		' C_Valuta, not the id itself.
		Dim Mntr As String = CaricaValore("Valute", "descrizione", "id", C_Valuta)
		StampeBilanci1_14.CaricaMastriRepCurr(Mntr, DataComodo, DateStart, DateEnd, C_Progetto, Merid,
				MastroIn, MastroFin, Id_SedeAmm, TuttiMeno)

		' Relinks the tables after the data is written, so the Access report opened next reads the
		' new rows.
		CollegaTabelleLinked.RefreshLinks()
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	''' <summary>
	''' Same flow as ElaboraMastriAcces, but it loads supplier balances filtered by C_TipoAnagrafe
	''' and keeps the opening date in the local DcCo instead of DataComodo.
	''' </summary>
	Private Sub ElaboraFornitoriAcces()
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		' Because errors are skipped, a failure in any step still reaches the final cursor reset.
		On Error Resume Next
		Carica_Date_Bilancio()
		Dim DcCo As Date = DateSerial(Year(DataInizio0.Text), Month(DataInizio0.Text), Day(DataInizio0.Text))
		Dim MastroIn As String
		Dim MastroFin As String
		DateStart = DateSerial(Year(DataInizio1.Text), Month(DataInizio1.Text), Day(DataInizio1.Text))
		DateEnd = DateSerial(Year(DataFine.Text), Month(DataFine.Text), Day(DataFine.Text))
		Dim Merid As Integer = Id_sede
		If Not IsNt(ContoInizio) Then
			If IsNt(ContoFine) Then ContoFine = ContoInizio
			Stringa = ContoInizio
			If ContoInizio > ContoFine Then ContoInizio = ContoFine : ContoFine = Stringa
		End If
		MastroIn = ContoInizio
		MastroFin = ContoFine

		Dim Mntr As String = CaricaValore("Valute", "descrizione", "id", C_Valuta)

		Dim Merit As String = Mntr
		StampeBilanci1_14.CaricaFornitoriCurr(Merit, DcCo, DateStart, DateEnd, C_Progetto, Merid,
			   MastroIn, MastroFin, Id_SedeAmm, C_TipoAnagrafe, 0)

		CollegaTabelleLinked.RefreshLinks()
Invalid:
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	''' <summary>
	''' Clears the grouping flags and the site, state and project ids so the next form starts
	''' without this form's selections, then hands control back through Back_Form.
	''' </summary>
	Private Sub PreparaMastri_AccesEasyCur_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		On Error Resume Next
		RaggruppaProgetto = False
		RaggruppaSede = False
		RaggruppaValuta = False
		RaggruppaSedeAmm = False
		Id_sede = 0
		Id_Stato = 0
		Id_Progetto = 0

		Back_Form()
	End Sub
End Class
