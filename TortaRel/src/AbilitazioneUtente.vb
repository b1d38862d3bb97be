' Loads one user's permission flags from the AbilitazioneAccessi table into the public Booleans
' below, which other code reads to decide what the user may do. Abilitazioni builds a query on
' user name and password, runs it through the shared recordset rrcd1 on connection Cn, and copies
' each column into its flag. When no row matches, it counts a failed attempt in NumeroVolte, and
' the fourth failure closes the About login form.
Imports System.Data.OleDb
Imports ADODB
Module AbilitazioneUtente
    ''' <summary>
    ''' Failed login attempts, shared with the About form, which sets it back to zero each time it
    ''' loads with users present. Example: a third failure leaves it at 3 and allows another try;
    ''' the fourth makes it 4 and closes About.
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
    ''' When no row is found the flags are not touched, so they keep the values that About_Load or
    ''' an earlier call left in them.
    ''' </summary>
    Public Sub Abilitazioni(ByRef TxtUserName As String, ByRef TxtPassword As String)

        If IsNothing.IsNt(TxtUserName) = True Or IsNothing.IsNt(TxtPassword) = True Then
            NumeroVolte = NumeroVolte + 1
            MsgBox(S_NonAutorizzato)
            If NumeroVolte >= 4 Then
                MsgBox("It is no more possible to try! ")
                About.Close()
            End If
            Exit Sub
        End If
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
        TblInput = TblInput & " NomeUtente = '" & Replace(TxtUserName, "'", "''") & "'"
        If IsNothing.IsNt(TxtPassword) = False Then
            TblInput = TblInput & " and "
            TblInput = TblInput & " PaswUtente = '" & Replace(TxtPassword, "'", "''") & "'"
        End If
        ' From here every error is skipped, so failures show up only through the Err.Number tests
        ' that follow.
        On Error Resume Next
        rrcd1.Update()
        Close_rrcd()
        ' Clearing here makes the test below reflect only the Open, not errors from Update or
        ' Close_rrcd on a recordset that was not open.
        Err.Clear()
        rrcd1.Open(TblInput, Cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Dim UtenteTrovato As Boolean = (Err.Number = 0)
        ' A failed Open and an empty result both count as an unknown user.
        If UtenteTrovato Then UtenteTrovato = Not rrcd1.EOF
        If Err.Number <> 0 Then UtenteTrovato = False
        If Not UtenteTrovato Then
            rrcd1.Update()
            rrcd1.Close()
            NumeroVolte = NumeroVolte + 1
            MsgBox(S_NonAutorizzato)
            If NumeroVolte >= 4 Then
                MsgBox("It is no more possible to try! ")
                About.Close()
            End If
            Exit Sub
        End If
        ' Because errors are skipped, a column read that fails leaves its flag at the False set
        ' here rather than at the previous user's value. For example, a DBNull that cannot convert
        ' to Boolean fails this way.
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
        Amministratore = rrcd1.Fields("Administrator").Value
        AB_Inserisci = rrcd1.Fields("A_Inserisci").Value
        AB_Cancella = rrcd1.Fields("A_Cancella").Value
        AB_Iva = rrcd1.Fields("A_Iva").Value
        AB_Bilancio = rrcd1.Fields("A_Bilancio").Value
        AB_DataBilancio = rrcd1.Fields("A_DataBilancio").Value
        AB_Personale = rrcd1.Fields("A_Personale").Value
        AB_ArchivioStoria = rrcd1.Fields("A_ArchivioStoria").Value
        AB_PFinanza = rrcd1.Fields("A_PFinanza").Value
        AB_Synchro = rrcd1.Fields("A_Synchro").Value
        AB_EmettiPagamenti = rrcd1.Fields("A_EmettiPagamenti").Value

        AB_Progetta = rrcd1.Fields("A_Progetta").Value


        AB_Disabilita = rrcd1.Fields("Disabilita").Value
        rrcd1.Update()
        rrcd1.Close()
    End Sub
End Module
