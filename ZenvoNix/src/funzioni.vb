' Holds the state shared across modules (server name, credentials, a scratch string and the stream
' objects) and general helpers. IndirizzoDbSql finds the folder of the SQL Server database files
' from the master catalog. Nome_Server, Nome_Uid and Nome_Pwd must be set before it is called, for
' example by Leggi_Server. The other helpers turn a date into a weekday abbreviation, replace
' punctuation in text meant for SQL or names, build SQL date expressions, check and normalise
' typed dates, and save a query to a text file.
Imports System.IO

Module funzioni
    Public NomePc As String
    Public Nome_Server As String
    ''' <summary>
    ''' Scratch string shared at module level: IndirizzoDbSql overwrites it first with the
    ''' connection string and then with a file path. The helpers below that take a parameter called
    ''' Stringa use that parameter and not this field.
    ''' </summary>
    Public Stringa As String
    Public Nome_Uid As String
    Public Nome_Pwd As String
    Public Nome_Db As String
    ''' <summary>
    ''' Shared reader and writer: every read or write in both modules assigns a new stream here and
    ''' closes it before returning.
    ''' </summary>
    Public objStreamReader As StreamReader
    Public objStreamWriter As StreamWriter
    Function IndirizzoDbSql() As String
        On Error GoTo Err_

        Dim cnCnx As ADODB.Connection
        Dim rsTemp As ADODB.Recordset

        cnCnx = New ADODB.Connection
        rsTemp = New ADODB.Recordset
        ' The UID and PWD values are appended only when IsNt returns False; otherwise the key is
        ' left with an empty value.
        Stringa = "Driver=SQL Server;Server=" & Nome_Server & ";UID="
        If IsNt(Nome_Uid) = False Then Stringa = Stringa & Nome_Uid
        Stringa = Stringa & ";PWD="
        If IsNt(Nome_Pwd) = False Then Stringa = Stringa & Nome_Pwd
        Stringa = Stringa & ";"
        cnCnx.Open(Stringa)

        ' The lowest dbid row comes first, and its FileName column holds the full path of that
        ' database's file.
        rsTemp.Open("SELECT * FROM master.dbo.sysdatabases order by dbid asc", cnCnx, ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
        If Not rsTemp.EOF Then
            Stringa = rsTemp.Fields("FileName").Value
        Else
            Stringa = ""
        End If
        rsTemp.Close()
        Dim N As Object, M As Integer
        N = ""
        If Len(Stringa) < 1 Then
            MsgBox("Errore sql")
            IndirizzoDbSql = ""
        Else
            ' Keeps the position of the last backslash, so the Mid call returns the folder with
            ' its trailing backslash, for example "C:\Data\x.mdf" gives position 8 and "C:\Data\".
            For M = 1 To Len(Stringa)
                If Mid(Stringa, M, 1) = "\" Then
                    N = M
                End If
            Next M
            IndirizzoDbSql = Mid(Stringa, 1, N)
        End If

        cnCnx.Close()

        Exit Function
' On an error the message is shown and an empty folder is returned.
Err_:
        MsgBox(Err.Description)
        IndirizzoDbSql = ""
        Exit Function
    End Function
    Function F_Giorno(ByRef Data As DateTime) As Integer
        Dim giorno As Integer
        giorno = 1
        If IsDate(Data) = False Then
        Else
            ' Sunday counts as 1 and Saturday as 7; a DateTime argument always passes the IsDate
            ' test.
            giorno = Weekday(Data, FirstDayOfWeek.Sunday)
        End If
        Return giorno
    End Function
    Function GiornoSettimana(ByRef Data As DateTime) As String
        Dim giorno As String
        ' Data is ByRef, so the caller's date is also moved back one day, and the name returned is
        ' the previous day's.
        Data = DateSerial(Year(Data), Month(Data), Day(Data) - 1)
        giorno = WeekdayName(F_Giorno(Data), True, FirstDayOfWeek.System)
        ' Keeps the first letter in upper case plus the last two characters of the short name, so
        ' "lun" becomes "Lun".
        giorno = (UCase(Left(giorno, 1))) + (Right(giorno, 2))
        Return giorno
    End Function
    Function Apostrofo(ByRef Stringa As String) As String
        ' A backtick replaces the apostrophe so the text cannot end a single-quoted SQL literal.
        Return Replace(Stringa, "'", "`")
    End Function
    Function Controlla_stringa_spazio(ByRef Stringa As String)
        ' Stringa is ByRef, so the caller's variable is changed as well as returned; each listed
        ' character becomes a space.
        Stringa = Replace(Stringa, " ", " ")
        Stringa = Replace(Stringa, "/", " ")
        Stringa = Replace(Stringa, "\", " ")
        Stringa = Replace(Stringa, "'", " ")
        Stringa = Replace(Stringa, "&", " ")
        Stringa = Replace(Stringa, "@", " ")
        Stringa = Replace(Stringa, "'", " ")
        Stringa = Replace(Stringa, """", " ")
        Stringa = Replace(Stringa, "-", " ")
        Stringa = Replace(Stringa, "+", " ")
        Stringa = Replace(Stringa, " ", " ")
        Stringa = Replace(Stringa, "!", " ")
        Stringa = Replace(Stringa, "=", " ")
        Stringa = Replace(Stringa, "?", " ")
        Stringa = Replace(Stringa, "^", " ")
        Stringa = Replace(Stringa, "$", " ")
        Stringa = Replace(Stringa, "#", " ")
        Stringa = Replace(Stringa, "(", " ")
        Stringa = Replace(Stringa, ")", " ")
        Stringa = Replace(Stringa, "[", " ")
        Stringa = Replace(Stringa, "]", " ")
        Stringa = Replace(Stringa, "*", " ")
        Return Stringa
    End Function
    Function Controlla_stringa(ByRef Stringa As String)
        ' Each space and each listed punctuation mark becomes an underscore, so "a/b c" becomes
        ' "a_b_c".
        Stringa = Replace(Stringa, " ", "_")
        Stringa = Replace(Stringa, ",", "_")
        Stringa = Replace(Stringa, "/", "_")
        Stringa = Replace(Stringa, "\", "_")
        Stringa = Replace(Stringa, "'", "_")
        Stringa = Replace(Stringa, "&", "_")
        Stringa = Replace(Stringa, "@", "_")
        Stringa = Replace(Stringa, "'", "_")
        Stringa = Replace(Stringa, """", "_")
        Stringa = Replace(Stringa, "-", "_")
        Stringa = Replace(Stringa, "+", "_")
        Stringa = Replace(Stringa, "_", "_")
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
    Function Controlla_Likestringa(ByRef Stringa As String)
        ' Each listed character becomes the % wildcard, so "O'Neil" becomes "O%Neil" and still
        ' matches in a LIKE pattern; spaces are kept.
        Stringa = Replace(Stringa, "/", "%")
        Stringa = Replace(Stringa, "\", "%")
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
    Function Controlla_stringa_S(ByRef Stringa As String)
        Stringa = Replace(Stringa, "/", "_")
        Stringa = Replace(Stringa, "\", "_")
        Stringa = Replace(Stringa, "&", "_")
        Stringa = Replace(Stringa, "@", "_")
        Stringa = Replace(Stringa, "'", "_")
        ' Double quotes are removed rather than replaced; unlike Controlla_stringa, spaces, commas
        ' and hyphens are kept.
        Stringa = Replace(Stringa, """", "")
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
    Function StringaData(ByRef DataRicevuta As Date) As String
        Dim Stringa As String

        'Converte una data in una stringa comprensibile per un database
        Stringa = " CONVERT(DATETIME, '" &
          CStr(Year(DataRicevuta)) & "-" &
          CStr(Month(DataRicevuta)) & "-" &
          CStr(Day(DataRicevuta)) & "', 102)  "

        StringaData = Stringa

        Exit Function
    End Function

    Sub Formatta_data(ByRef vData As String, ByRef Risultato As Boolean)
        Risultato = True
        Dim Data As String
        Dim M1 As Integer
        Data = vData
        ' Slashes are stripped so that "dd/mm/yy" and "ddmmyy" are checked alike: the first two
        ' characters are the day and the next two the month.
        vData = Replace(Data, "/", "")


        If IsNt(Left(vData, 2)) = True Then
            Risultato = False
            Exit Sub
        End If
        If IsNt(Mid(vData, 3, 2)) = True Then
            Risultato = False
            Exit Sub
        End If
        ' The string parts are converted to numbers for these comparisons, so a day above 31 or a
        ' month above 12 is rejected.
        If (Left(vData, 2) > 31 Or Mid(vData, 3, 2) > 12) Then
            Risultato = False
            Exit Sub
        End If
        M1 = CInt(Mid(vData, 3, 2))
        ' Leap test on the last two year digits divided by 4: "24" gives 6 and 6, so they are
        ' equal and February allows 29; "23" gives 5.8 and 6, so they differ and February allows
        ' 28.
        Dim d1 As Decimal = CDbl(Right(vData, 2)) / 4
        d1 = Math.Round(d1, 1)
        Dim d2 As Decimal = CDbl(Right(vData, 2)) / 4
        d2 = Math.Round(d2, 0)
        Select Case M1
            Case (2)
                If (d1 - d2 = 0) Then
                    If (Left(vData, 2) > 29) Then
                        Risultato = False
                        Exit Sub
                    End If
                End If
                If (d1 - d2 <> 0) Then
                    If (Left(vData, 2) > 28) Then
                        Risultato = False
                        Exit Sub
                    End If
                End If
            ' April, June, September and November allow at most 30 days.
            Case (4)
                If (Left(vData, 2) > 30) Then
                    Risultato = False
                    Exit Sub
                End If
            Case (6)
                If (Left(vData, 2) > 30) Then
                    Risultato = False
                    Exit Sub
                End If
            Case (9)
                If (Left(vData, 2) > 30) Then
                    Risultato = False
                    Exit Sub
                End If
            Case (11)
                If (Left(vData, 2) > 30) Then
                    Risultato = False
                    Exit Sub
                End If
            Case (3)
            Case (5)
        End Select
        ' If the slash-free text is already a date, it is returned as is, without slashes.
        If IsDate(vData) = True Then
            Risultato = True
            Exit Sub
        End If

        ' Otherwise, numeric text of 5 to 8 digits is rebuilt as dd/mm/ followed by a year whose
        ' missing leading digits come from the current year. For example, "010324" becomes
        ' "01/03/" plus the current century's two digits plus "24". Any other length keeps
        ' Risultato True but leaves vData without slashes.
        If IsNumeric(vData) = True Then
            If Len(vData) = 5 Then
                vData = Left(vData, 2) & "/" & Mid(vData, 3, 2) & "/" & Left(Year(Today), 3) & Right(vData, 1)
                Risultato = True
            End If
            If Len(vData) = 6 Then
                vData = Left(vData, 2) & "/" & Mid(vData, 3, 2) & "/" & Left(Year(Today), 2) & Right(vData, 2)
                Risultato = True
            End If
            If Len(vData) = 7 Then
                vData = Left(vData, 2) & "/" & Mid(vData, 3, 2) & "/" & Left(Year(Today), 1) & Right(vData, 3)
                Risultato = True
            End If
            If Len(vData) = 8 Then
                vData = Left(vData, 2) & "/" & Mid(vData, 3, 2) & "/" & Right(vData, 4)
                Risultato = True
            End If
        End If
    End Sub
    Sub FormatData(ByRef valore As String, ByRef valida As Boolean)
        Dim valore1 As String
        valore1 = valore
        ' Works on a copy so the caller's value is replaced only when the check succeeds.
        Call Formatta_data(valore1, valida)
        If valida = True Then
            valore = valore1
        End If
    End Sub
    Sub SalvaInTxtComando(ssql As String)


        ' Nothing is written when IsNt returns True for the query.
        If IsNt(ssql) = True Then
            Exit Sub
        End If
        ' The StreamWriter constructor overwrites the file, so only the last query saved is kept.
        objStreamWriter = New StreamWriter("C:\Coge\query.txt")
        objStreamWriter.WriteLine(ssql)
        objStreamWriter.Close()
    End Sub





End Module
