' Holds the current user's rights as shared Boolean flags that other screens read, and fills them
' from the AbilitazioneAccessi row that matches a user name and password. The About login form
' calls Abilitazioni after its own password check. A blank argument or a lookup with no matching
' row adds one to NumeroVolte instead of setting rights, and the fourth such failure closes the
' About form.
Option Strict Off
Option Explicit On
Imports ADODB

Friend Module AbilitazioneUtente

    ''' <summary>
    ''' Counts failed attempts across calls. About sets it back to 0 when its login prompt starts,
    ''' and nothing here resets it after a success.
    ''' </summary>
    Public NumeroVolte As Double
    Public Amministratore As Boolean
    Public AB_Inserisci As Boolean
    Public AB_Cancella As Boolean
    Public AB_Iva As Boolean
    Public AB_Bilancio As Boolean
    Public AB_DataBilancio As Boolean
    Public AB_Personale As Boolean
    Public AB_ArchivioStoria As Boolean
    Public AB_PFinanza As Boolean
    Public AB_Synchro As Boolean
    Public AB_EmettiPagamenti As Boolean
    Public AB_Progetta As Boolean
    Public AB_Disabilita As Boolean

    ''' <summary>
    ''' Both arguments are ByRef but never assigned, so the caller's values stay as they were. About
    ''' passes its text boxes wrapped in parentheses, which hands over copies.
    ''' </summary>
    Public Sub Abilitazioni(ByRef TxtUserName As String, ByRef TxtPassword As String)
        If IsNt(TxtUserName) Or IsNt(TxtPassword) Then

            NumeroVolte = NumeroVolte + 1
            MsgBox(S_NonAutorizzato())

            ' With NumeroVolte starting at 0, the first three failures only show the message. The
            ' fourth makes it 4, which is not below 4, so the login form is closed.
            If NumeroVolte < 4 Then
            Else
                MsgBox("It is no more possible to try! ")
                About.Close()
            End If
        Else
            TblInput = "Select "
            TblInput = TblInput & " idautonumber,"
            TblInput = TblInput & " NomeUtente,"
            TblInput = TblInput & " Administrator,"
            TblInput = TblInput & " A_Inserisci,"
            TblInput = TblInput & " A_Cancella,"
            TblInput = TblInput & " A_Iva,"
            TblInput = TblInput & " A_Bilancio,"
            TblInput = TblInput & " A_DataBilancio,"
            TblInput = TblInput & " A_Personale,"
            TblInput = TblInput & " A_ArchivioStoria,"
            TblInput = TblInput & " A_PFinanza,"
            TblInput = TblInput & " A_Synchro,"
            TblInput = TblInput & " A_EmettiPagamenti,"
            TblInput = TblInput & " A_Progetta,"
            TblInput = TblInput & " Disabilita"
            TblInput = TblInput & " from "
            TblInput = TblInput & " AbilitazioneAccessi"
            TblInput = TblInput & " where "
            ' Single quotes are doubled so a value such as l'utente stays inside the string
            ' literal as l''utente.
            TblInput = TblInput & " NomeUtente = '" & Replace(TxtUserName, "'", "''") & "'"
            If Not IsNt(TxtPassword) Then
                TblInput = TblInput & " and "
                TblInput = TblInput & " PaswUtente = '" & Replace(TxtPassword, "'", "''") & "'"
            End If

            ' From here a failing ADO call or field conversion is skipped and the next line runs,
            ' so the sequence goes on even when rrcd1 is not open.
            On Error Resume Next

            rrcd1.Update()

            Close_rrcd()

            rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If rrcd1.EOF Then
                rrcd1.Update()
                rrcd1.Close()

                NumeroVolte = NumeroVolte + 1
                MsgBox(S_NonAutorizzato())

                If NumeroVolte < 4 Then
                Else
                    MsgBox("It is no more possible to try! ")
                    About.Close()
                End If

            Else
                ' Every flag is cleared first because a field read that fails under Resume Next
                ' leaves its assignment undone. That right then stays False instead of keeping the
                ' previous user's value.
                Amministratore = False
                AB_Inserisci = False
                AB_Cancella = False
                AB_Iva = False
                AB_Bilancio = False
                AB_DataBilancio = False
                AB_Personale = False
                AB_ArchivioStoria = False
                AB_PFinanza = False
                AB_Synchro = False
                AB_EmettiPagamenti = False
                AB_Progetta = False
                AB_Disabilita = False
                Amministratore = rrcd1.Fields.Item("Administrator").Value
                AB_Inserisci = rrcd1.Fields.Item("A_Inserisci").Value
                AB_Cancella = rrcd1.Fields.Item("A_Cancella").Value
                AB_Iva = rrcd1.Fields.Item("A_Iva").Value
                AB_Bilancio = rrcd1.Fields.Item("A_Bilancio").Value
                AB_DataBilancio = rrcd1.Fields.Item("A_DataBilancio").Value
                AB_Personale = rrcd1.Fields.Item("A_Personale").Value
                AB_ArchivioStoria = rrcd1.Fields.Item("A_ArchivioStoria").Value
                AB_PFinanza = rrcd1.Fields.Item("A_PFinanza").Value
                AB_Synchro = rrcd1.Fields.Item("A_Synchro").Value
                AB_EmettiPagamenti = rrcd1.Fields.Item("A_EmettiPagamenti").Value
                AB_Progetta = rrcd1.Fields.Item("A_Progetta").Value
                AB_Disabilita = rrcd1.Fields.Item("Disabilita").Value

                rrcd1.Update()
                rrcd1.Close()
            End If
        End If
    End Sub
End Module
