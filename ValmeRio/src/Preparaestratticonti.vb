' A date range and an optional range of contact names are collected here, then a preparation
' routine runs and a named Access report opens. Every print path first calls Carica_Date_Bilancio,
' which checks DataInizio1 and DataFine and stores the three dates in the DateBilancio row. The
' caller then checks the dates again, rebuilds them from the text boxes, reads the account range
' from VariabiliComuni, calls a Carica/Elabora routine and RefreshLinks, and opens the report.
' Enter or Tab moves focus along DataInizio1, DataFine, DataCombo5, DataCombo6 and then Command27.
Imports ADODB

Partial Friend Class PreparaEstratticonti
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Valore_Data is a scratch value: a text box's text is copied into it, passed to FormatData,
    ''' and then copied back into the text box.
    ''' </summary>
    Dim Valore_Data As String
    Dim Risultato_Data As Boolean
    Dim sql3 As String
    Dim sql As String
    Dim sql1 As String
    Dim Risposta As String
    Dim ContoMemoria As Double
    Dim ContattoMemoria As Double
    Dim ProgressivoEuro As Decimal, ProgressivoLocal As Decimal, Passi As Decimal, Passo_attuale As Decimal
    Dim DateStart As Date, DateEnd As Date
    Dim Connessione As New Connection


    ''' <summary>
    ''' This shows a message and returns on a bad date but does not tell its caller, so each caller
    ''' must check IsDate again afterwards.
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

        sql3 = "select * from DateBilancio"
        ' A keyset cursor with pessimistic locking is opened so that the row can be edited and
        ' saved with Update.
        rrcd20.Open(sql3, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' Only the first row of DateBilancio is used: it is overwritten if present, and a new row
        ' is added only when the table is empty.
        If rrcd20.EOF Then
            rrcd20.AddNew()
        Else
            rrcd20.MoveFirst()
        End If

        ' DataInizio0 is not checked here; its text is filled by Load and DataInizio1_Leave, and
        ' CDate raises an error if that text is not a date.
        rrcd20.Fields!DataInizio.Value = CDate(DataInizio0.Text)
        rrcd20.Fields!DataIntermedia.Value = CDate(DataInizio1.Text)
        rrcd20.Fields!DataFine.Value = CDate(DataFine.Text)

        ' The stored start date is kept in the same year as the intermediate date. For example, a
        ' start of 01/01/2023 with an intermediate date of 15/03/2024 becomes 01/01/2024.
        If Year(rrcd20.Fields!DataInizio.Value) <> Year(rrcd20.Fields!DataIntermedia.Value) Then
            rrcd20.Fields!DataInizio.Value = DateSerial(Year(rrcd20.Fields!DataIntermedia.Value), 1, 1)
        End If

        ' The adjusted start date is written back to the text box because the callers compute
        ' DateStart from DataInizio0.Text after this returns.
        DataInizio0.Text = FormatDateTime(rrcd20.Fields!DataInizio.Value, DateFormat.ShortDate)
        rrcd20.Update()
        Close_rrcd()
    End Sub


    Private Sub Command1_Click()

        ElaboraMastri()
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        AccessReport(Percorso_db, "ContiSottocontiBaseSaldi5", 2)
        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click

        Me.Cursor = System.Windows.Forms.Cursors.AppStarting

        Me.Cursor = System.Windows.Forms.Cursors.AppStarting

        Carica_Date_Bilancio()
        ' Stops before preparing data or opening the report when Carica_Date_Bilancio returned
        ' early because of a bad date.
        If Not IsDate(DataInizio1.Text) Or Not IsDate(DataFine.Text) Then Me.Cursor = System.Windows.Forms.Cursors.Default : Exit Sub

        ' DateSerial of Year, Month and Day rebuilds a date without a time part from the text. For
        ' example, "15/03/2024" gives 15 March 2024 when the text is parsed with the current
        ' locale.
        DateStart = DateSerial(Year(DataInizio0.Text), Month(DataInizio0.Text), Microsoft.VisualBasic.Day(DataInizio0.Text))

        Dim DateMid As Date
        DateMid = DateSerial(Year(DataInizio1.Text), Month(DataInizio1.Text), Microsoft.VisualBasic.Day(DataInizio1.Text))

        DateEnd = DateSerial(Year(DataFine.Text), Month(DataFine.Text), Microsoft.VisualBasic.Day(DataFine.Text))
        Dim ContoInizio As String
        Dim ContoFine As String

        ContoInizio = VariabiliComuni.ContoInizio

        ContoFine = VariabiliComuni.ContoFine

        ' The name range comes from VariabiliComuni, not from the combo boxes directly.
        CaricaFornitoriZero(DateStart, DateMid, DateEnd, ContoInizio, ContoFine)

        RefreshLinks()

        Me.Cursor = System.Windows.Forms.Cursors.Default
        AccessReport(Percorso_db, "SaldiFornitori", 2)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    Private Sub Command27_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command27.Click
        ElaboraFornitori()
        ' ElaboraFornitori can return early on bad dates, so the same test is repeated here to
        ' avoid opening the report.
        If Not IsDate(DataInizio1.Text) Or Not IsDate(DataFine.Text) Then Exit Sub
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        AccessReport(Percorso_db, "ContiSottocontiFornitori5", 2)
        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    Private Sub Command30_Click()


        ElaboraMastri()
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        AccessReport(Percorso_db, "ContiSottocontiBase5", 2)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub


    ''' <summary>
    ''' Same flow as Command2, but it calls ElaboraFornitoriNonZero and opens
    ''' EstrattiMovimentiNonZero.
    ''' </summary>
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        Dim ContoInizio As String
        Dim ContoFine As String

        Carica_Date_Bilancio()
        If Not IsDate(DataInizio1.Text) Or Not IsDate(DataFine.Text) Then Me.Cursor = System.Windows.Forms.Cursors.Default : Exit Sub
        DateStart = DateSerial(Year(DataInizio0.Text), Month(DataInizio0.Text), Microsoft.VisualBasic.Day(DataInizio0.Text))

        Dim DateMid As Date = DateSerial(Year(DataInizio1.Text), Month(DataInizio1.Text), Microsoft.VisualBasic.Day(DataInizio1.Text))

        DateEnd = DateSerial(Year(DataFine.Text), Month(DataFine.Text), Microsoft.VisualBasic.Day(DataFine.Text))

        ContoInizio = VariabiliComuni.ContoInizio
        ContoFine = VariabiliComuni.ContoFine

        ElaboraFornitoriNonZero(DateStart, DateMid, DateEnd, ContoInizio, ContoFine)

        RefreshLinks()

        Me.Cursor = System.Windows.Forms.Cursors.Default

        AccessReport(Percorso_db, "EstrattiMovimentiNonZero", 2)

        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click

        ElaboraFornitori()
        If Not IsDate(DataInizio1.Text) Or Not IsDate(DataFine.Text) Then Exit Sub
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        AccessReport(Percorso_db, "ContiSottocontiBaseSaldiFornitori5", 2)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' After a start name is chosen, DataCombo6 is filled with the names that come after it, and
    ''' the range defaults to that single name.
    ''' </summary>
    Private Sub DataCombo5_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo5.SelectionChangeCommitted
        If DataCombo5.SelectedValue Is Nothing Then
            Exit Sub
        End If

        ContoInizio = DataCombo5.Text
        TblInput = "Select "
        TblInput = TblInput & " Contatti.NomeSocietà as budgetitem,"
        TblInput = TblInput & " Contatti.NomeSocietà as Conto"
        TblInput = TblInput & " from  contatti"
        ' The condition is strictly greater than, so the chosen start name itself is not in
        ' DataCombo6's list. Replace doubles any apostrophe so that a name containing one still
        ' forms a valid SQL literal.
        TblInput = TblInput & " where contatti.idtipoanagrafica = 1 and Contatti.NomeSocietà > '" & Replace(DataCombo5.Text, "'", "''") & "'"

        ' Grouping by the name merges duplicate contact names into one entry, and only contacts
        ' with idtipoanagrafica 1 are listed.
        TblInput = TblInput & " group by "
        TblInput = TblInput & " Contatti.NomeSocietà, contatti.NomeSocietà"
        TblInput = TblInput & " order by conto"

        CaricaCB(DataCombo6, TblInput, "Budgetitem", "budgetitem")

        ' DataCombo6 shows the start name and ContoFine equals ContoInizio, so if the user goes no
        ' further the range covers one name.
        DataCombo6.Text = DataCombo5.Text
        ContoFine = ContoInizio
        DataCombo6.Focus()
    End Sub

    ''' <summary>
    ''' Entering the start combo clears both range ends and reloads every type 1 name, so the
    ''' selection starts over each time.
    ''' </summary>
    Private Sub DataCombo5_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo5.Enter

        ContoInizio = ""
        ContoFine = ""

        TblInput = "Select "
        TblInput = TblInput & " Contatti.NomeSocietà as budgetitem,"
        TblInput = TblInput & " Contatti.NomeSocietà as Conto"
        TblInput = TblInput & " from  contatti"
        TblInput = TblInput & " where contatti.idtipoanagrafica = 1 "

        TblInput = TblInput & " group by "
        TblInput = TblInput & " Contatti.NomeSocietà, contatti.NomeSocietà"
        TblInput = TblInput & " order by conto"

        CaricaCB(DataCombo5, TblInput, "Budgetitem", "budgetitem")

        ' From here on, errors while enabling buttons or selecting the text are ignored.
        On Error Resume Next
        Command27.Enabled = True
        Command7.Enabled = True
        Command4.Enabled = True
        Command2.Enabled = True

        With DataCombo5
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DataCombo5_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo5.KeyPress

        ' Key codes 13 and 9 are Enter and Tab.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then

            ' ContoInizio is set only by SelectionChangeCommitted and is cleared on Enter. Typed
            ' text without a committed selection therefore hits this IsNt check before DataCombo6
            ' is loaded.
            If IsNt(ContoInizio) Then
                Exit Sub
            End If

            TblInput = "Select "
            TblInput = TblInput & " Contatti.NomeSocietà as budgetitem,"
            TblInput = TblInput & " Contatti.NomeSocietà as Conto"
            TblInput = TblInput & " from  contatti"
            TblInput = TblInput & " where contatti.idtipoanagrafica = 1 and Contatti.NomeSocietà > '" & Replace(DataCombo5.Text, "'", "''") & "'"
            TblInput = TblInput & " group by "
            TblInput = TblInput & " Contatti.NomeSocietà, contatti.NomeSocietà"
            TblInput = TblInput & " order by conto"

            CaricaCB(DataCombo6, TblInput, "Budgetitem", "budgetitem")
            DataCombo6.Text = DataCombo5.Text
            ContoFine = ContoInizio
            DataCombo6.Focus()
        End If
    End Sub

    Private Sub DataCombo6_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo6.SelectionChangeCommitted
        ' When nothing is selected the handler does nothing, and ContoFine keeps its earlier
        ' value.
        If DataCombo6.SelectedValue Is Nothing Then

        Else
            On Error Resume Next
            ContoFine = DataCombo6.Text

            Command27.Enabled = True
            Command7.Enabled = True
            Command4.Enabled = True
            Command2.Enabled = True

            Command27.Focus()
        End If
    End Sub

    Private Sub DataCombo6_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo6.Enter
        On Error Resume Next
        ' Resetting ContoFine to ContoInizio on entry means leaving DataCombo6 without a new
        ' selection gives a single-name range.
        ContoFine = ContoInizio

        With DataCombo6
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DataCombo6_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo6.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            Command27.Enabled = True
            Command7.Enabled = True
            Command4.Enabled = True
            Command2.Enabled = True

            Command27.Focus()
        End If
    End Sub

    Private Sub Datafine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter or Tab after the end date enables the name combos and all print buttons, then
        ' moves focus to the start name.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            DataCombo5.Enabled = True
            DataCombo6.Enabled = True
            Command27.Enabled = True
            Command7.Enabled = True
            Command4.Enabled = True
            Command2.Enabled = True
            DataCombo5.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub DataInizio1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataInizio1.Enter
        With DataInizio1
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DataInizio1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataInizio1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            DataFine.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Both start fields are normalised through FormatData, and then DataInizio0 is always set to 1
    ''' January of DataInizio1's year. For example, 15/03/2024 gives 01/01/2024.
    ''' </summary>
    Private Sub DataInizio1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataInizio1.Leave
        ' A statement that fails, for example a date conversion on text that is not a date, is
        ' skipped instead of raising an error.
        On Error Resume Next
        Valore_Data = DataInizio0.Text
        FormatData(Valore_Data, Risultato_Data)
        DataInizio0.Text = Valore_Data

        Valore_Data = DataInizio1.Text
        FormatData(Valore_Data, Risultato_Data)
        DataInizio1.Text = Valore_Data

        DataInizio0.Text = DateSerial(Year(DataInizio1.Text), 1, 1)

        If CDate(DataInizio0.Text) > CDate(DataInizio1.Text) Then
            Valore_Data = DataInizio0.Text
            FormatData(Valore_Data, Risultato_Data)
            DataInizio1.Text = Valore_Data
            DataInizio0.Text = DateSerial(Year(Valore_Data), 1, 1)
        Else
            ' An empty intermediate date takes the year start, and DataFine is enabled only on
            ' this branch.
            If IsNt(DataInizio1.Text) Then DataInizio1.Text = DataInizio0.Text
            DataFine.Enabled = True
            Exit Sub
        End If
    End Sub

    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        Me.Close()
    End Sub

    Private Sub DataFine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFine.Enter
        DataFine.Focus()
        With DataFine
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DataFine_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFine.Leave

        ' Reformatting through FormatData is tried only when the text is not already a date.
        If Not IsDate(DataFine.Text) Then

            Valore_Data = DataFine.Text
            FormatData(Valore_Data, Risultato_Data)
            DataFine.Text = Valore_Data

        End If

        ' OrElse skips the comparison when DataFine is not a date, so CDate is not applied to it.
        ' DataInizio1 must already hold a date for the comparison. An end date of 01/03/2024 with
        ' an intermediate date of 15/03/2024 brings up the message and returns focus to DataFine.
        If Not IsDate(DataFine.Text) OrElse CDate(DataFine.Text) < CDate(DataInizio1.Text) Then
            MsgBox(S_WrongDate())
            DataFine.Focus()

        Else
        End If

    End Sub
    ''' <summary>
    ''' The form opens with both start dates set to the day after Contatorepd's iddate and the end
    ''' date set to today, and then the name range is cleared.
    ''' </summary>
    Private Sub PreparaEstratticonti_Load(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim conta As Date
        Dim CampoData As String

        TraduciFormPreparaEstratticonti()

        ' Close_rrcd is called first because rrcd20 is reopened on the next line.
        Close_rrcd()

        CampoData = "contatorepd"

        ' Errors from here on, such as an empty Contatorepd, are skipped one statement at a time
        ' instead of stopping the load.
        On Error Resume Next
        rrcd20.Open("select * from Contatorepd", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' Adding 1 to the day lets DateSerial roll over into the next month or year. For example,
        ' an iddate of 31/12/2023 gives 01/01/2024.
        conta = DateSerial(Year(rrcd20.Fields!iddate.Value), Month(rrcd20.Fields!iddate.Value), Microsoft.VisualBasic.Day(rrcd20.Fields!iddate.Value) + 1)
        DataInizio0.Text = conta
        DataInizio1.Text = conta
        Close_rrcd()
        DataFine.Text = Today

        verofalso = False


        Azzera()
L0:
        DataInizio1.Enabled = True
        DataInizio1.Enabled = True
        On Error Resume Next
        DataInizio1.Focus()
        Exit Sub
        Resume L0
    End Sub
    ''' <summary>
    ''' Shares the date steps of the Command handlers and passes the dates and name range to
    ''' CaricaMastri. It returns early, with the cursor restored, when the dates are invalid.
    ''' </summary>
    Private Sub ElaboraMastri()
        Dim ContoInizio As String
        Dim ContoFine As String
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting

        Carica_Date_Bilancio()
        If Not IsDate(DataInizio1.Text) Or Not IsDate(DataFine.Text) Then Me.Cursor = System.Windows.Forms.Cursors.Default : Exit Sub
        DateStart = DateSerial(Year(DataInizio0.Text), Month(DataInizio0.Text), Microsoft.VisualBasic.Day(DataInizio0.Text))

        Dim DateMid As Date
        DateMid = DateSerial(Year(DataInizio1.Text), Month(DataInizio1.Text), Microsoft.VisualBasic.Day(DataInizio1.Text))

        DateEnd = DateSerial(Year(DataFine.Text), Month(DataFine.Text), Microsoft.VisualBasic.Day(DataFine.Text))

        ContoInizio = VariabiliComuni.ContoInizio

        ContoFine = VariabiliComuni.ContoFine

        ' DateStart and DateEnd are form fields, while DateMid and the name range are local to
        ' this call.
        CaricaMastri(DateStart, DateMid, DateEnd, 0, 0, ContoInizio, ContoFine, 0, True)

        RefreshLinks()
        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub
    ''' <summary>
    ''' Same steps as ElaboraMastri, except the data is prepared through CaricaFornitori.
    ''' </summary>
    Private Sub ElaboraFornitori()
        Dim ContoInizio As String
        Dim ContoFine As String

        Me.Cursor = System.Windows.Forms.Cursors.AppStarting

        Carica_Date_Bilancio()
        If Not IsDate(DataInizio1.Text) Or Not IsDate(DataFine.Text) Then Me.Cursor = System.Windows.Forms.Cursors.Default : Exit Sub
        DateStart = DateSerial(Year(DataInizio0.Text), Month(DataInizio0.Text), Microsoft.VisualBasic.Day(DataInizio0.Text))

        Dim DateMid As Date
        DateMid = DateSerial(Year(DataInizio1.Text), Month(DataInizio1.Text), Microsoft.VisualBasic.Day(DataInizio1.Text))

        DateEnd = DateSerial(Year(DataFine.Text), Month(DataFine.Text), Microsoft.VisualBasic.Day(DataFine.Text))

        ContoInizio = VariabiliComuni.ContoInizio

        ContoFine = VariabiliComuni.ContoFine

        CaricaFornitori(DateStart, DateMid, DateEnd, 0, 0, ContoInizio, ContoFine, 0, False, 0)

        RefreshLinks()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    ''' <summary>
    ''' Clears both ends of the name range and the text of both combos.
    ''' </summary>
    Private Sub Azzera()

        ContoInizio = ""
        ContoFine = ""

        DataCombo5.Text = ""
        DataCombo6.Text = ""

    End Sub

    Private Sub PreparaEstratticonti_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        On Error Resume Next
        ' Back_Form runs when the form closes, with any error it raises ignored.
        Back_Form()
    End Sub
    Private Sub TraduciFormPreparaEstratticonti()
        On Error Resume Next
        ' Captions are chosen by Id_LinguaClient. Any code other than EN, ES, PO or FR, including
        ' an empty one, gets the Italian captions in Case Else.
        Select Case Id_LinguaClient
            Case "EN"
                Command2.Text = "Print Balances ....<>0"
                Command7.Text = "Print Statements"
                Label1.Text = "From"
                Label10.Text = "To"
                Label11.Text = "From"
                Label2.Text = "To"
                Label21.Text = "Statements"


            Case "ES"
                Command2.Text = "Impresión Saldos .... <> 0"
                Command7.Text = "Impresión de Saldos"
                Label1.Text = "Del"
                Label10.Text = "La"
                Label11.Text = "Desde"
                Label2.Text = "A"
                Label21.Text = "Estado de cuenta"


            Case "PO"
                Command2.Text = "Impressão Saldos .... <> 0"
                Command7.Text = "Saldos - impressão"
                Label1.Text = "De"
                Label10.Text = "A"
                Label11.Text = "De"
                Label2.Text = "A"
                Label21.Text = "Extrato de conta"


            Case "FR"
                Command2.Text = "Imprimir Soldes .... <0>"
                Command7.Text = "Imprimir soldes"
                Label1.Text = "De"
                Label10.Text = "Un"
                Label11.Text = "De"
                Label2.Text = "Un"
                Label21.Text = "Relevé de compte"


            Case Else
                Command2.Text = "Stampa saldi ....<>0"
                Command7.Text = "Stampa saldi"
                Label1.Text = "Dal"
                Label10.Text = "A"
                Label11.Text = "Da"
                Label2.Text = "Al"
                Label21.Text = "Estratticonto"

        End Select

    End Sub
End Class
