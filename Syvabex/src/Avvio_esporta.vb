' A launcher form for export utilities. Most buttons open another form by name through
' TreatForms.LoadForm and then hide this one. Command3 picks its target from the result of
' F_Coordinamento and from Id_SedeGlobale, while Command4 asks for a folder and writes six
' rate-table text exports there. On load the form sets its caption, stores SQL version values in
' VerSql and VerSqlTmp, calls AggiornaTabelle_Synchro, shows Nome_Azienda and translates its
' captions by Id_LinguaClient. Closing the form calls Back_Form.
Imports cnv = Syvabex

Imports System.Data.SqlClient
Imports Zentelio.Utility


Friend Class Avvio_esporta

	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Cursor = System.Windows.Forms.Cursors.WaitCursor
        Call TreatForms.LoadForm("creadblocaleSede", True)
        ' Hide is used instead of Close, so FormClosed and Back_Form do not run while the opened
        ' form is in use.
        Me.Hide()
        Cursor = System.Windows.Forms.Cursors.Default
	End Sub

	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
		Cursor = System.Windows.Forms.Cursors.WaitCursor

		Dim Conto_aperto As Double

        ' Any nonzero result opens LocoExpSynchro. With zero, only site 1 may create the area
        ' file; for example, Id_SedeGlobale = 3 with a zero result shows the refusal message.
        Conto_aperto = F_Coordinamento(Id_SedeGlobale)
		If Conto_aperto <> 0 Then

            Call TreatForms.LoadForm("LocoExpSynchro", True)
            Me.Hide()
		Else
            If Id_SedeGlobale = 1 Then
                Call TreatForms.LoadForm("creadblocaleArea", True)
                Me.Hide()
            Else
                MsgBox("Operazione non consentita in questo DB!!!!")
            End If

        End If

        Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click

        Dim PathInstallazione As String

        PathInstallazione = ScegliFolder.BrowseFolder(FolderBrowserDialog1)
        ' When IsNt is true for the returned path, nothing is exported.
        If IsNt(PathInstallazione) Then Exit Sub
        ' Every export routine gets the folder with a trailing separator, so C:\Out becomes
        ' C:\Out\.
        PathInstallazione = PathInstallazione & "\"
        ' The six exports run in this order with no error handling here, so an exception in one
        ' skips all the later ones.
        Call EsportaCambiTxt1.EsportaInfoEuroTxt(PathInstallazione)
        Call EsportaCambiTxt1.EsportaUICTxt(PathInstallazione)
        Call EsportaCambiTxt1.EsportaUNTxt(PathInstallazione)
        Call EsportaCambiTxt1.EsportaCambiTxt(PathInstallazione)
        Call EsportaCambiTxt1.EsportaCambiDirettiTxt(PathInstallazione)
        Call EsportaCambiTxt1.EsportaCambiFissiTxt(PathInstallazione)


    End Sub

    Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
        Call TreatForms.LoadForm("creadblocaleAmmin", True)
        Me.Hide()
    End Sub

    Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
        ' Closing raises FormClosed, which in turn calls Back_Form.
        Me.Close()
    End Sub

	Private Sub Avvio_esporta_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Me.Text = F_Versione()
        ' From here on, any runtime error is skipped and loading continues. The caption set just
        ' above is not covered by this.
        On Error Resume Next
        VerSql = F_SqlVersion()
        VerSqlTmp = F_SqlVersionTmp()

        Call AggiornaTabelle_Synchro()

        Call Sede_contabilita_aperta()

		'imposto il form con tutte le traduzioni
        Call TraduciFormAvvio_esporta()
    End Sub
    Private Sub Sede_contabilita_aperta()
        ' The company name is only written into the combo's text, not added as a list item.
        Combo3.Text = Nome_Azienda
    End Sub

    Private Sub Avvio_esporta_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' This runs on every close, whether it comes from Command7 or from the window's own close
        ' button.
        Call Back_Form()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Cursor = System.Windows.Forms.Cursors.WaitCursor
        Call TreatForms.LoadForm("CreadblocaleStato", True)
        Me.Hide()
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub TraduciFormAvvio_esporta()
        ' A failed caption assignment is skipped, so the rest are still set.
        On Error Resume Next

        Select Case Id_LinguaClient

            Case "EN"
                Button1.Text = "Create DataBase Country" 'OK
                Command1.Text = "Create On-Site Installation File"
                Command3.Text = "Create Geographic Area Installation File"
                Command4.Text = "Export Rate Tables"
                Command6.Text = "Create Database for field"

                Frame1.Text = "Loco Database"
                Label21.Text = "Utilities Export"
                Label3.Text = "DataBase :"


            Case "ES"

                Button1.Text = "Crear DataBase de Pais" 'ok
                Command1.Text = "Crear Database en el sitio"
                Command3.Text = "Crear Database de área geográfica"
                Command4.Text = "Exportación Tablas de cambio"
                Command6.Text = "Criar Database para campo"

                Frame1.Text = "DataBase Field"
                Label21.Text = "Exportación"
                Label3.Text = "DataBase :"

            Case "PO"

                Button1.Text = "Criar DataBase Estado" 'ok
                Command1.Text = "Criar arquivo de instalação no local"
                Command3.Text = "Criar arquivo de instalação de área geográfica"
                Command4.Text = "Exportação Tabelas de Cambi"
                Command6.Text = "Crear Database para el campo"

                Frame1.Text = "Database Local"
                Label21.Text = "Exportação"
                Label3.Text = "DataBase :"

            Case "FR"

                Button1.Text = "Créer DataBase d'état" 'ok
                Command1.Text = "Créer Database sur site"
                Command3.Text = "Créer Database de zone géographique"
                Command4.Text = "Exporter Tables Cambi"
                Command6.Text = "Créer Database pour le champ"

                Frame1.Text = "Database Locales"
                Label21.Text = "Utilitaires de Exportation"
                Label3.Text = "DataBase :"

            ' Italian captions are used for any code not listed above, including an empty one.
            Case Else

                Button1.Text = "Crea File Installazione Stato" 'ok
                Command1.Text = "Crea File Installazione Loco"
                Command3.Text = "Crea File Installazione Area Geografica"
                Command4.Text = "Esporta Tabelle Cambi"
                Command6.Text = "Crea File Installazione Sede  Amm."

                Frame1.Text = "DataBase Loco"
                Label21.Text = "Utilities Export"
                Label3.Text = "DataBase :"

        End Select
    End Sub

End Class
