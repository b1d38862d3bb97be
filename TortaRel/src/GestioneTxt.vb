' Writes and reads plain text files, finds the folder of the server's master data file, and pads
' strings with spaces. ScritturaTesto writes a whole file in one call. Multi-line output needs
' ApriTesto, then AggiungiTesto, then ChiudiTesto, all sharing objStreamWriter, so opening another
' file before closing replaces that writer.
Imports System.IO
Module GestioneTxt
    Public Function F_IndirizzoMdfMaster() As String

        Dim N As Integer
        Dim c_Nome_Percorso As String = "C:\"

        Dim cn As New ADODB.Connection
        cn.Open(ConnServer)

        Dim Rs As New ADODB.Recordset

        ' The physical path of an .mdf file is taken from the first row found; C:\ stays as the
        ' default when none matches.
        sql = "SELECT *   FROM [master].[sys].[database_files] where physical_name like '%.mdf'"
        Rs.Open(sql, cn, 1, 2)
        If Not Rs.EOF Then
            c_Nome_Percorso = Rs("physical_name").Value
        End If
        Rs.Close()

        Rs = Nothing
        cn.Close()

        If IsNothing.IsNt(InStr(1, c_Nome_Percorso, "\")) = False Then
            N = InStr(1, c_Nome_Percorso, "\")
            Do
                N = InStr(N + 1, c_Nome_Percorso, "\")
            Loop While IsNothing.IsNt(InStr(N + 1, c_Nome_Percorso, "\")) = False
        End If

        ' Left keeps the path through the backslash at position N, so the folder keeps its
        ' trailing separator: with N = 8, "C:\Data\master.mdf" becomes "C:\Data\".
        If IsNothing.IsNt(N) = False Then c_Nome_Percorso = Left(c_Nome_Percorso, N)

        F_IndirizzoMdfMaster = c_Nome_Percorso
    End Function
    Public Sub ScritturaTesto(ByRef Percorso As String, ByRef Riga As String)
        On Error Resume Next
        On Error GoTo Errore:
        Dim Aperto As Boolean = False
        ' The old file is deleted first, so only Riga remains; errors resume at Fine, which closes
        ' the writer if it was opened.
        If Dir(Percorso, vbNormal) <> "" Then
            Kill(Percorso)
        End If
        objStreamWriter = New StreamWriter(Percorso)
        Aperto = True
        objStreamWriter.WriteLine(Riga)
        objStreamWriter.Close()
        Exit Sub
Errore:
        Resume Fine
Fine:
        On Error Resume Next
        If Aperto Then objStreamWriter.Close()
    End Sub
    Public Function LetturaTesto(ByRef Percorso As String) As String
        Dim Riga As String
        Riga = ""

        ' Only the first line is returned, and ReadLine gives Nothing for an empty file.
        objStreamReader = New StreamReader(Percorso)
        If Not objStreamReader Is Nothing Then
            Riga = objStreamReader.ReadLine()
        End If
        objStreamReader.Close()

        LetturaTesto = Riga

        On Error Resume Next
        Exit Function
        LetturaTesto = Riga
Errore:
        LetturaTesto = Riga 'Errore Lettura File
    End Function
    Public Sub AggiungiTesto(ByRef Riga As String)
        On Error Resume Next
        objStreamWriter.WriteLine(Riga)
    End Sub
    Public Sub ApriTesto(ByRef Percorso As String)
        On Error Resume Next
Primo:
        ' Recreates the file empty; errors are ignored, so callers get no sign of a failed open.
        If Dir(Percorso, vbNormal) <> "" Then
            Kill(Percorso)
        End If
        objStreamWriter = New StreamWriter(Percorso)
Errore:
NProg:

    End Sub
    Public Sub ChiudiTesto(ByRef Percorso As String)
        On Error Resume Next
        objStreamWriter.Close()

    End Sub

    ''' <summary>
    ''' Pads on the right up to Lun characters, e.g. FillR("ab", 5) gives "ab   "; a longer string
    ''' comes back uncut because the loop runs zero times.
    ''' </summary>
    Public Function FillR(ByVal Sstr As String, ByVal Lun As Integer) As String
        Dim SStr1 As String
        Dim Lenstr As Integer
        Dim Lenblk As Integer


        Lenstr = Len(Sstr)

        If Lenstr = Lun Then
            SStr1 = Sstr
        Else

            SStr1 = Sstr
            Lenblk = Lun - Lenstr
            For i = 1 To Lenblk
                SStr1 = SStr1 + Space(1)
            Next i

        End If
        FillR = SStr1
    End Function

    ''' <summary>
    ''' Same rule, padding on the left: FillL("ab", 5) gives "   ab".
    ''' </summary>
    Public Function FillL(ByVal Sstr As String, ByVal Lun As Integer) As String
        Dim SStr1 As String
        Dim Lenstr As Integer
        Dim Lenblk As Integer

        Lenstr = Len(Sstr)
        If Lenstr = Lun Then
            SStr1 = Sstr
        Else

            Lenblk = Lun - Lenstr
            SStr1 = ""
            For i = 1 To Lenblk
                SStr1 = SStr1 + Space(1)

            Next i
            SStr1 = SStr1 + Sstr
        End If
        FillL = SStr1

    End Function
End Module
