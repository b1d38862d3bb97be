' Copies a project's double-entry rows for a date range from partitadoppia into
' PartitaDoppiaExtra, clears the matching BudgetsMae and tabellaUN rows, then rebuilds the summary
' view and totals. The handlers share module-level state (Id_Progetto, Id_Valuta, Id_periodo,
' NomeContabilità, DataRep, Riesegui) rather than passing arguments. Load prepares the ledger flag
' column, fills dates and last-report data, and recomputes FirstBudget and Revisions on conti.
' Load and Command24 set Riesegui so that the next Activated rebuilds the view once, and
' FormClosed resets the shared state before handing control back.
Option Strict Off
Option Explicit On
Imports ADODB
Imports System
Imports VB = Microsoft.VisualBasic
Partial Friend Class Gestione_BudgetReportAndSALExtra
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Filled on load with DataMaxProgetto.
    ''' </summary>
    Public WithEvents DataImport As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Shows the project's short title, read from progetti on load.
    ''' </summary>
    Public WithEvents Combo1 As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' The project title is appended to this label's current text on every load.
    ''' </summary>
    Public WithEvents Label36 As System.Windows.Forms.Label

    ''' <summary>
    ''' Replaces, not appends: rows for the project in the chosen range are deleted from
    ''' PartitaDoppiaExtra and then re-copied from partitadoppia, so running it twice for the same
    ''' range does not duplicate rows.
    ''' </summary>
    Private Sub Command36_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command36.Click
        ' Nothing happens without a project and both date boxes filled.
        If IsNothing.IsNt(Id_Progetto) = True Then Exit Sub
        If IsNothing.IsNt(Id_Progetto) = True Then Exit Sub

        If IsNothing.IsNt(DataInizio.Text) = True Then Exit Sub
        If IsNothing.IsNt(DataFine.Text) = True Then Exit Sub

        If VerificaBudget(Id_Progetto) = False Then
            MsgBox(S_NoBudget)
            Exit Sub
        End If

        ' The project already having Extra rows only triggers a notice; the routine still goes on
        ' to ask for confirmation.
        rrcd1.Open("select idprogetto from PartitaDoppiaExtra where idprogetto = " & Id_Progetto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd1.EOF = False Then MsgBox(S_InfoProgUsato)
        rrcd1.Close()
        ' From here until the delete, a failing update does not stop the routine.
        On Error Resume Next
        ' Answering No leaves both tables untouched.
        If MsgBox(S_AskRimpiazzo, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Exit Sub
        Else
            ' Affects every NULL flag in the table, not only this project's rows.
            sql = "UPDATE PartitaDoppiaExtra  set ReportLocked=0 where ReportLocked IS NULL"
            cn.Execute(sql)
            ' From here an error jumps to errore_insert and ends the routine, so a failed delete
            ' stops before the insert can run.
            On Error GoTo errore_insert


            sql = "delete from PartitaDoppiaExtra "
            sql = sql & vbCrLf & "  where  idprogettorendiconto = " & Id_Progetto
            sql = sql & vbCrLf & "  and  "
            ' DataRep picks the date column: DataReport when True, datatransazione otherwise; the
            ' insert's filter below makes the same choice so the deleted and re-copied sets match.
            If DataRep = False Then
                sql = sql & vbCrLf & " partitadoppiaextra.datatransazione between "
            Else
                sql = sql & vbCrLf & " partitadoppiaextra.DataReport between "
            End If

            ' Both bounds go through StringaData, and BETWEEN includes both end dates.
            sql = sql & StringaData(DataInizio.Text)
            sql = sql & vbCrLf & "  and  " & StringaData(DataFine.Text)
            cn.Execute(sql)


            ' The column list and the SELECT list must stay in the same order and count; each
            ' target column takes the source column at the same position.
            sql = "INSERT INTO PartitaDoppiaExtra"
            sql = sql & vbCrLf & "  (NumeroTransazioneTemp"
            sql = sql & vbCrLf & "  ,NumeroTransazione"
            sql = sql & vbCrLf & "  ,DataTransazione"
            sql = sql & vbCrLf & "  ,IDConto"
            sql = sql & vbCrLf & "  ,IDContatto"
            sql = sql & vbCrLf & "  ,IdValuta"
            sql = sql & vbCrLf & "  ,ImportoDepositi"
            sql = sql & vbCrLf & "  ,ImportoPrelievi"
            sql = sql & vbCrLf & "  ,Description"
            sql = sql & vbCrLf & "  ,Ref_Nr"
            sql = sql & vbCrLf & "  ,EuroDepositi"
            sql = sql & vbCrLf & "  ,EuroPrelievi"
            sql = sql & vbCrLf & "  ,IsoValuta"
            sql = sql & vbCrLf & "  ,DareRendiconto"
            sql = sql & vbCrLf & "  ,AvereRendiconto"
            sql = sql & vbCrLf & " ,Dividi"
            sql = sql & vbCrLf & "  ,IdProgetto"
            sql = sql & vbCrLf & "  ,DataReport"
            sql = sql & vbCrLf & "  ,Spunta"
            sql = sql & vbCrLf & "  ,Correzione"
            sql = sql & vbCrLf & "  ,Definito"
            sql = sql & vbCrLf & "  ,IdSede"
            sql = sql & vbCrLf & "  ,IdProgettoAdmin"
            sql = sql & vbCrLf & "  ,ComodoAutoNumberSede"
            sql = sql & vbCrLf & "  ,idSedeLocale"
            sql = sql & vbCrLf & "  ,idprogettorendiconto"
            sql = sql & vbCrLf & "  ,idgruppo"
            sql = sql & vbCrLf & "  ,SezIva"
            sql = sql & vbCrLf & "  ,TipoIva"
            sql = sql & vbCrLf & "  ,NumeroFattura"
            sql = sql & vbCrLf & "  ,NumeroFatturaAcquisto"
            sql = sql & vbCrLf & "  ,DataFattura"
            sql = sql & vbCrLf & "  ,TraIva"
            sql = sql & vbCrLf & "  ,Aliquota"
            sql = sql & vbCrLf & "  ,QuotaDeduzione"
            sql = sql & vbCrLf & "  ,TassoCambio"
            sql = sql & vbCrLf & "  ,IdSedeCompetenza"
            sql = sql & vbCrLf & "  ,IdSedeAmm"
            sql = sql & vbCrLf & "  ,idpagamento"
            sql = sql & vbCrLf & "  ,IdImpegnoDettaglio"
            sql = sql & vbCrLf & "  ,IdOrigine"
            sql = sql & vbCrLf & "  ,Seleziona"
            sql = sql & vbCrLf & "  ,Badge, Loco, ReportLocked)"

            sql = sql & vbCrLf & "  select"
            sql = sql & vbCrLf & "  NumeroTransazioneTemp"
            sql = sql & vbCrLf & "  ,NumeroTransazione"
            sql = sql & vbCrLf & "  ,DataTransazione"
            sql = sql & vbCrLf & "  ,IDConto"
            sql = sql & vbCrLf & "  ,IDContatto"
            sql = sql & vbCrLf & "  ,IdValuta"
            sql = sql & vbCrLf & "  ,ImportoDepositi"
            sql = sql & vbCrLf & "  ,ImportoPrelievi"
            sql = sql & vbCrLf & "  ,Description"
            sql = sql & vbCrLf & "  ,Ref_Nr"
            sql = sql & vbCrLf & "  ,EuroDepositi"
            sql = sql & vbCrLf & "  ,EuroPrelievi"
            sql = sql & vbCrLf & "  ,IsoValuta"
            sql = sql & vbCrLf & "  ,DareRendiconto"
            sql = sql & vbCrLf & "  ,AvereRendiconto"
            sql = sql & vbCrLf & " ,Dividi"
            sql = sql & vbCrLf & "  ,IdProgetto"
            sql = sql & vbCrLf & "  ,DataReport"
            sql = sql & vbCrLf & "  ,Spunta"
            sql = sql & vbCrLf & "  ,Correzione"
            sql = sql & vbCrLf & "  ,Definito"
            sql = sql & vbCrLf & "  ,IdSede"
            ' IdProgettoAdmin is copied as 0 and filled in by the update after the insert.
            sql = sql & vbCrLf & "  ,0"
            sql = sql & vbCrLf & "  ,ComodoAutoNumberSede"
            sql = sql & vbCrLf & "  ,idSedeLocale"
            sql = sql & vbCrLf & "  ,idprogettorendiconto"
            sql = sql & vbCrLf & "  ,idgruppo"
            sql = sql & vbCrLf & "  ,SezIva"
            sql = sql & vbCrLf & "  ,TipoIva"
            sql = sql & vbCrLf & "  ,NumeroFattura"
            sql = sql & vbCrLf & "  ,NumeroFatturaAcquisto"
            sql = sql & vbCrLf & "  ,DataFattura"
            sql = sql & vbCrLf & "  ,TraIva"
            sql = sql & vbCrLf & "  ,Aliquota"
            sql = sql & vbCrLf & "  ,QuotaDeduzione"
            sql = sql & vbCrLf & "  ,TassoCambio"
            sql = sql & vbCrLf & "  ,IdSedeCompetenza"
            sql = sql & vbCrLf & "  ,IdSedeAmm"
            sql = sql & vbCrLf & "  ,idpagamento"
            sql = sql & vbCrLf & "  ,IdImpegnoDettaglio"
            ' The source IdTransazione lands in IdOrigine, tying each copy to its source row.
            sql = sql & vbCrLf & "  ,IdTransazione"
            sql = sql & vbCrLf & "  ,Seleziona"
            sql = sql & vbCrLf & "  ,Badge"
            sql = sql & vbCrLf & "  ,Loco, ReportLocked"
            sql = sql & vbCrLf & "  from partitadoppia Pe"
            sql = sql & vbCrLf & "  where  "
            sql = sql & vbCrLf & "  idprogettorendiconto = " & Id_Progetto
            sql = sql & vbCrLf & "  and "

            If DataRep = False Then
                sql = sql & vbCrLf & " Pe.datatransazione between "
            Else
                sql = sql & vbCrLf & " Pe.DataReport between "
            End If

            sql = sql & StringaData(DataInizio.Text)
            sql = sql & vbCrLf & "  and  " & StringaData(DataFine.Text)
            On Error GoTo errore_insert
            EseguiSqlComm(sql)

            ' Replaces the 0 placeholder with idprogettorendiconto for this project; rows whose
            ' idprogettoadmin is already non-zero keep their value.
            sql = " update PartitaDoppiaExtra set idprogettoadmin =  idprogettorendiconto where  idprogettoadmin =0   and idprogettorendiconto= " & Id_Progetto
            EseguiSqlComm(sql)


            ' Currency is forced to 1001, and both branches below choose the same ledger name.
            Id_Valuta = 1001
            If IsNothing.IsNt(Id_periodo) = True Then Id_periodo = 1
            If Id_Valuta = 1001 Or IsNothing.IsNt(Id_Valuta) = True Then
                NomeContabilità = "PartitaDoppiaExtra"
            Else
                NomeContabilità = "PartitaDoppiaExtra"
            End If
            ' From here errors are ignored again, so a failure while clearing budgets or
            ' rebuilding the view shows no message.
            On Error Resume Next
            ' Removes BudgetsMae rows for this project and interim period; Id_periodo defaults to
            ' 1 just above.
            If IsNothing.IsNt(Id_periodo) = False Then
                sql = "delete from BudgetsMae"
                sql = sql & vbCrLf & "  where "
                sql = sql & vbCrLf & "  idprogetto = " & Id_Progetto
                sql = sql & vbCrLf & "  and"
                sql = sql & vbCrLf & "  interim = " & Id_periodo
                EseguiSqlComm(sql)
            End If
            ' The temporary connection is opened before tabellaUN is emptied through it.
            Apri_SCTemp()
            sql = "delete from tabellaUN"
            EseguiSqlCommTmp(sql)
            ' The view is rebuilt on the new rows in the same order as Button7: view, resize,
            ' financials, totals.
            CreaVista()
            Ridimensiona_riepilogo()
            VisualizzaFinanziari()
            Calcola_totali()
            DataGrid1.Focus()
        End If
        Exit Sub
' Reached from errors after the ON ERROR GOTO above; with no Resume the routine ends once the
' message is shown.
errore_insert:

        MsgBox(Err.Description)

    End Sub

    ''' <summary>
    ''' Unlike Command40 and Button6, this also requires both dates to parse as dates, and sets
    ''' Riesegui so the view is rebuilt when this form is activated again.
    ''' </summary>
    Private Sub Command24_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command24.Click
        If IsNothing.IsNt(Id_Progetto) = True Then

            Exit Sub
        End If
        If IsNothing.IsNt(DataInizio.Text) = True Then

            Exit Sub
        End If
        If IsNothing.IsNt(DataFine.Text) = True Then

            Exit Sub
        End If
        If IsDate(DataInizio.Text) = False Then

            Exit Sub
        End If
        If IsDate(DataFine.Text) = False Then

            Exit Sub
        End If

        LoadForm("VisualizzaSaldiExtra", True)
        Riesegui = True
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Does not set Riesegui, so returning from the balances form does not rebuild the view.
    ''' </summary>
    Private Sub Command40_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command40.Click
        If IsNothing.IsNt(Id_Progetto) = True Then Exit Sub
        If IsNothing.IsNt(DataInizio.Text) = True Then Exit Sub
        If IsNothing.IsNt(DataFine.Text) = True Then Exit Sub

        LoadForm("VisualizzaSaldiRendicontiExtra", True)
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Same guards as Command40; opens the import form and hides this one.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        If IsNothing.IsNt(Id_Progetto) = True Then Exit Sub
        If IsNothing.IsNt(DataInizio.Text) = True Then Exit Sub
        If IsNothing.IsNt(DataFine.Text) = True Then Exit Sub


        LoadForm("movimenti_Pn_Import", True)
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Rebuilds the view without copying any rows; empty dates fall back to the project start and
    ''' extension dates loaded into DataAvvio and DataClose.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Id_Valuta = 1001
        If IsNothing.IsNt(Id_periodo) = True Then Id_periodo = 1

        NomeContabilità = "PartitaDoppiaExtra"

        If IsNothing.IsNt(DataInizio.Text) = True Then DataInizio.Text = DataAvvio.Text
        If IsNothing.IsNt(DataFine.Text) = True Then DataFine.Text = DataClose.Text
        CreaVista()
        Ridimensiona_riepilogo()
        VisualizzaFinanziari()
        Calcola_totali()
        DataGrid1.Focus()
    End Sub

    Private Sub Gestione_BudgetReportAndSAL_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Me.Cursor = Cursors.AppStarting

        ' Set again further down after the combo and interim routines have run.
        NomeContabilità = "partitadoppiaextra"
        On Error Resume Next

        ComboLingua.Visible = False
        ComboLingua.Text = Id_LinguaClient
        TraduciFormGestione_BudgetReportAndSALExtra()
        On Error Resume Next
        ' The ALTER fails once the column exists; that error is skipped by the resume above.
        sql = "Alter table partitadoppiaextra add   [ReportLocked] [bit] NULL"
        cn.Execute(sql)

        ' Clears every ReportLocked flag in the table on each load, not only this project's.
        sql = "UPDATE partitadoppiaextra  set ReportLocked=0"
        cn.Execute(sql)

        Id_Valuta = F_ValutaReport(Id_Progetto)
        Carica_combo()

        ' The backup boxes take the project's overall min/max dates, while DataInizio and DataFine
        ' take the report-date min/max.
        InizioBK.Text = F_DataMinProgetto(Id_Progetto)
        DataInizio.Text = F_DataRepMinProgetto(Id_Progetto)

        FineBk.Text = F_DataMaxProgetto(Id_Progetto)
        DataFine.Text = F_DataRepMaxProgetto(Id_Progetto)

        DataDef = DataStartElaborazioneCambi

        While IsNothing.IsNt(FineBk.Text) = False And IsNothing.IsNt(InizioBK.Text) = True
            Exit While
        End While

        DataImport.Text = DataMaxProgetto
        ' Fills title, start and extension dates; the working range falls back to those dates only
        ' when the report min/max left it empty.
        If IsNothing.IsNt(Id_Progetto) = False Then
            TblOutput = "SELECT IdDateStart,IdDateProroga,titolobreve FROM progetti"
            TblOutput = TblOutput & "  where id = "
            TblOutput = TblOutput & Id_Progetto

            rrcd0.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If (rrcd0.EOF = False) Then
                On Error Resume Next
                Combo1.Text = rrcd0.Fields.Item("titolobreve").Value
                DataAvvio.Text = rrcd0.Fields.Item("IdDateStart").Value
                DataClose.Text = rrcd0.Fields.Item("IdDateProroga").Value
                If IsNothing.IsNt(DataInizio.Text) = True Then DataInizio.Text = rrcd0.Fields.Item("IdDateStart").Value
                If IsNothing.IsNt(DataFine.Text) = True Then DataFine.Text = rrcd0.Fields.Item("IdDateProroga").Value
            End If
            rrcd0.Close()
        End If
        ' DCInterim takes the end date before Carica_inizio and ControllaInterim run.
        DCInterim.Text = DataFine.Text
        Carica_inizio()
        ControllaInterim()
        DCValute.Text = CaricaValore("valute", "descrizione", "id", Id_Valuta)
        NomeContabilità = "partitadoppiaextra"
        On Error Resume Next
        ' UltimoReport is shown with two decimals and DataRendiconto as a short date; with no row
        ' UltimoReport is blanked and DataRendiconto keeps its text.
        sql = "select * from progettitermine "
        sql = sql & vbCrLf & "   where Id = " & Id_Progetto
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        With rrcd1
            If .EOF = False Then
                On Error Resume Next
                If IsNothing.IsNt(.Fields.Item("UltimoReport").Value) = False Then
                    UltimoReport.Text = FormatNumber(.Fields.Item("UltimoReport").Value, 2)
                End If

                If IsNothing.IsNt(.Fields.Item("DataRendiconto").Value) = False Then
                    DataRendiconto.Text = FormatDateTime(.Fields.Item("DataRendiconto").Value, DateFormat.ShortDate)
                End If
            Else
                UltimoReport.Text = ""

            End If
        End With

        rrcd1.Close()


        ' Per account of this project: a report currency id above 1001 sums BudgetProposal,
        ' otherwise BudgetApproved; for example id 1001 uses BudgetApproved. An account with no
        ' row in Nome_tabella gets NULL, since SUM over no rows is NULL in SQL.
        sql = "Update conti set FirstBudget = (select "
        If F_ValutaReport(Id_Progetto) > 1001 Then
            sql = sql & vbCrLf & " sum(BudgetProposal) "
        Else
            sql = sql & vbCrLf & " sum(BudgetApproved) "
        End If
        sql = sql & vbCrLf & " from " & Nome_tabella & " where idconto = conti.idconto ) "
        sql = sql & vbCrLf & " where idprogetto = " & Id_Progetto
        cn.Execute(sql)


        ' A row with any NULL revision column yields NULL for the addition and is skipped by SUM.
        sql = "Update conti set Revisions = (select  "
        sql = sql & vbCrLf & " sum(Revision1+Revision2+Revision3+Revision4+Revision5) as Rev "
        sql = sql & vbCrLf & " from " & Nome_tabella & " where idconto = conti.idconto ) "
        sql = sql & vbCrLf & " where idprogetto = " & Id_Progetto
        cn.Execute(sql)


        ' Makes the first Activated after load build the view.
        Riesegui = True

        On Error Resume Next
        Me.Cursor = System.Windows.Forms.Cursors.Default

        On Error Resume Next
        Label36.Text = Label36.Text & " " & CaricaValore("progetti", "titolobreve", "id", Id_Progetto)
        sql = ""
        Exit Sub
errore_caricamento:

        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' The rebuild runs only once per Riesegui set, since the flag is cleared first.
    ''' </summary>
    Private Sub Gestione_BudgetReportAndSAL_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        If Riesegui = True Then
            Riesegui = False

            ' Check2 follows V_vellalor. Either way the period is taken by DataReport.
            If V_vellalor = False Then
                Check2.CheckState = 0
                Option51.Checked = True
                DataRep = True
            Else
                Check2.CheckState = 1
                Option51.Checked = True
                DataRep = True
            End If
            If Option51.Checked = True Then DataRep = True
            ' As in the button handlers, the view is built before resize and totals run.
            CreaVista()
            Ridimensiona_riepilogo()
            Calcola_totali()

            VisualizzaFinanziari()

        End If
        ' Keeps DataRep True while Option51 is checked, even when no rebuild happened.
        If Option51.Checked = True Then DataRep = True
        ' Re-enables the form on every activation.
        Me.Enabled = True

    End Sub

    ''' <summary>
    ''' Clears the shared union strings, project and currency and restores the ledger name to
    ''' Partitadoppia, so the next form sees no project selected before Back_Form runs.
    ''' </summary>
    Private Sub Gestione_BudgetReportAndSAL_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        S_Unione = False
        Stringa_Unione = ""
        Stringa_UnioneC = ""
        Stringa_UnioneT = ""
        Stringa_UnioneP = ""
        Stringa_UnioneID = ""
        Stringa_UnioneIDProg = ""
        Stringa_UnioneIDProposta = ""
        Id_Valuta = 0
        Id_Progetto = 0
        NomeContabilità = "Partitadoppia"
        Back_Form()

    End Sub

End Class
