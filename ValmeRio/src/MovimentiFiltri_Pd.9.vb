' Builds SQL condition fragments for a movements filter form, each function reading form controls
' and shared values and returning a string for the caller to append. The date functions look for
' "where" in sqlTemp to decide between opening a clause with " where " and continuing one with "
' and ". They use Check2 to pick the document date column P.datatransazione or the registration
' date column P.DataReport. Their bounds come from DataInizio, DataFine, C_DataEsercizio,
' F_DataEsercizio() or C_DataBilancio, depending on which dates are filled. FiltraIntroiti and
' FiltraValuDisp instead return parenthesised account conditions with no leading keyword. Because
' the date functions read sqlTemp, it has to hold the query being built before they are called.
Partial Friend Class MovimentiFiltri_Pd
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns an OR list of P.idConto tests for the donor, local donor and income accounts read
    ''' from Funzioni_leggi_conto_fornitori, skipping any id for which IsNt is true.
    ''' </summary>
    Private Function FiltraIntroiti() As String
        Dim RisultatoFiltra As String
        Dim ContoCreditidonor As Double
        Dim ContoCreditidonorloco As Double
        Dim ContoCreditiIntroiti As Double

        ContoCreditidonor = Funzioni_leggi_conto_fornitori.Id_ContoCreditiDonor
        ContoCreditidonorloco = Funzioni_leggi_conto_fornitori.Id_ContoCreditiDonorLoco

        ContoCreditiIntroiti = Funzioni_leggi_conto_fornitori.Id_ContoIntroiti()

        ' Seeding with 1=0 lets every account append " OR ..." the same way, and gives "( 1=0 )",
        ' matching no row, when all three ids are skipped. Example: with ids 10 and 20 kept and
        ' the third skipped, the result is "( 1=0 OR P.idConto=10 OR P.idConto=20 )" spread over
        ' CRLF-separated lines.
        RisultatoFiltra = "( 1=0"

        If Not IsNt(ContoCreditidonor) Then
            RisultatoFiltra = RisultatoFiltra & vbCrLf & " OR P.idConto=" & ContoCreditidonor
        End If

        If Not IsNt(ContoCreditidonorloco) Then
            RisultatoFiltra = RisultatoFiltra & vbCrLf & " OR P.idConto=" & ContoCreditidonorloco
        End If

        If Not IsNt(ContoCreditiIntroiti) Then
            RisultatoFiltra = RisultatoFiltra & vbCrLf & " OR P.idConto=" & ContoCreditiIntroiti
        End If

        ' The closing parenthesis keeps the OR chain grouped when the caller joins it with AND to
        ' other conditions, since AND binds tighter than OR in SQL.
        RisultatoFiltra = RisultatoFiltra & vbCrLf & ")"

        FiltraIntroiti = RisultatoFiltra

    End Function

    ''' <summary>
    ''' Returns an equality test on the group of the account F_ContoInvii. It falls back to the
    ''' group code preset in idG when no row is found or the group is null.
    ''' </summary>
    Private Function FiltraValuDisp() As String
        Dim RisultatoFiltra As String
        Dim Condizione As String
        Dim idG As String = "C.II.5.01.3"
        ' ML refers to rrcd20, which this function opens, reads once and closes before building
        ' the condition.
        Dim ML As ADODB.Recordset = rrcd20

        ' An error shows its description in a message box, and execution resumes at the statement
        ' after the failing one, so the function still goes on to its return.
        On Error GoTo gestioneerrori

        ML.Open("SELECT idGruppi AS C from Conti Where idConto=" & Funzioni_leggi_conto_fornitori.F_ContoInvii, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If Not ML.EOF Then
            If Not IsDBNull(ML.Fields("C").Value) Then
                idG = ML.Fields("C").Value
            End If
        End If

        ML.Close()
        ML = Nothing

        ' Doubling single quotes keeps a group code containing ' from ending the SQL string
        ' literal early.
        idG = Replace(idG, "'", "''")

        If Me.Check15.CheckState = CheckState.Checked _
            Or Not IsNt(C_tipo) Or Me.CheckBox5.CheckState = CheckState.Checked _
            Or Me.CheckBox6.CheckState = CheckState.Checked Or Me.CheckBox7.CheckState = CheckState.Checked Then
            Condizione = "( C.idGruppi='" & idG & "')"
        End If

        ' The final alias depends on Check15 alone: checked gives C.idGruppi, unchecked gives
        ' G.idGruppi. The caller's query must therefore expose whichever alias is chosen.
        If Me.Check15.CheckState = CheckState.Checked And Me.CheckPdC.CheckState = CheckState.Checked Then
            Condizione = "( C.idGruppi='" & idG & "')"
        Else
            If Me.Check15.CheckState = CheckState.Checked Then
                Condizione = "( C.idGruppi='" & idG & "')"
            Else
                Condizione = "( G.idGruppi='" & idG & "')"
            End If
        End If
        RisultatoFiltra = Condizione

        FiltraValuDisp = RisultatoFiltra

        Exit Function
gestioneerrori:
        MsgBox(Err.Description)
        Resume Next

    End Function

    ''' <summary>
    ''' Builds a balance-sheet date condition whose lower bound is C_DataEsercizio, or the first day
    ''' of the entered start date's year when that date is earlier.
    ''' </summary>
    Private Function F_FiltraDateSaldiPatrimoniali() As String
        Dim Risultato As String
        Dim InizioNelCaso As Date
        Risultato = ""

        InizioNelCaso = C_DataEsercizio
        ' DataInizio.Text is compared with a Date, so the text is converted to a date first. A
        ' start date earlier than C_DataEsercizio moves the lower bound to the first day of the
        ' start date's year. A later or equal start date leaves C_DataEsercizio in place.
        If Not IsNt(DataInizio.Text) AndAlso DataInizio.Text < InizioNelCaso Then
            InizioNelCaso = DateSerial(Year(DataInizio.Text), 1, 1)
        End If

        If Not IsNt(DataFine.Text) Then

            Dim InStrS As Integer
            ' If sqlTemp already contains "where", the fragment continues that clause with " and
            ' "; otherwise it opens one.
            InStrS = InStr(1, sqlTemp, "where")
            If InStrS Then
                Risultato = Risultato & vbCrLf & " and "
            Else
                Risultato = Risultato & vbCrLf & " where "
            End If

            If Check2.CheckState = CheckState.Checked Then
                'data documento (fatture) P.datatransazione
                Risultato = Risultato & vbCrLf & " P.datatransazione "
            Else
                'data registrazione P.DataReport
                Risultato = Risultato & vbCrLf & " P.DataReport "
            End If

            ' With an end date, the range runs inclusively from the computed lower bound to
            ' DataFine; the entered start date itself is never used as the bound.
            Risultato = Risultato & vbCrLf & " between " & StringaData(InizioNelCaso)

            Risultato = Risultato & vbCrLf & " and " & StringaData(CDate(DataFine.Text))
        Else

            Dim InStrS As Integer
            InStrS = InStr(1, sqlTemp, "where")
            If InStrS Then
                Risultato = Risultato & vbCrLf & " and "
            Else
                Risultato = Risultato & vbCrLf & " where "
            End If

            If Check2.CheckState = CheckState.Checked Then
                'data documento (fatture) P.datatransazione
                Risultato = Risultato & vbCrLf & " P.datatransazione "
            Else
                'data registrazione P.DataReport
                Risultato = Risultato & vbCrLf & " P.DataReport "
            End If

            ' Without an end date, the condition is open-ended through MaggioreStringaData on the
            ' lower bound, so both branches return a non-empty fragment.
            Risultato = Risultato & vbCrLf & "  > " & MaggioreStringaData(InizioNelCaso)

        End If

        F_FiltraDateSaldiPatrimoniali = Risultato

    End Function

    ''' <summary>
    ''' Chooses one of four date conditions based on which of DataInizio and DataFine are filled.
    ''' The four branches cover every combination, so the result always starts with " where " or "
    ''' and ".
    ''' </summary>
    Private Function F_FiltraDateSaldi() As String
        Dim RisultatoFiltra As String

        RisultatoFiltra = ""

        Dim InStrS As Integer

        ' Both dates filled: an inclusive range from DataInizio to DataFine on the column chosen
        ' by Check2.
        If Not IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then
            InStrS = InStr(1, sqlTemp, "where")
            If InStrS Then
                RisultatoFiltra = RisultatoFiltra & vbCrLf & " and "
            Else
                RisultatoFiltra = RisultatoFiltra & vbCrLf & " where "
            End If

            If Check2.CheckState = CheckState.Checked Then
                'data documento (fatture) P.datatransazione
                RisultatoFiltra = RisultatoFiltra & vbCrLf & " P.datatransazione "
            Else
                'data registrazione P.DataReport
                RisultatoFiltra = RisultatoFiltra & vbCrLf & " P.DataReport "
            End If

            RisultatoFiltra = RisultatoFiltra & vbCrLf & " between " & StringaData(CDate(DataInizio.Text))

            RisultatoFiltra = RisultatoFiltra & vbCrLf & " and " & StringaData(CDate(DataFine.Text))

        Else

            'solo data fine: dall'inizio dell'esercizio contabile alla data fine
            If IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then
                InStrS = InStr(1, sqlTemp, "where")
                If InStrS Then
                    RisultatoFiltra = RisultatoFiltra & vbCrLf & " and "
                Else
                    RisultatoFiltra = RisultatoFiltra & vbCrLf & " where "
                End If

                If Check2.CheckState = CheckState.Checked Then
                    'data documento (fatture) P.datatransazione
                    RisultatoFiltra = RisultatoFiltra & vbCrLf & " P.datatransazione "
                Else
                    'data registrazione P.DataReport
                    RisultatoFiltra = RisultatoFiltra & vbCrLf & " P.DataReport "
                End If

                ' End date only: the range starts at C_DataEsercizio, not at any entered value.
                RisultatoFiltra = RisultatoFiltra & vbCrLf & " between " & StringaData(C_DataEsercizio)

                RisultatoFiltra = RisultatoFiltra & vbCrLf & " and " & StringaData(CDate(DataFine.Text))
            Else

                'nessuna data: dalla data dell'ultimo bilancio in avanti
                If IsNothing.IsNt(DataInizio.Text) And IsNothing.IsNt(DataFine.Text) Then
                    InStrS = InStr(1, sqlTemp, "where")
                    If InStrS Then
                        RisultatoFiltra = RisultatoFiltra & vbCrLf & " and "
                    Else
                        RisultatoFiltra = RisultatoFiltra & vbCrLf & " where "
                    End If

                    If Check2.CheckState = CheckState.Checked Then
                        'data documento (fatture) P.datatransazione
                        RisultatoFiltra = RisultatoFiltra & vbCrLf & " P.datatransazione "
                    Else
                        'data registrazione P.DataReport
                        RisultatoFiltra = RisultatoFiltra & vbCrLf & " P.DataReport "
                    End If

                    ' No dates: rows after C_DataBilancio. This branch formats its bound with
                    ' StringaData, while the start-only branch uses MaggioreStringaData.
                    RisultatoFiltra = RisultatoFiltra & vbCrLf & "  > " & StringaData(C_DataBilancio)

                Else
                    'Caso in cui è inserita solo la data inizio
                    If Not IsNothing.IsNt(DataInizio.Text) And IsNothing.IsNt(DataFine.Text) Then
                        InStrS = InStr(1, sqlTemp, "where")
                        If InStrS Then
                            RisultatoFiltra = RisultatoFiltra & vbCrLf & " and "
                        Else
                            RisultatoFiltra = RisultatoFiltra & vbCrLf & " where "
                        End If

                        If Check2.CheckState = CheckState.Checked Then
                            'data documento (fatture) P.datatransazione
                            RisultatoFiltra = RisultatoFiltra & vbCrLf & " P.datatransazione "
                        Else
                            'data registrazione P.DataReport
                            RisultatoFiltra = RisultatoFiltra & vbCrLf & " P.DataReport "
                        End If

                        ' Start date only: an open-ended condition after DataInizio with no upper
                        ' bound.
                        RisultatoFiltra = RisultatoFiltra & vbCrLf & " > " & MaggioreStringaData(CDate(DataInizio.Text))
                    End If
                End If

            End If
        End If
        F_FiltraDateSaldi = RisultatoFiltra
    End Function

    ''' <summary>
    ''' Follows the same four-way date choice as F_FiltraDateSaldi, except that a filled N_Inizio
    ''' suppresses the date condition entirely.
    ''' </summary>
    Private Function F_FiltraDate() As String
        Dim Risultato As String

        Dim InStrS As Integer

        Risultato = ""

        ' When N_Inizio is filled, Risultato stays empty and the final assignment returns "",
        ' adding no date restriction.
        If Not IsNt(N_Inizio.Text) Then
            F_FiltraDate = ""
        Else

            If Not IsNothing.IsNt(Me.Text1.Text) Then
            End If

            If Not IsNt(AvereRendiconto.Text) Then
            End If

            If Not IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then
                InStrS = InStr(1, sqlTemp, "where")
                If InStrS Then
                    Risultato = Risultato & vbCrLf & " and "
                Else
                    Risultato = Risultato & vbCrLf & " where "
                End If

                If Check2.CheckState = CheckState.Checked Then
                    'data documento (fatture) P.datatransazione
                    Risultato = Risultato & vbCrLf & " P.datatransazione "
                Else
                    'data registrazione P.DataReport
                    Risultato = Risultato & vbCrLf & " P.DataReport "
                End If

                Risultato = Risultato & vbCrLf & " between " & StringaData(CDate(DataInizio.Text))

                Risultato = Risultato & vbCrLf & " and " & StringaData(CDate(DataFine.Text))

            Else

                If IsNothing.IsNt(DataInizio.Text) And Not IsNothing.IsNt(DataFine.Text) Then
                    InStrS = InStr(1, sqlTemp, "where")
                    If InStrS Then
                        Risultato = Risultato & vbCrLf & " and "
                    Else
                        Risultato = Risultato & vbCrLf & " where "
                    End If

                    If Check2.CheckState = CheckState.Checked Then
                        'data documento (fatture) P.datatransazione
                        Risultato = Risultato & vbCrLf & " P.datatransazione "
                    Else
                        'data registrazione P.DataReport
                        Risultato = Risultato & vbCrLf & " P.DataReport "
                    End If

                    ' End date only: the lower bound comes from calling F_DataEsercizio(), where
                    ' F_FiltraDateSaldi reads C_DataEsercizio.
                    Risultato = Risultato & vbCrLf & " between " & StringaData(F_DataEsercizio())

                    Risultato = Risultato & vbCrLf & " and " & StringaData(CDate(DataFine.Text))

                Else
                    'SE NON SELEZIONATO NULLA
                    If IsNothing.IsNt(DataInizio.Text) And IsNothing.IsNt(DataFine.Text) Then
                        'Da ultima data di bilancio in avanti

                        InStrS = InStr(1, sqlTemp, "where")
                        If InStrS Then
                            Risultato = Risultato & vbCrLf & " and "
                        Else
                            Risultato = Risultato & vbCrLf & " where "
                        End If

                        If Check2.CheckState = CheckState.Checked Then
                            'data documento (fatture) P.datatransazione
                            Risultato = Risultato & vbCrLf & " P.datatransazione "
                        Else
                            'data registrazione P.DataReport
                            Risultato = Risultato & vbCrLf & " P.DataReport "
                        End If

                        ' No dates: rows after C_DataBilancio, formatted with StringaData.
                        Risultato = Risultato & vbCrLf & "  > " & StringaData(C_DataBilancio)

                    Else
                        If Not IsNothing.IsNt(DataInizio.Text) And IsNothing.IsNt(DataFine.Text) Then
                            InStrS = InStr(1, sqlTemp, "where")
                            If InStrS Then
                                Risultato = Risultato & vbCrLf & " and "
                            Else
                                Risultato = Risultato & vbCrLf & " where "
                            End If

                            If Check2.CheckState = CheckState.Checked Then
                                'data documento (fatture) P.datatransazione
                                Risultato = Risultato & vbCrLf & " P.datatransazione "
                            Else
                                'data registrazione P.DataReport
                                Risultato = Risultato & vbCrLf & " P.DataReport "
                            End If

                            ' Start date only: rows after DataInizio, with no upper bound.
                            Risultato = Risultato & vbCrLf & " > " & MaggioreStringaData(CDate(DataInizio.Text))
                        End If
                    End If
                End If
            End If
        End If

        F_FiltraDate = Risultato
    End Function

    ''' <summary>
    ''' Builds the carry-forward range that comes before the entered start date. The result is
    ''' empty unless at least one of C_Conto, C_gruppoMastro and C_Fornitore is set. It is also
    ''' empty when the start equals C_DataEsercizio or no start date was entered.
    ''' </summary>
    Private Function F_FiltraDateRip() As String

        ' Risultato stays empty on any path that reaches neither range branch, and that empty
        ' string is what the function returns.
        Dim Risultato As String
        Risultato = ""
        Dim InStrS As Integer
        Dim InizioNelCaso As Date
        F_FiltraDateRip = ""

        If IsNt(C_Conto) And IsNt(C_gruppoMastro) And IsNt(C_Fornitore) Then
        Else
            If Not IsNt(DataInizio.Text) AndAlso DataInizio.Text = C_DataEsercizio Then
            Else

                If Not IsNt(DataInizio.Text) AndAlso DataInizio.Text = C_DataEsercizio Then
                Else
                    If IsNt(DataInizio.Text) Then
                    Else
                        If Day(DataInizio.Text) = 1 And Month(DataInizio.Text) = 1 Then

                        End If

                        ' Start date after C_DataEsercizio: the range covers C_DataEsercizio up to
                        ' DataInizio, which is the part of the financial year before the entered
                        ' start.
                        If Not IsNt(DataInizio.Text) And (DataInizio.Text > C_DataEsercizio) Then
                            InStrS = InStr(1, sqlTemp, "where")
                            If InStrS Then
                                Risultato = Risultato & vbCrLf & " and "
                            Else
                                Risultato = Risultato & vbCrLf & " where "
                            End If

                            If Check2.CheckState = CheckState.Checked Then
                                'data documento (fatture) P.datatransazione
                                Risultato = Risultato & vbCrLf & " P.datatransazione "
                            Else
                                'data registrazione P.DataReport
                                Risultato = Risultato & vbCrLf & " P.DataReport "
                            End If

                            ' The upper bound goes through MaggioreStringaData, while the lower
                            ' bound uses StringaData.
                            Risultato = Risultato & vbCrLf & " between " & StringaData(C_DataEsercizio) & vbCrLf & " and " & MaggioreStringaData(CDate(DataInizio.Text))

                        Else
                            ' Start date before C_DataEsercizio: the range begins on the first day
                            ' of the start date's own year and ends at DataInizio.
                            If DataInizio.Text < C_DataEsercizio Then
                                InStrS = InStr(1, sqlTemp, "where")
                                If InStrS Then
                                    Risultato = Risultato & vbCrLf & " and "
                                Else
                                    Risultato = Risultato & vbCrLf & " where "
                                End If

                                If Check2.CheckState = CheckState.Checked Then
                                    'data documento (fatture) P.datatransazione
                                    Risultato = Risultato & vbCrLf & " P.datatransazione "
                                Else
                                    'data registrazione P.DataReport
                                    Risultato = Risultato & vbCrLf & " P.DataReport "
                                End If

                                InizioNelCaso = DateSerial(Year(DataInizio.Text), 1, 1)
                                Risultato = Risultato & vbCrLf & " between " & StringaData(InizioNelCaso)

                                Risultato = Risultato & vbCrLf & " and " & MaggioreStringaData(CDate(DataInizio.Text))
                            End If
                        End If
                    End If
                End If

            End If
        End If

        F_FiltraDateRip = Risultato

    End Function

End Class
