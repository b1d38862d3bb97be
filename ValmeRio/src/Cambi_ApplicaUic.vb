' Applies stored exchange-rate periods from CambiUic to one project's PartitaDoppia rows and fills
' their converted amount columns and rate. The user picks a project in DcProgettoL1 and presses
' Command1, which asks for confirmation, runs Compute_Uic and then calls
' GestionecambiProgetto.ControllaQuadratura. The form shares state through variables declared
' outside it: Id_Progetto, sql, rrcd20, Passi, Passo_attuale and DataRep. Check2, Option50 and
' Option51 choose which date of each row is matched against a rate period.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB

Friend Class Cambi_ApplicaUic
	Inherits System.Windows.Forms.Form

    Private Sub Compute_Uic()

        Dim Cambi As Double
        Dim data1 As String
        Dim DATA As Date
        Dim DataEnd As Date

        ' data1 is put into the SQL text unchanged, so DataStartElaborazioneCambi must already
        ' hold a date literal the database accepts.
        data1 = DataStartElaborazioneCambi

        ProgressBar1.Visible = True



        sql = "SELECT     "
        sql = sql & vbCrLf & " CambiUic.IsoValuta, "
        sql = sql & vbCrLf & " CambiUic.Inizio, "
        sql = sql & vbCrLf & " CambiUic.Fine, "
        sql = sql & vbCrLf & " valute.id as IdValuta, "
        sql = sql & vbCrLf & " valute.descrizione, "
        sql = sql & vbCrLf & " CambiUic.Tasso"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " CambiUic "
        sql = sql & vbCrLf & " INNER JOIN"
        sql = sql & vbCrLf & " valute ON CambiUic.IsoValuta = valute.Descrizione "

        ' Only currencies that appear in this project's PartitaDoppia rows get a rate period.
        sql = sql & vbCrLf & " where exists (select idValuta from"
        sql = sql & vbCrLf & " PartitaDoppia "
        sql = sql & vbCrLf & " where PartitaDoppia.IdValuta = valute.Id "
        sql = sql & vbCrLf & " and (partitadoppia.idprogettorendiconto =" & Id_Progetto & "))"

        ' The lower bound on Inizio is data1 when Check2 is unchecked, and the project's
        ' accounting start date when it is checked.
        If Not Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( "
            sql = sql & vbCrLf & " inizio "
            sql = sql & vbCrLf & " >  " & data1
            sql = sql & vbCrLf & ")"
        Else
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( "
            sql = sql & vbCrLf & " inizio "
            sql = sql & vbCrLf & " >  " & MaggioreStringaData(F_DateStartContab(Id_Progetto))
            sql = sql & vbCrLf & ")"
        End If

        ' Periods that start on the 31st of a month are left out.
        sql = sql & vbCrLf & " and Not Day(inizio) = 31"
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " valute.id, "
        sql = sql & vbCrLf & " valute.Descrizione, "
        sql = sql & vbCrLf & " CambiUic.IsoValuta, "
        sql = sql & vbCrLf & " CambiUic.Inizio,"
        sql = sql & vbCrLf & " CambiUic.Fine,"
        sql = sql & vbCrLf & " CambiUic.Tasso"

        sql = sql & vbCrLf & " ORDER BY CambiUic.IsoValuta, CambiUic.Inizio"
        rrcd20.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        Passi = 0
        Passo_attuale = 0

        ' Passi first holds the record count and then the progress step per record: with a Maximum
        ' of 100 and 8 periods, each update adds 12.5.
        If Not rrcd20.EOF Then
            rrcd20.MoveLast()
            Passi = rrcd20.RecordCount
            Passi = Math.Round(ProgressBar1.Maximum / Passi, 6)
            rrcd20.MoveFirst()
        End If

        Do Until rrcd20.EOF


            ' A null rate counts as 1, so amounts are copied without conversion.
            If IsNt(rrcd20.Fields("Tasso").Value) Then
                Cambi = 1
            Else
                Cambi = rrcd20.Fields("Tasso").Value
            End If

            ' Scales the rate to an integer in millionths, so no decimal separator appears in the
            ' SQL text. For example, 1.1 becomes 1100000, and an amount of 1000 then gives
            ' 1000*1000000/1100000 = 909.09.
            Cambi = VB.Int(Math.Round(Cambi * 1000000, 0))

            sql = " update PartitaDoppia set  "
            sql = sql & vbCrLf & " europrelievi = round(importoprelievi * 1000000/ " & Cambi & ", 2),"
            sql = sql & vbCrLf & " eurodepositi = round(importodepositi * 1000000/ " & Cambi & ", 2)"
            ' Stores the rate back, rounded to 4 decimals: 1100000/1000000.0 gives 1.1.
            sql = sql & vbCrLf & ", tassocambio = round(" & Cambi & "/1000000.0, 4)"

            sql = sql & vbCrLf & " where "
            ' Rows that are flagged Definito or SezIva, belong to another project, or have a
            ' transaction date on or before LaDataDef are not touched.
            sql = sql & vbCrLf & " (Definito =0 or Definito is null) "
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " (SezIva =0 or SezIva is null) "
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( idprogettorendiconto = " & Id_Progetto
            sql = sql & vbCrLf & ") "
            sql = sql & vbCrLf & " and (datatransazione > " & StringaData(LaDataDef) & ") "
            sql = sql & vbCrLf & " and ( "

            ' Chooses the date compared with the period: datafattura if Check2 is checked,
            ' otherwise DataReport if Option51 is selected, otherwise datatransazione.
            If Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
                sql = sql & vbCrLf & " datafattura "
            Else
                If Option51.Checked Then
                    sql = sql & vbCrLf & " DataReport "
                Else
                    sql = sql & vbCrLf & " datatransazione "
                End If
            End If

            DATA = rrcd20.Fields("Inizio").Value
            DataEnd = rrcd20.Fields("Fine").Value
            ' BETWEEN includes both Inizio and Fine, so a row dated on a shared boundary is
            ' matched by both periods, and the later update wins.
            sql = sql & vbCrLf & " between " & StringaData(DATA) & vbCrLf & " AND " & StringaData(DataEnd)

            sql = sql & vbCrLf & ") "


            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & "(idValuta = " & rrcd20.Fields("IdValuta").Value & " )"

            ' From here on, a failed update shows its message and then continues with the next
            ' statement, so the remaining periods are still processed.
            On Error GoTo ERR_VariaDataDocumento

            EseguiSqlComm(sql)

            Passo_attuale = Passo_attuale + Passi

            ' Adding the rounded steps can go past Maximum, so the value is clamped before it is
            ' assigned to the bar.
            If Passo_attuale > ProgressBar1.Maximum Then
                Passo_attuale = ProgressBar1.Maximum
            End If

            ProgressBar1.Value = Passo_attuale

            rrcd20.MoveNext()

        Loop

        ProgressBar1.Visible = False
' Both the normal end of the loop and the handler path come here to close the recordset.
Resume_ERR_VariaDataDocumento:
        Close_rrcd()
        Exit Sub
        Resume Resume_ERR_VariaDataDocumento
ERR_VariaDataDocumento:
        MsgBox(Err.Description)

        ' Continues with the statement after the one that failed.
        Resume Next
    End Sub
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Dim Prima As Date
        Dim dopo As Date
        Dim Bilancio As Boolean

        ' With no project selected, the button does nothing.
        If IsNt(Id_Progetto) Then Exit Sub

        Me.Cursor = System.Windows.Forms.Cursors.AppStarting


        ' Answering No restores the cursor and leaves the data unchanged.
        If MsgBox(S_ApplicoCambio, MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        Compute_Uic()




        Prima = F_DataEsercizio
        ' The check covers the period from the financial-year date to 31 December five years
        ' later: a start in year Y ends on 31 December of Y+5.
        dopo = DateSerial(Year(Prima) + 5, 12, 31)


        ' DataRep is reset to False, and the report-date choice is passed to ControllaQuadratura
        ' as the Bilancio argument instead.
        DataRep = False
        Bilancio = False
        If Option51.Checked Then Bilancio = True

        Call GestionecambiProgetto.ControllaQuadratura(Prima, dopo, 0, Id_Progetto, 0, Bilancio, 0, 0)

        ProgressBar1.Visible = False

        ' Closes the shared recordset again, in case ControllaQuadratura left it open.
        Close_rrcd()

        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub
    Private Sub Command35_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command35.Click
        Me.Close()
    End Sub
    Private Sub Cambi_ApplicaUic_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed


        ' Errors are ignored, so tables that do not exist cause no failure.
        On Error Resume Next

        ' The work tables are named per machine by appending NomePc, so the tables of each
        ' workstation are dropped separately.
        sql = "DROP TABLE   CambiaDirettoReport" & NomePc & ""
        cn.Execute(sql)
        sql = "DROP TABLE  CambiaDiretto" & NomePc
        cn.Execute(sql)

        Back_Form()
    End Sub
    Private Sub DcProgettoL1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProgettoL1.SelectionChangeCommitted

        If DcProgettoL1.SelectedValue Is Nothing Then Exit Sub

        ' Sets the shared project id that Compute_Uic and Command1_Click read.
        Id_Progetto = DcProgettoL1.SelectedValue
        DcProgettoL1.Text = DcProgettoL1.GetItemText(DcProgettoL1.SelectedItem)
        Command1.Focus()

    End Sub


    Private Sub DcProgettoL1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgettoL1.Enter

        ' Shows the title of the current project and selects all the text, so typing replaces it.
        If IsNt(Id_Progetto) Then Id_Progetto = 0
        DcProgettoL1.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)
        With DcProgettoL1
            DcProgettoL1.Select(0, Len(DcProgettoL1.Text))
        End With


    End Sub
    Private Sub DcProgettoL1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgettoL1.KeyPress
        ' Enter (13) and Tab (9) are consumed and move focus to the apply button.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            Command1.Focus()
        End If

    End Sub
    Private Sub CaricaDcProgettiL()

        If IsNt(Id_Progetto) Then
            Id_Progetto = 0
        End If

        sql = "Select id,titolobreve from progetti order by titolobreve"
        ' Fills the combo with titles as display text and ids as values.
        CaricaCB(DcProgettoL1, sql, "TitoloBreve", "id")

        On Error Resume Next
        ' Ignores errors when Id_Progetto matches no project.
        DcProgettoL1.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)

    End Sub
    Private Sub Cambi_ApplicaUic_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' Labels are translated before the combo is loaded.
        TraduciFormCambi_ApplicaUic()


        CaricaDcProgettiL()
        If Not IsNt(Id_Progetto) Then
            DcProgettoL1.Text = CaricaValore("progetti", "titolobreve", "id", Id_Progetto)
        End If


    End Sub
    Private Sub Check2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check2.Click
        If Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
            ' When the document-date option is switched on, E_UpdateDataFattura runs first, before
            ' any rates are applied.
            E_UpdateDataFattura()
        End If
    End Sub
    Private Sub Option50_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option50.CheckedChanged
        ' These two options exclude each other by code, and DataRep records whether the report
        ' date is chosen.
        If eventSender.Checked Then
            If Option50.Checked Then
                Option51.Checked = False
                DataRep = False
            End If
        End If
    End Sub
    Private Sub Option51_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option51.CheckedChanged
        If eventSender.Checked Then
            If Option51.Checked Then
                Option50.Checked = False
                DataRep = True
            End If
        End If
    End Sub
    Private Sub TraduciFormCambi_ApplicaUic()
        On Error Resume Next
        ' Any language code not listed falls to the Italian texts.
        Select Case Id_LinguaClient
            Case "EN"

                Label1.Text = "Project"
                Label23.Text = "Use Doc. Date"
                Label25.Text = "Convert to € - OER"
                Option50.Text = "Use Summary Date"
                Option51.Text = "Use Report Date"

            Case "ES"

                Label1.Text = "Proyecto"
                Label23.Text = "Utilice Documento Fecha"
                Label25.Text = "Convertir a € - TCO"
                Option50.Text = "Uso Fecha Balance"
                Option51.Text = "Usar Fecha de informe"

            Case "PO"

                Label1.Text = "Projeto"
                Label23.Text = "Use Document Data"
                Label25.Text = "Converter para € - TCO"
                Option50.Text = "Use Data Balanço"
                Option51.Text = "Use data relatório"

            Case "FR"

                Label1.Text = "Projet"
                Label23.Text = "Utilisez Document Date"
                Label25.Text = "Convertir en € - TCO"
                Option50.Text = "Utiliser la date Bilan"
                Option51.Text = "Utilisation date de Rapport"

            Case Else
                Label1.Text = "Progetto"
                Label23.Text = "Usa Data Documento"
                Label25.Text = "Converti in € - B.d.I."
                Option50.Text = "Usa Data Bilancio"
                Option51.Text = "Usa Data Report"

        End Select


    End Sub
End Class
