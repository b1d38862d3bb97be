' Shared data-access and utility code for the program: it holds the global ADODB connections,
' recordset slots and SqlClient connections, builds SQL Server connection strings, opens those
' connections, and supplies helpers that write dates as T-SQL CONVERT expressions, replace
' punctuation in text, validate typed dates, show file dialogs and write text files. Each Apri_Cs
' routine first reopens cs_Temp on the local CoGeDatiTemp database, then takes its connection
' string from StringaApCs. StringaApCs reads or seeds a row of the ConnAsync table through
' cn_temp, using the shared rrcd1 slot. Most routines trap errors with On Error and carry on, so a
' caller usually sees a closed connection or a default value rather than an exception. FormatoData
' and FItalia are filled from the current culture when the module is first used, and the date
' routines read the same culture.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient

Module ModuliUniversali

    ''' <summary>
    ''' Main ADODB connection. EseguiSqlComm, Accendi, Spegni, E_UpdateDataFattura, AggiornaSynchro,
    ''' F_DoubleString and the command rebuilt by Close_rrcd all run on it, and nothing in this
    ''' module opens it, so it must already be open when they are called.
    ''' </summary>
    Public cn As New ADODB.Connection
    Public cn_master As New ADODB.Connection
    Public cn_Aziende As New ADODB.Connection
    ''' <summary>
    ''' Connection for the ConnAsync lookup: StringaApCs and StringaApCsTO read through it right
    ''' after Apri_SCTemp and close it before returning; EseguiSqlCommTmp also executes on it and
    ''' Close_rrcd closes it.
    ''' </summary>
    Public cn_temp As New ADODB.Connection
    Public cn_mdb As New ADODB.Connection
    Public cnsede As New ADODB.Connection
    Public cnn As New ADODB.Connection
    ''' <summary>
    ''' Connection used by Accendi_Synchro, Spegni_Synchro and F_EseguiSpExport; nothing here opens
    ''' it, so those routines expect it to be open already.
    ''' </summary>
    Public cn_Synchro As New ADODB.Connection

    Public cn_tempMdb As New ADODB.Connection
    ''' <summary>
    ''' Close_rrcd replaces this with a new command bound to cn, with CommandTimeout 0 and
    ''' CommandType adCmdText.
    ''' </summary>
    Public cmdByRoyalty As New ADODB.Command
    Public N_RigheRset As Long
    Public N_ColRset As Long
    Public cnContatorePd As New ADODB.Connection

    ''' <summary>
    ''' Shared recordset slots. Close_rrcd closes rrcd0 through rrcd30 but leaves rrcdp and rrcdPag
    ''' alone, and StringaApCs and StringaApCsTO borrow rrcd1, opening and closing it themselves.
    ''' </summary>
    Public rrcdp As New ADODB.Recordset
    Public rrcd0 As New ADODB.Recordset
    Public rrcd1 As New ADODB.Recordset
    Public rrcd2 As New ADODB.Recordset
    Public rrcd3 As New ADODB.Recordset
    Public rrcd4 As New ADODB.Recordset
    Public rrcd5 As New ADODB.Recordset
    Public rrcd6 As New ADODB.Recordset
    Public rrcd7 As New ADODB.Recordset
    Public rrcdPag As New ADODB.Recordset
    Public rrcd8 As New ADODB.Recordset
    Public rrcd9 As New ADODB.Recordset
    Public rrcd10 As New ADODB.Recordset
    Public rrcd11 As New ADODB.Recordset
    Public rrcd12 As New ADODB.Recordset
    Public rrcd13 As New ADODB.Recordset
    Public rrcd14 As New ADODB.Recordset
    Public rrcd15 As New ADODB.Recordset
    Public rrcd16 As New ADODB.Recordset
    Public rrcd20 As New ADODB.Recordset
    Public rrcd21 As New ADODB.Recordset
    Public rrcd22 As New ADODB.Recordset
    Public rrcd23 As New ADODB.Recordset
    Public rrcd24 As New ADODB.Recordset
    Public rrcd25 As New ADODB.Recordset
    Public rrcd30 As New ADODB.Recordset
    'gestione trasferimenti
    Public prmByRoyalty As ADODB.Parameter

    ''' <summary>
    ''' Each of cs through cs6 is replaced by a new SqlConnection built from StringaApCs in its
    ''' matching Apri_Cs routine; Apri_CsIni also rebuilds cs.
    ''' </summary>
    Public cs As New SqlClient.SqlConnection
    Public cs1 As New SqlClient.SqlConnection
    Public cs2 As New SqlClient.SqlConnection
    Public cs3 As New SqlClient.SqlConnection
    Public cs4 As New SqlClient.SqlConnection
    Public cs5 As New SqlClient.SqlConnection
    Public cs6 As New SqlClient.SqlConnection
    Public csf As New SqlClient.SqlConnection
    Public csRs As New SqlClient.SqlConnection
    ''' <summary>
    ''' Reopened on the local CoGeDatiTemp database at the start of every Apri_Cs routine and not
    ''' closed there; Close_rrcd closes it.
    ''' </summary>
    Public cs_Temp As New SqlClient.SqlConnection

    Public SqlCmd As New SqlClient.SqlCommand
    ''' <summary>
    ''' Connection string that Apri_CsRs builds through SqlConnectionStringBuilder and then uses to
    ''' open csRs.
    ''' </summary>
    Public StringaCsRs As String
    Public StringaCs As String
    Public FItalia As Boolean  ' data ritornata in formato italiano o in formato americalo
    Public F_NumToDate As String
    ''' <summary>
    ''' Set once, when the module is first used, to the current culture's short date pattern;
    ''' FormData also sets FItalia as a side effect, and NumToDate parses with this pattern.
    ''' </summary>
    Public FormatoData As String = FormData()  'formato data
    Public Stringa_elimina As String
    Public Risposta As String
    Public SVal As Long
    Public TblInput As String
    Public tblinput1 As String
    Public TblInput2 As String
    Public TblInput3 As String
    Public TblOutput As String
    Public Tbloutput1 As String
    Public Tbloutput2 As String
    Public Tbloutput3 As String
    Public TabellaInput As String
    Public Versione As String
    Public StrVersioneProgramma As String
    Public StrNomeLicenza As String

    ''' <summary>
    ''' Returns the SQL Server connection string for the current database. When IsNothing.IsNt
    ''' reports Nome_Db, only the server part comes back; otherwise it returns the StringaCon of the
    ''' first ConnAsync row with ;Database= and Nome_Db appended, seeding that row on first use.
    ''' Errors from here on are skipped, so a step that fails leaves the earlier value of the result
    ''' in place.
    ''' </summary>
    Public Function StringaApCs() As String
        StringaApCs = "Server=" + Nome_Server + ";" _
                    + "Trusted_Connection = yes"
        If IsNothing.IsNt(Nome_Db) Then Exit Function

        On Error Resume Next
        Apri_SCTemp()

        Dim strcTemp As String

        strcTemp = "Server=" + Nome_ServerLocal + ";" _
               + "commandtimeout=30;" _
                + "database=CoGeDatiTemp" + ";" _
                + "Trusted_Connection = yes"

        'verifica se il server è in rete ed i db sono condivisi
        Dim rcV As ADODB.Recordset
        ' Fallback result: if ConnAsync cannot be opened or read, the later assignment from the
        ' recordset fails under Resume Next and this string is what the caller receives.
        StringaApCs = "Server=" + Nome_Server + ";database=" + Nome_Db + ";" + "Trusted_Connection = yes"
        rcV = rrcd1
        rcV.Open("ConnAsync", cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' An empty table gets a single row with Id 1 holding a server-only integrated-security
        ' string, and later calls reuse it. Only the first row is read, and its NomeServer column
        ' is not compared with the current Nome_Server.
        If rcV.EOF Then
            rcV.AddNew()
            rcV.Fields("Id").Value = 1
            rcV.Fields("NomeServer").Value = Nome_Server
            Stringa = "Server=" + Nome_Server + ";Integrated Security=SSPI" + ";Trusted_Connection = yes"
            rcV.Fields("StringaCon").Value = Stringa
            rcV.Update()
        End If
        ' Worked example: with Nome_Server SRV, Nome_Db Ditta and an empty table, the seeded row
        ' gives Server=SRV;Integrated Security=SSPI;Trusted_Connection = yes;Database=Ditta.
        StringaApCs = rcV.Fields("StringaCon").Value & ";Database=" & Nome_Db
        rcV.Close()
        rcV = Nothing
        ' cn_temp is closed on return, so code that needs it afterwards has to reopen it.
        cn_temp.Close()

    End Function

    ''' <summary>
    ''' Same lookup as StringaApCs. The string carrying commandtimeout=6000 is only the fallback
    ''' used when ConnAsync cannot be read; the value returned from the table carries no timeout
    ''' setting.
    ''' </summary>
    Public Function StringaApCsTO() As String
        StringaApCsTO = "Server=" + Nome_Server + ";" _
                    + "Trusted_Connection = yes"
        If IsNothing.IsNt(Nome_Db) Then Exit Function

        On Error Resume Next
        Apri_SCTemp()

        StringaApCsTO = "Server=" + Nome_Server + ";" _
               + "commandtimeout=6000;" _
                + "database=" + Nome_Db + ";" _
                   + "Trusted_Connection = yes"
        'verifica se il server è in rete ed i db sono condivisi
        Dim rr As ADODB.Recordset
        rr = rrcd1
        rr.Open("ConnAsync", cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rr.EOF Then
            rr.AddNew()
            rr.Fields("Id").Value = 1
            rr.Fields("NomeServer").Value = Nome_Server
            Stringa = "Server=" + Nome_Server + ";Integrated Security=SSPI" + ";Trusted_Connection = yes"
            rr.Fields("StringaCon").Value = Stringa
            rr.Update()
        End If
        StringaApCsTO = rr.Fields("StringaCon").Value & ";Database=" & Nome_Db
        rr.Close()
        rr = Nothing
        cn_temp.Close()
    End Function

    ''' <summary>
    ''' Opens rr on ConnC and returns True only when Open succeeds; any error jumps to L0 and leaves
    ''' False. LS chooses a keyset cursor when True and an unspecified cursor otherwise, both with
    ''' pessimistic locking. rr is a reference, so the caller's recordset object is the one opened.
    ''' </summary>
    Function OpenRSet(ByVal rr As ADODB.Recordset,
               ByVal Stri As String,
               ByVal ConnC As ADODB.Connection,
               ByVal LS As Boolean) _
                     As Boolean
        OpenRSet = False
        On Error GoTo L0


        If LS = True Then
            rr.Open(Stri, ConnC, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Else
            rr.Open(Stri, ConnC, ADODB.CursorTypeEnum.adOpenUnspecified, ADODB.LockTypeEnum.adLockPessimistic)
        End If
        Return True
L0:

    End Function

    ''' <summary>
    ''' Rebuilds cs from StringaApCs after reopening cs_Temp on the local CoGeDatiTemp database.
    ''' Errors in the cs_Temp part are skipped, so a cs_Temp that fails to open does not stop cs
    ''' from being rebuilt.
    ''' </summary>
    Public Sub Apri_Cs()

        Dim cnInternet As String
        On Error Resume Next
        If Not IsNothing.IsNt(cs_Temp) Then
            cs_Temp.Close()
        End If
        'Add security information.
        cnInternet = "Server=" + Nome_ServerLocal + ";" _
                  + "database=CoGeDatiTemp" + ";" _
                  + "Trusted_Connection = yes"
        cs_Temp = New SqlClient.SqlConnection(cnInternet)
        cs_Temp.Open()

        On Error GoTo L1
        ' A failed Close jumps to L1 and goes on at L0. A later failure in building or opening
        ' cs goes on with the next statement too, so cs is left closed with no retry.
        cs.Close()
L0:
        'Add security information.
        cnInternet = StringaApCs()

        cs = New SqlClient.SqlConnection(cnInternet)
        cs.Open()

        Exit Sub
L1:
        Resume Next
    End Sub
    ''' <summary>
    ''' Cancels CommandC and closes CsC with errors ignored, so either may be Nothing or already
    ''' closed without raising.
    ''' </summary>
    Public Sub Cs_close(ByVal CsC As SqlClient.SqlConnection,
                        ByVal CommandC As SqlClient.SqlCommand)

        On Error Resume Next
        CommandC.Cancel()
        CsC.Close()
    End Sub


    ''' <summary>
    ''' Works as Apri_Cs but on cs1, and its cs_Temp string also carries commandtimeout=30.
    ''' </summary>
    Public Sub Apri_Cs1()

        Dim cnInternet As String
        On Error Resume Next
        If Not IsNothing.IsNt(cs_Temp) Then
            cs_Temp.Close()
        End If
        'Add security information.
        cnInternet = "Server=" + Nome_ServerLocal + ";" _
                   + "commandtimeout=30;" _
                  + "database=CoGeDatiTemp" + ";" _
                  + "Trusted_Connection = yes"
        cs_Temp = New SqlClient.SqlConnection(cnInternet)
        cs_Temp.Open()

        On Error GoTo L1
        cs1.Close()
L0:
        'Add security information.
        cnInternet = StringaApCs()

        cs1 = New SqlClient.SqlConnection(cnInternet)
        cs1.Open()


        Exit Sub
L1:
        Resume Next
    End Sub
    ''' <summary>
    ''' Works as Apri_Cs but on cs2. Here cs2 is closed up front under Resume Next, so the L1
    ''' handler only covers building and opening the new connection, and a failure there carries on
    ''' to the next statement. E_UpdateDataFattura opens cs2 through this routine.
    ''' </summary>
    Public Sub Apri_Cs2()
        Dim cnInternet As String

        On Error Resume Next
        If Not IsNothing.IsNt(cs_Temp) Then
            cs_Temp.Close()
        End If
        If Not IsNothing.IsNt(cs2) Then
            cs2.Close()
        End If

        'Add security information.
        cnInternet = "Server=" + Nome_ServerLocal + ";" _
                  + "database=CoGeDatiTemp" + ";" _
                  + "Trusted_Connection = yes"
        cs_Temp = New SqlClient.SqlConnection(cnInternet)
        cs_Temp.Open()

        On Error GoTo L1
L0:
        cnInternet = StringaApCs()

        cs2 = New SqlClient.SqlConnection(cnInternet)
        cs2.Open()
        Exit Sub
L1:
        Resume Next
    End Sub

    ''' <summary>
    ''' Same sequence as Apri_Cs for cs3: close through the L1 handler, then rebuild from
    ''' StringaApCs.
    ''' </summary>
    Public Sub Apri_Cs3()
        Dim cnInternet As String
        On Error Resume Next
        If Not IsNothing.IsNt(cs_Temp) Then
            cs_Temp.Close()
        End If
        'Add security information.
        cnInternet = "Server=" + Nome_ServerLocal + ";" _
                  + "database=CoGeDatiTemp" + ";" _
                  + "Trusted_Connection = yes"
        cs_Temp = New SqlClient.SqlConnection(cnInternet)
        cs_Temp.Open()

        On Error GoTo L1
        cs3.Close()
L0:
        'Add security information.
        cnInternet = StringaApCs()

        cs3 = New SqlClient.SqlConnection(cnInternet)
        cs3.Open()
        Exit Sub
L1:
        Resume Next
    End Sub
    ''' <summary>
    ''' Same sequence as Apri_Cs for cs4.
    ''' </summary>
    Public Sub Apri_Cs4()
        Dim cnInternet As String

        On Error Resume Next
        If Not IsNothing.IsNt(cs_Temp) Then
            cs_Temp.Close()
        End If
        'Add security information.
        cnInternet = "Server=" + Nome_ServerLocal + ";" _
                  + "database=CoGeDatiTemp" + ";" _
                  + "Trusted_Connection = yes"

        cs_Temp = New SqlClient.SqlConnection(cnInternet)
        cs_Temp.Open()

        On Error GoTo L1
        cs4.Close()
L0:

        cnInternet = StringaApCs()
        cs4 = New SqlClient.SqlConnection(cnInternet)
        cs4.Open()
        Exit Sub
L1:
        Resume Next
    End Sub
    ''' <summary>
    ''' Same sequence as Apri_Cs for cs5.
    ''' </summary>
    Public Sub Apri_Cs5()
        Dim cnInternet As String

        On Error Resume Next
        If Not IsNothing.IsNt(cs_Temp) Then
            cs_Temp.Close()
        End If
        'Add security information.
        cnInternet = "Server=" + Nome_ServerLocal + ";" _
                   + "database=CoGeDatiTemp" + ";" _
                  + "Trusted_Connection = yes"
        cs_Temp = New SqlClient.SqlConnection(cnInternet)
        cs_Temp.Open()

        On Error GoTo L1
        cs5.Close()
L0:
        'Add security information.
        cnInternet = StringaApCs()
        cs5 = New SqlClient.SqlConnection(cnInternet)
        cs5.Open()
        Exit Sub
L1:
        Resume Next


    End Sub
    ''' <summary>
    ''' Same sequence as Apri_Cs for cs6.
    ''' </summary>
    Public Sub Apri_Cs6()
        Dim cnInternet As String

        On Error Resume Next
        If Not IsNothing.IsNt(cs_Temp) Then
            cs_Temp.Close()
        End If
        'Add security information.
        cnInternet = "Server=" + Nome_ServerLocal + ";" _
                  + "database=CoGeDatiTemp" + ";" _
                  + "Trusted_Connection = yes"
        cs_Temp = New SqlClient.SqlConnection(cnInternet)
        cs_Temp.Open()

        On Error GoTo L1
        cs6.Close()
L0:
        cnInternet = StringaApCs()
        cs6 = New SqlClient.SqlConnection(cnInternet)
        cs6.Open()
        Exit Sub
L1:
        Resume Next


    End Sub

    ''' <summary>
    ''' Rebuilds cs like Apri_Cs. The handler resumes at the next statement on every error, so a
    ''' failing cs_Temp or cs step does not stop the steps after it.
    ''' </summary>
    Public Sub Apri_CsIni()
        Dim cnInternet As String

        On Error GoTo L0
        If Not IsNothing.IsNt(cs_Temp) Then
            cs_Temp.Close()
        End If

        cnInternet = "Server=" + Nome_ServerLocal + ";" _
                      + "database=CoGeDatiTemp" + ";" _
                       + "Trusted_Connection = yes"
        cs_Temp = New SqlClient.SqlConnection(cnInternet)
        cs_Temp.Open()

        'Add security information.
        cnInternet = StringaApCs()

        cs = New SqlClient.SqlConnection(cnInternet)
        cs.Open()
        Exit Sub
L0:
        Resume Next
    End Sub

    ''' <summary>
    ''' Closes csf and opens a new one from StringaApCs. Each error shows its description in a
    ''' message box, and execution then continues with the next statement.
    ''' </summary>
    Public Function Apri_CsF() As Boolean
        Dim Cn_f As String
        Apri_CsF = False

        On Error GoTo L0
        If Not IsNothing.IsNt(csf) Then
            csf.Close()
        End If

        Cn_f = "Server=" + Nome_Server + ";" + "database=" + Nome_Db + ";" _
                  + "Trusted_Connection = yes"

        csf = New SqlClient.SqlConnection(StringaApCs())
        csf.Open()
        Apri_CsF = True
        Exit Function

L0:
        MsgBox(Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Opens csRs with StringaApCs plus an explicit database and integrated security, with
    ''' asynchronous processing switched off through SqlConnectionStringBuilder. The builder code
    ''' runs before any On Error, so a string the builder rejects raises to the caller.
    ''' </summary>
    Public Function Apri_CsRs() As Boolean
        Dim builder As New System.Data.SqlClient.SqlConnectionStringBuilder()
        Dim connStr As String

        connStr = StringaApCs()
        connStr += ";database=" + Nome_Db + ";Integrated Security=SSPI"
        ' Parsing through the builder collapses repeated keys, such as the Database already added
        ' by StringaApCs and the one appended above, into one value each, and StringaCsRs keeps
        ' the builder's rewritten form.
        builder.ConnectionString = connStr
        builder.AsynchronousProcessing = False
        StringaCsRs = builder.ConnectionString
        Apri_CsRs = False

        On Error Resume Next
        csRs.Close()

        On Error GoTo L0
        csRs = New SqlClient.SqlConnection(StringaCsRs)
        csRs.Open()
        Apri_CsRs = True
        Exit Function
L0:
        Resume Next
    End Function

    ''' <summary>
    ''' Runs two stored procedures on cs2, but only when partitadoppia has rows with a null
    ''' datafattura. Crea_sp.Genera_Sp is called first, then the check, then Sp_DataFattura followed
    ''' by Sp_DataFattura2, then cs2 is closed; errors resume at the next statement.
    ''' </summary>
    Public Sub E_UpdateDataFattura()
        On Error GoTo L0

        Crea_sp.Genera_Sp()
        Dim rCb As ADODB.Recordset = New ADODB.Recordset
        rCb.Open("Select datafattura from partitadoppia where datafattura Is null", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' No null datafattura: return without opening cs2.
        If rCb.EOF Then
            rCb.Close()
            Exit Sub
        End If
        rCb.Close()
        Apri_Cs2()
        '--- make Connection ---

        Dim CommandCs1 As New SqlClient.SqlCommand("Sp_DataFattura", cs2)
        Dim CommandCs2 As New SqlClient.SqlCommand("Sp_DataFattura2", cs2)

        ' CommandType stays Text; a batch made only of a procedure name still executes that
        ' procedure in SQL Server.
        CommandCs1.ExecuteNonQuery()
        CommandCs2.ExecuteNonQuery()
        rCb = Nothing
        cs2.Close()
        Exit Sub
L0:
        Resume Next
    End Sub
    ''' <summary>
    ''' Runs Stringa on cn. On failure the SQL text is written out by SalvaInTxtComando and
    ''' execution resumes, so the caller never sees the error.
    ''' </summary>
    Public Sub EseguiSqlComm(ByVal Stringa As String)
        On Error GoTo L0
        cn.Execute(Stringa)
        Exit Sub
L0:
        SalvaInTxtComando(Stringa)
        Resume Next
    End Sub
    ''' <summary>
    ''' Runs Stringa on cn_temp, silently ignoring any error.
    ''' </summary>
    Public Sub EseguiSqlCommTmp(ByVal Stringa As String)
        On Error GoTo L0
        cn_temp.Execute(Stringa)
        Exit Sub
L0:
        Resume Next

    End Sub
    ''' <summary>
    ''' Shows an open dialog for .Bak files. It returns True with Filename set only when the user
    ''' confirms with OK; cancelling, or any error, returns False and leaves Filename as it was.
    ''' </summary>
    Public Function LoadBakControl(ByRef CD As OpenFileDialog,
                                   ByRef Filename As String) _
                      As Boolean
        Dim FileNum As Short

        On Error Resume Next
        On Error GoTo L0
        CD.Filter = "Sql files|*.Bak"

        CD.FilterIndex = 2

        CD.DefaultExt = "Bak"

        CD.FileName = "*.Bak"

        On Error GoTo L0
        If CD.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

            Filename = CD.FileName
            FileClose(FileNum)

            Return True
        End If
L0:
        Return False
    End Function
    ''' <summary>
    ''' Shows an open dialog for .doc files and returns True whatever button closes it. After a
    ''' cancel, CD.FileName is still the empty string set here, so an empty Filename is how a cancel
    ''' shows up.
    ''' </summary>
    Public Function LoadDocControl(ByRef TB As Control,
                                   ByRef CD As OpenFileDialog,
                                   ByRef Filename As String) _
                           As Boolean

        On Error Resume Next
        CD.Filter = "doc files|*.doc"

        CD.FilterIndex = 1

        CD.DefaultExt = "doc"

        CD.FileName = ""


        CD.DefaultExt = "doc"

        On Error GoTo L0
        CD.ShowDialog()

        Filename = CD.FileName
        Return True
L0:
        Return False
    End Function
    ''' <summary>
    ''' Same as LoadDocControl for .xlsx files: True after both OK and cancel, with an empty
    ''' Filename after a cancel.
    ''' </summary>
    Public Function LoadXlsControl(ByRef TB As Control,
                               ByRef CD As OpenFileDialog,
                               ByRef Filename As String) _
                       As Boolean


        On Error Resume Next
        CD.Filter = "Xls files|*.xlsx"

        CD.FilterIndex = 1

        CD.DefaultExt = "Xls"

        CD.FileName = ""


        CD.DefaultExt = "Xls"

        On Error GoTo L0
        CD.ShowDialog()

        Filename = CD.FileName
        Return True
L0:
        Return False
    End Function


    ''' <summary>
    ''' Shows an open dialog for .Txt files and returns True unless an error occurs. After a cancel
    ''' Filename is the preset pattern *.Txt rather than empty, so testing for an empty name does
    ''' not detect it. The extra filter is appended only when TypeName(TB) is exactly Text.
    ''' </summary>
    Public Function LoadTxtControl(ByRef TB As Control,
                               ByRef CD As OpenFileDialog,
                               ByRef Filename As String) _
                       As Boolean

        On Error Resume Next

        On Error GoTo L0
        CD.Filter = "Text files|*.Txt"

        CD.FilterIndex = 2

        CD.DefaultExt = "Txt"

        CD.FileName = "*.Txt"

        If TypeName(TB) = "Text" Then
            CD.Filter &= "|Text files|*.Txt"
            CD.FilterIndex = 3

            CD.DefaultExt = "Txt"
        End If

        On Error GoTo L0
        CD.ShowDialog()

        Filename = CD.FileName
        Return True
L0:
        Return False

    End Function

    ''' <summary>
    ''' Same pattern as LoadTxtControl for .mdb files: the extra filter depends on TypeName(TB)
    ''' being Acces, and a cancel returns True with the preset *.mdb pattern as Filename.
    ''' </summary>
    Public Function LoadMdbControl(ByRef TB As Control,
                              ByRef CD As OpenFileDialog,
                              ByRef Filename As String) _
                     As Boolean

        On Error Resume Next
        On Error GoTo L0
        CD.Filter = "Acces files|*.mdb"

        CD.FilterIndex = 2

        CD.DefaultExt = "mdb"

        CD.FileName = "*.mdb"

        If TypeName(TB) = "Acces" Then
            CD.Filter &= "|Acces files|*.mdb"
            CD.FilterIndex = 3

            CD.DefaultExt = "mdb"
        End If

        On Error GoTo L0

        CD.ShowDialog()

        Filename = CD.FileName
        Return True
L0:
        Return False
    End Function

    ''' <summary>
    ''' Shows an open dialog for .zip files starting from a preset folder pattern. A cancel returns
    ''' True with that pattern as Filename, and the extra filter is added only when TypeName(TB) is
    ''' Zip.
    ''' </summary>
    Public Function LoadzipControl(ByRef TB As Control,
                             ByRef CD As OpenFileDialog,
                             ByRef Filename As String) _
                    As Boolean

        On Error Resume Next
        CD.Filter = "Zip files|*.zip"

        CD.FilterIndex = 2

        CD.DefaultExt = "zip"

        CD.FileName = "C:\coge\cogedati\*.zip"

        If TypeName(TB) = "Zip" Then
            CD.Filter &= "|Acces files|*.zip"
            CD.FilterIndex = 2

            CD.DefaultExt = "zip"
        End If

        On Error GoTo L0
        CD.ShowDialog()

        Filename = CD.FileName
        Return True
L0:
        Return False
    End Function

    ''' <summary>
    ''' Turns a date into a T-SQL CONVERT(DATETIME, ..., 102) expression to paste into a query.
    ''' Year, month and day are read from the Date value, so the text does not depend on the
    ''' culture, and they are not zero padded: month 3 and day 5 appear as -3-5. A string argument
    ''' is converted with the current culture, and one that cannot convert raises to the caller.
    ''' </summary>
    Public Function StringaData(ByRef DataRicevuta As Object) As String

        Dim a As Date = CType(DataRicevuta, Date)

        StringaData = " CONVERT(DATETIME, '" + CStr(Year(a)) + "-" + CStr(Month(a)) + "-" + CStr(Microsoft.VisualBasic.DateAndTime.Day(a)) + "', 102)  "

    End Function
    ''' <summary>
    ''' Like StringaData but adds hour and minute, each passed through FormatIntZero with width 2
    ''' and fill 0. Seconds are always written as 00, so any seconds in the value are dropped.
    ''' </summary>
    Public Function StringaDataEstesa(ByRef DataRicevuta As Object) As String

        Dim a As Date = CType(DataRicevuta, Date)

        StringaDataEstesa = " CONVERT(DATETIME, '" + CStr(Year(a)) + "-" + CStr(Month(a)) + "-" + CStr(Microsoft.VisualBasic.DateAndTime.Day(a))
        StringaDataEstesa = StringaDataEstesa + " " + FormatIntZero(Microsoft.VisualBasic.DateAndTime.Hour(CType(DataRicevuta, Date)), 2, "0") + ":" + FormatIntZero(Microsoft.VisualBasic.DateAndTime.Minute(CType(DataRicevuta, Date)), 2, "0") + ":00', 102)  "

    End Function
    ''' <summary>
    ''' Wraps the SQL expression Campo, not a value, in CONVERT(nchar(6), ..., 112): style 112
    ''' yields yyyymmdd, and the six-character target keeps year and month. Campo datafattura gives
    ''' CONVERT(nchar(6),datafattura, 112).
    ''' </summary>
    Public Function StringaDataAAMM(ByRef Campo As Object) As String

        StringaDataAAMM = "  CONVERT(nchar(6)," & Campo & ", 112)"
    End Function
    ''' <summary>
    ''' Same as StringaDataAAMM with nchar(4), which keeps only the four-digit year.
    ''' </summary>
    Public Function StringaDataAA(ByRef Campo As Object) As String

        StringaDataAA = "  CONVERT(nchar(4)," & Campo & ", 112)"
    End Function

    ''' <summary>
    ''' Builds the literal for the day after the given date. DateSerial carries the overflow, so the
    ''' last day of a month rolls to day 1 of the next month or year. A strict less-than against
    ''' this value takes in every time of the given day.
    ''' </summary>
    Public Function MinoreStringaData(ByRef DataRicevuta) As String

        Dim aa As Date
        aa = DateSerial(Year(CType(DataRicevuta, Date)), Month(CType(DataRicevuta, Date)), Microsoft.VisualBasic.DateAndTime.Day(CType(DataRicevuta, Date)) + 1)
        MinoreStringaData = " CONVERT(DATETIME, '" + CStr(Year(aa)) + "-" + CStr(Month(aa)) + "-" + CStr(Microsoft.VisualBasic.DateAndTime.Day(aa)) + "', 102)  "

    End Function
    ''' <summary>
    ''' Builds the literal for the day before the given date; DateSerial turns day 0 into the last
    ''' day of the previous month, or of the previous year in January.
    ''' </summary>
    Public Function MaggioreStringaData(ByRef DataRicevuta) As String

        Dim aa As Date
        aa = DateSerial(Year(CType(DataRicevuta, Date)), Month(CType(DataRicevuta, Date)), Microsoft.VisualBasic.DateAndTime.Day(CType(DataRicevuta, Date)) - 1)
        MaggioreStringaData = " CONVERT(DATETIME, '" + CStr(Year(aa)) + "-" + CStr(Month(aa)) + "-" + CStr(Microsoft.VisualBasic.DateAndTime.Day(aa)) + "', 102)  "

    End Function

    ''' <summary>
    ''' Same literal as StringaData but with each quote doubled, so the result can sit inside
    ''' another single-quoted SQL string, such as text run by EXEC, and still read back as a normal
    ''' literal.
    ''' </summary>
    Public Function StringaData1(ByRef DataRicevuta As Object) As String

        Dim a As Date = CType(DataRicevuta, Date)

        StringaData1 = " CONVERT(DATETIME, ''" + CStr(Year(a)) + "-" + CStr(Month(a)) + "-" + CStr(Microsoft.VisualBasic.DateAndTime.Day(a)) + "'', 102)  "

    End Function

    ''' <summary>
    ''' Returns the weekday counted from Sunday: 1 for Sunday through 7 for Saturday.
    ''' </summary>
    Public Function F_Giorno(ByRef Data As Date) As Integer
        Dim Giorno As Integer = 1
        If Not IsDate(Data) Then Return Giorno
        Giorno = Weekday(Data, FirstDayOfWeek.Sunday)
        Return Giorno
    End Function

    Public Function GiornoSettimana(ByVal Data As Date) As String

        ' Data moves back one day (a copy: the caller's date stays). The shift pairs with the
        ' lookup below. F_Giorno counts from Sunday, but WeekdayName reads the index from the
        ' system's first day. On a Monday-first system a Tuesday becomes Monday, which is index 2,
        ' and index 2 reads back as Tuesday.
        Data = DateSerial(Year(Data), Month(Data), Microsoft.VisualBasic.DateAndTime.Day(Data) - 1)
        GiornoSettimana = WeekdayName(F_Giorno(Data), True, FirstDayOfWeek.System)
        ' Keeps the first character upper-cased plus the last two characters of the abbreviation.
        ' A three-letter abbreviation keeps all its letters, while a longer one loses its middle:
        ' abcd becomes Acd.
        GiornoSettimana = UCase(Left(GiornoSettimana, 1)) & Right(GiornoSettimana, 2)

    End Function

    ''' <summary>
    ''' Turns IDENTITY_INSERT off for the bracketed table on cn, ignoring errors. The setting
    ''' belongs to cn's session, and SQL Server allows it ON for only one table per session at a
    ''' time, so it has to be off before Accendi is called for another table.
    ''' </summary>
    Public Sub Spegni(ByRef Nome_DBase As String, ByRef Nome As String)
        Dim sSql As String

        On Error GoTo L0
        sSql = "SET IDENTITY_INSERT  [" & Nome_DBase & "].[dbo].[" & Nome & "] OFF"
        cn.Execute(sSql)
        Exit Sub
L0:
        Resume Next

    End Sub

    ''' <summary>
    ''' Turns IDENTITY_INSERT on for the table on cn; a failure is shown together with the statement
    ''' text and then skipped.
    ''' </summary>
    Public Sub Accendi(ByRef Nome_DBase As String, ByRef Nome As String)
        Dim sSql As String

        On Error GoTo L0
        sSql = "SET IDENTITY_INSERT  [" & Nome_DBase & "].[dbo].[" & Nome & "] ON"
        cn.Execute(sSql)
        Exit Sub
L0:
        MsgBox(Err.Description & vbCrLf & sSql)
        Resume Next

    End Sub
    ''' <summary>
    ''' Same as Accendi but on cn_Synchro; the setting applies only to that connection's session.
    ''' </summary>
    Public Sub Accendi_Synchro(ByRef Nome_DBase As String, ByRef Nome As String)
        Dim sSql As String

        On Error GoTo L0
        sSql = "SET IDENTITY_INSERT  [" & Nome_DBase & "].[dbo].[" & Nome & "] ON"
        cn_Synchro.Execute(sSql)
        Exit Sub
L0:
        MsgBox(Err.Description & vbCrLf & sSql)
        Resume Next

    End Sub


    ''' <summary>
    ''' Same as Spegni but on cn_Synchro, and failures are shown in a message box instead of being
    ''' ignored silently.
    ''' </summary>
    Public Sub Spegni_Synchro(ByRef Nome_DBase As String, ByRef Nome As String)
        Dim sSql As String

        On Error GoTo L0
        sSql = "SET IDENTITY_INSERT  [" & Nome_DBase & "].[dbo].[" & Nome & "] OFF"
        cn_Synchro.Execute(sSql)
        Exit Sub
L0:
        MsgBox(Err.Description & vbCrLf & sSql)
        Resume Next

    End Sub

    ''' <summary>
    ''' Runs the batch Comando on cn_Synchro by wrapping it in a stored procedure named
    ''' Sp_ExpTabella plus NomePc, executing it, then dropping it. The drop before the create
    ''' ignores errors, so a leftover procedure of that name is cleared and a missing one does no
    ''' harm.
    ''' </summary>
    Public Function F_EseguiSpExport(ByRef Comando As String) As Boolean
        Dim Sql As String
        Dim Contatore As Short = 0
        F_EseguiSpExport = False
        On Error Resume Next
        Sql = vbCrLf & " DROP PROCEDURE Sp_ExpTabella" & NomePc & vbCrLf

        cn_Synchro.Execute(Sql)

        On Error GoTo L3
        Sql = vbCrLf
        Sql = Sql & "CREATE PROCEDURE [Sp_ExpTabella" & NomePc & "]" & vbCrLf
        Sql = Sql & "AS " & vbCrLf
        Sql = Sql & "BEGIN " & vbCrLf
        Sql = Sql & Comando & vbCrLf
        Sql = Sql & "End " & vbCrLf

        cn_Synchro.Execute(Sql)
        On Error GoTo L0
L0:
        On Error GoTo L3
        cn_Synchro.Execute("Sp_ExpTabella" & NomePc)
        F_EseguiSpExport = True
L1:
        On Error Resume Next
        Sql = vbCrLf & " DROP PROCEDURE Sp_ExpTabella" & NomePc & vbCrLf
        cn_Synchro.Execute(Sql)
        Exit Function
' Failure handler for the create and execute steps. Each failure shows a message, saves Comando
' through SalvaInTxtComando and counts. The first two retry only the execute at L0; the procedure
' is not created again. The third goes to the final drop at L1 with a False result. Trace: create
' fails (1), execute fails (2), execute fails (3), drop, return False.
L3:
        MsgBox(Err.Description)
        F_EseguiSpExport = False
        Contatore += 1

        SalvaInTxtComando(Comando)
        If Contatore < 3 Then Resume L0
        Resume L1
    End Function

    ''' <summary>
    ''' Returns, rather than runs, the statement that turns IDENTITY_INSERT on for the table,
    ''' followed by a line break, so it can be built into a larger batch; F_Spegni does the same for
    ''' OFF.
    ''' </summary>
    Public Function F_Accendi(ByRef Nome_DBase As String, ByRef Nome As String) As String

        On Error GoTo L0
        Dim sSql As String

        sSql = "SET IDENTITY_INSERT  [" & Nome_DBase & "].[dbo].[" & Nome & "] ON"
        F_Accendi = sSql & vbCrLf
        Exit Function
L0:
        MsgBox(Err.Description & vbCrLf & sql)
        Resume Next

    End Function

    Public Function F_Spegni(ByRef Nome_DBase As String,
                               ByRef Nome As String) As String

        On Error GoTo L0
        Dim sSql As String
        sSql = "SET IDENTITY_INSERT  [" & Nome_DBase & "].[dbo].[" & Nome & "] OFF"
        F_Spegni = sSql & vbCrLf
        Exit Function
L0:
        MsgBox(Err.Description & vbCrLf & sql)
        Resume Next

    End Function

    ''' <summary>
    ''' Replaces punctuation with the LIKE wildcard %, so a search matches whatever was typed at
    ''' those places: A.B-C gives A%B%C. Stringa is ByRef, so the caller's variable changes as well
    ''' as being returned. The result keeps no apostrophe or double quote, while _ is left and still
    ''' matches any single character in LIKE.
    ''' </summary>
    Public Function Controlla_Likestringa(ByRef Stringa As String) As String
        'serve a controllare che  nelle ricerche sui like non ci siano caratteri non ammessi
        Stringa = Replace(Stringa, "/", "%")
        Stringa = Replace(Stringa, "\", "%")
        Stringa = Replace(Stringa, ",", "%")
        Stringa = Replace(Stringa, ".", "%")
        Stringa = Replace(Stringa, "°", "%")
        Stringa = Replace(Stringa, "@", "%")
        Stringa = Replace(Stringa, "'", "%")
        Stringa = Replace(Stringa, "&", "%")
        Stringa = Replace(Stringa, "@", "%")
        Stringa = Replace(Stringa, "'", "%")
        Stringa = Replace(Stringa, """", "%")
        Stringa = Replace(Stringa, "-", "%")
        Stringa = Replace(Stringa, "+", "%")
        Stringa = Replace(Stringa, "%", "%")
        Stringa = Replace(Stringa, "!", "%")
        Stringa = Replace(Stringa, "=", "%")
        Stringa = Replace(Stringa, "?", "%")
        Stringa = Replace(Stringa, "^", "%")
        Stringa = Replace(Stringa, "$", "%")
        Stringa = Replace(Stringa, "#", "%")
        Stringa = Replace(Stringa, "(", "%")
        Stringa = Replace(Stringa, ")", "%")
        Stringa = Replace(Stringa, "[", "%")
        Stringa = Replace(Stringa, "]", "%")
        Stringa = Replace(Stringa, "*", "%")

        Return Stringa

    End Function

    ''' <summary>
    ''' Swaps each apostrophe for a backtick and returns the new string, leaving the caller's
    ''' variable as it is.
    ''' </summary>
    Public Function Apostrofo(ByRef Stringa As String) As String
        'serve a controllare che  nelle ricerche sui like non ci siano caratteri non ammessi
        Return Replace(Stringa, "'", "`")

    End Function

    ''' <summary>
    ''' Spaces are removed first, then every listed character becomes an underscore: A &amp; B.txt
    ''' becomes A&amp;B.txt and then A_B_txt. Since spaces are already gone, the later space rule
    ''' never matches. Stringa is ByRef, so the caller's variable changes too.
    ''' </summary>
    Public Function Controlla_stringa(ByRef Stringa As String) As String
        'serve a controllare che  nelle ricerche sui like non ci siano caratteri non ammessi
        Stringa = Replace(Stringa, " ", "")
        Stringa = Replace(Stringa, "/", "_")
        Stringa = Replace(Stringa, "\", "_")
        Stringa = Replace(Stringa, " ", "_")
        Stringa = Replace(Stringa, "°", "_")
        Stringa = Replace(Stringa, ".", "_")
        Stringa = Replace(Stringa, "&", "_")
        Stringa = Replace(Stringa, ":", "_")
        Stringa = Replace(Stringa, "@", "_")
        Stringa = Replace(Stringa, "'", "_")
        Stringa = Replace(Stringa, """", "_")
        Stringa = Replace(Stringa, "-", "_")
        Stringa = Replace(Stringa, "+", "_")
        Stringa = Replace(Stringa, "%", "_")
        Stringa = Replace(Stringa, "!", "_")
        Stringa = Replace(Stringa, "=", "_")
        Stringa = Replace(Stringa, "?", "_")
        Stringa = Replace(Stringa, "^", "_")
        Stringa = Replace(Stringa, "$", "_")
        Stringa = Replace(Stringa, "#", "_")
        Stringa = Replace(Stringa, "(", "_")
        Stringa = Replace(Stringa, ")", "_")
        Stringa = Replace(Stringa, "[", "_")
        Stringa = Replace(Stringa, "]", "_")
        Stringa = Replace(Stringa, "*", "_")

        Return Stringa

    End Function
    ''' <summary>
    ''' Turns punctuation into spaces. Apostrophes become backticks at the first apostrophe rule, so
    ''' the later one finds none: l'A/B gives l`A B. Percent, underscore, comma, dot and colon are
    ''' kept. Stringa is ByVal, so only the returned copy changes.
    ''' </summary>
    Public Function Controlla_stringa_spazio(ByVal Stringa As String) As String
        'serve a controllare che  nelle ricerche sui like non ci siano caratteri non ammessi
        Stringa = Replace(Stringa, " ", " ")
        Stringa = Replace(Stringa, "/", " ")
        Stringa = Replace(Stringa, "\", " ")
        Stringa = Replace(Stringa, "'", "`")
        Stringa = Replace(Stringa, "&", " ")
        Stringa = Replace(Stringa, "@", " ")
        Stringa = Replace(Stringa, "°", " ")
        Stringa = Replace(Stringa, """", " ")
        Stringa = Replace(Stringa, "-", " ")
        Stringa = Replace(Stringa, "+", " ")
        Stringa = Replace(Stringa, "'", " ")
        Stringa = Replace(Stringa, "!", " ")
        Stringa = Replace(Stringa, "=", " ")
        Stringa = Replace(Stringa, "?", " ")
        Stringa = Replace(Stringa, "^", " ")
        Stringa = Replace(Stringa, "°", " ")
        Stringa = Replace(Stringa, "$", " ")
        Stringa = Replace(Stringa, "#", " ")
        Stringa = Replace(Stringa, "(", " ")
        Stringa = Replace(Stringa, ")", " ")
        Stringa = Replace(Stringa, "[", " ")
        Stringa = Replace(Stringa, "]", " ")
        Stringa = Replace(Stringa, "*", " ")
        Return Stringa
    End Function
    ''' <summary>
    ''' Replaces the listed characters with underscores but removes double quotes entirely: a"b(c)
    ''' gives ab_c_. Spaces, dots, commas, hyphens and colons stay. Stringa is ByRef, so the
    ''' caller's variable changes too.
    ''' </summary>
    Public Function Controlla_stringa_S(ByRef Stringa As String) As String
        'serve a controllare che  nelle sql ad accapo non ci siano caratteri non ammessi
        Stringa = Replace(Stringa, "/", "_")
        Stringa = Replace(Stringa, "\", "_")
        Stringa = Replace(Stringa, "&", "_")
        Stringa = Replace(Stringa, "@", "_")
        Stringa = Replace(Stringa, "'", "_")
        Stringa = Replace(Stringa, """", "")
        Stringa = Replace(Stringa, "°", "_")
        Stringa = Replace(Stringa, "%", "_")
        Stringa = Replace(Stringa, "!", "_")
        Stringa = Replace(Stringa, "=", "_")
        Stringa = Replace(Stringa, "?", "_")
        Stringa = Replace(Stringa, "^", "_")
        Stringa = Replace(Stringa, "$", "_")
        Stringa = Replace(Stringa, "#", "_")
        Stringa = Replace(Stringa, "(", "_")
        Stringa = Replace(Stringa, ")", "_")
        Stringa = Replace(Stringa, "[", "_")
        Stringa = Replace(Stringa, "]", "_")
        Stringa = Replace(Stringa, "*", "_")
        Return Stringa
    End Function
    ''' <summary>
    ''' Works like Controlla_Likestringa with * as the replacement instead of %: A.B-C gives A*B*C.
    ''' Stringa is ByVal, so the caller's value stays.
    ''' </summary>
    Public Function Controlla_LikeStar(ByVal Stringa As String) As String
        'serve a controllare che  nelle ricerche sui like non ci siano caratteri non ammessi
        Stringa = Replace(Stringa, "/", "*")
        Stringa = Replace(Stringa, "\", "*")
        Stringa = Replace(Stringa, ",", "*")
        Stringa = Replace(Stringa, ".", "*")
        Stringa = Replace(Stringa, "°", "*")
        Stringa = Replace(Stringa, "@", "*")
        Stringa = Replace(Stringa, "'", "*")
        Stringa = Replace(Stringa, "&", "*")
        Stringa = Replace(Stringa, "@", "*")
        Stringa = Replace(Stringa, "'", "*")
        Stringa = Replace(Stringa, """", "*")
        Stringa = Replace(Stringa, "-", "*")
        Stringa = Replace(Stringa, "+", "*")
        Stringa = Replace(Stringa, "*", "*")
        Stringa = Replace(Stringa, "!", "*")
        Stringa = Replace(Stringa, "=", "*")
        Stringa = Replace(Stringa, "?", "*")
        Stringa = Replace(Stringa, "^", "*")
        Stringa = Replace(Stringa, "$", "*")
        Stringa = Replace(Stringa, "#", "*")
        Stringa = Replace(Stringa, "(", "*")
        Stringa = Replace(Stringa, ")", "*")
        Stringa = Replace(Stringa, "[", "*")
        Stringa = Replace(Stringa, "]", "*")
        Stringa = Replace(Stringa, "*", "*")
        Return Stringa
    End Function
    ''' <summary>
    ''' Doubles every apostrophe, so l'A becomes l''A, which SQL Server reads back as l'A inside a
    ''' single-quoted literal. Applying it twice doubles again to four apostrophes, and Stringa_dato
    ''' is changed in place because it is ByRef.
    ''' </summary>
    Public Function Controlla_dati(ByRef Stringa_dato As String) As String
        'serve a controllare che  nelle ricerche sui like non ci siano caratteri non ammessi
        Stringa_dato = Replace(Stringa_dato, "'", "''")

        Return Stringa_dato

    End Function

    ''' <summary>
    ''' Calls Update and jumps back to repeat it while Err.Number afterwards is one of the three
    ''' listed codes; any other value ends the routine. No On Error is set here, so a failing Update
    ''' raises to the caller.
    ''' </summary>
    Public Sub Cn_rcd1Update(ByRef rrcdz As ADODB.Recordset)
RiUpd:
        Err.Clear()
        rrcdz.Update()
        If Err.Number = 0 Then
        ElseIf Err.Number = 3260 Then
            GoTo RiUpd
        ElseIf Err.Number = 3197 Then
            GoTo RiUpd
        ElseIf Err.Number = 3218 Then
            GoTo RiUpd
        End If
    End Sub
    ''' <summary>
    ''' Calls Update under a local handler. The three listed codes send it back to L0 for another
    ''' attempt, -2147467259 shows the error text, and any other code is ignored so the routine
    ''' returns normally.
    ''' </summary>
    Public Sub Cn_rrcd1Update(ByRef rrcdz As ADODB.Recordset)
L0:
        On Error GoTo L1
        Err.Clear()
        rrcdz.Update()
L1:
        If Err.Number = 0 Then
        ElseIf Err.Number = 3260 Then
            GoTo L0
        ElseIf Err.Number = 3197 Then
            GoTo L0
        ElseIf Err.Number = 3218 Then
            GoTo L0
        ElseIf Err.Number = -2147467259 Then
            MsgBox(Err.Description) 'Concorrenza OPTIMISTIC
        Else
        End If
    End Sub
    ''' <summary>
    ''' Resets shared state. It closes the recordset slots and the cn_temp, cnsede, cnContatorePd
    ''' and cs_Temp connections, ignoring errors for any already closed. It then rebuilds S_C_sql
    ''' from ConnServer and Nome_Db, reopens csf through Apri_CsF and replaces cmdByRoyalty. cn and
    ''' cs through cs6 are left as they are.
    ''' </summary>
    Public Sub Close_rrcd()

        On Error GoTo L0
        On Error Resume Next
        rrcd0.Close()
        On Error Resume Next
        rrcd1.Close()
        rrcd2.Close()
        rrcd3.Close()
        rrcd4.Close()
        rrcd5.Close()
        rrcd6.Close()
        rrcd7.Close()
        rrcd8.Close()
        rrcd9.Close()
        rrcd10.Close()
        rrcd11.Close()
        rrcd12.Close()
        rrcd13.Close()
        rrcd14.Close()
        rrcd15.Close()
        rrcd16.Close()
        rrcd20.Close()
        rrcd21.Close()
        rrcd22.Close()
        rrcd23.Close()
        rrcd24.Close()
        rrcd25.Close()
        rrcd30.Close()
        cn_temp.Close()
        cnsede.Close()
        cnContatorePd.Close()
        S_C_sql = ConnServer & "DATABase=" & Nome_Db & ";"
        If Not IsNothing.IsNt(cs_Temp) Then
            cs_Temp.Close()
        End If

        Apri_CsF()

        ' The new command runs on cn with CommandTimeout 0, which ADO treats as no time limit; of
        ' the CommandType values set below, adCmdText is the last, so it is the one that stays.
        cmdByRoyalty = New ADODB.Command
        cmdByRoyalty.ActiveConnection = cn
        cmdByRoyalty.CommandType = ADODB.CommandTypeEnum.adCmdUnknown
        cmdByRoyalty.CommandTimeout = 0

        cmdByRoyalty.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
        cmdByRoyalty.CommandTimeout = 0
        cmdByRoyalty.CommandType = ADODB.CommandTypeEnum.adCmdText
        cmdByRoyalty.CommandTimeout = 0

        Exit Sub
L0:
        Resume Next
    End Sub
    ''' <summary>
    ''' Reads the current culture's short date pattern and sets FItalia True only when it starts
    ''' with dd. dd/MM/yyyy gives True, M/d/yyyy gives False, and d/M/yyyy also gives False because
    ''' it starts with a single d. The pattern is returned for FormatoData.
    ''' </summary>
    Function FormData() As String

        FItalia = True
        Dim df As System.Globalization.DateTimeFormatInfo = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat
        Dim sfd As String
        sfd = df.ShortDatePattern
        FormData = sfd
        If Not sfd Like "dd*" Then FItalia = False Else FItalia = True
    End Function
    ''' <summary>
    ''' Turns typed digits into a date string in the FormatoData pattern, stores it in F_NumToDate
    ''' and returns True. Any failure in the conversion returns False with F_NumToDate left empty.
    ''' Testo is ByVal, so Formatta_d rewrites only the local copy.
    ''' </summary>
    Public Function NumToDate(ByVal Testo As String) As Boolean

        NumToDate = False
        F_NumToDate = ""


        Formatta_d(Testo)
        On Error GoTo L0
        Dim data As Date
        Dim primavolta As String
        ' Testo is read with the current culture. For a value with no time part, the GeneralDate
        ' format prints only the short date, which is the layout ParseExact then expects from
        ' FormatoData.
        primavolta = FormatDateTime(CType(Testo, Date), DateFormat.GeneralDate)
        Testo = (Date.TryParse(primavolta, data))
        F_NumToDate = Date.ParseExact(primavolta, FormatoData, System.Globalization.CultureInfo.InstalledUICulture).ToString(FormatoData)
        Return True
L0:
    End Function

    ''' <summary>
    ''' Removes slashes and, for a numeric string of 5 to 8 digits, puts slashes after the first two
    ''' and four digits, completing the year from the leading digits of the current year. 12345
    ''' becomes 12/34/ plus the first three digits of the current year plus 5; 12345678 becomes
    ''' 12/34/5678. After one rewrite the length is 10, so no later rule fires. Other lengths stay
    ''' without slashes, and non-numeric input becomes 00.
    ''' </summary>
    Public Sub Formatta_d(ByRef vData As String)
        Dim stringa As String
        stringa = vData
        stringa = Replace(stringa, "/", "", 1, -1, CompareMethod.Binary)
        vData = stringa
        If IsNumeric(vData) = True Then
            If Len(vData) = 5 Then vData = Left(vData, 2) & "/" & Mid(vData, 3, 2) & "/" & Left(CStr(Year(Today)), 3) & Right(vData, 1)
            If Len(vData) = 6 Then vData = Left(vData, 2) & "/" & Mid(vData, 3, 2) & "/" & Left(CStr(Year(Today)), 2) & Right(vData, 2)
            If Len(vData) = 7 Then vData = Left(vData, 2) & "/" & Mid(vData, 3, 2) & "/" & Left(CStr(Year(Today)), 1) & Right(vData, 3)
            If Len(vData) = 8 Then vData = Left(vData, 2) & "/" & Mid(vData, 3, 2) & "/" & Right(vData, 4)
        Else
            vData = "00"
        End If


    End Sub

    ''' <summary>
    ''' Checks a typed date and normalizes it in place. With slashes removed, the first two digits
    ''' are the day and the next two the month when the short date pattern starts with dd, and the
    ''' other way round otherwise. A day over 31, a month over 12, or a day past the end of the
    ''' month clears Risultato and returns. Risultato is set True before the checks, so only they
    ''' can make it False. Non-numeric day or month characters make CDbl raise to the caller, as
    ''' there is no handler.
    ''' </summary>
    Public Sub Formatta_data(ByRef vData As String,
                             ByRef Risultato As Boolean)
        Dim stringa As String
        Dim differentegiornomese As Boolean

        If IsNothing.IsNt(vData) Then
            Risultato = False
            Exit Sub
        End If
        Dim df As System.Globalization.DateTimeFormatInfo = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat
        Dim sfd As String
        sfd = df.ShortDatePattern
        If Not sfd Like "dd*" Then differentegiornomese = False Else differentegiornomese = True
        Risultato = True
        stringa = vData
        stringa = Replace(stringa, "/", "", 1, -1, CompareMethod.Binary)
        vData = stringa
        If IsNothing.IsNt(Left(vData, 2)) Then
            Risultato = False
            Exit Sub
        End If
        If IsNothing.IsNt(Mid(vData, 3, 2)) Then
            Risultato = False
            Exit Sub
        End If
        If differentegiornomese = True Then
            If CDbl(Left(vData, 2)) > 31 Or CDbl(Mid(vData, 3, 2)) > 12 Then
                Risultato = False
                Exit Sub
            End If

            Dim s As Integer = CInt(Mid(vData, 3, 2))
            Dim A1 As Decimal
            Dim A2 As Decimal
            ' Leap test on the last two digits: A1 is the quarter rounded to one decimal and A2
            ' the quarter rounded to a whole number, so they are equal only for multiples of 4. 24
            ' gives 6.0 and 6, allowing day 29; 25 gives 6.2 and 6, capping February at 28.
            A1 = CDbl(Right(vData, 2)) / 4
            A1 = Math.Round(A1, 1)
            A2 = CDbl(Right(vData, 2)) / 4
            A2 = Math.Round(A2, 0)

            ' Only February, April, June, September and November get an extra cap; the other
            ' months are limited only by the 31 test above.
            Select Case s
                Case 2
                    If A1 - A2 = 0 Then If CDbl(Left(vData, 2)) > 29 Then Risultato = False : Exit Sub
                    If A1 - A2 <> 0 Then If CDbl(Left(vData, 2)) > 28 Then Risultato = False : Exit Sub
                Case 4
                    If CDbl(Left(vData, 2)) > 30 Then Risultato = False : Exit Sub
                Case 6
                    If CDbl(Left(vData, 2)) > 30 Then Risultato = False : Exit Sub
                Case 9
                    If CDbl(Left(vData, 2)) > 30 Then Risultato = False : Exit Sub
                Case 11
                    If CDbl(Left(vData, 2)) > 30 Then Risultato = False : Exit Sub
                Case 3
                Case 5
            End Select
        Else
            If CDbl(Left(vData, 2)) > 12 Or CDbl(Mid(vData, 3, 2)) > 31 Then
                Risultato = False
                Exit Sub
            End If
            Dim s As Integer = CInt(Left(vData, 2))
            Dim A1 As Decimal
            Dim A2 As Decimal
            A1 = CDbl(Right(vData, 2)) / 4

            A1 = Math.Round(A1, 1)
            A2 = CDbl(Right(vData, 2)) / 4
            A2 = Math.Round(A2, 0)
            Select Case s
                Case 2
                    If A1 - A2 = 0 Then If CDbl(Mid(vData, 3, 2)) > 29 Then Risultato = False : Exit Sub
                    If A1 - A2 <> 0 Then If CDbl(Mid(vData, 3, 2)) > 28 Then Risultato = False : Exit Sub
                Case 4
                    If CDbl(Mid(vData, 3, 2)) > 30 Then Risultato = False : Exit Sub
                Case 6
                    If CDbl(Mid(vData, 3, 2)) > 30 Then Risultato = False : Exit Sub
                Case 9
                    If CDbl(Mid(vData, 3, 2)) > 30 Then Risultato = False : Exit Sub
                Case 11
                    If CDbl(Mid(vData, 3, 2)) > 30 Then Risultato = False : Exit Sub
                Case 3
                Case 5
            End Select
        End If
        ' When the stripped digits are not a date by IsDate, the slashes are put back with the
        ' same length rules and year completion as Formatta_d. The day-first branch also requires
        ' IsNumeric input; the month-first branch does not.
        If IsDate(vData) Then
            Risultato = True
        Else
            If differentegiornomese = True Then
                If IsNumeric(vData) = True Then
                    If Len(vData) = 5 Then vData = Left(vData, 2) & "/" & Mid(vData, 3, 2) & "/" & Left(CStr(Year(Today)), 3) & Right(vData, 1) : Risultato = True
                    If Len(vData) = 6 Then vData = Left(vData, 2) & "/" & Mid(vData, 3, 2) & "/" & Left(CStr(Year(Today)), 2) & Right(vData, 2) : Risultato = True
                    If Len(vData) = 7 Then vData = Left(vData, 2) & "/" & Mid(vData, 3, 2) & "/" & Left(CStr(Year(Today)), 1) & Right(vData, 3) : Risultato = True
                    If Len(vData) = 8 Then vData = Left(vData, 2) & "/" & Mid(vData, 3, 2) & "/" & Right(vData, 4) : Risultato = True
                End If
            Else
                If Len(vData) = 5 Then vData = Left(vData, 2) & "/" & Mid(vData, 3, 2) & "/" & Left(CStr(Year(Today)), 3) & Right(vData, 1) : Risultato = True
                If Len(vData) = 6 Then vData = Left(vData, 2) & "/" & Mid(vData, 3, 2) & "/" & Left(CStr(Year(Today)), 2) & Right(vData, 2) : Risultato = True
                If Len(vData) = 7 Then vData = Left(vData, 2) & "/" & Mid(vData, 3, 2) & "/" & Left(CStr(Year(Today)), 1) & Right(vData, 3) : Risultato = True
                If Len(vData) = 8 Then vData = Left(vData, 2) & "/" & Mid(vData, 3, 2) & "/" & Right(vData, 4) : Risultato = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Normalizes a typed year-month period in place. Slashes are removed, and input shorter than
    ''' five characters clears Risultato. A five-digit value is read as four digits plus one and
    ''' rewritten with a zero-padded second part, so 12345 becomes 1234/05. Longer accepted values
    ''' keep Risultato True.
    ''' </summary>
    Public Sub Formatta_Periodo(ByRef vData As String,
                             ByRef Risultato As Boolean)
        Dim stringa As String
        If IsNothing.IsNt(vData) Then
            Risultato = False
            Exit Sub
        End If
        Dim df As System.Globalization.DateTimeFormatInfo = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat
        Dim sfd As String
        sfd = df.ShortDatePattern
        Risultato = True
        stringa = vData
        stringa = Replace(stringa, "/", "", 1, -1, CompareMethod.Binary)
        vData = stringa
        If IsNothing.IsNt(Left(vData, 4)) Then
            Risultato = False
            Exit Sub
        End If

        If Len(vData) < 5 Then
            Risultato = False
            Exit Sub
        End If
        If IsNothing.IsNt(Right(vData, 2)) Then
            Risultato = False
            Exit Sub
        End If

        If IsNumeric(vData) = True Then
            If Len(vData) = 5 Then
                vData = Left(vData, 4) & "/0" & Right(vData, 1)
                Risultato = True
            End If
            If Len(vData) = 6 Then
                vData = Left(vData, 2) & "/" & Right(vData, 2)
                Risultato = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Appends one row to StoriaSynchro on cn with Des, today's date, IdSource and C_Sede, plus
    ''' DataFine when Data is given; Data is converted with the current culture. Empty Des writes
    ''' nothing, and any error is skipped, so a failing step does not stop the ones after it.
    ''' </summary>
    Public Sub AggiornaSynchro(ByRef C_Sede As Double, ByRef Des As String, Optional ByVal Data As String = "")
        On Error Resume Next
        If IsNothing.IsNt(Des) Then Exit Sub
        Dim rc As New ADODB.Recordset
        Dim d As Date = Today
        Dim rs_readlog = rc

        rs_readlog.Open("StoriaSynchro", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rs_readlog.AddNew()
        rs_readlog.Fields("descrizione").Value = Des
        rs_readlog.Fields("data").Value = d
        If Not IsNothing.IsNt(Data) Then
            rs_readlog.Fields("DataFine").Value = CType(Data, Date)
        End If
        rs_readlog.Fields("idorigine").Value = IdSource
        rs_readlog.Fields("idsede").Value = C_Sede
        rs_readlog.Update()
        rs_readlog.Close()
        rs_readlog = Nothing

    End Sub
    ''' <summary>
    ''' Returns True when a row of NomeTabella has a Campo value matching Testo as a LIKE pattern,
    ''' skipping the row whose ChiaveInd equals Codice when Codice is given. Testo first passes
    ''' through Controlla_Likestringa, so A.B matches both A.B and AXB. No % is added at the ends,
    ''' so the whole value must fit the pattern. Errors are not trapped and reach the caller.
    ''' </summary>
    Public Function F_DoubleString(NomeTabella As String,
                                   ByVal Campo As String,
                                   ChiaveInd As String,
                                   Testo As String,
                                   Codice As String) As Boolean
        F_DoubleString = False
        Dim rc As ADODB.Recordset
        rc = New ADODB.Recordset
        Dim cmdDouble As New ADODB.Command
        Dim TestoLike As String = Controlla_Likestringa(Testo)
        cmdDouble.ActiveConnection = cn
        cmdDouble.CommandType = ADODB.CommandTypeEnum.adCmdText
        sql = "select " & ChiaveInd & " as ChiaveId from " & NomeTabella & "  " _
            & "where " & Campo & " like ?"
        ' The values go in as parameters bound to the ? markers in order. Their declared size is
        ' never below 1, even for an empty string.
        cmdDouble.Parameters.Append(cmdDouble.CreateParameter("Testo", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(TestoLike)), TestoLike))
        If Not IsNothing.IsNt(Codice) Then
            sql = sql & vbCrLf & " and not " & ChiaveInd & " = ?"
            cmdDouble.Parameters.Append(cmdDouble.CreateParameter("Codice", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(Codice)), Codice))
        End If
        cmdDouble.CommandText = sql
        rc.Open(cmdDouble, , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rc.EOF Then F_DoubleString = True
        If Not IsNothing.IsNt(Codice) And Not rc.EOF Then
            If Not rc.Fields("ChiaveId").Value = Codice Then F_DoubleString = True
        End If
        rc.Close()

    End Function
    ''' <summary>
    ''' Converts a 1-based column number into letters from A to MZ. parte2 is the remainder by 26,
    ''' with 0 mapped to 26, and picks the last letter; the range checks pick the first letter. 28
    ''' gives parte1 1 and parte2 2, so AB. 52 gives remainder 0, so Z, and falls in the 27 to 52
    ''' range, so AZ. Numbers above 364 return an empty string.
    ''' </summary>
    Public Function Lettera(ByRef i As Integer) As String
        Lettera = ""
        Dim Elen(26) As String
        Elen(1) = "A"
        Elen(2) = "B"
        Elen(3) = "C"
        Elen(4) = "D"
        Elen(5) = "E"
        Elen(6) = "F"
        Elen(7) = "G"
        Elen(8) = "H"
        Elen(9) = "I"
        Elen(10) = "J"
        Elen(11) = "K"
        Elen(12) = "L"
        Elen(13) = "M"
        Elen(14) = "N"
        Elen(15) = "O"
        Elen(16) = "P"
        Elen(17) = "Q"
        Elen(18) = "R"
        Elen(19) = "S"
        Elen(20) = "T"
        Elen(21) = "U"
        Elen(22) = "V"
        Elen(23) = "W"
        Elen(24) = "X"
        Elen(25) = "Y"
        Elen(26) = "Z"

        Dim parte1 As Integer = Int(i / 26)
        Dim parte2 As Integer = i - (parte1 * 26)
        If parte2 = 0 Then parte2 = 26

        If i < 27 Then Lettera = Elen(parte2)
        If i > 26 And i < 53 Then Lettera = Elen(1) & Elen(parte2)
        If i > 52 And i < 79 Then Lettera = Elen(2) & Elen(parte2)
        If i > 78 And i < 105 Then Lettera = Elen(3) & Elen(parte2)
        If i > 104 And i < 131 Then Lettera = Elen(4) & Elen(parte2)
        If i > 130 And i < 157 Then Lettera = Elen(5) & Elen(parte2)
        If i > 156 And i < 183 Then Lettera = Elen(6) & Elen(parte2)
        If i > 182 And i < 209 Then Lettera = Elen(7) & Elen(parte2)
        If i > 208 And i < 235 Then Lettera = Elen(8) & Elen(parte2)
        If i > 234 And i < 261 Then Lettera = Elen(9) & Elen(parte2)
        If i > 260 And i < 287 Then Lettera = Elen(10) & Elen(parte2)
        If i > 286 And i < 313 Then Lettera = Elen(11) & Elen(parte2)
        If i > 312 And i < 339 Then Lettera = Elen(12) & Elen(parte2)
        If i > 338 And i < 365 Then Lettera = Elen(13) & Elen(parte2)

    End Function
    ''' <summary>
    ''' Overwrites a fixed text file with Ssql, so only the last saved command is kept; empty input
    ''' writes nothing. It uses the shared objStreamWriter field, the same one that
    ''' ApriTxtPerScrivere, ScriviTxt and ChiudiTxtPerScrivere work on.
    ''' </summary>
    Public Sub SalvaInTxtComando(ByVal Ssql As String)
        If IsNothing.IsNt(Ssql) Then Exit Sub

        objStreamWriter = New StreamWriter("C:\Coge\query.txt")
        objStreamWriter.WriteLine(Ssql)
        objStreamWriter.Close()

    End Sub
    ''' <summary>
    ''' Writes one line to the writer opened by ApriTxtPerScrivere; if none is open, the error is
    ''' ignored and nothing is written.
    ''' </summary>
    Public Sub ScriviTxt(ByRef Testo As String)
        On Error Resume Next
        objStreamWriter.WriteLine(Testo)
        Exit Sub
        Resume Next
    End Sub
    ''' <summary>
    ''' Creates or overwrites the file at path Testo and keeps its writer in objStreamWriter for
    ''' ScriviTxt until ChiudiTxtPerScrivere. An empty path does nothing, and a file that cannot be
    ''' created raises to the caller.
    ''' </summary>
    Public Sub ApriTxtPerScrivere(ByRef Testo As String)
        If IsNothing.IsNt(Testo) Then Exit Sub
        objStreamWriter = New StreamWriter(Testo)
        Exit Sub
        Resume Next
    End Sub

    ''' <summary>
    ''' Closes the shared writer, which flushes what ScriviTxt wrote; errors, such as no writer
    ''' being open, are ignored.
    ''' </summary>
    Public Sub ChiudiTxtPerScrivere()
        On Error Resume Next
        objStreamWriter.Close()
        Exit Sub
        Resume Next
    End Sub

    ''' <summary>
    ''' Opens the file at path Testo for reading into objStreamReader. If it cannot be opened, the
    ''' error is ignored and objStreamReader keeps its previous value.
    ''' </summary>
    Public Sub ApriTxtPerLeggere(ByRef Testo As String)
        If IsNothing.IsNt(Testo) Then Exit Sub
        On Error Resume Next
        objStreamReader = New StreamReader(Testo)
        Exit Sub
        Resume Next
    End Sub
    ''' <summary>
    ''' Closes the shared reader, ignoring errors such as no reader being open.
    ''' </summary>
    Public Sub ChiudiTxtPerLeggere()
        On Error Resume Next
        objStreamReader.Close()
        Exit Sub
        Resume Next
    End Sub

End Module
