' Edits the extra-accounting double-entry rows of one transaction, selected by the shared
' transaction number, sede and project values. Loading reads header values from the first matching
' row into shared variables and controls, then fills the combos and lays out the form. Aggiorna
' later writes the form's values back onto the matching rows and recomputes each row's exchange
' rate. Calcola_balance sums the row amounts into the total boxes and balances.
' ControllaQuadriBilancio sets the shared verofalso flag when an account and its group are missing
' or do not match.
Imports ADODB

Partial Friend Class M_Partitadoppia_Extra
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Administrative sede id, read from the first matching row in Load and written back to each
	''' row by Aggiorna.
	''' </summary>
	Private C_SedeAmm As Double
	''' <summary>
	''' Local-currency balance (Dare minus Avere) computed by Calcola_balance; Totale_e holds the
	''' euro counterpart.
	''' </summary>
	Private Totale As Double
	Private Totale_e As Decimal
	Private Correzione As Boolean
	''' <summary>
	''' These four running totals are reset to zero in Load before each read of the rows.
	''' </summary>
	Private LocaleDare As Decimal
	Private LocaleAvere As Decimal
	Private SedeDare As Decimal
	Private SedeAvere As Decimal
	''' <summary>
	''' Set to False only during Load.
	''' </summary>
	Private Modifica_progettorendiconto As Boolean

	Public WithEvents Eurodare As System.Windows.Forms.TextBox
	Public WithEvents Euroavere As System.Windows.Forms.TextBox
	Public WithEvents avere As System.Windows.Forms.TextBox
	Public WithEvents Dare As System.Windows.Forms.TextBox
	Public WithEvents sede As System.Windows.Forms.TextBox
	Public WithEvents Nrmov As System.Windows.Forms.TextBox

	Public Sub Aggiorna()

        Variabile_passaggio = Sede_Passaggio

Creatblinput_ext:

        ' Uses the same filter as Load, so it updates the rows the form was loaded from as long as
        ' the shared values have not changed since.
        tblinput1 = "SELECT * FROM PartitaDoppiaExtra WHERE PartitaDoppiaExtra.NumeroTransazione = "
        tblinput1 = tblinput1 & N_transizione
        tblinput1 = tblinput1 & " and idsede = "
        tblinput1 = tblinput1 & Sede_Passaggio
        tblinput1 = tblinput1 & " and idprogettorendiconto = " & Id_Progetto
        rrcd4.Open(tblinput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' With no matching rows the loop is skipped, but the recordset is still closed.
        If rrcd4.EOF = True Then
            GoTo Nonesistementytest_ext
        End If

Moveztest_ext:
        rrcd4.MoveFirst()
        Do While Not rrcd4.EOF
            ' Rows with another transaction number are left untouched and the cursor just
            ' advances.
            If rrcd4.Fields("numerotransazione").Value <> N_transizione Then
                GoTo noazione_ext
            End If
            ' dataFattura first takes the transaction date. It is overwritten below only when IsNt
            ' does not hold for the invoice date box.
            rrcd4.Fields("dataTransazione").Value = Data.Text
            rrcd4.Fields("dataFattura").Value = Data.Text
            rrcd4.Fields("DataReport").Value = Data_report.Text
            rrcd4.Fields("IdValuta").Value = C_Valuta
            If Not IsNt(DataFattura.Text) Then rrcd4.Fields("DataFattura").Value = DataFattura.Text
            If Not IsNt(NumeroFattura.Text) Then rrcd4.Fields("NumerofatturaAcquisto").Value = NumeroFattura.Text
            rrcd4.Fields("idsedeamm").Value = C_SedeAmm
            rrcd4.Fields("idsedecompetenza").Value = C_SedeCompetenza
            rrcd4.Fields("idprogettorendiconto").Value = Id_Progetto
            ' The rate starts at 1 and stays 1 when IsNt holds for the euro sum or the foreign sum
            ' of the row.
            rrcd4.Fields("TassoCambio").Value = 1
            ' Example: importodepositi 150 and importoprelievi 0 with eurodepositi 100 and
            ' europrelievi 0 give 150 / 100 = 1.5, stored rounded to six decimals.
            If IsNt(rrcd4.Fields("eurodepositi").Value + rrcd4.Fields("europrelievi").Value) Or IsNt(rrcd4.Fields("importodepositi").Value + rrcd4.Fields("importoprelievi").Value) Then
            Else
                rrcd4.Fields("TassoCambio").Value = Math.Round((rrcd4.Fields("importodepositi").Value + rrcd4.Fields("importoprelievi").Value) / (rrcd4.Fields("eurodepositi").Value + rrcd4.Fields("europrelievi").Value), 6)

            End If
            ' A CheckState of 1 is Checked, so only a ticked Check3 marks the row as definito.
            If Not Check3.CheckState = 1 Then rrcd4.Fields("definito").Value = 0 Else rrcd4.Fields("definito").Value = True
            ' Each row is saved through Cn_rcd1Update before the cursor moves on.
            Cn_rcd1Update(rrcd4)
noazione_ext:
            rrcd4.MoveNext()
        Loop
Nonesistementytest_ext:
        rrcd4.Close()
        Close_rrcd()


    End Sub

    Private Sub M_Partitadoppia_Extra_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        TraduciFormM_partitadoppia_Extra()
        ' The previous ScadenziarioYN value is kept in ScadenziarioTemp before ScadenziarioYN is
        ' forced to 1.
        ScadenziarioTemp = ScadenziarioYN
        ScadenziarioYN = 1

        '26-11-2020 modifica x aggiunta uno default su set progettorendiconto 'chiamato solo in caricamento'
        Modifica_progettorendiconto = False
		Nrmov.Text = N_transizione
		' An error while filling the currency combo is skipped, and loading goes on.
		On Error Resume Next
		CaricaCB(DCValute, StringaCaricaValute(1), "Descrizione", "ID")
		On Error Resume Next
		Correzione = False
		On Error GoTo Errore_Carica
		Dim rrcd4 As ADODB.Recordset
		C_ProgettoRendiconto = Id_Progetto
		tblinput1 = "SELECT * FROM PartitaDoppiaExtra WHERE NumeroTransazione = "
		tblinput1 = tblinput1 & N_transizione
		tblinput1 = tblinput1 & " and idsede = "
		tblinput1 = tblinput1 & Sede_Passaggio
		tblinput1 = tblinput1 & " and idprogettorendiconto = "
		tblinput1 = tblinput1 & Id_Progetto
		rrcd4 = New ADODB.Recordset
		rrcd4.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		LocaleDare = 0
		LocaleAvere = 0
		SedeDare = 0
		SedeAvere = 0
		' With no rows the header reads are skipped, and the shared variables and controls keep
		' their current values.
		If rrcd4.EOF Then
			GoTo Nonesistementy
		End If
		'per evitare errori se non ci sono dati, rrcd4.MoveFirst 
		On Error Resume Next
		' Under Resume Next, a failing field read leaves that variable or control unchanged and
		' the following reads still run.
		rrcd4.MoveFirst()
		C_SedeCompetenza = rrcd4.Fields("idsedecompetenza").Value
		C_SedeAmm = rrcd4.Fields("idsedeamm").Value
		Check3.CheckState = If(CBool(rrcd4.Fields("definito").Value), CheckState.Checked, CheckState.Unchecked)
		C_Valuta = rrcd4.Fields("IdValuta").Value
		Data.Text = rrcd4.Fields("dataTransazione").Value
		Data_report.Text = rrcd4.Fields("DataReport").Value
Nonesistementy:
		rrcd4.Close()
		sede.Text = CaricaValore("elencosedi", "città", "idsede", Sede_Passaggio)

		Nrmov.Text = N_transizione
		Variabile_passaggio = Sede_Passaggio

		Label21.Text = "Correzione Prima Nota - Extra Contabile"

		On Error Resume Next
		' Each contact is shown as its company name followed by its badge, sorted by that combined
		' text.
		CaricaCB(DataCombo2, "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà From contatti ORDER BY NomeSocietà  + ' ' + Badge", "nomesocietà", "idcontatto")

		On Error Resume Next
		On Error Resume Next
		CaricaDcBItem()
		Carica_Valuta()

		Azzera()
		Ridimensiona()
		Visualizza()
		Me.Visible = True
		DcBItem.Enabled = True
		DcBItem.Visible = True

		' The same query runs again after Azzera, Ridimensiona and Visualizza, so the first row's
		' header values are the last ones applied to the shared variables and controls.
		rrcd4.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		LocaleDare = 0
		LocaleAvere = 0
		SedeDare = 0
		SedeAvere = 0
		If rrcd4.EOF = True Then
		Else
			'per evitare errori se non ci sono dati, rrcd4.MoveFirst 
			On Error Resume Next
			rrcd4.MoveFirst()
			C_SedeCompetenza = rrcd4.Fields("idsedecompetenza").Value
			C_SedeAmm = rrcd4.Fields("idsedeamm").Value
			Check3.CheckState = If(CBool(rrcd4.Fields("definito").Value), CheckState.Checked, CheckState.Unchecked)
			C_Valuta = rrcd4.Fields("IdValuta").Value
			Data.Text = rrcd4.Fields("dataTransazione").Value
			Data_report.Text = rrcd4.Fields("DataReport").Value
		End If
		rrcd4.Close()
		Exit Sub
' Any error while this handler is active shows its description, then execution resumes at the
' statement after the failing one.
Errore_Carica:
		MsgBox(Err.Description)
		Resume Next
	End Sub
	Private Sub Calcola_balance()
        Dim rrcdtotali As Recordset
		Dim somma_dare As Double
		Dim somma_avere As Double
        Dim somma_dare_euro As Double
        Dim somma_avere_euro As Double
        rrcdtotali = New Recordset
        ' The sums cover every row of the transaction and sede regardless of project, unlike the
        ' queries in Load and Aggiorna.
        rrcdtotali.Open("SELECT Sum(PartitaDoppiaExtra.importoDepositi) AS SommaDiDepositi, Sum(PartitaDoppiaExtra.importoPrelievi) AS SommaDiPrelievi,Sum(PartitaDoppiaExtra.euroDepositi) AS SommaDieuroDepositi, Sum(PartitaDoppiaExtra.euroPrelievi) AS SommaDieuroPrelievi FROM PartitaDoppiaExtra where PartitaDoppiaExtra.NumeroTransazione=" & N_transizione & " and PartitaDoppiaExtra.idsede=" & Sede_Passaggio, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not IsNt(rrcdtotali.Fields(0).Value) Then
            Dare.Text = FormatNumber(rrcdtotali.Fields(0).Value, 2)
        Else
            Dare.Text = "0,00"
        End If
        ' The balance is computed from the formatted text, so each sum is rounded to two decimals
        ' before subtraction. A null sum counts as zero through the 0,00 text.
        somma_dare = CDbl(Dare.Text) + 0

        If Not IsNt(rrcdtotali.Fields(1).Value) Then
            avere.Text = FormatNumber(rrcdtotali.Fields(1).Value, 2)
        Else
            avere.Text = "0,00"
        End If
        somma_avere = CDbl(avere.Text) + 0
        ' Example: deposits of 100 and withdrawals of 40 give a saldo of 60.
        Totale = (somma_dare) - (somma_avere)
        saldo.Text = FormatNumber(Totale, 2)

        If Not IsNt(rrcdtotali.Fields(2).Value) Then
            Eurodare.Text = FormatNumber(rrcdtotali.Fields(2).Value, 2)
        Else
            Eurodare.Text = "0,00"
        End If
        somma_dare_euro = CDbl(Eurodare.Text) + 0

        If Not IsNt(rrcdtotali.Fields(3).Value) Then
            Euroavere.Text = FormatNumber(rrcdtotali.Fields(3).Value, 2)
        Else
            Euroavere.Text = "0,00"
        End If
        somma_avere_euro = CDbl(Euroavere.Text) + 0
        Totale_e = (somma_dare_euro) - (somma_avere_euro)
        saldoeuro.Text = FormatNumber(Totale_e, 2)
        rrcdtotali.Close()


    End Sub

    Private Sub ControllaQuadriBilancio()
        ' verofalso ends True when the account or its group is missing or when the two do not
        ' match. It ends False only when both exist and match.
        verofalso = False
        Dim rcdquadribilancio As Recordset
        Dim rcdquadribilanciogruppo As Recordset

        ' The group is found from the account through Conto_Collegato before either value is
        ' checked.
        C_IdGruppo = Conto_Collegato(C_Conto)
        ' Resume Next lets Close calls on unopened recordsets and field reads on empty results
        ' continue without stopping.
        On Error Resume Next
        rcdquadribilancio = New ADODB.Recordset

        rcdquadribilanciogruppo = New ADODB.Recordset


        If IsNt(C_Conto) = False And IsNt(C_IdGruppo) = False Then
            With rcdquadribilancio
                .Open("select * from conti where idconto = " & C_Conto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not .EOF Then
                    .MoveFirst()
                End If
            End With

            With rcdquadribilanciogruppo
                .Open("select * from gruppicoge where idgruppo = " & C_IdGruppo, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If Not .EOF Then
                    .MoveFirst()
                End If
            End With
        Else
            rcdquadribilancio.Close()
            rcdquadribilanciogruppo.Close()
            verofalso = True
            Exit Sub
        End If

        ' The account and group are compatible when the group's IdMacro equals the account's
        ' Idmastro.
        If rcdquadribilanciogruppo.Fields("IdMacro").Value <> rcdquadribilancio.Fields("Idmastro").Value Then
            MsgBox(S_WarnNonCompatibile)
            verofalso = True
        Else
            verofalso = False
        End If
        rcdquadribilancio.Close()
        rcdquadribilanciogruppo.Close()
    End Sub

End Class
