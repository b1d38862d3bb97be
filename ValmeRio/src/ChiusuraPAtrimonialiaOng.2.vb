' The form collects a project (plus a site when the project id is 10000001), an end date and a
' registration date, then hands off to CaricaChiusureCPONEW to load the closing of balances.
' Loading fills the project and site combos, recreates a per-machine work table for the closing
' rows, and closes the form if either transit account id is missing. The Enter key moves focus
' from project to site to end date to registration date to description, with each step validating
' its field first. Handlers share module-level state (C_Progetto, C_Sede, Val_Data, valida, sql).
' The two balance functions read the current row of rrcd1, so it must be open and positioned
' before they are called.
Option Explicit On
Imports VB = Microsoft.VisualBasic

Partial Friend Class ChiusuraPAtrimonialiaOng
    Inherits System.Windows.Forms.Form

#Region "Codice generato da Progettazione Windows Form "
    ''' <summary>
    ''' Stretched to the full form width and pinned to the top-left corner on every resize.
    ''' </summary>
    Public WithEvents Label21 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents TextBox1CPO As System.Windows.Forms.TextBox
    Public WithEvents ButCPO1 As System.Windows.Forms.Button
#End Region

    Private Sub ChiusuraPAtrimonialiaOng_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' Reset the selected project and the row counter before the combo is filled.
        C_Progetto = 0
        nr_recordCPO = 0
        ' The combo holds the id as its value and TitoloBreve as its text, and
        ' SelectionChangeCommitted reads the id back into C_Progetto.
        CaricaValoriControlli.CaricaCB(DcProgettoL, "SELECT " & _
                            "ID, titolobreve " & _
                        "From progetti " & _
                        "ORDER BY Titolobreve", "TitoloBreve", "id")
        Dim bUsa_CA_Economico As Boolean
        ' From here on, On Error Resume Next stays active for the rest of the procedure. Failures
        ' in the option lookup, the translation, the site loading or the table drop are silently
        ' skipped.
        On Error Resume Next
        bUsa_CA_Economico = F_UsaCaEconomico()
        If bUsa_CA_Economico Then Check2CPO.CheckState = System.Windows.Forms.CheckState.Checked


        On Error Resume Next
        ComboLingua.Visible = False
        ComboLingua.Text = Id_LinguaClient
        TraduciFormChiusuraPAtrimonialiaOng()
        CaricaDcSedi()

        ' The table name ends with NomePc, so each machine gets its own work table. Dropping it
        ' first means it is recreated empty each time the form opens; on the first run the drop
        ' fails, and that error is ignored.
        NomeTabellaCPO = "ChiusuraOngCPO" & NomePc
        ' crea tabella di appoggio per memorizzare la chiusura 
        cn.Execute("drop table [" & NomeTabellaCPO & "]")
        ' IDTransazione numbers rows from 1. Spunta defaults to 0, so rows inserted without it
        ' start unmarked. The key columns match those the balance functions read from rrcd1.
        sql = "CREATE TABLE [" & NomeTabellaCPO & "] ("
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
        sql = sql & vbCrLf & "  [SaldoOngValuta] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [SaldoOng] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [IdProgetto] [int] NULL ,"
        sql = sql & vbCrLf & "  [Spunta] [Bit] not NULL default '0' ,"
        sql = sql & vbCrLf & "  [idprogettorendiconto] [int] NULL ,"
        sql = sql & vbCrLf & "  [IdSedeAmm] [int] NULL,"
        sql = sql & vbCrLf & "  [IdSedeCompetenza] [int] NULL"
        sql = sql & vbCrLf & ",  [Badge] nvarchar(20) NULL"
        sql = sql & vbCrLf & ") "

        Call EseguiSqlComm(sql)

        ' Without the economic transit account the form warns and closes; the patrimonial account
        ' check below follows the same pattern.
        If IsNt(F_IdContoTransitorioE()) Then
            MsgBox(S_WarnTransitorioEco())
            Me.Close()
        End If


        If IsNt(F_IdContoTransitorio()) Then
            MsgBox(S_WarnTransitorioPatr())
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Keeps the grid filling the form with fixed margins. For example, a form 800 wide and 600
    ''' high with the grid top at 100 gives a grid 771 wide and 455 high; errors here are ignored.
    ''' </summary>
    Private Sub ChiusuraPAtrimonialiaOng_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        On Error Resume Next
        DataGridCPO.Width = Me.Width - 29
        DataGridCPO.Height = Me.Height - DataGridCPO.Top - 45
        Label21.Width = Me.Width
        ' Only X, Y and Width are flagged, so the height argument of 0 is not applied and the
        ' label keeps its height.
        Label21.SetBounds(0, 0, Me.Width, 0, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
    End Sub

    Private Sub ChiusuraPAtrimonialiaOng_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Call Back_Form()

    End Sub

    ''' <summary>
    ''' Without a project, focus goes back to the project combo. An empty end date defaults to 31
    ''' December of the year of F_DataEsercizio, and the text is selected so typing replaces it.
    ''' </summary>
    Private Sub DataFine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFine.Enter

        If IsNt(C_Progetto) Then
            DcProgettoL.Focus()
            Exit Sub
        End If

        If IsNt((DataFine.Text)) Then
            DataFine.Text = DateSerial(Year(F_DataEsercizio()), 12, 31)
        End If

        With DataFine
            .Select(0, Len(.Text))
        End With

    End Sub

    ''' <summary>
    ''' On Enter, Formatta_data normalises Val_Data and sets valida. An invalid date is reselected
    ''' for correction; a valid one is written back, the registration date is reset to year-end, and
    ''' the closings are loaded before focus moves on.
    ''' </summary>
    Private Sub DataFine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFine.KeyPress
        Dim Keyascii As Short = CShort(Asc(eventArgs.KeyChar))

        If Keyascii = 13 Then

            If Not IsNt(DataFine.Text) Then

                Val_Data = DataFine.Text
                Formatta_data(Val_Data, valida)
                If valida = False Then
                    With DataFine
                        .Select(0, Len(.Text))
                    End With
                    DataFine.Focus()
                Else
                    DataFine.Text = Val_Data
                    ' The registration date is overwritten after every valid end date, even if the
                    ' user had already typed one.
                    DataReg.Text = CStr(DateSerial(Year(F_DataEsercizio()), 12, 31))
                    Call CaricaChiusureCPONEW()
                    DataReg.Focus()
                End If

            End If


        End If
        eventArgs.KeyChar = Chr(Keyascii)

        If Keyascii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Picking a project clears both dates so they are re-defaulted for the new project on Enter.
    ''' Project 10000001 goes to the site combo first; any other project goes straight to the end
    ''' date.
    ''' </summary>
    Private Sub DcProgettoL_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProgettoL.SelectionChangeCommitted

        If DcProgettoL.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_Progetto = CDbl(DcProgettoL.SelectedValue)
        DcProgettoL.Text = DcProgettoL.GetItemText(DcProgettoL.SelectedItem)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        DataFine.Text = ""
        DataReg.Text = ""
        If C_Progetto = 10000001 Then
            DCSede.Focus()
        Else
            DataFine.Focus()
        End If
    End Sub
    ''' <summary>
    ''' The text is reloaded from progetti by the current id, so the combo shows the title matching
    ''' C_Progetto rather than any partial text typed earlier.
    ''' </summary>
    Private Sub DcProgettoL_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgettoL.Enter

        If IsNt((C_Progetto)) Then
            C_Progetto = 0
        End If

        DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        DcProgettoL.Select(0, Len(DcProgettoL.Text))

    End Sub
    Private Sub DcProgettoL_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgettoL.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        If KeyAscii = 13 Then
            If Not IsNt((C_Progetto)) Then
                If C_Progetto = 10000001 Then
                    DCSede.Focus()
                Else
                    DataFine.Focus()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' KeyEventArgs.Shift is a Boolean, so it converts to -1 when pressed and 0 when not. Only
    ''' Delete without Shift clears the project.
    ''' </summary>
    Private Sub DcProgettoL_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgettoL.KeyUp
        Dim KeyCode As Integer = eventArgs.KeyCode
        Dim Shift As Integer = eventArgs.Shift

        If KeyCode = System.Windows.Forms.Keys.Delete And Shift = 0 Then
            C_Progetto = 0
        End If
    End Sub
    ''' <summary>
    ''' Fills the site combo ordered by city, then shows the city of the current C_Sede; errors from
    ''' that lookup are ignored.
    ''' </summary>
    Private Sub CaricaDcSedi()

        If IsNt((C_Sede)) Then
            C_Sede = 0
        End If

        sql = "SELECT  "
        sql = sql & vbCrLf & " Idsede, "
        sql = sql & vbCrLf & " città "
        sql = sql & vbCrLf & " From elencosedi "
        sql = sql & vbCrLf & " ORDER BY città"

        CaricaValoriControlli.CaricaCB(DCSede, sql, "Città", "idsede")

        On Error Resume Next
        DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)

    End Sub


    Private Sub Datareg_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataReg.Enter

        If IsNt((C_Progetto)) Then
            DcProgettoL.Focus()
            Exit Sub
        End If

        If IsNt((C_Progetto)) Then
            DcProgettoL.Focus()
            Exit Sub
        End If

        If IsNt(DataReg.Text) Then
            DataReg.Text = DateSerial(Year(F_DataEsercizio()), 12, 31)
        End If

        With DataReg
            .Select(0, Len(.Text))
        End With


    End Sub

    ''' <summary>
    ''' Besides the format check, ControllaDate receives the registration date as both bounds for
    ''' the selected project. When it rejects the date, focus returns to the end date so the
    ''' sequence restarts there; otherwise focus moves to the description.
    ''' </summary>
    Private Sub Datareg_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataReg.KeyPress
        Dim Keyascii As Short = CShort(Asc(eventArgs.KeyChar))

        If Keyascii = 13 Then
            If Not IsNt(DataReg.Text) Then

                Val_Data = DataReg.Text
                Formatta_data(Val_Data, valida)
                If valida = False Then
                    With DataReg
                        .Select(0, Len(.Text))
                    End With
                    DataReg.Focus()
                Else
                    DataReg.Text = Val_Data
                    If Not ControllaDate(CDate(DataReg.Text), CDate(DataReg.Text), C_Progetto, 0) Then
                        MsgBox(S_WrongDate())
                        DataFine.Focus()
                        Exit Sub
                    End If
                    DescrizioneCPO.Focus()
                End If
            Else
            End If
        Else
        End If
        eventArgs.KeyChar = Chr(Keyascii)

        If Keyascii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub
    ''' <summary>
    ''' Stores the site id, shows its city from elencosedi, and continues to the end date.
    ''' </summary>
    Private Sub DCSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCSede.SelectionChangeCommitted
        If DCSede.SelectedValue Is Nothing Then
            Exit Sub
        Else
            C_Sede = CDbl(DCSede.SelectedValue)
            DCSede.Text = DCSede.GetItemText(DCSede.SelectedItem)
            If Not IsNt((C_Sede)) Then
                DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
                DataFine.Focus()
            End If
        End If

    End Sub

    ''' <summary>
    ''' The site combo is only meant for project 10000001. For any other project, entering it
    ''' forwards focus to the end date.
    ''' </summary>
    Private Sub DCSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCSede.Enter
        If C_Progetto = 10000001 Then
        Else
            DataFine.Focus()
        End If
        With DCSede
            .Select(0, Len(DCSede.Text))
        End With
    End Sub
    Private Sub DCSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCSede.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        If KeyAscii = 13 Then
            If Not IsNt((C_Sede)) Then

                DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
                DataFine.Focus()
            Else
            End If
        Else
        End If
    End Sub

    ''' <summary>
    ''' Resets the shared counters to 0 before closing, so code that reads them afterwards starts
    ''' from zero.
    ''' </summary>
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        N_transizione = 0
        Sede_Passaggio = 0
        N_rigaCPO = 0
        Me.Close()
    End Sub
    ''' <summary>
    ''' Returns the currency balance (ImportoDepositi minus ImportoPrelievi) in partitadoppia for
    ''' the key combination of the current rrcd1 row, limited to idprogettorendiconto 10000001 and
    ''' to transactions before DataFine. For example, deposits of 500 and withdrawals of 200 give
    ''' 300. It returns 0 when DataFine is empty.
    ''' </summary>
    Private Function F_SaldoOngCPOValutaCPO() As Double
        Dim risult As Double
        Dim rrCD As ADODB.Recordset

        'Saldo di OngValuta= Totale entrate Valuta - Totale uscite Valuta
        risult = 0
        If IsNt((DataFine.Text)) Then Exit Function

        ' Query che legge il saldo sulla Partita Doppia per l'anno indicato e per il progetto indicato
        sql = "Select sum(importodepositi-importoprelievi) as Valore from partitadoppia P"
        ' The id fields are concatenated unquoted, so the rrcd1 row must carry values for them or
        ' the query text is incomplete.
        sql = sql & vbCrLf & "       where p.idconto = " & rrcd1.Fields("idconto").Value
        sql = sql & vbCrLf & "       and p.idprogettorendiconto = 10000001"
        sql = sql & vbCrLf & "       and p.idValuta = " & rrcd1.Fields("IdValuta").Value
        sql = sql & vbCrLf & "       and p.idgruppo = " & rrcd1.Fields("IdGruppo").Value
        sql = sql & vbCrLf & "       and p.idsedecompetenza = " & rrcd1.Fields("IdSedeCompetenza").Value
        sql = sql & vbCrLf & "       and p.idsedeamm = " & rrcd1.Fields("IdSedeAmm").Value
        ' Badge and contact filter only when present on the row; when absent, all badges or
        ' contacts for the other keys are summed together.
        If Not IsNt(rrcd1.Fields("Badge").Value) Then
            ' Apostrophes are doubled so a badge containing one stays a single string literal.
            sql = sql & vbCrLf & "       and p.badge = '" & Replace(CStr(rrcd1.Fields("Badge").Value), "'", "''") & "'"
        End If
        If Not IsNt(rrcd1.Fields("idContatto").Value) Then
            sql = sql & vbCrLf & "       and p.idcontatto = " & rrcd1.Fields("idContatto").Value
        End If
        ' Strict less-than against the literal that MinoreStringaData builds from the end date.
        sql = sql & vbCrLf & " and datatransazione < " & MinoreStringaData(CDate(DataFine.Text))

        rrCD = New ADODB.Recordset
        rrCD.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' SUM yields one row with NULL when nothing matches, so this check keeps the result at 0
        ' in that case.
        If Not rrCD.EOF Then
            If Not IsNt((rrCD.Fields("Valore").Value)) Then
                risult = CDbl(rrCD.Fields("Valore").Value)
            End If
        End If

        rrCD.Close()

        F_SaldoOngCPOValutaCPO = risult

    End Function

    ''' <summary>
    ''' Same filters and fallbacks as F_SaldoOngCPOValutaCPO, but sums EuroDepositi minus
    ''' EuroPrelievi, giving the euro balance of the same key combination.
    ''' </summary>
    Private Function F_SaldoOngCPO() As Double
        Dim risult As Double
        Dim rrCD As ADODB.Recordset

        risult = 0
        If IsNt((DataFine.Text)) Then Exit Function

        ' Query che legge il saldo sulla Partita Doppia per l'anno indicato e per il progetto indicato
        sql = " Select sum(Eurodepositi-Europrelievi) as Valore from partitadoppia P"
        sql = sql & vbCrLf & "       where p.idconto = " & rrcd1.Fields("idconto").Value
        sql = sql & vbCrLf & "       and p.idprogettorendiconto = 10000001"
        sql = sql & vbCrLf & "       and p.idValuta = " & rrcd1.Fields("IdValuta").Value
        sql = sql & vbCrLf & "       and p.idgruppo = " & rrcd1.Fields("IdGruppo").Value
        sql = sql & vbCrLf & "       and p.idsedecompetenza = " & rrcd1.Fields("IdSedeCompetenza").Value
        sql = sql & vbCrLf & "       and p.idsedeamm = " & rrcd1.Fields("IdSedeAmm").Value
        If Not IsNt(rrcd1.Fields("Badge").Value) Then
            sql = sql & vbCrLf & "       and p.badge = '" & Replace(CStr(rrcd1.Fields("Badge").Value), "'", "''") & "'"
        End If
        If Not IsNt(rrcd1.Fields("idContatto").Value) Then
            sql = sql & vbCrLf & "       and p.idcontatto = " & rrcd1.Fields("idContatto").Value
        End If
        sql = sql & vbCrLf & " and datatransazione < " & MinoreStringaData(CDate(DataFine.Text))
        rrCD = New ADODB.Recordset
        rrCD.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' An empty or NULL sum leaves the result at 0.
        If Not rrCD.EOF Then
            If Not IsNt((rrCD.Fields("Valore").Value)) Then
                risult = CDbl(rrCD.Fields("Valore").Value)
            End If
        End If

        rrCD.Close()

        F_SaldoOngCPO = risult

    End Function

End Class
