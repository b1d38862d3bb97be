Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports System.IO
Module funzioni_base
    ''' <summary>
    ''' Holds the SQL text shared by the lookup functions.
    ''' </summary>
    Private sSin As String
    ''' <summary>
    ''' The field order must match the native SHFILEOPSTRUCT, because shell32 reads it by reference
    ''' through the ANSI entry point declared below.
    ''' </summary>
    Public Structure SHFILEOPSTRUCT
        Dim hWnd As Integer
        Dim wFunc As Integer
        Dim pFrom As String
        Dim pTo As String
        Dim fFlags As Integer
        Dim fAnyOperationsAborted As Integer
        Dim hNameMappings As Integer
        Dim lpszProgressTitle As String
    End Structure
    Public Declare Function SHFileOperation Lib "shell32.dll" Alias "SHFileOperationA" (ByRef lpFileOp As SHFILEOPSTRUCT) As Integer
    ''' <summary>
    ''' This recordset is shared by Mastro_lungo, Conto_lungo, SConto_lungo and Conti_standard. Each
    ''' must close it before returning, or the next Open on it fails.
    ''' </summary>
    Private Rcd1 As New ADODB.Recordset
    Private Function ComandoConId(ByVal sql As String, ByVal valore As Object) As ADODB.Command
        Dim cmd As New ADODB.Command
        cmd.ActiveConnection = cn
        cmd.CommandText = sql
        cmd.CommandType = ADODB.CommandTypeEnum.adCmdText
        ' The value is bound to the "?" placeholder as a double, so the caller's value must
        ' convert with CDbl or the command cannot be built.
        cmd.Parameters.Append(cmd.CreateParameter("Id", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput, , CDbl(valore)))
        Return cmd
    End Function
    ''' <summary>
    ''' True only when data is not null and falls strictly after the balance closing date; a date on
    ''' the closing day counts as closed.
    ''' </summary>
    Public Function ControllaDateBack(ByRef data As Object, ByRef data_report As Object, ByRef C_progetto1 As Object, ByRef C_Sede As Object) As Boolean
        Dim DataDef As Date
        'su_datadefinitiva al giorno 16-04-2008 come data definitiva del bilancio consultivo
        ControllaDateBack = True
        If IsNt(data) Then
            ControllaDateBack = False
            Exit Function
        End If


        DataDef = F_DataBilancio()
        If DataDef >= CDate(data) Then
            ControllaDateBack = False
            Exit Function
        End If

    End Function
    ''' <summary>
    ''' Returns the latest closing date among the balance date, the global site's idDatainvio and
    ''' C_Sede's idDatainvio. A later date only replaces an earlier one, so the result never moves
    ''' back. With On Error Resume Next, a failing query leaves the date reached so far.
    ''' </summary>
    Public Function LaDataDefSede(ByRef C_Sede As Object) As Date
        Dim Rds_Sede As New ADODB.Recordset

        On Error Resume Next

        LaDataDefSede = F_DataBilancio()
        ' Dots are swapped for slashes so CDate can parse a date written with dots.
        LaDataDefSede = CDate(Replace$(LaDataDefSede, ".", "/"))
        ' A null site or site 1 gets the balance date alone.
        If IsNt(C_Sede) Then
            Exit Function
        End If
        If C_Sede = 1 Then

        Else
            Rds_Sede.Open("Select * from elencosedi where idsede = " & Id_sedeGlobale, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Rds_Sede.EOF = False Then
                If IsNt(Rds_Sede.Fields("idDatainvio").Value) = False Then
                    Dim DataDef As Date
                    DataDef = Rds_Sede.Fields("idDatainvio").Value
                    If DataDef > LaDataDefSede Then
                        LaDataDefSede = Rds_Sede.Fields("idDatainvio").Value
                    End If
                End If
            End If
            Rds_Sede.Close()


            LaDataDefSede = CDate(Replace$(LaDataDefSede, ".", "/"))

            If F_Coordinamento(C_Sede) And (C_Sede <> Id_sedeGlobale) Then
                Exit Function
            End If
            ' In this branch C_Sede is never 1, so a site for which F_Coordinamento is true stops
            ' here with only the global site's date.
            If (F_Coordinamento(C_Sede)) And (C_Sede <> 1) Then
                Exit Function
            End If
            Rds_Sede.Open(ComandoConId("Select * from elencosedi where idsede = ?", C_Sede), , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Rds_Sede.EOF = False Then
                If IsNt(Rds_Sede.Fields("idDatainvio").Value) = False Then
                    Dim DataDef As Date
                    DataDef = Rds_Sede.Fields("idDatainvio").Value
                    If DataDef > LaDataDefSede Then
                        LaDataDefSede = Rds_Sede.Fields("idDatainvio").Value
                    End If
                End If
            End If
            Rds_Sede.Close()


            LaDataDefSede = CDate(Replace$(LaDataDefSede, ".", "/"))

        End If
    End Function
    Public Function F_DataIncrAnno(ByVal data As String, ByVal FineMese As Boolean, ByVal FineAnno As Boolean) As String
        'incrementa la data l'anno successivo controlla anche gli anni bisestili e riapporta la fine mese
        F_DataIncrAnno = ""
        If IsNt(data) Then
            Exit Function
        End If
        If IsDate(data) = False Then GoTo VaiOut

        ' DateSerial rolls overflowing days forward: 29/02/2024 plus one year is
        ' DateSerial(2025,2,29), i.e. 01/03/2025.
        F_DataIncrAnno = CStr(DateSerial(Year(CDate(data)) + 1, Month(CDate(data)), Day(CDate(data))))

        ' FineAnno wins over FineMese. Day 0 of the following month is the last day of the month,
        ' so 15/02/2023 with FineMese gives 29/02/2024.
        If FineAnno Then
            F_DataIncrAnno = CStr(DateSerial(Year(CDate(data)) + 1, 12, 31))
        ElseIf FineMese Then
            F_DataIncrAnno = CStr(DateSerial(Year(CDate(data)) + 1, Month(CDate(data)) + 1, 0))
        End If
VaiOut:
    End Function
    Public Function F_DataIncrMese(ByVal data As String, ByVal Mesi As Integer, ByVal FineMese As Boolean) As String
        'incrementa la data di un tot di mesi  riapportando la fine mese
        F_DataIncrMese = ""
        If IsNt(data) Then
            Exit Function
        End If
        ' A text that is not a date returns "".
        If IsDate(data) = False Then GoTo VaiOut
        ' Month overflow carries into the year and negative Mesi go back: 31/01/2024 plus 1 gives
        ' DateSerial(2024,2,31) = 02/03/2024, or 29/02/2024 with FineMese.
        F_DataIncrMese = CStr(DateSerial(Year(CDate(data)), Month(CDate(data)) + Mesi, Day(CDate(data))))

        If FineMese Then

            F_DataIncrMese = CStr(DateSerial(Year(CDate(data)), Month(CDate(data)) + Mesi + 1, 0))

        End If
VaiOut:
    End Function
    Public Function FormatIntZero(ByVal N As Long, ByVal Len As Integer, ByVal Car As String) As String
        ' Rende la formattazione delle variabili numeriche.
        ' Sia N il numero da formattare, Len la lunghezza finale e Car il 
        ' carattere di riempimento. Ad esempio, se N=12 e Len=8
        ' la funzione restituisce "00000012".
        '
        ' L'utilizzo della routine è simile a NZ (Null_to_Zero) di Access, in 
        ' quanto restituisce il carattere di default se il numero N non 
        ' è numerico.

        Dim IntNum As Long
        Dim Num As String          ' Variabile di appoggio 
        Dim Lung As Integer

        FormatIntZero = Car

        ' Controllo che N sia numerico
        If Not IsNumeric(N) Then Exit Function

        ' Calcolo la lunghezza della stringa da concatenare
        Num = ""
        Lung = 0
        ' Num holds Len copies of Car. The result keeps Len minus the digit count of them before
        ' the number: N=12, Len=8 gives 6 fill characters.
        For i = 0 To Len - 1
            Num = Num & Car
        Next

        IntNum = N

        ' Controllo la lunghezza iniziale della stringa da dover formattare
        Select Case IntNum
            Case Is < 10 : Lung = 1
            Case Is < 100 : Lung = 2
            Case Is < 1000 : Lung = 3
            Case Is < 10000 : Lung = 4
            Case Is < 100000 : Lung = 5
            Case Is < 1000000 : Lung = 6
            Case Else : Lung = CStr(IntNum).Length
        End Select

        ' Controllo errori 
        If Lung > Len Then Lung = Len - 1

        ' Formatto la stringa
        Num = Left$(Num, Len - Lung) & IntNum

        ' Assegno alla variabile FormatIntZero il valore formattato
        FormatIntZero = Num

    End Function
    Public Function Mastro_lungo() As Double
        'indica la lunghezza in cifre decimali del mastro fino a 3

        Mastro_lungo = 2
        'variabile di lettura per verificare se è attivo il conto standard

        Rcd1.Open("select * from TabellaUilityConti where id = 2", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        'verifica che sia espresso in formato testold
        If Rcd1.EOF = False Then
            Rcd1.MoveFirst()

            Mastro_lungo = Rcd1.Fields("Lunghezza").Value

        Else

            Mastro_lungo = 3

        End If
        Rcd1.Close()
    End Function
    Public Function Conto_lungo() As Double
        'indica la lunghezza in cifre decimali del conto fino a 3

        Conto_lungo = 2
        'variabile di lettura per verificare se è attivo il conto standard

        Rcd1.Open("select * from TabellaUilityConti where id = 3", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        'verifica che sia espresso in formato testold
        If Rcd1.EOF = False Then
            Rcd1.MoveFirst()

            Conto_lungo = Rcd1.Fields("Lunghezza").Value

        Else

            Conto_lungo = 3

        End If
        Rcd1.Close()
    End Function
    Public Function SConto_lungo() As Double
        'indica la lunghezza in cifre decimali del sottoconto fino a 3
        SConto_lungo = 5
        'variabile di lettura per verificare se è attivo il conto standard

        Rcd1.Open("select * from TabellaUilityConti where id = 4", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        'verifica che sia espresso in formato testold

        If Rcd1.EOF = False Then

            Rcd1.MoveFirst()

            SConto_lungo = Rcd1.Fields("Lunghezza").Value

        Else

            SConto_lungo = 4

        End If
        Rcd1.Close()
    End Function
    Public Function Conti_standard() As Boolean
        'filtra la variabile boleana se i conti sono standard o meno

        Conti_standard = False
        'variabile di lettura per verificare se è attivo il conto standard

        Rcd1.Open("select * from TabellaUilityConti where id = 1", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        'verifica che sia espresso in formato standard
        If Rcd1.EOF = False Then

            Rcd1.MoveFirst()

            If Rcd1.Fields("Lunghezza").Value = 0 Then

                Conti_standard = True

            Else

                Conti_standard = False

            End If

        End If
        Rcd1.Close()
    End Function
    Public Function Conto_Collegato(ByRef Conto As Object) As Double
        ' identifica se il conto in corso è un conto contabile o un budget
        Dim DbG As New ADODB.Recordset


        'su_ilconto è il conto in uso nella lettura della tabella conti per verificare 

        Conto_Collegato = 0
        'ssin è la stringa di variabile Sql in uso

        sSin = CStr("SELECT  * From conti where IdConto = ?")

        'se la stringa mi da un risultato positivo, il conto è un budget 
        On Error GoTo Errore

        ' Returns IdGruppoCoge, or 0 when the account is not found. Every error shows a message
        ' box and execution resumes at the next statement instead of stopping.
        DbG.Open(ComandoConId(sSin, Conto), , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If DbG.EOF = False Then

            'se trova il conto direi che è un budget!
            Conto_Collegato = DbG.Fields("IdGruppoCoge").Value

        End If
        DbG.Close()
        Exit Function

Errore:
        MsgBox(Err.Description)

        Resume Next

    End Function
    Public Function Progetto_Collegato(ByRef Conto As Object) As Double
        ' identifica se il conto in corso è un conto contabile o un budget
        Dim DbG As New ADODB.Recordset
        Progetto_Collegato = 0
        ' A null account returns 0 without a query. Unlike Conto_Collegato, errors here reach the
        ' caller.
        If IsNt(Conto) Then
            Exit Function
        End If
        'su_ilconto è il conto in uso nella lettura della tabella conti per verificare 

        Progetto_Collegato = 0
        'ssin è la stringa di variabile Sql in uso

        sSin = CStr("SELECT  * From conti where IdConto = ?")

        'se la stringa mi da un risultato positivo, il conto è un budget 
        DbG.Open(ComandoConId(sSin, Conto), , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        'apre il filtro su conti usando la variabile di ricerca

        If DbG.EOF = False Then
            DbG.MoveFirst()
            'se trova il conto direi che è un budget!
            Progetto_Collegato = DbG.Fields("idprogetto").Value

        End If
        DbG.Close()
    End Function
    Public Function TrovaVIEW(ByRef TblOutput As String) As Boolean
        'verifica se la query in uso esiste
        Dim rcd_trova As New ADODB.Recordset
        TrovaVIEW = False
        verofalso = False
        'se il conto è pari alla riga di bilancio comunica che la la tabella esiste
        On Error GoTo Falso

        With rcd_trova
            ' Existence is tested by selecting from the name. Any error, from a missing object, a
            ' bad name or the connection, returns False. TblOutput is put into the SQL text as is,
            ' so it must be a bare object name.
            .Open("SELECT TOP 1 percent * from " & TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            .Close()
        End With
        TrovaVIEW = True
        Exit Function
Falso:
        TrovaVIEW = False

    End Function
    Public Function TrovaTempVIEW(ByRef TblOutput As String) As Boolean
        'verifica se la query in uso esiste
        Dim rcd_trova As New ADODB.Recordset
        Dim CntFnx2 As New ADODB.Connection
        TrovaTempVIEW = False
        CntFnx2 = CreateObject("ADODB.Connection")
        ' The connection opens before the error handler is set, so a connection failure reaches
        ' the caller rather than returning False.
        CntFnx2.Open(S_C_Temp)
        verofalso = False
        'se il conto è pari alla riga di bilancio comunica che la la tabella esiste
        On Error GoTo Falso

        With rcd_trova
            .Open("SELECT TOP 1 percent * from " & TblOutput, CntFnx2, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            .Close()
        End With
        CntFnx2.Close()

        TrovaTempVIEW = True

        Exit Function
Falso:
        TrovaTempVIEW = False
        CntFnx2.Close()

    End Function
    Public Function TrovaTabella(ByRef TblOutput As String) As Boolean
        'verifica se la query in uso esiste
        Dim rcd_trova As New ADODB.Recordset
        TrovaTabella = False

        'se il conto è pari alla riga di bilancio comunica che la la tabella esiste
        On Error GoTo Falso

        With rcd_trova
            .Open("SELECT TOP 1 percent * from " & TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            .Close()
        End With

        TrovaTabella = True

        Exit Function
Falso:
        TrovaTabella = False

    End Function
    Public Function TrovaTabellaEsterna(ByRef TblOutput As String, ByRef NomeFile As String) As Boolean
        'verifica se la query in uso esiste
        Dim rcd_trova As New ADODB.Recordset
        Dim CntFnx2 As New ADODB.Connection
        TrovaTabellaEsterna = False
        CntFnx2 = CreateObject("ADODB.Connection")
        CntFnx2.Open(S_C_Temp)

        'se il conto è pari alla riga di bilancio comunica che la la tabella esiste
        On Error GoTo Falso

        With rcd_trova
            .Open("SELECT TOP 1 percent * from " & TblOutput, CntFnx2, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            .Close()
        End With
        CntFnx2.Close()

        TrovaTabellaEsterna = True

        Exit Function
Falso:
        TrovaTabellaEsterna = False
        CntFnx2.Close()

    End Function
    Public Function TrovaTabellaSqlTemp(ByRef TblOutput As String, Optional ByRef NomeFile As String = "") As Boolean
        'verifica se la query in uso esiste
        Dim rcd_trova As New ADODB.Recordset
        Dim CntFnx2 As New ADODB.Connection

        CntFnx2 = CreateObject("ADODB.Connection")
        CntFnx2.Open(S_C_Temp)

        'se il conto è pari alla riga di bilancio comunica che la la tabella esiste
        On Error GoTo Falso

        With rcd_trova
            .Open("SELECT TOP 1 percent * from " & TblOutput, CntFnx2, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            .Close()
        End With
        CntFnx2.Close()

        TrovaTabellaSqlTemp = True

        Exit Function

Falso:

        TrovaTabellaSqlTemp = False
        CntFnx2.Close()

    End Function
    Public Function TrovaTabellaArchivio(ByRef TblOutput As String, Optional ByRef NomeFile As String = "") As Boolean
        'verifica se la query in uso esiste
        Dim rcd_trova As New ADODB.Recordset
        Dim CntFnx2 As New ADODB.Connection
        CntFnx2 = CreateObject("ADODB.Connection")
        ' The archive database is the main name with "Archivio" appended, e.g. "Conta" becomes
        ' "ContaArchivio". Leggi_Server must end with a separator for the string to parse. This
        ' Open also runs before the error handler.
        CntFnx2.Open(Leggi_Server() & "DATABase=" & Nome_Db & "Archivio")
        TrovaTabellaArchivio = False

        'se il conto è pari alla riga di bilancio comunica che la la tabella esiste
        On Error GoTo Falso

        With rcd_trova
            .Open("SELECT TOP 1 percent * from " & TblOutput, CntFnx2, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            .Close()
        End With
        CntFnx2.Close()

        TrovaTabellaArchivio = True
        Exit Function

Falso:

        TrovaTabellaArchivio = False
        CntFnx2.Close()


    End Function
    Public Function Export_Copy() As String

        Dim MyFile As String
        Dim SHELL As SHFILEOPSTRUCT
        Dim Ritorno As Integer
        Dim FuncType As Integer
        Export_Copy = ""
        Ritorno = 0
        ' In the SHFileOperation API, 2 is the copy operation. fFlags left at 0 lets the shell
        ' show its own progress and overwrite-confirmation dialogs.
        FuncType = 2
        MyFile = ""

        LeggiDirectory(MyFile)

        'Assegno tutte le variabili necessarie per copiare il file
        With SHELL
            .hWnd = 0
            .wFunc = 0
            .pFrom = ""
            .pTo = ""
            .fFlags = 0
            .fAnyOperationsAborted = 0
            .hNameMappings = 0
            .lpszProgressTitle = ""
            .wFunc = FuncType
            ' SHFileOperation takes pFrom and pTo as lists of names ending in a double null, so
            ' both need two trailing vbNullChar. Without them the shell reads past the string.
            .pFrom = MyFile & vbNullChar & vbNullChar
            ' The destination drops the last four characters of the source (its extension) and
            ' adds ".MDB", so "archivio.bak" becomes "archivio.MDB". A source name under four
            ' characters makes Mid fail.
            .pTo = Mid(MyFile, 1, Len(MyFile) - 4) & ".MDB" & vbNullChar & vbNullChar
        End With

        Ritorno = SHFileOperation(SHELL)

    End Function

End Module
