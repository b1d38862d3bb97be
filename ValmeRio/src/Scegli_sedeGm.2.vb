' Lets the user pick a branch from a combo box and enter an end date before continuing. On load,
' the labels are translated and the combo is filled from elencosedi sorted by city. The combo is
' then preset to the city of the current F_sede, and Id_Progetto is reset to 0. The date box
' checks its text through Formatta_data only when Enter is pressed, storing an accepted date in
' DateContab(1) and moving focus to Command1. Closing the form by any route runs Back_Form.
Partial Friend Class Scegli_sedeGm
    Inherits System.Windows.Forms.Form
    Dim valida As Boolean
    Public WithEvents Datafine As System.Windows.Forms.TextBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents DCSede As System.Windows.Forms.ComboBox
    Public WithEvents DatafinetransEtichetta As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label

    ''' <summary>
    ''' Setting F_sede to 0 before closing discards the branch choice, and the FormClosed handler
    ''' still runs Back_Form afterwards.
    ''' </summary>
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        'F_sede contiene il codice della sede selezionata (key dell'acun)
        F_sede = 0

        Me.Close()
    End Sub


    Private Sub DataFine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Datafine.Enter
        With Datafine
            ' Selecting the whole text on entry lets typing replace the previous date at once.
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Datafine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Datafine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Only Enter (character 13) starts the check; other keys reach the box unchanged.
        If KeyAscii = 13 Then
            If Not IsNt(Datafine.Text) Then

                Val_Data = Datafine.Text
                Formatta_data(Val_Data, valida)
                ' The branch depends on valida as it stands after Formatta_data has run on
                ' Val_Data.
                If valida = False Then
                    ' A rejected date stays highlighted with focus kept in the box, so the user
                    ' can retype it.
                    Datafine.SelectionStart = 0
                    Datafine.SelectionLength = Len(Datafine.Text)
                    Datafine.Focus()
                Else
                    Datafine.Text = Val_Data
                    Datafine.Text = Val_Data
                    ' Element 1 of DateContab receives the accepted date exactly as shown in the
                    ' box.
                    DateContab(1) = Datafine.Text
                    Command1.Focus()
                End If
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub Scegli_sedeGm_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormScegli_sedeGM()

        ' From here on, a failing query or lookup is skipped, so the form still opens with a
        ' partly filled or empty combo.
        On Error Resume Next

        sql = "SELECT  "
        sql = sql & vbCrLf & " Idsede, "
        sql = sql & vbCrLf & " città "
        sql = sql & vbCrLf & " From elencosedi "
        sql = sql & vbCrLf & " ORDER BY città"
        ' The combo shows the città column and keys each row by idsede.
        CaricaCB(DCSede, sql, "città", "idsede")

        DCSede.Text = CaricaValore("elencosedi", "città", "idsede", F_sede)

        Id_Progetto = 0
    End Sub

    Private Sub Scegli_sedeGm_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next

        Back_Form()
    End Sub

    Private Sub TraduciFormScegli_sedeGM()
        On Error Resume Next

        ' Any language code other than EN, ES, PO or FR gets the Italian texts.
        Select Case Id_LinguaClient
            Case "EN"
                DatafinetransEtichetta.Text = "Upgrade to"
                Label1.Text = "Branch"
                Label21.Text = "Global Management"
            Case "ES"
                DatafinetransEtichetta.Text = "Actualizar a"
                Label1.Text = "Rama"
                Label21.Text = "Gestión Global"
            Case "PO"
                DatafinetransEtichetta.Text = "Actualiza para o"
                Label1.Text = "Filial"
                Label21.Text = "Global Management"
            Case "FR"
                DatafinetransEtichetta.Text = "Actualiser "
                Label1.Text = "Branche"
                Label21.Text = "Global Management"
            Case Else
                DatafinetransEtichetta.Text = "Aggiornamento al"
                Label1.Text = "Sede"
                Label21.Text = "Global Management"
        End Select


    End Sub


End Class
