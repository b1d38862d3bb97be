' Turns F6 presses on the summary fields into a SQL filter fragment, and turns clicks on three
' radio buttons into exchange-rate recalculation runs. Each F6 handler assembles its text in the
' shared sql variable, copies it to Id_StringaFiltro, then loads the MovimentiSAL form and hides
' this one. The fragments refer to aliases P, CC and B, so they are only valid where those aliases
' exist. Option50/Option51 set DataRep, which the handlers read to choose between datatransazione
' and DataReport. The rate runs overwrite the global NomeContabilità, which later fragments embed
' as the ledger table name.
Option Strict Off
Option Explicit On

Imports ADODB
Partial Friend Class Gestione_BudgetReportAndSALExtra
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Option1, Option2 and Option4 each start a rate-application run with a different mode number;
    ''' WithEvents is what lets the Handles clauses below bind to them.
    ''' </summary>
    Public WithEvents Option4 As System.Windows.Forms.RadioButton
    Public WithEvents Option2 As System.Windows.Forms.RadioButton
    Public WithEvents Option1 As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Shown while a rate run is in progress; they are hidden again only on the branch where
    ''' Id_periodo is set.
    ''' </summary>
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Public WithEvents ProgressBar2 As System.Windows.Forms.ProgressBar
    ''' <summary>
    ''' F6 with no modifier lists the project's donor-income lines, excluding transactions that
    ''' touch opening or closing accounts.
    ''' </summary>
    Private Sub Introiti_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Introiti.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        ' Modifier flags sit above the low 16 bits of KeyData, so integer division by &H10000
        ' leaves only them. Plain F6 is 117, giving 117 \ 65536 = 0; Shift+F6 is 65536 + 117 =
        ' 65653, giving 1, which fails the test below.
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.F6 And Shift = 0 Then


            ' The fragment starts with " where", so it is meant to follow a FROM clause that
            ' defines aliases P and CC.
            sql = " where"
            sql = sql & vbCrLf & "  idprogettorendiconto = " & Id_Progetto

            sql = sql & vbCrLf & "  and "

            sql = sql & vbCrLf & "  CC.idconto= " & Funzioni_leggi_conto_fornitori.F_AvereIntroitiDonor()

            ' LCase combined with the "*evdarex*" pattern gives a case-insensitive substring match
            ' on the company name. Only then is an extra EXISTS condition added, built from
            ' StringaFinCash on the same transaction.
            If LCase(Nome_Azienda) Like "*evdarex*" Then

                sql = sql & vbCrLf & "  and ( EXISTS"
                sql = sql & vbCrLf & "  (SELECT BB.idconto FROM  " & NomeContabilità & " AS BB  "
                sql = sql & vbCrLf & "   inner join conti c on c.idconto = bB.idconto"
                sql = sql & vbCrLf & "   WHERE"
                sql = sql & vbCrLf & "  (BB.numerotransazione = P.numerotransazione"
                sql = sql & vbCrLf & "  and BB.idsede = P.idsede)"
                sql = sql & vbCrLf & "  and "
                ' No vbCrLf is added here, so the StringaFinCash text follows the "and " on the
                ' same line and has to be a complete condition on its own.
                sql = sql & StringaFinCash()
                sql = sql & vbCrLf & " )) "
            End If

            ' A transaction is identified by the pair numerotransazione and idsede. If any line of
            ' it sits on the opening or either closing account, the whole transaction is dropped.
            sql = sql & vbCrLf & "  and (NOT EXISTS"
            sql = sql & vbCrLf & "  (SELECT B.idconto FROM  " & NomeContabilità & " AS B  "
            sql = sql & vbCrLf & "   WHERE"
            sql = sql & vbCrLf & "  (B.numerotransazione = P.numerotransazione"
            sql = sql & vbCrLf & "  and B.idsede = P.idsede)"
            sql = sql & vbCrLf & "  and ("
            sql = sql & vbCrLf & "  b.Idconto=" & Id_contoApertura()
            sql = sql & vbCrLf & "  or b.Idconto=" & Id_contoChiusuraE()
            sql = sql & vbCrLf & "  or b.Idconto=" & Id_contoChiusuraP()
            sql = sql & vbCrLf & " ))) "
            ' The filter is stored before LoadForm, so it is already set when MovimentiSAL opens.
            ' Hide, unlike Close, keeps this form's state.
            Id_StringaFiltro = sql
            TreatForms.LoadForm("MovimentiSAL", True)
            Me.Hide()
        End If

    End Sub
    ''' <summary>
    ''' Same pattern as the donor-income handler, on the project-loans account, keeping only lines
    ''' whose Darerendiconto is 0.
    ''' </summary>
    Private Sub LoanRec_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles LoanRec.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.F6 And Shift = 0 Then

            sql = " where"
            sql = sql & vbCrLf & "  idprogettorendiconto = " & Id_Progetto
            sql = sql & vbCrLf & "  and "
            sql = sql & vbCrLf & "  Darerendiconto=0"
            sql = sql & vbCrLf & "  and "
            sql = sql & vbCrLf & "  CC.idconto= " & F_ContoPrestitiAProgetti()
            ' An upper date bound is added only when DataFine parses as a date. The bound is
            ' strict "<" and there is no lower bound from DataInizio.
            If IsDate(DataFine.Text) = True Then
                sql = sql & vbCrLf & "  and "
                ' DataRep False filters on the transaction date; True filters on the report date.
                ' Option50 and Option51 set this flag.
                If DataRep = False Then
                    sql = sql & vbCrLf & " datatransazione < "
                Else
                    sql = sql & vbCrLf & " DataReport < "
                End If
                sql = sql & MinoreStringaData(CDate(DataFine.Text))
            End If
            sql = sql & vbCrLf & "  and (NOT EXISTS"
            sql = sql & vbCrLf & "  (SELECT B.idconto FROM  " & NomeContabilità & " AS B  "
            sql = sql & vbCrLf & "   WHERE"
            sql = sql & vbCrLf & "  (B.numerotransazione = P.numerotransazione"
            sql = sql & vbCrLf & "  and B.idsede = P.idsede)"
            sql = sql & vbCrLf & "  and ("
            sql = sql & vbCrLf & "  b.Idconto=" & Id_contoApertura()
            sql = sql & vbCrLf & "  or b.Idconto=" & Id_contoChiusuraE()
            sql = sql & vbCrLf & "  or b.Idconto=" & Id_contoChiusuraP()
            sql = sql & vbCrLf & " ))) "
            Id_StringaFiltro = sql
            TreatForms.LoadForm("MovimentiSAL", True)
            Me.Hide()
        End If

    End Sub
    ''' <summary>
    ''' Mirror of LoanRec on the same account: here Avererendiconto must be 0, not Darerendiconto.
    ''' </summary>
    Private Sub LoanSent_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles LoanSent.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.F6 And Shift = 0 Then

            sql = " where"
            sql = sql & vbCrLf & "  idprogettorendiconto = " & Id_Progetto
            sql = sql & vbCrLf & "  and "
            sql = sql & vbCrLf & "  Avererendiconto=0"
            sql = sql & vbCrLf & "  and "
            sql = sql & vbCrLf & "  CC.idconto= " & F_ContoPrestitiAProgetti()

            If IsDate(DataFine.Text) = True Then
                sql = sql & vbCrLf & "  and "
                If DataRep = False Then
                    sql = sql & vbCrLf & " datatransazione < "
                Else
                    sql = sql & vbCrLf & " DataReport < "
                End If
                sql = sql & MinoreStringaData(CDate(DataFine.Text))
            End If
            sql = sql & vbCrLf & "  and (NOT EXISTS"
            sql = sql & vbCrLf & "  (SELECT B.idconto FROM  " & NomeContabilità & " AS B  "
            sql = sql & vbCrLf & "   WHERE"
            sql = sql & vbCrLf & "  (B.numerotransazione = P.numerotransazione"
            sql = sql & vbCrLf & "  and B.idsede = P.idsede)"
            sql = sql & vbCrLf & "  and ("
            sql = sql & vbCrLf & "  b.Idconto=" & Id_contoApertura()
            sql = sql & vbCrLf & "  or b.Idconto=" & Id_contoChiusuraE()
            sql = sql & vbCrLf & "  or b.Idconto=" & Id_contoChiusuraP()
            sql = sql & vbCrLf & " ))) "
            Id_StringaFiltro = sql
            TreatForms.LoadForm("MovimentiSAL", True)
            Me.Hide()
        End If

    End Sub
    ''' <summary>
    ''' This fragment starts with an INNER JOIN rather than a where, so it must follow the FROM
    ''' clause directly. Its columns are qualified with P because PartitaDoppiaRipartizioni is
    ''' joined in.
    ''' </summary>
    Private Sub OngFornitoriLoco_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles OngFornitoriLoco.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.F6 And Shift = 0 Then

            sql = "  INNER JOIN  PartitaDoppiaRipartizioni ON PartitaDoppiaRipartizioni.NumeroTransazione = P.NumeroTransazione and "
            sql = sql & vbCrLf & "   PartitaDoppiaRipartizioni.idsede = P.idsede"
            sql = sql & vbCrLf & "   Where "
            ' Lines on either transit account are excluded.
            sql = sql & vbCrLf & "   (Not (P.idconto = " & F_IdContoTransitorio() & "))"
            sql = sql & vbCrLf & "   and (Not (P.idconto = " & F_IdContoTransitorioE() & "))"
            sql = sql & vbCrLf & "   and P.idprogettorendiconto=" & Id_Progetto

            ' Both dates must be valid before the bound is added, although only DataFine goes into
            ' it.
            If IsDate(DataInizio.Text) = True And IsDate(DataFine.Text) = True Then
                ' The alias "P" and the column name are emitted by separate concatenations and
                ' together make up the qualified column.
                sql = sql & vbCrLf & "  and P"
                If DataRep = False Then
                    sql = sql & vbCrLf & " .datatransazione < "
                Else
                    sql = sql & vbCrLf & " .DataReport < "
                End If
                sql = sql & MinoreStringaData(CDate(DataFine.Text))
            End If
            ' A transaction is kept only if it has a line in partitadoppiaextra whose contact has
            ' IdStato greater than 1 and which is the origin of a ripartizione. The table name is
            ' fixed here rather than taken from NomeContabilità.
            sql = sql & vbCrLf & "   AND EXISTS"
            sql = sql & vbCrLf & "        (SELECT     P1.IDContatto"
            sql = sql & vbCrLf & "         FROM          partitadoppiaextra AS P1 INNER JOIN"
            sql = sql & vbCrLf & "         contatti ON contatti.IdContatto = P1.IDContatto INNER JOIN"
            sql = sql & vbCrLf & "         PartitaDoppiaRipartizioni AS PartitaDoppiaRipartizioni_1 ON PartitaDoppiaRipartizioni_1.NumeroTransazioneOrigine = P1.NumeroTransazione AND"
            sql = sql & vbCrLf & "         PartitaDoppiaRipartizioni_1.IdSedeOrigine = P1.idsede"
            sql = sql & vbCrLf & "         WHERE      (P1.NumeroTransazione = P.NumeroTransazione) AND (P1.IdSede = P.IdSede) AND (contatti.IdStato > 1))"

            Id_StringaFiltro = sql
            TreatForms.LoadForm("MovimentiSAL", True)
            Me.Hide()
        End If

    End Sub
    Private Sub OngLocoCash_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles OngLocoCash.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

    End Sub
    ''' <summary>
    ''' CheckedChanged fires on both check and uncheck; only the checked case acts.
    ''' eventSender.Checked is a late-bound call, which Option Strict Off allows.
    ''' </summary>
    Private Sub Option1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option1.CheckedChanged
        If eventSender.Checked Then

            ' The run needs DCInterim plus both dates present and valid. If any check fails,
            ' nothing happens and the button stays checked.
            If IsNt(DCInterim.Text) = False Then
                If IsNt(DataFine.Text) = False Then
                    If IsDate(DataFine.Text) = True Then


                        If IsNt(DataInizio.Text) = False Then
                            If IsDate(DataInizio.Text) = True Then
                                ' Answering No unchecks the button and redraws the financial view
                                ' without recalculating.
                                If MsgBox("InforEuro - " & S_ApplicoCambio(), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                                    Option1.Checked = False
                                    VisualizzaFinanziari()
                                Else

                                    Riesegui = False
                                    ' Sets the global ledger name, which later F6 fragments embed
                                    ' as the table in their EXISTS subqueries.
                                    NomeContabilità = "partitadoppiaextra"

                                    ProgressBar1.Visible = True

                                    ' There is no WHERE clause, so every row of partitadoppiaextra
                                    ' is unlocked, not just this project's rows.
                                    sql = "UPDATE partitadoppiaextra  set ReportLocked=0"

                                    cn.Execute(sql)

                                    ProgressBar1.Visible = True
                                    ProgressBar2.Visible = True
                                    ' Mode 1 is passed here; Option4 passes 2 and Option2 passes
                                    ' 6. Euro rates are applied before report-currency rates, and
                                    ' only this button also runs ControllaQuadratura between the
                                    ' two.
                                    Applica_NewTassiEuro(Id_Progetto, 0, 1, CStr(CDate(DataInizio.Text)), CStr(CDate(DataFine.Text)), False, False, False)
                                    ControllaQuadratura(CDate(DataInizio.Text), CDate(DataFine.Text), 0, Id_Progetto, 0, False, 0, 0)

                                    Applica_NewTassiReport(Id_Progetto, CStr(CDate(DataInizio.Text)), CStr(CDate(DataFine.Text)), 1, DCValute.Text, Id_Valuta)

                                    ' Unchecking re-raises CheckedChanged, which falls into the
                                    ' empty Else. This resets the button so it can be clicked
                                    ' again.
                                    Option1.Checked = False

                                    Me.Cursor = System.Windows.Forms.Cursors.Default

                                    ' The view is rebuilt and the progress bars hidden only when a
                                    ' period is selected. Without one, the bars stay visible and
                                    ' no completion message appears.
                                    If IsNt(Id_periodo) = False Then


                                        CreaVista()
                                        ' Empty date boxes fall back to DataAvvio and DataClose
                                        ' before the summary is resized, redisplayed and totalled,
                                        ' in that order.
                                        If IsNt(DataInizio.Text) = True Then
                                            DataInizio.Text = DataAvvio.Text
                                        End If
                                        If IsNt(DataFine.Text) = True Then
                                            DataFine.Text = DataClose.Text
                                        End If
                                        Ridimensiona_riepilogo()

                                        VisualizzaFinanziari()

                                        Calcola_totali()

                                        ProgressBar1.Visible = False
                                        ProgressBar2.Visible = False


                                        MsgBox("Done !!!!")
                                    End If
                                End If

                            End If

                        End If


                    End If
                End If
            End If
        Else
        End If
    End Sub
    Private Sub Option2_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option2.CheckedChanged
        If eventSender.Checked Then

            If IsNt(DCInterim.Text) = False Then
                If IsNt(DataFine.Text) = False Then
                    If IsDate(DataFine.Text) = True Then


                        If IsNt(DataInizio.Text) = False Then
                            If IsDate(DataInizio.Text) = True Then
                                ' Unlike Option1, a No answer here unchecks the button and exits
                                ' without redrawing anything.
                                If MsgBox(S_ApplicoCambio(), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                                    Option2.Checked = False
                                    Exit Sub

                                Else


                                    NomeContabilità = "partitadoppiaextra"

                                    ' With no project or no period, the handler exits before any
                                    ' update and leaves the button checked.
                                    If IsNt(Id_Progetto) = True Then
                                        Exit Sub

                                    End If


                                    If IsNt(Id_periodo) = True Then
                                        Exit Sub

                                    End If

                                    ProgressBar1.Visible = True

                                    Me.Cursor = System.Windows.Forms.Cursors.AppStarting

                                    ' Same table-wide unlock as in Option1, done before the
                                    ' average-rate tables are prepared.
                                    sql = "UPDATE partitadoppiaextra  set ReportLocked=0"

                                    cn.Execute(sql)


                                    ' The average-rate structures are built and the project's
                                    ' interim periods loaded before mode 6 is applied. Neither
                                    ' happens in the other two runs.
                                    CreaCambiIEMedi()
                                    CaricaPeriodiInterimInCambiAvgIE(Id_Progetto)

                                    Applica_NewTassiEuro(Id_Progetto, 0, 6, CStr(CDate(DataInizio.Text)), CStr(CDate(DataFine.Text)), False, False, False)


                                    Applica_NewTassiReport(Id_Progetto, CStr(CDate(DataInizio.Text)), CStr(CDate(DataFine.Text)), 6, DCValute.Text, Id_Valuta)

                                    ' Unchecking here re-enters this handler through the Else
                                    ' branch, so it has no side effect beyond resetting the
                                    ' button.
                                    Option2.Checked = False
                                    If IsNt(Id_periodo) = False Then

                                        CreaVista()
                                        If IsNt(DataInizio.Text) = True Then
                                            DataInizio.Text = DataAvvio.Text
                                        End If
                                        If IsNt(DataFine.Text) = True Then
                                            DataFine.Text = DataClose.Text
                                        End If
                                        Ridimensiona_riepilogo()
                                        VisualizzaFinanziari()

                                        Calcola_totali()
                                        Me.Cursor = System.Windows.Forms.Cursors.Default
                                        ProgressBar1.Visible = False
                                        ProgressBar2.Visible = False
                                        Me.Cursor = System.Windows.Forms.Cursors.Default
                                        MsgBox("Done !!!!")

                                    End If
                                End If
                            End If
                        End If


                    End If
                End If
            End If
        Else
        End If
    End Sub
    ''' <summary>
    ''' Mode 2 run. Unlike Option1 and Option2, it does not reset ReportLocked, and it calls no
    ''' balance or average-rate step.
    ''' </summary>
    Private Sub Option4_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option4.CheckedChanged
        If eventSender.Checked Then

            If IsNt(DCInterim.Text) = False Then
                If IsNt(DataFine.Text) = False Then
                    If IsDate(DataFine.Text) = True Then


                        If IsNt(DataInizio.Text) = False Then
                            If IsDate(DataInizio.Text) = True Then


                                If MsgBox(S_ApplicoCambio(), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                                    Option4.Checked = False
                                Else

                                    ' A missing project makes the handler exit after confirmation,
                                    ' leaving the button checked.
                                    If IsNt(Id_Progetto) = True Then
                                        Exit Sub
                                    End If


                                    Me.Cursor = System.Windows.Forms.Cursors.Default


                                    NomeContabilità = "partitadoppiaextra"

                                    Me.Cursor = System.Windows.Forms.Cursors.Default

                                    ProgressBar1.Visible = True
                                    ProgressBar2.Visible = True
                                    ' The same dates are passed to both rate calls, so both steps
                                    ' cover the same period.
                                    Applica_NewTassiEuro(Id_Progetto, 0, 2, CStr(CDate(DataInizio.Text)), CStr(CDate(DataFine.Text)), False, False, False)


                                    Applica_NewTassiReport(Id_Progetto, CStr(CDate(DataInizio.Text)), CStr(CDate(DataFine.Text)), 2, DCValute.Text, Id_Valuta)

                                    Option4.Checked = False
                                    If IsNt(Id_periodo) = False Then


                                        CreaVista()
                                        If IsNt(DataInizio.Text) = True Then
                                            DataInizio.Text = DataAvvio.Text
                                        End If
                                        If IsNt(DataFine.Text) = True Then
                                            DataFine.Text = DataClose.Text
                                        End If
                                        Ridimensiona_riepilogo()

                                        VisualizzaFinanziari()

                                        Calcola_totali()
                                        Me.Cursor = System.Windows.Forms.Cursors.Default
                                        ProgressBar1.Visible = False
                                        ProgressBar2.Visible = False
                                        MsgBox("Done !!!!")
                                    End If
                                End If
                            End If
                        End If


                    End If
                End If
            End If
        Else
        End If
    End Sub
    ''' <summary>
    ''' The two buttons are kept mutually exclusive by hand. Checking Option50 unchecks Option51,
    ''' which raises that button's handler too. As a result Ridimensiona_riepilogo and CreaVista can
    ''' run twice for one click.
    ''' </summary>
    Private Sub Option50_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option50.CheckedChanged
        If Option50.Checked = True Then
            Option51.Checked = False
            DataRep = False
        End If

        Ridimensiona_riepilogo()

        CreaVista()
    End Sub
    ''' <summary>
    ''' DataRep True makes the F6 fragments bound on DataReport instead of datatransazione.
    ''' </summary>
    Private Sub Option51_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option51.CheckedChanged
        If Option51.Checked = True Then
            Option50.Checked = False
            DataRep = True

        End If

        Ridimensiona_riepilogo()

        CreaVista()
    End Sub
    ''' <summary>
    ''' F6 lists transfer-account lines up to DataFine, excluding transactions that touch opening or
    ''' closing accounts.
    ''' </summary>
    Private Sub Ricevuto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Ricevuto.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.F6 And Shift = 0 Then

            sql = " where"
            sql = sql & vbCrLf & "  idprogettorendiconto = " & Id_Progetto
            sql = sql & vbCrLf & "  and "
            sql = sql & vbCrLf & "  CC.idconto = " & F_ContoTransfers()

            ' Both dates must parse before the DataFine bound is added, unlike LoanRec, which
            ' checks DataFine alone.
            If IsDate(DataInizio.Text) And IsDate(DataFine.Text) Then
                sql = sql & vbCrLf & "  and "
                If DataRep = False Then
                    sql = sql & vbCrLf & " datatransazione < "
                Else
                    sql = sql & vbCrLf & " DataReport < "
                End If
                sql = sql & MinoreStringaData(CDate(DataFine.Text))
            End If

            sql = sql & vbCrLf & "  and (NOT EXISTS"
            sql = sql & vbCrLf & "  (SELECT B.idconto FROM  " & NomeContabilità & " AS B  "
            sql = sql & vbCrLf & "   WHERE"
            sql = sql & vbCrLf & "  (B.numerotransazione = P.numerotransazione"
            sql = sql & vbCrLf & "  and B.idsede = P.idsede)"
            sql = sql & vbCrLf & "  and ("
            sql = sql & vbCrLf & "  b.Idconto=" & Id_contoApertura()
            sql = sql & vbCrLf & "  or b.Idconto=" & Id_contoChiusuraE()
            sql = sql & vbCrLf & "  or b.Idconto=" & Id_contoChiusuraP()
            sql = sql & vbCrLf & " ))) "
            Id_StringaFiltro = sql
            TreatForms.LoadForm("MovimentiSAL", True)
            Me.Hide()
        End If

    End Sub
    ''' <summary>
    ''' F6 lists lines on the project-debts account whose transaction also has a line in an account
    ''' group starting with C.IV.
    ''' </summary>
    Private Sub RimbAOng_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles RimbAOng.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.F6 And Shift = 0 Then
            sql = " where"
            sql = sql & vbCrLf & "  idprogettorendiconto = " & Id_Progetto
            sql = sql & vbCrLf & "  and "

            sql = sql & vbCrLf & "  CC.idconto= " & F_ProgettiDebiti_V_Ong()


            If IsDate(DataFine.Text) = True Then
                sql = sql & vbCrLf & "  and "
                If DataRep = False Then
                    sql = sql & vbCrLf & " datatransazione < "
                Else
                    sql = sql & vbCrLf & " DataReport < "
                End If
                sql = sql & MinoreStringaData(CDate(DataFine.Text))
            End If

            ' Rows are matched on the same numerotransazione and idsede pair as the NOT EXISTS
            ' blocks elsewhere. No opening or closing accounts are excluded.
            sql = sql & vbCrLf & "   and  exists "
            sql = sql & vbCrLf & "   ("
            sql = sql & vbCrLf & "    select D.idconto from  " & NomeContabilità & " D  inner join conti on conti.idconto=D.idconto   "
            sql = sql & vbCrLf & "   where D.numerotransazione =P.NumeroTransazione"
            sql = sql & vbCrLf & "   and D.idsede =P.IdSede"
            sql = sql & vbCrLf & "  and "
            ' The N prefix makes the literal Unicode, and "%" makes LIKE a prefix match on
            ' IdGruppi.
            sql = sql & vbCrLf & "  (conti.IdGruppi like N'C.IV.%')"
            sql = sql & vbCrLf & "   )     "
            Id_StringaFiltro = sql
            TreatForms.LoadForm("MovimentiSAL", True)
            Me.Hide()
        End If

    End Sub
    ''' <summary>
    ''' F6 filters on P.idconto rather than CC.idconto, with only the project and the optional date
    ''' bound. There is no EXISTS or NOT EXISTS condition.
    ''' </summary>
    Private Sub RimbRicevuti_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles RimbRicevuti.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.F6 And Shift = 0 Then

            sql = " where"
            sql = sql & vbCrLf & "  idprogettorendiconto = " & Id_Progetto
            sql = sql & vbCrLf & "  and "

            sql = sql & vbCrLf & "  P.idconto= " & F_ProgettiCreditiOng()


            If IsDate(DataFine.Text) = True Then
                sql = sql & vbCrLf & "  and "
                If DataRep = False Then
                    sql = sql & vbCrLf & " datatransazione < "
                Else
                    sql = sql & vbCrLf & " DataReport < "
                End If
                sql = sql & MinoreStringaData(CDate(DataFine.Text))
            End If


            Id_StringaFiltro = sql
            TreatForms.LoadForm("MovimentiSAL", True)
            Me.Hide()

        End If

    End Sub
End Class
