' Applies currency exchange rates to the accounting entries that are not yet finalized, and lets
' the user choose which date decides the rate. Command1_Click runs the job: it sets the period
' from the fiscal start to at most five years later, then passes that period to
' NuovaApplCambi.Applica_NewTassiEuro and ControllaQuadratura. CoumputeUic works through the
' CambiUIC rate periods itself and rewrites the euro amounts with two UPDATEs per period. Check2,
' Option50 and Option51 choose between invoice, transaction and report date; the choice is shared
' through the checkbox state and DataRep. Closing the form drops the per-PC work tables.
Option Strict Off
Option Explicit On
Imports ADODB
Friend Class Cambi_ApplicaUICFree
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Converts entries one rate period at a time. It relies on rrcd20, cn and NomeContabilità
    ''' being ready, and it reads Check2 and DataRep the same way Command1_Click sets them.
    ''' </summary>
    Private Sub CoumputeUic()

        Dim Tasso As Double
        Dim DataCambio As Date
        Dim Fallito As Boolean

        If IsNt(Today) Then Exit Sub
        If Not IsDate(F_DataEsercizio()) Then Exit Sub
        If Not IsDate(Today) Then Exit Sub

        ' The L0 target only switches to Resume Next, so any error while the query text is built
        ' is ignored until L4 is set.
        On Error GoTo L0
L0:
        On Error Resume Next

        ' Each row is one rate period (IsoValuta, Inizio to Fine, Tasso) for a currency used in
        ' partitadoppia, matched to valute through the ISO code held in Descrizione. GROUP BY
        ' removes the duplicate rows that the join with every entry would otherwise produce.
        sql = "SELECT     "
        sql = sql & vbCrLf & " TOP 100 PERCENT "
        sql = sql & vbCrLf & " CambiUIC.IsoValuta, "
        sql = sql & vbCrLf & " CambiUIC.Inizio, "
        sql = sql & vbCrLf & " CambiUIC.Fine, "
        sql = sql & vbCrLf & " partitadoppia.IdValuta, "
        sql = sql & vbCrLf & " valute.descrizione, "
        sql = sql & vbCrLf & " CambiUIC.Tasso"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " CambiUIC "
        sql = sql & vbCrLf & " INNER JOIN"
        sql = sql & vbCrLf & " partitadoppia "
        sql = sql & vbCrLf & " INNER JOIN"
        sql = sql & vbCrLf & " valute ON partitadoppia.IdValuta = valute.Id ON CambiUIC.IsoValuta = valute.Descrizione"
        sql = sql & vbCrLf & " Where "
        sql = sql & vbCrLf & "  (CambiUIC.Inizio > " & StringaData(F_DataBilancio()) & ")"
        sql = sql & vbCrLf & " and Not Day(CambiUIC.inizio) = 31"
        sql = sql & vbCrLf & " AND ( partitadoppia.IdValuta > 1001)"
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " partitadoppia.IdValuta, "
        sql = sql & vbCrLf & " valute.Descrizione, "
        sql = sql & vbCrLf & " CambiUIC.IsoValuta, "
        sql = sql & vbCrLf & " CambiUIC.Inizio,"
        sql = sql & vbCrLf & " CambiUIC.Fine,"
        sql = sql & vbCrLf & " CambiUIC.Tasso"
        sql = sql & vbCrLf & " ORDER BY partitadoppia.IdValuta,CambiUIC.IsoValuta, CambiUIC.Inizio"

        On Error GoTo L4


        rrcd20.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd20.State = ObjectStateEnum.adStateClosed Then GoTo L2
        Passi = 0
        Passo_attuale = 0

        If Not rrcd20.EOF Then

            ' RecordCount is read after MoveLast so that the keyset count is complete. The step is
            ' the share of the bar for each row: Maximum 100 and 400 rows give 0.25.
            rrcd20.MoveLast()
            Passi = rrcd20.RecordCount
            Passi = Math.Round(ProgressBar1.Maximum / Passi, 6)
            rrcd20.MoveFirst()

        Else

            rrcd20.Close()
            GoTo L2

        End If

        If Month(rrcd20.Fields("Inizio").Value) = 1 Then
            Stringa = ""

        End If


        Do Until rrcd20.EOF

            ' A null rate becomes 1, which leaves amounts unchanged when they are converted.
            If IsDBNull(rrcd20.Fields("Tasso").Value) Then Tasso = 1 Else Tasso = rrcd20.Fields("Tasso").Value

            DataCambio = rrcd20.Fields("Inizio").Value
            If IsDBNull(rrcd20.Fields("Tasso").Value) Then Tasso = 1 Else Tasso = rrcd20.Fields("Tasso").Value

            If IsNt(Tasso) Then Tasso = 1

            ' The rate is truncated to whole millionths: 1.0856 becomes 1085600. The update then
            ' gives 500 in currency as round(500*1000000/1085600,2) = 460.57.
            Tasso = Int(Tasso * 1000000)

            sql = " Update " & NomeContabilità & " set  "
            sql = sql & vbCrLf & "Europrelievi = round(importoprelievi * 1000000/  (" & Tasso & "), 2)"
            sql = sql & vbCrLf & ", Eurodepositi = round(importodepositi * 1000000/  (" & Tasso & "), 2)"
            sql = sql & vbCrLf & ", TassoCambio = " & Tasso

            sql = sql & vbCrLf & " where "
            ' Only entries that are neither corrected nor finalized are changed. The date column
            ' follows the same choice in both updates, so both updates hit the same rows.
            sql = sql & vbCrLf & " (Correzione=0 and  Definito=0)"
            sql = sql & vbCrLf & " and ("

            If Check2.CheckState = 1 Then
                sql = sql & vbCrLf & " datafattura "
            ElseIf DataRep = False Then
                sql = sql & vbCrLf & " datatransazione "
            Else
                sql = sql & vbCrLf & " DataReport "
            End If

            sql = sql & vbCrLf & " between " & StringaData(CDate(rrcd20.Fields("Inizio").Value))
            sql = sql & vbCrLf & " AND " & StringaData(CDate(rrcd20.Fields("Fine").Value))
            sql = sql & vbCrLf & ") "

            sql = sql & vbCrLf & " and (idValuta = " & rrcd20.Fields("IdValuta").Value & " )"

            ' Fallito is reset for every period. L4 sets it if this update fails, so the second
            ' update is skipped and does not divide a TassoCambio that this pass never scaled.
            Fallito = False
            cn.Execute(sql)

            '* RESTITUISCI LE EURO COMPRENSIVE DELLE DECIMALI

            sql = " Update " & NomeContabilità & " set  "
            ' Turns the stored millionths back into the real rate, for example 1085600 back to
            ' 1.0856.
            sql = sql & vbCrLf & " TassoCambio = TassoCambio /1000000"
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " (Correzione=0 and  Definito=0) and "
            sql = sql & vbCrLf & "  ( "

            If Check2.CheckState = 1 Then
                sql = sql & vbCrLf & " datafattura "
            ElseIf DataRep = False Then
                sql = sql & vbCrLf & " datatransazione "
            Else
                sql = sql & vbCrLf & " DataReport "
            End If

            sql = sql & vbCrLf & " between " & StringaData(CDate(rrcd20.Fields("Inizio").Value))
            sql = sql & vbCrLf & " AND " & StringaData(CDate(rrcd20.Fields("Fine").Value))
            sql = sql & vbCrLf & ") "

            sql = sql & vbCrLf & " and (idValuta = " & rrcd20.Fields("IdValuta").Value & " )"

            If Not Fallito Then cn.Execute(sql)

            Passo_attuale = Passo_attuale + Passi

            ' Adding the rounded step each time can push the total past Maximum, and
            ' ProgressBar.Value rejects values above Maximum.
            If Passo_attuale > ProgressBar1.Maximum Then Passo_attuale = ProgressBar1.Maximum

            ProgressBar1.Value = Passo_attuale


            rrcd20.MoveNext()

        Loop


        On Error GoTo L4

        rrcd20.Close()

L2:
        Cursor = System.Windows.Forms.Cursors.Default
        ProgressBar1.Visible = False


        On Error GoTo L4

        Close_rrcd()

        Exit Sub
        Resume L2
' Reports the error and continues at the next statement, so the loop goes on with the remaining
' periods.
L4:

        Fallito = True
        MsgBox(Err.Description)
        Resume Next
    End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

        Dim DataIniziale As String
        Dim datafinale As Date
        Dim DataFineEsercizio As String = ""


        If MsgBox(S_ApplicoCambio, MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        Cursor = System.Windows.Forms.Cursors.AppStarting
        ProgressBar1.Visible = True
        AggiornaDataFatturaNull()


        On Error GoTo L0

        '*** prende i giorni dell'esercizio in corso
        'E VADO AVANTI FINO A FINE ESERCIZIO UIC
        DataRep = False
        ' DataRep True makes the rate periods match on the report date instead of the transaction
        ' date.
        If Option51.Checked Then DataRep = True


        DataIniziale = F_DataEsercizio()
        ' The upper bound is 31 December of the fiscal start year plus five.
        datafinale = DateSerial(Year(DataIniziale) + 5, 12, 31)

        ' The latest invoice date lowers that bound when it is earlier. An empty table or a null
        ' maximum keeps the five-year bound.
        sql = " Select   MAX(DataFattura) As Fine from Partitadoppia"
        With rrcd3
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsDBNull(.Fields("Fine").Value) Then
                    If CDate(.Fields("Fine").Value) < datafinale Then
                        datafinale = .Fields("Fine").Value
                    End If
                End If
            End If
            .Close()
        End With

        ' The Date is turned into a String implicitly, which Option Strict Off allows.
        DataFineEsercizio = datafinale

        NuovaApplCambi.Applica_NewTassiEuro(0, 0, 2, DataIniziale, DataFineEsercizio, False, False, False)

        ControllaQuadratura(DataIniziale, DataFineEsercizio, 0, 0, 0, DataRep, 0, 0)


        Cursor = System.Windows.Forms.Cursors.Default
        MsgBox("Done")


        Exit Sub
' Each error is shown and execution resumes, so a failed step does not stop the later calls or the
' final "Done" message.
L0:

        MsgBox(Err.Description)
        Resume Next

    End Sub

    Private Sub Command35_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command35.Click

        Me.Close()

    End Sub

    Private Sub Cambi_ApplicaUICFree_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' Errors are ignored so that tables that do not exist do not block closing. The NomePc
        ' suffix keeps each machine's work tables apart.
        On Error Resume Next


        sql = "DROP TABLE   CambiaDirettoReport" & NomePc & ""
        cn.Execute(sql)


        sql = "DROP TABLE  CambiaDiretto" & NomePc
        cn.Execute(sql)

        Back_Form()

    End Sub


    Private Sub Cambi_ApplicaUICFree_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        TraduciFormCambi_ApplicaUICFree()


    End Sub


    Private Sub Check2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check2.Click

        ' E_UpdateDataFattura runs only when the box becomes checked, not when it is cleared.
        If Check2.CheckState = 1 Then
            E_UpdateDataFattura()


        End If

    End Sub


    Private Sub Option50_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option50.CheckedChanged

        ' The two options clear each other by hand, so at most one of them stays checked.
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


    Private Sub TraduciFormCambi_ApplicaUICFree()

        On Error Resume Next

        ' Any language code other than EN, ES, PO or FR falls through to the Italian labels.
        Select Case Id_LinguaClient

            Case "EN"

                Label23.Text = "Use Doc. Date"
                Label25.Text = "Convert to € - OER"
                Option50.Text = "Use Summary Date"
                Option51.Text = "Use Report Date"

            Case Is = "ES"

                Label23.Text = "Utilice Documento Fecha"
                Label25.Text = "Converter para € - OER"
                Option50.Text = "Uso Fecha Balance"
                Option51.Text = "Usar Fecha de informe"


            Case Is = "PO"

                Label23.Text = "Use Document Data"
                Label25.Text = "Convertir a € - REA"
                Option50.Text = "Use Data Balanço"
                Option51.Text = "Use data relatório"

            Case Is = "FR"

                Label23.Text = "Utilisez Document Date"
                Label25.Text = "Convertir en € - OER"
                Option50.Text = "Utiliser la date Bilan"
                Option51.Text = "Utilisation date de Rapport"



            Case Else
                Label23.Text = "Usa Data Documento"
                Label25.Text = "Conversione in €  - BdI"
                Option50.Text = "Usa Data Bilancio"
                Option51.Text = "Usa Data Report"

        End Select

    End Sub

End Class
