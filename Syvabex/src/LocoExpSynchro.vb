' A form that takes a date and, when confirmed, prepares and sends the current site's database. On
' load it reads a default date for the site into C_data. That date is both the earliest date
' accepted and the text put into an empty date box. Enter or Tab in the box reformats the date
' through Formatta_data. Command1 checks the date and the Synchro right, then deletes unusable
' rows from ContattiRaggruppa. It then stamps the date on the site's elencosedi row, sets
' Id_source on sede, and calls BackupDBLoco.
Option Strict Off
Option Explicit On

Partial Public Class LocoExpSynchro
    Inherits System.Windows.Forms.Form
    Dim Valida As Boolean
    ''' <summary>
    ''' Set once on Load from LaDataDefSede, then used as the lower date bound in Command1_Click and
    ''' as the default text in Iddate_Enter.
    ''' </summary>
    Dim C_data As Date

    Private Sub LocoExpSynchro_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormLocoExpSynchro()
        C_data = LaDataDefSede(Id_SedeGlobale)
    End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

        Dim Nome_Db As String
        Dim sede As String
        If IsNt(iddate.Text) Then
            MsgBox(S_WrongDate)
            Exit Sub
        End If
        If IsDate(iddate.Text) = False Then
            MsgBox(S_WrongDate)
            Exit Sub
        End If
        ' The date must be no earlier than both F_DataEsercizio() and C_data. For example, if
        ' C_data is 10 March, 9 March is rejected even when it falls inside the exercise.
        If CDate(iddate.Text) < F_DataEsercizio() Then
            MsgBox(S_WrongDate)
            Exit Sub
        End If
        If CDate(iddate.Text) < C_data Then
            MsgBox(S_WrongDate)
            Exit Sub
        End If

        If AB_Synchro = False Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If

        ' These three deletes remove rows whose ids are zero or that map a contact onto itself.
        ' The next two statements also catch negative and NULL ids.
        cn.Execute("delete from ContattiRaggruppa where idcancella =0")
        cn.Execute("delete from ContattiRaggruppa where IdNuovo =0")
        cn.Execute("delete from ContattiRaggruppa where IdNuovo =idcancella")

        sql = " DELETE "
        sql = sql & vbCrLf & " from contattiRaggruppa"
        sql = sql & vbCrLf & " where not IdNuovo> 0 OR IdNuovo is NULL"
        cn.Execute(sql)

        sql = " DELETE "
        sql = sql & vbCrLf & " from contattiRaggruppa"
        sql = sql & vbCrLf & " where not idCancella> 0 OR idCancella is NULL"
        cn.Execute(sql)

        sql = " DELETE "
        sql = sql & vbCrLf & " from contattiRaggruppa"
        ' Keeps only rows whose IdNuovo refers to an existing contact.
        sql = sql & vbCrLf & " where not EXISTS(Select IdContatto from Contatti where idContatto = contattiRaggruppa.IdNuovo)"
        cn.Execute(sql)

        sql = " DELETE "
        sql = sql & vbCrLf & " from contattiRaggruppa"
        ' Drops a row whose idCancella is some row's IdNuovo. With rows (idCancella 5, IdNuovo 7)
        ' and (idCancella 7, IdNuovo 9), the second row is deleted because 7 is already a target.
        sql = sql & vbCrLf & " where  EXISTS(Select IdNuovo from contattiRaggruppa V where IdNuovo = contattiRaggruppa.idCancella)"
        cn.Execute(sql)

        sede = CaricaValore("Elencosedi", "Città", "IdSede", Id_SedeGlobale)
        With rrcd1
            .Open("Select * from elencosedi where idsede = " & Id_SedeGlobale, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                ' The box text is written to the field as typed, so ADO converts it to the field's
                ' type.
                .Fields("idDatainvio").Value = iddate.Text
                .Update()
            End If
            .Close()
        End With
        ' No WHERE clause, so every row in sede gets the current site id.
        sql = "Update sede set Id_source = " & Id_SedeGlobale
        cn.Execute(sql)

        ' The target name is the current database name, then the site's Città value, then "Loco".
        Nome_Db = ApriDbSede.Nome_Db & sede & "Loco"

        BackupDBLoco(ApriDbSede.Nome_Db, Nome_Db)

        MsgBox("Done!!")

        Me.Close()
    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        Me.Close()

    End Sub

    Private Sub Backup_datiSql_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        TreatForms.Back_Form()

    End Sub

    Private Sub Iddate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles iddate.Enter
        ' An empty box is prefilled with the site's default date and fully selected so typing
        ' replaces it.
        If IsNt(iddate.Text) Then iddate.Text = C_data

        With iddate
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Iddate_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles iddate.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' 13 is Enter and 9 is Tab. Other keys pass through unchanged.
        If KeyAscii = 13 Or KeyAscii = 9 Then

            If Not IsNt(iddate.Text) Then

                Val_Data = iddate.Text
                Formatta_data(Val_Data, Valida)
                ' An invalid non-empty entry stays selected for retyping. A valid one is replaced
                ' by its formatted form and focus moves on to Command1.
                If Valida = False And Not IsNt(Val_Data) Then

                    With iddate
                        .Select(0, Len(.Text))
                    End With

                    iddate.Focus()
                ElseIf Valida = True Then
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
        ' Any language code not listed falls back to "Data" for the label and English text for the
        ' send label.
        Select Case Id_LinguaClient
            Case "EN"
                Label1.Text = "Date"
                Label21.Text = "Send DataBase"
            Case "ES"
                Label1.Text = "Fecha"
                Label21.Text = "Enviar DataBase"
            Case "PO"
                Label1.Text = "Data"
                Label21.Text = "Enviar Database"
            Case "FR"
                Label1.Text = "Date"
                Label21.Text = "Envoyer la DataBase"
            Case Else
                Label1.Text = "Data"
                Label21.Text = "Send DataBase"
        End Select

    End Sub

End Class
