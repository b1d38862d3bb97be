' Lets the user delete a budget line from the temporary table named TempLggBusta followed by
' NomePc, and enter and check the two dates that unlock the rest of the form. A budget line is
' handled as a pair of rows sharing one IdProg, one with Ordine 1 and one with Ordine 2. Deleting
' a line moves its amounts into another line and then renumbers IdProg so the numbering has no
' gap. The row to delete comes from the shared C_riga and C_Conto values and from the grid's
' current row. The date handlers run in focus order: Enter in BPNData moves focus to BPNDataBusta,
' whose Enter handler checks BPNData again, and Enter in BPNDataBusta enables BPNFrame2 and the
' grid.
#Region "Imports"
Imports System.Windows.Forms
Imports ValmeRio.ModuliUniversali
#End Region
Partial Friend Class BustePagaHQCorr
	Inherits System.Windows.Forms.Form
#Region "Code"

    ''' <summary>
    ''' Deletes the budget line identified by C_riga after the user confirms. The deleted line's
    ''' ImportoDepositi, ImportoPrelievi, EuroDepositi, EuroPrelievi and PercOneri are added onto a
    ''' remaining line first. That line is IdProg 1 when a later line is deleted, or the next line
    ''' when IdProg 1 itself is deleted. The balance is recalculated at the end.
    ''' </summary>
    Private Sub BPNCommand3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPNCommand3.Click
        Dim Sql As String

        If MsgBox(S_SicuroCancella, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then

            ' Only grid rows whose IdTipoR is 99 may be deleted. Any other row resets the shared
            ' C_Conto and C_riga to 0 and leaves the method before anything is changed.
            If Not DGBustaPaga.Rows(DGBustaPaga.CurrentRow.Index).Cells("IdTipoR").Value = 99 Then
                MsgBox("Si possono modificare solo le Budget Lines Degli Oneri !!!" & vbCrLf +
                "Non sarà possibile aggiungere nuove Budget Lines.")

                C_Conto = 0
                C_riga = 0

                Exit Sub
            End If

            ' A line is removed only when F_NBlines() returns 2 or more. Otherwise the user is
            ' told to correct the line instead.
            If F_NBlines() < 2 Then
                MsgBox("Non è possibile cancellare, correggi la Budget Line")
            Else

                'cancella riga scelta all'iterno di tempLggBusta

                If Not IsNothing.IsNt(C_riga) Then


                    ' rrcd0 is opened on the row whose IdTransazione equals C_riga. Its IdProg
                    ' identifies the line, and its amounts are what get merged.
                    sql = "Select * from TempLggBusta" & NomePc
                    sql = sql & vbCrLf & "WHERE IdTransazione =" & C_riga

                    ' An ADO recordset that is still open cannot be opened again, so any earlier
                    ' query on rrcd0 is closed first.
                    If rrcd0.State = 1 Then rrcd0.Close()
                    rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                    ' If no row matches C_riga, nothing is changed, but the clearing and
                    ' recalculation at the end still run.
                    If Not rrcd0.EOF Then
                        Dim cod1 As Double

                        ' cod1 keeps the line's IdProg because rrcd0 is closed before the SQL
                        ' statements that still need this value.
                        cod1 = rrcd0.Fields("IdProg").Value


                        If rrcd0.Fields("IdProg").Value > 1 Then

                            sql = "Select * from TempLggBusta" & NomePc
                            sql += vbCrLf & "WHERE Ordine = 1"
                            sql += vbCrLf & "AND IdProg = 1"


                            If rrcd1.State = 1 Then rrcd1.Close()
                            rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                            rrcd1.Fields("ImportoDepositi").Value += rrcd0.Fields("ImportoDepositi").Value
                            rrcd1.Fields("ImportoPrelievi").Value += rrcd0.Fields("ImportoPrelievi").Value
                            rrcd1.Fields("EuroDepositi").Value += rrcd0.Fields("EuroDepositi").Value
                            rrcd1.Fields("EuroPrelievi").Value += rrcd0.Fields("EuroPrelievi").Value
                            rrcd1.Fields("PercOneri").Value += rrcd0.Fields("PercOneri").Value

                            rrcd1.Update()
                            rrcd1.Close()

                            ' Both recordsets are closed before the set-based statements below run
                            ' against the same table.
                            rrcd0.Close()


                            'aggiorna le altre righe
                            sql = "UPDATE TempLggBusta" & NomePc
                            sql += vbCrLf & "SET ImportoDepositi = ImportoDepositi +"
                            sql += vbCrLf & "(SELECT ImportoDepositi From TempLggBusta" & NomePc & " P"
                            sql += vbCrLf & "where Ordine = 2"
                            sql += vbCrLf & "AND  IdProg = " & cod1 & ")"
                            sql += vbCrLf & "where Ordine = 2"
                            sql += vbCrLf & "AND  IdProg = 1"

                            cn.Execute(sql)

                            sql = "UPDATE TempLggBusta" & NomePc
                            sql += vbCrLf & "SET ImportoPrelievi = ImportoPrelievi +"
                            sql += vbCrLf & "(SELECT ImportoPrelievi From TempLggBusta" & NomePc & " P"
                            sql += vbCrLf & "where Ordine = 2"
                            sql += vbCrLf & "AND  IdProg = " & cod1 & ")"
                            sql += vbCrLf & "where Ordine = 2"
                            sql += vbCrLf & "AND  IdProg = 1"

                            cn.Execute(sql)

                            sql = "UPDATE TempLggBusta" & NomePc
                            sql += vbCrLf & "SET EuroDepositi = EuroDepositi +"
                            sql += vbCrLf & "(SELECT EuroDepositi From TempLggBusta" & NomePc & " P"
                            sql += vbCrLf & "where Ordine = 2"
                            sql += vbCrLf & "AND  IdProg = " & cod1 & ")"
                            sql += vbCrLf & "where Ordine = 2"
                            sql += vbCrLf & "AND  IdProg = 1"

                            cn.Execute(sql)

                            sql = "UPDATE TempLggBusta" & NomePc
                            sql += vbCrLf & "SET EuroPrelievi = EuroPrelievi +"
                            sql += vbCrLf & "(SELECT EuroPrelievi From TempLggBusta" & NomePc & " P"
                            sql += vbCrLf & "where Ordine = 2"
                            sql += vbCrLf & "AND  IdProg = " & cod1 & ")"
                            sql += vbCrLf & "where Ordine = 2"
                            sql += vbCrLf & "AND  IdProg = 1"

                            cn.Execute(sql)

                            sql = "UPDATE TempLggBusta" & NomePc
                            sql += vbCrLf & "SET PercOneri = PercOneri +"
                            sql += vbCrLf & "(SELECT PercOneri From TempLggBusta" & NomePc & " P"
                            sql += vbCrLf & "where Ordine = 2"
                            sql += vbCrLf & "AND  IdProg = " & cod1 & ")"
                            sql += vbCrLf & "where Ordine = 2"
                            sql += vbCrLf & "AND  IdProg = 1"
                            sql += vbCrLf & "AND NOT (SELECT PercOneri From TempLggBusta" & NomePc & " P"
                            sql += vbCrLf & "where Ordine = 2"
                            sql += vbCrLf & "AND  IdProg = " & cod1 & ") IS NULL"
                            cn.Execute(sql)


                            'cancella dal database la riga cod1
                            sql = "delete  from TempLggBusta" & NomePc & " where IdConto=" & C_Conto & " and Ordine between 1 and 2 AND IdProg =" & cod1
                            ' Removes both the Ordine 1 and Ordine 2 rows of line cod1, limited to
                            ' the account held in C_Conto.
                            cn.Execute(sql)

                            'aggiorna le righe rimanenti scalando di uno le IdProg
                            sql = "UPDATE TempLggBusta" & NomePc & " SET IdProg = IdProg -1  "
                            sql += vbCrLf & "where Ordine between 1 and 2"
                            sql += vbCrLf & "AND IdProg > " & cod1
                            cn.Execute(sql)


                        Else


                            sql = "Select * from TempLggBusta" & NomePc
                            sql += vbCrLf & "WHERE Ordine = 1 "
                            sql += vbCrLf & "AND IdProg > 1"
                            sql += vbCrLf & "ORDER By IdProg "
                            If rrcd1.State = 1 Then rrcd1.Close()
                            rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


                            rrcd1.Fields("ImportoDepositi").Value += rrcd0.Fields("ImportoDepositi").Value
                            rrcd1.Fields("ImportoPrelievi").Value += rrcd0.Fields("ImportoPrelievi").Value
                            rrcd1.Fields("EuroDepositi").Value += rrcd0.Fields("EuroDepositi").Value
                            rrcd1.Fields("EuroPrelievi").Value += rrcd0.Fields("EuroPrelievi").Value
                            rrcd1.Fields("PercOneri").Value += rrcd0.Fields("PercOneri").Value

                            rrcd1.Update()
                            rrcd1.Close()

                            rrcd0.Close()

                            'aggiorna le righe rimanenti scalando di uno le IdProg
                            sql = "UPDATE TempLggBusta" & NomePc & " SET IdProg = IdProg -1  where Ordine between 1 and 2"
                            cn.Execute(sql)


                            'aggiorna le altre righe

                            sql = "UPDATE TempLggBusta" & NomePc
                            ' Same column-by-column merge of Ordine 2 values as in the other
                            ' branch, now from IdProg 0 into IdProg 1.
                            sql += vbCrLf & "SET ImportoDepositi = ImportoDepositi +"
                            sql += vbCrLf & "(SELECT ImportoDepositi From TempLggBusta" & NomePc & " P"
                            sql += vbCrLf & "where Ordine = 2"
                            sql += vbCrLf & "AND  IdProg = 0)"
                            sql += vbCrLf & "where Ordine = 2"
                            sql += vbCrLf & "AND  IdProg = 1"

                            cn.Execute(sql)

                            sql = "UPDATE TempLggBusta" & NomePc
                            sql += vbCrLf & "SET ImportoPrelievi = ImportoPrelievi +"
                            sql += vbCrLf & "(SELECT ImportoPrelievi From TempLggBusta" & NomePc & " P"
                            sql += vbCrLf & "where Ordine = 2"
                            sql += vbCrLf & "AND  IdProg = 0)"
                            sql += vbCrLf & "where Ordine = 2"
                            sql += vbCrLf & "AND  IdProg = 1"

                            cn.Execute(sql)

                            sql = "UPDATE TempLggBusta" & NomePc
                            sql += vbCrLf & "SET EuroDepositi = EuroDepositi +"
                            sql += vbCrLf & "(SELECT EuroDepositi From TempLggBusta" & NomePc & " P"
                            sql += vbCrLf & "where Ordine = 2"
                            sql += vbCrLf & "AND  IdProg = 0)"
                            sql += vbCrLf & "where Ordine = 2"
                            sql += vbCrLf & "AND  IdProg = 1"

                            cn.Execute(sql)

                            sql = "UPDATE TempLggBusta" & NomePc
                            sql += vbCrLf & "SET EuroPrelievi = EuroPrelievi +"
                            sql += vbCrLf & "(SELECT EuroPrelievi From TempLggBusta" & NomePc & " P"
                            sql += vbCrLf & "where Ordine = 2"
                            sql += vbCrLf & "AND  IdProg = 0)"
                            sql += vbCrLf & "where Ordine = 2"
                            sql += vbCrLf & "AND  IdProg = 1"

                            cn.Execute(sql)

                            sql = "UPDATE TempLggBusta" & NomePc
                            sql += vbCrLf & "SET PercOneri = PercOneri +"
                            sql += vbCrLf & "(SELECT PercOneri From TempLggBusta" & NomePc & " P"
                            sql += vbCrLf & "where Ordine = 2"
                            sql += vbCrLf & "AND  IdProg = 0)"
                            sql += vbCrLf & "where Ordine = 2"
                            sql += vbCrLf & "AND  IdProg = 1"
                            ' As above, a NULL PercOneri on IdProg 0 leaves the target's PercOneri
                            ' unchanged instead of making it NULL.
                            sql += vbCrLf & "AND NOT (SELECT PercOneri From TempLggBusta" & NomePc & " P"
                            sql += vbCrLf & "where Ordine = 2"
                            sql += vbCrLf & "AND  IdProg = 0) IS NULL"
                            cn.Execute(sql)

                            'cancella dal database la riga IdProg = 0
                            sql = "delete  from TempLggBusta" & NomePc & " where IdProg = 0 and Ordine between 1 and 2"
                            ' Removing IdProg 0 leaves the lines numbered from 1 again: 0, 1, 2
                            ' before this statement become 1, 2.
                            cn.Execute(sql)


                        End If
                    End If

                    BPNDCBItem.Text = ""

                    ' From here to the end of the method any runtime error is skipped, so a
                    ' failure in BPNRidimensiona or BPNCalcola_balance is not shown to the user.
                    On Error Resume Next

                    BPNRidimensiona()
                    BPNCalcola_balance()

                End If



            End If

        End If


    End Sub
    ''' <summary>
    ''' Resets the shared Id_Fornitore and C_SedeCompetenza to 0, then closes the form; errors
    ''' during these steps are ignored.
    ''' </summary>
    Private Sub BPNCommand4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPNCommand4.Click
        On Error Resume Next

        Id_Fornitore = 0
        C_SedeCompetenza = 0
        Me.Close()

    End Sub
#Region "DATA"
    ''' <summary>
    ''' Selects the whole date on entry so typing replaces it rather than inserting into it.
    ''' </summary>
    Private Sub BPNData_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPNData.Enter

        With BPNData
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With

    End Sub

    ''' <summary>
    ''' Handles Enter in the BPNData box. Formatta_data returns the reformatted text in Datam and
    ''' the result of the check in data_ok. An invalid date is reselected so the user can type it
    ''' again.
    ''' </summary>
    Private Sub BPNData_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPNData.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        Dim data_ok As Boolean

        If KeyAscii = 13 Then
            ' Marking the key as handled stops the Enter keystroke from reaching the text box.
            eventArgs.Handled = True

            Dim Datam As String
            Datam = BPNData.Text
            Formatta_data(Datam, data_ok)

            If data_ok = False Then
                With BPNData
                    .SelectionStart = 0
                    .SelectionLength = Len(.Text)
                End With
                Exit Sub
            Else
                BPNData.Text = Datam

                ' When IsNothing.IsNt is true for BPNDataBusta's text, that box is filled with the
                ' same date.
                If IsNothing.IsNt(BPNDataBusta.Text) Then BPNDataBusta.Text = Datam

                If Not IsNothing.IsNt(C_ProgettoRendiconto) Then
                    ' ControllaDate is consulted only when IsNothing.IsNt is false for
                    ' C_ProgettoRendiconto. A rejected pair of dates keeps focus in BPNData.
                    If ControllaDate(BPNData.Text, BPNDataBusta.Text, C_ProgettoRendiconto, Id_SedeGlobale) = False Then
                        MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                        BPNData.Focus()
                        Exit Sub
                    End If
                End If

                ' Moving focus to BPNDataBusta fires BPNData_report_Enter, which checks BPNData
                ' again.
                BPNDataBusta.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs on entering BPNDataBusta and sends focus back to BPNData until BPNData holds a date
    ''' that ControllaDate accepts. BPNData is passed for both date arguments, so only that one date
    ''' is checked here.
    ''' </summary>
    Private Sub BPNData_report_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPNDataBusta.Enter

        ' Runtime errors in this handler are skipped instead of raised.
        On Error Resume Next

        If IsDate(BPNData.Text) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            BPNData.Focus()
            Exit Sub

        End If

        If ControllaDate(BPNData.Text, BPNData.Text, C_ProgettoRendiconto, Id_SedeGlobale) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Exclamation)
            BPNData.Focus()
            Exit Sub

        End If
        ' A BPNDataBusta value that is not a date, or that equals Today, is replaced by BPNData's
        ' value; Or evaluates both comparisons.
        If IsDate(BPNDataBusta.Text) = False Or BPNDataBusta.Text = Today Then
            BPNDataBusta.Text = BPNData.Text
        End If

        With BPNDataBusta
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With


    End Sub
    ''' <summary>
    ''' Handles Enter in the BPNDataBusta box. After formatting, both dates go to ControllaDate, and
    ''' a failure sends focus back to BPNData rather than to this box.
    ''' </summary>
    Private Sub BPNData_report_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPNDataBusta.KeyPress
        Dim Datam As String
        Dim KeyAscii As Short
        Dim data_ok As Boolean

        KeyAscii = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True

            Datam = BPNDataBusta.Text
            Formatta_data(Datam, data_ok)

            If data_ok = False Then
                BPNDataBusta.Focus()
                Exit Sub
            Else
                BPNDataBusta.Text = Datam

                If ControllaDate(BPNData.Text, BPNDataBusta.Text, C_ProgettoRendiconto, Id_SedeGlobale) = False Then
                    MsgBox(S_WrongDate, MsgBoxStyle.Exclamation)
                    BPNData.Focus()
                    Exit Sub

                End If


                ' DataValiditaProgetto only warns: a false result shows S_NonElDate, but the form
                ' is still unlocked below.
                If DataValiditaProgetto(CDate(BPNDataBusta.Text), C_ProgettoRendiconto) = False Then
                    MsgBox(S_NonElDate, MsgBoxStyle.Exclamation)
                End If


                ' BPNFrame2 is enabled and DGBustaPaga shown only after BPNDataBusta has passed
                ' Formatta_data and ControllaDate; focus then moves to BPNDipendente.
                BPNFrame2.Enabled = True
                DGBustaPaga.Visible = True

                BPNDipendente.Focus()
            End If
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
#End Region
#End Region
End Class
