' Computes the balance to be recorded for co-financed projects over a period ending on the chosen
' closing date, shows it in Balance, and lets the user open a detail list of the underlying
' entries with F6. Carica_Dati runs two summing queries over partitadoppia joined to
' AreaBilProgetti and adds their results together in Balance. The load handler sets the default
' period and the labels' language. The language combo, the F6 handler and the Sitgen button pass
' control to TraduciFormChiusuraProgettiiBilancio or to other forms opened through LoadForm.
' Period bounds are read back from DataInizio and DataChiusura, and the detail filter is passed on
' through the shared Id_StringaFiltro.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Friend Class ChiusuraProgettiiBilancio
    Inherits System.Windows.Forms.Form

    Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
    Public WithEvents Command3 As System.Windows.Forms.Button
    Public WithEvents Command4 As System.Windows.Forms.Button
    ''' <summary>
    ''' Balance holds the result of Carica_Dati as text formatted to two decimals, and pressing F6
    ''' in it opens the detail list for the same period.
    ''' </summary>
    Public WithEvents Balance As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label
    Public WithEvents Button24 As System.Windows.Forms.Button

	''' <summary>
	''' DataInizio is first reset to the first day of the closing date's year, so the period always
	''' runs from that day to DataChiusura, whatever start date was shown. Two queries feed one
	''' value: the first sets Balance and the second adds to it, so their order matters. If the
	''' first sum is 1250.50 and the second is -300, Balance ends at 950.50. If both return no row
	''' or a null sum, it stays 0.00. CmdPlay_Click and CmdStop_Click bracket all the database work.
	''' </summary>
	Private Sub Carica_Dati()
		
		Call CmdPlay_Click(Me)
		
		DataInizio.Text = DateSerial(Year(DataChiusura.Text), 1, 1)
		
		' Sums euro deposits minus withdrawals for entries whose reporting project is marked
		' co-financed (cofin neither 0 nor null), dated within the period inclusive, with
		' idprogetto above 10000001. The inner join on conti drops entries that have no matching
		' account.
		sql = "SELECT  " 
		sql = sql & vbCrLf & " SUM(partitadoppia.EuroDepositi  - partitadoppia.EuroPrelievi) AS OneriEuro"
		
		sql = sql & vbCrLf & " from partitadoppia inner join AreaBilProgetti on AreaBilProgetti.idprogetto =partitadoppia.idprogettorendiconto"
		sql = sql & vbCrLf & " inner JOIN conti ON partitadoppia.IDConto = conti.IdConto"
		sql = sql & vbCrLf & " where "
		sql = sql & vbCrLf & " not  (AreaBilProgetti.cofin = 0 or  AreaBilProgetti.cofin is null)"
		sql = sql & vbCrLf & " and   ( partitadoppia.DataTransazione between " & StringaData(CDate(DataInizio.Text)) & " and " & StringaData(CDate(DataChiusura.Text)) & ")"
		sql = sql & vbCrLf & " and   (partitadoppia.idprogetto > 10000001)"

		Dim Rec As Recordset
		Rec = rrcd1
		Rec.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, ADODB.ExecuteOptionEnum.adOptionUnspecified)
		
		' An empty result or a null sum gives 0.00 rather than an error, so the second step always
		' has a number to add to.
		If Not Rec.EOF And Not Rec.BOF And Not IsDBNull(Rec.Fields("OneriEuro").Value) Then
			Balance.Text = FormatNumber(Rec.Fields("OneriEuro").Value, 2)
		Else
			Balance.Text = FormatNumber(0, 2)
		End If
		
		Rec.Close()
		Rec = Nothing
		
		' This second sum covers only the income accounts listed below, again for co-financed
		' projects in the period. Unlike the first query, it has no idprogetto bound, and only its
		' SpeseEuro column is read.
		sql = " SELECT "
		sql = sql & vbCrLf & " Sum(ImportoDepositi-importoprelievi) AS Spese, "
		sql = sql & vbCrLf & " Sum(eurodepositi - EuroPrelievi) As SpeseEuro "
		sql = sql & vbCrLf & " from partitadoppia inner join AreaBilProgetti on AreaBilProgetti.idprogetto =partitadoppia.idprogettorendiconto"
		sql = sql & vbCrLf & " where "
		sql = sql & vbCrLf & " not  (AreaBilProgetti.cofin = 0 or  AreaBilProgetti.cofin is null)"
		sql = sql & vbCrLf & " and   ( partitadoppia.DataTransazione between " & StringaData(CDate(DataInizio.Text)) & " and " & StringaData(CDate(DataChiusura.Text)) & ")"
		sql = sql & vbCrLf & " and "
		sql = sql & vbCrLf & "  ("
		sql = sql & vbCrLf & " partitadoppia.idconto =" & Id_ContoProventi
		
		' For a company name containing EVDAREX, the donor income account is left out of the sum.
		If Not Nome_Azienda Like "*EVDAREX*" Then
			sql = sql & vbCrLf & " or "
			sql = sql & vbCrLf & " partitadoppia.idconto =" & Id_ContoProventiDonor
		End If
		
		sql = sql & vbCrLf & " or "
		sql = sql & vbCrLf & " partitadoppia.idconto =" & Id_ContoProventiOng
		sql = sql & vbCrLf & " or "
		sql = sql & vbCrLf & " partitadoppia.idconto =" & Id_ContoProventiOngValorizzati
		
		sql = sql & vbCrLf & " or "
		sql = sql & vbCrLf & " partitadoppia.idconto =" & Id_ContoProventiTerzi
		sql = sql & vbCrLf & " or "
		sql = sql & vbCrLf & " partitadoppia.idconto =" & Id_ContoProventiCParte
		sql = sql & vbCrLf & " or "
		sql = sql & vbCrLf & " partitadoppia.idconto =" & Id_ContoContributiPrivatiVincolati
		sql = sql & vbCrLf & " ) "

		Rec = rrcd1
		Rec.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, ADODB.ExecuteOptionEnum.adOptionUnspecified)
		
		' The formatted first result is parsed back with CDbl before the addition, so Balance.Text
		' must still hold a number at this point.
		If Not Rec.EOF And Not Rec.BOF And Not IsNt(Rec.Fields("speseeuro").Value) Then
			Balance.Text = FormatNumber(CDbl(Balance.Text) + 0 + Rec.Fields("speseeuro").Value, 2)
		Else
			Balance.Text = Balance.Text
		End If
		
		Rec.Close()
		Rec = Nothing
		
		Call CmdStop_Click(Me)
		
	End Sub
	
	''' <summary>
	''' Closing the form hands control back through Back_Form.
	''' </summary>
	Private Sub ChiusuraProgettiiBilancio_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		Call Back_Form()
	End Sub
	
	''' <summary>
	''' On Error Resume Next lets the rest of the setup go on if one step fails. The period defaults
	''' to Id_DataEsercizio through the last day of that year. Focus goes to the closing date so the
	''' user can change the end of the period first.
	''' </summary>
	Private Sub ChiusuraProgettiiBilancio_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		On Error Resume Next
        ComboLingua.Visible = False
        ComboLingua.Text = Id_LinguaClient

        Call TraduciFormChiusuraProgettiiBilancio()

        DataInizio.Text = Format(Id_DataEsercizio, "Short Date")
        DataChiusura.Text = DateSerial(Year(Id_DataEsercizio), 12, 31)
        DataChiusura.Focus()
	End Sub
	
	
	''' <summary>
	''' Translation reads Id_LinguaClient, not the combo's text, so picking an entry only hides the
	''' combo and reapplies the current language.
	''' </summary>
	Private Sub ComboLingua_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.SelectedIndexChanged
		If Not (ComboLingua.Text = "") Then
			ComboLingua.Visible = False
			Call TraduciFormChiusuraProgettiiBilancio()
		End If
	End Sub
	
	
	''' <summary>
	''' The list is rebuilt every time the combo gets focus and offers three codes. The text is then
	''' set from F_Lingua("") and fully selected, so typing replaces it.
	''' </summary>
	Private Sub ComboLingua_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.Enter
		On Error Resume Next
		
		With ComboLingua
			.Items.Clear()
			.Items.Add("EN")
			.Items.Add("ES")
			.Items.Add("IT")
		End With
		ComboLingua.Text = F_Lingua("")
        With ComboLingua
            .Select(0, Len(.Text))
        End With
    End Sub
	
	''' <summary>
	''' Enter (13) or Tab (9) with a non-empty choice does the same as picking from the list. The
	''' key itself is passed on unchanged, and only a code of 0 would be marked handled.
	''' </summary>
	Private Sub ComboLingua_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboLingua.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			If Not (ComboLingua.Text = "") Then
				ComboLingua.Visible = False
				Call TraduciFormChiusuraProgettiiBilancio()
			End If
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

    ''' <summary>
    ''' KeyCode 117 is F6. Dividing KeyData by &amp;H10000 keeps only the modifier bits, so Shift =
    ''' 0 means F6 was pressed alone.
    ''' </summary>
    Private Sub Balance_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Balance.KeyUp
        Dim KeyCode As Short = e.KeyCode
        Dim Shift As Short = e.KeyData \ &H10000

        If KeyCode = 117 And Shift = 0 Then
            sql = " where "
            sql = sql & vbCrLf & " not  (AreaBilProgetti.cofin = 0 or  AreaBilProgetti.cofin is null)"
            sql = sql & vbCrLf & " and   ( partitadoppia.DataTransazione between " & StringaData(CDate(DataInizio.Text)) & " and " & StringaData(CDate(DataChiusura.Text)) & ")"
            sql = sql & vbCrLf & " and   (partitadoppia.idprogetto > 10000001)"
            ' The filter text starts at the join to AreaBilProgetti and uses the alias P for
            ' partitadoppia, so it is not a full query on its own and its reader must supply the
            ' rest with that alias.
            sql = " inner join AreaBilProgetti on AreaBilProgetti.idprogetto =P.idprogettorendiconto"
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " not  (AreaBilProgetti.cofin = 0 or  AreaBilProgetti.cofin is null)"
            sql = sql & vbCrLf & " and   ( P.DataTransazione between " & StringaData(CDate(DataInizio.Text)) & " and " & StringaData(CDate(DataChiusura.Text)) & ")"
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & "  ("

            ' The detail list also includes the restricted private contributions account. For
            ' EVDAREX it shows only the main income account.
            If Not Nome_Azienda Like "*EVDAREX*" Then
                sql = sql & vbCrLf & " P.idconto = " & Id_ContoProventiCParte()
                sql = sql & vbCrLf & " or"
                sql = sql & vbCrLf & " P.idconto = " & Id_ContoProventiOng()
                sql = sql & vbCrLf & " or"
                sql = sql & vbCrLf & " P.idconto = " & Id_ContoProventiOngValorizzati()
                sql = sql & vbCrLf & " or"
                sql = sql & vbCrLf & " P.idconto = " & Id_ContoProventiTerzi()
                sql = sql & vbCrLf & " or"
                sql = sql & vbCrLf & " P.idconto = " & Id_ContoContributiPrivatiVincolati()
                sql = sql & vbCrLf & " or"
                sql = sql & vbCrLf & " P.idconto = " & Id_ContoProventiDonor()
                sql = sql & vbCrLf & " or"
                sql = sql & vbCrLf & " P.idconto = " & Id_ContoProventi()
            Else
                sql = sql & vbCrLf & " P.IdConto = " & Id_ContoProventi()
            End If

            sql = sql & vbCrLf & " ) "

            ' The filter goes through the shared Id_StringaFiltro, and any remaining partitadoppia
            ' reference is turned into P. MovimentiSAL is then opened, and this form hides rather
            ' than closes, so it stays loaded.
            Id_StringaFiltro = sql
            Id_StringaFiltro = Replace(Id_StringaFiltro, "partitadoppia", "P")
            LoadForm("MovimentiSAL", True)
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' The busy cursor shows while SitgenChiusure loads. This form is then hidden, not closed.
    ''' </summary>
    Private Sub Button24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button24.Click
        Cursor = Cursors.AppStarting
        LoadForm("SitgenChiusure", True)
        Hide()
        Cursor = Cursors.Default
    End Sub
	
	''' <summary>
	''' Any code other than EN, ES, PO and FR falls to the Italian texts, including the IT offered
	''' by the combo. On Error Resume Next keeps one failing assignment from stopping the rest.
	''' Label2 names F6, matching the key handled in Balance_KeyUp.
	''' </summary>
	Private Sub TraduciFormChiusuraProgettiiBilancio()
		On Error Resume Next
		
		Select Case Id_LinguaClient
			
			Case "EN"
                Button24.Text = "Sitgen"

                Command1.Text = "2 - Closing of Co-financed Projects"
                Command3.Text = "1 - Provisions Cofin projects "
                Command4.Text = "3 - Closing Projects not Co-financed"
                Label1.Text = "Period"
                Label2.Text = "Balance to be recorded (F6 for detail list)"
                Label21.Text = "Enter Revenues/Payables for projects"

            Case "ES"
                Button24.Text = "Sitgen"

                Command1.Text = "2 - Cierre de Proyectos Cofinanciados"
                Command3.Text = "1 - Disposiciones proyectos Cofin"
                Command4.Text = "3 - Clausura Los proyectos no cofinanciados"
                Label1.Text = "Período"
                Label2.Text = "Saldo a registrar (F6 para lista detallada)"
                Label21.Text = "Entrar Ingresos dos proyectos"
            Case "PO"
                Button24.Text = "Sitgen"

                Command1.Text = "2 - Encerramento de Projetos Cofinanciados"
                Command3.Text = "1 - Disposições projeta Cofin"
                Command4.Text = "3 - Encerramento projectos co-financiados não"
                Label1.Text = "Período"
                Label2.Text = "Saldo a ser registrado (F6 para lista detalhada)"
                Label21.Text = "Ingresar Renda do Projeto"

            Case "FR"
                Button24.Text = "Sitgen"

                Command1.Text = "2 - Clôture des Projets Cofinancés"
                Command3.Text = "1 - Dispositions projets COFIN"
                Command4.Text = "3 - Closing projets cofinancés pas"
                Label1.Text = "Période"
                Label2.Text = "Solde à Entrez (F6 pour liste détaillée)"
                Label21.Text = "Entre Revenu du projet"

            Case Else
                Button24.Text = "Sitgen"

                Command1.Text = "2 - Chiusura Progetti Cofinanziati"
                Command3.Text = "1 - Accantonamenti progetti Cofin"
                Command4.Text = "3 - Chiusura Progetti non Cofinanziati"
                Label1.Text = "Periodo"
                Label2.Text = "Saldo da registrare (F6 per lista dett.)"
                Label21.Text = "Registra proventi dei progetti per Bilancio"
        End Select
	End Sub
End Class
