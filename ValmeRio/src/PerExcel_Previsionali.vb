' Builds SQL text for financial-planning data on the shared connection cn and runs it. Two subs
' drop and recreate the view ElencoPerPianFin, which lists each project with the seat and the
' years in which it has activity. Two functions sum the monthly columns of ProventiPartners up to
' a chosen month, with optional filters. CreaVistaPrevisionali and CreaVistaPrevisionaliProg write
' the same view name, so the sub that ran last decides the view's contents. Both summing functions
' build their query in the module field ss, so each call overwrites the text left by the previous
' one.
Partial Module PerExcel_Previsionali
    Private NomeFile As String
    Dim ssq As String
    Private P As Double
    Private PP As Double
    Private P1 As Double
    Private PP1 As Double
    Dim N As Double
    Private RigArr As Double
    Private ArrSedi() As Double
    Private DComodo As Date
    Private Passi As Double
    Private Passo_attuale As Double
    Private iii As Double
    Private SiNo As Boolean
    Private C_Campo As Double
    Private RigaInizio As Integer
    Private N_Interim As Double
    Private DataComodo As Date
    Private Debito As Double
    Private Credito As Double
    ''' <summary>
    ''' Query text shared by F_PrevIntroiti and F_PrevIntroitiCash; each of them rebuilds it from
    ''' scratch on every call.
    ''' </summary>
    Dim ss As String
    Private DaComo As Date
    Dim Memory As String
    Private dAtt As New ADODB.Recordset
    Private rc As New ADODB.Recordset
    ''' <summary>
    ''' Decides parity from the last character of the number's decimal text, not by arithmetic. It
    ''' starts as True and turns False only when that digit is 0, 2, 4, 6 or 8.
    ''' </summary>
    Public Function F_Dispari(ByRef Num As Integer)
        F_Dispari = True
        ' Right turns Num into text first, so for 14 the tested character is "4" and the result is
        ' False. For -7 the character is "7" and the result is True, because the sign is never
        ' examined.
        Select Case Right(Num, 1)
            Case 2
                F_Dispari = False
                Exit Function
            Case 4
                F_Dispari = False
                Exit Function
            Case 6
                F_Dispari = False
                Exit Function
            Case 8
                F_Dispari = False
                Exit Function
            Case 0
                F_Dispari = False
                Exit Function
        End Select

    End Function
    Public Function F_AggiornaRendiconto(ByRef C_Progetto As Double) As Boolean
        ' Returns True at once; C_Progetto is never read.
        F_AggiornaRendiconto = True
        Exit Function
L4:
        F_AggiornaRendiconto = False
    End Function
    ''' <summary>
    ''' Replaces the view with the UNION of four SELECTs, each yielding ID, TitoloBreve, a seat
    ''' column and Anno. UNION drops duplicate rows, so a project/seat/year found by several blocks
    ''' appears once. C_tipo takes no part in the SQL.
    ''' </summary>
    Public Sub CreaVistaPrevisionali(ByRef C_Sede As Double, ByRef AnnoPrev As Integer, ByRef C_Progetto As Double, ByRef C_tipo As Double)
        ' Lets the DROP fail without stopping the sub, for example when the view does not exist
        ' yet, so the CREATE below still runs.
        On Error Resume Next
        Sql = "DROP View ElencoPerPianFin "
        cn.Execute(Sql)
        Sql = "Create View ElencoPerPianFin as ("

        Sql = Sql & vbCrLf & "SELECT  "
        Sql = Sql & vbCrLf & " progetti.ID, "
        Sql = Sql & vbCrLf & " progetti.TitoloBreve, "
        Sql = Sql & vbCrLf & " progetti.IdSede, "
        Sql = Sql & vbCrLf & " YEAR(datereport.IdData) AS Anno"
        Sql = Sql & vbCrLf & " FROM"
        Sql = Sql & vbCrLf & " progetti "
        Sql = Sql & vbCrLf & " INNER JOIN"
        Sql = Sql & vbCrLf & " datereport ON progetti.ID = datereport.ID"
        Sql = Sql & vbCrLf & " where "
        Sql = Sql & vbCrLf & " ("
        ' Project 10000001 is kept out of the first three blocks and handled only by the fourth
        ' block.
        Sql = Sql & vbCrLf & " (progetti.chiuso =0  ) and (progetti.id > 10000001)"
        ' Counts only report dates that fall between the project's start and its extended end, so
        ' stray dates outside that window add no years.
        Sql = Sql & vbCrLf & " and (datereport.IdData BETWEEN progetti.IdDateStart AND progetti.IdDateProroga)"
        ' The seat filter is appended only when IsNt(C_Sede) holds; otherwise projects of every
        ' seat are listed. The same rule governs the project filter below.
        If IsNt(C_Sede) Then
            Sql = Sql & vbCrLf & "  and (progetti.Idsede=" & C_Sede
            Sql = Sql & vbCrLf & " )"
        End If
        If IsNt(C_Progetto) Then
            Sql = Sql & vbCrLf & "  and (progetti.Id=" & C_Progetto
            Sql = Sql & vbCrLf & " )"
        End If
        ' The clause is "greater than the year before", so for AnnoPrev = N it reads "> N-1". Only
        ' projects whose extended end falls in year N or later are kept. An AnnoPrev of 0 uses the
        ' current year as N.
        Sql = Sql & vbCrLf & "  and year(IdDateProroga) >"
        If AnnoPrev = 0 Then
            Sql = Sql & Year(Today) - 1
        Else
            Sql = Sql & AnnoPrev - 1
        End If
        ' LIKE with no wildcard works as a match on the whole text 'report'.
        Sql = Sql & vbCrLf & " and KindOfReport like  'report'"
        Sql = Sql & vbCrLf & " )"
        Sql = Sql & vbCrLf & " GROUP BY "
        Sql = Sql & vbCrLf & " progetti.ID, "
        Sql = Sql & vbCrLf & " progetti.IdSede, "
        Sql = Sql & vbCrLf & " progetti.TitoloBreve, "
        Sql = Sql & vbCrLf & " YEAR(datereport.IdData)"
        ' Second block: adds each qualifying project's start year, so a project with no report
        ' dates still shows up at least once.
        Sql = Sql & vbCrLf & " UNION"
        Sql = Sql & vbCrLf & " SELECT  "
        Sql = Sql & vbCrLf & " progetti.ID, "
        Sql = Sql & vbCrLf & " progetti.TitoloBreve, "
        Sql = Sql & vbCrLf & " progetti.IdSede, "
        Sql = Sql & vbCrLf & " YEAR(Iddatestart) AS Anno"
        Sql = Sql & vbCrLf & " FROM"
        Sql = Sql & vbCrLf & " progetti "
        Sql = Sql & vbCrLf & " where "
        Sql = Sql & vbCrLf & " (progetti.chiuso =0  )  and (progetti.id > 10000001)"
        If IsNt(C_Sede) Then
            Sql = Sql & vbCrLf & "  and (progetti.Idsede=" & C_Sede
            Sql = Sql & vbCrLf & " )"
        End If
        If IsNt(C_Progetto) Then
            Sql = Sql & vbCrLf & "  and (progetti.Id=" & C_Progetto
            Sql = Sql & vbCrLf & " )"
        End If
        Sql = Sql & vbCrLf & "  and year(IdDateProroga) >"
        If AnnoPrev = 0 Then
            Sql = Sql & Year(Today) - 1
        Else
            Sql = Sql & AnnoPrev - 1
        End If
        Sql = Sql & vbCrLf & " GROUP BY "
        Sql = Sql & vbCrLf & " progetti.ID, "
        Sql = Sql & vbCrLf & " progetti.IdSede, "
        Sql = Sql & vbCrLf & " progetti.TitoloBreve, "
        Sql = Sql & vbCrLf & " YEAR(Iddatestart)"
        ' Third block: adds the years of postings in partitadoppia linked through
        ' IDprogettorendiconto. The seat column comes from IdSedeAmm, while the filter tests
        ' progetti.idsede, so a row's seat can differ from the project's own seat.
        Sql = Sql & vbCrLf & " UNION"
        Sql = Sql & vbCrLf & " SELECT  "
        Sql = Sql & vbCrLf & " progetti.ID, "
        Sql = Sql & vbCrLf & " progetti.TitoloBreve, "
        Sql = Sql & vbCrLf & " partitadoppia.IdSedeAmm, "
        Sql = Sql & vbCrLf & " YEAR(Datatransazione) AS Anno"
        Sql = Sql & vbCrLf & " FROM"
        Sql = Sql & vbCrLf & " progetti "
        Sql = Sql & vbCrLf & " INNER JOIN"
        Sql = Sql & vbCrLf & " partitadoppia ON progetti.ID = partitadoppia.IDprogettorendiconto"
        Sql = Sql & vbCrLf & " where "
        Sql = Sql & vbCrLf & " (progetti.chiuso =0  )  and (progetti.id > 10000001)"
        If IsNt(C_Sede) Then
            Sql = Sql & vbCrLf & "  and (progetti.idsede=" & C_Sede
            Sql = Sql & vbCrLf & " )"
        End If
        If IsNt(C_Progetto) Then
            Sql = Sql & vbCrLf & "  and (progetti.Id=" & C_Progetto
            Sql = Sql & vbCrLf & " )"
        End If
        Sql = Sql & vbCrLf & "  and year(IdDateProroga) >"
        If AnnoPrev = 0 Then
            Sql = Sql & Year(Today) - 1
        Else
            Sql = Sql & AnnoPrev - 1
        End If
        Sql = Sql & vbCrLf & " GROUP BY "
        Sql = Sql & vbCrLf & " progetti.ID, "
        Sql = Sql & vbCrLf & " partitadoppia.IdSedeAmm, "
        Sql = Sql & vbCrLf & " progetti.TitoloBreve, "
        Sql = Sql & vbCrLf & " YEAR(Datatransazione)"
        ' Fourth block: applies only to project 10000001. It keeps postings on the account
        ' returned by Id_ContoIntroiti(), filters the seat on IdSedeAmm and ignores C_Progetto.
        Sql = Sql & vbCrLf & " UNION"
        Sql = Sql & vbCrLf & " SELECT  "
        Sql = Sql & vbCrLf & " progetti.ID, "
        Sql = Sql & vbCrLf & " progetti.TitoloBreve, "
        Sql = Sql & vbCrLf & " partitadoppia.IdSedeAmm, "
        Sql = Sql & vbCrLf & " YEAR(Datatransazione) AS Anno"
        Sql = Sql & vbCrLf & " FROM"
        Sql = Sql & vbCrLf & " progetti "
        Sql = Sql & vbCrLf & " INNER JOIN"
        Sql = Sql & vbCrLf & " partitadoppia ON progetti.ID = partitadoppia.IDprogettorendiconto"
        Sql = Sql & vbCrLf & " where "
        Sql = Sql & vbCrLf & " (progetti.id = 10000001) "
        Sql = Sql & vbCrLf & " AND (partitadoppia.idconto = " & Id_ContoIntroiti() & ")"
        If IsNt(C_Sede) Then
            Sql = Sql & vbCrLf & "  and (partitadoppia.IdSedeAmm=" & C_Sede
            Sql = Sql & vbCrLf & " )"
        End If
        ' Unlike the other blocks, this one requires the posting year to equal N exactly. With
        ' AnnoPrev = 0, N is the current year.
        Sql = Sql & vbCrLf & "  and year(Datatransazione) ="
        If AnnoPrev = 0 Then
            Sql = Sql & Year(Today)
        Else
            Sql = Sql & AnnoPrev
        End If
        Sql = Sql & vbCrLf & " GROUP BY "
        Sql = Sql & vbCrLf & " progetti.ID, "
        Sql = Sql & vbCrLf & " partitadoppia.IdSedeAmm, "
        Sql = Sql & vbCrLf & " progetti.TitoloBreve, "
        Sql = Sql & vbCrLf & " YEAR(Datatransazione)"

        Sql = Sql & vbCrLf & ")"

        ' From here any failure of the CREATE goes to L4, whose Resume Next continues at Exit Sub,
        ' so the caller gets no error either way.
        On Error GoTo L4
        cn.Execute(Sql)
        Exit Sub
L4:
        Resume Next
    End Sub
    ''' <summary>
    ''' Writes the same ElencoPerPianFin view as CreaVistaPrevisionali, with the same first two
    ''' blocks. It differs in two ways: the posting block filters only by project, and there is no
    ''' block for project 10000001.
    ''' </summary>
    Public Sub CreaVistaPrevisionaliProg(ByRef C_Sede As Double, ByRef AnnoPrev As Integer, ByRef C_Progetto As Double, ByRef C_tipo As Double)
        On Error Resume Next
        Sql = "DROP View ElencoPerPianFin "
        cn.Execute(Sql)
        Sql = "Create View ElencoPerPianFin as ("

        Sql = Sql & vbCrLf & "SELECT  "
        Sql = Sql & vbCrLf & " progetti.ID, "
        Sql = Sql & vbCrLf & " progetti.TitoloBreve, "
        Sql = Sql & vbCrLf & " progetti.IdSede, "
        Sql = Sql & vbCrLf & " YEAR(datereport.IdData) AS Anno"
        Sql = Sql & vbCrLf & " FROM"
        Sql = Sql & vbCrLf & " progetti "
        Sql = Sql & vbCrLf & " INNER JOIN"
        Sql = Sql & vbCrLf & " datereport ON progetti.ID = datereport.ID"
        Sql = Sql & vbCrLf & " where "
        Sql = Sql & vbCrLf & " ("
        Sql = Sql & vbCrLf & " (progetti.chiuso =0  ) and (progetti.id > 10000001)"
        Sql = Sql & vbCrLf & " and (datereport.IdData BETWEEN progetti.IdDateStart AND progetti.IdDateProroga)"
        If IsNt(C_Sede) Then
            Sql = Sql & vbCrLf & "  and (progetti.Idsede=" & C_Sede
            Sql = Sql & vbCrLf & " )"
        End If
        If IsNt(C_Progetto) Then
            Sql = Sql & vbCrLf & "  and (progetti.Id=" & C_Progetto
            Sql = Sql & vbCrLf & " )"
        End If
        Sql = Sql & vbCrLf & "  and year(IdDateProroga) >"
        If AnnoPrev = 0 Then
            Sql = Sql & Year(Today) - 1
        Else
            Sql = Sql & AnnoPrev - 1
        End If
        Sql = Sql & vbCrLf & " and KindOfReport like  'report'"
        Sql = Sql & vbCrLf & " )"
        Sql = Sql & vbCrLf & " GROUP BY "
        Sql = Sql & vbCrLf & " progetti.ID, "
        Sql = Sql & vbCrLf & " progetti.IdSede, "
        Sql = Sql & vbCrLf & " progetti.TitoloBreve, "
        Sql = Sql & vbCrLf & " YEAR(datereport.IdData)"
        Sql = Sql & vbCrLf & " UNION"
        Sql = Sql & vbCrLf & " SELECT  "
        Sql = Sql & vbCrLf & " progetti.ID, "
        Sql = Sql & vbCrLf & " progetti.TitoloBreve, "
        Sql = Sql & vbCrLf & " progetti.IdSede, "
        Sql = Sql & vbCrLf & " YEAR(Iddatestart) AS Anno"
        Sql = Sql & vbCrLf & " FROM"
        Sql = Sql & vbCrLf & " progetti "
        Sql = Sql & vbCrLf & " where "
        Sql = Sql & vbCrLf & " (progetti.chiuso =0  )  and (progetti.id > 10000001)"
        If IsNt(C_Sede) Then
            Sql = Sql & vbCrLf & "  and (progetti.Idsede=" & C_Sede
            Sql = Sql & vbCrLf & " )"
        End If
        If IsNt(C_Progetto) Then
            Sql = Sql & vbCrLf & "  and (progetti.Id=" & C_Progetto
            Sql = Sql & vbCrLf & " )"
        End If
        Sql = Sql & vbCrLf & "  and year(IdDateProroga) >"
        If AnnoPrev = 0 Then
            Sql = Sql & Year(Today) - 1
        Else
            Sql = Sql & AnnoPrev - 1
        End If
        Sql = Sql & vbCrLf & " GROUP BY "
        Sql = Sql & vbCrLf & " progetti.ID, "
        Sql = Sql & vbCrLf & " progetti.IdSede, "
        Sql = Sql & vbCrLf & " progetti.TitoloBreve, "
        Sql = Sql & vbCrLf & " YEAR(Iddatestart)"
        Sql = Sql & vbCrLf & " UNION"
        Sql = Sql & vbCrLf & " SELECT  "
        Sql = Sql & vbCrLf & " progetti.ID, "
        Sql = Sql & vbCrLf & " progetti.TitoloBreve, "
        Sql = Sql & vbCrLf & " partitadoppia.IdSedeAmm, "
        Sql = Sql & vbCrLf & " YEAR(Datatransazione) AS Anno"
        Sql = Sql & vbCrLf & " FROM"
        Sql = Sql & vbCrLf & " progetti "
        Sql = Sql & vbCrLf & " INNER JOIN"
        Sql = Sql & vbCrLf & " partitadoppia ON progetti.ID = partitadoppia.IDprogettorendiconto"
        Sql = Sql & vbCrLf & " where "
        ' The seat filter is absent in this block, so posting years are listed for every IdSedeAmm
        ' even when C_Sede is set.
        Sql = Sql & vbCrLf & " (progetti.chiuso =0  )  and (progetti.id > 10000001)"
        If IsNt(C_Progetto) Then
            Sql = Sql & vbCrLf & "  and (progetti.Id=" & C_Progetto
            Sql = Sql & vbCrLf & " )"
        End If
        Sql = Sql & vbCrLf & "  and year(IdDateProroga) >"
        If AnnoPrev = 0 Then
            Sql = Sql & Year(Today) - 1
        Else
            Sql = Sql & AnnoPrev - 1
        End If
        Sql = Sql & vbCrLf & " GROUP BY "
        Sql = Sql & vbCrLf & " progetti.ID, "
        Sql = Sql & vbCrLf & " partitadoppia.IdSedeAmm, "
        Sql = Sql & vbCrLf & " progetti.TitoloBreve, "
        Sql = Sql & vbCrLf & " YEAR(Datatransazione)"
        ' Closes the view body; with no fourth block, the UNION ends at the posting block.
        Sql = Sql & vbCrLf & ")"

        On Error GoTo L3
        cn.Execute(Sql)
        Exit Sub
L3:
        Resume Next
    End Sub
    ''' <summary>
    ''' Returns the planned total from ProventiPartners up to month Month_Renamed, or 0 when the
    ''' query yields nothing that IsNt accepts. The result is untyped, so callers receive an Object.
    ''' </summary>
    Public Function F_PrevIntroiti(ByRef C_Sede As Double, ByRef C_Progetto As Double, ByRef Segno As String, ByRef Year_Renamed As Double, ByRef Month_Renamed As Double)
        F_PrevIntroiti = 0
        ' Builds a running sum of the month columns. For Month_Renamed = 3 the text is "SUM(Mese1
        ' + Mese2 + Mese3)". Any value of 1 or less keeps Mese1 alone, and any value of 12 or more
        ' adds all twelve.
        ss = "Select SUM("
        ss = ss & "Mese1"
        If Month_Renamed > 1 Then ss = ss & " + Mese2"
        If Month_Renamed > 2 Then ss = ss & " + Mese3"
        If Month_Renamed > 3 Then ss = ss & " + Mese4"
        If Month_Renamed > 4 Then ss = ss & " + Mese5"
        If Month_Renamed > 5 Then ss = ss & " + Mese6"
        If Month_Renamed > 6 Then ss = ss & " + Mese7"
        If Month_Renamed > 7 Then ss = ss & " + Mese8"
        If Month_Renamed > 8 Then ss = ss & " + Mese9"
        If Month_Renamed > 9 Then ss = ss & " + Mese10"
        If Month_Renamed > 10 Then ss = ss & " + Mese11"
        If Month_Renamed > 11 Then ss = ss & " + Mese12"
        ss = ss & " ) As Totale"
        ss = ss & " FROM "
        ss = ss & " ProventiPartners   "
        If IsNt(C_Progetto) Then
            ' Looks for "where" already in ss to choose between starting the WHERE clause and
            ' chaining with AND. The first filter added always opens the clause, because ss
            ' contains no "where" before it.
            Select Case InStr(1, ss, "where")
                Case Is > 0
                    ss = ss & " and "
                Case Else
                    ss = ss & " where "
            End Select
            ss = ss & " IdProgetto= " & C_Progetto
        End If
        If IsNt(C_Sede) Then
            Select Case InStr(1, ss, "where")
                Case Is > 0
                    ss = ss & " and "
                Case Else
                    ss = ss & " where "
            End Select
            ss = ss & " idsede = " & C_Sede
        End If
        If IsNt(Year_Renamed) Then
            Select Case InStr(1, ss, "where")
                Case Is > 0
                    ss = ss & " and "
                Case Else
                    ss = ss & " where "
            End Select
            ' Segno is inserted as the comparison operator. For Segno "<=" and year Y the clause
            ' reads "Anno <= Y".
            ss = ss & " Anno " & Segno & " " & Year_Renamed
        End If
        Dim AntR As New ADODB.Recordset
        ' ADO constants 1 and 2 ask for a keyset cursor with pessimistic locking.
        AntR.Open(ss, cn, 1, 2)
        ' A SUM over no matching rows still returns one row, but its Totale is NULL. The value is
        ' copied only when IsNt accepts it; otherwise the 0 set at the start is returned.
        If Not AntR.EOF Then
            If IsNt(AntR.Fields("Totale").Value) = True Then F_PrevIntroiti = AntR.Fields("Totale").Value
        End If
        AntR.Close()
        AntR = Nothing
        Exit Function
ERR_Renamed:
        MsgBox(Err.Description)
        Resume Next
    End Function
    ''' <summary>
    ''' Same total as F_PrevIntroiti, restricted to rows with IdTipoContributo = 1.
    ''' </summary>
    Public Function F_PrevIntroitiCash(ByRef C_Sede As Double, ByRef C_Progetto As Double, ByRef Segno As String, ByRef Year_Renamed As Double, ByRef Month_Renamed As Double)
        F_PrevIntroitiCash = 0
        ss = "Select SUM("
        ss = ss & "Mese1"
        If Month_Renamed > 1 Then ss = ss & " + Mese2"
        If Month_Renamed > 2 Then ss = ss & " + Mese3"
        If Month_Renamed > 3 Then ss = ss & " + Mese4"
        If Month_Renamed > 4 Then ss = ss & " + Mese5"
        If Month_Renamed > 5 Then ss = ss & " + Mese6"
        If Month_Renamed > 6 Then ss = ss & " + Mese7"
        If Month_Renamed > 7 Then ss = ss & " + Mese8"
        If Month_Renamed > 8 Then ss = ss & " + Mese9"
        If Month_Renamed > 9 Then ss = ss & " + Mese10"
        If Month_Renamed > 10 Then ss = ss & " + Mese11"
        If Month_Renamed > 11 Then ss = ss & " + Mese12"
        ss = ss & " ) As Totale"
        ss = ss & " FROM "
        ss = ss & " ProventiPartners   "
        If IsNt(C_Progetto) Then
            Select Case InStr(1, ss, "where")
                Case Is > 0
                    ss = ss & " and "
                Case Else
                    ss = ss & " where "
            End Select
            ss = ss & " IdProgetto= " & C_Progetto
        End If
        If IsNt(C_Sede) Then
            Select Case InStr(1, ss, "where")
                Case Is > 0
                    ss = ss & " and "
                Case Else
                    ss = ss & " where "
            End Select
            ss = ss & " idsede = " & C_Sede
        End If
        If IsNt(Year_Renamed) Then
            Select Case InStr(1, ss, "where")
                Case Is > 0
                    ss = ss & " and "
                Case Else
                    ss = ss & " where "
            End Select
            ss = ss & " Anno " & Segno & " " & Year_Renamed
        End If
        ' The contribution-type filter is added in every case, so the finished query always has a
        ' WHERE clause, even when no other filter applies.
        Select Case InStr(1, ss, "where")
            Case Is > 0
                ss = ss & " and "
            Case Else
                ss = ss & " where "
        End Select
        ss = ss & " IdTipoContributo=1"
        ' Each call opens its own recordset and closes and releases it before returning, so no
        ' cursor survives between calls.
        Dim AntR As New ADODB.Recordset
        AntR.Open(ss, cn, 1, 2)
        If Not AntR.EOF Then
            If IsNt(AntR.Fields("Totale").Value) = True Then F_PrevIntroitiCash = AntR.Fields("Totale").Value
        End If
        AntR.Close()
        AntR = Nothing
        Exit Function
ERR_Renamed:
        MsgBox(Err.Description)
        Resume Next

    End Function
End Module
