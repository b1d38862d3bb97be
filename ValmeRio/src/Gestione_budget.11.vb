' Loads the current project's reporting schedule (C_Progetto) into the budget form and decides
' which of the twelve period budget boxes can be edited. Leggi_Scadenze first copies up to twelve
' "Report" dates from DateReport into the Uno…Dodici boxes and DateArray(1..12). It then counts
' the "Revision" rows to fill revisione, Testo27 and DateArray(0) and to lock or unlock
' BudgetApproved. Next it reads the project row from Progetti and compares its end, extension and
' iddate dates with each report date, locking or unlocking the Budget_r_c boxes and setting
' Colonne_Renamed, DurataMassima and LastPeriod. The later steps read the boxes and DateArray
' filled by the earlier ones, so the order of the three queries matters.
Imports ADODB

Partial Class Gestione_budget
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The method returns nothing: every result lands in form controls or shared fields. It uses
    ''' three queries on the shared connection cn, and the first two share rrcd0, so each of those
    ''' is closed before the next Open.
    ''' </summary>
    Private Sub Leggi_Scadenze()

        ' DataDiPartenza and DataDiProroga hold the project's start and extension dates, and
        ' DataDiProroga is also the cutoff for the LastPeriod scan at the end.
        Dim DataDiPartenza As Date
        Dim DataDiProroga As Date

        ' Selects the current project's "Report" deadlines ordered by periodo, so the first row
        ' fills Uno and DateArray(1), the second fills Due and DateArray(2), and so on.
        TblOutput = "SELECT ID, IdData, KindOfReport"
        TblOutput = TblOutput & "  FROM DateReport"
        TblOutput = TblOutput & "  where id = " & C_Progetto
        TblOutput = TblOutput & " and KindOfReport = "
        TblOutput = TblOutput & "'" & "Report" & "'"
        TblOutput = TblOutput & "order by periodo"
        rrcd0.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' With no report rows, the twelve boxes and DateArray(1..12) keep whatever they held
        ' before this call.
        If rrcd0.EOF = True Then

        Else

            rrcd0.MoveFirst()

            ' The first row needs no error handler because EOF was just tested to be False.
            Uno.Text = rrcd0.Fields("iddata").Value
            DateArray(1) = rrcd0.Fields("iddata").Value

            ' No EOF test comes before the later reads. Once MoveNext passes the last row, reading
            ' Fields raises an error and the handler jumps to L0. With five report rows, for
            ' example, Uno–Cinque and DateArray(1..5) are filled and the rest keep their previous
            ' contents. Rows beyond the twelfth are never read.
            On Error GoTo L0

            rrcd0.MoveNext()
            Due.Text = rrcd0.Fields("iddata").Value
            DateArray(2) = rrcd0.Fields("iddata").Value

            rrcd0.MoveNext()
            Tre.Text = rrcd0.Fields("iddata").Value
            DateArray(3) = rrcd0.Fields("iddata").Value

            rrcd0.MoveNext()

            Quattro.Text = rrcd0.Fields("iddata").Value
            DateArray(4) = rrcd0.Fields("iddata").Value

            rrcd0.MoveNext()
            Cinque.Text = rrcd0.Fields("iddata").Value
            DateArray(5) = rrcd0.Fields("iddata").Value

            rrcd0.MoveNext()
            Sei.Text = rrcd0.Fields("iddata").Value
            DateArray(6) = rrcd0.Fields("iddata").Value

            rrcd0.MoveNext()
            Sette.Text = rrcd0.Fields("iddata").Value
            DateArray(7) = rrcd0.Fields("iddata").Value

            rrcd0.MoveNext()
            Otto.Text = rrcd0.Fields("iddata").Value
            DateArray(8) = rrcd0.Fields("iddata").Value

            rrcd0.MoveNext()
            Nove.Text = rrcd0.Fields("iddata").Value
            DateArray(9) = rrcd0.Fields("iddata").Value

            rrcd0.MoveNext()
            Dieci.Text = rrcd0.Fields("iddata").Value
            DateArray(10) = rrcd0.Fields("iddata").Value


            rrcd0.MoveNext()
            Undici.Text = rrcd0.Fields("iddata").Value
            DateArray(11) = rrcd0.Fields("iddata").Value

            rrcd0.MoveNext()
            Dodici.Text = rrcd0.Fields("iddata").Value
            DateArray(12) = rrcd0.Fields("iddata").Value


        End If
L0:
        ' Reached both after the twelfth row and after the early jump, so rrcd0 is closed on
        ' either path before it is reused.
        rrcd0.Close()

        ' Second query on rrcd0 fetches the project's "Revision" rows, with no ORDER BY.
        TblOutput = "SELECT ID, IdData, KindOfReport"
        TblOutput = TblOutput & "  FROM DateReport"
        TblOutput = TblOutput & "  where id = " & C_Progetto
        TblOutput = TblOutput & " and KindOfReport = "
        TblOutput = TblOutput & "'" & "Revision" & "'"

        rrcd0.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' iii counts every Revision row, including those whose iddata is not shown below, and
        ' becomes the revision number displayed in revisione.
        iii = 0

        If rrcd0.EOF = True Then

        Else

            rrcd0.MoveFirst()

            ' Unlike the fixed twelve reads above, this loop walks every row until EOF.
            While rrcd0.EOF = False

                ' Rows for which IsNt returns True are counted but not shown. Every other row
                ' overwrites Testo27 and DateArray(0), so the last qualifying row in cursor order
                ' wins.
                If IsNt(rrcd0.Fields("iddata").Value) = True Then
                Else
                    Testo27.Text = rrcd0.Fields("iddata").Value

                    DateArray(0) = rrcd0.Fields("iddata").Value

                End If

                iii += 1

                rrcd0.MoveNext()

            End While

        End If
        rrcd0.Close()

        BudgetApproved.ReadOnly = False

        ' With no revisions, BudgetApproved stays editable in the &H80000005 colour. With one or
        ' more, it becomes read-only in &H99FFFF and leaves the tab order. These two colours mark
        ' editable and locked boxes throughout the method.
        revisione.Text = iii
        If iii = 0 Then
            BudgetApproved.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
            BudgetApproved.Enabled = True
            BudgetApproved.ReadOnly = False
            BudgetApproved.TabStop = True

        Else
            If IsNumeric(iii) = True Then
                BudgetApproved.BackColor = System.Drawing.ColorTranslator.FromOle(&H99FFFF)
                BudgetApproved.Enabled = True
                BudgetApproved.ReadOnly = True
                BudgetApproved.TabStop = False

            End If

        End If

L1:
        ' From here on, any error is skipped and execution goes on with the next statement, so a
        ' missing or null field in the project row does not stop the remaining checks.
        On Error Resume Next

        ' Reads the project row. All comparisons below test its iddateend, IdDateProroga and
        ' iddate fields against the report dates loaded into the boxes above.
        Tbloutput1 = "Select * FROM Progetti where Id = " & C_Progetto

        rrcd2.Open(Tbloutput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd2.EOF = True Then
            ' With no project row, the recordset is closed here and every locking pass is skipped.
            ' The close at the end tests State, so it does not close a second time.
            rrcd2.Close()

        Else

            rrcd2.MoveFirst()

            ' If IdDateProroga is null, the Date assignment fails and Resume Next skips it, so
            ' DataDiProroga keeps the default Date it had on entry.
            DataDiPartenza = rrcd2.Fields("iddatestart").Value
            DataDiProroga = rrcd2.Fields("IdDateProroga").Value

            ' Both are cleared first, so if DateDiff fails under Resume Next they stay at Nothing
            ' instead of holding an earlier project's values.
            Durata = Nothing
            DurataMassima = Nothing

            ' Counts whole days from start to extension: a start 90 days before the extension
            ' gives DurataMassima = 90, and a start after the extension gives a negative count.
            DurataMassima = DateDiff(DateInterval.Day, DataDiPartenza, DataDiProroga)

            ' With no Revision rows, the project start date becomes the reference date shown in
            ' Testo27 and stored in DateArray(0), and BudgetApproved is left editable.
            If iii = 0 Then
                Testo27.Text = rrcd2.Fields("iddatestart").Value
                DateArray(0) = rrcd2.Fields("iddatestart").Value
                BudgetApproved.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                BudgetApproved.Enabled = True
                BudgetApproved.ReadOnly = False
            End If

            ' Colonne_Renamed starts at 12 and is overwritten by every test below that holds, so
            ' the last matching test in the sequence decides the final value.
            Colonne_Renamed = 12

            ' First pass locks every report period dated after the project end (iddateend). Report
            ' dates alternate between the two budget columns: Uno→Budget_1_1, Due→Budget_2_1,
            ' Tre→Budget_1_2, and so on up to Dodici→Budget_2_6. IsDate skips boxes left empty
            ' when fewer than twelve report rows exist.
            If IsDate(Uno.Text) AndAlso rrcd2.Fields("iddateend").Value < CDate(Uno.Text) Then
                Budget_1_1.BackColor = System.Drawing.ColorTranslator.FromOle(&H99FFFF)
                Budget_1_1.Enabled = True
                Budget_1_1.ReadOnly = True
                ' In this pass the value written is one less than the period number, except that
                ' Uno and Due both write 1. If the end is before Dodici's date, the value leaves
                ' this pass as 11.
                Colonne_Renamed = 1
            End If

            If IsDate(Due.Text) AndAlso rrcd2.Fields("iddateend").Value < CDate(Due.Text) Then
                Budget_2_1.BackColor = System.Drawing.ColorTranslator.FromOle(&H99FFFF)
                Budget_2_1.Enabled = True
                Budget_2_1.ReadOnly = True
                Colonne_Renamed = 1
            End If


            If IsDate(Tre.Text) AndAlso rrcd2.Fields("iddateend").Value < CDate(Tre.Text) Then
                Budget_1_2.BackColor = System.Drawing.ColorTranslator.FromOle(&H99FFFF)
                Budget_1_2.Enabled = True
                Budget_1_2.ReadOnly = True
                Colonne_Renamed = 2
            End If

            If IsDate(Quattro.Text) AndAlso rrcd2.Fields("iddateend").Value < CDate(Quattro.Text) Then
                Budget_2_2.BackColor = System.Drawing.ColorTranslator.FromOle(&H99FFFF)
                Budget_2_2.Enabled = True
                Budget_2_2.ReadOnly = True
                Colonne_Renamed = 3
            End If

            If IsDate(Cinque.Text) AndAlso rrcd2.Fields("iddateend").Value < CDate(Cinque.Text) Then
                Budget_1_3.BackColor = System.Drawing.ColorTranslator.FromOle(&H99FFFF)
                Budget_1_3.Enabled = True
                Budget_1_3.ReadOnly = True
                Colonne_Renamed = 4
            End If

            If IsDate(Sei.Text) AndAlso rrcd2.Fields("iddateend").Value < CDate(Sei.Text) Then
                Budget_2_3.BackColor = System.Drawing.ColorTranslator.FromOle(&H99FFFF)
                Budget_2_3.Enabled = True
                Budget_2_3.ReadOnly = True
                Colonne_Renamed = 5
            End If

            If IsDate(Sette.Text) AndAlso rrcd2.Fields("iddateend").Value < CDate(Sette.Text) Then
                Budget_1_4.BackColor = System.Drawing.ColorTranslator.FromOle(&H99FFFF)
                Budget_1_4.Enabled = True
                Budget_1_4.ReadOnly = True
                Colonne_Renamed = 6
            End If

            If IsDate(Otto.Text) AndAlso rrcd2.Fields("iddateend").Value < CDate(Otto.Text) Then
                Budget_2_4.BackColor = System.Drawing.ColorTranslator.FromOle(&H99FFFF)
                Budget_2_4.Enabled = True
                Budget_2_4.ReadOnly = True
                Colonne_Renamed = 7
            End If

            If IsDate(Nove.Text) AndAlso rrcd2.Fields("iddateend").Value < CDate(Nove.Text) Then
                Budget_1_5.BackColor = System.Drawing.ColorTranslator.FromOle(&H99FFFF)
                Budget_1_5.Enabled = True
                Budget_1_5.ReadOnly = True
                Colonne_Renamed = 8
            End If

            If IsDate(Dieci.Text) AndAlso rrcd2.Fields("iddateend").Value < CDate(Dieci.Text) Then
                Budget_2_5.BackColor = System.Drawing.ColorTranslator.FromOle(&H99FFFF)
                Budget_2_5.Enabled = True
                Budget_2_5.ReadOnly = True
                Colonne_Renamed = 9
            End If

            If IsDate(Undici.Text) = True Then

                If rrcd2.Fields("iddateend").Value < CDate(Undici.Text) Then
                    Budget_1_6.BackColor = System.Drawing.ColorTranslator.FromOle(&H99FFFF)
                    Budget_1_6.Enabled = True
                    Budget_1_6.ReadOnly = True
                    Colonne_Renamed = 10
                End If

            End If


            If IsDate(Dodici.Text) = True Then

                If rrcd2.Fields("iddateend").Value < CDate(Dodici.Text) Then
                    Budget_2_6.BackColor = System.Drawing.ColorTranslator.FromOle(&H99FFFF)
                    Budget_2_6.Enabled = True
                    Budget_2_6.ReadOnly = True
                    Colonne_Renamed = 11
                End If

            End If


            ' Second pass makes editable the period whose report date equals the project end and
            ' sets Colonne_Renamed to its number, from Uno 1 to Dodici 12. Example with twelve
            ' ascending dates and the end equal to Sei's date: the first pass locks periods 7–12
            ' and leaves 11, then this pass opens Budget_2_3 and sets 6.
            If IsDate(Uno.Text) AndAlso rrcd2.Fields("iddateend").Value = CDate(Uno.Text) Then
                Budget_1_1.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                Budget_1_1.Enabled = True
                Budget_1_1.ReadOnly = False
                Colonne_Renamed = 1
            End If

            If IsDate(Due.Text) AndAlso rrcd2.Fields("iddateend").Value = CDate(Due.Text) Then
                Budget_2_1.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                Budget_2_1.Enabled = True
                Budget_2_1.ReadOnly = False
                Colonne_Renamed = 2
            End If

            If IsDate(Tre.Text) AndAlso rrcd2.Fields("iddateend").Value = CDate(Tre.Text) Then
                Budget_1_2.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                Budget_1_2.Enabled = True
                Budget_1_2.ReadOnly = False
                Colonne_Renamed = 3
            End If

            If IsDate(Quattro.Text) AndAlso rrcd2.Fields("iddateend").Value = CDate(Quattro.Text) Then
                Budget_2_2.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                Budget_2_2.Enabled = True
                Budget_2_2.ReadOnly = False
                Colonne_Renamed = 4
            End If

            If IsDate(Cinque.Text) AndAlso rrcd2.Fields("iddateend").Value = CDate(Cinque.Text) Then
                Budget_1_3.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                Budget_1_3.Enabled = True
                Budget_1_3.ReadOnly = False
                Colonne_Renamed = 5
            End If

            If IsDate(Sei.Text) AndAlso rrcd2.Fields("iddateend").Value = CDate(Sei.Text) Then
                Budget_2_3.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                Budget_2_3.Enabled = True
                Budget_2_3.ReadOnly = False
                Colonne_Renamed = 6
            End If

            If IsDate(Sette.Text) AndAlso rrcd2.Fields("iddateend").Value = CDate(Sette.Text) Then
                Budget_1_4.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                Budget_1_4.Enabled = True
                Budget_1_4.ReadOnly = False
                Colonne_Renamed = 7
            End If

            If IsDate(Otto.Text) AndAlso rrcd2.Fields("iddateend").Value = CDate(Otto.Text) Then
                Budget_2_4.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                Budget_2_4.Enabled = True
                Budget_2_4.ReadOnly = False
                Colonne_Renamed = 8
            End If

            If IsDate(Nove.Text) AndAlso rrcd2.Fields("iddateend").Value = CDate(Nove.Text) Then
                Budget_1_5.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                Budget_1_5.Enabled = True
                Budget_1_5.ReadOnly = False
                Colonne_Renamed = 9
            End If

            If IsDate(Dieci.Text) AndAlso rrcd2.Fields("iddateend").Value = CDate(Dieci.Text) Then
                Budget_2_5.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                Budget_2_5.Enabled = True
                Budget_2_5.ReadOnly = False
                Colonne_Renamed = 10
            End If

            If IsDate(Undici.Text) = True Then
                If rrcd2.Fields("iddateend").Value = CDate(Undici.Text) Then
                    Budget_1_6.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                    Budget_1_6.Enabled = True
                    Budget_1_6.ReadOnly = False
                    Colonne_Renamed = 11
                End If

            End If

            If IsDate(Dodici.Text) = True Then
                If rrcd2.Fields("iddateend").Value = CDate(Dodici.Text) Then
                    Budget_2_6.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                    Budget_2_6.Enabled = True
                    Budget_2_6.ReadOnly = False
                    Colonne_Renamed = 12
                End If

            End If


            'qui vediamo se c'è stata una proroga

            If IsDate(rrcd2.Fields("IdDateProroga").Value) = False Then

            Else

                ' Third pass, run only when an extension date exists, makes editable every period
                ' dated on or before IdDateProroga, undoing the first pass for those periods.
                ' Colonne_Renamed becomes the period number plus one. Continuing the example with
                ' the extension equal to Otto's date, periods 7 and 8 are reopened and the value
                ' ends at 9.
                If IsDate(Uno.Text) AndAlso (rrcd2.Fields("IdDateProroga").Value > CDate(Uno.Text) Or rrcd2.Fields("IdDateProroga").Value = CDate(Uno.Text)) Then
                    Budget_1_1.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                    Budget_1_1.Enabled = True
                    Budget_1_1.ReadOnly = False
                    Colonne_Renamed = 2
                End If

                If IsDate(Due.Text) AndAlso (rrcd2.Fields("IdDateProroga").Value > CDate(Due.Text) Or rrcd2.Fields("IdDateProroga").Value = CDate(Due.Text)) Then
                    Budget_2_1.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                    Budget_2_1.Enabled = True
                    Budget_2_1.ReadOnly = False
                    Colonne_Renamed = 3
                End If

                If IsDate(Tre.Text) AndAlso (rrcd2.Fields("IdDateProroga").Value > CDate(Tre.Text) Or rrcd2.Fields("IdDateProroga").Value = CDate(Tre.Text)) Then
                    Budget_1_2.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                    Budget_1_2.Enabled = True
                    Budget_1_2.ReadOnly = False
                    Colonne_Renamed = 4
                End If

                If IsDate(Quattro.Text) AndAlso (rrcd2.Fields("IdDateProroga").Value > CDate(Quattro.Text) Or rrcd2.Fields("IdDateProroga").Value = CDate(Quattro.Text)) Then
                    Budget_2_2.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                    Budget_2_2.Enabled = True
                    Budget_2_2.ReadOnly = False
                    Colonne_Renamed = 5
                End If

                If IsDate(Cinque.Text) AndAlso (rrcd2.Fields("IdDateProroga").Value > CDate(Cinque.Text) Or rrcd2.Fields("IdDateProroga").Value = CDate(Cinque.Text)) Then
                    Budget_1_3.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                    Budget_1_3.Enabled = True
                    Budget_1_3.ReadOnly = False
                    Colonne_Renamed = 6
                End If

                If IsDate(Sei.Text) AndAlso (rrcd2.Fields("IdDateProroga").Value > CDate(Sei.Text) Or rrcd2.Fields("IdDateProroga").Value = CDate(Sei.Text)) Then
                    Budget_2_3.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                    Budget_2_3.Enabled = True
                    Budget_2_3.ReadOnly = False
                    Colonne_Renamed = 7
                End If

                If IsDate(Sette.Text) AndAlso (rrcd2.Fields("IdDateProroga").Value > CDate(Sette.Text) Or rrcd2.Fields("IdDateProroga").Value = CDate(Sette.Text)) Then
                    Budget_1_4.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                    Budget_1_4.Enabled = True
                    Budget_1_4.ReadOnly = False
                    Colonne_Renamed = 8
                End If

                If IsDate(Otto.Text) AndAlso (rrcd2.Fields("IdDateProroga").Value > CDate(Otto.Text) Or rrcd2.Fields("IdDateProroga").Value = CDate(Otto.Text)) Then
                    Budget_2_4.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                    Budget_2_4.Enabled = True
                    Budget_2_4.ReadOnly = False
                    Colonne_Renamed = 9
                End If

                If IsDate(Nove.Text) AndAlso (rrcd2.Fields("IdDateProroga").Value > CDate(Nove.Text) Or rrcd2.Fields("IdDateProroga").Value = CDate(Nove.Text)) Then
                    Budget_1_5.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                    Budget_1_5.Enabled = True
                    Budget_1_5.ReadOnly = False
                    Colonne_Renamed = 10
                End If

                If IsDate(Dieci.Text) AndAlso (rrcd2.Fields("IdDateProroga").Value > CDate(Dieci.Text) Or rrcd2.Fields("IdDateProroga").Value = CDate(Dieci.Text)) Then
                    Budget_2_5.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                    Budget_2_5.Enabled = True
                    Budget_2_5.ReadOnly = False
                    Colonne_Renamed = 11
                End If


                If IsDate(Undici.Text) = True Then
                    If rrcd2.Fields("IdDateProroga").Value > CDate(Undici.Text) Or rrcd2.Fields("IdDateProroga").Value = CDate(Undici.Text) Then
                        Budget_1_6.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                        Budget_1_6.Enabled = True
                        Budget_1_6.ReadOnly = False
                        ' Undici and Dodici both write 12 here, so the plus-one rule never goes
                        ' past twelve.
                        Colonne_Renamed = 12
                    End If
                End If


                If IsDate(Dodici.Text) = True Then
                    If rrcd2.Fields("IdDateProroga").Value > CDate(Dodici.Text) Or rrcd2.Fields("IdDateProroga").Value = CDate(Dodici.Text) Then
                        Budget_2_6.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                        Budget_2_6.Enabled = True
                        Budget_2_6.ReadOnly = False
                        Colonne_Renamed = 12
                    End If
                End If


            End If

            ' Fourth pass runs last, so it overrides all earlier unlocking: every period dated on
            ' or before iddate is locked again. This pass leaves Colonne_Renamed unchanged.
            If IsDate(rrcd2.Fields("iddate").Value) = False Then

            Else

                If IsDate(Uno.Text) AndAlso (rrcd2.Fields("iddate").Value > CDate(Uno.Text) Or rrcd2.Fields("iddate").Value = CDate(Uno.Text)) Then
                    Budget_1_1.BackColor = System.Drawing.ColorTranslator.FromOle(&H99FFFF)
                    Budget_1_1.Enabled = True
                    Budget_1_1.ReadOnly = True
                End If

                If IsDate(Due.Text) AndAlso (rrcd2.Fields("iddate").Value > CDate(Due.Text) Or rrcd2.Fields("iddate").Value = CDate(Due.Text)) Then
                    Budget_2_1.BackColor = System.Drawing.ColorTranslator.FromOle(&H99FFFF)
                    Budget_2_1.Enabled = True
                    Budget_2_1.ReadOnly = True
                End If

                If IsDate(Tre.Text) AndAlso (rrcd2.Fields("iddate").Value > CDate(Tre.Text) Or rrcd2.Fields("iddate").Value = CDate(Tre.Text)) Then
                    Budget_1_2.BackColor = System.Drawing.ColorTranslator.FromOle(&H99FFFF)
                    Budget_1_2.Enabled = True
                    Budget_1_2.ReadOnly = True
                End If

                If IsDate(Quattro.Text) AndAlso (rrcd2.Fields("iddate").Value > CDate(Quattro.Text) Or rrcd2.Fields("iddate").Value = CDate(Quattro.Text)) Then
                    Budget_2_2.BackColor = System.Drawing.ColorTranslator.FromOle(&H99FFFF)
                    Budget_2_2.Enabled = True
                    Budget_2_2.ReadOnly = True
                End If

                If IsDate(Cinque.Text) AndAlso (rrcd2.Fields("iddate").Value > CDate(Cinque.Text) Or rrcd2.Fields("iddate").Value = CDate(Cinque.Text)) Then
                    Budget_1_3.BackColor = System.Drawing.ColorTranslator.FromOle(&H99FFFF)
                    Budget_1_3.Enabled = True
                    Budget_1_3.ReadOnly = True
                End If

                If IsDate(Sei.Text) AndAlso (rrcd2.Fields("iddate").Value > CDate(Sei.Text) Or rrcd2.Fields("iddate").Value = CDate(Sei.Text)) Then
                    Budget_2_3.BackColor = System.Drawing.ColorTranslator.FromOle(&H99FFFF)
                    Budget_2_3.Enabled = True
                    Budget_2_3.ReadOnly = True
                End If

                If IsDate(Sette.Text) AndAlso (rrcd2.Fields("iddate").Value > CDate(Sette.Text) Or rrcd2.Fields("iddate").Value = CDate(Sette.Text)) Then
                    Budget_1_4.BackColor = System.Drawing.ColorTranslator.FromOle(&H99FFFF)
                    Budget_1_4.Enabled = True
                    Budget_1_4.ReadOnly = True
                End If

                If IsDate(Otto.Text) AndAlso (rrcd2.Fields("iddate").Value > CDate(Otto.Text) Or rrcd2.Fields("iddate").Value = CDate(Otto.Text)) Then
                    Budget_2_4.BackColor = System.Drawing.ColorTranslator.FromOle(&H99FFFF)
                    Budget_2_4.Enabled = True
                    Budget_2_4.ReadOnly = True
                End If

                If IsDate(Nove.Text) AndAlso (rrcd2.Fields("iddate").Value > CDate(Nove.Text) Or rrcd2.Fields("iddate").Value = CDate(Nove.Text)) Then
                    Budget_1_5.BackColor = System.Drawing.ColorTranslator.FromOle(&H99FFFF)
                    Budget_1_5.Enabled = True
                    Budget_1_5.ReadOnly = True
                End If

                If IsDate(Dieci.Text) AndAlso (rrcd2.Fields("iddate").Value > CDate(Dieci.Text) Or rrcd2.Fields("iddate").Value = CDate(Dieci.Text)) Then
                    Budget_2_5.BackColor = System.Drawing.ColorTranslator.FromOle(&H99FFFF)
                    Budget_2_5.Enabled = True
                    Budget_2_5.ReadOnly = True
                End If

                If IsDate(Undici.Text) = True Then
                    If rrcd2.Fields("iddate").Value > CDate(Undici.Text) Or rrcd2.Fields("iddate").Value = CDate(Undici.Text) Then
                        Budget_1_6.BackColor = System.Drawing.ColorTranslator.FromOle(&H99FFFF)
                        Budget_1_6.Enabled = True
                        Budget_1_6.ReadOnly = True
                    End If

                End If


                If IsDate(Dodici.Text) = True Then
                    If rrcd2.Fields("iddate").Value > CDate(Dodici.Text) Or rrcd2.Fields("iddate").Value = CDate(Dodici.Text) Then
                        Budget_2_6.BackColor = System.Drawing.ColorTranslator.FromOle(&H99FFFF)
                        Budget_2_6.Enabled = True
                        Budget_2_6.ReadOnly = True
                    End If

                End If
            End If


            'Rem ********************************************************************
            ' Rem ricaviamo l'ultima data del rapporto

            i = 1
            ' LastPeriod becomes the index of the last report date, scanning up from DateArray(1),
            ' that falls on or before the extension date. The scan stops at the first later date.
            ' Example: DateArray(1..4) on or before DataDiProroga and DateArray(5) after it give
            ' LastPeriod = 4. If DateArray(1) is already later, LastPeriod keeps its previous
            ' value.
            For i = 1 To 12
                If DateArray(i) <= DataDiProroga Then
                    If DateArray(i) < DataDiProroga Or DateArray(i) = DataDiProroga Then
                        LastPeriod = i
                    End If

                Else
                    Exit For
                End If
            Next i

        End If
        ' Replaces Resume Next, so an error while closing is reported instead of silently skipped.
        On Error GoTo L2
        ' rrcd2 is still open only on the path that found a project row, because the no-row path
        ' closed it at the EOF test.
        If rrcd2.State <> ObjectStateEnum.adStateClosed Then rrcd2.Close()
        Exit Sub
L2:
        ' Shows the error text, then resumes after the failing statement. The only statement that
        ' can fail after L2 is armed is the Close, so execution continues at Exit Sub.
        MsgBox(Err.Description)
        Resume Next
    End Sub


End Class
