' Holds the program's shared database state and the small helpers around it: module-level ADODB
' and SqlClient connections, recordsets and a command that any caller may open, close or replace,
' so what a routine does depends on what other code left open. StringaApCs and StringaApCsTO read
' the connection string stored in the ConnAsync table through cn_temp, and seed that table on
' first use. The Apri_Cs family rebuilds cs_Temp and then one numbered SqlConnection from that
' string. Other routines turn dates into SQL Server CONVERT fragments, build IDENTITY_INSERT
' statements, swap punctuation in user text for wildcards, underscores or spaces, and check or
' reshape typed date digits against the current culture's short date pattern. Most routines run
' under On Error Resume Next or a handler that resumes, so many failures end silently with a
' closed connection or a default return value.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Globalization

Module ModuliUniversali
    Public N_RigheRset, N_ColRset As Long
    ''' <summary>
    ''' Each connection is created with New when the module loads, so these variables start as
    ''' closed objects rather than Nothing. CloseCn closes and reopens cn, and cn_temp is closed at
    ''' the end of each StringaApCs call.
    ''' </summary>
    Public cn As New ADODB.Connection
    Public cn_master As New ADODB.Connection
    Public cn_Aziende As New ADODB.Connection
    Public cn_temp As New ADODB.Connection
    Public cn_mdb As New ADODB.Connection
    Public cnsede As New ADODB.Connection
    Public cnn As New ADODB.Connection
    Public cn_Synchro As New ADODB.Connection
    Public cn_tempMdb As New ADODB.Connection

    ''' <summary>
    ''' Set once, when the module is first used, by calling FormData, which also assigns FItalia.
    ''' NumToDate parses and formats with this pattern, so a culture change after start-up is not
    ''' picked up here.
    ''' </summary>
    Public FormatoData As String = FormData()
    Public prmByRoyalty As ADODB.Parameter
    Public FItalia As Boolean
    Public F_NumToDate As String
    Public Stringa_elimina As String
    Public cmdByRoyalty As New ADODB.Command
    Public rrcdp As New ADODB.Recordset
    ''' <summary>
    ''' Each name in these lists gets its own new Recordset. CloseCn and Close_rrcd close the
    ''' numbered ones, but not rrcdp or rrcdPag.
    ''' </summary>
    Public rrcd0, rrcd1, rrcd2, rrcd3, rrcd4, rrcd5, rrcd6, rrcd7 As New ADODB.Recordset
    Public rrcdPag, rrcd8, rrcd9, rrcd10, rrcd11, rrcd12, rrcd13, rrcd14, rrcd15, rrcd16, rrcd20, rrcd21, rrcd22, rrcd23, rrcd24, rrcd25, rrcd30 As New ADODB.Recordset
    Public Risposta As String
    Public SVal As Long
    Public cnContatorePd As New ADODB.Connection
    Public TblInput, tblinput1, TblInput2, TblInput3, TblOutput, Tbloutput1, Tbloutput2, Tbloutput3, TabellaInput As String
    Public Versione As String
    Public StrVersioneProgramma As String
    Public StrNomeLicenza As String
    ''' <summary>
    ''' The Apri_Cs routines assign new SqlConnection objects to these fields, so code that kept a
    ''' reference to an earlier object still holds that old, closed connection.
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
    Public cs_Temp As New SqlClient.SqlConnection
    Public SqlCmd As New SqlClient.SqlCommand
    Public StringaCsRs As String

    ''' <summary>
    ''' The value in the ConnAsync table wins over the strings built in code. The server-only string
    ''' is returned as it is when IsNt(Nome_Db) is true. The server-plus-database string below is
    ''' returned only when reading ConnAsync fails.
    ''' </summary>
    Public Function StringaApCs() As String
        StringaApCs = "Server=" & Nome_Server & ";Trusted_Connection = yes"

        If IsNt(Nome_Db) Then Exit Function

        ' From here on, each failing statement is skipped. If ConnAsync cannot be opened or read,
        ' the assignment from the table fails too, and the caller gets the string set just below.
        On Error Resume Next

        Apri_SCTemp()
        Dim St As String

        St = "Server=" & Nome_ServerLocal & ";commandtimeout=30;database=CoGeDatiTemp;Trusted_Connection = yes"

        StringaApCs = "Server=" & Nome_Server & ";database=" & Nome_Db & ";Trusted_Connection = yes"


        ' Uses the shared rrcd1 rather than a local Recordset. rrcd1 must be closed on entry,
        ' because ADO will not open a Recordset that is already open, and the Close below leaves
        ' it closed on return.
        With rrcd1
            .Open("ConnAsync", cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' Only an empty table gets a row: the first call seeds Id 1 with the current
            ' Nome_Server. Later calls reuse the StringaCon of the row the cursor is on, even
            ' after Nome_Server has changed.
            If .EOF Then
                .AddNew()
                .Fields("Id").Value = 1
                .Fields("NomeServer").Value = Nome_Server
                Stringa = "Server=" & Nome_Server & ";Integrated Security=SSPI;Trusted_Connection = yes"
                .Fields("StringaCon").Value = Stringa
                .Update()


            End If

            ' For example, with Nome_Server "SRV" and Nome_Db "Ditta", a freshly seeded row yields
            ' "Server=SRV;Integrated Security=SSPI;Trusted_Connection = yes;Database=Ditta".
            StringaApCs = .Fields("StringaCon").Value & ";Database=" & Nome_Db
            .Close()
        End With

        ' cn_temp is closed on the way out whatever happened above; an error from Close is skipped
        ' as well.
        cn_temp.Close()
    End Function

    ''' <summary>
    ''' Same lookup as StringaApCs. The commandtimeout=6000 setting appears only in the fallback
    ''' string; when ConnAsync can be read, the result is the stored string plus the database, with
    ''' no timeout setting.
    ''' </summary>
    Public Function StringaApCsTO() As String
        StringaApCsTO = "Server=" & Nome_Server & ";Trusted_Connection = yes"

        If IsNt(Nome_Db) Then Exit Function

        On Error Resume Next

        Apri_SCTemp()

        StringaApCsTO = "Server=" & Nome_Server & ";commandtimeout=6000;database=" & Nome_Db & ";Trusted_Connection = yes"


        With rrcd1
            .Open("ConnAsync", cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF Then
                .AddNew()
                .Fields("Id").Value = 1
                .Fields("NomeServer").Value = Nome_Server
                Stringa = "Server=" & Nome_Server & ";Integrated Security=SSPI;Trusted_Connection = yes"
                .Fields("StringaCon").Value = Stringa
                .Update()


            End If

            StringaApCsTO = .Fields("StringaCon").Value & ";Database=" & Nome_Db
            .Close()
        End With

        cn_temp.Close()
    End Function
    '-- apertura record set.
    Public Function OpenRSet(ByVal rr As ADODB.Recordset, ByVal Stri As String, ByVal ConnC As ADODB.Connection, ByVal LS As Boolean) As Boolean
		' Returns True only when Open succeeds; any error jumps to L0 and leaves the False set
		' here. The Recordset is passed ByVal but is an object, so the caller's own Recordset is
		' the one opened. LS True asks for a keyset cursor, while False leaves the cursor type to
		' the provider's default; both use pessimistic locking.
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
	''' Rebuilds cs_Temp on Nome_ServerLocal with database CoGeDatiTemp, then closes cs and replaces
	''' it with a new connection built from StringaApCs. cs_Temp is reopened before cs is touched,
	''' and StringaApCs itself works on cn_temp, not on cs_Temp.
	''' </summary>
	Public Sub Apri_Cs()
		Dim St As String
		Dim Stringa As String


		On Error Resume Next

		' Errors here and in the next three lines are skipped. A failed Open therefore leaves
		' cs_Temp closed, and the routine still goes on to rebuild cs.
		If Not IsNt(cs_Temp) Then cs_Temp.Close()

		St = "Server=" & Nome_ServerLocal & ";database=CoGeDatiTemp;Trusted_Connection = yes"
		cs_Temp = New SqlClient.SqlConnection(St)
		cs_Temp.Open()

        ' A failure in Close or Open jumps to L1, which goes on with the next statement, so a
        ' failed Open leaves cs closed with no retry.
        On Error GoTo L1
        cs.Close()
L0:
        Stringa = StringaApCs()
        cs = New SqlClient.SqlConnection(Stringa)
        cs.Open()

        Exit Sub
L1:
        Resume Next
    End Sub
    ''' <summary>
    ''' Same steps as Apri_Cs, but the previous cs object is replaced without a Close call. The
    ''' handler resumes after any failing line, from the very first statement.
    ''' </summary>
    Public Sub Apri_CsIni()

        On Error GoTo L0

        If Not IsNt(cs_Temp) Then cs_Temp.Close()

        Dim St As String
        Dim Stringa As String

        St = "Server=" & Nome_ServerLocal & ";database=CoGeDatiTemp;Trusted_Connection = yes"
        cs_Temp = New SqlClient.SqlConnection(St)
        cs_Temp.Open()


        Stringa = StringaApCs()
        cs = New SqlClient.SqlConnection(Stringa)
        cs.Open()

        Exit Sub
L0:
        Resume Next
    End Sub
    ''' <summary>
    ''' Cancels the command before closing its connection. Errors are skipped, so passing Nothing or
    ''' an already closed connection has no visible effect.
    ''' </summary>
    Public Sub Cs_close(ByVal CsC As SqlClient.SqlConnection, ByVal CommandC As SqlClient.SqlCommand)

        On Error Resume Next
        CommandC.Cancel()
        CsC.Close()
    End Sub
    ''' <summary>
    ''' Same steps as Apri_Cs, for cs1; the cs_Temp connection string here also carries
    ''' commandtimeout=30.
    ''' </summary>
    Public Sub Apri_Cs1()
        Dim St As String
        Dim Stringa As String


        On Error Resume Next

        If Not IsNt(cs_Temp) Then cs_Temp.Close()

        St = "Server=" & Nome_ServerLocal & ";commandtimeout=30;database=CoGeDatiTemp;Trusted_Connection = yes"
        cs_Temp = New SqlClient.SqlConnection(St)
        cs_Temp.Open()



        ' Same as in Apri_Cs: a failed Open leaves cs1 closed with no retry.
        On Error GoTo L1
        cs1.Close()
L0:
        Stringa = StringaApCs()
        cs1 = New SqlClient.SqlConnection(Stringa)
        cs1.Open()

        Exit Sub
L1:
        Resume Next
    End Sub
    ''' <summary>
    ''' Same steps as Apri_Cs, for cs2, except that cs2 is closed under Resume Next right after
    ''' cs_Temp and before cs_Temp is reopened. E_UpdateDataFattura opens cs2 through this routine.
    ''' </summary>
    Public Sub Apri_Cs2()
        Dim St As String
        Dim Stringa As String


        On Error Resume Next

        If Not IsNt(cs_Temp) Then cs_Temp.Close()
        If Not IsNt(cs2) Then cs2.Close()

        St = "Server=" & Nome_ServerLocal & ";database=CoGeDatiTemp;Trusted_Connection = yes"
        cs_Temp = New SqlClient.SqlConnection(St)
        cs_Temp.Open()

        ' Same as in Apri_Cs: a failed Open leaves cs2 closed with no retry.
        On Error GoTo L1
L0:
        Stringa = StringaApCs()
        cs2 = New SqlClient.SqlConnection(Stringa)
        cs2.Open()

        Exit Sub
L1:
        Resume Next
    End Sub
    ''' <summary>
    ''' Same steps as Apri_Cs, for cs3.
    ''' </summary>
    Public Sub Apri_Cs3()
        Dim St As String
        Dim Stringa As String

        On Error Resume Next

        If Not IsNt(cs_Temp) Then cs_Temp.Close()

        St = "Server=" & Nome_ServerLocal & ";database=CoGeDatiTemp;Trusted_Connection = yes"
        cs_Temp = New SqlClient.SqlConnection(St)
        cs_Temp.Open()

        ' Same as in Apri_Cs: a failed Open leaves cs3 closed with no retry.
        On Error GoTo L1
        cs3.Close()
L0:
        Stringa = StringaApCs()
        cs3 = New SqlClient.SqlConnection(Stringa)
        cs3.Open()

        Exit Sub
L1:
        Resume Next
    End Sub
    ''' <summary>
    ''' Same steps as Apri_Cs, for cs4.
    ''' </summary>
    Public Sub Apri_Cs4()
        Dim St As String
        Dim Stringa As String

        On Error Resume Next

        If Not IsNt(cs_Temp) Then cs_Temp.Close()

        St = "Server=" & Nome_ServerLocal & ";database=CoGeDatiTemp;Trusted_Connection = yes"
        cs_Temp = New SqlClient.SqlConnection(St)
        cs_Temp.Open()

        ' Same as in Apri_Cs: a failed Open leaves cs4 closed with no retry.
        On Error GoTo L1
        cs4.Close()
L0:
        Stringa = StringaApCs()
        cs4 = New SqlClient.SqlConnection(Stringa)
        cs4.Open()

        Exit Sub
L1:
        Resume Next
    End Sub
    ''' <summary>
    ''' Same steps as Apri_Cs, for cs5.
    ''' </summary>
    Public Sub Apri_Cs5()
        Dim St As String
        Dim Stringa As String

        On Error Resume Next

        If Not IsNt(cs_Temp) Then cs_Temp.Close()

        St = "Server=" & Nome_ServerLocal & ";database=CoGeDatiTemp;Trusted_Connection = yes"
        cs_Temp = New SqlClient.SqlConnection(St)
        cs_Temp.Open()


        ' Same as in Apri_Cs: a failed Open leaves cs5 closed with no retry.
        On Error GoTo L1
        cs5.Close()
L0:
        Stringa = StringaApCs()
        cs5 = New SqlClient.SqlConnection(Stringa)
        cs5.Open()

        Exit Sub
L1:
        Resume Next
    End Sub
    ''' <summary>
    ''' Same steps as Apri_Cs, for cs6.
    ''' </summary>
    Public Sub Apri_Cs6()
        Dim St As String
        Dim Stringa As String

        On Error Resume Next

        If Not IsNt(cs_Temp) Then cs_Temp.Close()

        St = "Server=" & Nome_ServerLocal & ";database=CoGeDatiTemp;Trusted_Connection = yes"
        cs_Temp = New SqlClient.SqlConnection(St)
        cs_Temp.Open()

        ' Same as in Apri_Cs: a failed Open leaves cs6 closed with no retry.
        On Error GoTo L1
        cs6.Close()
L0:
        Stringa = StringaApCs()
        cs6 = New SqlClient.SqlConnection(Stringa)
        cs6.Open()

        Exit Sub
L1:
        Resume Next
    End Sub

    ''' <summary>
    ''' Opens csf from StringaApCs and returns True on success. On failure it shows the error text
    ''' in a message box and returns False. Unlike the Apri_Cs routines, it leaves cs_Temp
    ''' untouched.
    ''' </summary>
    Public Function Apri_CsF() As Boolean
        Dim St As String
        Apri_CsF = False

        On Error GoTo L0


        If Not IsNt(csf) Then csf.Close()

        St = "Server=" & Nome_Server & ";database=" & Nome_Db & ";Trusted_Connection = yes"

        csf = New SqlClient.SqlConnection(StringaApCs)
        csf.Open()

        Apri_CsF = True

        Exit Function
L0:
        MsgBox(Err.Description)
        Exit Function

    End Function

    ''' <summary>
    ''' Stores in StringaCsRs the connection string as normalised by SqlConnectionStringBuilder,
    ''' with AsynchronousProcessing off, then replaces csRs with a connection on it. Returns True
    ''' only when Open succeeds.
    ''' </summary>
    Public Function Apri_CsRs() As Boolean
        Dim St As String

        Dim Csb As New SqlClient.SqlConnectionStringBuilder


        ' These lines run before any On Error statement. An error from the builder, such as a
        ' keyword it does not accept, therefore raises to the caller instead of returning False.
        St = StringaApCs()

        St = St & ";database=" & Nome_Db & ";Integrated Security=SSPI"


        Csb.ConnectionString = St
        Csb.AsynchronousProcessing = False

        StringaCsRs = Csb.ConnectionString

        Apri_CsRs = False
        On Error Resume Next
        csRs.Close()


        On Error GoTo L0
        csRs = New SqlClient.SqlConnection(StringaCsRs)

        csRs.Open()

        Apri_CsRs = True

        Exit Function
L0:
        Exit Function
    End Function
    ''' <summary>
    ''' When partitadoppia has at least one row whose datafattura is Null, runs Sp_DataFattura and
    ''' then Sp_DataFattura2 on a freshly reopened cs2, then closes cs2. A table with no such row
    ''' returns without opening cs2. Each error resumes at the next line, so a failing first
    ''' procedure does not stop the second one or the Close.
    ''' </summary>
    Public Sub E_UpdateDataFattura()
        On Error GoTo Err_

        Crea_sp.Genera_Sp()

        Dim rscs1 As New ADODB.Recordset

        With rscs1
            .Open("Select datafattura from partitadoppia where datafattura Is null", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF = True Then .Close() : Exit Sub
            .Close()
            Apri_Cs2()
            ' The command type stays Text: SQL Server runs a batch that starts with a bare
            ' procedure name as a call to that procedure. No timeout is set, so the SqlCommand
            ' default of 30 seconds applies.
            Dim MyCommand As New SqlClient.SqlCommand("Sp_DataFattura", cs2)
            Dim MyCommand2 As New SqlClient.SqlCommand("Sp_DataFattura2", cs2)

            MyCommand.ExecuteNonQuery()

            MyCommand2.ExecuteNonQuery()

        End With
        cs2.Close()

        Exit Sub
Err_:
        Resume Next
    End Sub

    ''' <summary>
    ''' Runs the statement on cn. On failure, SalvaInTxtComando writes the statement text to the
    ''' query log, and Resume Next continues at Exit Sub, so the caller is not told of the error.
    ''' </summary>
    Public Sub EseguiSqlComm(ByVal Stringa As String)
        On Error GoTo L0


        cn.Execute(Stringa)
        Exit Sub
L0:
        SalvaInTxtComando(Stringa)
        Resume Next

    End Sub
    Public Sub Keyboard_PRESS(ByVal KeyAscii As Integer)
        ' Sends the key as if typed, to the control that has the focus.
        System.Windows.Forms.SendKeys.Send(Chr(KeyAscii))
    End Sub
    ''' <summary>
    ''' Same as EseguiSqlComm but on cn_temp and without the log, so a failing statement leaves no
    ''' trace.
    ''' </summary>
    Public Sub EseguiSqlCommTmp(ByVal Stringa As String)
        On Error GoTo L0
        cn_temp.Execute(Stringa)
        Exit Sub
L0:
        Resume Next

    End Sub
    ' Selects the current cell of the grid, so that the cell reached by the keys stands out.
    Public Sub EvidenziaCella(ByRef Griglia As DataGridView, ByVal sender As Object, ByVal e As KeyEventArgs)
        If Griglia Is Nothing OrElse Griglia.CurrentCell Is Nothing Then Exit Sub
        Griglia.CurrentCell.Selected = True
    End Sub
    ''' <summary>
    ''' Filename is assigned only when the user confirms with OK. A cancel leaves it untouched and
    ''' returns the default False.
    ''' </summary>
    Public Function LoadBakControl(ByRef CD As OpenFileDialog, ByRef Filename As String) As Boolean
        On Error Resume Next
        Dim DoNumero As Short

        On Error GoTo Err

        CD.Filter = "Sql files|*.Bak"
        CD.FilterIndex = 2
        CD.DefaultExt = "Bak"
        CD.FileName = "*.Bak"

        On Error GoTo Err
        If CD.ShowDialog() = Windows.Forms.DialogResult.OK Then


            Filename = CD.FileName


            FileSystem.FileClose(DoNumero)

            Return True
        End If
Err:
        Exit Function
    End Function
    ''' <summary>
    ''' The ShowDialog result is not checked. After a cancel, Filename receives the FileName
    ''' property, which was cleared to "" just above, and the function still returns True, so
    ''' callers must test Filename rather than the return value.
    ''' </summary>
    Public Function LoadDocControl(ByRef TB As Control, ByRef CD As OpenFileDialog, ByRef Filename As String) As Boolean


        On Error Resume Next
        CD.Filter = "doc files|*.doc"
        CD.FilterIndex = 1
        CD.DefaultExt = "doc"
        CD.FileName = ""
        CD.DefaultExt = "doc"

        On Error GoTo Err
        CD.ShowDialog()


        Filename = CD.FileName

        Return True

Err:


    End Function
    ''' <summary>
    ''' Same as LoadDocControl, filtered on *.xlsx; a cancel also returns True with an empty
    ''' Filename.
    ''' </summary>
    Public Function LoadXlsControl(ByRef TB As Control, ByRef CD As OpenFileDialog, ByRef Filename As String) As Boolean

        On Error Resume Next
        CD.Filter = "Xls files|*.xlsx"
        CD.FilterIndex = 1
        CD.DefaultExt = "Xls"
        CD.FileName = ""
        CD.DefaultExt = "Xls"

        On Error GoTo Err
        CD.ShowDialog()


        Filename = CD.FileName

        Return True

Err:


    End Function
    ''' <summary>
    ''' As in LoadDocControl, the dialog result is not checked, so a cancel still returns True.
    ''' Filename then holds whatever FileName contains after the dialog, starting from the preset
    ''' "*.Txt".
    ''' </summary>
    Public Function LoadTxtControl(ByRef TB As Control, ByRef CD As OpenFileDialog, ByRef Filename As String) As Boolean

        On Error Resume Next
        On Error GoTo Err

        CD.Filter = "Text files|*.Txt"
        CD.FilterIndex = 2
        CD.DefaultExt = "Txt"
        CD.FileName = "*.Txt"
        If TypeName(TB) = "Text" Then
            CD.Filter = CD.Filter & "|Text files|*.Txt"
            CD.FilterIndex = 3
            CD.DefaultExt = "Txt"
        End If
        On Error GoTo Err


        CD.ShowDialog()
        Filename = CD.FileName


        Return True
Err:


    End Function

    ''' <summary>
    ''' Same pattern as LoadTxtControl, for *.mdb files; the dialog result is not checked.
    ''' </summary>
    Public Function LoadMdbControl(ByRef TB As Control, ByRef CD As OpenFileDialog, ByRef Filename As String) As Boolean

        On Error Resume Next
        On Error GoTo Err
        CD.Filter = "Acces files|*.mdb"
        CD.FilterIndex = 2
        CD.DefaultExt = "mdb"
        CD.FileName = "*.mdb"
        If TypeName(TB) = "Acces" Then
            CD.Filter = CD.Filter & "|Acces files|*.mdb"
            CD.FilterIndex = 3
            CD.DefaultExt = "mdb"
        End If
        On Error GoTo Err

        CD.ShowDialog()
        Filename = CD.FileName


        Return True
Err:


    End Function
    ''' <summary>
    ''' Same pattern, for *.zip files, with FileName preset to a folder pattern; the dialog result
    ''' is not checked.
    ''' </summary>
    Public Function LoadzipControl(ByRef TB As Control, ByRef CD As OpenFileDialog, ByRef Filename As String) As Boolean

        On Error Resume Next
        CD.Filter = "Zip files|*.zip"
        CD.FilterIndex = 2
        CD.DefaultExt = "ZIP Code"
        CD.FileName = "C:\coge\cogedati\*.zip"
        If TypeName(TB) = "ZIP Code" Then
            CD.Filter = CD.Filter & "|Acces files|*.zip"
            CD.FilterIndex = 2
            CD.DefaultExt = "ZIP Code"
        End If
        On Error GoTo Err
        CD.ShowDialog()
        Filename = CD.FileName


        Return True
Err:


    End Function
    ''' <summary>
    ''' Builds a year-first date literal from the date part only, with month and day not
    ''' zero-padded. For 5 March 2024 at 14:30, the result is " CONVERT(DATETIME, '2024-3-5', 102)
    ''' " and the time is dropped. There is no handler, so a value that cannot convert to Date
    ''' raises to the caller.
    ''' </summary>
    Public Function StringaData(ByRef DataRicevuta As Object) As String
        Dim MyDate As Date
        MyDate = DataRicevuta
        StringaData = " CONVERT(DATETIME, '" & Year(MyDate) & "-" & Month(MyDate) & "-" & Microsoft.VisualBasic.Day(MyDate) & "', 102)  "


    End Function
    ''' <summary>
    ''' Same as StringaData, with hour and minute appended after passing through FormatIntZero with
    ''' width 2 and fill "0". Seconds are always written as 00, so any seconds in the value are
    ''' dropped.
    ''' </summary>
    Public Function StringaDataEstesa(ByRef DataRicevuta As Object) As String
        Dim MyDate As Date
        MyDate = DataRicevuta
        StringaDataEstesa = " CONVERT(DATETIME, '" & Year(MyDate) & "-" & Month(MyDate) & "-" & Microsoft.VisualBasic.Day(MyDate)
        StringaDataEstesa = StringaDataEstesa & " " & FormatIntZero(Microsoft.VisualBasic.DateAndTime.Hour(CDate(DataRicevuta)), 2, "0") & ":" & FormatIntZero(Microsoft.VisualBasic.DateAndTime.Minute(CDate(DataRicevuta)), 2, "0") & ":00', 102)  "

    End Function
    ''' <summary>
    ''' Campo is pasted into the SQL as an expression, so it names a column or expression, not a
    ''' value. Style 112 gives yyyymmdd and nchar(6) keeps the first six characters, so a date of 5
    ''' March 2024 gives '202403'.
    ''' </summary>
    Public Function StringaDataAAMM(ByRef Campo As Object) As String
        StringaDataAAMM = "  CONVERT(nchar(6)," & Campo & ", 112)"

    End Function

    ''' <summary>
    ''' Same as StringaDataAAMM with nchar(4), which keeps the first four characters of yyyymmdd,
    ''' the year: '2024' for 5 March 2024.
    ''' </summary>
    Public Function StringaDataAA(ByRef Campo As Object) As String
        StringaDataAA = "  CONVERT(nchar(4)," & Campo & ", 112)"

    End Function
    ''' <summary>
    ''' The literal is for the day after DataRicevuta, and DateSerial rolls an overflowing day into
    ''' the next month or year, so 31 December 2023 gives '2024-1-1'. A column compared with &lt;
    ''' against it takes in every time on the given date.
    ''' </summary>
    Public Function MinoreStringaData(ByRef DataRicevuta As Object) As String
        Dim MyDate As Date
        MyDate = DateSerial(Year(DataRicevuta), Month(DataRicevuta), Microsoft.VisualBasic.Day(DataRicevuta) + 1)
        MinoreStringaData = " CONVERT(DATETIME, '" & Year(MyDate) & "-" & Month(MyDate) & "-" & Microsoft.VisualBasic.Day(MyDate) & "', 102)  "


    End Function
    ''' <summary>
    ''' The literal is for the day before DataRicevuta, and DateSerial rolls back across months and
    ''' years: 1 March 2024 gives '2024-2-29', and 1 January 2024 gives '2023-12-31'.
    ''' </summary>
    Public Function MaggioreStringaData(ByRef DataRicevuta As Object) As String
        Dim MyDate As Date
        MyDate = DateSerial(Year(DataRicevuta), Month(DataRicevuta), Microsoft.VisualBasic.Day(DataRicevuta) - 1)
        MaggioreStringaData = " CONVERT(DATETIME, '" & Year(MyDate) & "-" & Month(MyDate) & "-" & Microsoft.VisualBasic.Day(MyDate) & "', 102)  "


    End Function
    ''' <summary>
    ''' Same as StringaData with each quote doubled, so the literal can sit inside another quoted
    ''' SQL string; the output contains ''2024-3-5''.
    ''' </summary>
    Public Function StringaData1(ByRef DataRicevuta As Object) As String
        Dim MyDate As Date
        MyDate = DataRicevuta
        StringaData1 = " CONVERT(DATETIME, ''" & Year(MyDate) & "-" & Month(MyDate) & "-" & Microsoft.VisualBasic.Day(MyDate) & "'', 102)  "


    End Function

    ''' <summary>
    ''' Weekday counted from Sunday, so Sunday gives 1 and Saturday gives 7.
    ''' </summary>
    Public Function F_Giorno(ByRef Data As Date) As Integer
        F_Giorno = 1

        If Not IsDate(Data) Then Exit Function

        F_Giorno = Microsoft.VisualBasic.DateAndTime.Weekday(Data, Microsoft.VisualBasic.FirstDayOfWeek.Sunday)
    End Function

    Public Function GiornoSettimana(ByVal Data As Date) As String
        ' Data moves back one day (a copy: the caller's date stays). The shift is needed
        ' because F_Giorno counts from Sunday while WeekdayName counts from the system's first
        ' day. With Monday as the first day, a Monday becomes Sunday, F_Giorno gives 1, and
        ' WeekdayName(1) names Monday.
        Data = DateSerial(Microsoft.VisualBasic.DateAndTime.Year(Data), Microsoft.VisualBasic.DateAndTime.Month(Data), Microsoft.VisualBasic.DateAndTime.Day(Data) - 1)

        GiornoSettimana = Microsoft.VisualBasic.DateAndTime.WeekdayName(F_Giorno(Data), True,
                        Microsoft.VisualBasic.FirstDayOfWeek.System)
        ' Keeps the first character, upper-cased, and the last two characters, so a three-letter
        ' abbreviation such as "lun" becomes "Lun". A longer name would lose its middle
        ' characters.
        GiornoSettimana = UCase(Left(GiornoSettimana, 1)) & Right(GiornoSettimana, 2)

    End Function


    ''' <summary>
    ''' Turns IDENTITY_INSERT off for the table on cn; errors are skipped without any message. SQL
    ''' Server keeps this setting per session and lets only one table per session have it ON. It
    ''' must therefore run on the same connection as the matching Accendi, before another table is
    ''' switched on.
    ''' </summary>
    Public Sub Spegni(ByRef Nome_DBase As String, ByRef Nome As String)
        On Error GoTo Err1
        Dim bb As String


        bb = "SET IDENTITY_INSERT  [" & Nome_DBase & "].[dbo].[" & Nome & "] OFF"

        cn.Execute(bb)
        Exit Sub
Err1:
        Resume Next

    End Sub

    ''' <summary>
    ''' Turns IDENTITY_INSERT on for the table on cn, so later inserts on the same connection may
    ''' give explicit identity values. A failure shows the error and the statement, then Resume Next
    ''' continues at Exit Sub.
    ''' </summary>
    Public Sub Accendi(ByRef Nome_DBase As String, ByRef Nome As String)
        On Error GoTo Err1
        Dim bb As String


        bb = "SET IDENTITY_INSERT  [" & Nome_DBase & "].[dbo].[" & Nome & "] ON"

        cn.Execute(bb)

        Exit Sub

Err1:
        MsgBox(Err.Description & vbCrLf & bb)
        Resume Next

    End Sub
    ''' <summary>
    ''' As Accendi, but on cn_Synchro, so the setting applies only to statements run on cn_Synchro.
    ''' </summary>
    Public Sub Accendi_Synchro(ByRef Nome_DBase As String, ByRef Nome As String)
        On Error GoTo Err1
        Dim bb As String


        bb = "SET IDENTITY_INSERT  [" & Nome_DBase & "].[dbo].[" & Nome & "] ON"

        cn_Synchro.Execute(bb)

        Exit Sub

Err1:
        MsgBox(Err.Description & vbCrLf & bb)
        Resume Next

    End Sub
    ''' <summary>
    ''' As Spegni, on cn_Synchro, but a failure is shown in a message box instead of being skipped.
    ''' </summary>
    Public Sub Spegni_Synchro(ByRef Nome_DBase As String, ByRef Nome As String)
        On Error GoTo Err1
        Dim bb As String


        bb = "SET IDENTITY_INSERT  [" & Nome_DBase & "].[dbo].[" & Nome & "] OFF"

        cn_Synchro.Execute(bb)

        Exit Sub

Err1:
        MsgBox(Err.Description & vbCrLf & bb)
        Resume Next

    End Sub

    ''' <summary>
    ''' Runs Comando on cn_Synchro by wrapping it in a stored procedure named Sp_ExpTabella plus
    ''' NomePc. Any earlier procedure of that name is dropped with errors ignored, the new one is
    ''' created and executed, and it is dropped again at L1. Returns True only when execution
    ''' succeeds. Callers with different NomePc values work on distinct procedures.
    ''' </summary>
    Public Function F_EseguiSpExport(ByRef Comando As String) As Boolean
        Dim St As String
        Dim i As Short = 0

        F_EseguiSpExport = False


        On Error Resume Next
        St = vbCrLf & " DROP PROCEDURE Sp_ExpTabella" & NomePc & vbCrLf
        cn_Synchro.Execute(St)


        ' Comando becomes the body between BEGIN and End, so it must be valid inside CREATE
        ' PROCEDURE: one or more statements, with no GO separators.
        On Error GoTo L3

        St = vbCrLf
        St = St & "CREATE PROCEDURE [Sp_ExpTabella" & NomePc & "]" & vbCrLf
        St = St & "AS " & vbCrLf
        St = St & "BEGIN " & vbCrLf
        St = St & Comando & vbCrLf
        St = St & "End " & vbCrLf
        cn_Synchro.Execute(St)
        On Error GoTo L0
L0:
        On Error GoTo L3

        cn_Synchro.Execute("Sp_ExpTabella" & NomePc)


        F_EseguiSpExport = True
L1:
        On Error Resume Next
        St = vbCrLf & " DROP PROCEDURE Sp_ExpTabella" & NomePc & vbCrLf
        cn_Synchro.Execute(St)
        Exit Function
' Each failure in create or execute lands here. It shows the error, rewrites the query log with
' Comando and increments i. The first two failures resume at L0 to execute again, and the third
' goes to L1. Execution is therefore tried at most three times, and a failed CREATE uses up one of
' those tries.
L3:

        MsgBox(Err.Description)

        F_EseguiSpExport = False
        i += 1
        SalvaInTxtComando(Comando)
        If i < 3 Then Resume L0

        Resume L1
L4:
        F_EseguiSpExport = False
        MsgBox(Err.Description)

        SalvaInTxtComando(Comando)

        GoTo L1
    End Function
    ''' <summary>
    ''' Returns the ON statement followed by CRLF instead of running it. The caller can then put the
    ''' ON, the inserts and the matching F_Spegni text in one batch, which keeps them in one
    ''' session.
    ''' </summary>
    Public Function F_Accendi(ByRef Nome_DBase As String, ByRef Nome As String) As String
        Dim St As String

        On Error GoTo Err1


        St = "SET IDENTITY_INSERT  [" & Nome_DBase & "].[dbo].[" & Nome & "] ON"


        F_Accendi = St & vbCrLf

        Exit Function

Err1:
        MsgBox(Err.Description & vbCrLf & sql)
        Resume Next

    End Function
    ''' <summary>
    ''' Returns the OFF statement followed by CRLF, the counterpart of F_Accendi.
    ''' </summary>
    Public Function F_Spegni(ByRef Nome_DBase As String, ByRef Nome As String) As String
        Dim St As String

        On Error GoTo Err1


        St = "SET IDENTITY_INSERT  [" & Nome_DBase & "].[dbo].[" & Nome & "] OFF"

        F_Spegni = St & vbCrLf

        Exit Function

Err1:
        MsgBox(Err.Description & vbCrLf & sql)
        Resume Next

    End Function
    ''' <summary>
    ''' Turns punctuation into the SQL LIKE wildcard %, so each such character matches any run of
    ''' text, while letters, digits and spaces stay. For example, "Alfa &amp; C." becomes "Alfa %
    ''' C%". Stringa is ByRef, so the caller's variable changes too. Because apostrophes become %,
    ''' the result holds no quotes.
    ''' </summary>
    Public Function Controlla_Likestringa(ByRef Stringa As String) As String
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
        Stringa = Replace(Stringa, Chr(34), "%")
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
    ''' Swaps each apostrophe for a backtick, so "L'Aquila" becomes "L`Aquila" and no single quote
    ''' is left to end a quoted SQL literal.
    ''' </summary>
    Public Function Apostrofo(ByRef Stringa As String) As String
        Return Replace(Stringa, "'", "`")

    End Function
    ''' <summary>
    ''' Spaces are removed first, then each listed punctuation mark becomes an underscore;
    ''' characters not listed, such as commas or accented letters, pass through. "Via Roma 1/A"
    ''' becomes "ViaRoma1_A". Stringa is ByRef, so the caller's variable changes as well.
    ''' </summary>
    Public Function Controlla_stringa(ByRef Stringa As String) As String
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
        Stringa = Replace(Stringa, Chr(34), "_")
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
    ''' Turns each listed punctuation mark into a space, except apostrophes, which become backticks
    ''' first, so "L'Aquila-Roma" becomes "L`Aquila Roma". Stringa is ByVal, so the caller's text is
    ''' unchanged.
    ''' </summary>
    Public Function Controlla_stringa_spazio(Stringa As String) As String
        Stringa = Replace(Stringa, " ", " ")
        Stringa = Replace(Stringa, "/", " ")
        Stringa = Replace(Stringa, "\", " ")
        Stringa = Replace(Stringa, "'", "`")


        Stringa = Replace(Stringa, "&", " ")
        Stringa = Replace(Stringa, "@", " ")
        Stringa = Replace(Stringa, "°", " ")
        Stringa = Replace(Stringa, Chr(34), " ")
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
    ''' Keeps spaces, dots, dashes and plus signs. Double quotes are removed outright and the other
    ''' listed marks become underscores, so Alfa "Beta" 50% becomes Alfa Beta 50_. Stringa is ByRef.
    ''' </summary>
    Public Function Controlla_stringa_S(ByRef Stringa As String) As String
        Stringa = Replace(Stringa, "/", "_")
        Stringa = Replace(Stringa, "\", "_")
        Stringa = Replace(Stringa, "&", "_")
        Stringa = Replace(Stringa, "@", "_")
        Stringa = Replace(Stringa, "'", "_")
        Stringa = Replace(Stringa, Chr(34), "")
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
    ''' Like Controlla_Likestringa but with *, the wildcard of the Visual Basic Like operator, so
    ''' "Alfa &amp; C." becomes "Alfa * C*". Stringa is ByVal.
    ''' </summary>
    Public Function Controlla_LikeStar(Stringa As String) As String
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
        Stringa = Replace(Stringa, Chr(34), "*")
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
    ''' Doubles each apostrophe so the text can sit inside a quoted SQL literal, e.g. "L'Aquila"
    ''' becomes "L''Aquila". Stringa is ByRef, so calling this twice on the same variable doubles
    ''' the quotes again.
    ''' </summary>
    Public Function Controlla_dati(ByRef Stringa_dato As String) As String

        Stringa_dato = Replace(Stringa_dato, "'", "''")

        Return Stringa_dato
    End Function


    ''' <summary>
    ''' Calls Update and repeats it while Err.Number is one of the three listed codes. There is no
    ''' On Error here, so an exception from Update leaves this sub and goes to the caller's handler.
    ''' </summary>
    Public Sub Cn_rcd1Update(ByRef rrcdz As ADODB.Recordset)
L1:
        Err.Clear()
        rrcdz.Update()
        If Err.Number = 3260 Or Err.Number = 3197 Or Err.Number = 3218 Then
            GoTo L1
        End If
    End Sub


    ''' <summary>
    ''' Calls Update under a local handler. When Err.Number is one of the three listed codes, it
    ''' jumps back to L1 and tries again; for -2147467259 it shows the message. Any other error ends
    ''' the sub silently, so the caller cannot tell a failed Update from a good one.
    ''' </summary>
    Public Sub Cn_rrcd1Update(ByRef rrcdz As ADODB.Recordset)
L1:
        On Error GoTo L0
        Err.Clear()

        rrcdz.Update()

L0:
        If Err.Number = 3260 Or Err.Number = 3197 Or Err.Number = 3218 Then
            GoTo L1
        ElseIf Err.Number = -2147467259 Then
            MsgBox(Err.Description)

        End If


    End Sub
    ''' <summary>
    ''' Closes the numbered shared recordsets, cn_temp, cnsede, cnContatorePd and cn, then reopens
    ''' cn on ConnServer plus Nome_Db. It then gives cmdByRoyalty a fresh Command bound to cn.
    ''' Errors are skipped one by one, so a recordset that was already closed does not stop the
    ''' rest.
    ''' </summary>
    Public Sub CloseCn()
        On Error GoTo Err_
        On Error Resume Next


        rrcd0.Close()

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

        cn.Close()

        ' S_C_sql records the same connection text that cn is opened with, plus a trailing
        ' semicolon.
        S_C_sql = ConnServer & "DATABase=" & Nome_Db & ";"
        cn.Open(ConnServer & "DATABase=" & Nome_Db)

        If Not IsNt(cs_Temp) Then cs_Temp.Close()
        Dim MyCommand As New ADODB.Command

        MyCommand.ActiveConnection = cn

        MyCommand.CommandType = ADODB.CommandTypeEnum.adCmdUnknown

        ' A CommandTimeout of 0 makes ADO wait without limit. Of the CommandType values set on
        ' cmdByRoyalty below, only the last, adCmdText, stays.
        MyCommand.CommandTimeout = 0
        cmdByRoyalty = MyCommand

        cmdByRoyalty.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
        cmdByRoyalty.CommandTimeout = 0

        cmdByRoyalty.CommandType = ADODB.CommandTypeEnum.adCmdText
        cmdByRoyalty.CommandTimeout = 0

        Exit Sub
Err_:
        Resume Next
    End Sub
    ''' <summary>
    ''' Same as CloseCn, except that cn is neither closed nor reopened; cmdByRoyalty is rebuilt on
    ''' cn in whatever state cn is in.
    ''' </summary>
    Public Sub Close_rrcd()
        On Error GoTo Err_
        On Error Resume Next


        rrcd0.Close()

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

        If Not IsNt(cs_Temp) Then cs_Temp.Close()
        Dim MyCommand As New ADODB.Command

        MyCommand.ActiveConnection = cn

        MyCommand.CommandType = ADODB.CommandTypeEnum.adCmdUnknown

        MyCommand.CommandTimeout = 0
        cmdByRoyalty = MyCommand

        cmdByRoyalty.CommandType = ADODB.CommandTypeEnum.adCmdStoredProc
        cmdByRoyalty.CommandTimeout = 0

        cmdByRoyalty.CommandType = ADODB.CommandTypeEnum.adCmdText
        cmdByRoyalty.CommandTimeout = 0

        Exit Sub
Err_:
        Resume Next
    End Sub
    ''' <summary>
    ''' Returns the current culture's short date pattern and sets FItalia to True only when that
    ''' pattern starts with "dd". "dd/MM/yyyy" gives True and "M/d/yyyy" gives False. A day-first
    ''' pattern with a single d, such as "d/M/yyyy", also gives False.
    ''' </summary>
    Public Function FormData() As String

        FItalia = True
        Dim dtfi As DateTimeFormatInfo = CultureInfo.CurrentCulture.DateTimeFormat
        Dim formatoDataBreve As String = dtfi.ShortDatePattern
        FormData = formatoDataBreve
        If Left(formatoDataBreve, 2) Like "dd" = False Then
            FItalia = False
        Else
            FItalia = True
        End If
    End Function
    ''' <summary>
    ''' Accepts a date typed as digits, with or without slashes. Formatta_d inserts slashes as day,
    ''' month and year, CDate reads the result in the current culture, and the value is formatted
    ''' back with FormatoData into F_NumToDate. Returns True on success; any failure jumps to L0,
    ''' leaving False and an empty F_NumToDate. For example, "050324" becomes "05/03/2024" when the
    ''' current year starts with 20.
    ''' </summary>
    Public Function NumToDate(ByVal Testo As String) As Boolean
		Dim da As Date
		NumToDate = False
		F_NumToDate = ""

		Formatta_d(Testo)


		On Error GoTo L0

		Dim Data As String

		Data = FormatDateTime(CDate(Testo), DateFormat.GeneralDate)

		Testo = System.DateTime.TryParse(Data, da)

		' ParseExact uses InstalledUICulture while CDate used the current culture, so the two must
		' agree on the date separator for this parse to succeed.
		F_NumToDate = DateTime.ParseExact(Data, FormatoData, CultureInfo.InstalledUICulture).ToString(FormatoData)

		Return True
L0:

	End Function
	''- Formatta
	Public Sub Formatta_d(ByRef vData As String)
		Dim tx As String

		tx = vData
		tx = Replace(tx, "/", "")
		vData = tx

		If IsNumeric(vData) = True Then
			If Len(vData) = 5 Then vData = Left(vData, 2) & "/" & Mid(vData, 3, 2) & "/" & Left(Year(Today), 3) & Right(vData, 1)
			If Len(vData) = 6 Then vData = Left(vData, 2) & "/" & Mid(vData, 3, 2) & "/" & Left(Year(Today), 2) & Right(vData, 2)
			If Len(vData) = 7 Then vData = Left(vData, 2) & "/" & Mid(vData, 3, 2) & "/" & Left(Year(Today), 1) & Right(vData, 3)
			If Len(vData) = 8 Then vData = Left(vData, 2) & "/" & Mid(vData, 3, 2) & "/" & Right(vData, 4)


		Else
			vData = "00"
		End If


	End Sub
	''' <summary>
	''' Checks typed date digits and, when they are not already a date, reshapes them as Formatta_d
	''' does. A culture pattern starting with "dd" reads the first two digits as day and the next
	''' two as month; any other pattern reads month, then day. Risultato starts True and turns False
	''' only through the IsNt tests or the range checks, so lengths outside 5 to 8 pass with vData
	''' left as bare digits.
	''' </summary>
	Public Sub Formatta_data(ByRef vData As String, ByRef Risultato As Boolean)
		Dim tx As String
        Dim dtfi As DateTimeFormatInfo = CultureInfo.CurrentCulture.DateTimeFormat
        Dim formatoDataBreve As String = dtfi.ShortDatePattern
        Dim Ffitalia As Boolean

		If Left(formatoDataBreve, 2) Like "dd" = False Then
			Ffitalia = False
		Else
			Ffitalia = True
		End If

		If IsNt(vData) = True Then Risultato = False : Exit Sub
		Risultato = True

		tx = vData
		tx = Replace(tx, "/", "")
		vData = tx

		If IsNt(Left(vData, 2)) = True Then Risultato = False : Exit Sub
		If IsNt(Mid(vData, 3, 2)) = True Then Risultato = False : Exit Sub

		If Ffitalia = True Then
			' These comparisons convert the text to numbers, so the first four characters must be
			' digits. There is no handler, so letters there raise an exception to the caller.
			If Left(vData, 2) > 31 Or Mid(vData, 3, 2) > 12 Then
				Risultato = False
				Exit Sub
			Else

				Select Case CInt(Mid(vData, 3, 2))

					Case 2
						''- Prima e Dopo la Virgola hanno lo stesso valore
						If Math.Round(Right(vData, 2) / 4, 1) - Math.Round(Right(vData, 2) / 4, 0) = 0 Then
							If Left(vData, 2) > 29 Then
								Risultato = False
								Exit Sub
							End If
						End If
						If Math.Round(Right(vData, 2) / 4, 1) - Math.Round(Right(vData, 2) / 4, 0) <> 0 Then
							If Left(vData, 2) > 28 Then
								Risultato = False
								Exit Sub
							End If
						End If


					Case 4
						If Left(vData, 2) > 30 Then
							Risultato = False
							Exit Sub
						End If
					Case 6
						If Left(vData, 2) > 30 Then
							Risultato = False
							Exit Sub
						End If
					Case 9
						If Left(vData, 2) > 30 Then
							Risultato = False
							Exit Sub
						End If
					Case 11
						If Left(vData, 2) > 30 Then
							Risultato = False
							Exit Sub
						End If
					Case 3
					Case 5




				End Select


			End If


		Else
			' Month-first branch: the same checks, with the first two digits as the month and the
			' next two as the day.
			If Left(vData, 2) > 12 Or Mid(vData, 3, 2) > 31 Then
				Risultato = False
				Exit Sub
			Else

				Select Case CInt(Left(vData, 2))

					Case 2
						''- Prima e Dopo la Virgola hanno lo stesso valore
						If Math.Round(Right(vData, 2) / 4, 1) - Math.Round(Right(vData, 2) / 4, 0) = 0 Then
							If Mid(vData, 3, 2) > 29 Then
								Risultato = False
								Exit Sub
							End If
						End If
						If Math.Round(Right(vData, 2) / 4, 1) - Math.Round(Right(vData, 2) / 4, 0) <> 0 Then
							If Mid(vData, 3, 2) > 28 Then
								Risultato = False
								Exit Sub
							End If
						End If


					Case 4
						If Mid(vData, 3, 2) > 30 Then
							Risultato = False
							Exit Sub
						End If
					Case 6
						If Mid(vData, 3, 2) > 30 Then
							Risultato = False
							Exit Sub
						End If
					Case 9
						If Mid(vData, 3, 2) > 30 Then
							Risultato = False
							Exit Sub
						End If
					Case 11
						If Mid(vData, 3, 2) > 30 Then
							Risultato = False
							Exit Sub
						End If
					Case 3
					Case 5


				End Select


			End If
		End If


		'-  Questa istruzione regolarizza la data messa
		If IsDate(vData) = True Then
			Risultato = True
		Else

			If Ffitalia = True Then


                If IsNumeric(vData) = True Then


                    If Len(vData) = 5 Then vData = Left(vData, 2) & "/" & Mid(vData, 3, 2) & "/" & Left(Year(Today), 3) & Right(vData, 1) : Risultato = True
                    If Len(vData) = 6 Then vData = Left(vData, 2) & "/" & Mid(vData, 3, 2) & "/" & Left(Year(Today), 2) & Right(vData, 2) : Risultato = True
                    If Len(vData) = 7 Then vData = Left(vData, 2) & "/" & Mid(vData, 3, 2) & "/" & Left(Year(Today), 1) & Right(vData, 3) : Risultato = True
                    If Len(vData) = 8 Then vData = Left(vData, 2) & "/" & Mid(vData, 3, 2) & "/" & Right(vData, 4) : Risultato = True


                End If
            Else
                ' In the month-first branch, the digits are reshaped without an IsNumeric check,
                ' so non-numeric text of length 5 to 8 also gets slashes inserted.
                If Len(vData) = 5 Then vData = Left(vData, 2) & "/" & Mid(vData, 3, 2) & "/" & Left(Year(Today), 3) & Right(vData, 1) : Risultato = True
                If Len(vData) = 6 Then vData = Left(vData, 2) & "/" & Mid(vData, 3, 2) & "/" & Left(Year(Today), 2) & Right(vData, 2) : Risultato = True
                If Len(vData) = 7 Then vData = Left(vData, 2) & "/" & Mid(vData, 3, 2) & "/" & Left(Year(Today), 1) & Right(vData, 3) : Risultato = True
                If Len(vData) = 8 Then vData = Left(vData, 2) & "/" & Mid(vData, 3, 2) & "/" & Right(vData, 4) : Risultato = True

            End If
        End If


    End Sub

    ''' <summary>
    ''' Normalises a year-and-month period typed as digits to yyyy/mm: "20243" and "2024/3" become
    ''' "2024/03", and "202403" becomes "2024/03". Fewer than five characters after removing slashes
    ''' set Risultato to False. Non-numeric text of five or six characters is left without slashes
    ''' and still gets True.
    ''' </summary>
    Public Sub Formatta_Periodo(ByRef vData As String, ByRef Risultato As Boolean)
        Dim tx As String
        Dim dtfi As DateTimeFormatInfo = CultureInfo.CurrentCulture.DateTimeFormat
        Dim formatoDataBreve As String = dtfi.ShortDatePattern

        If IsNt(vData) = True Then Risultato = False : Exit Sub
        Risultato = True

        tx = vData
        tx = Replace(tx, "/", "")
        vData = tx

        If IsNt(Left(vData, 4)) = True Then Risultato = False : Exit Sub
        If Len(vData) < 5 Then Risultato = False : Exit Sub
        If IsNt(Right(vData, 2)) = True Then Risultato = False : Exit Sub


        If IsNumeric(vData) = True Then


            If Len(vData) = 5 Then vData = Left(vData, 4) & "/" & "0" & Right(vData, 1) : Risultato = True
            If Len(vData) = 6 Then vData = Left(vData, 4) & "/" & Right(vData, 2) : Risultato = True


        End If

    End Sub


    ''' <summary>
    ''' Appends one row to StoriaSynchro on cn with the current time, Des, IdSource and C_Sede, plus
    ''' DataFine when Data is given. Data is converted with CDate, so it is read in the current
    ''' culture. Errors are skipped, so a failed Open or Update writes nothing and reports nothing.
    ''' </summary>
    Public Sub AggiornaSynchro(ByRef C_Sede As Double, ByRef Des As String, Optional ByVal Data As String = "")
        On Error Resume Next


        If IsNt(Des) Then Exit Sub
        Dim rqP1 As New ADODB.Recordset

        Dim DataOra As Date

        DataOra = Now

        With rqP1
            .Open("StoriaSynchro", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            .AddNew()

            .Fields("descrizione").Value = Des

            .Fields("data").Value = DataOra
            If IsNt(Data) = False Then .Fields("DataFine").Value = CDate(Data)
            .Fields("idorigine").Value = IdSource
            .Fields("idsede").Value = C_Sede
            .Update()

            .Close()
        End With

    End Sub
    ''' <summary>
    ''' Tells whether NomeTabella already has a row whose Campo matches Testo, after
    ''' Controlla_Likestringa has turned its punctuation into % wildcards. When Codice is given, the
    ''' row whose ChiaveInd equals Codice is excluded. The text values go in as ? parameters, while
    ''' table and column names are pasted into the SQL text as they are. For example, Testo "Alfa
    ''' &amp; C." searches LIKE "Alfa % C%", which also matches "Alfa e C. srl".
    ''' </summary>
    Public Function F_DoubleString(ByVal NomeTabella As String, ByVal Campo As String, ByVal ChiaveInd As String, ByVal Testo As String, ByVal Codice As String) As Boolean
		F_DoubleString = False

		Dim rspx As New ADODB.Recordset
		Dim cmdDoppio As New ADODB.Command


		Dim Modello As String = Controlla_Likestringa(Testo)

		sql = "select " & ChiaveInd & " as ChiaveId from " & NomeTabella & "  where " & Campo & " like ?"
		If IsNt(Codice) = False Then sql = sql & vbCrLf & " and not " & ChiaveInd & " = ?"

		cmdDoppio.ActiveConnection = cn
		cmdDoppio.CommandText = sql
		' ADO needs a positive size for a variable-length parameter, hence a size of at least 1
		' even for an empty pattern.
		cmdDoppio.Parameters.Append(cmdDoppio.CreateParameter("Testo", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(Modello)), Modello))
		If IsNt(Codice) = False Then cmdDoppio.Parameters.Append(cmdDoppio.CreateParameter("Codice", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Len(Codice), Codice))

		rspx.Open(cmdDoppio, , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		If rspx.EOF = False Then F_DoubleString = True

		If IsNt(Codice) = False And rspx.EOF = False Then
			If Not rspx.Fields("ChiaveId").Value = Codice Then
				F_DoubleString = True
			End If
		End If

		rspx.Close()
	End Function

	''' <summary>
	''' Maps 1 to A and 26 to Z, then goes on to two letters as spreadsheet columns do: 27 gives AA,
	''' 28 gives AB and 53 gives BA, up to 364, which gives MZ. Above 364 the result is "". The
	''' remainder is i minus 26 times Int(i/26), with 0 turned into 26, so multiples of 26 end in Z.
	''' </summary>
	Public Function Lettera(ByRef i As Integer) As String
		Dim L(26) As String
		Dim Intero As Integer
		Dim ordine As Integer

		Lettera = ""

		L(1) = "A"
		L(2) = "B"
		L(3) = "C"
		L(4) = "D"
		L(5) = "E"
		L(6) = "F"
		L(7) = "G"
		L(8) = "H"
		L(9) = "I"
		L(10) = "J"
		L(11) = "K"
		L(12) = "L"
		L(13) = "M"
		L(14) = "N"
		L(15) = "O"
		L(16) = "P"
		L(17) = "Q"
		L(18) = "R"
		L(19) = "S"
		L(20) = "T"
		L(21) = "U"
		L(22) = "V"
		L(23) = "W"
		L(24) = "X"
		L(25) = "Y"
		L(26) = "Z"

		Intero = Int(i / 26)
		ordine = i - Intero * 26
		If ordine = 0 Then ordine = 26
		If i < 27 Then Lettera = L(ordine)
		If i > 26 And i < 53 Then Lettera = L(1) & L(ordine)
		If i > 52 And i < 79 Then Lettera = L(2) & L(ordine)
		If i > 78 And i < 105 Then Lettera = L(3) & L(ordine)
		If i > 104 And i < 131 Then Lettera = L(4) & L(ordine)
		If i > 130 And i < 157 Then Lettera = L(5) & L(ordine)
		If i > 156 And i < 183 Then Lettera = L(6) & L(ordine)
		If i > 182 And i < 209 Then Lettera = L(7) & L(ordine)
		If i > 208 And i < 235 Then Lettera = L(8) & L(ordine)
		If i > 234 And i < 261 Then Lettera = L(9) & L(ordine)
		If i > 260 And i < 287 Then Lettera = L(10) & L(ordine)
		If i > 286 And i < 313 Then Lettera = L(11) & L(ordine)
		If i > 312 And i < 339 Then Lettera = L(12) & L(ordine)
		If i > 338 And i < 365 Then Lettera = L(13) & L(ordine)


	End Function

	''' <summary>
	''' Writes the statement to a fixed log file, replacing its previous content, so only the latest
	''' statement is kept. It reuses the objStreamWriter variable that ApriTxtPerScrivere and
	''' ScriviTxt use. A call while such a file is open leaves that variable on this closed writer,
	''' so later ScriviTxt calls fail silently and the first file is never closed by
	''' ChiudiTxtPerScrivere. There is no handler, so a write error raises to the caller.
	''' </summary>
	Public Sub SalvaInTxtComando(ByVal Ssql As String)
		If IsNt(Ssql) = True Then Exit Sub
		objStreamWriter = New StreamWriter("C:\Coge\query.txt")


		objStreamWriter.WriteLine(Ssql)
		objStreamWriter.Close()

    End Sub
    ''' <summary>
    ''' Writes a line to the writer opened by ApriTxtPerScrivere. With no writer open, or after it
    ''' is closed, the error is skipped and nothing is written.
    ''' </summary>
    Public Sub ScriviTxt(ByRef Testo As String)
        On Error Resume Next

        objStreamWriter.WriteLine(Testo)
        Exit Sub
        Resume Next
    End Sub
    ''' <summary>
    ''' Opens Testo for writing into the shared objStreamWriter, replacing any content, without
    ''' closing a writer opened before. Each call should be paired with ChiudiTxtPerScrivere. There
    ''' is no handler, so a bad path raises to the caller.
    ''' </summary>
    Public Sub ApriTxtPerScrivere(ByRef Testo As String)
        If IsNt(Testo) Then Exit Sub
        objStreamWriter = New StreamWriter(Testo)
        Exit Sub
        Resume Next
    End Sub
    Public Sub ChiudiTxtPerScrivere()
        On Error Resume Next

        objStreamWriter.Close()
        Exit Sub
        Resume Next
    End Sub
    ''' <summary>
    ''' Opens Testo for reading into objStreamReader. Errors are skipped, so a missing file leaves
    ''' objStreamReader unchanged.
    ''' </summary>
    Public Sub ApriTxtPerLeggere(ByRef Testo As String)
        If IsNt(Testo) Then Exit Sub
        On Error Resume Next

        objStreamReader = New StreamReader(Testo)
        Exit Sub
        Resume Next
    End Sub
    Public Sub ChiudiTxtPerLeggere()
        On Error Resume Next

        objStreamReader.Close()
        Exit Sub
        Resume Next
    End Sub
    ''' <summary>
    ''' True for a single character that is an ASCII letter in either case, a digit, a space, "-",
    ''' "_", or one of the accented vowels è é à ò ì ù in either case. Upper-case accented vowels
    ''' pass through the LCase checks. An empty string or anything longer than one character gives
    ''' False.
    ''' </summary>
    Public Function CheckLettera(ByRef L As String) As Boolean
        CheckLettera = False

        If L = "A" Then CheckLettera = True
        If L = "B" Then CheckLettera = True
        If L = "C" Then CheckLettera = True
        If L = "D" Then CheckLettera = True
        If L = "E" Then CheckLettera = True
        If L = "F" Then CheckLettera = True
        If L = "G" Then CheckLettera = True
        If L = "H" Then CheckLettera = True
        If L = "I" Then CheckLettera = True
        If L = "J" Then CheckLettera = True
        If L = "K" Then CheckLettera = True
        If L = "L" Then CheckLettera = True
        If L = "M" Then CheckLettera = True
        If L = "N" Then CheckLettera = True
        If L = "O" Then CheckLettera = True
        If L = "P" Then CheckLettera = True
        If L = "Q" Then CheckLettera = True
        If L = "R" Then CheckLettera = True
        If L = "S" Then CheckLettera = True
        If L = "T" Then CheckLettera = True
        If L = "U" Then CheckLettera = True
        If L = "V" Then CheckLettera = True
        If L = "W" Then CheckLettera = True
        If L = "X" Then CheckLettera = True
        If L = "Y" Then CheckLettera = True
        If L = "Z" Then CheckLettera = True
        If L = "1" Then CheckLettera = True
        If L = "2" Then CheckLettera = True
        If L = "3" Then CheckLettera = True
        If L = "4" Then CheckLettera = True
        If L = "5" Then CheckLettera = True
        If L = "6" Then CheckLettera = True
        If L = "7" Then CheckLettera = True
        If L = "8" Then CheckLettera = True
        If L = "9" Then CheckLettera = True
        If L = "0" Then CheckLettera = True
        If L = " " Then CheckLettera = True
        If L = "è" Then CheckLettera = True
        If L = "é" Then CheckLettera = True
        If L = "à" Then CheckLettera = True
        If L = "ò" Then CheckLettera = True
        If L = "ì" Then CheckLettera = True
        If L = "ù" Then CheckLettera = True

        If L = "-" Then CheckLettera = True
        If L = "_" Then CheckLettera = True


        If UCase(L) = "A" Then CheckLettera = True
        If UCase(L) = "B" Then CheckLettera = True
        If UCase(L) = "C" Then CheckLettera = True
        If UCase(L) = "D" Then CheckLettera = True
        If UCase(L) = "E" Then CheckLettera = True
        If UCase(L) = "F" Then CheckLettera = True
        If UCase(L) = "G" Then CheckLettera = True
        If UCase(L) = "H" Then CheckLettera = True
        If UCase(L) = "I" Then CheckLettera = True
        If UCase(L) = "J" Then CheckLettera = True
        If UCase(L) = "K" Then CheckLettera = True
        If UCase(L) = "L" Then CheckLettera = True
        If UCase(L) = "M" Then CheckLettera = True
        If UCase(L) = "N" Then CheckLettera = True
        If UCase(L) = "O" Then CheckLettera = True
        If UCase(L) = "P" Then CheckLettera = True
        If UCase(L) = "Q" Then CheckLettera = True
        If UCase(L) = "R" Then CheckLettera = True
        If UCase(L) = "S" Then CheckLettera = True
        If UCase(L) = "T" Then CheckLettera = True
        If UCase(L) = "U" Then CheckLettera = True
        If UCase(L) = "V" Then CheckLettera = True
        If UCase(L) = "W" Then CheckLettera = True
        If UCase(L) = "X" Then CheckLettera = True
        If UCase(L) = "Y" Then CheckLettera = True
        If UCase(L) = "Z" Then CheckLettera = True

        If LCase(L) = "è" Then CheckLettera = True
        If LCase(L) = "é" Then CheckLettera = True
        If LCase(L) = "à" Then CheckLettera = True
        If LCase(L) = "ò" Then CheckLettera = True
        If LCase(L) = "ì" Then CheckLettera = True
        If LCase(L) = "ù" Then CheckLettera = True

    End Function
    ''' <summary>
    ''' Keeps, in order, only the characters CheckLettera accepts. "Alfa &amp; C. s.r.l." becomes
    ''' "Alfa  C srl": both spaces around the removed &amp; are kept.
    ''' </summary>
    Public Function CostrusciStringa(ByVal C_Str As String) As String
        Dim pStr As String
        Dim Lettera As String
        Dim L1 As Integer

        CostrusciStringa = ""

        If IsNt(C_Str) Then CostrusciStringa = "" : Exit Function
        pStr = ""

        L1 = Len(C_Str)


        For i = 1 To L1


            Lettera = Mid(C_Str, i, 1)

            If CheckLettera(Lettera) Then pStr = pStr & Lettera


        Next

        CostrusciStringa = pStr

    End Function

    ''' <summary>
    ''' The value, or Predefinito when the value is Null (DBNull or Nothing), as Access's Nz.
    ''' </summary>
    Public Function Nz(ByVal Valore As Object, ByVal Predefinito As Object) As Object
        If Valore Is Nothing OrElse IsDBNull(Valore) Then Return Predefinito
        Return Valore
    End Function

    ''' <summary>
    ''' The text without the characters a Windows file name can't hold (\ / : * ? " < > | and the
    ''' control characters, Null included), for names of files made from project or office names.
    ''' </summary>
    Public Function fmtSinNuInter(ByVal Testo As String) As String
        ' Testo must not be Nothing, since For Each over it would fail. For example, "Alfa: A/B?"
        ' becomes "Alfa AB".
        Dim Risultato As New System.Text.StringBuilder
        For Each c As Char In Testo
            If AscW(c) >= 32 AndAlso InStr("\/:*?""<>|", c) = 0 Then Risultato.Append(c)
        Next
        Return Risultato.ToString()
    End Function
End Module
