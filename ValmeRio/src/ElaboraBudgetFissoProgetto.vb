' Computes, for one project and a chosen cutoff date, the fixed budget share (forfait) due on each
' flat-rate account, compares it with what has been booked and with debit notes still open, and
' saves the difference as debit notes. Choosing a project in DataCombo3 loads its report dates
' into DCInterim, and picking or typing a date there sets DataFine and enables Command24.
' Command24 rebuilds the CalcoloForfait work table in passes: accounts, net bookings, open notes,
' then the prorated budget through CalcolaQuotaFissa, and last the amount still to bill.
' Ridimensiona then shows that table in DataGrid1 and the saved notes in DataGrid2. Command2 turns
' DataGrid1's rows into notes dated DataFine, and a double-click in DataGrid2 followed by Command8
' deletes one note. The steps share the class fields DataFine, DataComodo and Id_Riga and the
' recordsets rrcd0, rrcd1 and rrcd20, so CalcolaQuotaFissa must only run while rrcd0 sits on a
' CalcoloForfait row.
#Region "Imports"
Imports ValmeRio.DataGridViewAutoFilter
#End Region

Friend Class ElaboraBudgetFissoProgetto
#Region "Variables"
  ''' <summary>
  ''' Text buffer handed to FormatData, with Risultato_Data, when a date from DCInterim has to be
  ''' reformatted before it goes back into DataFine.
  ''' </summary>
  Dim Valore_Data As String
  ''' <summary>
  ''' Text of the query that fills DataGrid1, stored by Ridimensiona each time it reloads the grid;
  ''' StringaExportDataGrid2 does the same for DataGrid2.
  ''' </summary>
  Dim StringaExportDataGrid1 As String
  Dim StringaExportDataGrid2 As String
  Dim Command As New SqlClient.SqlCommand
  ''' <summary>
  ''' Built from cs_Temp when the form is created, but Ridimensiona replaces it with a command from
  ''' cs before each use.
  ''' </summary>
  Dim CommandDG As SqlClient.SqlCommand = cs_Temp.CreateCommand
  Dim Risultato_Data As Boolean

  Dim TblInput3 As String
  ''' <summary>
  ''' Progress-bar step: ProgressBar1.Maximum divided by the record count of the current pass. If
  ''' Maximum is 100 and a pass has 8 records, each record moves the bar by 12.5.
  ''' </summary>
  Dim Passi As Decimal
  Dim Passo_attuale As Decimal
  ''' <summary>
  ''' Day after DataFine. Queries compare with '&lt;' against it, so everything dated on DataFine
  ''' itself, at any time of day, is still included.
  ''' </summary>
  Dim DataComodo As Date
  ''' <summary>
  ''' Cutoff date of the calculation, set from DCInterim (or to today at load); it is also the date
  ''' given to every CalcoloForfait row and every debit note written.
  ''' </summary>
  Dim DataFine As Date
  Dim CalcoloForfait As Decimal

  ''' <summary>
  ''' Running position of ProgressBar1, reset to 0 at the start of each pass in Command24_Click.
  ''' </summary>
  Dim Absolute_Positione As Decimal
  Dim Absolute_Positione2 As Decimal
  Dim Passi2 As Decimal
  Dim ImportoSpeso As Decimal
  Dim ImportoForfaitRegistrato As Decimal
#End Region

  ''' <summary>
  ''' idAutoNumber of the DataGrid2 note picked by double-click; Command8_Click deletes that note
  ''' and puts this back to 0.
  ''' </summary>
  Dim Id_Riga As Integer

  Private WithEvents ShowAllLabel As New _
    ToolStripStatusLabel("Show &All")

  ''' <summary>
  ''' Works out ImportoForfait for the account on the current rrcd0 row: the project budget summed
  ''' through the report period that covers DataFine, prorated by days when DataFine falls before
  ''' that period's report date. It reads idprogetto and idconto from rrcd0 and writes the result
  ''' back into rrcd0, so it must only be called while rrcd0 is on a CalcoloForfait row, as in the
  ''' fourth pass of Command24_Click. Each early Exit Sub leaves ImportoForfait at the 0 set in the
  ''' first pass.
  ''' </summary>
  Private Sub CalcolaQuotaFissa()

    'Calcola Importo forfait

    sql = "SELECT IdDateStart, IdDateProroga from progetti where id = " & rrcd0("idprogetto").Value
    ' Start date and extension date of the project; with no such project the account gets no
    ' forfait.
    rrcd20.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
    If rrcd20.EOF Then Exit Sub
    Dim DataInizio As Date
    Dim DataFineReale As Date
    Dim DataReportFinanziario As Date

    ' DataFineReale holds the extension date (IdDateProroga) and is the limit up to which
    ' prorating can apply.
    DataInizio = rrcd20("iddatestart").Value
    DataFineReale = rrcd20("IdDateProroga").Value
    rrcd20.Close()

    ' A project that starts after the cutoff has nothing due yet.
    If DataInizio > DataFine Then Exit Sub

    Dim Interim As Date
    Dim Max_reportfinanziari As Date
    Dim Max_Iddata As Date
    Dim Max_Periodo As Short

    Max_reportfinanziari = DataFineReale

    ' Latest report date and highest period among the project's 'Report' entries dated before
    ' DataComodo, that is on or before DataFine; each maximum is taken on its own over the
    ' matching rows.
    sql = "SELECT max(IdData) as IdData, max(periodo) as periodo "
    sql = sql & vbCrLf & " FROM DateReport INNER JOIN progetti ON DateReport.ID = progetti.ID "
    sql = sql & vbCrLf & " WHERE "
    sql = sql & vbCrLf & " ( "
    ' The four OR branches together keep report dates on or before the later of IdDateEnd and
    ' IdDateProroga.
    sql = sql & vbCrLf & " (((DateReport.IdData)<progetti.IdDateProroga) AND ((DateReport.ID)= " & Id_Progetto & " ) AND ((DateReport.KindOfReport)='Report')) "
    sql = sql & vbCrLf & " OR (((DateReport.IdData)<progetti.IdDateEnd) AND ((DateReport.ID)= " & Id_Progetto & " ) AND ((DateReport.KindOfReport)='Report')) "
    sql = sql & vbCrLf & " OR (((DateReport.IdData)=progetti.IdDateEnd) AND ((DateReport.ID)= " & Id_Progetto & " ) AND ((DateReport.KindOfReport)='Report')) "
    sql = sql & vbCrLf & " OR (((DateReport.IdData)=progetti.IdDateProroga) AND ((DateReport.ID)= " & Id_Progetto & " ) AND ((DateReport.KindOfReport)='Report'))"
    sql = sql & vbCrLf & " ) "
    sql = sql & vbCrLf & " and "
    sql = sql & vbCrLf & " ( "
    sql = sql & vbCrLf & " (DateReport.IdData)<"
    ' Year-month-day literal converted with style 102, so the date comparison does not depend on
    ' the client's regional date format.
    sql = sql & vbCrLf & " CONVERT(DATETIME, '" & Year(DataComodo) & "-" & Month(DataComodo) & "-" & Day(DataComodo) & "', 102)  "
    sql = sql & vbCrLf & " ) "
    sql = sql & vbCrLf & " and "
    sql = sql & vbCrLf & " ( "
    sql = sql & vbCrLf & " DateReport.ID=" & rrcd0("idprogetto").Value
    sql = sql & vbCrLf & " ) "

    rrcd20.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
    ' No report on or before the cutoff means no completed period, so nothing is computed for this
    ' account.
    If rrcd20.EOF = False And IsNt(rrcd20("iddata").Value) = False Then
      Max_reportfinanziari = DateSerial(Year(rrcd20("iddata").Value), Month(rrcd20("iddata").Value), Day(rrcd20("iddata").Value))
      Max_Periodo = rrcd20("periodo").Value
    Else
      rrcd20.Close()
      Exit Sub
    End If
    rrcd20.Close()
    Max_Iddata = Max_reportfinanziari
    ' When the last report before the cutoff is not the final one, the date of the next period's
    ' report (Max_Periodo + 1) is fetched; it marks the end of the period in which DataFine lies.
    ' If that report is missing, Max_Iddata stays on the last report date.
    If Max_reportfinanziari < DataFineReale Then
      sql = "SELECT  IdData "
      sql = sql & vbCrLf & " FROM DateReport INNER JOIN progetti ON DateReport.ID = progetti.ID "
      sql = sql & vbCrLf & " WHERE "
      sql = sql & vbCrLf & " ("
      sql = sql & vbCrLf & " ((DateReport.KindOfReport)='Report') "
      sql = sql & vbCrLf & " and  "
      sql = sql & vbCrLf & " ((DateReport.ID)= " & Id_Progetto & " )"
      sql = sql & vbCrLf & " and  "
      sql = sql & vbCrLf & " periodo = " & Max_Periodo + 1
      sql = sql & vbCrLf & " ) "
      sql = sql & vbCrLf & " and "
      sql = sql & vbCrLf & " ("
      sql = sql & vbCrLf & " (DateReport.IdData<progetti.IdDateProroga)"
      sql = sql & vbCrLf & " OR (DateReport.IdData<progetti.IdDateEnd)"
      sql = sql & vbCrLf & " OR (DateReport.IdData=progetti.IdDateEnd)"
      sql = sql & vbCrLf & " OR (DateReport.IdData=progetti.IdDateProroga)"
      sql = sql & vbCrLf & " ) "
      sql = sql & vbCrLf & " order by DateReport.iddata "
      rrcd20.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
      If rrcd20.EOF = False And IsNt(rrcd20("iddata").Value) = False Then
        Max_Iddata = DateSerial(Year(rrcd20("iddata").Value), Month(rrcd20("iddata").Value), Day(rrcd20("iddata").Value))
      Else
        Max_Iddata = Max_reportfinanziari
      End If
      rrcd20.Close()
    End If

    Dim Giorni_Totale As Integer
    Dim Giorni_parziali As Integer
    Dim InterimForfait As Date
    InterimForfait = Max_reportfinanziari
    If IsNt(Max_Iddata) = False Then
      If Max_Iddata > Max_reportfinanziari Then InterimForfait = Max_Iddata
    End If
    Giorni_Totale = 0
    Giorni_parziali = 0
    ' Days from project start to the end of the period used for prorating; replaced by 1 below
    ' when no prorating applies.
    Giorni_parziali = DateDiff(DateInterval.Day, DataInizio, Max_Iddata)
    ' Interim starts as the last report date and becomes DataFine when prorating.
    Interim = DateSerial(Year(Max_reportfinanziari), Month(Max_reportfinanziari), Day(Max_reportfinanziari))
    ' DataFine lies inside an open period before the extension date: the budget is taken through
    ' that next period (Max_Periodo + 1) and scaled by elapsed days. Example: 89 days from start
    ' to DataFine and 180 days from start to the next report give a factor of 89/180. Otherwise
    ' both day counts are 1 and the budget through the last reported period is taken whole.
    If Max_Iddata > DataFine And DataFine < DataFineReale Then
      Interim = DateSerial(Year(DataFine), Month(DataFine), Day(DataFine))
      Max_Periodo = Max_Periodo + 1
      Giorni_Totale = DateDiff(DateInterval.Day, DataInizio, Interim)
    Else
      Giorni_Totale = 1
      Giorni_parziali = 1
    End If

    If IsNt(Max_Periodo) = True Then Exit Sub

    'Modifica per visualizzazione importo forfait progressivo...
    '-> Una volta calcolato Iddata interim in base all'ultimo report finanziario verificare...

    sql = " select"
    ' The first selected column totals the budget revision chosen by Seleziona_revisione for the
    ' project (0 approved, 1 to 5 the revisions); only the Budget alias is read back below.
    Select Case Seleziona_revisione(rrcd0("idprogetto").Value)
      Case 0
        sql = sql & vbCrLf & " sum(budgetapproved),"
      Case 1
        sql = sql & vbCrLf & " sum(budgetrevised1),"
      Case 2
        sql = sql & vbCrLf & " sum(budgetrevised2),"
      Case 3
        sql = sql & vbCrLf & " sum(budgetrevised3),"
      Case 4
        sql = sql & vbCrLf & " sum(budgetrevised4),"
      Case 5
        sql = sql & vbCrLf & " sum(budgetrevised5),"
    End Select
    If IsNt(Max_Periodo) = True Then
      sql = sql & vbCrLf & " sum(budget_1_1)"
    Else
      ' Budget adds one column per period in the order budget_1_1, budget_2_1, budget_1_2,
      ' budget_2_2 and so on. Period n adds budget_1_k for odd n and budget_2_k for even n, with k
      ' = (n + 1) \ 2, so period 3 sums budget_1_1 + budget_2_1 + budget_1_2. Only periods 1 to 12
      ' have an expression here.
      Select Case Max_Periodo
        Case 1
          sql = sql & vbCrLf & " sum(budget_1_1)  As Budget "
        Case 2
          sql = sql & vbCrLf & " sum(budget_1_1 +"
          sql = sql & vbCrLf & " budget_2_1)  As Budget "
        Case 3
          sql = sql & vbCrLf & " sum(budget_1_1 "
          sql = sql & vbCrLf & " + budget_2_1 "
          sql = sql & vbCrLf & "  + budget_1_2)  As Budget "
        Case 4
          sql = sql & vbCrLf & " sum(budget_1_1 "
          sql = sql & vbCrLf & " + budget_2_1 "
          sql = sql & vbCrLf & " + budget_1_2 "
          sql = sql & vbCrLf & " + budget_2_2)  As Budget "
        Case 5
          sql = sql & vbCrLf & " sum(budget_1_1 "
          sql = sql & vbCrLf & " + budget_2_1 "
          sql = sql & vbCrLf & " + budget_1_2 "
          sql = sql & vbCrLf & " + budget_2_2 "
          sql = sql & vbCrLf & " + budget_1_3)  As Budget "
        Case 6
          sql = sql & vbCrLf & " sum(budget_1_1 "
          sql = sql & vbCrLf & " + budget_2_1 "
          sql = sql & vbCrLf & " + budget_1_2 "
          sql = sql & vbCrLf & " + budget_2_2 "
          sql = sql & vbCrLf & " + budget_1_3 "
          sql = sql & vbCrLf & " + budget_2_3)  As Budget "
        Case 7
          sql = sql & vbCrLf & " sum(budget_1_1 "
          sql = sql & vbCrLf & " + budget_2_1 "
          sql = sql & vbCrLf & " + budget_1_2 "
          sql = sql & vbCrLf & " + budget_2_2 "
          sql = sql & vbCrLf & " + budget_1_3 "
          sql = sql & vbCrLf & " + budget_2_3 "
          sql = sql & vbCrLf & " + budget_1_4)  As Budget "
        Case 8
          sql = sql & vbCrLf & " sum(budget_1_1 "
          sql = sql & vbCrLf & " + budget_2_1 "
          sql = sql & vbCrLf & " + budget_1_2 "
          sql = sql & vbCrLf & " + budget_2_2 "
          sql = sql & vbCrLf & " + budget_1_3 "
          sql = sql & vbCrLf & " + budget_2_3 "
          sql = sql & vbCrLf & " + budget_1_4 "
          sql = sql & vbCrLf & " + budget_2_4)  As Budget "
        Case 9
          sql = sql & vbCrLf & " sum(budget_1_1 "
          sql = sql & vbCrLf & " + budget_2_1 "
          sql = sql & vbCrLf & " + budget_1_2 "
          sql = sql & vbCrLf & " + budget_2_2 "
          sql = sql & vbCrLf & " + budget_1_3 "
          sql = sql & vbCrLf & " + budget_2_3 "
          sql = sql & vbCrLf & " + budget_1_4 "
          sql = sql & vbCrLf & " + budget_2_4 "
          sql = sql & vbCrLf & " + budget_1_5)  As Budget "
        Case 10
          sql = sql & vbCrLf & " sum(budget_1_1 "
          sql = sql & vbCrLf & " + budget_2_1 "
          sql = sql & vbCrLf & " + budget_1_2 "
          sql = sql & vbCrLf & " + budget_2_2 "
          sql = sql & vbCrLf & " + budget_1_3 "
          sql = sql & vbCrLf & " + budget_2_3 "
          sql = sql & vbCrLf & " + budget_1_4 "
          sql = sql & vbCrLf & " + budget_2_4 "
          sql = sql & vbCrLf & " + budget_1_5 "
          sql = sql & vbCrLf & " + budget_2_5)  As Budget "
        Case 11
          sql = sql & vbCrLf & " sum(budget_1_1 "
          sql = sql & vbCrLf & " + budget_2_1 "
          sql = sql & vbCrLf & " + budget_1_2 "
          sql = sql & vbCrLf & " + budget_2_2 "
          sql = sql & vbCrLf & " + budget_1_3 "
          sql = sql & vbCrLf & " + budget_2_3 "
          sql = sql & vbCrLf & " + budget_1_4 "
          sql = sql & vbCrLf & " + budget_2_4 "
          sql = sql & vbCrLf & " + budget_1_5 "
          sql = sql & vbCrLf & " + budget_2_5 "
          sql = sql & vbCrLf & " + budget_1_6)  As Budget "
        Case 12
          sql = sql & vbCrLf & " sum(budget_1_1 "
          sql = sql & vbCrLf & " + budget_2_1 "
          sql = sql & vbCrLf & " + budget_1_2 "
          sql = sql & vbCrLf & " + budget_2_2 "
          sql = sql & vbCrLf & " + budget_1_3 "
          sql = sql & vbCrLf & " + budget_2_3 "
          sql = sql & vbCrLf & " + budget_1_4 "
          sql = sql & vbCrLf & " + budget_2_4 "
          sql = sql & vbCrLf & " + budget_1_5 "
          sql = sql & vbCrLf & " + budget_2_5 "
          sql = sql & vbCrLf & " + budget_1_6"
          sql = sql & vbCrLf & " + budget_2_6)  As Budget "
      End Select
    End If

    Dim Tabella As String
    ' Budget table name for the project; if VerificaBudgetInSqlMain rejects it, the account keeps
    ' ImportoForfait 0.
    Tabella = F_TabBudget(Id_Progetto)
    If VerificaBudgetInSqlMain(Tabella) = False Then Exit Sub
    sql = sql & vbCrLf & " FROM "
    sql = sql & Tabella
    sql = sql & vbCrLf & " where "


    ' The sum is limited to the budget lines of the current account.
    sql = sql & vbCrLf & " idconto =  " & rrcd0("idconto").Value


    rrcd20.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

    ' From here on errors do not stop the method, so a failing read or update leaves the row as it
    ' was and the caller's loop goes on.
    On Error Resume Next
    ' A Null Budget, as when the account has no budget lines, leaves ImportoForfait unchanged.
    If IsNt(rrcd20("Budget").Value) = True Then
      rrcd20.Close()
    Else
      Dim mForfait As Decimal = 0
      mForfait = rrcd20("Budget").Value
      If IsNt(Giorni_parziali) = False Then
        ' Prorating rounded to two decimals: a Budget of 12,000 with 89 and 180 days gives 12,000
        ' × 89 / 180 = 5,933.33; with the 1/1 factor the Budget is kept as it is.
        mForfait = Math.Round((mForfait * Giorni_Totale) / Giorni_parziali, 2)
      End If
      ' Writes through rrcd0, the Command24_Click recordset over CalcoloForfait, so the value
      ' lands on the row being processed.
      rrcd0("ImportoForfait").Value = mForfait
      rrcd0.Update()
      rrcd20.Close()
      On Error Resume Next
      ' Refreshes both grids after each account, so DataGrid1 shows the forfait amounts as they
      ' are filled in.
      Ridimensiona()
    End If

  End Sub

  ''' <summary>
  ''' Turns each DataGrid1 row into a debit note dated DataFine for its account, overwriting the
  ''' unregistered note already dated DataFine if there is one instead of adding a second. Meant to
  ''' run after Command24_Click has filled CalcoloForfait and DataGrid1.
  ''' </summary>
  Private Sub Memorizza_notaDebito()


    If IsNt(Id_Progetto) = True Then Exit Sub
    ' Requires the DCInterim text to be a date, although the notes take their date from DataFine.
    If IsDate(DCInterim.Text) = False Then Exit Sub
    ' With errors ignored, a row whose note cannot be read or saved is skipped and the loop moves
    ' on.
    On Error Resume Next
    C_rig = 0
    Do Until C_rig = DataGrid1.Rows.Count
      TblInput = "Select "
      TblInput = TblInput & " *"
      TblInput = TblInput & " from "
      TblInput = TblInput & " notedidebito "
      TblInput = TblInput & " where "
      TblInput = TblInput & " idconto =" & DataGrid1.Rows(C_rig).Cells("idconto").Value
      TblInput = TblInput & " and "
      TblInput = TblInput & " DataTransazione = "
      TblInput = TblInput & " CONVERT(DATETIME, '" & Year(DataFine) & "-" & Month(DataFine) & "-" & Day(DataFine) & "', 102)  "
      TblInput = TblInput & " and "
      ' Only notes not yet registered as a transaction (0 or Null) can be reused; registered notes
      ' are not touched here.
      TblInput = TblInput & " (IdNumeroTransazioneRegistrato = 0 "
      TblInput = TblInput & " or "
      TblInput = TblInput & " IdNumeroTransazioneRegistrato is null) "
      rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
      ' A new note when none matches, otherwise the first match is overwritten.
      If rrcd1.EOF = True Then
        rrcd1.AddNew()
      Else
        rrcd1.MoveFirst()
      End If
      With rrcd1
        .Fields("idnota").Value = 0
        .Fields("IdValuta").Value = 1001
        .Fields("idconto").Value = DataGrid1.Rows(C_rig).Cells("idconto").Value
        ' Counterpart account comes from IdContoLeggiRecupero.
        .Fields("idcontocp").Value = IdContoLeggiRecupero()
        .Fields("dataTransazione").Value = DataFine
        .Fields("numerotransazione").Value = 0
        .Fields("idsede").Value = 0
        ' Ridimensiona's DataGrid2 query keeps only notes with a nonzero QuotaForfait, so notes
        ' written here with 0 are not listed there.
        .Fields("quotaForfait").Value = 0
        ' ImportoNoteDaEmmettere was computed as ImportoForfait − ImportoSpeso − ImportoNote. A
        ' reused note keeps its own amount on top, so all outstanding notes together equal
        ' ImportoForfait − ImportoSpeso. With the figures above, a new note is written for 1,500.00.
        .Fields("eurodepositi").Value = DataGrid1.Rows(C_rig).Cells("ImportoNoteDaEmmettere").Value + If(IsDBNull(.Fields("eurodepositi").Value), 0, .Fields("eurodepositi").Value)
        .Fields("EuroImponibile").Value = 0
        .Fields("descrizione").Value = "Addebito a progetto Quote Budget Fisse"
        ' -1 is True in Visual Basic, so the note is stored with its Seleziona bit set.
        .Fields("Seleziona").Value = -1
        ' Left unregistered, the note counts in the open-notes sum of Command24_Click's third pass
        ' and can be reused by a later save for the same date.
        .Fields("IdNumeroTransazioneRegistrato").Value = 0
        .Fields("IdSedeRegistrato").Value = 0
        .Update()
        .Close()
      End With
      C_rig = C_rig + 1
    Loop
    ' Empties the work table once the notes are saved; DataGrid1 keeps showing its rows until the
    ' next Ridimensiona.
    EseguiSqlCommTmp("delete from calcoloforfait  ")
    ProgressBar2.Visible = False
    ProgressBar1.Visible = False

  End Sub

  ''' <summary>
  ''' Picking a report date from the list sets DataFine to it and hands focus to Command24. Only
  ''' items whose text is a date are accepted, and unlike the keyboard path no ControllaDate check
  ''' is made.
  ''' </summary>
  Private Sub DCInterim_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCInterim.SelectionChangeCommitted
    If DCInterim.SelectedValue Is Nothing Then
      Exit Sub
    End If
    If IsDate(DCInterim.GetItemText(DCInterim.SelectedItem)) = True Then
      If IsNt(DCInterim.GetItemText(DCInterim.SelectedItem)) = True Then Exit Sub
      DataFine = DCInterim.GetItemText(DCInterim.SelectedItem)
      If IsDate(DataFine) = False Then
        Valore_Data = DataFine
        FormatData(Valore_Data, Risultato_Data)
        DataFine = Valore_Data
      End If

      Command24.Enabled = True
      Command24.Focus()
    End If
  End Sub

  Private Sub DCInterim_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCInterim.Enter
    With DCInterim
      ' Selects the whole text on entry, so typing replaces the date.
      DCInterim.Select(0, Len(DCInterim.Text))
    End With
  End Sub
  ''' <summary>
  ''' Enter (13) or Tab (9) accepts a typed date. It becomes DataFine, and ControllaDate must accept
  ''' it for the project and Id_SedeGlobale before Command24 is enabled. A rejected date shows
  ''' S_WrongDate and leaves Command24 as it was.
  ''' </summary>
  Private Sub DCInterim_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCInterim.KeyPress
    If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
      If IsDate(DCInterim.Text) = True Then
        DataFine = DCInterim.Text
        If IsDate(DataFine) = False Then
          Valore_Data = DataFine
          FormatData(Valore_Data, Risultato_Data)
          DataFine = Valore_Data

        End If

        If ControllaDate(DataFine, DataFine, Id_Progetto, Id_SedeGlobale) = False Then
          MsgBox(S_WrongDate, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
          Exit Sub
        End If
        Command24.Enabled = True
        Command24.Focus()
      End If
    End If
  End Sub

  ''' <summary>
  ''' Clears the project choice, disables the calculation button and rebuilds both work tables from
  ''' scratch, so all earlier results are lost. Runs at form load and each time DataCombo3 gets
  ''' focus.
  ''' </summary>
  Private Sub Azzera()
    Id_Progetto = 0
    Command24.Enabled = False
    DataCombo3.Enabled = True
    DataCombo3.Enabled = True
    Command24.Enabled = False

    ' If the work database cannot be opened the form closes; otherwise the connection is reopened
    ' so the drops and creates run on a fresh connection.
    If Apri_SCTemp() = False Then Me.Close() : Exit Sub
    On Error Resume Next
    cn_temp.Close()
    cn_temp.Open(S_C_Temp)
    Me.Cursor = Cursors.AppStarting
    On Error Resume Next
    ' With On Error Resume Next active, a drop that fails because the table does not exist does
    ' not stop the create statements.
    sql = "drop TABLE CalcoloForfait "
    EseguiSqlCommTmp(sql)
    sql = "drop TABLE NoteDiDebito "
    EseguiSqlCommTmp(sql)
    Me.Cursor = Cursors.Default
    Me.Cursor = Cursors.AppStarting
    ' Column order matters: Ridimensiona lays out DataGrid1 by column index, from ID at 0 to
    ' Nomeconto at 11.
    sql = "CREATE TABLE CalcoloForfait ("
    sql = sql & vbCrLf & " ID int identity(1,1) NOT NULL,"
    sql = sql & vbCrLf & " DataTransazione datetime NULL,"
    sql = sql & vbCrLf & " idProgetto int NULL,"
    sql = sql & vbCrLf & " idconto int NULL,"
    sql = sql & vbCrLf & " TitoloBreve nvarchar (30)  NULL ,"
    sql = sql & vbCrLf & " ImportoRecuperoSpese Decimal (18,2) NULL ,"
    sql = sql & vbCrLf & " ImportoSpeso Decimal (18,2) NULL ,"
    sql = sql & vbCrLf & " ImportoForfaitRegistrato Decimal (18,2) NULL ,"
    sql = sql & vbCrLf & " ImportoForfait Decimal (18,2) NULL ,"
    sql = sql & vbCrLf & " ImportoNote Decimal (18,2) NULL ,"
    sql = sql & vbCrLf & " ImportoNoteDaEmmettere Decimal (18,2) NULL ,"
    sql = sql & vbCrLf & " Nomeconto nvarchar (60)  NULL "
    sql = sql & vbCrLf & " )"
    EseguiSqlCommTmp(sql)
    ' Because Load calls Azzera after its own CREATE, this definition is the one left in place,
    ' NumeroTransazione included.
    sql = "CREATE TABLE NoteDiDebito ("
    sql = sql & vbCrLf & "  IDNota int NULL ,"
    sql = sql & vbCrLf & "  IDConto int NULL ,"
    sql = sql & vbCrLf & "  IDContoCp int NULL ,"
    sql = sql & vbCrLf & "  DataTransazione datetime NULL ,"
    sql = sql & vbCrLf & "  NumeroTransazione datetime NULL ,"
    sql = sql & vbCrLf & "  IDSede int NULL ,"
    sql = sql & vbCrLf & "  idValuta int NULL,"
    sql = sql & vbCrLf & "  DataNotaDebito datetime NULL ,"
    sql = sql & vbCrLf & "  QuotaForfait Decimal (18,2) NULL  ,"
    sql = sql & vbCrLf & "  EuroImponibile Decimal (18,2) NULL  ,"
    sql = sql & vbCrLf & "  EuroDepositi Decimal (18,2) NULL  ,"
    sql = sql & vbCrLf & "  Descrizione nvarchar (100)  NULL ,"
    sql = sql & vbCrLf & "  Seleziona bit NULL, "
    sql = sql & vbCrLf & "  IdNumeroTransazioneRegistrato int NULL , "
    sql = sql & vbCrLf & "  IdSedeRegistrato int NULL , "
    sql = sql & vbCrLf & "  idAutoNumber int IDENTITY (1, 1) NOT NULL "
    sql = sql & vbCrLf & ") "
    EseguiSqlCommTmp(sql)
    Me.Cursor = Cursors.Default

    DataCombo3.Focus()

  End Sub

  ''' <summary>
  ''' Reloads both grids: DataGrid1 from the CalcoloForfait work table, and DataGrid2 from saved
  ''' debit notes with their account and project names, limited to Id_Progetto when one is set. Each
  ''' grid gets a BindingSource over a new DataTable, auto-filter headers and a layout applied by
  ''' column position, and then the grid texts are translated.
  ''' </summary>
  Private Sub Ridimensiona()
    'DataGrid1
    On Error Resume Next
    Apri_Cs()

    Elenco = New DataTable
    CommandDG = cs.CreateCommand
    CommandDG.CommandText = "select  CalcoloForfait.* from CalcoloForfait   order by titolobreve"
    StringaExportDataGrid1 = CommandDG.CommandText
    Elenco.Clear()
    ' Loading from a reader into a new DataTable gives the grid a snapshot; later changes to
    ' CalcoloForfait show only after the next reload.
    Elenco.Load(CommandDG.ExecuteReader)
    CommandDG.Dispose()

    DataGrid1.InitializeLifetimeService()
    Dim SourceDG1 As BindingSource
    SourceDG1 = New BindingSource(Elenco, Nothing)
    DataGrid1.ReadOnly = False
    DataGrid1.DataSource = SourceDG1

    If Not DataGrid1.DataSource Is Nothing Then
      For Each dc As DataGridViewColumn In DataGrid1.Columns
        ' Each header cell is wrapped in the auto-filter header, so users can filter rows by
        ' column values.
        dc.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(dc.HeaderCell)
        dc.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
      Next
    End If
    DataGrid1.RowTemplate.Height = 19

    Cs_close(cs, CommandDG)



    ' The grids are editable only while binding and are set read-only again afterwards, so users
    ' cannot change the figures.
    DataGrid1.ReadOnly = True
    sql = "Select "
    sql = sql & vbCrLf & "  NoteDiDebito.idAutoNumber,"
    sql = sql & vbCrLf & "  progetti.titolobreve,"
    sql = sql & vbCrLf & "  IDNota,"
    sql = sql & vbCrLf & "  NoteDiDebito.IDConto,"
    sql = sql & vbCrLf & "  conti.nomeconto,"
    sql = sql & vbCrLf & "  DataTransazione,"
    sql = sql & vbCrLf & "  QuotaForfait,"
    sql = sql & vbCrLf & "  EuroImponibile,"
    sql = sql & vbCrLf & "  EuroDepositi,"
    sql = sql & vbCrLf & "  NoteDiDebito.Descrizione, "
    sql = sql & vbCrLf & "  conti.idprogetto "
    sql = sql & vbCrLf & "  from "
    sql = sql & vbCrLf & "  NoteDiDebito "
    sql = sql & vbCrLf & "  inner join conti "
    sql = sql & vbCrLf & "  on conti.idconto = notedidebito.idconto "
    sql = sql & vbCrLf & "  inner join progetti "
    sql = sql & vbCrLf & "  on conti.idprogetto = progetti.id "
    ' Only notes with a nonzero QuotaForfait are listed.
    sql = sql & vbCrLf & "  where NOT NoteDiDebito.quotaforfait =0"
    If IsNt(Id_Progetto) = False Then
      sql = sql & vbCrLf & " and conti.idprogetto = " & Id_Progetto
    End If
    sql = sql & vbCrLf & "  order by "
    sql = sql & vbCrLf & "  titolobreve,"
    sql = sql & vbCrLf & "  nomeconto"

    Apri_Cs()

    NoteDebito = New DataTable
    Command = cs.CreateCommand
    Command.CommandText = sql
    StringaExportDataGrid2 = Command.CommandText
    NoteDebito.Clear()
    NoteDebito.Load(Command.ExecuteReader)
    Command.Dispose()

    DataGrid2.InitializeLifetimeService()
    Dim SourceDG2 As BindingSource
    SourceDG2 = New BindingSource(NoteDebito, Nothing)
    DataGrid2.ReadOnly = False
    DataGrid2.DataSource = SourceDG2

    If Not DataGrid2.DataSource Is Nothing Then
      For Each dc As DataGridViewColumn In DataGrid2.Columns
        dc.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(dc.HeaderCell)
        dc.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
      Next
    End If
    DataGrid2.RowTemplate.Height = 19

    Cs_close(cs, Command)

    DataGrid2.ReadOnly = True
    On Error Resume Next

    ' Indexes follow CalcoloForfait's CREATE TABLE order: 5 ImportoRecuperoSpese, 6 ImportoSpeso,
    ' 7 ImportoForfaitRegistrato, 8 ImportoForfait, 9 ImportoNote, 10 ImportoNoteDaEmmettere, 11
    ' Nomeconto.
    DataGrid1.Columns(0).Visible = False
    DataGrid1.Columns(1).Width = 0
    DataGrid1.Columns(2).Visible = False
    DataGrid1.Columns(3).Visible = False
    DataGrid1.Columns(4).Width = 250
    DataGrid1.Columns(5).HeaderText = "Spese Recuperate"
    DataGrid1.Columns(6).HeaderText = "Spese Registrate"
    DataGrid1.Columns(7).HeaderText = "Spese Forfait" & vbCrLf & " Registrate"
    DataGrid1.Columns(8).HeaderText = "Totale Forfait"
    DataGrid1.Columns(9).HeaderText = "Note Debito da Stampare"
    DataGrid1.Columns(10).HeaderText = "Note  Debito da Aggiungere"
    For i = 5 To 10
      DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
      DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
      DataGrid1.Columns(i).Width = 130
    Next i
    DataGrid1.Columns(11).Width = 285

    sql = sql & vbCrLf & "  NoteDiDebito.idAutoNumber,"
    sql = sql & vbCrLf & "  progetti.titolobreve,"
    sql = sql & vbCrLf & "  IDNota,"
    sql = sql & vbCrLf & "  NoteDiDebito.IDConto,"
    sql = sql & vbCrLf & "  conti.nomeconto,"
    sql = sql & vbCrLf & "  DataTransazione,"
    sql = sql & vbCrLf & "  QuotaForfait,"
    sql = sql & vbCrLf & "  EuroImponibile,"
    sql = sql & vbCrLf & "  EuroDepositi,"
    sql = sql & vbCrLf & "  NoteDiDebito.Descrizione, "
    sql = sql & vbCrLf & "  conti.idprogetto "

    ' Indexes follow the select list above: 0 idAutoNumber, 1 titolobreve, 2 IDNota, 3 IDConto, 4
    ' nomeconto, 5 DataTransazione, 6 to 8 the amounts, 9 Descrizione, 10 idprogetto.
    DataGrid2.Columns(0).Visible = False
    DataGrid2.Columns(1).Width = 250
    DataGrid2.Columns(2).Width = 80
    DataGrid2.Columns(3).Visible = False
    DataGrid2.Columns(4).Width = 150
    DataGrid2.Columns(5).Width = 90
    DataGrid2.Columns(6).Width = 70
    DataGrid2.Columns(7).Width = 120
    DataGrid2.Columns(8).Width = 120
    DataGrid2.Columns(9).Width = 200
    DataGrid2.Columns(10).Visible = False

    DataGrid2.Columns(1).HeaderText = "Progetto"
    DataGrid2.Columns(2).HeaderText = "N.Nota"
    DataGrid2.Columns(4).HeaderText = "Budget Item "
    DataGrid2.Columns(5).HeaderText = "Data Nota "
    DataGrid2.Columns(6).HeaderText = " Quota" & vbCrLf & "forfait"
    DataGrid2.Columns(7).HeaderText = "Imponibile" & vbCrLf & "forfait"
    DataGrid2.Columns(8).HeaderText = "Importo"
    DataGrid2.Columns(9).HeaderText = "Descrizione "

    For i = 6 To 8
      DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
      DataGrid2.Columns(i).DefaultCellStyle.Format = "#,##0.00"
    Next i

    ' Effettua traduzione DataGrid ** DA CODICE **
    TraduciPFormsCondDG_14.TraduciFormDataGrid_ElaboraBudgetFissoProgetto()

  End Sub

  ''' <summary>
  ''' Saves the computed notes; needs a project and a cutoff date.
  ''' </summary>
  Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
    If IsNt(Id_Progetto) = True Then Exit Sub
    If IsNt(DataFine) = True Then Exit Sub
    Memorizza_notaDebito()
  End Sub

  ''' <summary>
  ''' Runs the calculation for Id_Progetto up to DataFine on emptied work tables. It adds one
  ''' CalcoloForfait row per account, puts the net booked amount into ImportoSpeso, open debit notes
  ''' into ImportoNote and the prorated budget into ImportoForfait, then computes the amount still
  ''' to bill. Any error jumps to L0, which shows the message and resumes at the next statement, so
  ''' a failed step does not stop the later ones.
  ''' </summary>
  Private Sub Command24_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command24.Click
    If IsNt(DataFine) = True Then Exit Sub
    If IsDate(DataFine) = False Then Exit Sub
    If IsNt(Id_Progetto) = True Then Exit Sub
    Passi = 0
    Absolute_Positione = 0

    ' Saving and deleting notes are enabled once a calculation has been started.
    Command2.Enabled = True
    Command8.Enabled = True
    DataCombo3.Enabled = True
    On Error GoTo L0
    TblInput = ""
    Me.Cursor = Cursors.AppStarting
    ' DateSerial carries a day past month end into the next month, so the last day of a month
    ' gives the first of the following one.
    DataComodo = DateSerial(Year(DataFine), Month(DataFine), Day(DataFine) + 1)
    EseguiSqlCommTmp("delete from CalcoloForfait")
    EseguiSqlCommTmp("delete from notedidebito")
    ' First pass: each account listed in contiforfait with QuotaForfait 0 for this project,
    ' provided the project started on or before DataFine. GROUP BY gives one row per account even
    ' when contiforfait lists it more than once.
    TblInput = "Select "
    TblInput = TblInput & " contiforfait.idconto,"
    TblInput = TblInput & " conti.idprogetto,"
    TblInput = TblInput & " conti.nomeconto,"
    TblInput = TblInput & " progetti.titolobreve"
    TblInput = TblInput & " from "
    TblInput = TblInput & " contiforfait "
    TblInput = TblInput & " inner join conti On conti.idconto = contiforfait.idconto"
    TblInput = TblInput & " inner join progetti On conti.idprogetto = progetti.id"
    TblInput = TblInput & " where "
    TblInput = TblInput & " conti.idprogetto = " & Id_Progetto
    TblInput = TblInput & " And "
    TblInput = TblInput & " (ContiForfait.QuotaForfait =0)"
    TblInput = TblInput & " And progetti.IdDateStart < "
    TblInput = TblInput & " CONVERT(DATETIME, '" & Year(DataComodo) & "-" & Month(DataComodo) & "-" & Day(DataComodo) & "', 102)  "
    TblInput = TblInput & " group by "
    TblInput = TblInput & " contiforfait.idconto,"
    TblInput = TblInput & " conti.idprogetto,"
    TblInput = TblInput & " conti.nomeconto,"
    TblInput = TblInput & " progetti.titolobreve"
    TblInput = TblInput & " order by conti.idprogetto"
    rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
    Passi = 0
    Absolute_Positione = 0
    ProgressBar1.Visible = True
    If rrcd0.EOF Then
    Else
      rrcd0.MoveLast()
      ' The step is Maximum divided by the number of rows; an empty result skips this and leaves
      ' Passi at 0.
      Passi = ProgressBar1.Maximum / rrcd0.RecordCount
      rrcd0.MoveFirst()
    End If
    rrcd1.Open("CalcoloForfait", cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
    ' One work row per account, each dated DataFine.
    Do While rrcd0.EOF = False
      With rrcd1
        .AddNew()
        .Fields("dataTransazione").Value = DataFine
        .Fields("idprogetto").Value = rrcd0("idprogetto").Value
        .Fields("idconto").Value = rrcd0("idconto").Value
        .Fields("titolobreve").Value = rrcd0("titolobreve").Value
        .Fields("nomeconto").Value = rrcd0("nomeconto").Value

        ' Amounts start at 0, so the later passes add to a number and not to Null.
        .Fields("ImportoSpeso").Value = 0
        .Fields("ImportoRecuperoSpese").Value = 0
        .Fields("ImportoForfaitRegistrato").Value = 0
        .Fields("ImportoForfait").Value = 0
        .Fields("ImportoNote").Value = 0
        .Fields("ImportoNoteDaEmmettere").Value = 0
        .Update()
      End With
      ' The position only grows while it stays under Maximum. With steps of 12.5 and a Maximum of
      ' 100, the eighth step would reach 100 and is not added, so the bar stops at 87.5.
      If Absolute_Positione + Passi < ProgressBar1.Maximum Then Absolute_Positione = Absolute_Positione + Passi
      ProgressBar1.Value = Absolute_Positione
      rrcd0.MoveNext()
    Loop
    rrcd0.Close()
    rrcd1.Close()

    Me.Cursor = Cursors.Default
    On Error GoTo L0
    ' Second pass: net movement per account from partitadoppia, debits minus credits, for entries
    ' with DataReport on or before DataFine. Example: Dare 10,000 and Avere 1,500 add 8,500 to
    ' ImportoSpeso.
    TblInput = "Select "
    TblInput = TblInput & " contiforfait.idconto,"
    TblInput = TblInput & " sum(eurodepositi) as Dare,"
    TblInput = TblInput & " sum(europrelievi) as avere"
    TblInput = TblInput & " from "
    TblInput = TblInput & " contiforfait "
    TblInput = TblInput & " inner join partitadoppia on partitadoppia.idconto = contiforfait.idconto"
    TblInput = TblInput & " where "
    TblInput = TblInput & " (DataReport < "
    TblInput = TblInput & " CONVERT(DATETIME, '" & Year(DataComodo) & "-" & Month(DataComodo) & "-" & Day(DataComodo) & "', 102)  "
    TblInput = TblInput & " and "
    TblInput = TblInput & " (ContiForfait.QuotaForfait =0)"
    TblInput = TblInput & " and "
    TblInput = TblInput & " partitadoppia.idprogetto = " & Id_Progetto

    TblInput = TblInput & ") group by "
    TblInput = TblInput & " contiforfait.idconto"
    rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
    Passi = 0
    Absolute_Positione = 0
    ProgressBar1.Visible = True
    If rrcd0.EOF Then
    Else
      rrcd0.MoveLast()
      Passi = ProgressBar1.Maximum / rrcd0.RecordCount
      rrcd0.MoveFirst()
    End If
    Do While rrcd0.EOF = False
      TblInput = "Select "
      TblInput = TblInput & " *"
      TblInput = TblInput & " from "
      TblInput = TblInput & " CalcoloForfait"
      TblInput = TblInput & " where "
      TblInput = TblInput & " Idconto =" & rrcd0("idconto").Value
      rrcd1.Open(TblInput, cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
      ' Movements of an account that has no CalcoloForfait row are ignored.
      If rrcd1.EOF = False Then
        rrcd1.MoveFirst()
        With rrcd1
          .Fields("ImportoSpeso").Value = .Fields("ImportoSpeso").Value + rrcd0("dare").Value - rrcd0("avere").Value
          .Update()
        End With
      End If
      rrcd1.Close()
      If Absolute_Positione + Passi < ProgressBar1.Maximum Then Absolute_Positione = Absolute_Positione + Passi
      ProgressBar1.Value = Absolute_Positione
      rrcd0.MoveNext()
    Loop
    rrcd0.Close()
    Me.Cursor = Cursors.Default

    Me.Cursor = Cursors.AppStarting
    ' Third pass: debit notes dated on or before DataFine and not yet registered, summed per
    ' account into ImportoNote; this includes notes saved by Memorizza_notaDebito in an earlier
    ' run.
    TblInput = "Select "
    TblInput = TblInput & " NoteDiDebito.idconto,"
    TblInput = TblInput & " sum (EuroDepositi) as NotaDaEmettere"
    TblInput = TblInput & " from "
    TblInput = TblInput & " NoteDiDebito"
    TblInput = TblInput & " inner join contiforfait on NoteDiDebito.idconto = contiforfait.idconto"
    TblInput = TblInput & " inner join conti on conti.idconto = contiforfait.idconto"
    TblInput = TblInput & " where "
    TblInput = TblInput & " conti.idprogetto = " & Id_Progetto
    TblInput = TblInput & " and "
    TblInput = TblInput & " DataTransazione < "
    TblInput = TblInput & " CONVERT(DATETIME, '" & Year(DataComodo) & "-" & Month(DataComodo) & "-" & Day(DataComodo) & "', 102)  "
    TblInput = TblInput & " and "
    TblInput = TblInput & " (ContiForfait.QuotaForfait =0)"

    TblInput = TblInput & " and "
    TblInput = TblInput & " (IdNumeroTransazioneRegistrato = 0 "
    TblInput = TblInput & " or "
    TblInput = TblInput & " IdNumeroTransazioneRegistrato is null) "
    TblInput = TblInput & " group by "
    TblInput = TblInput & " NoteDiDebito.idconto"
    rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
    Passi = 0
    Absolute_Positione = 0
    ProgressBar1.Visible = True
    If rrcd0.EOF Then
    Else
      rrcd0.MoveLast()
      Passi = ProgressBar1.Maximum / rrcd0.RecordCount
      rrcd0.MoveFirst()
      Do While rrcd0.EOF = False
        TblInput = "Select "
        TblInput = TblInput & "*"
        TblInput = TblInput & " from "
        TblInput = TblInput & " CalcoloForfait"
        TblInput = TblInput & " where "
        TblInput = TblInput & " idconto = " & rrcd0("idconto").Value
        rrcd1.Open(TblInput, cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        With rrcd1
          .MoveFirst()
          .Fields("ImportoNote").Value = rrcd1.Fields("ImportoNote").Value + rrcd0("NotaDaEmettere").Value
          .Update()
          .Close()
        End With
        If Absolute_Positione + Passi < ProgressBar1.Maximum Then Absolute_Positione = Absolute_Positione + Passi
        ProgressBar1.Value = Absolute_Positione
        rrcd0.MoveNext()
      Loop
    End If
    rrcd0.Close()
    Me.Cursor = Cursors.Default

    Me.Cursor = Cursors.AppStarting
    ' Fourth pass: CalcolaQuotaFissa fills ImportoForfait for each work row, reading and writing
    ' the row under rrcd0.
    TblInput = "Select ImportoForfait,"
    TblInput = TblInput & " idconto, "
    TblInput = TblInput & " idprogetto "
    TblInput = TblInput & " from "
    TblInput = TblInput & " calcoloforfait"
    rrcd0.Open(TblInput, cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
    Passi = 0
    Absolute_Positione = 0
    ProgressBar1.Visible = True
    If rrcd0.EOF Then
    Else
      rrcd0.MoveLast()
      Passi = ProgressBar1.Maximum / rrcd0.RecordCount
      rrcd0.MoveFirst()
    End If
    Do While rrcd0.EOF = False
      CalcolaQuotaFissa()
      If Absolute_Positione + Passi < ProgressBar1.Maximum Then Absolute_Positione = Absolute_Positione + Passi
      ProgressBar1.Value = Absolute_Positione
      rrcd0.MoveNext()
    Loop
    rrcd0.Close()

    ' Amount still to bill per account. With ImportoForfait 5,933.33, ImportoSpeso 3,000.00 and
    ' ImportoNote 1,000.00 it is 1,933.33; it turns negative when bookings and notes exceed the
    ' forfait.
    sql = "update CalcoloForfait set ImportoNoteDaEmmettere = "
    sql = sql & vbCrLf & " (ImportoForfait-Importospeso"
    sql = sql & vbCrLf & " -ImportoNote)"
    EseguiSqlCommTmp(sql)

    ProgressBar1.Visible = False
    Me.Cursor = Cursors.Default

    Ridimensiona()
    Exit Sub
' Resume Next returns to the statement after the one that failed.
L0:
    MsgBox(Err.Description, 0)
    Me.Cursor = Cursors.Default
    Resume Next
  End Sub

  ''' <summary>
  ''' Closes the form; FormClosed then runs Back_Form.
  ''' </summary>
  Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
    Close()
  End Sub

  ''' <summary>
  ''' Deletes the DataGrid2 note chosen by double-click, after checking AB_Cancella and asking the
  ''' user to confirm, then reloads the grids.
  ''' </summary>
  Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
    If IsNt(Id_Riga) = True Then Exit Sub

    If AB_Cancella = False Then
      MsgBox(S_NonAutorizzato)
      Exit Sub
    End If

    If MsgBox(S_SicuroCancella, MsgBoxStyle.YesNo + MsgBoxStyle.Question) <> MsgBoxResult.Yes Then Exit Sub

    ' The note is deleted through EseguiSqlComm, not through the Tmp helper used for the work
    ' tables.
    EseguiSqlComm("Delete from notedidebito where idAutoNumber=" & Id_Riga)
    Id_Riga = 0
    Ridimensiona()
  End Sub

  ''' <summary>
  ''' Choosing a project sets Id_Progetto, refreshes the grids for it and loads its report dates
  ''' into DCInterim; any error jumps to L0 and ends the handler.
  ''' </summary>
  Private Sub DataCombo3_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo3.SelectionChangeCommitted

    If DataCombo3.SelectedValue Is Nothing Then Exit Sub

    On Error GoTo L0
    Id_Progetto = 0
    Id_Progetto = DataCombo3.SelectedValue
    DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)
    Ridimensiona()
    Carica_DateReport()
    DCInterim.Focus()
L0:

  End Sub


  ''' <summary>
  ''' Fills DCInterim with the project's report dates from IdDateStart through IdDateProroga, in
  ''' date order, and clears its text so that a date has to be picked or typed.
  ''' </summary>
  Private Sub Carica_DateReport()
    If IsNt(Id_Progetto) = True Then Exit Sub

    sql = "SELECT Periodo, IdData " _
    & vbCrLf & " FROM DateReport INNER JOIN progetti ON DateReport.ID = progetti.ID " _
    & vbCrLf & " WHERE  DateReport.IdData between progetti.IdDatestart AND  progetti.IdDateProroga" _
    & vbCrLf & " AND DateReport.ID= " & Id_Progetto _
    & vbCrLf & " ORDER BY DateReport.IdData"

    CaricaCB(DCInterim, sql, "iddata", "Periodo")

    On Error Resume Next
    DCInterim.Text = ""
    DCInterim.Focus()
  End Sub

  ''' <summary>
  ''' Entering the project box resets everything through Azzera, so returning to it discards the
  ''' last calculation.
  ''' </summary>
  Private Sub DataCombo3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo3.Enter
    Azzera()

    On Error Resume Next
    Ridimensiona()
  End Sub

  ''' <summary>
  ''' Enter or Tab confirms the highlighted project; if SelectedValue cannot be read, Id_Progetto
  ''' stays 0. Unlike the list selection, this path does not load report dates.
  ''' </summary>
  Private Sub DataCombo3_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo3.KeyPress
    If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
      Id_Progetto = 0
      On Error Resume Next
      Id_Progetto = DataCombo3.SelectedValue
      Ridimensiona()
      If IsNt(Id_Progetto) = False Then DCInterim.Focus()
    End If
  End Sub

  ''' <summary>
  ''' Remembers the double-clicked note for Command8. Nothing is picked while Command8 is disabled,
  ''' which lasts until Command24 has run.
  ''' </summary>
  Private Sub DataGrid2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid2.DoubleClick
    If IsNt(DataGrid2.Rows.Count) = False And Command8.Enabled = True Then
      Id_Riga = DataGrid2.CurrentRow.Cells("IdAutonumber").Value
      Command8.Focus()
    End If
  End Sub

  ''' <summary>
  ''' Translates the captions, disables saving and deleting until a calculation runs, sets default
  ''' dates, then creates the work tables and calls Azzera.
  ''' </summary>
  Private Sub ElaboraBudgetFissoProgetto_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

    Call TraduciFormElaboraBudgetFissoProgetto()

    Command2.Enabled = False
    Command8.Enabled = False
    ' Earliest transaction date in partitadoppia goes into DataComodo; when the table has none,
    ' the aggregate is Null and DatMinContab is used.
    TblInput3 = "select min(datatransazione) as iddate from partitadoppia"
    rrcd20.Open(TblInput3, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
    If rrcd20.EOF Then
      MsgBox(S_NoRcd)
    Else
      rrcd20.MoveFirst()
      If IsNt(rrcd20.Fields("iddate").Value) = True Then
        DataComodo = DateSerial(Year(DatMinContab()), Month(DatMinContab()), Day(DatMinContab()))
      Else
        DataComodo = DateSerial(Year(rrcd20.Fields("iddate").Value), Month(rrcd20.Fields("iddate").Value), Day(rrcd20.Fields("iddate").Value))
      End If

      ' DataFine defaults to today.
      DataFine = Today()
    End If
    rrcd20.Close()
L0:
    ' Work database setup, the same drop and create sequence as in Azzera.
    If Apri_SCTemp() = False Then Me.Close() : Exit Sub
    On Error Resume Next
    cn_temp.Close()
    cn_temp.Open(S_C_Temp)
    Me.Cursor = Cursors.AppStarting
    On Error Resume Next
    sql = "drop TABLE CalcoloForfait "
    EseguiSqlCommTmp(sql)
    sql = "drop TABLE NoteDiDebito "
    EseguiSqlCommTmp(sql)
    Me.Cursor = Cursors.AppStarting
    sql = "CREATE TABLE CalcoloForfait ("
    sql = sql & vbCrLf & " ID int identity(1,1) NOT NULL,"
    sql = sql & vbCrLf & " DataTransazione datetime NULL,"
    sql = sql & vbCrLf & " idProgetto int NULL,"
    sql = sql & vbCrLf & " idconto int NULL,"
    sql = sql & vbCrLf & " TitoloBreve nvarchar (30)  NULL ,"
    sql = sql & vbCrLf & " ImportoRecuperoSpese Decimal (18,2) NULL ,"
    sql = sql & vbCrLf & " ImportoSpeso Decimal (18,2) NULL ,"
    sql = sql & vbCrLf & " ImportoForfaitRegistrato Decimal (18,2) NULL ,"
    sql = sql & vbCrLf & " ImportoForfait Decimal (18,2) NULL ,"
    sql = sql & vbCrLf & " ImportoNote Decimal (18,2) NULL ,"
    sql = sql & vbCrLf & " ImportoNoteDaEmmettere Decimal (18,2) NULL ,"
    sql = sql & vbCrLf & " Nomeconto nvarchar (60)  NULL "
    sql = sql & vbCrLf & " )"
    EseguiSqlCommTmp(sql)
    sql = "CREATE TABLE NoteDiDebito ("
    sql = sql & vbCrLf & "  IDNota int NULL ,"
    sql = sql & vbCrLf & "  IDConto int NULL ,"
    sql = sql & vbCrLf & "  IDContoCp int NULL ,"
    sql = sql & vbCrLf & "  DataTransazione datetime NULL ,"
    sql = sql & vbCrLf & "  NumeroTransazione int NULL ,"
    sql = sql & vbCrLf & "  IDSede int NULL ,"
    sql = sql & vbCrLf & "  idValuta int NULL,"
    sql = sql & vbCrLf & "  DataNotaDebito datetime NULL ,"
    sql = sql & vbCrLf & "  QuotaForfait Decimal (18,2) NULL  ,"
    sql = sql & vbCrLf & "  EuroImponibile Decimal (18,2) NULL  ,"
    sql = sql & vbCrLf & "  EuroDepositi Decimal (18,2) NULL  ,"
    sql = sql & vbCrLf & "  Descrizione nvarchar (100)  NULL ,"
    sql = sql & vbCrLf & "  Seleziona bit NULL, "
    sql = sql & vbCrLf & "  IdNumeroTransazioneRegistrato int NULL , "
    sql = sql & vbCrLf & "  IdSedeRegistrato int NULL , "
    sql = sql & vbCrLf & "  idAutoNumber int IDENTITY (1, 1) NOT NULL "
    sql = sql & vbCrLf & ") "
    EseguiSqlCommTmp(sql)

    ' Azzera then repeats the rebuild and moves focus to the project box.
    Azzera()

    Me.Cursor = Cursors.Default
    Exit Sub
    Resume L0
  End Sub

  ''' <summary>
  ''' Back_Form runs on close, with errors ignored.
  ''' </summary>
  Private Sub ElaboraBudgetFissoProgetto_FormClosed(ByVal eventSender As System.Object, _
          ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) _
          Handles Me.FormClosed
    On Error Resume Next
    ' *****************************
    ' lista delle finestre aperte
    ' *****************************
    Call Back_Form()
  End Sub

  Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
    On Error Resume Next
    If DataGrid1 Is Nothing Then Exit Sub

    Select Case eventArgs.KeyCode
      Case System.Windows.Forms.Keys.F12
        ' F12 puts the height of the rows shown, and of rows created later, back to 19.
        DataGrid1.RowTemplate.Height = 19
        For Each r As DataGridViewRow In DataGrid1.Rows
            r.Height = 19
        Next
      Case Else
    End Select
  End Sub

  ''' <summary>
  ''' F12 restores the 19-pixel row height on the notes grid as well.
  ''' </summary>
  Private Sub DataGrid2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid2.KeyUp
    On Error Resume Next
    If DataGrid2 Is Nothing Then Exit Sub

    Select Case eventArgs.KeyCode
      Case System.Windows.Forms.Keys.F12
        DataGrid2.RowTemplate.Height = 19
        For Each r As DataGridViewRow In DataGrid2.Rows
            r.Height = 19
        Next
      Case Else
    End Select
  End Sub

  ''' <summary>
  ''' Sets the form captions for Id_LinguaClient: EN, ES, PO and FR have their own texts, and any
  ''' other code gets Italian.
  ''' </summary>
  Private Sub TraduciFormElaboraBudgetFissoProgetto()
    On Error Resume Next

    Select Case Id_LinguaClient

      ' Lingua Inglese
      Case "EN"
        Command24.Text = "Calculates summary values"
        Label1.Text = "Period"
        Label21.Text = "Process Fixed Odds Project"
        Label8.Text = "Project"


      ' Lingua Spagnolo
      Case "ES"
        Command24.Text = "Calcula los valores de resumen"
        Label1.Text = "Período"
        Label21.Text = "Proceso Fijo Proyecto de Apuestas"
        Label8.Text = "Proyecto"

      ' Lingua Portoghese
      Case "PO"
        Command24.Text = "Calcule os valores de resumo"
        Label1.Text = "Período"
        Label21.Text = "Processo Fixo Odds Projeto"
        Label8.Text = "Projeto"

      ' Lingua Francese
      Case "FR"
        Command24.Text = "Calculer les valeurs sommaires"
        Label1.Text = "Période"
        Label21.Text = "Élaborer cotes fixes projet"
        Label8.Text = "Projet"

      ' Lingua Italiana ** Default **
      Case Else
        Command24.Text = "Calcola Valori Riepilogativi"
        Label1.Text = "Periodo"
        Label21.Text = "Elabora Quote Fisse  Progetto"
        Label8.Text = "Progetto"


    End Select

  End Sub

End Class
