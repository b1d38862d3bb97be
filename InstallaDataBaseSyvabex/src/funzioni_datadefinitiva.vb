Module funzioni_datadefinitiva
Function F_DataIvaUltima(ByRef C_Sezionale As Double, ByRef C_Reg As String) As Date
'Variabili in input
'ITERAZIONE
'C_Sezionale -> Codice Sezionale
'C_Reg -> Tipo registro (A-AR-C-V-VD-VR)
'TBLINPUT->"DATARESULT"
'Variabili in output
'F_DataIvaUltima -> Ultima Data Valida per registrare documenti IVA 
'F_DataIvaUltima -> Il Default e' Uguale alla Data Dati Definitiva
Dim Rc1 As New ADODB.Recordset
F_DataIvaUltima = LaDataDef()

On Error Resume Next
If IsNothing.IsNt(C_Sezionale) Then
Exit Function
End If
If IsNothing.IsNt(C_Reg) Then
Exit Function
End If
TblInput = " select * from ivasezionale where id = " & C_Sezionale
Rc1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
If Not Rc1.EOF Then
' A and AR read the same columns, as do V, VR and VD. Any other code keeps the company closing
' date. The "r" column replaces the first value when the comparison below holds. Errors are
' ignored, so a failed read keeps the value set so far.
If C_Reg = "A" Then
F_DataIvaUltima = Rc1.Fields!UltimaDataAcquisti.Value
If CDate(Rc1.Fields!UltimaDataAcquisti.Value) < CDate(Rc1.Fields!UltimaDataAcquistir.Value) Then
F_DataIvaUltima = Rc1.Fields!UltimaDataAcquistir.Value
End If
Else
If C_Reg = "AR" Then
F_DataIvaUltima = Rc1.Fields!UltimaDataAcquisti.Value
If CDate(Rc1.Fields!UltimaDataAcquisti.Value) < CDate(Rc1.Fields!UltimaDataAcquistir.Value) Then
F_DataIvaUltima = Rc1.Fields!UltimaDataAcquistir.Value
End If
Else
If C_Reg = "C" Then
If Not IsNothing.IsNt(Rc1.Fields!UltimaDataCorrispettiviV.Value) Then
F_DataIvaUltima = Rc1.Fields!UltimaDataCorrispettiviV.Value
End If
If CDate(Rc1.Fields!UltimaDataCorrispettiviV.Value) < CDate(Rc1.Fields!UltimaDataCorrispettiviR.Value) Then
F_DataIvaUltima = Rc1.Fields!UltimaDataCorrispettiviR.Value
End If
Else
If C_Reg = "V" Then
F_DataIvaUltima = Rc1.Fields!UltimaDatavendite.Value
If CDate(Rc1.Fields!UltimaDatavendite.Value) < CDate(Rc1.Fields!UltimaDatavenditer.Value) Then
F_DataIvaUltima = Rc1.Fields!UltimaDatavenditer.Value
End If
Else
If C_Reg = "VR" Or C_Reg = "VD" Then
F_DataIvaUltima = Rc1.Fields!UltimaDatavendite.Value
If CDate(Rc1.Fields!UltimaDatavendite.Value) < CDate(Rc1.Fields!UltimaDatavenditer.Value) Then
F_DataIvaUltima = Rc1.Fields!UltimaDatavenditer.Value
End If
End If
End If
End If
End If
End If
End If
Rc1.Close()
Rc1 = Nothing
End Function
Function F_DataIvaDef(ByRef C_Sezionale As Double, ByRef C_Reg As String) As Date
'Variabili in input
'ITERAZIONE
'C_Sezionale -> Codice Sezionale
'C_Reg -> Tipo registro (A-AR-C-V-VD-VR)
'TBLINPUT->"DATARESULT"
'Variabili in output
'F_DataIvaDef -> Ultima Data Valida per registrare documenti IVA 
'F_DataIvaDef -> Il Default e' Uguale alla Data Dati Definitiva
Dim Rc1 As New ADODB.Recordset
F_DataIvaDef = LaDataDef()

On Error Resume Next
If IsNothing.IsNt(C_Sezionale) Then
Exit Function
End If
If IsNothing.IsNt(C_Reg) Then
Exit Function
End If
TblInput = " select * from ivasezionale where id = " & C_Sezionale
Rc1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
If Not Rc1.EOF Then
If C_Reg = "A" Then
F_DataIvaDef = Rc1.Fields!UltimaDataAcquistir.Value
Else
If C_Reg = "AR" Then
F_DataIvaDef = Rc1.Fields!UltimaDataAcquistir.Value
Else
If C_Reg = "C" Then
' An empty "R" date for register C keeps the default.
If Not IsNothing.IsNt(Rc1.Fields!UltimaDataCorrispettiviR.Value) Then
F_DataIvaDef = Rc1.Fields!UltimaDataCorrispettiviR.Value
End If
Else
If C_Reg = "V" Then
F_DataIvaDef = Rc1.Fields!UltimaDatavenditer.Value
Else
If C_Reg = "VR" Or C_Reg = "VD" Then
F_DataIvaDef = Rc1.Fields!UltimaDatavenditer.Value
End If
End If
End If
End If
End If
End If
Rc1.Close()
Rc1 = Nothing
' The register date is never returned earlier than the company closing date.
If F_DataIvaDef < LaDataDef() Then
F_DataIvaDef = LaDataDef()
End If
End Function
Function F_FirstDateYear(ByRef Anno As Double) As Date
'Variabili in input
'Anno -> Anno sul quale calcolare il DatePart Weekday della prima data raccoglitore
'F_FirstDateYear - Ritoranto un valore data che non sia sabato o domenica (primo giorno DW Weekday) e' inserito
'per ricavare le date settimanane del raccoglitore settimanale
Dim DataResult As Date
Dim GiornoSettimana As Integer
If IsNothing.IsNt(Anno) Then
DataResult = DateSerial(Year(Today), 1, 1)
Else
DataResult = DateSerial(CInt(Anno), 1, 1)
' With Sunday as the first day, Saturday is 7. For any other weekday, day 1 - GiornoSettimana
' rolls back into December onto the Saturday before 1 January. For example, a Wednesday gives 4
' and day -3, four days earlier. A missing year skips this shift and returns 1 January of the
' current year.
GiornoSettimana = DatePart(DateInterval.Weekday, DataResult, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
If GiornoSettimana <> 7 Then
DataResult = DateSerial(CInt(Anno), 1, 1 - GiornoSettimana)
End If
End If
F_FirstDateYear = DataResult
End Function
Function F_RegDef(ByRef N_Reg As Double, ByRef C_Sede As Double) As Boolean
'Variabili in input
'N_Reg -> Numero Registrazione
'C_Sede -> Id della Sede della registrazione
'TBLINPUT->"PartitaDoppia"
'Variabili in output
'F_RegDef -> "TRUE o FALSE" true se la registrazione e' Definitiva
Dim Rc1 As New ADODB.Recordset
F_RegDef = False
If IsNothing.IsNt(N_Reg) Then
Exit Function
End If
If IsNothing.IsNt(C_Sede) Then
Exit Function
End If
On Error Resume Next
Rc1.Open("Select * from partitadoppia " & _
" where numerotransazione =" & N_Reg & " and idsede = " & C_Sede, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
' Every row of the transaction is checked, and any single matching test makes the whole
' transaction definitive. Later rows can only set True, never clear it.
Do While Not Rc1.EOF
' A non-empty Correzione marks the posting definitive whatever its dates.
If Not IsNothing.IsNt(Rc1.Fields!Correzione.Value) Then
F_RegDef = True
End If
' Adding one day and testing "<" treats anything on the closing date itself, time part included,
' as closed. A closing date of 31/12 gives a cutoff of 01/01.
If CDate(Rc1.Fields!dataTransazione.Value) < DateSerial(Year(LaDataDef()), Month(LaDataDef()), Day(LaDataDef()) + 1) Then
F_RegDef = True
End If
If CDate(Rc1.Fields!datareport.Value) < DateSerial(Year(LaDataDef()), Month(LaDataDef()), Day(LaDataDef()) + 1) Then
F_RegDef = True
End If
' LaDataDefProgetto returns the empty Date when the project has no closing date. The cutoff then
' falls at the start of year 1, and this test does not match.
If CDate(Rc1.Fields!dataTransazione.Value) < DateSerial(Year(LaDataDefProgetto(Rc1.Fields!idprogettorendiconto.Value)), Month(LaDataDefProgetto(Rc1.Fields!idprogettorendiconto.Value)), Day(LaDataDefProgetto(Rc1.Fields!idprogettorendiconto.Value)) + 1) Then
F_RegDef = True
End If
If CDate(Rc1.Fields!datareport.Value) < DateSerial(Year(LaDataDefProgetto(Rc1.Fields!idprogettorendiconto.Value)), Month(LaDataDefProgetto(Rc1.Fields!idprogettorendiconto.Value)), Day(LaDataDefProgetto(Rc1.Fields!idprogettorendiconto.Value)) + 1) Then
F_RegDef = True
End If
' The branch cutoff applies only to rows of a branch above 1, and only when the session branch is
' not 1.
If Rc1.Fields!idsede.Value > 1 And Id_sedeglobale <> 1 Then
If CDate(Rc1.Fields!dataTransazione.Value) < DateSerial(Year(LaDataDefSede(Rc1.Fields!idsede.Value)), Month(LaDataDefSede(Rc1.Fields!idsede.Value)), Day(LaDataDefSede(Rc1.Fields!idsede.Value)) + 1) Then
F_RegDef = True
End If
End If
Rc1.MoveNext()
Loop
Rc1.Close()
End Function
Function F_ProgrProgetto(ByRef DataInizio As Date, ByRef C_Progetto As Double) As Double
'Variabili in input
'DataInizio -> Data Inizio Periodo
'C_Progetto -> id di 'Progetti' - Codice Progetto
'ITERAZIONE
'TBLINPUT->"LggProgetto"
'Variabili in output
'F_ProgrProgetto - Numero progressivo progetto rispetto alla DataInizio Periodo
'F_ProgrProgetto - Default = 0
Dim Rc1 As New ADODB.Recordset
Dim strsql As String
F_ProgrProgetto = 0
If IsNothing.IsNt(C_Progetto) Then
Exit Function
End If
If IsNothing.IsNt(DataInizio) Then
Exit Function
End If
' Latest progressive number among entries dated before DataInizio. It is 0 when there are none, or
' when the project or date is missing.
strsql = "Select max(progrLgg) as progrLgg from LggProgetto"
strsql = strsql & " where dataLgg <" & StringaData(DataInizio)
strsql = strsql & " and idprogetto = " & C_Progetto
Rc1.Open(strsql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
If Not Rc1.EOF Then
If Not IsNothing.IsNt(Rc1.Fields!ProgrLgg.Value) Then
F_ProgrProgetto = Rc1.Fields!ProgrLgg.Value
End If
End If
Rc1.Close()
End Function
Function LaDataDefSede(ByRef C_Sede As Double) As Date
'Variabili in input
'iterazione
'C_Sede -> id della tabella 'ElencoSedi' - Codice Sede
'TBLINPUT->"ElencoSedi"
'Variabili in output
'LaDataDefSede - Ultima Data Definitiva Registrazioni per singola sede
'LaDataDefSede - e' il maggiore tra ForzaturaMassima, Forzatura sede globale e quella della sede specifica
Dim Rc1 As New ADODB.Recordset
On Error Resume Next
' Branch closing date: the latest of the balance date, the session branch's idDataInvio and, for a
' branch other than 1, that branch's own idDataInvio. Branch 1 takes only the session branch into
' account.
LaDataDefSede = F_DataBilancio()
' Assigning Replace back to a Date turns the date into text, swaps dots for slashes and parses it
' again with the current culture.
LaDataDefSede = Replace(LaDataDefSede, ".", "/")
If IsNothing.IsNt(C_Sede) Then
Exit Function
End If
If C_Sede = 1 Then
Rc1.Open("Select * from elencosedi where idsede = " & Id_sedeglobale, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
If Not Rc1.EOF Then
If Not IsNothing.IsNt(Rc1.Fields!idDataInvio.Value) Then
If CDate(Rc1.Fields!idDataInvio.Value) > LaDataDefSede Then
LaDataDefSede = Rc1.Fields!idDataInvio.Value
End If
End If
End If
Rc1.Close()
Else
LaDataDefSede = Replace(LaDataDefSede, ".", "/")
Rc1.Open("Select * from elencosedi where idsede = " & Id_sedeglobale, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
If Not Rc1.EOF Then
If Not IsNothing.IsNt(Rc1.Fields!idDataInvio.Value) Then
If CDate(Rc1.Fields!idDataInvio.Value) > LaDataDefSede Then
LaDataDefSede = Rc1.Fields!idDataInvio.Value
End If
End If
End If
Rc1.Close()
LaDataDefSede = Replace(LaDataDefSede, ".", "/")
Rc1.Open("Select * from elencosedi where idsede = " & C_Sede, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
If Not Rc1.EOF Then
If Not IsNothing.IsNt(Rc1.Fields!idDataInvio.Value) Then
If CDate(Rc1.Fields!idDataInvio.Value) > LaDataDefSede Then
LaDataDefSede = Rc1.Fields!idDataInvio.Value
End If
End If
End If
Rc1.Close()
LaDataDefSede = Replace(LaDataDefSede, ".", "/")
End If
End Function
''' <summary>
''' Closing date for the whole company. It is the latest of the balance date on project 10000001,
''' the contatorepd date and, when the session branch is not 1, that branch's closing date. Errors
''' are ignored, so a failed read keeps the value reached so far.
''' </summary>
Function LaDataDef() As Date
'Variabili in output
'LaDataDef - Ultima Data Definitiva Registrazioni
'LaDataDef - e' il maggiore tra ForzaturaMassima e Forzatura
Dim Rc1 As New ADODB.Recordset
On Error Resume Next
Rc1.Open("Select * from progetti where id = 10000001", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
If Not Rc1.EOF Then
If IsNothing.IsNt(Rc1.Fields!idDataBilancio.Value) Then
' The text literal is parsed with the current culture, which must read it day first.
LaDataDef = "31/12/1990"
Else
LaDataDef = Rc1.Fields!idDataBilancio.Value
End If
Else
LaDataDef = "31/12/1990"
End If
Rc1.Close()
LaDataDef = Replace(LaDataDef, ".", "/")
Rc1.Open("Select * from contatorepd ", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
If Not Rc1.EOF Then
If Not IsNothing.IsNt(Rc1.Fields!Iddate.Value) Then
If CDate(Rc1.Fields!Iddate.Value) > LaDataDef Then
LaDataDef = Rc1.Fields!Iddate.Value
End If
End If
End If
Rc1.Close()
LaDataDef = Replace(LaDataDef, ".", "/")
If Id_sedeglobale <> 1 Then
' LaDataDefSede starts from F_DataBilancio and not from this function, so the two never call each
' other in a loop. Keep it that way.
If LaDataDefSede(Id_sedeglobale) > LaDataDef Then
LaDataDef = LaDataDefSede(Id_sedeglobale)
End If
End If
LaDataDef = Replace(LaDataDef, ".", "/")
End Function
Function F_DataBilancio() As Date
Dim Rc1 As New ADODB.Recordset
On Error Resume Next
Rc1.Open("Select * from progetti where id = 10000001", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
If Not Rc1.EOF Then
If IsNothing.IsNt(Rc1.Fields!idDataBilancio.Value) Then
F_DataBilancio = "31/12/1990"
Else
F_DataBilancio = Rc1.Fields!idDataBilancio.Value
End If
Else
F_DataBilancio = "31/12/1990"
End If
Rc1.Close()
F_DataBilancio = Replace(F_DataBilancio, ".", "/")
End Function
Function F_DataEsercizio() As Date
On Error Resume Next
' Day after the balance date. DateSerial rolls over, so 31/12 gives 1 January of the next year.
F_DataEsercizio = DateSerial(Year(F_DataBilancio), Month(F_DataBilancio), Day(F_DataBilancio) + 1)
End Function
Function F_DataInterimPrima(ByRef data As Date, ByRef C_Progetto As Double) As Date
'Variabili in input
'Data e' la Data di Report
'C_Progetto - Codice del Progetto
'Variabili in output
'F_DataInterimPrima - Data di Report precedente a quella immessa
'F_DataInterimPrima - Default = "LaDataDefProgetto(C_Progetto)"
Dim Rc1 As New ADODB.Recordset
Dim strsql As String
If IsNothing.IsNt(C_Progetto) Then
Exit Function
End If
If IsDate(data) Then
' The default is the day after the project's closing date. The query replaces it with the latest
' report date strictly before data. With no project, the empty Date value is returned.
F_DataInterimPrima = DateSerial(Year(LaDataDefProgetto(C_Progetto)), _
Month(LaDataDefProgetto(C_Progetto)), Day(LaDataDefProgetto(C_Progetto)) + 1)
strsql = "Select max(iddata) as iddata from datereport"
strsql = strsql & " where"
strsql = strsql & " id = " & C_Progetto
strsql = strsql & " and"
strsql = strsql & " iddata <" & StringaData(data)
Rc1.Open(strsql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
If Not Rc1.EOF Then
If Not IsNothing.IsNt(Rc1.Fields!iddata.Value) Then
F_DataInterimPrima = Rc1.Fields!iddata.Value
End If
End If
Rc1.Close()
F_DataInterimPrima = Replace(F_DataInterimPrima, ".", "/")
End If
End Function
Function LaDataDefProgetto(ByRef C_Progetto As Double) As Date
'Variabili in input
'C_Progetto -> id della tabella 'Progetti' - Codice Progetto
'TBLINPUT->"Progetti"
'Variabili in output
'LaDataDefProgetto - Ultima Data Definitiva Registrazioni per Progetto
'LaDataDefProgetto - Legge la Data Definitiva Progetto
Dim Rc1 As New ADODB.Recordset
If IsNothing.IsNt(C_Progetto) Then
Exit Function
End If
Rc1.Open("Select * from progetti where id = " & C_Progetto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
If Not Rc1.EOF Then
If IsDate(Rc1.Fields!Iddate.Value) Then
LaDataDefProgetto = Rc1.Fields!Iddate.Value
End If
End If
Rc1.Close()
LaDataDefProgetto = Replace(LaDataDefProgetto, ".", "/")
End Function
Function ControllaDate(ByRef data As Date, ByRef data_report As Date, ByRef C_progetto1 As Double, ByRef C_Sede As Double) As Boolean
'Variabili in input
'data -> 'å Data di Registrazione
'data_report -> "SezioneEvidenziaDocumento.TextData.Text" - Data di Emissione
'C_progetto1 -> id della tabella 'progetti'
'C_Sede -> id della tabella 'elencosedi' Codice Sede
'TBLINPUT->"DateReport"
'TBLINPUT->"PartitaDoppia"
'Variabili in output
'ControllaDate()=true se le date passate sono scrivibili
'ControllaDate()=false se le date passate sono immodificabili
'ControllaDate -> Used as "ContRegDopo" at CasualeContabile Module
ControllaDate = True
' The order of checks matters. A session branch other than 1 checks only its own cutoff and
' ignores C_Sede and projects. Branch 1 with C_Sede checks only that branch. Otherwise the company
' date is checked, then project 10000001, then the posting's project, then the report date. "<="
' means the closing date itself is locked.
If IsNothing.IsNt(data) Then ControllaDate = False : Exit Function
If Id_sedeglobale <> 1 Then
If data <= LaDataDefSede(Id_sedeglobale) Then
ControllaDate = False
End If
Else
If Not IsNothing.IsNt(C_Sede) Then
If data <= LaDataDefSede(C_Sede) Then
ControllaDate = False
End If
Else
If DataDefinitivaLeggi(data) = False Then
ControllaDate = False
Else
' Once the company check has passed, a missing report date or project leaves the date writable.
If IsNothing.IsNt(data_report) Then Exit Function
If IsNothing.IsNt(C_progetto1) Then Exit Function
If DataDefinitivaProgetto(data, 10000001) = False Then
ControllaDate = False
Else
'registrazioni progetto
If DataDefinitivaProgetto(data, C_progetto1) = False Then
ControllaDate = False
Else
'datareport
If DataDefinitivaProgetto(data_report, C_progetto1) = False Then
ControllaDate = False
Else
'Fine
End If
End If
End If
End If
End If
End If
End Function
Function ControllaDateNM(ByRef data As Date, ByRef data_report As Date, ByRef C_progetto1 As Double) As Boolean
'Variabili in input
'data -> 'å Data di Registrazione
'data_report -> "SezioneEvidenziaDocumento.TextData.Text" - Data di Emissione
'C_progetto1 -> id della tabella 'progetti'
'TBLINPUT->"DateReport"
'TBLINPUT->"PartitaDoppia"
'Variabili in output
'ControllaDateNM()=true se le date passate sono scrivibili
'ControllaDateNM()=false se le date passate sono immodificabili
'ControllaDateNM -> Used as "ContRegDopo" at CasualeContabile Module
ControllaDateNM = True
If IsNothing.IsNt(data) Then ControllaDateNM = False : Exit Function
' Same rules as ControllaDate, without the per-branch case.
If Id_sedeglobale <> 1 Then
If data <= LaDataDefSede(Id_sedeglobale) Then
ControllaDateNM = False
End If
Else
If DataDefinitivaLeggi(data) = False Then
ControllaDateNM = False
Else
If IsNothing.IsNt(data_report) Then Exit Function
If IsNothing.IsNt(C_progetto1) Then Exit Function
If DataDefinitivaProgetto(data, 10000001) = False Then
ControllaDateNM = False
Else
'registrazioni progetto
If DataDefinitivaProgetto(data, C_progetto1) = False Then
ControllaDateNM = False
Else
'datareport
If DataDefinitivaProgetto(data_report, C_progetto1) = False Then
ControllaDateNM = False
Else
'Fine
End If
End If
End If
End If
End If
End Function
Sub DataInizioElaborazione()
' Sets the shared DataDef. It starts from the contatorepd date or DatMinContab, is raised to the
' project's closing date when that is later, and becomes 31/12/2000 if still empty.
rrcd23.Open("Select * from contatorepd", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
If Not rrcd23.EOF Then
If Not IsNothing.IsNt(rrcd23.Fields!Iddate.Value) Then
DataDef = rrcd23.Fields!Iddate.Value
Else
DataDef = DatMinContab()
End If
Else
DataDef = DatMinContab()
End If
rrcd23.Close()
If IsNothing.IsNt(Id_progetto) Then Exit Sub
rrcd23.Open("Select IdDate from progetti where id = " & Id_progetto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
If Not rrcd23.EOF Then
If Not IsNothing.IsNt(rrcd23.Fields!Iddate.Value) Then
If CDate(rrcd23.Fields!Iddate.Value) > DataDef Then
DataDef = rrcd23.Fields!Iddate.Value
End If
End If
End If
If IsNothing.IsNt(DataDef) Then DataDef = DateSerial(2000, 12, 31)
rrcd23.Close()
DataDef = Replace(DataDef, ".", "/")
End Sub
Function DataStartElaborazione() As String
'Tbloutput-> da formulaori send data
'Variabili in input
'Id_progetto -> id della tabella 'progetti' - Codice Progetto
'TBLINPUT->"Progetti"
'Variabili in output
'DataStartElaborazione defaul=LaDataDef()
'DataStartElaborazione=Ultima data definitiva registrazioni per progetti
Dim SqlStr As String
' CONVERT style 102 is built from the year, month and day numbers, so the text does not depend on
' the client's date format. Without a project this is the company date. With one it is the
' project's own date only, not the later of the two, and DataDef is overwritten.
SqlStr = " CONVERT(DATETIME, '" & Year(LaDataDef()) & "-" & Month(LaDataDef()) & "-" & Day(LaDataDef()) & "', 102)"
If IsNothing.IsNt(Id_progetto) Then Return SqlStr
DataDef = Replace(LaDataDefProgetto(Id_progetto), ".", "/")
SqlStr = " CONVERT(DATETIME, '" & Year(DataDef) & "-" & Month(DataDef) & "-" & Day(DataDef) & "', 102)"
DataStartElaborazione = SqlStr
End Function
Function DataStartElaborazioneCambi() As String
'Tbloutput-> da formulaori send data
'Variabili in input
'Id_progetto -> id della tabella 'progetti' - Codice Progetto
'TBLINPUT->"Progetti"
'Variabili in output
'DataStartElaborazioneCambi defaul=LaDataDef()-1
'DataStartElaborazioneCambi=Ultima data definitiva registrazioni per progetti -1 Giorno
Dim SqlStr As String
SqlStr = ""
' Only the fallback is one day before DatMinContab. A stored contatorepd date is used as it is,
' and a later project date replaces either.
rrcd23.Open("Select * from contatorepd", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
If Not rrcd23.EOF Then
If Not IsNothing.IsNt(rrcd23.Fields!Iddate.Value) Then
DataDef = rrcd23.Fields!Iddate.Value
Else
'data mininma contabile?
DataDef = DateSerial(Year(DatMinContab), Month(DatMinContab), Day(DatMinContab) - 1)
End If
Else
' data mininma contabile? - abbassa classifica 07/03/07
DataDef = DateSerial(Year(DatMinContab), Month(DatMinContab), Day(DatMinContab) - 1)
End If
rrcd23.Close()
SqlStr = " CONVERT(DATETIME, '" & Year(DataDef) & "-" & Month(DataDef) & "-" & Day(DataDef) & "', 102)"
DataDef = Replace(DataDef, ".", "/")
If IsNothing.IsNt(Id_progetto) Then Return SqlStr
rrcd23.Open("Select IdDate from progetti where id = " & Id_progetto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
If Not rrcd23.EOF Then
'ultima data definitiva - abbassa classifica 07/03/07
If Not IsNothing.IsNt(rrcd23.Fields!Iddate.Value) Then
If CDate(rrcd23.Fields!Iddate.Value) > DataDef Then
DataDef = rrcd23.Fields!Iddate.Value
End If
End If
End If
DataDef = Replace(DataDef, ".", "/")
SqlStr = " CONVERT(DATETIME, '" & Year(DataDef) & "-" & Month(DataDef) & "-" & Day(DataDef) & "', 102)"
rrcd23.Close()
DataStartElaborazioneCambi = SqlStr
End Function
Function DataDefinitivaLeggi(ByRef Iddate As Date) As Boolean
'Variabili in input
'Iddate -> Data in esame per la Definitivita
'TBLINPUT->"AppoggioDatacontat"
'Variabili in output
'DataDefinitivaLeggi -- used by "DataDefinitivaLeggiNC" on Module-CurrencyManage 
'DataDefinitivaLeggi -- used by "ControllaDate" and "ControllaDateNM" on Module-FunzioniDataDefinitiva 
DataDefinitivaLeggi = False
' True means the date is still open: there is no contatorepd row, no date in it, or the date is
' later than the stored one. Dates on or before it return False.
If Not IsDate(Iddate) Then Exit Function
' rrcd23 is shared and there is no error handler here, so it must be closed on entry. Every path
' below closes it before leaving.
rrcd23.Open("Select * from contatorepd", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
If rrcd23.EOF Then GoTo no_data_ini
If IsNothing.IsNt(rrcd23.Fields!Iddate.Value) Then GoTo no_data_ini
If Iddate > CDate(rrcd23.Fields!Iddate.Value) Then GoTo no_data_ini
rrcd23.Close()
DataDefinitivaLeggi = False
Exit Function
no_data_ini:
rrcd23.Close()
DataDefinitivaLeggi = True
End Function
Function DataReportDefinitivaProgetto(ByRef Iddate As Date, ByRef idprogetto As Double) As Boolean
'Variabili in input
'Iddate -> "SezioneEvidenziaDocumento.TextData.Text" - Data di Emissione 'å
'idprogetto -> id della Tabella 'progetti' - Codice Progetto
'TBLINPUT->"Progetti"
'Variabili in output
'DataReportDefinitivaProgetto - used by the ControllaDate e ControllaDateNM in Module-FunzioniDataDefinitva
DataReportDefinitivaProgetto = True
If Not IsDate(Iddate) Then Exit Function
' Same test as DataDefinitivaLeggi, against the project's closing date. True when the project or
' its date is missing, or the date is later.
rrcd23.Open("Select IdDate from progetti where id = " & idprogetto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
If rrcd23.EOF Then GoTo no_data_ini
If IsNothing.IsNt(rrcd23.Fields!Iddate.Value) Then GoTo no_data_ini
If Iddate > CDate(rrcd23.Fields!Iddate.Value) Then GoTo no_data_ini
rrcd23.Close()
DataReportDefinitivaProgetto = False
Exit Function
no_data_ini:
rrcd23.Close()
DataReportDefinitivaProgetto = True
End Function
Function DataDefinitivaProgetto(ByRef Iddate As Date, ByRef idprogetto As Double) As Boolean
'Variabili in input
'Iddate -> Data di registrazione 'å
'idprogetto -> id della Tabella 'progetti' - Codice Progetto
'TBLINPUT->"Progetti"
'Variabili in output
'DataDefinitivaProgetto - used by the ControllaDate e ControllaDateNM in Module-FunzioniDataDefinitva
DataDefinitivaProgetto = True
If Not IsDate(Iddate) Then Exit Function
rrcd23.Open("Select IdDate from progetti where id = " & idprogetto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
If rrcd23.EOF Then GoTo no_data_ini
If IsNothing.IsNt(rrcd23.Fields!Iddate.Value) Then GoTo no_data_ini
If Iddate > CDate(rrcd23.Fields!Iddate.Value) Then GoTo no_data_ini
rrcd23.Close()
DataDefinitivaProgetto = False
Exit Function
no_data_ini:
rrcd23.Close()
DataDefinitivaProgetto = True
End Function
Function DataValiditaProgetto(ByRef Iddate As Date, ByRef idprogetto As Double) As Boolean
'Variabili in input
'Iddate -> Data di registrazione
'idprogetto -> id tabella 'progetti' - Codice Progetto
'TBLINPUT->"Progetti"
'Vriabili in output
DataValiditaProgetto = True
If Not IsDate(Iddate) Then Exit Function
rrcd23.Open("Select IdDate,IdDateStart,IdDateProroga from progetti where id = " & idprogetto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
If rrcd23.EOF Then GoTo no_data_ini
If IsNothing.IsNt(rrcd23.Fields!Iddate.Value) Then GoTo no_data_ini
' True when the date is after the closing date and strictly inside the start..extension range. It
' is also True when the date falls exactly on the start or the extension date, even if that is on
' or before the closing date.
If Iddate > CDate(rrcd23.Fields!Iddate.Value) And Iddate > CDate(rrcd23.Fields!iddatestart.Value) And Iddate < CDate(rrcd23.Fields!IdDateProroga.Value) Then GoTo no_data_ini
If Iddate = CDate(rrcd23.Fields!iddatestart.Value) Or Iddate = CDate(rrcd23.Fields!IdDateProroga.Value) Then GoTo no_data_ini
' Before returning False, DataFineReport is set to the bound the date crossed. A date inside the
' range but not after the closing date leaves it unchanged.
If Iddate < CDate(rrcd23.Fields!iddatestart.Value) Then
DataFineReport = rrcd23.Fields!iddatestart.Value
End If
If Iddate > CDate(rrcd23.Fields!IdDateProroga.Value) Then
DataFineReport = rrcd23.Fields!IdDateProroga.Value
End If
rrcd23.Close()
DataValiditaProgetto = False
Exit Function
no_data_ini:
rrcd23.Close()
DataValiditaProgetto = True
End Function
Sub Periodi_Progetto(ByRef idprogetto As Double, ByRef DataInizioPeriodo As Date, ByRef DataFinePeriodo As Date, ByRef PeriodoInizio As Double, ByRef PeriodoFine As Double)
'Variabili in input
'idprogetto -> id della tabella 'progetti' - Codice Progetto
'DataInizioPeriodo -> Data Inizio Periodo Selezionata
'DataFinePeriodo -> Data Fine Periodo Sezionata
'PeriodoInizio - ITERAZIONE
'PeriodoFine - ITERAZIONE
'TBLOUTPUT->"DateReport"
'TBLINPUT->"Progetti"
'Variabili in output
'Periodi_Progetto --Legge nella procedura SpostaPeriodoRaccoglitoriReport
Dim StartIddata As Date
Dim FineIddata As String
Dim Rc As New ADODB.Recordset
Dim Rc1 As New ADODB.Recordset
If IsNothing.IsNt(idprogetto) Then
Exit Sub
End If
TblInput = "select * from Progetti where id = " & idprogetto
Rc.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
Do While Not Rc.EOF
If Rc.Fields!id.Value = idprogetto Then
Exit Do
End If
Rc.MoveNext()
Loop
' The period starts at the project start, or at its closing date when one is set.
DataInizioPeriodo = Rc.Fields!iddatestart.Value
StartIddata = Rc.Fields!iddatestart.Value
If Not IsNothing.IsNt(Rc.Fields!Iddate.Value) Then
DataInizioPeriodo = Rc.Fields!Iddate.Value
StartIddata = Rc.Fields!Iddate.Value
End If
' The upper bound is the day after the extension date, or the day after DataFinePeriodo when that
' is earlier, so "<" keeps reports on the end date. FineIddata holds this as text, and CDate
' parses it back with the current culture.
FineIddata = DateSerial(Year(CDate(Rc.Fields!IdDateProroga.Value)), Month(CDate(Rc.Fields!IdDateProroga.Value)), Day(CDate(Rc.Fields!IdDateProroga.Value)) + 1)
If DataFinePeriodo < Rc.Fields!IdDateProroga.Value Then
FineIddata = DateSerial(Year(DataFinePeriodo), Month(DataFinePeriodo), Day(DataFinePeriodo) + 1)
End If

TblOutput = "SELECT ID, IdData, KindOfReport"

TblOutput = TblOutput & " FROM DateReport"

TblOutput = TblOutput & " WHERE id = "

TblOutput = TblOutput & idprogetto

TblOutput = TblOutput & " And IdData < "

TblOutput = TblOutput & "CONVERT(DATETIME, '" & Year(CDate(FineIddata)) & "-" & Month(CDate(FineIddata)) & "-" & Day(CDate(FineIddata)) & "', 102)"

TblOutput = TblOutput & " and KindOfReport = "

TblOutput = TblOutput & "'Report'"

TblOutput = TblOutput & " Order by iddata"
Rc1.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
' PeriodoFine ends as the number of Report dates up to the bound. PeriodoInizio ends as 1 plus
' those before StartIddata, which is the position of the first one on or after it.
' DataInizioPeriodo ends on the last Report date found, if any.
PeriodoInizio = 1
PeriodoFine = 0
Do While Rc1.EOF = False
If Rc1.Fields!iddata.Value < StartIddata Then
PeriodoInizio = PeriodoInizio + 1
End If
PeriodoFine = PeriodoFine + 1
DataInizioPeriodo = Rc1.Fields!iddata.Value
Rc1.MoveNext()
Loop
Rc1.Close()
Rc.Close()
End Sub
Function DatMinContab() As Date
'Variabili in input
'----
'TBLINPUT->"PartitaDoppia"
'Variabili in output
'DatMinContab - Data di Registrazione maggiore della Ultima Data Def (LaDataDef())
'DatMinContab - Default = decodificato "31/12/1981
Dim Rc1 As New ADODB.Recordset
DatMinContab = DateSerial(1981, 12, 31)
With Rc1
' The earliest posting date is used only when it is after the company closing date; otherwise the
' result is 31/12/1981.
.Open("select min(datatransazione) as iddate from partitadoppia", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
If Not .EOF Then
If Not IsNothing.IsNt(.Fields!Iddate.Value) Then
If CDate(.Fields!Iddate.Value) > LaDataDef() Then
DatMinContab = .Fields!Iddate.Value
End If
End If
End If
.Close()
End With
Rc1 = Nothing
End Function
Function F_DataInizioContab(ByRef DataI As Date) As Date
'Variabili in input
'DataI - Data Inizio Periodo "SelectDate.TextInizioData.Text"
'Variabili in output
'F_DataInizioContab - Data di Registrazione maggiore della Data Inizio Periodo ed uguale al Conto Apertura (Bilancio 2014)
'F_DataInizioContab - Default = decodificato "1/1/1981
'F_DataInizioContab - Used as "InizioData" at "CalcolaBilanci"
Dim Rc1 As New ADODB.Recordset
Dim Ssql As String
F_DataInizioContab = DateSerial(1981, 1, 1)
With Rc1
' Latest posting on the opening account before DataI, or on any date when DataI is missing. The
' result is 1/1/1981 when there is none.
Ssql = "select max(datatransazione) as iddate from partitadoppia"
Ssql = Ssql & " where "
Ssql = Ssql & "  (idconto =" & Id_contoApertura & " )"
If Not IsNothing.IsNt(DataI) Then
Ssql = Ssql & " and (datatransazione <" & MinoreStringaData(DataI) & " )"
End If
.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
If Not .EOF Then
If Not IsNothing.IsNt(.Fields!Iddate.Value) Then
F_DataInizioContab = .Fields!Iddate.Value
End If
End If
.Close()
End With
Rc1 = Nothing
End Function
Function DataDefinitivaLeggiNC(ByRef Iddate As Date) As Boolean
'Variabili in input
'Iddate - Data in esame
'TBLINPUT->"AppoggioDatacontat"
'Variabili in output
'DataDefinitivaLeggiNC -- used by "CheckDateNR" and "ControllaDateNR" on Modulo-CurrencyManage
If Not IsDate(Iddate) Then Exit Function
On Error Resume Next
rrcd23.Open("Select * from contatorepd", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
If rrcd23.EOF Then GoTo no_data_ini
If Iddate > CDate(rrcd23.Fields!Iddate.Value) Then GoTo no_data_ini
rrcd23.Close()
DataDefinitivaLeggiNC = False
Exit Function
no_data_ini:
rrcd23.Close()
DataDefinitivaLeggiNC = True
End Function
End Module
