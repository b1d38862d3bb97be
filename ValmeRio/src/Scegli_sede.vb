' Lets the user pick a branch from a list read from elencosedi, then choose a date range before
' opening a bookkeeping view for that branch. Choosing a branch stores its id in the shared
' C_SedeCompetenza. Entering the start-date box first requires that id, then pre-fills both dates
' with the branch's earliest and latest datatransazione in partitadoppia. Dates confirmed with
' Enter are written to DateContab(0) and DateContab(1). Command1 copies the id to F_sede and uses
' Id_Scelta to pick which form ReplForm opens.
Option Strict Off
Option Explicit On

Friend Class Scegli_sede
    Inherits System.Windows.Forms.Form
    Dim valida As Boolean

    Private Sub DCSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCSede.SelectionChangeCommitted
        If DCSede.SelectedValue Is Nothing Then Exit Sub
        ' SelectedValue is the id column that was passed to CaricaCB at load, not the city text.
        C_SedeCompetenza = DCSede.SelectedValue
        DCSede.Text = DCSede.GetItemText(DCSede.SelectedItem)
        Datainizio.Focus()
    End Sub

    Private Sub DCSede_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As KeyPressEventArgs) Handles DCSede.KeyPress
        ' Enter (13) or Tab (9) moves to the start date, but only once a branch id has been
        ' stored.
        If Asc(eventArgs.KeyChar) = 13 Or Asc(eventArgs.KeyChar) = 9 Then
            If IsNt(C_SedeCompetenza) Then Exit Sub
            Datainizio.Focus()
        End If
    End Sub
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles Command1.Click
        If IsNt(C_SedeCompetenza) Then Exit Sub
        ' F_sede is set before ReplForm runs.
        F_sede = C_SedeCompetenza
        Me.Cursor = Cursors.AppStarting
        ' Id_Scelta selects the target form: when IsNt reports it empty, the plain branch view; 1
        ' and 2 give the Amm and Ins variants. Any other value opens nothing, yet the form still
        ' closes.
        If IsNt(Id_Scelta) Then
            ReplForm("movimenti_contabilità_sede")
        End If
        If Id_Scelta = 1 Then
            ReplForm("movimenti_contabilità_sedeAmm")
        End If
        If Id_Scelta = 2 Then
            ReplForm("movimenti_contabilità_sedeIns")
        End If

        Me.Close()
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles Command4.Click
        Me.Close()
    End Sub
    Private Sub DataFine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles Datafine.Enter
        With Datafine
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Datafine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As KeyPressEventArgs) Handles Datafine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Only Enter triggers validation. Other keys, including Tab, leave DateContab(1)
        ' unchanged.
        If KeyAscii = 13 Then
            If IsNt(Datafine.Text) = False Then
                Val_Data = Datafine.Text
                ' valida is read once Formatta_data returns. When it is False, the whole text is
                ' selected so it can be retyped. Otherwise the reformatted Val_Data replaces the
                ' text.
                Formatta_data(Val_Data, valida)
                If valida = False Then
                    Datafine.SelectionStart = 0
                    Datafine.SelectionLength = Len(Datafine.Text)
                    Datafine.Focus()
                Else
                    Datafine.Text = Val_Data
                    Datafine.Text = Val_Data
                    DateContab(1) = Datafine.Text
                    Command1.Focus()
                End If
            End If
        End If
        ' KeyAscii is never changed in this handler, so the key passes through as typed unless it
        ' was character 0.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub
    Private Sub DataInizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles Datainizio.Enter
        ' Without a branch the date queries would have no id to filter on, so focus returns to the
        ' branch list.
        If IsNt(C_SedeCompetenza) Then
            DCSede.Focus()
            Exit Sub
        End If
        ' Errors from here on are skipped, so a failed query leaves both date boxes with their
        ' previous contents.
        On Error Resume Next

        ' The aggregate returns one row whose value is null when the branch has no transactions.
        ' In that case the IsNt test keeps the existing text.
        rrcd0.Open("select min(datatransazione) as Datareport from partitadoppia where idsedecompetenza =" & C_SedeCompetenza, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If IsNt(rrcd0.Fields("DataReport").Value) = False And rrcd0.EOF = False Then
            Datainizio.Text = CDate(rrcd0.Fields("DataReport").Value)
        End If
        rrcd0.Close()

        ' Same query with max, which fills the end date. The date text box has the branch's full
        ' span, e.g. first and last posting day.
        rrcd0.Open("select max(datatransazione) as Datareport from partitadoppia where idsedecompetenza =" & C_SedeCompetenza, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If IsNt(rrcd0.Fields("DataReport").Value) = False And rrcd0.EOF = False Then
            Datafine.Text = CDate(rrcd0.Fields("DataReport").Value)
        End If
        rrcd0.Close()
        With Datainizio
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DataInizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As KeyPressEventArgs) Handles Datainizio.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            If IsNt(Datainizio.Text) = False Then
                Val_Data = Datainizio.Text
                Formatta_data(Val_Data, valida)
                If valida = False Then
                    Datainizio.SelectionStart = 0
                    Datainizio.SelectionLength = Len(Datainizio.Text)
                    Datainizio.Focus()
                Else
                    Datainizio.Text = Val_Data
                    Datainizio.Text = Val_Data
                    ' Start date goes to slot 0 of DateContab; the end-date handler fills slot 1.
                    DateContab(0) = Datainizio.Text
                    Datafine.Focus()
                End If
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub
    Private Sub Scegli_sede_Load(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
        TraduciFormScegli_sede()
        On Error Resume Next
        ' Resetting to 0 on each load keeps a branch chosen in an earlier use from satisfying the
        ' IsNt checks before a new choice is made.
        C_SedeCompetenza = 0
        sql = "SELECT  "
        sql = sql & vbCrLf & " Idsede, "
        sql = sql & vbCrLf & " città "
        sql = sql & vbCrLf & " From elencosedi "
        sql = sql & vbCrLf & " ORDER BY città"
        CaricaCB(DCSede, sql, "città", "idsede")
        ' Shows the city that elencosedi holds for the current id, which is 0 at this point.
        DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
    End Sub
    Private Sub Scegli_sede_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As FormClosedEventArgs) Handles MyBase.FormClosed
        On Error Resume Next
        ' Back_Form runs only when IsLd reports this form by name.
        If IsLd("Scegli_sede") = False Then Exit Sub
        Back_Form()
    End Sub
    Private Sub TraduciFormScegli_sede()
        On Error Resume Next
        ' Only the codes EN, ES, PO and FR are matched. Any other value, including an unset one,
        ' gets the Italian captions.
        Select Case Id_LinguaClient
            Case "EN"
                Command1.Text = "View Bookkeeping"
                DatafinetransEtichetta.Text = "To"
                DatainiziotransEtichetta.Text = "From"
                Label1.Text = "Branch"
                Label21.Text = "Select Branch"
            Case "ES"
                Command1.Text = "Ver movimiento Contabel"
                DatafinetransEtichetta.Text = "A"
                DatainiziotransEtichetta.Text = "Del"
                Label1.Text = "Rama"
                Label21.Text = "Seleccione Rama"
            Case "PO"
                Command1.Text = "Ver movimento"
                DatafinetransEtichetta.Text = "A"
                DatainiziotransEtichetta.Text = "De"
                Label1.Text = "Filial"
                Label21.Text = "Escolha Filial"
            Case "FR"
                Command1.Text = "Voir mouvement"
                DatafinetransEtichetta.Text = "Un"
                DatainiziotransEtichetta.Text = "De"
                Label1.Text = "Branche"
                Label21.Text = "Choix Branche"
            Case Else
                Command1.Text = "Visualizza Contabilità"
                DatafinetransEtichetta.Text = "Al"
                DatainiziotransEtichetta.Text = "Dal"
                Label1.Text = "Sede"
                Label21.Text = "Scelta sede"

        End Select

    End Sub
End Class
