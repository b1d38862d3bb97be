''' <summary>
''' Shared helpers for date arithmetic built on DateSerial, left-padding of numbers and strings,
''' reading account-length settings from TabellaUilityConti, lookups in the conti table, and probes
''' for whether a table or view can be queried in the main, temp or archive database. Database
''' helpers use the connection cn or open their own short-lived connection, and each closes its
''' recordset before returning. Existence probes rely on error handling: a failing SELECT jumps to a
''' label and the result stays False.
''' </summary>
Module Funzioni_base
    ''' <summary>
    ''' Shared by Mastro_lungo, Conto_lungo, SConto_lungo and Conti_standard, each of which opens
    ''' and closes it within one call, so these calls must not overlap.
    ''' </summary>
    Private Rcd1 As New ADODB.Recordset
    Private sSin As String

    ''' <summary>
    ''' Passed ByRef to the native shell call, so the field order must stay as declared.
    ''' </summary>
    Structure SHFILEOPSTRUCT
        Dim hWnd As Integer
        Dim wFunc As Integer
        Dim pFrom As String
        Dim pTo As String
        Dim FFlags As Integer
        Dim FAnyOperationsAborted As Integer
        Dim hNameMappings As Integer
        Dim lpszProgressTitle As String
    End Structure

    ''' <summary>
    ''' The "A" alias selects the ANSI entry point, so the strings in the structure are marshalled
    ''' as ANSI.
    ''' </summary>
    Declare Function SHFileOperation Lib "shell32.dll" Alias "SHFileOperationA" (ByRef lpFileOp As SHFILEOPSTRUCT) As Integer
    '[SQ]
    Public Function F_abilitazioneUtenti() As Boolean
        F_abilitazioneUtenti = False
        ' With errors ignored, a failed Open leaves Err nonzero and the result False; the Close
        ' below is also reached, and any error it raises is swallowed.
        On Error Resume Next
        rrcd0.Open("AbilitazioneAccessi", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Err.Number = 0 AndAlso rrcd0.EOF = False Then
            F_abilitazioneUtenti = True
        End If
        rrcd0.Close()
    End Function
    Public Sub Sleep_Time(ByVal secondi As Double)
        Dim hOra, ora_attuale As Date
        hOra = TimeSerial(Hour(Now), Minute(Now), Second(Now))
        ' Busy-waits without yielding. The target is built in whole seconds, so a fractional
        ' secondi is rounded. At 10:00:05 with secondi = 3 the target is 10:00:08, and the loop
        ' exits only when the clock reads 10:00:09.
        ora_attuale = TimeSerial(Hour(Now), Minute(Now), Second(Now) + secondi)
        While ora_attuale >= hOra
            hOra = TimeSerial(Hour(Now), Minute(Now), Second(Now))
        End While
    End Sub
    Public Function F_DataIncrAnno(ByVal data As String, ByVal FineMese As Boolean, ByVal FineAnno As Boolean) As String
        F_DataIncrAnno = ""
        If IsNt(data) Then
            Exit Function
        End If
        If IsDate(data) Then
            ' DateSerial normalises impossible days, so 29 February becomes 1 March of the
            ' following year. The Date is converted implicitly to a string in the current culture
            ' format.
            F_DataIncrAnno = DateSerial(Year(CDate(data)) + 1, Month(CDate(data)), Day(CDate(data)))
            If FineAnno Then
                F_DataIncrAnno = DateSerial(Year(CDate(data)) + 1, 12, 31)
            ElseIf FineMese Then
                ' Day 0 of the next month is the last day of the input month, one year later;
                ' FineAnno takes precedence over FineMese.
                F_DataIncrAnno = DateSerial(Year(CDate(data)) + 1, Month(CDate(data)) + 1, 0)
            End If
        End If
    End Function
    Public Function F_DataIncrMese(ByVal data As String, ByVal Mesi As Integer, ByVal FineMese As Boolean) As String
        F_DataIncrMese = ""
        If IsNt(data) Then
            Exit Function
        End If
        If IsDate(data) Then
            ' Month overflow is normalised: month 11 plus Mesi = 3 gives February of the next
            ' year, and day 31 carried into a shorter month spills into the following month.
            ' Negative Mesi moves backwards the same way.
            F_DataIncrMese = DateSerial(Year(CDate(data)), Month(CDate(data)) + Mesi, Day(CDate(data)))
            If FineMese Then
                ' Day 0 of the month after the target gives the target month's last day.
                F_DataIncrMese = DateSerial(Year(CDate(data)), Month(CDate(data)) + Mesi + 1, 0)
            End If
        End If
    End Function

    Public Function FormatContatore(ByVal Numero As Long) As String
        If IsDBNull(Numero) Then
            FormatContatore = ""
            Exit Function
        End If
        sql = "10000700123"
        Dim MySubMil As Int32
        Dim MySubCen As Int32
        Dim MySubDec As Int32
        ' Splits the number into three groups. For 12345678: 12345678 \ 100000 = 123, 12345678 \
        ' 100 = 123456, minus 123000 = 456, and the last two digits are "78", giving "123-456-78".
        ' FormatNumber may insert group separators in the first part once it reaches 1000.
        MySubMil = Numero \ 100000
        MySubCen = Numero \ 100
        MySubCen = MySubCen - (MySubMil * 1000)
        MySubDec = Right(Numero, 2)
        FormatContatore = FormatNumber(MySubMil, 0, TriState.False, TriState.UseDefault, TriState.UseDefault) & "-" & Format(MySubCen, "000") & "-" & Format(MySubDec, "00")
    End Function

    Public Function FormatIntZero(ByVal N As Object, ByVal Len As Integer, ByVal Car As String) As String
        Dim A As Integer
        Dim B As String
        Dim C As String
        Dim Temp As String
        Dim TempLen As Integer
        Dim D As Integer

        ' Car is returned unchanged when N is not numeric.
        FormatIntZero = Car

        If Not IsNumeric(N) Then Exit Function

        ' CInt rounds fractional input to a whole number before the length is measured.
        A = CInt(N)
        B = ""
        D = 0
        Temp = CStr(A)
        TempLen = Strings.Len(Temp)

        Select Case Len - TempLen
            Case 0
                'Valore già con i caratteri giusti
                FormatIntZero = CStr(A)
                Exit Function
            Case Is < 0
                'Taglio la stringa a destra
                FormatIntZero = Left(CStr(A), Len)
                Exit Function
        End Select

        ' Prepends one copy of Car per missing character: 42 with Len 5 and Car "0" gives "00042".
        ' A multi-character Car makes the result longer than Len, and for negatives the padding
        ' goes before the sign ("000-5").
        For i = 0 To Len - TempLen - 1
            B = B & Car
        Next

        If D > Len Then D = Len - 1
        B = B & CStr(A)
        FormatIntZero = B
    End Function
    Public Function FormatStrLZero(ByVal N As String, ByVal Len As Integer, ByVal Car As String) As String
        Dim A As String
        Dim B As String
        Dim C As String
        Dim Temp As String
        Dim TempLen As Integer
        Dim D As Integer

        FormatStrLZero = Car

        A = N
        B = ""
        D = 0
        Temp = A
        ' A Nothing string has length 0, so the result is Len copies of Car.
        TempLen = Strings.Len(Temp)

        Select Case Len - TempLen
            Case 0
                'Valore già con i caratteri giusti
                FormatStrLZero = A
                Exit Function
            Case Is < 0
                'Taglio la stringa a destra
                FormatStrLZero = Left(A, Len)
                Exit Function
        End Select

        For i = 0 To Len - TempLen - 1
            B = B & Car
        Next

        If D > Len Then D = Len - 1
        B = B & A
        FormatStrLZero = B
    End Function
    Public Function Mastro_lungo() As Double
        ' Reads the configured length from the row with id 2, falling back to 3 when that row is
        ' absent.
        Rcd1.Open("select * from TabellaUilityConti where id = 2", cn, ADODB.CursorTypeEnum.adOpenKeyset,
                ADODB.LockTypeEnum.adLockPessimistic)
        If Rcd1.EOF = False Then
            Rcd1.MoveFirst()
            Mastro_lungo = Rcd1.Fields("Lunghezza").Value
        Else
            Mastro_lungo = 3
        End If
        Rcd1.Close()
    End Function
    Public Function Conto_lungo() As Double
        Rcd1.Open("select * from TabellaUilityConti where id = 3", cn, ADODB.CursorTypeEnum.adOpenKeyset,
                ADODB.LockTypeEnum.adLockPessimistic)
        If Rcd1.EOF = False Then
            Rcd1.MoveFirst()
            Conto_lungo = Rcd1.Fields("Lunghezza").Value
        Else
            Conto_lungo = 3
        End If
        Rcd1.Close()
    End Function
    Public Function SConto_lungo() As Double
        ' Row id 4 holds this length; the fallback here is 4, not 3.
        Rcd1.Open("select * from TabellaUilityConti where id = 4", cn, ADODB.CursorTypeEnum.adOpenKeyset,
                ADODB.LockTypeEnum.adLockPessimistic)
        If Rcd1.EOF = False Then
            Rcd1.MoveFirst()
            SConto_lungo = Rcd1.Fields("Lunghezza").Value
        Else
            SConto_lungo = 4
        End If
        Rcd1.Close()
    End Function
    Public Function Conti_standard() As Boolean
        Conti_standard = False
        Rcd1.Open("select * from TabellaUilityConti where id = 1", cn, ADODB.CursorTypeEnum.adOpenKeyset,
                ADODB.LockTypeEnum.adLockPessimistic)
        If Rcd1.EOF = False Then
            Rcd1.MoveFirst()
            ' True only when row 1 exists and its Lunghezza is 0; a missing row gives False.
            If Rcd1.Fields("Lunghezza").Value = 0 Then
                Conti_standard = True
            Else
                Conti_standard = False
            End If
        End If
        Rcd1.Close()
    End Function
    Public Function Conto_Collegato(ByRef Conto As Double) As Double
        Dim rs As New ADODB.Recordset
        Conto_Collegato = 0
        If IsNt(Conto) Then Exit Function
        ' Under Resume Next, a failing Open makes the EOF test error, and execution continues into
        ' the If body. The field read there fails too, so the function returns 0. A null
        ' IdGruppoCoge also leaves 0.
        On Error Resume Next
        Dim sSQL As String = "SELECT  * From conti where IdConto =" & Conto
        rs.Open(sSQL, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
            Conto_Collegato = rs.Fields("IdGruppoCoge").Value
        End If
        rs.Close()

    End Function
    Public Function Progetto_Collegato(ByRef Conto As Double) As Double
        Dim rs As New ADODB.Recordset
        Progetto_Collegato = 0
        If IsNt(Conto) Then Exit Function
        On Error Resume Next
        Progetto_Collegato = 0
        Dim sSQL As String = "SELECT  * From conti where IdConto =" & Conto
        rs.Open(sSQL, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs.EOF = False Then
            ' Same lookup as Conto_Collegato, reading idprogetto instead; any failure leaves 0.
            Progetto_Collegato = rs.Fields("idprogetto").Value
        End If
        rs.Close()
    End Function
    Public Function TrovaVIEW(ByRef TblOutput As String) As Boolean
        TrovaVIEW = False
        Dim rs As New ADODB.Recordset

        verofalso = False
        On Error GoTo ErrGrid
        With rs
            ' Any error, such as a missing object or an invalid name, jumps to ErrGrid with the
            ' result still False. Tables and views are probed the same way.
            .Open("SELECT TOP 1 percent * from " & TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            .Close()
        End With

        TrovaVIEW = True
        Exit Function

ErrGrid:

    End Function
    Public Function TrovaTempVIEW(ByRef TblOutput As String) As Boolean
        TrovaTempVIEW = False
        Dim Cn1 As New ADODB.Connection
        Cn1 = New ADODB.Connection
        ' The connection is opened before the error handler is set, so a connection failure raises
        ' an exception instead of returning False.
        Cn1.Open(S_C_Temp)
        Dim rs As New ADODB.Recordset

        verofalso = False
        On Error GoTo ErrGrid
        With rs
            .Open("SELECT TOP 1 percent * from " & TblOutput, Cn1, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            .Close()
        End With
        Cn1.Close()
        TrovaTempVIEW = True
        Exit Function

ErrGrid:
        ' The separate connection is closed on both exit paths.
        Cn1.Close()

    End Function
    Public Function TrovaTabella(ByRef TblOutput As String) As Boolean
        TrovaTabella = False
        Dim rs As New ADODB.Recordset
        On Error GoTo ErrGrid
        With rs
            ' Same probe as TrovaVIEW, on the main connection cn.
            .Open("SELECT TOP 1 percent * from " & TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            .Close()
        End With
        TrovaTabella = True
        Exit Function
ErrGrid:
    End Function
    Public Function TrovaTabellaEsterna(ByRef TblOutput As String, ByRef NomeFile As String) As Boolean
        TrovaTabellaEsterna = False

        Dim Cn1 As New ADODB.Connection
        ' The table is probed on the temp connection, not on cn.
        Cn1.Open(S_C_Temp)

        Dim rs As New ADODB.Recordset

        On Error GoTo ErrGrid
        With rs
            .Open("SELECT TOP 1 percent * from " & TblOutput, Cn1, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            .Close()
        End With

        Cn1.Close()
        TrovaTabellaEsterna = True
        Exit Function
ErrGrid:
        Cn1.Close()
    End Function
    Public Function TrovaTabellaSqlTemp(ByRef TblOutput As String, Optional ByRef NomeFile As String = "") As Boolean
        TrovaTabellaSqlTemp = False
        Dim Cn1 As New ADODB.Connection
        Cn1.Open(S_C_Temp)
        Dim rs As New ADODB.Recordset

        On Error GoTo ErrGrid
        With rs
            .Open("SELECT TOP 1 percent * from " & TblOutput, Cn1, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            .Close()
        End With

        Cn1.Close()
        TrovaTabellaSqlTemp = True
        Exit Function
ErrGrid:
        Cn1.Close()
    End Function
    Public Function TrovaTabellaArchivio(ByRef TblOutput As String, Optional ByRef NomeFile As String = "") As Boolean
        TrovaTabellaArchivio = False
        Dim Cn1 As New ADODB.Connection
        ' The database name is appended directly, so ConnServer must already end with a separator
        ' for the connection string to parse.
        Cn1.Open(ConnServer & "DATABase=" & NomeArchivio)

        Dim rs As New ADODB.Recordset
        On Error GoTo ErrGrid
        With rs
            .Open("SELECT TOP 1 percent * from " & TblOutput, Cn1, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            .Close()
        End With

        Cn1.Close()
        TrovaTabellaArchivio = True
        Exit Function
ErrGrid:
        Cn1.Close()
    End Function

End Module
