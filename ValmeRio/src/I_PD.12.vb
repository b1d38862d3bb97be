' Fills the form's edit fields from one row of a per-machine temporary ledger table, clears them
' back to defaults, and totals that table into balance fields. Visualizza and VisualizzaDivert
' read the row whose idtransazione is selected in DataGrid2, over the shared connection cn, and
' store ids in I_PD_Variabili and the shared N_riga and N_Badge. Azzera resets those shared values
' and reloads the contact list. Calcola_balance sums the whole table, whatever row is selected.
Option Strict Off
Option Explicit On

Imports ADODB

Partial Friend Class I_PD
    Inherits System.Windows.Forms.Form

	Private Sub Visualizza()
		
        Dim Rs As Recordset = New ADODB.Recordset
		'apro il recordset per la visualizzazione dei dati modificabili
		'cercando quelli che hanno
        N_riga = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idtransazione").Value
		
        ' With no transaction id selected the method returns before querying, and every field
        ' keeps its previous content.
        If IsNothing.IsNt(N_riga) = True Then Exit Sub
		
		' The table name ends with the machine name and the id is appended as is, e.g. NomePc
		' "PC1" and N_riga 57 give "Select * FROM TempLggPC1 where idtransazione=57".
		Rs.Open("Select * FROM TempLgg" & ApriDbSede.NomePc & " where idtransazione=" & N_riga, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		
		'conto
		If IsNothing.IsNt(Rs.Fields("idconto").Value) = False Then
            I_PD_Variabili.PD_Conto = CDbl(Rs.Fields("idconto").Value)
            ' PD_Conto is assigned first because it is the key passed to the lookup that fills the
            ' account text.
            DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Conto)
			
		End If
		' contatti
		If IsNothing.IsNt(Rs.Fields("idContatto").Value) = False Then
            I_PD_Variabili.PD_Contatto = CInt(Rs.Fields("idContatto").Value)

            DcContatti.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", PD_Contatto)

		End If
		'depositi
		If IsNumeric(Rs.Fields("eurodepositi").Value) = True Then
            ' Amounts are shown only when numeric; otherwise the box keeps its earlier text, such
            ' as the "0,00" that Azzera writes.
            Eurodepositi.Text = FormatNumber(Rs.Fields("eurodepositi").Value, 2)
		End If
		'prelievi
		If IsNumeric(Rs.Fields("europrelievi").Value) = True Then
			
            Europrelievi.Text = FormatNumber(Rs.Fields("europrelievi").Value, 2)
		End If
		'euro Valore depositi
		
		If IsNumeric(Rs.Fields("importodepositi").Value) = True Then
            ImportoDepositi.Text = FormatNumber(Rs.Fields("importodepositi").Value, 2)
		End If
		
		'Euro valore prelievi
		If IsNumeric(Rs.Fields("importoprelievi").Value) = True Then
            ImportoPrelievi.Text = FormatNumber(Rs.Fields("importoprelievi").Value, 2)
		End If
		'Descrizione
		If IsNothing.IsNt(Rs.Fields("Description").Value) = False Then
            Description.Text = Rs.Fields("Description").Value
		End If
		'Ref_Nr
		If IsNothing.IsNt(Rs.Fields("Ref_Nr").Value) = False Then
            Ref_Nr.Text = Rs.Fields("Ref_Nr").Value
		End If
		'NrPr
		If Not IsDBNull(Rs.Fields("NrPr").Value) = True Then
            NrPr.Text = Rs.Fields("NrPr").Value
		End If
		'Quantita
		If Not IsDBNull(Rs.Fields("Quantita").Value) = True Then
            Quantita.Text = Rs.Fields("Quantita").Value
		End If
		'progetto
		If IsNothing.IsNt(Rs.Fields("idprogetto").Value) = False Then

            ' The project id is stored for later use, but no control is updated from it here.
            I_PD_Variabili.PD_ProgR = CDbl(Rs.Fields("idprogetto").Value)

		End If
		'Fatture
		If IsNothing.IsNt(Rs.Fields("NumerofatturaAcquisto").Value) = False Then
            NumeroFattura.Text = Rs.Fields("NumerofatturaAcquisto").Value
		End If
		
		If IsNothing.IsNt(Rs.Fields("DataFattura").Value) = False Then
            DataFattura.Text = Rs.Fields("DataFattura").Value
		End If
		'Correzione Nota del Datore
        Check3.CheckState = System.Windows.Forms.CheckState.Unchecked
        ' Check3 is cleared first, so a row with no correction never keeps the previous row's
        ' tick.
        If IsNothing.IsNt(Rs.Fields("Correzione").Value) = False Then Check3.CheckState = System.Windows.Forms.CheckState.Checked

        ' From here errors are ignored, so a missing column or a null nrRes or Badge does not stop
        ' Rs.Close and Visualizza_Valuta from running.
        On Error Resume Next

        NrRes.Text = Rs.Fields("nrRes").Value
		
		
        N_Badge = Rs.Fields("Badge").Value
		
		If IsNothing.IsNt(N_Badge) = False Then
			
            ' A badge, when present, replaces the contact name found through idContatto.
            DcContatti.Text = CaricaLikeValore("contatti", "nomesocietà", "Badge", N_Badge)
			
		End If
        Rs.Close()

        Visualizza_Valuta()

    End Sub
    ''' <summary>
    ''' Loads the selected row like Visualizza, but shows deposit values in the withdrawal boxes and
    ''' the reverse. It may show a donor in place of the contact, does not fill NrRes or look up by
    ''' badge, and sets N_riga back to 0.
    ''' </summary>
    Private Sub VisualizzaDivert()

        Dim Rs As Recordset = New ADODB.Recordset
        'apro il recordset per la visualizzazione dei dati modificabili
        'cercando quelli che hanno
        N_riga = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idtransazione").Value

        If IsNothing.IsNt(N_riga) = True Then Exit Sub

        Rs.Open("Select * FROM TempLgg" & ApriDbSede.NomePc & " where idtransazione=" & N_riga, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        'conto
        If IsNothing.IsNt(Rs.Fields("idconto").Value) = False Then
            I_PD_Variabili.PD_Conto = CDbl(Rs.Fields("idconto").Value)
            DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Conto)

        End If
        ' contatti
        If IsNothing.IsNt(Rs.Fields("idContatto").Value) = False Then
            I_PD_Variabili.PD_Contatto = CInt(Rs.Fields("idContatto").Value)

            DcContatti.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", PD_Contatto)

        End If
        Visualizza_Valuta()

        If IsNumeric(Rs.Fields("eurodepositi").Value) = True Then
            ' Cross-assignment: eurodepositi goes to Europrelievi, and each pair below is swapped
            ' the same way.
            Europrelievi.Text = FormatNumber(Rs.Fields("eurodepositi").Value, 2)
        End If
        'prelievi
        If IsNumeric(Rs.Fields("europrelievi").Value) = True Then

            Eurodepositi.Text = FormatNumber(Rs.Fields("europrelievi").Value, 2)
        End If
        'euro Valore depositi

        If IsNumeric(Rs.Fields("importodepositi").Value) = True Then
            ImportoPrelievi.Text = FormatNumber(Rs.Fields("importodepositi").Value, 2)
        End If

        'Euro valore prelievi
        If IsNumeric(Rs.Fields("importoprelievi").Value) = True Then
            ImportoDepositi.Text = FormatNumber(Rs.Fields("importoprelievi").Value, 2)
        End If
        'Descrizione
        If IsNothing.IsNt(Rs.Fields("Description").Value) = False Then
            Description.Text = Rs.Fields("Description").Value
        End If
        'Ref_Nr
        If IsNothing.IsNt(Rs.Fields("Ref_Nr").Value) = False Then
            Ref_Nr.Text = Rs.Fields("Ref_Nr").Value
        End If
        'NrPr
        If Not IsDBNull(Rs.Fields("NrPr").Value) = True Then
            NrPr.Text = Rs.Fields("NrPr").Value
        End If
        'Quantita
        If Not IsDBNull(Rs.Fields("Quantita").Value) = True Then
            Quantita.Text = Rs.Fields("Quantita").Value
        End If
        'progetto
        If IsNothing.IsNt(Rs.Fields("idprogetto").Value) = False Then

            I_PD_Variabili.PD_ProgR = CDbl(Rs.Fields("idprogetto").Value)

        End If
        'Fatture
        If IsNothing.IsNt(Rs.Fields("NumerofatturaAcquisto").Value) = False Then
            NumeroFattura.Text = Rs.Fields("NumerofatturaAcquisto").Value
        End If

        If IsNothing.IsNt(Rs.Fields("DataFattura").Value) = False Then
            DataFattura.Text = Rs.Fields("DataFattura").Value
        End If
        'Correzione Nota del Datore
        Check3.CheckState = System.Windows.Forms.CheckState.Unchecked
        If IsNothing.IsNt(Rs.Fields("Correzione").Value) = False Then Check3.CheckState = System.Windows.Forms.CheckState.Checked

        ' When IdProgettoAdmin is set it is used as a contact id, overriding the contact chosen
        ' above, and Label5 becomes "Donor" until Azzera restores it.
        If Not IsDBNull(Rs.Fields("IdProgettoAdmin").Value) Then

            I_PD_Variabili.PD_Contatto = CInt(Rs.Fields("IdProgettoAdmin").Value)
            Label5.Text = "Donor"
            DcContatti.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", PD_Contatto)

        End If

        On Error Resume Next


        N_Badge = Rs.Fields("Badge").Value
        Rs.Close()
        ' N_riga is cleared after the row is shown, unlike in Visualizza, where it keeps the last
        ' id.
        N_riga = 0
    End Sub
    ''' <summary>
    ''' Resets the edit fields, ids and contact list; errors are ignored throughout, so one failing
    ''' step does not stop the rest.
    ''' </summary>
    Private Sub Azzera()
        On Error Resume Next
        DCBItem.Text = ""
        ' conto
        DCBItem.Text = ""
        DcContatti.Text = ""
        	On Error Resume Next

        On Error Resume Next
        Eurodepositi.Text = "0,00"
        Europrelievi.Text = "0,00"
        ImportoDepositi.Text = "0,00"
        ImportoPrelievi.Text = "0,00"
        Quantita.Text = ""

        NrRes.Text = ""
        'contatti         
        PD_Conto = False
        PD_Contatto = False
        N_Badge = ""
        Tuttibi = False
        ' PD_ProgR is not reset, so the project text is reloaded from the last project id set.
        DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)

        Me.Cursor = Cursors.Default
        On Error Resume Next

        Dim sql As String
        ' Lists only contacts that are not closed, each shown as name then badge, e.g. "Alfa" with
        ' badge "B12" shows "Alfa B12"; the ORDER BY uses the same expression.
        sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà FROM contatti WHERE NOT Chiuso = 1"
        N_Badge = ""

        sql = sql & vbCrLf & " ORDER BY NomeSocietà" & " + ' ' + Badge"

        CaricaCB2(DcContatti, sql, "nomesocietà", "idcontatto")

        On Error Resume Next
        ' Restores the label that VisualizzaDivert may have changed to "Donor".
        Label5.Text = "Contatto"


    End Sub
    ''' <summary>
    ''' Sums the four amount columns of the whole per-machine table and shows each total with two
    ''' decimals plus two balances, deposits minus withdrawals.
    ''' </summary>
    Private Sub Calcola_balance()

        Dim ValDare As Double
        Dim ValAvere As Double
        Dim ValEurodare As Double
        Dim ValEuroavere As Double

        Dim rs As New Recordset


        ' -------------------------- calcolo il bilancio in maniera soft
        rs.Open("SELECT Sum(importoDepositi) AS SommaDiDepositi, Sum(importoPrelievi) AS SommaDiPrelievi," & "Sum(euroDepositi) AS SommaDieuroDepositi, Sum(euroPrelievi) AS SommaDieuroPrelievi" & " FROM templgg" & ApriDbSede.NomePc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        Euroavere.Text = "0,00"
        Eurodare.Text = "0,00"
        ' A null sum, as returned for an empty table, is shown as "0,00".
        If IsDBNull(rs.Fields(0).Value) = False Then
            ' TriState.False drops the leading zero, so a sum of 0.5 shows as ",50"; the value is
            ' then parsed back from this text.
            Dare.Text = FormatNumber(rs.Fields(0).Value, 2, TriState.False)
        Else
            Dare.Text = "0,00"
        End If

        ' The total is read back from the formatted text, so CDbl must accept the current
        ' culture's separators.
        ValDare = CDbl(Dare.Text) + 0

        If Not IsDBNull(rs.Fields(1).Value) Then
            avere.Text = FormatNumber(rs.Fields(1).Value, 2, TriState.False)
        Else
            avere.Text = "0,00"
        End If

        ValAvere = CDbl(avere.Text) + 0
        ' For example 1.200,00 in deposits and 300,00 in withdrawals give a balance of 900,00.
        Totale = ValDare - ValAvere

        saldo.Text = FormatNumber(Totale, 2, TriState.False)
        If IsDBNull(rs.Fields(2).Value) = False Then
            Eurodare.Text = FormatNumber(rs.Fields(2).Value, 2, TriState.False)
        Else
            Eurodare.Text = "0,00"
        End If

        ValEurodare = CDbl(Eurodare.Text) + 0
        If Not IsDBNull(rs.Fields(3).Value) Then

            Euroavere.Text = FormatNumber(rs.Fields(3).Value, 2, TriState.False)

        Else
            Euroavere.Text = "0,00"
        End If
        ' Closing here is possible because the last sum has already been copied into
        ' Euroavere.Text.
        rs.Close()

        ValEuroavere = CDbl(Euroavere.Text) + 0
        ' The euro balance follows the same rule as the first, euro deposits minus euro
        ' withdrawals.
        Totale_e = ValEurodare - ValEuroavere

        saldoeuro.Text = FormatNumber(Totale_e, 2, TriState.False)

    End Sub
End Class
