' Manages the issue of a supplier payment batch. Resizing keeps the grids and buttons fitted to
' the form. Pressing Enter or Tab in the SIA and CBI boxes saves those codes to DatiAzienda and
' moves focus along. The issue button validates the dates, stamps them on the batch rows, prints
' the batch, builds the XML file name and calls Emissione, then moves any unpresented SEPA rows to
' a new batch number. The cancel button unblocks the schedule rows and clears the batch.
' CalcolaTotale fills both amount boxes. All of this works through shared module state: sql,
' Stringa, cn, Id_Distinta, Id_banca, P_Sepa and the rrcd recordsets.
Option Strict Off
Option Explicit On
Partial Friend Class PagamentiEmissione2
    Inherits System.Windows.Forms.Form

    Private Sub PagamentiEmissione2_Resize(ByVal sender As System.Object, ByVal E As System.EventArgs) Handles Me.Resize
        ' Any sizing step that raises an error is skipped, and the following steps still run.
        On Error Resume Next
        Label21.Width = Me.Width
        ' Height 0 is never applied because the flags omit Height, so the label stays at the
        ' top-left corner and only its width follows the form.
        Label21.SetBounds(0, 0, Me.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)

        ' The tab control keeps a 25-pixel right margin and a 50-pixel bottom margin, measured
        ' from the form's outer size.
        TabControl1.Width = Me.Width - 25 - (TabControl1.Left)
        TabControl1.Height = Me.Height - 50 - (TabControl1.Top)

        DataGrid1.Width = TabControl1.Width - 25 - DataGrid1.Left
        DataGrid1.Height = TabControl1.Height - DataGrid1.Top - 40


        ' The grid is narrowed by Command2's width so the button column at the right stays clear;
        ' DataGrid4 does the same with Button1.
        DataGrid2.Width = TabControl1.Width - 25 - DataGrid2.Left - Command2.Width
        DataGrid2.Height = TabControl1.Height - DataGrid2.Top - 40

        ProgressBar1.Width = Me.Width - 25
        DataGrid3.Width = TabControl1.Width - 25 - DataGrid3.Left
        DataGrid3.Height = TabControl1.Height - DataGrid3.Top - 40

        DataGrid4.Width = TabControl1.Width - 25 - DataGrid4.Left - Button1.Width
        DataGrid4.Height = TabControl1.Height - DataGrid4.Top - 40

        DataGridCVS.Width = TabControl1.Width - 25 - DataGridCVS.Left

        DataGridCVS.Height = TabControl1.Height - DataGridCVS.Top - 40
        Dim RF As Integer
        ' RF puts the buttons at the tab control's right edge: with the tab at 800 and Command2 at
        ' 89, RF is 681, so most buttons sit at x=692 and Command4 at x=726.
        RF = TabControl1.Width - 30 - Command2.Width
        Command2.SetBounds(RF + 11, Command2.Top, 89, 57)
        Button3.SetBounds(RF + 11, Button3.Top, 89, 57)
        Button1.SetBounds(RF + 11, Button1.Top, 89, 57)
        Command4.SetBounds(RF + 45, Command4.Top, 89, 57)
        Button2.SetBounds(RF + 11, Button2.Top, 89, 57)

    End Sub
    Private Sub C_CBI_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles C_CBI.Enter

        With C_CBI
            ' Selecting the whole text on entry lets the next keystroke replace the code.
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub C_CBI_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles C_CBI.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' 13 is Enter and 9 is Tab; marking the key as handled stops it from reaching the box.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            ' The update runs only when IsNt returns False, but focus moves on in either case.
            If IsNt(C_CBI.Text) = False Then


                Stringa = Trim(C_CBI.Text)
                C_CBI.Text = Stringa

                ' With no WHERE clause, every row of DatiAzienda is updated, and EnteCBI is forced
                ' to 'CBI'; doubling the single quotes keeps the text inside the SQL literal.
                sql = " UPDATE  DatiAzienda SET IdentificativoCBI ='" & Replace(Stringa, "'", "''") & "', EnteCBI = 'CBI'"
                cn.Execute(sql)

            End If
            IbanSwift.Focus()
        End If
    End Sub
    Private Sub C_Sia_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles C_SIA.Enter

        With C_SIA
            .Select(0, Len(.Text))

        End With
    End Sub
    Private Sub C_Sia_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles C_SIA.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True

            If IsNt(C_SIA.Text) = False Then

                Stringa = Trim(C_SIA.Text)
                C_SIA.Text = Stringa
                sql = " UPDATE  DatiAzienda SET CodiceSia ='" & Replace(Stringa, "'", "''") & "'"
                cn.Execute(sql)

            End If
            ' Focus runs in the chain SIA, then CBI, then IbanSwift.
            C_CBI.Focus()
        End If
    End Sub
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        Dim Importo As Decimal
        Dim Id_scadenzario As Double


        ' ........verifichiamo validità dati.......
        If IsNt(C_ContoBanca) = True Then Exit Sub
        If IsNt(Id_Distinta) = True Then Exit Sub
        If IsNt(ImportoEmissione.Text) = True Then Exit Sub
        ' Zero passes this check; only a negative amount stops the issue.
        If CDbl(ImportoEmissione.Text) < 0 Then Exit Sub
        ' Each date box must hold a date, otherwise focus goes back to it and nothing is written.
        If IsDate(TextBox2.Text) = False Then
            TextBox2.Focus()
            Exit Sub
        End If
        If IsNt(TextBox2.Text) = True Then

            TextBox2.Focus()
            Exit Sub
        End If
        If IsDate(TextBox1.Text) = False Then
            TextBox1.Focus()
            Exit Sub
        End If
        If IsNt(TextBox1.Text) = True Then

            TextBox1.Focus()
            Exit Sub
        End If
        ' From here on, any error shows its message and resumes at restart1, so a failure while
        ' writing the dates or printing goes straight to the folder prompt.
        On Error GoTo vbErrorHandler
        If MsgBox(S_Sicuro() & vbCrLf & "Sarà emessa la distinta di pagamento " & vbCrLf & "ed i valori saranno contabilizzati!!!", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        Close_rrcd()

        'inserite data registrazione

        If IsNt(TextBox2.Text) = False Then

            ' Only SEPA rows of this batch that are marked to issue and not yet presented get the
            ' presentation date, in both tables.
            sql = "Update FornitoriEmettiPagamenti SET DataPresentazione="
            sql = sql & StringaData(TextBox2.Text)
            sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
            sql = sql & vbCrLf & " AND Sepa=1"
            sql = sql & vbCrLf & " AND   Emetti =1 "
            sql = sql & vbCrLf & " AND   Presentata =0 "
            cn.Execute(sql)

            sql = "Update PagamentiDistintaDefinitiva  SET DataPresentazione="
            sql = sql & StringaData(TextBox2.Text)
            sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
            sql = sql & vbCrLf & " AND Sepa=1"
            sql = sql & vbCrLf & " AND   Emetti =1 "
            sql = sql & vbCrLf & " AND   Presentata =0 "
            cn.Execute(sql)

        End If
        'inserita data valuta

        If IsNt(TextBox1.Text) = False Then

            ' The value date is written only to PagamentiDistintaDefinitiva.
            sql = "Update PagamentiDistintaDefinitiva  SET DataValuta="
            sql = sql & StringaData(TextBox1.Text)
            sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
            sql = sql & vbCrLf & " AND Sepa = 1"
            sql = sql & vbCrLf & " AND   Emetti =1 "
            sql = sql & vbCrLf & " AND   Presentata =0 "

            cn.Execute(sql)
        End If


        Id_banca = C_ContoBanca
        AggiornaTassoCambio()

        StampaDistinta(Id_Distinta)


restart1:
        ' If the folder dialog returns nothing, the sub exits with no file written, although the
        ' dates and the print are already done.
        dirSelected = BrowseFolderNew(FolderBrowserDialog1)

        If IsNt(dirSelected) Then Exit Sub

        Stringa = Replace(dirSelected, "\\", "\")
        Dim OLD As String
        ' The account's ContoReport value becomes part of the file name, with its dots turned into
        ' underscores.
        OLD = CaricaValore("conti", "ContoReport", "idconto", C_ContoBanca)
        OLD = Replace(OLD, ".", "_")

        StringaDistinta = "SEPA_"
        StringaDistinta = StringaDistinta & OLD & "_"
        ' Date and time parts are not zero-padded: 5 March 2024 at 9:07:03, account "IT_01" and
        ' batch 42 give SEPA_IT_01_202435973_42.XML.
        StringaDistinta = StringaDistinta & Year(TextBox2.Text) & Month(TextBox2.Text) & Day(TextBox2.Text)
        StringaDistinta = StringaDistinta & Hour(Now)
        StringaDistinta = StringaDistinta & Minute(Now)
        StringaDistinta = StringaDistinta & Second(Now)
        StringaDistinta = StringaDistinta & "_" & Id_Distinta & ".XML"


        ' Cancel sends the user back to choose the folder again, and the name is rebuilt with the
        ' new time.
        If MsgBox("Nome Distinta:" & StringaDistinta, MsgBoxStyle.OkCancel) <> MsgBoxResult.Ok Then
            GoTo restart1
        End If

        Dim x As String
        x = dirSelected & "\" & StringaDistinta
        ProgressBar1.Visible = True
        ' Emissione receives the full folder-plus-file path.
        Emissione(x)
        ProgressBar1.Visible = False

        'Numerazione Distinta 
        'chiude distinta chiude quella emessa
        'periche abbiamo preso l'importo totale anche di quelle già emesoo
        'ora chiude quella emesa e preparata per emissione

        On Error GoTo ErroreNumerazione

        ' After the file is written, remaining SEPA rows of the batch that are still unpresented
        ' are looked up, whatever their Emetti value.
        sql = " SELECT "
        sql = sql & vbCrLf & " *"
        sql = sql & vbCrLf & " From PagamentiDistintaDefinitiva As PED "
        sql = sql & vbCrLf & "   WHERE PED.NumeroDistinta =" & Id_Distinta
        sql = sql & vbCrLf & " AND   Sepa  = 1 "
        sql = sql & vbCrLf & " AND   Presentata=0 "

        ' The check reads PagamentiDistintaDefinitiva, while the renumbering below writes to
        ' FornitoriEmettiPagamenti.
        rrcdPag.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


        ' If unpresented SEPA rows remain, they are moved from the issued batch to a new number
        ' from F_NumeroDistintaPagamento.
        If rrcdPag.EOF = False Then
            rrcdPag.Close()
            Dim DistintaPrecedente = Id_Distinta
            ' DistintaPrecedente keeps the old number so the update can find the rows it moves.
            Id_Distinta = F_NumeroDistintaPagamento()
            sql = " UPDATE "
            sql = sql & vbCrLf & "  FornitoriEmettiPagamenti Set NumeroDistinta= " & Id_Distinta
            sql = sql & vbCrLf & "   WHERE  NumeroDistinta =" & DistintaPrecedente
            sql = sql & vbCrLf & " AND   Presentata=0 "
            sql = sql & vbCrLf & " AND   Sepa  = 1 "

            cn.Execute(sql)

            Close()
            Exit Sub

        Else
            rrcdPag.Close()
            ' Both branches close the form after the renumbering step.
            Close()
            Exit Sub
        End If
vbErrorHandler:
        MsgBox(Err.Description)
        Resume restart1
' Errors in the renumbering step only show a message, and the form stays open.
ErroreNumerazione:
        MsgBox(Err.Description)
        Exit Sub

    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click

        ' This unblocks every schedule row that has a non-issued FornitoriEmettiPagamenti entry in
        ' any batch, not only in this one.
        sql = "update fornitoripagamenti set bloccata = 0 where Exists (SELECT IdScadenziario from FornitoriEmettiPagamenti"
        sql = sql & vbCrLf & " where   IdScadenziario =fornitoripagamenti.id  AND emetti = 0  ) "

        cn.Execute(sql)
        ' From here on, errors are ignored, including a failed DROP of the per-machine table named
        ' with the NomePc suffix.
        On Error Resume Next
        sql = " DROP TABLE  FornitoriPreparaPagamenti" & NomePc & " where not Manuale =0"
        cn.Execute(sql)

        rrcd1.Open("select * from FornitoriEmettiPagamenti  where emetti = 0 and  NumeroDistinta = " & Id_Distinta, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ProgressBar1.Visible = True

        If rrcd1.EOF = False Then

            ' Moving to the last record fills RecordCount; P is each row's share of the bar, so a
            ' Maximum of 100 with 8 rows gives steps of 12.5 (as P's type stores it).
            rrcd1.MoveLast()

            PP = 0
            P = 0
            P = ProgressBar1.Maximum / rrcd1.RecordCount
            rrcd1.MoveFirst()

        End If


        Do Until rrcd1.EOF

            sql = "update fornitoripagamenti set bloccata =0 where id = " & rrcd1.Fields("IdScadenziario").Value
            EseguiSqlComm(sql)


            ' If the next step would pass Maximum, PP goes back to 0, so the bar wraps around
            ' instead of exceeding its range.
            If PP + P > ProgressBar1.Maximum Then PP = 0
            PP = PP + P
            ProgressBar1.Value = PP

            rrcd1.MoveNext()
        Loop
        rrcd1.Close()

        ProgressBar1.Visible = False


        StampaDistinta(Id_Distinta)

        ' The batch and bank are reset to 0 only after the batch is printed.
        Id_Distinta = 0

        Id_banca = 0
        Close()
    End Sub

    ''' <summary>
    ''' Two totals are calculated, with the SEPA filter set by P_Sepa. TotaleDistinta sums the gross
    ''' amounts of all unpresented rows in FornitoriEmettiPagamenti. ImportoEmissione sums only rows
    ''' marked to issue in PagamentiDistintaDefinitiva, and Command2 later requires that amount to
    ''' be present and not negative.
    ''' </summary>
    Private Sub CalcolaTotale()
        sql = "SELECT     "
        sql = sql & vbCrLf & " Sum(ImportoPagamento) as ImportoDistinta"
        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " FornitoriEmettiPagamenti"
        sql = sql & vbCrLf & " Where  "
        sql = sql & vbCrLf & " numerodistinta = " & Id_Distinta
        sql = sql & vbCrLf & " AND   Presentata=0"

        If P_Sepa = True Then
            sql = sql & vbCrLf & " AND Sepa =1"
        Else
            sql = sql & vbCrLf & " AND Sepa =0"
        End If

        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        Dim Totale As Decimal
        Totale = 0
        With rrcd0

            If .EOF = False Then

                ' SUM over no rows returns NULL; the failed assignment is skipped and Totale stays
                ' 0, and Resume Next stays in force for the rest of the sub.
                On Error Resume Next
                Totale = .Fields("ImportoDistinta").Value

            End If
        End With
        rrcd0.Close()
        TotaleDistinta.Text = FormatNumber(Totale, 2)




        sql = "SELECT     "
        ' The issue amount is net of the withholding: a 1000 payment with 200 withheld adds 800.
        sql = sql & vbCrLf & " Sum(ImportoPagamento-ImportoRitenuta) as ImportoDistinta"
        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " PagamentiDistintaDefinitiva "
        sql = sql & vbCrLf & " Where  "
        sql = sql & vbCrLf & " numerodistinta = " & Id_Distinta
        sql = sql & vbCrLf & " AND   Presentata=0"
        sql = sql & vbCrLf & " AND   Emetti=1"

        If P_Sepa = True Then
            sql = sql & vbCrLf & " AND Sepa =1"
        Else
            sql = sql & vbCrLf & " AND Sepa =0"
        End If

        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


        ' Totale is reset so the gross total cannot carry over if the second sum is NULL.
        Totale = 0
        With rrcd0

            If .EOF = False Then

                On Error Resume Next
                Totale = .Fields("ImportoDistinta").Value

            End If
        End With
        rrcd0.Close()
        ImportoEmissione.Text = FormatNumber(Totale, 2)

    End Sub

End Class
