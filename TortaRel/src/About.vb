' Login window for the accounting program. On load it denies every permission, writes a default
' local server connection file if none exists, checks the licence, and creates a per-PC temporary
' transactions table. If AbilitazioneAccessi has no rows, it grants full rights and opens the
' start form without asking. Otherwise the user types a name, then a password; a user with no
' stored password must type a new one twice, in TxtPassword and TxtPassword1, and it is saved
' before logging in. A successful login calls Abilitazioni, opens the start form chosen by
' F_Version(0) and closes this form, which runs Apri_SCTemp.
Imports ADODB

Friend Class About

    ''' <summary>
    ''' Row id used by Carica_Passw's update; set to 0 on load and after each update.
    ''' </summary>
    Dim Id_Utente As Double

    ''' <summary>
    ''' End stops the program at once instead of closing the form.
    ''' </summary>
    Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
        End
    End Sub

    Private Sub About_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TxtPassword.Enabled = False
        lblVersion.Text = My.Application.Info.ProductName & " - Ver.Nr. " & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.MajorRevision
        lblCopyright.Text = "Copyright " & My.Application.Info.Copyright
        Database_in_sql = True
        ' Everything is denied and AB_Disabilita is set until either a login through Abilitazioni
        ' or the empty-user case below fills the flags.
        Id_Utente = 0
        Amministratore = False
        AB_Inserisci = False
        AB_Cancella = False
        AB_Iva = False
        AB_Bilancio = False
        AB_Personale = False
        AB_ArchivioStoria = False
        AB_PFinanza = False
        AB_Synchro = False
        AB_EmettiPagamenti = False
        AB_Progetta = False
        AB_Disabilita = True
        On Error Resume Next
        NomeFolderTemp = NomeFolderTemp
        On Error Resume Next
        ' Dir returns "" when the file is missing. The default connection string written then
        ' names this PC as the server, and Leggi_ServerLocal later reads it into ConnServerLocale.
        If Dir("C:\Coge\IndirizzoServerLocal.txt") = "" Then
            Dim nomefile As String
            nomefile = "C:\Coge\IndirizzoServerLocal.txt"
            Stringa = "Driver=SQL Server;Server=" & NomePc & ";ID utente=;Password=;"
            ScritturaTesto(nomefile, Stringa)
        End If
        Id_TassoUsd = False
        IdSedeGlobal()
        TxtPassword.Visible = True
        PswLabels0.Text = "Password :"
        TxtPassword1.Visible = True
        TxtPassword1.Enabled = True
        TxtPassword.Focus()
        Close_rrcd()

        ' When LeggiDataLicenza is true the program shows a licence message and ends.
        If LeggiDataLicenza Then
            MsgBox("Inserisci la licenza!!!!!!!!")
            End
            Exit Sub
        End If
        ' Errors are skipped, so CREATE TABLE failing because the table already exists from an
        ' earlier start does not stop the load; the table name carries NomePc, so each PC gets its
        ' own.
        On Error Resume Next
        sql = "CREATE TABLE [TempLgg" & NomePc & "] ("
        sql = sql & vbCrLf & " [IDTransazione] int NOT NULL identity(1,1),"
        sql = sql & vbCrLf & " [NumeroTransazioneTemp] nvarchar (50) NULL,"
        sql = sql & vbCrLf & " [NumeroTransazione] int NULL,"
        sql = sql & vbCrLf & " [DataTransazione] smalldatetime NULL,"
        sql = sql & vbCrLf & " [IDConto] int NULL,"
        sql = sql & vbCrLf & " [IDContatto] int NULL,"
        sql = sql & vbCrLf & " [IdValuta] int NULL,"
        sql = sql & vbCrLf & " [ImportoDepositi] money not NULL default 0,"
        sql = sql & vbCrLf & " [ImportoPrelievi] money not NULL default 0,"
        sql = sql & vbCrLf & " [Description] nvarchar (255) NULL,"
        sql = sql & vbCrLf & " [Ref_Nr] nvarchar (255) NULL,"
        sql = sql & vbCrLf & " [EuroDepositi] money not NULL default 0,"
        sql = sql & vbCrLf & " [EuroPrelievi] money not NULL default 0,"
        sql = sql & vbCrLf & " [IdProgetto] int NULL,"
        sql = sql & vbCrLf & " [DataReport] smalldatetime NULL,"
        sql = sql & vbCrLf & " [ID_CPartita] int NULL,"
        sql = sql & vbCrLf & " [IDContatto1] int NULL,"
        sql = sql & vbCrLf & " [IdAutoNumber] int NULL,"
        sql = sql & vbCrLf & " [IdSede] int NULL,"
        sql = sql & vbCrLf & " [IdProgettoAdmin] int NULL,"
        sql = sql & vbCrLf & " [ProgressivoEuro] money NULL,"
        sql = sql & vbCrLf & " [ProgressivoLocal] money NULL,"
        sql = sql & vbCrLf & " [IdProgettoRendiconto] int NULL,"
        sql = sql & vbCrLf & " [idGruppo] int NULL,"
        sql = sql & vbCrLf & " [SezIva] int NULL,"
        sql = sql & vbCrLf & " [TipoIva] nvarchar (2) NULL,"
        sql = sql & vbCrLf & " [NumeroFattura] int NULL,"
        sql = sql & vbCrLf & " [NumeroFatturaAcquisto] nvarchar (15) NULL,"
        sql = sql & vbCrLf & " [DataFattura] smalldatetime NULL,"
        sql = sql & vbCrLf & " [TraIva] int NULL,"
        sql = sql & vbCrLf & " [Aliquota] float NULL,"
        sql = sql & vbCrLf & " [QuotaDeduzione] float NULL,"
        sql = sql & vbCrLf & " [TassoCambio] money NULL,"
        sql = sql & vbCrLf & " [IdSedeCompetenza] int NULL,"
        sql = sql & vbCrLf & " [Correzione] bit not NULL default 0,"
        sql = sql & vbCrLf & " [idSedeAmm] int NULL,"
        sql = sql & vbCrLf & " [idPagamento] int not NULL default 0"
        sql = sql & vbCrLf & " )"
        EseguiSqlComm(sql)
        rrcd1.Open("AbilitazioneAccessi", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        On Error Resume Next
        ' An open but empty AbilitazioneAccessi table means no users are defined yet. Every flag
        ' except AB_Progetta is then granted and the start form opens with no login. If the Open
        ' failed, the state is not open and the normal login path runs.
        If rrcd1.State = ObjectStateEnum.adStateOpen AndAlso rrcd1.EOF Then
            Amministratore = True
            AB_Inserisci = True
            AB_Cancella = True
            AB_Iva = True
            AB_Bilancio = True
            AB_Personale = True
            AB_ArchivioStoria = True
            AB_PFinanza = True
            AB_Synchro = True
            AB_EmettiPagamenti = True
            AB_Progetta = False
            AB_Disabilita = False
            Close_rrcd()
            ' F_Version(0) = 2 opens Avvio_Ricerche; every other value, 3 included, opens avvio_1.
            If F_Version(0) = 2 Then
                LoadForm("Avvio_Ricerche", True)
            ElseIf F_Version(0) = 3 Then
                LoadForm("avvio_1", True)
            Else
                LoadForm("avvio_1", True)
            End If
            ' Closing here raises FormClosed, which runs Apri_SCTemp.
            Me.Close()
        Else
            NumeroVolte = 0
            TxtPassword.Text = ""
            TxtPassword1.Text = ""
            TxtUserName.Text = ""
            TxtUserName.Focus()
            Close_rrcd()
        End If

        TxtUserName.Focus()

    End Sub

    ''' <summary>
    ''' Runs on every close, including the one Abilitazioni forces after the fourth failed attempt,
    ''' so the temporary database connection is opened whether or not the login succeeded.
    ''' </summary>
    Private Sub About_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Apri_SCTemp()
    End Sub

    Private Sub TxtPassword_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtPassword.Enter
        ' A password cannot be typed before a user name; focus is sent back to the name box.
        If IsNt(TxtUserName.Text) Then
            TxtUserName.Focus()
        Else
            With Me.TxtPassword
                .Select(0, Len(.Text))
            End With
        End If

    End Sub

    Private Sub TxtPassword_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TxtPassword.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter (13) or Tab (9) submits. The text is trimmed and lowercased, and passwords saved
        ' by this form are lowercased the same way, so the case typed does not matter.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            TxtPassword.Text = Trim(LCase(Controlla_stringa(TxtPassword.Text)))
            ' No stored password with an empty box does nothing, and with a typed password it
            ' reveals the confirmation box. With both boxes filled the check is left to
            ' TxtPassword1_KeyPress. A stored password is compared with the typed one. Each
            ' F_PassWord call queries the database again.
            If IsNt(F_PassWord(TxtUserName.Text)) And IsNt(TxtPassword.Text) Then
            ElseIf IsNt(F_PassWord(TxtUserName.Text)) And Not IsNt(TxtPassword.Text) And IsNt(TxtPassword1.Text) Then

                TxtPassword1.Enabled = True
                TxtPassword.Visible = False
                TxtPassword1.Visible = True
                TxtPassword1.Visible = True
                TxtPassword1.Focus()
                MsgBox("conferma la Password")
            ElseIf IsNt(F_PassWord(TxtUserName.Text)) And Not IsNt(TxtPassword.Text) And Not IsNt(TxtPassword1.Text) Then

            ElseIf Not IsNt(TxtPassword.Text) Then
                'la sintesi del log e' se al password come stringa e' = alla password nel file
                If TxtPassword.Text = F_PassWord(TxtUserName.Text) Then
                    ' The extra parentheses pass copies, so the ByRef parameters of Abilitazioni
                    ' cannot change the text boxes.
                    Call Abilitazioni((TxtUserName.Text), (TxtPassword.Text))
                    If F_Version(0) = 2 Then
                        LoadForm("Avvio_Ricerche", True)
                    ElseIf F_Version(0) = 3 Then
                        LoadForm("avvio_1", True)
                    Else
                        LoadForm("avvio_1", True)
                    End If
                    Me.Close()
                Else
                    ' A mismatch clears both boxes and returns to single-box entry; NumeroVolte is
                    ' not changed on this path.
                    MsgBox("Password errata, Riprova!!!")
                    TxtPassword.Text = ""
                    TxtPassword1.Text = ""
                    TxtPassword.Visible = True
                    TxtPassword.Enabled = True
                    TxtPassword1.Visible = False
                    TxtPassword1.Enabled = False
                    TxtPassword.Focus()
                End If
            Else
                'NON DEVE ACCADERE UN BEL NULLA
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub


    ''' <summary>
    ''' Writes the lowercased TxtPassword text into PaswUtente of the row whose idautonumber is
    ''' Id_Utente, then clears Id_Utente. It stops at once when IsNt holds for Id_Utente.
    ''' </summary>
    Private Sub Carica_Passw()
        If IsNt(Id_Utente) Then Exit Sub
        TblInput = "update AbilitazioneAccessi"
        TblInput = TblInput & " set PaswUtente = '" & Replace(LCase(TxtPassword.Text), "'", "''") & "'"
        TblInput = TblInput & " where idautonumber =  "
        TblInput = TblInput & Id_Utente
        EseguiSqlComm(TblInput)
        Id_Utente = 0
    End Sub

    Private Sub TxtPassword1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtPassword1.Enter


        With Me.TxtPassword1
            .Select(0, Len(.Text))
        End With

    End Sub

    ''' <summary>
    ''' Confirmation box for a user with no stored password. Enter compares it with TxtPassword; on
    ''' a match the password is saved in the user's row and the user is logged in.
    ''' </summary>
    Private Sub TxtPassword1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TxtPassword1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            TxtPassword1.Text = Trim(LCase(Controlla_stringa(TxtPassword1.Text)))
            If TxtPassword.Text = TxtPassword1.Text Then

                TblInput = "select * from AbilitazioneAccessi"
                TblInput = TblInput & " where "
                TblInput = TblInput & " NomeUtente = '" & Replace(TxtUserName.Text, "'", "''") & "'"
                rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' A name missing from AbilitazioneAccessi counts as a failed attempt; the fourth
                ' one closes the form.
                If rrcd1.EOF Then
                    Close_rrcd()
                    NumeroVolte = NumeroVolte + 1
                    MsgBox("Utente non abilitato! ")
                    If NumeroVolte < 4 Then
                        TxtUserName.Focus()
                        TxtPassword.Enabled = False
                    Else
                        MsgBox("Non è più possibile provare! ")
                        Me.Close()
                    End If
                Else
                    ' TxtPassword.Text was already trimmed and lowercased when it was submitted,
                    ' so the stored value matches what later logins compare against.
                    rrcd1.Fields("paswutente").Value = TxtPassword.Text
                    rrcd1.Update()

                    Close_rrcd()
                    ' Abilitazioni then finds the row through the password just saved.
                    Call Abilitazioni((TxtUserName.Text), (TxtPassword.Text))
                    If F_Version(0) = 2 Then
                        LoadForm("Avvio_Ricerche", True)
                    ElseIf F_Version(0) = 3 Then
                        LoadForm("avvio_1", True)
                    Else
                        LoadForm("avvio_1", True)
                    End If
                    Me.Close()
                End If

            Else
                MsgBox("Password errata, Riprova!!!")
                TxtPassword.Text = ""
                TxtPassword1.Text = ""
                TxtPassword.Visible = True
                TxtPassword.Enabled = True
                TxtPassword1.Visible = False
                TxtPassword1.Enabled = False
                TxtPassword.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub TxtUserName_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtUserName.Enter


        With Me.TxtUserName
            .Select(0, Len(.Text))
        End With

    End Sub

    ''' <summary>
    ''' Enter normalizes the name the same way as the password boxes and moves to the password. The
    ''' prompt appears only when F_PassWord returns "", meaning the name is unknown or has no stored
    ''' password.
    ''' </summary>
    Private Sub TxtUserName_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TxtUserName.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            TxtUserName.Text = Trim(LCase(Controlla_stringa(TxtUserName.Text)))
            If Not IsNt(TxtUserName.Text) Then
                If IsNt(F_PassWord(TxtUserName.Text)) Then
                    TxtPassword.Enabled = True
                    TxtPassword.Visible = False
                    TxtPassword1.Visible = False
                    TxtPassword.Visible = True
                    TxtPassword.Focus()
                    MsgBox("Immettere la Password")
                Else
                    TxtPassword.Enabled = True
                    TxtPassword.Visible = True
                    TxtPassword1.Visible = False
                    TxtPassword.Visible = True
                    TxtPassword.Focus()
                End If
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Returns the stored PaswUtente for the name, or "" when the name is empty, unknown or its
    ''' password is NULL. It uses its own Recordset, so rrcd1 is not disturbed.
    ''' </summary>
    Private Function F_PassWord(ByRef UserName As String) As String
        Dim rs As New ADODB.Recordset
        F_PassWord = ""
        If IsNt(UserName) Then Exit Function
        With rs

            sql = "select * from abilitazioneaccessi where nomeutente = '" & Replace(UserName, "'", "''") & "'"

            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rs.EOF Then
            Else
                If Not IsDBNull(rs.Fields("paswutente").Value) Then
                    F_PassWord = rs.Fields("paswutente").Value
                End If
            End If
            .Close()
        End With
    End Function


End Class
