' Lets a user delete a single budget account, or clear a whole project's budget, after picking a
' project and then an account. Loading the form translates the captions and fills the project
' combo (DCProgetto) and the account combo (DCBItem). Committing a project sets C_Progetto, clears
' C_Conto and reloads the accounts; committing an account sets C_Conto and fills the detail
' fields. Command1 and Command2 delete from conti and from the table named by F_TabBudget. Both
' run only if AbilitazioneUtente.AB_Cancella is set, the user confirms, and partitadoppia holds no
' rows for the account or project.
Option Strict Off
Option Explicit On
Friend Class Cancellazione_conti
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Ids of the selected project and account, used by every query and delete below. They are set
	''' to 0 after a delete or when no value is held; the account id is also set to 0 when the project changes.
	''' </summary>
	Dim C_Progetto As Double
	Dim C_Conto As Double

    ''' <summary>
    ''' Deletes the selected account, first from conti and then from the project's budget table. It
    ''' goes ahead only when the account has no partitadoppia rows; either way the detail fields are
    ''' cleared once the user confirms.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

        If Not IsNothing.IsNt(C_Conto) Then
            If AbilitazioneUtente.AB_Cancella = False Then
                MsgBox(S_NonAutorizzato)
            Else
                Risposta = MsgBox(S_SicuroCancella, vbYesNo + vbQuestion)
                If Risposta = CStr(vbYes) Then ' User chose Yes.
                    ' The account's rows in conti and in the budget table are removed only when
                    ' Controlla_relazioni finds no posting for it; otherwise S_DatoUsato is shown
                    ' and nothing is deleted.
                    If Controlla_relazioni() Then
                        'ok posso cancellare.
                        EseguiSqlComm("delete from conti where idconto=" & C_Conto)
                        ' The budget rows live in a table whose name comes from F_TabBudget for
                        ' the current project, so the delete is scoped to that table and filtered
                        ' by the account id.
                        sql = "delete "
                        sql = sql & vbCrLf & " from "
                        sql = sql & F_TabBudget(C_Progetto)
                        sql = sql & vbCrLf & " where "
                        sql = sql & vbCrLf & " idconto=" & C_Conto
                        EseguiSqlComm(sql)
                        ' The account list is reloaded so the deleted account drops out of the
                        ' combo, then C_Conto is reset so the detail fields and the delete no
                        ' longer point at it.
                        Cursor = System.Windows.Forms.Cursors.AppStarting
                        CaricaDcBItem()
                        Cursor = System.Windows.Forms.Cursors.Default
                        MsgBox(S_Done)
                        C_Conto = 0
                        DCBItem.Text = ""
                    Else
                        MsgBox(S_DatoUsato)
                    End If

                    'invalidate controls
                    Numero.Text = ""
                    Nome.Text = ""
                    Id_tipo_conto.Text = ""
                    Id_chiave.Text = ""
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Clears the budget of the selected project. With no postings in partitadoppia for the
    ''' project, it deletes all of its accounts and every row of its budget table. Otherwise it
    ''' falls back to removing only unused duplicate accounts and the budget rows they leave
    ''' orphaned.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click


        If IsNothing.IsNt(C_Progetto) Then Exit Sub
        If AbilitazioneUtente.AB_Cancella = False Then
            MsgBox(S_NonAutorizzato)
        Else
            Risposta = MsgBox(S_SicuroCancella, vbYesNo + vbQuestion)
            If Risposta = CStr(vbYes) Then ' User chose Yes.
                ' When this returns False it has already shown S_DatoUsato, so the Else branch
                ' below runs after that message.
                If Controlla_relazioni_P() Then
                    'ok posso cancellare.
                    EseguiSqlComm("delete from conti where idprogetto = " & C_Progetto)
                    ' There is no WHERE clause here: every row of the table returned by
                    ' F_TabBudget for this project is deleted.
                    cn.Execute("delete from " & F_TabBudget(C_Progetto))
                    Cursor = System.Windows.Forms.Cursors.AppStarting
                    CaricaDcBItem()
                    Cursor = System.Windows.Forms.Cursors.Default
                    MsgBox(S_Done)
                Else

                    ' Partial cleanup, used when the project has postings. An account of this
                    ' project is deleted only if no partitadoppia row uses its IdConto and that
                    ' IdConto occurs on more than one row of Conti. For example, an id on two rows
                    ' with no postings is removed, while an id on a single row is kept.
                    sql = "delete from conti" & vbCrLf & "where idprogetto = " & C_Progetto
                    sql = sql & vbCrLf & " AND Not EXISTS "
                    sql = sql & vbCrLf & " (SELECT IdConto From Partitadoppia where IdConto = conti.idConto)"
                    sql = sql & vbCrLf & " AND (Select Count(IdConto) from Conti C where IdConto = Conti.idconto) > 1"
                    cn.Execute(sql)

                    'Delete from Budget if not present
                    sql = "delete from " & F_TabBudget(C_Progetto)
                    ' Runs after the conti cleanup, so budget rows whose idConto no longer exists
                    ' in Conti (including those just made orphans) are removed from the project's
                    ' budget table.
                    sql = sql & vbCrLf & " WHERE Not EXISTS "
                    sql = sql & vbCrLf & " (SELECT IdConto From Conti where IdConto = " & F_TabBudget(C_Progetto) & ".idConto)"
                    cn.Execute(sql)

                    Cursor = System.Windows.Forms.Cursors.AppStarting
                    CaricaDcBItem()
                    Cursor = System.Windows.Forms.Cursors.Default
                    MsgBox(S_Done & vbCrLf & "removed doubled Budget Lines not used in your BK")
                End If
            End If
        End If
    End Sub

Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		Me.Close()
	End Sub

    ''' <summary>
    ''' Stores the chosen account id and fills the detail fields from a single-row query on Conti,
    ''' left-joined to Tipi_di_conto.
    ''' </summary>
    Private Sub DCBItem_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCBItem.SelectionChangeCommitted

        If DCBItem.SelectedValue Is Nothing Then
        Else

            Dim appo As New ADODB.Recordset

            C_Conto = DCBItem.SelectedValue
            DCBItem.Text = DCBItem.GetItemText(DCBItem.SelectedItem)


            If Not IsNothing.IsNt(C_Conto) Then
                DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)

                ' Field order matters to the code below: 1 is contoreport (to Numero), 2 NomeConto
                ' (to Nome), 3 the TipoConto name (to Id_tipo_conto) and 4 ContoReport again (to
                ' Id_chiave). The LEFT JOIN keeps accounts that have no type, giving a null
                ' TipoConto.
                sql = "SELECT C.IdConto, c.contoreport,C.NomeConto, T.TipoConto, C.ContoReport FROM Conti AS C LEFT JOIN Tipi_di_conto AS T ON C.IDTipoConto = T.IDTipoConto where C.idconto=" & C_Conto
                appo.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If appo.EOF Then
                    appo.Close()
                    appo = Nothing
                Else
                    ' A null field leaves its text box unchanged, so it can still show the value
                    ' of a previously selected account.
                    If Not IsNothing.IsNt(appo.Fields(1).Value) Then
                        Numero.Text = appo.Fields(1).Value
                    End If

                    If Not IsNothing.IsNt(appo.Fields(2).Value) Then
                        Nome.Text = appo.Fields(2).Value
                    End If

                    If Not IsNothing.IsNt(appo.Fields(3).Value) Then
                        Id_tipo_conto.Text = appo.Fields(3).Value
                    End If

                    If Not IsNothing.IsNt(appo.Fields(4).Value) Then
                        Id_chiave.Text = appo.Fields(4).Value
                    End If

                    'Chiudo recordset
                    appo.Close()
                    appo = Nothing
                End If

            End If
        End If


    End Sub

    ''' <summary>
    ''' Entering the account combo requires a project. When one is set, the list is reloaded and the
    ''' current account's label is selected in full, so typing replaces it.
    ''' </summary>
    Private Sub DCBItem_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DCBItem.Enter

        If IsNothing.IsNt(C_Progetto) Then
            MsgBox(S_SelProj)
        Else
            If IsNothing.IsNt(C_Conto) Then C_Conto = 0
            CaricaDcBItem()
            DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)

            With DCBItem
                .Select(0, Len(DCBItem.Text))
            End With
        End If

    End Sub
    ''' <summary>
    ''' Enter re-reads the details of the account already held in C_Conto; the typed text does not
    ''' change which account is shown or deleted.
    ''' </summary>
    Private Sub DCBItem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem.KeyPress


        Dim KeyAscii As Short = Asc(e.KeyChar)
        Dim appo As New ADODB.Recordset
        If KeyAscii = 13 Then
            If Not IsNothing.IsNt(C_Conto) Then
                DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)


                sql = "SELECT C.IdConto, c.contoreport,C.NomeConto, T.TipoConto, C.ContoReport FROM Conti AS C LEFT JOIN Tipi_di_conto AS T ON C.IDTipoConto = T.IDTipoConto where C.idconto=" & C_Conto
                appo.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If appo.EOF Then
                    appo.Close()
                Else
                    If Not IsNothing.IsNt(appo.Fields(1).Value) Then
                        Numero.Text = appo.Fields(1).Value
                    End If

                    If Not IsNothing.IsNt(appo.Fields(2).Value) Then
                        Nome.Text = appo.Fields(2).Value
                    End If

                    If Not IsNothing.IsNt(appo.Fields(3).Value) Then
                        Id_tipo_conto.Text = appo.Fields(3).Value
                    End If

                    If Not IsNothing.IsNt(appo.Fields(4).Value) Then
                        Id_chiave.Text = appo.Fields(4).Value
                    End If

                    'Chiudo recordset
                    appo.Close()

                End If


            End If
        End If

    End Sub

    ''' <summary>
    ''' Committing a project resets C_Conto to 0, so an account from the previous project can never
    ''' be deleted under the new one.
    ''' </summary>
    Private Sub DcProgetto_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DCProgetto.SelectionChangeCommitted


        If DCProgetto.SelectedValue Is Nothing Then
            Exit Sub

        End If

        C_Progetto = DCProgetto.SelectedValue
        C_Conto = 0
        DCProgetto.Text = DCProgetto.GetItemText(DCProgetto.SelectedItem)


        If Not IsNothing.IsNt(C_Progetto) Then
            CaricaDcBItem()
            DCBItem.Enabled = True
            ' Focus moves to the account combo, which fires DCBItem_Enter and loads the project's
            ' accounts again.
            DCBItem.Focus() 'devo scrivere qualcosa e con keyprocess vado in ricerca
        End If


    End Sub

    ''' <summary>
    ''' Fills the project combo sorted by short title, then shows the titles of the current project
    ''' and account. Any lookup error after the combo is filled is ignored.
    ''' </summary>
    Private Sub CaricaDcProgetti()

        sql = "Select id,titolobreve from progetti order by titolobreve"
        CaricaCB(DCProgetto, sql, "TitoloBreve", "id")
        On Error Resume Next

        With DCProgetto
            .Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        End With

        'caricano i conti lo lascio vuoto in questo caso

        'carica bitem (non serve vuoto)
        With DCBItem
            .Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
        End With


    End Sub
    ''' <summary>
    ''' Shows the current project's title and selects all of it, so a new search text replaces the
    ''' old one.
    ''' </summary>
    Private Sub DcProgetto_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DCProgetto.Enter

        If IsNothing.IsNt(C_Progetto) Then C_Progetto = 0

        With DCProgetto
            .Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
        End With
        With DCProgetto
            .Select(0, Len(DCProgetto.Text))
        End With

    End Sub

    ''' <summary>
    ''' Enter reloads the accounts of the project already committed; the typed text is not used to
    ''' choose a project.
    ''' </summary>
    Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCProgetto.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then 'invio
            If Not IsNothing.IsNt(C_Progetto) Then
                CaricaDcBItem()
                DCBItem.Enabled = True
                DCBItem.Focus() 'devo scrivere qualcosa e con keyprocess vado in ricerca
            End If
        End If

    End Sub

    ''' <summary>
    ''' Shift+F8... no: plain F8 (key code 119) filters the project list to titles containing the
    ''' typed text, then shows the current project's title again.
    ''' </summary>
    Private Sub DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCProgetto.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        ' Modifier flags sit above the low 16 bits of KeyData, so this division yields 0 when no
        ' Shift, Ctrl or Alt is held. For example, Shift+F8 is &H10077, which gives 1 and is
        ' ignored.
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = 119 Then 'fl8
            If Shift = 0 Then 'senza shift
                sql = "Select id,titolobreve from progetti"
                If InStr(1, sql, "where") Then
                    sql = sql & vbCrLf & " and "
                Else
                    sql = sql & vbCrLf & " where "
                End If

                ' The typed text passes through Controlla_Likestringa before it is wrapped in %
                ' wildcards, so any title containing it matches.
                sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DCProgetto.Text) & "%' "
                sql = sql & vbCrLf & "  order by titolobreve"
                CaricaCB(DCProgetto, sql, "TitoloBreve", "id")
                With DCProgetto
                    .Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
                End With

                With DCProgetto
                    .Select(0, Len(DCProgetto.Text))
                End With

            End If
        End If


    End Sub

    ''' <summary>
    ''' Loads the accounts of C_Progetto into DCBItem, leaving out accounts listed in tipoanagrafica
    ''' and those whose contoreport ends in ".0". For example, "3.0" is hidden and "3.1" is listed.
    ''' With Option11 checked, items show and sort as name then report code; otherwise as report
    ''' code then name.
    ''' </summary>
    Private Sub CaricaDcBItem()
        If IsNothing.IsNt(C_Progetto) Then Exit Sub

        'carica solo conti appartenenti al progetto tranne quelli che sono anagrafiche
        If Option11.Checked Then
            'cliccato report
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where "
            If Not IsNothing.IsNt(C_Progetto) Then
                sql = sql & vbCrLf & " ("
                sql = sql & vbCrLf & " (idprogetto =  " & C_Progetto & ") "
                sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
                sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
                sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                sql = sql & vbCrLf & " )"
            End If
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        Else
            'cliccato nome
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " idprogetto =  "
            sql = sql & C_Progetto
            sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica T"
            sql = sql & vbCrLf & " where t.idconto = conti.idconto)"
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
        End If
        ' Both queries alias the display column as NomeConto, so the same display and value
        ' members work for either ordering.
        CaricaCB(DCBItem, sql, "NomeConto", "idconto")
        On Error Resume Next

        With DCBItem
            ' The combo text is taken from conti as nomeconto plus contoreport, even when the list
            ' shows the report code first.
            .Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
        End With
    End Sub

    ''' <summary>
    ''' Translates the captions, then loads projects and accounts. An error in either load is
    ''' skipped, so the form still opens.
    ''' </summary>
    Private Sub Cancellazione_conti_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load


        TraduciFormCancellazione_conti()

        On Error Resume Next
        CaricaDcProgetti()
        CaricaDcBItem()
        On Error Resume Next

    End Sub
    ''' <summary>
    ''' Returns True only when partitadoppia has no row for C_Conto; the recordset is opened only to
    ''' test for EOF and is closed on both paths.
    ''' </summary>
    Private Function Controlla_relazioni() As Boolean
        Dim appo As New ADODB.Recordset

        appo.Open("Select * from partitadoppia where idconto=" & C_Conto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not appo.EOF Then
            Controlla_relazioni = False
            appo.Close()
        Else
            appo.Close()
            Controlla_relazioni = True
        End If

    End Function
    ''' <summary>
    ''' Same test as Controlla_relazioni but for the whole project, and it also shows S_DatoUsato
    ''' itself when postings exist.
    ''' </summary>
    Private Function Controlla_relazioni_P() As Boolean
        Dim appo As New ADODB.Recordset


        appo.Open("Select * from partitadoppia where idprogetto=" & C_Progetto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not appo.EOF Then
            Controlla_relazioni_P = False
            MsgBox(S_DatoUsato)
            appo.Close()
        Else
            appo.Close()
            Controlla_relazioni_P = True
        End If

    End Function


    ''' <summary>
    ''' Back_Form runs on every close, whether the form is closed through Command4 or otherwise.
    ''' </summary>
    Private Sub Cancellazione_conti_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Back_Form()
    End Sub


    Private Sub TraduciFormCancellazione_conti()
        On Error Resume Next
        ' EN, ES, PO and FR have their own captions; any other value of Id_LinguaClient gets the
        ' Italian ones.
        Select Case Id_LinguaClient

            Case "EN"

                Me.Command1.Text = "Delete B.Item"
                Me.Command2.Text = "Empty Budget by Project"
                Me.Label1.Text = "Account to be deleted"
                Me.Label2.Text = "Account Number"
                Me.Label21.Text = "BL - Removal Procedure"
                Me.Label24.Text = "Only B.Items Project A---->Z"
                Me.Label25.Text = "View: Digit B.Items"
                Me.Label3.Text = "Account Name"
                Me.Label4.Text = "Kind OF Account "
                Me.Label5.Text = "Key"
                Me.Label6.Text = "Project"


            Case "ES"

                Me.Command1.Text = "Eliminar elemento B" 'es
                Me.Command2.Text = "Vaciar Presupuesto Proyecto"
                Me.Label1.Text = "Cuenta que desea eliminar"
                Me.Label2.Text = "Número de cuenta"
                Me.Label21.Text = "BL - Cancelación"
                Me.Label24.Text = "Sólo B. Elementos Proyecto A---->Z"
                Me.Label25.Text = "Ver: Dígito B.Artículos"
                Me.Label3.Text = "Cuenta"
                Me.Label4.Text = "Tipo de cuenta"
                Me.Label5.Text = "Clave"
                Me.Label6.Text = "Proyecto"

            Case "PO"

                Me.Command1.Text = "Excluir B.Item" 'PO
                Me.Command2.Text = "Vazio do Orçamento Projeto"
                Me.Label1.Text = "Conta a ser excluído"
                Me.Label2.Text = "Número De Conta"
                Me.Label21.Text = "Contas - Cancelamento"
                Me.Label24.Text = "Somente B.Items Projeto A---->Z"
                Me.Label25.Text = "Visualizar: Dígito B.Itens"
                Me.Label3.Text = "Conta"
                Me.Label4.Text = " Id Tipo de conta"
                Me.Label5.Text = "Id Chave "
                Me.Label6.Text = "Projeto"


            Case "FR"
                Me.Command1.Text = "Supprimer l'élément B." 'FR
                Me.Command2.Text = "Vide Budget Project"
                Me.Label1.Text = "Compte à supprimer"
                Me.Label2.Text = "Numéro de compte"
                Me.Label21.Text = "Conti - Annulation"
                Me.Label24.Text = "Uniquement le projet B.Items A---->Z"
                ' ChrW(&HA0) is a no-break space, used around the colon as French typography
                ' requires, so the caption does not wrap before the colon.
                Me.Label25.Text = "Vue" & ChrW(&HA0) & ":" & ChrW(&HA0) & "Chiffre B.Items"
                Me.Label3.Text = "Compte"
                Me.Label4.Text = "ID Type de compte"
                Me.Label5.Text = "Clé "
                Me.Label6.Text = "Projet"


            Case Else

                Me.Command1.Text = "Cancella B.Item" 'it
                Me.Command2.Text = "Svuota Budget del Progetto"
                Me.Label1.Text = "Conto da cancellare"
                Me.Label2.Text = "Numero conto"
                Me.Label21.Text = "Conti - Cancellazione"
                Me.Label24.Text = "Solo B.Items Progetto A---->Z"
                Me.Label25.Text = "Visualizza: Digit B.Items"
                Me.Label3.Text = "Nome conto"
                Me.Label4.Text = "Tipo conto"
                Me.Label5.Text = "Chiave"
                Me.Label6.Text = "Progetto"


        End Select

    End Sub
End Class
