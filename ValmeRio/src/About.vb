' Login screen that opens the program. On load it resets the shared AbilitazioneUtente rights,
' writes the local server-address file if missing, checks the license and rebuilds a per-machine
' TempLgg table. It then grants every right at once when AbilitazioneAccessi has no rows, or waits
' for a user name and password. Enter in TxtUserName looks up the stored password through
' F_PassWord; TxtPassword_KeyPress either checks the entry against it or, when none is stored,
' moves to TxtPassword1 so the user types it twice, and TxtPassword1_KeyPress saves it. Each
' success calls Abilitazioni, opens a start form chosen by ModuleTraduzioni.F_Version(0) and
' closes this form, whose FormClosed handler calls ApriDbSede.Apri_SCTemp.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports ADODB
Friend Class About
    Inherits System.Windows.Forms.Form
    '--->Dichiarazione Variabili legate al programma (Locali)<------------------------------------------------------------------------
    Dim Id_Utente As Double
    '------------------------------------------------------------------------------------------------------------------------------------

    Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
        '------------------------------------------------------------------------------------------------------------------------------------------
        End
        '----------------------------------------------------------------------------------------------------------------------------------------

    End Sub
    ''' <summary>
    ''' Steps run in this order: reset rights, local file and site setup, license check, TempLgg
    ''' rebuild, and last the empty-table test that decides between opening Avvio_1 directly and
    ''' waiting for a login.
    ''' </summary>
    Private Sub About_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        '-------------------------------------------------------------------------------------------------------------------------------------

        TxtPassword.Enabled = False
        lblVersion.Text = ApriDbSede.F_Versione
        lblCopyright.Text = "Copyright " & My.Application.Info.Copyright

        VariabiliComuni.Database_in_sql = True
        '------------------------------------------------------------------------------------------------------------------------------------

        '****** Assegnazione Informazioni sulle abilitazioni*******************************************************************
        Id_Utente = 0
        ' Every right starts False so nothing carries over from an earlier login; Abilitazioni or
        ' the empty-table branch below sets them again.
        AbilitazioneUtente.Amministratore = False
        AbilitazioneUtente.AB_Inserisci = False
        AbilitazioneUtente.AB_Cancella = False
        AbilitazioneUtente.AB_Iva = False
        AbilitazioneUtente.AB_Bilancio = False
        AbilitazioneUtente.AB_DataBilancio = False
        AbilitazioneUtente.AB_Personale = False
        AbilitazioneUtente.AB_ArchivioStoria = False
        AbilitazioneUtente.AB_PFinanza = False
        AbilitazioneUtente.AB_Synchro = False
        AbilitazioneUtente.AB_EmettiPagamenti = False
        AbilitazioneUtente.AB_Progetta = False
        ' This is the only right that starts True; the empty-table branch turns it False, and
        ' Abilitazioni sets it from the Disabilita column.
        AbilitazioneUtente.AB_Disabilita = True    '*** Utente Abilitato alle Funzioni di Disbilitazione


        '****** Assegnazione Informazioni sulle abilitazioni*******************************************************************
        On Error Resume Next
        On Error Resume Next
        ' Dir returns an empty string when the file is missing, so the file is written only when
        ' absent and an existing one is left as it is. Errors from here on are skipped because
        ' Resume Next is active.
        If Dir("C:\Coge\IndirizzoServerLocal.txt") = "" Then
            ' The connection text names the machine held in NomePc, with empty user and password
            ' fields.
            ApriDbSede.Stringa = "Driver=SQL Server;Server=" & NomePc & ";ID utente=;Password=;"
            ScritturaTesto("C:\Coge\IndirizzoServerLocal.txt", ApriDbSede.Stringa)
        End If

        '--- Verifica dell'Id Tasso Dollaro
        ApriDbSede.Id_TassoUsd = False
        ' Id_TassoUsd is set False just above and ends True only when V_vellalor is True, so no
        ' earlier value survives.
        If V_vellalor = True Then ApriDbSede.Id_TassoUsd = True


        ' This runs before either login branch, so it happens whatever path the login takes.
        Identificasede.IdSedeGlobal()

        '------------------------------------------------------------------------------------------------------------------------------------
        '----<Apre una Maschera di Login in cui vengono valorizzate le variabili utente
        '    che devono essere valorizzate all'atto di nuovo caricamento>
        '
        TxtPassword.Visible = True
        ' Both password boxes are made visible here; the user-name handler hides TxtPassword1
        ' again before a password is typed.
        PswLabels0.Text = "Password :"
        TxtPassword1.Visible = True
        TxtPassword1.Enabled = True
        TxtPassword.Focus()
        '-------------------------
        Close_rrcd()
        '----Leggo la data della licenza---
        If LeggiDataLicenza() = True Then
            ' When LeggiDataLicenza returns True the message is shown and End stops the whole
            ' process, so nothing below runs.
            MsgBox("Inserisci la licenza!!!!!!!!")
            End
        End If


        '------------------------------------------------------------------------------------------------------------------------------------
        On Error Resume Next
        ' The temporary table is per machine, named TempLgg followed by ApriDbSede.NomePc, for
        ' example TempLggPC01. A DROP that fails because the table is absent is skipped by Resume
        ' Next, and the table is then built empty on each start.
        sql = "DROP TABLE [TempLgg" & ApriDbSede.NomePc & "] "
        cn.Execute(sql)
        sql = "CREATE TABLE [TempLgg" & ApriDbSede.NomePc & "] ("
            ' IDTransazione is an identity column starting at 1 and rising by 1, so inserts get
            ' their numbers without supplying them.
            sql = sql & vbCrLf & "[IDTransazione] [int] " & "IDENTITY(1,1)" & " NOT NULL"
            sql = sql & vbCrLf & ",[NumeroTransazioneTemp] [nvarchar](50) NULL"
            sql = sql & vbCrLf & ",[NumeroTransazione] [int] NULL"
            sql = sql & vbCrLf & ",[DataTransazione] [smalldatetime] NULL"
            sql = sql & vbCrLf & ",[IDConto] [int] NULL"
            sql = sql & vbCrLf & ",[IDContatto] [int] NULL"
            sql = sql & vbCrLf & ",[IdValuta] [int] NULL"
            ' The four amount columns are NOT NULL with default 0, so an insert that omits them
            ' stores zero rather than NULL.
            sql = sql & vbCrLf & ",[ImportoDepositi] [decimal](18, 2) " & "NOT NULL Default 0"
            sql = sql & vbCrLf & ",[ImportoPrelievi] [decimal](18, 2) " & "NOT NULL Default 0"
            sql = sql & vbCrLf & ",[Description] [nvarchar](255) NULL"
            sql = sql & vbCrLf & ",[Ref_Nr] [nvarchar](255) NULL"
            sql = sql & vbCrLf & ",[EuroDepositi] [decimal](18, 2) " & "NOT NULL Default 0"
            sql = sql & vbCrLf & ",[EuroPrelievi] [decimal](18, 2) " & "NOT NULL Default 0"
            sql = sql & vbCrLf & ",[IdProgetto] [int] NULL"
            sql = sql & vbCrLf & ",[DataReport] [smalldatetime] NULL"
            sql = sql & vbCrLf & ",[ID_CPartita] [int] NULL"
            sql = sql & vbCrLf & ",[IDContatto1] [int] NULL"
            sql = sql & vbCrLf & ",[IdAutoNumber] [int] NULL"
            sql = sql & vbCrLf & ",[IdSede] [int] NULL"
            sql = sql & vbCrLf & ",[IdProgettoAdmin] [int] NULL"
            sql = sql & vbCrLf & ",[ProgressivoEuro] [decimal](18, 2) NULL"
            sql = sql & vbCrLf & ",[ProgressivoLocal] [decimal](18, 2) NULL"
            sql = sql & vbCrLf & ",[IdProgettoRendiconto] [int] NULL"
            sql = sql & vbCrLf & ",[idGruppo] [int] NULL"
            sql = sql & vbCrLf & ",[SezIva] [int] NULL"
            '*** Aggiunta per la Gestione dei libri Iva ***************************************************************************************************
            sql = sql & vbCrLf & ",[TipoIva] [nvarchar](2) NULL"
            sql = sql & vbCrLf & ",[NumeroFattura] [int] NULL"
            sql = sql & vbCrLf & ",[NumeroFatturaAcquisto] [nvarchar](15) NULL"
            sql = sql & vbCrLf & ",[DataFattura] [smalldatetime] NULL"
            sql = sql & vbCrLf & ",[TraIva] [int] NULL"
            sql = sql & vbCrLf & ",[Aliquota] [float] NULL"
            sql = sql & vbCrLf & ",[QuotaDeduzione] [float] NULL"
            sql = sql & vbCrLf & ",[TassoCambio] [decimal](18, 2) NULL"
            sql = sql & vbCrLf & ",[IdSedeCompetenza] [int] NULL"
            sql = sql & vbCrLf & ",[Spunta] [smallint] NULL"
            sql = sql & vbCrLf & ",[Correzione] [smallint] NULL"
            sql = sql & vbCrLf & ",[Definito] [smallint] NULL"
            sql = sql & vbCrLf & ",[idSedeAmm] [int] NULL"
            sql = sql & vbCrLf & ",[idPagamento] [int] NULL"
            '*** Aggiunta per il Pos dei Ristoranti del Gruppo ***************************************************************************************************
            sql = sql & vbCrLf & ",[badge] [nvarchar](20) NULL"
            ', Variabili x stampare la ricevuta di pagamento
            sql = sql & vbCrLf & ",[NrRes] INT NULL"
            sql = sql & vbCrLf & ",[Quantita] Decimal(12,2) NULL"
            sql = sql & vbCrLf & ",[Prezzo] Decimal(18,2) NULL"
            sql = sql & vbCrLf & ",[NrPr] nvarchar(20) NULL"
            sql = sql & vbCrLf & " )"
            Call EseguiSqlComm(sql)

        '------------
        '----
        rrcd1.Open("AbilitazioneAccessi", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' Opening by table name reads all rows. If the Open fails, State is not adStateOpen and
        ' the test below falls to the normal login branch.
        On Error Resume Next
        '------------------------------------------------------------------------------------------------------------------------------------
        '1.4 aggiunto if per verificare se tabella abilitazioneaccessi è vuota
        If rrcd1.State = ObjectStateEnum.adStateOpen AndAlso rrcd1.EOF Then
            'vuota
            AbilitazioneUtente.Amministratore = True
            ' With no user rows every right is granted, so the program can be used before any
            ' account exists.
            AbilitazioneUtente.AB_Inserisci = True
            AbilitazioneUtente.AB_Cancella = True
            AbilitazioneUtente.AB_Iva = True
            AbilitazioneUtente.AB_Bilancio = True
            AbilitazioneUtente.AB_DataBilancio = True
            AbilitazioneUtente.AB_Personale = True
            AbilitazioneUtente.AB_ArchivioStoria = True
            AbilitazioneUtente.AB_PFinanza = True
            AbilitazioneUtente.AB_Synchro = True
            AbilitazioneUtente.AB_EmettiPagamenti = True
            AbilitazioneUtente.AB_Progetta = True
            ' Here Disabilita is the right turned off, the reverse of its start value.
            AbilitazioneUtente.AB_Disabilita = False  '*** Utente Abilitato alle Funzioni di Disbilitazione
            'tabella vuota nessun Utente inserito in AbilitazioneAccessi
            Close_rrcd()
            'carico form di avvio
            TreatForms.LoadForm("Avvio_1", True)
            ' Closing here also fires About_FormClosed, so Apri_SCTemp runs on this path too.
            Me.Close()
            '----------
        Else
            'non vuota gestisce utenti in old way
            AbilitazioneUtente.NumeroVolte = 0
            ' With at least one user, the attempt counter starts at 0 and the three boxes are
            ' cleared before focus goes to the user name.
            TxtPassword.Text = ""
            TxtPassword1.Text = ""
            TxtUserName.Text = ""
            TxtUserName.Focus()
            Close_rrcd()
        End If
        '------------
    End Sub

    ''' <summary>
    ''' Runs on every close of this form: after either successful login, the no-users shortcut, the
    ''' attempt limit here, and the closes done by Abilitazioni.
    ''' </summary>
    Private Sub About_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ApriDbSede.Apri_SCTemp()

    End Sub

    Private Sub TxtPassword_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtPassword.Enter
        '-------------------------------------------------------------------------------------------------------------------------------------
        '----->Se è vuoto il nome utente lo posiziona sul nomeutente altrimenti si posiziona sulla Password<--------------------------------
        '------------------------------------------------------------------------------------------------------------------------------------
        If IsNt(TxtUserName.Text) Then
            ' Focus goes back to the user name while it is empty, so a password cannot be typed
            ' before a user is chosen; otherwise the whole password is selected so typing replaces
            ' it.
            TxtUserName.Focus()
        Else
            With TxtPassword
                .Select(0, Len(.Text))
            End With
        End If
        '------------------------------------------------------------------------------------------------------------------------------------
    End Sub

    ''' <summary>
    ''' Enter or Tab (codes 13 and 9) submits the first password box. The entry is trimmed and
    ''' lowercased before any comparison, and the stored password returned by F_PassWord picks one
    ''' of four cases.
    ''' </summary>
    Private Sub TxtPassword_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TxtPassword.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        '-------------------------------------------------------------------------------------------------------------------------------------

        If KeyAscii = 13 Or KeyAscii = 9 Then
            ' A user name already held in NomeUserNpw is copied into NomePc and UserName before
            ' the check.
            If IsNt(NomeUserNpw) = False Then
                NomePc = NomeUserNpw
                UserName = NomeUserNpw
            End If
            With TxtPassword
                .Text = Trim(LCase(Controlla_stringa(.Text)))
            End With


            ' Case one: no stored password and nothing typed, so nothing happens.
            If IsNt(F_PassWord(TxtUserName.Text)) = True And IsNt(TxtPassword.Text) = True Then
            ElseIf IsNt(F_PassWord(TxtUserName.Text)) = True And IsNt(TxtPassword.Text) = False And IsNt(TxtPassword1.Text) = True Then
                ' Case two: no stored password and an empty confirm box. The entry stays in
                ' TxtPassword and the user moves to TxtPassword1 to type it again. Case three,
                ' both typed, is left to TxtPassword1_KeyPress, which saves the password.
                TxtPassword1.Enabled = True
                TxtPassword.Visible = False
                TxtPassword1.Visible = True
                TxtPassword1.Visible = True
                TxtPassword1.Focus()
                MsgBox("conferma la Password")

            ElseIf IsNt(F_PassWord(TxtUserName.Text)) = True And IsNt(TxtPassword.Text) = False And IsNt(TxtPassword1.Text) = False Then
            Else

                ' Case four: a password is stored, and an empty entry does nothing. The comparison
                ' below is case-sensitive against the stored text; since the entry is lowercased,
                ' it matches values stored by this form, which are lowercased too.
                If IsNt(TxtPassword.Text) = False Then


                    If TxtPassword.Text = F_PassWord(TxtUserName.Text) Then
                        ' The extra parentheses pass copies of the texts to the ByRef parameters.
                        ' Abilitazioni fills the rights from the user row, and the code below goes
                        ' on to the start form whatever it set.
                        Call Abilitazioni((TxtUserName.Text), (TxtPassword.Text))

                        NomeUserNpw = TxtUserName.Text
                        ' A stored password needs a user name, so NomeUserNpw is not empty here
                        ' and the block below replaces this value with the user name.
                        UserName = Controlla_stringa(ApriDbSede.NomePc)
                        If IsNt(NomeUserNpw) = False Then
                            NomePc = NomeUserNpw
                            UserName = NomeUserNpw
                        End If

                        '****** Assegnazione Informazioni sulle abilitazioni*******************************************************************
                        CreaViewes_14.CreaTutte()

                        ' Version 2 opens Avvio_Ricerche; every other value, 3 included, opens
                        ' Avvio_1.
                        If ModuleTraduzioni.F_Version(0) = 2 Then
                            ' carico form di avvio
                            TreatForms.LoadForm("Avvio_Ricerche", True)


                        ElseIf ModuleTraduzioni.F_Version(0) = 3 Then
                            ' carico form di avvio
                            TreatForms.LoadForm("Avvio_1", True)

                        Else
                            ' carico form di avvio
                            TreatForms.LoadForm("Avvio_1", True)
                        End If
                        Me.Close()
                    Else
                        ' On a mismatch both boxes are cleared and the form goes back to the
                        ' single password box. This path does not add to NumeroVolte.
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

                End If
            End If
        End If
        '------------------------------------------------------------------------------------------------------------------------------------
    End Sub
    ''' <summary>
    ''' Writes the lowercased text of TxtPassword into PaswUtente for the row whose idautonumber is
    ''' Id_Utente, with quotes doubled, then sets Id_Utente back to 0. It returns at once when IsNt
    ''' holds for Id_Utente.
    ''' </summary>
    Private Sub Carica_Passw()
        '------------------------------------------------------------------------------------
        If IsNt(Id_Utente) = True Then Exit Sub
        TblInput = "update AbilitazioneAccessi"
        TblInput = TblInput & " set PaswUtente = '" & Replace(LCase(TxtPassword.Text), "'", "''") & "'"
        TblInput = TblInput & " where idautonumber =  "
        TblInput = TblInput & Id_Utente
        EseguiSqlComm(TblInput)
        '------------------------------------------------------------------------------------------------------------------------------------
        Id_Utente = 0
    End Sub

    ''' <summary>
    ''' Selecting the whole text lets a retyped confirmation replace the old one.
    ''' </summary>
    Private Sub TxtPassword1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtPassword1.Enter
        '------------------------------------------------------------------------------------------------------------------------------------
        With TxtPassword1
            .Select(0, Len(.Text))
        End With
        '------------------------------------------------------------------------------------------------------------------------------------
    End Sub

    ''' <summary>
    ''' Only Enter submits here, while TxtPassword also accepts Tab. The confirmation is normalized
    ''' the same way as the first entry, so both compare as trimmed lowercase text.
    ''' </summary>
    Private Sub TxtPassword1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TxtPassword1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Then
            With TxtPassword1
                .Text = Trim(LCase(Controlla_stringa(.Text)))
            End With


            ' Equal entries save the new password and log in; unequal ones fall to the reset at
            ' the end.
            If TxtPassword.Text = TxtPassword1.Text Then
                ' The user row is fetched by name, with quotes doubled, and opened with a keyset
                ' cursor and pessimistic lock so the password field can be written back.
                TblInput = "select * from AbilitazioneAccessi"
                TblInput = TblInput & " where "
                TblInput = TblInput & " NomeUtente = '" & Replace(TxtUserName.Text, "'", "''") & "'"
                rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                '**** Check utente non abilitato *******************************************************************************************************************
                If rrcd1.EOF Then
                    ' No row for the name counts as a failed attempt. Below 4 the user is sent
                    ' back to the name with the password box disabled, and at 4 the form closes.
                    Close_rrcd()
                    AbilitazioneUtente.NumeroVolte += 1
                    MsgBox("Utente non abilitato! ")
                    If AbilitazioneUtente.NumeroVolte < 4 Then
                        TxtUserName.Focus()
                        TxtPassword.Enabled = False
                        Exit Sub
                    Else
                        MsgBox("Non è più possibile provare! ")
                        Me.Close()
                        Exit Sub
                    End If
                Else
                    ' TxtPassword holds the lowercased first entry, so this is the value
                    ' TxtPassword_KeyPress later compares against.
                    rrcd1.Fields("paswutente").Value = TxtPassword.Text
                    rrcd1.Update()
                End If
                Close_rrcd()
                ' A given user name becomes NomeUserNpw and is copied to NomePc and UserName
                ' before the rights are loaded; each version branch below repeats that copy.
                If IsNt(TxtUserName.Text) = False Then NomeUserNpw = TxtUserName.Text

                If IsNt(NomeUserNpw) = False Then
                    NomePc = NomeUserNpw
                    UserName = NomeUserNpw
                End If


                '****** Assegnazione Informazioni sulle abilitazioni*******************************************************************
                Call Abilitazioni((TxtUserName.Text), (TxtPassword.Text))


                ' Same choice as after a normal login: 2 gives Avvio_Ricerche, anything else
                ' Avvio_1.
                If ModuleTraduzioni.F_Version(0) = 2 Then
                    If IsNt(NomeUserNpw) = False Then
                        NomePc = NomeUserNpw
                        UserName = NomeUserNpw
                    End If
                    ' carico form di avvio
                    TreatForms.LoadForm("Avvio_Ricerche", True)

                ElseIf ModuleTraduzioni.F_Version(0) = 3 Then
                    If IsNt(NomeUserNpw) = False Then
                        NomePc = NomeUserNpw
                        UserName = NomeUserNpw
                    End If
                    ' carico form di avvio
                    TreatForms.LoadForm("Avvio_1", True)

                Else
                    If IsNt(NomeUserNpw) = False Then
                        NomePc = NomeUserNpw
                        UserName = NomeUserNpw
                    End If
                    ' carico form di avvio
                    TreatForms.LoadForm("Avvio_1", True)

                End If
                Me.Close()

            Else
                ' Differing entries clear both boxes and return to the first one, so the password
                ' must be typed twice again.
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
    End Sub

    Private Sub TxtUserName_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TxtUserName.Enter
        '------------------------------------------------------------------------------------------------------------------------------------
        With TxtUserName
            .Select(0, Len(.Text))
        End With
        '------------------------------------------------------------------------------------------------------------------------------------
    End Sub

    Private Sub TxtUserName_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TxtUserName.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        '-------------------------------------------------------------------------------------------------------------------------------------
        '----->Scatta dopo la scrittura dei User Names.<-------------------------------------------------------------------------------------
        '----->Mette in minuscolo il valore digitato.<--------------------------------------------------------------------------------------
        If KeyAscii = 13 Then
            With TxtUserName
                ' The user name is trimmed and lowercased on Enter, so it is always looked up in
                ' that form.
                .Text = Trim(LCase(Controlla_stringa(.Text)))
            End With

            If IsNt(TxtUserName.Text) = False Then
                ' No stored password means the user must set one: the prompt asks for it, and
                ' TxtPassword_KeyPress then moves to the confirmation box.
                If IsNt(F_PassWord(TxtUserName.Text)) = True Then
                    TxtPassword.Enabled = True
                    TxtPassword.Visible = False
                    TxtPassword1.Visible = False
                    TxtPassword.Visible = True
                    TxtPassword.Focus()
                    MsgBox("Immettere la Password")
                Else
                    ' With a stored password the box is only shown and focused for the normal
                    ' check.
                    TxtPassword.Enabled = True
                    TxtPassword.Visible = True
                    TxtPassword1.Visible = False
                    TxtPassword.Visible = True
                    TxtPassword.Focus()
                End If
            End If
        End If
        '------------------------------------------------------------------------------------------------------------------------------------
    End Sub

    ''' <summary>
    ''' Returns the stored password of the first row whose name matches. It returns an empty string
    ''' when the name is empty, no row matches or the column is NULL.
    ''' </summary>
    Private Function F_PassWord(ByRef UserName As String) As String
        '-------------------------------------------------------------------------------------------------------------------------------------
        '-->Forse non e' piu' necessario anche se e' bello il fatto che la password e' univoca per il programma nella sua totalita', secondo
        '   me troppo affannoso per gestire utenti regolari metterei almeno administrator/administrator <-------------------------------------
        '------------------------------------------------------------------------------------------------------------------------------------

        F_PassWord = ""
        ' This local rrcd1 hides the rrcd1 the other methods use, so their recordset is not closed
        ' or moved by this lookup.
        Dim rrcd1 As Recordset
        rrcd1 = New Recordset
        If IsNt(UserName) = True Then Exit Function

        With rrcd1
            ' LIKE makes % and _ in the name act as wildcards; a name without them matches as
            ' plain equality. The shared sql variable is overwritten.
            sql = "select * from abilitazioneaccessi where nomeutente like '" & Replace(UserName, "'", "''") & "'"
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If .EOF = False Then
                ' A NULL password leaves the empty string, which the callers treat as no password
                ' set.
                If IsDBNull(.Fields("paswutente").Value) = False Then
                    F_PassWord = .Fields("paswutente").Value
                End If
            Else
            End If
            .Close()
        End With

        '------------------------------------------------------------------------------------------------------------------------------------
    End Function

    ''' <summary>
    ''' Sets the two login labels from Id_LinguaClient. ES, PO and FR give Spanish, Portuguese and
    ''' French text, while EN and any other code give English.
    ''' </summary>
    Private Sub TraduciFormAbout()
        On Error Resume Next

        Select Case Id_LinguaClient
            Case "EN"
                Label21.Text = "Login"
                Lables0.Text = "User Name"

            Case "ES"
                Label21.Text = "Acceso"
                Lables0.Text = "Nombre de usuario"

            Case "PO"
                Label21.Text = "Conecte-se"
                Lables0.Text = "Nome de usuário"


            Case "FR"
                Label21.Text = "Se connecter"
                Lables0.Text = "Nom d'utilisateur"

            Case Else
                Label21.Text = "Login"
                Lables0.Text = "User Name"

        End Select

    End Sub
End Class
