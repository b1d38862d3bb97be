' Small lookup functions read single values from the database through the shared connection cn.
' Each builds a query, opens an ADODB recordset, takes the first row's field or keeps a default
' when the key is null or nothing matches, then closes it. Most bind their keys as ? placeholders
' through ComandoSql, which appends every value as a Double input parameter in argument order; the
' name searches and F_NumeroLineaFinanziaria splice values into the SQL text instead. F_Invii and
' F_InviiTotale add up sent donations over a date range, counting whole periods in full and
' prorating by months those that started earlier. Several functions share variables declared
' outside them, such as Ssql, sqll, i and ArraySediStati.
Partial Module Funzioni_leggi_conto_fornitori

    Public Function F_AreaBil(ByRef C_Progetto) As String

        ' Returns a single space, not an empty string, when the project is null or has no balance
        ' area.
        F_AreaBil = " "

        If IsNt(C_Progetto) = True Then
            Exit Function
        End If

        Dim rs As New ADODB.Recordset

        With rs


            Ssql = "SELECT     progetti.TitoloBreve, AreeBilanci.Descrizione"
            Ssql = Ssql & " FROM         progetti INNER JOIN"
            Ssql = Ssql & " AreaBilProgetti ON progetti.ID = AreaBilProgetti.Idprogetto INNER JOIN"
            Ssql = Ssql & " AreeBilanci ON AreaBilProgetti.IdAreaBil = AreeBilanci.IdAreaBil"

            Ssql = Ssql & " where idprogetto = ?"
            ' GROUP BY collapses duplicate title/description pairs; with no ORDER BY, a project
            ' linked to several areas yields whichever description comes first.
            Ssql = Ssql & " GROUP BY progetti.TitoloBreve, AreeBilanci.Descrizione"

            ' ComandoSql binds C_Progetto to the one ? placeholder as a Double; 1 and 2 are
            ' ADODB's keyset cursor and pessimistic lock, the pair most functions here use.
            .Open(ComandoSql(Ssql, C_Progetto), , 1, 2)

            If Not .EOF Then
                F_AreaBil = .Fields("descrizione").Value
            End If


            .Close()
        End With

        rs = Nothing
    End Function

    Public Sub CaricaArraySediStato()
        ' The array starts as one element holding 1, which is what callers see when Id_Stato is
        ' null or the state has no sedi; NumArrS is left untouched in those cases.
        ReDim ArraySediStati(0)
        ArraySediStati(0) = 1

        ' i is shared with other code, so it is reset here before serving as the write index.
        i = 0

        If IsNt(Id_Stato) = True Then
            Exit Sub
        End If

        Dim rs9 As New ADODB.Recordset

        With rs9
            .Open(ComandoSql("select * from elencosedi where idstato = ?", Id_Stato), , 1, 2)
            While Not .EOF


                ' NumArrS tracks the last filled index, not the count: with sedi 4, 7 and 9 the
                ' array ends as {4, 7, 9}, NumArrS is 2 and i is 3.
                NumArrS = i
                ' ReDim Preserve grows the array by one per row; the first row reuses index 0 and
                ' overwrites the placeholder 1.
                ReDim Preserve ArraySediStati(i)

                ArraySediStati(i) = .Fields("idsede").Value
                i = i + 1

                .MoveNext()
            End While
            .Close()
        End With

        rs9 = Nothing
    End Sub

    Function F_IdDonazione(ByRef id) As Double

        ' 0 is returned for a null id or when no received donation has that autonumber.
        F_IdDonazione = 0


        If IsNt(id) = True Then
            Exit Function
        End If

        Dim rs As New ADODB.Recordset

        With rs

            ' Same lookup as F_IdBeneficiarioDR; only the returned column differs.
            sqll = "select * from donazioniricevute where idautonumber = ?"
            .Open(ComandoSql(sqll, id), , 1, 2)


            If Not .EOF Then
                F_IdDonazione = .Fields("idDonazione").Value

            End If

            .Close()
        End With
        rs = Nothing
    End Function
    Function F_IdBeneficiario(ByRef id) As Double

        F_IdBeneficiario = 0

        If IsNt(id) = True Then
            Exit Function
        End If

        Dim rs As New ADODB.Recordset

        With rs

            ' Reads donazioniaperte, while F_IdBeneficiarioDR reads the same column from
            ' donazioniricevute.
            sqll = "select * from donazioniaperte where idautonumber = ?"
            .Open(ComandoSql(sqll, id), , 1, 2)


            If Not .EOF Then
                F_IdBeneficiario = .Fields("IdBeneficiario").Value

            End If
            .Close()
        End With
        rs = Nothing
    End Function
    Function F_IdBeneficiarioDR(ByRef id) As Double

        F_IdBeneficiarioDR = 0

        If IsNt(id) = True Then
            Exit Function
        End If

        Dim rs As New ADODB.Recordset

        With rs

            sqll = "select * from donazioniricevute where idautonumber = ?"
            .Open(ComandoSql(sqll, id), , 1, 2)


            If Not .EOF Then
                F_IdBeneficiarioDR = .Fields("IdBeneficiario").Value

            End If
            .Close()
        End With
        rs = Nothing
    End Function

    Function F_IdDonazioneRicevuta(ByRef idDonatore, ByRef IdBeneficiario) As Double

        F_IdDonazioneRicevuta = 0

        If IsNt(idDonatore) = True Then
            Exit Function
        End If

        If IsNt(IdBeneficiario) = True Then
            ' The jump leaves the result at 0, the same as the Exit Function above.
            GoTo Wexit
        End If

        Dim rs As New ADODB.Recordset

        With rs

            sqll = "select * from donazioniricevute where idcontatto = ? and idbeneficiario = ?"
            ' The two values bind to the placeholders in order, donor first and beneficiary
            ' second; only the first matching row's IdAutonumber is returned.
            .Open(ComandoSql(sqll, idDonatore, IdBeneficiario), , 1, 2)


            If Not .EOF Then
                F_IdDonazioneRicevuta = .Fields("IdAutonumber").Value

            End If
            .Close()
        End With
        rs = Nothing
wexit:
    End Function


    Function F_Invii(ByRef idRigaDonazione, ByRef Iddate, ByRef IdFine) As Decimal

        Dim mesi As Integer
        Dim mesi1 As Integer
        F_Invii = 0

        ' Any null argument gives 0.
        If IsNt(idRigaDonazione) = True Then
            Exit Function
        End If

        If IsNt(Iddate) = True Then
            Exit Function
        End If

        If IsNt(IdFine) = True Then
            Exit Function
        End If

        Dim rs As New ADODB.Recordset

        With rs

            ' First part: periods lying wholly inside the range, with both DataInizio and datafine
            ' between Iddate and IdFine, count their full donazione.
            sqll = "select sum(donazione) as donazione from donazioniinviate"
            sqll = sqll + " where "
            sqll = sqll & " idDonazione = ?"
            sqll = sqll & "  and"
            sqll = sqll & " DataInizio between "
            ' The dates go into the SQL as text from StringaData, while only idRigaDonazione is a
            ' bound parameter.
            sqll = sqll + StringaData(Iddate)
            sqll = sqll & " and"
            sqll = sqll + StringaData(IdFine)
            sqll = sqll & " and"
            sqll = sqll & " datafine between"
            sqll = sqll + StringaData(Iddate)
            sqll = sqll & " and"
            sqll = sqll + StringaData(IdFine)

            .Open(ComandoSql(sqll, idRigaDonazione), , 1, 2)


            If Not .EOF Then
                ' SUM over no rows returns one row with a null value, which this check turns into
                ' leaving the result at 0.
                If Not IsNt(.Fields("Donazione").Value) Then
                    F_Invii = .Fields("Donazione").Value

                End If

            End If
            .Close()

            ' Second part: periods that began before Iddate and end inside the range are prorated;
            ' grouping by the two dates gives one summed row per distinct period.
            sqll = "select sum(donazione) as donazione, DataInizio, datafine  from donazioniinviate"
            sqll = sqll + " where "
            sqll = sqll & " idDonazione = ?"
            sqll = sqll & "  and"
            sqll = sqll & " DataInizio < "
            sqll = sqll + StringaData(Iddate)
            sqll = sqll & " and"
            sqll = sqll & " datafine between"
            sqll = sqll + StringaData(Iddate)
            sqll = sqll & " and"
            sqll = sqll + StringaData(IdFine)
            sqll = sqll & " group by DataInizio, datafine "
            .Open(ComandoSql(sqll, idRigaDonazione), , 1, 2)



            While Not .EOF

                ' Rows here always have both dates, since the null comparisons in the filter drop
                ' any without them; the default 6 and the previous mesi1 only act if that filter
                ' changes.
                mesi = 6

                If Not IsNt(.Fields("DataInizio").Value) And Not IsNt(.Fields("DataFine").Value) Then
                    ' DateDiff counts month boundaries crossed, not whole months: 31 January to 1
                    ' February gives 1.
                    mesi = DateDiff(DateInterval.Month, .Fields("DataInizio").Value, .Fields("DataFine").Value)
                    mesi1 = DateDiff(DateInterval.Month, Iddate, .Fields("DataFine").Value)
                End If


                If Not IsNt(.Fields("Donazione").Value) Then
                    If mesi <> 0 Then
                        ' Worked example: a period from 1 January to 1 July (mesi 6) with 600 sent
                        ' and Iddate 1 April (mesi1 3) adds 600 / 6 * 3 = 300. A period starting
                        ' and ending in the same month has mesi 0 and is skipped.
                        F_Invii = F_Invii + (.Fields("Donazione").Value / mesi) * mesi1
                    End If


                End If

                .MoveNext()
            End While
            .Close()

        End With
        rs = Nothing
wexit:
    End Function
    ''' <summary>
    ''' Like F_Invii, but the fully contained periods count donazione plus dono. The pro rata part
    ''' takes the periods starting before Iddate that end from Iddate up to the bound built from
    ''' IdFine.
    ''' </summary>
    Function F_InviiTotale(ByRef idRigaDonazione, ByRef Iddate, ByRef IdFine) As Decimal

        Dim mesi As Integer
        Dim mesi1 As Integer
        F_InviiTotale = 0

        If IsNt(idRigaDonazione) = True Then
            Exit Function
        End If

        If IsNt(Iddate) = True Then
            Exit Function
        End If

        If IsNt(IdFine) = True Then
            Exit Function
        End If

        Dim rs As New ADODB.Recordset

        With rs

            sqll = "select sum(donazione+dono) as donazione from donazioniinviate"
            sqll = sqll + " where "
            sqll = sqll & " idDonazione = ?"
            sqll = sqll & "  and"
            sqll = sqll & " DataInizio between "
            sqll = sqll + StringaData(Iddate)
            sqll = sqll & " and"
            sqll = sqll + StringaData(IdFine)
            sqll = sqll & " and"
            sqll = sqll & " datafine between"
            sqll = sqll + StringaData(Iddate)
            sqll = sqll & " and"
            sqll = sqll + StringaData(IdFine)

            ' From here any error jumps to wexit, whose Resume Next continues at the statement
            ' after the failing one, so a failed query or conversion keeps the partial total and
            ' carries on.
            On Error GoTo wexit
            ' 3 and 1 open a static, read-only cursor here, unlike the keyset cursors elsewhere.
            .Open(ComandoSql(sqll, idRigaDonazione), , 3, 1)


            If Not .EOF Then
                If Not IsNt(.Fields("Donazione").Value) Then
                    F_InviiTotale = .Fields("Donazione").Value

                End If

            End If
            .Close()

            ' This sum covers donazione only, so dono on periods that started before Iddate is not
            ' added to the total.
            sqll = "select sum(donazione) as donazione, DataInizio, datafine  from donazioniinviate"
            sqll = sqll + " where "
            sqll = sqll & " idDonazione = ?"
            sqll = sqll & "  and"
            sqll = sqll & " DataInizio < "
            sqll = sqll + StringaData(Iddate)
            sqll = sqll & " and"
            sqll = sqll & " datafine >= "
            sqll = sqll + StringaData(Iddate)
            sqll = sqll & " and"
            sqll = sqll & " datafine < "
            sqll = sqll + MinoreStringaData(IdFine)
            sqll = sqll & " group by DataInizio, datafine "

            .Open(ComandoSql(sqll, idRigaDonazione), , 3, 1)

            While Not .EOF
                Dim dataInizio As DateTime
                Dim dataFine As DateTime


                mesi = 6

                If Not IsNt(.Fields("DataInizio").Value) And Not IsNt(.Fields("DataFine").Value) Then

                    dataInizio = .Fields("DataInizio").Value
                    dataFine = .Fields("DataFine").Value

                    ' "m" is the same month interval as DateInterval.Month in F_Invii, counting
                    ' calendar-month boundaries.
                    mesi = DateDiff("m", dataInizio, dataFine)
                    mesi1 = DateDiff("m", Iddate, dataFine)
                End If


                If Not IsNt(.Fields("Donazione").Value) Then
                    Dim donazione As Double

                    donazione = .Fields("Donazione").Value

                    If Not IsNt(mesi) Then
                        ' Same proration as F_Invii: donazione divided by the period's months,
                        ' times the months from Iddate to the period end.
                        F_InviiTotale += donazione / mesi * mesi1
                    End If

                End If

                .MoveNext()
            End While
            .Close()

        End With
        rs = Nothing

        ' Exit Function keeps normal flow away from the wexit handler below.
        Exit Function
wexit:
        Resume Next
    End Function
    Function F_Multipli(ByRef id) As Double

        ' 1 is the default when id is null or the period is missing, so callers multiplying by it
        ' see no change.
        F_Multipli = 1


        If IsNt(id) = True Then
            Exit Function
        End If

        Dim rs As New ADODB.Recordset

        With rs

            sqll = "select * from periodi where id = ?"
            .Open(ComandoSql(sqll, id), , 1, 2)


            If Not .EOF Then
                F_Multipli = .Fields("Multipli").Value

            End If


            .Close()
        End With
        rs = Nothing
    End Function
    Function F_Mesi(ByRef id) As Double

        F_Mesi = 1


        If IsNt(id) = True Then
            Exit Function
        End If

        Dim rs As New ADODB.Recordset

        With rs

            sqll = "select * from periodi where id = ?"
            .Open(ComandoSql(sqll, id), , 1, 2)


            If Not .EOF Then
                ' Converts periods per year into whole months per period, truncated by Int:
                ' Multipli 12 gives Int(365/12/30) = Int(1.01) = 1, 4 gives 3, 2 gives 6, 1 gives
                ' 12.
                F_Mesi = Int(365 / .Fields("Multipli").Value / 30)

            End If


            .Close()
        End With
        rs = Nothing
    End Function
    Function F_SoloLoco() As Boolean

        Dim rs As New ADODB.Recordset


        ' With errors ignored, a failed Open leaves the recordset closed, the State check fails
        ' and the function returns False, the Boolean default; the Close on a closed recordset is
        ' ignored too.
        On Error Resume Next


        With rs
            .Open("select * from TabellaUilityConti where id = 7", cn, 3, 3)
            If .State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not .EOF Then
                .MoveFirst()
                ' True only when row 7 exists and its Lunghezza is not null; the value itself is
                ' not read.
                If Not IsNt(.Fields("Lunghezza").Value) Then
                    F_SoloLoco = True
                End If
            End If


            .Close()
        End With


    End Function

    Function F_DescStato(ByRef C_Stato) As String

        Dim rs As New ADODB.Recordset

        ' Empty string for a null state id or a missing or null description.
        F_DescStato = ""

        If IsNt(C_Stato) = True Then
            Exit Function
        End If

        Ssql = "select *"
        Ssql = Ssql & " from stati"
        Ssql = Ssql & " where idstato = ?"

        With rs
            .Open(ComandoSql(Ssql, C_Stato), , 1, 2)
            If Not .EOF Then
                If Not IsNt(.Fields("DescStato").Value) Then
                    F_DescStato = .Fields("DescStato").Value
                End If
            End If

            .Close()
        End With
    End Function
    Function F_DataReport() As DateTime

        ' The key comes from the shared N_transizione and Sede_Passaggio; if either is null or no
        ' row matches, the result is the DateTime default value, DateTime.MinValue.
        If IsNt(N_transizione) = True Or IsNt(Sede_Passaggio) = True Then

            Exit Function

        End If

        Dim rs As New ADODB.Recordset

        With rs
            .Open(ComandoSql("select * from partitadoppia where numerotransazione = ?" &
                    " and idsede = ?", N_transizione, Sede_Passaggio), , 1, 2)

            If Not .EOF Then

                F_DataReport = .Fields("DataReport").Value

            End If

            .Close()
        End With

        rs = Nothing
    End Function

    Function F_NumeroLineaFinanziaria(ByRef C_finanziatore As Integer, Optional ByRef Codice As String = "") As String

        ' The local Ssql hides the shared one, so this function does not change the Ssql that
        ' F_AreaBil and F_DescStato write.
        Dim Ssql As String

        F_NumeroLineaFinanziaria = ""

        If IsNt(C_finanziatore) = True Then
            Exit Function
        End If

        Dim rs As New ADODB.Recordset

        With rs
            ' The Integer is concatenated into the text rather than bound through ComandoSql.
            Ssql = "select * from finanziatore where idfinanziatore = " & C_finanziatore
            .Open(Ssql, cn, 1, 2)

            If Not .EOF Then
                F_NumeroLineaFinanziaria = .Fields("NumeroLineaFinanziaria").Value

            End If
            .Close()
        End With
        rs = Nothing

    End Function
    Function F_GruppoDonatore(ByRef C_Contatto) As String

        Dim rs As New ADODB.Recordset
        Dim Ssql As String

        F_GruppoDonatore = ""

        If IsNt(C_Contatto) = True Then
            Exit Function
        End If

        Ssql = "SELECT "

        Ssql = Ssql & " DonatoriCategoria.tipo "

        Ssql = Ssql & " FROM "

        Ssql = Ssql & " DonatoreCategoria  "
        Ssql = Ssql & " inner join DonatoriCategoria on DonatoriCategoria.idcategoria= DonatoreCategoria.idcategoria "

        ' A donor in several categories gets the tipo of whichever joined row comes first.
        Ssql = Ssql & " where iddonatore = ?"

        With rs
            .Open(ComandoSql(Ssql, C_Contatto), , 1, 2)

            If Not .EOF Then
                F_GruppoDonatore = .Fields("tipo").Value

            End If
            .Close()
        End With

        rs = Nothing
    End Function
    Function F_IdDonatore(ByRef nome, ByRef cognome) As Integer

        Dim Ssql As String

        F_IdDonatore = 0

        ' Gives up only when both parts are null; with one part given, the query matches it
        ' against either column.
        If IsNt(nome) = True And IsNt(cognome) = True Then
            Exit Function
        End If

        Dim rs As New ADODB.Recordset

        With rs
            Ssql = "SELECT * from donatori "
            Ssql = Ssql & " where ("

            If IsNt(nome) = False Then
                ' No wildcards are added, so like compares the whole trimmed value unless the
                ' input itself holds % or _.
                Ssql = Ssql & " nome like  '" & Replace(Trim(nome), "'", "''") & "'"

            End If

            If IsNt(cognome) = False Then
                If IsNt(nome) = False Then Ssql = Ssql & " and   "
                Ssql = Ssql & " cognome like  '" & Replace(Trim(cognome), "'", "''") & "'"

            End If
            Ssql = Ssql & ") Or ("
            If IsNt(cognome) = False Then

                Ssql = Ssql & " nome like  '" & Replace(Trim(cognome), "'", "''") & "'"

            End If
            If IsNt(nome) = False Then
                If IsNt(cognome) = False Then Ssql = Ssql & " and   "

                Ssql = Ssql & " cognome like  '" & Replace(Trim(nome), "'", "''") & "'"
            End If
            Ssql = Ssql & ")"

            .Open(Ssql, cn, 1, 2)
            If Not .EOF Then
                F_IdDonatore = .Fields("IdAutonumber").Value
            End If
            .Close()
        End With

        rs = Nothing
    End Function
    Function F_IdDonatoreDaNome(ByRef Testo As Object) As Integer

        Dim Ssql As String

        F_IdDonatoreDaNome = 0

        If IsNt(Testo) = True Then
            Exit Function
        End If

        Dim rs As New ADODB.Recordset

        With rs
            Ssql = "SELECT donatori.idautonumber from contatti inner join donatori on donatori.idcontatto = contatti.idcontatto"
            Ssql = Ssql & " where "
            ' Substring search on the company name, wrapped in %, after the input passes through
            ' Controlla_Likestringa; returns the donor linked to the first matching contact.
            Ssql = Ssql & " nomesocietà like  '%" & Controlla_Likestringa(Testo) & "%'"
            .Open(Ssql, cn, 1, 2)

            If Not .EOF Then
                F_IdDonatoreDaNome = .Fields("IdAutonumber").Value
            End If
            .Close()
        End With


        rs = Nothing
    End Function
    Function F_IdContattoDaNome(ByRef Testo As Object) As Integer

        Dim Ssql As String

        F_IdContattoDaNome = 0

        If IsNt(Testo) = True Then
            Exit Function
        End If

        Dim rs As New ADODB.Recordset

        With rs
            Ssql = "SELECT * from contatti "
            Ssql = Ssql & " where "
            ' Same substring search as F_IdDonatoreDaNome, but returns the contact id itself, so
            ' it also finds contacts with no donor row.
            Ssql = Ssql & " nomesocietà like  '%" & Controlla_Likestringa(Testo) & "%'"
            .Open(Ssql, cn, 1, 2)

            If Not .EOF Then
                F_IdContattoDaNome = .Fields("idContatto").Value
            End If
            .Close()
        End With
        rs = Nothing
    End Function

    Private Function ComandoSql(ByVal testo As String, ByVal ParamArray valori() As Object) As ADODB.Command
        ' Builds a command on the shared connection cn; callers pass it to Recordset.Open in place
        ' of SQL text and a connection.
        Dim cmd As New ADODB.Command
        cmd.ActiveConnection = cn
        cmd.CommandText = testo
        ' Each value becomes an unnamed adDouble input parameter in argument order, matched by
        ' position to the ? placeholders, so the number and order of values must match the text
        ' and each value must convert to Double.
        For Each valore As Object In valori
            cmd.Parameters.Append(cmd.CreateParameter("", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput, 0, valore))
        Next
        Return cmd
    End Function
End Module
