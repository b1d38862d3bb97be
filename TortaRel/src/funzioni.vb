' Helpers for an accounting application that read and update tables through the shared ADO
' connection cn, open Access reports and run date checks. Several functions reuse module-wide
' recordsets (rrcd1, rrcd22) and text fields (TblInput, sSin), so each opens and closes its
' recordset within one call and must not be nested inside another user of the same recordset.
' ElaborazioniBilanci and ElaborazioniBilanciChiudi form a pair that marks a named computation as
' running and then clears it. DataDefinitivaProgettoLeggi relies on DataDefinitivaLeggiNC to
' reject transaction dates that fall inside a closed period.
Imports Microsoft.Win32
Imports ADODB
Imports ADODB.CursorTypeEnum
Imports ADODB.LockTypeEnum
Module funzioni
    '*** settembre 2011
    Dim verofalso As Boolean
    Public oAccess As System.Windows.Forms.Application
    Dim sqll As String
    ''' <summary>
    ''' Holds the SQL text built by Conto_Collegato and Progetto_Collegato; each call overwrites it.
    ''' </summary>
    Dim sSin As String
    '   versione per conti vellalor
    Public V_vellalor As Boolean

    ''' <summary>
    ''' Returns 1 January of the year after the balance date, so a balance date in year N gives 1
    ''' January of N+1.
    ''' </summary>
    Public Function F_DataEsercizio() As Date
        Dim Rs As New ADODB.Recordset
        On Error Resume Next
        F_DataEsercizio = DateSerial(Year(F_DataBilancio) + 1, 1, 1)
    End Function
    ''' <summary>
    ''' Reads the balance date from the project row with id 10000001. It falls back to a fixed date
    ''' when the row is missing or IsNt rejects the value, and errors are ignored.
    ''' </summary>
    Public Function F_DataBilancio() As Date
        Dim Rs As New ADODB.Recordset
        On Error Resume Next
        Rs.Open("Select IdDataBilancio from progetti where id = 10000001", cn, adOpenKeyset, adLockPessimistic)
        If Rs.EOF = False Then
            F_DataBilancio = Rs(0).Value
            If IsNt(F_DataBilancio) Then
                F_DataBilancio = CDate("31/12/2018")
            End If
        Else
            F_DataBilancio = CDate("31/12/2018")
        End If
        Rs.Close()
        ' The date is turned into text with dots replaced by slashes, and that text is converted
        ' back to Date on assignment.
        F_DataBilancio = Replace(CStr(F_DataBilancio), ".", "/")
    End Function
    ''' <summary>
    ''' Left-pads the rounded integer with Car up to Len characters: N=42, Len=5, Car="0" gives
    ''' "00042". When the number has more digits than Len, one pad character is still kept, so
    ''' N=123456 with Len=3 gives "0123456".
    ''' </summary>
    Function FormatIntZero(ByVal N As Double, ByVal Len As Integer, ByVal Car As String) As String
        Dim N1 As String = Car
        If Not IsNumeric(N) Then

        Else
            Dim N2 As Integer = 0
            Dim N3 As String = ""
            Dim N4 As Integer = 0

            For i = 0 To Len - 1
                N3 = N3 & Car
            Next

            ' CInt rounds to the nearest integer, so the fractional part of N is dropped before
            ' the digits are counted.
            N2 = CInt(N)

            Select Case N2
                Case Is < 10
                    N4 = 1
                Case Is < 100
                    N4 = 2
                Case Is < 1000
                    N4 = 3
                Case Is < 10000
                    N4 = 4
                Case Is < 100000
                    N4 = 5
                Case Is < 1000000
                    N4 = 6
                Case Else
                    N4 = CStr(N2).Length
            End Select

            If N4 > Len Then
                N4 = Len - 1
            End If
            N3 = Left(N3, Len - N4) & N2
            N1 = N3
        End If

        FormatIntZero = N1

    End Function

    Public Function F_vellalor() As Boolean
        ' Reuses the shared rrcd1 recordset, so it must be closed when this is called. Because of
        ' On Error Resume Next, any failure leaves the result False.
        Dim rs As ADODB.Recordset = rrcd1
        F_vellalor = False
        On Error Resume Next

        rs.Open("select * from Datiazienda", cn, adOpenKeyset, adLockPessimistic)
        If rs.EOF = False Then

            ' When ModuloFattura is empty, it is set once from whether the company name contains
            ' "vellalor" in any case. The result is stored, so later calls just read the flag.
            If IsDBNull(rs!ModuloFattura.Value) Or IsNt(rs!ModuloFattura.Value) Then
                rs!ModuloFattura.Value = False
                If (LCase(rs!Nome.Value) Like "*vellalor*") Then
                    rs!ModuloFattura.Value = True
                End If
                rs.Update()
            End If
            F_vellalor = rs!ModuloFattura.Value
        End If
        rs.Close()
        rs = Nothing
    End Function

    ''' <summary>
    ''' Returns IdGruppoCoge of the given account, or 0 when no row matches.
    ''' </summary>
    Public Function Conto_Collegato(ByRef Conto) As Double
        Dim rs As ADODB.Recordset = New ADODB.Recordset
        Conto_Collegato = 0
        sSin = "SELECT  * From conti where IdConto =" & Conto
        On Error GoTo eliminaRec
        rs.Open((sSin), cn, adOpenKeyset, adLockPessimistic)
        If rs.EOF = False Then
            Conto_Collegato = rs!IdGruppoCoge.Value
        End If
        rs.Close()
        Exit Function
' Shows the error and resumes at the statement after the one that failed, so the function still
' returns whatever value it had reached.
eliminaRec:
        MsgBox(Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Returns the project id linked to the account, or 0 when IsNt rejects the account or no row
    ''' matches.
    ''' </summary>
    Public Function Progetto_Collegato(ByRef Conto) As Double
        Dim rs As ADODB.Recordset = New ADODB.Recordset
        Progetto_Collegato = 0
        If IsNt(Conto) Then
            Exit Function
        End If
        Progetto_Collegato = 0
        sSin = "SELECT  * From conti where IdConto =" & Conto
        rs.Open((sSin), cn, adOpenKeyset, adLockPessimistic)
        If rs.EOF = False Then
            rs.MoveFirst()
            Progetto_Collegato = rs!idprogetto.Value
        End If
        rs.Close()
    End Function


    ''' <summary>
    ''' Returns True when the Contatore counter for 'Sede Amministrativa' is non-zero. A counter of
    ''' 1 becomes -1, which converts to True. A missing row is created, and an empty counter is
    ''' stored, as 0, which gives False.
    ''' </summary>
    Function UsaSedeAmm() As Boolean
        Dim rs As New ADODB.Recordset
        UsaSedeAmm = False
        rs.Open("select * from datiGenerali where descrizione ='Sede Amministrativa'", cn, adOpenKeyset, adLockPessimistic)
        If rs.EOF Then
            rs.AddNew()
            rs!Descrizione.Value = "Sede Amministrativa"
            rs!Contatore.Value = 0
            UsaSedeAmm = rs!Contatore.Value * (-1)
            rs.Update()
        Else
            If IsNt(rs!Contatore.Value) Then
                rs!Contatore.Value = 0
                rs.Update()
            End If
            UsaSedeAmm = rs!Contatore.Value * (-1)
        End If
        rs.Close()

    End Function
    ''' <summary>
    ''' True only when the current project Id_progetto has a row whose InfoEuro value passes IsNt as
    ''' present.
    ''' </summary>
    Function progettoInforEuro() As Boolean

        progettoInforEuro = False
        If IsNt(Id_progetto) Then
            Exit Function
        End If

        sql = " select infoeuro from progetti where id = " & Id_progetto
        Dim rs As New ADODB.Recordset
        rs.Open(sql, cn, adOpenKeyset, adLockPessimistic)
        If rs.EOF = False AndAlso IsNt(rs("InfoEuro").Value) = False Then
            progettoInforEuro = True
        End If
        rs.Close()
    End Function

    ''' <summary>
    ''' Returns the project's seat, falling back to Id_sedeglobale when IsNt rejects the project. It
    ''' returns 0 when the project row is absent.
    ''' </summary>
    Public Function Sede_progetto(ByRef C_Progetto) As Double
        Sede_progetto = 0
        If IsNt(C_Progetto) Then
            Sede_progetto = Id_sedeglobale
        Else
            TblInput = "select idsede from progetti where id = " & C_Progetto
            rrcd22.Open(TblInput, cn, adOpenKeyset, adLockPessimistic)
            If rrcd22.EOF = False Then
                Sede_progetto = rrcd22("idsede").Value
            End If
            rrcd22.Close()
        End If
    End Function
    ''' <summary>
    ''' Acts as a run flag for the named computation. It returns True when the caller must stop,
    ''' either because the row is already marked in progress or because the user declines to replace
    ''' the previous run. Otherwise it records today's date and the user and sets incorso, and it
    ''' returns False.
    ''' </summary>
    Public Function ElaborazioniBilanci(ByRef Stringa As String) As Boolean
        Dim UNus As String
        ElaborazioniBilanci = False
        TblInput = " select * from ElaborazioniBilanci"
        TblInput = TblInput & " where nome = '" & Replace(Stringa, "'", "''") & "'"
        ' Quotes in the name are doubled so the name can sit inside the SQL literal.
        rrcd22.Open(TblInput, cn, adOpenKeyset, adLockPessimistic)

        If rrcd22.EOF Then
            rrcd22.AddNew()
            rrcd22!Nome.Value = Stringa

        Else
            rrcd22.MoveFirst()
        End If
        If rrcd22!incorso.Value = True Then
            MsgBox("Computing still running")
            ElaborazioniBilanci = True
            rrcd22.Close()
            Exit Function
        Else
            If Not IsNt(rrcd22!NomeUtente.Value) Then
                If MsgBox(S_AskRimpiazzo(), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then
                    ElaborazioniBilanci = True
                    rrcd22.Close()
                    Exit Function
                End If
            End If

            ' *** modifica marzo 2010 Nome utente di rete
            Dim ana, ana1 As String
            ana = Space$(255)
            ana1 = ""
            ' The network user name is written into the 255-character buffer, and the text up to
            ' the first Chr(0) is kept. A non-empty UserName takes its place.
            WNetGetUserA(ana1, ana, 255)
            UNus = Left(ana, InStr(ana, Chr(0)) - 1)
            If IsNt(UserName) = False Then
                UNus = UserName
            End If

            rrcd22!iddata.Value = FormatDateTime(Today(), vbShortDate)
            rrcd22!NomeUtente.Value = Trim(UNus)
            rrcd22!incorso.Value = True
            rrcd22.Update()
            rrcd22.Close()
        End If
    End Function


    ''' <summary>
    ''' Clears the incorso flag set by ElaborazioniBilanci. It expects the row to exist, so it
    ''' belongs after a successful ElaborazioniBilanci call for the same name.
    ''' </summary>
    Public Sub ElaborazioniBilanciChiudi(ByRef Stringa As String)
        TblInput = " select * from ElaborazioniBilanci"
        TblInput = TblInput & " where nome = '" & Replace(Stringa, "'", "''") & "'"
        rrcd22.Open(TblInput, cn, adOpenKeyset, adLockPessimistic)

        rrcd22.MoveFirst()
        rrcd22!incorso.Value = False
        rrcd22.Update()
        rrcd22.Close()
    End Sub
    Public Function ComparaCampi() As Boolean
        ' in questa funzione controllo se i campi presenti in rrcd0 sono uguali ai campi presenti in rrcd1

        '   22 01 07        confronto due rowset

        ComparaCampi = False
        ' Compares the fields of rrcd0 and rrcd1 by position, so both recordsets need the same
        ' column order. The result is True as soon as one pair of values differs.
        For i = 0 To rrcd0.Fields.Count - 1
            If rrcd0.Fields(i).Value <> rrcd1.Fields(i).Value Then
                ComparaCampi = True
                Exit Function
            End If
        Next

    End Function
    ''' <summary>
    ''' Takes the date in the third column of contatorepd, or today when the table is empty. The
    ''' transaction date must be strictly later than that date; an equal date is rejected with a
    ''' message.
    ''' </summary>
    Public Function Controlla_data_contatorepd(ByRef dataTransazione As Date) As Boolean
        Dim Data_ok As Date
        Dim rs As ADODB.Recordset = New ADODB.Recordset
        Controlla_data_contatorepd = False
        rs.Open("select * from contatorepd", cn, adOpenKeyset, adLockPessimistic)
        If rs.EOF = False Then
            Data_ok = rs.Fields(2).Value
        Else
            Data_ok = Date.Today
        End If
        rs.Close()
        If DateTime.Compare(dataTransazione, Data_ok) > 0 Then
            Controlla_data_contatorepd = True
        Else
            MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
            Controlla_data_contatorepd = False
        End If
    End Function
    ''' <summary>
    ''' The report is always opened in preview view.
    ''' </summary>
    Public Sub AccessReport(ByRef FileMDB As String, ByRef NomeReport As String, ByRef Modalità As Short)

        ' crea una istanza di  un oggetto Access.Appplicaction

        Dim oAccess As Microsoft.Office.Interop.Access.Application
        Dim RepDoc As Microsoft.Office.Interop.Access.Report
        ' Early-bound creation is tried first with errors ignored. The late-bound CreateObject
        ' call is used only when that fails and leaves the object as Nothing.
        On Error Resume Next
        oAccess = New Microsoft.Office.Interop.Access.Application
        On Error GoTo eliminaRec

        If oAccess Is Nothing Then
            oAccess = CreateObject("Access.Application")
        End If
        oAccess.OpenCurrentDatabase(FileMDB)
        oAccess.Visible = True 'vedi il file .
        oAccess.DoCmd.OpenReport(NomeReport, Microsoft.Office.Interop.Access.AcView.acViewPreview)

        oAccess.DoCmd.Maximize()
        RepDoc = oAccess.Screen.ActiveReport
        RepDoc.Visible = True 'vedi il file .
        Exit Sub

eliminaRec:
        MsgBox(Err.Description)
    End Sub
    ''' <summary>
    ''' Same as AccessReport, except that Modalità is passed as the view in which the report opens.
    ''' </summary>
    Public Sub AccessReportFatture(ByRef FileMDB As String, ByRef NomeReport As String, ByRef Modalità As Short)

        ' crea una istanza di  un oggetto Access.Appplicaction

        Dim oAccess As Microsoft.Office.Interop.Access.Application
        Dim RepDoc As Microsoft.Office.Interop.Access.Report
        On Error Resume Next
        oAccess = New Microsoft.Office.Interop.Access.Application
        On Error GoTo eliminaRec

        If oAccess Is Nothing Then
            oAccess = CreateObject("Access.Application")
        End If
        oAccess.OpenCurrentDatabase(FileMDB)
        oAccess.Visible = True 'vedi il file .
        oAccess.DoCmd.OpenReport(NomeReport, Modalità)

        oAccess.DoCmd.Maximize()
        RepDoc = oAccess.Screen.ActiveReport
        RepDoc.Visible = True 'vedi il file .
        Exit Sub

eliminaRec:
        MsgBox(Err.Description)
    End Sub
    ''' <summary>
    ''' Checks every PartitaDoppia row of transaction N_transizione at the given seat. Each
    ''' transaction date must pass DataDefinitivaLeggiNC and be later than the project's iddate.
    ''' Each datareport, when present, must also be later than that iddate. The function returns
    ''' True when N_transizione is not numeric, and False when no rows exist or when any check
    ''' fails.
    ''' </summary>
    Public Function DataDefinitivaProgettoLeggi(ByRef C_Sede As Short) As Boolean
        Dim rr As ADODB.Recordset
        Dim rr1 As ADODB.Recordset
        Dim IdDate As Date
        DataDefinitivaProgettoLeggi = True
        If Not IsNumeric(N_transizione) Then
            Exit Function
        End If
        TblInput = "Select * from PartitaDoppia where PartitaDoppia.NumeroTransazione = "
        TblInput = TblInput & N_transizione
        TblInput = TblInput & " and PartitaDoppia.idsede = "
        TblInput = TblInput & C_Sede
        rr = New ADODB.Recordset
        rr.Open(TblInput, cn, adOpenKeyset, adLockPessimistic)
        If rr.EOF Then
            DataDefinitivaProgettoLeggi = False
            rr.Close()
            Exit Function
        End If
        ' rr1 is reopened for each row, so every path through the loop closes it, at prossimo or
        ' before an exit.
        rr1 = New ADODB.Recordset

        While rr.EOF = False
            IdDate = rr.Fields("dataTransazione").Value
            If Not IsDate(IdDate) Then
                GoTo leggi
            End If
            If DataDefinitivaLeggiNC(IdDate) = False Then
                MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
                rr.Close()
                DataDefinitivaProgettoLeggi = False
                Exit Function
            End If

            TblInput3 = "Select * from Progetti where id = "
            TblInput3 = TblInput3 & rr.Fields("idprogetto").Value
            rr1.Open(TblInput3, cn, adOpenKeyset, adLockPessimistic)
            If rr1.EOF Then
                MsgBox(S_MancaProgetto(), MsgBoxStyle.Exclamation)
                verofalso = False
                rr1.Close()
                rr.Close()
                DataDefinitivaProgettoLeggi = False
                Exit Function
            End If
            'prendi la data definitiva del progetto
            If IsNt(rr1.Fields("iddate").Value) Then
                GoTo leggi
            End If
            IdDate = rr1.Fields("iddate").Value
            If DateTime.Compare(rr.Fields("dataTransazione").Value, rr1.Fields("iddate").Value) > 0 Then
                GoTo leggi
            End If
            MsgBox(rr1.Fields("id").Value & rr1.Fields("Description").Value & vbCrLf & S_WrongDate(), MsgBoxStyle.Critical)
            verofalso = False
            rr1.Close()
            rr.Close()
            DataDefinitivaProgettoLeggi = False
            Exit Function

' Reached when the project has no iddate or the transaction date is later. If there is no iddate,
' IsDate fails and the row passes.
leggi:
            If IsDate(rr1.Fields("iddate").Value) Then
                If Not IsDate(rr.Fields("datareport").Value) Then
                    GoTo prossimo
                End If
                If DateTime.Compare(rr.Fields("datareport").Value, rr1.Fields("iddate").Value) > 0 Then
                    GoTo prossimo
                End If
                MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
                rr1.Close()
                rr.Close()
                DataDefinitivaProgettoLeggi = False
                Exit Function
            End If
prossimo:
            rr1.Close()
            rr.MoveNext()
        End While
        rr.Close()
        DataDefinitivaProgettoLeggi = True
    End Function
    ''' <summary>
    ''' Returns False when the date is not later than contatorepd.iddate and also not later than
    ''' ultimadatalgg. It also returns False when iddate is empty. When the date is not later than
    ''' iddate but ultimadatalgg is empty, it falls through to True. Errors are ignored.
    ''' </summary>
    Public Function DataDefinitivaLeggiNC(ByRef iddate As Date) As Boolean
        Dim rsd As New ADODB.Recordset
        DataDefinitivaLeggiNC = False

        If Not IsDate(iddate) Then
            DataDefinitivaLeggiNC = False
            Exit Function
        End If
        '   legge da contatorepd (25 08)    DATADEFINITIVALEGGI

        On Error Resume Next
        rsd.Open("Select * from contatorepd", cn, adOpenDynamic, adLockOptimistic)
        If IsNt(rsd!iddate.Value) Then
            rsd.Close()
            Exit Function
        End If

        If rsd.EOF = False Then
            If iddate <= rsd!iddate.Value Then
                ' potrebbe essere nella data di registro definitivo
            Else
                GoTo Goauto
            End If
        Else
            GoTo Goauto
        End If

        If IsNt(rsd!ultimadatalgg.Value) = False Then
            If iddate <= rsd!ultimadatalgg.Value Then
                DataDefinitivaLeggiNC = False
                rsd.Close()
                Exit Function
            Else
                GoTo Goauto
            End If
        End If

Goauto:

        DataDefinitivaLeggiNC = True
        rsd.Close()
    End Function
    ''' <summary>
    ''' Doubles single quotes for use in SQL literals. The argument is passed ByRef, so the caller's
    ''' string is changed as well.
    ''' </summary>
    Public Function Controlla_dati(ByRef Stringa_dato As String) As String
        Stringa_dato = Replace(Stringa_dato, "'", "''")
        Controlla_dati = Stringa_dato
    End Function
    ''' <summary>
    ''' Returns the left offset that centres the form: a monitor width of 1280 and a form width of
    ''' 1024 give 128. Because the monitor width is passed ByRef, the caller's variable ends up
    ''' holding that offset. Equal widths and a form wider than the monitor both return 0.
    ''' </summary>
    Public Function Centra_maschera(ByRef Larghezza_monitor As Double, ByRef Larghezza_maschera As Double) As Double
        'larghezza monitor 1024 1280
        'Larghezza_maschera 6330
        If Larghezza_monitor < Larghezza_maschera Then
            Centra_maschera = 0
        ElseIf Larghezza_monitor > Larghezza_maschera Then
            Larghezza_monitor = Larghezza_monitor - Larghezza_maschera
            Larghezza_monitor = Larghezza_monitor / 2
            Centra_maschera = Larghezza_monitor
        Else
            Exit Function
        End If

    End Function
    ''' <summary>
    ''' Formatta_data works on a copy, so the caller's value changes only when the result is valid.
    ''' </summary>
    Public Sub FormatData(ByRef Valore As String, ByRef valida As Boolean)
        Dim valore1 As String
        valore1 = Valore
        Formatta_data(valore1, valida)
        If valida Then
            Valore = valore1
        End If
    End Sub
    ''' <summary>
    ''' Stores the description with its quotes doubled, through the shared Stringa and
    ''' EseguiSqlComm. Errors are ignored.
    ''' </summary>
    Public Sub Inserisci_Descrizione(ByRef Descrizione As String)
        On Error Resume Next
        Stringa = "INSERT into descrizione (description) values('" & Replace(Descrizione, "'", "''") & "')"
        EseguiSqlComm(Stringa)
    End Sub


End Module
