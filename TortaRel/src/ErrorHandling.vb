' Hands out sequential numbers from counter tables and normalises amount strings. The counters are
' per-year commitment counters for suppliers and customers, the single prima nota counter in
' contatorepd, the per-register VAT counters in ivasezionale, and the per-year debit-note counter
' in contatoreND. Each counter routine opens a keyset recordset with pessimistic locking on the
' shared connection cn. If the row is missing it adds one, then increments the counter, saves it
' and returns the new value, usually through a ByRef argument. Most routines share the
' module-level recordset rrcd30, so it must be closed when they start. Their On Error handlers
' close it and restart from the opening label.
Option Strict Off
Option Explicit On


Module ErrorHandling
    ''' <summary>
    ''' Returns the next supplier commitment number for the year of data. For example, a 2024 date
    ''' whose row holds Contatore 41 is saved and returned as 42. The first call in a year creates
    ''' the row and returns 1. When IsNothing.IsNt reports data, the function returns 0 without
    ''' touching the table. There is no error handler, so database errors reach the caller.
    ''' </summary>
    Public Function ContatoreImpegnoF(ByRef data As Date) As Integer
        Dim rsErrore As ADODB.Recordset
        Dim numErrore As Integer = 0
        If IsNothing.IsNt(data) Then Exit Function
        sql = " select * "
        sql = sql & vbCrLf & " from FornitoriImpegniContatore"
        sql = sql & vbCrLf & " where Anno =" & CStr(Year(data))
        rsErrore = New ADODB.Recordset
        rsErrore.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' EOF means no counter row exists yet for this year, so one is added with Contatore 0. The
        ' shared increment below then turns that 0 into 1.
        If rsErrore.EOF = True Then
            rsErrore.AddNew()
            rsErrore.Fields("Anno").Value = Year(data)
            rsErrore.Fields("Contatore").Value = 0
        End If
        ' Both the new row and an existing row pass through this single increment. The pessimistic
        ' lock holds the row from this read until Update.
        rsErrore.Fields("Contatore").Value = rsErrore.Fields("Contatore").Value + 1
        numErrore = rsErrore.Fields("Contatore").Value
        rsErrore.Update()
        rsErrore.Close()
        rsErrore = Nothing
        Return numErrore


    End Function
    ''' <summary>
    ''' Does the same job as ContatoreImpegnoF, but on ClientiImpegniContatore, giving customers
    ''' their own per-year sequence. Changes to one routine usually need the same change in the
    ''' other.
    ''' </summary>
    Public Function ContatoreImpegnoC(ByRef data As Date) As Integer
        Dim rsErrore As ADODB.Recordset
        Dim numErrore As Integer = 0
        If IsNothing.IsNt(data) Then Exit Function
        sql = " select * "
        sql = sql & vbCrLf & " from ClientiImpegniContatore"
        sql = sql & vbCrLf & " where Anno =" & CStr(Year(data))
        rsErrore = New ADODB.Recordset
        rsErrore.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rsErrore.EOF = True Then
            rsErrore.AddNew()
            rsErrore.Fields("Anno").Value = Year(data)
            rsErrore.Fields("Contatore").Value = 0
        End If
        rsErrore.Fields("Contatore").Value = rsErrore.Fields("Contatore").Value + 1
        numErrore = rsErrore.Fields("Contatore").Value
        rsErrore.Update()
        rsErrore.Close()
        rsErrore = Nothing
        Return numErrore
    End Function
    ''' <summary>
    ''' Rewrites importo in place, turning a thousands separator near the end into the decimal
    ''' separator. For example, with thousands separator "." and decimal ",": "1.234" fails the 6-
    ''' and 5-character checks, matches ".234" in the 4-character check and becomes "1,234".
    ''' </summary>
    Public Sub ControllaVirgola(ByRef importo As String)

        Dim info As System.Globalization.NumberFormatInfo
        Dim Separatoredecimale As String

        If IsNothing.IsNt(importo) Then Exit Sub

        info = System.Globalization.CultureInfo.CurrentCulture.NumberFormat
        Separatoredecimale = info.NumberDecimalSeparator


        ' This prefix test uses the current culture's NumberDecimalSeparator. The replacements
        ' below use the ImpostazioniInternazionali values, so the two sets of separators can
        ' differ. For example, ",5" becomes "0,5" when the culture uses ",".
        If Left(importo, 1) = Separatoredecimale Then importo = "0" + importo
        ' The checks run from the widest position to the narrowest. Each one tests the string as
        ' already changed by the previous checks, so more than one separator can be converted.
        If Len(importo) >= 6 AndAlso Mid(Right(importo, 6), 1, 1) = ImpostazioniInternazionali.SeparatoreMigliaiaValuta Then importo = Mid(importo, 1, Len(importo) - 6) + ImpostazioniInternazionali.SeparatoreDecimaleValuta() + Right(importo, 5)
        If Len(importo) >= 5 AndAlso Mid(Right(importo, 5), 1, 1) = ImpostazioniInternazionali.SeparatoreMigliaiaValuta Then importo = Mid(importo, 1, Len(importo) - 5) + ImpostazioniInternazionali.SeparatoreDecimaleValuta() + Right(importo, 4)
        If Len(importo) >= 4 AndAlso Mid(Right(importo, 4), 1, 1) = ImpostazioniInternazionali.SeparatoreMigliaiaValuta Then importo = Mid(importo, 1, Len(importo) - 4) + ImpostazioniInternazionali.SeparatoreDecimaleValuta() + Right(importo, 3)
        If Len(importo) >= 3 AndAlso Mid(Right(importo, 3), 1, 1) = ImpostazioniInternazionali.SeparatoreMigliaiaValuta Then importo = Mid(importo, 1, Len(importo) - 3) + ImpostazioniInternazionali.SeparatoreDecimaleValuta() + Right(importo, 2)
        If Len(importo) >= 2 AndAlso Mid(Right(importo, 2), 1, 1) = ImpostazioniInternazionali.SeparatoreMigliaiaValuta Then importo = Mid(importo, 1, Len(importo) - 2) + ImpostazioniInternazionali.SeparatoreDecimaleValuta() + Right(importo, 1)

    End Sub
    ''' <summary>
    ''' Works like ControllaVirgola with one more check at the seventh character from the end. A
    ''' separator followed by up to six digits is therefore also turned into the decimal separator.
    ''' </summary>
    Public Sub ControllaVirgolaSei(ByRef importo As String)

        Dim info As System.Globalization.NumberFormatInfo
        Dim Separatoredecimale As String

        If IsNothing.IsNt(importo) Then Exit Sub
        info = System.Globalization.CultureInfo.CurrentCulture.NumberFormat
        Separatoredecimale = info.NumberDecimalSeparator
        If Left(importo, 1) = Separatoredecimale Then importo = "0" + importo
        If Len(importo) >= 7 AndAlso Mid(Right(importo, 7), 1, 1) = ImpostazioniInternazionali.SeparatoreMigliaiaValuta Then importo = Mid(importo, 1, Len(importo) - 7) + ImpostazioniInternazionali.SeparatoreDecimaleValuta() + Right(importo, 6)
        If Len(importo) >= 6 AndAlso Mid(Right(importo, 6), 1, 1) = ImpostazioniInternazionali.SeparatoreMigliaiaValuta Then importo = Mid(importo, 1, Len(importo) - 6) + ImpostazioniInternazionali.SeparatoreDecimaleValuta() + Right(importo, 5)
        If Len(importo) >= 5 AndAlso Mid(Right(importo, 5), 1, 1) = ImpostazioniInternazionali.SeparatoreMigliaiaValuta Then importo = Mid(importo, 1, Len(importo) - 5) + ImpostazioniInternazionali.SeparatoreDecimaleValuta() + Right(importo, 4)
        If Len(importo) >= 4 AndAlso Mid(Right(importo, 4), 1, 1) = ImpostazioniInternazionali.SeparatoreMigliaiaValuta Then importo = Mid(importo, 1, Len(importo) - 4) + ImpostazioniInternazionali.SeparatoreDecimaleValuta() + Right(importo, 3)
        If Len(importo) >= 3 AndAlso Mid(Right(importo, 3), 1, 1) = ImpostazioniInternazionali.SeparatoreMigliaiaValuta Then importo = Mid(importo, 1, Len(importo) - 3) + ImpostazioniInternazionali.SeparatoreDecimaleValuta() + Right(importo, 2)
        If Len(importo) >= 2 AndAlso Mid(Right(importo, 2), 1, 1) = ImpostazioniInternazionali.SeparatoreMigliaiaValuta Then importo = Mid(importo, 1, Len(importo) - 2) + ImpostazioniInternazionali.SeparatoreDecimaleValuta() + Right(importo, 1)


    End Sub


    ''' <summary>
    ''' Increments the counter in the first contatorepd row, creating the row with defaults if the
    ''' table is empty, and returns it in Nr_Contatore. It repeats until the counter exceeds
    ''' F_MAxPn, then shows the number in a message box.
    ''' </summary>
    Public Sub AggiornaProgressivoPrimaNotaBP(ByRef Nr_Contatore As Double)

        On Error GoTo Errori
' L1 is the restart point for both error retries and counter catch-up. Clearing Err lets the
' Select below tell a clean pass (Err.Number 0) from an error.
L1:     Err.Clear()
        rrcd30.Open("select * from contatorepd", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd30.EOF = True Then
            rrcd30.AddNew()

            With rrcd30
                .Fields("Contatore").Value = 0
                ' The dates are set to 31 December two years before the current year. For example,
                ' running in 2025 stores 31/12/2023.
                .Fields("iddate").Value = DateSerial(Year(Today) - 2, 12, 31)
                .Fields("Descrizione").Value = "Contatore Prima Nota"
                .Fields("idDatainvio").Value = DateSerial(Year(Today) - 2, 12, 31)
                .Fields("UltimaPaginaLgg").Value = 0
                .Fields("UltimoProgrLgg").Value = 0
                .Fields("TotaleDare").Value = 0
                .Fields("TotaleAvere").Value = 0
                .Fields("ultimadatalgg").Value = DateSerial(Year(Today) - 2, 12, 31)
                .Fields("IdDataRiepilogativo").Value = DateSerial(Year(Today) - 2, 12, 31)


            End With

            rrcd30.Fields("Contatore").Value = rrcd30.Fields("Contatore").Value + 1
            rrcd30.Update()
        Else
            rrcd30.MoveFirst()
            rrcd30.Fields("Contatore").Value = rrcd30.Fields("Contatore").Value + 1
            rrcd30.Update()
        End If

' Errori is reached both by falling through after a successful Update and by the On Error jump, so
' the Select on Err.Number decides which path applies.
Errori:
        Select Case Err.Number
            Case 0
                ' The value is read after Update, and the recordset is closed before any GoTo L1
                ' so that rrcd30 can be reopened.
                Nr_Contatore = rrcd30.Fields("Contatore").Value
                rrcd30.Close()

                If IsNothing.IsNt(Nr_Contatore) Then GoTo L1
                ' Each pass adds one until the counter passes the highest numerotransazione for
                ' the current sede. For example, with counter 10 and a maximum of 12, the routine
                ' loops at 11 and 12 and stops at 13.
                If Nr_Contatore < F_MAxPn() + 1 Then GoTo L1

                MsgBox(S_InfoRcdNr() & Nr_Contatore)

            ' For codes 3260, 3197, 3218 and any other error, the shared recordset is closed and
            ' the whole open-increment-update sequence restarts at L1. Case Else first shows the
            ' error.
            Case 3260 'errore di aggiornamento
                rrcd30.Close()
                Resume L1
            Case 3197
                rrcd30.Close()
                Resume L1
            Case 3218
                rrcd30.Close()
                Resume L1
            Case Else

                MsgBox(Err.Number & " " & Err.Description & " Modifica Record  " & Nr_Contatore)


                rrcd30.Close()
                Resume L1
        End Select

    End Sub
    ''' <summary>
    ''' Returns the highest numerotransazione in partitadoppia for Id_sedeglobale. It returns 0 when
    ''' IsNothing.IsNt reports the sede or when the maximum comes back null, for example when no
    ''' rows match.
    ''' </summary>
    Private Function F_MAxPn() As Double
        Dim rs As ADODB.Recordset
        F_MAxPn = 0
        If IsNothing.IsNt(Id_sedeglobale) Then Exit Function
        rs = New ADODB.Recordset
        rs.Open("Select max(numerotransazione) as massimo from partitadoppia where idsede = " & CStr(Id_sedeglobale), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If rs.EOF = False Then
            If IsNothing.IsNt(rs.Fields("Massimo").Value) = False Then F_MAxPn = rs.Fields("Massimo").Value
        End If
        rs.Close()
        rs = Nothing
    End Function
    ''' <summary>
    ''' Does the same as AggiornaProgressivoPrimaNotaBP, including the catch-up loop against
    ''' F_MAxPn, but shows no message with the final number.
    ''' </summary>
    Public Sub AggiornaProgressivoPrimaNota(ByRef Nr_Contatore As Double)

        On Error GoTo Errori
L1:     Err.Clear()
        rrcd30.Open("select * from contatorepd", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd30.EOF = True Then
            rrcd30.AddNew()

            With rrcd30
                .Fields("Contatore").Value = 0
                .Fields("iddate").Value = DateSerial(Year(Today) - 2, 12, 31)
                .Fields("Descrizione").Value = "Contatore Prima Nota"
                .Fields("idDatainvio").Value = DateSerial(Year(Today) - 2, 12, 31)
                .Fields("UltimaPaginaLgg").Value = 0
                .Fields("UltimoProgrLgg").Value = 0
                .Fields("TotaleDare").Value = 0
                .Fields("TotaleAvere").Value = 0
                .Fields("ultimadatalgg").Value = DateSerial(Year(Today) - 2, 12, 31)
                .Fields("IdDataRiepilogativo").Value = DateSerial(Year(Today) - 2, 12, 31)


            End With

            rrcd30.Fields("Contatore").Value = rrcd30.Fields("Contatore").Value + 1
            rrcd30.Update()
        Else
            rrcd30.MoveFirst()
            rrcd30.Fields("Contatore").Value = rrcd30.Fields("Contatore").Value + 1
            rrcd30.Update()
        End If

Errori:
        Select Case Err.Number
            Case 0
                Nr_Contatore = rrcd30.Fields("Contatore").Value
                rrcd30.Close()

                If IsNothing.IsNt(Nr_Contatore) Then GoTo L1
                If Nr_Contatore < F_MAxPn() + 1 Then GoTo L1
            Case 3260 'errore di aggiornamento
                rrcd30.Close()
                Resume L1
            Case 3197
                rrcd30.Close()
                Resume L1
            Case 3218
                rrcd30.Close()
                Resume L1
            Case Else

                MsgBox(Err.Number & " " & Err.Description & " Modifica Record  " & Nr_Contatore)


                rrcd30.Close()
                Resume L1
        End Select

    End Sub

    ''' <summary>
    ''' Increments one column of the ivasezionale row with id Sezionale_Iva, chosen by tipoiva,
    ''' returns it in Nr_Contatore and shows it. A uses ultimaFatturaAcquisti, AR uses
    ''' Ultimaresoacquisti, VR uses Ultimaresivendite, C uses UltimoCorrispVendite, and V or VD use
    ''' ultimaFatturavendite. A missing row or an unlisted tipoiva leaves Nr_Contatore unchanged.
    ''' </summary>
    Public Sub AggiornaProgressivoIva(ByRef Sezionale_Iva As Double, ByRef tipoiva As String, ByRef Nr_Contatore As Double)
        On Error GoTo Errori
        If IsNothing.IsNt(Sezionale_Iva) Then Exit Sub
L0:     Err.Clear()
        TblInput = " select * from ivasezionale where id = " & CStr(Sezionale_Iva)
        rrcd30.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd30.EOF = False Then
            rrcd30.MoveFirst()
            If tipoiva = "A" Then 'acquisiti
                rrcd30.Fields("ultimaFatturaAcquisti").Value = rrcd30.Fields("ultimaFatturaAcquisti").Value + 1
                Nr_Contatore = rrcd30.Fields("ultimaFatturaAcquisti").Value
                ' When Nome_Azienda is "fondazione", the invoice and return columns are kept equal
                ' so that both draw from one sequence. For example, ultimaFatturaAcquisti 7
                ' becomes 8 and Ultimaresoacquisti is set to 8, so the next AR call gives 9.
                If LCase(Nome_Azienda) = "fondazione" Then
                    rrcd30.Fields("Ultimaresoacquisti").Value = Nr_Contatore
                End If
                MsgBox(S_InfoFatturaNr() & Nr_Contatore)
            End If
            If tipoiva = "AR" Then 'acquisiti reso
                rrcd30.Fields("Ultimaresoacquisti").Value = rrcd30.Fields("Ultimaresoacquisti").Value + 1
                Nr_Contatore = rrcd30.Fields("Ultimaresoacquisti").Value
                If LCase(Nome_Azienda) = "fondazione" Then
                    rrcd30.Fields("ultimaFatturaAcquisti").Value = Nr_Contatore
                End If
                MsgBox(S_InfoAccreditoNr() & Nr_Contatore)
            End If
            If tipoiva = "VR" Then 'venduto reso
                rrcd30.Fields("Ultimaresivendite").Value = rrcd30.Fields("Ultimaresivendite").Value + 1
                Nr_Contatore = rrcd30.Fields("Ultimaresivendite").Value
                If LCase(Nome_Azienda) = "fondazione" Then
                    rrcd30.Fields("ultimaFatturavendite").Value = Nr_Contatore
                End If
                MsgBox(S_InfoAccreditoNr() & Nr_Contatore)
            End If
            If tipoiva = "C" Then
                ' Only the C case treats a null counter as 0 before incrementing.
                If IsNothing.IsNt(rrcd30.Fields("UltimoCorrispVendite").Value) Then rrcd30.Fields("UltimoCorrispVendite").Value = 0
                rrcd30.Fields("UltimoCorrispVendite").Value = rrcd30.Fields("UltimoCorrispVendite").Value + 1
                Nr_Contatore = rrcd30.Fields("UltimoCorrispVendite").Value
                MsgBox("Corrispettivo Nr.  " & CStr(Nr_Contatore))

            End If
            If tipoiva = "VD" Or tipoiva = "V" Then 'venduto
                rrcd30.Fields("ultimaFatturavendite").Value = rrcd30.Fields("ultimaFatturavendite").Value + 1
                Nr_Contatore = rrcd30.Fields("ultimaFatturavendite").Value
                If LCase(Nome_Azienda) = "fondazione" Then
                    rrcd30.Fields("Ultimaresivendite").Value = Nr_Contatore
                End If
                MsgBox(S_InfoFatturaNr() & Nr_Contatore)
            End If
            ' Update runs for any tipoiva, even when no column matched.
            rrcd30.Update()

        End If
        ' After a clean pass, execution falls into Errori with Err.Number 0, and Case 0 does
        ' nothing.
        rrcd30.Close()

Errori:
        Select Case Err.Number
            Case 0
            Case 3260 'errore di aggiornamento
                rrcd30.Close()
                Resume L0
            Case 3197 'errore di aggiornamento
                rrcd30.Close()
                Resume L0
            Case 3218 'errore di aggiornamento
                rrcd30.Close()
                Resume L0
            Case Else

                MsgBox(Err.Number & " " & Err.Description & " Modifica Record  " & Nr_Contatore)

                rrcd30.Close()
                Resume L0
        End Select
    End Sub

    ''' <summary>
    ''' Works like AggiornaProgressivoPrimaNota, but reads the value and closes rrcd30 before the
    ''' Errori label. The Case 0 branch therefore only runs the null check and the F_MAxPn catch-up.
    ''' </summary>
    Public Sub AggiornaProgressivoPrimaNotaserie(ByRef Nr_Contatore As Double)
        On Error GoTo Errori
L1:     Err.Clear()
        rrcd30.Open("select * from contatorepd", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd30.EOF = True Then
            rrcd30.AddNew()

            With rrcd30
                .Fields("Contatore").Value = 0
                .Fields("iddate").Value = DateSerial(Year(Today) - 2, 12, 31)
                .Fields("Descrizione").Value = "Contatore Prima Nota"
                .Fields("idDatainvio").Value = DateSerial(Year(Today) - 2, 12, 31)
                .Fields("UltimaPaginaLgg").Value = 0
                .Fields("UltimoProgrLgg").Value = 0
                .Fields("TotaleDare").Value = 0
                .Fields("TotaleAvere").Value = 0
                .Fields("ultimadatalgg").Value = DateSerial(Year(Today) - 2, 12, 31)
                .Fields("IdDataRiepilogativo").Value = DateSerial(Year(Today) - 2, 12, 31)


            End With

            rrcd30.Fields("Contatore").Value = rrcd30.Fields("Contatore").Value + 1
            rrcd30.Update()
        Else
            rrcd30.MoveFirst()
            rrcd30.Fields("Contatore").Value = rrcd30.Fields("Contatore").Value + 1
            rrcd30.Update()
        End If
        Nr_Contatore = rrcd30.Fields("Contatore").Value
        rrcd30.Close()

Errori:
        Select Case Err.Number
            Case 0
                ' rrcd30 is already closed here, so GoTo L1 can reopen it and increment again.
                If IsNothing.IsNt(Nr_Contatore) Then GoTo L1
                If Nr_Contatore < F_MAxPn() + 1 Then GoTo L1

            Case 3260 'errore di aggiornamento
                rrcd30.Close()
                Resume L1
            Case 3197
                rrcd30.Close()
                Resume L1
            Case 3218
                rrcd30.Close()
                Resume L1
            Case Else

                MsgBox(Err.Number & " " & Err.Description & " Modifica Record  " & Nr_Contatore)
                rrcd30.Close()
                Resume L1
        End Select

    End Sub
    ''' <summary>
    ''' Returns True and moves DataNota up to iddate when DataNota falls before the iddate stored
    ''' for its year in contatoreND. For example, with iddate 15/03 and DataNota 10/03 it returns
    ''' True and sets DataNota to 15/03. If the year has no row, one is created with Contatore 0 and
    ''' the function returns False.
    ''' </summary>
    Public Function ControllaDataNotaDebito(ByRef DataNota As Date) As Boolean

        On Error GoTo Errori
        ControllaDataNotaDebito = False
L0:     Err.Clear()
        rrcd30.Open("select * from contatoreND where anno =" & CStr(Year(DataNota)), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd30.EOF = True Then
            rrcd30.AddNew()
            rrcd30.Fields("Anno").Value = Year(DataNota)
            rrcd30.Fields("Contatore").Value = 0
            rrcd30.Fields("Descrizione").Value = "Note di Debito"
            rrcd30.Update()
        Else
            rrcd30.MoveFirst()
            ' iddate is only compared when it is set. A new row or a null date leaves the result
            ' False.
            If IsNothing.IsNt(rrcd30.Fields("iddate").Value) = False Then
                If DataNota < CDate(rrcd30.Fields("iddate").Value) Then
                    ControllaDataNotaDebito = True
                    DataNota = rrcd30.Fields("iddate").Value
                    rrcd30.Close()
                    Exit Function
                End If
            End If

        End If
        rrcd30.Close()
        ' Exit Function keeps the success path out of Errori. The error cases close the shared
        ' recordset and retry from L0.
        Exit Function
Errori:
        Select Case Err.Number
            Case 0
            Case 3260 'errore di aggiornamento
                rrcd30.Close()
                Resume L0
            Case 3197
                rrcd30.Close()
                Resume L0
            Case 3218
                rrcd30.Close()
                Resume L0
            Case Else

                MsgBox(Err.Number & " " & Err.Description & " Modifica Record  ")

                rrcd30.Close()
                Resume L0
        End Select

    End Function
    ''' <summary>
    ''' Increments the contatoreND counter for the year of DataNota, returns it in Nr_Contatore and
    ''' keeps iddate at the latest note date used. For example, with Contatore 4 and iddate 20/05, a
    ''' DataNota of 18/05 gives 5 and leaves iddate unchanged, while 22/05 gives 5 and moves iddate
    ''' to 22/05.
    ''' </summary>
    Public Sub AggiornaProgressivoNotaDebito(ByRef Nr_Contatore As Double, ByRef DataNota As Date)

        On Error GoTo Errori
L0:     Err.Clear()
        rrcd30.Open("select * from contatoreND where anno =" & CStr(Year(DataNota)), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd30.EOF = True Then
            rrcd30.AddNew()
            rrcd30.Fields("Anno").Value = Year(DataNota)
            ' The new row is not saved here. The single Update below saves it with Contatore
            ' already raised to 1.
            rrcd30.Fields("Contatore").Value = 0
            rrcd30.Fields("Descrizione").Value = "Note di Debito"
        Else
            rrcd30.MoveFirst()
        End If
        rrcd30.Fields("Contatore").Value = rrcd30.Fields("Contatore").Value + 1
        Nr_Contatore = rrcd30.Fields("Contatore").Value

        ' A null iddate is filled with DataNota first, so the CDate comparison below always has a
        ' date to convert.
        If IsNothing.IsNt(rrcd30.Fields("iddate").Value) = True Then
            rrcd30.Fields("iddate").Value = DataNota
        End If
        If DataNota > CDate(rrcd30.Fields("iddate").Value) Then
            rrcd30.Fields("iddate").Value = DataNota
        End If
        rrcd30.Update()
        rrcd30.Close()
        ' Exit Sub keeps the success path out of Errori. Errors close rrcd30 and restart from L0,
        ' so the counter is read again from the table.
        Exit Sub
Errori:
        Select Case Err.Number
            Case 0
            Case 3260 'errore di aggiornamento
                rrcd30.Close()
                Resume L0
            Case 3197
                rrcd30.Close()
                Resume L0
            Case 3218
                rrcd30.Close()
                Resume L0
            Case Else

                MsgBox(Err.Number & " " & Err.Description & " Modifica Record  " & Nr_Contatore)

                rrcd30.Close()
                Resume L0
        End Select
    End Sub

End Module
