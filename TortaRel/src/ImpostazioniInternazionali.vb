Imports Microsoft.Win32
Imports System.Drawing.Printing
Imports ADODB
Imports System.Management

''' <summary>
''' Reads Windows regional settings through GetLocaleInfo or the current .NET culture. It also keeps
''' this workstation's interface language in the LinguaClient table.
''' </summary>
Module ImpostazioniInternazionali
    'Costanti e funzioni di interfacciamento API per le Impostazioni Internazionali di Windows
    Public Const LOCALE_ITIME = &H23              ' DWORD formato orario : 0 = AM 12-Hour, 1 = 24-Hour format
    Public Const LOCALE_STIMEFORMAT = &H1003      ' string quindi 3 + S_ , formato dell'orario : hh:mm:ss = time format
    Public Const LOCALE_STIME = &H1E              ' string quindi 3 + S_ per ; separatore nella struttura temporale
    Public Const LOCALE_STHOUSAND = &HF           ' string quindi 3 + S_ : separatore delle migliaia, equivalente a S_group
    Public Const LOCALE_SSHORTDATE = &H1F         ' Formato di visualizzazione Breve ; definisce l'ordine e il separatore di giorno/mese/anno
    Public Const LOCALE_SPOSITIVESIGN = &H50      ' string quindi 3 + S_ : positive sign 
    Public Const LOCALE_SNEGATIVESIGN = &H51      ' string quindi 3 + S_ : negative sign 
    Public Const LOCALE_SNATIVELANGNAME = 4       ' locale, name of language, in native language 
    Public Const LOCALE_SNATIVEDIGITS = &H13      ' string quindi 3 + S_ , native equivalent to 0-9     
    Public Const LOCALE_SNATIVECTRYNAME = 8       ' locale, name of country, in native language 
    Public Const LOCALE_SMONTHOUSANDSEP = &H17    ' string quindi 3 + S_ : thousand separator for monetary values
    Public Const LOCALE_SMONTHNAME9 = &H40        ' long month name (September) 
    Public Const LOCALE_SMONTHNAME8 = &H3F        ' long month name (August) 
    Public Const LOCALE_SMONTHNAME7 = &H3E        ' long month name (July) 
    Public Const LOCALE_SMONTHNAME6 = &H3D        ' long month name (June) 
    Public Const LOCALE_SMONTHNAME5 = &H3C        ' long month name (May) 
    Public Const LOCALE_SMONTHNAME4 = &H3B        ' long month name (April) 
    Public Const LOCALE_SMONTHNAME3 = &H3A        ' long month name (March) 
    Public Const LOCALE_SMONTHNAME2 = &H39        ' long month name (February) 
    Public Const LOCALE_SMONTHNAME12 = &H43       ' long month name (December) 
    Public Const LOCALE_SMONTHNAME11 = &H42       ' long month name (November) 
    Public Const LOCALE_SMONTHNAME10 = &H41       ' long month name (October) 
    Public Const LOCALE_SMONTHNAME1 = &H38        ' long month name (January) 
    Public Const LOCALE_SMONGROUPING = &H18       ' string quindi 3 + S_ : monetary decimal groupings. 
    Public Const LOCALE_SMONDECIMALSEP = &H16     ' string quindi 3 + S_ : monetary decimal separator. 
    Public Const LOCALE_SLONGDATE = &H20          ' long date format string
    Public Const LOCALE_SLIST = &HC               ' list item separator 
    Public Const LOCALE_SLANGUAGE = 2             ' English name of language 
    Public Const LOCALE_SINTLSYMBOL = &H15        ' string quindi 3 + S_ : international monetary symbol (as defined by ISO 4217:1992), followed by a separator 
    Public Const LOCALE_SGROUPING = &H10          ' string quindi 3 + S_ , defines the sizes of groups of digits. Each number represents the number of digits in a group 
    Public Const LOCALE_SENGLANGUAGE = &H1001
    Public Const LOCALE_SENGCOUNTRY = &H1002
    Public Const LOCALE_SDECIMAL = &HE             ' string quindi oppure 3 + S_ , decimal separator 
    Public Const LOCALE_SDAYNAME7 = &H30          ' locale, long name of Sunday 
    Public Const LOCALE_SDAYNAME6 = &H2F          ' locale, long name of Saturday 
    Public Const LOCALE_SDAYNAME5 = &H2E          ' locale, long name of Friday 
    Public Const LOCALE_SDAYNAME4 = &H2D          ' locale, long name of Thursday 
    Public Const LOCALE_SDAYNAME3 = &H2C          ' locale, long name of Wednesday 
    Public Const LOCALE_SDAYNAME2 = &H2B          ' locale, long name of Tuesday 
    Public Const LOCALE_SDAYNAME1 = &H2A          ' locale, long name of Monday 
    Public Const LOCALE_SDATE = &H1D              ' string quindi 3 + S_ : date separator
    Public Const LOCALE_SCURRENCY = &H14          ' string quindi 3 + S_ : local monetary symbol 
    Public Const LOCALE_SCOUNTRY = 6              ' English name of country 
    Public Const LOCALE_SABBREVMONTHNAME9 = &H4C  ' locale, abbreviated month name (Sept) 
    Public Const LOCALE_SABBREVMONTHNAME8 = &H4B  ' locale, abbreviated month name (Aug) 
    Public Const LOCALE_SABBREVMONTHNAME7 = &H4A  ' locale, abbreviated month name (Jul) 
    Public Const LOCALE_SABBREVMONTHNAME6 = &H49  ' locale, abbreviated month name (Jun) 
    Public Const LOCALE_SABBREVMONTHNAME5 = &H48  ' locale, abbreviated month name (May) 
    Public Const LOCALE_SABBREVMONTHNAME4 = &H47  ' locale, abbreviated month name (Apr) 
    Public Const LOCALE_SABBREVMONTHNAME3 = &H46  ' locale, abbreviated month name (Mar) 
    Public Const LOCALE_SABBREVMONTHNAME2 = &H45  ' locale, abbreviated month name (Feb) 
    Public Const LOCALE_SABBREVMONTHNAME13 = &H100F ' locale, abbreviated name of 13th month (if exists) 
    Public Const LOCALE_SABBREVMONTHNAME12 = &H4F ' locale, abbreviated name of 12th month 
    Public Const LOCALE_SABBREVMONTHNAME11 = &H4E ' locale, abbreviated name of 11th month 
    Public Const LOCALE_SABBREVMONTHNAME10 = &H4D ' locale, abbreviated name of 10th month 

    Public Const LOCALE_SABBREVMONTHNAME1 = &H44  ' locale, abbreviated month name (Jan) 
    Public Const LOCALE_SABBREVLANGNAME = 3       ' locale, abbreviated name of language 
    Public Const LOCALE_SABBREVDAYNAME7 = &H37    ' locale, abbreviated name of Sunday 
    Public Const LOCALE_SABBREVDAYNAME6 = &H36    ' locale, abbreviated name of Saturday 
    Public Const LOCALE_SABBREVDAYNAME5 = &H35    ' locale, abbreviated name of Friday 
    Public Const LOCALE_SABBREVDAYNAME4 = &H34    ' locale, abbreviated name of Thursday 
    Public Const LOCALE_SABBREVDAYNAME3 = &H33    ' locale, abbreviated name of Wednesday 
    Public Const LOCALE_SABBREVDAYNAME2 = &H32    ' locale, abbreviated name of Tuesday 
    Public Const LOCALE_SABBREVDAYNAME1 = &H31    ' locale, abbreviated name of Monday 
    Public Const LOCALE_SABBREVCTRYNAME = 7       ' locale, abbreviated name of country 
    Public Const LOCALE_S2359 = &H29              ' PM designator in 12-Hour AM/PM format
    Public Const LOCALE_S1159 = &H28              ' AM designator in 12-Hour AM/PM format
    ''' <summary>
    ''' When OR'ed with an LCType, this asks for the locale's system default instead of the user's
    ''' overrides in Control Panel.
    ''' </summary>
    Public Const LOCALE_NOUSEROVERRIDE = &H80000000
    Public Const LOCALE_ITLZERO = &H25            ' DWORD flag to specify leading zeros in time fields: 0 = no leading zeros, 1 = leading zeros 
    Public Const LOCALE_IPOSSYMPRECEDES = 84      ' DWORD flag to indicate if monetary symbol precedes +ve amt: 0 = after, 1 = before 
    Public Const LOCALE_IPOSSIGNPOSN = 82         ' DWORD value for +ve/-ve sign positioning: 0 = () surround, 1 = before +s, 2 = after +s 3 = before +s, 4 = after +s 
    Public Const LOCALE_IPOSSEPBYSPACE = 85       ' DWORD flag to indicate separation of +ve sign from amount: 0 = no space, 1 = space 
    Public Const LOCALE_INEGSYMPRECEDES = 86      ' DWORD flag to indicate if monetary symbol precedes -ve amt: 0 = after, 1 = before 
    Public Const LOCALE_INEGSIGNPOSN = 83         ' DWORD value for -ve sign positioning: 0 = () surround, 1 = before +s, 2 = after +s 3 = before +s, 4 = after +s 
    Public Const LOCALE_INEGSEPBYSPACE = 87       ' DWORD flag to indicate separation of -ve sign from amount: 0 = no space, 1 = space 
    Public Const LOCALE_INEGCURR = &H1C           ' DWORD value for currency negative value format: 0-15 range 
    Public Const LOCALE_IMONLZERO = &H27          ' DWORD flag to specify leading zeros in monetary fields: 0 = no leading zeros, 1 = leading zeros 
    Public Const LOCALE_IMEASURE = &HD            ' DWORD system of measurement: 0 = metric, 1 = US (feet, pounds, etc.) 
    Public Const LOCALE_ILZERO = &H12             ' DWORD value, valori numerici 1 o zero, Scelto nel Pannello di controllo : Opzioni internazionali, "decimal", leading zeros 1 = yes, 0 = no
    Public Const LOCALE_ILDATE = &H22             ' long date format ordering: 0 = month-day-year, 1 = day-month-year, 2 = year-month-day
    Public Const LOCALE_ILANGUAGE = 1             ' DWORD value: language id 
    Public Const LOCALE_IINTLCURRDIGITS = &H1A    ' string value, numerici. International and local currency, definisce il numero dei decimali dei valori monetari 
    Public Const LOCALE_IDIGITS = 17              ' string value, valori numerici
    Public Const LOCALE_IDEFAULTLANGUAGE = 9      ' default language id 
    Public Const LOCALE_IDEFAULTCOUNTRY = 10      ' DWORD value: default country code, based on international phone code, i.e. 1 = US
    Public Const LOCALE_IDEFAULTCODEPAGE = 11     ' string value, default oem code page 
    Public Const LOCALE_IDAYLZERO = &H26          ' DWORD/String, valori numerici Daily number with Leading zeros 
    Public Const LOCALE_IDATE = &H21              ' String numerico o Dword previsto quindi anche il secondo.. Date format ordering, specifies month/day/year order 0 is mm-dd-yy, 1 is dd-mm-yy, and 2 is yy-mm-dd. 
    Public Const LOCALE_ICURRENCY = &H1B          ' string value, valori numerici. Posizione del simbolo valuta rispetto al numero
    Public Const LOCALE_ICURRDIGITS = &H19        ' string value valori numerici. Local monetary symbol and separator information 
    Public Const LOCALE_ICOUNTRY = 5              ' DWORD/String, code string for default country, based on international phone code, i.e. 1 = US
    Public Const LOCALE_ICENTURY = &H24           ' Secolo , 0 definisce secolo con due cifre alla data 1 il secolo è completamente riportato 

    ''' <summary>
    ''' The ANSI alias marshals strings as single-byte text. lpLCData must already hold at least
    ''' cchData characters, because the call fills the caller's buffer.
    ''' </summary>
    Declare Function GetLocaleInfo Lib "kernel32" Alias "GetLocaleInfoA" (ByVal Locale As Integer, ByVal LCType As Integer, ByVal lpLCData As String, ByVal cchData As Integer) As Integer
    Private Declare Function GetUserDefaultLCID Lib "kernel32" Alias "GetUserDefaultLCID" () As Integer

    Public Function SimboloValuta() As String
        Dim TestValore As String = ""
        Dim Ritorno As Integer = 0

        ' The ANSI call writes into the buffer of the string passed in, so the buffer is one
        ' space, matching the length of 1 given as cchData. The return value is not checked.
        TestValore = Space(1)
        Ritorno = GetLocaleInfo(0, LOCALE_SCURRENCY, TestValore, 1)

        SimboloValuta = Replace(TestValore, " ", "")

    End Function

    Public Function SeparatoreMigliaia() As String
        Dim TestValore As String = ""
        Dim Ritorno As Integer = 0

        TestValore = Space(1)
        Ritorno = GetLocaleInfo(0, LOCALE_STHOUSAND, TestValore, 1)
        ' Anything other than "." or "," falls back to "." before the spaces are removed. This
        ' includes a buffer still holding its single space.
        If Not TestValore = "." And Not TestValore = "," Then TestValore = "."

        SeparatoreMigliaia = Replace(TestValore, " ", "")

    End Function

    Public Function SeparatoreDecimale() As String
        Dim TestValore As String = ""
        Dim Ritorno As Integer = 0

        TestValore = Space(1)
        Ritorno = GetLocaleInfo(0, LOCALE_SDECIMAL, TestValore, 1)
        ' Spaces and line breaks are stripped before the check, so a leftover space does not count
        ' as a separator.
        TestValore = Replace(TestValore, " ", "")
        TestValore = Replace(TestValore, vbCrLf, "")

        ' Anything other than "." or "," falls back to ",".
        If Not TestValore = "." And Not TestValore = "," Then TestValore = ","

        SeparatoreDecimale = Replace(TestValore, " ", "")

    End Function

    ''' <summary>
    ''' Scans the first 8 characters of the short date pattern for the first "/", ".", "-" or space.
    ''' For example "yyyy-MM-dd" gives "-" at position 5, and "dd.MM.yyyy" gives "." at position 3.
    ''' If none is found, the result stays "/". Mid past the end returns "", so patterns shorter
    ''' than 8 characters are fine.
    ''' </summary>
    Public Function SeparatoreData() As String
        SeparatoreData = "/"
        Dim FormatoDataInt As String
        Dim I As Integer = 0

        FormatoDataInt = FormatoData()
        For I = 1 To 8
            If Mid(FormatoDataInt, I, 1) = "/" Or Mid(FormatoDataInt, I, 1) = "." Then
                SeparatoreData = Mid(FormatoDataInt, I, 1)
                Exit For
            ElseIf Mid(FormatoDataInt, I, 1) = "-" Then
                SeparatoreData = Mid(FormatoDataInt, I, 1)
                Exit For
            ElseIf Mid(FormatoDataInt, I, 1) = " " Then
                SeparatoreData = Mid(FormatoDataInt, I, 1)
                Exit For
            End If
        Next I

    End Function

    ''' <summary>
    ''' Returns the ShortDatePattern of the thread's current .NET culture, for example "dd/MM/yyyy".
    ''' The preset value is always overwritten.
    ''' </summary>
    Public Function FormatoData() As String
        Dim TestValore As String = "dd/mm/aa"
        Dim formatoDataPattern As System.Globalization.DateTimeFormatInfo = System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat
        Dim FD As String = formatoDataPattern.ShortDatePattern

        TestValore = FD
        FormatoData = TestValore
    End Function

    ''' <summary>
    ''' The preset "." is always overwritten by NumberGroupSeparator of the current culture. This
    ''' comes from .NET, not from GetLocaleInfo as in SeparatoreMigliaia.
    ''' </summary>
    Public Function SeparatoreMigliaiaValuta() As String
        Dim TestValore As String = "."
        Dim separatoreGruppo As System.Globalization.NumberFormatInfo = System.Globalization.CultureInfo.CurrentCulture.NumberFormat
        Dim SG As String = separatoreGruppo.NumberGroupSeparator

        TestValore = SG
        SeparatoreMigliaiaValuta = TestValore
    End Function

    ''' <summary>
    ''' The preset "," is always overwritten by NumberDecimalSeparator of the current culture.
    ''' </summary>
    Public Function SeparatoreDecimaleValuta() As String
        Dim TestValore As String = ","
        Dim separatoreDecimale As System.Globalization.NumberFormatInfo = System.Globalization.CultureInfo.CurrentCulture.NumberFormat
        Dim SD As String = separatoreDecimale.NumberDecimalSeparator

        TestValore = SD
        SeparatoreDecimaleValuta = TestValore
    End Function

    Public Function F_Lingua(Optional ByRef CambiaLingua As String = "") As String
        F_Lingua = "IT"
        ' Only IT, EN, ES, FR and PO are accepted, in any case. Any other code returns "IT" at
        ' once and leaves the stored language untouched.
        If IsNt(CambiaLingua) Then
        Else
            If UCase(CambiaLingua) = "IT" Then
            ElseIf UCase(CambiaLingua) = "EN" Then
            ElseIf UCase(CambiaLingua) = "ES" Then

            ElseIf UCase(CambiaLingua) = "FR" Then
            ElseIf UCase(CambiaLingua) = "PO" Then
            Else
                Exit Function
            End If
        End If
        ' From here any error, from opening the connection or the recordset, jumps to
        ' ErrF_Lingua, which returns "IT" without setting Id_LinguaClient. The table's creation
        ' fails once it exists, and that error is ignored.
        On Error GoTo ErrF_Lingua
        ApriDbSede.Apri_SCTemp()
        On Error Resume Next
        cn_temp.Execute("Create table LinguaClient (id int null, Lingua Nvarchar(2) Null )")
        On Error GoTo ErrF_Lingua
        With rrcd1
            ' The workstation keeps a single row with id 1. A keyset cursor with pessimistic
            ' locking lets the row be edited and updated in place.
            .Open("select * from LinguaClient where id = 1", cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' No row yet means first use on this workstation: insert it with "IT", replaced by the
            ' requested code when one was given.
            If .EOF Then
                .AddNew()
                .Fields("id").Value = 1
                .Fields("lingua").Value = "IT"
                ' The code is stored exactly as passed, so "en" is saved lowercase even though it
                ' was checked with UCase.
                If Not IsNt(CambiaLingua) Then .Fields("lingua").Value = CambiaLingua
                .Update()
                F_Lingua = CStr(.Fields("lingua").Value)
            Else
                If Not IsNt(CambiaLingua) Then
                    .Fields("lingua").Value = CambiaLingua
                    .Update()
                    F_Lingua = CStr(.Fields("lingua").Value)
                Else
                    ' A stored null leaves the result at the "IT" preset from the top of the
                    ' function.
                    If Not IsNt(.Fields("lingua").Value) Then F_Lingua = CStr(.Fields("lingua").Value)
                End If
            End If
            ' rrcd1 is closed here so that the next Open on the same recordset does not fail
            ' because it is already open.
            .Close()
        End With
        ' The shared language id is only updated when the database path finishes without error.
        Id_LinguaClient = F_Lingua
        Exit Function
ErrF_Lingua:
        F_Lingua = "IT"
    End Function
End Module
