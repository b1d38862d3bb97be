' Reads projects, double-entry bookings (partitadoppia), report dates and per-project settings
' through ADODB queries, and turns them into dates, shares, counts and type codes for the budget
' and accounting screens. The accounting start and end dates widen the project's own dates so they
' cover every booking. F_DateStartContab does this through F_DataMinima, and F_DateEndContab does
' it through F_DataMassima and HaRegistrazioni. CaricaDateReport fills the shared ArrDate array
' from F_DateStart, the report and revision dates, and F_NumeroRevisioneFine. The module-level
' strings Ssql and TblOutput are rebuilt by each query builder that uses them.
' F_NumeroMaxInterimFine and F_NumeroRevisioneFine read the global Id_Progetto, so it must be set
' before they are called.
Imports ADODB
Partial Module FunzioniBudget
    ''' <summary>
    ''' Returns the project's IdDateStart from progetti. It returns Today when IsNt rejects the id,
    ''' and the zero OLE Automation date when no project row matches. CaricaDateReport uses it to
    ''' seed ArrDate(0).
    ''' </summary>
    Public Function F_DateStart(ByRef C_Progetto As Double) As Date
        Dim Rs As ADODB.Recordset

        F_DateStart = Today
        If IsNt(C_Progetto) Then Exit Function

        Rs = New ADODB.Recordset
        ' The two 3s are the ADO values adOpenStatic and adLockOptimistic, used by every
        ' Recordset.Open call in this module.
        Rs.Open("select * from progetti where id = " & C_Progetto, cn, 3, 3)
        ' The default is reset only after the IsNt check. A rejected id therefore keeps Today,
        ' while a missing row gets the zero date.
        F_DateStart = Date.FromOADate(0)
        If Rs.EOF = False Then F_DateStart = CDate(Rs.Fields("IdDateStart").Value)
        Rs.Close()
    End Function
    'funzione che mi restituisce la data di inizio progetto per la sezione contabilità rendiconto
    Public Function F_DateStartContab(ByRef C_Progetto As Double) As Date
        Dim Rs As ADODB.Recordset
        ' The result is the earlier of the project start and the first booking found by
        ' F_DataMinima. For example, a start in March and a first booking in January gives
        ' January. F_DataMinima returns Today when there are no bookings, so a project with no
        ' bookings whose start lies after today gets Today.
        F_DateStartContab = Today
        If IsNt(C_Progetto) = True Then Exit Function
        Rs = New ADODB.Recordset
        Rs.Open("select * from progetti where id = " & C_Progetto, cn, 3, 3)
        If Rs.EOF = False Then
            F_DateStartContab = CDate(Rs.Fields("IdDateStart").Value)
        End If
        Rs.Close()

        'se la data è maggiore della prima registrazione devo mettere quella della registrazione
        Dim DataProgetto As Date = F_DataMinima(C_Progetto)
        If F_DateStartContab > DataProgetto Then
            F_DateStartContab = F_DataMinima(C_Progetto)
        End If

    End Function
    'funzione che mi restituisce la data di inizio per la sezione contabilità sede (la prende dalla partita doppia: MIN(data fattura) come inizio)
    Public Function F_DateStartContabSede(ByRef C_Sede As Double) As Date
        Dim Rs As ADODB.Recordset
        F_DateStartContabSede = Today
        If IsNt(C_Sede) = True Then Exit Function
        Rs = New ADODB.Recordset
        ' LaDataDef is the ceiling. The invoice minimum replaces it only when it is earlier, so an
        ' office with no invoices gets LaDataDef rather than Today.
        F_DateStartContabSede = LaDataDef()

        ' MIN without GROUP BY still returns one row when no invoice matches, holding a null. EOF
        ' stays False, and the null is caught by the IsNt test below.
        Rs.Open("select min(datafattura) as iddatestart from partitadoppia where idsedecompetenza = " & C_Sede, cn, 3, 3)


        If Rs.EOF = False Then
            If Not IsNt(Rs.Fields("IdDateStart").Value) _
                AndAlso F_DateStartContabSede > CDate(Rs.Fields("IdDateStart").Value) Then
                F_DateStartContabSede = CDate(Rs.Fields("IdDateStart").Value)

            End If

        End If
        Rs.Close()
    End Function
    'funzione che mi restituisce la data di inizio per la sezione contabilità stato (la prende dalla partita doppia: MIN(data fattura) come inizio)
    Public Function F_DateStartContabStato(ByRef C_Stato As Double) As Date
        Dim Rs As ADODB.Recordset
        F_DateStartContabStato = Today
        If IsNt(C_Stato) = True Then Exit Function
        Rs = New ADODB.Recordset
        ' This applies the same rule as the office version, but the minimum runs over the invoices
        ' of every office whose elencosedi row carries this idStato.
        F_DateStartContabStato = LaDataDef()
        Ssql = "select min(datafattura) as iddatestart from  "
        Ssql = Ssql & " partitadoppia"
        Ssql = Ssql & " inner join elencosedi on elencosedi.idsede=partitadoppia.idsedecompetenza"
        Ssql = Ssql & " where idStato = " & C_Stato

        Rs.Open(Ssql, cn, 3, 3)
        If Rs.EOF = False Then
            If Not IsNt(Rs.Fields("IdDateStart").Value) _
                AndAlso F_DateStartContabStato > CDate(Rs.Fields("IdDateStart").Value) Then F_DateStartContabStato = CDate(Rs.Fields("IdDateStart").Value)

        End If
        Rs.Close()
    End Function
    'funzione che mi restituisce la data di fine progetto per la sezione contabilità (prendendo in considerazione anche l'eventuale proroga)
    Public Function F_DateEndContab(ByRef C_Progetto As Double) As Date
        Dim Rs As ADODB.Recordset

        ' The end date comes from IdDateProroga; Today is kept for an id IsNt rejects or when no
        ' project row matches. The result is then raised to the latest booking as described below.
        F_DateEndContab = Today
        If IsNt(C_Progetto) Then Exit Function

        Rs = New ADODB.Recordset
        Rs.Open("select * from progetti where id = " & C_Progetto, cn, 3, 3)

        If Rs.EOF = False Then F_DateEndContab = CDate(Rs.Fields("IdDateProroga").Value)
        Rs.Close()

        'se la data è minore dell'ultima registrazione devo mettere quella della registrazione
        Dim DataProgetto As Date = F_DataMassima(C_Progetto)
        ' F_DataMassima returns Today when the project has no bookings, so the end date is only
        ' moved when a booking date exists.
        If F_DateEndContab < DataProgetto AndAlso HaRegistrazioni(C_Progetto) Then
            F_DateEndContab = F_DataMassima(C_Progetto)
        End If

    End Function
    ''' <summary>
    ''' Counts the project's bookings that carry at least one of the three dates read by
    ''' F_DataMinima and F_DataMassima, and returns True when that count is above zero. Here the id
    ''' goes in as an adDouble parameter instead of being concatenated into the SQL.
    ''' </summary>
    Private Function HaRegistrazioni(ByVal C_Progetto As Double) As Boolean
        Dim Cmd As New ADODB.Command
        Dim Rs As ADODB.Recordset
        Cmd.ActiveConnection = cn
        Cmd.CommandText = "select count(*) as quante from partitadoppia where idprogettorendiconto = ?" _
            & " and (dataTransazione is not null or DataReport is not null or datafattura is not null)"
        Cmd.Parameters.Append(Cmd.CreateParameter("idprogetto", DataTypeEnum.adDouble, ParameterDirectionEnum.adParamInput, , C_Progetto))
        Rs = Cmd.Execute()
        ' COUNT(*) without GROUP BY always yields one row, so the field is read without an EOF
        ' check.
        HaRegistrazioni = CDbl(Rs.Fields("quante").Value) > 0
        Rs.Close()
    End Function
    Public Function F_DataMinima(ByRef C_Progetto As Double) As Date
        Dim Rs As ADODB.Recordset

        ' Today is returned for an id IsNt rejects. For other ids, MaxValue is a sentinel that any
        ' real date compares below, and it is mapped back to Today at the end.
        F_DataMinima = Today
        If IsNt(C_Progetto) Then Exit Function
        F_DataMinima = Date.MaxValue

        Rs = New ADODB.Recordset
        ' The same Recordset object is closed and reopened for each of the three date columns.
        Rs.Open("select min(dataTransazione) as iddatestart from partitadoppia where idprogettorendiconto = " & C_Progetto, cn, 3, 3)

        If Rs.EOF = False Then
            ' The first non-null minimum is taken outright; the next two only lower it. Today is
            ' returned only when all three minimums are null.
            If IsNt(Rs.Fields("IdDateStart").Value) = False Then
                F_DataMinima = CDate(Rs.Fields("IdDateStart").Value)
            End If
        End If
        Rs.Close()

        Rs.Open("select min(DataReport) as iddatestart from partitadoppia where idprogettorendiconto = " & C_Progetto, cn, 3, 3)
        If Rs.EOF = False Then
            If IsNt(Rs.Fields("IdDateStart").Value) = False AndAlso F_DataMinima > CDate(Rs.Fields("IdDateStart").Value) Then
                F_DataMinima = CDate(Rs.Fields("IdDateStart").Value)
            End If
        End If
        Rs.Close()

        Rs.Open("select min(datafattura) as iddatestart from partitadoppia where idprogettorendiconto = " & C_Progetto, cn, 3, 3)
        If Rs.EOF = False Then
            If IsNt(Rs.Fields("IdDateStart").Value) = False AndAlso F_DataMinima > CDate(Rs.Fields("IdDateStart").Value) Then
                F_DataMinima = CDate(Rs.Fields("IdDateStart").Value)
            End If
        End If
        Rs.Close()
        If F_DataMinima = Date.MaxValue Then F_DataMinima = Today


    End Function
    Public Function F_DataMassima(ByRef C_Progetto As Double) As Date
        Dim Rs As ADODB.Recordset

        F_DataMassima = Today
        If IsNt(C_Progetto) Then Exit Function
        ' MinValue is a sentinel that any real date compares above. For example, a transaction
        ' maximum in May, a report maximum in June and an invoice maximum in April give June.
        F_DataMassima = Date.MinValue

        Rs = New ADODB.Recordset
        Rs.Open("select max(dataTransazione) as iddatestart from partitadoppia where idprogettorendiconto = " & C_Progetto, cn, 3, 3)
        If Rs.EOF = False Then
            If IsNt(Rs.Fields("IdDateStart").Value) = False Then
                F_DataMassima = CDate(Rs.Fields("IdDateStart").Value)
            End If
        End If
        ' This mirrors F_DataMinima: the first non-null maximum is taken and the next two only
        ' raise it. Today is returned only when all three maximums are null.
        Rs.Close()

        Rs.Open("select max(DataReport) as iddatestart from partitadoppia where idprogettorendiconto = " & C_Progetto, cn, 3, 3)
        If Rs.EOF = False Then
            If IsNt(Rs.Fields("IdDateStart").Value) = False AndAlso F_DataMassima < CDate(Rs.Fields("IdDateStart").Value) Then
                F_DataMassima = CDate(Rs.Fields("IdDateStart").Value)
            End If
        End If
        Rs.Close()

        Rs.Open("select max(datafattura) as iddatestart from partitadoppia where idprogettorendiconto = " & C_Progetto, cn, 3, 3)
        If Rs.EOF = False Then
            If IsNt(Rs.Fields("IdDateStart").Value) = False AndAlso F_DataMassima < CDate(Rs.Fields("IdDateStart").Value) Then
                F_DataMassima = CDate(Rs.Fields("IdDateStart").Value)
            End If
        End If
        Rs.Close()
        If F_DataMassima = Date.MinValue Then F_DataMassima = Today
    End Function
    ''' <summary>
    ''' Reads the same IdDateProroga column as F_DateProroga and F_DateEndContab, but does not widen
    ''' the date to cover bookings. It returns the zero OLE Automation date for a rejected id or a
    ''' missing row.
    ''' </summary>
    Public Function F_DateEnd(ByRef C_Progetto As Double) As Date
        Dim Rs As ADODB.Recordset

        F_DateEnd = Date.FromOADate(0)
        If IsNt(C_Progetto) Then Exit Function

        Rs = New ADODB.Recordset
        Rs.Open("select * from progetti where id = " & C_Progetto, cn, 3, 3)

        F_DateEnd = Date.FromOADate(0)
        If Rs.EOF = False Then F_DateEnd = CDate(Rs.Fields("IdDateProroga").Value)
        Rs.Close()
    End Function
    ''' <summary>
    ''' The extension date read here is the cutoff used by F_NumeroMaxInterimFine and
    ''' F_NumeroRevisioneFine. The zero date is returned when the id is rejected or no row matches.
    ''' </summary>
    Public Function F_DateProroga(ByRef C_Progetto As Double) As Date
        Dim Rs As ADODB.Recordset

        F_DateProroga = Date.FromOADate(0)
        If IsNt(C_Progetto) Then Exit Function

        Rs = New ADODB.Recordset
        Rs.Open("select * from progetti where id = " & C_Progetto, cn, 3, 3)
        F_DateProroga = Date.FromOADate(0)
        If Rs.EOF = False Then F_DateProroga = CDate(Rs.Fields("IdDateProroga").Value)
        Rs.Close()
    End Function
    ''' <summary>
    ''' Maps an EU letter, a type C_tipo and a location C_Dove to a numeric code. The return is 0
    ''' for a type IsNt rejects, for an unrecognised EU string, and for type and letter pairs that
    ''' no case handles.
    ''' </summary>
    Public Function F_IdTipoFin(ByRef EU As String, ByRef C_tipo As Double, ByRef C_Dove As Double) As Double
        F_IdTipoFin = 0
        If IsNt(C_tipo) Then Exit Function
        ' C_Dove is ByRef, so this default of 1 is written back into the caller's variable.
        If IsNt(C_Dove) Then C_Dove = 1
        ' For "A" only C_tipo 1 gives a code: 1 when C_Dove is 1, otherwise 2. Any other type
        ' leaves 0.
        If EU = "A" Then
            Select Case C_tipo
                Case 1
                    Select Case C_Dove
                        Case 1
                            F_IdTipoFin = 1
                        Case Else
                            F_IdTipoFin = 2
                    End Select
            End Select

        ElseIf EU = "E" Then
            ' For "E", type 1 gives 3 or 4, and types 4 to 6 give 5 or 6, the lower value when
            ' C_Dove is 1. Types 2 and 3 give 7 whatever C_Dove is. For example, EU "E", C_tipo 5
            ' and C_Dove 3 give 6.
            Select Case C_tipo
                Case 1
                    Select Case C_Dove
                        Case 1
                            F_IdTipoFin = 3
                        Case Else
                            F_IdTipoFin = 4
                    End Select
                Case 2
                    Select Case C_Dove
                        Case 1
                            F_IdTipoFin = 7
                        Case Else
                            F_IdTipoFin = 7
                    End Select
                Case 3
                    Select Case C_Dove
                        Case 1
                            F_IdTipoFin = 7
                        Case Else
                            F_IdTipoFin = 7
                    End Select

                Case 4
                    Select Case C_Dove
                        Case 1
                            F_IdTipoFin = 5
                        Case Else
                            F_IdTipoFin = 6
                    End Select


                Case 5
                    Select Case C_Dove
                        Case 1
                            F_IdTipoFin = 5
                        Case Else
                            F_IdTipoFin = 6
                    End Select
                Case 6
                    Select Case C_Dove
                        Case 1
                            F_IdTipoFin = 5
                        Case Else
                            F_IdTipoFin = 6
                    End Select
            End Select

        ElseIf EU = "I" Then
            ' For "I", C_tipo is ignored and only C_Dove chooses between 9 and 10.
            Select Case C_Dove
                Case 1
                    F_IdTipoFin = 9
                Case Else
                    F_IdTipoFin = 10
            End Select

        ElseIf EU = "U" Then

            ' For "U", types 1, 4, 5 and 6 give 11 or 13, and types 2 and 3 give 12 or 14, taking
            ' the first value when C_Dove is 1.
            Select Case C_tipo
                Case 1
                    Select Case C_Dove
                        Case 1
                            F_IdTipoFin = 11
                        Case Else
                            F_IdTipoFin = 13
                    End Select
                Case 2
                    Select Case C_Dove
                        Case 1
                            F_IdTipoFin = 12
                        Case Else
                            F_IdTipoFin = 14
                    End Select


                Case 3
                    Select Case C_Dove
                        Case 1
                            F_IdTipoFin = 12
                        Case Else
                            F_IdTipoFin = 14
                    End Select


                Case 4
                    Select Case C_Dove
                        Case 1
                            F_IdTipoFin = 11
                        Case Else
                            F_IdTipoFin = 13
                    End Select

                Case 5
                    Select Case C_Dove
                        Case 1
                            F_IdTipoFin = 11
                        Case Else
                            F_IdTipoFin = 13
                    End Select

                Case 6
                    Select Case C_Dove
                        Case 1
                            F_IdTipoFin = 11
                        Case Else
                            F_IdTipoFin = 13
                    End Select

            End Select
        End If
    End Function
    ''' <summary>
    ''' Counts 'report' rows in datereport for the global Id_Progetto whose IdData falls below the
    ''' extension date as formatted by MinoreStringaData. GROUP BY with HAVING yields a row only
    ''' when at least one date matches, so a row read here holds at least 1. The result is therefore
    ''' never below 1.
    ''' </summary>
    Public Function F_NumeroMaxInterimFine() As Double
        Dim rs As Recordset
        F_NumeroMaxInterimFine = 1
        If IsNt(Id_Progetto) = True Then Exit Function
        rs = New Recordset
        Ssql = " SELECT     COUNT(IdData) AS Expr1"
        Ssql = Ssql & " From datereport"
        Ssql = Ssql & " WHERE     "
        Ssql = Ssql & " (KindOfReport LIKE N'report') "
        Ssql = Ssql & " AND "
        Ssql = Ssql & " IdData < " & MinoreStringaData(F_DateProroga(Id_Progetto))
        Ssql = Ssql & " GROUP BY ID"
        Ssql = Ssql & " Having (id = " & Id_Progetto & ")"
        rs.Open(Ssql, cn, 3, 3)
        F_NumeroMaxInterimFine = 1
        If rs.EOF = False Then
            F_NumeroMaxInterimFine = CDbl(rs.Fields("Expr1").Value)
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' This is the same query for 'revision' rows, with 0 as the result when no row comes back or
    ''' Id_Progetto is rejected. CaricaDateReport uses this count to choose ArrDate(0).
    ''' </summary>
    Public Function F_NumeroRevisioneFine() As Double
        Dim rs As Recordset
        F_NumeroRevisioneFine = 0
        If IsNt(Id_Progetto) = True Then Exit Function
        rs = New Recordset
        Ssql = " SELECT     COUNT(IdData) AS Expr1"
        Ssql = Ssql & " From datereport"
        Ssql = Ssql & " WHERE     "
        Ssql = Ssql & " (KindOfReport LIKE 'revision') "
        Ssql = Ssql & " AND "
        Ssql = Ssql & " IdData < " & MinoreStringaData(F_DateProroga(Id_Progetto))
        Ssql = Ssql & " GROUP BY ID"
        Ssql = Ssql & " Having (id = " & Id_Progetto & ")"
        rs.Open(Ssql, cn, 3, 3)
        F_NumeroRevisioneFine = 0
        If rs.EOF = False Then
            F_NumeroRevisioneFine = CDbl(rs.Fields("Expr1").Value)
        End If
        rs.Close()
    End Function
    ''' <summary>
    ''' Unlike the two counters above, this one takes the project and a year explicitly and cuts off
    ''' at 31 December of Anno. It has no GROUP BY, so the aggregate returns one row with a count of
    ''' 0 when nothing matches.
    ''' </summary>
    Public Function F_NumeroRevisionePeriodo(ByRef C_Progetto As Double, ByRef Anno As Integer) As Double
        Dim rs As Recordset
        F_NumeroRevisionePeriodo = 0
        If IsNt(Anno) = True Then Exit Function
        If IsNt(C_Progetto) = True Then Exit Function
        rs = New Recordset
        Ssql = " SELECT     COUNT(IdData) AS Expr1"
        Ssql = Ssql & " From datereport"
        Ssql = Ssql & " WHERE     "
        Ssql = Ssql & " (KindOfReport LIKE 'revision') "
        Ssql = Ssql & " AND "
        Ssql = Ssql & " IdData < " & MinoreStringaData(DateSerial(Anno, 12, 31))
        Ssql = Ssql & " and (id = " & C_Progetto & ")"
        rs.Open(Ssql, cn, 3, 3)
        F_NumeroRevisionePeriodo = 0
        If rs.EOF = False Then
            If IsNt(rs.Fields("Expr1").Value) = False Then _
                F_NumeroRevisionePeriodo = CDbl(rs.Fields("Expr1").Value)
        End If
        rs.Close()
    End Function

    ''' <summary>
    ''' Loads the shared ArrDate for a project. Slot 0 holds the start, slots 1 to 12 hold the
    ''' report dates and slots 13 to 16 the revision dates, both in ascending order. Slot 17 stays
    ''' at the zero date, and so do any slots left without a date.
    ''' </summary>
    Public Sub CaricaDateReport(ByVal C_progetto As Double)

        ' Every slot is cleared first, so dates from a previously loaded project do not survive
        ' when this one has fewer.
        For i = 0 To 17
            ArrDate(i) = Date.FromOADate(0)
        Next
        Dim rs As Recordset
        Dim bFlag As Boolean
        ' For an id that IsNt rejects, the queries run with 10000001 in its place. The flag then
        ' resets this ByVal local at the end.
        If IsNt(C_progetto) = True Then bFlag = True : C_progetto = 10000001

        ArrDate(0) = F_DateStart(C_progetto)
        rs = New Recordset
        Ssql = " SELECT     *"
        Ssql = Ssql & " From datereport"
        Ssql = Ssql & " WHERE     "
        Ssql = Ssql & " (KindOfReport LIKE N'report') "
        Ssql = Ssql & " AND "
        Ssql = Ssql & " (id = " & C_progetto & ")"
        Ssql = Ssql & " Order by  iddata"
        rs.Open(Ssql, cn, 3, 3)
        If rs.EOF = False Then
            ' At most 12 report dates are stored. Once the recordset runs out, Continue For skips
            ' the remaining slots and leaves them at the zero date.
            For i = 1 To 12
                If rs.EOF Then Continue For
                ArrDate(i) = rs.Fields("iddata").Value
                rs.MoveNext()
            Next i
        End If
        rs.Close()
        Ssql = " SELECT     *"
        Ssql = Ssql & " From datereport"
        Ssql = Ssql & " WHERE     "
        Ssql = Ssql & " (KindOfReport LIKE N'revision') "
        Ssql = Ssql & " AND "
        Ssql = Ssql & " (id = " & C_progetto & ")"
        Ssql = Ssql & " Order by  iddata"
        rs.Open(Ssql, cn, 3, 3)
        i = 13
        ' i is bumped before the exit test, so after the fourth revision lands in slot 16, i
        ' reaches 17 and the loop stops.
        Do Until rs.EOF
            ArrDate(i) = rs.Fields("iddata").Value
            i = i + 1
            If i = 17 Then
                Exit Do
            End If
            rs.MoveNext()
        Loop
        rs.Close()
        ' ArrDate(0) becomes ArrDate(12 plus the revision count). A count of 0 picks ArrDate(12),
        ' the twelfth report date, and a count of 2 picks ArrDate(14), the second revision. The
        ' count comes from F_NumeroRevisioneFine, which reads the global Id_Progetto rather than
        ' C_progetto and runs once for the test and once for the index.
        If Not IsNt(F_NumeroRevisioneFine) = True Then
            ArrDate(0) = ArrDate(F_NumeroRevisioneFine + 12)
        End If
        If bFlag = True Then
            C_progetto = 0
        End If
    End Sub
    ''' <summary>
    ''' Returns QuotaOng from progetti as a Decimal. The result is 0 when the id is rejected, no row
    ''' matches or the column is null.
    ''' </summary>
    Public Function F_QuotaOng(ByRef C_Progetto As Double) As Decimal
        Dim Rs As ADODB.Recordset

        F_QuotaOng = CDec(0)
        If IsNt(C_Progetto) = True Then Exit Function

        Rs = New ADODB.Recordset
        Rs.Open("select * from progetti where id = " & C_Progetto, cn, 3, 3)
        F_QuotaOng = CDec(0)

        If Rs.EOF = False Then
            If IsNt(Rs.Fields("QuotaOng").Value) = False Then _
                F_QuotaOng = CDec(Rs.Fields("QuotaOng").Value)
        End If
        Rs.Close()
    End Function
    ''' <summary>
    ''' This works the same way as F_QuotaOng but reads the QuotaVal column.
    ''' </summary>
    Public Function F_QuotaAltri(ByRef C_Progetto As Double) As Decimal
        Dim Rs As ADODB.Recordset

        F_QuotaAltri = CDec(0)
        If IsNt(C_Progetto) = True Then Exit Function

        Rs = New ADODB.Recordset
        Rs.Open("select * from progetti where id = " & C_Progetto, cn, 3, 3)
        F_QuotaAltri = CDec(0)

        If Rs.EOF = False Then
            If IsNt(Rs.Fields("QuotaVal").Value) = False Then _
                F_QuotaAltri = CDec(Rs.Fields("QuotaVal").Value)
        End If
        Rs.Close()
    End Function
    ''' <summary>
    ''' This works the same way as F_QuotaOng but reads the QuotaTerzi column.
    ''' </summary>
    Public Function F_QuotaTerzi(ByRef C_Progetto As Double) As Decimal
        Dim Rs As ADODB.Recordset
        F_QuotaTerzi = CDec(0)
        If IsNt(C_Progetto) = True Then Exit Function
        Rs = New ADODB.Recordset
        Rs.Open("select * from progetti where id = " & C_Progetto, cn, 3, 3)
        F_QuotaTerzi = CDec(0)
        If Rs.EOF = False Then
            If IsNt(Rs.Fields("QuotaTerzi").Value) = False Then _
                F_QuotaTerzi = CDec(Rs.Fields("QuotaTerzi").Value)
        End If
        Rs.Close()
    End Function
    ''' <summary>
    ''' Se trova nella tabella dei giorni termine lavori il progetto restituisce i gg 
    ''' altrimenti 30
    ''' </summary>
    Public Function GiorniInterim(ByRef C_Progetto As Double) As Integer
        ' The default is set before the IsNt check, so rejected ids also get 30. Only the first
        ' matching row's Giorni is read, and the shared TblOutput string is overwritten.
        GiorniInterim = 30
        Dim rs As New ADODB.Recordset
        If IsNt(C_Progetto) Then Exit Function

        TblOutput = "SELECT * "
        TblOutput = TblOutput & "  FROM progettitermine where id = "
        TblOutput = TblOutput & C_Progetto
        rs.Open(TblOutput, cn, 3, 3)
        If rs.EOF Then
            GiorniInterim = 30
            rs.Close() : Exit Function
        End If
        GiorniInterim = CInt(rs.Fields("Giorni").Value)
        rs.Close() : Exit Function
    End Function
    ''' <summary>
    ''' Se trova nella tabella dei final report giorni il progetto restituisce i gg 
    ''' altrimenti 30
    ''' </summary>
    Public Function GiorniFinalReport(ByRef C_Progetto As Double) As Integer
        ' This follows the GiorniInterim pattern but matches idprogetto in ProgettiTermineHq and
        ' reads the GiorniFinalReport column. The shared TblOutput string is overwritten here as
        ' well.
        Dim rs As New ADODB.Recordset
        GiorniFinalReport = 30
        If IsNt(C_Progetto) Then Exit Function

        TblOutput = "SELECT * "
        TblOutput = TblOutput & "  FROM ProgettiTermineHq where idprogetto = "
        TblOutput = TblOutput & C_Progetto
        rs.Open(TblOutput, cn, 3, 3)
        If rs.EOF Then
            GiorniFinalReport = 30
            rs.Close() : Exit Function
        End If
        GiorniFinalReport = CInt(rs.Fields("GiorniFinalReport").Value)
        rs.Close() : Exit Function
    End Function
End Module
