' Lets the user pick one row of IvaTrattamento and stores its id as the single IdTipo value in
' table IvaTraCorrispettivi. On load the label is translated and the combo is filled, with the
' current id kept in C_traiva. Committing a combo selection or pressing Enter saves through
' Salvataggio, and Enter also closes the form. Every close calls Back_Form.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class TraivaCorrispettivi
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Id of the chosen IvaTrattamento row; 0 means unset, in which case CaricaDcTraiva takes
	''' F_TraivaCorr and DCTraiva_Enter falls back to 2.
	''' </summary>
	Dim C_traiva As Double
	
	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		Me.Close()
	End Sub
	
	Private Sub TraivaCorrispettivi_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		TraduciFormTraivaCorrispettivi()
		CaricaDcTraiva()
	End Sub
	''' <summary>
	''' An empty table gets a new row; otherwise IdTipo of the first row is overwritten, so the
	''' table keeps one setting.
	''' </summary>
	Private Sub Salvataggio()
		Dim rs As ADODB.Recordset
		rs = rrcd1
		rs.Open("IvaTraCorrispettivi", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		If rs.EOF Then
			rs.AddNew()
		End If
		rs.Fields("IdTipo").Value = C_traiva
		rs.Update()
		rs.Close()
		rs = Nothing
	End Sub
	
	Private Sub CaricaDcTraiva()
		
		Dim NonDb As Boolean
		
		' C_traiva starts at 0 because a Double defaults to 0, so the first load takes the value
		' from F_TraivaCorr.
		NonDb = (C_traiva = 0)
		If NonDb Then
			C_traiva = F_TraivaCorr
		End If
		
		sql = "SELECT *"
		sql = sql & vbNewLine & " From IvaTrattamento"
		' Leaves out the row with idautonumber 1 and any row whose sigla starts with IV.
		sql = sql & vbNewLine & " where idautonumber > 1 and not sigla like 'IV%'"
		sql = sql & vbNewLine & " ORDER BY Tipo, Articolo, Aliquota, DetrazioneIva, QuotaDetrazione"
		CaricaCB(DCTraiva, sql, "descrizione", "idautonumber")
		' The text is looked up by id so the current choice shows even before the user opens the
		' list.
		DCTraiva.Text = CaricaValore("IvaTrattamento",  "descrizione", "idautonumber",  C_traiva)
	End Sub
	Private Sub DCTraiva_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCTraiva.SelectionChangeCommitted
		
		' With no selection, nothing is changed or saved.
		If DCTraiva.SelectedValue Is Nothing Then Exit Sub
		
		C_traiva = DCTraiva.SelectedValue
		DCTraiva.Text = DCTraiva.GetItemText(DCTraiva.SelectedItem)
		' Saves only when IsNt returns False for the new id.
		If Not IsNt(C_traiva) Then
			DCTraiva.Text = CaricaValore("IvaTrattamento",  "descrizione", "idautonumber",  C_traiva)
			Salvataggio()
		End If
	End Sub
	Private Sub DCTraiva_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCTraiva.Enter
        If C_traiva = 0 Then C_traiva = 2
        DCTraiva.Text = CaricaValore("IvaTrattamento", "descrizione", "idautonumber", C_traiva)
        With DCTraiva
            DCTraiva.Select(0, Len(DCTraiva.Text))
        End With

    End Sub
	
	Private Sub DCTraiva_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DCTraiva.KeyPress
        ' Key code 13 is Enter; when IsNt holds for the id, nothing is saved and the form stays
        ' open.
        If Asc(eventArgs.KeyChar) = 13 Then
            If Not IsNt(C_traiva) Then
                DCTraiva.Text = CaricaValore("IvaTrattamento", "descrizione", "idautonumber", C_traiva)
                Salvataggio()
                Me.Close()
            End If
        End If

    End Sub
	
	Private Sub TraivaCorrispettivi_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		Back_Form()
	End Sub
	Private Sub TraduciFormTraivaCorrispettivi()
		' Resume Next ignores any error while setting the label, and unknown language codes fall
		' to the Italian text.
		On Error Resume Next
		Select Case Id_LinguaClient
			Case "EN"
				Label21.Text = "Treatment Fees"
			Case "ES"
				Label21.Text = "Honorarios de tratamiento"
			Case "PO"
				Label21.Text = "Taxas de tratamento"
			Case "FR"
				Label21.Text = "Frais de traitement"
			Case Else
				Label21.Text = "Trattamento Corrispettivi"
		End Select
	End Sub
End Class
