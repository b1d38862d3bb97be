' Converts amounts in the accounts table to euro with fixed InforEuro rates, letting the user
' choose which date column decides each row's rate period. The Command1 button asks for
' confirmation, reads the radio buttons into the shared DataRep flag, works out an end date and
' passes the range to Applica_NewTassiEuro. ComputeLocalInforEuro converts in place instead: it
' reads each rate period after the balance date, then runs two UPDATE statements per period on the
' table named by NomeContabilità, using Check2 and DataRep to pick the date column. Closing the
' form drops the per-machine work tables and returns to the previous form.
Imports ADODB

#Region "Cambio Tassi fissi al passaggio euro con infoeuro"
Friend Class Cambi_ApplicaInforEuroFree

    ''' <summary>
    ''' Works through one rate period per recordset row and moves ProgressBar1 forward by an equal
    ''' share per row; once NomeError is active, a failing statement shows a message, sets
    ''' ErroreConversione and execution carries on.
    ''' </summary>
    Private Sub ComputeLocalInforEuro()
        Dim NewCambio As Double
        Dim DataInizio As Date
        Dim DataFine As Date
        Dim DataEsercizio As Date
        Dim UltimoCambio As Double
        Dim ErroreConversione As Boolean
        If IsNothing.IsNt(Today) Then Exit Sub
        If Not IsDate(F_DataEsercizio()) Then Exit Sub
        If Not IsDate(Today) Then Exit Sub
        ' Until the NomeError handler is set just before the recordset opens, any error while
        ' building the query is passed over.
        On Error GoTo L0
L0:
        On Error Resume Next

        sql = "SELECT     "
        sql = sql & vbCrLf & " TOP 100 PERCENT "
        sql = sql & vbCrLf & " CambiInfoEuro.IsoValuta, "
        sql = sql & vbCrLf & " CambiInfoEuro.Inizio, "
        sql = sql & vbCrLf & " CambiInfoEuro.Fine, "
        sql = sql & vbCrLf & " partitadoppia.IdValuta, "
        sql = sql & vbCrLf & " valute.descrizione, "
        sql = sql & vbCrLf & " CambiInfoEuro.Tasso"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " CambiInfoEuro "
        sql = sql & vbCrLf & " INNER JOIN"
        sql = sql & vbCrLf & " partitadoppia "
        sql = sql & vbCrLf & " INNER JOIN"
        ' Rates reach ledger rows through the currency whose description equals the ISO code
        ' stored in CambiInfoEuro.
        sql = sql & vbCrLf & " valute ON partitadoppia.IdValuta = valute.Id ON CambiInfoEuro.IsoValuta = valute.Descrizione"
        sql = sql & vbCrLf & " Where "

        DataEsercizio = F_DataBilancio()

        ' Only periods starting after the balance date are used, and further down only currencies
        ' with IdValuta above 1001.
        sql = sql & vbCrLf & "  (CambiInfoEuro.Inizio > " & StringaData(DataEsercizio) & ")"


        sql = sql & vbCrLf & " AND ( partitadoppia.IdValuta > 1001)"

        ' Grouping on every selected column collapses the join to one row per currency and rate
        ' period, so each period is applied once however many ledger rows use that currency.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " partitadoppia.IdValuta, "
        sql = sql & vbCrLf & " valute.Descrizione, "
        sql = sql & vbCrLf & " CambiInfoEuro.IsoValuta, "
        sql = sql & vbCrLf & " CambiInfoEuro.Inizio,"
        sql = sql & vbCrLf & " CambiInfoEuro.Fine,"
        sql = sql & vbCrLf & " CambiInfoEuro.Tasso"
        sql = sql & vbCrLf & " ORDER BY partitadoppia.IdValuta,CambiInfoEuro.IsoValuta, CambiInfoEuro.Inizio"




        On Error GoTo NomeError
        rrcd20.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        Passi = 0
        Passo_attuale = 0
        If Not rrcd20.EOF Then
            rrcd20.MoveLast()
            ' The step is the bar's maximum split evenly over the periods, e.g. a maximum of 100
            ' over 8 periods gives 12.5 per period; the cursor is moved back to the start
            ' afterwards.
            Passi = rrcd20.RecordCount
            Passi = Math.Round(ProgressBar1.Maximum / Passi, 6)
            rrcd20.MoveFirst()
        Else
            rrcd20.Close()

            ' With no periods found, control goes straight to restoring the cursor and hiding the
            ' bar.
            GoTo L2
        End If

        If DateAndTime.Month(CDate(rrcd20.Fields("Inizio").Value)) = 1 Then
            Stringa = ""
        End If

        Do While Not rrcd20.EOF
            NewCambio = rrcd20.Fields("Tasso").Value
            DataInizio = rrcd20.Fields("Inizio").Value
            UltimoCambio = rrcd20.Fields("Tasso").Value


            NewCambio = UltimoCambio

            ' A missing rate falls back to 1, which leaves the amounts unchanged.
            If IsNothing.IsNt(NewCambio) Then
                NewCambio = 1
            End If
            ' The rate becomes whole millionths, dropping further digits: 1.95583 becomes 1955830,
            ' and because amounts are multiplied by 1000000 before the division, 100 gives
            ' round(100000000/1955830, 2) = 51.13.
            NewCambio = Int(NewCambio * 1000000)

            'modifico la tabella contabilita convertendo gli importi
            sql = " Update " & NomeContabilità & " set  "
            sql = sql & vbCrLf & "Europrelievi = round(importoprelievi * 1000000/  (" & NewCambio & "), 2)"
            sql = sql & vbCrLf & ", Eurodepositi = round(importodepositi * 1000000/  (" & NewCambio & "), 2)"
            sql = sql & vbCrLf & ", TassoCambio = " & NewCambio
            sql = sql & vbCrLf & " where "
            ' Only rows with Correzione and Definito both zero change; the period column is
            ' datafattura when Check2 is ticked, otherwise datatransazione, or DataReport when
            ' DataRep is set.
            sql = sql & vbCrLf & " (Correzione=0 and  Definito=0)"
            sql = sql & vbCrLf & " and ("
            If Check2.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " datafattura "
            Else
                If Not DataRep Then
                    sql = sql & vbCrLf & " datatransazione "
                Else
                    sql = sql & vbCrLf & " DataReport "
                End If
            End If
            DataInizio = rrcd20.Fields("Inizio").Value
            DataFine = rrcd20.Fields("Fine").Value

            sql = sql & vbCrLf & " between " & StringaData(DataInizio)
            sql = sql & vbCrLf & " AND " & StringaData(DataFine)
            sql = sql & vbCrLf & ") "

            sql = sql & vbCrLf & " and (idValuta = " & rrcd20.Fields("IdValuta").Value & " )"
            ' Cleared for each period; the NomeError handler sets it if the first UPDATE fails,
            ' and the second UPDATE is then skipped.
            ErroreConversione = False
            cn.Execute(sql)

            sql = " Update " & NomeContabilità & " set  "

            ' TassoCambio was written as the scaled integer, so this pass divides it back, e.g.
            ' 1955830 becomes 1.95583; its filter must match the first UPDATE so that the same
            ' rows are touched.
            sql = sql & vbCrLf & " TassoCambio = TassoCambio /1000000"
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " (Correzione=0 and  Definito=0) and ( "
            If Check2.CheckState = CheckState.Checked Then
                sql = sql & vbCrLf & " datafattura "
            Else
                If Not DataRep Then
                    sql = sql & vbCrLf & " datatransazione "
                Else
                    sql = sql & vbCrLf & " DataReport "
                End If
            End If
            DataInizio = rrcd20.Fields("Inizio").Value
            DataFine = rrcd20.Fields("Fine").Value
            sql = sql & vbCrLf & " between " & StringaData(DataInizio)
            sql = sql & vbCrLf & " AND " & StringaData(DataFine)
            sql = sql & vbCrLf & ") "

            sql = sql & vbCrLf & " and (idValuta = " & rrcd20.Fields("IdValuta").Value & " )"
            If Not ErroreConversione Then cn.Execute(sql)


            Passo_attuale = Passo_attuale + Passi
            ' Rounding of the step can carry the running total past the maximum, which
            ' ProgressBar1.Value does not accept, so it is capped.
            If Passo_attuale > ProgressBar1.Maximum Then Passo_attuale = ProgressBar1.Maximum
            ProgressBar1.Value = Passo_attuale
            rrcd20.MoveNext()
        Loop
        On Error GoTo NomeError
        rrcd20.Close()
L2:
        Me.Cursor = System.Windows.Forms.Cursors.Default


        ProgressBar1.Visible = False
        On Error GoTo NomeError
        Close_rrcd()
        Exit Sub
        Resume L2
NomeError:
        MsgBox(Err.Description)
        ErroreConversione = True
        ' Execution resumes at the statement after the one that failed, so the remaining periods
        ' are still processed.
        Resume Next
    End Sub


    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

        Dim MaxData As Date
        Dim Year As Integer
        Dim Minyear As Integer
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        ProgressBar1.Visible = True
        ' Answering No skips all work and only restores the cursor and hides the bar.
        If MsgBox(S_ApplicoCambio(), vbYesNo) = vbNo Then GoTo ChiudEventually
        AggiornaDataFatturaNull()

        On Error GoTo err_Command1_Click

        ' DataRep is shared with ComputeLocalInforEuro, where it selects DataReport instead of
        ' datatransazione as the period column.
        DataRep = False

        If Option51.Checked = True Then
            DataRep = True
        End If
        Minyear = 1
        Dim DtmfEsercizio As String = F_DataEsercizio()
        ' The end date defaults to 31 December five years after the fiscal-year date, e.g. a
        ' fiscal year in 2010 gives 31/12/2015; it is lowered to the latest DataFattura in
        ' Partitadoppia when that is earlier and not null.
        Year = DateAndTime.Year(CDate(DtmfEsercizio)) + 5
        'cerca lultima data certa
        MaxData = DateSerial(Year, 12, 31)
        sql = " Select   MAX(DataFattura) As Fine from Partitadoppia"

        Dim rst As Recordset = rrcd3
        With rst
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsDBNull(rst.Fields("Fine").Value) Then
                    If CDate(rst.Fields("Fine").Value) < MaxData Then
                        MaxData = CDate(rst.Fields("Fine").Value)
                    End If
                End If
            End If
            .Close()
        End With

        rst = Nothing

        ' The end date is passed on as text in the current culture's date format.
        Dim SqlMaxData As String = CStr(MaxData)

        Applica_NewTassiEuro(0, 0, Minyear, DtmfEsercizio, SqlMaxData, False, False, False)

        Me.Cursor = System.Windows.Forms.Cursors.Default
        MsgBox("Done")
        Exit Sub
err_Command1_Click:
        MsgBox(Err.Description)
        ' After the message, execution resumes at the next statement, so the later steps still run
        ' and "Done" can still appear.
        Resume Next
ChiudEventually:
        Me.Cursor = System.Windows.Forms.Cursors.Default
        ProgressBar1.Visible = False
    End Sub

    Private Sub Command35_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command35.Click
        Me.Close()
    End Sub

    Private Sub Cambi_ApplicaInforEuroFree_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        On Error Resume Next
        ' The work tables carry the machine name from NomePc; On Error Resume Next lets closing go
        ' on when a table does not exist.
        sql = "DROP TABLE   CambiaDirettoReport" & NomePc & ""
        cn.Execute(sql)
        sql = "DROP TABLE  CambiaDiretto" & NomePc
        cn.Execute(sql)
        Back_Form()
    End Sub

    Private Sub Cambi_ApplicaInforEuroFree_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormCambi_ApplicaInforEuroFree()
    End Sub


    Private Sub Check2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check2.Click

        ' Only ticking Check2, not clearing it, calls E_UpdateDataFattura.
        If Check2.CheckState = CheckState.Checked Then

            E_UpdateDataFattura()
        End If
    End Sub

    Private Sub Option50_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option50.CheckedChanged
        ' Option50 and Option51 are kept mutually exclusive by hand: checking one clears the
        ' other, and the cleared one's handler does nothing because its sender is no longer
        ' checked.
        If eventSender.Checked Then
            If Option50.Checked = True Then
                Option51.Checked = False
            End If
        End If
    End Sub

    Private Sub Option51_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option51.CheckedChanged
        If eventSender.Checked Then
            If Option51.Checked = True Then
                Option50.Checked = False
            End If
        End If
    End Sub



    Private Sub TraduciFormCambi_ApplicaInforEuroFree()
        On Error Resume Next
        ' Any language code other than EN, ES, PO or FR gets the Italian captions.
        Select Case Id_LinguaClient
            Case "EN"
                Label23.Text = "Use Doc. Date"
                Label25.Text = "Conversion in € - InforEuro"
                Option50.Text = "Use Summary Date"
                Option51.Text = "Use Report Date"
            Case "ES"
                Label23.Text = "Utilice Documento Fecha"
                Label25.Text = "Conversión en € - InforEuro"
                Option50.Text = "Uso Fecha Balance"
                Option51.Text = "Usar Fecha de informe"
            Case "PO"
                Label23.Text = "Use Document Data"
                Label25.Text = "Conversão para € - InforEuro"
                Option50.Text = "Use Data Balanço"
                Option51.Text = "Use data relatório"
            Case "FR"
                Label23.Text = "Utilisez Document Date"
                Label25.Text = "Conversion en € - InforEuro"
                Option50.Text = "Utiliser la date Bilan"
                Option51.Text = "Utilisation date de Rapport"
            Case Else

                Label23.Text = "Usa Data Documento"
                Label25.Text = "Conversione in € - InforEuro"
                Option50.Text = "Usa Data Bilancio"
                Option51.Text = "Usa Data Report"
        End Select

    End Sub

End Class
#End Region
