' Loads one row of a temporary transaction table into the form, fills the account list with a
' query picked by the checked option button, and drives data entry from VAT register to date, VAT
' treatment, account and line description. The routines share form-level state: Visualizza sets
' C_Conto, C_ProgettoRendiconto and C_traiva, which CaricaDcBitem and VisualizzaTrattamentoIva
' then read. Choosing a register fills the date through CaricaDataReg and moves focus to it. The
' register and treatment combos send focus back to Combo4 while tipoiva is unset, so the VAT type
' has to be chosen first.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Friend Class I_IvaIntra
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Reads the row whose idtransazione equals N_riga and copies its account, amounts,
    ''' description, project and VAT treatment into the controls. On Error Resume Next skips any
    ''' failing step, such as FormatNumber on a null amount, and the affected control keeps its
    ''' previous text.
    ''' </summary>
    Private Sub Visualizza()
        Dim Rs As ADODB.Recordset
        On Error Resume Next
        If IsNt(N_riga) Then Exit Sub
        Rs = New ADODB.Recordset

        ' N_riga is concatenated without quotes, so it is compared as a number.
        Rs.Open("Select * from  " & NomeTemp & " where idtransazione=" & 
                N_riga, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' A null account is stored as 0 so C_Conto always holds a number for the lookups below.
        If Not IsNt(Rs.Fields("IdConto").Value) Then
            C_Conto = Rs.Fields("IdConto").Value
        Else
            C_Conto = 0
        End If


        ' Uses the same name-then-code expression as the default, Option11 and Option12 lists, so
        ' the text matches one of their items.
        DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_Conto)

        ImportoDepositi.Text = FormatNumber(Rs.Fields("ImportoDepositi").Value, 2)
        ImportoPrelievi.Text = FormatNumber(Rs.Fields("ImportoPrelievi").Value, 2)
        Eurodepositi.Text = FormatNumber(Rs.Fields("eurodepositi").Value, 2)
        Europrelievi.Text = FormatNumber(Rs.Fields("europrelievi").Value, 2)

        If Not IsNt(Rs.Fields("Description").Value) Then DescrizioneRiga.Text = Rs.Fields("Description").Value

        ' When the row has no project, C_ProgettoRendiconto keeps whatever value it already had.
        If Not IsNt(Rs.Fields("idprogettorendiconto").Value) Then
            C_ProgettoRendiconto = Rs.Fields("idprogettorendiconto").Value

        End If
        ' The treatment id feeds VisualizzaTrattamentoIva, which fills the rate and deduction
        ' fields from it.
        If Not IsNt(Rs.Fields("Traiva").Value) Then
            C_traiva = Rs.Fields("Traiva").Value
            If Not IsNt(C_traiva) Then VisualizzaTrattamentoIva()
        End If

        Rs.Close()


    End Sub
	''' <summary>
	''' Builds the account query for DCBItem. Option12 and the default branch build the same query:
	''' project 10000001 plus the report project when one is set. Option10 and Option11 show a
	''' single project, the report project or else 10000001. Option10 also puts the code before the
	''' name, in both the label and the sort order. With C_ProgettoRendiconto = 7, Option12 yields
	''' "(idprogetto = 10000001) or (idprogetto = 7)" and Option10 yields "idprogetto = 7".
	''' </summary>
	Private Sub CaricaDcBitem()
		If Option12.Checked = True Then
			sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
			sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
			sql = sql & vbCrLf & " From conti "
			sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "
			If Not IsNt(C_ProgettoRendiconto) Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " (idprogetto =  " & C_ProgettoRendiconto & ") "
			End If
            sql = sql & vbCrLf & " )"
            ' Account codes ending in ".0", such as "12.0", are left out of the list.
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            ' Any account referenced by a Tipoanagrafica row is excluded.
            sql = sql & vbCrLf & " and not exists (Select idconto from Tipoanagrafica TA where idconto = conti.idconto)"
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"

        ElseIf Option10.Checked = True Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " idprogetto =  "
            If IsNt(C_ProgettoRendiconto) Then
                sql = sql & vbCrLf & " 10000001"
            Else
                ' The value goes right after "idprogetto =" with no line break, which is still
                ' valid SQL.
                sql = sql & C_ProgettoRendiconto
            End If
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " and not exists (Select idconto from Tipoanagrafica TA where idconto = conti.idconto)"
            sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"

        ElseIf Option11.Checked = True Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " idprogetto =  "
            If IsNt(C_ProgettoRendiconto) Then
                sql = sql & vbCrLf & " 10000001"
            Else
                sql = sql & C_ProgettoRendiconto
            End If
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not exists (Select idconto from Tipoanagrafica TA where idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"

        Else
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            If Not IsNt(C_ProgettoRendiconto) Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " (idprogetto =  " & C_ProgettoRendiconto & ") "
            End If
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " and not exists (Select idconto from Tipoanagrafica TA where idconto = conti.idconto)"
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"

        End If

        ' Binds the list first. The text is then set for C_Conto, so the current account stays
        ' shown after the reload.
        CaricaCB(DCBItem, sql, "NomeConto", "Idconto")
        On Error Resume Next
        DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)


	End Sub
    ''' <summary>
    ''' Stores the chosen register and loads its next registration date. A date earlier than
    ''' C_DataDef is moved to the first day of the month after C_DataDef. If C_DataDef is in month
    ''' 12, DateSerial receives month 13 and rolls over to January 1 of the next year.
    ''' </summary>
    Private Sub DCSezionale_SelectionChangeCommitted(eventSender As Object, eventArgs As EventArgs) Handles DCSezionale.SelectionChangeCommitted

        If DCSezionale.SelectedValue Is Nothing Then Exit Sub
        Sezionale_Iva = DCSezionale.SelectedValue
        DCSezionale.Text = DCSezionale.GetItemText(DCSezionale.SelectedItem)

        If Not IsNt(Sezionale_Iva) Then
            CaricaDataReg()
            If CDate(Data.Text) < C_DataDef Then
                Data.Text = DateSerial(Year(C_DataDef), Month(C_DataDef) + 1, 1)
            End If
            Data.Enabled = True
            Data.Focus()
        End If

    End Sub
    ''' <summary>
    ''' Focus is bounced to Combo4 until a VAT type exists. Otherwise the whole text is selected so
    ''' typing replaces it.
    ''' </summary>
    Private Sub DCSezionale_Enter(eventSender As Object, eventArgs As EventArgs) Handles DCSezionale.Enter
        If IsNt(tipoiva) Then
            Combo4.Focus()
            Exit Sub
        End If
        With DCSezionale
            .Select(0, .Text.Length)
        End With
    End Sub

    ''' <summary>
    ''' Enter (13) or Tab (9) confirms the register the same way a selection does. Setting KeyAscii
    ''' to 0 marks the key handled, so it is not passed on to the combo.
    ''' </summary>
    Private Sub DCSezionale_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles DCSezionale.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        If KeyAscii = System.Windows.Forms.Keys.Enter Or KeyAscii = 9 Then
            KeyAscii = 0
            If Not IsNt(Sezionale_Iva) Then
                ' The label is the first two characters of the register id, then its description.
                DCSezionale.Text = CaricaValore("ivasezionale", "LEFT( cast (id as NVARChar(18) ),2) + ' ' + descrizione  as descrizione", "id", Sezionale_Iva)
                CaricaDataReg()
                If CDate(Data.Text) < C_DataDef Then
                    Data.Text = DateSerial(Year(C_DataDef), Month(C_DataDef) + 1, 1)
                End If
                Data.Enabled = True
                Data.Focus()
            End If
        End If

        e.Handled = (KeyAscii = 0)
    End Sub
    ''' <summary>
    ''' Proposes the registration date from the register's last purchase or sales dates, depending
    ''' on tipoiva. If the plain date is later than the "r" date, it is used as is. Otherwise the
    ''' day after the "r" date is used. With a purchase date on day 10 and an "r" date on day 12,
    ''' Data becomes day 13. For a tipoiva outside A, AR, V, VR and VD, Data is left unchanged.
    ''' </summary>
    Private Sub CaricaDataReg()

        TblInput = " select UltimaDataAcquisti,UltimaDataAcquistir, UltimaDatavendite, UltimaDatavenditer from ivasezionale where id = " & Sezionale_Iva

        ' rrcd0 is a shared recordset. It is opened here and closed in Finally, so it must be
        ' closed when this routine starts.
        rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Try

        If rrcd0.EOF = False Then

            If tipoiva = "A" Or tipoiva = "AR" Then
                If CDate(rrcd0.Fields("UltimaDataAcquisti").Value) > CDate(rrcd0.Fields("UltimaDataAcquistir").Value) Then
                    Data.Text = rrcd0.Fields("UltimaDataAcquisti").Value
                    Data_definitiva = Data.Text
                Else
                    ' DateSerial with Day + 1 rolls over month and year ends.
                    Data.Text = DateSerial(Year(rrcd0.Fields("UltimaDataAcquistir").Value), _
                                                      Month(rrcd0.Fields("UltimaDataAcquistir").Value), _
                                                      Day(rrcd0.Fields("UltimaDataAcquistir").Value) + 1)
                    Data_definitiva = Data.Text
                End If
            ElseIf tipoiva = "V" Or tipoiva = "VR" Or tipoiva = "VD" Then

                If CDate(rrcd0.Fields("UltimaDatavendite").Value) > CDate(rrcd0.Fields("UltimaDatavenditer").Value) Then
                    Data.Text = rrcd0.Fields("UltimaDatavendite").Value
                    Data_definitiva = Data.Text
                Else
                    Data.Text = DateSerial(Year(rrcd0.Fields("UltimaDatavenditer").Value), _
                                                      Month(rrcd0.Fields("UltimaDatavenditer").Value), _
                                                      Day(rrcd0.Fields("UltimaDatavenditer").Value) + 1)
                    Data_definitiva = Data.Text
                End If
            End If
        End If
        Catch ex As InvalidCastException
            ' A register with no last dates yet keeps the previous values.
        Finally
            rrcd0.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Clears the rate, deduction and code fields, then fills them from the IvaTrattamento row
    ''' whose IdAutoNumber is C_traiva. If a lookup fails, On Error Resume Next leaves those fields
    ''' blank.
    ''' </summary>
    Private Sub VisualizzaTrattamentoIva()
        On Error Resume Next
        Aliquota.Text = ""
        Detrazione.Text = ""
        TraIva.Text = ""

        DCIvaTrattamento.Text = CaricaValore("IvaTrattamento", "Descrizione", "IdAutoNumber", C_traiva)
        TraIva.Text = CaricaValore("IvaTrattamento", "Sigla", "IdAutoNumber", C_traiva)
        C_tipo = CaricaValore("IvaTrattamento", "Tipo", "IdAutoNumber", C_traiva)
        ' For Tipo 3 to 5 the Aliquota field shows the Articolo value instead of a rate. Tipo 1
        ' shows nothing. Any other Tipo shows the rate with two decimals.
        If C_tipo > 2 And C_tipo < 6 Then
            Aliquota.Text = CaricaValore("IvaTrattamento", "Articolo", "IdAutoNumber", C_traiva)

        ElseIf C_tipo = 1 Then
            Aliquota.Text = ""
            Detrazione.Text = ""
        Else
            Aliquota.Text = FormatNumber(CaricaValore("IvaTrattamento", "Aliquota", "IdAutoNumber", C_traiva), 2)
        End If


        ' When DetrazioneIva is False, the deduction share is shown. When it is True, Tipo 1
        ' blanks both fields and every other Tipo shows 0.00.
        If CaricaValore("IvaTrattamento", "DetrazioneIva", "IdAutoNumber", C_traiva) = False Then
            Detrazione.Text = FormatNumber(CaricaValore("IvaTrattamento", "Quotadetrazione", "IdAutoNumber", C_traiva), 2)
        ElseIf C_tipo = 1 Then
            Aliquota.Text = ""
            Detrazione.Text = ""
        Else
            Detrazione.Text = FormatNumber(0, 2)
        End If

    End Sub
    ''' <summary>
    ''' Treatment 1 is the default. When F_TotaleFattura returns False, or treatment 1 is selected,
    ''' the full list is loaded and C_traiva is forced to 1. Otherwise treatment 1 is hidden by the
    ''' "idautonumber &gt; 1" filter.
    ''' </summary>
    Private Sub DCIvaTrattamento_Enter(eventSender As Object, eventArgs As EventArgs) Handles DCIvaTrattamento.Enter

        If IsNt(tipoiva) Then
            Combo4.Focus()
            Exit Sub
        End If

        If IsNt(C_traiva) Then C_traiva = 1

        If F_TotaleFattura() = False Or C_traiva = 1 Then
            TblInput = "SELECT IdAutoNumber, Sigla, Tipo, Articolo, Aliquota, Descrizione, DetrazioneIva, QuotaDetrazione"

            TblInput &= " From IvaTrattamento"

            TblInput &= " ORDER BY Tipo, Articolo, Aliquota, DetrazioneIva, QuotaDetrazione"

            CaricaCB(DCIvaTrattamento, TblInput, "descrizione",  "IdAutoNumber")

            C_traiva = 1

        Else

            TblInput = "SELECT IdAutoNumber, Sigla, Tipo, Articolo, Aliquota, Descrizione, DetrazioneIva, QuotaDetrazione"
            TblInput &= " From IvaTrattamento"

            TblInput &= " where idautonumber > 1 "
            TblInput &= " ORDER BY Tipo, Articolo, Aliquota, DetrazioneIva, QuotaDetrazione"


            CaricaCB(DCIvaTrattamento, TblInput, "descrizione",  "IdAutoNumber")

        End If

        ' Refreshes the rate and deduction fields for the treatment now in effect.
        VisualizzaTrattamentoIva()


        On Error Resume Next

        With DCIvaTrattamento
            .Select(0, .Text.Length)
        End With

     End Sub
    ''' <summary>
    ''' Stores the picked treatment, refreshes its fields and moves on to the account combo.
    ''' </summary>
    Private Sub DCIvaTrattamento_SelectionChangeCommitted(eventSender As Object, eventArgs As EventArgs) Handles DCIvaTrattamento.SelectionChangeCommitted
        If DCIvaTrattamento.SelectedValue Is Nothing Then Exit Sub
        C_traiva = DCIvaTrattamento.SelectedValue
        DCIvaTrattamento.Text = DCIvaTrattamento.GetItemText(DCIvaTrattamento.SelectedItem)

        VisualizzaTrattamentoIva()
        If C_traiva = 1 Then
            DCBItem.Focus()
        Else
            DCBItem.Focus()
        End If


    End Sub
    ''' <summary>
    ''' Enter or Tab refreshes the treatment fields for C_traiva, moves to the account combo and
    ''' suppresses the key.
    ''' </summary>
    Private Sub DCIvaTrattamento_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles DCIvaTrattamento.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = System.Windows.Forms.Keys.Enter Or KeyAscii = 9 Then
            KeyAscii = 0
            On Error Resume Next

            If Not IsNt(C_traiva) Then
                VisualizzaTrattamentoIva()
                If C_traiva = 1 Then
                    DCBItem.Focus()
                Else
                    DCBItem.Focus()
                End If
            End If
        End If
        e.Handled = (KeyAscii = 0)
    End Sub
    ''' <summary>
    ''' An empty text or the placeholder "Inserisci" is replaced by "&lt;DataCombo2 text&gt;
    ''' Fatt.Num. &lt;invoice number&gt;", cut to 60 characters. A 55-character name plus "
    ''' Fatt.Num. " (11) plus "123" gives 69 characters, trimmed to 60.
    ''' </summary>
    Private Sub DescrizioneRiga_Enter(sender As Object, e As EventArgs) Handles DescrizioneRiga.Enter
        If IsNt(DescrizioneRiga.Text) Or DescrizioneRiga.Text = "Inserisci" Then
            DescrizioneRiga.Text = DataCombo2.Text & " Fatt.Num. " & NumeroFattura.Text

            If Len(DescrizioneRiga.Text) > 60 Then DescrizioneRiga.Text = Mid(DescrizioneRiga.Text, 1, 60)
        End If
        With DescrizioneRiga
            .Select(0, .Text.Length)
        End With
    End Sub
    ''' <summary>
    ''' Only Enter is handled here, not Tab. Focus moves on only when the description is not empty,
    ''' but the key is suppressed either way.
    ''' </summary>
    Private Sub DescrizioneRiga_KeyPress(sender As Object, e As KeyPressEventArgs) Handles DescrizioneRiga.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = System.Windows.Forms.Keys.Enter Then
            KeyAscii = 0
            If Not IsNt(DescrizioneRiga.Text) Then DataCombo3.Focus()
        End If
        e.Handled = (KeyAscii = 0)
    End Sub
    ''' <summary>
    ''' Shows the description of C_Pagamento and selects the text so typing replaces it.
    ''' </summary>
    Private Sub ComboBox1_Enter(eventSender As Object, eventArgs As EventArgs) Handles ComboBox1.Enter
        On Error Resume Next
        ComboBox1.Text = CaricaValore("condizionipagamento ", "Descrizione", "Idpagamento", C_Pagamento)
        With ComboBox1
            .Select(0, .Text.Length)
        End With
    End Sub
    ''' <summary>
    ''' Enter or Tab moves on to the invoice date and suppresses the key.
    ''' </summary>
    Private Sub ComboBox1_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles ComboBox1.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = System.Windows.Forms.Keys.Enter Or KeyAscii = 9 Then
            KeyAscii = 0
            DataFattura.Focus()
        End If
        e.Handled = (KeyAscii = 0)
    End Sub
    ''' <summary>
    ''' Stores the chosen payment condition, shows its text and moves on to the invoice date.
    ''' </summary>
    Private Sub ComboBox1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectionChangeCommitted
        If ComboBox1.SelectedValue Is Nothing Then Exit Sub
        C_Pagamento = ComboBox1.SelectedValue
        ComboBox1.Text = ComboBox1.GetItemText(ComboBox1.SelectedItem)

        DataFattura.Focus()
    End Sub
    ''' <summary>
    ''' F3 without Shift opens the CondizioniPagamento form, showing the AppStarting cursor while it
    ''' loads. CShort(e.Shift) is -1 when Shift is held and 0 when not. Ripeti is set to True before
    ''' the form opens.
    ''' </summary>
    Private Sub ComboBox1_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles ComboBox1.KeyUp
        Dim KeyCode As Short = e.KeyCode
        Dim Shift As Short = CShort(e.Shift)


        If KeyCode = System.Windows.Forms.Keys.F3 And Shift = 0 Then
            Ripeti = True
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting

            LoadForm("CondizioniPagamento", True)

            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
    End Sub


End Class
