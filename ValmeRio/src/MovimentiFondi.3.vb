' Pairs each unticked positive deposit of the selected project with an unticked withdrawal of
' exactly the same amount, dated the same day or later, across the same set of accounts, and ticks
' both rows by setting Spunta to -1. The outer recordset rrcd0 holds the deposits; for each of
' them the inner recordset rrcd1 is reopened with a fresh query. Both share the form-level sql
' string and the connection cn, and ControllaMovimenti ends by calling Close_rrcd and then
' RidimensionaCBL. The other routines resize the grids with the form, fill the combo texts at
' load, and drive 45 check boxes by an index from 0 to 44.
Option Strict Off
Option Explicit On

Imports ADODB
#Disable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi di codice
Partial Friend Class MovimentiFondi
    Inherits System.Windows.Forms.Form
#Enable Warning BC42105 ' Function non restituisce un valore su tutti i percorsi di codice

    ''' <summary>
    ''' Deposits are taken in date order, larger amounts first within a day. Each one gets at most
    ''' one withdrawal, the earliest matching one. A ticked withdrawal falls out of every later
    ''' inner query, because that query also requires Spunta to be 0 or null. So a withdrawal is
    ''' never paired with two deposits.
    ''' </summary>
    Private Sub ControllaMovimenti()

        ' With no project chosen nothing is queried, and the progress bar and grids are left
        ' untouched.
        If IsNothing.IsNt(C_Progetto) Then Exit Sub

        sql = "SELECT P.IDTransazione,"
        sql = sql & vbCrLf & " P.EuroDepositi,"
        sql = sql & vbCrLf & " P.IdProgettorendiconto,"
        sql = sql & vbCrLf & " P.Spunta,"
        sql = sql & vbCrLf & " P.DataTransazione"

        sql = sql & vbCrLf & " FROM " & NomeContabilità & "  AS P"

        sql = sql & vbCrLf & " WHERE "

        sql = sql & vbCrLf & "   ("
        ' F_ContoInvii is always part of the account filter; each other account is OR-ed in only
        ' when it is not nothing. For example, with only F_ContoTransfers also set, the filter
        ' reads (idconto = first or idconto = second).
        sql = sql & vbCrLf & " p.idconto = " & F_ContoInvii()
        If Not IsNothing.IsNt(F_ContoTransfers()) Then
            sql = sql & vbCrLf & " or  p.idconto = " & F_ContoTransfers()
        End If
        If Not IsNothing.IsNt(F_ContoTransfersDaLoco()) Then
            sql = sql & vbCrLf & " or  p.idconto = " & F_ContoTransfersDaLoco()
        End If
        If Not IsNothing.IsNt(F_ContoInviiDaloco()) Then
            sql = sql & vbCrLf & " or  p.idconto = " & F_ContoInviiDaloco()
        End If
        If Not IsNothing.IsNt(F_ContoInviiTraloco()) Then
            sql = sql & vbCrLf & " or  p.idconto = " & F_ContoInviiTraloco()
        End If
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " and  "
        sql = sql & vbCrLf & " p.idprogettorendiconto = " & C_Progetto
        sql = sql & vbCrLf & " and  "
        ' Only deposits above zero are candidates; a null Spunta counts as unticked, the same as
        ' 0.
        sql = sql & vbCrLf & " p.EuroDepositi >0 "
        sql = sql & vbCrLf & " and  "
        sql = sql & vbCrLf & " (p.spunta = 0 or p.spunta is null)"

        sql = sql & vbCrLf & " ORDER BY P.DataTransazione, P.EuroDepositi desc "


        ' A keyset cursor with pessimistic locking lets the Update calls further down write Spunta
        ' back to the row under the cursor.
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' An empty result closes the recordsets and returns before the progress bar is shown and
        ' before RidimensionaCBL runs.
        If rrcd0.EOF Then
            Call Close_rrcd()
            Exit Sub
        End If

        If rrcd0.EOF Then
            Call Close_rrcd()
            Exit Sub
        End If

        ' Moving to the last record before reading RecordCount lets the cursor reach the end, so
        ' the count covers every row; the cursor is then moved back to the first row.
        rrcd0.MoveLast()

        Dim passo As Decimal = 0
        Dim progressbarimpaziente As Decimal = 0
        ' The bar grows by this step once per deposit. For example, with Maximum 100 and 40
        ' deposits the step is 2.5.
        passo = CDec(ProgressBar1.Maximum / rrcd0.RecordCount)

        rrcd0.MoveFirst()
        ProgressBar1.Visible = True
        ProgressBar1.Value = CInt(progressbarimpaziente)

        rrcd0.MoveFirst()
        Do While rrcd0.EOF = False

            ' The inner query repeats the same account, project and unticked filters, this time
            ' over withdrawals.
            sql = "SELECT P.IDTransazione,"
            sql = sql & vbCrLf & " P.EuroPrelievi,"
            sql = sql & vbCrLf & " P.IdProgettorendiconto,"
            sql = sql & vbCrLf & " P.Spunta,"
            sql = sql & vbCrLf & " P.DataTransazione"

            sql = sql & vbCrLf & " FROM " & NomeContabilità & "  AS P"


            sql = sql & vbCrLf & " WHERE "

            sql = sql & vbCrLf & "   ("
            sql = sql & vbCrLf & " p.idconto = " & F_ContoInvii()
            If Not IsNothing.IsNt(F_ContoTransfers()) Then
                sql = sql & vbCrLf & " or  p.idconto = " & F_ContoTransfers()
            End If
            If Not IsNothing.IsNt(F_ContoTransfersDaLoco()) Then
                sql = sql & vbCrLf & " or  p.idconto = " & F_ContoTransfersDaLoco()
            End If
            If Not IsNothing.IsNt(F_ContoInviiDaloco()) Then
                sql = sql & vbCrLf & " or  p.idconto = " & F_ContoInviiDaloco()
            End If
            If Not IsNothing.IsNt(F_ContoInviiTraloco()) Then
                sql = sql & vbCrLf & " or  p.idconto = " & F_ContoInviiTraloco()
            End If
            sql = sql & vbCrLf & ")"
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " p.idprogettorendiconto = " & C_Progetto
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " (p.spunta = 0 or p.spunta is null)"
            sql = sql & vbCrLf & " and  "

            ' The amount passes through a string because the locale may write the decimal part
            ' with a comma. Replacing it with a dot keeps the SQL literal valid, so 1234,50
            ' becomes 1234.50.
            Stringa = rrcd0.Fields("eurodepositi").Value
            Stringa = Replace(Stringa, ",", ".")

            sql = sql & vbCrLf & " (P.EuroPrelievi = " & Stringa & ")"
            sql = sql & vbCrLf & " and  "

            ' The two conditions together mean "same date or later": a withdrawal dated before the
            ' deposit never matches it.
            sql = sql & vbCrLf & " (P.DataTransazione = " & StringaData(rrcd0.Fields("dataTransazione").Value)
            sql = sql & vbCrLf & " or  "
            sql = sql & vbCrLf & " P.DataTransazione > " & StringaData(rrcd0.Fields("dataTransazione").Value) & ")"

            ' The earliest matching withdrawal comes first, and only that first row gets ticked
            ' below.
            sql = sql & vbCrLf & " ORDER BY P.DataTransazione, P.EuroPrelievi "


            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            ' Both sides are ticked only when a match exists, and the withdrawal is written before
            ' the deposit; an unmatched deposit stays unticked for a later run.
            If rrcd1.EOF = False Then
                With rrcd1
                    .Fields("Spunta").Value = -1
                    .Update()
                End With

                With rrcd0
                    .Fields("Spunta").Value = -1
                    .Update()
                End With
            End If

            ' rrcd1 must be closed on every pass, because the next deposit reopens it with a
            ' different query.
            rrcd1.Close()
            ' The step is added only while the sum stays below Maximum, so Value never goes past
            ' the bar's limit. With step 2.5 and 40 deposits the total stops at 97.5, which CInt
            ' shows as 98.
            If progressbarimpaziente + passo < ProgressBar1.Maximum Then
                progressbarimpaziente += passo
            End If
            ProgressBar1.Value = CInt(progressbarimpaziente)
            rrcd0.MoveNext()

        Loop

        ' After the loop every recordset is closed before RidimensionaCBL is called.
        Call Close_rrcd()
        Call RidimensionaCBL()

    End Sub

    ''' <summary>
    ''' Errors while resizing are ignored, so any failing assignment is skipped and the rest still
    ''' run. Each grid keeps a margin of 28 in width and 350 in height. For example, a form of 1000
    ''' by 800 gives grids of 972 by 450.
    ''' </summary>
    Private Sub MovimentiFondi_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        On Error Resume Next
        ' Only X, Y and Width are applied here, so the label moves to the top-left corner and
        ' spans the form while keeping its height.
        Label21.SetBounds(0, 0, Me.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)
        ' largo is read from the grid width before the grids are resized below, less the form
        ' width recorded at first load.
        largo = DataGridCBL.Width
        largo -= largoInizio
        Alto = Me.Height

        DataGridCBL.Width = Me.Width - 28
        DataGridCBL.Height = Me.Height - 350
        DataGridCBL2.Width = Me.Width - 28
        DataGridCBL2.Height = Me.Height - 350
        DataGridCBL3.Width = Me.Width - 28
        DataGridCBL3.Height = Me.Height - 350
        DataGridCBL4.Width = Me.Width - 28
        DataGridCBL4.Height = Me.Height - 350
        Label21.Width = Me.Width
    End Sub

    ''' <summary>
    ''' The starting width is stored only the first time, when largoInizio is still nothing; the
    ''' starting height is overwritten on every call. Translation and CaricaCBL run before error
    ''' trapping is turned on, so their failures are still raised.
    ''' </summary>
    Private Sub FormCaricata()
        If IsNothing.IsNt(largoInizio) Then
            largoInizio = Me.Width
        End If
        AltoInizio = Me.Height

        TraduciFormMovimentiFondi()

        CaricaCBL()

        ' From here on, a failing lookup leaves its combo as it is and the following lines still
        ' run.
        On Error Resume Next

        ' The combos are cleared first, so a failed lookup leaves an empty box instead of text
        ' from an earlier load.
        DataCombo1.Text = ""
        DataCombo2.Text = ""
        DataSedeAmm.Text = ""
        DCValute.Text = ""

        ' Each combo shows the descriptive field of the row whose key equals the matching
        ' form-level value: project, company seat, administrative seat and currency.
        DataCombo1.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        DataCombo2.Text = CaricaValore("ElencoSedi", "Città", "idSede", C_SedeComp)
        DataSedeAmm.Text = CaricaValore("ElencoSedi", "Città", "idSede", C_SedeAmm)
        DCValute.Text = CaricaValore("Valute", "Descrizione", "id", C_Valuta)

    End Sub

    ''' <summary>
    ''' The index maps to the boxes in two runs: 0 to 22 tick CheckCBL77 to CheckCBL99, and 23 to 44
    ''' tick CheckCBL46 to CheckCBL67. Any other index changes nothing. A CheckState of 1 is
    ''' Checked.
    ''' </summary>
    Private Sub CaricaCBLCheckCBL(ByVal II As Integer)

        Select Case II
            Case 0
                CheckCBL77.CheckState = 1
            Case 1
                CheckCBL78.CheckState = 1
            Case 2
                CheckCBL79.CheckState = 1
            Case 3
                CheckCBL80.CheckState = 1
            Case 4
                CheckCBL81.CheckState = 1
            Case 5
                CheckCBL82.CheckState = 1
            Case 6
                CheckCBL83.CheckState = 1
            Case 7
                CheckCBL84.CheckState = 1
            Case 8
                CheckCBL85.CheckState = 1
            Case 9
                CheckCBL86.CheckState = 1
            Case 10
                CheckCBL87.CheckState = 1
            Case 11
                CheckCBL88.CheckState = 1
            Case 12
                CheckCBL89.CheckState = 1
            Case 13
                CheckCBL90.CheckState = 1
            Case 14
                CheckCBL91.CheckState = 1
            Case 15
                CheckCBL92.CheckState = 1
            Case 16
                CheckCBL93.CheckState = 1
            Case 17
                CheckCBL94.CheckState = 1
            Case 18
                CheckCBL95.CheckState = 1
            Case 19
                CheckCBL96.CheckState = 1
            Case 20
                CheckCBL97.CheckState = 1
            Case 21
                CheckCBL98.CheckState = 1
            Case 22
                CheckCBL99.CheckState = 1
            Case 23
                CheckCBL46.CheckState = 1
            Case 24
                CheckCBL47.CheckState = 1
            Case 25
                CheckCBL48.CheckState = 1
            Case 26
                CheckCBL49.CheckState = 1
            Case 27
                CheckCBL50.CheckState = 1
            Case 28
                CheckCBL51.CheckState = 1
            Case 29
                CheckCBL52.CheckState = 1
            Case 30
                CheckCBL53.CheckState = 1
            Case 31
                CheckCBL54.CheckState = 1
            Case 32
                CheckCBL55.CheckState = 1
            Case 33
                CheckCBL56.CheckState = 1
            Case 34
                CheckCBL57.CheckState = 1
            Case 35
                CheckCBL58.CheckState = 1
            Case 36
                CheckCBL59.CheckState = 1
            Case 37
                CheckCBL60.CheckState = 1
            Case 38
                CheckCBL61.CheckState = 1
            Case 39
                CheckCBL62.CheckState = 1
            Case 40
                CheckCBL63.CheckState = 1
            Case 41
                CheckCBL64.CheckState = 1
            Case 42
                CheckCBL65.CheckState = 1
            Case 43
                CheckCBL66.CheckState = 1
            Case 44
                CheckCBL67.CheckState = 1

        End Select
    End Sub

    ''' <summary>
    ''' The same index mapping is used as in CaricaCBLCheckCBL, for example index 23 is CheckCBL46.
    ''' The first Select sets the caption and the second enables the same box, so a labelled box is
    ''' always enabled. An index outside 0 to 44 does nothing.
    ''' </summary>
    Private Sub CaricaCBLLabelCBL(ByVal II As Integer, ByVal Testo As String)

        Select Case II
            Case 0
                CheckCBL77.Text = Testo
            Case 1
                CheckCBL78.Text = Testo
            Case 2
                CheckCBL79.Text = Testo
            Case 3
                CheckCBL80.Text = Testo
            Case 4
                CheckCBL81.Text = Testo
            Case 5
                CheckCBL82.Text = Testo
            Case 6
                CheckCBL83.Text = Testo
            Case 7
                CheckCBL84.Text = Testo
            Case 8
                CheckCBL85.Text = Testo
            Case 9
                CheckCBL86.Text = Testo
            Case 10
                CheckCBL87.Text = Testo
            Case 11
                CheckCBL88.Text = Testo
            Case 12
                CheckCBL89.Text = Testo
            Case 13
                CheckCBL90.Text = Testo
            Case 14
                CheckCBL91.Text = Testo
            Case 15
                CheckCBL92.Text = Testo
            Case 16
                CheckCBL93.Text = Testo
            Case 17
                CheckCBL94.Text = Testo
            Case 18
                CheckCBL95.Text = Testo
            Case 19
                CheckCBL96.Text = Testo
            Case 20
                CheckCBL97.Text = Testo
            Case 21
                CheckCBL98.Text = Testo
            Case 22
                CheckCBL99.Text = Testo
            Case 23
                CheckCBL46.Text = Testo
            Case 24
                CheckCBL47.Text = Testo
            Case 25
                CheckCBL48.Text = Testo
            Case 26
                CheckCBL49.Text = Testo
            Case 27
                CheckCBL50.Text = Testo
            Case 28
                CheckCBL51.Text = Testo
            Case 29
                CheckCBL52.Text = Testo
            Case 30
                CheckCBL53.Text = Testo
            Case 31
                CheckCBL54.Text = Testo
            Case 32
                CheckCBL55.Text = Testo
            Case 33
                CheckCBL56.Text = Testo
            Case 34
                CheckCBL57.Text = Testo
            Case 35
                CheckCBL58.Text = Testo
            Case 36
                CheckCBL59.Text = Testo
            Case 37
                CheckCBL60.Text = Testo
            Case 38
                CheckCBL61.Text = Testo
            Case 39
                CheckCBL62.Text = Testo
            Case 40
                CheckCBL63.Text = Testo
            Case 41
                CheckCBL64.Text = Testo
            Case 42
                CheckCBL65.Text = Testo
            Case 43
                CheckCBL66.Text = Testo
            Case 44
                CheckCBL67.Text = Testo
        End Select

        Select Case II
            Case 0
                CheckCBL77.Enabled = True
            Case 1
                CheckCBL78.Enabled = True
            Case 2
                CheckCBL79.Enabled = True
            Case 3
                CheckCBL80.Enabled = True
            Case 4
                CheckCBL81.Enabled = True
            Case 5
                CheckCBL82.Enabled = True
            Case 6
                CheckCBL83.Enabled = True
            Case 7
                CheckCBL84.Enabled = True
            Case 8
                CheckCBL85.Enabled = True
            Case 9
                CheckCBL86.Enabled = True
            Case 10
                CheckCBL87.Enabled = True
            Case 11
                CheckCBL88.Enabled = True
            Case 12
                CheckCBL89.Enabled = True
            Case 13
                CheckCBL90.Enabled = True
            Case 14
                CheckCBL91.Enabled = True
            Case 15
                CheckCBL92.Enabled = True
            Case 16
                CheckCBL93.Enabled = True
            Case 17
                CheckCBL94.Enabled = True
            Case 18
                CheckCBL95.Enabled = True
            Case 19
                CheckCBL96.Enabled = True
            Case 20
                CheckCBL97.Enabled = True
            Case 21
                CheckCBL98.Enabled = True
            Case 22
                CheckCBL99.Enabled = True
            Case 23
                CheckCBL46.Enabled = True
            Case 24
                CheckCBL47.Enabled = True
            Case 25
                CheckCBL48.Enabled = True
            Case 26
                CheckCBL49.Enabled = True
            Case 27
                CheckCBL50.Enabled = True
            Case 28
                CheckCBL51.Enabled = True
            Case 29
                CheckCBL52.Enabled = True
            Case 30
                CheckCBL53.Enabled = True
            Case 31
                CheckCBL54.Enabled = True
            Case 32
                CheckCBL55.Enabled = True
            Case 33
                CheckCBL56.Enabled = True
            Case 34
                CheckCBL57.Enabled = True
            Case 35
                CheckCBL58.Enabled = True
            Case 36
                CheckCBL59.Enabled = True
            Case 37
                CheckCBL60.Enabled = True
            Case 38
                CheckCBL61.Enabled = True
            Case 39
                CheckCBL62.Enabled = True
            Case 40
                CheckCBL63.Enabled = True
            Case 41
                CheckCBL64.Enabled = True
            Case 42
                CheckCBL65.Enabled = True
            Case 43
                CheckCBL66.Enabled = True
            Case 44
                CheckCBL67.Enabled = True
        End Select
    End Sub

    ''' <summary>
    ''' Unticks all 45 boxes of the index mapping, leaving their captions and Enabled state as they
    ''' were.
    ''' </summary>
    Private Sub AzzeraCBLCheck()
        CheckCBL77.CheckState = 0
        CheckCBL78.CheckState = 0
        CheckCBL79.CheckState = 0
        CheckCBL80.CheckState = 0
        CheckCBL81.CheckState = 0
        CheckCBL82.CheckState = 0
        CheckCBL83.CheckState = 0
        CheckCBL84.CheckState = 0
        CheckCBL85.CheckState = 0
        CheckCBL86.CheckState = 0
        CheckCBL87.CheckState = 0
        CheckCBL88.CheckState = 0
        CheckCBL89.CheckState = 0
        CheckCBL90.CheckState = 0
        CheckCBL91.CheckState = 0
        CheckCBL92.CheckState = 0
        CheckCBL93.CheckState = 0
        CheckCBL94.CheckState = 0
        CheckCBL95.CheckState = 0
        CheckCBL96.CheckState = 0
        CheckCBL97.CheckState = 0
        CheckCBL98.CheckState = 0
        CheckCBL99.CheckState = 0
        CheckCBL46.CheckState = 0
        CheckCBL47.CheckState = 0
        CheckCBL48.CheckState = 0
        CheckCBL49.CheckState = 0
        CheckCBL50.CheckState = 0
        CheckCBL51.CheckState = 0
        CheckCBL52.CheckState = 0
        CheckCBL53.CheckState = 0
        CheckCBL54.CheckState = 0
        CheckCBL55.CheckState = 0
        CheckCBL56.CheckState = 0
        CheckCBL57.CheckState = 0
        CheckCBL58.CheckState = 0
        CheckCBL59.CheckState = 0
        CheckCBL60.CheckState = 0
        CheckCBL61.CheckState = 0
        CheckCBL62.CheckState = 0
        CheckCBL63.CheckState = 0
        CheckCBL64.CheckState = 0
        CheckCBL65.CheckState = 0
        CheckCBL66.CheckState = 0
        CheckCBL67.CheckState = 0
    End Sub

End Class
