' Lets the user pick a branch and a range of transaction numbers, then deletes the matching
' partitadoppia rows and purges rows in dependent tables left without a parent. Choosing a branch
' in DCSede sets the shared C_Sede field. Entering Inizio fills Inizio and Fine with the lowest
' and highest eligible transaction numbers for that branch. Command1 checks permissions, shows a
' row count, asks for confirmation and runs the deletes. Inizio cannot be used before a branch is
' chosen, because focus is sent back to DCSede.
Option Strict Off
Option Explicit On
Imports ADODB
Imports VB = Microsoft.VisualBasic

Friend Class Cancella_sede
	Inherits System.Windows.Forms.Form
    Dim valida As Boolean
    ''' <summary>
    ''' Id of the selected branch, shared by every handler. It is 0 after load and after a completed
    ''' deletion. As a Double, comparisons such as C_Sede = 1 are numeric.
    ''' </summary>
    Dim C_Sede As Double
    Private Sub DCSede_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCSede.SelectionChangeCommitted
        If DCSede.SelectedValue Is Nothing Then Exit Sub
        ' SelectedValue comes from the idsede column bound by CaricaCB in CaricaDcSedi. Option
        ' Strict Off lets it convert to Double implicitly.
        C_Sede = DCSede.SelectedValue
        DCSede.Text = DCSede.GetItemText(DCSede.SelectedItem)
        If IsNt(C_Sede) Then C_Sede = 0
        ' The text is read again from elencosedi by id, so the combo shows the stored city for
        ' C_Sede rather than whatever was typed.
        DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
        ' Moving focus to Inizio fires Inizio_Enter, which loads the default range for the newly
        ' chosen branch.
        Inizio.Focus()
    End Sub

    Private Sub DCSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCSede.Enter
        If IsNt(C_Sede) Then C_Sede = 0
        DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
        ' Selecting all of the text lets the next keystroke replace it.
        DCSede.Select(0, Len(DCSede.Text))
    End Sub


    Private Sub DCSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCSede.KeyPress
        ' Reacts to Enter (Keys.Enter is 13) or Tab (9).
        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Enter Or Asc(e.KeyChar) = 9 Then
            If Not IsNt(C_Sede) Then
                DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
                ' Focus jumps straight to Command1 and skips the range boxes, which keep their
                ' current values.
                Command1.Focus()
            End If
        End If
    End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Dim rs As Recordset = Nothing
        ' Returns silently, with no message, when the branch or either bound is missing.
        If IsNt(C_Sede) Then Exit Sub
        If IsNt(Inizio.Text) Then Exit Sub
        If IsNt(Fine.Text) Then Exit Sub
        ' Branch 1 can only be targeted when the user's own branch, Id_SedeGlobale, is also 1.
        If C_Sede = 1 And C_Sede <> Id_SedeGlobale Then
            MsgBox(S_WarnDatiProtetti)
            Exit Sub
        End If
        ' Blocks a user whose branch fails F_Coordinamento from targeting a branch that passes it,
        ' unless the user is on branch 1. Example: user on branch 5 (check false) targeting branch
        ' 7 (check true) is refused.
        If Not F_Coordinamento(Id_SedeGlobale) And F_Coordinamento(C_Sede) And Id_SedeGlobale <> 1 Then
            MsgBox(S_WarnDatiProtetti)
            Exit Sub
        Else
            'controllo non se posso cancellare ma se posso cancellare da una azienda piccola della holding
            If F_Coordinamento(C_Sede) And C_Sede <> Id_SedeGlobale And Id_SedeGlobale <> 1 Then
                MsgBox(S_WarnDatiProtetti)
                Exit Sub
            End If
        End If


        ' Uses the same filter as the delete below, so the count shown is the number of rows about
        ' to be removed. Int(CDbl(...)) drops any fraction, so "12.7" becomes 12.
        sql = "select count(idtransazione) as contatore from partitadoppia "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " numerotransazione between " & Int(CDbl(Inizio.Text))
        sql = sql & vbCrLf & " and " & Int(CDbl(Fine.Text))
        sql = sql & vbCrLf & " and idsede = " & C_Sede
        sql = sql & vbCrLf & " and tipoiva is null"
        ' Only rows dated after LaDataDef() with a null tipoiva are affected. The spunta and
        ' definito filters used in Inizio_Enter apply only to the suggested range, not to this
        ' count or the delete.
        sql = sql & vbCrLf & " and datatransazione > " & StringaData(LaDataDef())
        rs = New ADODB.Recordset
        rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rs.EOF And Not IsNt(rs.Fields("Contatore").Value) Then
            MsgBox(S_InfoRighe() & rs.Fields("Contatore").Value)
            If IsNt(rs.Fields("Contatore").Value) Then
                rs.Close()
                Exit Sub
            End If
        End If
        rs.Close()
        rs = Nothing
        ' The delete text is built before confirmation, so answering No leaves the database
        ' untouched. vbDefaultButton2 makes No the default answer.
        sql = "delete from partitadoppia "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " (numerotransazione between " & Int(CDbl(Inizio.Text))
        sql = sql & vbCrLf & " and " & Int(CDbl(Fine.Text))
        sql = sql & vbCrLf & ") and idsede = " & C_Sede
        sql = sql & vbCrLf & " and tipoiva is null"
        sql = sql & vbCrLf & " and datatransazione > " & StringaData(LaDataDef())
        If MsgBox(S_SicuroCancella, vbQuestion + vbDefaultButton2 + vbYesNo) = vbNo Then Exit Sub
        ' From here on, an error shows its description and Resume Next continues with the
        ' following statement. One failing cleanup therefore does not stop the rest.
        On Error GoTo Errore
        cn.Execute(sql)
        ' Each statement below removes rows whose parent no longer exists. They run across all
        ' branches, not only C_Sede, so orphans from earlier runs are cleared too.
        sql = "delete from bustetesta "
        sql = sql & vbCrLf & " where not exists (select numerotransazione from partitadoppia P"
        sql = sql & vbCrLf & " where P.numerotransazione = bustetesta.numerotransazione"
        sql = sql & vbCrLf & " and p.idsede = bustetesta.idsedelocale)"
        EseguiSqlComm(sql)
        sql = "delete from Bustetestapagamento "
        sql = sql & vbCrLf & " where not exists (select numerotransazione from partitadoppia P"
        sql = sql & vbCrLf & " where P.numerotransazione = Bustetestapagamento.numerotransazione"
        sql = sql & vbCrLf & " and p.idsede = Bustetestapagamento.idsedelocale)"
        EseguiSqlComm(sql)
        ' Bustedettaglio and Bustepagairpef are matched against bustetesta, not partitadoppia, so
        ' they must run after the bustetesta purge above.
        sql = "delete from Bustedettaglio "
        sql = sql & vbCrLf & " where not exists (select idbusta from bustetesta P"
        sql = sql & vbCrLf & " where P.idbusta = Bustedettaglio.idbusta)"
        EseguiSqlComm(sql)
        sql = "delete from Bustepagairpef "
        sql = sql & vbCrLf & " where not exists (select idbusta from bustetesta P"
        sql = sql & vbCrLf & " where P.idbusta = Bustepagairpef.idbusta)"
        EseguiSqlComm(sql)
        sql = "delete from Transfershq "
        sql = sql & vbCrLf & " where not exists (select numerotransazione from partitadoppia P"
        sql = sql & vbCrLf & " where P.numerotransazione = Transfershq.numerotransazione"
        sql = sql & vbCrLf & " and p.idsede = Transfershq.idsede1)"
        EseguiSqlComm(sql)
        sql = "delete from Acquisti "
        sql = sql & vbCrLf & " where not exists (select numerotransazione from partitadoppia P"
        sql = sql & vbCrLf & " where P.numerotransazione = Acquisti.numerotransazione"
        sql = sql & vbCrLf & " and p.idsede = Acquisti.idsedelocale)"
        EseguiSqlComm(sql)
        sql = "delete from AcquistiPagamenti "
        sql = sql & vbCrLf & " where not exists (select numerotransazione from partitadoppia P"
        sql = sql & vbCrLf & " where P.numerotransazione = AcquistiPagamenti.numerotransazione"
        sql = sql & vbCrLf & " and p.idsede = AcquistiPagamenti.idsede)"
        EseguiSqlComm(sql)
        sql = "delete from FornitoriDebiti  "
        ' The supplier and customer tables from here on are matched on idtransazione alone,
        ' without a branch condition.
        sql = sql & vbCrLf & " where not exists (select idtransazione from partitadoppia P"
        sql = sql & vbCrLf & " where P.idtransazione = FornitoriDebiti.idtransazione"
        sql = sql & vbCrLf & ")"
        EseguiSqlComm(sql)
        sql = "delete from Fornitoripagamenti  "
        sql = sql & vbCrLf & " where not exists (select idtransazione from partitadoppia P"
        sql = sql & vbCrLf & " where P.idtransazione = Fornitoripagamenti.idtransazione"
        sql = sql & vbCrLf & ")"
        EseguiSqlComm(sql)
        ' Rate rows survive only if some partitadoppia row has both the same transaction and
        ' IdContatto equal to the row's IDFornitore.
        sql = "Delete From FornitoriRatePagamenti"
        sql = sql & vbCrLf & "            Where Not Exists(Select IDTransazione from"
        sql = sql & vbCrLf & "            partitadoppia  where IdContatto =FornitoriRatePagamenti.IDFornitore "
        sql = sql & vbCrLf & "            AND IDTransazione = FornitoriRatePagamenti.Idtransazione)"
        EseguiSqlComm(sql)

        ' Rate rows whose idrata points to a Fornitoripagamenti id that no longer exists are kept,
        ' with idrata reset to 0. This must follow the Fornitoripagamenti purge.
        sql = "update Fornitoriratepagamenti set idrata= 0  "
        sql = sql & vbCrLf & " where not exists (select id from Fornitoripagamenti P"
        sql = sql & vbCrLf & " where P.id = Fornitoriratepagamenti.idrata"
        sql = sql & vbCrLf & ")"
        EseguiSqlComm(sql)

        sql = "delete from clienticrediti  "
        sql = sql & vbCrLf & " where not exists (select idtransazione from partitadoppia P"
        sql = sql & vbCrLf & " where P.idtransazione = clienticrediti.idtransazione"
        sql = sql & vbCrLf & ")"
        EseguiSqlComm(sql)
        sql = "delete from clientiincassi  "
        sql = sql & vbCrLf & " where not exists (select idtransazione from partitadoppia P"
        sql = sql & vbCrLf & " where P.idtransazione = clientiincassi.idtransazione"
        sql = sql & vbCrLf & ")"
        EseguiSqlComm(sql)
        ' ClientiRateIncassi is purged twice: first by idtransazione, then by the pair of
        ' transaction and contact.
        sql = "delete from ClientiRateIncassi  "
        sql = sql & vbCrLf & " where not exists (select idtransazione from partitadoppia P"
        sql = sql & vbCrLf & " where P.idtransazione = ClientiRateIncassi.idtransazione"
        sql = sql & vbCrLf & ")"
        EseguiSqlComm(sql)
        sql = "delete from ClientiRateIncassi  "
        sql = sql & vbCrLf & "            Where Not Exists(Select IDTransazione from"
        sql = sql & vbCrLf & "            partitadoppia where IdContatto =ClientiRateIncassi.IDFornitore "
        sql = sql & vbCrLf & "            AND IDTransazione = ClientiRateIncassi.Idtransazione)"
        EseguiSqlComm(sql)
        ' Clearing the fields means another run needs a fresh branch selection.
        Inizio.Text = 0
        C_Sede = 0
        Fine.Text = 0
        DCSede.Text = ""

        Cursor = Cursors.Default
        Exit Sub
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        ' Closing the form raises FormClosed, which calls Back_Form.
        Me.Close()
    End Sub

    Private Sub Fine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Fine.Enter
        With Fine
            .Select(0, (Len(.Text)))
        End With
    End Sub

    Private Sub Fine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Fine.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter moves to Command1 only when Fine holds a value.
        If KeyAscii = 13 Then
            If Not IsNt(Fine.Text) Then
                Command1.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub Inizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Inizio.Enter
        ' Without a branch, no range can be computed, so focus goes back to the combo.
        If IsNt(C_Sede) Then
            DCSede.Focus()
            Exit Sub
        End If
        ' Both bounds start at 0, so a branch with no eligible rows shows 0–0.
        Inizio.Text = 0
        Fine.Text = 0
        ' The lowest transaction number for the branch with a null tipoiva, spunta and definito 0
        ' or null, dated after LaDataDef(). The max query below uses the identical filter.
        sql = "select min(numerotransazione) as numerotransazione from partitadoppia where "
        sql = sql & " idsede = " & C_Sede
        sql = sql & vbCrLf & " and tipoiva is null"
        sql = sql & vbCrLf & " and (spunta = 0 or spunta is null)"
        sql = sql & vbCrLf & " and (definito = 0 or definito is null)"
        sql = sql & vbCrLf & " and datatransazione > " & StringaData(LaDataDef())
        ' rrcd0 is opened for each query and closed after each one, since an open ADODB recordset
        ' cannot be opened again.
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' An aggregate with no matching rows returns a single null row, which leaves the 0 in
        ' place.
        If Not IsNt(rrcd0.Fields("numerotransazione").Value) And Not rrcd0.EOF Then
            ' FormatNumber with 0 decimals shows a whole number. Command1_Click turns it back into
            ' a number with CDbl.
            Inizio.Text = FormatNumber(rrcd0.Fields("numerotransazione").Value, 0)
        End If
        rrcd0.Close()
        sql = "select max(numerotransazione) as numerotransazione from partitadoppia where "
        sql = sql & " idsede = " & C_Sede
        sql = sql & vbCrLf & " and tipoiva is null"
        sql = sql & vbCrLf & " and (spunta = 0 or spunta is null)"
        sql = sql & vbCrLf & " and (definito = 0 or definito is null)"
        sql = sql & vbCrLf & " and datatransazione > " & StringaData(LaDataDef())
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not IsNt(rrcd0.Fields("numerotransazione").Value) And Not rrcd0.EOF Then
            Fine.Text = FormatNumber(rrcd0.Fields("numerotransazione").Value, 0)
        End If
        rrcd0.Close()
        With Inizio
            ' Selecting the whole suggestion lets typing replace it.
            .Select(0, (Len(.Text)))
        End With
    End Sub


    Private Sub Inizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Inizio.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter moves on to Fine only when Inizio holds a value.
        If KeyAscii = 13 Then
            If Not IsNt(Inizio.Text) Then
                Fine.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub Cancella_sede_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormCancella_sede()
        ' From here, errors while loading the branch list are ignored and the form still opens.
        On Error Resume Next
        C_Sede = 0

        CaricaDcSedi()
        On Error Resume Next
    End Sub

    Private Sub CaricaDcSedi()
        If IsNt(C_Sede) Then C_Sede = 0
        ' Lists only branches that have at least one partitadoppia row, and GROUP BY removes
        ' duplicates. The join uses P.IDSEDE when Id_Scelta is set, and P.IDSEDECOMPETENZA
        ' otherwise.
        sql = "SELECT E.idsede, città From elencosedi E "
        sql = sql & vbCrLf & " INNER JOIN PARTITADOPPIA p ON "
        If Not IsNt(Id_Scelta) Then
            sql = sql & vbCrLf & " P.IDSEDE "
        Else
            sql = sql & vbCrLf & " P.IDSEDECOMPETENZA "
        End If
        sql = sql & vbCrLf & " = E.IDSEDE GROUP BY E.idsede, città ORDER BY città"
        CaricaCB(Me.DCSede, sql, "città", "idsede")
        ' At load C_Sede is 0, so this shows whatever city elencosedi returns for id 0.
        DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
    End Sub

    Private Sub Cancella_sede_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Back_Form()
    End Sub

    Private Sub TraduciFormCancella_sede()
        ' Errors are ignored so that one failing label assignment does not stop the others.
        On Error Resume Next
        ' Id_LinguaClient picks the label language. Any code other than EN, ES, PO or FR, Italian
        ' included, falls to Case Else.
        Select Case Id_LinguaClient
            Case "EN"
                DatafinetransEtichetta.Text = "To Number"

                DatainiziotransEtichetta.Text = "Starting Nr"

                Label1.Text = "Entering Branch"

                Label21.Text = "Delete records"

            Case "ES"
                DatafinetransEtichetta.Text = "A"

                DatainiziotransEtichetta.Text = "Desde"
                Label1.Text = "Rama Introducción"


                Label21.Text = "Eliminar grabaciones"


                ''------------porting--------------------
            Case "PO"
                DatafinetransEtichetta.Text = "A"

                DatainiziotransEtichetta.Text = "A partir de"
                Label1.Text = "Filial de Inserção"


                Label21.Text = "Remover Gravações"

            Case "FR"


                DatafinetransEtichetta.Text = "Un"

                DatainiziotransEtichetta.Text = "À partir de"
                Label1.Text = "Insertion Branche"

                Label21.Text = "Recordings claires"

            Case Else
                DatafinetransEtichetta.Text = "Al Numero"
                DatainiziotransEtichetta.Text = "Dal Numero"
                Label1.Text = "Sede Inserimento"


                Label21.Text = "Cancella registrazioni"


        End Select
    End Sub
End Class
