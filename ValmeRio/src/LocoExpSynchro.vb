''' <summary>
''' Form that takes a closing date for the current branch and, if the date is valid, prepares the
''' database and backs it up for sending. On load, C_data is set from LaDataDefSede(Id_SedeGlobale).
''' C_data is the lowest date accepted and also the default put into the date box. On confirmation,
''' the date is checked against two lower bounds and a permission flag. The contact-merge table
''' ContattiRaggruppa is then cleaned and regenerated, and the date is stamped on the branch row.
''' Sede is tagged with the branch id while BackupDBLoco runs, and the tag is cleared afterwards.
''' </summary>
Public Class LocoExpSynchro


    Private Sub LocoExpSynchro_Load(sender As Object, e As EventArgs) Handles Me.Load
        TraduciFormLocoExpSynchro()
        ' C_data is the warehouse lower bound that Command1_Click checks against, and the value
        ' Iddate_Enter fills into a blank box.
        C_data = LaDataDefSede(Id_SedeGlobale)
        TraduciFormLocoExpSynchro()
    End Sub


    Private Sub Command1_Click(eventSender As Object, eventArgs As EventArgs) Handles Command1.Click

        ' The date box must be neither empty nor unparsable. Both failures show the same message
        ' and stop before any database change.
        If IsNt(iddate.Text) Then
            MsgBox(S_WrongDate)
            Exit Sub
        Else
            If IsDate(iddate.Text) = False Then
                MsgBox(S_WrongDate)
                Exit Sub
            End If
        End If
        'Db contabilità
        If CDate(iddate.Text) < Nz(F_DataBilancio, CDate("31/12/2006")) Then
            ' Reached when the date is before F_DataBilancio, or before 31/12/2006 when
            ' F_DataBilancio is null.
            MsgBox(S_WrongDate)
            Exit Sub
        End If
        'DB magazzino
        If CDate(iddate.Text) < C_data Then
            MsgBox(S_WrongDate)
            Exit Sub
        End If


        ' The permission check comes after every date check, and no statement has run yet when it
        ' fails.
        If Not AB_Synchro Then

            MsgBox(S_NonAutorizzato)

            Exit Sub

        End If

        ' Deletes rows that merge a contact into itself.
        sql = " DELETE "

        sql += vbCrLf & "from contattiRaggruppa"

        sql += vbCrLf & "where idCancella=IdNuovo"

        cn.Execute(sql)


        ' `NOT IdNuovo > 0` is unknown for NULL, so the explicit IS NULL test is needed to drop
        ' rows without a target.
        sql = " DELETE "

        sql += vbCrLf & "from contattiRaggruppa"

        sql += vbCrLf & "where not IdNuovo> 0 OR IdNuovo is NULL"

        cn.Execute(sql)

        ' Drops merges whose target contact no longer exists in Contatti.
        sql = " DELETE "

        sql += vbCrLf & "from contattiRaggruppa"

        sql += vbCrLf & "where not EXISTS(Select IdContatto from Contatti where idContatto = contattiRaggruppa.IdNuovo)"

        cn.Execute(sql)

        ' From here on, errors are ignored. Errors in the three deletes above would still abort
        ' the click handler.
        On Error Resume Next

        ' Redirects a merge whose target is itself merged away. For example, rows (IdCancella 5,
        ' IdNuovo 7) and (7, 9) turn the first row into (5, 9).
        sql = " UPDATE ContattiRaggruppa SET IdNuovo = (Select V.IdNuovo from ContattiRaggruppa V where V.IdCancella = ContattiRaggruppa.IdNuovo)"

        sql += vbCrLf & "where  EXISTS (Select V.IdNuovo from ContattiRaggruppa V where V.IdCancella = ContattiRaggruppa.IdNuovo) "

        ' Skips rows whose found successor is NULL, so an existing IdNuovo is never overwritten
        ' with NULL.
        sql += vbCrLf & "AND NOT (Select V.IdNuovo from ContattiRaggruppa V where V.IdCancella = ContattiRaggruppa.IdNuovo) IS NULL "

        cn.Execute(sql)


        RigeneraContattiRaggruppa()

        ' Removes ContattiSedi rows whose contact and branch pair is already present in contatti.
        sql = "DELETE"
        sql += vbCrLf & "FROM  ContattiSedi"
        sql += vbCrLf & "WHERE EXISTS"
        sql += vbCrLf & "        (SELECT IdContatto"
        sql += vbCrLf & "           FROM contatti"
        sql += vbCrLf & "           WHERE  (IdContatto = ContattiSedi.idContatto) AND (IdSede = ContattiSedi.idSede))"
        cn.Execute(sql)

        With rrcd1
            .Open("Select * from elencosedi where idsede = " & Id_SedeGlobale, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' Only when the branch has a row in elencosedi is the typed date written into its
            ' idDatainvio field.
            If .EOF = False Then
                !idDatainvio = iddate.Text
                .Update()
            End If
            .Close()
        End With


        On Error Resume Next
        ' On later runs the column already exists and the ALTER fails silently, leaving only the
        ' UPDATE to take effect.
        sql = "Alter TABLE Sede Add Id_Source INT NULL"
        cn.Execute(sql)
        sql = "UPDATE Sede Set Id_Source =" & Id_SedeGlobale
        cn.Execute(sql)

        ' Success closes the form; failure only reports. Either way, Id_Source is reset to 0
        ' afterwards.
        If BackupDBLoco = True Then

            MsgBox("Done!!")
            sql = "UPDATE Sede Set Id_Source =0"
            cn.Execute(sql)
            Me.Close()

        Else

            MsgBox("Error Backup!!!")
        End If
        sql = "UPDATE Sede Set Id_Source =0"
        cn.Execute(sql)

    End Sub


    Private Sub Command4_Click(eventSender As Object, eventArgs As EventArgs) Handles Command4.Click
        Me.Close()

    End Sub


    Private Sub Backup_datiSql_FormClosed(eventSender As Object, eventArgs As FormClosedEventArgs) Handles Me.FormClosed

        On Error Resume Next

        On Error Resume Next
        ' Back_Form is called unless a ZipAndEmail form is loaded.
        If IsLd("ZipAndEmail") = False Then
            Back_Form()
        End If
    End Sub

    ''' <summary>
    ''' Filled in by Formatta_data to tell whether Val_Data is a valid date.
    ''' </summary>
    Dim Valida As Boolean
    Private C_data As Date

    Private Sub Iddate_Enter(eventSender As Object, eventArgs As EventArgs) Handles iddate.Enter

        ' A blank box is pre-filled with C_data and fully selected, so typing replaces it.
        If IsNt(iddate.Text) Then iddate.Text = C_data

        With iddate
            .Select(0, Len(.Text))
        End With
    End Sub


    Private Sub Iddate_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles iddate.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = System.Windows.Forms.Keys.Tab Then

            If IsNt(iddate.Text) Then Exit Sub
            Val_Data = iddate.Text
            Formatta_data(Val_Data, Valida)
            ' An invalid, non-blank entry stays selected with focus kept in the box. A valid one
            ' is written back in its formatted form, and focus moves to Command1.
            If Not Valida And Not IsNt(Val_Data) Then
                With iddate
                    .Select(0, Len(.Text))
                End With
                iddate.Focus()

            Else
                If Valida = True Then
                    iddate.Text = Val_Data
                    Command1.Focus()
                End If

            End If
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub TraduciFormLocoExpSynchro()

        On Error Resume Next


        ' In EN and ES, Label1 is assigned twice and the second caption is the one shown. Case
        ' Else sets an Italian Label1 but the English Label21 text.
        Select Case Id_LinguaClient

            Case "EN"
                Label1.Text = "Date"

                Label1.Text = "Closure date for the Branch"


                Label21.Text = "Send DataBase"

            Case "ES"


                Label1.Text = "Fecha"

                Label1.Text = "Fecha  por sierrar la quenta"

                Label21.Text = "Enviar DataBase"

            Case "PO"
                Label1.Text = "Data"

                Label21.Text = "Enviar Database"

            Case "FR"
                Label1.Text = "Date"

                Label21.Text = "Envoyer la DataBase"

            Case Else
                Label1.Text = "Data Chiusura Definitiva contabilità"

                Label21.Text = "Send DataBase"

        End Select

    End Sub
End Class
