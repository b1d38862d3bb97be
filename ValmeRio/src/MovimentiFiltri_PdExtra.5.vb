' Builds the date condition of a SQL WHERE clause for a movements query, from two date text boxes
' and a check box, and returns it as a string fragment. Each of the four builders first looks in
' the shared sqlTemp text for an existing "where". If it finds one, the condition is chained with
' " and "; if not, the builder opens it with " where ". Check2 then picks P.datatransazione or
' P.DataReport as the filtered column. The builders differ in which bound they put in place of an
' empty start or end date, drawing on C_DataEsercizio, C_DataBilancio or F_DataEsercizio. They
' only read sqlTemp, so the caller must have filled it before calling and must append the returned
' fragment itself.
Partial Friend Class MovimentiFiltri_PdExtra
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Start date as typed. Any non-empty value is read with CDate, so it must parse as a date or
    ''' the conversion throws.
    ''' </summary>
    Public WithEvents DataInizio As System.Windows.Forms.TextBox
    ''' <summary>
    ''' End date as typed. When empty, most builders produce an open-ended lower bound instead of a
    ''' between range. A non-empty value is parsed with CDate.
    ''' </summary>
    Public WithEvents DataFine As System.Windows.Forms.TextBox
    ''' <summary>
    ''' In every builder, checked means the filter applies to P.datatransazione and unchecked means
    ''' P.DataReport.
    ''' </summary>
    Public WithEvents Check2 As System.Windows.Forms.CheckBox
    Public WithEvents AvereRendiconto As System.Windows.Forms.TextBox
    Public WithEvents Text1 As System.Windows.Forms.TextBox


    ''' <summary>
    ''' Whenever an end date is given, the range always starts at C_DataEsercizio, so a typed start
    ''' date is ignored. With no dates typed, the bound is after 1 January of C_DataEsercizio's
    ''' year. With only a start typed, the bound is after C_DataEsercizio itself. sqlComp starts
    ''' empty, so a case no branch matches yields an empty fragment.
    ''' </summary>
    Private Function F_FiltraDateSaldiPatrimoniali() As String

        Dim sqlComp As String = ""

        If Not IsNothing.IsNt(DataInizio.Text) And Not IsNothing.IsNt(DataFine.Text) Then

            ' A "where" already present anywhere in sqlTemp means this condition is appended to an
            ' existing clause, so it is joined with "and" instead of opening a new WHERE.
            If InStr(1, sqlTemp, "where") = 0 Then
                sqlComp &= vbCrLf & " where "
            Else
                sqlComp &= vbCrLf & " and "
            End If

            If Check2.CheckState = CheckState.Checked Then
                sqlComp &= vbCrLf & " P.datatransazione "
            Else
                sqlComp &= vbCrLf & " P.DataReport "
            End If

            sqlComp &= vbCrLf & " between "
            ' The typed start date is not used here; C_DataEsercizio replaces it even when
            ' DataInizio holds a value.
            sqlComp &= StringaData(C_DataEsercizio)
            sqlComp &= vbCrLf & " and "
            sqlComp &= StringaData(CDate(DataFine.Text))

        Else

            If IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then

                If InStr(1, sqlTemp, "where") = 0 Then
                    sqlComp &= vbCrLf & " where "
                Else
                    sqlComp &= vbCrLf & " and "
                End If

                If Check2.CheckState = CheckState.Checked Then
                    sqlComp &= vbCrLf & " P.datatransazione "
                Else
                    sqlComp &= vbCrLf & " P.DataReport "
                End If

                sqlComp &= vbCrLf & " between "
                sqlComp &= StringaData(C_DataEsercizio)
                sqlComp &= vbCrLf & " and "
                sqlComp &= StringaData(CDate(DataFine.Text))

            Else

                If IsNt(DataInizio.Text) And IsNt(DataFine.Text) Then

                    If InStr(1, sqlTemp, "where") = 0 Then
                        sqlComp &= vbCrLf & " where "
                    Else
                        sqlComp &= vbCrLf & " and "
                    End If

                    If Check2.CheckState = CheckState.Checked Then
                        sqlComp &= vbCrLf & " P.datatransazione "
                    Else
                        sqlComp &= vbCrLf & " P.DataReport "
                    End If


                    sqlComp &= vbCrLf & "  > "
                    ' Example: if C_DataEsercizio falls in 2024, this passes CDate("01/01/2024").
                    ' Since day and month are both 01, the literal means 1 January whatever the
                    ' date order.
                    sqlComp &= MaggioreStringaData(CDate("01/01/" & Year(C_DataEsercizio)))

                Else
                    If Not IsNt(DataInizio.Text) And IsNothing.IsNt(DataFine.Text) Then

                        If InStr(1, sqlTemp, "where") = 0 Then
                            sqlComp &= vbCrLf & " where "
                        Else
                            sqlComp &= vbCrLf & " and "
                        End If

                        If Check2.CheckState = CheckState.Checked Then
                            sqlComp &= vbCrLf & " P.datatransazione "
                        Else
                            sqlComp &= vbCrLf & " P.DataReport "
                        End If


                        sqlComp &= vbCrLf & " > "
                        ' Open-ended lower bound taken from C_DataEsercizio rather than from the
                        ' typed start date.
                        sqlComp &= MaggioreStringaData(C_DataEsercizio)

                    End If

                End If
            End If

        End If

        Return sqlComp

    End Function


    ''' <summary>
    ''' Date filter that uses both typed dates. Both filled give between start and end; only the end
    ''' gives between C_DataEsercizio and end. Neither gives a bound after C_DataBilancio, and only
    ''' the start gives a bound after the start date.
    ''' </summary>
    Private Function F_FiltraDateSaldi() As String

        Dim sqlComp As String = ""

        If Not IsNt(DataInizio.Text) And Not IsNothing.IsNt(DataFine.Text) Then

            If InStr(1, sqlTemp, "where") = 0 Then
                sqlComp &= vbCrLf & " where "
            Else
                sqlComp &= vbCrLf & " and "
            End If

            If Check2.CheckState = CheckState.Checked Then
                sqlComp &= vbCrLf & " P.datatransazione "
            Else
                sqlComp &= vbCrLf & " P.DataReport "
            End If

            sqlComp &= vbCrLf & " between "
            ' Both typed dates bound the range through SQL between, which includes both ends.
            sqlComp &= StringaData(CDate(DataInizio.Text))
            sqlComp &= vbCrLf & " and "
            sqlComp &= StringaData(CDate(DataFine.Text))


        Else

            If IsNothing.IsNt(DataInizio.Text) And Not IsNothing.IsNt(DataFine.Text) Then

                If InStr(1, sqlTemp, "where") = 0 Then
                    sqlComp &= vbCrLf & " where "
                Else
                    sqlComp &= vbCrLf & " and "
                End If

                If Check2.CheckState = CheckState.Checked Then
                    sqlComp &= vbCrLf & " P.datatransazione "
                Else
                    sqlComp &= vbCrLf & " P.DataReport "
                End If

                sqlComp &= vbCrLf & " between "
                sqlComp &= StringaData(C_DataEsercizio)
                sqlComp &= vbCrLf & " and "
                sqlComp &= StringaData(CDate(DataFine.Text))

            Else

                If IsNothing.IsNt(DataInizio.Text) And IsNothing.IsNt(DataFine.Text) Then

                    If InStr(1, sqlTemp, "where") = 0 Then
                        sqlComp &= vbCrLf & " where "
                    Else
                        sqlComp &= vbCrLf & " and "
                    End If

                    If Check2.CheckState = CheckState.Checked Then
                        sqlComp &= vbCrLf & " P.datatransazione "
                    Else
                        sqlComp &= vbCrLf & " P.DataReport "
                    End If

                    sqlComp &= vbCrLf & "  > "
                    ' With no dates typed, the lower bound is C_DataBilancio, formatted with
                    ' StringaData rather than MaggioreStringaData as in the other open-ended
                    ' cases.
                    sqlComp &= StringaData(C_DataBilancio)

                Else
                    If Not IsNt(DataInizio.Text) And IsNothing.IsNt(DataFine.Text) Then

                        If InStr(1, sqlTemp, "where") = 0 Then
                            sqlComp &= vbCrLf & " where "
                        Else
                            sqlComp &= vbCrLf & " and "
                        End If

                        If Check2.CheckState = CheckState.Checked Then
                            sqlComp &= vbCrLf & " P.datatransazione "
                        Else
                            sqlComp &= vbCrLf & " P.DataReport "
                        End If

                        sqlComp &= vbCrLf & " > "
                        ' Only a start date typed: rows after it, with no upper limit.
                        sqlComp &= MaggioreStringaData(CDate(DataInizio.Text))

                    End If

                End If
            End If

        End If

        Return sqlComp

    End Function

    ''' <summary>
    ''' Same ranges as F_FiltraDateSaldi, except that a missing start date is replaced by
    ''' F_DataEsercizio, and the whole filter is skipped when N_Inizio holds text.
    ''' </summary>
    Private Function F_FiltraDate() As String
        Dim sqlComp As String = ""

        ' Any text in N_Inizio suppresses the date filter, returning an empty fragment before
        ' sqlTemp is even consulted.
        If Not IsNt(N_Inizio.Text) Then
            Return ""
        End If

        If Not IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then

            If InStr(1, sqlTemp, "where") = 0 Then
                sqlComp &= vbCrLf & " where "
            Else
                sqlComp &= vbCrLf & " and "
            End If

            If Check2.CheckState = CheckState.Checked Then
                sqlComp &= vbCrLf & " P.datatransazione "
            Else
                sqlComp &= vbCrLf & " P.DataReport "
            End If

            sqlComp &= vbCrLf & " between "
            sqlComp &= StringaData(CDate(DataInizio.Text))
            sqlComp &= vbCrLf & " and "
            sqlComp &= StringaData(CDate(DataFine.Text))

        Else

            If IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then

                If InStr(1, sqlTemp, "where") = 0 Then
                    sqlComp &= vbCrLf & " where "
                Else
                    sqlComp &= vbCrLf & " and "
                End If

                If Check2.CheckState = CheckState.Checked Then
                    sqlComp &= vbCrLf & " P.datatransazione "
                Else
                    sqlComp &= vbCrLf & " P.DataReport "
                End If

                sqlComp &= vbCrLf & " between "
                ' Here the implicit start comes from F_DataEsercizio, not from C_DataEsercizio as
                ' in the other builders.
                sqlComp &= StringaData(F_DataEsercizio)
                sqlComp &= vbCrLf & " and "
                sqlComp &= StringaData(CDate(DataFine.Text))

            Else

                If IsNt(DataInizio.Text) And IsNt(DataFine.Text) Then

                    If InStr(1, sqlTemp, "where") = 0 Then
                        sqlComp &= vbCrLf & " where "
                    Else
                        sqlComp &= vbCrLf & " and "
                    End If

                    If Check2.CheckState = CheckState.Checked Then
                        sqlComp &= vbCrLf & " P.datatransazione "
                    Else
                        sqlComp &= vbCrLf & " P.DataReport "
                    End If


                    sqlComp &= vbCrLf & "  > "
                    ' Same C_DataBilancio lower bound as F_FiltraDateSaldi when neither date is
                    ' typed.
                    sqlComp &= StringaData(C_DataBilancio)

                Else
                    If Not IsNt(DataInizio.Text) And IsNt(DataFine.Text) Then

                        If InStr(1, sqlTemp, "where") = 0 Then
                            sqlComp &= vbCrLf & " where "
                        Else
                            sqlComp &= vbCrLf & " and "
                        End If

                        If Check2.CheckState = CheckState.Checked Then
                            sqlComp &= vbCrLf & " P.datatransazione "
                        Else
                            sqlComp &= vbCrLf & " P.DataReport "
                        End If

                        sqlComp &= vbCrLf & " > "
                        sqlComp &= MaggioreStringaData(CDate(DataInizio.Text))

                    End If

                End If

            End If

        End If

        Return sqlComp

    End Function

    ''' <summary>
    ''' Builds the range of dates lying before the typed start date, running from the beginning of a
    ''' year up to that start. It returns an empty string when C_Conto, C_gruppoMastro and
    ''' C_Fornitore are all empty, when the start is empty, or when the start equals
    ''' C_DataEsercizio.
    ''' </summary>
    Private Function F_FiltraDateRip() As String

        Dim sqlComp As String = ""
        Dim data As Date

        ' Presetting the result makes the early Exit Function return an empty string rather than
        ' Nothing.
        F_FiltraDateRip = ""

        ' The range is built only when at least one of these three selections has a value.
        If IsNt(C_Conto) And IsNt(C_gruppoMastro) And IsNt(C_Fornitore) Then
            Exit Function
        End If

        With Me

            ' An empty start, or a start equal to the financial-year start, has nothing before it
            ' within the year, so no carry-forward is produced.
            If IsNt(DataInizio.Text) OrElse CDate(DataInizio.Text) = C_DataEsercizio Then
                GoTo no_data

            Else
                If Not IsNt(DataInizio.Text) And CDate(DataInizio.Text) = C_DataEsercizio Then
                    GoTo no_data

                Else
                    If IsNt(DataInizio.Text) And Not IsNt(DataFine.Text) Then
                        GoTo no_data
                    End If
                End If

            End If

            ' Start later than C_DataEsercizio: the range runs from C_DataEsercizio to the start,
            ' with the upper end formatted by MaggioreStringaData. And evaluates both sides, but
            ' CDate cannot meet an empty start here, because that case already jumped to no_data.
            If Not IsNt(DataInizio.Text) And CDate(DataInizio.Text) > C_DataEsercizio Then

                If InStr(1, sqlTemp, "where") = 0 Then
                    sqlComp &= vbCrLf & " where "
                Else
                    sqlComp &= vbCrLf & " and "
                End If

                If .Check2.CheckState = CheckState.Checked Then
                    sqlComp &= vbCrLf & " P.datatransazione "
                Else
                    sqlComp &= vbCrLf & " P.DataReport "
                End If

                sqlComp &= vbCrLf & " between "
                sqlComp &= StringaData(C_DataEsercizio)
                sqlComp &= vbCrLf & " and "
                sqlComp &= MaggioreStringaData(CDate(DataInizio.Text))

            Else

                ' Start earlier than C_DataEsercizio: the range begins on 1 January of the start
                ' date's own year.
                If CDate(DataInizio.Text) < C_DataEsercizio Then
                    If InStr(1, sqlTemp, "where") = 0 Then
                        sqlComp &= vbCrLf & " where "
                    Else
                        sqlComp &= vbCrLf & " and "
                    End If

                    If Check2.CheckState = CheckState.Checked Then
                        sqlComp &= vbCrLf & " P.datatransazione "
                    Else
                        sqlComp &= vbCrLf & " P.DataReport "
                    End If

                    sqlComp &= vbCrLf & " between "
                    ' Example: a start of 10/05/2023 gives DateSerial(2023, 1, 1), so the range
                    ' covers 1 January 2023 up to the start. Year receives the text and converts
                    ' it to a Date implicitly.
                    data = DateSerial(Year(DataInizio.Text), 1, 1)
                    sqlComp &= StringaData(data)
                    sqlComp &= vbCrLf & " and "
                    sqlComp &= MaggioreStringaData(CDate(DataInizio.Text))
                End If

            End If

' Every skip path lands here with sqlComp still empty.
no_data:

        End With

        ' The result is empty unless one of the two ranges above was built.
        F_FiltraDateRip = sqlComp

    End Function

End Class
