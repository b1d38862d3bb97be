' Lets the user pick a branch and a date range, then exports the double-entry ledger rows for that
' branch to an Excel workbook. Picking a branch stores its id in the shared C_SedeCompetenza and
' clears both dates. Entering the start-date box then prefills the dates with the earliest and
' latest transaction dates for that branch. Pressing Enter in each date box checks the date with
' Formatta_data and moves focus on, ending at Command2, which builds a SQL string in the shared
' TblInput, hands it to Crea_Excel_PD and saves the workbook. Load fills the branch list and
' translates the labels, and closing calls Back_Form.
Option Strict Off
Option Explicit On
Friend Class Scegli_sede_Pd
	Inherits System.Windows.Forms.Form
	Dim NomeFile, nomefileZippato As String
	Dim NomeTabellaBudget, NomeTabella As String

    ''' <summary>
    ''' Stores the chosen branch id where the other handlers read it, and empties both dates so that
    ''' DataInizio_Enter, which only fills empty boxes, prefills them again for the new branch.
    ''' </summary>
    Private Sub DCSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCSede.SelectionChangeCommitted
        ' With no selection the previous branch id stays in C_SedeCompetenza.
        If DCSede.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_SedeCompetenza = DCSede.SelectedValue
        DCSede.Text = DCSede.GetItemText(DCSede.SelectedItem)
        DataInizio.Text = ""
        Data_report.Text = ""
        DataInizio.Focus()
    End Sub
    Private Sub DCSede_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DCSede.KeyPress
        ' Key codes 13 and 9 are Enter and Tab; focus only moves on once a branch has been stored.
        If Asc(eventArgs.KeyChar) = 13 Or Asc(eventArgs.KeyChar) = 9 Then
            If IsNothing.IsNt(C_SedeCompetenza) Then Exit Sub
            DataInizio.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The export needs a branch, a start date and an end date; if any is missing it returns
    ''' without a message.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        If IsNothing.IsNt(C_SedeCompetenza) Then Exit Sub
        If IsNothing.IsNt(DataInizio.Text) Then Exit Sub
        If IsNothing.IsNt(Data_report.Text) Then Exit Sub
        txtFileOrigine.Text = "Excel"
        ' On No nothing is built or saved.
        If MsgBox(S_AskExpDetPn, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

            GetExcel(NomeFolderTemp & "\reportbudget2018.xlsx")
            ' The left joins keep every ledger row even when its account, group, currency,
            ' contact, branch or project has no match; those columns then come back null.
            TblInput = "Select "
            TblInput = TblInput & " PartitaDoppia.DataTransazione as [Data Reg],"
            TblInput = TblInput & " PartitaDoppia.DataReport as [Data Report],"
            TblInput = TblInput & " PartitaDoppia.NumeroTransazione as [Nr. Reg],"
            TblInput = TblInput & " elencosedi.città as [Sede],"
            TblInput = TblInput & " gruppicoge.budgetitem as [Sottoconto],"
            TblInput = TblInput & " conti.ContoReport as [B Item],"
            TblInput = TblInput & " conti.Nomeconto as [Budget Item],"
            TblInput = TblInput & " contatti.nomesocietà as [Nome],"
            TblInput = TblInput & " PartitaDoppia.Description,"
            TblInput = TblInput & " PartitaDoppia.DataFattura,"
            TblInput = TblInput & " PartitaDoppia.NumeroFatturaAcquisto as [Nr Doc],"
            TblInput = TblInput & " valute.Descrizione as currency,"
            TblInput = TblInput & " PartitaDoppia.ImportoDepositi As Dare,"
            TblInput = TblInput & " PartitaDoppia.ImportoPrelievi as Avere,"
            TblInput = TblInput & " PartitaDoppia.EuroDepositi as [Dare Euro],"
            TblInput = TblInput & " PartitaDoppia.EuroPrelievi as [Avere Euro],"
            TblInput = TblInput & " P.titolobreve as [Progetto Competenza]"
            TblInput = TblInput & " FROM PartitaDoppia"
            TblInput = TblInput & " left join conti on partitadoppia.idconto = conti.idconto"
            TblInput = TblInput & " left join gruppicoge on partitadoppia.idgruppo = gruppicoge.idgruppo"
            TblInput = TblInput & " left join valute on partitadoppia.idValuta = valute.id"
            TblInput = TblInput & " left join contatti on partitadoppia.idcontatto = contatti.idcontatto"
            TblInput = TblInput & " left join elencosedi on partitadoppia.idsede = elencosedi.idsede"
            TblInput = TblInput & " left join progetti as P on partitadoppia.idprogettorendiconto = P.id"

            ' Between includes both ends, so with a start date of 01/01 and an end date of 31/03,
            ' rows dated 31/03 are exported; StringaData formats each typed date for the query.
            TblInput = TblInput & " WHERE"
            TblInput = TblInput & " (PartitaDoppia.DataTransazione"
            TblInput = TblInput & " Between"
            TblInput = TblInput & StringaData(DataInizio.Text)
            TblInput = TblInput & " And"
            TblInput = TblInput & StringaData(Data_report.Text)
            TblInput = TblInput & " )"
            ' Only one branch filter applies, checked in the order CheckBox1 (entry branch
            ' idsede), CheckBox2 (idsedecompetenza), Check3 (idsedeamm); if none is ticked, rows
            ' of every branch in the date range are exported.
            If Not IsNothing.IsNt(C_SedeCompetenza) Then
                If (CheckBox1.CheckState = CheckState.Checked) Then
                    TblInput = TblInput & " And"
                    TblInput = TblInput & " ("
                    TblInput = TblInput & " partitadoppia.idsede=" & C_SedeCompetenza
                    TblInput = TblInput & " )"
                ElseIf (CheckBox2.CheckState = CheckState.Checked) Then
                    TblInput = TblInput & " And"
                    TblInput = TblInput & " ("
                    TblInput = TblInput & " partitadoppia.idsedecompetenza=" & C_SedeCompetenza
                    TblInput = TblInput & " )"

                ElseIf (Check3.CheckState = CheckState.Checked) Then
                    TblInput = TblInput & " And"
                    TblInput = TblInput & " ("
                    TblInput = TblInput & " partitadoppia.idsedeamm=" & C_SedeCompetenza
                    TblInput = TblInput & " )"
                End If
            End If
            ' Rows are sorted by date, report date and transaction number, and within one
            ' transaction the larger debit amounts come first.
            TblInput = TblInput & " order by"
            TblInput = TblInput & " PartitaDoppia.datatransazione,"
            TblInput = TblInput & " PartitaDoppia.DataReport,"
            TblInput = TblInput & " PartitaDoppia.NumeroTransazione,"
            TblInput = TblInput & " PartitaDoppia.ImportoDepositi desc,"
            TblInput = TblInput & " PartitaDoppia.EuroDepositi desc"

            ' The extra parentheses make VB pass a copy of TblInput, so Crea_Excel_PD cannot
            ' change the shared variable.
            Crea_Excel_PD((TblInput))

            MyXl.Application.Visible = False
            ' The file name is the fixed prefix followed by the branch shown in the combo, so a
            ' branch shown as Roma gives ContabilitàRoma.
            NomeFile = "Contabilità" & DCSede.Text
            SalvaXls(NomeFile)
        End If
    End Sub

    ''' <summary>
    ''' Runs each time the start box gets focus. On Error Resume Next means a failed query is
    ''' skipped silently, and the code still goes on to close the recordset and select the text.
    ''' </summary>
    Private Sub DataInizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataInizio.Enter
        If IsNothing.IsNt(C_SedeCompetenza) Then Exit Sub
        On Error Resume Next

        ' A CommandTimeout of 0 tells ADO to wait with no time limit.
        cmdByRoyalty.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
        cmdByRoyalty.CommandTimeout = 0

        TblInput = "SELECT "
        TblInput = TblInput & " min(datatransazione) as iddatestart,"
        TblInput = TblInput & " max(datatransazione) as iddateproroga"
        TblInput = TblInput & " From "
        TblInput = TblInput & " partitadoppia  "
        TblInput = TblInput & " Where "
        ' With Check3 ticked, the range is taken over the administrative branch. Otherwise it
        ' covers rows whose competence branch or entry branch matches, so it can be wider than the
        ' rows the export returns when CheckBox1 or CheckBox2 is ticked.
        If Check3.CheckState = CheckState.Checked Then
            TblInput = TblInput & " partitadoppia.idsedeamm=" & C_SedeCompetenza
        Else
            TblInput = TblInput & " partitadoppia.idsedecompetenza=" & C_SedeCompetenza
            TblInput = TblInput & " or partitadoppia.idsede=" & C_SedeCompetenza
        End If
        rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' A null minimum means no row matched the branch, so the user is told and the recordset is
        ' closed. Dates the user has already typed are never overwritten.
        If Not rrcd1.EOF Then
            If Not IsNothing.IsNt(rrcd1.Fields("iddatestart").Value) Then
                If IsNothing.IsNt(DataInizio.Text) Then DataInizio.Text = rrcd1.Fields("iddatestart").Value
            Else
                MsgBox(S_NoRcd)
                Close_rrcd()
                Exit Sub
            End If

            If Not IsNothing.IsNt(rrcd1.Fields("IdDateProroga").Value) Then
                If IsNothing.IsNt(Data_report.Text) Then Data_report.Text = rrcd1.Fields("IdDateProroga").Value
            End If
        End If

        On Error Resume Next
        Close_rrcd()

        ' Selecting the whole text lets the user type over the prefilled date.
        With DataInizio
            .Select(0, Len(.Text))
        End With

    End Sub

    Private Sub DataInizio_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataInizio.KeyPress
        ' On Enter the text is passed to Formatta_data. When DataOK comes back true, the text as
        ' it stands after the call is written back and focus moves to the end date; otherwise the
        ' text is selected and focus stays here.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim DataOK As Boolean
        If KeyAscii = 13 Then
            Dim TestoData As String = DataInizio.Text
            Formatta_data(TestoData, DataOK)
            If DataOK = False Then
                With DataInizio
                    .Select(0, Len(.Text))
                End With
                DataInizio.Focus()
            Else
                DataInizio.Text = TestoData
                Data_report.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub Data_report_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles Data_report.Enter
        With Data_report
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' Same check as for the start date. On success focus goes to Command2, so a further Enter
    ''' presses that button and starts the export.
    ''' </summary>
    Private Sub Data_report_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data_report.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim DataOK As Boolean
        If KeyAscii = 13 Then
            Dim TestoData As String = Data_report.Text
            Formatta_data(TestoData, DataOK)
            If DataOK = False Then
                With Data_report
                    .Select(0, Len(.Text))
                End With
                Data_report.Focus()
            Else
                Data_report.Text = TestoData
                Command2.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Errors are ignored throughout loading. The branch id is reset to 0 before the combo is
    ''' filled with the cities in alphabetical order, each carrying its idsede as value.
    ''' </summary>
    Private Sub Scegli_sede_Pd_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        On Error Resume Next

        TraduciFormScegli_sede_Pd()
        C_SedeCompetenza = 0
        sql = "SELECT  "
        sql = sql & vbCrLf & " Idsede, "
        sql = sql & vbCrLf & " città "
        sql = sql & vbCrLf & " From elencosedi "
        sql = sql & vbCrLf & " ORDER BY città"
        CaricaCB(DCSede, sql, "Città", "idsede")

        On Error Resume Next
        ' Shows the city for the branch id that was just set to 0.
        DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)

    End Sub
    Private Sub Scegli_sede_Pd_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        On Error Resume Next
        ' Back_Form is called whichever way the form closes, including through Command4.
        Back_Form()
    End Sub

    ''' <summary>
    ''' Sets the label texts from Id_LinguaClient. Any code other than EN, ES, PO or FR, an empty
    ''' one included, gets the Italian texts under Case Else.
    ''' </summary>
    Private Sub TraduciFormScegli_sede_Pd()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Label1.Text = "Branch"
                Label2.Text = "Start Date"
                Label21.Text = "Double entry"
                Label3.Text = "End Date"
                Label31.Text = "Field"
                Label4.Text = "Entering Branch"
                Label5.Text = "Branch"

            Case "ES"
                Label1.Text = "Rama"
                Label2.Text = "Fecha De Inicio"
                Label21.Text = "Doble entrada"
                Label3.Text = "Fecha Final"
                Label31.Text = "Rama Adm."
                Label4.Text = "Rama Introducción"
                Label5.Text = "Rama Principal"

            Case "PO"
                Label1.Text = "Filial"
                Label2.Text = "Data Inicial"
                Label21.Text = "Entrada dupla"
                Label3.Text = "Data Final"
                Label31.Text = "Filial debitado"
                Label4.Text = "Filial de Inserção"
                Label5.Text = "Filial Comp."

            Case "FR"
                Label1.Text = "Branche"
                Label2.Text = "Date De Début"
                Label21.Text = "Double entrée"
                Label3.Text = "Date de fin"
                Label31.Text = "Branche Adm"
                Label4.Text = "Insertion Branche"
                Label5.Text = "Branche Compétence"

            Case Else
                Label1.Text = "Sede"
                Label2.Text = "Data Inizio"
                Label21.Text = "PartitaDoppia"
                Label3.Text = "Data Fine"
                Label31.Text = "Sede Amministrativa"
                Label4.Text = "Sede Inserimento"
                Label5.Text = "Sede Competenza"
        End Select
    End Sub
End Class
