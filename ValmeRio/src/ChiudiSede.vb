' Lets the user pick a row of elencosedi from a combo and store a date in its idDataInvio column.
' On load the combo is filled only with rows referenced by PARTITADOPPIA. The selected id is kept
' in C_Sede, which every handler reads. Entering the date box reads the stored date for that id.
' Enter or Tab there validates the text. Command1 then writes the date back and clears the form.
' Dates earlier than LaDataDef() are refused both on keypress and on save.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class ChiudiSede
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Id of the selected elencosedi row. Handlers replace it with 0 when IsNt reports it empty,
	''' and Command1 sets it back to 0 after saving.
	''' </summary>
	Dim C_Sede As Double

    Private Sub DCSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCSede.SelectionChangeCommitted

        If DCSede.SelectedValue Is Nothing Then
            Exit Sub
        End If

        C_Sede = CDbl(DCSede.SelectedValue)
        DCSede.Text = DCSede.GetItemText(DCSede.SelectedItem)
        If IsNt(C_Sede) Then
            C_Sede = 0
        End If
        ' The text is taken from the database lookup for C_Sede rather than from the combo item,
        ' so the shown city matches the stored id.
        DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
        If Not IsNt(C_Sede) Then
            Iddateend.Focus()
        End If
    End Sub

    Private Sub DCSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCSede.Enter
        If IsNt(C_Sede) Then
            C_Sede = 0
        End If
        DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
        DCSede.Select(0, VB.Len(DCSede.Text))
    End Sub

    Private Sub DCSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCSede.KeyPress
        ' 13 is Enter and 9 is Tab. Either key repeats the selection handling from the keyboard.
        If VB.Asc(e.KeyChar) = 13 Or VB.Asc(e.KeyChar) = 9 Then
            If IsNt(C_Sede) Then
                C_Sede = 0
            End If
            DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
            If Not IsNt(C_Sede) Then
                Iddateend.Focus()
            End If
        End If
    End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        If IsNt(C_Sede) Then Exit Sub

        ' A save only proceeds when Id_SedeGlobale is 1 or F_Coordinamento accepts it. Otherwise
        ' the handler returns with no message.
        If (Not (Id_SedeGlobale = 1)) And Not F_Coordinamento(Id_SedeGlobale) Then Exit Sub
        If IsNt(Iddateend.Text) OrElse Not IsDate(Iddateend.Text) Then Exit Sub
        ' A date earlier than LaDataDef() is cleared and nothing is written.
        If CDate(Iddateend.Text) < LaDataDef() Then
            Iddateend.Text = ""
            Exit Sub
        End If
        ' If a statement below fails, its message is shown and execution resumes at the next
        ' statement. So the fields at the end are still cleared even after a failed update.
        On Error GoTo errore
        With rrcd1
            sql = "select * from elencosedi where idsede =" & C_Sede
            ' A keyset cursor with pessimistic locking is opened so the row can be edited and
            ' updated in place.
            .Open(sql, Cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            .Fields("idDataInvio").Value = Iddateend.Text
            .Update()
            .Close()
        End With

        ' The selection is cleared so the next save needs a fresh choice.
        C_Sede = 0
        DCSede.Text = ""
        Iddateend.Text = ""

        Exit Sub
errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Close()
    End Sub

    Private Sub ChiudiSede_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Failures in translating or loading are ignored, and the form still opens.
        On Error Resume Next
        TraduciFormChiudiSede()
        CaricaDcSedi()

    End Sub
    Private Sub CaricaDcSedi()

        If IsNt(C_Sede) Then C_Sede = 0
        ' The join keeps only ids found as IDSEDECOMPETENZA in PARTITADOPPIA. GROUP BY collapses
        ' the many matching rows into one entry per id.
        sql = "SELECT E.idsede, città From elencosedi E "
        sql = sql & vbCrLf & " INNER JOIN PARTITADOPPIA p ON "
        sql = sql & vbCrLf & " P.IDSEDECOMPETENZA "
        sql = sql & vbCrLf & " = E.IDSEDE GROUP BY E.idsede, città ORDER BY città"
        CaricaCB(DCSede, sql, "Città", "idsede")

        DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)

    End Sub
    Private Sub ChiudiSede_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        TreatForms.Back_Form()
    End Sub

    Private Sub IdDateEnd_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Iddateend.Enter
        ' Errors while reading the stored date, for example when no row matches, are skipped.
        On Error Resume Next
        If IsNt(C_Sede) = False Then
            With rrcd1
                sql = "select * from elencosedi where idsede =" & C_Sede
                .Open(sql, Cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                Iddateend.Text = .Fields("idDataInvio").Value
                .Close()
            End With
        End If

        ' Selecting the whole text lets typing replace it.
        Iddateend.Select(0, VB.Len(Iddateend.Text))

    End Sub

    Private Sub Iddateend_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Iddateend.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim DataValido As Boolean
        If KeyAscii = 13 Or KeyAscii = 9 Then
            Dim TestoData As String = Iddateend.Text
            ' Formatta_data receives the text and the flag, and both are read back afterwards.
            Formatta_data(TestoData, DataValido)
            ' Invalid non-empty text keeps focus for correction. Empty text leaves the box without
            ' moving on.
            If Not DataValido And Not IsNt(TestoData) Then
                Iddateend.Select(0, VB.Len(Iddateend.Text))
                Iddateend.Focus()
            Else
                If DataValido Then
                    Iddateend.Text = TestoData
                    If CDate(Iddateend.Text) < LaDataDef() Then
                        Iddateend.Text = ""
                    Else
                        Command1.Focus()
                    End If
                End If
            End If
        End If
        ' KeyAscii is not changed in this handler, so the key passes through and Handled stays
        ' false.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

    Private Sub TraduciFormChiudiSede()

        On Error Resume Next
        ' Labels are set by client language code, and any other code falls back to Italian.
        Select Case Id_LinguaClient
            Case "EN"
                Label1.Text = "Branch"
                Label21.Text = "Branch - Enter Lock Date"
                Label22.Text = "Lock until"
            Case "ES"
                Label1.Text = "Rama"
                Label21.Text = "Actualiza fecha final Rama"
                Label22.Text = "Fecha Final"
            Case "PO"
                Label1.Text = "Filial"
                Label21.Text = "Atualização Data do Filial"
                Label22.Text = "Definitive Data"
            Case "FR"
                Label1.Text = "Branche"
                Label21.Text = "Branche - Date définitif"
                Label22.Text = "Date de définitif"

            Case Else
                Label1.Text = "Sede"
                Label21.Text = "Aggiorna Data Definitiva Sede"
                Label22.Text = "Data Definitiva"
        End Select
    End Sub
End Class
