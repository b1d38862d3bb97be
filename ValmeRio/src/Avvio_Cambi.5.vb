' Maintains the exchange-rate periods stored in the cambi table and sends the user on to other
' exchange-rate forms. AggiornaCambiMP reads every row sorted by project, currency, start and end.
' It walks the rows in that order, comparing each one with the last kept row of the same project
' and currency. Along the way it merges overlapping periods, closes gaps, normalizes year-end
' dates and deletes empty, inverted or duplicate rows, while stepping ProgressBar1. Most button
' handlers check AB_Inserisci, open a form by name through LoadForm and hide this one; ACommand19
' instead runs E_UpdateDataFattura and a stored procedure named after NomeContabilità.
Partial Friend Class Avvio_Cambi
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Edits rows in place through a pessimistic keyset recordset. It relies on the sort order:
    ''' rows of one project and currency are contiguous and ascending by start, so a single
    ''' previous-row state is enough for comparison.
    ''' </summary>
    Private Sub AggiornaCambiMP()
        ProgressBar1.Visible = True

        TblOutput = "SELECT * FROM cambi  "
        ' tasso desc and tassocalcolato desc break ties between identical periods. The row with
        ' the highest rate is reached first and kept, and later copies fall into the overlap rule
        ' and are deleted.
        TblOutput = TblOutput + " ORDER BY idprogetto,idValuta,inizio,fine, tasso desc,tassocalcolato desc"
        rrcd1.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ProgressBar1.Visible = True

        Passi = 0
        Passo_attuale = 0

        If rrcd1.EOF = False Then
            ' Moves to the end so RecordCount covers every row before returning to the first. The
            ' progress step per record is Maximum divided by that count.
            rrcd1.MoveLast()
            Passi = rrcd1.RecordCount
            Passi = ProgressBar1.Maximum / Passi
            rrcd1.MoveFirst()
        End If

        ' An empty table skips straight to cleanup. On Error is only set later, so failures while
        ' normalizing this first row are not routed to Errore.
        If rrcd1.EOF = True Then GoTo Esci
        ' Year-end normalization: an end of 30 Dec becomes 31 Dec, and a start of 31 Dec moves to
        ' 1 Jan of the next year.
        If Month(rrcd1("Fine").Value) = 12 And Day(rrcd1("Fine").Value) = 30 Then
            rrcd1("Fine").Value = DateSerial(Year(rrcd1("Fine").Value), Month(rrcd1("Fine").Value), 31)
        End If
        If Month(rrcd1("Inizio").Value) = 12 And Day(rrcd1("Inizio").Value) = 31 Then
            rrcd1("Inizio").Value = DateSerial(Year(rrcd1("Inizio").Value) + 1, 1, 1)
        End If
        rrcd1.Update()

        On Error GoTo Errore
        ' Prg, Val, Ultimo_Fine and Uultimo_Inizio hold the project, currency and period of the
        ' last kept row. Each following row is judged against them.
        Dim Prg As Double = rrcd1("idprogetto").Value
        Dim Ultimo_Fine As Date = DateSerial(Year(rrcd1("Fine").Value), Month(rrcd1("Fine").Value), Day(rrcd1("Fine").Value))
        Dim Uultimo_Inizio As Date = DateSerial(Year(rrcd1("Inizio").Value), Month(rrcd1("Inizio").Value), Day(rrcd1("Inizio").Value))
        Dim Val As Integer = rrcd1("IdValuta").Value
        Do While rrcd1.EOF = False
            rrcd1.MoveNext()
            If rrcd1.EOF = True Then
            Else
                ' Rows for which IsNt holds on project or currency cannot belong to any group and
                ' are removed.
                If IsNt(rrcd1("idprogetto").Value) Or IsNt(rrcd1("IdValuta").Value) Then
                    rrcd1.Delete(ADODB.AffectEnum.adAffectCurrent)
                Else

                    If Month(rrcd1("Fine").Value) = 12 And Day(rrcd1("Fine").Value) = 30 Then
                        rrcd1("Fine").Value = DateSerial(Year(rrcd1("Fine").Value), Month(rrcd1("Fine").Value), 31)
                    End If
                    If Month(rrcd1("Inizio").Value) = 12 And Day(rrcd1("Inizio").Value) = 31 Then
                        rrcd1("Inizio").Value = DateSerial(Year(rrcd1("Inizio").Value) + 1, 1, 1)
                    End If
                    ' Unlike the first row, a loop row starting on 30 Dec is also moved to 31 Dec.
                    If Month(rrcd1("Inizio").Value) = 12 And Day(rrcd1("Inizio").Value) = 30 Then
                        rrcd1("Inizio").Value = DateSerial(Year(rrcd1("Inizio").Value), 12, 31)
                    End If

                    ' A new project or currency starts a new group: the row is kept as is and
                    ' becomes the reference.
                    If Val <> rrcd1("IdValuta").Value Or Prg <> rrcd1("idprogetto").Value Then
                        Prg = rrcd1("idprogetto").Value
                        Val = rrcd1("IdValuta").Value
                        Ultimo_Fine = DateSerial(Year(rrcd1("Fine").Value), Month(rrcd1("Fine").Value), Day(rrcd1("Fine").Value))
                        Uultimo_Inizio = DateSerial(Year(rrcd1("Inizio").Value), Month(rrcd1("Inizio").Value), Day(rrcd1("Inizio").Value))
                    Else
                        ' A row starting exactly where the previous one ended, with equal start
                        ' and end, adds nothing and is deleted.
                        If Ultimo_Fine = DateSerial(Year(rrcd1("Inizio").Value), Month(rrcd1("Inizio").Value), Day(rrcd1("Inizio").Value)) Then
                            If DateSerial(Year(rrcd1("Fine").Value), Month(rrcd1("Fine").Value), Day(rrcd1("Fine").Value)) = DateSerial(Year(rrcd1("Inizio").Value), Month(rrcd1("Inizio").Value), Day(rrcd1("Inizio").Value)) Then
                                rrcd1.Delete(ADODB.AffectEnum.adAffectCurrent)
                                GoTo Prossimo
                            End If
                        End If
                        ' Overlap with the previous kept row. E.g. previous 1 Jan–31 Mar, current
                        ' 15 Mar–30 Jun: 31 Mar < 30 Jun, so the previous row is extended to 30
                        ' Jun and the current row is deleted. A current row ending on or before 31
                        ' Mar lies inside the previous one and is deleted.
                        If Ultimo_Fine > DateSerial(Year(rrcd1("Inizio").Value), Month(rrcd1("Inizio").Value), Day(rrcd1("Inizio").Value)) Then

                            If Ultimo_Fine < DateSerial(Year(rrcd1("Fine").Value), Month(rrcd1("Fine").Value), Day(rrcd1("Fine").Value)) Then
                                Ultimo_Fine = DateSerial(Year(rrcd1("Fine").Value), Month(rrcd1("Fine").Value), Day(rrcd1("Fine").Value))
                                ' Steps back to write the extended end on the previous row, then
                                ' MoveNext returns to the current row so it can be deleted.
                                rrcd1.MovePrevious()
                                rrcd1("Fine").Value = DateSerial(Year(Ultimo_Fine), Month(Ultimo_Fine), Day(Ultimo_Fine))
                                Uultimo_Inizio = DateSerial(Year(rrcd1("Inizio").Value), Month(rrcd1("Inizio").Value), Day(rrcd1("Inizio").Value))
                                rrcd1.Update()
                                rrcd1.MoveNext()
                                rrcd1.Delete(ADODB.AffectEnum.adAffectCurrent)
                                GoTo Prossimo
                            Else
                                rrcd1.Delete(ADODB.AffectEnum.adAffectCurrent)
                                GoTo Prossimo
                            End If
                        End If
                        If Ultimo_Fine = DateSerial(Year(rrcd1("Inizio").Value), Month(rrcd1("Inizio").Value), Day(rrcd1("Inizio").Value)) Then
                            If DateSerial(Year(rrcd1("Fine").Value), Month(rrcd1("Fine").Value), Day(rrcd1("Fine").Value)) = DateSerial(Year(rrcd1("Inizio").Value), Month(rrcd1("Inizio").Value), Day(rrcd1("Inizio").Value)) Then
                                rrcd1.Delete(ADODB.AffectEnum.adAffectCurrent)
                                GoTo Prossimo
                            End If
                        End If
                        ' A start after the end is an inverted period and is dropped.
                        If DateSerial(Year(rrcd1("Inizio").Value), Month(rrcd1("Inizio").Value), Day(rrcd1("Inizio").Value)) > DateSerial(Year(rrcd1("Fine").Value), Month(rrcd1("Fine").Value), Day(rrcd1("Fine").Value)) Then
                            rrcd1.Delete(ADODB.AffectEnum.adAffectCurrent)
                            GoTo Prossimo
                        End If

                        ' DateSerial rolls day 0 back into the previous month, so this tests for a
                        ' gap of more than one day. E.g. previous end 31 Mar, current 10 Apr–30
                        ' Jun: 9 Apr > 31 Mar and 30 Jun > 1 Apr, so the start becomes 1 Apr.
                        If DateSerial(Year(rrcd1("Inizio").Value), Month(rrcd1("Inizio").Value), Day(rrcd1("Inizio").Value) - 1) > DateSerial(Year(Ultimo_Fine), Month(Ultimo_Fine), Day(Ultimo_Fine)) Then
                            If rrcd1("Fine").Value > DateSerial(Year(Ultimo_Fine), Month(Ultimo_Fine), Day(Ultimo_Fine) + 1) Then
                                rrcd1("Inizio").Value = DateSerial(Year(Ultimo_Fine), Month(Ultimo_Fine), Day(Ultimo_Fine) + 1)
                            Else
                                ' After the gap is closed, nothing would remain of this row, so it
                                ' is removed.
                                rrcd1.Delete(ADODB.AffectEnum.adAffectCurrent)
                                GoTo Prossimo
                            End If
                        End If
                        ' The start may have just been moved, so a zero-length period is checked
                        ' again here.
                        If DateSerial(Year(rrcd1("Fine").Value), Month(rrcd1("Fine").Value), Day(rrcd1("Fine").Value)) = DateSerial(Year(rrcd1("Inizio").Value), Month(rrcd1("Inizio").Value), Day(rrcd1("Inizio").Value)) Then
                            rrcd1.Delete(ADODB.AffectEnum.adAffectCurrent)
                            GoTo Prossimo
                        End If

                        ' Same start and end as the previous kept row is a duplicate.
                        If DateSerial(Year(rrcd1("Fine").Value), Month(rrcd1("Fine").Value), Day(rrcd1("Fine").Value)) = Ultimo_Fine And Uultimo_Inizio = DateSerial(Year(rrcd1("Inizio").Value), Month(rrcd1("Inizio").Value), Day(rrcd1("Inizio").Value)) Then
                            rrcd1.Delete(ADODB.AffectEnum.adAffectCurrent)
                            GoTo Prossimo
                        End If

                    End If
                    ' Errors here still jump to Errore, like the rest of the procedure.
                    On Error GoTo Errore
                    ' Saves any date changes made above. The kept row then becomes the new
                    ' reference for the next comparison.
                    rrcd1.Update()
                    Prg = rrcd1("idprogetto").Value
                    Ultimo_Fine = DateSerial(Year(rrcd1("Fine").Value), Month(rrcd1("Fine").Value), Day(rrcd1("Fine").Value))
                    Uultimo_Inizio = DateSerial(Year(rrcd1("Inizio").Value), Month(rrcd1("Inizio").Value), Day(rrcd1("Inizio").Value))
                    Val = rrcd1("IdValuta").Value
                End If
            End If
' Reached for every row, deleted or kept, and once more after EOF.
Prossimo:

            ' The bar restarts from zero instead of exceeding Maximum.
            If Passo_attuale + Passi < ProgressBar1.Maximum Then
                Passo_attuale = Passo_attuale + Passi
            Else
                Passo_attuale = 0
            End If
            ProgressBar1.Value = CInt(Passo_attuale)

        Loop
Esci:
        ProgressBar1.Visible = False
        ' Every exit path, including errors through Resume Esci, hides the bar and releases the
        ' recordset here.
        Close_rrcd()
        Exit Sub
Errore:
        ' Shows the error text and abandons the pass. Rows already updated or deleted stay
        ' changed.
        MsgBox(Err.Description)
        Resume Esci
    End Sub

    ''' <summary>
    ''' Wired to Button5.Click despite its name. Like the handlers below, it refuses users without
    ''' AB_Inserisci, then opens the named form and hides this one. The AppStarting cursor covers
    ''' the load.
    ''' </summary>
    Private Sub ACommand12_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles Button5.Click
        If Not AB_Inserisci Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        Dim frm As String = "CambiDiretti"
        LoadForm(frm, True)
        Me.Hide()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Opens its form without changing the cursor.
    ''' </summary>
    Private Sub ACommand13_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles ACommand13.Click
        If Not AB_Inserisci Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        Dim frm As String = "CambiApplicaUicSedi"
        LoadForm(frm, True)
        Me.Hide()
    End Sub

    Private Sub ACommand14_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles ACommand14.Click

        If Not AB_Inserisci Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        ' Resets Id_Scelta and NuovaApplCambi.UsaSedeI before LoadForm, so anything reading them
        ' while the form opens sees these values.
        Id_Scelta = 0
        NuovaApplCambi.UsaSedeI = False
        Dim frm As String = "CambiApplicaInforEuroSedi"
        LoadForm(frm, True)
        Me.Hide()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub ACommand15_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles ACommand15.Click
        If Not AB_Inserisci Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        Dim frm As String = "Cambi_ApplicaUic"
        LoadForm(frm, True)
        Me.Hide()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub ACommand16_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles ACommand16.Click
        If Not AB_Inserisci Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        Dim frm As String = "CambiApplicaInforEuroStati"
        LoadForm(frm, True)
        Me.Hide()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub ACommand2_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles ACommand2.Click
        If Not AB_Inserisci Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        Dim frm As String = "Cambi_applica"
        LoadForm(frm, True)
        Me.Hide()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub ACommand7_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles ACommand7.Click
        If Not AB_Inserisci Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        Dim frm As String = "Cambi_ApplicaInforEuro"
        LoadForm(frm, True)
        Me.Hide()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub ACommand8_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles ACommand8.Click
        If Not AB_Inserisci Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        Dim frm As String = "Cambi_ApplicaMediaInforEuro"
        LoadForm(frm, True)
        Me.Hide()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub ACommand9_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles ACommand9.Click
        If Not AB_Inserisci Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        Dim frm As String = "CambiApplicaUicStati"
        LoadForm(frm, True)
        Me.Hide()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub Button13_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles Button13.Click
        If Not AB_Inserisci Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        Dim frm As String = "CambiReportApplica"
        LoadForm(frm, True)
        Me.Hide()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub Button1_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles Button1.Click
        If Not AB_Inserisci Then
            MsgBox(S_NonAutorizzato())
            Exit Sub
        End If
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        Dim frm As String = "CambiaIsoValuta"
        LoadForm(frm, True)
        Me.Hide()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub ACommand19_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles ACommand19.Click
        ' No permission check here. On Error Resume Next ignores failures of both calls, so the
        ' cursor is always restored.
        On Error Resume Next
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        E_UpdateDataFattura()
        ' The stored procedure name is built from the current NomeContabilità value.
        EseguiSqlComm("Sp_Rate_" & NomeContabilità)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

End Class
