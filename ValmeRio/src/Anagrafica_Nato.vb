' Edits the birth details of the contact whose idcontatto is Id_Fornitore: date, town, province
' and sex, stored in the contatti columns Il, NatoA, ProvinciaNascita and Sesso. On load the
' labels are translated, Label5 is filled from contatti and the town combo is filled from comuni.
' The stored values are read once, the first time the date box gets focus. Enter moves the user
' from date to sex to town to province and then to the save button, and leaving the town combo
' fills the province from the chosen town. Saving writes all four fields back through rrcd1 and
' closes the form.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient ' DA INSERIRE IN OGNI FORM PER LE CONNESSIONI DA SQL SERVER
Friend Class Anagrafica_Nato
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' IdAutoNumber of the comuni row last committed in the town combo; it stays 0 until the user
	''' commits a choice and is checked again when the combo loses focus.
	''' </summary>
	Dim C_Id As Double
	''' <summary>
	''' Set by Formatta_data to tell whether the typed date was accepted.
	''' </summary>
	Dim valida As Boolean
	''' <summary>
	''' Keeps the stored birth data from being read more than once, so later visits to the date box
	''' do not overwrite the user's edits.
	''' </summary>
	Dim caricato As Boolean

	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Me.Cursor = Cursors.AppStarting
        Try
            Call Salvataggio()
        Catch ex As Exception
            ' A failed save can leave rrcd1 open with an edit in progress (State 0 is ADO's closed
            ' state). The edit is cancelled before Close_rrcd so the record stays unchanged, and
            ' the early exit keeps the form open for a retry.
            If rrcd1.State <> 0 AndAlso rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            Call Close_rrcd()
            Me.Cursor = Cursors.Default
            MsgBox(ex.Message)
            Exit Sub
        End Try
        Me.Cursor = Cursors.Default
        ' Salvataggio returns without writing anything when the date or town is empty, so the form
        ' also closes in that case.
        Me.Close()
    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Close()
    End Sub

    Private Sub Data_report_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data_report.Enter
        ' The stored values are read the first time the date box gains focus, replacing what the
        ' controls showed. With no Id_Fornitore the text is also not selected.
        If Not IsNothing.IsNt(Id_Fornitore) Then
            If Not caricato Then
                ' Cursor type 3 and lock type 2 are ADO's static cursor and pessimistic locking.
                rrcd1.Open("Select Natoa,Provincianascita,il,sesso from contatti where idcontatto = " & Id_Fornitore, cn, 3, 2)
                rrcd1.MoveFirst()
                ' A missing or null column skips only its own assignment. This setting stays
                ' active for the rest of the method, so caricato is set even if reading fails
                ' partway.
                On Error Resume Next
                Data_report.Text = rrcd1("Il").Value
                DataCombo1.Text = rrcd1("NatoA").Value
                statooprovincia.Text = rrcd1("ProvinciaNascita").Value
                Sesso.Text = rrcd1("Sesso").Value
                rrcd1.Close()
                caricato = True
            End If
        Else
            Exit Sub
        End If
        With Data_report
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Data_report_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data_report.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            val_data = Data_report.Text
            Call Formatta_data(val_data, valida)
            If Not valida Then
                With Data_report
                    .Select(0, Len(.Text))
                End With
                Data_report.Focus()
            Else
                ' A date after today is moved back one century, so a birth date does not lie in
                ' the future. For example, 15/03/2060 becomes 15/03/1960.
                If CDate(val_data) > Today Then
                    Dim Anno As Integer
                    Anno = VB.Year(CDate(val_data)) - 100
                    val_data = CStr(DateSerial(Anno, VB.Month(CDate(val_data)), Microsoft.VisualBasic.Day(CDate(val_data))))
                End If
                Data_report.Text = val_data
                Sesso.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub DataCombo1_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo1.SelectionChangeCommitted
        If DataCombo1.SelectedValue Is Nothing Then
            Return
        End If

        ' SelectedValue holds the IdAutoNumber column named in the CaricaCB call. Keeping it lets
        ' the LostFocus handler tell whether this town is still the one selected.
        C_Id = DataCombo1.SelectedValue
        ' Copying the item text keeps Text in line with the chosen town, because Text is what
        ' Salvataggio stores in NatoA.
        DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)
        statooprovincia.Focus()
    End Sub


    Private Sub DataCombo1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress
        If Asc(e.KeyChar) = 13 Then
            statooprovincia.Focus()
        End If
    End Sub
    Private Sub Sesso_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Sesso.Enter
        With Sesso
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Sesso_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Sesso.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            ' From sex the focus goes to the town combo, continuing the date, sex, town, province
            ' order.
            DataCombo1.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub StatoOProvincia_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles statooprovincia.Enter
        With statooprovincia
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub StatoOProvincia_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles statooprovincia.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            Command1.Focus()
        End If
    End Sub

    Private Sub Anagrafica_Nato_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Call TraduciFormAnagrafica_Nato()
        Label5.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", Id_Fornitore)
        ' The combo shows des_comune and carries IdAutoNumber as its value, sorted by town name.
        CaricaCB(DataCombo1, "SELECT * from comuni order by des_comune", "des_comune", "IdAutoNumber")
        On Error Resume Next
        DataCombo1.Refresh()
        Data_report.Focus()
    End Sub
    Private Sub Salvataggio()

        ' Nothing is saved without a date and a town. Because Or is used, both checks run every
        ' time.
        If IsNothing.IsNt(Data_report.Text) Or IsNothing.IsNt(DataCombo1.Text) Then Return
        If DataCombo1.Text = "" Then Return
        ' Errors from here on are raised to the caller.
        On Error GoTo 0
        If Not IsNothing.IsNt(Id_Fornitore) Then
            rrcd1.Open("Select * from contatti where idcontatto = " & Id_Fornitore, cn, 3, 2)
        End If
        ' The date is stored as the text shown. It has only been checked and normalised if the
        ' user confirmed it with Enter or Tab.
        rrcd1("Il").Value = Data_report.Text
        rrcd1("NatoA").Value = DataCombo1.Text
        rrcd1("ProvinciaNascita").Value = statooprovincia.Text
        rrcd1("Sesso").Value = Sesso.Text
        ' Update commits the four fields. Any error it raises reaches Command1_Click, which
        ' cancels the pending edit.
        rrcd1.Update()
        Call Close_rrcd()
    End Sub
    Private Sub Anagrafica_Nato_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        On Error Resume Next
        ' Errors from Back_Form are ignored so they cannot interrupt the close.
        Call Back_Form()
    End Sub
    Private Sub DataCombo1_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo1.LostFocus
        If Not IsNothing.IsNt(C_Id) AndAlso DataCombo1.SelectedIndex >= 0 AndAlso CDbl(DataCombo1.SelectedValue) = C_Id Then
            ' The province comes from the comuni row whose idautonumber equals the last town
            ' committed in the combo, while that town is still the one selected.
            statooprovincia.Text = CaricaValore("comuni", "DES_PROVIN", "idautonumber", C_Id)
        End If
    End Sub
    Private Sub TraduciFormAnagrafica_Nato()
        On Error Resume Next
        ' Any language code other than EN, ES, PO and FR gets the Italian labels.
        Select Case Id_LinguaClient
            Case "EN"
                Label1.Text = "Date"
                Label2.Text = "Town"
                Label21.Text = "Birth info"
                Label3.Text = "District"
                Label4.Text = "Gender"
            Case "ES"
                Label1.Text = "Fecha"
                Label2.Text = "Ciudad"
                Label21.Text = "Acerca de Nacimiento"
                Label3.Text = "Provincia"
                Label4.Text = "Género"
            Case "PO"
                Label1.Text = "Data"
                Label2.Text = "Cidade"
                Label21.Text = "Dados de Nascimento"
                Label3.Text = "Prov."
                Label4.Text = "Gênero"
            Case "FR"
                Label1.Text = "Date"
                Label2.Text = "Ville"
                Label21.Text = "Les données de naissance"
                Label3.Text = "Province"
                Label4.Text = "Genre"
            Case Else
                Label1.Text = "Data"
                Label2.Text = "Comune"
                Label21.Text = "Dati di Nascita"
                Label3.Text = "Provincia"
                Label4.Text = "Sesso"
        End Select
    End Sub

End Class
