' Computes forecast and project totals by building one SQL SUM over the monthly columns Mese1 to
' Mese12 of a single table, opening it as an ADODB recordset and returning the one Totale value it
' yields. Every function follows the same path: choose which month columns to add, append the
' optional project, office and year filters in that order, then read the first row. Functions
' taking Month_Renamed as an upper bound sum a running total from Mese1, while the two ending in M
' sum either one month or the whole year. The Oneri functions read PrevisionaleAnno, Recuperi
' reads ProgettiDettaglioRecuperi, and the transfer functions read ProgettiTransfers and differ
' only in which office column they filter. Each returns 0 when no row comes back or when IsNt
' holds for Totale.
Partial Module PerExcel_Previsionali

    ''' <summary>
    ''' Returns the running PrevisionaleAnno total from Mese1 through month Month_Renamed, filtered
    ''' by proposal, office and year where given. The parameters are ByRef, but none is changed
    ''' here.
    ''' </summary>
    Public Function F_PrevTotaleOneri(ByRef C_Sede As Double, ByRef C_Progetto As Double, ByRef Segno As String, ByRef Year_Renamed As Double, ByRef Month_Renamed As Double)
        ' Starts at 0 and is replaced only by a Totale value for which IsNt is false, so a query
        ' that matches nothing still returns 0.
        Dim xPrevotal As Object = 0
        ss = "Select SUM("
        ss = ss + "Mese1"
        ' Each test adds one more month, so the sum runs from Mese1 through Mese(Month_Renamed): 3
        ' gives Mese1 + Mese2 + Mese3, any value of 1 or less gives Mese1 alone, 12 or more gives
        ' all twelve, and 2.5 passes the test for Mese3 as well.
        If Month_Renamed > 1 Then ss = ss + " + Mese2"
        If Month_Renamed > 2 Then ss = ss + " + Mese3"
        If Month_Renamed > 3 Then ss = ss + " + Mese4"
        If Month_Renamed > 4 Then ss = ss + " + Mese5"
        If Month_Renamed > 5 Then ss = ss + " + Mese6"
        If Month_Renamed > 6 Then ss = ss + " + Mese7"
        If Month_Renamed > 7 Then ss = ss + " + Mese8"
        If Month_Renamed > 8 Then ss = ss + " + Mese9"
        If Month_Renamed > 9 Then ss = ss + " + Mese10"
        If Month_Renamed > 10 Then ss = ss + " + Mese11"
        If Month_Renamed > 11 Then ss = ss + " + Mese12"
        ss = ss + " ) As Totale"
        ss = ss + " FROM "
        ss = ss + " PrevisionaleAnno  "
        ' The first filter appended finds no "where" and opens the clause, and later filters find
        ' it and join with " and ", so the three optional filters work in any combination. The
        ' search is for lowercase "where", which only these appends write.
        If Not IsNt(C_Progetto) Then
            Select Case InStr(1, ss, "where")
                Case Is > 0
                    ss = ss + " and "
                Case Else
                    ss = ss + " where "
            End Select
            ' The project value is compared with IdProposta and is written into the SQL text
            ' directly rather than passed as a parameter.
            ss = ss & " IdProposta=" & " " & C_Progetto

        End If
        If Not IsNt(C_Sede) Then
            Select Case InStr(1, ss, "where")
                Case Is > 0
                    ss = ss + " and "
                Case Else
                    ss = ss + " where "
            End Select
            ss = ss & " idsedecompetenza =" & " " & C_Sede

        End If


        If Not IsNt(Year_Renamed) Then
            Select Case InStr(1, ss, "where")
                Case Is > 0
                    ss = ss + " and "
                Case Else
                    ss = ss + " where "
            End Select
            ' Segno supplies the comparison operator and must be a valid SQL operator such as "="
            ' or "<="; with "<=" the text becomes " Anno <= " followed by the year.
            ss = ss & " Anno " & Segno & " " & Year_Renamed
        End If
        Dim R As New ADODB.Recordset
        With R
            ' Opens with cursor type 1 (adOpenKeyset) and lock type 2 (adLockPessimistic); a SUM
            ' with no GROUP BY yields a single row.
            .Open(ss, cn, 1, 2)
            If Not .EOF Then
                ' In SQL, SUM over no matching rows gives NULL; when IsNt holds for the value the
                ' 0 default is kept.
                If Not IsNt(.Fields("Totale").Value) Then
                    xPrevotal = .Fields("Totale").Value
                End If
            End If
            .Close()
        End With
        R = Nothing
        Return xPrevotal
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Function
    ''' <summary>
    ''' The same running PrevisionaleAnno sum and filters as F_PrevTotaleOneri, with a fixed
    ''' idRisorsa=1 condition appended last.
    ''' </summary>
    Public Function F_PrevTotaleOneriCash(ByRef C_Sede As Double, _
                                          ByRef C_Progetto As Double, _
                                          ByRef Segno As String, _
                                          ByRef Year_Renamed As Double, ByRef Month_Renamed As Double)
        Dim xPrevotal As Object = 0
        ss = "Select SUM("
        ss = ss + "Mese1"
        ' Same running selection: Month_Renamed 6 sums Mese1 through Mese6.
        If Month_Renamed > 1 Then ss = ss + " + Mese2"
        If Month_Renamed > 2 Then ss = ss + " + Mese3"
        If Month_Renamed > 3 Then ss = ss + " + Mese4"
        If Month_Renamed > 4 Then ss = ss + " + Mese5"
        If Month_Renamed > 5 Then ss = ss + " + Mese6"
        If Month_Renamed > 6 Then ss = ss + " + Mese7"
        If Month_Renamed > 7 Then ss = ss + " + Mese8"
        If Month_Renamed > 8 Then ss = ss + " + Mese9"
        If Month_Renamed > 9 Then ss = ss + " + Mese10"
        If Month_Renamed > 10 Then ss = ss + " + Mese11"
        If Month_Renamed > 11 Then ss = ss + " + Mese12"
        ss = ss + " ) As Totale"
        ss = ss + " FROM "
        ss = ss + " PrevisionaleAnno  "
        If Not IsNt(C_Progetto) Then
            Select Case InStr(1, ss, "where")
                Case Is > 0
                    ss = ss + " and "
                Case Else
                    ss = ss + " where "
            End Select
            ss = ss & " IdProposta=" & " " & C_Progetto

        End If
        If Not IsNt(C_Sede) Then
            Select Case InStr(1, ss, "where")
                Case Is > 0
                    ss = ss + " and "
                Case Else
                    ss = ss + " where "
            End Select
            ss = ss & " idsedecompetenza =" & " " & C_Sede

        End If
        If Not IsNt(Year_Renamed) Then
            Select Case InStr(1, ss, "where")
                Case Is > 0
                    ss = ss + " and "
                Case Else
                    ss = ss + " where "
            End Select
            ' The year condition is appended before the resource condition, so with a year it is
            ' the one that opens the where clause.
            ss = ss & " Anno " & Segno & " " & Year_Renamed
        End If
        ' Because the idRisorsa condition is always appended, this query always has a where
        ' clause: with no optional filters it ends " where  idRisorsa=1", otherwise " and
        ' idRisorsa=1".
        Select Case InStr(1, ss, "where")
            Case Is > 0
                ss = ss + " and "
            Case Else
                ss = ss + " where "
        End Select
        ss = ss + " idRisorsa=1"
        Dim R As New ADODB.Recordset
        With R
            ' Same keyset cursor and pessimistic lock as the other functions, and a single result
            ' row.
            .Open(ss, cn, 1, 2)
            If Not .EOF Then
                If Not IsNt(.Fields("Totale").Value) Then
                    xPrevotal = .Fields("Totale").Value
                End If
            End If
            .Close()
        End With
        R = Nothing
        Return xPrevotal
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Like F_PrevTotaleOneriCash, including the idRisorsa=1 condition, but sums either one month
    ''' or the whole year instead of a running total.
    ''' </summary>
    Public Function F_PrevTotaleOneriM(ByRef C_Sede As Double, _
                                           ByRef C_Progetto As Double, _
                                           ByRef Segno As String, _
                                           ByRef Year_Renamed As Double, ByRef Month_Renamed As Double)
        Dim xPrevotal As Object = 0
        ss = "Select SUM("
        ' When IsNt holds for Month_Renamed all twelve months are added; otherwise only the one
        ' column named by the month, so 4 gives SUM(Mese4 ) rather than Mese1 through Mese4.
        If IsNt(Month_Renamed) Then
            ss = ss + "Mese1"
            ss = ss + " + Mese2"
            ss = ss + " + Mese3"
            ss = ss + " + Mese4"
            ss = ss + " + Mese5"
            ss = ss + " + Mese6"
            ss = ss + " + Mese7"
            ss = ss + " + Mese8"
            ss = ss + " + Mese9"
            ss = ss + " + Mese10"
            ss = ss + " + Mese11"
            ss = ss + " + Mese12"
        Else
            ' The month is appended as text to build the column name, so it must be a whole number
            ' from 1 to 12 for that column to exist.
            ss = ss + "Mese" & Month_Renamed
        End If

        ss = ss + " ) As Totale"
        ss = ss + " FROM "
        ss = ss + " PrevisionaleAnno  "
        If Not IsNt(C_Progetto) Then
            Select Case InStr(1, ss, "where")
                Case Is > 0
                    ss = ss + " and "
                Case Else
                    ss = ss + " where "
            End Select
            ss = ss & " IdProposta=" & " " & C_Progetto

        End If
        If Not IsNt(C_Sede) Then
            Select Case InStr(1, ss, "where")
                Case Is > 0
                    ss = ss + " and "
                Case Else
                    ss = ss + " where "
            End Select
            ss = ss & " idsedecompetenza =" & " " & C_Sede

        End If
        If Not IsNt(Year_Renamed) Then
            Select Case InStr(1, ss, "where")
                Case Is > 0
                    ss = ss + " and "
                Case Else
                    ss = ss + " where "
            End Select
            ss = ss & " Anno " & Segno & " " & Year_Renamed
        End If
        ' Appended after the optional filters, so it follows the same where/and rule and always
        ' closes the clause.
        Select Case InStr(1, ss, "where")
            Case Is > 0
                ss = ss + " and "
            Case Else
                ss = ss + " where "
        End Select
        ss = ss + " idRisorsa=1"
        Dim R As New ADODB.Recordset
        With R
            .Open(ss, cn, 1, 2)
            If Not .EOF Then
                If Not IsNt(.Fields("Totale").Value) Then
                    ' Totale is returned as read, with no conversion, so the caller gets whatever
                    ' type the provider returns for the SUM.
                    xPrevotal = .Fields("Totale").Value
                End If
            End If
            .Close()
        End With
        R = Nothing
        Return xPrevotal
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Function
    ''' <summary>
    ''' Running sum from ProgettiDettaglioRecuperi; here the project filter uses IdProgetto and the
    ''' office filter IdSede, and no resource condition is added.
    ''' </summary>
    Public Function F_PrevTotaleRecuperi(ByRef C_Sede As Double, _
                                         ByRef C_Progetto As Double, _
                                         ByRef Segno As String, _
                                         ByRef Year_Renamed As Double, _
                                         ByRef Month_Renamed As Double)
        Dim xPrevotal As Object = 0
        ss = "Select SUM("
        ss = ss + "Mese1"
        ' Month_Renamed 9 sums Mese1 through Mese9, and values below 2 leave Mese1 alone.
        If Month_Renamed > 1 Then ss = ss + " + Mese2"
        If Month_Renamed > 2 Then ss = ss + " + Mese3"
        If Month_Renamed > 3 Then ss = ss + " + Mese4"
        If Month_Renamed > 4 Then ss = ss + " + Mese5"
        If Month_Renamed > 5 Then ss = ss + " + Mese6"
        If Month_Renamed > 6 Then ss = ss + " + Mese7"
        If Month_Renamed > 7 Then ss = ss + " + Mese8"
        If Month_Renamed > 8 Then ss = ss + " + Mese9"
        If Month_Renamed > 9 Then ss = ss + " + Mese10"
        If Month_Renamed > 10 Then ss = ss + " + Mese11"
        If Month_Renamed > 11 Then ss = ss + " + Mese12"
        ss = ss + " ) As Totale"
        ss = ss + " FROM "
        ' The trailing spaces after the table name do not matter, since each filter starts with
        ' its own leading space.
        ss = ss + " ProgettiDettaglioRecuperi    "

        If Not IsNt(C_Progetto) Then
            Select Case InStr(1, ss, "where")
                Case Is > 0
                    ss = ss + " and "
                Case Else
                    ss = ss + " where "
            End Select
            ' Unlike the PrevisionaleAnno functions, the project is matched on IdProgetto.
            ss = ss & " IdProgetto=" & " " & C_Progetto

        End If
        If Not IsNt(C_Sede) Then
            Select Case InStr(1, ss, "where")
                Case Is > 0
                    ss = ss + " and "
                Case Else
                    ss = ss + " where "
            End Select
            ss = ss & " IdSede =" & " " & C_Sede

        End If


        If Not IsNt(Year_Renamed) Then
            Select Case InStr(1, ss, "where")
                Case Is > 0
                    ss = ss + " and "
                Case Else
                    ss = ss + " where "
            End Select
            ' Segno and the year are combined as in the other functions, so the same operator
            ' rules apply.
            ss = ss & " Anno " & Segno & " " & Year_Renamed
        End If
        Dim R As New ADODB.Recordset
        With R
            .Open(ss, cn, 1, 2)
            If Not .EOF Then
                If Not IsNt(.Fields("Totale").Value) Then
                    ' A non-empty Totale replaces the 0 default; otherwise 0 is returned.
                    xPrevotal = .Fields("Totale").Value
                End If
            End If
            .Close()
        End With
        R = Nothing
        Return xPrevotal
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Function

    ''' <summary>
    ''' Single-month or whole-year sum from ProgettiTransfers, filtering the office on IdSedeDestino
    ''' where F_PrevTotaleInvii uses IdSedeInvio; no resource condition is added.
    ''' </summary>
    Public Function F_PrevTotaleTrasfRM(ByRef C_Sede As Double, _
                                         ByRef C_Progetto As Double, _
                                         ByRef Segno As String, _
                                         ByRef Year_Renamed As Double, _
                                         ByRef Month_Renamed As Double)
        Dim xPrevotal As Object = 0
        ss = "Select SUM("
        ' When IsNt holds for Month_Renamed all twelve months are summed; otherwise only Mese
        ' followed by the month, as in F_PrevTotaleOneriM.
        If IsNt(Month_Renamed) Then
            ss = ss + "Mese1"
            ss = ss + " + Mese2"
            ss = ss + " + Mese3"
            ss = ss + " + Mese4"
            ss = ss + " + Mese5"
            ss = ss + " + Mese6"
            ss = ss + " + Mese7"
            ss = ss + " + Mese8"
            ss = ss + " + Mese9"
            ss = ss + " + Mese10"
            ss = ss + " + Mese11"
            ss = ss + " + Mese12"
        Else
            ss = ss + "Mese" & Month_Renamed
        End If

        ss = ss + " ) As Totale"
        ss = ss + " FROM "
        ss = ss + " ProgettiTransfers    "

        If Not IsNt(C_Progetto) Then
            Select Case InStr(1, ss, "where")
                Case Is > 0
                    ss = ss + " and "
                Case Else
                    ss = ss + " where "
            End Select
            ' The project filter comes first, so when given it is the one that opens the where
            ' clause.
            ss = ss & " IdProgetto=" & " " & C_Progetto

        End If
        If Not IsNt(C_Sede) Then
            Select Case InStr(1, ss, "where")
                Case Is > 0
                    ss = ss + " and "
                Case Else
                    ss = ss + " where "
            End Select
            ' Only the destination office column is tested, so a transfer counts toward C_Sede
            ' only when that office is its IdSedeDestino.
            ss = ss & " IdSedeDestino =" & " " & C_Sede

        End If


        If Not IsNt(Year_Renamed) Then
            Select Case InStr(1, ss, "where")
                Case Is > 0
                    ss = ss + " and "
                Case Else
                    ss = ss + " where "
            End Select
            ' With no project, office or year filter the query has no where clause and sums every
            ' row of the table.
            ss = ss & " Anno " & Segno & " " & Year_Renamed
        End If
        Dim R As New ADODB.Recordset
        With R
            .Open(ss, cn, 1, 2)
            If Not .EOF Then
                If Not IsNt(.Fields("Totale").Value) Then
                    ' The value passes through unchanged; 0 is returned when no row arrives or
                    ' IsNt holds for Totale.
                    xPrevotal = .Fields("Totale").Value
                End If
            End If
            .Close()
        End With
        R = Nothing
        Return xPrevotal
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Function
    ''' <summary>
    ''' Running counterpart of F_PrevTotaleTrasfRM: same table and IdSedeDestino filter, but months
    ''' Mese1 through Month_Renamed.
    ''' </summary>
    Public Function F_PrevTotaleTrasfR(ByRef C_Sede As Double, _
                                      ByRef C_Progetto As Double, _
                                      ByRef Segno As String, _
                                      ByRef Year_Renamed As Double, _
                                      ByRef Month_Renamed As Double)
        Dim xPrevotal As Object = 0
        ss = "Select SUM("
        ss = ss + "Mese1"
        ' Month_Renamed 12 or more adds all twelve columns, giving the whole-year total that
        ' F_PrevTotaleTrasfRM gets when IsNt holds for the month.
        If Month_Renamed > 1 Then ss = ss + " + Mese2"
        If Month_Renamed > 2 Then ss = ss + " + Mese3"
        If Month_Renamed > 3 Then ss = ss + " + Mese4"
        If Month_Renamed > 4 Then ss = ss + " + Mese5"
        If Month_Renamed > 5 Then ss = ss + " + Mese6"
        If Month_Renamed > 6 Then ss = ss + " + Mese7"
        If Month_Renamed > 7 Then ss = ss + " + Mese8"
        If Month_Renamed > 8 Then ss = ss + " + Mese9"
        If Month_Renamed > 9 Then ss = ss + " + Mese10"
        If Month_Renamed > 10 Then ss = ss + " + Mese11"
        If Month_Renamed > 11 Then ss = ss + " + Mese12"
        ss = ss + " ) As Totale"
        ss = ss + " FROM "
        ss = ss + " ProgettiTransfers    "

        If Not IsNt(C_Progetto) Then
            Select Case InStr(1, ss, "where")
                Case Is > 0
                    ss = ss + " and "
                Case Else
                    ss = ss + " where "
            End Select
            ss = ss & " IdProgetto=" & " " & C_Progetto

        End If
        If Not IsNt(C_Sede) Then
            Select Case InStr(1, ss, "where")
                Case Is > 0
                    ss = ss + " and "
                Case Else
                    ss = ss + " where "
            End Select
            ' Filters on the destination office, matching F_PrevTotaleTrasfRM.
            ss = ss & " IdSedeDestino =" & " " & C_Sede

        End If

        If Not IsNt(Year_Renamed) Then
            Select Case InStr(1, ss, "where")
                Case Is > 0
                    ss = ss + " and "
                Case Else
                    ss = ss + " where "
            End Select
            ' The year condition uses the caller's operator, so "<=" with a running month range
            ' sums the chosen months of every year up to that one.
            ss = ss & " Anno " & Segno & " " & Year_Renamed
        End If

        Dim R As New ADODB.Recordset
        With R
            ' Opened with the same cursor and lock arguments as the other functions.
            .Open(ss, cn, 1, 2)
            If Not .EOF Then
                If Not IsNt(.Fields("Totale").Value) Then
                    xPrevotal = .Fields("Totale").Value
                End If
            End If
            .Close()
        End With
        R = Nothing
        Return xPrevotal
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Function
    ''' <summary>
    ''' Running ProgettiTransfers sum like F_PrevTotaleTrasfR, differing only in filtering the
    ''' office on IdSedeInvio, so both return the same figure when IsNt holds for C_Sede.
    ''' </summary>
    Public Function F_PrevTotaleInvii(ByRef C_Sede As Double, _
                                       ByRef C_Progetto As Double, _
                                       ByRef Segno As String, _
                                       ByRef Year_Renamed As Double, _
                                       ByRef Month_Renamed As Double)
        Dim xPrevotal As Object = 0
        ss = "Select SUM("
        ss = ss + "Mese1"
        ' The same cumulative month selection: Month_Renamed 2 sums Mese1 + Mese2.
        If Month_Renamed > 1 Then ss = ss + " + Mese2"
        If Month_Renamed > 2 Then ss = ss + " + Mese3"
        If Month_Renamed > 3 Then ss = ss + " + Mese4"
        If Month_Renamed > 4 Then ss = ss + " + Mese5"
        If Month_Renamed > 5 Then ss = ss + " + Mese6"
        If Month_Renamed > 6 Then ss = ss + " + Mese7"
        If Month_Renamed > 7 Then ss = ss + " + Mese8"
        If Month_Renamed > 8 Then ss = ss + " + Mese9"
        If Month_Renamed > 9 Then ss = ss + " + Mese10"
        If Month_Renamed > 10 Then ss = ss + " + Mese11"
        If Month_Renamed > 11 Then ss = ss + " + Mese12"
        ss = ss + " ) As Totale"
        ss = ss + " FROM "
        ss = ss + " ProgettiTransfers    "

        If Not IsNt(C_Progetto) Then
            Select Case InStr(1, ss, "where")
                Case Is > 0
                    ss = ss + " and "
                Case Else
                    ss = ss + " where "
            End Select
            ss = ss & " IdProgetto=" & " " & C_Progetto

        End If
        If Not IsNt(C_Sede) Then
            Select Case InStr(1, ss, "where")
                Case Is > 0
                    ss = ss + " and "
                Case Else
                    ss = ss + " where "
            End Select
            ' The sending office column replaces IdSedeDestino; this line is the only difference
            ' from F_PrevTotaleTrasfR.
            ss = ss & " IdSedeInvio =" & " " & C_Sede

        End If

        If Not IsNt(Year_Renamed) Then
            Select Case InStr(1, ss, "where")
                Case Is > 0
                    ss = ss + " and "
                Case Else
                    ss = ss + " where "
            End Select
            ' As in every function, Segno and the year are inserted as text, with Segno between
            ' Anno and the year.
            ss = ss & " Anno " & Segno & " " & Year_Renamed
        End If
        Dim R As New ADODB.Recordset
        With R
            ' The single row from SUM is read below; EOF is checked first so an empty result
            ' leaves the 0 default.
            .Open(ss, cn, 1, 2)
            If Not .EOF Then
                If Not IsNt(.Fields("Totale").Value) Then
                    xPrevotal = .Fields("Totale").Value
                End If
            End If
            .Close()
        End With
        R = Nothing
        ' Returns 0 or the Totale read above, after the recordset has been closed.
        Return xPrevotal
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Function

End Module
